/*
 * Keeps the header of a ledger transaction (contact, dates, references, base totals, status,
 * currency and period), its line list and narrative notes, and the edit and concurrency state that
 * derived types share. Save and Refresh are virtual and return 0 here; Delete goes straight to
 * QueryLibInvoice. CheckForNewer compares LastChange with a freshly refreshed copy when
 * Pessimistic is set. TotalInvoice rebuilds the header totals from Lines. The IEditableObject
 * members take and restore a snapshot and set HasChanged, which cTransactionList.Update reads to
 * choose what to save.
 */
using System;
using System.Data.OleDb;

using BRAROZO.SME.Codes;
using BRAROZO.SME.Ledger;
using BRAROZO.SME.Functions;
using BRAROZO.SME.Contact;

namespace BRAROZO.SME.Invoice
{
	/// <summary>
	/// cTransaction holds the header of an invoice or other ledger transaction
	/// together with its lines.
	/// </summary>
	[TypedCollection(typeof(cTransaction))]
	public class cTransaction : IObject, System.ComponentModel.IEditableObject
	{
		public const string Invoice = "I";
		public const string CreditNote = "C";

		/// <summary>
		/// Zero means the header has no stored row yet, and CheckForNewer skips its check in that
		/// case. GetNarratives, SaveNarratives and PopulateLines all query with the value it holds.
		/// </summary>
		private int nInvoiceID = 0;
		private BRAROZO.SME.Contact.cContact contact = null;
		private DateTime dtTransDate = DateTime.Now;
		private string sUserRef = "";
		private string sRef = "";
		private double dInvoiceNet = 0;
		private double dInvoiceTotal = 0;
		private double dVATTotal = 0;
		private double dPaid = 0;
		/// <summary>
		/// Starts at 0, whereas a new cTransactionLine starts its rate at 1.
		/// </summary>
		private double dConvRate = 0;
		private int nStatus = 0;
		private int nType = 0;
		private int nSubType = 0;
		private int nTrans = 0;
		private bool bRecurring = false;
		private bool bOngoing = false;
		private cCurrencyCode currCode = null;
		private int nPeriodID = 0;
		private bool bMatched = false;
		private int nBatchNo = 0;
		private string sBatchRef = "";
		/// <summary>
		/// Public field that also backs the CashAccounting property, so callers can set it either
		/// way.
		/// </summary>
		public bool bCashAccounting = false;
		/// <summary>
		/// Created empty with each header. The Lines setter can replace the whole list, and
		/// TotalInvoice and PopulateLines work on whatever list is current.
		/// </summary>
		cTransactionLineList objLines = new cTransactionLineList();			
		/// <summary>
		/// Null after the parameterless constructor. The lazy Contact and CurrCode getters and
		/// every query use the value it holds at the moment of the call.
		/// </summary>
		private string connectString;

		/// <summary>
		/// Stored for derived persistence code; this class never opens, commits or disposes the
		/// connection or the transaction.
		/// </summary>
		private OleDbConnection oleConnection = null;
		private OleDbTransaction oleTransaction = null;

		private DateTime dtLastChange;		// pessimistic concurrency control - for use with recurring invoices etc.
		private bool bPessimist;			// pessimistic concurrency control - for use with recurring invoices etc.


		/// <summary>
		/// Each instance has its own queue. Message reads its newest entry, and the constructors
		/// hook MessageEnqueued to its NewException event.
		/// </summary>
		private ExceptionQueue exQueue = new ExceptionQueue();


		/// <summary>
		/// Delegates and events for invoice header
		/// </summary>
		public virtual event AfterSaveEventHandler AfterSave;
		public virtual event BeforeDeleteEventHandler BeforeDelete;

		private bool bCancelDelete;
		public bool CancelDelete
		{
			get{return bCancelDelete;}
			set{bCancelDelete = value;}
		}

		#region Constructors

		/// <summary>
		/// Leaves connectString null and does not hook MessageEnqueued, so queued exceptions are
		/// not echoed to the console. CheckForNewer builds its copy through this constructor via
		/// Activator.CreateInstance.
		/// </summary>
		public cTransaction() 
		{
		}

