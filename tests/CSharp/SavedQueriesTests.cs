using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using BRAROZO.Core.DataAccess;
using Xunit;

namespace FinApp.Tests
{
    /// <summary>
    /// The saved queries of the company file, loaded from the shipped financials_query.xml by the
    /// program's own new-company path, dataLayer.CreateNewDatabase.
    /// </summary>
    public class SavedQueriesTests
    {
        static readonly string Bin = Path.GetDirectoryName(typeof(SavedQueriesTests).Assembly.Location);
        static readonly string Root = Path.GetFullPath(Path.Combine(Bin, "..", "..", "..", ".."));

        [Fact]
        public void EverySavedQueryTheCodeRunsLoadsIntoANewCompanyFile()
        {
            // As UpgradeDatafile lists them: a saved query is a view or a procedure of the catalog.
            var loaded = new HashSet<string>(StringComparer.OrdinalIgnoreCase);
            ADODB.Connection cn = new ADODB.Connection();
            cn.Open(CompanyFile.New(), "", "", 0);
            ADOX.Catalog cat = new ADOX.Catalog();
            cat.ActiveConnection = cn;
            foreach (ADOX.View v in cat.Views) loaded.Add(v.Name);
            foreach (ADOX.Procedure p in cat.Procedures) loaded.Add(p.Name);
            cn.Close();

            // The names the code runs on the company file, one a line.
            string[] missing = File.ReadAllLines(Path.Combine(Root, "tests", "CSharp", "SavedQueryNames.txt"))
                .Select(n => n.Trim()).Where(n => n.Length > 0 && !loaded.Contains(n)).ToArray();
            Assert.True(missing.Length == 0, missing.Length + " missing: " + string.Join(" ", missing));
        }
    }
}
