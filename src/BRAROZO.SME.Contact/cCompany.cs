/*
 * Holds a company as a contact record with company-level settings: VAT number, EC code, reporting
 * and transaction currencies, a GUID and a clamped period count. Refresh loads the session
 * settings first, then the company contact row, then its addresses. Save writes the contact row,
 * then each address under the returned ID, then sends the session settings back through a stored
 * procedure. Both catch any exception, stamp its Source with the time and method name, and pass it
 * to AddMessage instead of rethrowing. Save raises AfterSave whether or not it succeeded.
 */
using System;
using System.Data;
using System.Data.OleDb;
using BRAROZO.SME;
using BRAROZO.SME.Codes;
using BRAROZO.Core.DataAccess;

namespace BRAROZO.SME.Contact
{
    /// <summary>
    /// Summary description for Company.
    /// </summary>
    public class cCompany : cContact
    {
        /// <summary>
        /// Filled by GetSessionData from the CompanyGuid column and sent back by UpdateSessionData
        /// as psCompanyGUID.
        /// </summary>
        private string companyGUID = "";
        private string vatNumber = "";
        /// <summary>
        /// The property getters create these code objects lazily, but GetSessionData and
        /// UpdateSessionData read and write the fields directly.
        /// </summary>
        private cCurrencyCode transCurrCode = null;
        private cCurrencyCode repCurrCode = null;
        private cECCode eecCode = null;
        /// <summary>
        /// Set by GetSessionData from the Version column.
        /// </summary>
        private string datafileVersionNumber = "";
        private string datafilePath = "";
        /// <summary>
        /// Only assigned through PeriodCount, so once set it stays within 1 to 13; until then it is
        /// 0.
        /// </summary>
        private int periodCount;
        /// <summary>
        /// Backing delegate for AfterSave; the custom accessors store handlers here so that Save
        /// can invoke them directly.
        /// </summary>
        private AfterSaveEventHandler m_AfterSave;

        private string m_AddressId;

        public cCompany() : base() { }

        public cCompany(string connectBroker) : base(connectBroker) { }

        public cCompany( string connectString, ExceptionEnqueued target ) : base( connectString, target ) { }
        /// <summary>
        /// AfterSave Event to subscribe to if required
        /// </summary>
        public override event AfterSaveEventHandler AfterSave
        {
            add
            {
                m_AfterSave += value;
            }
            remove
            {
                m_AfterSave -= value;
            }
        }


        /// <summary>
        /// GUID of Company in LedgerConfigRef table.
        /// </summary>
        public string CompanyGUID
        {
            get { return companyGUID; }
            set { companyGUID = value; }
        }

        /// <summary>
        /// The integration code of a company read from a V1 file (its IsBRAROZOCode column).
        /// </summary>
        public string IntegrationCode { get; set; }

        /// <summary>
        /// VAT Number of the company.
        /// </summary>
        public string VATNumber
        {
            get { return vatNumber; }
            set { vatNumber = value; }
        }

        /// <summary>
        /// The transactions Currency type.
        /// </summary>
        public cCurrencyCode TransactionCurrency
        {
            // Never returns null: the first read creates an empty code bound to ConnectionBroker
            // and keeps it, so later reads return that same object.
            get
            {
                if (transCurrCode == null)
                    transCurrCode = new cCurrencyCode(ConnectionBroker);
                return transCurrCode;
            }
            set { transCurrCode = value; }
        }

        /// <summary>
        /// The reporting currency type, defaults to transactions currency.
        /// </summary>
        public cCurrencyCode ReportingCurrency
        {
            // Created on first read as its own object, separate from the one behind
            // TransactionCurrency.
            get
            {
                if (repCurrCode == null)
                    repCurrCode = new cCurrencyCode(ConnectionBroker);
                return repCurrCode;
            }
            set { repCurrCode = value; }
        }

        /// <summary>
        /// EEC Code
        /// </summary>
        public cECCode EECCode
        {
            get
            {
                if (eecCode == null)
                    eecCode = new cECCode(ConnectionBroker);
                return eecCode;
            }
            set { eecCode = value; }
        }

