using System;
using System.Data.OleDb;
using BRAROZO.SME.Codes;
using BRAROZO.SME.Contact;
using BRAROZO.SME.Stock;
using BRAROZO.SME.Functions;
using BRAROZO.SME.Ledger;
using BRAROZO.SME.Period;

namespace BRAROZO.SME.Invoice
{
	/// <summary>
	/// The cServiceInvoice class represents a sales invoice for services containing header, VAT and monetary information.
	/// </summary>
	[ TypedCollection ( typeof ( cServiceInvoice ) ) ]
	public class cServiceInvoice : BRAROZO.SME.Invoice.cSalesInvoice
	{
		private cServiceLineList objLines = new cServiceLineList () ;
		private int invoiceNumber = 0 ;
		private string invoiceRef = "" ;
		private BRAROZO.SME.Codes.cPSDisc discCode = null ;
		private int discDays = 0 ;
		private double discAmount = 0 ;
		private BRAROZO.SME.Contact.cAddress delAddress = null ;
		private int ledgTransNo = 0 ;
		private const int cSalesType = 2 ;
		private cServiceInvoice oldItem = null ;
		private event BRAROZO.SME.AfterSaveEventHandler afterSaveCallbacks ;
		private event BRAROZO.SME.BeforeDeleteEventHandler beforeDeleteCallbacks ;

		/// <summary>
		///		Constructor to create invoice.
		///	</summary>
		/// <example> This sample shows how to call the <see cref="cServiceInvoice"/>
		/// constructor.
		/// <code>
		/// BRAROZO.SME.Invoice.cServiceInvoice invInstance = new BRAROZO.SME.Invoice.cServiceInvoice () ;
		/// </code>
		/// </example>
		public cServiceInvoice () 
		{
			discCode = new BRAROZO.SME.Codes.cPSDisc () ;
		}

		/// <summary>
		///		Constructor to create invoice where the database name is known.
		///	</summary>
		/// <param name="connectBroker">
		///		The string containing the information required to connect to a database.
		///	</param>
		/// <example> This sample shows how to call the <see cref="cServiceInvoice"/>
		/// constructor with a string containing database connection information.
		/// <code>
		/// string connectionString = "database=databasename;" ;
		/// BRAROZO.SME.Invoice.cServiceInvoice invInstance = new BRAROZO.SME.Invoice.cServiceInvoice ( connectionString ) ;
		/// </code>
		/// </example>
		public cServiceInvoice ( string connectBroker ) : base( connectBroker )
		{
			discCode = new BRAROZO.SME.Codes.cPSDisc ( connectBroker ) ;
		}

		/// <summary>
		///		Constructor to create invoice in order to handle exceptions.
		///	</summary>
		/// <param name="connectBroker">
		///		Valid connection string used to connect to SME.
		///	</param>
		/// <param name="target">
		///		Reference to method that will handle exceptions.
		///	</param>
		/// <example> This sample shows how to call the <see cref="cServiceInvoice"/>
		/// constructor.
		/// <code>
		/// BRAROZO.SME.Invoice.cServiceInvoice invInstance = new BRAROZO.SME.Invoice.cServiceInvoice (connectRef, exEvent) ;
		/// </code>
		/// </example>
		public cServiceInvoice ( string connectBroker , ExceptionEnqueued target ) : base( connectBroker , target )
		{
			discCode = new BRAROZO.SME.Codes.cPSDisc ( connectBroker ) ;
		}

		/// <summary>
		/// Combined action for adding / deleting / modifiying the after update calback table.
		/// </summary>
		public override event BRAROZO.SME.AfterSaveEventHandler AfterSave
		{
			add{ afterSaveCallbacks = ( BRAROZO.SME.AfterSaveEventHandler ) System.Delegate.Combine ( afterSaveCallbacks , value ) ; }
			remove{ afterSaveCallbacks = ( BRAROZO.SME.AfterSaveEventHandler ) System.Delegate.Remove ( afterSaveCallbacks , value ) ; }
		}

