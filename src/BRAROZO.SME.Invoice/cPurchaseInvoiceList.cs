/*
 * Loads, totals and saves purchase invoices and their lines through QueryLibInvoice readers and
 * save calls. cTransactionLineList fills itself from one invoice's line rows and saves the lines
 * that changed. cPurchaseInvoice loads its lines and supplier when first read, writes its header
 * row first and then each non-zero line under the returned invoice ID, and derives an EC-service
 * flag from the lines' indicator codes. cPurchaseInvoiceList builds many invoices from one reader
 * for several selections and finds one by contact, net value and date. Invoices can carry a
 * caller's connection and transaction so reads and saves join that transaction.
 */
using System;
using System.Data.OleDb;
using System.Collections;
using BRAROZO.SME.Contact;
using BRAROZO.SME.Period;

namespace BRAROZO.SME.Invoice
{
    /// <summary>
    /// Holds the lines of one invoice as cTransactionLine objects; Populate loads them and Update
    /// writes back the changed ones.
    /// </summary>
    public class cTransactionLineList : cSMEBindingList
    {
        #region Local Variables
        // Private variables
        private		string connectString = "";
		private		cTransactionLine currentInstance = null;
        #endregion

        public cTransactionLineList() : base(typeof(cTransactionLine))
		{
		}

		public void Populate(string connectBroker, int nInvoiceID, VatLedger ledgerVat)
		{
			Populate(connectBroker, null, null, nInvoiceID, ledgerVat);
		}
		
		/// <summary>
		/// Clears the list, then reads one row per line of the given invoice, passing the
		/// connection and transaction through so the read can run inside a caller's transaction; a
		/// null reader leaves the list empty. Each column goes through ToString and then Parse, so
		/// a DBNull column becomes an empty string and the parse throws.
		/// </summary>
		public void Populate(string connectBroker, OleDbConnection oleConnection, OleDbTransaction oleTransaction, int nInvoiceID, VatLedger ledgerVat)
		{
			OleDbDataReader dr = QueryLibInvoice.SelectManualInvoiceLines(connectBroker, oleConnection, oleTransaction, nInvoiceID);

			this.Clear();
			if(dr != null)
			{
				// A fresh line object exists before the first row and is replaced after each Add,
				// so every row ends up in its own instance; the one left after the last row is
				// discarded.
				cTransactionLine trLine = new cTransactionLine(connectBroker, ledgerVat);
				while (dr.Read())
				{
					trLine.InvoiceID = int.Parse(dr[Resource.InvoiceID].ToString());
					trLine.InvoiceLine = int.Parse(dr[Resource.InvoiceLine].ToString());
					trLine.BaseNet = double.Parse(dr[Resource.BaseNet].ToString());
					trLine.BaseVat = double.Parse(dr[Resource.BaseVat].ToString());
					trLine.BaseGross = double.Parse(dr[Resource.BaseGross].ToString());
					trLine.ConvRate = double.Parse(dr[Resource.ConvRate].ToString());
					trLine.NominalAccount.AccountID = int.Parse(dr[Resource.NominalID].ToString());
					trLine.VATCode.Code = dr[Resource.VATCode].ToString();
					trLine.VATRate = double.Parse(dr[Resource.VATRate].ToString());
					trLine.CurrCode.CurrencyCode = dr[Resource.CurrCode].ToString();
					// The indicator column is cast rather than parsed, so the value must come back
					// boxed as the enum or its underlying integer type, or the cast throws
					// InvalidCastException.
					trLine.IndicatorCode = (BRAROZO.SME.Codes.IndicatorCodeEnum)dr[Resource.IndCode];
					
					this.Add(trLine);
					trLine = new cTransactionLine(connectBroker, ledgerVat);
				}
			}
			// Closes the reader only when one was returned and it is still open.
			if( dr != null && !dr.IsClosed )
				dr.Close();

		}

