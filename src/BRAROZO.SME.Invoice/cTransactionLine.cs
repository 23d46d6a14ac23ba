/*
 * Models one ledger line: its nominal account, base net, VAT and gross amounts, conversion rate,
 * VAT code and rate, currency and the VAT ledger it posts to. Save writes the line through
 * QueryLibInvoice and, for a new line, records a VAT transaction with amounts scaled by ConvRate.
 * One Save overload works inside the caller's connection and transaction and rethrows failures;
 * the other passes the connection string and only queues them. Refresh reloads the line by its
 * keys, Delete removes it unless a BeforeDelete handler cancels, and the IEditableObject members
 * snapshot and restore fields.
 */
using System;
using System.Data.OleDb;
using System.Runtime.CompilerServices;
using BRAROZO.SME.Ledger;
using BRAROZO.SME.Codes;

namespace BRAROZO.SME.Invoice
{
	[TypedCollection(typeof(cTransactionLine))]
	public class cTransactionLine : IObject, System.ComponentModel.IEditableObject
	{

		#region Delegates & Events

		public virtual event AfterSaveEventHandler AfterSave;
		public virtual event BeforeDeleteEventHandler BeforeDelete;

		private bool bCancelDelete;
		public bool CancelDelete
		{
			get{return bCancelDelete;}
			set{bCancelDelete = value;}
		}

		#endregion

		/// <summary>
		/// Null after the parameterless constructor. The lazy getters and every query use the value
		/// it holds at the moment of the call.
		/// </summary>
		string connectString;

		private DateTime dtLastChange;		// pessimistic concurrency control - for use with recurring invoices etc.
		private bool bPessimist;			// pessimistic concurrency control - for use with recurring invoices etc.

		#region Scalars

		/// <summary>
		/// Per-line queue. Save, Refresh and SaveVatTransaction add caught exceptions here, with
		/// Source set to a timestamp and the method name.
		/// </summary>
		private ExceptionQueue exQueue = new ExceptionQueue();

