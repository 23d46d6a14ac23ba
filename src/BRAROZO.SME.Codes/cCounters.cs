/*
 * Holds the single counters record of a company file and moves it to and from the database through
 * QueryLibCodes. The record covers running numbers, the current period, the company EditingMode
 * and a review date. Refresh reads the record, and Save writes it either on its own connection or
 * inside a caller's transaction. Initialise resets the counters to starting values and writes
 * them. Errors are queued through the inherited AddMessage, and only the transactional Save also
 * rethrows.
 */
using System;
using System.Data.OleDb;

namespace BRAROZO.SME.Codes
{
	public	class		cCounters: cCode
	{		
		private		int		nLedgerTransNo = 0;
		private		int		nSalesCount = 0;
		private		int		nPurchCount = 0;
		private		int		nBankCount = 0;
		private		int		nInvoiceNo = 0;
		private		int		nStockCount = 0;
		private		int		nPinSlipNo = 0;
		private		string	connectString = "";
		private     int     currentPeriod = 0;
		private		int		nNominalCount = 0;
		/// <summary>
		/// Kept apart from the inherited CurrentMode: this is the value read from and written to
		/// the record, exposed as CompanyMode.
		/// </summary>
		private		EditingMode	databaseMode = EditingMode.Update;
		private		int		nRemittanceCount = 0;
		private		DateTime	reviewDate;
		
		public		cCounters(string connectBroker)
		{
			connectString = connectBroker;
		}

		public		int					LedgerTransNo
		{
			get {return nLedgerTransNo;} set {nLedgerTransNo=value;}
		}

		public		int					SalesCount
		{
			get {return nSalesCount; } set{ nSalesCount = value;}
		}

		public		int					PurchCount
		{
			get { return nPurchCount; } set { nPurchCount = value;}
		}

		public		int					BankCount
		{
			get	{ return nBankCount; } set {nBankCount = value;}
		}

		public		int					InvoiceNo
		{
			get {return nInvoiceNo; } set {nInvoiceNo = value;}
		}

		public		int					StockCount
		{
			get {return nStockCount; } set {nStockCount = value;}
		}

		public		int					PinSlipNo
		{
			get {return nPinSlipNo; } set { nPinSlipNo = value;}
		}

		public		int					CurrentPeriod
		{
			get { return currentPeriod; } set { currentPeriod = value; }
		}

		public		string				ConnectionBroker
		{
			get {return connectString; } set { connectString = value;}
		}

        public		int					NominalCount
		{
            get { return nNominalCount; } set { nNominalCount = value; }
		}

		public		EditingMode			CompanyMode
		{
			get {return databaseMode; } set { databaseMode = value;}
		}

		public DateTime			ReviewDate
		{
			get
			{
				return reviewDate;
			}
			set
			{
				reviewDate = value;
			}
		}

        public int RemittanceCount
        {
            get { return nRemittanceCount; } set { nRemittanceCount = value; }
        }

		/// <summary>
		/// Failures are queued but not thrown, and -1 is returned in both cases, so callers learn
		/// of an error only through MessageQueue or NewMessage.
		/// </summary>
		public	virtual		int		Save()
		{
			try
			{
				QueryLibCodes.UpdateCounters(connectString,nLedgerTransNo, nSalesCount, nPurchCount, nBankCount, nInvoiceNo, nStockCount, nPinSlipNo, currentPeriod, nNominalCount,databaseMode, nRemittanceCount, reviewDate);
			}
			catch (Exception error)
			{
				error.Source = DateTime.Now.ToShortDateString() + " " + DateTime.Now.ToShortTimeString() + " : BRAROZO.SME.Codes.cCounters.Save()";
				AddMessage(error);
			}
			return -1;
		}
		
