namespace BRAROZO.SME.Invoice
{
	#region Using Directives
    using System;
	using System.Data.OleDb;
	using System.ComponentModel.Design;
	using System.ComponentModel;
	using BRAROZO.SME;
	using BRAROZO.SME.Codes;
	using BRAROZO.SME.Contact;
	using BRAROZO.SME.Stock;
	using BRAROZO.SME.Ledger;
    #endregion


    /// <summary>
    /// This class defines a line on a goods invoice.
    /// </summary>
	/// <remarks>BRAROZO.SME.cTransactionLine, BRAROZO.SME.Stock.cStock, BRAROZO.SME.DataAccess, BRAROZO.SME.Codes.cStockUnit</remarks>
	[TypedCollection(typeof(cGoodsLine))]
	public class cGoodsLine : cTransactionLine
	{
		#region Goods Line Class Declaration

		#region Class Variables
		private cStock stockItem = null;   //THIS FIELD IS THE NEW STOCK OBJECT
		private string sDesc = "" ;                                      //DESCRIPTION OF STOCK
		private double dPrice = 0 ;                                     //CONTRACT PRICE PER UNIT
		private double nQty = 0 ;                                       //QUANTITY OF STOCK
		private cStockUnit units = null ;                               //UNIT TYPE
		private double dTotalDisc = 0 ;                                 //TOTAL DISCOUNT ON UNIT PRICE
		private int nDPPrices = 0 ;                                     //DECIMAL PLACES FOR PRICE FIGURES
		private int nDPQuant = 0 ;                                      //DECIMAL PLACES FOR QUANTITY FIGURES
		private cBin StockBin = null;
		private cTradingInvoice parentInvoice = null;   //Parent Invoice Object contains current invoice item

		//Internal Use Variables
		private cGoodsLine oldItem = null;        //Stores the oldItem versions for users who chose to cancel an edit

		#endregion

		#region Events
		/// <summary>
		/// Event fired after this goods line is saved
		/// </summary>
	    public override event AfterSaveEventHandler AfterSave;
		/// <summary>
		/// Event fired before this goods line is deleted
		/// </summary>
        public override event BeforeDeleteEventHandler BeforeDelete;
		#endregion

		#endregion

		#region Constructors
		public cGoodsLine()
		: base()
		{}

		public cGoodsLine(string connectBroker, VatLedger ledgerVat)
		: base(connectBroker, ledgerVat)
		{}

		public cGoodsLine(string connectBroker, VatLedger ledgerVat, ExceptionEnqueued target)
		: base(connectBroker, ledgerVat, target)
		{}
		#endregion

		#region Class Properties

		#region Parent Invoice
		/// <summary>
		/// Invoice object containing the goods line
		/// </summary>
		/// <value>Parent invoice for the goods line</value>
		[TypedCollection(typeof(cGoodsLine))]
		[DisplayPropertyCollection(false)]
		public cTradingInvoice Invoice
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
		/// Sets or returns the current stock item of this Goods Line
		/// </summary>
		[DisplayPropertyCollection(true)]
		[TypedCollection(typeof(cGoodsLine))]
		public cStock Stock
		{
			// Created on first read with the connection string current at that moment. Changing
			// ConnectionBroker later does not affect an object already created.
			get {
				if(stockItem == null)
					stockItem = new cStock(this.ConnectionBroker);
				return stockItem;
			}
			set {stockItem=value;}
		}

		/// <summary>
		/// Sets or returns the description of this Goods Line
		/// </summary>
		[DisplayPropertyCollection(true)]
		[TypedCollection(typeof(cGoodsLine))]
		public string Description
		{
			get {return sDesc;}
			set {sDesc=value;}
		}

		/// <summary>
		/// Sets or returns the price of this Goods Line
		/// </summary>
		[DisplayPropertyCollection(true)]
		[TypedCollection(typeof(cGoodsLine))]
		public double Price
		{
			get {return dPrice;}
			set {dPrice=value;}
		}

		/// <summary>
		/// Sets or returns the quantity of this Goods Line
		/// </summary>
		[DisplayPropertyCollection(true)]
		[TypedCollection(typeof(cGoodsLine))]
		public double Quantity
		{
			get {return nQty;}
			set {nQty=value;}
		}

