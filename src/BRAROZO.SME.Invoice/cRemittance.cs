/*
 * Holds one remittance record with its linked supplier, invoice, bank account, currency and notes,
 * plus a list type that loads many of them and saves the changed ones through QueryLibInvoice.
 * Save writes the flat fields and then each note. Refresh reads one row back and can also refresh
 * the linked objects. Delete lets BeforeDelete handlers veto the deletion. Failures are queued as
 * exceptions on the instance rather than thrown, except by the transactional Save. The
 * IEditableObject members take a snapshot at BeginEdit and mark the item changed, and
 * cRemittanceList.Update uses that mark to pick which items to save.
 */
using System;
using System.Data.OleDb;
using System.Collections;
using BRAROZO.SME.Contact;
using BRAROZO.SME.Codes;

#region A / R Receipt and A / P Remittance Classes

namespace BRAROZO.SME.Invoice
{
	#region Remittance Item Class

	/// <summary>
	/// Summary description for cRemittance.
	/// </summary>
	[TypedCollection(typeof(cRemittance))]
	public partial class cRemittance : IObject, System.ComponentModel.IEditableObject
	{
		// Variables
		#region Class variables

		private AfterSaveEventHandler  afterSave;
		/// <summary>
		/// Delete runs these handlers first, and a handler can set CancelDelete to stop the
		/// deletion.
		/// </summary>
		private BeforeDeleteEventHandler  beforeDelete;
		/// <summary>
		/// Delete never resets this flag, so once it is set it blocks every later Delete on this
		/// instance until something clears it.
		/// </summary>
		private bool bCancelDelete = false;
		/// <summary>
		/// Collects the exceptions caught by Save and Refresh. Message reads the newest one.
		/// </summary>
		private ExceptionQueue exQueue = new ExceptionQueue();

		private int nRemittanceID;
		private cSupplier supplier;
		private cTransaction invoice;
		private DateTime dtTransDate;
		private string sReference;
		private string sAllocationRef;
		private cBankAccount bankAccount;
		private double dBaseValue;
		private double dOutstanding;
		private double dPaidToDate;
		private double dRemaining;
		private double dDiscountValue;
		private double dConvRate;
		private cCurrencyCode currCode;
		private int nLedgerTransNum;
		private int nRemittanceNo;
		private int nType;
		/// <summary>
		/// The non-transactional Save, SaveNarrative and Delete use this connection string, and so
		/// do the linked objects created on first read.
		/// </summary>
		private string connectString = "";
		private OleDbConnection oleConnection;
		private OleDbTransaction oleTransaction;
		/// <summary>
		/// When true, Save first compares the stored LastChange with this instance's; see
		/// CheckForNewer.
		/// </summary>
		private bool bPessimist = false;
		private cNarrative narrative; 
		/// <summary>
		/// PopulateDetails falls back to this same value when a stored LastChange can't be parsed.
		/// </summary>
		private DateTime dtLastChange = new DateTime(1899, 1, 1);
		private bool bPrinted;
		private string sInvoiceRef;
		private int nInvoiceStatus;
		private int nVatCodeID;
		private bool bReverseUC;

		#endregion
        private bool boolIsNew;
        private bool boolIsEditing;
        /// <summary>
        /// Set by BeginEdit and EndEdit, and cleared after a successful Save or any Refresh.
        /// cRemittanceList.Update saves only the items that have it set.
        /// </summary>
        private bool hasChanged;

		
		// Properties
		#region Class properties

        public event AfterSaveEventHandler AfterSave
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
        public event BeforeDeleteEventHandler BeforeDelete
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
		public bool CancelDelete 
		{
			get
			{
				return bCancelDelete;
			}
			set
			{
				bCancelDelete = value;
			}
		}

		public string Message
		{
			get
			{
				// Returns the newest queued message, or an empty string when the queue is empty.
				if (exQueue.Length > 0)
					return ((Exception)exQueue[exQueue.Length - 1 ]).Message;
				else 
					return "";
			}
		}
		///<summary>Message queue.</summary>
		public ExceptionQueue MessageQueue
		{
			get { return exQueue; }
		}

		///<summary>Internal listener that listens for the queue size to
		///increment.  When it does, the message is shown in the console.
		///This may help in debugging message box.</summary>
		private void MessageEnqueued(Exception ex)
		{
			Console.WriteLine(ex.Message);
		}

		/// <summary>Adds to message queue</summary>
		/// <param name="ex">An exception</param>
		public void AddMessage(Exception ex)
		{
			exQueue.Add(ex);
		}
		public int RemittanceID
		{
			get { return nRemittanceID; }
			set { nRemittanceID = value; }
		}
		public string ConnectionBroker
		{
			get { return connectString; }
			set { connectString = value; }
		}

