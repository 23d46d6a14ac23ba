/*
 * Loads, edits, saves and deletes one customer held across contact, business-rule, balance and
 * address records, and fills a bindable list of customers from query rows. A cCustomer creates its
 * lookup objects on construction, so Refresh and Populate only set codes on them. BeginEdit,
 * CancelEdit and EndEdit keep a snapshot for undo. Save writes the contact first so its id can be
 * stamped on each address, then raises AfterSave. cCustomerList reads every row at once, builds
 * one customer per contact id, and its Update saves only the customers marked as changed.
 */
using System;
using System.Data;
using System.Data.OleDb;

using BRAROZO.SME.Codes;


namespace BRAROZO.SME.Contact
{
	/// <summary>
	/// A customer: a contact with business rules and balances; it is always saved with the
	/// customer flag set and balance type "C".
	/// </summary>
	[TypedCollection(typeof(cCustomer))]
	public class cCustomer : cContact, IObject
	{
		/// <summary>
		/// Handlers are kept in a private field so Save can raise the event directly; the add and
		/// remove accessors just combine or remove delegates.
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
		/// Held privately so Delete can invoke it before deleting; a handler can set CancelDelete
		/// to stop the delete.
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

		#region Constructors
		/// <summary>
		/// Every constructor calls Initialise, so the lookup fields are never null after
		/// construction.
		/// </summary>
		public cCustomer() : base()
		{
			Initialise();
		}

		public cCustomer(string connectBroker) : base(connectBroker)
		{
			Initialise();
		}

		public cCustomer(string connectBroker, ExceptionEnqueued target) : base(connectBroker, target)
		{
			Initialise();
		}

		public cCustomer(OleDbConnection oleConnection, OleDbTransaction oleTransaction, ExceptionEnqueued target) : base(oleConnection, oleTransaction, target)
		{
			Initialise();
		}

		/// <summary>
		/// Stores the connection and transaction for Refresh() to use; Save() does not use them and
		/// always goes through ConnectionBroker.
		/// </summary>
		public cCustomer(string connectBroker, OleDbConnection oleConnection, OleDbTransaction oleTransaction) : base(connectBroker)
		{
			Initialise();
			OleConnection = oleConnection;
			OleTransaction = oleTransaction;
		}

		public cCustomer(string connectBroker, OleDbConnection oleConnection, OleDbTransaction oleTransaction, ExceptionEnqueued target) : base(connectBroker, target)
		{
			Initialise();
			OleConnection = oleConnection;
			OleTransaction = oleTransaction;
		}
		#endregion Constructors

		#region Internal variables
		/// <summary>
		/// Creates each lookup object with the current ConnectionBroker, so Refresh and Populate
		/// can assign codes on them without null checks. Assigning ReportingCurrencyCode sets
		/// reportingCurrCode through the property.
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
		private string sVatNo = "";
		private cECCode objECCode;
		private cCurrencyCode currCode;
		/// <summary>
		/// The purchase limit has no public property, but Refresh and Populate load it and Save
		/// writes it back.
		/// </summary>
		private double dPurchCreditLimit, dSalesCreditLimit;
		/// <summary>
		/// Starts as the Dates "no date set" value until a row or caller supplies a date.
		/// </summary>
		private DateTime dtLastInv = new Dates().NoDateSet;
		private cNominalAccount nominalAccount;
		private double dBalTM, dBalM1, dBalM2, dBalM3, dBalNow;
		private double dToYTD, dToLY, dToAT, dToTM, dToEE;
		private cPSDisc objPSDisc;
		private double dUnallocated;
		private cCurrencyCode reportingCurrCode;
		/// <summary>
		/// Kept only so Save can write back the supplier and bank flags it loaded; a customer is
		/// always saved with the customer flag true.
		/// </summary>
		private bool bSupplier, bBank;
		/// <summary>
		/// When set, Save skips the contact write or the balance write; the business-rule write
		/// always runs.
		/// </summary>
		private bool bIsNotSaveBalances, bIsNotUpdateContact;
		/// <summary>
		/// Shallow snapshot taken by BeginEdit and cleared by CancelEdit.
		/// </summary>
		private cCustomer oldContact;

		#endregion Internal variables

		#region Public properties
		public override bool Company
		{
			get { return base.Company;  }
			set { base.Company = value; }
		}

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