		public cTransaction(string connectBroker) 
		{
			connectString = connectBroker;
			MessageQueue.NewException += new ExceptionEnqueued(MessageEnqueued);
		}
		/// <summary>
		/// Also stores the caller's connection and transaction on the object for derived code to
		/// use.
		/// </summary>
		public cTransaction(string connectBroker, OleDbConnection oleConnection, OleDbTransaction oleTransaction) 
		{
			connectString = connectBroker;
			OleConnection=oleConnection;
			OleTransaction=oleTransaction;
			MessageQueue.NewException += new ExceptionEnqueued(MessageEnqueued);
		}

        /// <summary>
        /// Takes ConnectionBroker from the connection's ConnectionString instead of from a separate
        /// argument.
        /// </summary>
        public cTransaction(OleDbConnection oleConnection, OleDbTransaction oleTransaction)
        {
            connectString = oleConnection.ConnectionString;
            OleConnection = oleConnection;
            OleTransaction = oleTransaction;
            MessageQueue.NewException += new ExceptionEnqueued(MessageEnqueued);
        }

		/// <summary>
		/// The caller's handler is subscribed after the console echo, so both run for each queued
		/// exception, in that order.
		/// </summary>
		public cTransaction(string connectBroker, ExceptionEnqueued target) 
		{
			connectString = connectBroker;
			MessageQueue.NewException += new ExceptionEnqueued(MessageEnqueued);
			MessageQueue.NewException += target;
		}

        /// <summary>
        /// Unlike the three-argument constructor, the connection here only supplies its
        /// ConnectionString; OleConnection and OleTransaction stay null.
        /// </summary>
        public cTransaction(OleDbConnection connectBroker, ExceptionEnqueued target)
        {
            connectString = connectBroker.ConnectionString;
            MessageQueue.NewException += new ExceptionEnqueued(MessageEnqueued);
            MessageQueue.NewException += target;
        }

		#endregion

		#region Exception handling

		/// <summary>
		/// Returns an empty string when nothing is queued. Otherwise it returns the message of the
		/// last exception added; earlier ones can be reached only through MessageQueue.
		/// </summary>
		public string Message 
		{
			get 
			{
				if (exQueue.Length > 0) 
					return exQueue[exQueue.Length-1].Message;
				else 
					return "";
			}
		}
		public ExceptionQueue MessageQueue
		{
			get{ return exQueue; }
		}

		void MessageEnqueued(Exception ex) 
		{
			System.Console.WriteLine(ex.Message);
		}

		public void AddMessage(Exception ex)
		{
			exQueue.Add(ex);
		}

		#endregion

		#region Transaction properties

		public virtual cTransactionLineList Lines
		{
			get { return objLines; }
			set{objLines = value;}
		}

		[TypedCollection(typeof(cTransaction))]
		public int InvoiceID
		{
			get { return nInvoiceID; }
			set{nInvoiceID = value;}
		}

		/// <summary>
		/// Created on first read with the connection string current at that moment. Changing
		/// ConnectionBroker afterwards does not affect a contact that already exists. CurrCode
		/// below works the same way.
		/// </summary>
		[TypedCollection(typeof(cTransaction)), DisplayPropertyCollection(true)]
		public virtual cContact Contact 
		{
			get
			{
				if (contact == null)
					contact = new cContact(connectString);
				return contact;
			}
			set{contact = value;}
		}

		[TypedCollection(typeof(cTransaction)), DisplayPropertyCollection(true)]
		public DateTime TransDate
		{
			get { return dtTransDate; }
			set{dtTransDate = value;}
		}

		[TypedCollection(typeof(cTransaction)), DisplayPropertyCollection(true)]
		public string UserRef
		{
			get { return sUserRef; }
			set{sUserRef = value;}
		}

		[TypedCollection(typeof(cTransaction)), DisplayPropertyCollection(true)]
		public string Reference
		{
			get { return sRef; }
			set{sRef = value;}
		}