		/// <summary>
		/// Reads without a connection or transaction; a row that fails to parse is written to the
		/// console and skipped while the loop goes on. The reader passed in is returned as given.
		/// </summary>
		public OleDbDataReader Populate(string connectBroker, int nInvoiceID, VatLedger ledgerVat, OleDbDataReader pObjReader)
		{
			OleDbDataReader dr = QueryLibInvoice.SelectManualInvoiceLines(connectBroker, nInvoiceID);
			cTransactionLine trLine = new cTransactionLine(connectBroker, ledgerVat);

			this.Clear();
			if(dr != null)
				while( dr.Read() )
				{
					try
					{
						trLine.InvoiceID = int.Parse(dr[Resource.InvoiceID].ToString());
						trLine.InvoiceLine = int.Parse(dr[Resource.InvoiceLine].ToString());
						trLine.BaseNet = double.Parse(dr[Resource.BaseNet].ToString());
						trLine.BaseVat = double.Parse(dr[Resource.BaseVat].ToString());
						trLine.BaseGross = double.Parse(dr[Resource.BaseGross].ToString());
						trLine.ConvRate = double.Parse(dr[Resource.ConvRate].ToString());
						trLine.NominalAccount.AccountID = int.Parse(dr[Resource.NominalID].ToString());
						trLine.VATCode.Code = dr[Resource.VATCode].ToString();
						trLine.VATRate = double.Parse(dr[Resource.VATRate].ToString());
						trLine.CurrCode.CurrencyCode = dr[Resource.CurrCode].ToString();
						trLine.IndicatorCode = (BRAROZO.SME.Codes.IndicatorCodeEnum)dr[Resource.IndCode];
						
						this.Add(trLine);
					}
					catch(Exception err)
					{
						Console.WriteLine(err.Message);
					}
				}//while( dr.Read() )

			if( dr != null && !dr.IsClosed )
				dr.Close();

			return pObjReader;
		}

		/// <summary>
		/// Saves only lines whose HasChanged is set, one by one in index order and with no shared
		/// transaction. A line with an empty ConnectionBroker first takes the list's connection
		/// string, so lines built without one can still be saved.
		/// </summary>
		public void Update()
		{
			for(int i = 0; i < Count; i++)
			{
				if(((cTransactionLine)this[i]).HasChanged)
				{
					if(((cTransactionLine)this[i]).ConnectionBroker == "")
						((cTransactionLine)this[i]).ConnectionBroker = connectString;

					((cTransactionLine)this[i]).Save();
				}
			}
		}

        #region Public Properties
        public string ConnectionBroker
		{
			get {return this.connectString;}
			set {this.connectString = value;}
		}

		public cTransactionLine Instance
		{
			get { return currentInstance; }
			set { currentInstance = value; }
		}
        #endregion
    }

    /// <summary>
    /// A purchase invoice: its contact is always a supplier, its lines post to the purchase VAT
    /// ledger, and it adds EC-service handling to totalling and saving.
    /// </summary>
    [DisplayPropertyCollection(true), TypedCollection(typeof(cTransaction))]
    public class cPurchaseInvoice : cTransaction
    {
        #region Local Variables
        // Private variables
		private		bool bIsECService = false;
		private		cSupplier supplier = null;
        #endregion

        #region Event Declarations
        //Publish the events
        override public event AfterSaveEventHandler AfterSave;
        override public event BeforeDeleteEventHandler BeforeDelete;
        #endregion

        #region Constructors
		public cPurchaseInvoice() : base(){}
		public cPurchaseInvoice(string connectBroker) : base(connectBroker){}
		public cPurchaseInvoice(string connectBroker, ExceptionEnqueued target) : base(connectBroker, target){}
		/// <summary>
		/// Takes the connection string from the open connection and keeps the connection and
		/// transaction, so later Lines, Refresh and Save calls read inside that transaction.
		/// </summary>
		public cPurchaseInvoice(OleDbConnection oleConnection, OleDbTransaction oleTransaction, ExceptionEnqueued target) : base(oleConnection.ConnectionString, target)
		{
			if ( null != oleConnection )
				ConnectionBroker = oleConnection.ConnectionString;
			
			this.OleConnection = oleConnection;
			this.OleTransaction = oleTransaction;
		}

		public cPurchaseInvoice(string connectBroker, OleDbConnection oleConnection, OleDbTransaction oleTransaction, ExceptionEnqueued target) : base(connectBroker, target)
		{
			this.ConnectionBroker = connectBroker;
			this.OleConnection = oleConnection;
			this.OleTransaction = oleTransaction;
		}
        #endregion

