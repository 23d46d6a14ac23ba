/*
 * Holds one line of a quote, with its totals, VAT, currency, nominal account and stock details,
 * and stores it through QueryLibInvoice. cQuoteLine saves its fields with two queries, reloads
 * them with Refresh and removes them with Delete. Save and Refresh queue any caught exception in
 * the line's own ExceptionQueue instead of throwing it. The IsNew and HasChanged flags tie these
 * steps together: Populate and Refresh clear IsNew, BeginEdit and EndEdit set HasChanged, and a
 * successful Save clears both. cQuoteLineList loads every line of one quote and writes back only
 * the lines marked changed, first giving each one the list's connection string if it has none.
 */
using System;
using System.Windows.Forms;
using System.ComponentModel;
using System.Data.OleDb;
using BRAROZO.SME.Codes;
using BRAROZO.SME.Stock;

namespace BRAROZO.SME.Invoice 
{
	[TypedCollection( typeof( BRAROZO.SME.Invoice.cGoodsLine ) )]
	public class cQuoteLine: IObject, IEditableObject
	{
		#region Delegates
		/// <summary>
		/// Event to take place after the save action event.
		/// </summary>
		public virtual event AfterSaveEventHandler AfterSave;
		/// <summary>
		/// Event to take place before the delete action event.
		/// </summary>
		public virtual event BeforeDeleteEventHandler BeforeDelete;
		#endregion

		#region Class parameters including Notification and Pessimism etc.
		/// <summary>
		/// Collects the exceptions caught by Save and Refresh; Message reads the newest entry, and
		/// the constructors that take a connection string hook console output onto its NewException
		/// event.
		/// </summary>
		private ExceptionQueue exQueue = new ExceptionQueue();
		/// <summary>
		/// Set by a BeforeDelete handler to stop Delete. Nothing here resets it, so once it is true
		/// every later Delete on this instance returns 0 until a caller clears it.
		/// </summary>
		private bool bCancelDelete = false;
		private string connectString = "";
		/// <summary>
		/// Read only by CheckForNewer, which compares this value, taken from a freshly refreshed
		/// copy, against the current time.
		/// </summary>
		private DateTime dtLastChange;
		/// <summary>
		/// Read only by CheckForNewer, which checks the stored version only when this is true.
		/// </summary>
		private bool bPessimist = false;

		public bool CancelDelete
		{ get { return bCancelDelete; } set { bCancelDelete = value; } }
		public string ConnectionBroker
		{ get { return connectString; } set { connectString = value; } }
		public DateTime LastChange
		{ get { return dtLastChange; } set { dtLastChange = value; } }
		public bool Pessimistic
		{ get { return bPessimist; } set { bPessimist = value; } }
		#endregion
		#region Exception Handling
		/// <summary>
		/// Gets the latest message.
		/// </summary>
		public string Message
		{
			get
			{
				// With an empty queue the result is an empty string, so callers can test for "no
				// message" without a null check.
				if ( exQueue.Length > 0 )
					return exQueue[ exQueue.Length - 1 ].Message;
				else
					return "";
			}
		}

		/// <summary>
		/// Gets the Message queue for the queue.
		/// </summary>
		public ExceptionQueue MessageQueue
		{ get { return exQueue; } }

		/// <summary>
		/// Notification system provides for Messages within classes - writes the message to the console.
		/// </summary>
		private void MessageEnqueued( Exception ex )
		{
			// Hooked to NewException by the connection-string constructors, so each queued
			// exception is also printed; the parameterless constructor does not hook it.
			System.Console.WriteLine( ex.Message );
		}
	
		/// <summary>
		/// Adds an message/exception to the class's message queue.
		/// </summary>
		public void AddMessage( Exception ex )
		{
			exQueue.Add( ex );
		}

		#endregion
		#region Persistant variables
		/// <summary>
		/// Leaves the connection string empty and hooks no console output; cQuoteLineList.Update
		/// fills an empty ConnectionBroker from the list before it saves.
		/// </summary>
		public cQuoteLine( )
		{
			IsNew = true;
		}

		public cQuoteLine( string connectBroker, VatLedger ledgerPosting )
		{
			connectString				=	connectBroker;
			vatPostingLedger			=	ledgerPosting;
			// Subscribing here means each exception added through AddMessage is written to the
			// console as soon as it is queued.
			MessageQueue.NewException += new ExceptionEnqueued( MessageEnqueued );
			IsNew						=	true;
		}

