/*
 * Exercises sales invoices, quotes and their lists against fresh company files from
 * CompanyFile.New. The tests cover saving and reloading with totals, cancelling a line edit, a
 * list meeting an unreadable stored value, quote lines kept apart from invoice lines, and a
 * pessimistic save refused after another copy changed the quote. Line builds the invoice lines the
 * tests share. Each test sets the header's date, type, rate 1 and GBP before saving, then reads
 * back through a new object by the returned id.
 */
using System;
using System.IO;
using BRAROZO.Core.DataAccess;
using BRAROZO.SME;
using BRAROZO.SME.Contact;
using BRAROZO.SME.Invoice;
using Xunit;

namespace FinApp.Tests
{
    /// <summary>
    /// Invoice (BRAROZO.SME.Invoice): a sales invoice with two lines saved and reloaded with its totals through
    /// its own classes, on a company file made by dataLayer.CreateNewDatabase.
    /// </summary>
    public class InvoiceTests
    {
        /// <summary>
        /// Builds an unsaved sales-ledger line on the given account with VAT code 1 at rate 20 in
        /// GBP, and gross set to net plus VAT, for example 50.25 + 10.05 = 60.30. The VAT passed in
        /// is used as given, not worked out from the rate.
        /// </summary>
        static cTransactionLine Line(string company, int account, double net, double vat)
        {
            cTransactionLine line = new cTransactionLine(company, VatLedger.Sales);
            line.NominalAccount.AccountID = account;
            line.VATCode.Code = "1";
            line.VATRate = 20;
            line.CurrCode.CurrencyCode = "GBP";
            line.BaseNet = net;
            line.BaseVat = vat;
            line.BaseGross = net + vat;
            return line;
        }

        [Fact]
        public void InvoiceWithTwoLinesIsSavedAndReloadedWithItsTotals()
        {
            string company = CompanyFile.New();
            cCustomer customer = new cCustomer(company);
            customer.Code = "ACME";
            customer.Name = "Acme Ltd";
            cAddress address = new cAddress(company);
            address.Address1 = "1 High Street";
            customer.Addresses.Add(address);
            int contactId = customer.Save();

            cSalesInvoice invoice = new cSalesInvoice(company);
            invoice.Contact.ContactID = contactId;
            invoice.TransDate = new DateTime(2026, 3, 31);
            invoice.Reference = "INV0001";
            invoice.Type = (int)InvoiceType.TradingInvoice;
            invoice.SubType = (int)InvoiceSubType.Invoice;
            invoice.ConvRate = 1;
            invoice.CurrCode.CurrencyCode = "GBP";
            invoice.Lines.Add(Line(company, 4000, 100, 20));
            invoice.Lines.Add(Line(company, 4010, 50.25, 10.05));
            // TotalInvoice sums the lines into the header: net 100 + 50.25 = 150.25, VAT 20 +
            // 10.05 = 30.05 and total 180.30, the values checked after reloading.
            invoice.TotalInvoice();
            int id = invoice.Save();
            // An empty Message on the invoice and on its second line means Save reported no error
            // for either.
            Assert.Equal("", invoice.Message);
            Assert.Equal("", ((cTransactionLine)invoice.Lines[1]).Message);
            Assert.True(id > 0);

            cSalesInvoice read = new cSalesInvoice(company);
            read.InvoiceID = id;
            read.Refresh();
            Assert.Equal("", read.Message);
            Assert.Equal("INV0001", read.Reference);
            // Refresh fills the contact code from the saved customer through the stored contact
            // id; the code was never set on the invoice itself.
            Assert.Equal("ACME", read.Contact.Code);
            Assert.Equal(150.25, read.BaseInvoiceNet, 2);
            Assert.Equal(30.05, read.BaseVatTotal, 2);
            Assert.Equal(180.30, read.BaseInvoiceTotal, 2);
            Assert.Equal(2, read.Lines.Count);
            cTransactionLine second = (cTransactionLine)read.Lines[1];
            Assert.Equal(4010, second.NominalAccount.AccountID);
            Assert.Equal(60.30, second.BaseGross, 2);
            Assert.Equal("1", second.VATCode.Code);
        }

        [Fact]
        public void LineEditCancelledBeforeSavingKeepsItsAmount()
        {
            string company = CompanyFile.New();
            cSalesInvoice invoice = new cSalesInvoice(company);
            invoice.TransDate = new DateTime(2026, 3, 31);
            invoice.Type = (int)InvoiceType.TradingInvoice;
            invoice.ConvRate = 1;
            invoice.CurrCode.CurrencyCode = "GBP";
            cTransactionLine line = Line(company, 4000, 100, 20);
            invoice.Lines.Add(line);
            // BeginEdit keeps the line's values, so CancelEdit brings net back from 999 to 100
            // before TotalInvoice and Save, and 100 is what gets stored.
            line.BeginEdit();
            line.BaseNet = 999;
            line.CancelEdit();
            invoice.TotalInvoice();
            int id = invoice.Save();

            cSalesInvoice read = new cSalesInvoice(company);
            read.InvoiceID = id;
            read.Refresh();
            Assert.Equal(100, ((cTransactionLine)read.Lines[0]).BaseNet, 2);
            Assert.Equal(100, read.BaseInvoiceNet, 2);
        }