		[TypedCollection(typeof(cTransaction)), DisplayPropertyCollection(true)]
		public double BaseInvoiceNet
		{
			get { return dInvoiceNet; }
			set{dInvoiceNet = value;}
		}

		[TypedCollection(typeof(cTransaction)), DisplayPropertyCollection(true)]
		public double BaseInvoiceTotal
		{
			get { return dInvoiceTotal; }
			set{dInvoiceTotal = value;}
		}

		[TypedCollection(typeof(cTransaction)), DisplayPropertyCollection(true)]
		public double BaseVatTotal
		{
			get { return dVATTotal; }
			set{dVATTotal = value;}
		}

		[TypedCollection(typeof(cTransaction)), DisplayPropertyCollection(true)]
		public double BasePaid
		{
			get { return dPaid; }
			set{dPaid = value;}
		}

		[TypedCollection(typeof(cTransaction)), DisplayPropertyCollection(true)]
		public double ConvRate
		{
			get { return dConvRate; }
			set{dConvRate = value;}
		}

		[TypedCollection(typeof(cTransaction)), DisplayPropertyCollection(true)]
		public int Status
		{
			get { return nStatus; }
			set{nStatus = value;}
		}

		[TypedCollection(typeof(cTransaction)), DisplayPropertyCollection(true)]
		public int Type
		{
			get { return nType; }
			set{nType = value;}
		}

		[TypedCollection(typeof(cTransaction)), DisplayPropertyCollection(true)]
		public int SubType
		{
			get { return nSubType; }
			set{nSubType = value;}
		}

		[TypedCollection(typeof(cTransaction)), DisplayPropertyCollection(true)]
		public int TransactionNumber
		{
			get { return nTrans; }
			set{nTrans = value;}
		}

		[TypedCollection(typeof(cTransaction)), DisplayPropertyCollection(true)]
		public bool Recurring
		{
			get { return bRecurring; }
			set{bRecurring = value;}
		}

		[TypedCollection(typeof(cTransaction)), DisplayPropertyCollection(true)]
		public bool Ongoing
		{
			get { return bOngoing; }
			set{bOngoing = value;}
		}

		[TypedCollection(typeof(cTransaction)), DisplayPropertyCollection(true)]
		public cCurrencyCode CurrCode
		{
			get 
			{
				if (currCode == null)
					currCode = new cCurrencyCode(connectString);
				return currCode;
			}
			set{currCode = value;}
		}

		[TypedCollection(typeof(cTransaction)), DisplayPropertyCollection(true)]
		public int PeriodID
		{
			get { return nPeriodID; }
			set{nPeriodID = value;}
		}

		[TypedCollection(typeof(cTransaction)), DisplayPropertyCollection(true)]
		public bool Matched
		{
			get { return bMatched; }
			set{bMatched = value;}
		}

		public bool CashAccounting
		{
			get { return bCashAccounting; }
			set{bCashAccounting = value;}
		}
		
		[TypedCollection(typeof(cSalesInvoice)), DisplayPropertyCollection(true)]
		public string BatchRef 
		{
			get{return sBatchRef;}
			set{sBatchRef = value;}
		}

		#endregion

		#region Connections etc.

		public string ConnectionBroker
		{
			get{return connectString;}
			set{connectString = value;}
		}

		public OleDbConnection OleConnection 
		{
			get{return oleConnection;}
			set{oleConnection = value;}
		}		

		public OleDbTransaction OleTransaction 
		{
			get{return oleTransaction;}
			set{oleTransaction = value;}
		}	

		public DateTime LastChange
		{
			get {return dtLastChange;}
			set {dtLastChange=value;}
		}

		public bool Pessimistic
		{
			get {return bPessimist;}
			set {bPessimist=value;}
		}

		#endregion

		#region Virtual methods

		/// <summary>
		/// Returns 0 without touching storage. cTransactionList.Update calls this for each changed
		/// item, so any real persistence comes from an override.
		/// </summary>
		public virtual int Save() 
		{
			return 0;
		}

