/*
 * Loads, edits, saves and deletes one supplier contact through QueryLibContact, together with its
 * category, currency, EC, discount and nominal account codes, its balances and turnover figures,
 * and its addresses. BeginEdit snapshots the object, CancelEdit copies the snapshot back and
 * EndEdit simply ends the edit. Save writes the contact row, then the business rules, then the
 * balances, then each address, and finally raises AfterSave and saves narratives. Refresh fills
 * the supplier from the first row of a reader and adds one address per row. cSupplierList fills a
 * bindable list from a data table, tracks the last item accessed, saves changed items and totals
 * turnover.
 */
using System;
using System.Collections;
using System.Data;
using System.Data.OleDb;

using BRAROZO.SME.Codes;


namespace BRAROZO.SME.Contact
{
	[TypedCollection(typeof(cSupplier))]
	public partial class cSupplier : cContact, IObject
	{
		/// <summary>
		/// Backing delegate for AfterSave. It stays null until a handler is attached, and both Save
		/// methods invoke it only when it is non-null and every earlier step has succeeded.
		/// </summary>
		private AfterSaveEventHandler afterSave;
		public override event AfterSaveEventHandler AfterSave
		{
			add
			{
				afterSave = (AfterSaveEventHandler)System.Delegate.Combine(afterSave, value);
			}
			remove
			{
				afterSave = (AfterSaveEventHandler)System.Delegate.Remove(afterSave, value);
			}
		}

		/// <summary>
		/// Invoked by Delete before CancelDelete is checked, so a handler can set CancelDelete to
		/// stop the deletion.
		/// </summary>
		private BeforeDeleteEventHandler beforeDelete;
		public override event BeforeDeleteEventHandler BeforeDelete
		{
			add
			{
				beforeDelete = (BeforeDeleteEventHandler)System.Delegate.Combine(beforeDelete, value);
			}
			remove
			{
				beforeDelete = (BeforeDeleteEventHandler)System.Delegate.Remove(beforeDelete, value);
			}
		}

		#region Internal variables
        /// <summary>
        /// Replaces every code object with a fresh one bound to the current ConnectionBroker. The
        /// reporting currency is set through its property, which writes reportingCurrCode.
        /// </summary>
        private void Initialise()
        {
			objCat1 = new cCategoryCode(ConnectionBroker);
			objCat2 = new cCategoryCode(ConnectionBroker);
			objECCode = new cECCode(ConnectionBroker);
			objPSDisc = new cPSDisc(ConnectionBroker);
			currCode = new cCurrencyCode(ConnectionBroker);
			ReportingCurrencyCode = new cCurrencyCode(ConnectionBroker);
			nominalAccount = new cNominalAccount(ConnectionBroker);
		}

		private cCategoryCode objCat1, objCat2;
		private string sVatNo;
		private cECCode objECCode;
		private cCurrencyCode currCode;
		/// <summary>
		/// No property of this class exposes dSalesCreditLimit. Refresh reads it and both Save
		/// methods write it back, so it passes through unchanged.
		/// </summary>
		private double dPurchCreditLimit, dSalesCreditLimit;
		/// <summary>
		/// A new supplier starts with the NoDateSet value from Dates instead of the default
		/// DateTime.
		/// </summary>
		private DateTime dtLastInv = new Dates().NoDateSet;
		private cNominalAccount nominalAccount;
		private double dBalTM, dBalM1, dBalM2, dBalM3, dBalNow;
		private double dToYTD, dToLY, dToAT, dToTM, dToEE;
		private cPSDisc objPSDisc;
		private double dUnallocated;
		private cCurrencyCode reportingCurrCode;
		/// <summary>
		/// Read from the record and passed back to SaveBusinessRules unchanged. Save always passes
		/// true for the supplier flag between them.
		/// </summary>
		private bool bCustomer, bBank;
		private bool bIsNotSaveBalances, bIsNotUpdateContact;
		/// <summary>
		/// Shallow copy taken by BeginEdit and read by CancelEdit; CancelEdit sets it back to null.
		/// </summary>
		private cSupplier oldContact;

		#endregion Internal variables

