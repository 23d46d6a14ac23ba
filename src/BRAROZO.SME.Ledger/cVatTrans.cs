/*
 * Holds one VAT transaction for an invoice line and writes it to the ledger through
 * QueryLibLedger.SaveVATTrans, either on its own connection string or inside a caller's connection
 * and transaction. Save errors are stamped with a time and method name and added to an
 * ExceptionQueue, which Message and MessageQueue read back. BeginEdit, EndEdit and CancelEdit keep
 * a snapshot copy so that field edits can be rolled back. Setting CurrentMode to Deleting makes
 * Save and Delete return 0 without doing anything.
 */
using System;
using System.Data.OleDb;
using System.ComponentModel;
using BRAROZO.SME.Codes;

namespace BRAROZO.SME.Ledger
{
	/// <summary>
	/// A VAT transaction recorded against an invoice line.
	/// </summary>
	[TypedCollection(typeof(cVatTrans))]
	public class cVatTrans : IObject, System.ComponentModel.IEditableObject
	{
		public virtual event AfterSaveEventHandler AfterSave;
		public virtual event BeforeDeleteEventHandler BeforeDelete;

		#region INTERFACE

		private bool bCancelDelete;
		private EditingMode currentMode;
		private ExceptionQueue exQueue;

		public cVatTrans(String connectBroker)
		{
			connectString = connectBroker;
			exQueue = new ExceptionQueue();
			// A new object starts flagged as new, with Period set to
			// vatTransPeriod.DefaultPeriodMaxDate until a real period is assigned.
			IsNew = true;
			dtPeriod = vatTransPeriod.DefaultPeriodMaxDate;
		}

		/// <summary>
		/// Besides MessageEnqueued, which echoes to the console, the given handler is also
		/// subscribed, so each queued exception reaches both in subscription order.
		/// </summary>
		public cVatTrans(String connectBroker, ExceptionEnqueued target)
		{
			connectString = connectBroker;
			exQueue = new ExceptionQueue();
			exQueue.NewException += new ExceptionEnqueued(MessageEnqueued);
			exQueue.NewException += target;
			IsNew = true;
			dtPeriod = vatTransPeriod.DefaultPeriodMaxDate;
		}
			
		public bool CancelDelete
		{
			set{bCancelDelete = value;}
			get{return bCancelDelete;}
		}

		public EditingMode CurrentMode
		{
			get{return currentMode;}
			set{currentMode = value;}
		}

		public string Message 
		{ 
			get 
			{
				// Returns the message of the newest queued exception, or an empty string when
				// nothing has been queued.
				if (exQueue.Length > 0)
					return exQueue[exQueue.Length - 1].Message;
				else
					return "";
			} 
		}

		public ExceptionQueue MessageQueue
		{
			get
			{
				return exQueue;
			}
		}

		private void MessageEnqueued(Exception ex)
		{
			Console.WriteLine(ex.Message);
		}

		public void AddMessage(Exception ex)
		{
			exQueue.Add(ex);
		}

		private bool boolIsNew;
		/// <summary>
		/// NewRecord and IsNew read and write the same boolIsNew field, so setting either one
		/// changes both.
		/// </summary>
		public bool NewRecord
		{
			set{boolIsNew = value;}
			get{return boolIsNew;}
		}
		#endregion	

		private bool bDraft;
		/// <summary>
		/// Indicates whether this VAT transaction is a draft.
		/// </summary>
		public bool Draft{set{bDraft = value;} get{return bDraft;}}


		private string connectString;
		/// <summary>
		/// The database connection broker.
		/// </summary>
		public string ConnectionBroker{set{connectString = value;} get{return connectString;}}

		private int nInvoiceID;
		/// <summary>
		/// ID of the invoice details and transaction stored in the ledgers.
		/// </summary>
		public int InvoiceID{set{nInvoiceID = value;} get{return nInvoiceID;}}
		private int nInvoiceLine;
		/// <summary>
		/// ID of the invoice detail line that this VAT applies to.
		/// </summary>
		public int InvoiceLine{set{nInvoiceLine = value;} get{return nInvoiceLine;}}

