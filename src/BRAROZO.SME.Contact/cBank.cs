/*
 * Holds one bank contact: the shared contact fields from cContact, plus category, VAT, currency,
 * nominal account and turnover values, and a list of bank accounts. Refresh reads the first
 * matching row through QueryLibContact into these fields. Save writes them back in a fixed order:
 * the contact record first, to get its ID, then business rules, balances, addresses, changed
 * accounts and narratives, and finally raises AfterSave. BeginEdit, CancelEdit and EndEdit keep a
 * snapshot copy so that an edit can be rolled back in memory. Every constructor builds the code
 * objects, and Save rebuilds any that are null, because Save, Refresh and Populate read and write
 * through them.
 */
namespace BRAROZO.SME.Contact
{
	using BRAROZO.SME;
	using System;
	using System.ComponentModel;
	using System.Data.OleDb;
	using System.Runtime.CompilerServices;
	using BRAROZO.SME.Codes;

   [TypedCollection(typeof(cBank))]
   public class cBank : cContact, IObject, IEditableObject
   {
	   // The standard sit of properties inherited from the 
	   // BRAROZO.SME.Contact.Contact component
      #region Properties
	  //
      // =====================================================================
      // Constructors
		public cBank() : base()
		{
			// The code objects are created here so that the property getters and Refresh can use
			// them at once; they take whatever ConnectionBroker holds after the base constructor.
			Initialise();
		}

		public cBank(string connectBroker) : base(connectBroker)
		{
			Initialise();
		}

		public cBank(string connectString, ExceptionEnqueued target) : base(connectString, target)
		{
			Initialise();
		}

        /// <summary>
        /// Initialise runs before ConnectionBroker is assigned below, so the code objects get
        /// whatever value the base constructor left there.
        /// </summary>
        public cBank(OleDbConnection oleConnection, OleDbTransaction oleTransaction) : base(oleConnection.ConnectionString)
        {
            Initialise();
            // The connection and transaction stored here are the ones the parameterless Refresh
            // reads through.
            OleConnection = oleConnection;
            OleTransaction = oleTransaction;
            ConnectionBroker = oleConnection.ConnectionString;
        }

		// =====================================================================
		// This method initialises the business objects
		private void Initialise()
		{
			objCat1 = new cCategoryCode(ConnectionBroker);
			objCat2 = new cCategoryCode(ConnectionBroker);
			objECCode = new cECCode(ConnectionBroker);
			objPSDisc = new cPSDisc(ConnectionBroker);
			currCode = new cCurrencyCode(ConnectionBroker);
			// The reporting currency is assigned through its property setter, which stores it in
			// reportingCurrCode.
			ReportingCurrencyCode = new cCurrencyCode(ConnectionBroker);
			nominalAccount = new cNominalAccount(ConnectionBroker);
		}

      // Generic properties
		public override bool Company 
		{
			get
			{
				return base.Company;
			} 
			set
			{
				base.Company = value;
			}
		}

		/// <summary>
		/// Reads and writes the inherited HasChanged flag, which BeginEdit sets and which the list
		/// Update methods check before saving.
		/// </summary>
		public bool Changed
		{
			get	{ return HasChanged; }
			set	{ HasChanged = value; }
		}
		
		// Business properties
	

		// Categories
		[TypedCollection(typeof(cCustomer))]
		[DisplayPropertyCollection(false)]
		public BRAROZO.SME.Codes.cCategoryCode Cat1
		{
			get { return objCat1; } 
			set { objCat1 = value; } 
		}
		
		[DisplayPropertyCollection(false)]
		[TypedCollection(typeof(cCustomer))]
		public cCategoryCode Cat2
		{
			get { return objCat2; } 
			set { objCat2 = value; } 
		}

		// VAT No.
		[TypedCollection(typeof(cCustomer))]
		[DisplayPropertyCollection(false)]
		public string VatCode
		{
			// sVatNo is passed to SaveBusinessRules in two argument positions by both Save
			// methods.
			get { return sVatNo;	}
			set	{ sVatNo = value; }
		}

		// EEC Code
		[TypedCollection(typeof(cCustomer))]
		[DisplayPropertyCollection(false)]
		public cECCode EECCode
		{
			get { return objECCode; }
			set	{ objECCode = value; }
		}