		/// <summary>
		/// A customer's limit is the sales credit limit.
		/// </summary>
		[DisplayPropertyCollection(false), TypedCollection(typeof(cCustomer))]
		public double CreditLimit
		{
			get { return dSalesCreditLimit;	}
			set	{ dSalesCreditLimit = value;}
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

		public bool isNotSaveBalances
		{
			get { return bIsNotSaveBalances; }
			set { bIsNotSaveBalances = value; }
		}

		public bool isNotUpdateContact
		{
			get { return bIsNotUpdateContact;  }
			set { bIsNotUpdateContact = value; }
		}

		#endregion Public properties

		#region Public Overridden Methods

		/// <summary>
		/// Keeps the current values and ends editing; oldContact is not cleared and is replaced on
		/// the next BeginEdit.
		/// </summary>
		public override void EndEdit()
		{
			IsEditing = false;
		}

		/// <summary>
		/// Does nothing unless BeginEdit ran. The snapshot is a shallow copy, so fields such as
		/// Cat1 or CurrCode get back the object references held at BeginEdit. A code changed inside
		/// one of those objects stays changed. Purchase limit, supplier and bank are not reset,
		/// because nothing here can change them.
		/// </summary>
		public override void CancelEdit()
		{
			if (IsEditing)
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

				IsEditing = false;
				oldContact = null;
			}
		}

		/// <summary>
		/// Only the first call takes a snapshot, so repeated calls keep the values from the start
		/// of the edit. HasChanged is set at once, so cCustomerList.Update will save this customer
		/// even if no value differs.
		/// </summary>
		public override void BeginEdit()
		{
			if (!IsEditing)
			{
				oldContact = (cCustomer)this.MemberwiseClone();
				IsEditing = true;
				HasChanged = true;
			}
		}

		/// <summary>
		/// Always takes the broker path and queues errors without throwing, whatever connection was
		/// passed to the constructor.
		/// </summary>
		public override int Save()
		{
			return Save(null, null);
		}

		/// <summary>
		/// With a null connection each write opens through ConnectionBroker and a failure is only
		/// queued; inside a transaction the failure is rethrown so the caller can roll back.
		/// </summary>
		public int Save(OleDbConnection oleConnection, OleDbTransaction oleTransaction)
		{
			cAddress address;
			int nResult = 0;

			try
			{
				// Replaces any lookup a caller set to null, so the .Code and .CurrencyCode reads
				// below cannot fail.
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
				// A record that already has an id is saved as an update even if it is still marked
				// new.
				if(IsNew && ContactID != 0)
					IsNew = false;

				LastChange = DateTime.Now;

				if (oleConnection == null)
				{
					// The contact write comes first because it can return a new ContactID, and the
					// business rules, balances and addresses below are all keyed by it. If
					// isNotUpdateContact is set, the current ContactID is used as it is.
					if (!bIsNotUpdateContact)
						ContactID = QueryLibContact.SaveContact(ConnectionBroker, ContactID, Company, Code, Name, PrimaryContact, Telephone, Fax, Email, Web, 1, LastChange);

					nResult = QueryLibContact.SaveBusinessRules(ConnectionBroker, IsNew, ContactID, objCat1.Code, objCat2.Code, sVatNo,
																objECCode.Code, currCode.CurrencyCode, dPurchCreditLimit, dSalesCreditLimit,
																dtLastInv, objPSDisc.Code, sVatNo, nominalAccount.AccountID,
																true, bSupplier, bBank, reportingCurrCode.CurrencyCode);

					// When this runs, its result replaces the business-rule result in nResult.
					if (!bIsNotSaveBalances)
						nResult = QueryLibContact.SaveBalances(ConnectionBroker, IsNew, ContactID, "C", dBalTM, dBalM1, dBalM2, dBalM3, dBalNow,
																dToYTD, dToLY, dToAT, dToTM, dToEE,
																dUnallocated);
				}
				else
				{
					if (!bIsNotUpdateContact)
						ContactID = QueryLibContact.SaveContact(oleConnection, oleTransaction, ContactID, Company, Code, Name, PrimaryContact, Telephone, Fax, Email, Web, 1, LastChange);

					nResult = QueryLibContact.SaveBusinessRules(oleConnection, oleTransaction, IsNew, ContactID, objCat1.Code, objCat2.Code, sVatNo,
																objECCode.Code, currCode.CurrencyCode, dPurchCreditLimit, dSalesCreditLimit,
																dtLastInv, objPSDisc.Code, sVatNo, nominalAccount.AccountID,
																true, bSupplier, bBank, reportingCurrCode.CurrencyCode);

					if (!bIsNotSaveBalances)
						nResult = QueryLibContact.SaveBalances(oleConnection, oleTransaction, IsNew, ContactID, "C", dBalTM, dBalM1, dBalM2, dBalM3, dBalNow,
																dToYTD, dToLY, dToAT, dToTM, dToEE,
																dUnallocated);
				}

				// Each address is tied to the customer's current ContactID before it is saved. An
				// address with AddressID 0 is forced to insert, so addresses added to a new
				// customer are written after the contact id exists.
				foreach (object objAddress in Addresses)
				{
					address = (cAddress)objAddress;
					if (address.AddressID == 0)
						address.NewRecord = true;

					address.ContactID = ContactID;
					address.ConnectionBroker = ConnectionBroker;
					if (oleConnection == null)
						address.Save();
					else
						address.Save(oleConnection, oleTransaction);
				}
				// Raised only when every write above finished without an exception.
				if(afterSave != null)
					afterSave(this);
			}
			catch (Exception e)
			{
				e.Source = DateTime.Now.ToShortDateString()+" "+DateTime.Now.ToShortTimeString() +" : BRAROZO.SME.Contact.cCustomer.Save()";
				AddMessage(e);
				// Inside a caller's transaction the error goes out as well as into the queue, so
				// the caller can roll back. On the broker path it is only queued and execution
				// goes on.
				if (oleConnection != null)
					throw e;
			}

			// Runs after the try block, even when a write above failed on the broker path.
			if (oleConnection == null)
				SaveNarratives();
			else
				SaveNarratives(oleConnection, oleTransaction);
			// Returns the id, not nResult, so a caller cannot tell from the return value whether
			// the business-rule or balance write succeeded.
			return ContactID;
		}

