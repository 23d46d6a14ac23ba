namespace BRAROZO.SME.Invoice
{
	#region Using Directives
    using System;
	using System.Data.OleDb ;
	using System.ComponentModel.Design;
	using System.ComponentModel;
	using BRAROZO.SME;
	using BRAROZO.SME.Codes;
	using BRAROZO.SME.Contact;
	using BRAROZO.SME.Ledger;
	using BRAROZO.SME.Stock;
    #endregion

    /// <summary>
    /// This class defines a line on a service invoice.
    /// </summary>
	/// <remarks>BRAROZO.SME.cTransactionLine</remarks>
	[TypedCollection(typeof(cServiceLine))]
	public class cServiceLine : cTransactionLine
	{
		#region Service Line Class Declaration

		#region Class Variables
		private cStock stockItem = null;   //THIS FIELD IS THE NEW STOCK OBJECT
		private string sDesc = "" ;                                      //DESCRIPTION OF STOCK
		private double dPrice = 0 ;                                     //CONTRACT PRICE PER UNIT
		private double dTotalDisc = 0 ;                                 //TOTAL DISCOUNT ON UNIT PRICE
		private int nDPPrices = 0 ;                                     //DECIMAL PLACES FOR PRICE FIGURES
		private int nDPQuant = 0 ;                                      //DECIMAL PLACES FOR QUANTITY FIGURES
		private cBin StockBin = null;
		private cServiceInvoice parentInvoice = null;   //Parent Invoice Object contains current invoice item
		#endregion

		#region Events
		/// <summary>
		/// Event fired after this service line is saved
		/// </summary>
		public override event AfterSaveEventHandler AfterSave;
		/// <summary>
		/// Event fired before this service line is deleted
		/// </summary>
		public override event BeforeDeleteEventHandler BeforeDelete;
		#endregion

		#endregion

		#region Constructor(s)
		/// <summary>
		/// Default constructor
		/// </summary>
		public cServiceLine()
			: base()
		{
	    	// New service lines start as new, so the first Save inserts and can write a VAT
	    	// transaction.
	    	IsNew = true;
			this.Bin = new cBin();
		}

		/// <summary>
		/// Default constructor
		/// </summary>
		public cServiceLine(string connectBroker, VatLedger ledgerVat)
			: base(connectBroker, ledgerVat)
		{
	    	IsNew = true;
			Bin = new cBin(connectBroker);
		}

		/// <summary>
		/// Assign a enqueue delegate to the class
		/// </summary>
		public cServiceLine(string connectBroker, VatLedger ledgerVat, ExceptionEnqueued target)
			: base(connectBroker, ledgerVat, target)
		{
	    	// Bin is not created here; the Bin getter creates it on first read with the current
	    	// connection string.
	    	IsNew = true;
		}
		#endregion

		#region Class Properties

		#region Parent Invoice
		/// <summary>
		/// Invoice object containing the service line
		/// </summary>
		/// <value>Parent invoice for the service line</value>
		[DisplayPropertyCollection(false)]
		[TypedCollection(typeof(cServiceLine))]
		public cServiceInvoice Invoice
		{
			get{
				return parentInvoice;
			}
			set{
				parentInvoice = value;
			}
		}
		#endregion

		#region Class Variables
		/// <summary>
		/// Sets or returns the current stock id of this Service Line
		/// </summary>
		[DisplayPropertyCollection(true)]
		[TypedCollection(typeof(cServiceLine))]
		public cStock Stock
		{
			get {
				if(stockItem == null)
					stockItem = new cStock(this.ConnectionBroker);
				return stockItem;
			}
			set {stockItem=value;}
		}

		/// <summary>
		/// Sets or returns the description of this Service Line
		/// </summary>
		[TypedCollection(typeof(cServiceLine))]
		[DisplayPropertyCollection(true)]
		public string Description
		{
			get {return sDesc;}
			set {sDesc=value;}
		}

		/// <summary>
		/// Sets or returns the price of this Service Line
		/// </summary>
		[TypedCollection(typeof(cServiceLine))]
		[DisplayPropertyCollection(true)]
		public double Price
		{
			get {return dPrice;}
			set {dPrice=value;}
		}

		/// <summary>
		/// Sets or returns the total discount to be applied to the unit price
		/// on this Service Line
		/// </summary>
		[TypedCollection(typeof(cServiceLine))]
		[DisplayPropertyCollection(true)]
		public double TotalDiscount
		{
			get {return dTotalDisc;}
			set {dTotalDisc=value;}
		}
			
		/// <summary>
		/// Sets or returns the total decimal places of the price
		/// </summary>
		[TypedCollection(typeof(cServiceLine))]
		[DisplayPropertyCollection(true)]
		public int DPPrices
		{
			get {return nDPPrices;}
			set {nDPPrices=value;}
		}
		
		/// <summary>
		/// Sets or returns the total decimal places of the quantity
		/// </summary>
		[TypedCollection(typeof(cServiceLine))]
		[DisplayPropertyCollection(true)]
		public int DPQuant
		{
			get {return nDPQuant;}
			set {nDPQuant=value;}
		}

		/// <summary>
		/// The bin location of the stock sold
		/// </summary>
		[TypedCollection(typeof(cServiceLine))]
		[DisplayPropertyCollection(true)]
		public cBin Bin
		{
			get {
				if(StockBin == null)
					StockBin = new cBin(this.ConnectionBroker);
				return StockBin;
			}
			set {StockBin=value;}
		}
		#endregion

		#region Derived Class Properties
		/// <summary>
		/// Returns the default vat amount
		/// </summary>
		public override double DefaultVatAmount
		{
			get
			{
				double vatAmt = 0;
				double discountPercent = 0;

				if(this.VATCode !=null)
				{
					// Needs Invoice set whenever VATCode is not null. A missing discount code
					// means no reduction.
					if(this.Invoice.DiscountCode !=null)
						discountPercent = this.Invoice.DiscountCode.Percentage;
					vatAmt = Math.Round((this.BaseNet * this.ConvRate) * (this.VATCode.Rate/100),2);
					// Unlike the goods line, the discounted VAT is rounded to 2 places again.
					// Example: 30.00 with a 12.5% discount gives 26.25; 30.01 with 12.5% gives
					// 26.26 instead of 26.25875.
					return Math.Round(vatAmt - (vatAmt *( discountPercent /100)),2);
				}
				return 0.0;
			}
		}
		#endregion

		#endregion

		#region Public Methods
		/// <summary>
		/// Saves the current service line
		/// </summary>
		/// <returns>The id of the line that has been save</returns>
		public override int Save()
		{
			int error = 0;
			int stockCode=0;
			string stDesc;
			string stCode="";
			
		//Get stock values for database
			if(stockItem !=null)
				stockCode = stockItem.StockID;
			stCode = this.Stock.Code;
			stDesc = this.Stock.Description;

		//Attempt to save the record
			try
			{
				error = QueryLibInvoice.SaveInvoiceLine(this.ConnectionBroker,this.IsNew ,this.InvoiceID ,this.InvoiceLine
					                                   ,this.NominalAccount.AccountID ,this.BaseNet 
					                                   ,this.BaseVat ,this.BaseGross 
					                                   ,this.ConvRate, int.Parse(this.VATCode.Code), 
					                                   this.VATRate,this.CurrCode.CurrencyCode 
					                                   ,this.IndicatorCode);

				// A service line always saves a quantity of 1 and empty units. The price is
				// therefore the full line price.
				error = QueryLibInvoice.SaveSalesDetail(this.ConnectionBroker ,this.IsNew ,this.InvoiceID 
					                                   ,this.InvoiceLine ,stockCode,stCode
					                                   ,stDesc ,this.dPrice ,1 ,"" ,this.dTotalDisc
					                                   ,this.nDPPrices ,this.nDPQuant, this.Bin.BinID);

				// A VAT transaction is written only for a new line on an invoice whose SubType is
				// not 1, 2 or 3 and that has a nominal account ID above zero.
				if(this.parentInvoice.SubType != 1  
					&& this.parentInvoice.SubType != 3  
					&& this.parentInvoice.SubType != 2 
					&& this.IsNew && this.NominalAccount.AccountID >0)
					this.SaveVatTransaction();													//Call private method to save the vat transaction
			}
			catch (Exception e)
			{
				e.Source = DateTime.Now.ToShortDateString()+ " " + DateTime.Now.ToShortTimeString() + " : BRAROZO.SME.Invoice.cServiceLine.Save()";
				base.AddMessage(e);
				return this.InvoiceLine;
			}
			

			//Fire AfterSave event
			if(AfterSave!=null)
				AfterSave(this);
			IsNew=false;
			HasChanged = false;
			return this.InvoiceLine;
		}

		public override int Save(OleDbConnection oleConnection, OleDbTransaction oleTransaction)
		{
			int error = 0;
			int stockCode=0;
			string stDesc;
			string stCode="";
			
		//Get stock values for database
			if(stockItem !=null)
				stockCode = stockItem.StockID;
			stCode = this.Stock.Code;
			stDesc = this.Stock.Description;

		//Attempt to save the record
			try
			{
				error = QueryLibInvoice.SaveInvoiceLine(oleConnection, oleTransaction ,this.IsNew ,this.InvoiceID ,this.InvoiceLine
					                                   ,this.NominalAccount.AccountID ,this.BaseNet 
					                                   ,this.BaseVat ,this.BaseGross 
					                                   ,this.ConvRate, int.Parse(this.VATCode.Code), 
					                                   this.VATRate,this.CurrCode.CurrencyCode 
					                                   ,this.IndicatorCode);

				error = error = QueryLibInvoice.SaveSalesDetail(oleConnection, oleTransaction, this.IsNew ,this.InvoiceID 
					                                   ,this.InvoiceLine ,stockCode,stCode
					                                   ,stDesc ,this.dPrice ,1 ,"" ,this.dTotalDisc
					                                   ,this.nDPPrices ,this.nDPQuant, this.Bin.BinID);

				if(this.parentInvoice.SubType != 1  
					&& this.parentInvoice.SubType != 3  
					&& this.parentInvoice.SubType != 2 
					&& this.IsNew && this.NominalAccount.AccountID >0)
					SaveVatTransaction(oleConnection, oleTransaction);													//Call private method to save the vat transaction
			}
			catch (Exception e)
			{
				e.Source = DateTime.Now.ToShortDateString()+ " " + DateTime.Now.ToShortTimeString() + " : BRAROZO.SME.Invoice.cServiceLine.Save()";
				base.AddMessage(e);
				throw(e);
			}
			

			//Fire AfterSave event
			if(AfterSave!=null)
				AfterSave(this);
			IsNew=false;
			HasChanged = false;
			return this.InvoiceLine;
		}

        /// <summary>
        /// Helper Method that saves the nominal LIN record
        /// </summary>
		private void SaveVatTransaction()
		{
			cVatTrans trans = new cVatTrans(this.ConnectionBroker);

			try
			{
				trans.VATCode.Code = this.VATCode.Code;
				trans.InvVAT = this.BaseVat * this.ConvRate;
				trans.InvNet = this.BaseNet * this.ConvRate;
				// EUPurchaseNoVAT lines go to VAT ledger 10; all others go to ledger 2.
				if(this.IndicatorCode == IndicatorCodeEnum.EUPurchaseNoVAT)
					trans.VatLedger = 10;
				else
					trans.VatLedger = 2;
				trans.IsNew = true;
				trans.InvoiceID = this.InvoiceID;
				trans.InvoiceLine = this.InvoiceLine;
				trans.TransDate = this.TransactionDate;
				// The service line's description is stored as the VAT transaction's invoice
				// reference.
				trans.InvoiceReference = this.Description;
				trans.Save();
			}
			catch(Exception e)
			{
				e.Source = DateTime.Now.ToShortDateString()+ " " + DateTime.Now.ToShortTimeString() + " : BRAROZO.SME.Invoice.cServiceLine.SaveVatTransaction()";
				base.AddMessage(e);
			}
		}

		private void SaveVatTransaction(OleDbConnection oleConnection, OleDbTransaction oleTransaction)
		{
			cVatTrans trans = new cVatTrans(this.ConnectionBroker);

			try
			{
				trans.VATCode.Code = this.VATCode.Code;
				trans.InvVAT = this.BaseVat * this.ConvRate;
				trans.InvNet = this.BaseNet * this.ConvRate;
				if(this.IndicatorCode == IndicatorCodeEnum.EUPurchaseNoVAT)
					trans.VatLedger = 10;
				else
					trans.VatLedger = 2;
				trans.IsNew = true;
				trans.InvoiceID = this.InvoiceID;
				trans.InvoiceLine = this.InvoiceLine;
				trans.TransDate = this.TransactionDate;
				trans.InvoiceReference = this.Description;
				trans.Save(oleConnection, oleTransaction);
			}
			catch(Exception e)
			{
				e.Source = DateTime.Now.ToShortDateString()+ " " + DateTime.Now.ToShortTimeString() + " : BRAROZO.SME.Invoice.cServiceLine.SaveVatTransaction()";
				base.AddMessage(e);
				throw(e);
			}
		}

		/// <summary>
		/// Refresh the data in this class from values stored in the database
		/// </summary>
		/// <returns>The id of the service line refreshed</returns>
		public override int Refresh()
		{	
			//Try to refresh
			try
			{
				OleDbDataReader reader = QueryLibInvoice.SelectSalesInvoiceLine(this.ConnectionBroker, this.InvoiceID, this.InvoiceLine);
				// IsNew is cleared only when a row is found. HasChanged is never reset here.
				if(reader!=null && reader.Read())
				{
					this.InvoiceID = int.Parse(reader[Resource.InvoiceID].ToString());
					this.InvoiceLine = int.Parse(reader[Resource.InvoiceLine].ToString());
					this.BaseNet = double.Parse(reader[Resource.BaseNet].ToString());
					this.BaseVat = double.Parse(reader[Resource.BaseVat].ToString());
					this.BaseGross = double.Parse(reader[Resource.BaseGross].ToString());
					this.ConvRate = double.Parse(reader[Resource.ConvRate].ToString());
					this.NominalAccount.AccountID = int.Parse(reader[Resource.NominalID].ToString());
					this.VATCode.Code = reader[Resource.VATCode].ToString();
					this.CurrCode.CurrencyCode = reader[Resource.CurrCode].ToString();
					this.IndicatorCode=(IndicatorCodeEnum)reader[Resource.IndCode];
					// Set from within the row read, so a line with no matching row keeps its
					// current IsNew value.
					this.IsNew=false;
					this.dPrice = double.Parse(reader[Resource.Price].ToString());
					this.Stock.StockID=int.Parse(reader[Resource.StockID].ToString());
					this.sDesc = reader[Resource.Description].ToString();
					this.dTotalDisc = double.Parse(reader[Resource.TotalDiscount].ToString());
					this.nDPPrices = int.Parse(reader[Resource.DPPrices].ToString());
					this.nDPQuant = int.Parse(reader[Resource.DPQuant].ToString());
				}

				if(reader!=null && !reader.IsClosed)
					reader.Close();
			}
			//If there is an error then catch it
			catch (Exception e)
			{
				e.Source = DateTime.Now.ToShortDateString()+ " " + DateTime.Now.ToShortTimeString() + " : BRAROZO.SME.Invoice.cServiceLine.Refresh()";
				base.AddMessage(e);
			}
			
			return this.InvoiceLine;
		}

		public override int Delete()
		{
			return base.Delete();
		}
		#endregion

	}

    /// <summary>
    /// This class defines a list of service lines.
    /// </summary>
    public class cServiceLineList : cSMEBindingList
	{
		#region Constructors
		/// <summary>
		/// Default constructor
		/// </summary>
		public cServiceLineList()
            : base(typeof(cServiceLine))
		{}
		#endregion

		#region Public Methods
		/// <summary>
		/// Populate the collection with service lines based on a invoice ID.
		/// </summary>
		/// <param name="connectBroker">Connection string</param>
		/// <param name="nInvoiceID">The invoice ID</param>
		public void Populate(string connectBroker, int nInvoiceID)
		{
			OleDbDataReader reader = QueryLibInvoice.SelectInvoiceLines(connectBroker, nInvoiceID);
			// A new instance is made per row because Add keeps the reference; reusing one object
			// would make every entry the last row.
			cServiceLine serviceLineItem = new cServiceLine(connectBroker,VatLedger.SalesLedger);

			//Clear the collection because we might be repopulating it
			Clear();

			if(reader!=null)
			{
				while(reader.Read())
				{
					serviceLineItem.InvoiceID = int.Parse(reader[Resource.InvoiceID].ToString());
					serviceLineItem.InvoiceLine = int.Parse(reader[Resource.InvoiceLine].ToString());
					serviceLineItem.BaseNet = double.Parse(reader[Resource.BaseNet].ToString());
					serviceLineItem.BaseVat = double.Parse(reader[Resource.BaseVat].ToString());
					serviceLineItem.BaseGross = double.Parse(reader[Resource.BaseGross].ToString());
					serviceLineItem.ConvRate = double.Parse(reader[Resource.ConvRate].ToString());
					serviceLineItem.NominalAccount.AccountID = int.Parse(reader[Resource.NominalID].ToString());
					serviceLineItem.VATCode.Code = reader[Resource.VATCode].ToString();
					serviceLineItem.CurrCode.CurrencyCode = reader[Resource.CurrCode].ToString();
					serviceLineItem.IndicatorCode=(IndicatorCodeEnum)reader[Resource.IndCode];
					serviceLineItem.Price = double.Parse(reader[Resource.Price].ToString());
					serviceLineItem.Stock.StockID=int.Parse(reader[Resource.StockID].ToString());
					serviceLineItem.Stock.Code=reader[Resource.StockCode].ToString();
					serviceLineItem.Stock.Description = reader[Resource.Description].ToString();
					serviceLineItem.Description = reader[Resource.Description].ToString();
					serviceLineItem.TotalDiscount = double.Parse(reader[Resource.TotalDiscount].ToString());
					serviceLineItem.DPPrices = int.Parse(reader[Resource.DPPrices].ToString());
					serviceLineItem.DPQuant = int.Parse(reader[Resource.DPQuant].ToString());
					serviceLineItem.Bin.BinID = int.Parse(reader[Resource.BinID].ToString());
					// Cleared after the fields are filled, because the constructor always marks a
					// line as new.
					serviceLineItem.IsNew = false;
					Add(serviceLineItem);

					//Create a new instance ready for the next read
					serviceLineItem = new cServiceLine(connectBroker,VatLedger.SalesLedger);
				}
			}

			//Close the reader
			if(reader!=null && !reader.IsClosed)
				reader.Close();
		}

		#endregion
	}
}