		/// <summary>
		/// Combined action for adding / deleting / modifiying the before delete calback table.
		/// </summary>
		public override event BRAROZO.SME.BeforeDeleteEventHandler BeforeDelete
		{
			add{ beforeDeleteCallbacks = ( BRAROZO.SME.BeforeDeleteEventHandler ) System.Delegate.Combine ( beforeDeleteCallbacks , value ) ; }
			remove{ beforeDeleteCallbacks = ( BRAROZO.SME.BeforeDeleteEventHandler ) System.Delegate.Remove ( beforeDeleteCallbacks , value ) ; }
		}

		/// <summary>
		///		Gets the item transaction lines associated with this invoice.
		/// </summary>
		public cServiceLineList Lines
		{
			get{ return objLines ; }
			set{ objLines = value ; }
		}

		/// <summary>
		///		The sales invoice number.
		///	</summary>
		[ TypedCollection ( typeof ( cServiceInvoice ) ) ]
		[DisplayPropertyCollection ( true )]
		public int InvoiceNumber 
		{
			get{ return invoiceNumber ; }
			set{ invoiceNumber = value ; }
		}

		/// <summary>
		///		The invoice reference, stored as the user reference when saved.
		///	</summary>
		[ TypedCollection ( typeof ( cServiceInvoice ) ) ]
		[DisplayPropertyCollection ( true )]
		public string InvoiceReference 
		{ 
			get{ return invoiceRef ; } 
			set{ invoiceRef = value ; } 
		}

		/// <summary>
		///		The settlement discount code, created on first use.
		///	</summary>
		[ TypedCollection ( typeof ( cServiceInvoice ) ) ]
		[DisplayPropertyCollection ( true )]
		public BRAROZO.SME.Codes.cPSDisc DiscountCode 
		{ 
			get
			{ 
				if ( discCode == null )
				{
					discCode = new BRAROZO.SME.Codes.cPSDisc ( ConnectionBroker ) ; 
				}
				return discCode ; 
			} 
			set{ discCode = value ; } 
		}

		/// <summary>
		///		The number of settlement discount days.
		///	</summary>
		[ TypedCollection ( typeof ( cServiceInvoice ) ) ]
		[DisplayPropertyCollection ( true )]
		public int DiscountDays
		{ 
			get{ return discDays ; } 
			set{ discDays = value ; } 
		}

		/// <summary>
		///		The value of the associated settlement discount.
		///	</summary>
		[ TypedCollection ( typeof ( cServiceInvoice ) ) ]
		[DisplayPropertyCollection ( true )]
		public double BaseDiscountValue
		{ 
			get{ return discAmount ; } 
			set{ discAmount = value ; } 
		}

		/// <summary>
		///		The delivery address information, created on first use.
		///	</summary>
		[ TypedCollection ( typeof ( cServiceInvoice ) ) ]
		[DisplayPropertyCollection ( true )]
		public BRAROZO.SME.Contact.cAddress DeliveryAddress 
		{ 
			get
			{ 
				if ( delAddress == null )
				{
					delAddress = new BRAROZO.SME.Contact.cAddress ( ConnectionBroker ) ; 
				}
				return delAddress ; 
			} 
			set{ delAddress = value ; } 
		}

		/// <summary>
		///		The ledger transaction number.
		///	</summary>
		[ TypedCollection ( typeof ( cServiceInvoice ) ) ]
		[DisplayPropertyCollection ( true )]
		public int LedgerTransactionNumber 
		{ 
			get{ return ledgTransNo ; } 
			set{ ledgTransNo = value ; } 
		}