		/// <summary>
		/// Unlike Save(), uses the connection and transaction stored by the constructor, which may
		/// be null.
		/// </summary>
		public override int Refresh()
		{
			return Refresh(OleConnection, OleTransaction);
		}

		public int Refresh(OleDbConnection oleConnection, OleDbTransaction oleTransaction)
		{
			OleDbDataReader objReader = null;
			cAddress address;
			bool bFirst = false;
			bool bExists = false;
			int n = 0;
			int AddressesAddressID = 0;

			try
			{
				// One row per address of the customer: contact fields from the first row.
				objReader = QueryLibContact.SelectCustomers(ConnectionBroker, oleConnection, oleTransaction, ContactID);

				if (objReader != null)
				{
					while (objReader.Read())
					{
						// Only the first row fills the contact, rule and balance fields; later
						// rows only add addresses. Any parse failure jumps to the catch and leaves
						// the fields set so far.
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
							LastChange = DateTime.Parse(objReader[Resource.LastChange].ToString());

							objCat1.Code = objReader[Resource.Cat1].ToString();
							objCat2.Code = objReader[Resource.Cat2].ToString();
							objECCode.Code = objReader[Resource.EECCode].ToString();
							sVatNo = objReader[Resource.VATNumber].ToString();
							currCode.CurrencyCode = objReader[Resource.CurrCode].ToString();
							dPurchCreditLimit = Double.Parse(objReader[Resource.PurchCreditLimit].ToString());
							dSalesCreditLimit = Double.Parse(objReader[Resource.SalesCreditLimit].ToString());
							objPSDisc.Code = objReader[Resource.PSDiscount].ToString();
							// DateTime.Parse on the database text follows the current culture; an
							// empty value throws here.
							dtLastInv = DateTime.Parse(objReader[Resource.LastInvoiceDate].ToString());
							reportingCurrCode.CurrencyCode = objReader[Resource.ReportingCurrCode].ToString();

							bSupplier = Boolean.Parse(objReader[Resource.Supplier].ToString());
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

						// The address id is read by literal column name, not through Resource like
						// the other columns.
						AddressesAddressID = Int32.Parse(objReader["AddressID"].ToString());

						// Linear search over Addresses, so refreshing again does not add an
						// address twice. An address already in the list keeps its in-memory values
						// rather than the row's.
						bExists = false;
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

				// Closed on success here and in the catch, so the reader is not left open
				// whichever way the block exits.
				if(objReader != null && !objReader.IsClosed)
					objReader.Close();

				// Runs only when all rows were read without error; it fills the nominal account
				// from the AccountID set above.
				nominalAccount.Refresh(oleConnection, oleTransaction);
			}
			catch (Exception e)
			{
				// The error is queued and not rethrown; the object may be partly refreshed.
				e.Source = DateTime.Now.ToShortDateString()+" "+DateTime.Now.ToShortTimeString() +" : BRAROZO.SME.Contact.cCustomer.Refresh()";
				AddMessage(e);

				if(objReader != null && !objReader.IsClosed)
					objReader.Close();
			}

			return ContactID;
		}

		/// <summary>
		/// Returns -1 when the delete ran and 0 when a BeforeDelete handler set CancelDelete.
		/// </summary>
		public override int Delete()
		{
			if(beforeDelete != null)
				beforeDelete(this);

			if (!CancelDelete)
			{
				ContactID = QueryLibContact.DeleteContact(ConnectionBroker, ContactID);
				// The id is cleared after deleting, so a later Save would insert the customer as a
				// new contact.
				ContactID = 0;
				return -1;
			}
			return 0;
		}

		/// <summary>
		/// Sets the business rules and balances read by cCustomerList; the customer flag itself is
		/// not kept, as a customer is always saved as one.
		/// </summary>
		public void Populate(	string psCat1,
								string psCat2,
								string psVATNo,
								string psECCode,
								string psCurrCode,
								double pdPurchCreditLimit,
								double pdSalesCreditLimit,
								DateTime pdtLastInv,
								int pnNominalID,
								double pdBalTM,
								double pdBalM1,
								double pdBalM2,
								double pdBalM3,
								double pdBalNow,
								double pdToYTD,
								double pdToLY,
								double pdToAT,
								double pdToTM,
								double pdToEE,
								string psPSDisc,
								double pdUnallocated,
								string psReportingCurrCode,
								bool pbCustomer,
								bool pbSupplier,
								bool pbBank)
		{
			// Every assignment dereferences a lookup object, so a caller who set one to null gets
			// a queued NullReferenceException and the fields after it keep their old values.
			try
			{
				objCat1.Code = psCat1;
				objCat2.Code = psCat2;
				sVatNo = psVATNo;
				objECCode.Code = psECCode;
				currCode.CurrencyCode = psCurrCode;
				dPurchCreditLimit = pdPurchCreditLimit;
				dSalesCreditLimit = pdSalesCreditLimit;
				dtLastInv = pdtLastInv;
				nominalAccount.AccountID = pnNominalID;
				reportingCurrCode.CurrencyCode = psReportingCurrCode;
				objPSDisc.Code = psPSDisc;
				bSupplier = pbSupplier;
				bBank = pbBank;
				dBalTM = pdBalTM;
				dBalM1 = pdBalM1;
				dBalM2 = pdBalM2;
				dBalM3 = pdBalM3;
				dBalNow = pdBalNow;
				dToYTD = pdToYTD;
				dToLY = pdToLY;
				dToAT = pdToAT;
				dToTM = pdToTM;
				dToEE = pdToEE;
				dUnallocated = pdUnallocated;
			}
			catch (Exception e)
			{
				e.Source = DateTime.Now.ToShortDateString()+" "+DateTime.Now.ToShortTimeString() +" : BRAROZO.SME.Contact.cCustomer.Populate()";
				AddMessage(e);
			}
		}

		#endregion Public Overridden methods
	}

	public class cCustomerList : cSMEBindingList
	{
		/// <summary>
		/// Set by each indexer and lookup read; nothing in this class reads it back.
		/// </summary>
		private cCustomer currentInstance;
		/// <summary>
		/// Remembered from the last load so Update can give it to customers whose ConnectionBroker
		/// is empty. It stays empty if the list was never populated.
		/// </summary>
		private string connectString = "";

		public cCustomerList() : base(typeof(cCustomer))
		{
		}

		#region Populate
		/// <summary>
		/// If the query gives no adapter, the list is left as it was, not cleared.
		/// </summary>
		public void Populate(string connectBroker)
		{
			OleDbDataAdapter objAdapter = QueryLibContact.SelectCustomers(connectBroker);
			if (objAdapter!=null)
				PopulateDetails(connectBroker, objAdapter);
		}

		public void Populate(string connectBroker, string sContactCode)
		{
			OleDbDataAdapter objAdapter = QueryLibContact.SelectCustomers(connectBroker, sContactCode);
			if (objAdapter!=null)
				PopulateDetails(connectBroker, objAdapter);
		}

		public void Populate(string connectBroker, int nContactID)
		{
			OleDbDataAdapter objAdapter = QueryLibContact.SelectCustomersByID(connectBroker, nContactID);
			if (objAdapter!=null)
				PopulateDetails(connectBroker, objAdapter);
		}

		/// <summary>
		/// Rows sharing a ContactID (one per address) are expected to be adjacent; repeats are
		/// dropped. A row that fails to parse stops the load and its error is thrown on.
		/// </summary>
		private void PopulateDetails(string connectBroker, OleDbDataAdapter objAdapter)
		{
			// Fill runs before Clear, so a failed query leaves the old contents in place.
			cCustomer objCustomer;
			connectString = connectBroker;
			// Holds the ContactID of the last customer added. Rows 5, 5, 7 give customers 5 and 7,
			// but rows 5, 7, 5 give three customers because only adjacent repeats are caught.
			// Starting at 0 also skips a first row whose id is 0.
			int n = 0;

			DataTable table = new DataTable();
			objAdapter.Fill(table);

			this.Clear();

			foreach (DataRow row in table.Rows)
			{
				try
				{
					// A customer is created before the duplicate check; for a repeat row it is
					// discarded by setting objCustomer to null.
					objCustomer = new cCustomer(connectBroker);
					objCustomer.ContactID = Int32.Parse(row[Resource.ContactID].ToString());
					if (n != objCustomer.ContactID)
					{
						objCustomer.Company = Boolean.Parse(row[Resource.Company].ToString());
						objCustomer.Code = row[Resource.ContactCode].ToString();
						objCustomer.Name = row[Resource.altName].ToString();
						objCustomer.PrimaryContact = row[Resource.ContactPrimary].ToString();
						objCustomer.Telephone = row[Resource.ContactTelephone].ToString();
						objCustomer.Fax = row[Resource.ContactFax].ToString();
						objCustomer.Email = row[Resource.ContactEmail].ToString();
						objCustomer.Web = row[Resource.URL].ToString();

						// An empty change date becomes 1 January 1801 instead of failing in
						// DateTime.Parse.
						if (row[Resource.LastChange].ToString() != "")
							objCustomer.LastChange = DateTime.Parse(row[Resource.LastChange].ToString());
						else
							objCustomer.LastChange = DateTime.Parse("01 January 1801");

						objCustomer.Populate(	row[Resource.Cat1].ToString(), row[Resource.Cat2].ToString(),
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

						// Addresses come from a separate query per customer, not from the joined
						// rows, so a list of n customers runs n extra address queries.
						objCustomer.Addresses.Populate(connectBroker, objCustomer.ContactID);
						n = objCustomer.ContactID;
					}
					else
						objCustomer = null;
				}
				catch(Exception e)
				{
					// The message goes to the console and the exception is rethrown. Customers
					// added from earlier rows stay in the list.
					Console.Write(e.Message);
					throw;
				}
				if (objCustomer != null)
					this.Add(objCustomer);
			}
		}
		#endregion

		#region Object Properties
		/// <summary>
		/// Both accessors cast, so setting an object that is not a cCustomer fails on the cast
		/// after it has been stored.
		/// </summary>
		public cCustomer this[int index]
		{
			get
			{
				currentInstance = (cCustomer)base[index];
				return (cCustomer)base[index];
			}
			set
			{
				base[index] = value;
				currentInstance = (cCustomer)base[index];
			}
		}

		/// <summary>
		/// Returns the first customer with the id, or null when none matches.
		/// </summary>
		public cCustomer Items(int ContactID)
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
		/// Exact, case-sensitive match on Code; returns the first match or null.
		/// </summary>
		public cCustomer this[string ContactCode]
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
		/// Saves each changed customer in list order through Save(), so errors are queued per
		/// customer rather than thrown. HasChanged is not reset here.
		/// </summary>
		public override void Update()
		{
			for (int i = 0; i < this.Count; i++)
				if(this[i].HasChanged)
				{
					// Covers customers added to the list without a broker, which would otherwise
					// have no way to connect.
					if(this[i].ConnectionBroker == "")
						this[i].ConnectionBroker = connectString;
					this[i].Save();
				}
		}
		#endregion
	}
}
