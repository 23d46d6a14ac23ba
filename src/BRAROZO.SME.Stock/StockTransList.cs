/*
 * Loads stock transaction rows from the query library into a binding list of stockTrans objects.
 * Populate gets a reader from QueryLibStock and hands it to PopulateDetails, which builds one
 * stockTrans per row and closes the reader. ConnectionBroker and Instance are plain stored values
 * that Populate neither reads nor sets.
 */
using System;

namespace BRAROZO.SME.Stock
{
	public class StockTransList : cSMEBindingList
	{
		private string connectString = "";
		private stockTrans currentInstance = null;
		
		public StockTransList() : base ( typeof(stockTrans) )
		{
		}
		#region Populate
		public void Populate(string connectBroker)
		{
			System.Data.OleDb.OleDbDataReader reader;
				
			reader = QueryLibStock.SelectStockTransactions(connectBroker);
			
			if(reader != null)
				PopulateDetails(connectBroker, reader);
				
			// PopulateDetails has normally closed the reader already, so this check finds IsClosed
			// true unless that method exited early.
			if(reader != null)
				if(!reader.IsClosed)	reader.Close ();
		}
		
		private void PopulateDetails(string connectBroker, System.Data.OleDb.OleDbDataReader reader)
		{
			if(reader != null)
			{
				while(reader.Read())
				{
					stockTrans newTrans = new stockTrans(connectBroker);
					
					// Columns are parsed from their string form, and nothing here catches these
					// parses. A null column becomes an empty string and makes the parse throw out
					// of the loop, but rows added before it stay in the list.
					newTrans.TransID = int.Parse(reader[Resource.TransID].ToString());
					newTrans.TransDate = DateTime.Parse(reader[Resource.TransactionDate].ToString());
					newTrans.Reference = reader[Resource.Reference].ToString();
					newTrans.BinID = int.Parse(reader[Resource.BinID].ToString());
					newTrans.StockID = int.Parse(reader[Resource.StockID].ToString());
					newTrans.Code = reader[Resource.Code].ToString();
					newTrans.Description = reader[Resource.Desc].ToString();
					newTrans.BatchReference = reader[Resource.BatchRef].ToString();
					newTrans.TransactionType = reader[Resource.Type].ToString();
					newTrans.Quantity = double.Parse(reader[Resource.Quantity].ToString());
					newTrans.PeriodID = int.Parse(reader[Resource.PeriodID].ToString());

					// Only LastChange tolerates a null or unparsable value; either case falls back
					// to DateTime.MinValue.
					try
                    {
						if(reader[Resource.LastChange] != System.DBNull.Value)
							newTrans.LastChange = DateTime.Parse(reader[Resource.LastChange].ToString());
						else
							newTrans.LastChange = DateTime.MinValue;
					}
					catch(Exception)
					{
						newTrans.LastChange = DateTime.MinValue;
					}
					
					this.Add(newTrans);
				}
			}
			if(reader != null)
				if(!reader.IsClosed)	reader.Close ();
		}
		#endregion
		public string ConnectionBroker
		{
			get{ return connectString;  }
			set{ connectString = value; }
		}

		public stockTrans Instance
		{
			get{ return currentInstance;  }
			set{ currentInstance = value; }
		}
	}
}
