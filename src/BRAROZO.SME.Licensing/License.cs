#region

using System;
using System.Collections;
using System.Data;
using System.Data.OleDb;
using System.IO;
using System.Reflection;
using System.Security.Cryptography;
using System.Text;
using System.Windows.Forms;
using System.Xml;
using BRAROZO.Core.DataAccess;
using BRAROZO.SME.Financials.Win.Events;
using BRAROZO.SME.Functions;

#endregion

// -------------------------- License Class -----------------------//
namespace BRAROZO.SME.Licensing
{
    /// <summary>
    ///     The user has attempted to use a config file
    ///     which does not exist
    /// </summary>
    public class ConfigFileNotFoundExeption : Exception
    {
        public ConfigFileNotFoundExeption()
        {
        }
    }

    /// <summary>
    ///     The user has attempted to use a system date
    ///     which is before the last use date
    /// </summary>
    public class SystemDateChangedException : Exception
    {
        public SystemDateChangedException()
        {
        }
    }

    /// <summary>
    ///     The user has attempted to use a central database
    ///     which does not exist
    /// </summary>
    public class CentralDBNotFoundExeption : Exception
    {
        public CentralDBNotFoundExeption()
        {
        }
    }

    /// <summary>
    ///     License object
    ///     corresponds DB Authorisations table
    ///     has both static and instance functions
    /// </summary>
    public class License
    {
        /// <summary>
        ///     This sub routine sets the fields that are needed when a new license is entered :
        ///     fields can be filled later by the user - etc name, company name.
        /// </summary>
        public License()
        {
            DateEntered = new DateTime(1899, 1, 1);
            ExpiryDate = new DateTime(1899, 1, 1);
            Limit1 = 0;
            NumberOfCompaniesUsed = 0;
            Limit2 = 0;
            Limit3 = 0;
            ContractNumber = 0;
            AuthorisationCode = "";
            CompanyName = "";
            KeyCode = "";
            GracePeriodEnd = new DateTime(1899, 1, 1);
            LastDateOpened = new DateTime(1899, 1, 1);
            ProgramVersion = Application.ProductVersion;
            DemoLicence = true;
            ProductPW = "default";
            LicenceID = 0;
            ProductID = 0;
            LicenceType = "";
            Screens = 0;
            CompanyHash = "None";
            LicenceMessage = "None";
            ConnectionString = "";
            IsLicensed = false;
            SystemDateChanged = false;
            GraceLicence = true;
            LicenseValid = false;
            Corrupt = false;
            Companies = new Companies();
            ProductID = 0;
        }

        // constants
        private const string _schemaFile = "central_schema.xsd";
        private const string _defaultsFile = "central_data.xml";
        private const string _queryDefs = "central_query.xml";

        // member variables
        private DateTime pDateEntered;
        private DateTime pExpiryDate;
        private int pLimit1;
        private int pNumberOfCompaniesUsed;
        private int pLimit2;
        private int pLimit3;
        private int pContractNumber;
        private string pAuthorisationCode;
        private string pCompanyName;
        private string pKeyCode;
        private DateTime pGracePeriodEnd;
        private DateTime pLastDateOpened;
        private string pProgramVersion;
        private bool pDemoLicence;
        private string pProductPW;
        private int pLicenceID;
        private int pProductID;
        private string pLicenceType;
        private int pScreens;
        private string pCompanyHash;
        private string pLicenceMessage;
        private string pConnectionString;
        private bool pIsLicensed;
        private bool pSystemDateChanged;
        private bool pGraceLicence;
        private bool pLicenseValid;
        private bool pCorrupt;
        private Companies pCompanies;
        private string pConfigFilePath;
        private string pCentralDBPath;

        public DateTime DateEntered
        {
            get { return pDateEntered; }
            set { pDateEntered = value; }
        }

        public DateTime ExpiryDate
        {
            get { return pExpiryDate; }
            set { pExpiryDate = value; }
        }

