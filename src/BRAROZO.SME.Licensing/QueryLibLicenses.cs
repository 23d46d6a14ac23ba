/*
 * Wraps each licensing, company and backup database operation as one stored-query call over OLE
 * DB. Every method builds an OleDbCommand with CommandType.StoredProcedure, takes the query and
 * parameter names from Resource, and passes the command with the caller's connection string to
 * dataLayer.ExecuteOLEReader. Write methods close the reader they get back and return nothing.
 * Select methods return an open reader only when it has rows, and null otherwise, so callers must
 * test for null and close what they receive. OleDb matches parameters to the stored query by the
 * order they are added, not by name, so the order of each method's Add calls is part of its
 * contract.
 */
using System;
using System.Data;
using System.Data.OleDb;
using System.Data.Odbc;
using System.Windows.Forms;       

using BRAROZO.Core.DataAccess;

using BRAROZO.SME.Functions;

namespace BRAROZO.SME.Licensing
{
    /// <summary>
    /// Every member is static, so the class is used directly without creating instances and keeps
    /// no state between calls.
    /// </summary>
    internal class QueryLibLicenses
    {
        /// <summary>
        /// Sent as psClassification on every DatabaseRegister insert made by SaveCompany; no other
        /// method reads it.
        /// </summary>
        private const int ClassificationID = 10;

        #region COMPANY

        /// <summary>
        /// Save a company record to WinFin.mdb
        /// </summary>
        /// <param name="sdbConnect">connection string to WinFin.mdb</param>
        /// <param name="Company">Company object to be persisted</param>
        public static void SaveCompany(string sdbConnect, Company Company)
        {   
            OleDbCommand oOLECmd = new OleDbCommand();
            OleDbDataReader dr;
             
            oOLECmd.CommandType = CommandType.StoredProcedure;            
            // These thirteen company values come first for both stored queries chosen below, so
            // each query must declare them in this same order, ahead of any extra parameters.
            oOLECmd.Parameters.Add(Resource.paramCompanyName, Company.CompanyName);
            oOLECmd.Parameters.Add(Resource.paramDataPath, Company.DataPath);
            oOLECmd.Parameters.Add(Resource.paramLastUsedStamp, Company.LastUsedStamp);
            // ToLongDateString sends the date as long-date text in the current culture with the
            // time of day dropped, so the stored text depends on the machine's regional settings.
            oOLECmd.Parameters.Add(Resource.paramCreationDate, Company.CreationDate.ToLongDateString());
            oOLECmd.Parameters.Add(Resource.paramLastUsedDate, Company.LastUsedDate.ToLongDateString());
            oOLECmd.Parameters.Add(Resource.paramVersion, Company.Version);
            oOLECmd.Parameters.Add(Resource.paramBureauDB, Company.BureauDB);
            oOLECmd.Parameters.Add(Resource.paramDeleted, Company.Deleted);
            // Convert.ToInt32 throws OverflowException for a count outside the int range, and that
            // happens here, before any database work starts.
            oOLECmd.Parameters.Add(Resource.paramTimesDeleted, Convert.ToInt32(Company.TimesDeleted));
            oOLECmd.Parameters.Add(Resource.paramTimesOpened, Convert.ToInt32(Company.TimesOpened));
            oOLECmd.Parameters.Add(Resource.paramUploadFolder, Company.UploadFolder);
            oOLECmd.Parameters.Add(Resource.paramCompanyStamp, Company.CompanyStamp);
            oOLECmd.Parameters.Add(Resource.paramLicenseID, Convert.ToInt32(Company.LicenceID));

            // When the DatabaseRegister table exists, the company is inserted through the registry
            // query. Otherwise the plain insert is used with only the thirteen values above.
            if (TableOperations.TableExists(sdbConnect, "DatabaseRegister"))
            {
                oOLECmd.CommandText = Resource.InsertCompanyDBRegistry;
                // The six register values are appended after the company values, giving the
                // registry query nineteen parameters. They are a fixed -1 id, "Unknown"
                // placeholders for name and backup location, the data path again as the location,
                // and the version again.
                oOLECmd.Parameters.Add(Resource.paramDBID, -1);
                oOLECmd.Parameters.Add(Resource.paramName, "Unknown");
                oOLECmd.Parameters.Add(Resource.paramLocation, Company.DataPath);
                oOLECmd.Parameters.Add(Resource.paramRegisterVersion, Company.Version);
                oOLECmd.Parameters.Add(Resource.paramClassification, ClassificationID);
                oOLECmd.Parameters.Add(Resource.paramBackupLocation, "Unknown");
            }
            else
            {
                oOLECmd.CommandText = Resource.InsertCompany;
            }

            // Both branches run the same command object; only its CommandText and parameter count
            // differ.
            dr = dataLayer.ExecuteOLEReader(sdbConnect, oOLECmd);      

            // The reader is not returned, so it is closed here. A null result is skipped without
            // error.
            if (dr != null)
            {
                if (!dr.IsClosed)
                    dr.Close();
            }  
        }
        