		public OleDbConnection OleConnection
		{
			get { return oleConnection; }
			set { oleConnection = value; }
		}

		public OleDbTransaction OleTransaction 
		{
			get { return oleTransaction; }
			set { oleTransaction = value; }
		}

		public bool Pessimistic
		{
			get { return bPessimist; }
			set { bPessimist = value; }
		}
		
		public DateTime LastChange
		{
			get { return dtLastChange; }
			set { dtLastChange = value; }
		}
	
		[DisplayPropertyCollection(true)]
		[TypedCollection(typeof(cRemittance))]
		public int VatCodeID
		{
			get { return nVatCodeID; }
			set { nVatCodeID = value; }
		}

		[TypedCollection(typeof(cRemittance)),
		DisplayPropertyCollection(true)]
		public cSupplier Supplier
		{
			// These getters create the linked object on first read. Save reads the fields
			// directly, so a link that was never read or set is saved as 0, or as an empty
			// currency code.
			get
			{
				if(supplier == null)
					supplier = new cSupplier(connectString);
				return supplier;
			}
			set
			{
				supplier = value; 
			}
		}
		[TypedCollection(typeof(cRemittance)),
		DisplayPropertyCollection(true)]
		public cTransaction Invoice
		{
			get
			{
				if (invoice == null) invoice = new cTransaction(connectString);
				return invoice;
			}
			set
			{
				invoice = value;
			}
		}
		[TypedCollection(typeof(cRemittance)),
		DisplayPropertyCollection(true)]
		public System.DateTime TransDate
		{
			get
			{
				return dtTransDate;
			}
			set
			{
				dtTransDate = value;
			}
		}
		[TypedCollection(typeof(cRemittance)),
		DisplayPropertyCollection(true)]
		public string Reference
		{
			get
			{
				return sReference;
			}
			set
			{
				sReference = value;
			}
		}

		[TypedCollection(typeof(cReceipt)),
		DisplayPropertyCollection(true)]
		public string AllocationRef
		{
			get
			{
				return sAllocationRef;
			}
			set
			{
				sAllocationRef = value;
			}
		}

		[TypedCollection(typeof(cRemittance)),
		DisplayPropertyCollection(true)]
		public cBankAccount BankAccount 
		{
			get
			{
				if (bankAccount == null)
					bankAccount = new cBankAccount(connectString);
				return bankAccount;
			}
			set
			{
				bankAccount = value;
			}
		}
		[TypedCollection(typeof(cRemittance)),
		DisplayPropertyCollection(true)]
		public double BaseValue
		{
			get
			{
				return dBaseValue;
			}
			set
			{
				dBaseValue = value;
			}
		}
		[DisplayPropertyCollection(true),
		TypedCollection(typeof(cRemittance))]
		public double ConvRate
		{
			get
			{
				return dConvRate;
			}
			set
			{
				dConvRate = value;
			}
		}
		[TypedCollection(typeof(cRemittance)),
		DisplayPropertyCollection(true)]
		public double PaidToDate
		{
			get
			{
				return dPaidToDate;
			}
			set
			{
				dPaidToDate = value;
			}
		}
		[TypedCollection(typeof(cRemittance)),
		DisplayPropertyCollection(true),]
		public double Outstanding
		{
			get
			{
				return dOutstanding;
			}
			set
			{
				dOutstanding = value;
			}
		}
		[TypedCollection(typeof(cRemittance)),
		DisplayPropertyCollection(true)]
		public double Remaining
		{
			get
			{
				return dRemaining;
			}
			set
			{
				dRemaining = value;
			}
		}
		[DisplayPropertyCollection(true),
		TypedCollection(typeof(cRemittance))]
		public cCurrencyCode CurrencyCode 
		{
			get
			{
				if (currCode == null)
					currCode = new cCurrencyCode(connectString);
				return currCode;
			}
			set
			{
				currCode = value;
			}
		}
		/// <summary>
		/// The notes collected here are written by SaveNarrative under the current RemittanceID.
		/// </summary>
		[TypedCollection(typeof(cRemittance))]
		public cNarrative Narrative
		{
			get
			{
				if (narrative == null)
					narrative = new cNarrative();
				return narrative;
			}
			set
			{
				narrative = value;
			}
		}
		[TypedCollection(typeof(cRemittance)),
		DisplayPropertyCollection(true)]
		public double BaseDiscount
		{
			get
			{
				return dDiscountValue;
			}
			set
			{
				dDiscountValue = value;
			}
		}
		[TypedCollection(typeof(cRemittance)),
		DisplayPropertyCollection(true)]
		public int LedgerTransactionNumber
		{
			get
			{
				return nLedgerTransNum;
			}
			set
			{
				nLedgerTransNum = value;
			}
		}
		[DisplayPropertyCollection(true),
		TypedCollection(typeof(cRemittance))]
		public int RemittanceNumber
		{
			get
			{
				return nRemittanceNo;
			}
			set
			{
				nRemittanceNo = value;
			}
		}
		[TypedCollection(typeof(cRemittance)),
		DisplayPropertyCollection(true)]
		public int Type
		{
			get
			{
				return nType;
			}
			set
			{
				nType = value;
			}
		}
		[TypedCollection(typeof(cRemittance))]
		public bool Printed
		{
			get
			{
				return bPrinted;
			}
			set
			{
				bPrinted = value;
			}
		}
		
