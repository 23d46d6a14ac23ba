using System;

namespace BRAROZO.SME.Licensing
{
    /// <summary>
    /// Resource library
    /// </summary>
    internal class Resource
    {
        /// <summary>
        /// Constructor
        /// </summary>
        public Resource()
        {
        }

        #region SQL

        #region STORED PROCEDURES (SELECT)

        /// <summary>
        /// Stored Procedure to select from the licensing table by product id
        /// </summary>
        public static string SelectLicenseByProductID
        {
            get
            {
                return "qrySelectLicenseByProductID_BK";
            }
        }

        /// <summary>
        /// Stored Procedure to select the product seed number
        /// </summary>
        public static string SelectProductSeedByProductID
        {
            get
            {
                return "qrySelectProductSeedByProductID_BK";
            }
        }

        /// <summary>
        /// Stored Procedure to select from the company table by licence id
        /// </summary>
        public static string SelectCompaniesByLicenceID
        {
            get
            {
                return "qrySelectCompaniesByLicenceID_BK";
            }
        }

        /// <summary>
        /// Stored Procedure to select all company records
        /// </summary>
        public static string SelectAllCompanies
        {
            get
            {
                return "qrySelectAllCompanies_BK";           
            }
        }

        /// <summary>
        /// Stored Procedure to insert a company record and register its database
        /// </summary>
        public static string InsertCompanyDBRegistry
        {
            get
            {
                return "qryInsertIntoCompanyDBRegistry_BK";
            }
        }

        /// <summary>
        /// Stored Procedure to insert a company record
        /// </summary>
        public static string InsertCompany
        {
            get
            {
                return "qryInsertIntoCompanies_BK";
            }
        }

        /// <summary>
        /// Stored Procedure  to update a company record
        /// </summary>
        public static string UpdateCompany
        {
            get
            {
                return "qryUpdateCompany_BK";
            }
        }

        /// <summary>
        /// Stored Procedure to update a company record to mark as being deleted
        /// </summary>
        public static string MarkCompanyForDeletion
        {
            get
            {
                return "qryUpdateCompanyForDeletion_BK";
            }
        }

        /// <summary>
        /// Stored Procedure to update the company hash
        /// </summary>
        public static string UpdateCompanyHash
        {
            get
            {
                return "qryUpdateCompanyHash_BK";
            }
        }

        /// <summary>
        /// Stored Procedure to update a licence file
        /// </summary>
        public static string UpdateLicence
        {
            get
            {
                return "qryUpdateLicence_BK";
            }
        }

        /// <summary>
        /// Stored Procedure to insert a licence
        /// </summary>
        public static string InsertLicence
        {
            get
            {
                return "qryInsertLicence_BK";
            }
        }

        /// <summary>
        /// Stored Procedure to update an organisation
        /// </summary>
        public static string UpdateOrganisation
        {
            get
            {
                return "qryUpdateOrganisation_BK";
            }
        }

        #endregion

        #region FIELDS

        /// <summary>Field to update in Licences : DateEntered</summary>
        public static string DateEntered
        {
            get
            {
                return "DateEntered";
            }
        }

        /// <summary>Field to update in Licences : ExpiryDate</summary>
        public static string ExpiryDate
        {
            get
            {
                return "ExpiryDate";
            }
        }

        /// <summary>Field to update in Licences : Limit1</summary>
        public static string Limit1
        {
            get
            {
                return "Limit1";
            }
        }

        /// <summary>Field to update in Licences : NumberOfCompaniesUsed</summary>
        public static string NumberOfCompaniesUsed
        {
            get
            {
                return "NumberOfCompaniesUsed";
            }
        }

        /// <summary>Field to update in Licences : Limit2</summary>
        public static string Limit2
        {
            get
            {
                return "Limit2";
            }
        }

        /// <summary>Field to update in Licences : Limit3</summary>
        public static string Limit3
        {
            get
            {
                return "Limit3";
            }
        }

        /// <summary>Field to update in Licences : ContractNumber</summary>
        public static string ContractNumber
        {
            get
            {
                return "ContractNumber";
            }
        }

        /// <summary>Field to update in Licences : AuthorisationCode</summary>
        public static string AuthorisationCode
        {
            get
            {
                return "AuthorisationCode";
            }
        }

        /// <summary>Field to update in Licences : CompanyName</summary>
        public static string CompanyName
        {
            get
            {
                return "CompanyName";
            }
        }

        /// <summary>Field to update in Licences : KeyCode</summary>
        public static string KeyCode
        {
            get
            {
                return "KeyCode";
            }
        }

