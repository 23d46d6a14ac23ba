/*
 * Saves and reads back a trading sales invoice with one goods line and a note, and records two
 * stock receipts into one bin, each on a fresh company file from CompanyFile.New. The invoice test
 * fills the header and line fields by hand, with 100 net, 20 VAT and 120 gross, and checks what
 * Refresh loads from the stored id. The stock test repeats the receipt steps for each quantity:
 * refresh the bin level, write the movement and audit rows, raise the level and save it.
 */
using System;
using System.IO;
using BRAROZO.Core.DataAccess;
using BRAROZO.SME;
using BRAROZO.SME.Invoice;
using BRAROZO.SME.Stock;
using Xunit;

namespace FinApp.Tests
{
    /// <summary>
    /// The saved queries of invoices (BRAROZO.SME.Invoice) and stock (BRAROZO.SME.Stock), run through the parts' own classes on a
    /// company file made by the program's new-company path, dataLayer.CreateNewDatabase.
    /// </summary>
    public class InvoiceStockQueriesTests
    {
        static readonly string Bin = Path.GetDirectoryName(typeof(InvoiceStockQueriesTests).Assembly.Location);

        [Fact]
        public void SalesInvoiceIsSavedWithItsHeaderLineAndNoteAndReadBack()
        {
            string conn = CompanyFile.New();
            var invoice = new cTradingInvoice(conn)
            {
                TransDate = new DateTime(2026, 3, 5), InvoiceNumber = 1001, InvoiceReference = "INV1001", Type = 1, SubType = 1,
                BaseInvoiceNet = 100, BaseVatTotal = 20, BaseInvoiceTotal = 120, ConvRate = 1
            };
            invoice.Contact.ContactID = 1;
            invoice.CurrCode.CurrencyCode = "GBP";
            // A price of 10 times a quantity of 10 matches the net of 100, and VAT of 20 at rate
            // 20 gives the gross of 120 set on the header.
            var line = new cGoodsLine(conn, VatLedger.Sales) { Invoice = invoice, BaseNet = 100, BaseVat = 20, BaseGross = 120, ConvRate = 1, VATRate = 20, Price = 10, Quantity = 10 };
            line.NominalAccount.AccountID = 4000;
            line.VATCode.Code = "1";
            line.CurrCode.CurrencyCode = "GBP";
            line.Stock.Code = "W1";
            line.Stock.Description = "Widget";
            line.Units.Unit = "each";
            invoice.Lines.Add(line);
            invoice.Narrative.Add(new cNote { Title = "Terms", Narrative = "30 days" });

            // Save returns the new invoice's id, which the read-back below uses.
            int id = invoice.Save();

            var stored = new cTradingInvoice(conn) { InvoiceID = id };
            stored.Refresh();
            Assert.Equal(120.0, stored.BaseInvoiceTotal);
            Assert.Equal("INV1001", stored.InvoiceReference);
            Assert.Equal(new DateTime(2026, 3, 5), stored.TransDate);
            var storedLine = (cGoodsLine)stored.Lines[0];
            Assert.Equal(10.0, storedLine.Quantity);
            Assert.Equal("Widget", storedLine.Description);
            Assert.Equal("30 days", ((cNote)stored.Narrative[0]).Narrative);
        }

        [Fact]
        public void StockReceiptsWriteTheirMovementsAndRaiseTheBinLevel()
        {
            string conn = CompanyFile.New();
            var item = new cStock(conn) { Code = "W1", Description = "Widget" };
            item.Save();
            var bin = new cBin(conn) { Description = "A1" };
            bin.Save();

            // Two receipts as appEngine.ReceiveGoods makes them: the first stores the bin's level, the second updates it.
            foreach (double qty in new[] { 12.0, 5.0 })
            {
                // A fresh level object is refreshed on each pass: the first pass finds no stored
                // level for the bin, the second loads the 12 saved before, so the level ends at 12
                // + 5 = 17.
                var level = new cStockLevel(conn) { Bin = bin, StockID = item.StockID };
                level.Refresh();
                // The movement and audit objects are not kept; the test relies on their
                // constructors storing the rows, as the count of two movements below shows.
                new stockTrans(conn, new DateTime(2026, 3, 6), "GRN1", bin.BinID, level.StockID, level.Code, level.Description, "8", "IN", qty, 1);
                new stockAudit(conn, new DateTime(2026, 3, 6), "GRN1", level.Bin.Description, level.Code, level.Description, "8", "IN", qty);
                level.CurrentLevel += qty;
                level.Save();
            }

            var stored = new cStockLevel(conn) { Bin = bin, StockID = item.StockID };
            stored.Refresh();
            Assert.Equal(17.0, stored.CurrentLevel);
            Assert.Equal("W1", stored.Code);
            Assert.Equal("A1", stored.Bin.Description);
            var moves = new StockTransList();
            moves.Populate(conn);
            Assert.Equal(2, moves.Count);
            // The movements are expected in the order written, so the second is the receipt of 5.
            Assert.Equal(5.0, ((stockTrans)moves[1]).Quantity);
        }
    }
}
