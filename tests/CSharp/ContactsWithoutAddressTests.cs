/*
 * Each test makes a company with charts and monthly periods through CompanyFile.NewCompany and
 * saves a contact that has no address. It then posts through appEngine and reloads the contact by
 * its id. Invoices get one line of 100.00 net from CompanyFile.AddLine. The expected balance of
 * 120.0 afterwards means VAT code 1's default adds 20. The bank test posts a payment from a bank
 * account, then raises and saves the bank counter as the payments screen does, and checks that the
 * bank's code and name survived.
 */
using System;
using System.IO;
using BRAROZO.Core.DataAccess;
using BRAROZO.SME;
using BRAROZO.SME.Contact;
using BRAROZO.SME.Financials.BusinessLogic;
using BRAROZO.SME.Invoice;
using BRAROZO.SME.Ledger;
using BRAROZO.SME.Period;
using Xunit;

namespace FinApp.Tests
{
    /// <summary>
    /// Contacts saved with no address (BRAROZO.SME.Financials.BusinessLogic posting, BRAROZO.SME.Contact look-ups by contact): a sales invoice, a
    /// purchase invoice and a bank payment leave the contact as it was, with the balance moved.
    /// </summary>
    public class ContactsWithoutAddressTests
    {
        [Fact]
        public void SalesInvoiceLeavesTheCustomerAndRaisesItsBalance()
        {
            string connection = CompanyFile.NewCompany("No Address Ltd");
            cCustomer customer = new cCustomer(connection);
            customer.Code = "ACME";
            customer.Name = "Acme Ltd";
            // EECCode is set on the sub-object the customer already holds; it is compared after
            // posting to show the posting left it unchanged.
            customer.EECCode.Code = "GB";
            int id = customer.Save();
            appEngine engine = new appEngine(connection, true);

            // RaiseManualInvoice supplies a new regular invoice, and the customer is linked to it
            // by ContactID only.
            cSalesInvoice invoice = engine.RaiseManualInvoice(InvoiceSubType.Regular);
            invoice.Contact.ContactID = id;
            CompanyFile.AddLine(engine, invoice, "4000", VatLedger.Vat_Ledger_Sales);
            // The test expects -1 from a successful posting; the current SalesCount is passed
            // along with the invoice.
            Assert.Equal(-1, engine.PostManualSalesInvoice(invoice, engine.LookupCodes.Counters.SalesCount, false));

            cCustomer posted = new cCustomer(connection);
            posted.ContactID = id;
            posted.Refresh();
            Assert.Equal("ACME", posted.Code);
            Assert.Equal("Acme Ltd", posted.Name);
            Assert.Equal("GB", posted.EECCode.Code);
            // Compared to two decimal places: 100 net plus the default VAT of code 1 is expected
            // to give 120.
            Assert.Equal(120.0, posted.BalNow, 2);
        }

        [Fact]
        public void PurchaseInvoiceLeavesTheSupplierAndRaisesItsBalance()
        {
            string connection = CompanyFile.NewCompany("No Address Ltd");
            cSupplier supplier = new cSupplier(connection);
            supplier.Code = "PAPER";
            supplier.Name = "Paper Co";
            supplier.EECCode.Code = "GB";
            int id = supplier.Save();
            appEngine engine = new appEngine(connection, true);

            cPurchaseInvoice invoice = engine.RaisePurchaseInvoice(InvoiceSubType.Regular);
            invoice.Contact.ContactID = id;
            // Purchase lines go to nominal 5000 against the purchases VAT ledger.
            CompanyFile.AddLine(engine, invoice, "5000", VatLedger.Vat_Ledger_Purchases);
            Assert.Equal(-1, engine.PostPurchaseInvoice(invoice, engine.LookupCodes.Counters.PurchCount, false));

            cSupplier posted = new cSupplier(connection);
            posted.ContactID = id;
            posted.Refresh();
            Assert.Equal("PAPER", posted.Code);
            Assert.Equal("GB", posted.EECCode.Code);
            // The supplier's balance is expected to rise by the same 120 gross.
            Assert.Equal(120.0, posted.BalNow, 2);
        }

        [Fact]
        public void BankPaymentLeavesTheBanksName()
        {
            string connection = CompanyFile.NewCompany("No Address Ltd");
            cBank bank = new cBank(connection);
            bank.Code = "HSBC";
            bank.Name = "High Street Bank";
            int id = bank.Save();
            appEngine engine = new appEngine(connection, true);
            cBankAccount account = new cBankAccount(connection);
            account.ContactID = id;
            account.NominalAccount = engine.GetNominalAccount("6400");
            account.AccountNumber = "12345678";
            // The bank account links the bank contact to nominal 6400; the payment is posted
            // against that nominal's AccountID.
            account.Save();

            cJournalList payments = new cJournalList();
            cJournalItem payment = new cJournalItem(connection);
            payment.TransDate = new DateTime(2026, 3, 31);
            payment.NominalAccount = engine.GetNominalAccount("7500");
            payment.VATCode = engine.GetVatCode(1);
            payment.BaseAmount = 120;
            payment.BaseVATAmount = 20;
            payment.UserReference = "CHQ1";
            payments.Add(payment);
            // As the bank payments screen posts a new batch: the batch is closed with the counters.
            Assert.Equal(-1, engine.PostBankTransaction(true, payments, account.NominalAccount.AccountID, engine.LookupCodes.Counters.BankCount, false));
            // The counter is raised and saved here, after the posting and before the bank is
            // reloaded.
            engine.LookupCodes.Counters.BankCount += 1;
            engine.SaveLookUpCodesCountersForBankTransaction(engine.LookupCodes.Counters);

            cBank paid = new cBank(connection);
            paid.ContactID = id;
            // Refreshed from the database, the bank must still hold its code and name after the
            // payment.
            paid.Refresh();
            Assert.Equal("HSBC", paid.Code);
            Assert.Equal("High Street Bank", paid.Name);
        }
    }
}