        /// <summary>
        /// Update the given company in WinFin.mdb
        /// </summary>
        /// <param name="sdbConnect">Connection string to WinFin.mdb</param>
        /// <param name="Company">Company object to be persisted</param>
        public static void UpdateCompany(string sdbConnect, Company Company)
        {   
            OleDbCommand oOLECmd = new OleDbCommand();
            OleDbDataReader dr;

            oOLECmd.CommandType = CommandType.StoredProcedure;            
            // Sends the same thirteen company parameters in the same order as SaveCompany's plain
            // insert, then pnLicenseID last. No register values are sent on update.
            oOLECmd.CommandText = Resource.UpdateCompany;
            
            oOLECmd.Parameters.Add(Resource.paramCompanyName, Company.CompanyName);
            oOLECmd.Parameters.Add(Resource.paramDataPath, Company.DataPath);
            oOLECmd.Parameters.Add(Resource.paramLastUsedStamp, Company.LastUsedStamp);
            
            // Dates use the same long-date text as SaveCompany, so inserts and updates store one
            // format.
            oOLECmd.Parameters.Add(Resource.paramCreationDate, Company.CreationDate.ToLongDateString());
            
            oOLECmd.Parameters.Add(Resource.paramLastUsedDate, Company.LastUsedDate.ToLongDateString());
            
            oOLECmd.Parameters.Add(Resource.paramVersion, Company.Version);
            oOLECmd.Parameters.Add(Resource.paramBureauDB, Company.BureauDB);
            oOLECmd.Parameters.Add(Resource.paramDeleted, Company.Deleted);
            oOLECmd.Parameters.Add(Resource.paramTimesDeleted, Convert.ToInt32(Company.TimesDeleted));
            oOLECmd.Parameters.Add(Resource.paramTimesOpened, Convert.ToInt32(Company.TimesOpened));
            oOLECmd.Parameters.Add(Resource.paramUploadFolder, Company.UploadFolder);
            oOLECmd.Parameters.Add(Resource.paramCompanyStamp, Company.CompanyStamp);
            oOLECmd.Parameters.Add(Resource.paramLicenseID, Convert.ToInt32(Company.LicenceID));                     

            dr = dataLayer.ExecuteOLEReader(sdbConnect, oOLECmd);      

            if (dr != null)
            {
                if (!dr.IsClosed)
                    dr.Close();
            }  
        }

        /// <summary>
        /// Mark the given company as deleted
        /// </summary>
        /// <param name="sdbConnect">Connection string to WinFin.mdb</param>
        /// <param name="Company">Company object to be persisted</param>
        public static void MarkCompanyAsDeleted(string sdbConnect, Company Company, int DeletedValue)
        {
            OleDbCommand oOLECmd = new OleDbCommand();
            OleDbDataReader dr;

            oOLECmd.CommandType = CommandType.StoredProcedure;
            // Only two values are sent: the caller's DeletedValue first and the company stamp
            // second. DeletedValue is not checked, so any int the caller supplies reaches the
            // stored query.
            oOLECmd.CommandText = Resource.MarkCompanyForDeletion;             

            oOLECmd.Parameters.Add(Resource.paramDeleted, DeletedValue);            
            oOLECmd.Parameters.Add(Resource.paramCompanyStamp, Company.CompanyStamp);            

            dr = dataLayer.ExecuteOLEReader(sdbConnect, oOLECmd);

            if (dr != null)
            {
                if (!dr.IsClosed)
                    dr.Close();
            }
        }