        public int Limit1
        {
            get { return pLimit1; }
            set { pLimit1 = value; }
        }

        public int NumberOfCompaniesUsed
        {
            get { return pNumberOfCompaniesUsed; }
            set { pNumberOfCompaniesUsed = value; }
        }

        public int Limit2
        {
            get { return pLimit2; }
            set { pLimit2 = value; }
        }

        public int Limit3
        {
            get { return pLimit3; }
            set { pLimit3 = value; }
        }

        public int ContractNumber
        {
            get { return pContractNumber; }
            set { pContractNumber = value; }
        }

        public string AuthorisationCode
        {
            get { return pAuthorisationCode; }
            set { pAuthorisationCode = value; }
        }

        public string CompanyName
        {
            get { return pCompanyName; }
            set { pCompanyName = value; }
        }

        public string KeyCode
        {
            get { return pKeyCode; }
            set { pKeyCode = value; }
        }

        public DateTime GracePeriodEnd
        {
            get { return pGracePeriodEnd; }
            set { pGracePeriodEnd = value; }
        }

        public DateTime LastDateOpened
        {
            get { return pLastDateOpened; }
            set { pLastDateOpened = value; }
        }

        public string ProgramVersion
        {
            get { return pProgramVersion; }
            set { pProgramVersion = value; }
        }

        public bool DemoLicence
        {
            get { return pDemoLicence; }
            set { pDemoLicence = value; }
        }

        public string ProductPW
        {
            get { return pProductPW; }
            set { pProductPW = value; }
        }

        public int LicenceID
        {
            get { return pLicenceID; }
            set { pLicenceID = value; }
        }

        public int ProductID
        {
            get { return pProductID; }
            set { pProductID = value; }
        }

        public string LicenceType
        {
            get { return pLicenceType; }
            set { pLicenceType = value; }
        }

        public int Screens
        {
            get { return pScreens; }
            set { pScreens = value; }
        }

        public string CompanyHash
        {
            get { return pCompanyHash; }
            set { pCompanyHash = value; }
        }

        public string LicenceMessage
        {
            get { return pLicenceMessage; }
            set { pLicenceMessage = value; }
        }

        public bool LicenseValid
        {
            get { return pLicenseValid; }
            set { pLicenseValid = value; }
        }

        public string ConnectionString
        {
            get { return pConnectionString; }
            set { pConnectionString = value; }
        }

        public bool IsLicensed
        {
            get { return pIsLicensed; }
            set { pIsLicensed = value; }
        }

        public bool SystemDateChanged
        {
            get { return pSystemDateChanged; }
            set { pSystemDateChanged = value; }
        }

        public bool GraceLicence
        {
            get { return pGraceLicence; }
            set { pGraceLicence = value; }
        }

        public bool Corrupt
        {
            get { return pCorrupt; }
            set { pCorrupt = value; }
        }

        /// <summary>
        ///     Collection of Company objects
        /// </summary>
        public Companies Companies
        {
            get { return pCompanies; }
            set { pCompanies = value; }
        }

        /// <summary>
        ///     property ProductSeed
        /// </summary>
        public int ProductSeed
        {
            get { return pProductSeed; }
            set { pProductSeed = value; }
        }

        private Events m_Events = new Events();
        private int pProductSeed;

        /// <summary>
        ///     This sub-routines updated the central database object with the information passed -
        ///     information passed should refer to an authorised licence.
        /// </summary>
        //-------------------------- GetLicence -------------------------//
        public void GetLicence(int ThisProduct)
        {
            try
            {
                //connection string created here for the license class
                ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=";
                ConnectionString = ConnectionString.Insert(ConnectionString.Length, CentralDBPath);
                ConnectionString = ConnectionString.Insert(ConnectionString.Length, "bk.dat");
                ConnectionString = ConnectionString.Insert(ConnectionString.Length, "");
                ConnectionString = ConnectionString.Insert(ConnectionString.Length,
                    ";Jet OLEDB:Database Password=YOUR_DB_PASSWORD");

                PopulateLicence(ThisProduct);
                UpdateLicense();
            }
                //if the config file is not found
            catch (ConfigFileNotFoundExeption)
            {
                throw;
            }
                //if the database is not found
            catch (CentralDBNotFoundExeption)
            {
                throw;
            }
        }

