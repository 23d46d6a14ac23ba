/*
 * Loads every contact into a binding list of cContact, reading each row by column position and
 * deriving a single ContactType from the customer, supplier and bank flags. Lookups by ID or code
 * also set the current instance, and Update saves changed contacts using the connection string
 * stored by Populate.
 */
namespace BRAROZO.SME.Contact
{
	using System;
	using System.Data;
	using System.Data.OleDb;

	public class cContactList : BRAROZO.SME.cSMEBindingList
	{
		// Initialise the contents of the Contacts collection
		// =====================================================================
		private string connectString = "";
		/// <summary>
		/// Starts as an empty contact, so Instance returns an object even before any lookup.
		/// </summary>
		private cContact currentInstance = new cContact();
		public cContactList() : base(typeof(cContact))
		{
		}

		public void Populate(string connectBroker)
		{
			OleDbDataAdapter adapter = QueryLibContact.SelectContacts(connectBroker);
			DataTable dt;
			connectString = connectBroker;
			dt = new DataTable();
			// Rows are added to whatever the list already holds; nothing is cleared first.
			adapter.Fill(dt);
			FillRows(dt);
		}

		private void FillRows(DataTable listCont)
		{
			object[] theObjects;
			cContact theContact;

			foreach(DataRow r in listCont.Rows)
			{
				theObjects = r.ItemArray;
				// Columns 3 to 7 are optional text fields, and DBNull becomes an empty string so
				// that the string casts below succeed; columns 0 to 2 and 8 to 10 are cast
				// directly and must hold values.
				for (int j=3; j<8; j++)
					if (theObjects[j] is System.DBNull)
					  theObjects[j] = "";
				
				theContact = new cContact();
				theContact.ContactID = (int)theObjects[0];
				theContact.Code = (string)theObjects[1];
				theContact.Name = (string)theObjects[2];
				theContact.PrimaryContact = (string)theObjects[3];
				theContact.Telephone = (string)theObjects[4];
				theContact.Fax = (string)theObjects[5];
				theContact.Email = (string)theObjects[6];
				theContact.Web = (string)theObjects[7];						
				theContact.IsCustomer = (bool)theObjects[8];
				theContact.IsSupplier = (bool)theObjects[9];
                theContact.IsBank = (bool)theObjects[10];
				theContact.ConnectionBroker = connectString;
				// HasChanged is cleared after the property writes, so contacts that have just been
				// loaded are skipped by Update.
				theContact.HasChanged = false;

				// Use a ContactType property instead of the separate bools,
				// because the grid controls only use one data member to filter rows.
				if (theContact.IsCustomer) theContact.ContactType = "Customer";
				// Later checks overwrite earlier ones, so a contact that is both customer and bank
				// ends up as "Bank"; with no flag set it becomes "Company".
				if (theContact.IsSupplier) theContact.ContactType = "Supplier";
				if (theContact.IsBank) theContact.ContactType = "Bank";
				if (!theContact.IsCustomer && !theContact.IsSupplier && !theContact.IsBank) theContact.ContactType = "Company";

				theContact.GetAddresses();
				base.Add(theContact);
			}
		}

		/// <summary>
		/// Reads the base entries directly, so currentInstance changes only on a match; with no
		/// match, null is returned.
		/// </summary>
		public cContact Items(int ContactID)
		{
			for (int i=0; i<Count; i++)
				if (((cContact) base[i]).ContactID == ContactID)
				{
					currentInstance = (cContact) base[i];
					return (cContact) base[i];
				}
			return null;
		}

		// Item name
		public cContact this[string ContactCode]
		{
			get
			{
				for (int i=0; i<Count; i++)
				if (((cContact) base[i]).Code == ContactCode)
				{
					currentInstance = (cContact) base[i];
					return (cContact) base[i];
				}
				return null;
			}
		}

      /// <summary>
      /// The same rule as cBankList.Update: only contacts with HasChanged are saved, and an empty
      /// ConnectionBroker is filled from the string stored by Populate.
      /// </summary>
      public override void Update()
      {
         for (int i = 0; i < Count; i++)
            if (((cContact)base[i]).HasChanged)
            {
               if (((cContact)base[i]).ConnectionBroker == "")
                  ((cContact)base[i]).ConnectionBroker = connectString;

               ((cContact)base[i]).Save();
            }
      }
		// Current Instance
		public cContact Instance
		{
			get { return currentInstance; } 
			set { currentInstance = value; }
		}
	}
}