		public virtual int Refresh() 
		{
			return 0;
		}

		/// <summary>
		/// Only records the connection and transaction on the object, then returns 0.
		/// </summary>
		public virtual int Refresh(OleDbConnection oleConnection, OleDbTransaction oleTransaction)
		{
			OleConnection = oleConnection;
			OleTransaction = oleTransaction;

			return 0;
		}

		/// <summary>
		/// Deletes by InvoiceID through the stored connection string and returns whatever
		/// DeleteInvoice returns.
		/// </summary>
		public virtual int Delete()
		{
			return QueryLibInvoice.DeleteInvoice(connectString, InvoiceID);
		}

		#endregion

		#region Transaction logic

		/// <summary>
		/// Skipped for an unsaved header (InvoiceID 0) or when Pessimistic is false. Otherwise a
		/// fresh instance of the same type is refreshed, and it throws when that instance's
		/// LastChange is later than this object's LastChange.
		/// </summary>
		protected void CheckForNewer()
		{
			if (InvoiceID != 0 && Pessimistic) 
			{
				// Needs a public parameterless constructor on the runtime type. The copy gets only
				// InvoiceID and ConnectionBroker, so the comparison relies on its Refresh loading
				// LastChange.
				cTransaction dirty = (cTransaction)Activator.CreateInstance(GetType());
				dirty.InvoiceID = this.InvoiceID;
				dirty.ConnectionBroker = ConnectionBroker;
				dirty.Refresh();
				// CompareTo is positive only when the stored time is strictly later, so equal
				// timestamps pass.
				if (dirty.LastChange.CompareTo(this.LastChange)>0)
					throw new Exception("A newer version of this invoice exists in database");
			}
		}
		
		/// <summary>
		/// Resets the three totals and then sums every line. Example: lines of net 100 and 50, VAT
		/// 20 and 10, gross 120 and 60 give 150, 30 and 180. An empty list leaves all three at 0,
		/// and BasePaid is not touched.
		/// </summary>
		public virtual void TotalInvoice()
		{
			BaseInvoiceNet = 0;
			BaseVatTotal = 0;
			BaseInvoiceTotal = 0;
			
			for(int i=0; i<Lines.Count; i++)
			{
				BaseInvoiceNet += ((cTransactionLine)Lines[i]).BaseNet;
				BaseVatTotal += ((cTransactionLine)Lines[i]).BaseVat;
				BaseInvoiceTotal += ((cTransactionLine)Lines[i]).BaseGross;
			}
		}
		
		public virtual void HoldInvoice()
		{
			Functions.Functions invFunc = new Functions.Functions();

			// Toggles by steps of 2. When isInvoiceHeld reports the status as held, 2 is
			// subtracted; otherwise 2 is added, so for example 1 becomes 3.
			if (Functions.Functions.isInvoiceHeld(Status))	// if on hold
				Status-=2;
			else
				Status+=2;
		}
		#endregion