		public cQuoteLine( string connectBroker, VatLedger ledgerPosting, ExceptionEnqueued target )
		{
			connectString				=	connectBroker;
			vatPostingLedger			=	ledgerPosting;
			MessageQueue.NewException += new ExceptionEnqueued( MessageEnqueued );
			// The caller's handler is added after the console one, so both run for each queued
			// exception.
			MessageQueue.NewException += target;
			IsNew						=	true;
		}

		/// <summary>
		/// The two key fields together identify a line; QuoteLine, Key and the return values of
		/// Save and Refresh all read nQuoteLine.
		/// </summary>
		int nQuoteID				=	0;
		int nQuoteLine				=	0;
		cNominalAccount	nominalAccount = null;
		double dBaseNet				=	0;
		double dBaseVat				=	0;
		double dBaseGross			=	0;
		double dConvRate			=	1;

		cVATCode vatCode			=	null;
		cCurrencyCode currCode		=	null;

		/// <summary>
		/// Defaults to the sales ledger, while cQuoteLineList.Populate builds its lines with the
		/// purchase ledger.
		/// </summary>
		VatLedger vatPostingLedger	=	VatLedger.SalesLedger;
		/// <summary>
		/// Set when the instance is built. Neither Save nor Refresh reads or writes it, so this
		/// value lives only in memory.
		/// </summary>
		DateTime dtTransDate		=	System.DateTime.Now;

		/// <summary>
		/// Stock and units stay null until they are read through their properties or assigned. Save
		/// depends on this to send 0 for a line with no stock item or unit.
		/// </summary>
		cStock stockItem = null;
		string sDesc = "";
		double dPrice = 0;
		double nQty = 0;
		cStockUnit units = null;

		double dTotalDisc = 0;
		int nDPPrices = 0;
		int nDPQuant = 0;

		public int QuoteID
		{
			get { return nQuoteID; }
			set { nQuoteID = value; }
		}
  
		[DisplayPropertyCollectionAttribute( true )]
		[TypedCollection( typeof( BRAROZO.SME.Invoice.cQuoteLine ) )]
		public int QuoteLine
		{
			get { return nQuoteLine; }
			set { nQuoteLine = value; }
		}

		/// <summary>
		/// Another name for QuoteLine over the same field, so setting either one changes both.
		/// </summary>
		public int Key
		{
			get { return nQuoteLine; }
			set { nQuoteLine = value; }
		}

		[DisplayPropertyCollectionAttribute( true )]
		[TypedCollection( typeof( BRAROZO.SME.Invoice.cQuoteLine ) )]
		public cNominalAccount NominalAccount
		{
			get
			{
				// Because the object is created on first read, even the NominalAccount.AccountID
				// read in Save attaches a new cNominalAccount built from ConnectionBroker.
				if ( nominalAccount == null )
					nominalAccount = new cNominalAccount( ConnectionBroker );
				return nominalAccount;
			}
			set { nominalAccount = value; }
		}

		[DisplayPropertyCollectionAttribute( true )]
		[TypedCollection( typeof( BRAROZO.SME.Invoice.cQuoteLine ) )]
		public double BaseNet
		{
			get { return dBaseNet; }
			set { dBaseNet = value; }
		}
    
		[DisplayPropertyCollectionAttribute( true )]
		[TypedCollection( typeof( BRAROZO.SME.Invoice.cQuoteLine ) )]
		public double BaseVat
		{
			get { return dBaseVat; }
			set { dBaseVat = value; }
		}
    
		[DisplayPropertyCollectionAttribute( true )]
		[TypedCollection( typeof( BRAROZO.SME.Invoice.cQuoteLine ) )]
		public double BaseGross
		{
			get { return dBaseGross; }
			set { dBaseGross = value; }
		}
    
		[DisplayPropertyCollectionAttribute( true )]
		[TypedCollection( typeof( BRAROZO.SME.Invoice.cQuoteLine ) )]
		public double ConvRate
		{
			get { return dConvRate; }
			set { dConvRate = value; }
		}
    
		[DisplayPropertyCollectionAttribute( true )]
		[TypedCollection( typeof( BRAROZO.SME.Invoice.cQuoteLine ) )]
		public cVATCode VATCode
		{
			get
			{
				if ( vatCode == null )
					vatCode = new cVATCode( connectString );
				return vatCode;
			}
			set { vatCode = value; }
		}
    