		#region Public properties
		public override bool Company
		{
			get { return base.Company;  }
			set { base.Company = value; }
		}

		/// <summary>
		/// Mirrors HasChanged. cSupplierList.Update saves only the items that have it set.
		/// </summary>
		public bool Changed
		{
			get { return base.HasChanged;  }
			set { base.HasChanged = value; }
		}

		[TypedCollection(typeof(cCustomer)), DisplayPropertyCollection(false)]
		public cCategoryCode Cat1
		{
			get { return objCat1;	}
			set	{ objCat1 = value;	}
		}

		[TypedCollection(typeof(cCustomer)), DisplayPropertyCollection(false)]
		public cCategoryCode Cat2
		{
			get { return objCat2;	}
			set { objCat2 = value;	}
		}

		[TypedCollection(typeof(cCustomer)), DisplayPropertyCollection(false)]
		public string VatCode
		{
			get { return sVatNo;	}
			set	{ sVatNo = value;	}
		}

		[TypedCollection(typeof(cCustomer)), DisplayPropertyCollection(false)]
		public cECCode EECCode
		{
			get { return objECCode;	}
			set	{ objECCode = value;}
		}

		[TypedCollection(typeof(cCustomer)), DisplayPropertyCollection(false)]
		public cCurrencyCode  CurrCode
		{
			get { return currCode;	}
			set	{ currCode = value;	}
		}
		
		[DisplayPropertyCollection(false), TypedCollection(typeof(cCustomer))]
		public double CreditLimit
		{
			// Maps to the purchase credit limit only; the sales limit is held separately in
			// dSalesCreditLimit.
			get { return dPurchCreditLimit;	}
			set	{ dPurchCreditLimit = value;}
		}

		[TypedCollection(typeof(cCustomer)), DisplayPropertyCollection(false)]
		public DateTime LastInvoiceDate
		{
			get { return dtLastInv;	}
			set	{ dtLastInv = value;}
		}
		
		[TypedCollection(typeof(cCustomer)), DisplayPropertyCollection(false)]
		public cNominalAccount NominalAccount
		{
			get { return nominalAccount; }
			set { nominalAccount = value; }
		}
		
		[DisplayPropertyCollection(false), TypedCollection(typeof(cCustomer))]
		public double BalTM
		{
			get { return dBalTM; }
			set	{ dBalTM = value; }
		}

		[DisplayPropertyCollection(false), TypedCollection(typeof(cCustomer))]
		public double BalM1
		{
			get { return dBalM1; }
			set	{ dBalM1 = value; }
		}
		
		[TypedCollection(typeof(cCustomer)), DisplayPropertyCollection(false)]
		public double BalM2
		{
			get { return dBalM2; }
			set	{ dBalM2 = value; }
		}

		[DisplayPropertyCollection(false), TypedCollection(typeof(cCustomer))]
		public double BalM3
		{
			get { return dBalM3; }
			set	{ dBalM3 = value; }
		}
		
		[TypedCollection(typeof(cCustomer)), DisplayPropertyCollection(false)]
		public double BalNow
		{
			get { return dBalNow; }
			set	{ dBalNow = value; }
		}

		[DisplayPropertyCollection(false), TypedCollection(typeof(cCustomer))]
		public double ToYTD
		{
			get { return dToYTD; }
			set	{ dToYTD = value; }
		}

		[TypedCollection(typeof(cCustomer)), DisplayPropertyCollection(false)]
		public double ToLY
		{
			get { return dToLY; }
			set	{ dToLY = value; }
		}

		[TypedCollection(typeof(cCustomer)), DisplayPropertyCollection(false)]
		public double ToAT
		{
			get { return dToAT; }
			set	{ dToAT = value; }
		}
		
		[TypedCollection(typeof(cCustomer)), DisplayPropertyCollection(false)]
		public double ToTM
		{
			get { return dToTM; }
			set	{ dToTM = value; }
		}

		[DisplayPropertyCollection(false), TypedCollection(typeof(cCustomer))]
		public double ToEE
		{
			get { return dToEE; }
			set	{ dToEE = value; }
		}

		[TypedCollection(typeof(cCustomer)), DisplayPropertyCollection(false)]
		public cPSDisc PSDisc
		{
			get { return objPSDisc;	}
			set	{ objPSDisc = value; }
		}