		/// <summary>
		///		Routine to save the contents of the class to the database.
		/// <br>For a new invoice, this will populate the id field with a unique value.</br>
		///	</summary>
		/// <returns>
		///		The unique reference to this invoice for linking purposes.
		/// </returns>
		/// <example> This sample shows how you call the <see cref="Save"/> method of
		/// an instance of the cServiceInvoice class.
		/// <code>
		/// string custCode = "123abc" ;
		/// BRAROZO.SME.Contact.cCustomer custInstance = new BRAROZO.SME.Contact.cCustomer ( connectionString , custCode ) ;
		/// BRAROZO.SME.Invoice.cServiceInvoice invInstance = new BRAROZO.SME.Invoice.cServiceInvoice ( connectionString ) ;
		/// invInstance.Contact = custInstance ;
		/// invInstance.Save () ;
		/// </code>
		/// <code language="VB">
		/// Dim custCode As String = "123abc"
		/// Dim custInstance As BRAROZO.SME.Contact.cCustomer = New BRAROZO.SME.Contact.cCustomer ( connectionString , custCode )
		/// Dim invInstance As BRAROZO.SME.Invoice.cServiceInvoice = New BRAROZO.SME.Invoice.cServiceInvoice ( connectionString )
		/// invInstance.Contact = custInstance 
		/// invInstance.Save ()
		/// </code>
		/// </example>
		public override int Save()
		{
			cServiceLine line ;
			int address = 0 ;
			BRAROZO.SME.Period.cPeriod objPeriod = new BRAROZO.SME.Period.cPeriod ( ConnectionBroker ) ;
			string discountCode = "" ;
			int discDays = 0 ;
			bool isNew = false ;
			double discAmount = 0 ;

			// Without a delivery address object the saved address id stays 0, but the header save
			// still reads DeliveryAddress below, which creates an empty address on first use.
			if ( delAddress != null )
			{
				address = delAddress.AddressID ;
			}
			// A null discount code saves an empty code with 0 days and 0 amount rather than
			// failing.
			if ( discCode != null )
			{
				discountCode = discCode.Code ;
				discDays = discCode.Days ;
				// The discount is a percentage of the net total rounded to two places, so a net of
				// 250.00 at 2.5 percent gives (250 / 100) * 2.5 = 6.25; the rounding is applied
				// once, after the multiplication.
				discAmount = System.Math.Round ( ( base.BaseInvoiceNet / 100 ) * discCode.Percentage , 2 ) ;
			}


			try
			{
				// Check if new.
				if ( ( base.InvoiceID == 0 ) )
				{
					base.IsNew = true; 
				}
				else
				{
					base.IsNew = false;
				}
				// The local copy can later be forced to true for the lines while the base IsNew
				// flag, used for the header and notes, keeps its own value.
				isNew = IsNew ;

				CheckForNewer();
				// Set last change.
                base.LastChange = System.DateTime.Now;
				// The period is looked up from the transaction date so that the saved invoice
				// carries the period id of the period the date falls in.
				objPeriod.GetPeriod ( TransDate ) ;

				// Transfer invoice reference into user reference.
				base.UserRef = invoiceRef ;
				// SaveInvoice returns the id used from here on, so for a new invoice the header,
				// lines and notes below must come after it to link to the new id.
				base.InvoiceID = QueryLibInvoice.SaveInvoice 
					(
					this.ConnectionBroker,
					base.InvoiceID,
					this.Contact.ContactID,
					base.TransDate,
					base.UserRef,
					this.InvoiceNumber.ToString() ,
					this.Type,
					this.SubType,
					this.BasePaid,
					this.BaseInvoiceNet,
					this.BaseVatTotal,
					this.BaseInvoiceTotal,
					this.ConvRate,
					this.CurrCode.CurrencyCode,
					this.Status,
					0,
					this.TransactionNumber,
					this.Recurring,
					this.Ongoing,
					objPeriod.PeriodId,
					this.Matched,
					this.LastChange
					);
				// The header is written with the record type "S" and with the settlement discount
				// values worked out above, not with the stored DiscountDays and BaseDiscountValue
				// properties.
				QueryLibInvoice.SaveSalesHeader 
					( 
					this.ConnectionBroker , 
					IsNew ,
					base.InvoiceID , 
					this.InvoiceNumber , 
					this.InvoiceReference , 
					this.SubType , 
					discountCode , 
					discDays , 
					discAmount , 
					"S" ,
					address , 
					this.DeliveryAddress.AddressContact , 
					this.DeliveryAddress.Address1 , 
					this.DeliveryAddress.Address2 ,
					this.DeliveryAddress.Address3 , 
					this.DeliveryAddress.Town , 
					this.DeliveryAddress.County , 
					this.DeliveryAddress.Postcode , 
					this.DeliveryAddress.Country ,
					this.LedgerTransactionNumber 
					) ;
				// With no transaction number, the existing lines of sub types 1, 2 and 3 are
				// removed and every line is then written as new, so the stored lines are replaced
				// rather than updated.
				if ( base.TransactionNumber == 0 )
				{
					if ( base.SubType == 1 ||
						base.SubType == 2 ||
						base.SubType == 3 )
					{
						this.DeleteInvoiceLines () ;
					}
					isNew = true ;
				}
				// Save lines.
				bool delLine ;
				for ( int count = 0 ; count < objLines.Count ; count ++ )
				{
					line = ( cServiceLine ) objLines [ count ] ;
					delLine = true ;
					// A last line with no stock id and a blank description is skipped, so an empty
					// trailing row is never saved.
					if ( ( ( count == objLines.Count - 1  ) ) && ( line.Stock.StockID == 0 ) && ( line.Stock.Description.Trim().Length == 0 ) )
					{
						delLine = false ;
					}
					if ( delLine )
					{
						line.InvoiceID = InvoiceID ;
						// Line numbers follow the position in the list, starting at 0, including
						// any skipped trailing row.
						line.InvoiceLine = count ;
						line.IsNew = IsNew ;
						// The line keeps the invoice's new flag unless the local flag forces it to
						// new after lines were deleted above.
						if ( isNew )
						{
							line.IsNew = isNew ;
						}
						line.PostingLedger = BRAROZO.SME.VatLedger.SalesLedger ;
						line.TransactionDate = TransDate ;
						line.Save () ;
					}
				}

				// Save notes.
				cNote note ;
				// Notes are written only when the invoice is new, and only the first narrative
				// entry is saved; edits to notes on an existing invoice are not stored here.
				if ( IsNew )
				{
					note = new cNote () ;
					note = new cNote () ;
					if ( this.Narrative.Count > 0 )
					{
						note = ( cNote ) this.Narrative [ 0 ] ;
						QueryLibInvoice.SaveNote ( this.ConnectionBroker , InvoiceID , note.Title , note.Narrative , QueryLibInvoice.NarrativeType.NarrativeInvoice ) ;
					}
				}
			}
			catch ( System.Exception e )
			{
                // The source is stamped with the time and method name before the exception is
                // queued; this overload does not rethrow, so the caller only sees the id returned
                // below.
                e.Source = System.DateTime.Now.ToShortDateString() + " " + System.DateTime.Now.ToShortTimeString() + " : BRAROZO.SME.Invoice.cServiceInvoice.Save()";
				AddMessage ( e ) ;
			}
			// Subscribers are notified even when the save failed and the exception was only
			// queued.
			if ( afterSaveCallbacks != null )
			{
				afterSaveCallbacks ( (IObject)this ) ;
			}
			return ( base.InvoiceID ) ;
		}