        #region Public Properties
        [DisplayPropertyCollection(true), TypedCollection(typeof(cTransaction))]
		public bool IsECService
		{
			get{return bIsECService;}
			set{bIsECService = value;}
		}

		[TypedCollection(typeof(cTransaction)), DisplayPropertyCollection(true)]
		public override BRAROZO.SME.Contact.cContact Contact 
		{
			// Creates an empty supplier on first read, so Contact is never null and callers can
			// set ContactID on it directly, as Refresh and the list loader do.
			get 
			{
				if( supplier == null ) 
					supplier = new BRAROZO.SME.Contact.cSupplier(ConnectionBroker);
				
				return supplier; 
			}
			// A null value is ignored and keeps the current supplier; any contact that is not a
			// cSupplier throws ArgumentException, which keeps the cast to cSupplier in Refresh
			// valid.
			set
			{ 
				if ( null != value )
				{
					if ( value is cSupplier )
						supplier = (BRAROZO.SME.Contact.cSupplier)value;
					else
						throw new ArgumentException("The contact for a purchase invoice MUST be a supplier");
				}
			}
		}
		
		public override cTransactionLineList Lines 
		{
			// Loads lines from the database whenever the list is empty, using the stored
			// connection and transaction; an invoice that has no lines queries again on every
			// read, and a new invoice with InvoiceID 0 queries for ID 0.
			get 
			{ 
				if (base.Lines == null) base.Lines = new cTransactionLineList();
				if (base.Lines.Count == 0) base.Lines.Populate(ConnectionBroker, OleConnection, OleTransaction, this.InvoiceID, VatLedger.Purchase); 
				
				return base.Lines; 
			}
			set { base.Lines = value; }
		}
		
		public override cNarrative Narrative 
		{
			// Creates the narrative collection on first read, so Save and the list loader can add
			// to it without a null check.
			get 
			{
				if (base.Narrative == null)
				{
					base.Narrative = new cNarrative();
					PopulateNarratives(ConnectionBroker);
				}
				return base.Narrative; 
			}
			set { base.Narrative = value; }
		}
        #endregion

        #region Private Methods
        private void PopulateNarratives(string connectBroker)
		{
		}

        /// <summary>
        /// Appends each narrative row's Body and Title as a note without clearing existing notes,
        /// so calling it twice duplicates them.
        /// </summary>
        private void PopulateNarratives(string connectBroker, OleDbConnection oleConnection, OleDbTransaction oleTransaction)
        {
            //select the narratives associated with this invoice
            OleDbDataReader dr = QueryLibInvoice.SelectNarratives(connectBroker, oleConnection, oleTransaction, this.InvoiceID);
            if (dr != null)
                while (dr.Read())
                {
                    cNote note = new cNote();
                    note.Narrative = dr["Body"].ToString();
                    note.Title = dr["Title"].ToString();

                    this.Narrative.Add(note);
                }
            if (dr != null && !dr.IsClosed)
                dr.Close();

        }
        #endregion

        #region Public Methods
        /// <summary>
        /// Uses IsECService as it stands and does not recompute it; Save and Refresh set it.
        /// Example: for an EC service invoice with line VAT 20.00 and 5.00, a base total of 25.00
        /// drops to 0.00 once both are subtracted; for other invoices the loop changes nothing.
        /// </summary>
        override public void TotalInvoice()
		{
			base.TotalInvoice();

            //TotalInvoice sets the total vat based 
            //upon the vatRate of the line.  For an
            //EC service invoice the reverse charge
            //means that the total invoice vat must
            //remain zero, so the VAT of each line
            //is removed again.
            for( int i = 0; i < base.Lines.Count; i++)
                if( IsECService ) 
                    BaseVatTotal -= ((cTransactionLine)Lines[i]).BaseVat;
		}

