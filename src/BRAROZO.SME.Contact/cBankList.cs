/*
 * Loads and holds cBank objects for binding. Each Populate overload fetches an adapter from
 * QueryLibContact, and PopulateDetails turns its rows into banks, each of which also loads its own
 * addresses and accounts. The connection string used is kept for Update and Instance. Lookups by
 * position, ID or code remember the bank they return as the current instance.
 */
namespace BRAROZO.SME.Contact
{
	using System;
	using System.Data;
	using System.Data.OleDb;

	public class cBankList : BRAROZO.SME.cSMEBindingList
	{
		/// <summary>
		/// The last bank read or set through an indexer or Items; Instance creates one when none is
		/// held.
		/// </summary>
		private cBank currentInstance;
		private string connectString = "";

		public cBankList() : base(typeof(cBank))
		{
		}

		public void Populate(string connectBroker)
		{
			OleDbDataAdapter adapter = QueryLibContact.SelectBanks(connectBroker);
			// A null adapter leaves the list as it was; only a query that returns an adapter
			// clears and refills it.
			if (adapter != null)
				PopulateDetails(connectBroker, adapter);
		}

		public void Populate(string connectBroker, string sContactCode)
		{
			OleDbDataAdapter adapter = QueryLibContact.SelectBanks(connectBroker, sContactCode);
			if (adapter != null)
				PopulateDetails(connectBroker, adapter);
		}

		public void Populate(string connectBroker, int nContactID)
		{
			OleDbDataAdapter adapter = QueryLibContact.SelectBanksByID(connectBroker, nContactID);
			if (adapter != null)
				PopulateDetails(connectBroker, adapter);
		}

		private void PopulateDetails(string connectBroker, OleDbDataAdapter objAdapter)
		{
			cBank item = new cBank(connectBroker);
			connectString = connectBroker;
			// local variables
			int nContactID = 0;
			DataTable dt = new DataTable();

			objAdapter.Fill(dt);

			// Clear runs only after Fill has succeeded, so a failed query leaves the old contents
			// in place.
			Clear();
			foreach (System.Data.DataRow r in dt.Rows)
			{
				try
				{
					item = new cBank(connectBroker);
					// Any parse failure below is written to the console and thrown on to the
					// caller, with the banks before it in the list.
					item.ContactID = int.Parse(r[Resource.ContactID].ToString());
					// nContactID holds the ID of the last bank added, so consecutive rows with the
					// same ID collapse into one bank: IDs 5, 5, 7 give two banks. A repeated ID
					// that is not next to its twin is added again.
					if (nContactID != item.ContactID)
					{
						item.Company = bool.Parse(r[Resource.Company].ToString());
						item.Code = r[Resource.ContactCode].ToString();
						item.Name = r[Resource.altName].ToString();
						item.PrimaryContact = r[Resource.ContactPrimary].ToString();
						item.Telephone = r[Resource.ContactTelephone].ToString();
						item.Fax = r[Resource.ContactFax].ToString();
						item.Email = r[Resource.ContactEmail].ToString();
						item.Web = r[Resource.URL].ToString();
						// An empty LastChange becomes the fixed early date, not a default value.
						if (r[Resource.LastChange].ToString() != "")
							item.LastChange = DateTime.Parse(r[Resource.LastChange].ToString());
						else
							item.LastChange = DateTime.Parse("01 January 1801");
						item.Populate(
							r[Resource.Cat1].ToString(),
							r[Resource.Cat2].ToString(),
							r[Resource.VATNumber].ToString(),
							r[Resource.EECCode].ToString(),
							r[Resource.CurrCode].ToString(),
							double.Parse(r[Resource.PurchCreditLimit].ToString()),
							double.Parse(r[Resource.SalesCreditLimit].ToString()),
							r[Resource.LastInvoiceDate].ToString(),
							int.Parse(r[Resource.NominalID].ToString()),
							double.Parse(r[Resource.BalTM].ToString()),
							double.Parse(r[Resource.BalM1].ToString()),
							double.Parse(r[Resource.BalM2].ToString()),
							double.Parse(r[Resource.BalM3].ToString()),
							double.Parse(r[Resource.BalNow].ToString()),
							double.Parse(r[Resource.ToYTD].ToString()),
							double.Parse(r[Resource.ToLY].ToString()),
							double.Parse(r[Resource.ToAT].ToString()),
							double.Parse(r[Resource.ToTM].ToString()),
							double.Parse(r[Resource.ToEE].ToString()),
							r[Resource.PSDiscount].ToString(),
							double.Parse(r[Resource.Unallocated].ToString()),
							r[Resource.ReportingCurrCode].ToString(),
							// Bool fields
							bool.Parse(r[Resource.Customer].ToString()),
							bool.Parse(r[Resource.Supplier].ToString()),
							bool.Parse(r[Resource.Bank].ToString()));

						// Each bank runs its own address and account queries, so a list of n banks
						// makes 2n further queries.
						item.Addresses.Populate(connectBroker, item.ContactID);
                        item.Accounts.Populate(connectBroker, item.ContactID);
						nContactID = item.ContactID;
					}
					else
						item = null;
				}
				catch (System.Exception e)
				{
					Console.Write(e.Message);
					throw;
				}
				if (item != null)
					Add(item);
			}
		}

		/// <summary>
		/// Saves only the banks flagged HasChanged, filling an empty ConnectionBroker with the
		/// string from the last Populate; Save() records its own errors instead of throwing, so one
		/// failure does not stop the rest.
		/// </summary>
		public override void Update()
		{
			for (int i = 0; i < Count; i++)
				if (this[i].HasChanged)
				{
					if (this[i].ConnectionBroker == "")
						this[i].ConnectionBroker = connectString;
					this[i].Save();
				}
		}

		// =====================================================================
		// Item id
		public cBank this[int index]
		{
			get
			{
				// Reading by position also makes that bank the current Instance.
				currentInstance = (cBank) base[index];
				return (cBank) base[index]; 
			}
			set
			{
				base[index] = value;
				currentInstance = (cBank)base[index];
			}
		}

		/// <summary>
		/// A linear search by ContactID that returns the first match. Because the loop reads
		/// through this[i], each bank scanned becomes current in turn; with no match, null is
		/// returned and the last bank in the list is left as current.
		/// </summary>
		public cBank Items(int ContactID)
		{
			for (int i=0; i<Count; i++)
				if (this[i].ContactID == ContactID)
				{
					currentInstance = this[i];
					return this[i];
				}
			return null;
		}

		/// <summary>
		/// Finds the first bank whose Code equals ContactCode exactly, with case counted, and has
		/// the same effect on the current instance as Items.
		/// </summary>
		public cBank this[string ContactCode]
		// =====================================================================
		// Item name
			{
				get
				{
					for (int i=0; i<Count; i++)
						if (this[i].Code == ContactCode)
						{
							currentInstance = this[i];
							return this[i];
						}
					return null;
				}
			}
			public cBank Instance
			{
				get
				{
					// When nothing has been selected yet, an empty bank using the stored
					// connection string is created and kept.
					if (currentInstance == null)
						currentInstance = new cBank(connectString);
					return currentInstance;
				}
				set { currentInstance = value; }
			}
	}
}