		// Currency Code
		[DisplayPropertyCollection(false)]
		[TypedCollection(typeof(cCustomer))]
		public cCurrencyCode CurrCode
		{
			get { return currCode; }
			set	{ currCode = value; }
		}

		// Nominal ID
		[DisplayPropertyCollection(false)]
		[TypedCollection(typeof(cCustomer))]
		public cNominalAccount NominalAccount
		{
			get { return nominalAccount; }
			set	{ nominalAccount = value; }
		}

		// Month0 Turnover
		[TypedCollection(typeof(cCustomer))]
		[DisplayPropertyCollection(false)]
		public double BalTM
		{
			get	{ return dBalTM; }
			set	{ dBalTM = value; }
		}

		// Month1 Turnover
		[TypedCollection(typeof(cCustomer))]
		[DisplayPropertyCollection(false)]
		public double BalM1
		{
			get	{ return dBalM1; }
			set { dBalM1 = value; }
		}

		// Month2 Turnover
		[TypedCollection(typeof(cCustomer))]
		[DisplayPropertyCollection(false)]
		public double BalM2
		{
			get { return dBalM2; }
			set	{ dBalM2 = value; }
		}

		// Month3 Turnover
		[DisplayPropertyCollection(false)]
		[TypedCollection(typeof(cCustomer))]
		public double BalM3
		{
			get { return dBalM3; }
			set	{ dBalM3 = value; }
		}

		// Current Turnover
		[DisplayPropertyCollection(false)]
		[TypedCollection(typeof(cCustomer))]
		public double BalNow
		{
			get { return dBalNow; }
			set	{ dBalNow = value; }
		}

		// To-Date YTD
		[TypedCollection(typeof(cCustomer))]
		[DisplayPropertyCollection(false)]
		public double ToYTD
		{
			get	{ return dToYTD; }
			set	{ dToYTD = value; }
		}

		// To-Date LY
		[DisplayPropertyCollection(false)]
		[TypedCollection(typeof(cCustomer))]
		public double ToLY
		{
			get	{ return dToLY; }
			set	{ dToLY = value; }
		}

		// Month0 AT
		[DisplayPropertyCollection(false)]
		[TypedCollection(typeof(cCustomer))]
		public double ToAT
		{
			get	{ return dToAT; }
			set	{ dToAT = value; }
		}

		// Month0 TM
		[TypedCollection(typeof(cCustomer))]
		[DisplayPropertyCollection(false)]
		public double ToTM
		{
			get { return dToTM; }
			set	{ dToTM = value; }
		}

		// Month0 EE
		[DisplayPropertyCollection(false)]
		[TypedCollection(typeof(cCustomer))]
		public double ToEE
		{
			get	{ return dToEE; }
			set	{ dToEE = value; }
		}

		// PS Discount Code
		[DisplayPropertyCollection(false)]
		[TypedCollection(typeof(cCustomer))]
		public cPSDisc PSDisc
		{
			get { return objPSDisc; }
			set { objPSDisc = value; }
		}

		// Reporting Currency Code
		[TypedCollection(typeof(cCustomer))]
		[DisplayPropertyCollection(false)]
		public cCurrencyCode ReportingCurrencyCode
		{
			get	{ return reportingCurrCode; }
			set	{ reportingCurrCode = value; }
		}

		// Unallocated amount
		[DisplayPropertyCollection(false)]
		[TypedCollection(typeof(cCustomer))]
		public double Unallocated
		{
			get { return dUnallocated; }
			set { dUnallocated = value; }
		}

		// The boundAccounts
		public cBankAccountList Accounts
		{
			// The backing field starts as an empty cBankAccountList, and Save loops over it
			// without a null check; if it is set to null, Save throws when it reaches the account
			// loop, after the earlier writes.
			get { return boundAccounts; }
			set { boundAccounts = value; }
		}
		

	  // =====================================================================
      // Events and event handlers 
      public override event AfterSaveEventHandler AfterSave
      {
         // MethodImplOptions.Synchronized on an instance accessor locks the object itself, so
         // adding and removing handlers from different threads does not lose one.
         [MethodImplAttribute(MethodImplOptions.Synchronized)]
         add { afterSave += value; }
         [MethodImplAttribute(MethodImplOptions.Synchronized)]
         remove { afterSave -= value; }
      }

