/*
 * Holds one company's entry under a licence as plain settable properties, with defaults filled in
 * by the constructor. License.TakeLicense matches companies by CompanyStamp, gives new ones a
 * fresh stamp through GenerateCompanyGuid and sets LicenceID before saving. License.UpdateGUIDHash
 * hashes the stamps of all companies in collection order, so the stamp is what identifies a
 * company to the licence.
 */
using System;
using System.Windows.Forms;

namespace BRAROZO.SME.Licensing
{
    /// <summary>
    /// This class represents the details necessary to handle the Company Details in the licensing process
    /// </summary>
    public class Company
    {
        // Class Properties

        string pCompanyName = "";
        string pDataPath = "";
        string pLastUsedStamp = "";
        DateTime pCreationDate = DateTime.Now;
        int pCompanyID = 0;
        DateTime pLastUsedDate = DateTime.Now;
        string pVersion = "";
        bool pBureauDB = false;
        bool pDeleted = false;
        bool pNotFound = false;
        int pTimesDeleted = 0;
        int pTimesOpened = 0;
        string pUploadFolder = "";
        /// <summary>
        /// Stays "Undefined" from the constructor until GenerateCompanyGuid replaces it with a GUID
        /// string.
        /// </summary>
        string pCompanyStamp = "";
        int pLicenceID = 0;
        private bool pAccessDenied = false;

        public string CompanyName
        {
            get { return pCompanyName;}
            set { pCompanyName=value;}
        }

        public string DataPath
        {
            get { return pDataPath;}
            set { pDataPath=value;}
        }

        public string LastUsedStamp
        {
            get { return pLastUsedStamp;}
            set { pLastUsedStamp=value;}
        }

        public DateTime CreationDate
        {
            get { return pCreationDate;}
            set { pCreationDate=value;}
        }

        public int CompanyID
        {
            get { return pCompanyID;}
            set { pCompanyID=value;}
        }

        public DateTime LastUsedDate
        {
            get { return pLastUsedDate;}
            set { pLastUsedDate=value;}
        }

        public string Version
        {
            get { return pVersion;}
            set { pVersion=value;}
        }

        public bool BureauDB
        {
            get { return pBureauDB;}
            set { pBureauDB=value;}
        }

        public bool Deleted
        {
            get { return pDeleted;}
            set { pDeleted=value;}
        }

        public bool NotFound
        {
            get { return pNotFound;}
            set { pNotFound=value;}
        }

        /// <summary>
        /// Derived rather than stored: true when either NotFound or AccessDenied is set. NotFound
        /// true with AccessDenied false still gives true, so both must be false to allow access.
        /// </summary>
        public bool PreventAccess
        {
            get { return pNotFound || pAccessDenied;}
        }

        public int TimesDeleted
        {
            get { return pTimesDeleted;}
            set { pTimesDeleted=value;}
        }

        public int TimesOpened
        {
            get { return pTimesOpened;}
            set { pTimesOpened=value;}
        }

        public string UploadFolder
        {
            get { return pUploadFolder;}
            set { pUploadFolder=value;}
        }

        public string CompanyStamp
        {
            get { return pCompanyStamp; }
            set { pCompanyStamp = value; }
        }

        public int LicenceID
        {
            get { return pLicenceID; }
            set { pLicenceID = value; }
        }
        public bool AccessDenied
        {
            get { return pAccessDenied; }
            set { pAccessDenied = value; }
        }

        /// <summary>
        /// Class constructor - sets initial property values.
        /// </summary>
        public Company()
        {
            this.CompanyName = "Undefined";
            this.DataPath = "Undefined";
            // ToShortDateString formats by the current culture, so the same day can be stored as
            // different text on machines with different settings.
            this.LastUsedStamp = DateTime.Now.ToShortDateString();
            this.CreationDate = DateTime.Now;
            this.CompanyID = 0;
            this.LastUsedDate = DateTime.Now;
            // Takes the product version of the running Windows Forms application.
            this.Version = Application.ProductVersion;
            this.BureauDB = false;
            this.Deleted = false;
            this.TimesDeleted = 0;
            this.TimesOpened = 0;
            this.UploadFolder = "Undefined";
            this.CompanyStamp = "Undefined";
            // NotFound and AccessDenied are not set here and keep their false initializers, so a
            // new company has PreventAccess false.
            this.LicenceID = 0;
        }

        /// <summary>
        /// Uses system class to generate a unique identification code.
        /// </summary>
        public virtual void GenerateCompanyGuid()
        {
            // Each call overwrites the stamp with a new GUID. TakeLicense calls it only when the
            // current stamp is not already stored, since a changed stamp no longer matches the
            // stored record and alters the licence hash.
            this.CompanyStamp = System.Guid.NewGuid().ToString();
        }
    }
}
