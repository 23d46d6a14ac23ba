/*
 * Represents a stock transaction with plain properties for date, reference, bin, item, batch,
 * type, quantity and period, plus two Save methods that pass those values to
 * QueryLibStock.SaveStockTrans. One Save uses the stored connection string. The other writes
 * through a connection and transaction supplied by the caller, so it can be part of a larger unit
 * of work. TransID and LastChange are filled when rows are loaded, but neither Save passes them
 * on.
 */
using System;

namespace BRAROZO.SME.Stock
{
		
	[TypedCollection( typeof(stockTrans) )]
	public partial class stockTrans
	{		
		#region Class Variables
		private string connectString;
		private int transID;
		private DateTime dtTransDate;
		private string reference;
		private int binID;
		private int stockID;
		private string stockCode;
		private string stockDesc;
		private string batchRef;
		private string transType;
		private double qty;
		private int nPeriodID;
		private DateTime lastChange;
		#endregion
		
		#region Accessors
		[TypedCollection( typeof(stockTrans) )]
		public string ConnectionBroker
		{
			get{ return connectString;  }
			set{ connectString = value; }
		}
		[TypedCollection( typeof(stockTrans) )]
		public int TransID
		{
			get{ return transID;  }
			set{ transID = value; }
		}
		[TypedCollection( typeof(stockTrans) )]
		public DateTime TransDate
		{
			get{ return dtTransDate;  }
			set{ dtTransDate = value; }
		}
		[TypedCollection( typeof(stockTrans) )]
		public string Reference
		{
			get{ return reference;  }
			set{ reference = value; }
		}
		[TypedCollection( typeof(stockTrans) )]
		public int BinID
		{
			get{ return binID;  }
			set{ binID = value; }
		}
		[TypedCollection( typeof(stockTrans) )]
		public int StockID
		{
			get{ return stockID;  }
			set{ stockID = value; }
		}
		[TypedCollection( typeof(stockTrans) )]
		public string Code
		{
			get{ return stockCode;  }
			set{ stockCode = value; }
		}
		[TypedCollection( typeof(stockTrans) )]
		public string Description
		{
			get{ return stockDesc;  }
			set{ stockDesc = value; }
		}
		[TypedCollection( typeof(stockTrans) )]
		public string BatchReference
		{
			get{ return batchRef;  }
			set{ batchRef = value; }
		}
		[TypedCollection( typeof(stockTrans) )]
		public string TransactionType
		{
			get{ return transType;  }
			set{ transType = value; }
		}
		[TypedCollection( typeof(stockTrans) )]
		public double Quantity
		{
			get{ return qty;  }
			set{ qty = value; }
		}
		[TypedCollection( typeof(stockTrans) )]
		public int PeriodID
		{
			get{ return nPeriodID;  }
			set{ nPeriodID = value; }
		}
		[TypedCollection( typeof(stockTrans) )]
		public DateTime LastChange
		{
			get{ return lastChange;  }
			set{ lastChange = value; }
		}
		#endregion
		
		#region Methods
		/// <summary>
		/// Uses the stored connectString, so ConnectionBroker must hold a usable value first. Any
		/// failure is rethrown as a plain Exception whose text joins the original message with the
		/// current local date and time. Only the message is kept, not the original exception, so
		/// its type and stack trace are lost.
		/// </summary>
		public void Save()
		{
			try
            {
                QueryLibStock.SaveStockTrans(connectString, dtTransDate, reference, binID,
                                             stockID, stockCode, stockDesc, batchRef, transType,
                                             qty, PeriodID);
            }
			catch( Exception ex )
            {
                throw new Exception("An exception was thrown attempting to audit the stock trail: " +
                                    ex.Message + "(" +DateTime.Now.ToShortDateString() + " " + DateTime.Now.ToShortTimeString() + ")");
            }
		}
		/// <summary>
		/// This overload writes the same fields and wraps errors the same way, but through the
		/// caller's connection and transaction. This method neither commits nor rolls back, so the
		/// caller decides the transaction's outcome, including after the rethrown exception.
		/// </summary>
		public void Save(System.Data.OleDb.OleDbConnection oleConnection, System.Data.OleDb.OleDbTransaction oleTransaction)
		{
			try
            {
                QueryLibStock.SaveStockTrans(oleConnection, oleTransaction, dtTransDate, reference, binID,
                                             stockID, stockCode, stockDesc, batchRef, transType,
                                             qty, PeriodID);
            }
			catch( Exception ex )
            {
                throw new Exception("An exception was thrown attempting to audit the stock trail: " +
                                    ex.Message + "(" +DateTime.Now.ToShortDateString() + " " + DateTime.Now.ToShortTimeString() + ")");
            }
		}
		#endregion
	}
}