		/// <summary>
		/// Writes the header first because SaveInvoice returns the invoice ID the lines need; an
		/// InvoiceID of 0 marks a new invoice. Errors are recorded through AddMessage and not
		/// rethrown, and AfterSave still fires and IsNew and HasChanged are still cleared, so
		/// callers learn of a failure only from the recorded messages.
		/// </summary>
		override public int Save()
		{
			cPeriod period = new cPeriod(ConnectionBroker);
			cTransactionLine trLine = new cTransactionLine(ConnectionBroker, VatLedger.Purchase);
            
			try
			{
				//Check that no one else has changed the record since we last got it
				CheckForNewer();
				// Stamped before the header save so the new time is written with the row.
				this.LastChange = System.DateTime.Now;

				if( this.InvoiceID == 0)
					this.IsNew = true;
				else
					this.IsNew = false;

				//this saves the summary to the database
				this.InvoiceID = 
					QueryLibInvoice.SaveInvoice(ConnectionBroker, this.InvoiceID, this.Contact.ContactID,
												this.TransDate, this.UserRef, this.Reference, 
												this.Type, this.SubType, this.BasePaid, 
												this.BaseInvoiceNet, this.BaseVatTotal, this.BaseInvoiceTotal, 
												this.ConvRate, this.CurrCode.CurrencyCode, this.Status, 
												this.TransactionNumber, 0, this.Recurring, this.Ongoing, 
												this.PeriodID, this.Matched, this.LastChange);
				
				// Runs after the header is saved and before the lines; an Invalid or Unassigned
				// result throws into the catch below, so the lines and note are not written
				// although the header row already is.
				this.SetECPurchaseFlag();

				for( int i = 0; i < Lines.Count; i++ )
				{
					trLine = (cTransactionLine)Lines[i];

					if( trLine.BaseGross != 0 || trLine.BaseNet != 0 )
					{		
						// An opening-balance credit invoice marks every line it saves as an
						// opening balance.
						if( this.Type == (int)InvoiceType.OpeningBalCred)
							trLine.OpeningBalance = true;
	
						trLine.InvoiceID = InvoiceID;
						trLine.InvoiceLine = i;
						// Each line follows the header's new-or-existing state, so lines are
						// inserted or updated along with it.
						trLine.IsNew = IsNew;
						trLine.TransactionDate = TransDate;

						trLine.PostingLedger = VatLedger.Purchase; 
						trLine.ConnectionBroker = this.ConnectionBroker;

						// Held invoices (status 1) never post VAT; otherwise an opening-balance
						// line posts only under cash accounting, and any other line keeps whatever
						// SaveVATTrans it already had.
						if( Status == 1 ) //held
							trLine.SaveVATTrans = false; //held invoices are not posted to the VAT Ledger
						else
							if( trLine.OpeningBalance ) 
								if( CashAccounting )
									trLine.SaveVATTrans = true;
								else
									trLine.SaveVATTrans = false;
						
						trLine.Save(); //saves the lines to the database
					} // if( trLine.BaseGross != 0 ) 
				}

				//Add a note (if any exist)
				if(this.IsNew)
				{
					// Only on the first save is a note written, and only from the first narrative
					// entry; later saves do not update it.
					cNote note = new cNote();

					note = new cNote();
					if(this.Narrative.Count > 0 )
					{
						 note = (cNote)this.Narrative[0];
						QueryLibInvoice.SaveNote(ConnectionBroker, this.InvoiceID, note.Title, note.Narrative, QueryLibInvoice.NarrativeType.NarrativeInvoice);
					}
				}
			}
			catch(Exception err)
			{
				err.Source = DateTime.Now.ToShortDateString() + " " + DateTime.Now.ToShortTimeString() + " : BRAROZO.SME.Invoice.cPurchaseInvoice.Save()";
				AddMessage(err);
			}

			//Raise the AfterSave event
			if (AfterSave != null) AfterSave(this);

			IsNew = false;
			HasChanged = false;
			return InvoiceID;
		}