        [Fact]
        public void SalesInvoiceListReportsARowItCannotRead()
        {
            string company = CompanyFile.New();
            int id = 0;
            for (int i = 0; i < 2; i++)
            {
                cSalesInvoice invoice = new cSalesInvoice(company);
                invoice.TransDate = new DateTime(2026, 3, 31);
                invoice.Type = (int)InvoiceType.TradingInvoice;
                invoice.ConvRate = 1;
                invoice.CurrCode.CurrencyCode = "GBP";
                invoice.Lines.Add(Line(company, 4000, 100, 20));
                invoice.TotalInvoice();
                id = invoice.Save();
            }
            using (System.Data.OleDb.OleDbConnection conn = new System.Data.OleDb.OleDbConnection(company))
            {
                conn.Open();
                // BasePaid of the last invoice saved is set to NULL directly, giving the list a
                // row whose value it cannot convert.
                new System.Data.OleDb.OleDbCommand("UPDATE tblInvoice SET BasePaid = NULL WHERE InvoiceID = " + id, conn).ExecuteNonQuery();
            }

            // As the sales invoice list screen fills its grid.
            cSalesInvoiceList list = new cSalesInvoiceList();
            // Populate is expected to let the FormatException reach the caller.
            Assert.Throws<FormatException>(() => list.Populate(company));
        }

        [Fact]
        public void QuoteIsReadBackByItsRefreshAndByTheQuoteList()
        {
            string company = CompanyFile.New();
            cCustomer customer = new cCustomer(company);
            customer.Code = "ACME";
            customer.Name = "Acme Ltd";
            cQuote quote = new cQuote(company);
            // Save returns the customer's id, which becomes the quote's contact.
            quote.Contact.ContactID = customer.Save();
            quote.TransDate = new DateTime(2026, 3, 31);
            quote.Type = cQuote.Quote;
            quote.ConvRate = 1;
            quote.CurrCode.CurrencyCode = "GBP";
            quote.Reference = "Q0001";
            int id = quote.Save();

            cQuote read = new cQuote(company);
            read.QuoteID = id;
            read.Refresh();
            Assert.Equal("", read.Message);
            Assert.Equal("Q0001", read.Reference);
            Assert.Equal("ACME", read.Contact.Code);
            cQuoteList list = new cQuoteList();
            list.Populate(company);
            Assert.Equal(1, list.Count);
        }

        [Fact]
        public void QuoteLineIsSavedWithItsQuoteAndLeavesTheInvoiceLinesAlone()
        {
            string company = CompanyFile.New();
            cSalesInvoice invoice = new cSalesInvoice(company);
            invoice.TransDate = new DateTime(2026, 3, 31);
            invoice.Type = (int)InvoiceType.TradingInvoice;
            invoice.ConvRate = 1;
            invoice.CurrCode.CurrencyCode = "GBP";
            invoice.Lines.Add(Line(company, 4000, 100, 20));
            invoice.TotalInvoice();
            int invoiceId = invoice.Save();

            cQuote quote = new cQuote(company);
            quote.TransDate = new DateTime(2026, 3, 31);
            quote.Type = cQuote.Quote;
            quote.ConvRate = 1;
            quote.CurrCode.CurrencyCode = "GBP";
            cQuoteLine line = new cQuoteLine(company, VatLedger.SL);
            line.NominalAccount.AccountID = 4010;
            line.VATCode.Code = "1";
            line.CurrCode.CurrencyCode = "GBP";
            line.BaseNet = 50;
            line.BaseVat = 10;
            line.BaseGross = 60;
            quote.Lines.Add(line);
            int quoteId = quote.Save();
            // Saved again after an edit, as a stored quote line is.
            line.BaseNet = 40;
            quote.Save();
            Assert.Equal("", line.Message);

            cQuote read = new cQuote(company);
            read.QuoteID = quoteId;
            read.Refresh();
            Assert.Equal(1, read.Lines.Count);
            Assert.Equal(40, ((cQuoteLine)read.Lines[0]).BaseNet, 2);
            Assert.Equal(4010, ((cQuoteLine)read.Lines[0]).NominalAccount.AccountID);
            cSalesInvoice stored = new cSalesInvoice(company);
            stored.InvoiceID = invoiceId;
            stored.Refresh();
            // The invoice saved first still has its single line with net 100, showing the quote's
            // saves did not touch invoice lines.
            Assert.Equal(1, stored.Lines.Count);
            Assert.Equal(100, ((cTransactionLine)stored.Lines[0]).BaseNet, 2);
        }

        [Fact]
        public void PessimisticSaveOfAQuoteChangedSinceItWasReadIsRefused()
        {
            string company = CompanyFile.New();
            cQuote quote = new cQuote(company);
            quote.TransDate = new DateTime(2026, 3, 31);
            quote.Type = cQuote.Quote;
            quote.ConvRate = 1;
            quote.CurrCode.CurrencyCode = "GBP";
            quote.Reference = "FIRST";
            int id = quote.Save();

            // Two users read the quote; the second changes it a second later.
            Func<cQuote> read = () =>
            {
                cQuote copy = new cQuote(company);
                copy.QuoteID = id;
                copy.Refresh();
                return copy;
            };
            cQuote mine = read();
            cQuote theirs = read();
            // Sleeping 1.1 seconds puts the other user's save a second or more after both reads,
            // which the check on the pessimistic save below depends on.
            System.Threading.Thread.Sleep(1100);
            theirs.Reference = "THEIRS";
            theirs.Save();

            // With Pessimistic set, Save checks against the stored quote and refuses, because this
            // copy was read before the other user's change. It reports the refusal in Message and
            // leaves "THEIRS" stored.
            mine.Pessimistic = true;
            mine.Reference = "MINE";
            mine.Save();
            Assert.Equal("A newer version of this quote exists in database", mine.Message);
            Assert.Equal("THEIRS", read().Reference);

            // A copy read after that change saves.
            cQuote fresh = read();
            fresh.Pessimistic = true;
            fresh.Reference = "FRESH";
            fresh.Save();
            Assert.Equal("FRESH", read().Reference);
        }
    }
}
