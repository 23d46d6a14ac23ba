/*
 * Models customer receipts and their persistence. Each cReceipt holds one receipt's values,
 * creates its related customer, invoice, bank account and currency objects on first use, and
 * writes and reads itself through QueryLibInvoice. Save and Refresh put failures into the
 * receipt's ExceptionQueue. With Pessimistic set, Save first compares LastChange with the stored
 * copy. BeginEdit, EndEdit and CancelEdit snapshot, flag and restore values for data binding.
 * cReceiptList loads every receipt from one reader, then loads each receipt's notes once that
 * reader is closed, and Update saves the receipts flagged as changed.
 */
namespace BRAROZO.SME.Invoice
{
	using System;
	using System.Data.OleDb;
	using System.Collections;
	using System.ComponentModel;
	using BRAROZO.SME.Codes;
	using BRAROZO.SME.Contact;

	[TypedCollection(typeof(cReceipt)), DisplayPropertyCollection(true)]
	public class cReceipt : IObject, System.ComponentModel.IEditableObject
	{
		#region private fields
		
		/// <summary>
		/// Save and Refresh add failures here; Message returns the newest one.
		/// </summary>
		private ExceptionQueue exQueue = new ExceptionQueue();
		private int nReceiptID = 0;
		private cCustomer customer = null;
		private cTransaction invoice = null;
		private DateTime dtTransDate = new DateTime(1801, 1, 1);
		private string sReference = "";
		private string sAllocationRef = "";
		private string sPinSlipNo = "";
		private int nPinSlipIntNo = 0;
		private cBankAccount bankAccount = null;
		private double dBaseValue = 0;
		private double dConvRate = 0;
		private cCurrencyCode currCode = null;
		private double dBaseDiscount = 0;
		private int nNomLedgNum = 0;
		private int nPaymentNo = 0;
		private bool bPessimist = false;
		private string connectString = "";
		private OleDbConnection oleConnection = null;
		private OleDbTransaction oleTransaction = null;
		private cNarrative narrative = null;
		/// <summary>
		/// Compared by CheckForNewer. The 1801 default is earlier than most stored stamps, so a
		/// pessimistic receipt whose ID was set without a Refresh fails to save.
		/// </summary>
		private DateTime dtLastChange = new DateTime(1801, 1, 1);
		private bool bReverseUC = false;
		// For creating customer collections and correctly acquiring VAT values in re-created invoices
		private int nVatCodeID = 0;
		private AfterSaveEventHandler afterSaveHandler = null;
		private BeforeDeleteEventHandler beforeDeleteHandler = null;
		/// <summary>
		/// A BeforeDelete handler can set CancelDelete so that Delete skips the query and returns
		/// 0. Delete never resets it, so it stays in force for later calls.
		/// </summary>
		private bool bCancelDelete = false;

		#endregion

		#region constructors

		public event AfterSaveEventHandler AfterSave
		{
			add { afterSaveHandler += value; }
			remove { afterSaveHandler -= value; }
		}

		public event BeforeDeleteEventHandler BeforeDelete
		{
			add { beforeDeleteHandler += value; }
			remove { beforeDeleteHandler -= value; }
		}

		public bool CancelDelete
		{
			get { return bCancelDelete; }
			set { bCancelDelete = value; }
		}

		/// <summary>
		/// This constructor leaves the connect string empty and does not echo queued errors to the
		/// console. cReceiptList.Update fills an empty ConnectionBroker from the list.
		/// </summary>
		public cReceipt()
		{
			this.IsNew = true;
		}

		public cReceipt(string connectBroker)
		{
			connectString = connectBroker;
			// Every exception queued on this receipt is then also written to the console.
			MessageQueue.NewException += new ExceptionEnqueued(this.MessageEnqueued);
			this.IsNew = true;
		}

		public cReceipt(OleDbConnection oleConnection, OleDbTransaction oleTransaction)
		{
			// The connect string is copied from the connection so that CurrencyCode and
			// CheckForNewer, which use only the string, reach the same database.
			ConnectionBroker = oleConnection.ConnectionString;
			this.oleConnection = oleConnection;
			this.oleTransaction = oleTransaction;
			MessageQueue.NewException += new ExceptionEnqueued(this.MessageEnqueued);
			this.IsNew = true;
		}

