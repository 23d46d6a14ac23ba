/*
 * Represents one ledger entry. It holds the entry's fields, writes them through
 * QueryLibLedger.SaveLedgerEntry (on its own connection string or inside a caller's connection and
 * transaction) and reloads them by ID with Refresh. Save() and Refresh() do not throw their
 * failures but add them to the item's ExceptionQueue, where Message returns the newest one; the
 * transactional Save rethrows after queuing. BeginEdit, EndEdit and CancelEdit keep a shallow
 * snapshot and the HasChanged flag that list Update methods use to choose what to save. Account,
 * currency and VAT code objects are created on first access, using the connection string set at
 * that moment.
 */
using System;
using System.ComponentModel;
using System.Data.OleDb;
using BRAROZO.SME.Codes;
using LocalResources = BRAROZO.SME.Ledger.Resource;

namespace BRAROZO.SME.Ledger
{
	[TypedCollection(typeof(cLedgerItem))]
	public class cLedgerItem : IObject, IEditableObject
	{
		
		#region Declarations
		/// <summary>
		/// Neither Save passes this value and Refresh does not read it; only a list loader sets it.
		/// </summary>
		private VATType			eVATType;
		/// <summary>
		/// Receives every failure caught by Save, Refresh and getNarratives; handlers are attached
		/// only by the constructor that takes a target.
		/// </summary>
		private ExceptionQueue	exQueue					= new ExceptionQueue();
		private String			connectString			= "";
		private bool			bPessimist				= false;
		/// <summary>
		/// Set to the current time on construction and by each Save; Refresh does not load it from
		/// the database.
		/// </summary>
		private DateTime		dtLastChange			= DateTime.Now;
		private bool			cancelDelete			= false;
		private int				nLedgerID				= 0;
		/// <summary>
		/// Null until NominalAccount is first read. Save uses the field directly, so an item whose
		/// account was never touched is saved with nominal ID 0.
		/// </summary>
		private cNominalAccount	nominalAccount			= null;
		private DateTime		dtTransDate				= DateTime.Now;
		private String			sLedgerRef				= "";
		private String			sBatchRef				= "";
		private double			dBaseAmount				= 0;
		private double			dConvRate				= 1;
		/// <summary>
		/// Same lazy pattern as the account: if the property is never read, Save sends an empty
		/// currency code.
		/// </summary>
		private cCurrencyCode	currCode				= null;
		private int				nTransNo				= 0;
		private int				nTransType				= 0;
		private String			sUserRef				= "";
		/// <summary>
		/// Has no property; Save sends it, Refresh fills it and CancelEdit restores it.
		/// </summary>
		private double			dAmount					= 0;
		private int				nPeriod					= 0;
		private int				nPeriodID				= 0;
		private bool			bTransAP				= false;
		private cNarrative		narrative				= new cNarrative();
		private bool			bUseDraftTable			= false;
		private int				nCountTrans				= 0;
		private DateTime		_created				= DateTime.Now;
		private int             nVatCodeID              = 0;
        /// <summary>
        /// Built lazily by VATCode. Save sends only nVatCodeID, so assigning a different VATCode
        /// object changes what is stored only if VatCodeID is also set.
        /// </summary>
        private cVATCode        VatCode                 = null;

		private bool	boolIsNew	= true;
		private bool	boolIsEditing	= false;
		private bool	hasChanged	=	false;
		/// <summary>
		/// Snapshot taken by BeginEdit and cleared by CancelEdit; null before the first edit.
		/// </summary>
		cLedgerItem oldItem = null;
		#endregion

		#region Events

		public event AfterSaveEventHandler AfterSave;
		public event BeforeDeleteEventHandler BeforeDelete;
		#endregion

		public cLedgerItem(){
			IsNew	= true;

		}
		
		/// <summary>
		/// The string given here is used by Save(), Refresh() and the child objects created lazily.
		/// </summary>
		public cLedgerItem(String connectBroker){
			connectString = connectBroker;
			IsNew	= true;
		}

		public cLedgerItem(String connectBroker, ExceptionEnqueued target){
			connectString = connectBroker;
			// Both handlers are attached to NewException; the console writer is added first, so it
			// comes first in the invocation list.
			exQueue.NewException += new ExceptionEnqueued(MessageEnqueued);
			exQueue.NewException += target;
			IsNew	= true;
		}

		public String Message{
			get{
				// Gives the message of the most recently queued exception, or "" when nothing has
				// been queued.
				if(exQueue.Length>0)
					return exQueue[exQueue.Length-1].Message;
				else return "";
			}
		}

		public ExceptionQueue MessageQueue 
		{
			get {return exQueue;}
		}

