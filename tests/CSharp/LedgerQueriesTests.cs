/*
 * Posts ledger items and VAT transactions into a fresh company file through the ledger classes. It
 * then reads them back as grouped, per-batch and in-scope lists to check which rows the saved
 * queries return and how they total.
 */
using System;
using System.IO;
using BRAROZO.Core.DataAccess;
using BRAROZO.SME.Ledger;
using Xunit;

namespace FinApp.Tests
{
    /// <summary>
    /// The ledger part's own classes (BRAROZO.SME.Ledger) on a company file made by dataLayer.CreateNewDatabase, running
    /// the saved queries of the ledger and VAT postings.
    /// </summary>
    public class LedgerQueriesTests
    {
        /// <summary>
        /// Saves one posting on nominal account 7 with a fixed date, period and transaction type.
        /// Save must set a positive LedgerID.
        /// </summary>
        static void Post(string conn, string batch, double amount)
        {
            cLedgerItem item = new cLedgerItem(conn);
            item.NominalAccount.AccountID = 7;
            item.TransDate = new DateTime(2026, 3, 14);
            item.BatchRef = batch;
            item.BaseAmount = amount;
            item.ConversionRate = 1;
            item.TransactionType = 2;
            item.PeriodID = 4;
            item.Period = 4;
            item.Save();
            Assert.True(item.LedgerID > 0);
        }

        [Fact]
        public void NominalActivityShowsOneRowABatchWithItsTotal()
        {
            string conn = CompanyFile.New();
            // Batch S1 totals -100 + -20.5 = -120.5 over two postings, and S2 is one posting of
            // 30, so the grouped list has two rows.
            Post(conn, "S1", -100);
            Post(conn, "S1", -20.5);
            Post(conn, "S2", 30);

            cLedger grouped = new cLedger();
            grouped.Populate(conn, 7, true);
            Assert.Equal(2, grouped.Count);
            Assert.Equal(-120.5, grouped[0].BaseAmount);
            Assert.Equal(2, grouped[0].CountTrans);

            cLedger batch = new cLedger();
            // This overload filters by batch reference and returns the two S1 postings one by one.
            batch.Populate(conn, 7, "S1");
            Assert.Equal(2, batch.Count);
        }

        static void Vat(string conn, int line, string code, double net, double vat)
        {
            cVatTrans trans = new cVatTrans(conn);
            trans.NewRecord = true;
            trans.InvoiceID = 5;
            trans.InvoiceLine = line;
            trans.VATCode.Code = code;
            trans.InvNet = net;
            trans.InvVAT = vat;
            trans.VatLedger = 2;
            trans.TransDate = new DateTime(2026, 3, 14);
            trans.Period = new DateTime(2026, 3, 31);
            trans.BatchRef = "S1";
            trans.Save();
        }

        [Fact]
        public void OutOfScopeVatIsLeftOutOfTheInScopeList()
        {
            string conn = CompanyFile.New();
            Vat(conn, 1, "1", 100, 20);
            // The second invoice line uses code 9 with no VAT, so the in-scope list keeps only the
            // code 1 line with its 20 of VAT.
            Vat(conn, 2, "9", 50, 0);

            cVatList inScope = new cVatList();
            inScope.Populate(conn, false, false);
            Assert.Equal(1, inScope.Count);
            Assert.Equal(20.0, ((cVatTrans)inScope[0]).InvVAT);
            Assert.Equal(new DateTime(2026, 3, 31), ((cVatTrans)inScope[0]).Period);
        }
    }
}