		/// <summary>
		///		Save method to perform database save within external transaction.
		///	</summary>
		/// <param name="oleConnection">
		///		Connection to database.
		///	</param>
		/// <param name="oleTransaction">
		///		The external transaction.
		///	</param>
		public override int Save(System.Data.OleDb.OleDbConnection oleConnection , System.Data.OleDb.OleDbTransaction oleTransaction)
		{
			cServiceLine line ;
			int address = 0 ;
			// The period lookup shares the outside connection and transaction so that it reads
			// within the same unit of work as the saves below.
			BRAROZO.SME.Period.cPeriod objPeriod = new BRAROZO.SME.Period.cPeriod ( ConnectionBroker , oleConnection , oleTransaction ) ;
			string discountCode = "" ;
			int discDays = 0 ;
			bool isNew = false ;
			double discAmount = 0 ;

			if ( delAddress != null )
			{
				address = delAddress.AddressID ;
			}
			if ( discCode != null )
			{
				discountCode = discCode.Code ;
				discDays = discCode.Days ;
				discAmount = System.Math.Round ( ( base.BaseInvoiceNet / 100 ) * discCode.Percentage , 2 ) ;
			}


			try
			{
				// Check if new.
				if ( ( base.InvoiceID == 0 ) )
				{
					base.IsNew = true; 
				}
				else
				{
					base.IsNew = false;
				}
				isNew = IsNew ;

				CheckForNewer();
				// Set last change.
                base.LastChange = System.DateTime.Now;
				objPeriod.GetPeriod ( TransDate ) ;

				// Transfer invoice reference into user reference.
				base.UserRef = invoiceRef ;
				base.InvoiceID = QueryLibInvoice.SaveInvoice 
					(
					oleConnection , oleTransaction ,
					base.InvoiceID,
					this.Contact.ContactID,
					base.TransDate,
					base.UserRef,
					this.InvoiceNumber.ToString() ,
					this.Type,
					this.SubType,
					this.BasePaid,
					this.BaseInvoiceNet,
					this.BaseVatTotal,
					this.BaseInvoiceTotal,
					this.ConvRate,
					this.CurrCode.CurrencyCode,
					this.Status,
					0,
					this.TransactionNumber,
					this.Recurring,
					this.Ongoing,
					objPeriod.PeriodId,
					this.Matched,
					this.LastChange
					);
				QueryLibInvoice.SaveSalesHeader 
					( 
					oleConnection , oleTransaction , 
					IsNew ,
					base.InvoiceID , 
					this.InvoiceNumber , 
					this.InvoiceReference , 
					this.SubType , 
					discountCode , 
					discDays , 
					discAmount , 
					"S" ,
					address , 
					this.DeliveryAddress.AddressContact , 
					this.DeliveryAddress.Address1 , 
					this.DeliveryAddress.Address2 ,
					this.DeliveryAddress.Address3 , 
					this.DeliveryAddress.Town , 
					this.DeliveryAddress.County , 
					this.DeliveryAddress.Postcode , 
					this.DeliveryAddress.Country ,
					this.LedgerTransactionNumber 
					) ;
				if ( base.TransactionNumber == 0 )
				{
					if ( base.SubType == 1 ||
						base.SubType == 2 ||
						base.SubType == 3 )
					{
						this.DeleteInvoiceLines () ;
					}
					isNew = true ;
				}
				// Save lines.
				bool delLine ;
				for ( int count = 0 ; count < objLines.Count ; count ++ )
				{
					line = ( cServiceLine ) objLines [ count ] ;
					delLine = true ;
					if ( ( ( count == objLines.Count - 1  ) ) && ( line.Stock.StockID == 0 ) && ( line.Stock.Description.Trim().Length == 0 ) )
					{
						delLine = false ;
					}
					if ( delLine )
					{
						// In this overload a line with no owning invoice is given this one before
						// being saved within the shared transaction.
						if ( line.Invoice == null )
						{
							line.Invoice = this ;
						}
						line.InvoiceID = InvoiceID ;
						line.InvoiceLine = count ;
						line.IsNew = IsNew ;
						if ( isNew )
						{
							line.IsNew = isNew ;
						}
						line.PostingLedger = BRAROZO.SME.VatLedger.SalesLedger ;
						line.TransactionDate = TransDate ;
						line.Save ( oleConnection , oleTransaction ) ;
					}
				}

				// Save notes.
				cNote note ;
				if ( IsNew )
				{
					note = new cNote () ;
					note = new cNote () ;
					if ( this.Narrative.Count > 0 )
					{
						note = ( cNote ) this.Narrative [ 0 ] ;
						QueryLibInvoice.SaveNote ( oleConnection , oleTransaction , InvoiceID , note.Title , note.Narrative , QueryLibInvoice.NarrativeType.NarrativeInvoice ) ;
					}
				}
			}
			catch ( Exception e )
			{
                e.Source = System.DateTime.Now.ToShortDateString() + " " + System.DateTime.Now.ToShortTimeString() + " : BRAROZO.SME.Invoice.cServiceInvoice.Save()";
				AddMessage ( e ) ;
				// Unlike the overload without a transaction, the exception is rethrown so the
				// caller can roll back its transaction; the after save callbacks are then not
				// raised.
				throw e ;
			}
			if ( afterSaveCallbacks != null )
			{
				afterSaveCallbacks ( (IObject)this ) ;
			}
			return ( base.InvoiceID ) ;
		}