        /// <summary>
        /// Persist the new company Hash for the given licence ID
        /// </summary>
        /// <param name="sdbConnect">Connection string to WinFin.mdb</param>
        /// <param name="LicenceID">Licence ID</param>
        /// <param name="CompanyHash">New Company Hash</param>
        public static void UpdateCompanyHash(string sdbConnect, int LicenceID, string CompanyHash)
        {
            OleDbCommand oOLECmd = new OleDbCommand();
            OleDbDataReader dr;

            oOLECmd.CommandType = CommandType.StoredProcedure;            
            oOLECmd.CommandText = Resource.UpdateCompanyHash;             

            // Unlike the other company writes, this one works from a licence id rather than a
            // Company object. The id is bound first and the new hash second.
            oOLECmd.Parameters.Add(Resource.paramLicenseID, LicenceID);
            oOLECmd.Parameters.Add(Resource.paramCompanyHash, CompanyHash);

            dr = dataLayer.ExecuteOLEReader(sdbConnect, oOLECmd);

            if (dr != null)
            {
                if (!dr.IsClosed)
                    dr.Close();
            }  
        }        

        #endregion

        #region Licence

        /// <summary>
        /// Update a licence in WinFin
        /// </summary>
        public static void UpdateLicence(string sdbConnect, License Licence)
        {
            OleDbCommand oOLECmd = new System.Data.OleDb.OleDbCommand();
            OleDbDataReader dr;

            oOLECmd.CommandType = CommandType.StoredProcedure;
            oOLECmd.CommandText = Resource.UpdateLicence;            

            // Twenty licence values are added here, then pnLicenseID last. InsertLicence adds the
            // same first twenty in the same order, so both stored queries must keep that shared
            // order.
            oOLECmd.Parameters.Add(Resource.paramDateEntered, Licence.DateEntered.ToLongDateString());
            oOLECmd.Parameters.Add(Resource.paramExpiryDate, Licence.ExpiryDate.ToLongDateString());
            // Each Convert.ToInt32 throws OverflowException for a value outside the int range,
            // before the command is executed.
            oOLECmd.Parameters.Add(Resource.paramLimit1, Convert.ToInt32(Licence.Limit1));
            oOLECmd.Parameters.Add(Resource.paramNumberOfCompaniesUsed, Convert.ToInt32(Licence.NumberOfCompaniesUsed));
            oOLECmd.Parameters.Add(Resource.paramLimit2, Convert.ToInt32(Licence.Limit2));
            oOLECmd.Parameters.Add(Resource.paramLimit3, Convert.ToInt32(Licence.Limit3));
            oOLECmd.Parameters.Add(Resource.paramContractNumber, Convert.ToInt32(Licence.ContractNumber));
            oOLECmd.Parameters.Add(Resource.paramAuthorisationCode, Licence.AuthorisationCode);
            oOLECmd.Parameters.Add(Resource.paramCompanyName, Licence.CompanyName);
            oOLECmd.Parameters.Add(Resource.paramKeyCode, Licence.KeyCode);
            oOLECmd.Parameters.Add(Resource.paramGracePeriodEnd, Licence.GracePeriodEnd.ToLongDateString());
            oOLECmd.Parameters.Add(Resource.paramLastDateOpened, Licence.LastDateOpened.ToLongDateString());
            oOLECmd.Parameters.Add(Resource.paramProgramVersion, Licence.ProgramVersion);
            oOLECmd.Parameters.Add(Resource.paramDemoLicence, Licence.DemoLicence);
            oOLECmd.Parameters.Add(Resource.paramProductPW, Licence.ProductPW);
            oOLECmd.Parameters.Add(Resource.paramProductID, Convert.ToInt32(Licence.ProductID));
            oOLECmd.Parameters.Add(Resource.paramLicenceType, Licence.LicenceType);
            oOLECmd.Parameters.Add(Resource.paramScreens, Convert.ToInt32(Licence.Screens));
            oOLECmd.Parameters.Add(Resource.paramCompanyHash, Licence.CompanyHash);
            oOLECmd.Parameters.Add(Resource.paramLicenceMessage, Licence.LicenceMessage);
            oOLECmd.Parameters.Add(Resource.paramLicenseID, Convert.ToInt32(Licence.LicenceID));     

            dr = dataLayer.ExecuteOLEReader(sdbConnect, oOLECmd);

            if (dr != null)
            {
                if (!dr.IsClosed)
                    dr.Close();
            }
        }