		public cCurrencyCode CurrCode
		{
			get
			{
				if ( currCode == null )
					currCode = new cCurrencyCode( connectString );
				return currCode;
			}
			set { currCode = value; }
		}

		/// <summary>
		/// Another name for IsNew, used by Populate; both read and write boolIsNew.
		/// </summary>
		public bool NewLine
		{
			get { return IsNew; }
			set { IsNew = value; }
		}

		[DisplayPropertyCollectionAttribute( true )]
		[TypedCollection( typeof( BRAROZO.SME.Invoice.cQuoteLine ) )]
		public DateTime TransactionDate
		{
			get { return dtTransDate; }
			set { dtTransDate = value; }
		}

		[DisplayPropertyCollectionAttribute( true )]
		[TypedCollection( typeof( BRAROZO.SME.Invoice.cQuoteLine ) )]
		public VatLedger PostingLedger
		{
			get { return vatPostingLedger; }
			set { vatPostingLedger = value; }
		}

		[TypedCollection( typeof( BRAROZO.SME.Invoice.cGoodsLine ) )]
		[DisplayPropertyCollectionAttribute( true )]
		public cStock Stock
		{
			get
			{
				if ( stockItem == null )
					stockItem = new cStock( ConnectionBroker );
				return stockItem;
			}
			set { stockItem = value; }
		}

		private Codes.IndicatorCodeEnum m_indicatorCode;
		[TypedCollection(typeof(BRAROZO.SME.Invoice.cGoodsLine))]
		[DisplayPropertyCollectionAttribute(true)]
		public Codes.IndicatorCodeEnum IndicatorCode
		{
			get { return m_indicatorCode; }
			set { m_indicatorCode = value; }
		}

		[DisplayPropertyCollectionAttribute( true )]
		[TypedCollection( typeof( BRAROZO.SME.Invoice.cGoodsLine ) )]
		public string Description
		{
			get { return sDesc; }
			set { sDesc = value; }
		}

		[DisplayPropertyCollectionAttribute( true )]
		[TypedCollection( typeof( BRAROZO.SME.Invoice.cGoodsLine ) )]
		public double Price
		{
			get { return dPrice; }
			set { dPrice = value; }
		}

		[DisplayPropertyCollectionAttribute( true )]
		[TypedCollection( typeof( BRAROZO.SME.Invoice.cGoodsLine ) )]
		public double Quantity
		{
			get { return nQty; }
			set { nQty = value; }
		}

		[DisplayPropertyCollectionAttribute( true )]
		[TypedCollection( typeof( BRAROZO.SME.Invoice.cGoodsLine ) )]
		public cStockUnit Units
		{
			get
			{
				if ( units == null )
					units = new cStockUnit( ConnectionBroker );
				return units;
			}
			set { units = value; }
		}

		[TypedCollection( typeof( BRAROZO.SME.Invoice.cGoodsLine ) )]
		[DisplayPropertyCollectionAttribute( true )]
		public double TotalDiscount
		{
			get { return dTotalDisc; }
			set { dTotalDisc = value; }
		}

		[TypedCollection( typeof( BRAROZO.SME.Invoice.cGoodsLine ) )]
		[DisplayPropertyCollectionAttribute( true )]
		public int DPPrices
		{
			get { return nDPPrices; }
			set { nDPPrices = value; }
		}

		[DisplayPropertyCollectionAttribute( true )]
		[TypedCollection( typeof( BRAROZO.SME.Invoice.cGoodsLine ) )]
		public int DPQuant
		{
			get { return nDPQuant; }
			set { nDPQuant = value; }
		}
		#endregion