      public override event BeforeDeleteEventHandler BeforeDelete
      {
         [MethodImplAttribute(MethodImplOptions.Synchronized)]
         add { beforeDelete += value; }
         [MethodImplAttribute(MethodImplOptions.Synchronized)]
         remove { beforeDelete -= value; }
      }

      #endregion

	   #region Methods
	   /// <summary>
	   /// Accepts the edit: the current values stay and nothing is written to the database, which
	   /// is left to Save.
	   /// </summary>
	   public override void EndEdit()
	   {
		   // Take the object out of the edit state...
		   IsEditing = false;
	   }

	   public override void CancelEdit()
	   {
		   // Outside an edit there is no snapshot, so the call does nothing.
		   if (IsEditing)
		   {
			   // Set the old records back to the current...
			   Code = oldContact.Code;
			   Name = oldContact.Name;
			   PrimaryContact = oldContact.PrimaryContact;
			   Telephone = oldContact.Telephone;
			   Fax = oldContact.Fax;
			   Email = oldContact.Email;
			   Web = oldContact.Web;
			   // Contact details above....
			   BalM1 = oldContact.BalM1;
			   BalM2 = oldContact.BalM2;
			   BalM3 = oldContact.BalM3;
			   BalNow = oldContact.BalNow;
			   BalTM = oldContact.BalTM;
			   Cat1 = oldContact.Cat1;
			   Cat2 = oldContact.Cat2;
			   CurrCode = oldContact.CurrCode;
			   EECCode = oldContact.EECCode;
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
			   // Take the object out of the edit state...
			   IsEditing = false;
			   // Dropping the snapshot leaves the object outside any edit, but HasChanged stays
			   // true from BeginEdit.
			   oldContact = null;
		   }
	   }

	   public override void BeginEdit()
	   {
		   // A repeated BeginEdit is ignored, so the snapshot keeps the values from before the
		   // first call.
		   if (IsEditing == false)
		   {
			   // MemberwiseClone copies fields shallowly, so the snapshot shares the same code
			   // objects and account list as this bank; CancelEdit restores which objects are
			   // referenced, not changes made inside them.
			   oldContact = (cBank) MemberwiseClone();
			   IsEditing = true;
			   // HasChanged is set as soon as editing starts, so a list Update saves this bank
			   // even if no value ends up different.
			   HasChanged = true;
		   }
	   }

