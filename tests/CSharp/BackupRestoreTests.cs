using System;
using System.Collections.Generic;
using System.Data.OleDb;
using System.IO;
using BRAROZO.Core.DataAccess;
using BRAROZO.SME;
using BRAROZO.SME.BackupRestore;
using BRAROZO.SME.Contact;
using BRAROZO.SME.Financials.BusinessLogic;
using BRAROZO.SME.Licensing;
using Xunit;

namespace FinApp.Tests
{
    /// <summary>
    /// BRAROZO.SME.BackupRestore: a registered company file backed up by Backup.PerformBackup, then changed, then put back by
    /// Restore.RestoreFile (the company is found by its GUID in bk.dat and overwritten in place).
    /// bk.dat is found through Common.XML, set up as EngineTests does. The restore checks the file's
    /// version against Application.ProductVersion, which in the runner's own domain is the runner's
    /// version ("2.9.3+..."), not a program's; so the job runs in a domain of its own, where the
    /// version is that of the program's assemblies, as when the program runs.
    /// </summary>
    public class BackupRestoreTests
    {
        static List<string> NominalRows(string connection)
        {
            var rows = new List<string>();
            using (var conn = new OleDbConnection(connection))
            {
                conn.Open();
                var reader = new OleDbCommand("SELECT * FROM tblNominalList ORDER BY NominalID", conn).ExecuteReader();
                while (reader.Read())
                {
                    var values = new object[reader.FieldCount];
                    reader.GetValues(values);
                    rows.Add(string.Join("|", values));
                }
                reader.Close();
            }
            return rows;
        }

        [Fact]
        public void BackupThenRestoreGivesBackTheSameRows()
        {
            AppDomain domain = AppDomain.CreateDomain("restore", null, new AppDomainSetup { ApplicationBase = CompanyFile.Bin });
            try
            {
                domain.DoCallBack(BackupChangeAndRestore);
                Assert.NotEqual("", (string)domain.GetData("before"));
                Assert.Equal("", (string)domain.GetData("changed"));
                Assert.Equal((string)domain.GetData("before"), (string)domain.GetData("after"));
            }
            finally
            {
                AppDomain.Unload(domain);
            }
        }

        static void BackupChangeAndRestore()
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
                company.Name = "Backup Test Ltd";
                company = appEngine.NewCompany(company, file, "", "", true, ChartType.Standard, NominalFormat.Limited, null);
                string connection = GLOBALS.DBProvider + file;
                appEngine.ImportCharts(connection);
                appEngine engine = new appEngine(connection, true);
                engine.RegisterCurrentCompany(true, company, ChartType.Standard);
                // the wizard's next step: the session settings (with the datafile version) saved
                engine.SetAppEngineSettings(company, VatRegistration.Standard, false, "", "", 0, 0, System.DateTime.Now, "user", "network", (int)ChartType.Standard, false);
                engine.SaveSettings(connection);
                AppDomain.CurrentDomain.SetData("before", string.Join("\n", NominalRows(connection)));

                string backupFile = dir + "Books.FBF";
                var details = new BackupDetails();
                details.CompanyName = company.Name;
                details.FilePath = backupFile;
                details.DiskNumber = "";
                details.Version = "";
                var registered = new License();
                registered.GetLicence(1);
                new Backup().PerformBackup(registered.ConnectionString, connection, backupFile, details);

                using (var conn = new OleDbConnection(connection))
                {
                    conn.Open();
                    new OleDbCommand("DELETE FROM tblNominalList", conn).ExecuteNonQuery();
                }
                AppDomain.CurrentDomain.SetData("changed", string.Join("\n", NominalRows(connection)));

                Restore.RestoreFile(backupFile, engine);
                AppDomain.CurrentDomain.SetData("after", string.Join("\n", NominalRows(connection)));
            }
            finally
            {
                if (saved == null) File.Delete(config); else File.WriteAllText(config, saved);
                if (!hadFolder) Directory.Delete(Path.GetDirectoryName(config));
            }
        }
    }
}