		#region Primary Methods save, refresh, delete
		/// <summary>
		/// Writes the line with two queries, first the header values and then the stock detail,
		/// passing the same IsNew flag and keys to both. On success it fires AfterSave, clears
		/// HasChanged and IsNew, and returns QuoteLine. On any exception it stamps Source, queues
		/// the exception and returns 0.
		/// </summary>
		public int Save()
		{
			int rows = 0;
			int nStockID = 0;
			int nUnitID = 0;

			// only use the stock and unit ids if they have been filled in
			if ( stockItem != null )
				nStockID = stockItem.StockID;
			// Reading the fields rather than the Stock and Units properties avoids creating empty
			// objects; for example, a line with no stock item sends nStockID 0.
			if ( units != null )
				nUnitID = units.Code;

			// Int32.Parse of VATCode.Code is evaluated as an argument, so an empty or non-numeric
			// code throws into the catch before either query runs.
			try
			{
				// save the first bit of the table
				rows = QueryLibInvoice.SaveQuoteLine( ConnectionBroker, IsNew, QuoteID, QuoteLine,
					NominalAccount.AccountID, BaseNet, BaseVat, BaseGross, ConvRate,
					Int32.Parse( VATCode.Code ), CurrCode.CurrencyCode, this.IndicatorCode );
				
				// save the second bit of the table too
				rows = QueryLibInvoice.SaveQuoteDetail( ConnectionBroker, IsNew, QuoteID, QuoteLine, nStockID, sDesc,
					dPrice, nQty, nUnitID, dTotalDisc, nDPPrices, nDPQuant );
			}
			catch(Exception ex)
			{
				// Source is overwritten so the queued entry records the short date and time of the
				// failure followed by the method name.
				ex.Source = DateTime.Now.ToShortDateString() + " " + DateTime.Now.ToShortTimeString() + " : BRAROZO.SME.Invoice.cQuoteLine.Save()";
				AddMessage( ex );
				// A result of 0 tells the caller the save failed; Message then gives the cause.
				return 0;
			}

			// Check to see if event has been attached
			if (AfterSave != null)
				// Notify the event of state change
				AfterSave( this );

			// These flags are cleared and AfterSave fires only when the queries succeeded; a
			// failure is queued in MessageQueue and leaves them set.
			this.HasChanged = false;
			IsNew = false;

			return QuoteLine;
		}

		/// <summary>
		/// Reloads every stored column for the current QuoteID and QuoteLine into this instance,
		/// then loads the stock record through Stock.Refresh. If no row matches, the fields keep
		/// their values. Either way, and even after a caught exception, IsNew and HasChanged end up
		/// false and the current QuoteLine is returned.
		/// </summary>
		public int Refresh()
		{
			try
			{
				OleDbDataReader idr = QueryLibInvoice.SelectQuoteLine( ConnectionBroker,
					QuoteID, QuoteLine );

				if ( idr != null && idr.Read() )
				{
					this.QuoteID = Int32.Parse( idr[ Resource.QuoteID ].ToString() );
					this.QuoteLine = Int32.Parse( idr[ Resource.QuoteLine ].ToString() );
					this.BaseNet = double.Parse( idr[ Resource.BaseNet ].ToString() );
					this.BaseVat = double.Parse( idr[ Resource.BaseVat ].ToString() );
					this.BaseGross = double.Parse( idr[ Resource.BaseGross ].ToString() );
					this.ConvRate = double.Parse( idr[ Resource.ConvRate ].ToString() );
					this.NominalAccount.AccountID = Int32.Parse( idr[ Resource.NominalID ].ToString() );
					this.VATCode.Code = idr[ Resource.VATCode ].ToString() ;
					this.CurrCode.CurrencyCode = idr [ Resource.CurrCode ] .ToString();
					// The direct cast unboxes the column value, so its stored type must be the
					// enum's underlying type; otherwise an InvalidCastException is queued.
					this.IndicatorCode = (IndicatorCodeEnum)idr[Resource.IndCode];
					this.Price = double.Parse(idr[Resource.Price].ToString());
					this.Stock.StockID = Int32.Parse(idr[Resource.StockID].ToString());
					// The stock record is reloaded as soon as its id is set, while Units only
					// receives its code.
					this.Stock.Refresh();
					this.Description = idr[Resource.Description].ToString();
					this.Quantity = double.Parse(idr[Resource.Quantity].ToString());
					this.Units.Code = Int32.Parse(idr[Resource.Units].ToString());
					this.TotalDiscount = double.Parse(idr[Resource.TotalDiscount].ToString());
					this.DPPrices = Int32.Parse(idr[Resource.DPPrices].ToString());
					this.DPQuant = Int32.Parse(idr[Resource.DPQuant].ToString());
				}

				// Closes the reader from SelectQuoteLine once the single row has been read.
				if ( idr != null && !idr.IsClosed )
					idr.Close();
			}
			catch(Exception ex)
			{
				ex.Source = DateTime.Now.ToShortDateString() + " " + DateTime.Now.ToShortTimeString() + " : BRAROZO.SME.Invoice.cQuoteLine.Refresh()";
				AddMessage( ex );
			}

			IsNew = false;
			this.HasChanged = false;
			return QuoteLine;
		}