        /// <summary>Field to update in Licences : GracePeriodEnd</summary>
        public static string GracePeriodEnd
        {
            get
            {
                return "GracePeriodEnd";
            }
        }

        /// <summary>Field to update in Licences : LastOpenedDate</summary>
        public static string LastDateOpened
        {
            get
            {
                return "LastOpenedDate";
            }
        }

        /// <summary>Field to update in Licences : ProgramVersion</summary>
        public static string ProgramVersion
        {
            get
            {
                return "ProgramVersion";
            }
        }

        /// <summary>Field to update in Licences : DemoLicence</summary>
        public static string DemoLicence
        {
            get
            {
                return "DemoLicence";
            }
        }

        /// <summary>Field to update in Licences : ProductPW</summary>
        public static string ProductPW
        {
            get
            {
                return "ProductPW";
            }
        }

        /// <summary>Field to update in Licences : LicenceID</summary>
        public static string LicenceID
        {
            get
            {
                return "LicenceID";
            }
        }

        /// <summary>Field to update in Licences : LicenceType</summary>
        public static string LicenceType
        {
            get
            {
                return "LicenceType";
            }
        }

        /// <summary>Field to update in Licences : Screens</summary>
        public static string Screens
        {
            get
            {
                return "Screens";
            }
        }

        /// <summary>Field to update in Licences : CompanyHash</summary>
        public static string CompanyHash
        {
            get
            {
                return "CompanyHash";
            }
        }

        /// <summary>Field to update in Licences : LicenceMessage</summary>
        public static string LicenceMessage
        {
            get
            {
                return "LicenceMessage";
            }
        }

        /// <summary>Field to update in Licences : ProductID</summary>
        public static string ProductID
        {
            get
            {
                return "ProductID";
            }
        }

        /// <summary>Field to update in Products : ProductSeed</summary>
        public static string ProductSeed
        {
            get
            {
                return "ProductSeed";
            }
        }

        /// <summary>Field to update in Products : ProductDescription</summary>
        public static string ProductDescription
        {
            get
            {
                return "ProductDescription";
            }
        }

        /// <summary>Field to update in Companies : FilePath</summary>
        public static string DataPath
        {
            get
            {
                return "FilePath";
            }
        }

        /// <summary>Field to update in Companies : LastUsedStamp</summary>
        public static string LastUsedStamp
        {
            get
            {
                return "LastUsedStamp";
            }
        }

        /// <summary>Field to update in Companies : CreationDate</summary>
        public static string CreationDate
        {
            get
            {
                return "CreationDate";
            }
        }

        /// <summary>Field to update in Companies : CompanyId</summary>
        public static string CompanyID
        {
            get
            {
                return "CompanyId";
            }
        }

        /// <summary>Field to update in Companies : LastUsedDate</summary>
        public static string LastUsedDate
        {
            get
            {
                return "LastUsedDate";
            }
        }

        /// <summary>Field to update in Companies : Version</summary>
        public static string Version
        {
            get
            {
                return "Version";
            }
        }

        /// <summary>Field to update in Companies : BureauDB</summary>
        public static string BureauDB
        {
            get
            {
                return "BureauDB";
            }
        }

        /// <summary>Field to update in Companies : Deleted</summary>
        public static string Deleted
        {
            get
            {
                return "Deleted";
            }
        }

        /// <summary>Field to update in Companies : TimesDeleted</summary>
        public static string TimesDeleted
        {
            get
            {
                return "TimesDeleted";
            }
        }

        /// <summary>Field to update in Companies : TimesOpened</summary>
        public static string TimesOpened
        {
            get
            {
                return "TimesOpened";
            }
        }

        /// <summary>Field to update in Companies : UploadFolder</summary>
        public static string UploadFolder
        {
            get
            {
                return "UploadFolder";
            }
        }

        /// <summary>Field to update in Companies : CompanyStamp</summary>
        public static string CompanyStamp
        {
            get
            {
                return "CompanyStamp";
            }
        }

        #endregion

        #region PARAMETERS

        /// <summary>Parameter to select a license by product : ProductID</summary>
        public static string paramProductID
        {
            get
            {
                return "pnProductID";
            }
        }

        /// <summary>Parameter for a product record : ProductDescription</summary>
        public static string paramProductDescription
        {
            get
            {
                return "psProductDescription";
            }
        }

        /// <summary>Parameter for a product record : ProductSeed</summary>
        public static string paramProductSeed
        {
            get
            {
                return "pnProductSeed";
            }
        }

        /// <summary>Parameter for a licence id : pnLicenseID</summary>
        public static string paramLicenseID
        {
            get
            {
                return "pnLicenseID";
            }
        }