		private bool bPessimist;
		public bool Pessimistic{set{bPessimist = value;} get{return bPessimist;}}
		private DateTime dtLastChange;
		public DateTime LastChange{set{dtLastChange = value;} get{return dtLastChange;}}

		
		private string sInvoiceRef;
		/// <summary>
		/// A human readable string that identifies this invoice.
		/// </summary>
		[DisplayPropertyCollection(true)]
		[TypedCollection(typeof(cVatTrans))]
		public string InvoiceReference{set{sInvoiceRef = value;} get{return sInvoiceRef;}}
		
		private BRAROZO.SME.Codes.cVATCode vatCode;
		/// <summary>
		/// The VAT rate applicable to this transaction.
		/// </summary>
		[DisplayPropertyCollection(true)]
		[TypedCollection(typeof(cVatTrans))]
		public BRAROZO.SME.Codes.cVATCode VATCode
		{
			get
			{
				// On first read this creates a code object on the stored connection string, so the
				// getter never returns null.
				if (vatCode == null)
					vatCode = new BRAROZO.SME.Codes.cVATCode(connectString);
				
				return vatCode;
			}
			set{vatCode = value;}
		}
		private double dInvVAT;
		/// <summary>
		/// The amount of VAT paid or charged on the invoice.
		/// </summary>
		[DisplayPropertyCollection(true)]
		[TypedCollection(typeof(cVatTrans))]
		public double InvVAT{set{dInvVAT = value;} get{return dInvVAT;}}
		private double dInvNet;
		/// <summary>
		/// The net (VAT excl) amount of the invoice.
		/// </summary>
		[DisplayPropertyCollection(true)]
		[TypedCollection(typeof(cVatTrans))]
		public double InvNet{set{dInvNet = value;} get{return dInvNet;}}
		private double dVATPaid;
		/// <summary>
		/// The amount of VAT ultimately settled.
		/// </summary>
		[DisplayPropertyCollection(true)]
		[TypedCollection(typeof(cVatTrans))]
		public double VATPaid{set{dVATPaid = value;} get{return dVATPaid;}}
		private double dNetPaid;
		/// <summary>
		/// The amount of the net value settled.
		/// </summary>
		[DisplayPropertyCollection(true)]
		[TypedCollection(typeof(cVatTrans))]
		public double NetPaid{set{dNetPaid = value;} get{return dNetPaid;}}
		private int nVatLedger;
		/// <summary>
		/// The ID of the Ledger Account where this transaction is stored.
		/// </summary>
		[DisplayPropertyCollection(true)]
		[TypedCollection(typeof(cVatTrans))]
		public int VatLedger{set{nVatLedger = value;} get{return nVatLedger;}}

		private DateTime dtPeriod;
		[DisplayPropertyCollection(true)]
		[TypedCollection(typeof(cVatTrans))]
		public DateTime Period{set{dtPeriod = value;} get{return dtPeriod;}}
		private DateTime dtTransDate;
		[DisplayPropertyCollection(true)]
		[TypedCollection(typeof(cVatTrans))]
		public DateTime TransDate{set{dtTransDate = value;} get{return dtTransDate;}}
		private string sReference;
		[DisplayPropertyCollection(true)]
		[TypedCollection(typeof(cVatTrans))]
		public string Reference{set{sReference = value;} get{return sReference;}}
		private string sBatchRef;
		[DisplayPropertyCollection(true)]
		[TypedCollection(typeof(cVatTrans))]
		public string BatchRef{set{sBatchRef = value;} get{return sBatchRef;}}
		private string sTransSource;
		[DisplayPropertyCollection(true)]
		[TypedCollection(typeof(cVatTrans))]
		public string TransSource{set{sTransSource = value;} get{return sTransSource;}}


		#region Business Object Methods
		public virtual int Save()
		{
			if(CurrentMode == EditingMode.Deleting)	return 0;
			
			int nVat = 0;
			try 
			{
				// Reading VATCode here creates a code object if none was set. Its Code must parse
				// as an integer; otherwise int.Parse throws and the failure is added to the
				// message queue below.
				if(VATCode != null) nVat = int.Parse(vatCode.Code);

				QueryLibLedger.SaveVATTrans
					(
					connectString,
					bDraft,
					IsNew,

					nInvoiceID,
					nInvoiceLine,
					sInvoiceRef,
					nVat,
					dInvVAT,
					dInvNet,
					dVATPaid,
					dNetPaid,
					nVatLedger,
					dtPeriod,
					dtTransDate,
					sReference,
					sBatchRef
					);
			}
			catch(Exception ex)
			{
				// Source is overwritten with the current short date and time plus this method's
				// name, giving text like "date time : BRAROZO.SME.Invoice.cVatTrans.Save()",
				// before the exception is queued.
				ex.Source = (DateTime.Now.ToShortDateString()) 
					+ " " + DateTime.Now.ToShortTimeString() 
					+ " : BRAROZO.SME.Invoice.cVatTrans.Save()";
				this.AddMessage(ex);
			}
			// Returns -1 whether the save succeeded or failed, so callers must inspect Message or
			// MessageQueue to detect an error.
			return -1;
		}

