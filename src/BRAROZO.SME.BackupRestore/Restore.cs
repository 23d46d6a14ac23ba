using System;
using System.IO;
using System.Diagnostics;
using System.Text;
using System.Windows.Forms;

using BRAROZO.SME.Functions;
using BRAROZO.SME.Licensing;
using BRAROZO.SME.Contact;
using BRAROZO.SME.Financials.Win.Events;
using BRAROZO.SME.Financials.BusinessLogic;
using BRAROZO.Core.DataAccess;


namespace BRAROZO.SME.BackupRestore
{
    public class Restore
    {
        //Object for events..
        private static BRAROZO.SME.Financials.Win.Events.Events m_Events = new BRAROZO.SME.Financials.Win.Events.Events();

        /// <summary>
        /// Restores a backup over the company with the same GUID. If no company has that GUID, the
        /// backup goes to a new file the user picks, as long as the licence limit allows another
        /// company.
        /// </summary>
        public static void RestoreFile(string sourceFile, BRAROZO.SME.Financials.BusinessLogic.appEngine theAppEngine)
        {
            bool restoreRequired = true;
            bool addCompanyToList = true;
            string destinationFile = null;
            string tempFilename = null;
            string companyGuid = null;
            
            try
            {
                if(File.Exists(sourceFile))
                {
                    // Copy the source backup file to a temporary data file
                    // in the same directory as the source backup file.
                    Functions.Functions oFunction = new Functions.Functions();
                    string sPath = BRAROZO.SME.Functions.Functions.GetPath(sourceFile);
                    // The work copy sits beside the backup, so the backup itself is never opened
                    // or upgraded.
                    tempFilename = sPath + System.Guid.NewGuid().ToString("N") + ".tmp";
                    
                    while(File.Exists(tempFilename))
                    {
                        // if filename already exists for some strange reason then continue to try
                        // to generate a temporary filename, available one.
                        tempFilename = sPath + System.Guid.NewGuid().ToString("N") + ".tmp";
                    }
                    File.Copy(sourceFile, tempFilename, true);

                    // Get the company details from the backup datafile.
                    string connectionString = GetConnectionString(tempFilename);
                    // Built before the company is read, because the constructor works on the
                    // temporary copy's connection string.
                    UpgradeDatafile theUpgrader = new UpgradeDatafile(connectionString);
                    
                    // Get the CompanyGUID stored within the backup file.
                    Contact.cCompany tempCompany = new Contact.cCompany( connectionString );
                    tempCompany.Refresh();
                    // An empty GUID skips the lookup below, so the backup is treated as a new
                    // company.
                    companyGuid = tempCompany.CompanyGUID.Trim();

                    // Get a reference to the users license based on the product.
                    License machLicence = new License();
                    // The licence is always the Financials product, whatever product the caller is
                    // running.
                    machLicence.GetLicence(Convert.ToInt32(BRAROZO.SME.Licensing.Products.Financials));
                    machLicence.Companies.Populate(machLicence.LicenceID);

                    // Try find the company within the existing company list.
                    Licensing.Company foundCompany = null;
                    if(companyGuid.Length > 0)
                        foundCompany = machLicence.FindCompany(companyGuid);

                    // If we didn't find the company then check the license
                    // to see if we're allowed to create a new one.
                    if(foundCompany == null )
                    {
                        // A new company is allowed only while the count is below Limit1. For
                        // example, with a limit of 3 and 3 companies, the restore is skipped
                        // without any message.
                        if(machLicence.Limit1 > machLicence.Companies.Count)
                        {
                            // Ask where the user wants to restore the company to
                            SaveFileDialog saveFileDialog = new SaveFileDialog();
                            saveFileDialog.Filter = "Bookkeeping Data Files|*.acc";
                            saveFileDialog.InitialDirectory = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments);
                            saveFileDialog.FileName = Path.GetFileNameWithoutExtension(sourceFile) + ".acc";
                            // Cancelling the dialog leaves both flags false, so nothing is copied,
                            // registered or reloaded.
                            if(saveFileDialog.ShowDialog() == DialogResult.OK)
                            {
                                // Proceed with restoring the file
                                destinationFile = saveFileDialog.FileName;
                                restoreRequired = true;
                                addCompanyToList = true;
                            }
                            else
                            {
                                // User cancelled so abort the restore.
                                destinationFile = null;
                                restoreRequired = false;
                                addCompanyToList = false;
                            }
                        }
                        else
                        {
                            // Company doesnt exist already but we've reached the maximum
                            // allowed for this license, so abort the restore.
                            destinationFile = null;
                            restoreRequired = false;
                            addCompanyToList = false;
                        }
                    }
                    else
                    {
                        // The company already exists so just overwrite the existing company.
                        destinationFile = foundCompany.DataPath;
                        // The existing company keeps its licence entry, so it is overwritten in
                        // place and not charged again.
                        restoreRequired = true;
                        addCompanyToList = false;
                    }
                }
                else
                {
                    // The backup file was not found.
                    StringBuilder exceptionMessage = new StringBuilder();
                    exceptionMessage.Append("Backup file \"");
                    exceptionMessage.Append(sourceFile);
                    exceptionMessage.Append("\" could not be found.\n");
                    exceptionMessage.Append("Please check the file exists and try again.");
                    // This is thrown inside the try, so the finally block still runs. tempFilename
                    // is still null at this point.
                    throw new FileNotFoundException(exceptionMessage.ToString(), sourceFile);
                }

                if(restoreRequired)
                {
                    // all of the files that have been open will need to close until
                    // the restore of the file has been completed
                    m_Events.FireRefreshApplication( true );

                    // Copy the temporary datafile to the destination backup file.
                    File.Copy(tempFilename, destinationFile, true);
                }
                
                // Registration happens only after the file is in place, because AddCompanyToList
                // opens destinationFile.
                if(addCompanyToList)
                {
                    if(restoreRequired)
                    {
                        //Restoring a new company file, so add it to the company list.
                        AddCompanyToList(destinationFile,theAppEngine);
                        restoreRequired = true;
                    }
                }
                
                object Obj = null;
                // The reload uses the GUID read from the backup. For a backup with a blank GUID,
                // this may not match the GUID that AddCompanyToList assigns.
                if(restoreRequired)
                    Obj = m_Events.FireReloadCompanyEvent( destinationFile, companyGuid);                    
            }
            finally
            {
                // Failing to delete the temporary file is only traced, so it never hides an
                // exception from the restore.
                try
                {
                    // Delete the temporary restore file.
                    if(File.Exists(tempFilename))
                        File.Delete(tempFilename);
                }
                catch(Exception e)
                {
                    Trace.WriteLine(e.Message);
                }
            }
        }