		public cReceipt(string connectBroker, ExceptionEnqueued target)
		{
			connectString = connectBroker;
			MessageQueue.NewException += new ExceptionEnqueued(this.MessageEnqueued);
			// The caller's handler is added after the console one, so it also hears every queued
			// exception.
			MessageQueue.NewException += target;
			this.IsNew = true;
		}

		#endregion

		#region public properties
		public string Message
		{
			get
			{
				if (exQueue.Length > 0)
					return exQueue[exQueue.Length - 1].Message;
				else
					return "";
			}
		}

		public ExceptionQueue MessageQueue
		{
			get {return exQueue;}
		}

		private void MessageEnqueued(Exception ex)
		{
			Console.WriteLine(ex.Message);
		}

		public void AddMessage(Exception ex)
		{
			exQueue.Add(ex);
		}

		public int ReceiptID
		{
			set {nReceiptID = value;}
			get {return nReceiptID;}
		}

		public bool Pessimistic
		{
			set {bPessimist = value;}
			get {return bPessimist;}
		}

		public string ConnectionBroker
		{
			get {return connectString;}
			set {connectString = value;}
		}

		public OleDbConnection OleConnection
		{
			set {oleConnection = value;}
			get {return oleConnection;}
		}

		public OleDbTransaction OleTransaction
		{
			set {oleTransaction = value;}
			get {return oleTransaction;}
		}

		public DateTime LastChange
		{
			get {return dtLastChange;}
			set {dtLastChange = value;}
		}

		[TypedCollection(typeof(cReceipt)), DisplayPropertyCollection(true)]
		public int VatCodeID
		{
			get { return nVatCodeID; }
			set { nVatCodeID = value; }
		}

		[TypedCollection(typeof(cReceipt)), DisplayPropertyCollection(true)]
		public cCustomer Customer
		{
			// Created with whatever connection and transaction are set at first access; later
			// changes to those fields do not reach an existing child.
			get 
			{
				if (customer == null)
					customer = new cCustomer(connectString, OleConnection, OleTransaction);

				return customer;
			}
			set {customer = value;}
		}

		[TypedCollection(typeof(cReceipt)), DisplayPropertyCollection(true)]
		public cTransaction Invoice
		{
			get 
			{
				if (invoice == null)
					invoice = new cTransaction(connectString, OleConnection, OleTransaction);

				return invoice;
			}
			set {invoice = value;}
		}

		[TypedCollection(typeof(cReceipt)), DisplayPropertyCollection(true)]
		public DateTime TransDate
		{
			get {return dtTransDate;}
			set {dtTransDate = value;}
		}

		[TypedCollection(typeof(cReceipt)), DisplayPropertyCollection(true)]
		public string Reference
		{
			get {return sReference;}
			set {sReference = value;}
		}

		[TypedCollection(typeof(cReceipt)), DisplayPropertyCollection(true)]
		public cBankAccount BankAccount
		{
			get 
			{
				if (bankAccount == null)
					bankAccount = new cBankAccount(connectString, OleConnection, OleTransaction);

				return bankAccount;
			}
			set{bankAccount = value;}
		}

		[TypedCollection(typeof(cReceipt)), DisplayPropertyCollection(true)]
		public double BaseValue
		{
			get {return dBaseValue;}
			set {dBaseValue = value;}
		}

		[TypedCollection(typeof(cReceipt)), DisplayPropertyCollection(true)]
		public double ConvRate
		{
			get {return dConvRate;}
			set {dConvRate = value;}
		}

		[TypedCollection(typeof(cReceipt)), DisplayPropertyCollection(true)]
		public cCurrencyCode CurrencyCode
		{
			get 
			{
				// Unlike the other children, this one gets only the connect string, not the
				// connection or transaction.
				if (currCode == null)
					currCode = new cCurrencyCode(connectString); 

				return currCode;
			}
			set {currCode = value;}
		}

