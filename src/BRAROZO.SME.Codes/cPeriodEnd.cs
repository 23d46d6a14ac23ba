/*
 * Represents one period-end record: its ID, end date, year and four counts named Sales, Purchase,
 * Nominal and Stock. Save writes all fields through QueryLibCodes, and Refresh reloads them by
 * PeriodID. Both catch failures into the message queue rather than throwing. The start date has no
 * property, so it keeps its 1 Jan 1901 default and is sent unchanged by every Save.
 */
using System;
using System.Data.OleDb;
using BRAROZO.SME;
using BRAROZO.SME.Codes.Resource;


namespace BRAROZO.SME.Codes
{
	/// <summary>
	/// Summary description for Period.
	/// </summary>
	/// 
	[TypedCollection(typeof(cPeriodEnd))] 
	public class cPeriodEnd : cCode
	{
		private string connectString;
		public event AfterCodeSaveEvent AfterSave;
        public event BeforeCodeDeleteEvent BeforeDelete;

		bool bPessimist;
		bool cancelDelete;
		DateTime lastChange;
		int periodID = 0;
		DateTime startDate = new DateTime(1901, 1, 1);
		/// <summary>
		/// The end date defaults to the moment the object is built.
		/// </summary>
		DateTime endDate = System.DateTime.Now;
		int salesCount = 0;
		int purchaseCount = 0;
		int nominalCount = 0;
		int stockCount = 0;
		int periodYear = 0;


		public cPeriodEnd()
		{
		}

		public cPeriodEnd(string connectBroker)
		{
			connectString = connectBroker;	
		}

		public string ConnectionBroker {
			get { return(connectString);}
			set { connectString = value;}
		}



		public int PeriodID
		{
			get
			{
				return periodID;
			}

			set
			{
				periodID = value;
			}
		}

		[TypedCollection(typeof(cPeriodEnd))] 
		public DateTime EndDate
		{
			get
			{
				return endDate; 
			}

			set
			{
				endDate = value; 
			}
		}

		[TypedCollection(typeof(cPeriodEnd))] 
		public int Sales
		{
			get
			{
				return salesCount; 
			}

			set
			{
				salesCount = value; 
			}
		}

		[TypedCollection(typeof(cPeriodEnd))] 
		public int Purchase
		{
			get
			{
				return purchaseCount; 
			}

			set
			{
				purchaseCount = value; 
			}
		}

		[TypedCollection(typeof(cPeriodEnd))] 
		public int Nominal
		{
			get
			{
				return nominalCount; 
			}

			set
			{
				nominalCount = value; 
			}
		}


		[TypedCollection(typeof(cPeriodEnd))] 
		public int Stock
		{
			get
			{
				return stockCount; 
			}

			set
			{
				stockCount = value; 
			}
		}

		[TypedCollection(typeof(cPeriodEnd))] 
		public int PeriodYear
		{
			get
			{
				return periodYear;
			}

			set
			{
				periodYear = value;
			}
		}

		public int Save()
		{
			try
			{
				// On failure the exception is stored with a timestamped source, and AfterSave is
				// still raised afterwards.
				QueryLibCodes.SavePeriodEnds(connectString, periodID, startDate, endDate, salesCount, purchaseCount, nominalCount, stockCount, periodYear);
			}
			catch( Exception exc )
			{
				// The source string carries the date, the time and the method so that queued
				// errors can be traced.
				exc.Source = DateTime.Now.ToShortDateString()+" "+DateTime.Now.ToShortTimeString() + " : BRAROZO.SME.Codes.cPeriodEnd.Save()";
				this.AddMessage(exc );
			}

			if(AfterSave !=null)
				AfterSave(this);

			return -1;
		}



		/// <summary>
		/// This method refreshes the contents of the code
		/// with information from the database
		/// </summary>
		/// <returns>the period id</returns>
		public int Refresh()
		{
			// Only the first returned row is read; when no row comes back, the fields keep their
			// current values.
			System.Data.OleDb.OleDbDataReader objReader = QueryLibCodes.SelectPeriodEnds(connectString, periodID); 
			try
			{
				if(objReader != null)
					if(objReader.Read())
					{
						periodID = int.Parse(objReader["PeriodID"].ToString());
						// EndDate goes through its property while the other fields are set
						// directly; both just store the value.
						EndDate = DateTime.Parse(objReader["EndDate"].ToString());
						salesCount = int.Parse(objReader["Sales"].ToString());
						purchaseCount = int.Parse(objReader["Purchase"].ToString());
						nominalCount = int.Parse(objReader["Nominal"].ToString());
						stockCount = int.Parse(objReader["Stock"].ToString());
						periodYear = int.Parse(objReader["PeriodYear"].ToString());
					}

				// Tidy up
				if(objReader != null && !objReader.IsClosed)
					objReader.Close();
			}
			catch( Exception exc )
			{
				exc.Source = DateTime.Now.ToShortDateString()+" "+DateTime.Now.ToShortTimeString() + " : BRAROZO.SME.Codes.cPeriodEnd.Refresh()";
				this.AddMessage(exc );
			}

			// Returns PeriodID, which is the value read from the row, or the earlier ID when no
			// row came back.
			return periodID;
		}

		public int Delete()
		{
			return 0;
		}

		public bool Pessimistic
		{
			get
			{
				return bPessimist;
			}

			set
			{
				bPessimist = value;
			}
		}

		public bool CancelDelete
		{
			get
			{
				return cancelDelete;
			}

			set
			{
				cancelDelete = value;
			}
		}

		public DateTime LastChange
		{
			get
			{
				return lastChange;
			}

			set
			{
				lastChange = value;
			}
		}
	}
}