		/// <summary>
		/// Raises BeforeDelete first so a handler can set CancelDelete. If the delete is not
		/// cancelled, it runs the delete query, sets both keys to zero and returns the row count;
		/// otherwise it returns 0. Unlike Save, it does not catch exceptions from the query, so
		/// they reach the caller.
		/// </summary>
		public virtual int Delete()
		{
			if ( BeforeDelete != null )
				BeforeDelete( this );

			if ( !CancelDelete )
			{
				int rows = QueryLibInvoice.DeleteQuoteLine( ConnectionBroker, QuoteID, QuoteLine );

				// reset the keys
				QuoteID = 0;
				QuoteLine = 0;

				return rows;
			}
			else 
				return 0;
		}

		/// <summary>
		/// Acts only when the line has a quote id and Pessimistic is set. It reloads a separate
		/// copy with the same keys and throws if that copy's LastChange is later than the current
		/// time. Any refresh error goes to the copy's queue, not to this line's queue.
		/// </summary>
		void CheckForNewer()
		{
			if ( QuoteID != 0 && Pessimistic == true )
			{
				cQuoteLine invRefresh = new cQuoteLine( ConnectionBroker, PostingLedger );
				invRefresh.QuoteID = QuoteID;
				invRefresh.QuoteLine = QuoteLine;
				invRefresh.ConnectionBroker = ConnectionBroker;
				invRefresh.Refresh();
				if ( invRefresh.LastChange.CompareTo( DateTime.Now ) > 0 )
					throw new Exception( "A newer version of this quote line exists in database" );
			}
		}
		#endregion
		#region Edit Pattern code
		/// <summary>
		/// Starts true. A successful Save, any Refresh, and Populate through NewLine set it to
		/// false.
		/// </summary>
		bool boolIsNew		=	true;
		bool boolIsEditing	=	false;
		bool hasChanged = false;

		public bool IsNew
		{
			get { return boolIsNew; }
			set { boolIsNew = value; }
		}

		public bool IsEditing
		{
			get { return boolIsEditing; }
			set { boolIsEditing = value; }
		}

		public bool HasChanged
		{
			get { return hasChanged; }
			set { hasChanged = value; }
		}

		/// <summary>
		/// Marks the object as no longer being editing - applied after successful SaveData.
		/// Marks hasChanged = true.
		/// </summary>
		public virtual void EndEdit()      //interface
		{
			// Sets HasChanged so cQuoteLineList.Update saves this line. The snapshot in oldItem
			// stays until the next BeginEdit replaces it.
			IsEditing		=	false;
			hasChanged		=	true;
		}

		cQuoteLine oldItem = null;

		/// <summary>
		/// EditableObject CancelEdit Event
		/// </summary>
		public virtual void CancelEdit()     //interface
		{
			// Outside an edit there is no snapshot, so this check also keeps a null oldItem from
			// being dereferenced.
			if ( IsEditing )
			{
				// Return object to state prior to editing.
				this.QuoteLine = oldItem.QuoteLine;
				this.BaseGross = oldItem.BaseGross;
				this.BaseNet = oldItem.BaseNet;
				this.BaseVat = oldItem.BaseVat;
				this.ConvRate = oldItem.ConvRate;
				this.CurrCode = oldItem.CurrCode;
				this.NominalAccount = oldItem.NominalAccount;
				this.VATCode = oldItem.VATCode;
				this.TransactionDate = oldItem.TransactionDate;
				this.PostingLedger = oldItem.PostingLedger;
				this.IndicatorCode = oldItem.IndicatorCode;
				// The private fields for stock and units are copied directly, so the lazy getters
				// do not create objects just to restore a null.
				this.stockItem = oldItem.stockItem;
				this.Description = oldItem.Description;
				this.Price = oldItem.Price;
				this.Quantity = oldItem.Quantity;
				this.units = oldItem.units;
				this.dTotalDisc = oldItem.dTotalDisc;
				this.nDPPrices = oldItem.nDPPrices;
				this.nDPQuant = oldItem.nDPQuant;
				// End the edit.
				IsEditing = false;
				oldItem = null;
			}
		}

		/// <summary>
		/// IEditableObject BeginEdit Event
		/// </summary>
		public virtual void BeginEdit()  //interface
		{
			if ( !IsEditing )
			{
				// MemberwiseClone makes a shallow copy. The snapshot shares the stock, unit, code
				// and account objects, so CancelEdit restores which objects are attached but not
				// changes made inside them.
				oldItem = (cQuoteLine)this.MemberwiseClone();
				IsEditing = true;
				// Starting an edit already marks the line changed, so even an edit that is
				// cancelled leaves HasChanged true.
				hasChanged = true;
			}
		}
		#endregion
	}