        /// <summary>Parameter to save a company record to the DatabaseRegister table : pnDBID</summary>
        public static string paramDBID
        {
            get
            {
                return "pnDBID";
            }
        }

        /// <summary>Parameter to insert a company record : psCompanyName</summary>
        public static string paramCompanyName
        {
            get
            {
                return "psCompanyName";
            }
        }

        /// <summary>Parameter to insert a company record : psDataPath</summary>
        public static string paramDataPath
        {
            get
            {
                return "psDataPath";
            }
        }

        /// <summary>Parameter to insert a company record : psCompanyStamp</summary>
        public static string paramCompanyStamp
        {
            get
            {
                return "psCompanyStamp";
            }
        }

        /// <summary>Parameter to insert a company record : psName</summary>
        public static string paramName
        {
            get
            {
                return "psName";
            }
        }

        /// <summary>Parameter to insert a company record : psLocation</summary>
        public static string paramLocation
        {
            get
            {
                return "psLocation";
            }
        }

        /// <summary>Parameter to insert a company record : psBackupLocation</summary>
        public static string paramBackupLocation
        {
            get
            {
                return "psBackupLocation";
            }
        }

        /// <summary>Parameter to insert a company record : psCompanyHash</summary>
        public static string paramCompanyHash
        {
            get
            {
                return "psCompanyHash";
            }
        }

        /// <summary>Parameter to insert/update a licence record : psLicenceMessage</summary>
        public static string paramLicenceMessage
        {
            get
            {
                return "psLicenceMessage";
            }
        }

        /// <summary>Parameter to insert/update a licence record : psKeyCode</summary>
        public static string paramKeyCode
        {
            get
            {
                return "psKeyCode";
            }
        }

        /// <summary>Parameter to insert/update a licence record : pdtDateEntered</summary>
        public static string paramDateEntered
        {
            get
            {
                return "pdtDateEntered";
            }
        }

        /// <summary>Parameter to insert/update a licence record : psLicenceType</summary>
        public static string paramLicenceType
        {
            get
            {
                return "psLicenceType";
            }
        }

        /// <summary>Parameter to insert/update a licence record : pdtExpiryDate</summary>
        public static string paramExpiryDate
        {
            get
            {
                return "pdtExpiryDate";
            }
        }

        /// <summary>Parameter to insert/update a licence record : pnScreens</summary>
        public static string paramScreens
        {
            get
            {
                return "pnScreens";
            }
        }

        /// <summary>Parameter to insert/update a licence record : pnLimit1</summary>
        public static string paramLimit1
        {
            get
            {
                return "pnLimit1";
            }
        }

        /// <summary>Parameter to insert/update a licence record : pnLimit2</summary>
        public static string paramLimit2
        {
            get
            {
                return "pnLimit2";
            }
        }

        /// <summary>Parameter to insert/update a licence record : pnLimit3</summary>
        public static string paramLimit3
        {
            get
            {
                return "pnLimit3";
            }
        }

        /// <summary>Parameter to insert/update a licence record : psAuthorisationCode</summary>
        public static string paramAuthorisationCode
        {
            get
            {
                return "psAuthorisationCode";
            }
        }

        /// <summary>Parameter to insert/update a licence record : pnNumberOfCompaniesUsed</summary>
        public static string paramNumberOfCompaniesUsed
        {
            get
            {
                return "pnNumberOfCompaniesUsed";
            }
        }

        /// <summary>Parameter to insert/update a licence record : pnContractNumber</summary>
        public static string paramContractNumber
        {
            get
            {
                return "pnContractNumber";
            }
        }

        /// <summary>Parameter to insert/update a licence record : pdtGracePeriodEnd</summary>
        public static string paramGracePeriodEnd
        {
            get
            {
                return "pdtGracePeriodEnd";
            }
        }

        /// <summary>Parameter to insert/update a licence record : pdtLastDateOpened</summary>
        public static string paramLastDateOpened
        {
            get
            {
                return "pdtLastDateOpened";
            }
        }

        /// <summary>Parameter to insert/update a licence record : psProgramVersion</summary>
        public static string paramProgramVersion
        {
            get
            {
                return "psProgramVersion";
            }
        }


        /// <summary>Parameter to insert/update a licence record : pbDemoLicence</summary>
        public static string paramDemoLicence
        {
            get
            {
                return "pbDemoLicence";
            }
        }

        /// <summary>Parameter to insert/update a licence record : psProductPW</summary>
        public static string paramProductPW
        {
            get
            {
                return "psProductPW";
            }
        }