		/// <summary>
		/// Only cRemittanceList.PopulateDetails fills InvoiceRef and InvoiceStatus. Neither Save
		/// nor Refresh reads or writes them.
		/// </summary>
		[TypedCollection(typeof(cRemittance))]
		public string InvoiceRef
		{
			get
			{
				return sInvoiceRef;
			}
			set
			{
				sInvoiceRef = value;
			}
		}
		[TypedCollection(typeof(cRemittance))]
		public bool ReverseUC
		{
			get
			{
				return bReverseUC;
			}
			set
			{
				bReverseUC = value;
			}
		}
		[TypedCollection(typeof(cRemittance))]
		public int InvoiceStatus
		{
			get
			{
				return nInvoiceStatus;
			}
			set
			{
				nInvoiceStatus = value;
			}
		}
		#endregion
			

		// Methods
		#region BRAROZO.IRD.Class methods
		public virtual int Save()
		{
			// Find ContactID, InvoiceID and BankID
			int nContact = 0;
			int nInvoice = 0;
			int nBank = 0;
			string sCurrCode = "";


			// The links are read through their fields and not through the properties, so saving
			// never creates a linked object.
			if (supplier != null)
				nContact = supplier.ContactID;
			if (invoice != null)
				nInvoice = invoice.InvoiceID;
			if (bankAccount != null)
				nBank = bankAccount.NominalAccount.AccountID;
			if (currCode != null)
				sCurrCode = currCode.CurrencyCode;

			// Save and catch errors
			try
			{
				// CheckForNewer must run before LastChange is restamped, because it compares the
				// stored stamp with this instance's current one.
				CheckForNewer();
				LastChange = DateTime.Now;

				// The returned ID replaces nRemittanceID, so a new record with ID 0 gets its
				// assigned ID here, and its notes are then saved under that ID.
				nRemittanceID = QueryLibInvoice.SaveRemittance(connectString, nRemittanceID, nInvoice, nContact,  dtTransDate,
					sReference,  dOutstanding,  dPaidToDate,  dRemaining, dBaseValue, dDiscountValue, 
					sCurrCode, dConvRate, nType, nBank, nLedgerTransNum, nRemittanceNo,bPrinted,nVatCodeID);
				// Notes are saved only when the save returned a non-zero ID.
				if (nRemittanceID != 0)
				{
					this.SaveNarrative();
				}
			}
			catch(Exception ex)
			{
				// Not rethrown here. The error is stamped with the time and method and queued, so
				// callers must check Message or MessageQueue to learn that the save failed. The
				// return skips AfterSave and leaves the flags set, so cRemittanceList.Update saves
				// the remittance again. nRemittanceID is returned as it stands.
				ex.Source = System.DateTime.Now.ToShortDateString() + " " + System.DateTime.Now.ToShortTimeString() + " : BRAROZO.SME.Invoice.cRemittance.Save()";
				this.AddMessage(ex);			
				return nRemittanceID;
			}


			// Runs only when the save succeeded.
			if( afterSave!= null )
			{
				afterSave(this);
			}
			// Clearing HasChanged here stops cRemittanceList.Update from saving this item again.
			IsNew = false;
			HasChanged = false;
			return nRemittanceID;
		}

