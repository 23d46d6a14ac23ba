/*
 * Builds a new company file, saves one nominal account into it, then runs the review-copy export.
 * Broker.ExportDatabase opens its wizard. The test reaches the private _expWizard form by
 * reflection and clicks Finish, then expects the onExportFinish event and a single zip in the
 * export folder. The zip is unpacked beside the company file and opened through cNominalAccount
 * with the saved id, so the check covers both the packaging and the data carried across. The
 * handler must be attached before ExportDatabase, and the wizard must exist before its Finish
 * button can be clicked.
 */
using System;
using System.IO;
using System.IO.Compression;
using System.Reflection;
using System.Windows.Forms;
using BRAROZO.Core.DataAccess;
using BRAROZO.SME.ClientSynch;
using BRAROZO.SME.Codes;
using Crownwood.Magic.Controls;
using Xunit;

namespace FinApp.Tests
{
    /// <summary>
    /// ClientSynch: the review copy for the accountant, exported through Broker and its
    /// wizard into a zip, on a company file made by dataLayer.CreateNewDatabase.
    /// </summary>
    public class ClientSynchTests
    {
        /// <summary>
        /// Folder of the test assembly; the schema, data and query files passed to
        /// CreateNewDatabase are looked up here.
        /// </summary>
        static readonly string Bin = Path.GetDirectoryName(typeof(ClientSynchTests).Assembly.Location);

        [Fact]
        public void ReviewCopyIsZippedAndOpensWithItsAccounts()
        {
            // A random folder under the temp path keeps this run's Books.mdb and export apart from
            // any earlier run.
            string dir = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
            Directory.CreateDirectory(dir);
            string file = Path.Combine(dir, "Books.mdb");
            dataLayer.CreateNewDatabase(file, "", Path.Combine(Bin, "financials_schema.xsd"),
                Path.Combine(Bin, "financials_data.xml"), Path.Combine(Bin, "financials_query.xml"));
            // The connection string is the provider prefix plus the file path and a closing
            // semicolon, the same form CompanyFile.New returns.
            cNominalAccount account = new cNominalAccount(GLOBALS.DBProvider + file + ";");
            account.AnalysisCode = "4999";
            account.Description = "Sundry sales";
            account.Group = "T";
            account.SubGroup = "A";
            account.InternalNo = 4999;
            account.NominalSet = 1;
            account.VATCode = 1;
            // Save returns the new account's id, which is kept to read the same row back from the
            // unpacked copy.
            int id = account.Save();

            string exportDir = Path.Combine(dir, "export");
            Directory.CreateDirectory(exportDir);
            Broker broker = new Broker("Dear Sir", "Test Co");
            bool finished = false;
            // Attached before ExportDatabase so that a finish raised during the Finish click below
            // is recorded.
            broker.onExportFinish += (s, e) => finished = true;
            broker.ExportDatabase(file, exportDir);

            // The user presses Finish on the wizard, which has the folder and "Compress file" set.
            Form wizard = (Form)typeof(Broker).GetField("_expWizard", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(broker);
            ((WizardControl)wizard.Controls[0]).FinishButton.PerformClick();

            Assert.True(finished);
            // The folder must hold exactly one file: the company file's base name with .acr.zip
            // added, and no unzipped .acr beside it.
            Assert.Equal(new[] { Path.Combine(exportDir, "Books.acr.zip") }, Directory.GetFiles(exportDir));

            // The accountant unpacks the copy and opens it: the client's account is there.
            string copy = Path.Combine(dir, "Books.acr");
            using (ZipArchive zip = new ZipArchive(File.OpenRead(Path.Combine(exportDir, "Books.acr.zip"))))
            {
                // Assert.Single fails unless the archive holds one entry, and that entry must be
                // named Books.acr.
                Assert.Equal("Books.acr", Assert.Single(zip.Entries).FullName);
                using (Stream entry = zip.Entries[0].Open())
                using (FileStream target = File.Create(copy))
                    entry.CopyTo(target);
            }
            // The unpacked .acr is opened with the same provider prefix as an .mdb, so the test
            // relies on it being a readable database file.
            cNominalAccount read = new cNominalAccount(GLOBALS.DBProvider + copy + ";");
            read.AccountID = id;
            read.Refresh();
            Assert.Equal("Sundry sales", read.Description);
            // Closes the wizard form the export left open.
            broker.CloseWizard();
        }
    }
}