		private void MessageEnqueued(Exception ex){
			Console.WriteLine(ex.Message);
		}

		public void AddMessage(Exception ex){
			exQueue.Add(ex);
		}

		#region Properties
		public bool CancelDelete{
			get {return cancelDelete;}
			set {cancelDelete = value;}
		}

		public bool UseDraftTable{
			get { return bUseDraftTable;}
			set { bUseDraftTable = value;}
		}

		public String ConnectionBroker{
			get {return connectString;}
			set {connectString = value;}
		}

		public bool Pessimistic{
			get {return bPessimist;}
			set {bPessimist = value;}
		}

		public DateTime LastChange{
			get {return dtLastChange;}
			set {dtLastChange = value;}
		}
		
		public int LedgerID{
			get {return nLedgerID;}
			set {nLedgerID = value;}
		}

		public DateTime Created{
			get {return _created;}
			set {_created = value;}
		}

        public int VatCodeID
        {
            get { return nVatCodeID; }
            set { nVatCodeID = value; }
        }

        [TypedCollection(typeof(cJournalItem)), DisplayPropertyCollection(true)]
        public cVATCode VATCode
        {
            // Created with the ConnectionBroker current at first read; changing ConnectionBroker
            // later does not rebuild it. NominalAccount and CurrencyCode below behave the same
            // way.
            get { if (VatCode == null) VatCode = new cVATCode(ConnectionBroker); return VatCode; }
            set { VatCode = value; }
        }

		[TypedCollection(typeof(cLedgerItem)), DisplayPropertyCollection(true)]
		public cNominalAccount NominalAccount{
			get { if(nominalAccount==null) nominalAccount = new cNominalAccount(connectString); return nominalAccount;}
			set {nominalAccount = value;}
		}

		[TypedCollection(typeof(cLedgerItem)), DisplayPropertyCollection(true)]
		public DateTime TransDate{
			get {return dtTransDate;}
			set {dtTransDate = value;}
		}

		[TypedCollection(typeof(cLedgerItem)), DisplayPropertyCollection(true)]
		public String LedgerRef{
			get {return sLedgerRef;}
			set {sLedgerRef = value;}
		}

		[TypedCollection(typeof(cLedgerItem)), DisplayPropertyCollection(true)]
		public String BatchRef{
			get {return sBatchRef;}
			set {sBatchRef = value;}
		}

		[TypedCollection(typeof(cLedgerItem)), DisplayPropertyCollection(true)]
		public int PeriodID{
			get {return nPeriodID;}
			set {nPeriodID = value;}
		}

		[TypedCollection(typeof(cLedgerItem)), DisplayPropertyCollection(true)]
		public double BaseAmount{
			get {return dBaseAmount;}
			set {dBaseAmount = value;}
		}

		[TypedCollection(typeof(cLedgerItem)), DisplayPropertyCollection(true)]
		public double ConversionRate{
			get {return dConvRate;}
			set {dConvRate = value;}
		}

		[TypedCollection(typeof(cLedgerItem)), DisplayPropertyCollection(true)]
		public cCurrencyCode CurrencyCode{
			get {	if(currCode == null) currCode = new cCurrencyCode(connectString);
					return currCode;
				}
			set {currCode = value;}
		}

		[TypedCollection(typeof(cLedgerItem)), DisplayPropertyCollection(true)]
		public VATType VatType{
			get {return eVATType;}
			set {eVATType = value;}
		}

		[TypedCollection(typeof(cLedgerItem)), DisplayPropertyCollection(true)]
		public int TransactionNumber{
			get {return nTransNo;}
			set {nTransNo = value;}
		}

		[TypedCollection(typeof(cLedgerItem)), DisplayPropertyCollection(true)]
		public int TransactionType{
			get {return nTransType;}
			set {nTransType = value;}
		}

		[TypedCollection(typeof(cLedgerItem)), DisplayPropertyCollection(true)]
		public String UserReference{
			get {return sUserRef;}
			set {sUserRef = value;}
		}

		[TypedCollection(typeof(cLedgerItem)), DisplayPropertyCollection(true)]
		public int Period{
			get {return nPeriod;}
			set {nPeriod = value;}
		}

		[TypedCollection(typeof(cLedgerItem)), DisplayPropertyCollection(true)]
		public bool TransAP{
			get {return bTransAP;}
			set {bTransAP = value;}
		}

		[TypedCollection(typeof(cLedgerItem))]
		public cNarrative Narrative{
			get {	if(narrative == null) narrative = new cNarrative();
				return narrative;
				}
			set {narrative = value;}
		}