		/// <summary>
		/// Uses the caller's open connection and transaction, so the write joins the caller's unit
		/// of work, and committing or rolling back stays with the caller.
		/// </summary>
		public virtual int Save(OleDbConnection oleConnection, OleDbTransaction oleTransaction)
		{
			if(CurrentMode == EditingMode.Deleting)	return 0;
			
			int nVat = 0;
			try 
			{
				if(VATCode != null) nVat = int.Parse(vatCode.Code);

				QueryLibLedger.SaveVATTrans
					(
					oleConnection,
					oleTransaction,
					bDraft,
					IsNew,

					nInvoiceID,
					nInvoiceLine,
					sInvoiceRef,
					nVat,
					dInvVAT,
					dInvNet,
					dVATPaid,
					dNetPaid,
					nVatLedger,
					dtPeriod,
					dtTransDate,
					sReference,
					sBatchRef
					);
			}
			catch(Exception ex)
			{
				ex.Source = (DateTime.Now.ToShortDateString()) 
					+ " " + DateTime.Now.ToShortTimeString() 
					+ " : BRAROZO.SME.Invoice.cVatTrans.Save()";
				this.AddMessage(ex);
				// Unlike the connection-string overload, this one rethrows the exception after
				// queuing it, so the failure reaches the code that manages the transaction.
				throw ex;
			}
			return -1;
		}

		public virtual int Refresh()
		{
			return -1;
		}

		public virtual int Delete()
		{
			// In Deleting mode this returns 0; in every other mode, deleting through this object
			// throws.
			if(CurrentMode == EditingMode.Deleting)	return 0;
			
			throw new Exception("You cannot delete VAT transactions in this way!");
		}
		#endregion

		#region BUSINESS OBJECT INTERFACE
		private bool boolIsEditing;
		private bool hasChanged;

		public bool IsNew
		{
			get{return boolIsNew;}
			set{boolIsNew = value;}
		}

		public bool IsEditing
		{
			get{return boolIsEditing;}
			set{boolIsEditing = value;}
		}

		public bool HasChanged
		{
			get{return hasChanged;}
			set{hasChanged = value;}
		}

		/// <summary>
		/// Ends editing and marks the object changed, but leaves the BeginEdit snapshot in oldItem.
		/// </summary>
		public virtual void EndEdit()
		{
			IsEditing = false;
			hasChanged = true;
		}

		public virtual void CancelEdit()
		{
			// Acts only while editing. Fields not copied back here, such as Draft, InvoiceID,
			// InvoiceLine and TransSource, keep their edited values.
			if(IsEditing)
			{
				this.BatchRef = oldItem.BatchRef;
				this.InvNet = oldItem.InvNet;
				this.InvoiceReference = oldItem.InvoiceReference;
				this.InvVAT = oldItem.InvVAT;
				this.NetPaid = oldItem.NetPaid;
				this.Period = oldItem.Period;
				this.Reference = oldItem.Reference;
				this.TransDate = oldItem.TransDate;
				// The snapshot is a memberwise copy, so this restores the original cVATCode
				// reference, but changes made to that object's own state are not undone.
				this.VATCode = oldItem.VATCode;
				this.VatLedger = oldItem.VatLedger;
				this.VATPaid = oldItem.VATPaid;
				IsEditing = false;
				oldItem = null;
			}
		}

		private cVatTrans oldItem;

		public virtual void BeginEdit()
		{
			if(!IsEditing)
			{ 
				// MemberwiseClone makes a shallow copy: value fields and strings are preserved,
				// while reference fields such as the VAT code are shared with this object. The
				// IsEditing guard means a second BeginEdit keeps the first snapshot.
				oldItem = (cVatTrans)this.MemberwiseClone();
				IsEditing = true;
				hasChanged = true;
			}  
		}
		#endregion BUSINESS OBJECT INTERFFACE
	}
}
