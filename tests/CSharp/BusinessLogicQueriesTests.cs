using System;
using System.IO;
using BRAROZO.Core.DataAccess;
using BRAROZO.SME.Financials.BusinessLogic;
using Xunit;

namespace FinApp.Tests
{
    /// <summary>
    /// The business logic part's own classes (041) on a company file made by dataLayer.CreateNewDatabase,
    /// running its saved queries.
    /// </summary>
    public class BusinessLogicQueriesTests
    {
        static readonly string Bin = Path.GetDirectoryName(typeof(BusinessLogicQueriesTests).Assembly.Location);

        [Fact]
        public void CompanyDefaultIsAddedThenChanged()
        {
            string dir = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
            Directory.CreateDirectory(dir);
            string file = Path.Combine(dir, "Books.mdb");
            dataLayer.CreateNewDatabase(file, "", Path.Combine(Bin, "financials_schema.xsd"),
                Path.Combine(Bin, "financials_data.xml"), Path.Combine(Bin, "financials_query.xml"));
            string conn = GLOBALS.DBProvider + file + ";";

            cDefaults saved = new cDefaults(conn);
            saved.Type = 99;
            saved.SubType = 3;
            saved.DefaultValue = "4000";
            saved.Save();               // new: qryInsertIntoDefaults
            saved.DefaultValue = "4100";
            saved.Save();               // then qryUpdateDefault, value before the keys

            cDefaults read = new cDefaults(conn);
            read.Type = 99;
            read.SubType = 3;
            read.Refresh();
            Assert.Equal("4100", read.DefaultValue);
        }
    }
}