		/// <summary>
		/// Runs the same steps as Save() on the caller's connection and transaction. A failure is
		/// queued and also rethrown to the caller, and AfterSave does not run.
		/// </summary>
		public virtual int Save(OleDbConnection oleConnection, OleDbTransaction oleTransaction)
		{
			// Find ContactID, InvoiceID and BankID
			int nContact = 0;
			int nInvoice = 0;
			int nBank = 0;
			string sCurrCode = "";


			if (supplier != null)
				nContact = supplier.ContactID;
			if (invoice != null)
				nInvoice = invoice.InvoiceID;
			if (bankAccount != null)
				nBank = bankAccount.NominalAccount.AccountID;
			if (currCode != null)
				sCurrCode = currCode.CurrencyCode;

			// Save and catch errors
			try
			{
				// CheckForNewer still loads the stored copy through ConnectionBroker, not through
				// this connection and transaction.
				CheckForNewer();
				LastChange = DateTime.Now;

				nRemittanceID = QueryLibInvoice.SaveRemittance(oleConnection, oleTransaction, nRemittanceID, nInvoice, nContact,  dtTransDate,
					sReference,  dOutstanding,  dPaidToDate,  dRemaining, dBaseValue, dDiscountValue, 
					sCurrCode, dConvRate, nType, nBank, nLedgerTransNum, nRemittanceNo,bPrinted,nVatCodeID);
				if (nRemittanceID != 0)
				{
					this.SaveNarrative(oleConnection, oleTransaction);
				}
			}
			catch(Exception ex)
			{
				ex.Source = System.DateTime.Now.ToShortDateString() + " " + System.DateTime.Now.ToShortTimeString() + " : BRAROZO.SME.Invoice.cRemittance.Save()";
				this.AddMessage(ex);			
				throw ex;
			}


			if( afterSave!= null )
			{
				afterSave(this);
			}
			IsNew = false;
			HasChanged = false;
			return nRemittanceID;
		}

		public void SaveNarrative()
		{
			int nResult = 0;
			// Each call writes every note again, each under the current RemittanceID. The value
			// SaveNote returns is not used.
			if (this.Narrative.Count > 0)
			{
				foreach(cNote i in this.Narrative)
				{
					nResult = QueryLibInvoice.SaveNote(this.ConnectionBroker, RemittanceID,
						i.Title, i.Narrative, QueryLibInvoice.NarrativeType.NarrativeRemittance);
				}
			}
		}

		public void SaveNarrative(OleDbConnection oleConnection, OleDbTransaction oleTransaction)
		{
			int nResult = 0;
			if (this.Narrative.Count > 0)
			{
				foreach(cNote i in this.Narrative)
				{
					// Only this overload replaces a null note body with an empty string before
					// saving.
					if (i.Narrative == null)
						i.Narrative = string.Empty;
					nResult = QueryLibInvoice.SaveNote(oleConnection, oleTransaction,RemittanceID,
						i.Title, i.Narrative, QueryLibInvoice.NarrativeType.NarrativeRemittance);
				}
			}
		}
		/// <summary>
		/// Reloads this instance from the database
		/// </summary>
		/// <param name="bReloadFull">True if this instance is to be fully populated</param>
		/// <returns>Remittance ID</returns>
		public virtual int Refresh(bool bReloadFull)
		{
			// Reuses the connection and transaction kept from the last Refresh call, which start
			// out null.
			return Refresh(this.OleConnection, this.OleTransaction, bReloadFull);
		}

