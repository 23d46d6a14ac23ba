using System;
using System.Data.OleDb;

namespace BRAROZO.SME.Stock
{
	/// <summary>
	/// A collection of stock levels: those of one stock item over its bins, or those of one bin
	/// over its stock items.
	/// </summary>
	public class cStockLevelList : cSMEBindingList
	{
		///<summary>
		/// Initializes an empty instance of the collection
		///</summary>
		public cStockLevelList() : base(typeof(cStockLevel))
		{
		}

		///<summary>
		///Populates the collection with the levels of a stock item in each of its bins
		///</summary>
		///<param name='connectBroker'>A valid connection string</param>
		///<param name='nStockID'>The ID of the stock item</param>
		public void PopulateByItem(string connectBroker, int nStockID)
		{
			PopulateDetail(connectBroker, QueryLibStock.SelectStockLevelsByStockID(connectBroker, nStockID));
		}

		///<summary>
		///Populates the collection with the levels of the stock items held in a bin
		///</summary>
		///<param name='connectBroker'>A valid connection string</param>
		///<param name='nBinID'>The ID of the bin</param>
		public void PopulateByBin(string connectBroker, int nBinID)
		{
			PopulateDetail(connectBroker, QueryLibStock.SelectStockLevelsByBinID(connectBroker, nBinID));
		}

		/// <summary>
		/// Replaces the contents with the rows read, so a list populated again holds only the
		/// latest rows.
		/// </summary>
		private void PopulateDetail(string connectBroker, OleDbDataReader objReader)
		{
			ConnectionBroker = connectBroker;
			this.Clear();
			if (objReader != null)
			{
				while(objReader.Read())
				{
					cStockLevel objLevel = new cStockLevel(connectBroker);
					objLevel.ReadLevel(objReader);
					Add(objLevel);
				}
				if (!objReader.IsClosed)
					objReader.Close();
			}
		}
	}
}