		[TypedCollection(typeof(cReceipt))]
		public cNarrative Narrative
		{
			get 
			{	
				// Holds cNote items that SaveNarrative writes under this ReceiptID.
				if (narrative == null)
					narrative = new cNarrative();
				
				return narrative;
			}
			set {narrative = value;}
		}

		[TypedCollection(typeof(cReceipt)), DisplayPropertyCollection(true)]
		public double BaseDiscount
		{
			get {return dBaseDiscount;}
			set {dBaseDiscount = value;}
		}

		[TypedCollection(typeof(cReceipt)), DisplayPropertyCollection(true)]
		public int NominalLedgerNumber
		{
			get {return nNomLedgNum;}
			set {nNomLedgNum = value;}
		}

		[TypedCollection(typeof(cReceipt)), DisplayPropertyCollection(true)]
		public int PaymentNo
		{
			get {return nPaymentNo;}
			set {nPaymentNo = value;}
		}

		[TypedCollection(typeof(cReceipt)), DisplayPropertyCollection(true)]
		public string AllocationRef
		{
			get { return sAllocationRef; }
			set { sAllocationRef = value; }
		}

		[TypedCollection(typeof(cReceipt)), DisplayPropertyCollection(true)]
		public int PaySlipIntNo
		{
			get { return nPinSlipIntNo; }
			set { nPinSlipIntNo = value; }
		}

		[TypedCollection(typeof(cReceipt)), DisplayPropertyCollection(true)]
		public string PaySlipNo
		{
			get {return sPinSlipNo;}
			set {sPinSlipNo = value;}
		}

		[TypedCollection(typeof(cReceipt))]
		public bool ReverseUC
		{
			get {return bReverseUC;}
			set {bReverseUC = value;}
		}

		#endregion

		#region public methods
		/// <summary>
		/// Children never accessed are sent as ID 0 or an empty currency code, so a receipt saves
		/// with blank links unless Customer, Invoice, BankAccount and CurrencyCode were set or
		/// loaded.
		/// </summary>
		public virtual int Save()
		{
			int nCustomerID = 0;
			int nInvoiceID = 0;
			int nAccountID = 0;
			string sCurrCode = "";
			
			if (customer != null)
				nCustomerID = customer.ContactID;
			
			if (invoice != null)
				nInvoiceID = invoice.InvoiceID;

			if (bankAccount != null)
				nAccountID = bankAccount.NominalAccount.AccountID;

			if (currCode != null)
				sCurrCode = currCode.CurrencyCode;

			try
			{
				// This runs before LastChange is stamped. With Pessimistic on and a saved ID, it
				// throws when the stored LastChange is later than this copy's. The catch then queues that
				// error, and nothing is written.
				this.CheckForNewer();
				this.LastChange = DateTime.Now;
				// The ID returned replaces nReceiptID. Notes are written only when it is nonzero,
				// because SaveNote keys them by ReceiptID.
				nReceiptID = QueryLibInvoice.SaveReceipt(connectString, nReceiptID,
					nCustomerID, nInvoiceID, dtTransDate, sReference, nAccountID, dBaseValue, 
					dConvRate, sCurrCode, dBaseDiscount, nNomLedgNum, nPaymentNo, this.PaySlipIntNo,
					this.PaySlipNo, this.VatCodeID);
                if (nReceiptID != 0)
                {
                    this.SaveNarrative();
                }
			
			}
			catch(Exception ex)
			{
				// Failures are queued, not rethrown, so callers must check Message. The return
				// skips AfterSave and leaves the flags set, so cReceiptList.Update saves the
				// receipt again.
				ex.Source = DateTime.Now.ToShortDateString() + " " + DateTime.Now.ToShortTimeString() + 
					" : BRAROZO.SME.Invoice.cReceipt.Save()";
				AddMessage(ex);
				return nReceiptID;
			}
			// Handlers run before IsNew and HasChanged are cleared, so they still see the receipt
			// as new or changed.
			if( afterSaveHandler != null) afterSaveHandler(this);
			this.IsNew = false;
			this.HasChanged = false;
			return nReceiptID;
		}

