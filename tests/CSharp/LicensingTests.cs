using System;
using System.Data.OleDb;
using System.IO;
using BRAROZO.Core.DataAccess;
using BRAROZO.SME.Licensing;
using Xunit;

namespace FinApp.Tests
{
    /// <summary>
    /// The licence read of BRAROZO.SME.Licensing on a bk.dat built by License.UpdateCentralDatabase from the shipped central files.
    /// License reads Common.XML from &lt;CommonAppData&gt;/&lt;Application.CompanyName&gt;/, which Mono fixes at
    /// /usr/share and no setting moves: the test writes it there and puts back what was there before.
    /// </summary>
    public class LicensingTests
    {
        [Fact]
        public void EmptyCentralFileGetsTheEvaluationLicenceAndAnExpiredOneIsNotLicensed()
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
                licence.GetLicence(1);
                Assert.True(licence.IsLicensed);
                Assert.True(licence.GraceLicence);
                Assert.Equal("BRAROZO Evaluation", licence.CompanyName);

                // the evaluation week has run out, last opened on its final day
                licence.DateEntered = DateTime.Today.AddDays(-10);
                licence.ExpiryDate = DateTime.Today.AddDays(-3);
                licence.LastDateOpened = licence.ExpiryDate.AddDays(-1);
                licence.UpdateLicense(true);
                var expired = new License();
                expired.GetLicence(1);
                Assert.False(expired.IsLicensed);
                Assert.False(expired.GraceLicence);
                using (var conn = new OleDbConnection(GLOBALS.DBProvider + dir + "bk.dat;"))
                {
                    conn.Open();
                    Assert.Equal(1L, Convert.ToInt64(new OleDbCommand("SELECT Count(*) FROM Licences", conn).ExecuteScalar()));
                }
            }
            finally
            {
                if (saved == null) File.Delete(config); else File.WriteAllText(config, saved);
                if (!hadFolder) Directory.Delete(Path.GetDirectoryName(config));
            }
        }
    }
}
