/*
 * Represents one bank reconciliation ledger entry that can be bound and edited in a list. Refresh
 * loads every field from QueryLibInvoice.SelectBankRec for the current LedgerID. Save sends only
 * LedgerID and the Reconciled flag to QueryLibInvoice.SaveBankRec, so changes to the other
 * properties never reach the database. Failures in both are stored in MessageQueue rather than
 * thrown, except for Save's zero-LedgerID check. BeginEdit, CancelEdit and EndEdit keep a shallow
 * snapshot so edits can be rolled back, and HasChanged tells the owning list which items to save.
 */
using System;
using System.ComponentModel;
using BRAROZO.SME.Ledger;

namespace BRAROZO.SME.Invoice
{
	[TypedCollection(typeof(cBankRec))]
	[DisplayPropertyCollection(true)]
	public partial class cBankRec : IObject, IEditableObject
	{
		// Events
		private AfterSaveEventHandler AfterSaveEvent;
		private BeforeDeleteEventHandler BeforeDeleteEvent;

		private bool bCancelDelete	=	false;
		private ExceptionQueue exQueue = new ExceptionQueue();

		private int nLedgerID;
		private DateTime dtTransDate;
		private string sReference;
		private string sPaySlipNo;
		private int nPaySlipIntNo;
		private bool bReconciled;
		private double dBaseAmount;
		private string sTransType;
		/// <summary>
		/// When true, Save first calls CheckForNewer to compare against a fresh copy read from the
		/// database.
		/// </summary>
		private bool bPessimist = false;

		//connection to database
		private string connectString;

		//Last version the database was refreshed
		private DateTime dtLastChange;

		/// <summary>
		/// True until Save or Refresh runs; both clear it even when they fail.
		/// </summary>
		private bool boolIsNew = true;
		private bool boolIsEditing = false;
		private bool hasChanged = false;
		/// <summary>
		/// Shallow snapshot taken by BeginEdit and used by CancelEdit; null outside an edit.
		/// </summary>
		private cBankRec oldItem=null;

		public event AfterSaveEventHandler AfterSave
		{
			add{
				AfterSaveEvent+=new AfterSaveEventHandler(value);
			}
			remove{
				AfterSaveEvent-=new AfterSaveEventHandler(value);
			}
		}

		public event BeforeDeleteEventHandler BeforeDelete
		{
			add{
				BeforeDeleteEvent+=new BeforeDeleteEventHandler(value);
			}
			remove{
				BeforeDeleteEvent-=new BeforeDeleteEventHandler(value);
			}
		}

		/// <summary>
		/// cancels a delete method.
		/// </summary>
		public bool CancelDelete
		{
			set { bCancelDelete=value; }
			get{return bCancelDelete;}
		}

		/// <summary>
		/// Returns the issue of this this item
		/// </summary>
		public string Message
		{
			get
			{				
				// Reports only the most recent queued exception; earlier ones remain available
				// through MessageQueue.
				if(exQueue.Length > 0) return exQueue[exQueue.Length - 1].Message;
				else return string.Empty;
			}
		}

		/// <summary>
		/// Queue of exceptions within this object
		/// </summary>
		public ExceptionQueue MessageQueue
		{
			get { return exQueue; }
		}

		private void MessageEnqueued(Exception ex)
		{
			System.Console.WriteLine(ex.Message);
		}

		public void AddMessage(Exception ex)
		{
			exQueue.Add(ex);
		}
		
		public bool Pessimistic	
		{
			set { bPessimist = value; }
			get { return bPessimist; }
		}

		/// <summary>
		/// Returns or sets the connection broker to the database that holds the data.
		/// </summary>
		public string ConnectionBroker
		{
			set { this.connectString = value; }
			get { return this.connectString; }
		}

		/// <summary>
		/// returns the ChangeDate of this object
		/// </summary>
		public DateTime LastChange
		{
			get { return this.dtLastChange; }
			set { this.dtLastChange = value;}
		}

		[ DisplayPropertyCollection(true) ]
		[TypedCollection(typeof(cBankRec))]
		public int LedgerID
		{
			get { return this.nLedgerID; }
			set { this.nLedgerID = value; }
		}