		/// <summary>
		/// Works like Save() but goes through the given connection and transaction, which shadow
		/// the stored fields. It rethrows after queuing, so a failure reaches the caller and
		/// AfterSave and the flag reset are skipped. CheckForNewer still reads through the connect
		/// string, not this transaction.
		/// </summary>
		public virtual int Save(OleDbConnection oleConnection, OleDbTransaction oleTransaction)
		{
			int nCustomerID = 0;
			int nInvoiceID = 0;
			int nAccountID = 0;
			string sCurrCode = "";
			
			if (customer != null)
				nCustomerID = customer.ContactID;
			
			if (invoice != null)
				nInvoiceID = invoice.InvoiceID;

			if (bankAccount != null)
				nAccountID = bankAccount.NominalAccount.AccountID;

			if (currCode != null)
				sCurrCode = currCode.CurrencyCode;

			try
			{
				this.CheckForNewer();
				this.LastChange = DateTime.Now;
				nReceiptID = QueryLibInvoice.SaveReceipt(
					oleConnection,
					oleTransaction,
					nReceiptID,
					nCustomerID, nInvoiceID, dtTransDate, sReference, nAccountID, dBaseValue, 
					dConvRate, sCurrCode, dBaseDiscount, nNomLedgNum, nPaymentNo, this.PaySlipIntNo,
					this.PaySlipNo, this.VatCodeID);
                if (nReceiptID != 0)
                {
                    this.SaveNarrative(oleConnection, oleTransaction);
                }

			}
			catch(Exception ex)
			{
				ex.Source = DateTime.Now.ToShortDateString() + " " + DateTime.Now.ToShortTimeString() + 
					" : BRAROZO.SME.Invoice.cReceipt.Save()";
				AddMessage(ex);
				throw ex;
			}
			if( afterSaveHandler != null) afterSaveHandler(this);
			this.IsNew = false;
			this.HasChanged = false;
			return nReceiptID;
		}

		/// <summary>
		/// Each call writes every note again; the returned note IDs are not kept. An empty
		/// narrative writes nothing.
		/// </summary>
		public void SaveNarrative()
		{
			int nNoteID = 0;

			if (Narrative.Count > 0)
			{
				foreach(cNote note in Narrative)
				{
					nNoteID = QueryLibInvoice.SaveNote(
						ConnectionBroker, ReceiptID, note.Title, note.Narrative, QueryLibInvoice.NarrativeType.NarrativeReceipt);
				}
			}
		}

		public void SaveNarrative(OleDbConnection oleConnection, OleDbTransaction oleTransaction)
		{
			int nNoteID = 0;

			if (Narrative.Count > 0)
			{
				foreach(cNote note in Narrative)
				{
					// A null body becomes an empty string on the note itself before it is saved, a
					// step only this overload takes.
					if (note.Narrative == null)
						note.Narrative = string.Empty;

					nNoteID = QueryLibInvoice.SaveNote(
						oleConnection, oleTransaction, ReceiptID, note.Title, note.Narrative, QueryLibInvoice.NarrativeType.NarrativeReceipt);
				}
			}
		}

		/// <summary>
		/// The convenience overloads all route to the four-argument Refresh, using the stored
		/// connection and transaction and a full reload unless told otherwise.
		/// </summary>
		public virtual int Refresh(bool bReloadFull)
		{
			return Refresh(OleConnection, OleTransaction, bReloadFull);
		}

		public virtual int Refresh()
		{
			return Refresh(OleConnection, OleTransaction, true);
		}

		public virtual int Refresh(OleDbConnection oleConnection, OleDbTransaction oleTransaction)
		{
			return Refresh(oleConnection, oleTransaction, true);
		}

