/*
 * Flattens a contact and its first address into one object whose public string fields are ready
 * for printing. The constructor copies the contact's own properties, then the first entry of its
 * Addresses. A null contact leaves every field at its default, which is how formattedContactList
 * builds its initial instance.
 */
using BRAROZO.SME.Contact;

namespace BRAROZO.SME.Contact
{
	/// <summary>
	/// Formatted Contact and Address records, suitable for printing
	/// </summary>
	public class formattedContact : cContact
	{
		public string Address1;
		
		public string Address2;
		
		public string Address3;
		
		public string Town;
		
		public string County;
		
		public string PostCode;

		public string Country;

		public string AddressContact;

		public string AddressTelephone;

		public string AddressFax;

		public string AddressEmail;

        /// <summary>
        /// The constructor does not set this, so it stays null until assigned.
        /// </summary>
        private cContact m_ContactObject;

        public cContact ContactObject
        {
            get { return m_ContactObject; }
            set { m_ContactObject = value; }
        }
		
		public formattedContact( string connectString, cContact Contact ):base()
		{
            // Initialise this cAddress component.
            cAddress addr = new cAddress( connectString );

            // The contact's address list is not copied; only its first address is flattened into
            // the fields below.
            if (Contact != null)
            {
                this.Code = Contact.Code;
                this.Company = Contact.Company;
                this.ConnectionBroker = Contact.ConnectionBroker;
                this.ContactID = Contact.ContactID;
                this.ContactType = Contact.ContactType;
                this.CurrentMode = Contact.CurrentMode;
                this.Email = Contact.Email;
                this.Fax = Contact.Fax;
                this.IsBank = Contact.IsBank;
                this.IsCustomer = Contact.IsCustomer;
                this.IsSupplier = Contact.IsSupplier;
                this.LastChange = Contact.LastChange;
                this.Name = Contact.Name;
                this.Narrative = Contact.Narrative;
                this.PrimaryContact = Contact.PrimaryContact;
                this.Telephone = Contact.Telephone;
                this.Web = Contact.Web;
            }

            // With no addresses, the address fields stay null; when an address exists, it replaces
            // the cAddress created above.
            if (Contact != null && Contact.Addresses != null && Contact.Addresses.Count > 0)
            {
                addr = Contact.Addresses.Items(0);

                this.Address1 = addr.Address1;
                this.Address2 = addr.Address2;
                this.Address3 = addr.Address3;
                this.Town = addr.Town;
                this.County = addr.County;
                this.PostCode = addr.Postcode;
                this.Country = addr.Country;
                this.AddressContact = addr.AddressContact;
                this.AddressTelephone = addr.Telephone;
                this.AddressFax = addr.Fax;
                this.AddressEmail = addr.EMail;
            }
		}
	}
}
