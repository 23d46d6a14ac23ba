/*
 * Posts three invoices for two contacts saved without addresses on a new company: a manual sales
 * invoice, a service invoice and a purchase invoice, each through the engine's posting calls. It
 * then checks that the sales day book lists the two sales invoices in that order and the purchase
 * day book has only the purchase. It also checks that the audit trail has an entry of the matching
 * transaction type for each contact code. Post fills in the shared header and one line before each
 * posting call.
 */
using System;
using System.Data;
using System.IO;
using System.Linq;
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
    /// Day books (BRAROZO.SME.Invoice DaybookInvoiceReports) and the audit trail (BRAROZO.SME.Financials.BusinessLogic cAuditTrailList) after a
    /// manual sales invoice, a service invoice and a purchase invoice posted through appEngine as
    /// the invoice screens post them, for contacts saved with no address.
    /// </summary>
    public class DaybookTests
    {
        /// <summary>
        /// Dates the header 31 March 2026 in GBP at rate 1, with the contact's id and code and a
        /// reference of the code plus "1". It then sets a line on the given nominal with VAT code 1
        /// and net 100. With no line passed it adds a new one for the ledger, while a passed line
        /// must already be on the invoice. VAT comes from the line's own default before gross is
        /// summed, so TotalInvoice runs last over finished lines.
        /// </summary>
        private static void Post(appEngine engine, cTransaction invoice, cContact contact, VatLedger ledger, string nominal, cTransactionLine line = null)
        {
            invoice.TransDate = new DateTime(2026, 3, 31);
            invoice.CurrCode = engine.GetCurrencyCode("GBP");
            invoice.ConvRate = 1;
            invoice.Contact.ContactID = contact.ContactID;
            invoice.Contact.Code = contact.Code;
            invoice.Reference = contact.Code + "1";
            if (line == null)
                invoice.Lines.Add(line = new cTransactionLine(engine.ConnectionBroker, ledger));
            line.NominalAccount = engine.GetNominalAccount(nominal);
            line.VATCode = engine.GetVatCode(1);
            line.BaseNet = 100;
            line.BaseVat = line.DefaultVatAmount;
            line.BaseGross = line.BaseNet + line.BaseVat;
            invoice.TotalInvoice();
        }

        [Fact]
        public void DayBooksAndAuditTrailShowThePostedInvoices()
        {
            string connection = CompanyFile.NewCompany("Daybook Test Ltd");
            cCustomer customer = new cCustomer(connection);
            customer.Code = "ALPHA";
            customer.Name = "Alpha Stores";
            customer.Save();
            cSupplier supplier = new cSupplier(connection);
            supplier.Code = "DELTA";
            supplier.Name = "Delta Parts";
            supplier.Save();

            appEngine engine = new appEngine(connection, true);
            cSalesInvoice sale = engine.RaiseManualInvoice(InvoiceSubType.Regular);
            Post(engine, sale, customer, VatLedger.Vat_Ledger_Sales, "4000");
            // As in the posting tests, -1 marks a committed posting, and each of the three
            // postings must return it.
            Assert.Equal(-1, engine.PostManualSalesInvoice(sale, 1, false));
            // A service invoice, as its screen posts it: a line for an item described but not stocked.
            cServiceInvoice service = engine.RaiseServiceInvoice(InvoiceType.SalesService, InvoiceSubType.Regular);
            // The service line is tied to its invoice and added before Post is handed it, so Post
            // fills this line instead of adding a second one.
            cServiceLine item = new cServiceLine(engine.ConnectionBroker, VatLedger.Vat_Ledger_Sales);
            item.Invoice = service;
            item.Stock.Description = "Consulting";
            service.Lines.Add(item);
            Post(engine, service, customer, VatLedger.Vat_Ledger_Sales, "4000", item);
            Assert.Equal(-1, engine.PostServiceInvoice(service, 2));
            cPurchaseInvoice purchase = engine.RaisePurchaseInvoice(InvoiceSubType.Regular);
            Post(engine, purchase, supplier, VatLedger.Vat_Ledger_Purchases, "5000");
            Assert.Equal(-1, engine.PostPurchaseInvoice(purchase, 1, false));

            DataTable sold = new DaybookInvoiceReports(connection, DaybookInvoiceReports.DaybookLedger.DaybookLedger_Sales).DataTable;
            // The sales day book must hold exactly these two ids, in this order; the purchase day
            // book below must hold a single row.
            Assert.Equal(new[] { sale.InvoiceID, service.InvoiceID }, sold.Rows.Cast<DataRow>().Select(r => Convert.ToInt32(r["InvoiceID"])));
            DataRow bought = new DaybookInvoiceReports(connection, DaybookInvoiceReports.DaybookLedger.DaybookLedger_Purchase).DataTable.Rows.Cast<DataRow>().Single();
            Assert.Equal(purchase.InvoiceID, Convert.ToInt32(bought["InvoiceID"]));

            cAuditTrailList audit = new cAuditTrailList();
            audit.Populate(connection);
            // The audit list is cast to auditTrail entries so each one's code and type can be
            // matched.
            auditTrail[] lines = audit.Cast<auditTrail>().ToArray();
            Assert.Contains(lines, a => a.RecordCode == "ALPHA" && a.RecordType == (int)TransactionType.SalesManual);
            Assert.Contains(lines, a => a.RecordCode == "ALPHA" && a.RecordType == (int)TransactionType.SalesInvoice);
            Assert.Contains(lines, a => a.RecordCode == "DELTA" && a.RecordType == (int)TransactionType.PurchaseInvoice);
        }
    }
}
