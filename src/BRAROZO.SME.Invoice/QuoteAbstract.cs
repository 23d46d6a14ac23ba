/*
 * Holds one sales quote or credit note in memory and moves it to and from the database through
 * QueryLibInvoice. Refresh loads the header row by QuoteID and then reloads the contact, the
 * delivery address and the lines. Save writes the quote, then its header, then each line stamped
 * with the quote's ID. Failures in Save and Refresh are not thrown to the caller but queued in
 * exQueue, and Message exposes the latest one. LastChange and Pessimistic drive a check for a
 * newer stored copy before saving, and BeginEdit and CancelEdit keep a shallow snapshot for undo.
 */
using System;
using BRAROZO.SME.Contact;
using System.Data.OleDb;
using BRAROZO.SME.Codes;

namespace BRAROZO.SME.Invoice
{
	/// <summary>
	/// Description of the class cQuote
	/// </summary>
	[TypedCollection(typeof(cQuote))]	
	public class cQuote: IObject, System.ComponentModel.IEditableObject                                                                                                                                                                                                              
  { 
		#region Constants
		public const string Quote = "I";
		public const string CreditNote = "C";
		/// <summary>
		/// Save passes this as the sales-type argument of SaveQuote for every quote.
		/// </summary>
		private const string csSalesType = "T";
		#endregion
		
		#region Data Definitions
    //	Internal States for message handling  
    private string connectString;
    //
    private DateTime dtLastChange;
    /// <summary>
    /// When true, Save first calls CheckForNewer to compare LastChange with the stored copy.
    /// </summary>
    private bool bPessimist;
    //
    private AfterSaveEventHandler fAfterSave;
		/// <summary>
		/// These delegates back the AfterSave and BeforeDelete events, so Save and Delete can
		/// invoke them directly; each is null when no handler is attached.
		/// </summary>
		private BeforeDeleteEventHandler fBeforeDelete;
		//
		private bool bCancelDelete;
		//
		ExceptionQueue exQueue  = new ExceptionQueue();
		#endregion
		#region Constructors
		/// <summary>
		/// Quote declaration 
		/// </summary>
		public cQuote()
		{
		}
		/// <summary>
		/// Quote declaration using connectBroker
		/// </summary>
		/// <param name="connectBroker"></param>
		public cQuote(string connectBroker)
		{
			// This is stored before any lazy getter runs, because Contact, CurrCode, DiscountCode
			// and DeliveryAddress pass it to the objects they create; the parameterless
			// constructor leaves it null and subscribes no handler.
			connectString = connectBroker;
			// Every queued exception is echoed to the console through MessageEnqueued.
			MessageQueue.NewException += new ExceptionEnqueued(MessageEnqueued);
		}
		/// <summary>
		/// Quote declaration using connectBroker
		/// </summary>
		/// <param name="connectBroker"></param>
		/// <param name="target"></param>
		public cQuote(string connectBroker,ExceptionEnqueued target):this(connectBroker)
		{
			// This runs after the chained constructor, so the caller's handler is added alongside
			// MessageEnqueued and both are notified.
			MessageQueue.NewException += target;
		}
		#endregion
		#region MessageHandler
		/// <summary>
		/// Returns the message of the most recently queued exception, or an empty string when the
		/// queue is empty; older messages stay reachable through MessageQueue.
		/// </summary>
		public string Message
		{
			get
			{
				if (exQueue.Length>0)
					return exQueue[exQueue.Length-1].Message;
				else
					return "";
			}
		}	
		public ExceptionQueue MessageQueue
		{
			get{return exQueue;}
		}			
		
		private void MessageEnqueued(Exception ex)
		{
			Console.WriteLine(ex.Message);
		}
		
		/// <summary>
		/// Save and Refresh route the exceptions they catch through here, so callers learn of
		/// failures only by checking Message or MessageQueue.
		/// </summary>
		public void AddMessage(Exception ex)
		{
			exQueue.Add(ex);			
		}
		#endregion
		