        /// <summary>Parameter to update a company record for LastUsedStamp : psLastUsedStamp</summary>
        public static string paramLastUsedStamp
        {
            get
            {
                return "psLastUsedStamp";
            }
        }

        /// <summary>Parameter to update a company record for CreationDate : pdtCreationDate</summary>
        public static string paramCreationDate
        {
            get
            {
                return "pdtCreationDate";
            }
        }

        /// <summary>Parameter to update a company record for CompanyId : pnCompanyId</summary>
        public static string paramCompanyID
        {
            get
            {
                return "pnCompanyId";
            }
        }

        /// <summary>Parameter to update a company record for LastUsedDate : pdtLastUsedDate</summary>
        public static string paramLastUsedDate
        {
            get
            {
                return "pdtLastUsedDate";
            }
        }

        /// <summary>Parameter to update a company record for Version : psVersion</summary>
        public static string paramVersion
        {
            get
            {
                return "psVersion";
            }
        }

        /// <summary>Parameter to save a company record to the DatabaseRegister table : psRegisterVersion</summary>
        public static string paramRegisterVersion
        {
            get
            {
                return "psRegisterVersion";
            }
        }

        /// <summary>Parameter to save a company record to the DatabaseRegister table : psClassification</summary>
        public static string paramClassification
        {
            get
            {
                return "psClassification";
            }
        }
        
        /// <summary>Parameter to update a company record for BureauDB : pbBureauDB</summary>
        public static string paramBureauDB
        {
            get
            {
                return "pbBureauDB";
            }
        }

        /// <summary>Parameter to insert a company record for Deleted : Deleted</summary>
        public static string paramDeleted
        {
            get
            {
                return "pbDeleted";
            }
        }

        /// <summary>Parameter to update a company record for TimesDeleted : TimesDeleted</summary>
        public static string paramTimesDeleted
        {
            get
            {
                return "pnTimesDeleted";
            }
        }

        /// <summary>Parameter to update a company record for TimesOpened : TimesOpened</summary>
        public static string paramTimesOpened
        {
            get
            {
                return "pnTimesOpened";
            }
        }

        /// <summary>Parameter to insert a company record for UploadFolder : UploadFolder</summary>
        public static string paramUploadFolder
        {
            get
            {
                return "psUploadFolder";
            }
        }

        #region BACKUP

        /// <summary>Parameter to insert a backup record for CompanyName: CompanyName</summary>
        public static string paramBDCompanyName
        {
            // This holds the same text as paramCompanyName, so backup and company queries share
            // the psCompanyName parameter name.
            get
            {
                return "psCompanyName";
            }
        }

        /// <summary>Parameter to insert a backup record for FilePath: FilePath</summary>
        public static string paramBDFilePath
        {
            get
            {
                return "psFilePath";
            }
        }

        /// <summary>Parameter to insert a backup record for CreationDate: CreationDate</summary>
        public static string paramBDCreationDate
        {
            get
            {
                // This holds the same text as paramCreationDate.
                return "pdtCreationDate";
            }
        }

        /// <summary>Parameter to insert a backup record for CompanyID: CompanyID</summary>
        public static string paramBDCompanyID
        {
            get
            {
                // This differs from paramCompanyID ("pnCompanyId") only in the case of the last
                // letter.
                return "pnCompanyID";
            }
        }

        /// <summary>Parameter to insert a backup record for Version: Version</summary>
        public static string paramBDVersion
        {
            get
            {
                // This holds the same text as paramVersion.
                return "psVersion";
            }
        }

        /// <summary>Parameter to insert a backup record for BackupID: BackupID</summary>
        public static string paramBDBackupID
        {
            get
            {
                return "pnBackupID";
            }
        }

        /// <summary>Parameter to insert a backup record for DiskNumber: DiskNumber</summary>
        public static string paramBDDiskNumber
        {
            get
            {
                return "psDiskNumber";
            }
        }


        /// <summary>
        /// Query to update backup details
        /// </summary>
        public static string UpdateBackupDetails
        {
            get
            {
                // Unlike the other query names in this class, the backup queries have no _BK
                // suffix.
                return "qryUpdateBackupDetails";
            }
        }


        /// <summary>
        /// Query to insert the backup details
        /// </summary>
        public static string InsertBackupDetails
        {
            get
            {
                return "qryInsertBackupDetails";
            }
        }

        /// <summary>
        /// Query to select backup details
        /// </summary>
        public static string SelectBackupDetails
        {
            get
            {
                return "qrySelectBackupDetails";
            }
        }

        #endregion

        #endregion

        #endregion
    }
}
