using System.IO;
using BRAROZO.Core.DataAccess;

namespace FinApp.Tests
{
    /// <summary>A company file made by the program's own path (dataLayer.CreateNewDatabase with the shipped files).</summary>
    static class CompanyFile
    {
        internal static readonly string Bin = Path.GetDirectoryName(typeof(CompanyFile).Assembly.Location);

        /// <summary>Makes Books.mdb in a new temporary folder; returns its connection string.</summary>
        internal static string New()
        {
            string dir = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
            Directory.CreateDirectory(dir);
            string file = Path.Combine(dir, "Books.mdb");
            dataLayer.CreateNewDatabase(file, "", Path.Combine(Bin, "financials_schema.xsd"),
                Path.Combine(Bin, "financials_data.xml"), Path.Combine(Bin, "financials_query.xml"));
            return GLOBALS.DBProvider + file + ";";
        }
    }
}