        /// <summary>
        /// Count of Periods in the current year
        /// </summary>
        public int PeriodCount
        {
            get { return periodCount; }
            set
            {
                // Clamps to the range 1 to 13: 0 becomes 1, 14 becomes 13, and 12 is kept. Refresh
                // assigns through this setter, so values read from the database are clamped too.
                if (value < 1)
                    periodCount = 1;
                else if (value > 13)
                    periodCount = 13;
                else
                    periodCount = value;
            }
        }

        /// <summary>
        /// The address id
        /// </summary>
        public string addressId
        {
            get { return m_AddressId; }
            set { m_AddressId = value; }
        }

        /// <summary>
        /// When called, it will save own 'Company' record. All other 'Contact'
        /// records will be not be affected by this.
        /// </summary>
        public override int Save()
        {
            try
            {
                // A zero ID means no row exists yet, so the record is flagged as new before it is
                // written.
                if (ContactID == 0)
                {
                    this.IsNew = true;
                }

                // The returned ID replaces ContactID so the addresses below can be linked to it; a
                // zero result is treated as a failure.
                ContactID = QueryLibContact.SaveContact(ConnectionBroker, 
                    ContactID, true, Code, Name, PrimaryContact, 
                    Telephone, Fax, Email, Web, 1, LastChange);

                if (ContactID == 0)
                    throw new Exception("Failed to save the company record");

                // Each address receives this company's ID and connection before it is saved, so
                // addresses added before the first save still get linked.
                for (int i = 0; i < Addresses.Count; i++)
                {
                    cAddress oCompAddr = (cAddress)Addresses[i];

                    oCompAddr.ContactID = this.ContactID;
                    oCompAddr.ConnectionBroker = this.ConnectionBroker;
                    // Blank descriptions are named after their position, so a third address with
                    // an empty description becomes "Address 2".
                    if (oCompAddr.Description == "")
                        oCompAddr.Description = "Address " + i.ToString();
                    oCompAddr.Save();
                }

                // Session settings are written last; if anything above throws, this step is
                // skipped.
                UpdateSessionData(this, ConnectionBroker);
            }
            catch (Exception ex)
            {
                // Errors are recorded here and not rethrown, so callers see a failure only through
                // the messages and a possibly zero return value.
                ex.Source = System.DateTime.Now.ToShortDateString() + " " + System.DateTime.Now.ToShortTimeString() + " : BRAROZO.SME.Contact.cCompany.Save()";
                AddMessage(ex);
            }
            // Runs even after a caught failure, so handlers cannot assume the save succeeded.
            if (null != m_AfterSave)
                m_AfterSave(this);
            return ContactID;
        }

        /// <summary>
        /// Sends the given company's VAT number, EC code, both currency codes and GUID to
        /// qryUpdateCompanyDetails; the reader returned is only closed, never read.
        /// </summary>
        public void UpdateSessionData(cCompany pCompany, string connectString)
        {
            OleDbDataReader dr;

            OleDbCommand cmd = new OleDbCommand();

            cmd.CommandType = CommandType.StoredProcedure;
            cmd.CommandText = "qryUpdateCompanyDetails";
            cmd.Parameters.Add("psVATNumber", pCompany.VATNumber);
            cmd.Parameters.Add("psEECCode", pCompany.eecCode.Code);
            cmd.Parameters.Add("psrepCurrCode", pCompany.repCurrCode.CurrencyCode);
            cmd.Parameters.Add("pstransCurrCode", pCompany.transCurrCode.CurrencyCode);
            cmd.Parameters.Add("psCompanyGUID", pCompany.companyGUID);
            dr = dataLayer.ExecuteOLEReader(connectString, cmd);

            if (dr != null && !dr.IsClosed)
                dr.Close();
        }