		[TypedCollection(typeof(cLedgerItem)), DisplayPropertyCollection(true)]
		public int CountTrans{
			get {return nCountTrans;}
			set {nCountTrans = value;}
		}
		#endregion

		#region Methods
		/// <summary>
		///	This method saves a new or existing ledger entry to the database
		///</summary>
		public virtual int Save(){
			int nNomID			= 0;
			String currCode		= "";
			bool bNew			= false;

			try ///Checking for newer version of the ledger entry
			{
				// Throws only when LedgerID is non-zero and Pessimistic is set; the throw lands in
				// the catch below, so the entry is not written.
				CheckForNewer();
				this.LastChange = DateTime.Now;
				if(nominalAccount != null) nNomID = nominalAccount.AccountID;

				if(this.currCode!=null) currCode = this.currCode.CurrencyCode;
				// LedgerID 0 marks a new entry. The flag must be taken here because the next
				// statement replaces LedgerID with the returned ID, and the flag later decides
				// whether the first note is written.
				if(this.LedgerID == 0) bNew = true;
				// The value returned by SaveLedgerEntry becomes LedgerID, and the narrative step
				// below runs only when it is above 0.
				this.LedgerID = QueryLibLedger.SaveLedgerEntry(	this.connectString,
																this.nLedgerID, 
																nNomID, 
																this.dtTransDate, 
																this.sLedgerRef, 
																this.sBatchRef, 
																this.dBaseAmount, 
																this.dConvRate, 
																currCode, 
																this.nTransNo, 
																this.nTransType, 
																this.sUserRef, 
																this.dAmount, 
																this.nPeriod, 
																this.bTransAP,
																this.nPeriodID,
																this.bUseDraftTable,
                                                                this.nVatCodeID);
			
				///Save narrative
				if(this.LedgerID > 0){
					if(bNew){
						cNote note = new cNote();
						note = new cNote();
						if(this.Narrative.Count >0)
						{
							// A new entry writes only its first note; further notes, and notes on
							// existing entries, need SaveNarratives.
							note = (cNote)this.Narrative[0];
							QueryLibLedger.SaveNote(ConnectionBroker, this.LedgerID, note.Title, note.Narrative);
						}
					}
				}
			}
			catch(Exception ex)
			{
				// Source is overwritten with a timestamp and method label before queuing. The
				// method returns 0, AfterSave is not raised, and HasChanged and IsNew keep their
				// values. If only the note write failed, LedgerID already holds the new ID.
				ex.Source = DateTime.Now.ToShortDateString() + " " + DateTime.Now.ToShortTimeString() + " : BRAROZO.SME.Invoice.cLedgerItem.Save()";
				AddMessage(ex);
				return 0;
			}

			// Runs only after a write without exceptions and before the flags are cleared, so
			// handlers still see HasChanged and IsNew as they were before the save.
			if(AfterSave!=null){AfterSave(this);}

			this.hasChanged = false;
			this.IsNew		= false;

			return this.LedgerID;
		}