		/// <summary>
		///		Routine to update the contents of the class from the database.
		///	</summary>
		///	<returns>
		///		The unique reference to this invoice for linking purposes.
		///	</returns>
		/// <example> This sample shows how you call the <see cref="Refresh"/> method of
		/// an instance of the cServiceInvoice class.
		/// <code>
		/// int invID = 123 ;
		/// BRAROZO.SME.Invoice.cServiceInvoice invInstance = new BRAROZO.SME.Invoice.cServiceInvoice ( connectionString );
		/// invInstance.InvoiceID = invID ;
		/// invInstance.Refresh ();
		/// </code>
		/// <code language="VB">
		/// Dim invID As Integer = 123
		/// Dim invInstance As BRAROZO.SME.Invoice.cServiceInvoice = New BRAROZO.SME.Invoice.cServiceInvoice ( connectionString )
		/// invInstance.InvoiceID = invID 
		/// invInstance.Refresh ()
		/// </code>
		/// </example>
		public override int Refresh()
		{
			try
			{
				System.Data.OleDb.OleDbDataReader objReader = QueryLibInvoice.SelectTradeServiceInvoice ( this.ConnectionBroker , this.InvoiceID ) ;
				if ( objReader != null )
				{
					if ( objReader.Read () )
					{
                        Ongoing = Boolean.Parse(objReader[Resource.Ongoing].ToString());
                        Recurring = Boolean.Parse(objReader[Resource.Recurring].ToString());

                        InvoiceID = Int32.Parse ( objReader [ Resource.InvoiceID ].ToString () ) ;

                        ConvRate = Double.Parse ( objReader [ Resource.ConvRate ].ToString () ) ;
                        BasePaid = Double.Parse ( objReader [ Resource.BasePaid ].ToString () ) ;
                        BaseInvoiceNet = Double.Parse ( objReader [ Resource.BaseTotalNet ].ToString () ) ;
                        BaseInvoiceTotal = Double.Parse ( objReader [ Resource.BaseTotalGross ].ToString () ) ;
                        BaseVatTotal = Double.Parse ( objReader [ Resource.BaseTotalVAT ].ToString () ) ;
                        TransDate = DateTime.Parse ( objReader [ Resource.TransDate ].ToString () ) ;
                        Status = Int32.Parse ( objReader [ Resource.Status ].ToString () ) ;
                        CurrCode.CurrencyCode = objReader [ Resource.CurrCode ].ToString () ;

                        Contact.ContactID = Int32.Parse ( objReader [ Resource.ContactID ].ToString () ) ;
                        Reference = objReader [ Resource.InvoiceReference ].ToString () ;
                        Type = Int32.Parse ( objReader [ Resource.Type ].ToString () ) ;

                        SubType = Int32.Parse ( objReader [ Resource.SubType ].ToString () ) ;
                        // A non-zero purchase transaction number takes priority; otherwise the
                        // sales transaction number is used.
                        if ( Int32.Parse ( objReader [ Resource.PurchTrans ].ToString () ) != 0 )
                        {
                            TransactionNumber = Int32.Parse(objReader[Resource.PurchTrans].ToString());
                        }
                        else
                        {
                            TransactionNumber = Int32.Parse(objReader[Resource.SalesTrans].ToString());
                        }
                        UserRef = objReader [ Resource.UserRef ].ToString () ;
                        PeriodID = Int32.Parse ( objReader [ Resource.PeriodID ].ToString () ) ;
                        Matched = Boolean.Parse ( objReader [ Resource.Matched ].ToString () ) ;
                        // LastChange is left unchanged when the stored value is null.
                        if ( objReader [ Resource.LastChange ] != System.DBNull.Value )
                        {
                            base.LastChange = DateTime.Parse(objReader[Resource.LastChange].ToString());
                        }
						invoiceNumber = Int32.Parse ( objReader [ Resource.InvoiceNumber ].ToString () ) ;
						invoiceRef = objReader [ Resource.InvoiceReference ].ToString () ;
						// The discount code object made in the constructor is reused; only its
						// code is set, not its days or percentage.
						discCode.Code = objReader [ Resource.DiscountCode ].ToString () ;
						discDays = Int32.Parse ( objReader [ Resource.DiscountDays ].ToString () ) ;
						discAmount = Double.Parse ( objReader [ Resource.DiscountAmount ].ToString () ) ;
						DeliveryAddress.AddressID = Int32.Parse ( objReader [ Resource.DeliveryAddressID ].ToString () ) ;
						DeliveryAddress.AddressContact = objReader [ Resource.DelAddressName ].ToString () ;
						DeliveryAddress.Address1 = objReader [ Resource.DelAddress1 ].ToString () ;
						DeliveryAddress.Address2 = objReader [ Resource.DelAddress2 ].ToString () ;
						DeliveryAddress.Address3 = objReader [ Resource.DelAddress3 ].ToString () ;
						DeliveryAddress.Town = objReader [ Resource.DelAddressTown ].ToString () ;
						DeliveryAddress.County = objReader [ Resource.DelAddressCounty ].ToString () ;
						DeliveryAddress.Postcode = objReader [ Resource.DelAddressPostCode ].ToString () ;
						DeliveryAddress.Country = objReader [ Resource.DelAddressCountry ].ToString () ;
						ledgTransNo = Int32.Parse ( objReader [ Resource.LedgerTransNum ].ToString () ) ;
					}
				}
				// The header reader is closed before the contact, lines and notes are loaded,
				// since each of those opens its own reader.
				if ( ( objReader != null ) && ( !objReader.IsClosed ) ) 
				{
					objReader.Close () ;
				}
                Contact.Refresh();
				// Load line items.
				objLines.Populate ( this.ConnectionBroker , this.InvoiceID ) ;
				objReader = QueryLibInvoice.SelectNarratives ( this.ConnectionBroker , InvoiceID ) ;
				if ( objReader != null )
				{
					cNote note ;
					while ( objReader.Read () )
					{
						note = new cNote () ;
						note.Narrative = objReader [ "Body" ].ToString () ;
						note.Title = objReader [ "Title" ].ToString () ;
						// Notes are appended, so calling Refresh twice on the same instance adds
						// the same notes again.
						Narrative.Add ( note ) ;
					}
					if ( ( objReader != null ) && ( !objReader.IsClosed ) )
					{
						objReader.Close () ;
					}
				}
			}
			catch ( Exception e )
			{
                e.Source = System.DateTime.Now.ToShortDateString() + " " + System.DateTime.Now.ToShortTimeString() + " : BRAROZO.SME.Invoice.cServiceInvoice.Refresh()";
				AddMessage ( e ) ;
			}
			return ( InvoiceID ) ;
		}