        /// <summary>
        /// Insert a license to WinFin
        /// </summary>
        public static void InsertLicence(string sdbConnect, License Licence)
        {
            OleDbCommand oOLECmd = new System.Data.OleDb.OleDbCommand();
            OleDbDataReader dr;

            oOLECmd.CommandType = CommandType.StoredProcedure;
            oOLECmd.CommandText = Resource.InsertLicence;

            // Set Company Hash to Dummy value since it may not be available
            Licence.CompanyHash = "None";

            // These are the same twenty values in the same order as UpdateLicence, but no licence
            // id is sent.
            oOLECmd.Parameters.Add(Resource.paramDateEntered, Licence.DateEntered.ToLongDateString());
            oOLECmd.Parameters.Add(Resource.paramExpiryDate, Licence.ExpiryDate.ToLongDateString());
            oOLECmd.Parameters.Add(Resource.paramLimit1, Convert.ToInt32(Licence.Limit1));
            oOLECmd.Parameters.Add(Resource.paramNumberOfCompaniesUsed, Convert.ToInt32(Licence.NumberOfCompaniesUsed));
            oOLECmd.Parameters.Add(Resource.paramLimit2, Convert.ToInt32(Licence.Limit2));
            oOLECmd.Parameters.Add(Resource.paramLimit3, Convert.ToInt32(Licence.Limit3));
            oOLECmd.Parameters.Add(Resource.paramContractNumber, Convert.ToInt32(Licence.ContractNumber));
            oOLECmd.Parameters.Add(Resource.paramAuthorisationCode, Licence.AuthorisationCode);
            oOLECmd.Parameters.Add(Resource.paramCompanyName, Licence.CompanyName);
            oOLECmd.Parameters.Add(Resource.paramKeyCode, Licence.KeyCode);
            oOLECmd.Parameters.Add(Resource.paramGracePeriodEnd, Licence.GracePeriodEnd.ToLongDateString());
            oOLECmd.Parameters.Add(Resource.paramLastDateOpened, Licence.LastDateOpened.ToLongDateString());
            oOLECmd.Parameters.Add(Resource.paramProgramVersion, Licence.ProgramVersion);
            oOLECmd.Parameters.Add(Resource.paramDemoLicence, Licence.DemoLicence);
            oOLECmd.Parameters.Add(Resource.paramProductPW, Licence.ProductPW);
            oOLECmd.Parameters.Add(Resource.paramProductID, Convert.ToInt32(Licence.ProductID));
            oOLECmd.Parameters.Add(Resource.paramLicenceType, Licence.LicenceType);
            oOLECmd.Parameters.Add(Resource.paramScreens, Convert.ToInt32(Licence.Screens));
            // CompanyHash was assigned "None" just above, so this parameter is built from that
            // placeholder rather than from any hash the caller set.
            oOLECmd.Parameters.Add(Resource.paramCompanyHash, Licence.CompanyHash);
            oOLECmd.Parameters.Add(Resource.paramLicenceMessage, Licence.LicenceMessage);

            // Only execution and closing sit inside the try. A Convert.ToInt32 overflow above
            // still propagates. Any exception from ExecuteOLEReader or Close is written to the
            // console and not rethrown, so the method returns normally whether or not the row was
            // inserted.
            try
            {
                dr = dataLayer.ExecuteOLEReader(sdbConnect, oOLECmd);

                if (dr != null)
                {
                    if (!dr.IsClosed)
                        dr.Close();
                }
            }
            catch (Exception E)
            {
                System.Console.WriteLine(E.Message);
            }
        }