		/// <summary>
		/// Reloads this instance from the database
		/// </summary>
		/// <returns>Remittance ID</returns>
		public virtual int Refresh()
		{
			return Refresh(this.OleConnection, this.OleTransaction, true);
		}
		/// <summary>
		/// Reloads this instance from the database
		/// </summary>
		/// <param name="oleConnection">Connection object</param>
		/// <param name="oleTransaction">Transaction object</param>
		/// <returns>Remittance ID</returns>
		public virtual int Refresh(OleDbConnection oleConnection, OleDbTransaction oleTransaction)
		{
			return Refresh(oleConnection, oleTransaction, true);
		}
		/// <summary>
		/// Reloads this instance from the database
		/// </summary>
		/// <param name="oleConnection">Connection object</param>
		/// <param name="oleTransaction">Transaction object</param>
		/// <param name="bReloadFull">True if this instance is to be fully populated</param>
		/// <returns>Remittance ID</returns>
		public virtual int Refresh(OleDbConnection oleConnection, OleDbTransaction oleTransaction, bool bReloadFull)
		{
			// The connection and transaction are stored here, so the shorter overloads reuse them
			// later.
			this.OleConnection = oleConnection;
			this.OleTransaction = oleTransaction;
			try
			{
				OleDbDataReader reader;
				// A saved remittance is looked up by its ID. With ID 0 the lookup goes by
				// LedgerTransactionNumber instead, and the ID is then taken from the row found.
				if (nRemittanceID != 0)
					reader = QueryLibInvoice.SelectRemittance(this.connectString, oleConnection, oleTransaction, nRemittanceID);
				else
					reader = QueryLibInvoice.SelectInvoiceRemittance(this.connectString, oleConnection, oleTransaction, nLedgerTransNum);
				// Only the first row is read. Each missing linked object is created with this
				// connection and transaction, and only its key is set here; its details come from
				// the full reload below.
				if (reader != null && reader.Read())
				{
					nRemittanceID = int.Parse(reader[Resource.RemittanceID].ToString());
					if (supplier == null) supplier = new cSupplier(connectString, oleConnection, oleTransaction);
					supplier.ContactID = int.Parse(reader[Resource.ContactID].ToString());
					if (invoice == null) invoice = new cTransaction(connectString, oleConnection, oleTransaction);
					invoice.InvoiceID = int.Parse(reader[Resource.InvoiceID].ToString());
					dtTransDate = DateTime.Parse(reader[Resource.TransDate].ToString());
					sReference = reader[Resource.Reference].ToString();
					if (bankAccount == null) bankAccount = new cBankAccount(connectString, oleConnection, oleTransaction);
					bankAccount.NominalAccount.AccountID = int.Parse(reader[Resource.BankID].ToString());
					dBaseValue = double.Parse(reader[Resource.BaseValue].ToString());
					dConvRate = double.Parse(reader[Resource.ConvRate].ToString());
					dOutstanding = double.Parse(reader[Resource.Outstanding].ToString());
					dPaidToDate = double.Parse(reader[Resource.PaidToDate ].ToString());
					dRemaining = double.Parse(reader[Resource.Remaining].ToString());
					if (currCode == null) currCode = new cCurrencyCode(connectString);
					currCode.CurrencyCode = reader[Resource.CurrCode].ToString();
					dDiscountValue = double.Parse(reader[Resource.DiscountValue].ToString());
					nLedgerTransNum = int.Parse(reader[Resource.LedgTransNo].ToString());
					nType = int.Parse(reader[Resource.Type].ToString());
					nRemittanceNo = int.Parse(reader[Resource.RemittanceNo].ToString());
					// LastChange and Printed share one try block, so a bad LastChange also leaves
					// Printed unchanged. Either failure is ignored.
					try
					{
						if (reader[Resource.LastChange] != DBNull.Value)
							LastChange = DateTime.Parse(reader[Resource.LastChange].ToString());
						bPrinted = bool.Parse(reader[Resource.Printed].ToString());
					}
					catch
					{}
					// VatCodeID is read only once a non-zero ID is known. A null or unreadable
					// value keeps the previous one.
					if (nRemittanceID!= 0)
					{
						try
						{
							if (reader[Resource.VatCodeID] != DBNull.Value)
								VatCodeID = int.Parse(reader[Resource.VatCodeID].ToString());
						}
						catch {}
					}
				}
				// The reader is closed before the linked objects refresh, and each of them runs
				// its own query on the same connection and transaction.
				if (reader != null)
				{
					if (!reader.IsClosed)
						reader.Close();
					if (bReloadFull)
					{
						bankAccount.Refresh(oleConnection, oleTransaction);
						supplier.Refresh(oleConnection, oleTransaction);
						invoice.Refresh(oleConnection, oleTransaction);
					}
				}
			}
			catch(Exception ex)
			{
				ex.Source = System.DateTime.Now.ToShortDateString() + " " + System.DateTime.Now.ToShortTimeString() + " : BRAROZO.SME.Invoice.cRemittance.Refresh()";
				this.AddMessage(ex);
			}
			// These flags are cleared even when the load failed or found no row. In that case the
			// returned ID is whatever it was before.
			IsNew = false;
			HasChanged = false;
			return nRemittanceID;
		}
		public virtual int Delete()
		{
			// Returns 0 when a handler set CancelDelete. Otherwise it returns the result of
			// DeleteRemittance.
			if (beforeDelete != null)
				beforeDelete ( this );
			if (!bCancelDelete)
				return QueryLibInvoice.DeleteRemittance(connectString, RemittanceID);
			else
				return 0;
		}

		/// <summary>
		/// Only saved records in pessimistic mode are checked. A fresh copy is loaded, and the save
		/// is refused when its stored LastChange is later than this instance's LastChange.
		/// </summary>
		private void CheckForNewer()
		{
			if (RemittanceID != 0 && Pessimistic)
			{
				// Errors while loading the fresh copy are queued on that copy, not on this
				// instance, and do not stop the save on their own.
				cRemittance rem = new cRemittance(ConnectionBroker);
				rem.RemittanceID = RemittanceID;
				rem.ConnectionBroker = ConnectionBroker;
				rem.Refresh();
				// For example, a stored stamp of 10:05 against this instance's 10:00 refuses the
				// save, while equal stamps pass.
				if (rem.LastChange.CompareTo(this.LastChange) > 0)
					throw new Exception("A newer version of this remittance exists in database");
			}
		}
        #region IEditableObject Members
        public bool IsNew
        {
            get
            {
                return boolIsNew;
            }
            set
            {
                boolIsNew = value;
            }
        }