        /// <summary>
        ///     This sub gets the number of licenses for this product -
        ///     generates grace license when necessary and then populates license
        /// </summary>
        //-------------------------- PopulateLicence -------------------------//
        public void PopulateLicence(int ThisProduct)
        {
            bool okay = true;

            // check if the database is there
            var cdbp = CentralDBPath;
            cdbp = cdbp.Insert(cdbp.Length, "\\bk.dat");
            if (File.Exists(cdbp) == false)
            {
                okay = false;
                throw new CentralDBNotFoundExeption();
            }

            if (okay)
            {
                //select all fields in the authorisations table
                if (PopulateLicenseFields(ThisProduct) == false)
                {
                    InsertGraceLicence(ThisProduct);
                    GetLicence(ThisProduct); //Insert Grace
                }
                //need to check if the licence is valid
                CheckLicenseValid();
            }
        }

        /// <summary>
        ///     This sub is called upon to fill the fields of the license object by the
        ///     PopulateLicence routine - provides default values if no licence is found.
        /// </summary>
        //-------------------------- PopulateLicenseFields -------------------------//
        private bool PopulateLicenseFields(int ThisProduct)
        {
            bool result = false;
            OleDbDataReader ODR2;
            OleDbDataReader ODR = QueryLibLicenses.SelectLicenseByProductID(ConnectionString, ThisProduct);
            if (ODR != null)
            {
                if (ODR.Read())
                {
                    result = true;
                    DateEntered = DateTime.Parse(ODR[Resource.DateEntered].ToString());
                    ExpiryDate = DateTime.Parse(ODR[Resource.ExpiryDate].ToString());
                    Limit1 = int.Parse(ODR[Resource.Limit1].ToString());
                    NumberOfCompaniesUsed = int.Parse(ODR[Resource.NumberOfCompaniesUsed].ToString());
                    Limit2 = int.Parse(ODR[Resource.Limit2].ToString());
                    Limit3 = int.Parse(ODR[Resource.Limit3].ToString());
                    ContractNumber = int.Parse(ODR[Resource.ContractNumber].ToString());
                    AuthorisationCode = ODR[Resource.AuthorisationCode].ToString();
                    CompanyName = ODR[Resource.CompanyName].ToString();
                    KeyCode = ODR[Resource.KeyCode].ToString();
                    GracePeriodEnd = DateTime.Parse(ODR[Resource.GracePeriodEnd].ToString());
                    LastDateOpened = DateTime.Parse(ODR[Resource.LastDateOpened].ToString());
                    ProgramVersion = ODR[Resource.ProgramVersion].ToString();
                    DemoLicence = bool.Parse(ODR[Resource.DemoLicence].ToString());
                    ProductPW = ODR[Resource.ProductPW].ToString();
                    LicenceID = int.Parse(ODR[Resource.LicenceID].ToString());
                    ProductID = int.Parse(ODR[Resource.ProductID].ToString());
                    LicenceType = ODR[Resource.LicenceType].ToString();
                    Screens = int.Parse(ODR[Resource.Screens].ToString());
                    CompanyHash = ODR[Resource.CompanyHash].ToString();
                    LicenceMessage = ODR[Resource.LicenceMessage].ToString();
                }
            }
            if (ODR != null)
            {
                if (ODR.IsClosed == false)
                    ODR.Close();
            }
            //select the seed for this product

            ODR2 = QueryLibLicenses.SelectProductSeedByProductID(ConnectionString, ThisProduct);

            if (ODR2 != null)
            {
                if (ODR2.Read())
                    ProductSeed = int.Parse(ODR2[Resource.ProductSeed].ToString());
            }
            if (ODR2 != null)
            {
                if (ODR2.IsClosed == false)
                    ODR2.Close();
            }

            Companies.ConnectionString = ConnectionString;          // Populate relevant fields in the collection
            Companies.LicenceID = LicenceID;
            Companies.Populate(LicenceID);                              // Retrieve collecitons from the database
            return result;
        }