		[TypedCollection(typeof(cCustomer)), DisplayPropertyCollection(false)]
		public cCurrencyCode ReportingCurrencyCode
		{
			get { return reportingCurrCode; }
			set { reportingCurrCode = value; }
		}

		[TypedCollection(typeof(cCustomer)), DisplayPropertyCollection(false)]
		public double Unallocated
		{
			get { return dUnallocated; }
			set { dUnallocated = value; }
		}

		/// <summary>
		/// When true, Save skips SaveBalances, so the stored balance and turnover figures are left
		/// as they are.
		/// </summary>
		public bool isNotSaveBalances
		{
			get { return bIsNotSaveBalances; }
			set { bIsNotSaveBalances = value; }
		}

		/// <summary>
		/// When true, Save writes no contact row and keeps the current ContactID. The
		/// business-rule, balance and address rows are then written under that ID.
		/// </summary>
		public bool isNotUpdateContact
		{
			get { return bIsNotUpdateContact;  }
			set { bIsNotUpdateContact = value; }
		}

		#endregion Public properties

		#region Public Overridden Methods

		/// <summary>
		/// Commits by clearing the flag only. Once IsEditing is false, CancelEdit ignores the
		/// snapshot, and the next BeginEdit replaces it.
		/// </summary>
		public override void EndEdit()
		{
			IsEditing = false;        // commit the changes		
		}
		/// <summary>
		/// Restores the listed properties from the snapshot. Addresses, bCustomer, bBank and
		/// dSalesCreditLimit are not restored. MemberwiseClone is shallow, so code objects such as
		/// Cat1 are shared with the snapshot. Replacing one is undone here, but changing its Code
		/// in place is not.
		/// </summary>
		public override void CancelEdit()  
		{
			if (IsEditing)      // roll back the changes
			{
				Code = oldContact.Code;
				Name = oldContact.Name;
				PrimaryContact = oldContact.PrimaryContact;
				Telephone = oldContact.Telephone;
				Fax = oldContact.Fax;
				Email = oldContact.Email;
				Web = oldContact.Web;

				BalM1 = oldContact.BalM1;
				BalM2 = oldContact.BalM2;
				BalM3 = oldContact.BalM3;
				BalNow = oldContact.BalNow;
				BalTM = oldContact.BalTM;
				Cat1 = oldContact.Cat1;
				Cat2 = oldContact.Cat2;
				CreditLimit = oldContact.CreditLimit;
				CurrCode = oldContact.CurrCode;
				EECCode = oldContact.EECCode;
				LastInvoiceDate = oldContact.LastInvoiceDate;
				NominalAccount = oldContact.NominalAccount;
				PSDisc = oldContact.PSDisc;
				ReportingCurrencyCode = oldContact.ReportingCurrencyCode;
				ToAT = oldContact.ToAT;
				ToEE = oldContact.ToEE;
				ToLY = oldContact.ToLY;
				ToTM = oldContact.ToTM;
				ToYTD = oldContact.ToYTD;
				Unallocated = oldContact.Unallocated;
				VatCode = oldContact.VatCode;

				// HasChanged, which BeginEdit set to true, is not reset here, so Update will still
				// save this object.
				IsEditing = false;
				oldContact = null;
			}
		}  
		/// <summary>
		/// Only the first call takes a snapshot, so nested calls keep the state from the outermost
		/// edit. HasChanged is set at once, so Update saves the object even if no value changes.
		/// </summary>
		public override void BeginEdit()
		{
			if (!IsEditing)
			{
				oldContact = (cSupplier)this.MemberwiseClone();
				IsEditing = true;
				HasChanged = true;
			}
		}

