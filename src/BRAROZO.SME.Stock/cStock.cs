using System;
using System.Data.OleDb;
using System.ComponentModel;
using BRAROZO.SME.Codes;
using BRAROZO.SME.Contact;

namespace BRAROZO.SME.Stock
{
	/// <summary>
	/// Storage object for a stock item: code, description, prices, nominal account, VAT code,
	/// location, category, unit, suppliers and decimal places.
	/// </summary>
	[TypedCollection(typeof(cStock))]
	public class cStock : IObject, IEditableObject
	{
		#region Events Privates
		private ExceptionQueue exQueue = new ExceptionQueue();
		private cStock oldStock = null;
		private int nStockID = 0;
		private string sCode = "";
		private string sDesc = "";
		private double dCost = 0;
		private double dSalePrice = 0;
		private cNominalAccount nominalAccount = null;
		private cVATCode vatCode = null;
		private string sLocation = "";
		private cStockCategory category = null;
		private cStockUnit unitCode = null;
		private cSupplier mainSupplier = null;
		private cSupplier altSupplier = null;
		/// <summary>
		/// Three decimal places unless set, as cStockList reads an empty setting.
		/// </summary>
		private int nDPPrices = 3;
		private int nDPQuantity = 3;
		private string connectString = "";
		#endregion

		public event AfterSaveEventHandler AfterSave;

		public event BeforeDeleteEventHandler BeforeDelete;

		private bool bCancelDelete;
		public bool CancelDelete{get{return(bCancelDelete);}set{bCancelDelete = value;}}

		#region Constructors
		///<summary>
		///Initializes a new instance of the stock storage object
		///</summary>
		public cStock()
		{
		}

		///<summary>
		///Initializes a new instance of the stock storage object
		///</summary>
		///<param name='connectBroker'>A valid connection string</param>
		public cStock(string connectBroker)
		{
			connectString = connectBroker;
			MessageQueue.NewException += new ExceptionEnqueued(MessageEnqueued);
			IsNew = true;
		}
		#endregion

		#region Properties Private
		/// <summary>
		/// Gets a message associated with the most recent event
		/// </summary>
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

		/// <summary>
		/// Gets the <see cref="MessageQueue">ExceptionQueue</see> object
		/// </summary>
		public ExceptionQueue MessageQueue { get { return exQueue; } }
		#endregion

		#region Events Protected
		private void MessageEnqueued(Exception ex)
		{
			System.Console.WriteLine(ex.Message);
		}
		#endregion

		#region Methods Public
		/// <summary>
		/// Adds a message to the end of the message queue
		/// </summary>
		public void AddMessage(Exception ex)
		{
			exQueue.Add(ex);
		}

		#region IEditableObject Members
		public void EndEdit()
		{
			IsEditing = false;
		}

		public void CancelEdit()
		{
			StockID = oldStock.StockID;
			Code = oldStock.Code;
			Description = oldStock.Description;
			Cost = oldStock.Cost;
			SalePrice = oldStock.SalePrice;
			IsEditing = false;
			HasChanged = false;
		}

		public void BeginEdit()
		{
			oldStock = (cStock)this.MemberwiseClone();
			IsEditing = true;
			HasChanged = true;
		}
		#endregion
		#endregion

		#region Properties Public
		/// <summary>
		/// String representing connection broker that returns a connection string
		/// </summary>
		public string ConnectionBroker
		{
			get{return(connectString);}
			set{connectString = value;}
		}

		[DisplayPropertyCollectionAttribute(true)]
		[TypedCollection(typeof(cStock))]
		public int StockID
		{
			get{return(nStockID);}
			set{nStockID = value;}
		}

		[DisplayPropertyCollectionAttribute(true)]
		[TypedCollection(typeof(cStock))]
		public string Code
		{
			get{return(sCode);}
			set{sCode = value;}
		}

		[DisplayPropertyCollectionAttribute(true)]
		[TypedCollection(typeof(cStock))]
		public string Description
		{
			get{return(sDesc);}
			set{sDesc = value;}
		}

		[DisplayPropertyCollectionAttribute(true)]
		[TypedCollection(typeof(cStock))]
		public double Cost
		{
			get{return(dCost);}
			set{dCost = value;}
		}

		[DisplayPropertyCollectionAttribute(true)]
		[TypedCollection(typeof(cStock))]
		public double SalePrice
		{
			get{return(dSalePrice);}
			set{dSalePrice = value;}
		}

		/// <summary>
		/// Created on first read, so an item with none set reports AccountID 0.
		/// </summary>
		public cNominalAccount NominalAccount
		{
			get
			{
				if (nominalAccount == null)
					nominalAccount = new cNominalAccount(connectString);
				return(nominalAccount);
			}
			set{nominalAccount = value;}
		}

		public cVATCode VatCode
		{
			get
			{
				if (vatCode == null)
					vatCode = new cVATCode(connectString);
				return(vatCode);
			}
			set{vatCode = value;}
		}

		public string Location
		{
			get{return(sLocation);}
			set{sLocation = value;}
		}

		public cStockCategory Category
		{
			get
			{
				if (category == null)
					category = new cStockCategory(connectString);
				return(category);
			}
			set{category = value;}
		}