        /// <summary>
        ///     This method checks if the license is valid ...
        ///     -> licence code and key code (customer code) are required to match
        /// </summary>
        //-------------------------- CheckLicenseValid -------------------------//
        public virtual void CheckLicenseValid()
        {
            var tolerance = new TimeSpan(7, 0, 0);
            IsLicensed = true;
            GraceLicence = true;
            SystemDateChanged = false;
            if (LastDateOpened > ExpiryDate)
            {
                //time has passed since
                //last use - date is earlier

                SystemDateChanged = true;
                IsLicensed = false;
            }

            if ((ExpiryDate.Date >= DateTime.Now.Date) && (DateTime.Now > DateEntered))
            {
                //now is not just before
                //licence creation date

                if (CompanyName == "BRAROZO Evaluation")
                {
                    //grace period ALLWAYS
                    //active until expiry

                    GraceLicence = true;

                    //date has been
                    //manipulated too far forwards

                    if ((DateEntered > DateTime.Now) || (DateEntered < (DateEntered.Subtract(tolerance))))
                        IsLicensed = false;
                }
                else
                    GraceLicence = false;
                //licence is non grace

            }
            else //dates are after the expiry date as well
            {
                IsLicensed = false;
                GraceLicence = false;
            }

            //Validate licence codes
            if ((ValidateLicenceCode() == false) || (ValidateKeyCode() == false))
            {
                IsLicensed = false;
                Corrupt = true;
            }
        }

        /// <summary>
        ///     Generates a customer code via the generation algorithm for entry in the sme licence ui form
        /// </summary>
        //-------------------------- GetCustomerCode -------------------------//
        public string GetCustomerCode(string strCustomer)
        {
            int k;
            int l;
            int tempcode1;
            int tempcode2;
            int i;
            string customer = strCustomer;
            customer = StandardiseName(customer);
            double code1;
            double code2;
            string codestring1;
            string codestring2;
            string customercode;

            if (customer.Length >= 2)
            {
                l = 1000;
                k = 9999;
                tempcode1 = 0;
                for (i = 0; i < Convert.ToInt32(customer.Length/2d); i++)
                    tempcode1 += Convert.ToByte(customer[i]);
                tempcode2 = 0;
                for (i = Convert.ToInt32(customer.Length/2d); i <= customer.Length; i++)
                    tempcode2 += Convert.ToByte(customer[i - 1]);
                code1 = ((k - l + 1)*RndHash(tempcode1)) + l;
                code2 = ((k - l + 1)*RndHash(tempcode2)) + l;
                codestring1 = Convert.ToString(code1);
                codestring2 = Convert.ToString(code2);
                customercode = codestring1.Substring(0, 4) + codestring2.Substring(0, 4);
            }
            else
                customercode = "";
            return customercode;
        }

        /// <summary>
        ///     Returns a number between 0 and 1 for seed -> used in the
        ///     generation of the customer code
        /// </summary>
        //-------------------------- RndHash -------------------------//
        public double RndHash(long seed)
        {
            long result;
            int i;
            string seedstring = seed.ToString();
            result = 0L;

            //add the digits of the seed together
            for (i = 0; i < seedstring.Length; i++)
                result += Convert.ToInt32(seedstring.Substring(i, 1));
            //increase this number past the required least significant figure
            string resstr = result.ToString();
            while (resstr.Length < seedstring.Length + 1)
            {
                result *= 10;
                resstr = result.ToString();
            }

            double res = ((double) seed/(double) result);
            return res;
        }