		public override int Save() 
		{ 
			cAddress address;
			int nResult = 0;

			try
			{
				// Null code objects are replaced with empty ones so that reading their Code,
				// CurrencyCode or AccountID below cannot throw.
				if(objCat1 == null )
					objCat1 = new cCategoryCode(ConnectionBroker);

				if(objCat2 == null )
					objCat2 = new cCategoryCode(ConnectionBroker);

				if(currCode == null)
					currCode = new cCurrencyCode(ConnectionBroker);

				if(reportingCurrCode == null)
					reportingCurrCode = new cCurrencyCode(ConnectionBroker);

				if(objECCode == null)
					objECCode = new cECCode(ConnectionBroker);

				if(objPSDisc == null)
					objPSDisc = new cPSDisc(ConnectionBroker);

				if(nominalAccount == null)
					nominalAccount = new cNominalAccount(ConnectionBroker);

				CheckForNewer();
				// An object marked new that already holds an ID is treated as existing, so
				// SaveBusinessRules and SaveBalances receive IsNew as false.
				if(IsNew && ContactID != 0)
					IsNew = false;

				// Stamped before writing so the contact row stores the current time. It is set
				// even when the contact row is skipped.
				LastChange = DateTime.Now;
				if (!bIsNotUpdateContact)
					ContactID = QueryLibContact.SaveContact(ConnectionBroker, ContactID, Company, Code, Name, PrimaryContact, Telephone, Fax, Email, Web, 1, LastChange);

				nResult = QueryLibContact.SaveBusinessRules(ConnectionBroker, IsNew, ContactID, objCat1.Code, objCat2.Code, sVatNo,
															objECCode.Code, currCode.CurrencyCode, dPurchCreditLimit, dSalesCreditLimit,
															dtLastInv, objPSDisc.Code, sVatNo, nominalAccount.AccountID, 
															bCustomer, true, bBank, reportingCurrCode.CurrencyCode);

				if (!bIsNotSaveBalances)
					nResult = QueryLibContact.SaveBalances(ConnectionBroker, IsNew, ContactID, "S", dBalTM, dBalM1, dBalM2, dBalM3, dBalNow, 
															dToYTD, dToLY, dToAT, dToTM, dToEE, 
															dUnallocated);

				// An address with AddressID 0 is flagged as a new record. Every address is given
				// this supplier's ContactID before saving, so addresses of a new supplier link to
				// the ID just assigned. An exception from one address skips the remaining
				// addresses and AfterSave.
				foreach (object objAddress in Addresses)
				{
					address = (cAddress)objAddress;
					if (address.AddressID == 0)
						address.NewRecord = true;

					address.ContactID = ContactID;
					address.ConnectionBroker = ConnectionBroker;
					address.Save();
				}
				if(afterSave != null) 
					afterSave(this);
			}
			catch (Exception e)
			{
				e.Source = DateTime.Now.ToShortDateString()+" "+DateTime.Now.ToShortTimeString() +" : BRAROZO.SME.Contact.cCustomer.Save()";
				AddMessage(e);
			}

			// Runs outside the try, so narratives are saved even after a failure above.
			SaveNarratives();
			return ContactID;
		}