		/// <summary>
		/// Sets or returns the unit type of this Goods Line
		/// </summary>
		[DisplayPropertyCollection(true)]
		[TypedCollection(typeof(cGoodsLine))]
		public cStockUnit Units
		{
			get {
				if (units == null)
					units = new cStockUnit(this.ConnectionBroker);
				return units;
			}
			set {units=value;}
		}

		/// <summary>
		/// Sets or returns the total discount to be applied to the unit price
		/// on this Goods Line
		/// </summary>
		[TypedCollection(typeof(cGoodsLine))]
		[DisplayPropertyCollection(true)]
		public double TotalDiscount
		{
			get {return dTotalDisc;}
			set {dTotalDisc=value;}
		}

		/// <summary>
		/// Sets or returns the total decimal places of the price
		/// </summary>
		[DisplayPropertyCollection(true)]
		[TypedCollection(typeof(cGoodsLine))]
		public int DPPrices
		{
			get {return nDPPrices;}
			set {nDPPrices=value;}
		}
		
		/// <summary>
		/// Sets or returns the total decimal places of the quantity
		/// </summary>
		[TypedCollection(typeof(cGoodsLine))]
		[DisplayPropertyCollection(true)]
		public int DPQuant
		{
			get {return nDPQuant;}
			set {nDPQuant=value;}
		}