			/// <summary>
			///	This method saves a new or existing ledger entry to the database
			///</summary>
		public virtual int Save(OleDbConnection oleConnection, OleDbTransaction oleTransaction){
			int nNomID			= 0;
			String currCode		= "";
			bool bNew			= false;

			try ///Checking for newer version of the ledger entry
			{
				// Same steps as Save(), but every query goes through the caller's connection and
				// transaction.
				CheckForNewer();
				this.LastChange = DateTime.Now;
				if(nominalAccount != null) nNomID = nominalAccount.AccountID;

				if(this.currCode!=null) currCode = this.currCode.CurrencyCode;
				if(this.LedgerID == 0) bNew = true;
				this.LedgerID = QueryLibLedger.SaveLedgerEntry(	oleConnection,
					oleTransaction, 
					this.nLedgerID, 
					nNomID, 
					this.dtTransDate, 
					this.sLedgerRef, 
					this.sBatchRef, 
					this.dBaseAmount, 
					this.dConvRate, 
					currCode, 
					this.nTransNo, 
					this.nTransType, 
					this.sUserRef, 
					this.dAmount, 
					this.nPeriod, 
					this.bTransAP,
                    this.nPeriodID,
                    this.bUseDraftTable,
                    this.nVatCodeID);
			
				///Save narrative
				if(this.LedgerID > 0){
					if(bNew){
						cNote note = new cNote();
						note = new cNote();
						if(this.Narrative.Count >0)
						{
							note = (cNote)this.Narrative[0];
							QueryLibLedger.SaveNote(oleConnection, oleTransaction, this.LedgerID, note.Title, note.Narrative);
						}
					}
				}
			}
			catch(Exception ex)
			{
				ex.Source = DateTime.Now.ToShortDateString() + " " + DateTime.Now.ToShortTimeString() + " : BRAROZO.SME.Invoice.cLedgerItem.Save()";
				AddMessage(ex);
				// Unlike Save(), the exception is queued and then rethrown, so a caller grouping
				// several saves in one transaction receives it; LedgerID may already hold a new ID
				// at that point.
				throw ex;
			}

			if(AfterSave!=null){AfterSave(this);}

			this.hasChanged = false;
			this.IsNew		= false;

			return this.LedgerID;
		}
		/// <summary>
		///	This method retreives the latest data for the ledger entry. The Ledger ID
		///	must be known.
		///</summary>
		public virtual int Refresh(){
			OleDbDataReader objReader = null;

			try 
			{
				// Looks the row up by the current nLedgerID, so LedgerID must be set first; if no
				// row matches, no field changes.
				objReader = QueryLibLedger.SelectLedgerItem(connectString, nLedgerID);
				if(objReader != null){
					if(objReader.Read()){
						// Columns are parsed strictly, with no empty checks. A DBNull column
						// throws, and the fields assigned before it keep their new values.
						nLedgerID				= int.Parse(objReader[LocalResources.LedgerID].ToString());
						NominalAccount.AccountID= int.Parse(objReader[LocalResources.NominalID].ToString());
						dtTransDate				= DateTime.Parse(objReader[LocalResources.TransDate].ToString());
						sLedgerRef				= objReader[LocalResources.LedgerRef].ToString();
						sBatchRef				= objReader[LocalResources.BatchRef].ToString();
						dBaseAmount				= double.Parse(objReader[LocalResources.BaseAmount].ToString());
						CurrencyCode.CurrencyCode	= objReader[LocalResources.CurrCode].ToString();
						dConvRate 				= double.Parse(objReader[LocalResources.ConvRate].ToString());
						nTransNo 				= int.Parse(objReader[LocalResources.TransNo].ToString());
						nTransType				= int.Parse(objReader[LocalResources.TransType].ToString());
						sUserRef				= objReader[LocalResources.UserRef].ToString();
						dAmount					= double.Parse(objReader[LocalResources.Amount].ToString());
						nPeriod					= int.Parse(objReader[LocalResources.Period].ToString());
						nPeriodID				= int.Parse(objReader[LocalResources.PeriodID].ToString());
						bTransAP				= bool.Parse(objReader[LocalResources.TransAP].ToString());
						nCountTrans				= int.Parse(objReader[LocalResources.CountTrans].ToString());
						// A Created value that fails to parse falls back to the transaction date
						// just read; DBNull keeps the current value.
						try{
							if(objReader[LocalResources.Created] != System.DBNull.Value)
							_created				= DateTime.Parse(objReader[LocalResources.Created].ToString());
						}
						catch(Exception){ _created = this.dtTransDate;}
						if(objReader[LocalResources.VatCodeID] != System.DBNull.Value)
							nVatCodeID			= int.Parse(objReader[LocalResources.VatCodeID].ToString());
					}
					if(objReader!=null && !objReader.IsClosed){objReader.Close();}
				}
			}
			catch(Exception ex)
			{
				ex.Source = DateTime.Now.ToShortDateString() + " " + DateTime.Now.ToShortTimeString() + " : BRAROZO.SME.Invoice.cLedgerItem.Refresh()";
				AddMessage(ex);
				if(objReader!=null && !objReader.IsClosed){objReader.Close();}
			}
			// These run after success and after a caught failure alike, so a failed Refresh still
			// marks the item as not new and unchanged.
			this.IsNew = false;
			this.hasChanged = false;
			return this.nLedgerID;	
		}

		/// <summary>
		///	This method deletes a ledger entry.
		///</summary>
		public virtual int Delete(){
			// Always throws, whatever the item's state.
			throw new Exception("You cannot delete a ledger item in this way!");
		}

		///<summary>
		///	This method checks the last date/time that this entry was edited and compares it
		///	to the value in the database.  If a newer entry exists and pessimestic concurrency
		///	property is true then an exception is thrown.
		///</summary>
		private void CheckForNewer(){
			// Only existing entries with Pessimistic set are checked; a throw here reaches the
			// catch in Save, so nothing is written.
			if(this.LedgerID != 0 && this.Pessimistic){
				// A separate item is loaded so this item's own fields are not overwritten;
				// failures in its Refresh are queued on that copy, not on this item.
				cLedgerItem ledgerItem = new cLedgerItem(this.ConnectionBroker);
				ledgerItem.LedgerID = this.LedgerID;
				ledgerItem.ConnectionBroker = this.ConnectionBroker;
				ledgerItem.Refresh();
				// The copy's LastChange is compared with the current time, and the exception is
				// thrown only when that time lies after now.
				if(ledgerItem.LastChange.CompareTo(DateTime.Now)>0)
					throw new Exception("A newer version of this ledger entry exists in database");
			}
		}
		#endregion