		[ TypedCollection(typeof(cBankRec))]
		[ DisplayPropertyCollection(true) ]
		public DateTime TransDate
		{
			get { return this.dtTransDate; }
			set { this.dtTransDate = value; }
		}

		[ DisplayPropertyCollection(true) ]
		[TypedCollection(typeof(cBankRec))]
		public string Reference
		{
			get { return this.sReference; }
			set { this.sReference = value; }
		}

		[ DisplayPropertyCollection(true) ]
		[TypedCollection(typeof(cBankRec))]
		public string PaySlipNo
		{
			get { return this.sPaySlipNo; }
			set { this.sPaySlipNo = value; }
		}

		[ TypedCollection(typeof(cBankRec))]
		[ DisplayPropertyCollection(true) ]
		public int PaySlipIntNo
		{
			get { return this.nPaySlipIntNo; }
			set { this.nPaySlipIntNo = value; }
		}

		[ TypedCollection(typeof(cBankRec))]
		[ DisplayPropertyCollection(true) ]
		public bool Reconciled
		{
			get { return this.bReconciled; }
			set { this.bReconciled = value; }
		}

		[ DisplayPropertyCollection(true) ]
		[TypedCollection(typeof(cBankRec))]
		public double BaseAmount
		{
			get { return this.dBaseAmount; }
			set { this.dBaseAmount = value; }
		}

		[ DisplayPropertyCollection(true) ]
		[TypedCollection(typeof(cBankRec))]
		public string TransType
		{
			get { return this.sTransType; }
			set { this.sTransType = value; }
		}	

		/// <summary>
		/// A zero LedgerID throws. Any other failure is queued in MessageQueue instead of thrown,
		/// so callers must check Message. AfterSave fires whether or not the write succeeded;
		/// HasChanged stays set when it fails.
		/// </summary>
		public virtual int Save()
		{
			if( nLedgerID !=0 )
			{
				bool bSaved = false;
				try
				{
					CheckForNewer();
					// LastChange is stamped before the write, so a failed write still leaves the
					// new timestamp on this object.
					this.LastChange=DateTime.Now;
					// SaveBankRec's return value becomes the LedgerID; if it throws, the old ID is
					// kept and returned.
					nLedgerID = QueryLibInvoice.SaveBankRec(
						connectString,
						nLedgerID,
						bReconciled
						);
					bSaved = true;
				}
				catch(Exception ex)
				{
					ex.Source = DateTime.Now.ToShortDateString() +  " " + 
						DateTime.Now.ToShortTimeString()	     + 
						" : BRAROZO.SME.Invoice.cRemittance.Save()";
					AddMessage(ex);
				}

				// Fire the Save event
				if(AfterSaveEvent!=null)
					AfterSaveEvent(this);

				IsNew = false;
				hasChanged=!bSaved;
				return nLedgerID;
			}
			else
				throw new System.Exception("A Ledger ID could not be found.");
		}

