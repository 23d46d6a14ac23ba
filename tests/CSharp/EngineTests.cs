using System.Data.OleDb;
using System.IO;
using BRAROZO.Core.DataAccess;
using BRAROZO.SME;
using BRAROZO.SME.Contact;
using BRAROZO.SME.Financials.BusinessLogic;
using BRAROZO.SME.Ledger;
using BRAROZO.SME.Licensing;
using BRAROZO.SME.Period;
using BRAROZO.SME.Stock;
using Xunit;

namespace FinApp.Tests
{
    /// <summary>
    /// The business logic (BRAROZO.SME.Financials.BusinessLogic): a company made by appEngine.NewCompany and registered in bk.dat, then
    /// opened through the engine's constructor. bk.dat is found through Common.XML, written where
    /// License looks as LicensingTests does, and what was there before is put back.
    /// </summary>
    public class EngineTests
    {
        [Fact]
        public void NewCompanyIsRegisteredAndOpensThroughTheConstructor()
        {
            string dir = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName()) + "/";
            Directory.CreateDirectory(dir);
            File.Create(dir + "bk.dat").Close();
            var licence = new License();
            string config = licence.ConfigFilePath.Replace('\\', '/');
            string saved = File.Exists(config) ? File.ReadAllText(config) : null;
            bool hadFolder = Directory.Exists(Path.GetDirectoryName(config));
            Directory.CreateDirectory(Path.GetDirectoryName(config));
            File.WriteAllText(config, "<configuration><CommonFilesLocation>" + dir + "</CommonFilesLocation></configuration>");
            try
            {
                licence.UpdateCentralDatabase();
                string file = dir + "Books.mdb";
                cCompany company = new cCompany();
                company.Name = "Engine Test Ltd";
                company = appEngine.NewCompany(company, file, "", "", true, ChartType.Standard, NominalFormat.Limited, null);
                string connection = GLOBALS.DBProvider + file;
                appEngine.ImportCharts(connection);
                appEngine engine = new appEngine(connection, true);
                engine.RegisterCurrentCompany(true, company, ChartType.Standard);

                var registered = new License();
                registered.GetLicence(1);
                Company entry = registered.FindCompany(engine.CompanyGuid);
                Assert.Equal("Engine Test Ltd", entry.CompanyName);
                Assert.Equal(file, entry.DataPath);

                // the wizard's next steps: the session settings saved, then read back on opening
                engine.SetAppEngineSettings(company, VatRegistration.Standard, false, "", "", 0, 0, System.DateTime.Now, "user", "network", (int)ChartType.Standard, false);
                engine.SaveSettings(connection);
                appEngine opened = new appEngine(connection, true);
                Assert.Equal("Engine Test Ltd", opened.CurrentCompany.Name);
                Assert.Equal(engine.CompanyGuid, opened.CompanyGuid);
            }
            finally
            {
                if (saved == null) File.Delete(config); else File.WriteAllText(config, saved);
                if (!hadFolder) Directory.Delete(Path.GetDirectoryName(config));
            }
        }

        /// <summary>
        /// An outgoing stock movement brought in by the import is shipped at the item's sale price:
        /// two of an item selling at 4.75 add 9.50 to its turnover in the bin.
        /// </summary>
        [Fact]
        public void ImportedOutgoingMovementAddsTheItemsSaleValueToTheTurnover()
        {
            string connection = CompanyFile.NewCompany("Import Stock Ltd");
            cBin bin = new cBin(connection);
            bin.Description = "Shelf A";
            bin.Save();
            cStock item = new cStock(connection);
            item.Code = "WID01";
            item.SalePrice = 4.75;
            item.Save();
            cStockLevel level = new cStockLevel(connection);
            level.Bin = bin;
            level.StockID = item.StockID;
            level.CurrentLevel = 10;
            level.Save();

            cImportManager import = new cImportManager(new appEngine(connection, true));
            import.ConnectString = connection;
            stockTrans movement = new stockTrans(connection);
            movement.TransDate = new System.DateTime(2026, 3, 31);
            movement.BinID = bin.BinID;
            movement.StockID = item.StockID;
            movement.Code = "WID01";
            movement.TransactionType = "OUT";
            movement.Quantity = 2;
            import.onImportStockTrans(movement, System.EventArgs.Empty);
            import.onDoImport(null, System.EventArgs.Empty, false, 1);

            cStockLevelList levels = new cStockLevelList();
            levels.PopulateByItem(connection, item.StockID);
            cStockLevel shipped = Assert.IsType<cStockLevel>(Assert.Single(levels));
            Assert.Equal(8.0, shipped.CurrentLevel);
            Assert.Equal(9.5, shipped.ToAT, 2);
        }

        /// <summary>
        /// Year end adjustments posted once every nominal period of the year has been closed by the
        /// period end are refused: with no open year they would go to no period, dated 1801, and
        /// with the next year's periods made, to that year's end.
        /// </summary>
        [Fact]
        public void YearEndAdjustmentsAreRefusedOnceTheNominalYearIsClosed()
        {
            string connection = CompanyFile.NewCompany("Closed Year Ltd");
            appEngine engine = new appEngine(connection, true);
            for (int month = 1; month <= 12; month++)
                Assert.True(engine.NominalPeriodEnd(month == 12));
            // As Period End leaves it after closing the year end period.
            engine.CurrentNominalPeriodID = 0;
            cJournalList journals = new cJournalList();
            cJournalItem journal = new cJournalItem(connection);
            journal.NominalAccount = engine.GetNominalAccount("4000");
            journal.BaseAmount = 100;
            journals.Add(journal);

            Assert.ThrowsAny<System.Exception>(() => engine.PostNominalYearEndAdjustments(journals, false, TransactionType.Year_End_Adjustment));
            // The next year's periods made, as the period end makes them.
            new CalculatePeriodEndDates().Calculate(connection, PeriodEndType.Monthly, new System.DateTime(2027, 1, 31), true, false);
            Assert.ThrowsAny<System.Exception>(() => engine.PostNominalYearEndAdjustments(journals, false, TransactionType.Year_End_Adjustment));
            using (OleDbConnection conn = new OleDbConnection(connection))
            {
                conn.Open();
                Assert.Equal(0, System.Convert.ToInt32(new OleDbCommand("SELECT COUNT(*) FROM tblNominalLedger", conn).ExecuteScalar()));
            }
        }
    }
}
