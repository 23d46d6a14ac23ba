/*
 * Builds a throwaway company file for each test from a one-table DataSet, its schema, its rows and
 * three saved queries. The tests then run those queries through dataLayer as stored procedures,
 * copy a table, and check commit and rollback on one open connection. NewCompanyFile gives each
 * test its own folder and connection string. Saved turns a query name and values into a command,
 * and Scalar reads back the first text value. A folder that does not exist is expected to raise
 * OleDbException from Catalogue.
 */
using System;
using System.Data;
using System.Data.OleDb;
using System.Globalization;
using System.IO;
using BRAROZO.Core.DataAccess;
using Xunit;

namespace FinApp.Tests
{
    /// <summary>
    /// A company file made by dataLayer.CreateNewDatabase from a small schema, data and query set, on the
    /// Jet stand-in (stubs/Jet).
    /// </summary>
    public class JetTests
    {
        private static string NewCompanyFile()
        {
            // The GUID in N format is 32 hex digits with no hyphens, so every call gets a folder
            // that no other test uses.
            string folder = Path.Combine(Path.GetTempPath(), "jet" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(folder);
            var ds = new DataSet("financials");
            DataTable contact = ds.Tables.Add("[tblContact]");
            contact.Columns.Add("ContactID", typeof(int)).AllowDBNull = false;
            contact.Columns.Add("Name", typeof(string)).MaxLength = 50;
            contact.Columns.Add("Deleted", typeof(bool));
            contact.Columns.Add("Created", typeof(DateTime));
            contact.PrimaryKey = new[] { contact.Columns["ContactID"] };
            // Contact 1 is live and made on 31 Jan 2024, while contact 2 is flagged deleted and
            // made on 1 Mar 2024. Both dates fall after 1 Jan 2024, which keeps the seed rows out
            // of the created-before query, and only contact 2 is after 1 Feb 2024.
            contact.Rows.Add(1, "Acme", false, new DateTime(2024, 1, 31));
            contact.Rows.Add(2, "Bolt", true, new DateTime(2024, 3, 1));
            ds.WriteXmlSchema(Path.Combine(folder, "schema.xsd"));
            ds.WriteXml(Path.Combine(folder, "data.xml"), XmlWriteMode.IgnoreSchema);
            // The first query names its parameter pnContactID, while the other two use ?
            // placeholders. The &lt; stands for < inside the XML text.
            File.WriteAllText(Path.Combine(folder, "query.xml"), "<Queries>"
                + "<Query><Name>qrySelectContactName</Name><Sql>SELECT Name FROM tblContact WHERE ContactID = pnContactID</Sql></Query>"
                + "<Query><Name>qrySelectContactsCreatedBefore</Name><Sql>SELECT Name FROM tblContact WHERE Created &lt; ? AND Deleted = 0 ORDER BY Name</Sql></Query>"
                + "<Query><Name>qryInsertContact</Name><Sql>INSERT INTO tblContact (ContactID, Name, Deleted, Created) VALUES (?, ?, ?, ?)</Sql></Query>"
                + "</Queries>");
            string file = Path.Combine(folder, "Books.acc");
            dataLayer.CreateNewDatabase(file, "", Path.Combine(folder, "schema.xsd"), Path.Combine(folder, "data.xml"), Path.Combine(folder, "query.xml"));
            // No semicolon is added after the file path.
            return GLOBALS.DBProvider + file;
        }

        /// <summary>
        /// Builds a stored-procedure command whose text is the saved query's name and adds one
        /// parameter per value, named p0, p1 and so on in the order given. No connection is set, so
        /// the caller or dataLayer must supply one.
        /// </summary>
        private static OleDbCommand Saved(string name, params object[] values)
        {
            var cmd = new OleDbCommand { CommandType = CommandType.StoredProcedure, CommandText = name };
            for (int i = 0; i < values.Length; i++)
                cmd.Parameters.Add("p" + i, values[i]);
            return cmd;
        }

        private static string Scalar(string connection, OleDbCommand cmd)
        {
            // The reader must not be null, so this helper only suits queries that return rows.
            // When there are no rows the result is null, and GetString throws if column 0 is not
            // text.
            OleDbDataReader reader = dataLayer.ExecuteOLEReader(connection, cmd);
            string value = reader.Read() ? reader.GetString(0) : null;
            reader.Close();
            return value;
        }

        [Fact]
        public void NewCompanyFileRunsSavedQueriesByNameAndPosition()
        {
            string connection = NewCompanyFile();

            Assert.Equal("Bolt", Scalar(connection, Saved("qrySelectContactName", 2)));
            // Only qrySelect* gives a reader; the insert runs and gives none.
            Assert.Null(dataLayer.ExecuteOLEReader(connection, Saved("qryInsertContact", 3, "Crane", false, new DateTime(2023, 12, 1).ToLongDateString())));
            // The date goes in as long date text. Both seed rows were made in 2024, so only the
            // inserted contact, made on 1 Dec 2023, comes before 1 Jan 2024.
            Assert.Equal("Crane", Scalar(connection, Saved("qrySelectContactsCreatedBefore", new DateTime(2024, 1, 1).ToLongDateString())));
        }

        [Fact]
        public void CopyTableMakesAFilledCopy()
        {
            string connection = NewCompanyFile();

            TableOperations.CopyTable(connection, "tblContact", "tblContactCopy");

            using (var conn = new OleDbConnection(connection))
            {
                conn.Open();
                var cmd = new OleDbCommand("SELECT Name FROM [tblContactCopy] WHERE Created > ?", conn);
                cmd.Parameters.Add("pdtAfter", new DateTime(2024, 2, 1));
                // Only contact 2, made on 1 Mar 2024, is after 1 Feb 2024. Its deleted flag is not
                // filtered here.
                Assert.Equal("Bolt", cmd.ExecuteScalar());
            }
        }

        [Fact]
        public void TransactionCommitsAndRollsBack()
        {
            string connection = NewCompanyFile();
            var conn = new OleDbConnection(connection);
            conn.Open();
            // The first pass inserts ID 10 and commits, and the second inserts ID 11 and rolls
            // back, both on the same open connection.
            foreach (bool commit in new[] { true, false })
            {
                OleDbTransaction transaction = conn.BeginTransaction();
                OleDbCommand insert = Saved("qryInsertContact", commit ? 10 : 11, commit ? "Kept" : "Dropped", false, DateTime.Today.ToLongDateString());
                insert.Connection = conn;
                insert.Transaction = transaction;
                // This overload takes the connection and the transaction from the command itself.
                Assert.Null(dataLayer.ExecuteOLEReader(insert));
                if (commit) transaction.Commit(); else transaction.Rollback();
            }
            conn.Close();

            Assert.Equal("Kept", Scalar(connection, Saved("qrySelectContactName", 10)));
            // Contact 11 was rolled back, so Read finds no row and Scalar gives null.
            Assert.Null(Scalar(connection, Saved("qrySelectContactName", 11)));
        }

        [Fact]
        public void MissingFileGivesOleDbException()
        {
            // The folder is never created, and its path ends in a separator.
            string folder = Path.Combine(Path.GetTempPath(), "jet" + Guid.NewGuid().ToString("N")) + Path.DirectorySeparatorChar;

            Assert.Throws<OleDbException>(() => Catalogue.GetFileList(folder));
        }
    }
}
