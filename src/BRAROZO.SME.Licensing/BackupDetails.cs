/*
 * Holds the details of one backup of a company's data and writes them out in a single call to
 * QueryLibLicenses.SaveBackupDetails. Callers set the properties first, then call Save with a
 * connection string.
 */
#region

using System;

#endregion

namespace BRAROZO.SME.Licensing
{
    public class BackupDetails
    {
        /// <summary>
        ///     Class constructor
        /// </summary>
        public BackupDetails()
        {
            // Only four fields are reset here, to the same values their initializers already give;
            // FilePath, BackupID and DiskNumber stay at empty string or zero until set.
            pCompanyName = "";
            pCreationDate = DateTime.Now;
            pCompanyID = 0;
            pVersion = "";
        }

        // Local variables

        private string pCompanyName = "";
        private string pFilePath = "";
        private DateTime pCreationDate = DateTime.Now;
        private int pCompanyID = 0;
        private string pVersion = "";
        private int pBackupID = 0;
        private string pDiskNumber = "";

        // Class properties

        public string CompanyName
        {
            get { return pCompanyName; }
            set { pCompanyName = value; }
        }

        public string FilePath
        {
            get { return pFilePath; }
            set { pFilePath = value; }
        }

        public DateTime CreationDate
        {
            get { return pCreationDate; }
            set { pCreationDate = value; }
        }

        public int CompanyID
        {
            get { return pCompanyID; }
            set { pCompanyID = value; }
        }

        public string Version
        {
            get { return pVersion; }
            set { pVersion = value; }
        }

        public int BackupID
        {
            get { return pBackupID; }
            set { pBackupID = value; }
        }

        public string DiskNumber
        {
            get { return pDiskNumber; }
            set { pDiskNumber = value; }
        }

        public void Save(string connString)
        {
            // Passes all seven values in this fixed order with no checks, so a property never set
            // is saved as its default, for example BackupID 0.
            QueryLibLicenses.SaveBackupDetails(connString, pCompanyName, pFilePath, pCreationDate, pCompanyID, pVersion, pBackupID, pDiskNumber);
        }
    }
}
