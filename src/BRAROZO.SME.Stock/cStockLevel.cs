using System;
using System.Data.OleDb;
using System.ComponentModel;

namespace BRAROZO.SME.Stock
{
	/// <summary>
	/// Storage object for the level of one stock item in one bin, with its quantities and turnover
	/// this period, this year, last year and all time.
	/// </summary>
	[TypedCollection(typeof(cStockLevel))]
	public class cStockLevel : IObject, IEditableObject
	{
		#region Events Privates
		private ExceptionQueue exQueue = new ExceptionQueue();
		private string connectString = "";
		private int nStockID = 0;
		private string sCode = "";
		private string sDesc = "";
		private cBin bin = null;
		private double dCurrentLevel = 0;
		private double dMinLevel = 0;
		private double dMaxLevel = 0;
		private double dReorderLevel = 0;
		private int nLeadTime = 0;
		private int nPhysicalLevel = 0;
		private double dQtyTP = 0, dQtyTY = 0, dQtyLY = 0, dQtyAT = 0;
		private double dToTP = 0, dToTY = 0, dToLY = 0, dToAT = 0;
		/// <summary>
		/// True until the level is read from or written to the database, so Save inserts a level
		/// that is not stored yet and updates one that is.
		/// </summary>
		private bool bNewRecord = true;
		#endregion

		#region Constructors
		///<summary>
		///Initializes a new instance of the stock level storage object
		///</summary>
		public cStockLevel()
		{
		}

		///<summary>
		///Initializes a new instance of the stock level storage object
		///</summary>
		///<param name='connectBroker'>A valid connection string</param>
		public cStockLevel(string connectBroker)
		{
			connectString = connectBroker;
			MessageQueue.NewException += new ExceptionEnqueued(MessageEnqueued);
		}
		#endregion

		#region Properties Public
		// The thirteen level figures come first and Bin fourteenth: the stock screens' level grids
		// read the row's cBin from cell 13.
		[DisplayPropertyCollectionAttribute(true)]
		public double CurrentLevel{get{return(dCurrentLevel);}set{dCurrentLevel = value;}}
		[DisplayPropertyCollectionAttribute(true)]
		public double MinLevel{get{return(dMinLevel);}set{dMinLevel = value;}}
		[DisplayPropertyCollectionAttribute(true)]
		public double MaxLevel{get{return(dMaxLevel);}set{dMaxLevel = value;}}
		[DisplayPropertyCollectionAttribute(true)]
		public double ReorderLevel{get{return(dReorderLevel);}set{dReorderLevel = value;}}
		[DisplayPropertyCollectionAttribute(true)]
		public int LeadTime{get{return(nLeadTime);}set{nLeadTime = value;}}
		public double QtyTP{get{return(dQtyTP);}set{dQtyTP = value;}}
		public double QtyTY{get{return(dQtyTY);}set{dQtyTY = value;}}
		public double QtyLY{get{return(dQtyLY);}set{dQtyLY = value;}}
		public double QtyAT{get{return(dQtyAT);}set{dQtyAT = value;}}
		public double ToTP{get{return(dToTP);}set{dToTP = value;}}
		public double ToTY{get{return(dToTY);}set{dToTY = value;}}
		public double ToLY{get{return(dToLY);}set{dToLY = value;}}
		public double ToAT{get{return(dToAT);}set{dToAT = value;}}

		///<summary>
		///Gets or sets the <see cref="bin">cBin</see> the level is held in; created on first read.
		///</summary>
		[DisplayPropertyCollectionAttribute(true)]
		public cBin Bin
		{
			get
			{
				if (bin == null)
					bin = new cBin(connectString);
				return(bin);
			}
			set{bin = value;}
		}

		public int StockID{get{return(nStockID);}set{nStockID = value;}}
		public string Code{get{return(sCode);}set{sCode = value;}}
		public string Description{get{return(sDesc);}set{sDesc = value;}}
		public int PhysicalLevel{get{return(nPhysicalLevel);}set{nPhysicalLevel = value;}}
		[DisplayPropertyCollectionAttribute(true)]
		public bool NewRecord{get{return(bNewRecord);}set{bNewRecord = value;}}

		public string ConnectionBroker
		{
			get{return(connectString);}
			set{connectString = value;}
		}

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
			IsEditing = false;
		}

		public void BeginEdit()
		{
			IsEditing = true;
			HasChanged = true;
		}
		#endregion