		public virtual int Refresh()
		{
			try
			{
				System.Data.OleDb.OleDbDataReader objReader;

				// Unlike in Save, a zero LedgerID here is caught below and queued, so Refresh
				// returns 0 without throwing.
				if( nLedgerID != 0 )
					objReader = QueryLibInvoice.SelectBankRec( connectString , LedgerID );
				else
					throw new System.Exception("A Ledger ID could not be found.");

				if(objReader != null && objReader.FieldCount > 0)
				{
					// Fields are assigned one at a time, so a parse error partway through leaves
					// the earlier fields updated and the rest unchanged before the exception is
					// queued.
					nLedgerID				=	int.Parse(objReader[Resource.LedgerID].ToString());
					dtTransDate				=	DateTime.Parse(objReader[Resource.TransDate].ToString());
					sReference				=	objReader[Resource.UserRef].ToString();
					sPaySlipNo				=	objReader[Resource.PaySlipNo].ToString();
					
					// An empty PaySlipIntNo column maps to 0 instead of reaching int.Parse.
					if(objReader[Resource.PaySlipIntNo].ToString().Length > 0)
						nPaySlipIntNo			=	int.Parse(objReader[Resource.PaySlipIntNo].ToString());
					else
						nPaySlipIntNo = 0;

					//HACK. MySQL returns bReconciled as 0 or -1. SQL Server Returns False or True
					if(objReader[Resource.Reconciled].ToString() == "0")
						Reconciled = false;
					else if(objReader[Resource.Reconciled].ToString() == "-1")
						Reconciled = true;
					else
						Reconciled = bool.Parse(objReader[Resource.Reconciled].ToString());

					// BaseAmount is parsed from the column's text, so an empty value throws and is
					// queued like any other failure.
					dBaseAmount				=	double.Parse(objReader[Resource.BaseAmount].ToString());
					sTransType				=	objReader[Resource.TransType].ToString();
				}
				if(objReader != null)
					if(!objReader.IsClosed)
						objReader.Close();
			}
			catch(Exception ex)
			{
				ex.Source = DateTime.Now.ToShortDateString() +  " " + 
					DateTime.Now.ToShortTimeString()	     + 
					" : BRAROZO.SME.Invoice.cRemittance.Refresh()";
				AddMessage(ex);
			}
			// Runs after both success and failure, so a failed Refresh still reports the item as
			// unchanged and not new.
			IsNew = false;
			hasChanged=false;
			return nLedgerID;
		}

		public virtual int Delete()
		{
			return 0;
		}

		/// <summary>
		/// Compare dates of versions in memory and database.
		/// </summary>
		private void CheckForNewer()
		{
			// Only pessimistic objects with an ID are checked; otherwise Save goes straight to the
			// write.
			if (this.LedgerID != 0 && this.Pessimistic)
			{
				// A separate instance is refreshed so this object's fields are not overwritten;
				// errors from that Refresh land in the copy's queue, not this one.
				cBankRec objCheck = new cBankRec(this.ConnectionBroker);
				objCheck.LedgerID			= this.LedgerID;
				objCheck.ConnectionBroker	= this.ConnectionBroker;
				objCheck.Refresh();
				// Throws when the copy's LastChange is later than the current time; Save catches
				// the exception, queues it and skips the write.
				if  (objCheck.LastChange.CompareTo(DateTime.Now)> 0)
				{
					throw new Exception("A newer version of this bank reconciliation exists in database");
				}
			}
		}

		
		#region IEditableObject Members

		public bool IsNew 
		{
			set{boolIsNew=value;}
			get {return boolIsNew;}
		}

		public bool IsEditing
		{
			set{boolIsEditing=value;}
			get{return boolIsEditing;}
		}

		public bool HasChanged
		{
			set{hasChanged=value;}
			get{return hasChanged;}
		}

		public virtual void EndEdit()
		{
			IsEditing=false;
			// Marks the item changed even when no property was edited, so the list's Update will
			// save it.
			hasChanged=true;
		}

		public virtual void CancelEdit()
		{
			if(IsEditing)
			{
				// Restores only the eight data properties; HasChanged stays true from BeginEdit,
				// and the queue, connection and LastChange are not rolled back.
				LedgerID =	oldItem.LedgerID;
				TransDate =	oldItem.TransDate;
				Reference =	oldItem.Reference;
				PaySlipNo =	oldItem.PaySlipNo;
				PaySlipIntNo = oldItem.PaySlipIntNo;
				Reconciled = oldItem.Reconciled;
				BaseAmount = oldItem.BaseAmount;
				TransType = oldItem.TransType;
				IsEditing=false;
				oldItem=null;
			}
		}

		public virtual void BeginEdit()
		{
			// A second BeginEdit during an edit is ignored, so the first snapshot remains the
			// rollback point.
			if(!IsEditing)
			{
				// MemberwiseClone copies field values, so the snapshot shares this object's
				// ExceptionQueue instance, while the data fields are value types or strings.
				this.oldItem=(cBankRec)this.MemberwiseClone();
				IsEditing=true;
				hasChanged=true;
			}
		}

		#endregion
	}
}
