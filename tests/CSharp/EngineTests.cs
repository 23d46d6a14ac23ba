using System.IO;
using BRAROZO.Core.DataAccess;
using BRAROZO.SME;
using BRAROZO.SME.Contact;
using BRAROZO.SME.Financials.BusinessLogic;
using BRAROZO.SME.Licensing;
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
    }
}