		#region Properties
		/// <summary>
		/// Zero marks a quote that has not been stored: Save then sets IsNew, and CheckForNewer
		/// skips its check.
		/// </summary>
		private int nQuoteID = 0;
		//Relates to @iQuoteID [int]
		public int QuoteID
		{
			get {return nQuoteID;}
			set {nQuoteID = value;}
		}	
		
		private cContact contact = null;
		[DisplayPropertyCollection(true)]
    [TypedCollection(typeof(cQuote))]
    public virtual cContact Contact
		{
			get	
			{
        // The contact is created on first read, so this getter never returns null but may
        // allocate; Save and Refresh both go through it.
        if (contact==null)
          contact  = new cContact(connectString);
        return contact;
			}
			set {contact = value;}
		}
		
		private DateTime dtTransDate = DateTime.Now;
		//Relates to @[daTransDate] [datetime]
		[DisplayPropertyCollection(true)]
    [TypedCollection(typeof(cQuote))]
    public DateTime TransDate
		{
			get{return dtTransDate;}
			set {dtTransDate = value;}
		}
		
		private string sUserRef = "";
		//Relates to @vcUserRef [varchar](15)
		[DisplayPropertyCollection(true)]
    [TypedCollection(typeof(cQuote))]
    public string UserRef
		{
			get {return sUserRef;}
			set {sUserRef = value;}
		}
		
		private string sRef = "";
		//Relates to @vcRef [varchar](50)
		[DisplayPropertyCollection(true)]
    [TypedCollection(typeof(cQuote))]
    public string Reference
		{
			get {return sRef;}
			set {sRef = value;}
		}
		
		private double dQuoteNet = 0;
		//Relates to @dQuoteNet [money]
		[DisplayPropertyCollection(true)]
    [TypedCollection(typeof(cQuote))]
    public double BaseQuoteNet
		{
			get {return dQuoteNet;}
			set {dQuoteNet = value;}
		}
		
		private double dQuoteTotal = 0;
		//Relates to  @dQuoteTotal [money]
		[DisplayPropertyCollection(true)]
    [TypedCollection(typeof(cQuote))]
    public double BaseQuoteTotal
		{
			get {return dQuoteTotal;}
			set {dQuoteTotal = value;}
		}
		
		private double dVATTotal = 0;
		//Relates to @dVATTotal
		[DisplayPropertyCollection(true)]
    [TypedCollection(typeof(cQuote))]
    public double BaseVatTotal
		{
			get {return dVATTotal;}
			set {dVATTotal = value;}
		}
		
		private double dPaid = 0;
		//Relates to @dPaid [money]
		[DisplayPropertyCollection(true)]
    [TypedCollection(typeof(cQuote))]
    public double BasePaid
		{
			get {return dPaid;}
			set {dPaid = value;}
		}
		
		private double dConvRate = 0;
		//Relates to @dConvRate [float]
		[DisplayPropertyCollection(true)]
    [TypedCollection(typeof(cQuote))]
    public double ConvRate
		{
			get {return dConvRate;}
			set {dConvRate = value;}
		}

		private int nStatus = 0;
		[DisplayPropertyCollection(true)]
        [TypedCollection(typeof(cQuote))]
    public int Status
		{
			get {return nStatus;}
			set {nStatus = value;}
		}
		
		private string sType ="";
		//Relates to @vcType [varchar](2)
		[DisplayPropertyCollection(true)]
    [TypedCollection(typeof(cQuote))]
    public string Type			//Indicates Quote or Credit Note
		{
			get {return sType;}
			set {sType = value;}
		}
		
		private int nSubType = 0;
		//Relates to @iSubType [int]
		[DisplayPropertyCollection(true)]
    [TypedCollection(typeof(cQuote))]
    public int SubType // 0=Non, 1= Proforma, 2=Estimate
		{
			get {return nSubType;}
			set {nSubType = value;}
		}

		private int nTrans = 0;
		//Relates to @iTrans [int]
		[DisplayPropertyCollection(true)]
    [TypedCollection(typeof(cQuote))]
    public int TransactionNumber
		{
			get {return nTrans;}
			set {nTrans = value;}
		}
		