		/// <summary>
		/// Sends the header, lines and note through the caller's connection and transaction, and
		/// records and then rethrows any error so the caller can roll back. Unlike Save(), it does
		/// not call SetECPurchaseFlag, so no EC validation error stops it.
		/// </summary>
		public int Save(OleDbConnection oleConnection, OleDbTransaction oleTransaction)
		{
			cTransactionLine trLine = null;
            
			try
			{
				//Check that no one else has changed the record since we last got it
				CheckForNewer();
				this.LastChange = System.DateTime.Now;

				if( this.InvoiceID == 0)
					this.IsNew = true;
				else
					this.IsNew = false;

				//this saves the summary to the database
				this.InvoiceID = 
					QueryLibInvoice.SaveInvoice(oleConnection, oleTransaction, InvoiceID, this.Contact.ContactID,
												this.TransDate, this.UserRef, this.Reference, 
												this.Type, this.SubType, this.BasePaid, 
												this.BaseInvoiceNet, this.BaseVatTotal, this.BaseInvoiceTotal, 
												this.ConvRate, this.CurrCode.CurrencyCode, this.Status, 
												this.TransactionNumber, 0, this.Recurring, this.Ongoing, 
												this.PeriodID, this.Matched, this.LastChange);

                for (int i = 0; i < Lines.Count; i++)
                {
                    trLine = (cTransactionLine)Lines[i];
                    
                    if( trLine.BaseGross != 0 || trLine.BaseNet != 0 )
					{		
						if( this.Type == (int)InvoiceType.OpeningBalCred)
							trLine.OpeningBalance = true;
	
						trLine.InvoiceID = InvoiceID;
						trLine.InvoiceLine = i;
						trLine.IsNew = IsNew;
						trLine.TransactionDate = TransDate;

						trLine.PostingLedger = VatLedger.Purchase; 
						trLine.ConnectionBroker = this.ConnectionBroker;

						if( Status == 1 ) //held
							trLine.SaveVATTrans = false; //held invoices are not posted to the VAT Ledger
						else
							if( trLine.OpeningBalance ) 
								if( CashAccounting )
									trLine.SaveVATTrans = true;
								else
									trLine.SaveVATTrans = false;
						
						trLine.Save(oleConnection, oleTransaction); //saves the lines to the database
					} // if( trLine.BaseGross != 0 ) 
				}
				
				//Add a note (if any exist)
				if(this.IsNew)
				{
					cNote note = new cNote();

					note = new cNote();
					if(this.Narrative.Count > 0 )
					{
						 note = (cNote)this.Narrative[0];
						QueryLibInvoice.SaveNote(oleConnection, oleTransaction, this.InvoiceID, note.Title, note.Narrative, QueryLibInvoice.NarrativeType.NarrativeInvoice);
					}
				}
			}
			catch(Exception err)
			{
				err.Source = DateTime.Now.ToShortDateString() + " " + DateTime.Now.ToShortTimeString() + " : BRAROZO.SME.Invoice.cPurchaseInvoice.Save()";
				AddMessage(err);
                throw err;
			}

			//Raise the AfterSave event
			if (AfterSave != null) AfterSave(this);

			IsNew = false;
			HasChanged = false;
			return InvoiceID;
		}
        
        /// <summary>
        /// Reloads with the connection and transaction stored on the invoice.
        /// </summary>
        override public int Refresh()
        {
            return Refresh(OleConnection, OleTransaction);
        }

