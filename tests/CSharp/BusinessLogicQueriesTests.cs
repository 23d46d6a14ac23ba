using System;
using System.IO;
using BRAROZO.Core.DataAccess;
using BRAROZO.SME.Financials.BusinessLogic;
using Xunit;

namespace FinApp.Tests
{
    /// <summary>
    /// The business logic part's own classes (BRAROZO.SME.Financials.BusinessLogic) on a company file made by dataLayer.CreateNewDatabase,
    /// running its saved queries.
    /// </summary>
    public class BusinessLogicQueriesTests
    {
        [Fact]
        public void CompanyDefaultIsAddedThenChanged()
        {
            string conn = CompanyFile.New();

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