		/// <summary>
		/// - transactional version
		/// </summary>
		public int Save(OleDbConnection oleConnection, OleDbTransaction oleTransaction) 
		{ 
			// Same steps as Save, but every call runs on the given connection and transaction,
			// including each address save and the narratives.
			cAddress address;
			int nResult = 0;

			try
			{
				if(objCat1 == null )
					objCat1 = new cCategoryCode(ConnectionBroker);

				if(objCat2 == null )
					objCat2 = new cCategoryCode(ConnectionBroker);

				if(currCode == null)
					currCode = new cCurrencyCode(ConnectionBroker);

				if(reportingCurrCode == null)
					reportingCurrCode = new cCurrencyCode(ConnectionBroker);

				if(objECCode == null)
					objECCode = new cECCode(ConnectionBroker);

				if(objPSDisc == null)
					objPSDisc = new cPSDisc(ConnectionBroker);

				if(nominalAccount == null)
					nominalAccount = new cNominalAccount(ConnectionBroker);

				CheckForNewer();
				if(IsNew && ContactID != 0)
					IsNew = false;

				LastChange = DateTime.Now;

				if (!bIsNotUpdateContact)
					ContactID = QueryLibContact.SaveContact(oleConnection, oleTransaction, ContactID, Company, Code, Name, PrimaryContact, Telephone, Fax, Email, Web, 1, LastChange);

				nResult = QueryLibContact.SaveBusinessRules(oleConnection, oleTransaction, IsNew, ContactID, objCat1.Code, objCat2.Code, sVatNo,
															objECCode.Code, currCode.CurrencyCode, dPurchCreditLimit, dSalesCreditLimit,
															dtLastInv, objPSDisc.Code, sVatNo, nominalAccount.AccountID, 
															bCustomer, true, bBank, reportingCurrCode.CurrencyCode);

				if (!bIsNotSaveBalances)
					nResult = QueryLibContact.SaveBalances(oleConnection, oleTransaction, IsNew, ContactID, "S", dBalTM, dBalM1, dBalM2, dBalM3, dBalNow, 
															dToYTD, dToLY, dToAT, dToTM, dToEE, 
															dUnallocated);

				foreach (object objAddress in Addresses)
				{
					address = (cAddress)objAddress;
					if (address.AddressID == 0)
						address.NewRecord = true;

					address.ContactID = ContactID;
					address.ConnectionBroker = ConnectionBroker;
					address.Save(oleConnection, oleTransaction);
				}
				if(afterSave != null) 
					afterSave(this);

			}
			catch (Exception e)
			{
				e.Source = DateTime.Now.ToShortDateString()+" "+DateTime.Now.ToShortTimeString() +" : BRAROZO.SME.Contact.cCustomer.Save()";
				AddMessage(e);
				// Unlike Save, the error is rethrown after being recorded, so the caller can roll
				// back the transaction. SaveNarratives is then not reached.
				throw e;
			}
			SaveNarratives(oleConnection, oleTransaction);
			return ContactID;
		}



		public override int Refresh()
		{
			// Uses the connection and transaction already held by the object.
			return Refresh(OleConnection, OleTransaction);
		}