      // =====================================================================
      // Save Method
      // Persists the data to the database
      public override int Save()
      {
		   int nRet = 0;
         try
         {
            // Make sure all objects are instatiated...
            if (objCat1 == null)
               objCat1 = new cCategoryCode(ConnectionBroker);
            if (objCat2 == null)
               objCat2 = new cCategoryCode(ConnectionBroker);
             if (currCode == null)
				 currCode = new cCurrencyCode(ConnectionBroker);
			 if (reportingCurrCode == null)
				 reportingCurrCode = new cCurrencyCode(ConnectionBroker);
            if (objECCode == null)
               objECCode = new cECCode(ConnectionBroker);
            if (objPSDisc == null)
               objPSDisc = new cPSDisc(ConnectionBroker);
            if (nominalAccount == null)
               nominalAccount = new cNominalAccount(ConnectionBroker);
           
			   // Check that table has not been updated since last refresh
			   CheckForNewer();
			   // An object marked new but already holding an ID is saved as an update. For
			   // example, IsNew true with ContactID 42 becomes an update of 42, while IsNew with
			   // ContactID 0 stays an insert.
			   if (IsNew & ContactID != 0)		// Items with IsNew and no ID are from an import process
				   IsNew = false;
			   // LastChange is stamped before SaveContact so that the time passed to the database
			   // and the time in memory are the same.
			   LastChange = System.DateTime.Now;

            // Save the main business record, if it is a new one re-assign the ID...
            ContactID = QueryLibContact.SaveContact(ConnectionBroker, ContactID, Company, Code, Name, PrimaryContact, Telephone, Fax, Email, Web, 1, LastChange);

            // Save any business specific rules and outstandings
            nRet = QueryLibContact.SaveBusinessRules(ConnectionBroker, IsNew, ContactID, objCat1.Code, objCat2.Code, sVatNo, objECCode.Code, 
				currCode.CurrencyCode, dPurchCreditLimit, dSalesCreditLimit, dtLastInv, objPSDisc.Code, sVatNo, 
				nominalAccount.AccountID, bCustomer, bSupplier, true, reportingCurrCode.CurrencyCode);

            // Balances, like the business rules above, are written under the ContactID just
            // returned by SaveContact, so the rows of a new bank link to its new ID; these writes
            // must follow that call.
            nRet = QueryLibContact.SaveBalances(ConnectionBroker, IsNew, ContactID, "B", dBalTM, dBalM1, dBalM2, dBalM3, dBalNow, dToYTD, 
				dToLY, dToAT, dToTM, dToEE, dUnallocated);

			// Save all the tied addresses...
			cAddress objAdd;
			// Every address is saved, whether changed or not. One with AddressID 0 is flagged new
			// so that it is inserted, and each one gets the current ContactID first, so new
			// addresses attach to a newly inserted bank.
			for (int j=0; j<Addresses.Count; j++)
			{
				objAdd = (cAddress) Addresses[j];
				if (objAdd.AddressID ==  0)
					objAdd.NewRecord = true;
				objAdd.ContactID = ContactID;
				objAdd.ConnectionBroker = ConnectionBroker;
				objAdd.Save();
			}

	        // Save all the related accounts...
            cBankAccount acct;
            // Every account gets the ContactID, but only those with HasChanged are saved.
            for (int i = 0; i < Accounts.Count; i++)
            {
                acct = Accounts[i];
                acct.ContactID = ContactID;
                if (acct.HasChanged)
                    acct.Save();
            }

			   // Raise the event if it has been registered with the save event
			   if (afterSave != null)
				   afterSave(this);
         }
         catch (System.Exception e)
         {
            // The error is recorded through AddMessage and not rethrown, so the caller still gets
            // ContactID as it stood when the error happened; AfterSave is not raised, because it
            // comes after the failing step.
            e.Source = System.DateTime.Now.ToShortDateString() + " " + System.DateTime.Now.ToShortTimeString() + " : " + "BRAROZO.SME.Contact.cCustomer.Save()";
            AddMessage(e);
         }
		   // Narratives are saved outside the try, so they are written even after a failed save.
		   SaveNarratives();
         return ContactID;
      }

   /// <summary>
   /// Runs the same sequence as Save(), but every write goes through the given connection and
   /// transaction, so the caller can commit or roll back the bank, its addresses and its accounts
   /// as one unit.
   /// </summary>
   public int Save(OleDbConnection oleConnection, OleDbTransaction oleTransaction)
   {
	   int	nRet = 0;
	   try
	   {
		   // Make sure all objects are instatiated...
		   if (objCat1 == null)
			   objCat1 = new cCategoryCode(ConnectionBroker);
		   if (objCat2 == null)
			   objCat2 = new cCategoryCode(ConnectionBroker);
		   if (currCode == null)
			   currCode = new cCurrencyCode(ConnectionBroker);
		   if (reportingCurrCode == null)
			   reportingCurrCode = new cCurrencyCode(ConnectionBroker);
		   if (objECCode == null)
			   objECCode = new cECCode(ConnectionBroker);
		   if (objPSDisc == null)
			   objPSDisc = new cPSDisc(ConnectionBroker);
		   if (nominalAccount == null)
			   nominalAccount = new cNominalAccount(ConnectionBroker);
           
		   // Check that table has not been updated since last refresh
		   CheckForNewer();
		   if (IsNew & ContactID != 0)		// Items with IsNew and no ID are from an import process
			   IsNew = false;
		   LastChange = System.DateTime.Now;

		   // Save the main contact record, if it is a new one re-assign the ID...
		   ContactID = QueryLibContact.SaveContact(oleConnection, oleTransaction, ContactID, Company, Code, Name, PrimaryContact, 
			   Telephone, Fax, Email, Web, 1, LastChange);

		   // Save any business specific rules and outstandings
		   nRet = QueryLibContact.SaveBusinessRules(oleConnection, oleTransaction, IsNew, ContactID, objCat1.Code, objCat2.Code, 
			   sVatNo, objECCode.Code, currCode.CurrencyCode, dPurchCreditLimit, dSalesCreditLimit, dtLastInv, objPSDisc.Code, sVatNo, 
			   nominalAccount.AccountID, bCustomer, bSupplier, true, reportingCurrCode.CurrencyCode);

		   nRet = QueryLibContact.SaveBalances(oleConnection, oleTransaction, IsNew, ContactID, "B", dBalTM, dBalM1, dBalM2, dBalM3, dBalNow, 
			   dToYTD, dToLY, dToAT, dToTM, dToEE, dUnallocated);

		   // Save all the tied addresses...
		   cAddress objAdd;
		   for (int j=0; j<Addresses.Count; j++)
		   {
			   objAdd = (cAddress) Addresses[j];
			   if (objAdd.AddressID ==  0)
				   objAdd.NewRecord = true;
			   objAdd.ContactID = ContactID;
			   objAdd.ConnectionBroker = ConnectionBroker;
			   // Addresses join the same transaction as the bank record.
			   objAdd.Save(oleConnection, oleTransaction);
		   }

           // Save all the related accounts...
           cBankAccount acct;
           for (int i = 0; i < Accounts.Count; i++)
           {
               acct = Accounts[i];
               acct.ContactID = ContactID;
               if (acct.HasChanged)
                   acct.Save(oleConnection, oleTransaction);
           }

		   // Raise the event if it has been registered with the save event
		   if (afterSave != null)
			   afterSave(this);

         }
         catch (System.Exception e)
         {
            e.Source = System.DateTime.Now.ToShortDateString() + " " + System.DateTime.Now.ToShortTimeString() + " : " + "BRAROZO.SME.Contact.cCustomer.Save()";
            AddMessage(e);
		    // Unlike Save(), the error is rethrown after it is recorded, so SaveNarratives below
		    // is skipped and the caller can roll back the transaction.
		    throw e;
         }
		   SaveNarratives(oleConnection, oleTransaction);
         return ContactID;
      }