        /// <summary>
        ///     Standardises a string to all uppercase, removal of characters and replace with
        ///     abbreviations
        /// </summary>
        //-------------------------- StandardiseName -------------------------//
        public string StandardiseName(string Name)
        {
            string presult = Name.ToUpper();
            presult = presult.Replace(",", "");
            presult = presult.Replace(".", "");
            presult = presult.Replace("(", "");
            presult = presult.Replace(")", "");
            presult = presult.Replace("-", "");
            presult = presult.Replace(" ", "");
            presult = presult.Replace("COMPANY", "CO");
            presult = presult.Replace("LIMITED", "LTD");
            presult = presult.Replace("&", "AND");
            return presult;
        }

        /// <summary>
        ///     Compares the authorisation code of the license object with the computed code
        /// </summary>
        //-------------------------- ValidateLicenceCode -------------------------//
        private bool ValidateLicenceCode()
        {
            bool result;
            if (AuthorisationCode == GenerateAuthCode())
                result = true;
            else
                result = false;
            return result;
        }

        /// <summary>
        ///     Compares the key code of the license object with the computed code
        /// </summary>
        //-------------------------- ValidateKeyCode -------------------------//
        private bool ValidateKeyCode()
        {
            bool result;
            if (KeyCode == GetCustomerCode(CompanyName))
                result = true;
            else
                result = false;
            return result;
        }

        /// <summary>
        ///     Generates an authorisation code for the Authorisations table
        /// </summary>
        //-------------------------- GenerateAuthCode -------------------------//
        public string GenerateAuthCode()
        {
            long value1;
            long value2;
            string result = "";
            int i;
            string expirydate;
            string screens;
            string limit1;
            string limit2;
            string limit3;

            var depindexnum = new[] {43, 75, 47, 51, 97, 13, 19, 66, 37, 79, 91, 7, 29, 83, 49, 31, 3, 87, 53, 22};

            value1 = 0L;
            value2 = 0L;

            expirydate = ExpiryDate.ToString();
            screens = Screens.ToString();
            limit1 = Limit1.ToString();
            limit2 = Limit2.ToString();
            limit3 = Limit3.ToString();

            if (ProductSeed != 0)
            {
                //Day
                result = "";
                result = result.Insert(0, expirydate.Substring(0, 2));
                i = Convert.ToInt32(result);
                if (i < 24)
                    i += 34;
                value1 += (i*39);

                //Month
                result = "";
                result = result.Insert(0, expirydate.Substring(3, 2));
                value2 += depindexnum[Convert.ToInt32(result.ToString()) + 4];

                //Year
                result = "";
                result = result.Insert(0, expirydate.Substring(6, 4));
                value2 += depindexnum[Convert.ToInt32(result.ToString())%20];

                //Screens
                screens = screens.PadLeft(4, '0');
                value1 += (screens[0] - 48)*23;
                value2 += (screens[1] - 48)*26;
                value1 += depindexnum[(screens[2] - 48) + 7];
                value2 += depindexnum[13 - (screens[3] - 48)];

                //Limit 1
                limit1 = limit1.PadLeft(6, '0');
                value2 += (limit1[0] - 48)*11;
                value2 += (limit1[1] - 48)*43;
                value1 += depindexnum[19 - (limit1[2] - 48)];
                value1 += depindexnum[(limit1[3] - 48) + 2];
                value2 += depindexnum[(limit1[4] - 48)*2];
                value1 += depindexnum[16 - (limit1[5] - 48)];

                //Limit 2
                limit2 = limit2.PadLeft(6, '0');
                value1 += (limit2[0] - 48)*52;
                value2 += (limit2[1] - 48)*45;
                value2 += depindexnum[limit2[2] - 48];
                value1 += depindexnum[9 + (limit2[3] - 48)];
                value1 += depindexnum[5 + (limit2[4] - 48)];
                value2 += depindexnum[(limit2[5] - 48) + 1];

                //Limit 3
                limit3 = limit3.PadLeft(6, '0');
                value1 += (limit3[0] - 48)*21;
                value1 += (limit3[1] - 48)*35;
                value2 += depindexnum[10 + (limit3[2] - 48)];
                value2 += depindexnum[12 - (limit3[3] - 48)];
                value2 += depindexnum[15 + (limit3[4] - 48)];
                value1 += depindexnum[19 - ((limit3[5] - 48)*2)];

                value2 += ((KeyCode[0] - 48)*3);
                value2 += ((KeyCode[1] - 48)*12);
                value1 += ((KeyCode[2] - 48)*53);
                value1 += ((KeyCode[3] - 48)*27);
                value2 += ((KeyCode[4] - 48)*31);

                //Licence type
                i = 0;
                if (LicenceType[0] == 'N') i = 76;
                if (LicenceType[0] == 'S') i = 24;
                if (LicenceType[0] == 'D') i = 39;
                i *= (ProductSeed%23);
                value1 += i;

                value1 = ((value1*ProductSeed)%10000);
                value2 = ((value2*ProductSeed)%10000);
            }

            result = value1.ToString() + value2.ToString();
            return result;
        }