		private bool bRecurring =false;
		//Relates to @bRecurring [bit]
		[DisplayPropertyCollection(true)]
    [TypedCollection(typeof(cQuote))]
    public bool Recurring
		{
			get {return bRecurring;}
			set {bRecurring = value;}
		}
		
		private bool bOngoing = false;
		//Relates to @bOngoing [bit]
		[DisplayPropertyCollection(true)]
    [TypedCollection(typeof(cQuote))]
    public bool Ongoing
		{
			get {return bOngoing;}
			set {bOngoing = value;}
		}
		
		private cCurrencyCode currCode = null;
		//Relates to @vcCurrCode [varchar](10)
		[DisplayPropertyCollection(true)]
    [TypedCollection(typeof(cQuote))]
    public cCurrencyCode CurrCode
		{
			get {
        // The currency object is created lazily in the same way as Contact; Save reads
        // CurrencyCode through this getter, so an untouched quote creates an empty currency
        // object.
        if (currCode==null)
          currCode  = new cCurrencyCode(connectString);
        return currCode;
      }
			set {currCode = value;}
		}
		
		private int invoiceNumber = 0;
		//Relates to @iInvoiceNumber [int]
		[DisplayPropertyCollection(true)]
    [TypedCollection(typeof(cQuote))]
    public int InvoiceNumber
		{
			get {return invoiceNumber;}
			set {invoiceNumber = value;}
		}
		
		private string invoiceRef = "";
		//Relates to @vcInvoiceRef [varchar](50)
		[DisplayPropertyCollection(true)]
    [TypedCollection(typeof(cQuote))]
    public string InvoiceReference
		{
			get {return invoiceRef;}
			set {invoiceRef = value;}
		}
		
		private cPSDisc discCode = null;
		//Relates to @vcDiscCode [varchar](20)
		[DisplayPropertyCollection(true)]
    [TypedCollection(typeof(cQuote))]
    public cPSDisc DiscountCode
		{
			get {
        // Save reads the discCode field rather than this getter, so a discount object that was
        // never read is sent as an empty code instead of being created.
        if (discCode==null)
          discCode  = new cPSDisc(ConnectionBroker);
        return discCode;
      }
			set {discCode = value;}
		}
		
		private int discDays = 0;
		//Relates to @iDiscDays [int]
		[DisplayPropertyCollection(true)]
    [TypedCollection(typeof(cQuote))]
    public int DiscountDays
		{
			get {return discDays;}
			set {discDays = value;}
		}
		
		private double discAmount = 0;
		//Relates to @dDiscAmount [money] 
		[DisplayPropertyCollection(true)]
    [TypedCollection(typeof(cQuote))]
    public double BaseDiscountValue
		{
			get {return discAmount;}
			set {discAmount = value;}
		}
		
		private cAddress delAddress = null;
		//Relates to @iDeliveryAddressID [int] 
		[DisplayPropertyCollection(true)]
    [TypedCollection(typeof(cQuote))]
    public cAddress DeliveryAddress
		{
			get {
        // Save reads the delAddress field and sends address ID 0 when none was read; Refresh goes
        // through this getter and so always creates an address.
        if (delAddress==null)
          delAddress  = new cAddress(ConnectionBroker);
        return delAddress;
      }
			set{delAddress = value;}
		}
		
		//Relates to @iLedgTransNo [int] 46
		private int ledgTransNo = 0;
		[DisplayPropertyCollection(true)]
    [TypedCollection(typeof(cQuote))]
    public int LedgerTransactionNumber
		{
			get {return ledgTransNo;}
			set {ledgTransNo = value;}
		}
		//Collection	
		private cQuoteLineList objLines = new cQuoteLineList();
		/// <summary>
		/// The setter replaces the whole list, and CancelEdit relies on this to put back the
		/// snapshot's list.
		/// </summary>
		public cQuoteLineList Lines
		{
			get{return objLines;}
			set {objLines = value;}
		}
		
		/// <summary>
		/// Connection Broker string
		/// </summary>
		public string ConnectionBroker
		{
			get {return connectString;}
			set {connectString = value;}
		}
    /// <summary>
    /// Change Time
    /// </summary>
    public DateTime LastChange
    {
      get{return dtLastChange;}
      set{dtLastChange=value;}
    }
    public bool Pessimistic
    {
      get{return bPessimist;}
      set {bPessimist=value;}
    }