		/// <summary>
		/// - transactional version
		/// </summary>
		public int Refresh(OleDbConnection oleConnection, OleDbTransaction oleTransaction)
		{
			// Each reader row carries the supplier columns plus one address. Only the first row
			// fills the supplier fields, and every row adds its address unless that AddressID is
			// already present.
			OleDbDataReader objReader = null;
			cAddress address;
			bool bFirst = false;
			bool bExists = false;
			int n = 0;
			int AddressesAddressID = 0;

			try
			{
			
				objReader = QueryLibContact.SelectSupplier(ConnectionBroker, oleConnection, oleTransaction, ContactID);
				
				if (objReader != null)
				{
					while (objReader.Read())
					{

						if (!bFirst)
						{
							ContactID = Int32.Parse(objReader[Resource.ContactID].ToString());
							Company = Boolean.Parse(objReader[Resource.Company].ToString());
							Code = objReader[Resource.ContactCode].ToString();
							Name = objReader[Resource.altName].ToString();
							PrimaryContact = objReader[Resource.ContactPrimary].ToString();
							Telephone = objReader[Resource.ContactTelephone].ToString();
							Fax = objReader[Resource.ContactFax].ToString();
							Email = objReader[Resource.ContactEmail].ToString();
							Web = objReader[Resource.URL].ToString();
							// Text is parsed with DateTime.Parse, Int32.Parse and Double.Parse, so
							// an empty or malformed column throws. The catch then leaves the
							// fields after it unread.
							LastChange = DateTime.Parse(objReader[Resource.LastChange].ToString());

							// The code objects are written in place and are not null-checked here,
							// unlike in Save.
							objCat1.Code = objReader[Resource.Cat1].ToString();
							objCat2.Code = objReader[Resource.Cat2].ToString();
							objECCode.Code = objReader[Resource.EECCode].ToString();
							sVatNo = objReader[Resource.VATNumber].ToString();
							currCode.CurrencyCode = objReader[Resource.CurrCode].ToString();
							dPurchCreditLimit = Double.Parse(objReader[Resource.PurchCreditLimit].ToString());
							dSalesCreditLimit = Double.Parse(objReader[Resource.SalesCreditLimit].ToString());
							objPSDisc.Code = objReader[Resource.PSDiscount].ToString();
							dtLastInv = DateTime.Parse(objReader[Resource.LastInvoiceDate].ToString());
							reportingCurrCode.CurrencyCode = objReader[Resource.ReportingCurrCode].ToString();

							bCustomer = Boolean.Parse(objReader[Resource.Customer].ToString());
							bBank = Boolean.Parse(objReader[Resource.Bank].ToString());

							nominalAccount.AccountID = Int32.Parse(objReader[Resource.NominalID].ToString());

							dBalTM = Double.Parse(objReader[Resource.BalTM].ToString());
							dBalM1 = Double.Parse(objReader[Resource.BalM1].ToString());
							dBalM2 = Double.Parse(objReader[Resource.BalM2].ToString());
							dBalM3 = Double.Parse(objReader[Resource.BalM3].ToString());
							dBalNow = Double.Parse(objReader[Resource.BalNow].ToString());
							dToYTD = Double.Parse(objReader[Resource.ToYTD].ToString());
							dToLY = Double.Parse(objReader[Resource.ToLY].ToString());
							dToAT = Double.Parse(objReader[Resource.ToAT].ToString());
							dToTM = Double.Parse(objReader[Resource.ToTM].ToString());
							dToEE = Double.Parse(objReader[Resource.ToEE].ToString());

							dUnallocated = Double.Parse(objReader[Resource.Unallocated].ToString());
							bFirst = true;
						}

						AddressesAddressID = Int32.Parse(objReader["AddressID"].ToString());

						bExists = false;
						// Linear scan of the existing addresses. For example, if Addresses holds
						// IDs 5 and 7 and the rows carry 5, 7 and 9, only 9 is added. Addresses
						// already held are not updated from the rows.
						for (n=0; n < Addresses.Count;n++)
							if(((cAddress)Addresses[n]).AddressID == AddressesAddressID)
								bExists = true;

						if(!bExists)
						{
							address = new cAddress(ConnectionBroker);
							address.AddressID = AddressesAddressID;
							address.ContactID = ContactID;
							address.Description = objReader[Resource.Description].ToString();
							address.Address1 = objReader[Resource.Address1].ToString();
							address.Address2 = objReader[Resource.Address2].ToString();
							address.Address3 = objReader[Resource.Address3].ToString();
							address.Town = objReader[Resource.Town].ToString();
							address.County = objReader[Resource.County].ToString();
							address.Postcode = objReader[Resource.PostCode].ToString();
							address.Country = objReader[Resource.Country].ToString();
							address.AddressContact = objReader[Resource.AddressContact].ToString();
							address.Telephone = objReader[Resource.altTelephone].ToString();
							address.Fax = objReader[Resource.altFax].ToString();
							address.EMail = objReader[Resource.altEmail].ToString();
							address.LastChange = DateTime.Parse(objReader[Resource.LastChange].ToString());
							address.NewRecord = false;
							Addresses.Add(address);
						}
					}
				}

				// The reader is closed before the nominal account refresh, which uses the same
				// connection and transaction.
				if(objReader != null && !objReader.IsClosed)
					objReader.Close();

				// Loads the nominal account details for the AccountID read from the first row.
				nominalAccount.Refresh(oleConnection, oleTransaction);
			}
			catch (Exception e)
			{
				e.Source = DateTime.Now.ToShortDateString()+" "+DateTime.Now.ToShortTimeString() +" : BRAROZO.SME.Contact.cCustomer.Refresh()";
				AddMessage(e);

				if(objReader != null && !objReader.IsClosed)
					objReader.Close();
			}

			// Returns ContactID, which the first row may have replaced.
			return ContactID;
		}

		/// <summary>
		/// Returns -1 when the record is deleted and 0 when a BeforeDelete handler cancelled it.
		/// ContactID is zeroed afterwards, so the object no longer refers to the removed record.
		/// </summary>
		public override int Delete()
		{
			if(beforeDelete != null)
				beforeDelete(this);

			if (!CancelDelete)
			{
    			ContactID = QueryLibContact.DeleteContact(ConnectionBroker, ContactID);
				ContactID = 0;
				return -1;
			}
			return 0;
		}

		#endregion Public Overridden methods
    }