		public string ConnectionBroker
		{
			get{return connectString;}
			set{connectString = value;}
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

		#region Exceptions etc..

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

		#region Constructors
		/// <summary>
		/// Does not hook MessageEnqueued, so queued exceptions are not echoed. The posting ledger
		/// stays at its CashBook default and the connection string stays null.
		/// </summary>
		public cTransactionLine()
		{
			IsNew = true;
		}
		/// <summary>
		/// ledgerPosting becomes the ledger SaveVatTransaction posts to, unless the indicator code
		/// overrides it.
		/// </summary>
		public cTransactionLine(string connectBroker, VatLedger ledgerPosting) 
		{
			connectString = connectBroker;
			vatPostingLedger = ledgerPosting;
			MessageQueue.NewException += new ExceptionEnqueued(MessageEnqueued);
			IsNew = true;
		}
		public cTransactionLine(string connectBroker, VatLedger ledgerPosting, ExceptionEnqueued target) 
		{
			connectString = connectBroker;
			vatPostingLedger = ledgerPosting;
			MessageQueue.NewException += new ExceptionEnqueued(MessageEnqueued);
			MessageQueue.NewException += target;
			IsNew = true;
		}
		#endregion
		#region Overrides object

		/// <summary>
		/// Alias for InvoiceLine; both read and write nInvoiceLine.
		/// </summary>
		public int Key
		{
			get { return nInvoiceLine; }
			set{nInvoiceLine = value;}
		}

		private IndicatorCodeEnum m_IndicatorCode = 0;
		[TypedCollection(typeof(cTransactionLine)), DisplayPropertyCollection(true)]
		public IndicatorCodeEnum IndicatorCode 
		{
			get{return m_IndicatorCode;}
			set{m_IndicatorCode = value;}
		}

		private int nInvoiceID = 0;	
		public int InvoiceID
		{
			get { return nInvoiceID; }
			set{nInvoiceID = value;}
		}
		
		private int nInvoiceLine = 0;
		[TypedCollection(typeof(cTransactionLine)), DisplayPropertyCollection(true)]
		public int InvoiceLine
		{
			get { return nInvoiceLine; }
			set{nInvoiceLine = value;}
		}

		private cNominalAccount nominalAccount = null;
		[TypedCollection(typeof(cTransactionLine)), DisplayPropertyCollection(true)]
		public cNominalAccount NominalAccount
		{
			get 
			{
				if (nominalAccount == null)
					nominalAccount = new cNominalAccount(ConnectionBroker);
				return nominalAccount; 
			}
			set{nominalAccount = value;}
		}

		private double dBaseNet = 0;
		[TypedCollection(typeof(cTransactionLine)), DisplayPropertyCollection(true)]
		public double BaseNet
		{
			get { return dBaseNet; }
			set{dBaseNet = value;}
		}

		private double dBaseVat = 0;
		[TypedCollection(typeof(cTransactionLine)), DisplayPropertyCollection(true)]
		public double BaseVat
		{
			get { return dBaseVat; }
			set{dBaseVat = value;}
		}

		private double dBaseGross = 0;
		[TypedCollection(typeof(cTransactionLine)), DisplayPropertyCollection(true)]
		public double BaseGross
		{
			get { return dBaseGross; }
			set{dBaseGross = value;}
		}

		/// <summary>
		/// Starts at 1 so that amounts pass through unchanged; for example, BaseVat 20 gives InvVAT
		/// 20 until another rate is set.
		/// </summary>
		private double dConvRate = 1;
		[TypedCollection(typeof(cTransactionLine)), DisplayPropertyCollection(true)]
		public double ConvRate
		{
			get { return dConvRate; }
			set{dConvRate = value;}
		}

		private cVATCode vatCode = null;
		[TypedCollection(typeof(cTransactionLine)), DisplayPropertyCollection(true)]
		public cVATCode VATCode
		{
			get 
			{
				if (vatCode == null)
					vatCode = new cVATCode(connectString);
				return vatCode; 
			}
			// Each non-null assignment copies the code's Rate into VATRate, overwriting any rate
			// set directly. Assigning null keeps the old rate.
			set
			{
				vatCode = value;
				if (vatCode!=null)
					dblVATRate = vatCode.Rate;
			}
		}

		private double dblVATRate=0;
		[TypedCollection(typeof(cTransactionLine)), DisplayPropertyCollection(true)]
		public double VATRate
		{
			get{return dblVATRate;}
			set{dblVATRate = value;}
		}

		private cCurrencyCode currCode = null;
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



		/// <summary>
		/// Another name for IsNew.
		/// </summary>
		public bool NewLine
		{
			get { return IsNew; }
			set{IsNew = value;}
		}

		private VatLedger vatPostingLedger = VatLedger.CashBook;
		[TypedCollection(typeof(cTransactionLine)), DisplayPropertyCollection(true)]
		public VatLedger PostingLedger
		{
			get { return vatPostingLedger; }
			set{vatPostingLedger = value;}
		}

		private DateTime dtTransDate = DateTime.Now;
		[TypedCollection(typeof(cTransactionLine)), DisplayPropertyCollection(true)]
		public DateTime TransactionDate
		{
			get { return dtTransDate; }
			set{dtTransDate = value;}
		}
		
		private bool bOpeningBalance = false;
		[TypedCollection(typeof(cTransactionLine)), DisplayPropertyCollection(true)]
		public bool OpeningBalance
		{
			get { return bOpeningBalance; }
			set{bOpeningBalance = value;}
		}

		/// <summary>
		/// When false, Save skips the VAT transaction, except for NotTaxable lines, which still get
		/// one while new.
		/// </summary>
		private bool bSaveVATTrans = true;
		public bool SaveVATTrans
		{
			get{return bSaveVATTrans;}
			set{bSaveVATTrans = value;}
		}
		#endregion
		#region Functions
		/// <summary>
		/// The three lookups read the backing fields, not the lazy getters. A line whose account,
		/// currency or VAT code was never touched therefore saves 0, an empty string and 0, and no
		/// objects are created.
		/// </summary>
		public virtual int Save() 
		{
			int result = 0;
			int accountNo = 0;
			string sCurrCode = "";
			int VatCode = 0;

			if (this.nominalAccount != null)
				accountNo = this.nominalAccount.AccountID;
			if (this.currCode != null)
				sCurrCode = this.currCode.CurrencyCode;
			if (this.vatCode != null)
				VatCode = int.Parse(this.vatCode.Code); 
			
			try 
			{
				// Runs before LastChange is stamped. If it throws, the catch below queues the
				// exception and no row is written.
				CheckForNewer();

				LastChange = DateTime.Now;
				result = QueryLibInvoice.SaveInvoiceLine(connectString, IsNew, nInvoiceID, nInvoiceLine, accountNo, dBaseNet, dBaseVat, dBaseGross,
					dConvRate, VatCode, VATRate, sCurrCode, IndicatorCode);

				// For NotTaxable lines, BaseVat holds BaseNet times the rate only while the VAT
				// transaction is written, then goes back to 0. For example, BaseNet 100 at VATRate
				// 20 records VAT 20 while the line keeps 0. The line row was already written
				// before this step.
				if (SaveVATTrans || IndicatorCode==IndicatorCodeEnum.NotTaxable)
				{
					if (IndicatorCode==IndicatorCodeEnum.NotTaxable)
						BaseVat = BaseNet * (VATRate/100);

					// VAT transactions are written only for new lines; saving an existing line
					// again updates the line row alone.
					if (IsNew)
						SaveVatTransaction();

					if (IndicatorCode==IndicatorCodeEnum.NotTaxable)
						BaseVat = 0;
				}
			}
			catch(System.Exception e)
			{
				// Failures are queued, not rethrown. The code after the catch still runs, so
				// AfterSave fires and IsNew and HasChanged are cleared even when the write failed.
				e.Source = DateTime.Now.ToShortDateString() + " " + 
					DateTime.Now.ToShortTimeString() + " : " +
					"BRAROZO.SME.Invoice.cTransactionLine" +
					".Save()";

				AddMessage(e);
			}

			if (AfterSave != null)
				AfterSave(this);

			IsNew = false;
			HasChanged = false;
			// Returns the header's InvoiceID, not the result of SaveInvoiceLine.
			return nInvoiceID;

		}
		/// <summary>
		/// Same steps as Save(), but run inside the caller's connection and transaction. A failure
		/// is queued and rethrown, so AfterSave and the flag resets are skipped.
		/// </summary>
		public virtual int Save(System.Data.OleDb.OleDbConnection oleConnection, System.Data.OleDb.OleDbTransaction oleTransaction) 
		{
			int result = 0;
			int accountNo = 0;
			string sCurrCode = "";
			int VatCode = 0;

			if (this.nominalAccount != null)
				accountNo = this.nominalAccount.AccountID;
			if (this.currCode != null)
				sCurrCode = this.currCode.CurrencyCode;
			if (this.vatCode != null)
				VatCode = int.Parse(this.vatCode.Code); 
			
			try 
			{
				CheckForNewer();

				LastChange = DateTime.Now;
				result = QueryLibInvoice.SaveInvoiceLine(oleConnection, oleTransaction, IsNew, nInvoiceID, nInvoiceLine, accountNo, dBaseNet, dBaseVat, dBaseGross,
					dConvRate, VatCode, VATRate, sCurrCode, IndicatorCode);

				if (SaveVATTrans || IndicatorCode==IndicatorCodeEnum.NotTaxable)
				{
					if (IndicatorCode==IndicatorCodeEnum.NotTaxable)
					{
						BaseVat = BaseNet * (VATRate/100);
						// In this overload a NotTaxable line also switches its posting ledger to
						// VatControlAccountRC, and that setting remains after the save.
						vatPostingLedger = VatLedger.VatControlAccountRC;
					}

					if (IsNew)
						SaveVatTransaction(oleConnection, oleTransaction);

					if (IndicatorCode==IndicatorCodeEnum.NotTaxable)
						BaseVat = 0;
				}
			}
			catch(System.Exception e)
			{
				e.Source = DateTime.Now.ToShortDateString() + " " + 
					DateTime.Now.ToShortTimeString() + " : " +
					"BRAROZO.SME.Invoice.cTransactionLine" +
					".Save()";

				AddMessage(e);

				throw (e);
			}

			if (AfterSave != null)
				AfterSave(this);

			IsNew = false;
			HasChanged = false;
			return nInvoiceID;

		}
		/// <summary>
		/// Loads by nInvoiceID and nInvoiceLine. When no row comes back the fields keep their
		/// values, but IsNew and HasChanged are still cleared.
		/// </summary>
		public virtual int Refresh() 
		{
			System.Data.OleDb.OleDbDataReader result = QueryLibInvoice.SelectInvoiceLine(connectString, nInvoiceID, nInvoiceLine);

			try
			{

				if (result != null && result.Read())
				{		
					nInvoiceID = int.Parse(result[Resource.InvoiceID].ToString());
					nInvoiceLine = int.Parse(result[Resource.InvoiceLine].ToString());
					dBaseNet = double.Parse(result[Resource.BaseNet].ToString());
					dBaseVat = double.Parse(result[Resource.BaseVat].ToString());
					dBaseGross = double.Parse(result[Resource.BaseGross].ToString());
					dConvRate = double.Parse(result[Resource.ConvRate].ToString());
					// These go through the lazy getters, which create the objects when absent, and
					// set only their identifying property. Setting VATCode.Code bypasses the
					// VATCode setter, so VATRate comes only from the stored value read on the next
					// line.
					NominalAccount.AccountID = int.Parse(result[Resource.NominalID].ToString());
					VATCode.Code = result[Resource.VATCode].ToString();
					dblVATRate = double.Parse(result[Resource.VATRate].ToString());
					CurrCode.CurrencyCode = result[Resource.CurrCode].ToString();
					IndicatorCode = (IndicatorCodeEnum)result[Resource.IndCode];
				}
				
				if (result != null && !result.IsClosed) result.Close();
			}
			catch (System.Exception e)
			{
				e.Source = DateTime.Now.ToShortDateString() + " " + 
					DateTime.Now.ToShortTimeString() + " : " +
					"BRAROZO.SME.Invoice.cTransactionLine" +
					".Refresh()";

				AddMessage(e);
			}

			IsNew = false;
			HasChanged = false;

			return nInvoiceLine;
		}
		public virtual int Delete()
		{
			// BeforeDelete handlers can set CancelDelete to stop the delete. The flag is not reset
			// here, so it stays set for later calls.
			if (this.BeforeDelete != null)
				this.BeforeDelete(this);

			if (!this.CancelDelete)
			{
				// The keys are copied before being zeroed, so the delete still targets the stored
				// row while the object no longer carries its identity.
				int invoiceID = InvoiceID;
				int invoiceLine = InvoiceLine;

				InvoiceID = 0;
				InvoiceLine = 0;

				return QueryLibInvoice.DeleteLine(ConnectionBroker, invoiceID, invoiceLine);
			}
			else
				return 0;
		}
		#endregion

		#region Overrides line
		/// <summary>
		/// Runs only when the line has a header ID and Pessimistic is set. A fresh line for the
		/// same InvoiceID is refreshed, and an exception is thrown when its LastChange is later
		/// than the current clock.
		/// </summary>
		private void CheckForNewer()
		{
			if (InvoiceID != 0 && Pessimistic) 
			{
				cTransactionLine dirty=new cTransactionLine(ConnectionBroker, PostingLedger);
				dirty.InvoiceID = this.InvoiceID;
				dirty.ConnectionBroker = ConnectionBroker;
				dirty.Refresh();
				if (dirty.LastChange.CompareTo(DateTime.Now)>0)  // oh no it has!
					throw new Exception("A newer version of this invoice line exists in database");
			}
		}

		/// <summary>
		/// With a net amount: 100 at ConvRate 1 and rate 20 gives 20.00. With only a gross amount,
		/// VAT is gross minus gross divided by 1 plus the rate: 120 at 20 gives 120 - 100.00 =
		/// 20.00. Each result is rounded to 2 places.
		/// </summary>
		public virtual double DefaultVatAmount
		{
			get
			{
				if (VATCode != null)
					if (BaseNet != 0)
						return Math.Round(BaseNet * ConvRate * (VATCode.Rate / 100), 2);
					else
						return Math.Round(BaseGross * ConvRate - Math.Round(((BaseGross * ConvRate) / ((VATCode.Rate / 100) + 1)),2),2);
				else
					return 0;
			}
		}
		#endregion
		#region Vat transactions
		/// <summary>
		/// Builds the VAT record in base currency by multiplying net and VAT by dConvRate; BaseVat
		/// 20 at rate 1.5 gives InvVAT 30. Exempt lines post to CreditControl and all others to the
		/// line's ledger. With a null vatCode the NullReferenceException is caught and queued.
		/// </summary>
		protected void SaveVatTransaction()
		{
			try
			{
				cVatTrans VatTrans = new cVatTrans(connectString);
				VatTrans.VATCode.Code = vatCode.Code;
				VatTrans.InvVAT = this.dBaseVat * this.dConvRate;
				VatTrans.InvNet = this.dBaseNet * this.dConvRate;

				if (IndicatorCode == IndicatorCodeEnum.Exempt)
					VatTrans.VatLedger = (int)VatLedger.CreditControl;
				else
					VatTrans.VatLedger = (int)vatPostingLedger;

				VatTrans.NewRecord = true;
				VatTrans.InvoiceID = this.InvoiceID;
				VatTrans.TransDate = this.TransactionDate;
				VatTrans.InvoiceLine = nInvoiceLine;
				VatTrans.Save();
			}
			catch (System.Exception e)
			{
				e.Source = DateTime.Now.ToShortDateString() + " " + 
					DateTime.Now.ToShortTimeString() + " : " +
					"BRAROZO.SME.Invoice.cTransactionLine" +
					".SaveVatTransaction()";

				AddMessage(e);
			}

		}

		/// <summary>
		/// Same record, but saved inside the caller's connection and transaction; a failure is
		/// queued and then rethrown.
		/// </summary>
		protected void SaveVatTransaction(System.Data.OleDb.OleDbConnection oleConnection, System.Data.OleDb.OleDbTransaction oleTransaction)
		{
			try
			{
				cVatTrans VatTrans = new cVatTrans(connectString);
				VatTrans.VATCode.Code = vatCode.Code;
				VatTrans.InvVAT = this.dBaseVat * this.dConvRate;
				VatTrans.InvNet = this.dBaseNet * this.dConvRate;

				if (IndicatorCode == IndicatorCodeEnum.Exempt)
					VatTrans.VatLedger = (int)VatLedger.CreditControl;
				else
					VatTrans.VatLedger = (int)vatPostingLedger;

				VatTrans.NewRecord = true;
				VatTrans.InvoiceID = this.InvoiceID;
				VatTrans.TransDate = this.TransactionDate;
				VatTrans.InvoiceLine = nInvoiceLine;
				VatTrans.Save(oleConnection, oleTransaction);
			}
			catch (System.Exception e)
			{
				e.Source = DateTime.Now.ToShortDateString() + " " + 
					DateTime.Now.ToShortTimeString() + " : " +
					"BRAROZO.SME.Invoice.cTransactionLine" +
					".SaveVatTransaction()";

				AddMessage(e);

				throw (e);
			}

		}
		#endregion

		#region IEditable
		/// <summary>
		/// Every constructor sets it true. Save and Refresh clear it, and Save writes a VAT
		/// transaction only while it is true.
		/// </summary>
		private bool boolIsNew=true;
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
		public bool HasChanged
		{
			get{return hasChanged;}
			set{hasChanged = value;}
		}
		/// <summary>
		/// Commits by leaving edit mode. The snapshot stays referenced until the next BeginEdit
		/// replaces it.
		/// </summary>
		public virtual void EndEdit()
		{
			IsEditing = false;
			hasChanged = true;
		}
		private cTransactionLine oldItem = null;
		/// <summary>
		/// Does nothing outside edit mode. Restoring VATCode goes through its setter, so VATRate is
		/// reset from the old code's Rate. InvoiceID, OpeningBalance and SaveVATTrans keep their
		/// edited values, and HasChanged stays true.
		/// </summary>
		public virtual void CancelEdit()
			// Reverses the changes made to an object 
		{
			if (IsEditing)
			{
				InvoiceLine = oldItem.InvoiceLine;
				BaseGross = oldItem.BaseGross;
				BaseNet = oldItem.BaseNet;
				BaseVat = oldItem.BaseVat;
				ConvRate = oldItem.ConvRate;
				CurrCode = oldItem.CurrCode;
				NominalAccount = oldItem.NominalAccount;
				VATCode = oldItem.VATCode;
				TransactionDate = oldItem.TransactionDate;
				PostingLedger = oldItem.PostingLedger;
				IndicatorCode = oldItem.IndicatorCode;

				IsEditing = false;
				oldItem = null;
			}

		}
		public virtual void BeginEdit()
		{
			if (!IsEditing)
			{
				// A shallow copy taken only on the first call. Account, VAT code and currency
				// objects are shared with the snapshot, not copied.
				oldItem = (cTransactionLine)this.MemberwiseClone();
				IsEditing = true;
				hasChanged = true;
			}
		}
		#endregion
	}
}
