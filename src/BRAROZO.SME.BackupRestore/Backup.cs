/*
 * Copies the data file named inside a connection string to a destination path and stamps the
 * copy's creation time with the current UTC time. It then stores that time in the supplied backup
 * details, saves them through the separate connection string and raises a refresh event. The file
 * path comes from ExtractFilename, which cuts a fixed-length prefix off the connection string.
 */
using System;
using System.IO;

namespace BRAROZO.SME.BackupRestore
{
    public class Backup
    {
        private BRAROZO.SME.Licensing.Products product = new BRAROZO.SME.Licensing.Products();
        public BRAROZO.SME.Licensing.Products Product {
            get { return product; }
            set { product = value; }
        }
        //Object for events..
        private BRAROZO.SME.Financials.Win.Events.Events m_Events = new BRAROZO.SME.Financials.Win.Events.Events();
		public Backup()
		{
		}

        public void PerformBackup(string connectionString, string SourceConnString, string sdestination, BRAROZO.SME.Licensing.BackupDetails oBackupDetails)
        {
            string sourceFile = "";
            sourceFile = ExtractFilename(SourceConnString);
            // A missing source file silently skips the copy, the save and the event.
            if (File.Exists(sourceFile))
            {
                System.IO.File.Copy(sourceFile, sdestination, true);
                // Setting the time explicitly keeps an overwritten destination from keeping its
                // earlier creation date.
                System.IO.File.SetCreationTimeUtc(sdestination, DateTime.UtcNow);
                oBackupDetails.CreationDate = System.IO.File.GetCreationTime(sdestination).ToUniversalTime();
                oBackupDetails.Save(connectionString);
                m_Events.FireRefreshBackupDetails();
            }
        }

        public string ExtractFilename(string connectString)
        {
            string sLeft = "";
            string sRight = "";
            switch (product)
            {
                case BRAROZO.SME.Licensing.Products.Financials:
                    // Both branches drop the first 45 characters (14*3+3) and return the rest; a
                    // string shorter than 45 throws ArgumentOutOfRangeException.
                    sLeft = connectString.Substring(0, (14 * 3) + 3);
                    sRight = connectString.Substring((14 * 3) + 3, connectString.Length - ((14 * 3) + 3));
                    break;
                default:
                    sLeft = connectString.Substring(0, (14 * 3) + 3);
                    sRight = connectString.Substring((14 * 3) + 3, connectString.Length - ((14 * 3) + 3));
                    break;
            }

            return sRight;
        }
    }
}