		/// <summary>
		/// Reloads the header, supplier, lines and EC flag for the current InvoiceID, in that
		/// order. If no row is found the header fields keep their values, but the supplier and
		/// lines are still refreshed. Errors, including an EC validation failure, are recorded and
		/// not rethrown, and IsNew and HasChanged are cleared either way.
		/// </summary>
		override public int Refresh(OleDbConnection oleConnection, OleDbTransaction oleTransaction)
		{
			try
			{
				//select the actual invoice  (to get the InvoiceID, Batch, header information)
                OleDbDataReader dr = QueryLibInvoice.SelectPurchaseInvoice(ConnectionBroker, oleConnection, oleTransaction, this.InvoiceID);
				if(dr != null && dr.Read())
				{
					Ongoing = bool.Parse(dr[Resource.Ongoing].ToString());
					Recurring = bool.Parse(dr[Resource.Recurring].ToString());
					this.InvoiceID = int.Parse(dr[Resource.InvoiceID].ToString());
					ConvRate = double.Parse(dr[Resource.ConvRate].ToString());
					BasePaid = double.Parse(dr[Resource.BasePaid].ToString());
					BaseInvoiceNet = double.Parse(dr[Resource.BaseTotalNet].ToString());
					BaseInvoiceTotal = double.Parse(dr[Resource.BaseTotalGross].ToString());
					BaseVatTotal = double.Parse(dr[Resource.BaseTotalVAT].ToString());
					TransDate = DateTime.Parse(dr[Resource.TransDate].ToString());
					Status = int.Parse(dr[Resource.Status].ToString());
					CurrCode.CurrencyCode = dr[Resource.CurrCode].ToString();
					Contact.ContactID = int.Parse(dr[Resource.ContactID].ToString());
					Reference = dr[Resource.Reference].ToString();
					Type = int.Parse(dr[Resource.Type].ToString());
					SubType = int.Parse(dr[Resource.SubType].ToString());
					// PurchTrans is used when it is non-zero; otherwise the number comes from
					// SalesTrans. Example: PurchTrans 0 and SalesTrans 57 give TransactionNumber
					// 57.
					if(int.Parse(dr[Resource.PurchTrans].ToString()) != 0)
					{
						TransactionNumber = int.Parse(dr[Resource.PurchTrans].ToString());
					}
					else
					{
						TransactionNumber = int.Parse(dr[Resource.SalesTrans].ToString());
					}
					UserRef = dr[Resource.UserRef].ToString();
					PeriodID = int.Parse(dr[Resource.PeriodID].ToString());
					Matched = bool.Parse(dr[Resource.Matched].ToString());
					// A DBNull LastChange keeps the old value, and a value that fails to parse is
					// only written to the console.
					try { if ( dr[Resource.LastChange] != System.DBNull.Value ) LastChange = System.DateTime.Parse(dr[Resource.LastChange].ToString()); } 
                    catch(Exception err) { Console.WriteLine(err.Message); }
				}
				if( dr != null && !dr.IsClosed )
					dr.Close();

				//get the supplier details
				((cSupplier)Contact).Refresh(oleConnection, oleTransaction);
				
				//get the invoice lines
				Lines.Populate(ConnectionBroker, oleConnection, oleTransaction, InvoiceID, VatLedger.Purchase);
				
				//Must be called AFTER the lines have been retrieved
				SetECPurchaseFlag();
				
				PopulateNarratives(ConnectionBroker);
			}
			catch(Exception err)
			{
				err.Source = DateTime.Now.ToShortDateString() + " " + DateTime.Now.ToShortTimeString() + " : BRAROZO.SME.Invoice.cPurchaseInvoice.Save()";
				AddMessage(err);
			}

			IsNew = false;
			HasChanged = false;

			return InvoiceID;
		}


		/// <summary>
		/// Copies the validation result onto IsECService; the Invalid and Unassigned cases clear
		/// the flag and then throw, so a mixed invoice surfaces as an error to the caller.
		/// </summary>
		private ECPurchaseValidationResult SetECPurchaseFlag()
		{
			ECPurchaseValidationResult r;
	
			r = ECPurchaseFlagIsValid();

			switch(r)
			{
				case ECPurchaseValidationResult.ServiceFlagSet:
				{
					IsECService = true;
					break;
				}
				case ECPurchaseValidationResult.GoodsFlagSet:
				{
					IsECService = false;
					break;
				}
				case ECPurchaseValidationResult.Invalid:
				{
					IsECService = false;
					throw new ApplicationException("ECPurchaseValidationResult.Invalid");
				}
				case ECPurchaseValidationResult.Unassigned:
				{
					IsECService = false;
					throw new ApplicationException("ECPurchaseValidationResult.Unassigned");
				}
			}

			return (r);
		}

		/// <summary>
		/// Counts the lines whose indicator code equals the EC-service value. If all lines are EC
		/// service the result is ServiceFlagSet, if some are it is Invalid, and if none are it is
		/// GoodsFlagSet; with 3 lines, counts of 3, 1 and 0 give those three results. An invoice
		/// with no lines counts 0 and is GoodsFlagSet.
		/// </summary>
		public ECPurchaseValidationResult ECPurchaseFlagIsValid()
		{
			ECPurchaseValidationResult answer = ECPurchaseValidationResult.Unassigned;				
			int isServiceCount = 0;
			bool isServiceFlagSet = false;

			foreach(cTransactionLine line in Lines)
				if(line.IndicatorCode == (BRAROZO.SME.Codes.IndicatorCodeEnum)(-2) /*EC Service*/)
				{
					isServiceCount++;
					isServiceFlagSet = true;
				}

			if(isServiceCount == Lines.Count && isServiceFlagSet!=false)
				answer = ECPurchaseValidationResult.ServiceFlagSet;
			else if(isServiceCount != Lines.Count && isServiceFlagSet!=false)
				answer = ECPurchaseValidationResult.Invalid;
			else if(!isServiceFlagSet)
				answer = ECPurchaseValidationResult.GoodsFlagSet;

			return(answer);
		}
        #endregion
    }

