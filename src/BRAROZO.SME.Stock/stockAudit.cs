/*
 * Records one stock audit entry as soon as it is constructed: each constructor copies its
 * arguments into fields and then saves, either through a connection string or on a connection and
 * transaction the caller already holds. Save failures come back as a new Exception, so a failed
 * write throws out of the constructor and no object is returned.
 */
using System;
using System.Data.OleDb;

namespace BRAROZO.SME.Stock
{
	/// <summary>
	/// Writes an entry to the stock audit trail.
	/// </summary>
	public class stockAudit
	{
		/// <summary>
		/// Set only by the connection-string constructor or the ConnectionBroker property.
		/// </summary>
		private string		connectString;
		private DateTime	dtTransDate;
		private string		reference;
		private string		binName;
		private string		stockCode;
		private string		stockDesc;
		private string		batchRef;
		private string		transType;
		private double		qty;


		/// <summary>
		/// Writes the entry as it is made.
		/// </summary>
		public stockAudit(string connectBroker, DateTime TransDate, string Reference, string Bin, string Code, string Description, string BatchRef, string Type, double Quantity)
		{
			connectString = connectBroker;
			dtTransDate = TransDate; reference = Reference; binName = Bin; stockCode = Code; stockDesc = Description;
			batchRef = BatchRef; transType = Type; qty = Quantity;
			// Saving inside the constructor means building an instance always attempts the write;
			// setting properties afterwards changes nothing stored until Save is called again.
			Save();
		}

		/// <summary>
		/// Writes the entry as it is made, on the caller's connection and transaction.
		/// </summary>
		public stockAudit(OleDbConnection oleConnection, OleDbTransaction oleTransaction, DateTime TransDate, string Reference, string Bin, string Code, string Description, string BatchRef, string Type, double Quantity)
		{
			dtTransDate = TransDate; reference = Reference; binName = Bin; stockCode = Code; stockDesc = Description;
			batchRef = BatchRef; transType = Type; qty = Quantity;
			// connectString is left unset on this path; the write goes through the caller's
			// connection under the given transaction, so committing or rolling back stays with the
			// caller.
			Save(oleConnection, oleTransaction);
		}

		public string ConnectionBroker{get{return(connectString);}set{connectString = value;}}
		public DateTime TransDate{get{return(dtTransDate);}set{dtTransDate = value;}}
		public string Reference{get{return(reference);}set{reference = value;}}
		public string Bin{get{return(binName);}set{binName = value;}}
		public string Code{get{return(stockCode);}set{stockCode = value;}}
		public string Description{get{return(stockDesc);}set{stockDesc=value;}}
		public string BatchReference{get{return(batchRef);}set{batchRef=value;}}
		public string TransactionType{get{return(transType);}set{transType=value;}}
		public double Qunatity{get{return(qty);}set{qty=value;}}

		public void Save()
		{
			try
			{
				QueryLibStock.SaveStockAudit(connectString, dtTransDate, reference, binName, stockCode, stockDesc, batchRef, transType, qty);
			}
			catch(Exception ex)
			{
				// Wraps the failure in a plain Exception carrying the original message and the
				// current date and time; the original exception is not kept as the inner
				// exception.
				throw new Exception("An exception was thrown attempting to audit the stock trail: " + ex.Message + "(" + DateTime.Now.ToShortDateString() + " " + DateTime.Now.ToShortTimeString() + ")");
			}
		}

		public void Save(OleDbConnection oleConnection, OleDbTransaction oleTransaction)
		{
			try
			{
				QueryLibStock.SaveStockAudit(oleConnection, oleTransaction, dtTransDate, reference, binName, stockCode, stockDesc, batchRef, transType, qty);
			}
			catch(Exception ex)
			{
				throw new Exception("An exception was thrown attempting to audit the stock trail: " + ex.Message + "(" + DateTime.Now.ToShortDateString() + " " + DateTime.Now.ToShortTimeString() + ")");
			}
		}

	}
}