        /// <summary>
        ///     Updates the Authorisations table's LastDateOpened field
        /// </summary>
        //-------------------------- UpdateLicense -------------------------//
        public void UpdateLicense()
        {
            if (DateTime.Now > LastDateOpened)
            {
                LastDateOpened = DateTime.Now;
                QueryLibLicenses.UpdateLicence(ConnectionString, this);
            }
        }

        /// <summary>
        ///     An overloaded method to Update License where we can pass a boolean for
        ///     Do not Update Last date opened
        /// </summary>
        //-------------------------- UpdateLicense -------------------------//
        public void UpdateLicense(bool DontUpDateLastOpened)
        {
            QueryLibLicenses.UpdateLicence(ConnectionString, this);
        }

        /// <summary>
        ///     Inserts a license in the Database
        /// </summary>
        //-------------------------- InsertLicense -------------------------//
        public void InsertLicence()
        {
            QueryLibLicenses.InsertLicence(ConnectionString, this);
        }

        /// <summary>
        ///     Inserts a Grace Period license in the Database
        /// </summary>
        //-------------------------- InsertLicence -------------------------//
        public void InsertGraceLicence(int ThisProduct)
        {
            CompanyName = "BRAROZO Evaluation";
            KeyCode = GetCustomerCode("BRAROZO Evaluation");
            ExpiryDate = DateTime.Now.AddDays(7d);
            DateEntered = DateTime.Now;
            ProductID = ThisProduct;
            LicenceType = "S";
            Screens = 1;
            Limit1 = 1;
            Limit2 = 0;
            Limit3 = 0;
            AuthorisationCode = GenerateAuthCode();
            GracePeriodEnd = ExpiryDate;
            LastDateOpened = DateTime.Today;


            QueryLibLicenses.InsertLicence(ConnectionString, this);
        }

        /// <summary>
        ///     Called to add the company to the database and license object in memory
        /// </summary>
        //-------------------------- TakeLicense -------------------------//
        public void TakeLicense(Company Company)
        {
            bool found = false;

            //check to see if this stamp is already in the db
            //if it is then we need to re-affirm its isnumber
            // and delete flag
            var Companies = new Companies();
            Companies.ConnectionString = ConnectionString;
            Companies.Populate();
            foreach (Company tempcompany in Companies)
            {
                if (tempcompany.CompanyStamp == Company.CompanyStamp)
                {
                    //need just to re-instate this record with deleted
                    // flag undone and time deleted led at 0
                    QueryLibLicenses.MarkCompanyAsDeleted(ConnectionString, Company, 0);
                    found = true;
                }
            }

            //if the stamp was not found in the database then insert the record
            if (found == false)
            {
                //made public to cater for companies upgraded from versions lower than 3.7
                Company.GenerateCompanyGuid();

                Company.LicenceID = LicenceID;
                this.Companies.Add(Company);

                //updates the database
                QueryLibLicenses.SaveCompany(ConnectionString, Company);
            }

            UpdateGUIDHash();
            m_Events.FireNewCompanyAddedToLicence();
        }