        /// <summary>
        /// Opens the restored file and charges one licence slot for it. The backup's GUID is reused
        /// if present, otherwise a new one is made, and it is written back into the file.
        /// </summary>
        private static void AddCompanyToList( string fileName, BRAROZO.SME.Financials.BusinessLogic.appEngine theAppEngine)
        {
            // Get new connection string from new backup data file name
            string connectionString = GetConnectionString(fileName);

            // Create a new Company for the new company
            Contact.cCompany aCompany = new Contact.cCompany(connectionString);

            // Attach to File
            if (theAppEngine == null)
            {
                // A caller may pass null, and then a separate engine is built just for this
                // registration.
                theAppEngine = new BRAROZO.SME.Financials.BusinessLogic.appEngine(connectionString, false);
            }

            // Get the new company
            theAppEngine.LoadCompany(connectionString);

            // And attach to company record           
            theAppEngine.AttachCompany(connectionString, aCompany);

            // Charge License here
            if (theAppEngine.CurrentCompany.CurrentMode == BRAROZO.SME.EditingMode.NOEDIT)
            {
                // Charge license                              
                theAppEngine.Licence = new License();
                theAppEngine.Licence.GetLicence(Convert.ToInt32(BRAROZO.SME.Licensing.Products.Financials));

                // A GUID made only of spaces counts as missing and is replaced.
                if (theAppEngine.CurrentCompany.CompanyGUID.Trim().Length <= 0)
				{
                    theAppEngine.CurrentCompany.CompanyGUID = Guid.NewGuid().ToString();
				}

                Licensing.Company aLicenseCompany = new Licensing.Company();
                aLicenseCompany.CompanyName = theAppEngine.CurrentCompany.Name;
                aLicenseCompany.DataPath = fileName;
                aLicenseCompany.CompanyStamp = theAppEngine.CurrentCompany.CompanyGUID;
                theAppEngine.Licence.TakeLicense(aLicenseCompany);
                aCompany.ContactID = theAppEngine.CurrentCompany.ContactID;
                aCompany.Refresh();
                // The GUID is set after Refresh so that the reload does not overwrite it before
                // Save.
                aCompany.CompanyGUID = aLicenseCompany.CompanyStamp;
                aCompany.Save();

                aCompany.CompanyGUID = aLicenseCompany.CompanyStamp;
            }
        }

        // Returns a string formatted as a connection string to a
        // file formatted with the Access database connection string
        // prefix.
        private static string GetConnectionString(string fileName)
        {
            // The file name is appended unquoted, so a path containing ';' would end the Data
            // Source value early.
            string connectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + fileName;

            return connectionString; 
        }
    }
}