    /// <summary>
    /// The explicit accessors keep handlers in fAfterSave so that Save can raise the event itself.
    /// </summary>
    public virtual event AfterSaveEventHandler AfterSave
    {
      add {fAfterSave += value; }
      remove {fAfterSave -= value;}
    }

    public virtual event BeforeDeleteEventHandler BeforeDelete
    {
      add {fBeforeDelete += value; }
      remove {fBeforeDelete -= value;}
    }
		public bool CancelDelete{get{return bCancelDelete;} set{bCancelDelete=value;}}
		#endregion
		#region Methods
    /// <summary>
    /// save a quote to the database
    /// </summary>
    /// <returns>the quote ID</returns>
    public int Save()
    {
			cQuoteLine objLine;
			int addressID = 0;
			string discCode = "";
			// Reading the fields rather than the lazy getters keeps Save from creating empty
			// objects: a missing address gives ID 0 and a missing discount gives an empty code.
			// The local discCode shadows the field, which is why the field is reached as
			// this.discCode.
			if(delAddress!=null)
				addressID = delAddress.AddressID;
			if(this.discCode!=null)
				discCode = this.discCode.Code;
      try
      {
				// IsNew already starts true; this sets it again for any quote whose ID is zero,
				// and it is cleared only after both header writes succeed.
				if (QuoteID ==0)
					IsNew = true;
        // The check runs before LastChange is stamped with the current time, so it compares the
        // time this copy was loaded or last saved; if it throws, nothing is written.
        CheckForNewer();
        LastChange = DateTime.Now; //with this time
				//set the values
				QuoteID = QueryLibInvoice.SaveQuote(connectString , this.QuoteID, this.Contact.ContactID, 
					                                  TransDate, UserRef, Reference, 
					                                  this.Type.ToString() , csSalesType.ToString()  , 
					                                  this.BasePaid , this.BaseQuoteNet , this.BaseVatTotal, this.BaseQuoteTotal, this.ConvRate,
					                                   this.CurrCode.CurrencyCode, this.Status , 0  , this.TransactionNumber  , this.Recurring ,this.Ongoing, this.LastChange);
        // The header uses the ID that SaveQuote just returned, so for a new quote it is keyed to
        // the newly assigned ID.
        QueryLibInvoice.SaveQuoteHeader(connectString, this.IsNew, this.QuoteID, this.InvoiceNumber ,
					                                     this.InvoiceReference , this.SubType , 
					                                     discCode          , this.DiscountDays , this.BaseDiscountValue, 
					                                     "S", addressID , this.LedgerTransactionNumber);
        // If either write throws, execution skips this line and IsNew keeps its earlier value for
        // the next attempt.
        IsNew = false;
 				// Each line receives the quote's ID and the SL ledger before it saves itself; an
 				// exception from one line ends the loop and leaves the later lines unsaved.
 				for (int i=0;i<Lines.Count;i++)
				{
					objLine = (cQuoteLine)Lines[i];
					objLine.QuoteID = QuoteID;
					objLine.PostingLedger = VatLedger.SL;
					objLine.Save();
				}
      }
      catch(Exception ex)
      {
    		// The Source is overwritten with a timestamp and the method name, and the exception is
    		// queued rather than rethrown.
    		ex.Source = System.DateTime.Now.ToShortDateString()+" "+System.DateTime.Now.ToShortTimeString()+" : BRAROZO.SME.Invoice.cQuote.Save()";
				AddMessage(ex);
      }
      //Trigger the local event for the client window to catch
      if (fAfterSave != null) 
        fAfterSave(this );			
			// AfterSave has already fired here even after a failure, so handlers must check
			// Message; a new quote that failed before SaveQuote returned gives 0.
			return QuoteID;
    }
    /// <summary>
    /// Refresh the quote
    /// </summary>
    /// <returns>the quote ID</returns>
    public int Refresh()
    {
      // The reader starts as null so the catch block can tell whether there is a reader to close.
      OleDbDataReader dataReader = null;
      try
      {
        // If no row matches, Read returns false, no property changes and the unchanged ID is
        // returned.
        dataReader = QueryLibInvoice.SelectQuote(connectString , QuoteID);
        if (dataReader!=null)
        {
          if(dataReader.Read())
          {
						// Each column is converted to text and then parsed, so a NULL column
						// becomes an empty string and the parse throws; properties already set
						// keep their new values, the rest keep their old ones, and the catch
						// closes the reader.
						Ongoing = bool.Parse(dataReader[Resource.Ongoing].ToString());
						Recurring = bool.Parse(dataReader[Resource.Recurring].ToString());
						QuoteID = int.Parse(dataReader[Resource.QuoteID].ToString());
						ConvRate = double.Parse(dataReader[Resource.ConvRate].ToString());
						BasePaid =  double.Parse(dataReader[Resource.BasePaid].ToString());
						BaseQuoteNet = double.Parse(dataReader[Resource.BaseTotalNet].ToString());
						BaseQuoteTotal = double.Parse(dataReader[Resource.BaseTotalGross].ToString());
						BaseVatTotal = double.Parse(dataReader[Resource.BaseTotalVAT].ToString());
						TransDate = DateTime.Parse(dataReader[Resource.TransDate].ToString());
						Status = int.Parse(dataReader[Resource.Status].ToString());
						CurrCode.CurrencyCode = dataReader[Resource.CurrCode].ToString();
						Contact.ContactID = int.Parse(dataReader[Resource.ContactID].ToString());
						Reference = dataReader[Resource.Reference].ToString();
						Type = dataReader[Resource.Type].ToString();
						SubType = int.Parse(dataReader[Resource.SubType].ToString());
						// A nonzero purchase transaction takes precedence, and otherwise the sales
						// transaction is used: PurchTrans 0 with SalesTrans 812 gives 812.
						if(int.Parse(dataReader[Resource.PurchTrans].ToString()) !=0)
							TransactionNumber = int.Parse(dataReader[Resource.PurchTrans].ToString());
						else
							TransactionNumber = int.Parse(dataReader[Resource.SalesTrans].ToString());
						UserRef = dataReader[Resource.UserRef].ToString();
						// These fields are written directly, which has the same effect as their
						// setters because those only assign.
						invoiceNumber = int.Parse(dataReader[Resource.InvoiceNumber].ToString());
						invoiceRef = dataReader[Resource.InvoiceReference].ToString();
						DiscountCode.Code = dataReader[Resource.DiscountCode].ToString();
						discDays= int.Parse(dataReader[Resource.DiscountDays].ToString());
						discAmount = double.Parse(dataReader[Resource.DiscountAmount].ToString());
						DeliveryAddress.AddressID = int.Parse(dataReader[Resource.DeliveryAddressID].ToString());
						ledgTransNo = int.Parse(dataReader[Resource.LedgerTransNum].ToString());
						// LastChange may be NULL in the row; it then keeps its previous value, and
						// CheckForNewer compares against that value.
						if (dataReader[Resource.LastChange] != DBNull.Value)
							LastChange = DateTime.Parse(dataReader[Resource.LastChange].ToString());
						// The reader is closed first: the reloads below share its pooled connection.
						dataReader.Close();
						// Contact is reloaded through its own Refresh, whatever its type.
						Contact.Refresh();
						// Going through the DeliveryAddress getter creates an address object if
						// none existed before it is refreshed.
						DeliveryAddress.Refresh();
						// The lines are loaded by the ID just read from the row.
						objLines.Populate(ConnectionBroker, QuoteID);
          }
        }
        // This close covers the case where no row was read, because the row branch has already
        // closed the reader.
        if (dataReader != null && dataReader.IsClosed == false)
          dataReader.Close();
      }
      catch(Exception ex)
      {
        ex.Source = System.DateTime.Now.ToShortDateString()+" "+System.DateTime.Now.ToShortTimeString()+" : BRAROZO.SME.Invoice.cServiceInvoice.Refresh()";
        if (dataReader != null && dataReader.IsClosed == false)
          dataReader.Close();
				AddMessage(ex);
      }
      return QuoteID;
    }
		/// <summary>
		/// BeforeDelete handlers run first and can veto by setting CancelDelete; a vetoed delete
		/// returns 0 without touching the database, and otherwise the result of DeleteQuote is
		/// returned. Unlike Save, Delete does not catch exceptions.
		/// </summary>
		public virtual int Delete()
		{
			if (fBeforeDelete != null)
				fBeforeDelete(this);
			if (CancelDelete)
				return 0;
			return QueryLibInvoice.DeleteQuote(connectString, QuoteID);
		}
    protected void CheckForNewer()
    {
      // Only stored quotes in pessimistic mode are checked; a new quote or a non-pessimistic quote
      // skips the extra read.
      if (QuoteID!=0 && Pessimistic)
      {
        // The copy has its own message queue, so a failed Refresh on it is not thrown; its
        // LastChange then stays at DateTime.MinValue and the check passes.
        cQuote objInv = new cQuote(ConnectionBroker);
        objInv.QuoteID = QuoteID;
        objInv.ConnectionBroker = this.ConnectionBroker;
        objInv.Refresh();
        // If the stored copy changed at 10:05 and this copy at 10:00, CompareTo returns 1 and the
        // exception aborts Save, which queues it; equal times pass.
        if (objInv.LastChange.CompareTo(this.LastChange)>0)
          throw new Exception("A newer version of this quote exists in database");
      }
    }
    /// <summary>
    /// Calculate the total quote net, vat and gross
    /// </summary>
    protected void TotalQuote()
    {
      // The totals are reset and rebuilt from the lines, so the old header values are replaced
      // rather than added to: lines with net 100 and 50 give BaseQuoteNet 150.
      BaseQuoteNet = 0;
      BaseVatTotal = 0;
      BaseQuoteTotal = 0;
      for (int i=0;i<Lines.Count;i++)
      {
        BaseQuoteNet+=((cQuoteLine)Lines[i]).BaseNet;
        BaseVatTotal+=((cQuoteLine)Lines[i]).BaseVat;
        BaseQuoteTotal+=((cQuoteLine)Lines[i]).BaseGross;
      }
		}
		#endregion
		