	/// <summary>
	/// Bindable list of suppliers that remembers the last item reached through its indexers or
	/// Items.
	/// </summary>
	public class cSupplierList : cSMEBindingList
	{
		private double dToTM, dToYTD;
		private cSupplier currentInstance;
		/// <summary>
		/// Set by PopulateDetails. Instance and Update use it for suppliers that have no connection
		/// of their own.
		/// </summary>
		private string connectString = "";


		public cSupplierList() : base(typeof(cSupplier)) 
		{
		}

		public double ToTM
		{
			get { return dToTM; }
			set { dToTM = value; }
		}
		
		public double ToYTD
		{
			get { return dToYTD; }
			set { dToYTD = value; }
		}


		#region Populate
		/// <summary>
		/// If the query returns no adapter, the list is neither cleared nor changed.
		/// </summary>
		public void Populate(string connectBroker)
		{
			OleDbDataAdapter objAdapter = QueryLibContact.SelectSupplier(connectBroker);
			if (objAdapter!=null)
				PopulateDetails(connectBroker, objAdapter);
		}

		public void Populate(string connectBroker, string sContactCode)
		{
			OleDbDataAdapter objAdapter = QueryLibContact.SelectSupplier(connectBroker, sContactCode);
			if (objAdapter!=null)
				PopulateDetails(connectBroker, objAdapter);
		}

        public void Populate(string connectBroker, int nContactID)
        {
            OleDbDataAdapter objAdapter = QueryLibContact.SelectSupplierByID(connectBroker, nContactID);
            if (objAdapter!=null)
                PopulateDetails(connectBroker, objAdapter);
        }

        /// <summary>
        /// Clears the list and builds one supplier for each run of rows with the same ContactID,
        /// tracked in n. Rows 3, 3, 8 give suppliers 3 and 8. Rows 3, 8, 3 give three entries,
        /// because only a repeat of the previous row is skipped. Since n starts at 0, a first row
        /// with ContactID 0 is skipped.
        /// </summary>
        private void PopulateDetails(string connectBroker, OleDbDataAdapter objAdapter)
		{
			cSupplier objSupplier = new cSupplier(connectBroker);
			connectString = connectBroker;
			int n = 0;

			DataTable table = new DataTable();
			objAdapter.Fill(table);
		
			// repopulate the list
			this.Clear();

			foreach (DataRow row in table.Rows)
			{
				try
				{
					objSupplier = new cSupplier(connectBroker);
					objSupplier.ContactID = Int32.Parse(row[Resource.ContactID].ToString());
					if (n != objSupplier.ContactID)
					{

						objSupplier.Company = Boolean.Parse(row[Resource.Company].ToString());
						objSupplier.Code = row[Resource.ContactCode].ToString();
						objSupplier.Name = row[Resource.altName].ToString();
						objSupplier.PrimaryContact = row[Resource.ContactPrimary].ToString();
						objSupplier.Telephone = row[Resource.ContactTelephone].ToString();
						objSupplier.Fax = row[Resource.ContactFax].ToString();
						objSupplier.Email = row[Resource.ContactEmail].ToString();
						objSupplier.Web = row[Resource.URL].ToString();

						// An empty LastChange gets a fixed early date. The remaining columns below
						// are parsed with no empty check, so an empty value throws.
						if (row[Resource.LastChange].ToString() != "")
							objSupplier.LastChange = DateTime.Parse(row[Resource.LastChange].ToString());
						else
							objSupplier.LastChange = DateTime.Parse("01 January 1801");

						objSupplier.Populate(	row[Resource.Cat1].ToString(), row[Resource.Cat2].ToString(), 
											row[Resource.VATNumber].ToString(), row[Resource.EECCode].ToString(), 
											row[Resource.CurrCode].ToString(),
											Double.Parse(row[Resource.PurchCreditLimit].ToString()), 
											Double.Parse(row[Resource.SalesCreditLimit].ToString()),
											DateTime.Parse(row[Resource.LastInvoiceDate].ToString()),
											Int32.Parse(row[Resource.NominalID].ToString()),
											Double.Parse(row[Resource.BalTM].ToString()), 
											Double.Parse(row[Resource.BalM1].ToString()), 
											Double.Parse(row[Resource.BalM2].ToString()), 
											Double.Parse(row[Resource.BalM3].ToString()),
											Double.Parse(row[Resource.BalNow].ToString()), 
											Double.Parse(row[Resource.ToYTD].ToString()),
											Double.Parse(row[Resource.ToLY].ToString()),
											Double.Parse(row[Resource.ToAT].ToString()),
											Double.Parse(row[Resource.ToTM].ToString()),
											Double.Parse(row[Resource.ToEE].ToString()),
											row[Resource.PSDiscount].ToString(),
											Double.Parse(row[Resource.Unallocated].ToString()),
											row[Resource.ReportingCurrCode].ToString(),
											Boolean.Parse(row[Resource.Customer].ToString()),
											Boolean.Parse(row[Resource.Supplier].ToString()),
											Boolean.Parse(row[Resource.Bank].ToString())); 

						// Each supplier's addresses are loaded by a separate query keyed on its
						// ContactID.
						objSupplier.Addresses.Populate(connectBroker, objSupplier.ContactID);
						n = objSupplier.ContactID;
					}
					else
						objSupplier = null;

				}
				catch(Exception e)
				{
					// A row that fails to parse stops the whole load: suppliers already added stay
					// in the list, later rows are skipped and the error is thrown on to the caller.
					Console.Write(e.Message);
					throw;
				}
				// A skipped duplicate row leaves objSupplier null, so nothing is added for it.
				if (objSupplier != null)
					this.Add(objSupplier);
				
			}

		}
		#endregion


