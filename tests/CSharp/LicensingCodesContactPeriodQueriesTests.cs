/*
 * Builds central and company files from the shipped schema, data and query files that sit next to
 * the test assembly. It then drives licensing, backups, nominal accounts, balances, suppliers and
 * periods through their own classes. Each test makes its own file in a random temporary folder, so
 * no state passes between tests. Some tests write rows directly with SQL and then read results
 * back through the classes, checking which rows the saved queries include.
 */
using System;
using System.Data.OleDb;
using System.IO;
using System.Linq;
using BRAROZO.Core.DataAccess;
using BRAROZO.SME;
using BRAROZO.SME.Codes;
using BRAROZO.SME.Contact;
using BRAROZO.SME.Licensing;
using BRAROZO.SME.Period;
using Xunit;

namespace FinApp.Tests
{
    /// <summary>
    /// The saved queries of bk.dat and of the codes, contact and period parts, run through the parts' own classes on
    /// files made by dataLayer.CreateNewDatabase from the shipped schema, data and query files.
    /// </summary>
    public class LicensingCodesContactPeriodQueriesTests
    {
        /// <summary>
        /// This is the folder of the test assembly, where the shipped schema, data and query files
        /// must be.
        /// </summary>
        static readonly string Bin = Path.GetDirectoryName(typeof(LicensingCodesContactPeriodQueriesTests).Assembly.Location);

        static string NewFile(string name, string schema, string data, string queries)
        {
            string dir = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
            Directory.CreateDirectory(dir);
            string file = Path.Combine(dir, name);
            dataLayer.CreateNewDatabase(file, "", Path.Combine(Bin, schema), Path.Combine(Bin, data), Path.Combine(Bin, queries));
            // The connection string ends with a semicolon after the file path.
            return GLOBALS.DBProvider + file + ";";
        }

        static string NewCentralFile() { return NewFile("bk.dat", "central_schema.xsd", "central_data.xml", "central_query.xml"); }
        static string NewCompanyFile() { return NewFile("Books.mdb", "financials_schema.xsd", "financials_data.xml", "financials_query.xml"); }

        [Fact]
        public void CompanyTakesAndGivesBackTheEvaluationLicence()
        {
            string conn = NewCentralFile();
            var licence = new License { ConnectionString = conn };
            licence.InsertGraceLicence(5);
            // The licence ID is set before TakeLicense, and Populate(1) below reads the companies
            // under that same ID.
            licence.LicenceID = 1;
            var company = new Company { CompanyName = "Acme", DataPath = "/data/acme.mdb" };
            licence.TakeLicense(company);

            var companies = new Companies { ConnectionString = conn };
            companies.Populate(1);
            Assert.Equal("Acme", companies.Cast<Company>().Single().CompanyName);
            // The stamp read back must equal the one on the object passed to TakeLicense.
            Assert.Equal(company.CompanyStamp, companies.Cast<Company>().Single().CompanyStamp);

            licence.GiveLicense(company);
            companies.Populate(1);
            // After GiveLicense, the company no longer appears under ID 1.
            Assert.Empty(companies);
        }

        [Fact]
        public void BackupsAreNumberedInTurnAndUpdatedByNumber()
        {
            string conn = NewCentralFile();
            new BackupDetails { CompanyID = 3, FilePath = "/b/1.zip", CreationDate = new DateTime(2026, 1, 1) }.Save(conn);
            new BackupDetails { CompanyID = 3, FilePath = "/b/2.zip", CreationDate = new DateTime(2026, 2, 1) }.Save(conn);
            // With no BackupID, the first two saves get IDs 1 and 2. This third save carries
            // BackupID 2, so it replaces that row's path and date instead of adding a third row.
            new BackupDetails { CompanyID = 3, FilePath = "/b/2b.zip", CreationDate = new DateTime(2026, 2, 2), BackupID = 2 }.Save(conn);

            var backups = new BackupDetailsList();
            backups.Populate(conn, 3);
            // The list is sorted by ID so the checks don't depend on the order Populate returns.
            var list = backups.Cast<BackupDetails>().OrderBy(b => b.BackupID).ToList();
            Assert.Equal(new[] { 1, 2 }, list.Select(b => b.BackupID));
            Assert.Equal("/b/2b.zip", list[1].FilePath);
            Assert.Equal(new DateTime(2026, 2, 2), list[1].CreationDate);
        }

