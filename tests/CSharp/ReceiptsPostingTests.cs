/*
 * Tests of the Sales Receipts and Purchase Payments posting path through appEngine, checked by
 * counting rows straight from the company database. Each test makes its own company file. The
 * posting tests save a contact, post one invoice to it and list the contact's open invoices. They
 * then allocate a payment of 120 to that invoice, post the list and count the receipt, invoice and
 * audit rows written. The other tests check that a pessimistic save of a record changed by someone
 * else since it was read is refused and stays marked changed. They also check that CancelEdit
 * returns a record to its saved values before the list's Update writes it.
 */
using System;
using System.Data.OleDb;
using System.IO;
using BRAROZO.Core.DataAccess;
using BRAROZO.SME;
using BRAROZO.SME.Contact;
using BRAROZO.SME.Financials.BusinessLogic;
using BRAROZO.SME.Invoice;
using BRAROZO.SME.Period;
using Xunit;

namespace FinApp.Tests
{
    /// <summary>
    /// Bank > Sales Receipts and Bank > Purchase Payments (BRAROZO.SME.Contact.UI.Win ReceiptsAndPayments) as the screen posts
    /// them through appEngine: the contact's open invoices listed, a payment allocated to one, the
    /// list posted and the shared transaction committed, on a company made by appEngine.NewCompany.
    /// </summary>
    public class ReceiptsPostingTests
    {
        /// <summary>
        /// One fixed date is used for every invoice, quote and payment, so the tests give the same
        /// dates whenever they run.
        /// </summary>
        static readonly DateTime Day = new DateTime(2026, 1, 31);

        /// <summary>
        /// Opens a new OleDb connection for each query and converts the single scalar result to
        /// int; callers build the SQL by appending numeric IDs, so only numbers are concatenated.
        /// </summary>
        static int Count(string connection, string sql)
        {
            using (OleDbConnection conn = new OleDbConnection(connection))
            {
                conn.Open();
                return Convert.ToInt32(new OleDbCommand(sql, conn).ExecuteScalar());
            }
        }

        /// <summary>
        /// Adds one invoice line posted to the given nominal code and VAT ledger, then sets the
        /// date and contact; the sales test passes 4000 with the sales ledger and the purchase test
        /// 5000 with the purchases ledger.
        /// </summary>
        static void Fill(appEngine engine, cTransaction invoice, int contactId, string nominal, VatLedger ledger)
        {
            CompanyFile.AddLine(engine, invoice, nominal, ledger);
            invoice.TransDate = Day;
            invoice.Contact.ContactID = contactId;
        }

        [Fact]
        public void SalesReceiptAllocatedToAnInvoiceIsPosted()
        {
            string connection = CompanyFile.NewCompany("Receipts Test Ltd");
            cCustomer customer = new cCustomer(connection);
            customer.Code = "ACME";
            customer.Name = "Acme Ltd";
            // Save returns the new contact's ID, which both the invoice and the open-invoice list
            // are filtered by.
            int contactId = customer.Save();
            appEngine engine = new appEngine(connection, true);
            cSalesInvoice raised = engine.RaiseManualInvoice(InvoiceSubType.Regular);
            Fill(engine, raised, contactId, "4000", VatLedger.Vat_Ledger_Sales);
            // The test expects -1 back from a successful post; the sales counter is passed for
            // numbering the invoice.
            Assert.Equal(-1, engine.PostManualSalesInvoice(raised, engine.LookupCodes.Counters.SalesCount, false));
            // A quote, saved unposted as the trading invoice screen saves one, is not offered for payment.
            cTradingInvoice quote = engine.RaiseTradingInvoice(InvoiceType.SalesTrading, InvoiceSubType.Quote);
            quote.TransDate = Day;
            quote.Contact.ContactID = contactId;
            // The quote is only saved, not posted, and the single-item assertion on the invoice
            // list below shows it is left out.
            quote.Save();

            cSalesInvoiceList invoices = new cSalesInvoiceList();
            // Lists this contact's invoices for the current sales period; with the quote excluded,
            // only the posted invoice remains.
            invoices.Populate(connection, contactId, true, engine.CurrentSalesPeriodID);
            Assert.Equal(1, invoices.Count);
            cSalesInvoice invoice = (cSalesInvoice)invoices[0];
            // Holds BasePaid as read before the allocation, one entry for the one listed invoice,
            // and is passed to the posting call alongside the changed invoice.
            double[] paid = { invoice.BasePaid };
            cReceipt receipt = new cReceipt(connection);
            receipt.Customer = customer;
            receipt.CurrencyCode = engine.GetCurrencyCode("GBP");
            receipt.BankAccount.NominalAccount.AccountID = engine.GetNominalAccount("6400").AccountID;
            receipt.ConvRate = 1;
            receipt.Invoice = invoice;
            receipt.TransDate = Day;
            receipt.BaseValue = 120;
            // The invoice's paid amount is raised by the same 120 before posting; starting from 0,
            // it becomes 0 + 120 = 120, which the tblInvoice query checks.
            invoice.BasePaid = paid[0] + 120;
            cReceiptList receipts = new cReceiptList();
            receipts.Add(receipt);

            double net = 0, vat = 0;
            // net and vat are passed by ref and are filled in by the posting, then fed to the
            // unallocated-cash check.
            Assert.Equal(-1, engine.PostInvoiceListReceipts(0, invoices, receipts, engine.LookupCodes.Counters.BankCount, 1, 0, 0, ref net, ref vat, 0, paid));
            double gross = 0;
            // All 120 received is allocated to the invoice, so no unallocated cash is expected.
            Assert.False(engine.IsUnallocatedCashPresent(false, 120, net, vat, 0, ref gross));

            Assert.Equal(1, Count(connection, "SELECT COUNT(*) FROM tblReceipts WHERE InvoiceID = " + raised.InvoiceID));
            Assert.Equal(1, Count(connection, "SELECT COUNT(*) FROM tblInvoice WHERE BasePaid = 120 AND InvoiceID = " + raised.InvoiceID));
            // The audit row is matched by the customer's code and the sales receipt transaction
            // type cast to its stored integer.
            Assert.Equal(1, Count(connection, "SELECT COUNT(*) FROM auditTrail WHERE Code = 'ACME' AND Type = " + (int)TransactionType.SalesReceipt));
        }