		#region Object Properties
		/// <summary>
		/// Both get and set record the item at this position as currentInstance.
		/// </summary>
		public cSupplier this[int index]
		{
			get
			{
				currentInstance = (cSupplier)base[index];
				return (cSupplier)base[index];
			}
			set
			{
				base[index] = value;
				currentInstance = (cSupplier)base[index];
			}
		}

        /// <summary>
        /// Linear search by ContactID that returns the first match or null. currentInstance changes
        /// only on a match.
        /// </summary>
        public cSupplier Items(int ContactID)
        {
            for (int i = 0; i < this.Count; i++)
                if (this[i].ContactID == ContactID)
                {
                    currentInstance = this[i];
                    return this[i];
                }
            return null;
        }

		/// <summary>
		/// Exact, case-sensitive comparison of Code. Returns the first match or null.
		/// </summary>
		public cSupplier this[string ContactCode]
        {
            get
            {
                for (int i = 0; i < this.Count; i++)
                    if (this[i].Code == ContactCode)
                    {
                        currentInstance = this[i];
                        return this[i];
                    }
                return null;
            }
        }
		#endregion Object properties
		
		#region Update
		/// <summary>
		/// Saves only items whose HasChanged is set. An item with an empty ConnectionBroker first
		/// takes the list's connectString. Save records its own errors, so one failed item does not
		/// stop the loop.
		/// </summary>
		public override void Update()
		{
			for (int i = 0; i < this.Count; i++)
				if(this[i].HasChanged)
				{
					if(this[i].ConnectionBroker == "")
						this[i].ConnectionBroker = connectString;
					this[i].Save();
				}
		}

		#endregion
		/// <summary>
		/// When nothing has been accessed yet, a new supplier on connectString is created and kept.
		/// It is not added to the list.
		/// </summary>
		public cSupplier Instance
		{
			get
			{
				if(currentInstance == null)
					currentInstance = new cSupplier(connectString);

				return currentInstance;
			}
			set
			{
				currentInstance = value;
			}
		}

		/// <summary>
		/// Resets both totals to zero, then adds each supplier's ToTM and ToYTD. An empty list
		/// leaves both at 0. For example, suppliers with ToTM 100 and 50 give a ToTM of 150.
		/// </summary>
		public void GetAllSupplierBalanaces()
		{
			IEnumerator enumerator;

			enumerator = this.GetEnumerator();
			this.ToTM = 0;
			this.ToYTD = 0;

			while(enumerator.MoveNext())
			{
				cSupplier objSupplier;

				objSupplier = (cSupplier)enumerator.Current;
				this.ToTM = this.ToTM + objSupplier.ToTM;
				this.ToYTD += objSupplier.ToYTD;
			}
		}
	}
}