    /// <summary>
    /// Each Populate overload only chooses the query and passes the reader to PopulateDetails,
    /// which adds one invoice per row.
    /// </summary>
    public class cPurchaseInvoiceList : cTransactionList
    {
        #region Public Methods
        public void Populate(string connectBroker, InvoiceType openingBalanceType)
		{
			OleDbDataReader dr = QueryLibInvoice.SelectOpeningBalances(connectBroker, openingBalanceType);
			if(dr!=null)
				PopulateDetails(connectBroker, dr);
			// PopulateDetails closes the reader itself, so this check closes only a reader left
			// open.
			if( dr != null && !dr.IsClosed )
				dr.Close();
		}

		public void Populate(string connectBroker)
		{
			OleDbDataReader dr = QueryLibInvoice.SelectPurchaseTrans(connectBroker);
			if(dr!=null)
				PopulateDetails(connectBroker, dr);
			if( dr != null && !dr.IsClosed )
				dr.Close();
		}
		
		public void Populate(string connectBroker, bool NoPeriodID)
		{
			OleDbDataReader dr = QueryLibInvoice.SelectPurchaseTrans(connectBroker, NoPeriodID);
			if(dr!=null)
				PopulateDetails(connectBroker, dr);
			if( dr != null && !dr.IsClosed )
				dr.Close();
		}

		public void Populate(string connectBroker, int nSupplierID)
		{
			OleDbDataReader dr = QueryLibInvoice.SelectPurchaseTrans(connectBroker, nSupplierID);
			if(dr!=null)
				PopulateDetails(connectBroker, dr);
			if( dr != null && !dr.IsClosed )
				dr.Close();
		}
		
		public void Populate(string connectBroker, DateRangeChoice selectedChoice, int currentPeriodNumber, int startPeriodNumber, int endPeriodNumber, DateTime startDate, DateTime endDate)
		{
			OleDbDataReader dr = 
				QueryLibInvoice.SelectPurchaseTrans(connectBroker, selectedChoice, 
													currentPeriodNumber, startPeriodNumber, 
													endPeriodNumber, startDate, endDate);
			if(dr!=null)
				PopulateDetails(connectBroker, dr);
			if( dr != null && !dr.IsClosed )
				dr.Close();
		}

		/// <summary>
		/// SelectQuerySummaryPbyS
		/// </summary>
		/// <param name="connectBroker"></param>
		public void Populate(string connectBroker, int SupplierID, bool ExcludeCreditNotes, int CurrentPeriod)
		{
			OleDbDataReader dr = 
				QueryLibInvoice.SelectPurchaseTrans(connectBroker, SupplierID, ExcludeCreditNotes, CurrentPeriod);
			if(dr!=null)
				PopulateDetails(connectBroker, dr);
			if( dr != null && !dr.IsClosed )
				dr.Close();
		}

		private void PopulateNarrativesForList(string connectBroker, int InvoiceID, cNarrative Narrative)
		{

			OleDbDataReader dr = QueryLibInvoice.SelectNarratives(connectBroker, InvoiceID);
			if(dr != null)
				while(dr.Read())
				{
					cNote note = new cNote();
					note.Narrative = dr["Body"].ToString();
					note.Title = dr["Title"].ToString();

					Narrative.Add(note);
				}
			if( dr != null && !dr.IsClosed )
				dr.Close();
		}