		/// <summary>
		/// The bin location of the stock sold
		/// </summary>
		[TypedCollection(typeof(cGoodsLine))]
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
				// With no VAT code the default amount is zero, whatever the net value is.
				if(this.VATCode !=null)
				{
					// Reads Invoice without a null check, so a parent invoice must be set before
					// this property is read whenever VATCode is not null. With no discount code
					// the full rounded VAT is returned.
					if(this.Invoice.DiscountCode !=null)
						discountPercent = this.Invoice.DiscountCode.Percentage;
					// VAT is worked out in converted currency and rounded to 2 places before the
					// invoice discount is taken off. The result after discount is not rounded
					// again. Example: BaseNet 100, ConvRate 1.5, rate 20 gives 30.00; a 12.5%
					// discount gives 30 - 3.75 = 26.25.
					vatAmt = Math.Round((this.BaseNet * this.ConvRate) * (this.VATCode.Rate/100),2);
					return vatAmt - (vatAmt *( discountPercent /100));
				}
				return 0.0;
			}
		}
		#endregion

		#endregion

		#region Public Methods
		
		/// <summary>
		/// Saves the current goods line
		/// </summary>
		/// <returns>The id of the line that has been save</returns>
		public override int Save()
		{
			int iError = 0 ;
			int stockCode=0;
			string stCode="";
			string stDesc = "";
			int intUnit = 0;

		//Get stock values for database
			if(stockItem !=null)
				stockCode = stockItem.StockID;
			stCode = this.Stock.Code;
			stDesc = this.Stock.Description; 
			if(units != null)
				intUnit = units.Code;

		//Attempt to save the record
			try
			{
				iError = QueryLibInvoice.SaveInvoiceLine(this.ConnectionBroker,this.IsNew ,this.InvoiceID 
						,this.InvoiceLine,this.NominalAccount.AccountID ,this.BaseNet 
						,this.BaseVat ,this.BaseGross ,this.ConvRate 
						,int.Parse(this.VATCode.Code),
						VATRate,
						this.CurrCode.CurrencyCode 
						,this.IndicatorCode);

				// Detail row for the stock, price, quantity, units, discount, decimal places and
				// bin. It is keyed by the same InvoiceID and InvoiceLine as the line row above it.
				iError = QueryLibInvoice.SaveSalesDetail(this.ConnectionBroker,this.IsNew ,this.InvoiceID 
					,this.InvoiceLine ,stockCode,stCode
					,stDesc ,this.dPrice ,this.nQty 
					,this.Units.Unit ,this.dTotalDisc,this.nDPPrices
					,this.nDPQuant ,this.Bin.BinID);

				// A VAT transaction is written only for a new line on an invoice whose SubType is
				// not 1, 2 or 3 and that has a nominal account ID above zero. Re-saving an
				// existing line never writes a second one.
				if(this.parentInvoice.SubType != 1  
					&& this.parentInvoice.SubType != 3  
					&& this.parentInvoice.SubType != 2 
					&& this.IsNew && this.NominalAccount.AccountID >0)
					SaveVatTransaction();					//Call private method to save the vat transaction
			}
			catch (Exception e)
			{
				e.Source = DateTime.Now.ToShortDateString()+ " " + DateTime.Now.ToShortTimeString() + " : BRAROZO.SME.Invoice.cGoodsLine.Save()";
				base.AddMessage(e);
				return this.InvoiceLine;
			}

			//Fire AfterSave event
			if(AfterSave!=null)
				AfterSave(this);
			// These flags are cleared and AfterSave fires only when the steps above did not
			// fail, because the catch records the message and returns.
			this.HasChanged = false;
			this.IsNew=false;
			return this.InvoiceLine;
		}

		public int Save(OleDbConnection oleConnection, OleDbTransaction oleTransaction)
		{
			int iError = 0 ;
			int stockCode=0;
			string stCode="";
			string stDesc = "";
			int intUnit = 0;

		//Get stock values for database
			if(stockItem !=null)
				stockCode = stockItem.StockID;
			stCode = this.Stock.Code;
			stDesc = this.Stock.Description; 
			if(units != null)
				intUnit = units.Code;

		//Attempt to save the record
			try
			{
				iError = QueryLibInvoice.SaveInvoiceLine(oleConnection, oleTransaction,this.IsNew ,this.InvoiceID 
						,this.InvoiceLine,this.NominalAccount.AccountID ,this.BaseNet 
						,this.BaseVat ,this.BaseGross ,this.ConvRate 
						,int.Parse(this.VATCode.Code),
						VATRate,
						this.CurrCode.CurrencyCode 
						,this.IndicatorCode);

				iError = QueryLibInvoice.SaveSalesDetail(oleConnection, oleTransaction,this.IsNew ,this.InvoiceID 
					,this.InvoiceLine ,stockCode,stCode
					,stDesc ,this.dPrice ,this.nQty 
					,this.Units.Unit ,this.dTotalDisc,this.nDPPrices
					,this.nDPQuant ,this.Bin.BinID);

				if(this.parentInvoice.SubType != 1  
					&& this.parentInvoice.SubType != 3  
					&& this.parentInvoice.SubType != 2 
					&& this.IsNew && this.NominalAccount.AccountID >0)
					SaveVatTransaction(oleConnection, oleTransaction);					//Call private method to save the vat transaction
			}
			catch (Exception e)
			{
				e.Source = DateTime.Now.ToShortDateString()+ " " + DateTime.Now.ToShortTimeString() + " : BRAROZO.SME.Invoice.cGoodsLine.Save()";
				base.AddMessage(e);
				throw(e);
			}

			//Fire AfterSave event
			if(AfterSave!=null)
				AfterSave(this);
			this.HasChanged = false;
			this.IsNew=false;
			return this.InvoiceLine;
		}

		/// <summary>
		/// Private method to save vat transactions for nominal posting.
		/// </summary>
		private void SaveVatTransaction()
		{
			cVatTrans trans = new cVatTrans(this.ConnectionBroker);

			try
			{
				trans.VATCode.Code = this.VATCode.Code;
				// The amounts are stored in converted currency (base times ConvRate), matching the
				// basis used by DefaultVatAmount.
				trans.InvVAT = this.BaseVat * this.ConvRate;
				trans.InvNet = this.BaseNet * this.ConvRate;
				// Lines marked EUPurchaseNoVAT are posted to VAT ledger 10; every other indicator
				// goes to ledger 2.
				if(this.IndicatorCode == IndicatorCodeEnum.EUPurchaseNoVAT)
					trans.VatLedger = 10;
				else
					trans.VatLedger = 2;
				trans.TransDate = this.TransactionDate;
				trans.NewRecord = true;
				trans.InvoiceID = this.InvoiceID;
				trans.InvoiceLine = this.InvoiceLine;
				trans.Save();
			}
			catch(Exception e)
			{
				e.Source = DateTime.Now.ToShortDateString()+ " " + DateTime.Now.ToShortTimeString() + " : BRAROZO.SME.Invoice.cGoodsLine.SaveVatTransaction()";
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
				trans.TransDate = this.TransactionDate;
				trans.NewRecord = true;
				trans.InvoiceID = this.InvoiceID;
				trans.InvoiceLine = this.InvoiceLine;
				trans.Save(oleConnection, oleTransaction);
			}
			catch(Exception e)
			{
				e.Source = DateTime.Now.ToShortDateString()+ " " + DateTime.Now.ToShortTimeString() + " : BRAROZO.SME.Invoice.cGoodsLine.SaveVatTransaction()";
				base.AddMessage(e);
				throw;
			}
		}

		/// <summary>
		/// Refresh the data in this class from values stored in the database
		/// </summary>
		/// <returns>The id of the goods line refreshed</returns>
		public override int Refresh()
		{	
			OleDbDataReader reader = null;
			//Try to refresh
			try
			{
				// Only the first row is read. If no row matches, the fields keep their current
				// values, yet the line is still marked not new and unchanged below.
				reader = QueryLibInvoice.SelectSalesInvoiceLine(this.ConnectionBroker,this.InvoiceID,this.InvoiceLine);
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
					// This is a direct unboxing cast, so the column's stored type must match the
					// underlying type of IndicatorCodeEnum, or an InvalidCastException is caught
					// below.
					this.IndicatorCode=(IndicatorCodeEnum)reader[Resource.IndCode];
					this.dPrice = double.Parse(reader[Resource.Price].ToString());
					this.Stock.StockID=int.Parse(reader[Resource.StockID].ToString());
					this.Stock.Refresh();
					this.sDesc = reader[Resource.Description].ToString();
					this.nQty = double.Parse(reader[Resource.Quantity].ToString());
					this.Units.Unit = reader[Resource.Units].ToString();
					this.dTotalDisc = double.Parse(reader[Resource.TotalDiscount].ToString());
					this.nDPPrices = int.Parse(reader[Resource.DPPrices].ToString());
					this.nDPQuant = int.Parse(reader[Resource.DPQuant].ToString());
				}

				// The reader is closed here on the success path. If an exception while parsing
				// skips this close, the finally block below closes it.
				if(reader!=null && !reader.IsClosed)
					reader.Close();
			}
			//If there is an error then catch it
			catch (Exception e)
			{
				e.Source = DateTime.Now.ToShortDateString()+ " " + DateTime.Now.ToShortTimeString() + " : BRAROZO.SME.Invoice.cGoodsLine.Refresh()";
				base.AddMessage(e);
				return this.InvoiceLine;
			}
			finally
			{
				if(reader!=null && !reader.IsClosed)
					reader.Close();
			}
		
			// These flags are cleared even when the read found no row.
			this.IsNew=false;
			this.HasChanged = false;
			return this.InvoiceLine;
		}

		public override int Delete()
		{
			return base.Delete();
		}

        /// <summary>
        /// Cancels any pending edits to the back office database
        /// </summary>
		public override void CancelEdit()
		{
			// Does nothing unless BeginEdit has been called first. It copies the saved fields back
			// and then leaves edit mode.
			if (IsEditing)
			{
				this.Stock=oldItem.Stock;
				this.Description=oldItem.Description;
				this.Price=oldItem.Price;
				this.Quantity=oldItem.Quantity;
				this.Units=oldItem.Units;
				this.TotalDiscount=oldItem.TotalDiscount;
				this.DPPrices=oldItem.DPPrices;
				this.DPQuant=oldItem.DPQuant;
				this.InvoiceLine=oldItem.InvoiceLine;
				this.BaseGross=oldItem.BaseGross;
				this.BaseNet=oldItem.BaseNet;
				this.BaseVat=oldItem.BaseVat;
				this.ConvRate=oldItem.ConvRate;
				this.CurrCode=oldItem.CurrCode;
				this.NominalAccount=oldItem.NominalAccount;
				this.VATCode=oldItem.VATCode;
				this.TransactionDate=oldItem.TransactionDate;
				this.PostingLedger=oldItem.PostingLedger;
				this.IndicatorCode=oldItem.IndicatorCode;
				IsEditing=false;
				oldItem=null;
			}
		}

        /// <summary>
        /// Sets up a backup of the current object and then calls the SetEdit
        /// method to set the object to edit mode
        /// </summary>
        public override void BeginEdit()
        {
            // A second call while already editing keeps the first snapshot. HasChanged is set at
            // once so Update will save this line.
            if (!IsEditing)
            {
                oldItem = (cGoodsLine)this.MemberwiseClone();
                IsEditing = true;
				HasChanged = true;
            }
        }
		#endregion

	}

	#region Goods Line List Declaration

	/// <summary>
	/// This class defines a list of goods lines.
	/// </summary>
	public class cGoodsLineList : cSMEBindingList
	{
		private string connectString = "";
		private cGoodsLine currentInstance = null;
	
		#region Constructors
		/// <summary>
		/// Default constructor
		/// </summary>
		public cGoodsLineList()
            : base(typeof(cGoodsLine))
		{}
		#endregion

		#region Public Methods
		/// <summary>
		/// Populate the collection with goods lines based on a invoice ID.
		/// </summary>
		/// <param name="connectBroker">Connection string</param>
		/// <param name="nInvoiceID">The invoice ID</param>
		public void Populate(string connectBroker, int nInvoiceID)
		{
			OleDbDataReader reader = QueryLibInvoice.SelectInvoiceLines(connectBroker, nInvoiceID);
			// A fresh line object is made for every row because Add keeps the reference. Reusing
			// one object would leave every entry pointing at the last row read.
			cGoodsLine goodsLineItem = new cGoodsLine(connectBroker,VatLedger.SalesLedger);

			//Clear the collection because we might be repopulating it
			Clear();

			if(reader!=null)
			{
				while(reader.Read())
				{
					goodsLineItem.InvoiceID = int.Parse(reader[Resource.InvoiceID].ToString());
					goodsLineItem.InvoiceLine = int.Parse(reader[Resource.InvoiceLine].ToString());
					goodsLineItem.BaseNet = double.Parse(reader[Resource.BaseNet].ToString());
					goodsLineItem.BaseVat = double.Parse(reader[Resource.BaseVat].ToString());
					goodsLineItem.BaseGross = double.Parse(reader[Resource.BaseGross].ToString());
					goodsLineItem.ConvRate = double.Parse(reader[Resource.ConvRate].ToString());
					goodsLineItem.NominalAccount.AccountID = int.Parse(reader[Resource.NominalID].ToString());
					goodsLineItem.VATCode.Code = reader[Resource.VATCode].ToString();
					goodsLineItem.CurrCode.CurrencyCode = reader[Resource.CurrCode].ToString();
					goodsLineItem.IndicatorCode=(IndicatorCodeEnum)reader[Resource.IndCode];
					// Rows loaded from the database are marked as existing lines, so a later Save
					// updates them instead of inserting.
					goodsLineItem.NewLine = false;
					goodsLineItem.Price = double.Parse(reader[Resource.Price].ToString());
					goodsLineItem.Stock.StockID=int.Parse(reader[Resource.StockID].ToString());
					goodsLineItem.Stock.Code=reader[Resource.StockCode].ToString();
					goodsLineItem.Stock.Description = reader[Resource.Description].ToString();
					// The same Description column fills both the stock description and the line
					// description.
					goodsLineItem.Description = reader[Resource.Description].ToString();
					goodsLineItem.Quantity = double.Parse(reader[Resource.Quantity].ToString());
					goodsLineItem.Units.Unit = reader[Resource.Units].ToString();
					goodsLineItem.TotalDiscount = double.Parse(reader[Resource.TotalDiscount].ToString());
					goodsLineItem.DPPrices = int.Parse(reader[Resource.DPPrices].ToString());
					goodsLineItem.DPQuant = int.Parse(reader[Resource.DPQuant].ToString());
					goodsLineItem.Bin.BinID = int.Parse(reader[Resource.BinID].ToString());
					Add(goodsLineItem);

					//Create a new instance ready for the next read
					goodsLineItem = new cGoodsLine(connectBroker,VatLedger.SalesLedger);
				}
			}

			//Close the reader
			if(reader!=null && !reader.IsClosed)
				reader.Close();
		}

		/// <summary>
		/// Saves only lines whose HasChanged is set. A line with an empty connection string is
		/// given this list's ConnectionBroker first, so that value must be set before calling.
		/// </summary>
		public void Update()
		{
			for (int i = 0; i < this.Count; i++)
			{
				if (((cGoodsLine)this[i]).HasChanged) 
				{
					if (((cGoodsLine)this[i]).ConnectionBroker == "")
						((cGoodsLine)this[i]).ConnectionBroker = connectString;
					((cGoodsLine)this[i]).Save();
				}
			}
		}

		/// <summary>
		/// Sets or returns the Connection Broker
		/// </summary>
		public string ConnectionBroker
		{
			get {return connectString;}
			set {connectString=value;}
		}

		/// <summary>
		/// Returns the current instance of cGoodsLine
		/// </summary>
		public cGoodsLine Instance
		{
			get {return currentInstance;}
			set {currentInstance=value;}
		}
		#endregion
	}
	#endregion
}