        [Fact]
        public void PurchasePaymentAllocatedToAnInvoiceIsPosted()
        {
            string connection = CompanyFile.NewCompany("Receipts Test Ltd");
            cSupplier supplier = new cSupplier(connection);
            supplier.Code = "SUPP";
            supplier.Name = "Supplies Ltd";
            int contactId = supplier.Save();
            appEngine engine = new appEngine(connection, true);
            cPurchaseInvoice raised = engine.RaisePurchaseInvoice(InvoiceSubType.Regular);
            Fill(engine, raised, contactId, "5000", VatLedger.Vat_Ledger_Purchases);
            // Posting the purchase invoice uses the purchase counter, as the sales test uses the
            // sales counter.
            Assert.Equal(-1, engine.PostPurchaseInvoice(raised, engine.LookupCodes.Counters.PurchCount, false));

            cPurchaseInvoiceList invoices = new cPurchaseInvoiceList();
            // The list is filtered by the current purchase period rather than the sales one.
            invoices.Populate(connection, contactId, true, engine.CurrentPurchasePeriodID);
            Assert.Equal(1, invoices.Count);
            cPurchaseInvoice invoice = (cPurchaseInvoice)invoices[0];
            double[] paid = { invoice.BasePaid };
            cRemittance payment = new cRemittance(connection);
            payment.Supplier = supplier;
            payment.CurrencyCode = engine.GetCurrencyCode("GBP");
            payment.BankAccount.NominalAccount.AccountID = engine.GetNominalAccount("6400").AccountID;
            payment.ConvRate = 1;
            payment.Invoice = invoice;
            payment.TransDate = Day;
            payment.BaseValue = 120;
            // The allocation is mirrored on the invoice as in the sales test: 0 + 120 = 120.
            invoice.BasePaid = paid[0] + 120;
            cRemittanceList payments = new cRemittanceList();
            payments.Add(payment);

            double net = 0, vat = 0;
            // The first argument is 1 here where the sales receipt posting passes 0.
            Assert.Equal(-1, engine.PostInvoiceListPayments(1, invoices, payments, engine.LookupCodes.Counters.BankCount, 1, 0, 0, ref net, ref vat, 0, paid));
            double gross = 0;
            Assert.False(engine.IsUnallocatedCashPresent(false, 120, net, vat, 0, ref gross));

            Assert.Equal(1, Count(connection, "SELECT COUNT(*) FROM tblRemittance WHERE InvoiceID = " + raised.InvoiceID));
            Assert.Equal(1, Count(connection, "SELECT COUNT(*) FROM tblInvoice WHERE BasePaid = 120 AND InvoiceID = " + raised.InvoiceID));
        }