        /// <summary>
        ///     Update Company details in transaction class/database
        /// </summary>
        //--------------------------- UpDateCompany ----------------------//
        public void UpdateCompany(Company Company)
        {
            QueryLibLicenses.UpdateCompany(ConnectionString, Company);
        }

        /// <summary>
        ///     Same as Delete company except that tracker should not clear the
        ///     MyCompany Registry
        /// </summary>
        //-------------------------- GiveLicense -------------------------//
        public void GiveLicense(Company Company)
        {
            //removes the record from the databse
            //we do not actually remove it - just change a flag
            QueryLibLicenses.MarkCompanyAsDeleted(ConnectionString, Company, -1);
            Companies.Remove(Company);

            UpdateGUIDHash();

            m_Events.FireCompanyRemovedFromLicence();
        }

        /// <summary>
        ///     Deletes all conmpanies from the database
        /// </summary>
        //-------------------------- RemoveAllCompanies -------------------------//
        public void RemoveAllCompanies()
        {
            foreach (Company tempcompany in Companies)
                QueryLibLicenses.MarkCompanyAsDeleted(ConnectionString, tempcompany, -1);
            Companies.Clear();
            UpdateGUIDHash();
            m_Events.FireRefreshCompanyListEvent();
        }

        /// <summary>
        ///     Updates the License object and the related field in the Authorisations table.
        ///     It is required that the list has altered for the hash code to be modified
        /// </summary>
        public void UpdateGUIDHash()
        {
            string Stampstring;
            byte[] StringArray;

            var Encode = new ASCIIEncoding();
            Company tempcompany;

            HashAlgorithm HashFunction = new SHA1CryptoServiceProvider();

            IEnumerator Enum = Companies.GetEnumerator();
            Stampstring = "";
            while (Enum.MoveNext())
            {
                tempcompany = (Company) Enum.Current;
                Stampstring = Stampstring.Insert(Stampstring.Length, tempcompany.CompanyStamp);
            }
            StringArray = Encode.GetBytes(Stampstring);
            CompanyHash = Encode.GetString(HashFunction.ComputeHash(StringArray));
            QueryLibLicenses.UpdateCompanyHash(ConnectionString, LicenceID, CompanyHash);
        }

        /// <summary>
        ///     Searches the List for the certain stamp and returns the reference to the company object.
        /// </summary>
        //-------------------------- FindCompany -------------------------//
        public Company FindCompany(string SearchGuid)
        {
            Company TempCompany;
            IEnumerator Enum = Companies.GetEnumerator();
            Company Result = null;
            while (Enum.MoveNext())
            {
                TempCompany = (Company) Enum.Current;
                if (TempCompany.CompanyStamp == SearchGuid)
                    Result = TempCompany;
            }
            return Result;
        }

        #region Upgrade Central database + MigrateToNewLicenceFile

        /// <summary>
        /// Introduced in 3.70 to properly read max file length 
        /// </summary>
        /// <returns></returns>
        public bool MigrateToNewLicenceFile()
        {
            // file name : central.dat
            // fix the 255 licence error by changing file name to bk.dat
            var dbpath = CentralDBPath + "\\central.dat";
            var bkpath = CentralDBPath + "\\bk.dat";
            var bktemp = CentralDBPath + "\\bktemp.dat";

            bool hascentraldat = File.Exists(dbpath);
            bool hasbkdat = File.Exists(bkpath);
            bool hasbktemp = File.Exists(bktemp);

            if (hasbkdat)
                return false; // nothing to do here

            if (hascentraldat && !hasbkdat && hasbktemp != false)
            {
                var fi = new FileInfo(dbpath);
                fi.CopyTo(bkpath);
                return true;
            }
            if (!hascentraldat && !hasbkdat && hasbktemp != false)
            {
                var fi = new FileInfo(bktemp);
                fi.CopyTo(bkpath);
                return true;
            }
            return false;
        }