        /// <summary>
        /// Copies the first row of qrySelectSessionData into the backing fields and creates any
        /// missing code object with the given connection; if there is no row, every field keeps its
        /// value.
        /// </summary>
        public void GetSessionData(string pconnectString)
        {
            OleDbDataReader dr;

            OleDbCommand cmd = new OleDbCommand();

            cmd.CommandType = CommandType.StoredProcedure;
            cmd.CommandText = "qrySelectSessionData";
            dr = dataLayer.ExecuteOLEReader(pconnectString, cmd);

            if (dr != null && dr.Read())
            {
                vatNumber = dr["VATNumber"].ToString();
                if (eecCode == null)
                    eecCode = new cECCode(pconnectString);
                eecCode.Code = dr["EECCode"].ToString();
                if (repCurrCode == null)
                    repCurrCode = new cCurrencyCode(pconnectString);
                repCurrCode.CurrencyCode = dr["ReportingCurrCode"].ToString();
                if (transCurrCode == null)
                    transCurrCode = new cCurrencyCode(pconnectString);
                transCurrCode.CurrencyCode = dr["TransCurrCode"].ToString();
                companyGUID = dr["CompanyGuid"].ToString();
                datafileVersionNumber = dr["Version"].ToString();
            }

            if (dr != null && !dr.IsClosed)
                dr.Close();
        }

        /// <summary>
        /// Session data is read before the company row, and the addresses are loaded only after the
        /// reader has been closed.
        /// </summary>
        public override int Refresh()
        {
            OleDbDataReader dr = null;
            try
            {
                GetSessionData(ConnectionBroker);

                dr = QueryLibContact.SelectCompany(ConnectionBroker);

                if (dr != null && dr.Read())
                {
                    // int.Parse and Boolean.Parse throw on empty or malformed values. The catch
                    // below records the exception, and the fields already assigned keep their new
                    // values.
                    ContactID = int.Parse(dr[Resource.ContactID].ToString());
                    Company = Boolean.Parse(dr[Resource.Company].ToString());
                    Code = dr[Resource.Code].ToString();
                    Name = dr[Resource.Name].ToString();
                    PrimaryContact = dr[Resource.PrimaryContact].ToString();
                    Telephone = dr[Resource.Telephone].ToString();
                    Fax = dr[Resource.Fax].ToString();
                    Email = dr[Resource.Email].ToString();
                    Web = dr[Resource.Web].ToString();
                    PeriodCount = int.Parse(dr[Resource.CompanyPeriod].ToString());
                }

                if (dr != null && !dr.IsClosed)
                    dr.Close();

                GetAddresses();
            }
            catch (Exception ex)
            {
                ex.Source = System.DateTime.Now.ToShortDateString() + " " + System.DateTime.Now.ToShortTimeString() + " : BRAROZO.SME.Contact.cCompany.Refresh()";
                AddMessage(ex);
                // If parsing failed partway through the row, the reader may still be open, so it
                // is closed here.
                if (dr != null && !dr.IsClosed)
                    dr.Close();
            }
            // These flags are reset even when the load failed.
            HasChanged = false;
            IsNew = false;
            return ContactID;
        }

        /// <summary>
        ///Not allowed, will generate error.
        /// </summary>
        public override int Delete()
        {
            // Thrown outside any try block, so it always reaches the caller instead of going to
            // AddMessage.
            throw new Exception("You cannot delete an existing company!");
        }

         /// <summary>
         /// Compares the first company row with this object. They match when the IDs are equal, or
         /// when this object is unsaved (ID 0) and the codes are equal; for example, an unsaved
         /// object with code ABC matches a row with code ABC. If no row is read, the method returns
         /// true; any exception is recorded and the method returns false.
         /// </summary>
         private bool CompanyExists()
        {
            OleDbDataReader dr = null;

            int iContactID = 0;
            string sCode = "";

            try
            {

                dr = QueryLibContact.SelectCompany(ConnectionBroker);

                if (dr != null && dr.Read())
                {
                    iContactID = int.Parse(dr[Resource.ContactID].ToString());
                    sCode = dr[Resource.Code].ToString();

                    if (iContactID == ContactID || (ContactID == 0 && sCode == Code))
                    {
                        if (dr != null && !dr.IsClosed)
                            dr.Close();

                        return true;
                    }
                    else
                    {
                        if (dr != null && !dr.IsClosed)
                            dr.Close();

                        return false;
                    }
                }
            }
            catch (Exception ex)
            {
                ex.Source = System.DateTime.Now.ToShortDateString() + " " + System.DateTime.Now.ToShortTimeString() + " : BRAROZO.SME.Contact.cCompany.CompanyExists()";
                AddMessage(ex);
                if (dr != null && !dr.IsClosed)
                    dr.Close();

                return false;
            }
            return true;
        }
    }
}
