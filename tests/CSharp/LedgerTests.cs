/*
 * Saves nominal ledger postings, a journal item and paid VAT transactions into fresh company
 * files, then reads them back through cLedger and cVatList. The tests check that every saved field
 * comes back and that a Refresh followed by Save updates the same row without losing batch, period
 * and VAT code. They also check that AfterSave is raised once and that the VAT return boxes come
 * from the paid amounts.
 */
using System;
using System.IO;
using BRAROZO.Core.DataAccess;
using BRAROZO.SME;
using BRAROZO.SME.Ledger;
using Xunit;

namespace FinApp.Tests
{
    /// <summary>
    /// Ledger (BRAROZO.SME.Ledger): a nominal ledger posting saved and read back through its own classes, on a
    /// company file made by dataLayer.CreateNewDatabase.
    /// </summary>
    public class LedgerTests
    {
        [Fact]
        public void LedgerPostingIsSavedAndReadBack()
        {
            string company = CompanyFile.New();
            cLedgerItem item = new cLedgerItem(company);
            item.NominalAccount.AccountID = 12;
            item.TransDate = new DateTime(2026, 3, 31);
            item.LedgerRef = "INV0001";
            item.BatchRef = "B17";
            item.BaseAmount = -120.5;
            item.CurrencyCode.CurrencyCode = "GBP";
            item.TransactionNumber = 5;
            item.TransactionType = 2;
            item.Period = 3;
            item.PeriodID = 3;
            // Save returns the row's ID, and the test expects an empty Message on success.
            int id = item.Save();
            Assert.Equal("", item.Message);
            Assert.True(id > 0);

            cLedger ledger = new cLedger();
            ledger.Populate(company, 12, false);
            Assert.Equal(1, ledger.Count);
            cLedgerItem read = ledger[0];
            Assert.Equal(id, read.LedgerID);
            // Only the date part is compared, so any time stored with it is ignored.
            Assert.Equal(new DateTime(2026, 3, 31), read.TransDate.Date);
            Assert.Equal("INV0001", read.LedgerRef);
            Assert.Equal("B17", read.BatchRef);
            Assert.Equal(-120.5, read.BaseAmount);
            Assert.Equal("GBP", read.CurrencyCode.CurrencyCode);
            Assert.Equal(5, read.TransactionNumber);
            Assert.Equal(3, read.Period);
        }

        [Fact]
        public void RefreshedPostingKeepsItsBatchPeriodAndVatCodeWhenSaved()
        {
            string company = CompanyFile.New();
            cLedgerItem item = new cLedgerItem(company);
            item.NominalAccount.AccountID = 12;
            item.BatchRef = "B17";
            item.Period = 3;
            // Period 3 and PeriodID 4 differ, so the check below shows that PeriodID itself was
            // kept.
            item.PeriodID = 4;
            item.VatCodeID = 2;
            int id = item.Save();

            cLedgerItem edit = new cLedgerItem(company);
            edit.LedgerID = id;
            // Refresh loads the saved row by LedgerID. The Save that follows must update that row
            // and return the same ID rather than add another.
            edit.Refresh();
            edit.UserReference = "edited";
            Assert.Equal(id, edit.Save());
            Assert.Equal("", edit.Message);

            cLedger ledger = new cLedger();
            ledger.Populate(company, 12, false);
            cLedgerItem read = ledger[0];
            Assert.Equal("edited", read.UserReference);
            Assert.Equal("B17", read.BatchRef);
            Assert.Equal(4, read.PeriodID);
            Assert.Equal(2, read.VatCodeID);
        }

        [Fact]
        public void SavingAJournalItemRaisesItsAfterSave()
        {
            cJournalItem item = new cJournalItem(CompanyFile.New());
            item.NominalAccount.AccountID = 12;
            int saved = 0;
            // The handler counts each raise, and exactly one is expected for one Save.
            item.AfterSave += delegate { saved++; };
            Assert.True(item.Save() > 0);
            Assert.Equal(1, saved);
        }

        /// <summary>
        /// Records a paid VAT transaction under code 1 on the given VAT ledger, in the open period,
        /// with the reference R followed by the ledger number.
        /// </summary>
        static void PayVat(string company, int ledger, double vat, double net)
        {
            cVatTrans trans = new cVatTrans(company);
            trans.VATCode.Code = "1";
            trans.VatLedger = ledger;
            trans.VATPaid = vat;
            trans.NetPaid = net;
            trans.TransDate = new DateTime(2026, 2, 10);
            trans.Period = vatTransPeriod.DefaultPeriodMaxDate;
            trans.Reference = "R" + ledger;
            trans.BatchRef = "B1";
            trans.NewRecord = true;
            trans.Save();
            Assert.Equal("", trans.Message);
        }

        [Fact]
        public void VatReturnBoxesComeFromThePaidVatTransactions()
        {
            string company = CompanyFile.New();
            PayVat(company, 2, 20, 100);    // a sale
            PayVat(company, 1, 5.004, 25);  // a purchase

            cVatList list = new cVatList();
            list.ConnectionBroker = company;
            // ConnectionBroker is set before GetVATStats is called on the two populated
            // transactions.
            list.Populate(company, false, true);
            Assert.Equal(2, list.Count);
            Assert.True(list.GetVATStats());
            Assert.Equal(20.0, list.StatsBox1);
            // The sale's VAT of 20 fills boxes 1 and 3, and the purchase VAT of 5.004 shows in box
            // 4 as exactly 5.0. Box 5 is 20 - 5 = 15, and boxes 6 and 7 hold the net amounts 100
            // and 25.
            Assert.Equal(20.0, list.StatsBox3);
            Assert.Equal(5.0, list.StatsBox4);
            Assert.Equal(15.0, list.StatsBox5);
            Assert.Equal(100.0, list.StatsBox6);
            Assert.Equal(25.0, list.StatsBox7);
        }
    }
}