		/// <summary>
		///		Routine to delete the contents of the class from the database.
		///	</summary>
		///	<returns>
		///		The unique reference to this invoice for linking purposes, so that this can be nullified.
		///	</returns>
		/// <example> This sample shows how you call the <see cref="Delete"/> method of
		/// an instance of the cServiceInvoice class.
		/// <code>
		/// string invNum = "123abc" ;
		/// BRAROZO.SME.Invoice.cServiceInvoice invInstance = new BRAROZO.SME.Invoice.cServiceInvoice ( connectionString );
		/// invInstance.Reference = invNum ;
		/// invInstance.Delete ();
		/// </code>
		/// <code language="VB">
		/// Dim invNum As string = "123abc"
		/// Dim invInstance As BRAROZO.SME.Invoice.cServiceInvoice = New BRAROZO.SME.Invoice.cServiceInvoice ( connectionString )
		/// invInstance.Reference = invNum 
		/// invInstance.Delete ()
		/// </code>
		/// </example>
		public override int Delete()
		{
			return ( base.Delete() ) ;
		}

        /// <summary>
        /// Method to total the invoice, calling the lines total methods.
        /// </summary>
        public override void TotalInvoice()
        {
            // The totals are rebuilt from scratch, so they reflect only the current lines.
            base.BaseInvoiceNet = 0;
            base.BaseVatTotal = 0;
            base.BaseInvoiceTotal = 0;
            // Loop through service lines.
            for (int count = 0; count < this.Lines.Count; count++)
            {
                ((cServiceLine)this.Lines[count]).BaseVat = ((cServiceLine)this.Lines[count]).DefaultVatAmount;
                base.BaseInvoiceNet += ((cServiceLine)this.Lines[count]).BaseNet;
                base.BaseVatTotal += ((cServiceLine)this.Lines[count]).BaseVat;
            }
            // The gross total is net plus VAT; for example a net of 100.00 with VAT of 20.00 gives
            // 120.00.
            base.BaseInvoiceTotal = base.BaseInvoiceNet + base.BaseVatTotal;
        }