        /// <summary>
        /// Update an organisation - only update the organisation name and keycode in License for a given License ID
        /// </summary>
        public static void UpdateOrganisation(string sdbConnect, int LicenceID, string OrganisationName, string KeyCode)
        {
            OleDbCommand oOLECmd = new OleDbCommand();
            OleDbDataReader dr;

            oOLECmd.CommandType = CommandType.StoredProcedure;
            oOLECmd.CommandText = Resource.UpdateOrganisation;

            // Here the licence id is bound first, then name and key code. In UpdateLicence the id
            // comes last, so each stored query keeps its own order.
            oOLECmd.Parameters.Add(Resource.paramLicenseID, LicenceID);
            oOLECmd.Parameters.Add(Resource.paramCompanyName, OrganisationName);
            oOLECmd.Parameters.Add(Resource.paramKeyCode, KeyCode);

            dr = dataLayer.ExecuteOLEReader(sdbConnect, oOLECmd);

            if (dr != null)
            {
                if (!dr.IsClosed)
                    dr.Close();
            }
            
        }

        #endregion

        #region SELECT WINFIN

        /// <summary>
        /// Get license from the given license table for a given product
        /// </summary>
        /// <param name="sdbConnect">Connection string to WinFin.mdb</param>
        /// <param name="nProductID">Productid to find</param>
        /// <returns>Datareader</returns>
        public static OleDbDataReader SelectLicenseByProductID(string sdbConnect, int nProductID)
        {   
            OleDbCommand oOLECmd = new System.Data.OleDb.OleDbCommand();
            OleDbDataReader dr;
             
            oOLECmd.CommandType = CommandType.StoredProcedure;
            oOLECmd.CommandText = Resource.SelectLicenseByProductID;            
            // The product id is passed as a plain int, so values outside the Products enum range
            // of 1 to 5 reach the query unchecked.
            oOLECmd.Parameters.Add(Resource.paramProductID, nProductID);
            
            dr = dataLayer.ExecuteOLEReader(sdbConnect, oOLECmd);   

            // A reader is handed back only when it has at least one row, and the caller then owns
            // it and must close it. An empty result is closed here and reported as null, the same
            // as a null reader, so null means no usable rows.
            if (dr != null)
            {
                if (dr.HasRows)
                    return dr;
                else
                {
                    if (dr != null)
                    {
                        if (!dr.IsClosed)
                            dr.Close();
                    }
                    return null;
                }
            }
            else
                return null;               
        }

        /// <summary>
        /// Looks up the seed row for a product id, with the same null-or-open-reader contract as
        /// SelectLicenseByProductID.
        /// </summary>
        public static OleDbDataReader SelectProductSeedByProductID(string sdbConnect, int nProductID)
        {
            OleDbCommand oOLECmd = new System.Data.OleDb.OleDbCommand();
            OleDbDataReader dr;

            oOLECmd.CommandType = CommandType.StoredProcedure;
            oOLECmd.CommandText = Resource.SelectProductSeedByProductID;
            oOLECmd.Parameters.Add(Resource.paramProductID, nProductID);

            dr = dataLayer.ExecuteOLEReader(sdbConnect, oOLECmd);

            if (dr != null)
            {
                // A reader with rows is returned open; an empty one is closed here, and null is
                // returned.
                if (dr.HasRows)
                    return dr;
                else
                {
                    if (dr != null)
                    {
                        if (!dr.IsClosed)
                            dr.Close();
                    }
                    return null;
                }
            }
            else
                return null;
        }

        #region Companies

        /// <summary>
        /// Get all those companies that falls under the given license
        /// </summary>
        /// <param name="sdbConnect">Connection string to WinFin.mdb</param>
        /// <param name="nLicenceID">licence id to find</param>
        /// <returns>Datareader</returns>
        public static OleDbDataReader SelectCompaniesByLicenceID(string sdbConnect, int nLicenceID)
        {
            OleDbCommand oOLECmd = new System.Data.OleDb.OleDbCommand();
            OleDbDataReader dr;

            oOLECmd.CommandType = CommandType.StoredProcedure;            
            oOLECmd.CommandText = Resource.SelectCompaniesByLicenceID;            
            oOLECmd.Parameters.Add(Resource.paramLicenseID, nLicenceID);
            
            dr = dataLayer.ExecuteOLEReader(sdbConnect, oOLECmd);    

            // As with the other selects, an empty result closes the reader and returns null. A
            // licence with no companies therefore looks the same to the caller as a null reader
            // from the data layer.
            if (dr != null)
            {
                if (dr.HasRows)
                    return dr;
                else
                {
                    if (dr != null)
                    {
                        if (!dr.IsClosed)
                            dr.Close();
                    }
                    return null;
                }
            }
            else
                return null;         
        }