	   // =====================================================================
	   // Refresh Method
	   // Gets data from the database
	   public override int Refresh()
	   {
		   // Uses the connection and transaction stored by the OleDbConnection constructor; with
		   // other constructors these are whatever the base class holds.
		   return Refresh(OleConnection, OleTransaction);
	   }

	   public int Refresh(OleDbConnection oleConnection, OleDbTransaction oleTransaction)
	   {
		  //Retrieve the Currency from database
		  OleDbDataReader oleReader = null;
		  bool bFirstRec = false;
		  string sStringRead = "";
		  // ================================================================== 
		  try
		  {
			  // SelectBank gets both the connection string and the connection; if it returns null,
			  // nothing is loaded and Addresses is left as it is.
			  oleReader = QueryLibContact.SelectBank(ConnectionBroker, oleConnection, oleTransaction, ContactID);

			  if (oleReader != null)
			  {
				  // Only the first row is copied into the object; once bFirstRec is set, the loop
				  // reads and discards any further rows.
				  while (oleReader.Read())
					  if (!bFirstRec)
					  {
						  ContactID = int.Parse(oleReader[Resource.ContactID].ToString());
						  Company = bool.Parse(oleReader[Resource.Company].ToString());
						  Code = oleReader[Resource.ContactCode].ToString();
						  Name = oleReader[Resource.altName].ToString();
						  PrimaryContact = oleReader[Resource.ContactPrimary].ToString();
						  Telephone = oleReader[Resource.ContactTelephone].ToString();
						  Fax = oleReader[Resource.ContactFax].ToString();
						  Email = oleReader[Resource.ContactEmail].ToString();
						  Web = oleReader[Resource.URL].ToString();
						  sStringRead = oleReader[Resource.LastChange].ToString();
						  // An empty LastChange keeps the value already held by the object.
						  if (sStringRead != "")
							  LastChange = System.DateTime.Parse(sStringRead);

						  objCat1.Code = oleReader[Resource.Cat1].ToString();
						  objCat2.Code = oleReader[Resource.Cat2].ToString();
						  objECCode.Code = oleReader[Resource.EECCode].ToString();
						  sVatNo = oleReader[Resource.VATNumber].ToString();
						  currCode.CurrencyCode = oleReader[Resource.CurrCode].ToString();
						  dPurchCreditLimit = double.Parse(oleReader[Resource.PurchCreditLimit].ToString());
						  dSalesCreditLimit = double.Parse(oleReader[Resource.SalesCreditLimit].ToString());
						  objPSDisc.Code = oleReader[Resource.PSDiscount].ToString();
						  // An empty LastInvoiceDate becomes a fixed early date.
						  sStringRead = oleReader[Resource.LastInvoiceDate].ToString();
						  if (sStringRead != "")
							  dtLastInv = System.DateTime.Parse(sStringRead);
						  else
							  dtLastInv = System.DateTime.Parse("01 January 1801");
						  reportingCurrCode.CurrencyCode = oleReader[Resource.ReportingCurrCode].ToString();

						  bCustomer = bool.Parse(oleReader[Resource.Customer].ToString());
						  bSupplier = bool.Parse(oleReader[Resource.Supplier].ToString());

						  // Numeric and boolean columns go through ToString and Parse, so a DBNull
						  // column gives an empty string and Parse throws; the load then ends in
						  // the catch below, keeping the fields read so far.
						  nominalAccount.AccountID = int.Parse(oleReader[Resource.NominalID].ToString());

						  dBalTM = double.Parse(oleReader[Resource.BalTM].ToString());
						  dBalM1 = double.Parse(oleReader[Resource.BalM1].ToString());
						  dBalM2 = double.Parse(oleReader[Resource.BalM2].ToString());
						  dBalM3 = double.Parse(oleReader[Resource.BalM3].ToString());
						  dBalNow = double.Parse(oleReader[Resource.BalNow].ToString());
						  dToYTD = double.Parse(oleReader[Resource.ToYTD].ToString());
						  dToLY = double.Parse(oleReader[Resource.ToLY].ToString());
						  dToAT = double.Parse(oleReader[Resource.ToAT].ToString());
						  dToTM = double.Parse(oleReader[Resource.ToTM].ToString());
						  dToEE = double.Parse(oleReader[Resource.ToEE].ToString());
						  dUnallocated = double.Parse(oleReader[Resource.Unallocated].ToString());

						  BalTM = dBalTM;
						  BalM1 = dBalM1;
						  BalM2 = dBalM2;
						  BalM3 = dBalM3;
						  BalNow = dBalNow;
						  ToYTD = dToYTD;
						  ToLY = dToLY;
						  ToAT = dToAT;
						  ToTM = dToTM;
						  ToEE = dToEE;
						  Unallocated = dUnallocated;
					      
						  // bFirstRec is set before the accounts are loaded, so accounts are
						  // loaded once, for the ContactID of the first row.
						  bFirstRec = true;

                          // Populate any Accounts...
						  Accounts.Populate(ConnectionBroker, ContactID);
					  }
				  // This close and the address load run after the loop finishes, once per Refresh
				  // rather than once per row.
				  if (oleReader != null && oleReader.IsClosed == false)
					  oleReader.Close();

				  // Populate any contact address...
				  Addresses.Populate(ConnectionBroker, ContactID);
			  }
		  }
		  catch (System.Exception e)
		  {
			  // The error is recorded rather than thrown, the reader is closed if it is open, and
			  // ContactID is returned as read so far.
			  e.Source = System.DateTime.Now.ToShortDateString() + " " + System.DateTime.Now.ToShortTimeString() + " : " + "BRAROZO.SME.Contact.cCustomer.Refresh()";
			  AddMessage(e);
			  if (oleReader != null && oleReader.IsClosed == false)
				  oleReader.Close();
		  }
		  // When no row matched, ContactID keeps its previous value.
		  return ContactID;
	   }