	/// <summary>
	/// A binding list of cQuoteLine objects for one quote, filled by Populate and written back by
	/// Update.
	/// </summary>
	public class cQuoteLineList: cSMEBindingList
	{
		string connectString = "";
		cQuoteLine currentInstance = null;

		public cQuoteLineList(): base( typeof( cQuoteLine ) )
		{
		}

		/// <summary>
		/// The query runs before Clear, so an exception from SelectQuoteLines leaves the earlier
		/// contents in place. Exceptions from parsing are not caught here and reach the caller.
		/// </summary>
		public void Populate( string connectBroker, int nQuoteID )
		{
			OleDbDataReader idr = QueryLibInvoice.SelectQuoteLines( connectBroker, nQuoteID );
			cQuoteLine quoteLine = new cQuoteLine( connectBroker, VatLedger.PurchaseLedger );

			this.Clear();
			
			if ( idr != null )
			while ( idr.Read() )
			{
				quoteLine.QuoteID				=	Int32.Parse( idr[ Resource.QuoteID ].ToString() );
				quoteLine.QuoteLine			=	Int32.Parse( idr[ Resource.QuoteLine ].ToString() );
				quoteLine.BaseNet				=	double.Parse( idr[ Resource.BaseNet ].ToString() );
				quoteLine.BaseVat				=	double.Parse( idr[ Resource.BaseVat ].ToString() );
				quoteLine.BaseGross			=	double.Parse( idr[ Resource.BaseGross ].ToString() );
				quoteLine.ConvRate			=	double.Parse( idr[ Resource.ConvRate ].ToString() );
				quoteLine.NominalAccount.AccountID	=	Int32.Parse( idr[ Resource.NominalID ].ToString() );
				quoteLine.VATCode.Code		=	idr[ Resource.VATCode ].ToString() ;
				quoteLine.CurrCode.CurrencyCode	=	idr [ Resource.CurrCode ] .ToString();
				quoteLine.IndicatorCode		=	(IndicatorCodeEnum)idr[Resource.IndCode];
		
				// Marking the row as not new means a later Save passes false for IsNew to both
				// queries.
				quoteLine.NewLine				=	false;

				quoteLine.Price				=	double.Parse(idr[Resource.Price].ToString());
				// Unlike Refresh, this sets only the stock id and does not reload the stock
				// record.
				quoteLine.Stock.StockID		=	Int32.Parse(idr[Resource.StockID].ToString());
				quoteLine.Description			=	idr[Resource.Description].ToString();
				quoteLine.Quantity			=	double.Parse(idr[Resource.Quantity].ToString());
				quoteLine.Units.Code			=	Int32.Parse(idr[Resource.Units].ToString());
				quoteLine.TotalDiscount		=	double.Parse(idr[Resource.TotalDiscount].ToString());
				quoteLine.DPPrices			=	Int32.Parse(idr[Resource.DPPrices].ToString());
				quoteLine.DPQuant				=	Int32.Parse(idr[Resource.DPQuant].ToString());
				this.Add( quoteLine );
				// A fresh instance is needed for each row because the list stores references;
				// reusing quoteLine would make every entry the same object.
				quoteLine = new cQuoteLine( connectBroker, VatLedger.PurchaseLedger );
			}

			if ( idr != null && !idr.IsClosed )
				idr.Close();
		}

		/// <summary>
		/// Saves each line whose HasChanged is set, in list order, filling an empty
		/// ConnectionBroker from the list first. Save's result is ignored, so failures show only in
		/// each line's own MessageQueue.
		/// </summary>
		public void Update()
		{
			for ( int i = 0; i < this.Count; i++ )
				if ( ( (cQuoteLine)this[i] ).HasChanged )
				{
					if ( ( (cQuoteLine)this[i] ).ConnectionBroker == "" )
						( (cQuoteLine)this[i] ).ConnectionBroker = connectString;
					( (cQuoteLine)this[i] ).Save() ;
				}
		}

		public string ConnectionBroker
		{ get { return connectString; } set { connectString = value; } }
		/// <summary>
		/// Holds whichever line a caller assigns; nothing in this list reads or sets it.
		/// </summary>
		public cQuoteLine Instance
		{ get { return currentInstance; } set { currentInstance = value; } }
	}
}
