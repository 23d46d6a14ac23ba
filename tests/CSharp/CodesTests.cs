/*
 * Each test makes a new company file with CompanyFile.New, writes one code object through its own
 * class, and reads it back through a second instance. Because that instance is new, the values
 * come from the database and not from the object in memory. Saving twice checks that the second
 * Save updates the row. Calling Refresh after setting a key (AccountID or Code) loads that row.
 * Other tests cover counters, a stock unit refreshed before any row exists, the AfterSave event of
 * a nominal mapping, and filling a nominal list by group.
 */
using System;
using System.IO;
using BRAROZO.Core.DataAccess;
using BRAROZO.SME.Codes;
using Xunit;

namespace FinApp.Tests
{
    /// <summary>
    /// Codes (BRAROZO.SME.Codes): a nominal account and a VAT code saved and read back through their own
    /// classes, on a company file made by dataLayer.CreateNewDatabase.
    /// </summary>
    public class CodesTests
    {
        [Fact]
        public void NominalAccountIsSavedAndReadBack()
        {
            string company = CompanyFile.New();
            cNominalAccount account = new cNominalAccount(company);
            account.AnalysisCode = "4999";
            account.Description = "Sundry sales";
            account.Group = "T";
            account.SubGroup = "A";
            account.InternalNo = 4999;
            account.NominalSet = 1;
            account.VATCode = 1;
            account.Assigned = true;
            // Save returns the account's id; an empty Message means no error was recorded during
            // the insert.
            int id = account.Save();
            Assert.Equal("", account.Message);
            Assert.True(id > 0);

            // A second save of the same account updates it rather than adding another.
            account.Description = "Other sales";
            // Getting the same id back shows the second save updated the existing row instead of
            // inserting another.
            Assert.Equal(id, account.Save());

            // A separate instance is used so the asserts read what was stored, not the fields set
            // above.
            cNominalAccount read = new cNominalAccount(company);
            read.AccountID = id;
            read.Refresh();
            Assert.Equal("4999", read.AnalysisCode);
            Assert.Equal("Other sales", read.Description);
            Assert.Equal("T", read.Group);
            Assert.Equal(1, read.VATCode);
            Assert.True(read.Assigned);
        }

        [Fact]
        public void VatCodeIsSavedAndReadBack()
        {
            string company = CompanyFile.New();
            cVATCode vat = new cVATCode(company);
            vat.Code = "9";
            vat.Description = "Reduced rate";
            vat.Rate = 12.5;
            // The VAT code is read back below by its text Code, not by a numeric id.
            vat.Save();
            Assert.Equal("", vat.Message);

            vat.Rate = 5;
            // Saved a second time with a new rate; the read-back expects IsNew false and a rate of
            // 5, so this save updated the row written above.
            vat.Save();

            cVATCode read = new cVATCode(company);
            read.Code = "9";
            read.Refresh();
            Assert.False(read.IsNew);
            Assert.Equal("Reduced rate", read.Description);
            Assert.Equal(5.0, read.Rate);
        }

        [Fact]
        public void CountersAreSavedAndReadBack()
        {
            string company = CompanyFile.New();
            cCounters counters = new cCounters(company);
            // Initialise runs before any field is set; PurchCount is never set here, yet it is
            // expected to read back as 1.
            counters.Initialise();
            counters.SalesCount = 7;
            counters.LedgerTransNo = 42;
            // ReviewDate is compared as a whole DateTime, so it must come back from the store
            // unchanged.
            counters.ReviewDate = new DateTime(2026, 3, 31);
            counters.Save();

            cCounters read = new cCounters(company);
            read.Refresh();
            Assert.Equal("", read.Message);
            Assert.Equal(7, read.SalesCount);
            Assert.Equal(42, read.LedgerTransNo);
            Assert.Equal(1, read.PurchCount);
            Assert.Equal(new DateTime(2026, 3, 31), read.ReviewDate);
        }

        [Fact]
        public void NewStockUnitWithNoRowIsStillInsertedAfterRefresh()
        {
            string company = CompanyFile.New();
            cStockUnit unit = new cStockUnit(company);
            unit.Code = 999;
            unit.Unit = "Crate";
            // Refresh on a code that has no row yet must not make the unit look already stored;
            // the Save after it is still expected to insert it.
            unit.Refresh();
            unit.Save();

            cStockUnitList read = new cStockUnitList();
            read.Populate(company);
            bool inserted = false;
            foreach (cStockUnit u in read)
                inserted |= u.Unit == "Crate";
            Assert.True(inserted);
        }

        [Fact]
        public void NominalMappingSaveTellsAfterSaveHandlersAndWritesTheRow()
        {
            string company = CompanyFile.New();
            cNominalMapping mapping = new cNominalMapping(company);
            mapping.TAFCode = "T100";
            mapping.BKNominalCode = "4000";
            mapping.BKNominalID = 12;
            mapping.BKNominalCodeDesc = "Sales";
            object saved = null;
            // The handler receives the saved object as IEditableObject; Assert.Same then requires
            // it to be this exact mapping instance.
            mapping.AfterSave += delegate(System.ComponentModel.IEditableObject code) { saved = code; };
            mapping.Save();
            Assert.Same(mapping, saved);

            cNominalMappingList read = new cNominalMappingList();
            read.Populate(company);
            // The list is indexed by TAFCode, so read["T100"] finds the row that Save wrote.
            Assert.Equal("4000", read["T100"].BKNominalCode);
        }

        [Fact]
        public void NominalListByGroupOnlyListsTheGroupsAccounts()
        {
            string company = CompanyFile.New();
            // Two accounts in group T, one in sub-group A (code 49A) and one in sub-group B (code
            // 49B).
            foreach (string sub in new[] { "A", "B" })
            {
                cNominalAccount account = new cNominalAccount(company);
                account.AnalysisCode = "49" + sub;
                account.Description = "Sales " + sub;
                account.Group = "T";
                account.SubGroup = sub;
                account.NominalSet = 1;
                account.Save();
            }

            // As when a nominal group header is deleted: the group's accounts of every sub-group.
            cNominalList list = new cNominalList();
            // Filling the list with the group alone is expected to return the accounts of both
            // sub-groups, so Count must be 2.
            list.Populate(company, "T");
            Assert.Equal(2, list.Count);
        }
    }
}