        [Fact]
        public void PessimisticSaveOfARemittanceChangedSinceItWasReadIsRefused()
        {
            string connection = CompanyFile.NewCompany("Receipts Test Ltd");
            cSupplier supplier = new cSupplier(connection);
            supplier.Code = "SUPP";
            supplier.Name = "Supplies Ltd";
            supplier.Save();
            appEngine engine = new appEngine(connection, true);
            cRemittance payment = new cRemittance(connection);
            payment.Supplier = supplier;
            payment.CurrencyCode = engine.GetCurrencyCode("GBP");
            payment.BankAccount.NominalAccount.AccountID = engine.GetNominalAccount("6400").AccountID;
            payment.ConvRate = 1;
            payment.TransDate = Day;
            payment.BaseValue = 120;
            payment.Reference = "FIRST";
            payment.RemittanceNumber = 7;
            // Save returns the new RemittanceID, which each copy below loads by.
            int id = payment.Save();

            // Two users read the payment; the second changes it a second later.
            Func<cRemittance> read = () =>
            {
                cRemittance copy = new cRemittance(connection);
                copy.RemittanceID = id;
                // Refresh loads the stored row for the ID just set, so both copies start from the
                // same saved state.
                copy.Refresh();
                return copy;
            };
            cRemittance mine = read();
            cRemittance theirs = read();
            // The pause of over one second puts the other user's save at a later time than both
            // reads.
            System.Threading.Thread.Sleep(1100);
            theirs.Reference = "THEIRS";
            theirs.Save();

            // Only this copy is switched to pessimistic saving, after the other copy's change is
            // already stored.
            mine.Pessimistic = true;
            // Edited as in a grid row, which marks it changed.
            mine.BeginEdit();
            mine.Reference = "MINE";
            mine.EndEdit();
            mine.Save();
            // The refusal is reported through Message rather than an exception.
            Assert.Equal("A newer version of this remittance exists in database", mine.Message);
            // Refused, it stays marked changed, so the payment list's Update tries it again.
            Assert.True(mine.HasChanged);
            // The stored row still holds the other user's reference, so the refused save wrote
            // nothing.
            Assert.Equal(1, Count(connection, "SELECT COUNT(*) FROM tblRemittance WHERE Reference = 'THEIRS' AND RemittanceID = " + id));

            // A copy read after that change saves, keeping the stored number.
            cRemittance fresh = read();
            fresh.Pessimistic = true;
            fresh.Reference = "FRESH";
            fresh.Save();
            // RemittanceNo 7 is the number set before the first save and is still stored after the
            // fresh copy's save.
            Assert.Equal(1, Count(connection, "SELECT COUNT(*) FROM tblRemittance WHERE Reference = 'FRESH' AND RemittanceNo = 7 AND RemittanceID = " + id));
        }

        [Fact]
        public void PaymentAndReceiptEditsCancelledBeforeSavingAreNotSaved()
        {
            // A company with no contacts is enough, because the payment and receipt here are saved
            // without a supplier or customer.
            string connection = CompanyFile.New();
            cRemittance payment = new cRemittance(connection);
            payment.ConvRate = 1;
            payment.TransDate = Day;
            payment.RemittanceNumber = 7;
            payment.VatCodeID = 1;
            int id = payment.Save();
            // Edited as in a grid row, then left with Escape.
            payment.BeginEdit();
            payment.RemittanceNumber = 8;
            payment.Printed = true;
            payment.VatCodeID = 2;
            // CancelEdit puts back the number, the printed flag and the VAT code as they were at
            // BeginEdit.
            payment.CancelEdit();
            cRemittanceList payments = new cRemittanceList();
            payments.Add(payment);
            // Update on the list writes the record, so the query below shows whether the cancelled
            // values were saved.
            payments.Update();
            // Printed = 0 shows the printed flag set during the cancelled edit was not stored.
            Assert.Equal(1, Count(connection, "SELECT COUNT(*) FROM tblRemittance WHERE RemittanceNo = 7 AND VatCodeID = 1 AND Printed = 0 AND RemittanceID = " + id));

            cReceipt receipt = new cReceipt(connection);
            receipt.ConvRate = 1;
            receipt.TransDate = Day;
            receipt.PaySlipNo = "P1";
            receipt.VatCodeID = 1;
            id = receipt.Save();
            receipt.BeginEdit();
            receipt.PaySlipNo = "P2";
            // PaySlipIntNo was never set before the save, so the check below expects its stored
            // value of 0.
            receipt.PaySlipIntNo = 5;
            receipt.VatCodeID = 2;
            receipt.CancelEdit();
            cReceiptList receipts = new cReceiptList();
            receipts.Add(receipt);
            receipts.Update();
            // Each of the three fields must still hold its value from the first save.
            Assert.Equal(1, Count(connection, "SELECT COUNT(*) FROM tblReceipts WHERE PaySlipNo = 'P1' AND PaySlipIntNo = 0 AND VatCodeID = 1 AND ReceiptID = " + id));
        }

        [Fact]
        public void PessimisticSaveOfAReceiptChangedSinceItWasReadIsRefusedAndStaysChanged()
        {
            string connection = CompanyFile.New();
            cReceipt receipt = new cReceipt(connection);
            receipt.ConvRate = 1;
            receipt.TransDate = Day;
            receipt.BaseValue = 120;
            int id = receipt.Save();

            Func<cReceipt> read = () =>
            {
                cReceipt copy = new cReceipt(connection);
                copy.ReceiptID = id;
                copy.Refresh();
                return copy;
            };
            cReceipt mine = read();
            cReceipt theirs = read();
            // As in the remittance test, the pause puts the other save after both reads.
            System.Threading.Thread.Sleep(1100);
            theirs.Reference = "THEIRS";
            theirs.Save();

            mine.Pessimistic = true;
            mine.BeginEdit();
            mine.Reference = "MINE";
            mine.EndEdit();
            mine.Save();
            // The wording names a receipt, where the remittance test's message names a remittance.
            Assert.Equal("A newer version of this receipt exists in database", mine.Message);
            // Refused, it stays marked changed, so the receipt list's Update tries it again.
            Assert.True(mine.HasChanged);
        }
    }
}