		/// <summary>
		/// populates the list with the purchase invoices read from the reader
		/// </summary>
		/// <param name="connectBroker">string</param>
		/// <param name="objReader">OleDbDataReader</param>
		private void PopulateDetails(string connectBroker, OleDbDataReader objReader)
		{
			ArrayList invoiceIDList = new ArrayList();
			cPurchaseInvoice purch;
			cNote note = null ;

			if(objReader!=null)
			while( objReader.Read() == true)
			{
				purch = new cPurchaseInvoice(connectBroker);
				purch.Ongoing = bool.Parse(objReader[Resource.Ongoing].ToString());
				purch.Recurring = bool.Parse(objReader[Resource.Recurring].ToString());
				purch.InvoiceID = int.Parse(objReader[Resource.InvoiceID].ToString());
				purch.BasePaid = double.Parse(objReader[Resource.BasePaid].ToString());
				purch.BaseInvoiceNet = double.Parse(objReader[Resource.BaseTotalNet].ToString());
				purch.BaseVatTotal = double.Parse(objReader[Resource.BaseTotalVAT].ToString());
				purch.BaseInvoiceTotal = double.Parse(objReader[Resource.BaseTotalGross].ToString());
				purch.ConvRate = double.Parse(objReader[Resource.ConvRate].ToString());
				purch.TransDate = DateTime.Parse(objReader[Resource.TransDate].ToString());
				purch.Status = int.Parse(objReader[Resource.Status].ToString());
				purch.CurrCode.CurrencyCode = objReader[Resource.CurrCode].ToString();
				purch.Contact.ContactID = int.Parse(objReader[Resource.ContactID].ToString());
				// Only PurchTrans is read here, unlike Refresh, which falls back to SalesTrans; a
				// row whose PurchTrans is 0 gets TransactionNumber 0.
				purch.TransactionNumber = int.Parse(objReader[Resource.PurchTrans].ToString());
				purch.Reference = objReader[Resource.Reference].ToString();
				purch.UserRef = objReader[Resource.UserRef].ToString();
				purch.Type = int.Parse(objReader[Resource.Type].ToString());
				purch.SubType = int.Parse(objReader[Resource.SubType].ToString());
				purch.BatchRef = objReader[Resource.BatchRef].ToString();
				purch.PeriodID = int.Parse(objReader[Resource.PeriodID].ToString());
			//Check if any comments exist and if they do retrieve them
				try
				{
					// If the NarrativeBody column is missing, the read throws and the error is
					// only written to the console; when the column is present, even an empty body
					// adds a note.
					note = new cNote();
					note.Narrative = objReader[Resource.NarrativeBody].ToString();
					purch.Narrative.Add(note);

				}
				catch(Exception err) {Console.WriteLine(err.Message);}
				// A DBNull LastChange leaves the default value, and a value that fails to parse is
				// only written to the console.
				try { if ( objReader[Resource.LastChange] != System.DBNull.Value ) purch.LastChange = System.DateTime.Parse(objReader[Resource.LastChange].ToString()); }
				catch(Exception err) { Console.WriteLine(err.Message); }
				
				invoiceIDList.Add(purch);
				
				//add it to the actual transaction list
				this.Add(purch);
			}

			if( objReader != null && !objReader.IsClosed )
				objReader.Close();
		}
        #endregion

        #region Public Properties
		/// <summary>
		/// indexer to be used to get the index based on contact / amount / Date
		/// </summary>
		/// <param name="contactID"></param>
		/// <param name="NetValue"></param>
		/// <param name="transDate"></param>
		/// <returns></returns>
		public cPurchaseInvoice this[int contactID, double NetValue, DateTime transDate]
		{
			// Scans in order and returns the first invoice whose contact ID, net total and date
			// all match exactly, or null. The net value is compared with ==, so 100.0 does not
			// match 100.004, and the date comparison includes the time of day.
			get
			{
				for ( int i = 0; i < this.Count; i++ )
				{
					if ((((cPurchaseInvoice)this[i]).Contact.ContactID) == contactID 
						&& ((cPurchaseInvoice)this[i]).BaseInvoiceNet == NetValue 
						&& ((cPurchaseInvoice)this[i]).TransDate == transDate )
						return( (cPurchaseInvoice)this[i] );
				}

				return null;
			}
		}
		/// <summary>
		/// indexer to be used to get the index based on contact/amount/data
		/// </summary>
		public cPurchaseInvoice this[string contactCode, double NetValue, DateTime transDate]
		{
			// Same first-match scan, keyed by contact code instead of ID; the string comparison is
			// ordinal and case-sensitive.
			get
			{
				for ( int i = 0; i < this.Count; i++ )
				{
					if ((((cPurchaseInvoice)this[i]).Contact.Code) == contactCode && ((cPurchaseInvoice)this[i]).BaseInvoiceNet == NetValue && ((cPurchaseInvoice)this[i]).TransDate == transDate )
						return( (cPurchaseInvoice)this[i] );
				}

				return null;
			}
		}
        #endregion
    }

}