        public void UpdateCentralDatabase()
        {
            string databaseFile;

            var a = Assembly.GetExecutingAssembly();
            string aPath = a.Location;
            string aFolder = Path.GetDirectoryName(aPath) + Path.DirectorySeparatorChar;

            string schemaFile = aFolder + _schemaFile;
            string defaultsFile = aFolder + _defaultsFile;
            string queryDefs = aFolder + _queryDefs;

            try
            {
                //get central database path
                databaseFile = CentralDBPath;
                databaseFile = databaseFile.Insert(databaseFile.Length, "\\bk.dat");

                if (File.Exists(databaseFile) == false)
                    throw new CentralDBNotFoundExeption();

                // create and populate the database using the xsd schema
                dataLayer.CreateNewDatabase(databaseFile, databaseFile, schemaFile, defaultsFile, queryDefs);
            }
            catch (CentralDBNotFoundExeption)
            {
                throw;
            }
            catch (Exception ex)
            {
                Console.WriteLine("Upgrade of bk.dat did not succeed");
                Console.Write(ex.Message + " at " + ex.Source.ToString());
            }
        }

        #endregion
#region Code moved from dataLayer.  Get central db path, attach central database etc.

        public string CentralDBPath
        {
            get
            {
                bool noFile = true;

                if (File.Exists(ConfigFilePath) == false)
                {
                    noFile = false;
                    pCentralDBPath = null;

                    throw new ConfigFileNotFoundExeption();
                }

                if (noFile)
                {
                    var doc = new XmlDocument();
                    doc.Load(ConfigFilePath);
                    XmlNodeList rootNodes = doc.GetElementsByTagName("configuration");
                    int i = 0;

                    pCentralDBPath = null;
                    for (; i < rootNodes.Count; i++)
                    {
                        if (rootNodes.Item(i).ChildNodes.Item(0).Name == "CommonFilesLocation")
                            pCentralDBPath = rootNodes.Item(i).ChildNodes.Item(0).InnerXml;
                    }
                }
                if (pCentralDBPath == "")
                {
                    var tmpFile = new ConfigReaderWriter();

                    string filepathforcentral = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData);
                    filepathforcentral = filepathforcentral.Insert(filepathforcentral.Length, "\\");
                    filepathforcentral = filepathforcentral.Insert(filepathforcentral.Length, Application.CompanyName);
                    filepathforcentral = filepathforcentral.Insert(filepathforcentral.Length, "\\");

                    tmpFile.WriteXMLData("configuration", "CommonFilesLocation", ConfigReaderWriter.ConfigFileType.COMMON, filepathforcentral);

                    pCentralDBPath = pCentralDBPath.Insert(pCentralDBPath.Length, "");
                    pCentralDBPath = pCentralDBPath.Insert(pCentralDBPath.Length, filepathforcentral);
                    pCentralDBPath = pCentralDBPath.Insert(pCentralDBPath.Length, "");
                }
                return pCentralDBPath.Substring(0, (pCentralDBPath.Length));
            }
            set { pCentralDBPath = value; }
        }

        public string ConfigFilePath
        {
            get
            {
                string configFilePath;
                configFilePath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData);
                configFilePath = configFilePath.Insert(configFilePath.Length, "\\");
                configFilePath = configFilePath.Insert(configFilePath.Length, Application.CompanyName);
                configFilePath = configFilePath.Insert(configFilePath.Length, "\\");
                configFilePath = configFilePath.Insert(configFilePath.Length, "Common.XML");

                pConfigFilePath = configFilePath;
                return pConfigFilePath;
            }
        }
        #endregion
    }
}