		public virtual int Refresh(OleDbConnection oleConnection, OleDbTransaction oleTransaction, bool bReloadFull)
		{
			try
			{
				OleDbDataReader reader;

				// With an ID the receipt is selected directly. With ID 0 it is looked up by
				// nNomLedgNum through the connect string alone, and the ID is taken from the row
				// found.
				if (nReceiptID != 0)
					reader = QueryLibInvoice.SelectReceipt(oleConnection, oleTransaction, connectString, nReceiptID);
				else
					reader = QueryLibInvoice.SelectInvoiceReceipt(
						connectString, nNomLedgNum);

				if (reader != null && reader.Read())
				{
					// Each column is read through ToString and Parse. A null in these columns
					// gives an empty string, Parse throws, and the outer catch queues it, leaving
					// the fields read so far updated.
					nReceiptID = int.Parse(reader[Resource.ReceiptID].ToString());
					// Existing child objects are reused and only their IDs are overwritten; new
					// ones are built on the connection passed in.
					if (customer == null)
						customer = new cCustomer(ConnectionBroker, oleConnection, oleTransaction, new ExceptionEnqueued(this.MessageEnqueued));

					customer.ContactID = int.Parse(reader[Resource.ContactID].ToString());
					if (invoice == null)
						invoice = new cTransaction(ConnectionBroker, oleConnection, oleTransaction);

					invoice.InvoiceID = int.Parse(reader[Resource.InvoiceID].ToString());
					dtTransDate = DateTime.Parse(reader[Resource.TransDate].ToString());
					sReference = reader[Resource.Reference].ToString();
					if (bankAccount == null)
						bankAccount = new cBankAccount(ConnectionBroker, oleConnection, oleTransaction);

					bankAccount.NominalAccount.AccountID = int.Parse(reader[Resource.BankID].ToString());
					dBaseValue = double.Parse(reader[Resource.BaseValue].ToString());
					dConvRate = double.Parse(reader[Resource.ConvRate].ToString());
					if(currCode == null)
						currCode = new cCurrencyCode(connectString);

					currCode.CurrencyCode = reader[Resource.CurrCode].ToString();
					dBaseDiscount = double.Parse(reader[Resource.BaseDiscount].ToString());
					nNomLedgNum = int.Parse(reader[Resource.NomLedgNo].ToString());
					nPaymentNo =  int.Parse(reader[Resource.PaymentNo].ToString());
					// A missing or unparsable LastChange leaves the current value, without queuing
					// an error.
					try
					{
						if (reader[Resource.LastChange] != System.DBNull.Value)
							this.LastChange = DateTime.Parse(reader[Resource.LastChange].ToString());
					}
					catch {}

					// nReceiptID now comes from the row, so this holds whenever a row was found
					// with a nonzero ID.
					if (nReceiptID != 0)
					{
						try
						{
							if (reader[Resource.VatCodeID] != System.DBNull.Value)
								this.VatCodeID = int.Parse(reader[Resource.VatCodeID].ToString());
						}
						catch {}
					}
				}
				
				// The reader is closed before the children refresh, since they run their own
				// queries on the same connection and transaction.
				if (reader != null)
				{
					if(!reader.IsClosed)
						reader.Close();
					bankAccount.Refresh(oleConnection, oleTransaction);
					customer.Refresh(oleConnection, oleTransaction);
					invoice.Refresh(oleConnection, oleTransaction);
				}
			}

			catch (Exception ex)
			{
				ex.Source = DateTime.Now.ToShortDateString() + " " + DateTime.Now.ToShortTimeString() + 
					" : BRAROZO.SME.Invoice.cReceipt.Refresh()";
				AddMessage(ex); 
			}
			// Both flags are cleared even when the refresh failed and queued an error.
			this.IsNew = false;
			this.HasChanged = false;
			return nReceiptID;
		}

		/// <summary>
		/// Deletion goes through the connect string only, and leaves IsNew and HasChanged
		/// unchanged.
		/// </summary>
		public virtual int Delete()
		{
			if (beforeDeleteHandler != null) beforeDeleteHandler(this);
			if (!bCancelDelete)
				return QueryLibInvoice.DeleteReceipt(connectString, nReceiptID);
			else
				return 0;
		}

		/// <summary>
		/// Loads a separate copy by ID, with no connection or transaction, and throws if its
		/// LastChange is later. Example: stored 10:05 against this copy's 10:00 throws; equal times
		/// pass.
		/// </summary>
		private void CheckForNewer()
		{
			if ((this.ReceiptID != 0) && (this.Pessimistic))
			{
				cReceipt item = new cReceipt(this.ConnectionBroker);
				item.ReceiptID = this.ReceiptID;
				item.ConnectionBroker = this.ConnectionBroker;
				item.Refresh();

				if (item.LastChange.CompareTo(this.LastChange) > 0)
					throw new Exception("A newer version of this receipt exists in database");
			}
		}
		#endregion