        public bool IsEditing
        {
            get
            {
                return boolIsEditing;
            }
            set
            {
                boolIsEditing = value;
            }
        }

        public bool HasChanged
        {
            get
            {
                return hasChanged;
            }
            set
            {
                hasChanged = value;
            }
        }

        cRemittance oldItem;

        /// <summary>
        /// Nothing is restored here. The item is marked changed, so Update will save it.
        /// </summary>
        public virtual void EndEdit()
        {
            IsEditing = false;
            hasChanged = true;
        }

        public virtual void CancelEdit()
        {
            if (IsEditing == true)
            {
                // Only the values listed here are restored. AllocationRef, InvoiceRef,
                // InvoiceStatus, ReverseUC and Narrative keep their edited values, and HasChanged
                // stays true.
                this.BankAccount = oldItem.BankAccount;
                this.Supplier = oldItem.Supplier;
                this.Invoice = oldItem.Invoice;
                this.BaseValue = oldItem.BaseValue;
                this.BaseDiscount = oldItem.BaseDiscount;
                this.ConvRate = oldItem.ConvRate;
                this.CurrencyCode = oldItem.CurrencyCode;
                this.LedgerTransactionNumber = oldItem.LedgerTransactionNumber;
                this.PaidToDate = oldItem.PaidToDate;
                this.Reference = oldItem.Reference;
                this.TransDate = oldItem.TransDate;
                this.Outstanding = oldItem.Outstanding;
                this.Remaining = oldItem.Remaining;
                this.Type = oldItem.Type;
                this.RemittanceNumber = oldItem.RemittanceNumber;
                this.Printed = oldItem.Printed;
                this.VatCodeID = oldItem.VatCodeID;
                IsEditing = false;
                oldItem = null;
            }
        }

        public virtual void BeginEdit()
        {
            // A second BeginEdit during an edit keeps the first snapshot.
            if (IsEditing == false)
            {
                // MemberwiseClone makes a shallow copy, so the snapshot shares the same Supplier,
                // Invoice, BankAccount, CurrencyCode and Narrative objects. CancelEdit can undo
                // replacing them but not changes made inside them.
                oldItem = (cRemittance)this.MemberwiseClone();
                IsEditing = true;
                hasChanged = true;
            }
        }
        #endregion
		#endregion
	}

	#endregion

	#region Remittance Item collection Class

	/// <summary>
	/// A binding list of cRemittance items filled from QueryLibInvoice readers. Each Populate
	/// overload only picks the query and hands the reader on to PopulateDetails.
	/// </summary>
	public class cRemittanceList : cSMEBindingList
	{
		// Variables
		#region class variables

		private string connectString = "";
		private cRemittance currentInstance = null;
		#endregion

		// Properties
		#region Class properties 

		#endregion

		// Methods
		#region Collection Methods

		#region Constructors

		public cRemittanceList() : base (typeof(cRemittance))
		{
		}