		#region IEditableObject Members
    
    /// <summary>
    /// A new object counts as new until a Save completes, and Refresh does not change this flag.
    /// </summary>
    bool boolIsNew = true;
    bool boolIsEditing = false;
    bool hasChanged = false; 
    /// <summary>
    /// This holds the snapshot that BeginEdit takes and CancelEdit restores from.
    /// </summary>
    cQuote oldItem = null;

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
    /// EndEdit keeps the edits and marks the object as changed; the snapshot remains in oldItem,
    /// but CancelEdit ignores it once IsEditing is false.
    /// </summary>
    public virtual void EndEdit() 
    {
      IsEditing=false;
      hasChanged=true;
    }
    public virtual void CancelEdit() 
    {  
      // CancelEdit acts only during an edit and restores just the fields listed below; others,
      // such as InvoiceNumber, the discount settings, DeliveryAddress, BasePaid and LastChange,
      // keep their edited values.
      if(IsEditing) 
      {
        contact = oldItem.Contact;
        ConvRate = oldItem.ConvRate;
        CurrCode = oldItem.CurrCode;
        // Because the snapshot is shallow, this brings back the original list object only if Lines
        // was replaced during the edit; additions or changes inside that list are not undone.
        Lines = oldItem.Lines;
        Ongoing = oldItem.Ongoing;
        BaseQuoteNet = oldItem.BaseQuoteNet;
        BaseQuoteTotal = oldItem.BaseQuoteTotal;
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
      if(!IsEditing) 
      {
        // MemberwiseClone makes a shallow copy, so value fields and strings are captured but
        // Contact, CurrCode, Lines and the other objects stay shared with this instance; a second
        // BeginEdit during an edit keeps the first snapshot.
        oldItem = (cQuote)this.MemberwiseClone();
        IsEditing=true;  
        hasChanged=true;
      }
    }	
	#endregion		
	}
}