	   public override int Delete()
	   {
		   // If CancelDelete is set after the BeforeDelete handlers run, nothing is deleted and 0
		   // is returned.
		   if (beforeDelete != null)
			   beforeDelete(this);
		   if (!CancelDelete)
		   {
			   ContactID = QueryLibContact.DeleteContact(ConnectionBroker, ContactID);
			   // After the delete, ContactID is cleared to 0 whatever DeleteContact returned, and
			   // -1 tells the caller that a delete took place.
			   ContactID = 0;
			   return -1;
		   }
		   return 0;
	   }

	   /// <summary>
	   /// Copies column values that have already been read into the bank's backing fields without
	   /// touching the database; cBankList calls it for each row and sets the contact fields
	   /// itself. An empty pdtLastInv gives the same fixed early date that Refresh uses. A failure,
	   /// such as a date that cannot be parsed, is recorded with AddMessage and not rethrown:
	   /// fields assigned before it keep their new values and the rest keep their old ones.
	   /// </summary>
	   public void Populate(	string psCat1,
							   string psCat2,
							   string psVATNo,
							   string psECCode,
							   string psCurrCode,
							   double pdPurchCreditLimit,
							   double pdSalesCreditLimit,
							   string pdtLastInv,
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
		   try
		   {
			   objCat1.Code = psCat1;
			   objCat2.Code = psCat2;
			   sVatNo = psVATNo;
			   objECCode.Code = psECCode;
			   currCode.CurrencyCode = psCurrCode;
			   dPurchCreditLimit = pdPurchCreditLimit;
			   dSalesCreditLimit = pdSalesCreditLimit;
			   if (pdtLastInv != "")
				   dtLastInv = System.DateTime.Parse(pdtLastInv);
			   else
				   dtLastInv = System.DateTime.Parse("01 January 1801");
			   nominalAccount.AccountID = pnNominalID;
			   reportingCurrCode.CurrencyCode = psReportingCurrCode;
			   objPSDisc.Code = psPSDisc;
			   bCustomer = pbCustomer;
			   bSupplier = pbSupplier;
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
		   catch (System.Exception e)
		   {
			   e.Source = System.DateTime.Now.ToShortDateString() + " " + System.DateTime.Now.ToShortTimeString() + " : " + "BRAROZO.SME.Contact.cCustomer.Populate()";
			   AddMessage(e);
		   }
	   }
	   #endregion

	   #region Private attributes
	  /// <summary>
	  /// Handler lists behind the AfterSave and BeforeDelete events; Save and Delete invoke them
	  /// directly when they are not null.
	  /// </summary>
	  private AfterSaveEventHandler afterSave;
	  private BeforeDeleteEventHandler beforeDelete;
	  /// <summary>
	  /// The code objects start null and are created by Initialise; Save recreates any that are
	  /// null, because its writes read their Code, CurrencyCode or AccountID.
	  /// </summary>
	  private BRAROZO.SME.Codes.cCategoryCode objCat1 = null;
	  private BRAROZO.SME.Codes.cCategoryCode objCat2 = null;
	  private string sVatNo = "";
	  private BRAROZO.SME.Codes.cECCode objECCode = null;
	  private BRAROZO.SME.Codes.cCurrencyCode currCode = null;
	  /// <summary>
	  /// The credit limits have no property in this class; Refresh and Populate load them and
	  /// SaveBusinessRules writes them back as loaded.
	  /// </summary>
	  private double dPurchCreditLimit = 0.0;
	  private double dSalesCreditLimit = 0.0;
	  /// <summary>
	  /// The same fixed early date that Refresh and Populate use when no last invoice date is
	  /// stored.
	  /// </summary>
	  private DateTime dtLastInv = new System.DateTime(1801, 1, 1);
	  private BRAROZO.SME.Codes.cNominalAccount nominalAccount = null;
	  /// <summary>
	  /// Turnover figures, written by SaveBalances in the order in which they appear here.
	  /// </summary>
	  private double dBalTM = 0.0;
	  private double dBalM1 = 0.0;
	  private double dBalM2 = 0.0;
	  private double dBalM3 = 0.0;
	  private double dBalNow = 0.0;
	  private double dToYTD = 0.0;
	  private double dToLY = 0.0;
	  private double dToAT = 0.0;
	  private double dToTM = 0.0;
	  private double dToEE = 0.0;
	  private BRAROZO.SME.Codes.cPSDisc objPSDisc = null;
	  private double dUnallocated = 0.0;
	  private BRAROZO.SME.Codes.cCurrencyCode reportingCurrCode = null;

	  /// <summary>
	  /// The customer and supplier flags are loaded and passed back to SaveBusinessRules, so the
	  /// stored flags are kept across a save.
	  /// </summary>
	  private bool bCustomer = false;
	  private bool bSupplier = false;

      #endregion

		#region IEditableObject Members

		// Has IEditableObject interface
		//
		private cBankAccountList boundAccounts = new cBankAccountList();
		/// <summary>
		/// Snapshot taken by BeginEdit; it is null until then and again after CancelEdit.
		/// </summary>
		private cBank oldContact = null;

		#endregion
	}
}