		/// <summary>
		/// True from construction until a successful save or any Refresh.
		/// </summary>
		private bool boolIsNew = true;
		public bool IsNew
		{
			get { return boolIsNew; }
			set { boolIsNew = value; }
		}

		private bool boolIsEditing = false;
		public bool IsEditing
		{
			get { return boolIsEditing; }
			set { boolIsEditing = value; }
		}

		private bool hasChanged = false;
		public bool HasChanged
		{
			get { return hasChanged; }
			set { hasChanged = value; }
		}

		private cReceipt oldItem = null;

		/// <summary>
		/// Marks the receipt changed even if no value was edited, so cReceiptList.Update will save
		/// it.
		/// </summary>
		public virtual void EndEdit()
		{
			IsEditing = false;
			this.hasChanged = true;
		}

		/// <summary>
		/// Restores from the shallow clone. Child objects get their old references back, but edits
		/// made inside those shared objects are not undone. Narrative, AllocationRef, ReverseUC and
		/// LastChange are not restored, and HasChanged stays true.
		/// </summary>
		public virtual void CancelEdit()
		{
			if(IsEditing)
			{
				this.BankAccount = oldItem.BankAccount;
				this.Customer = oldItem.Customer;
				this.Invoice = oldItem.Invoice;
				this.BaseValue = oldItem.BaseValue;
				this.BaseDiscount = oldItem.BaseDiscount;
				this.ConvRate = oldItem.ConvRate;
				this.CurrencyCode = oldItem.CurrencyCode;
				this.NominalLedgerNumber = oldItem.NominalLedgerNumber;
				this.PaymentNo = oldItem.PaymentNo;
				this.Reference = oldItem.Reference;
				this.TransDate = oldItem.TransDate;
				this.PaySlipIntNo = oldItem.PaySlipIntNo;
				this.PaySlipNo = oldItem.PaySlipNo;
				this.VatCodeID = oldItem.VatCodeID;
				IsEditing = false;
				oldItem = null;
			}
		}

		/// <summary>
		/// MemberwiseClone copies fields only and shares child objects. A second call while editing
		/// keeps the first snapshot.
		/// </summary>
		public virtual void BeginEdit() 
		{
			if(!IsEditing){
				oldItem = (cReceipt)this.MemberwiseClone();
				IsEditing = true;
				this.hasChanged = true;
			}
		}
	}

	/// <summary>
	/// A binding list of cReceipt that loads all receipts with their notes and saves the changed
	/// ones.
	/// </summary>
	public class cReceiptList : cSMEBindingList
	{
		private string connectString = "";
		private cReceipt currentInstance = null;

		public cReceiptList() : base(typeof(cReceipt))
		{
		}

		public void Populate(string connectBroker)
		{
			OleDbDataReader reader = QueryLibInvoice.SelectReceipts(connectBroker);
			
            // The reader is closed here as well as in PopulateDetails; the IsClosed check keeps
            // the second close from running.
            if (reader != null)
				PopulateDetails(connectBroker, reader);
			if (reader != null)
				if (!reader.IsClosed)
					reader.Close();
		}