		#region IEditable
		private bool boolIsNew=true;
		/// <summary>
		/// Starts true, and nothing in this class sets it false; derived code decides when the
		/// header counts as stored.
		/// </summary>
		public bool IsNew 
		{
			get{return boolIsNew;}
			set{boolIsNew=value;}
		}
		private bool boolIsEditing=false;
		public bool IsEditing 
		{
			get{return boolIsEditing;}
			set{boolIsEditing=value;}
		}
		private bool hasChanged=false;
		/// <summary>
		/// Set by BeginEdit and EndEdit and never cleared here. cTransactionList.Update saves only
		/// items where it is true.
		/// </summary>
		public bool HasChanged
		{
			get{return hasChanged;}
			set{hasChanged = value;}
		}
		/// <summary>
		/// Commits simply by leaving edit mode. The snapshot stays referenced until the next
		/// BeginEdit replaces it.
		/// </summary>
		public virtual void EndEdit()
		{
			IsEditing = false;
			hasChanged = true;
		}
		private cTransaction oldItem = null;
		/// <summary>
		/// Does nothing outside edit mode. Only the fields listed below are copied back: InvoiceID,
		/// PeriodID, BasePaid, Matched and BatchRef keep their edited values, and HasChanged stays
		/// true.
		/// </summary>
		public virtual void CancelEdit()
			// Reverses the changes made to an object 
		{
			if (IsEditing)
			{
				// Assigned to the field directly. Reading oldItem.Contact can itself create a
				// cContact in the snapshot when it had none, and the same holds for CurrCode.
				contact = oldItem.Contact;
				ConvRate = oldItem.ConvRate;
				CurrCode = oldItem.CurrCode;
				// MemberwiseClone is shallow, so this restores the list reference only; changes
				// made inside that same list object are not undone.
				Lines = oldItem.Lines;
				Ongoing = oldItem.Ongoing;
				BaseInvoiceNet = oldItem.BaseInvoiceNet;
				BaseInvoiceTotal = oldItem.BaseInvoiceTotal;
				BaseVatTotal = oldItem.BaseVatTotal;
				Recurring = oldItem.Recurring;
				Reference = oldItem.Reference;
				Status = oldItem.Status;
				SubType = oldItem.SubType;
				TransactionNumber = oldItem.TransactionNumber;
				TransDate = oldItem.TransDate;
				Type = oldItem.Type;
				UserRef = oldItem.UserRef;

				IsEditing = false;
				oldItem = null;
			}

		}
		public virtual void BeginEdit()
		{
			if (!IsEditing)
			{
				// Takes a snapshot only on the first call, so nested BeginEdit calls keep the
				// earliest state. Referenced objects such as Lines and Contact are shared with the
				// snapshot, not copied.
				oldItem = (cTransaction)this.MemberwiseClone();
				IsEditing = true;
				hasChanged = true;
			}
		}
		#endregion

		#region Narrative
		cNarrative thisNarrative = new cNarrative();
		public virtual cNarrative Narrative
		{
			get{return thisNarrative;}
			set{thisNarrative=value;}
		}

		/// <summary>
		/// Replaces the in-memory notes with the stored ones for nInvoiceID. A null reader leaves
		/// the collection empty.
		/// </summary>
		public void GetNarratives()
		{

			cNote myNote = new cNote();
			System.Data.OleDb.OleDbDataReader dbReader =
				QueryLibInvoice.SelectNarratives(ConnectionBroker, nInvoiceID);

			thisNarrative.Clear();

			if(dbReader != null)
				while (dbReader.Read())
				{
					myNote.Title = dbReader[cNarrative.Title].ToString();
					myNote.Narrative = dbReader[cNarrative.Narrative].ToString();

					thisNarrative.Add(myNote);
					// A fresh note is made after each Add so that every row keeps its own object
					// rather than all entries pointing at one note.
					myNote = new cNote();
				}
			if (dbReader != null && !dbReader.IsClosed) dbReader.Close();
		}

		public void AddNarrative(string title, string body)
		{
			cNote myNote = new cNote();
			myNote.Title = title;
			myNote.Narrative = body;
			thisNarrative.Add(myNote);
		}

		/// <summary>
		/// Writes only notes whose IsNew is true, against the current nInvoiceID, so call it after
		/// the header has its stored ID.
		/// </summary>
		public void SaveNarratives()
		{
			int count = 0;
			for (int i = 0;i < thisNarrative.Count;i++)
				if (((cNote)thisNarrative[i]).IsNew)
					count = QueryLibInvoice.SaveNote(ConnectionBroker, nInvoiceID, ((cNote)thisNarrative[i]).Title, ((cNote)thisNarrative[i]).Narrative, QueryLibInvoice.NarrativeType.NarrativeInvoice);
		}

		/// <summary>
		/// Fills the existing line list for this InvoiceID, passing ledgerVat on to the list's
		/// loader.
		/// </summary>
		public void PopulateLines(VatLedger ledgerVat)
		{
			objLines.Populate(ConnectionBroker, InvoiceID, ledgerVat);
		}
		#endregion

	}
}
