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
    /// Posting (BRAROZO.SME.Financials.BusinessLogic): a manual sales invoice raised and posted through appEngine as the manual
    /// invoice screen (BRAROZO.SME.Invoice.UI.Win) does, on a company made by appEngine.NewCompany; the nominal ledger
    /// rows of the posting balance and the customer's balance rises by the invoice gross.
    /// </summary>
    public class InvoicePostingTests
    {
        [Fact]
        public void PostedSalesInvoiceBalancesTheLedgerAndRaisesTheCustomerBalance()
        {
            string connection = CompanyFile.NewCompany("Posting Test Ltd");
            cCustomer customer = new cCustomer(connection);
            customer.Code = "ACME";
            customer.Name = "Acme Ltd";
            cAddress address = new cAddress(connection);
            address.Address1 = "1 High Street";
            customer.Addresses.Add(address);
            int contactId = customer.Save();

            appEngine engine = new appEngine(connection, true);
            cSalesInvoice invoice = engine.RaiseManualInvoice(InvoiceSubType.Regular);
            invoice.Contact.ContactID = contactId;
            CompanyFile.AddLine(engine, invoice, "4000", VatLedger.Vat_Ledger_Sales);

            // -1 is a committed posting; 1 would be a date outside the ledger's open periods.
            Assert.Equal(-1, engine.PostManualSalesInvoice(invoice, engine.LookupCodes.Counters.SalesCount, false));
            Assert.True(invoice.InvoiceID > 0);

            double debits = 0, credits = 0;
            using (OleDbConnection conn = new OleDbConnection(connection))
            {
                conn.Open();
                OleDbCommand select = new OleDbCommand("SELECT BaseAmount FROM tblNominalLedger WHERE TransNo = ?", conn);
                select.Parameters.Add("pnTransNo", invoice.TransactionNumber);
                OleDbDataReader read = select.ExecuteReader();
                while (read.Read())
                {
                    double amount = Convert.ToDouble(read[0]);
                    if (amount < 0) debits -= amount; else credits += amount;
                }
                read.Close();
            }
            Assert.Equal(120.0, debits, 2);
            Assert.Equal(debits, credits, 2);

            cCustomer posted = new cCustomer(connection);
            posted.ContactID = contactId;
            posted.Refresh();
            Assert.Equal(120.0, posted.BalNow, 2);
        }

        /// <summary>
        /// A sales credit note first posted to a date with no open period (the screen says "Please
        /// change the Transaction Date") and then posted again on an open date lowers the customer's
        /// balance by its gross, as if posted once.
        /// </summary>
        [Fact]
        public void CreditNoteRepostedAfterAClosedPeriodLowersTheCustomerBalance()
        {
            string connection = CompanyFile.NewCompany("Credit Test Ltd");
            cCustomer customer = new cCustomer(connection);
            customer.Code = "ACME";
            customer.Name = "Acme Ltd";
            int contactId = customer.Save();

            appEngine engine = new appEngine(connection, true);
            cSalesInvoice invoice = engine.RaiseManualInvoice(InvoiceSubType.CreditNote);
            invoice.Contact.ContactID = contactId;
            CompanyFile.AddLine(engine, invoice, "4000", VatLedger.Vat_Ledger_Sales);
            invoice.TransDate = new DateTime(2000, 1, 1);

            Assert.Equal(1, engine.PostManualSalesInvoice(invoice, engine.LookupCodes.Counters.SalesCount, false));
            invoice.TransDate = new DateTime(2026, 3, 31);
            Assert.Equal(-1, engine.PostManualSalesInvoice(invoice, engine.LookupCodes.Counters.SalesCount, false));

            cCustomer posted = new cCustomer(connection);
            posted.ContactID = contactId;
            posted.Refresh();
            Assert.Equal(-120.0, posted.BalNow, 2);
        }
    }
}