        [Fact]
        public void NominalAccountIsSavedRenamedAndDeletedFromTheActiveList()
        {
            string conn = NewCompanyFile();
            var account = new cNominalAccount(conn) { AnalysisCode = "9990", Description = "Float", Group = "D", SubGroup = "F", VATCode = 9 };
            int id = account.Save();
            Assert.True(id > 0, account.Message);
            account.Description = "Petty cash";
            account.Save();

            var read = new cNominalAccount(conn) { AccountID = id };
            read.Refresh();
            Assert.Equal("Petty cash", read.Description);
            Assert.Equal(9, read.VATCode);

            // Delete leaves the account out of the active list (true) but still in the full list
            // (false), so the row stays in the table.
            read.Delete();
            var active = new cNominalList();
            active.Populate(conn, true);
            var all = new cNominalList();
            all.Populate(conn, false);
            Assert.DoesNotContain(active.Cast<cNominalAccount>(), a => a.AccountID == id);
            Assert.Contains(all.Cast<cNominalAccount>(), a => a.AccountID == id);
        }

        [Fact]
        public void YearBalanceTakesYearEndJournalsOnlyWhenAsked()
        {
            string conn = NewCompanyFile();
            int id = new cNominalAccount(conn) { AnalysisCode = "4000", Description = "Sales", Group = "B", SubGroup = "A" }.Save();
            using (var c = new OleDbConnection(conn))
            {
                c.Open();
                new OleDbCommand("INSERT INTO tblPeriod (PeriodID, PeriodNo, PeriodYearID) VALUES (1, 1, 1)", c).ExecuteNonQuery();
                // a sale (type 2) and a year-end journal (type 22) in period 1
                new OleDbCommand("INSERT INTO tblNominalLedger (LedgerID, NominalID, PeriodID, TransType, BaseAmount) VALUES (1, " + id + ", 1, 2, -100)", c).ExecuteNonQuery();
                new OleDbCommand("INSERT INTO tblNominalLedger (LedgerID, NominalID, PeriodID, TransType, BaseAmount) VALUES (2, " + id + ", 1, 22, 100)", c).ExecuteNonQuery();
            }

            // Without year-end journals the balance is the sale alone, -100. With them it adds the
            // type 22 journal, giving -100 + 100 = 0.
            Assert.Equal(-100, new cNominalAccountBalance(conn, 1, id, false, false).NomBalance);
            Assert.Equal(0, new cNominalAccountBalance(conn, 1, id, false, true).NomBalance);
        }

        [Fact]
        public void SupplierIsSavedWithItsAddressReadBackAndDeleted()
        {
            string conn = NewCompanyFile();
            var supplier = new cSupplier(conn) { Code = "SUP1", Name = "Supplies Ltd" };
            supplier.Addresses.Add(new cAddress(conn) { Description = "Main", Town = "Leeds" });
            int id = supplier.Save();
            Assert.True(id > 0, supplier.Message);

            var read = new cSupplier(conn) { ContactID = id };
            read.Refresh();
            Assert.Equal("Supplies Ltd", read.Name);
            // Refresh also loads the address saved with the supplier.
            Assert.Equal("Leeds", ((cAddress)read.Addresses[0]).Town);

            read.Delete();
            var suppliers = new cSupplierList();
            suppliers.Populate(conn);
            // The new file's shipped data is expected to hold no other supplier, so the list is
            // empty once this one is deleted.
            Assert.Empty(suppliers);
        }

        [Fact]
        public void EndingTheSalesPeriodMovesOnlyTheSalesLedgerOn()
        {
            string conn = NewCompanyFile();
            new cPeriod(conn) { PeriodYearID = 1, PeriodStartDate = new DateTime(2026, 1, 1), PeriodEndDate = new DateTime(2026, 1, 31) }.Save();
            new cPeriod(conn) { PeriodYearID = 1, PeriodStartDate = new DateTime(2026, 2, 1), PeriodEndDate = new DateTime(2026, 2, 28) }.Save();
            var january = new cPeriod(conn);
            // GetPeriod by date finds the period whose range holds 15 Jan 2026, which is the first
            // one saved.
            january.GetPeriod(new DateTime(2026, 1, 15));
            Assert.Equal(1, january.PeriodNo);

            Assert.True(january.EndPeriod(PeriodEndLedger.Sales, false));
            var periods = new cPeriod(conn);
            // Only the sales ledger moves on to period 2, while purchases still have period 1 to
            // end.
            Assert.Equal(2, periods.GetPeriodToEnd(PeriodEndLedger.Sales));
            Assert.Equal(1, periods.GetPeriodToEnd(PeriodEndLedger.Purchase));
        }
    }
}
