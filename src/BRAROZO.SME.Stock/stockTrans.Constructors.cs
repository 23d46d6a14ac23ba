using System;
using System.Data.OleDb;

namespace BRAROZO.SME.Stock
{
	public partial class stockTrans
	{
		#region Constructors
		/// <summary>
		/// An empty movement bound to a connection string, filled by StockTransList.
		/// </summary>
		public stockTrans(string connectBroker)
		{
			connectString = connectBroker;
		}

		/// <summary>
		/// Records a stock movement: the movement is written as it is made.
		/// </summary>
		public stockTrans(string connectBroker, DateTime TransDate, string Reference, int BinID, int StockID, string Code, string Description, string BatchRef, string Type, double Quantity, int nPeriodID)
			: this(connectBroker)
		{
			SetValues(TransDate, Reference, BinID, StockID, Code, Description, BatchRef, Type, Quantity, nPeriodID);
			Save();
		}

		/// <summary>
		/// Records a stock movement on the caller's connection and transaction.
		/// </summary>
		public stockTrans(OleDbConnection oleConnection, OleDbTransaction oleTransaction, DateTime TransDate, string Reference, int BinID, int StockID, string Code, string Description, string BatchRef, string Type, double Quantity, int nPeriodID)
		{
			SetValues(TransDate, Reference, BinID, StockID, Code, Description, BatchRef, Type, Quantity, nPeriodID);
			Save(oleConnection, oleTransaction);
		}
		#endregion

		private void SetValues(DateTime TransDate, string Reference, int BinID, int StockID, string Code, string Description, string BatchRef, string Type, double Quantity, int nPeriodID)
		{
			dtTransDate = TransDate;
			reference = Reference;
			binID = BinID;
			stockID = StockID;
			stockCode = Code;
			stockDesc = Description;
			batchRef = BatchRef;
			transType = Type;
			qty = Quantity;
			this.nPeriodID = nPeriodID;
		}
	}
}