		/// <summary>
		/// Restores the object state recorded when editing began.
		/// </summary>
		public override void CancelEdit()
		{
			// Nothing is restored unless BeginEdit was called first, since oldItem is null
			// otherwise.
			if (this.IsEditing)
			{
				this.Contact = oldItem.Contact;
				this.ConvRate = oldItem.ConvRate;
				this.CurrCode = oldItem.CurrCode;
				this.Lines = oldItem.Lines;
				this.Ongoing = oldItem.Ongoing;
				this.BaseInvoiceNet = oldItem.BaseInvoiceNet;
				this.BaseInvoiceTotal = oldItem.BaseInvoiceTotal;
				this.BaseVatTotal = oldItem.BaseVatTotal;
				this.Recurring = oldItem.Recurring;
				this.Reference = oldItem.Reference;
				this.Status = oldItem.Status;
				this.SubType = oldItem.SubType;
				this.TransactionNumber = oldItem.TransactionNumber;
				this.TransDate = oldItem.TransDate;
				this.Type = oldItem.Type;
				this.UserRef = oldItem.UserRef;
				this.InvoiceNumber = oldItem.InvoiceNumber;
				this.InvoiceReference = oldItem.InvoiceReference;
				this.LedgerTransactionNumber = oldItem.LedgerTransactionNumber;
				this.BaseDiscountValue = oldItem.BaseDiscountValue;
				this.DiscountCode = oldItem.DiscountCode;
				this.BaseDiscountValue = oldItem.BaseDiscountValue;
				this.DeliveryAddress = oldItem.DeliveryAddress;

				this.IsEditing = false;
				oldItem = null;
			}
		}

		/// <summary>
		/// Marks the object as being edited and as changed.
		/// </summary>
		public override void BeginEdit()
		{
			if (!this.IsEditing)
			{
				// This stores a shallow copy of the object, so CancelEdit reads back the values
				// held when editing began.
				this.oldItem = (cServiceInvoice)this.MemberwiseClone();
				this.IsEditing = true;
				base.HasChanged = true;
			}
		}
	}
}
