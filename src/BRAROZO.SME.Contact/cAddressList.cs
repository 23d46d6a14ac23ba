using System;
using System.Data;
using System.Data.OleDb;
using System.Windows.Forms;
using System.ComponentModel;

namespace BRAROZO.SME.Contact {
	// CREATION DATE: 25/09/2004
	//DESCRIPTION: An Address object, containing method to manipulate a list of addresses and databinding to a listbox
	//CHANGES: Refactoring 04/05/2005

	/// <summary>
	/// Summary description for cAddressList.
	/// </summary>
	public class cAddressList : cSMEBindingList
	{
		// Declare and populate private data members.
		private string connectString = "";
		/// <summary>
		/// Starts as an address with an empty connection string, and Items replaces it as a side
		/// effect of reading by index.
		/// </summary>
		private cAddress currentInstance = new cAddress("");

		// CREATION DATE: 25/09/2004
		public cAddressList() : base(typeof(cAddress)) {}

		//DESCRIPTION: Public access to the current address
		public cAddress Instance
		{
			get { return currentInstance; }
			set { currentInstance = value;}
		}

		//DESCRIPTION: List based on position in the array
		public cAddress Items(int Index)
		{
			// Reading an item by index also makes it the current Instance, so a plain lookup moves
			// the selection.
			currentInstance = (cAddress)this[Index];
			return (cAddress)this[Index];
		}

		//DESCRIPTION: Populate the list with the addresses in the database based on the connection string parameter given and the id of the parent
		public void Populate(string connectBroker, int nContactID)
		{
			// Get the list of addresses from the database with the parameters supplied.
			OleDbDataAdapter theAdapter = QueryLibContact.SelectAddresses(connectBroker, nContactID);
			// Create a new address to populate during the loop.
			cAddress theAddress = new cAddress(connectBroker);
			// Create a new table to bind the data to.
			DataTable theTable = new DataTable();
			// Clear the list.
			this.Clear();
			// If the connection string is empty, return
			if (connectBroker == "") return;
			// The list is already cleared, so an empty connection string leaves it empty. A
			// non-empty one is kept for Update to hand to addresses that have none of their own.
			connectString = connectBroker;
			// Fill the table.
			theAdapter.Fill(theTable);
			// Work through each row in the table and create a new address in the list.
			foreach(DataRow theRow in theTable.Rows)
			{
				theAddress = new cAddress(connectBroker);
				// int.Parse and bool.Parse throw on a null column because DBNull gives "".
				// bool.Parse accepts only "True" or "False" in any case, not "1" or "0".
				theAddress.AddressID = int.Parse(theRow[Resource.AddressID].ToString());
				theAddress.ContactID = int.Parse(theRow[Resource.ContactID].ToString());
				theAddress.Description = theRow[Resource.Description].ToString();
				theAddress.Address1 = theRow[Resource.Address1].ToString();
				theAddress.Address2 = theRow[Resource.Address2].ToString();
				theAddress.Address3 = theRow[Resource.Address3].ToString();
				theAddress.Town = theRow[Resource.Town].ToString();
				theAddress.County = theRow[Resource.County].ToString();
				theAddress.Postcode = theRow[Resource.PostCode].ToString();
				theAddress.Country = theRow[Resource.Country].ToString();
				theAddress.AddressContact = theRow[Resource.AddressContact].ToString();
				theAddress.Telephone = theRow[Resource.Telephone].ToString();
				theAddress.Fax = theRow[Resource.Fax].ToString();
				theAddress.EMail = theRow[Resource.Email].ToString();
				theAddress.IsDefault = bool.Parse(theRow[Resource.IsDefault].ToString());
				theAddress.NewRecord = false;
				this.Add(theAddress);
			}
			if(theAdapter != null) theAdapter.Dispose();
		}

		//DESCRIPTION: Save all unsaved records to the database.
		public void Update(string connectBroker)
		{
			// Loop through each address, check if it has been changed, if it has, save it
			for (int i = 0; i < this.Count; i++)
				if (((cAddress)this[i]).HasChanged)
				{
					// Uses the connection string passed in, or failing that the one kept by the
					// last non-empty Populate.
					if (((cAddress)this[i]).ConnectionBroker == "")
						((cAddress)this[i]).ConnectionBroker = (connectBroker != null && connectBroker != "") ? connectBroker : connectString;
					((cAddress)this[i]).Save();
				}
		}
	}
}
