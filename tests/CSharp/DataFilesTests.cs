/*
 * Builds a new company file and a new central file in fresh temporary folders through
 * dataLayer.CreateNewDatabase, using the schema, seed data and query files, then reads single
 * values back over OleDb. The company test then writes the Standard limited-company chart into the
 * same file with the Catalogue calls in this order: schema, data, tables, rows. Each test makes
 * its own file, so the tests share only the folder paths worked out once.
 */
using System;
using System.Data;
using System.Data.OleDb;
using System.IO;
using BRAROZO.Core.DataAccess;
using Xunit;

namespace FinApp.Tests
{
    /// <summary>
    /// The program's data files (schemas, seed rows, charts) made into files by the program's own
    /// creation path, dataLayer.CreateNewDatabase and the Catalogue calls of appEngine.NewCompany.
    /// </summary>
    public class DataFilesTests
    {
        // The company files ship beside BRAROZO.Core.DataAccess; the chart and central files beside
        // their own parts (BRAROZO.SME.Financials.BusinessLogic, BRAROZO.SME.Licensing), read here from those parts' folders.
        static readonly string Bin = Path.GetDirectoryName(typeof(DataFilesTests).Assembly.Location);
        /// <summary>
        /// Four levels up from the test assembly's folder; the src folders holding the chart and
        /// licensing files are found under this root.
        /// </summary>
        static readonly string Root = Path.GetFullPath(Path.Combine(Bin, "..", "..", "..", ".."));

        static string NewFile(string name)
        {
            // A random folder for each call lets every test create its file under a fixed name
            // without meeting a file left by an earlier run.
            string dir = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
            Directory.CreateDirectory(dir);
            return Path.Combine(dir, name);
        }

        static object Scalar(string file, string sql)
        {
            // The connection string is GLOBALS.DBProvider followed by the file path and a closing
            // semicolon.
            using (var conn = new OleDbConnection(GLOBALS.DBProvider + file + ";"))
            {
                conn.Open();
                // ExecuteScalar gives the first column of the first row; callers convert counts
                // and rates before comparing.
                return new OleDbCommand(sql, conn).ExecuteScalar();
            }
        }

        [Fact]
        public void NewCompanyFileHasItsTablesVatCodesAndTheChosenChart()
        {
            string file = NewFile("Books.mdb");
            dataLayer.CreateNewDatabase(file, "", Path.Combine(Bin, "financials_schema.xsd"),
                Path.Combine(Bin, "financials_data.xml"), Path.Combine(Bin, "financials_query.xml"));

            // As appEngine.NewCompany loads the Standard chart of a limited company.
            string charts = Path.Combine(Root, "src", "BRAROZO.SME.Financials.BusinessLogic");
            DataSet dsCharts = new DataSet("charts");
            Catalogue.LoadXmlSchema(ref dsCharts, Path.Combine(charts, "StandardLtd.xsd"));
            Catalogue.LoadXml(ref dsCharts, Path.Combine(charts, "StandardLtd.xml"));
            Catalogue.CreateTables(ref dsCharts, file);
            Catalogue.LoadDatabaseData(file, false, dsCharts);

            // No postings yet: the ledger table exists but is empty, while VAT code 1 is seeded as
            // standard rated at 20.
            Assert.Equal(0L, Convert.ToInt64(Scalar(file, "SELECT Count(*) FROM tblNominalLedger")));
            Assert.Equal("Standard rated", Scalar(file, "SELECT [Desc] FROM refVatCodes WHERE VATCode = 1"));
            Assert.Equal(20.0, Convert.ToDouble(Scalar(file, "SELECT Rate FROM refVatCodes WHERE VATCode = 1")));
            Assert.Equal("Bank current account", Scalar(file, "SELECT [Desc] FROM [NominalChart] WHERE Code = '6400'"));
            Assert.Equal(6L, Convert.ToInt64(Scalar(file, "SELECT [Control Account] FROM [NominalChart] WHERE Code = '1100'")));
        }

        [Fact]
        public void CentralFileIsBuiltWithNoLicence()
        {
            string src = Path.Combine(Root, "src", "BRAROZO.SME.Licensing");
            string file = NewFile("bk.dat");
            dataLayer.CreateNewDatabase(file, "", Path.Combine(src, "central_schema.xsd"),
                Path.Combine(src, "central_data.xml"), Path.Combine(src, "central_query.xml"));

            Assert.Equal(0L, Convert.ToInt64(Scalar(file, "SELECT Count(*) FROM CompanyDetails")));
            Assert.Equal(0L, Convert.ToInt64(Scalar(file, "SELECT Count(*) FROM Licences")));
            Assert.Equal(0L, Convert.ToInt64(Scalar(file, "SELECT Count(*) FROM DatabaseRegister")));
        }
    }
}