		public	virtual		int		Save(OleDbConnection oleConnection, OleDbTransaction oleTransaction)
		{
			try
			{
				QueryLibCodes.UpdateCounters(oleConnection, oleTransaction ,nLedgerTransNo, nSalesCount, nPurchCount, nBankCount, nInvoiceNo, nStockCount, nPinSlipNo, currentPeriod, nNominalCount,databaseMode, nRemittanceCount, reviewDate);
			}
			catch (Exception error)
			{
				error.Source = DateTime.Now.ToShortDateString() + " " + DateTime.Now.ToShortTimeString() + " : BRAROZO.SME.Codes.cCounters.Save()";
				AddMessage(error);
				// The error is rethrown after queuing so that the caller owning the connection and
				// transaction receives it.
				throw error;
			}
			return -1;
		}

		public	virtual		int		Initialise()
		{
			
			Dates dates = new Dates();
			try
			{
				// Sales, purchase, bank, stock and nominal counts start at 1. The ledger, invoice,
				// slip and remittance numbers and the period start at 0.
				LedgerTransNo = 0;
				SalesCount = 1;
				PurchCount = 1;
				BankCount = 1;
				InvoiceNo = 0;
				StockCount = 1;
				PinSlipNo = 0;
				CurrentPeriod = 0;
				NominalCount = 1;
				databaseMode = EditingMode.Update;
				// ReviewDate is set in memory only; it is not among the values passed to
				// InitialiseCounters.
				ReviewDate = new DateTime(1899, 01, 01);
				RemittanceCount = 0;

				QueryLibCodes.InitialiseCounters(connectString, LedgerTransNo, SalesCount, PurchCount, BankCount, InvoiceNo, StockCount, PinSlipNo, CurrentPeriod, NominalCount, (int)databaseMode, RemittanceCount);
			}
			catch (Exception error)
			{
				error.Source = DateTime.Now.ToShortDateString() + " " + DateTime.Now.ToShortTimeString() + " : BRAROZO.SME.Codes.cCounters.Save()";
				AddMessage(error);
			}
			return -1;
		}

		/// <summary>
		/// Reads the counters record back from the company file. With no row the fields keep their
		/// values; a failure is queued.
		/// </summary>
		public	virtual		int		Refresh()
		{
			try
			{
				OleDbDataReader reader = QueryLibCodes.SelectCounters(connectString);
				if (reader != null && reader.Read())
				{
					// Each column goes through ToString and int.Parse, so a null or non-numeric
					// column throws. The catch then queues the error, and fields parsed before it
					// keep their new values.
					nLedgerTransNo = int.Parse(reader[Resource.Counters.LedgerTransNo].ToString());
					nSalesCount = int.Parse(reader[Resource.Counters.SalesCount].ToString());
					nPurchCount = int.Parse(reader[Resource.Counters.PurchCount].ToString());
					nBankCount = int.Parse(reader[Resource.Counters.BankCount].ToString());
					nInvoiceNo = int.Parse(reader[Resource.Counters.InvoiceNo].ToString());
					nStockCount = int.Parse(reader[Resource.Counters.StockCount].ToString());
					nPinSlipNo = int.Parse(reader[Resource.Counters.PinSlipNo].ToString());
					currentPeriod = int.Parse(reader[Resource.Counters.CurrentPeriod].ToString());
					nNominalCount = int.Parse(reader[Resource.Counters.NominalCount].ToString());
					// The stored integer is cast straight to EditingMode without a range check.
					databaseMode = (EditingMode)int.Parse(reader[Resource.Counters.DEBMode].ToString());
					nRemittanceCount = int.Parse(reader[Resource.Counters.RemittanceCount].ToString());
					// A null review date leaves reviewDate unchanged.
					if (reader[Resource.Counters.ReviewDate] != DBNull.Value)
						reviewDate = DateTime.Parse(reader[Resource.Counters.ReviewDate].ToString());
					// IsNew is cleared only when a row was read.
					IsNew = false;
				}
				if (reader != null && !reader.IsClosed)
					reader.Close();
			}
			catch (Exception error)
			{
				error.Source = DateTime.Now.ToShortDateString() + " " + DateTime.Now.ToShortTimeString() + " : BRAROZO.SME.Codes.cCounters.Refresh()";
				AddMessage(error);
			}
			return -1;
		}

		/// <summary>
		/// The counters record cannot be deleted from here; this does nothing and returns 0.
		/// </summary>
		public	virtual		int		Delete()						{	return 0;	}
	}
}