		#endregion
		/// <summary>
		/// Populate collection of all remittance transactions
		/// </summary>
		/// <param name="connectBroker">Database connection string</param>
		public void Populate(string connectBroker)
		{
			// Nothing here clears the list first, so each call appends to the items already
			// present.
			OleDbDataReader reader  = QueryLibInvoice.SelectRemittances(connectBroker);
			if (reader != null)
				PopulateDetails(connectBroker, reader);
			if (reader != null && !reader.IsClosed)
				reader.Close();
		}
		/// <summary>
		/// Populate collection of remittances over a specific date range
		/// </summary>
		/// <param name="connectBroker">Database connection string</param>
		/// <param name="startTM">Start date and time</param>
		/// <param name="endTM">End date and time</param>
		public void Populate(string connectBroker,System.DateTime startTM,System.DateTime endTM)
		{
			OleDbDataReader reader  = QueryLibInvoice.SelectRemittances(connectBroker,startTM, endTM);
			if (reader != null)
				PopulateDetails(connectBroker, reader);
			if (reader != null && !reader.IsClosed)
				reader.Close();
		}
		/// <summary>
		/// Populate collection of remittances in a specific date range and subject to specific criteria.
		/// </summary>
		/// <param name="connectBroker">Database connection string</param>
		/// <param name="dtMinDate">Minimum date of remittance</param>
		/// <param name="dtMaxDate">Maximum date of remittance</param>
		/// <param name="bExcludePrinted">True if only non-printed remittances are to be shown.</param>
		/// <param name="startTM">Start date and time</param>
		/// <param name="endTM">End date and time</param>
		public void Populate(string connectBroker, DateTime dtMinDate, DateTime dtMaxDate, bool bExcludePrinted
			, DateTime startTM, DateTime endTM)
		{
			OleDbDataReader reader = QueryLibInvoice.SelectRemittances(connectBroker,dtMinDate, dtMaxDate, startTM,
				endTM);
			if (reader != null)
				PopulateDetails(connectBroker, reader);
			if (reader != null && !reader.IsClosed)
				reader.Close();

		}
		/// <summary>
		/// Populate collection of remittances in a specific period range and subject to specific criteria.
		/// </summary>
		/// <param name="connectBroker">Database connection string</param>
		/// <param name="nMinPeriod">Minimum period of remittance</param>
		/// <param name="nMaxPeriod">Maximum period of remittance</param>
		/// <param name="bExcludePrinted">True if only non-printed remittances are to be shown.</param>
		/// <param name="startTM">Start date and time</param>
		/// <param name="endTM">End date and time</param>
		public void Populate(string connectBroker, int nMinPeriod, int nMaxPeriod, bool bExcludePrinted
			, DateTime startTM, DateTime endTM)
		{
			OleDbDataReader reader = QueryLibInvoice.SelectRemittances(connectBroker,nMinPeriod, nMaxPeriod, startTM,
				endTM);
			if (reader != null)
				PopulateDetails(connectBroker, reader);
			if (reader != null && !reader.IsClosed)
				reader.Close();

		}
		/// <summary>
		/// Populate supplementary attributes of Remittance
		/// </summary>
		/// <param name="connectBroker">Database connection string</param>
		/// <param name="reader">OleDbDataReader object containing Remittance Details</param>
		private void PopulateDetails(string connectBroker, OleDbDataReader reader)
		{
			cRemittance rem;
			string sOutstanding;
			// al keeps only the items added by this call, so notes are loaded for those items
			// alone, after the main reader is closed.
			ArrayList al = new ArrayList();

			if (reader != null)
			{
				while (reader.Read())
				{
					// Reading Supplier, Invoice, CurrencyCode and BankAccount through their
					// properties creates each linked object, which then holds only its key.
					rem = new cRemittance(connectBroker);
					rem.RemittanceID = int.Parse(reader[Resource.RemittanceID].ToString());
					rem.Supplier.ContactID = int.Parse(reader[Resource.ContactID].ToString());
					rem.Invoice.InvoiceID = int.Parse(reader[Resource.InvoiceID].ToString());
					rem.TransDate = System.DateTime.Parse(reader[Resource.TransDate].ToString());
					rem.Reference = reader[Resource.Reference].ToString();
					rem.BaseValue = double.Parse(reader[Resource.BaseValue].ToString());
					rem.BaseDiscount = double.Parse(reader[Resource.DiscountValue].ToString());
					rem.CurrencyCode.CurrencyCode = reader[Resource.CurrCode].ToString();
					rem.ConvRate = double.Parse(reader[Resource.ConvRate].ToString());
					rem.BankAccount.NominalAccount.AccountID = int.Parse(reader[Resource.BankID].ToString());
					rem.LedgerTransactionNumber = int.Parse(reader[Resource.LedgTransNo].ToString());
					// Columns up to LedgTransNo must parse, or the load stops with an exception.
					// Type, Remaining, PaidToDate, RemittanceNumber, InvoiceRef and InvoiceStatus
					// fall back to 0 or an empty string when unreadable.
					try
					{
						rem.Type = int.Parse(reader[Resource.Type].ToString());
					}
					catch (Exception)
					{
						rem.Type = 0;
					}


					// A null Outstanding reads as an empty string and falls back to
					// TotalOutstanding, and then to 0. For example, a null Outstanding with a
					// TotalOutstanding of 120.5 gives 120.5. A non-empty value that won't parse
					// throws.
					sOutstanding = reader[Resource.Outstanding].ToString();
					if (sOutstanding.Length > 0)
						rem.Outstanding = double.Parse(sOutstanding);
					else
					{
						try
						{
							rem.Outstanding = double.Parse(reader[Resource.TotalOutstanding].ToString());
						}
						catch(Exception)
						{
							rem.Outstanding = 0;
						}
					}
					try
					{
						rem.Remaining = double.Parse(reader[Resource.Remaining].ToString());
					}
					catch (Exception)
					{
						rem.Remaining = 0;
					}
					try
					{
						rem.PaidToDate = double.Parse(reader[Resource.PaidToDate].ToString());
					}
					catch (Exception)
					{
						rem.PaidToDate = 0;
					}
					try
					{
						rem.RemittanceNumber = int.Parse(reader[Resource.RemittanceNo].ToString());
					}
					catch (Exception)
					{
						rem.RemittanceNumber = 0;
					}
					// A null LastChange leaves the item's starting value. A value that won't parse
					// is set to 1 January 1899.
					if (reader[Resource.LastChange] != DBNull.Value)
					{
						try
						{
							rem.LastChange = System.DateTime.Parse(reader[Resource.LastChange].ToString());
						}
						catch (System.FormatException)
						{
							rem.LastChange = new DateTime(1899, 1, 1);
						}
					
					}
					// Printed has no fallback, so a value that bool.Parse rejects ends the load
					// with an exception.
					rem.Printed = bool.Parse(reader[Resource.Printed].ToString());
					try
					{
						rem.InvoiceRef = reader[Resource.InvoiceRef].ToString();
					}
					catch (Exception)
					{
						rem.InvoiceRef = "";
					}
					try
					{
						rem.InvoiceStatus = int.Parse(reader[Resource.InvoiceStatus].ToString());
					}
					catch (Exception)
					{
						rem.InvoiceStatus = 0;
					}
				try
				{
					// A bad VatCodeID is only written to the console, and the item is still added.
					if (reader[Resource.VatCodeID] != DBNull.Value)
						rem.VatCodeID = int.Parse(reader[Resource.VatCodeID].ToString());
				}
				catch (Exception e)
				{
					Console.WriteLine(e.Message);
				}
					//Add this parent remittance object and all its child objects to the array
					al.Add(rem);
					Add(rem);
				}
			}
			// The main reader is closed before any narrative query runs. Each item then gets one
			// query of its own, so three rows read lead to three narrative queries.
			if (reader != null && !reader.IsClosed)
				reader.Close();
			for (int i = 0; i < al.Count; i++)
			{
				PopulateNarratives(connectBroker, ((cRemittance)al[i]).RemittanceID, (cRemittance)al[i]);
			}

		}