		///<summary>
		///Saves the level of the stock item in its bin: inserted when new, otherwise updated
		///</summary>
		public int Save()
		{
			try
			{
				QueryLibStock.SaveStockLevels(connectString, bNewRecord, Bin.BinID, nStockID, dCurrentLevel, dMinLevel, dMaxLevel,
					dReorderLevel, nLeadTime, dQtyTP, dQtyTY, dQtyLY, dQtyAT, dToTP, dToTY, dToLY, dToAT, nPhysicalLevel);
				bNewRecord = false;
			}
			catch(Exception ex)
			{
				ex.Source = DateTime.Now.ToShortDateString() + " " +
					DateTime.Now.ToShortTimeString() +
					" : BRAROZO.SME.Stock.cStockLevel.Save()";
				AddMessage(ex);
			}
			HasChanged = false;
			IsNew = false;
			return(nStockID);
		}

		///<summary>
		///Saves the level on the caller's connection and transaction; a failure is raised to the
		///caller that owns the transaction
		///</summary>
		public int Save(OleDbConnection oleConnection, OleDbTransaction oleTransaction)
		{
			QueryLibStock.SaveStockLevels(oleConnection, oleTransaction, bNewRecord, Bin.BinID, nStockID, dCurrentLevel, dMinLevel, dMaxLevel,
				dReorderLevel, nLeadTime, dQtyTP, dQtyTY, dQtyLY, dQtyAT, dToTP, dToTY, dToLY, dToAT, nPhysicalLevel);
			bNewRecord = false;
			HasChanged = false;
			IsNew = false;
			return(nStockID);
		}

		///<summary>
		///Refreshes the level of StockID in Bin from the database. With no row stored, the values
		///are kept and the level stays new.
		///</summary>
		public int Refresh()
		{
			return Refresh(null, null);
		}

		public int Refresh(OleDbConnection oleConnection, OleDbTransaction oleTransaction)
		{
			try
			{
				OleDbDataReader objReader = QueryLibStock.SelectStockLevels(oleConnection, oleTransaction, connectString, Bin.BinID, nStockID);
				if (objReader != null)
				{
					if (objReader.Read())
						ReadLevel(objReader);
					if (!objReader.IsClosed)
						objReader.Close();
				}
			}
			catch(Exception ex)
			{
				ex.Source = DateTime.Now.ToShortDateString() + " " +
					DateTime.Now.ToShortTimeString() +
					" : BRAROZO.SME.Stock.cStockLevel.Refresh()";
				AddMessage(ex);
				if (oleConnection != null)
					throw ex;
			}
			HasChanged = false;
			return(nStockID);
		}

		///<summary>
		///Deletes the level of the stock item from its bin
		///</summary>
		public int Delete()
		{
			return QueryLibStock.DeleteStockLevel(connectString, Bin.BinID, nStockID);
		}

		/// <summary>
		/// Fills the level from the current row of a stock levels query; the level is then a
		/// stored one.
		/// </summary>
		internal void ReadLevel(OleDbDataReader objReader)
		{
			Bin.BinID = Int32.Parse(objReader[Resource.BinID].ToString());
			Bin.Description = objReader[Resource.BinDescription].ToString();
			nStockID = Int32.Parse(objReader[Resource.StockID].ToString());
			sCode = objReader[Resource.Code].ToString();
			sDesc = objReader[Resource.Description].ToString();
			dCurrentLevel = double.Parse(objReader[Resource.CurrentLevel].ToString());
			dMinLevel = double.Parse(objReader[Resource.MinLevel].ToString());
			dMaxLevel = double.Parse(objReader[Resource.MaxLevel].ToString());
			dReorderLevel = double.Parse(objReader[Resource.ReorderLevel].ToString());
			nLeadTime = Int32.Parse(objReader[Resource.LeadTime].ToString());
			nPhysicalLevel = Int32.Parse(objReader[Resource.PhysicalLevel].ToString());
			dQtyTP = double.Parse(objReader[Resource.QtyTP].ToString());
			dQtyTY = double.Parse(objReader[Resource.QtyTY].ToString());
			dQtyLY = double.Parse(objReader[Resource.QtyLY].ToString());
			dQtyAT = double.Parse(objReader[Resource.QtyAT].ToString());
			dToTP = double.Parse(objReader[Resource.ToTP].ToString());
			dToTY = double.Parse(objReader[Resource.ToTY].ToString());
			dToLY = double.Parse(objReader[Resource.ToLY].ToString());
			dToAT = double.Parse(objReader[Resource.ToAT].ToString());
			bNewRecord = false;
			IsNew = false;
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