        /// <summary>
        /// Get all the companies from the company table
        /// </summary>
        /// <param name="sdbConnect">Connector string to WinFin.mdb</param>
        /// <returns>Datareader</returns>
        public static OleDbDataReader SelectAllCompanies(string sdbConnect)
        {
            OleDbCommand oOLECmd = new System.Data.OleDb.OleDbCommand();
            OleDbDataReader dr;   
            
            oOLECmd.CommandType = CommandType.StoredProcedure;
            // No parameters are bound; the command carries only the query name.
            oOLECmd.CommandText = Resource.SelectAllCompanies;
                  
            dr = dataLayer.ExecuteOLEReader(sdbConnect, oOLECmd);    

            if (dr != null)
            {
                // When rows exist, the reader stays open for the caller to read and close;
                // otherwise null comes back.
                if (dr.HasRows)
                    return dr;
                else
                {
                    if (dr != null)
                    {
                        if (!dr.IsClosed)
                            dr.Close();
                    }
                    return null;
                }
            }
            else
                return null;                          
        }

        #endregion

        #region Backup

        /// <summary>
        /// Backup Details
        /// </summary>
        public static void SaveBackupDetails(string sdbConnect, string CompanyName, string FilePath,
                                                    DateTime CreationDate, int CompanyID, string Version, int BackupID, string DiskNumber)
        {
            OleDbCommand oOLECmd = new System.Data.OleDb.OleDbCommand();

            oOLECmd.CommandType = CommandType.StoredProcedure;

            // BackupID 0 selects the insert query, and any other value, including a negative one,
            // selects the update. For example, BackupID 0 sends six values, while BackupID 7 sends
            // "7" followed by the same six.
            if (BackupID == 0)
                oOLECmd.CommandText = Resource.InsertBackupDetails;
            else
            {
                oOLECmd.CommandText = Resource.UpdateBackupDetails;
                // The id is added before the shared values, so it is the update query's first
                // parameter. Ints are sent as their string form here and in the CompanyID value
                // below.
                oOLECmd.Parameters.Add(Resource.paramBDBackupID, BackupID.ToString());
            }

            oOLECmd.Parameters.Add(Resource.paramBDCompanyName, CompanyName);
            oOLECmd.Parameters.Add(Resource.paramBDFilePath, FilePath);
            oOLECmd.Parameters.Add(Resource.paramBDCreationDate, CreationDate.ToLongDateString());
            oOLECmd.Parameters.Add(Resource.paramBDCompanyID, CompanyID.ToString());
            // Version.ToString() throws NullReferenceException when Version is null, before the
            // query runs.
            oOLECmd.Parameters.Add(Resource.paramBDVersion, Version.ToString());
            oOLECmd.Parameters.Add(Resource.paramBDDiskNumber, DiskNumber);

            dataLayer.ExecuteOLEReader(sdbConnect, oOLECmd);      
        }

        /// <summary>
        /// Select backup details
        /// </summary>
        public static OleDbDataReader SelectBackupDetails(string sdbConnect, int CompanyID)
        {
            OleDbCommand oOLECmd = new System.Data.OleDb.OleDbCommand();
            OleDbDataReader dr;

            oOLECmd.CommandType = CommandType.StoredProcedure;            
            oOLECmd.CommandText = Resource.SelectBackupDetails;            
            // CompanyID is bound as an int here, while SaveBackupDetails sends it as text under
            // the same parameter name.
            oOLECmd.Parameters.Add(Resource.paramBDCompanyID, CompanyID);

            dr = dataLayer.ExecuteOLEReader(sdbConnect, oOLECmd);

            if (dr != null)
            {
                // A reader with rows is returned open for the caller to close. An empty or null
                // result yields null, so callers cannot tell those two cases apart.
                if (dr.HasRows)
                    return dr;
                else
                {
                    if (dr != null)
                    {
                        if (!dr.IsClosed)
                            dr.Close();
                    }
                    return null;
                }
            }
            else
                return null;                  
        }

        #endregion

        #endregion
    }
}