		public cStockUnit UnitCode
		{
			get
			{
				if (unitCode == null)
					unitCode = new cStockUnit(connectString);
				return(unitCode);
			}
			set{unitCode = value;}
		}

		public cSupplier MainSupplier
		{
			get
			{
				if (mainSupplier == null)
					mainSupplier = new cSupplier(connectString);
				return(mainSupplier);
			}
			set{mainSupplier = value;}
		}

		public cSupplier AlternativeSupplier
		{
			get
			{
				if (altSupplier == null)
					altSupplier = new cSupplier(connectString);
				return(altSupplier);
			}
			set{altSupplier = value;}
		}

		public int DPPrices
		{
			get{return(nDPPrices);}
			set{nDPPrices = value;}
		}

		public int DPQuantity
		{
			get{return(nDPQuantity);}
			set{nDPQuantity = value;}
		}
		#endregion

		#region Methods Public overrides
		///<summary>
		///Saves the stock item; a StockID of 0 inserts it and takes the new ID.
		///</summary>
		///<returns>An integer value representing the stock ID</returns>
		public int Save()
		{
			try
			{
				// An unset VAT code is stored as 0.
				int nVATCode = 0;
				if (VatCode.Code.Trim() != "")
					nVATCode = int.Parse(VatCode.Code);
				nStockID = QueryLibStock.SaveStock(connectString, nStockID, sCode, sDesc, dCost, dSalePrice,
					NominalAccount.AccountID, nVATCode, sLocation, Category.Code, UnitCode.Code,
					MainSupplier.ContactID, AlternativeSupplier.ContactID, nDPPrices, nDPQuantity);
			}
			catch(Exception ex)
			{
				ex.Source = DateTime.Now.ToShortDateString() + " " +
					DateTime.Now.ToShortTimeString() +
					" : BRAROZO.SME.Stock.cStock.Save()";
				AddMessage(ex);
			}
			if (AfterSave != null)
				AfterSave(this);
			HasChanged = false;
			IsNew = false;
			return(nStockID);
		}

		///<summary>
		///Refreshes the stock item with values from the database
		///</summary>
		///<returns>An integer value representing the stock ID</returns>
		public int Refresh()
		{
			try
			{
				OleDbDataReader objReader = QueryLibStock.SelectStockItem(connectString, nStockID);
				if (objReader != null)
				{
					if (objReader.Read())
					{
						sCode = objReader[Resource.StockCode].ToString();
						sDesc = objReader[Resource.Description].ToString();
						dCost = double.Parse(objReader[Resource.Cost].ToString());
						dSalePrice = double.Parse(objReader[Resource.SalePrice].ToString());
						NominalAccount.AccountID = ParseID(objReader[Resource.NominalID].ToString());
						VatCode.Code = objReader[Resource.VATCode].ToString();
						sLocation = objReader[Resource.Location].ToString();
						Category.Code = objReader[Resource.Category].ToString();
						UnitCode.Code = ParseID(objReader[Resource.UnitCode].ToString());
						MainSupplier.ContactID = ParseID(objReader[Resource.MainSupplier].ToString());
						AlternativeSupplier.ContactID = ParseID(objReader[Resource.AltSupplier].ToString());
						if (objReader[Resource.DPPrices].ToString() != "")
							nDPPrices = int.Parse(objReader[Resource.DPPrices].ToString());
						if (objReader[Resource.DPQuantity].ToString() != "")
							nDPQuantity = int.Parse(objReader[Resource.DPQuantity].ToString());
					}
				}
				if (objReader != null && !objReader.IsClosed)
					objReader.Close();
			}
			catch(Exception ex)
			{
				ex.Source = DateTime.Now.ToShortDateString() + " " +
					DateTime.Now.ToShortTimeString() +
					" : BRAROZO.SME.Stock.cStock.Refresh()";
				AddMessage(ex);
			}
			HasChanged = false;
			IsNew = false;
			return(nStockID);
		}

		///<summary>
		///Deletes the stock item
		///</summary>
		///<returns>Returns -1 when the item was deleted, 0 when the deletion was cancelled.</returns>
		public virtual int Delete()
		{
			if (BeforeDelete != null)
				BeforeDelete(this);
			if (!bCancelDelete)
			{
				QueryLibStock.DeleteStock(connectString, nStockID);
				nStockID = 0;
				return(-1);
			}
			return(0);
		}
		#endregion

		#region Methods Private
		/// <summary>
		/// An empty ID column maps to 0, as in cStockList.
		/// </summary>
		private static int ParseID(string sValue)
		{
			if (sValue.Trim() == "")
				return 0;
			return int.Parse(sValue);
		}
		#endregion

		#region Properties
		private bool boolIsNew = true;
		public bool IsNew
		{
			get { return boolIsNew;}
			set { boolIsNew = value;}
		}

		private bool boolIsEditing = false;
		public bool IsEditing
		{
			get { return boolIsEditing;}
			set { boolIsEditing = value;}
		}

		private bool hasChanged = false;
		public bool HasChanged
		{
			get { return hasChanged;}
			set { hasChanged = value;}
		}
		#endregion
	}
}