		#region	New Methods

		#region Properties
		public bool IsNew{
			get {return boolIsNew;}
			set {boolIsNew = value;}
		}

		public bool IsEditing{
			get {return boolIsEditing;}
			set {boolIsEditing = value;}
		}

		public bool HasChanged{
			get { return hasChanged;}
			set { hasChanged = value;}
		}
		#endregion

		#region IEditableObject
		public virtual void EndEdit()
		{
			// Marks the item changed even if BeginEdit was never called, so a list Update will
			// save it.
			IsEditing = false;
			hasChanged = true;
		}

		public virtual void CancelEdit()
		{
			// Only the fields listed here are restored. The VAT fields and narrative keep their
			// edited values.
			if(IsEditing)
			{
				// The snapshot came from MemberwiseClone, so object fields such as NominalAccount
				// and CurrencyCode share the same instances. Replacing the object is undone, but a
				// change made through it stays: if NominalAccount.AccountID went from 5 to 7, it
				// stays 7.
				this.BaseAmount = oldItem.BaseAmount;
				this.BatchRef = oldItem.BatchRef;
				this.CurrencyCode = oldItem.CurrencyCode;
				this.LedgerRef = oldItem.LedgerRef;
				this.NominalAccount = oldItem.NominalAccount;
				this.Period = oldItem.Period;
				this.TransAP = oldItem.TransAP;
				this.TransactionNumber = oldItem.TransactionNumber;
				this.TransactionType = oldItem.TransactionType;
				this.TransDate = oldItem.TransDate;
				this.UserReference = oldItem.UserReference;
				this.dAmount = oldItem.dAmount;
				this.ConversionRate = oldItem.ConversionRate;
				this.PeriodID = oldItem.PeriodID;
				// Brings back the flag from before BeginEdit, which had set it to true.
				this.hasChanged = oldItem.hasChanged;
				IsEditing = false;
				oldItem = null;
			}
		}

		public virtual void BeginEdit()
		{
			// A repeated BeginEdit is ignored, so the first snapshot is kept until EndEdit or
			// CancelEdit clears IsEditing.
			if(!IsEditing)
			{
				oldItem = (cLedgerItem)this.MemberwiseClone();
				IsEditing = true;
				// The entry is flagged as changed as soon as editing starts, and CancelEdit restores
				// the earlier flag.
				this.hasChanged = true;
			}
		}
		#endregion

		#region Methods

		public void AddNarrative(String title, String body){
			cNote newNote = new cNote();
			newNote.Title = title;
			newNote.Narrative = body;
			// Adds to the field, not the Narrative property, and only in memory; SaveNarratives,
			// or Save for a new entry, sends it to the database.
			this.narrative.Add(newNote);
		}
		/// <summary>
		/// This method gets the association narratives from the database
		/// </summary>
		public void getNarratives(){
			OleDbDataReader reader = null;
			try
			{
				// Only the first row is read, and it is appended rather than replacing existing
				// notes, so calling this twice holds two copies of that note.
				reader = QueryLibLedger.SelectNarratives(this.connectString, this.LedgerID);
				if(reader != null && reader.Read()){
					this.narrative.Add(new cNote());
					((cNote)this.narrative[this.narrative.Count-1]).Narrative = reader[LocalResources.NarrativeBody].ToString();
					((cNote)this.narrative[this.narrative.Count-1]).Title = reader[LocalResources.NarrativeTitle].ToString();
				}
				if(reader != null && !reader.IsClosed){reader.Close();}
			}
			catch(Exception ex)
			{
				ex.Source = DateTime.Now.ToShortDateString() + " " + DateTime.Now.ToShortTimeString() + " : BRAROZO.SME.Invoice.cLedgerItem.getNarratives()";
				AddMessage(ex);
			}
		}

		/// <summary>
		///	This method saves narrative associations with the ledger id. It uses the field LedgerID
		/// as the identifier. 
		/// </summary>
		public void SaveNarratives(){
			// Each note is written with the current LedgerID and broker, so Save must first give
			// the entry its ID; an exception from SaveNote is not caught here.
			foreach(cNote note in this.Narrative)
				QueryLibLedger.SaveNote(this.ConnectionBroker, this.LedgerID, note.Title, note.Narrative);
		}
		#endregion
	
		#endregion
	}
}