		/// <summary>
		/// Items are collected first and their notes are loaded only after this reader closes, so
		/// that each note query gets its own reader.
		/// </summary>
		private void PopulateDetails(string connectBroker, OleDbDataReader reader)
		{
			cReceipt item;
			ArrayList itemList = new ArrayList();
			if (reader!=null)
				while(reader.Read())
				{
					item = new cReceipt(connectBroker);
					item.ReceiptID = int.Parse(reader[Resource.ReceiptID].ToString());
					// Reading Customer, Invoice, BankAccount and CurrencyCode creates each child
					// with only its ID or code set.
					item.Customer.ContactID = int.Parse(reader[Resource.ContactID].ToString());
					item.Invoice.InvoiceID = int.Parse(reader[Resource.InvoiceID].ToString());
					item.TransDate = DateTime.Parse(reader[Resource.TransDate].ToString());
					item.Reference = reader[Resource.Reference].ToString();
					item.BankAccount.NominalAccount.AccountID = int.Parse(reader[Resource.BankID].ToString());
					item.BaseValue = double.Parse(reader[Resource.BaseValue].ToString());
					item.ConvRate = double.Parse(reader[Resource.ConvRate].ToString());
					item.CurrencyCode.CurrencyCode = reader[Resource.CurrCode].ToString();
					item.BaseDiscount = double.Parse(reader[Resource.BaseDiscount].ToString());
					item.NominalLedgerNumber = int.Parse(reader[Resource.NomLedgNo].ToString());
					item.PaymentNo =  int.Parse(reader[Resource.PaymentNo].ToString());
					if(reader[Resource.LastChange] != System.DBNull.Value)
					{
						try 
						{
							item.LastChange = DateTime.Parse(reader[Resource.LastChange].ToString());
						}
						catch(FormatException)
						{
							// An unparsable stamp becomes 1899-01-01, while a null keeps the 1801
							// default, so the two cases stay distinguishable.
							item.LastChange = new DateTime(1899,1,1);
						}
					}
					if (reader[Resource.VatCodeID] != System.DBNull.Value)
					{
						try 
						{
							// A bad VatCodeID is only logged to the console and leaves 0.
							item.VatCodeID = int.Parse(reader[Resource.VatCodeID].ToString());
						}
						catch(Exception err)
						{
							Console.WriteLine(err.Message);
						}
					}

					itemList.Add(item);
					this.Add(item);
				}
			if (reader!=null)
				if (!reader.IsClosed)
					reader.Close();
			for (int i = 0; i < itemList.Count; i++)
			{
				PopulateNarratives(connectBroker, ((cReceipt)itemList[i]).ReceiptID, (cReceipt)itemList[i]);
			}
		}

		/// <summary>
		/// Runs one query per receipt and reads the Body and Title columns into new notes.
		/// </summary>
		private void PopulateNarratives(string connectBroker, int nReceiptID, cReceipt item)
		{
			OleDbDataReader reader = QueryLibInvoice.SelectReceiptNarratives(connectBroker, nReceiptID);
			
			if (reader != null)
			{
				cNote note;
				while(reader.Read())
				{
					note = new cNote();
					note.Narrative = reader["Body"].ToString();
					note.Title = reader["Title"].ToString();
					
					item.Narrative.Add(note);
				}
			}
			if (reader != null)
				if (!reader.IsClosed)
					reader.Close();
		}

		/// <summary>
		/// Save() queues failures instead of throwing, so a failed item only shows its error
		/// through Message and keeps HasChanged set for the next Update.
		/// </summary>
		public void Update()
		{
			for (int i = 0; i < this.Count; i++)
			{
				if (((cReceipt)this[i]).HasChanged)
				{
					// Receipts built with the parameterless constructor have no connect string
					// until this assignment.
					if(((cReceipt)this[i]).ConnectionBroker == "")
						((cReceipt)this[i]).ConnectionBroker = this.connectString;
					((cReceipt)this[i]).Save();
				}
			}
		}

		/// <summary>
		/// Linear search that returns the first receipt matching customer code, invoice ID and
		/// exact double equality of BaseValue, or null. Checking Customer creates a customer object
		/// on each item it reaches.
		/// </summary>
		public cReceipt this[string customerCode, int invoiceID, double baseValue]
		{
			get
			{
				for (int i = 0; i < this.Count; i++)
				{
					if (((cReceipt)this[i]).Customer.Code == customerCode)
						if (((cReceipt)this[i]).Invoice.InvoiceID == invoiceID)
							if (((cReceipt)this[i]).BaseValue == baseValue)
								return (cReceipt)this[i];
				}
				return null;
			}
		}

		public string ConnectionBroker
		{
			get {return connectString;}
			set {connectString = value;}
		}

		/// <summary>
		/// Set and read by callers; nothing in this list uses it.
		/// </summary>
		public cReceipt Instance
		{
			get {return currentInstance;}
			set {currentInstance = value;}
		}
	}
}