		/// <summary>
		/// Add narratives to a remittance item embedded in the main remittance collection class
		/// </summary>
		/// <param name="connectBroker">Database connection string</param>
		/// <param name="nRemittanceID">Remittance ID</param>
		/// <param name="item">Object of Type cRemittance to which 
		/// narratives should be added</param>
		private void PopulateNarratives(string connectBroker, int nRemittanceID, cRemittance item)
		{
			// Adds one note per row from the Body and Title columns to the item's Narrative. With
			// a null reader nothing is added.
			OleDbDataReader reader = QueryLibInvoice.SelectRemittanceNarratives(connectBroker, nRemittanceID);
			if (reader != null)
			{
				cNote n;
				while (reader.Read())
				{
					n = new cNote();
					n.Narrative = reader["Body"].ToString();
					n.Title = reader["Title"].ToString();
					item.Narrative.Add(n);
				}
				if (reader != null && !reader.IsClosed)
					reader.Close();
			}
		}
		
		/// <summary>
		/// Saves each item that has HasChanged set, using the non-transactional Save. An item with
		/// an empty ConnectionBroker first gets this list's connection string. Save queues errors
		/// instead of throwing, so a failed item stays marked and the loop carries on.
		/// </summary>
		public void Update()
		{
			for (int i = 0; i < Count; i ++)
			{

				if (((cRemittance)this[i]).HasChanged)
				{
					if (((cRemittance)this[i]).ConnectionBroker == "")
						((cRemittance)this[i]).ConnectionBroker = connectString;
					((cRemittance)this[i]).Save();
				}
			}
		}
		/// <summary>
		/// Returns the first item whose supplier code, base value and invoice ID all match, or null
		/// if none does. BaseValue must be exactly equal. Reading Supplier or Invoice creates an
		/// empty linked object on an item that had none.
		/// </summary>
		public cRemittance this[string supplierCode, int invoiceID, double baseValue]
		{
			get
			{
				for (int i = 0; i < Count; i ++)
				{
					if (((cRemittance)this[i]).Supplier.Code == supplierCode)
					{
						if (((cRemittance)this[i]).BaseValue == baseValue)
						{
							if (((cRemittance)this[i]).Invoice.InvoiceID == invoiceID)
							{
								return(cRemittance)this[i];
							}
						}
					}	

				}
				return null;

			}
		}
		#endregion

		#region Class properties

		public string ConnectionBroker
		{
			get{return connectString;}
			set{connectString = value;}
		}
		/// <summary>
		/// Held only for callers; nothing in this list reads it.
		/// </summary>
		public cRemittance Instance
		{
			set{currentInstance = value;}
			get{return currentInstance;}
		}
		#endregion


	}
	#endregion
}
	#endregion
