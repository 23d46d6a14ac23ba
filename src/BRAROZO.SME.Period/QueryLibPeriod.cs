/*
 * Wraps the period, VAT-period, ageing and year-end stored procedures behind static methods. Each
 * method builds an OleDbCommand of type StoredProcedure, taking the procedure and parameter names
 * from Resource, and passes it to Core.DataAccess.dataLayer.ExecuteOLEReader with the caller's
 * connection string. The Select methods return an open OleDbDataReader, or null when the procedure
 * gives no rows, so the caller owns that reader and must close it; GetPreviousYearDates and
 * cVATPeriodList do so. The write methods report success as -1 and, where they catch exceptions,
 * failure as 0. AgeBalances reads every balance row into memory first and only then issues one
 * update per contact.
 */
using System;
using System.Collections;
using System.Data;
using System.Data.OleDb;
using BRAROZO.Core.DataAccess;

namespace BRAROZO.SME.Period
{
	internal class QueryLibPeriod
	{
		public QueryLibPeriod()
		{
			
		}

		#region SavePeriod
		/// <summary>Saves the Period information.</summary>
		/// <param name="sdbConnect">Database connection string.</param>
		/// <param name="nPeriodID">ID of the period when updating an existing period.  Is 0 for new period.</param>
		public static int SavePeriod(string sdbConnect,int nPeriodID, int nPeriodNo, int nPeriodYearID,  DateTime dtPeriodStartDate, DateTime dtPeriodEndDate, bool bSalesPeriodEnd, bool bPurchasePeriodEnd, bool bNominalPeriodEnd, bool bStockPeriodEnd)
		{
			OleDbDataReader rsData;
			OleDbCommand oCommand = new OleDbCommand();
		
			oCommand.CommandType = System.Data.CommandType.StoredProcedure;
			
			// OleDb binds parameters by position, not by name, so the order of these Add calls has
			// to match the procedure's parameter order; the dates are sent as short date strings
			// in the current culture's format.
			oCommand.Parameters.Add(Resource.paramPeriodNo, nPeriodNo);
			oCommand.Parameters.Add(Resource.paramPeriodYearID, nPeriodYearID);
			oCommand.Parameters.Add(Resource.paramPeriodStartDate, dtPeriodStartDate.ToShortDateString());
			oCommand.Parameters.Add(Resource.paramPeriodEndDate, dtPeriodEndDate.ToShortDateString());
			oCommand.Parameters.Add(Resource.paramSalesPeriodEnd, bSalesPeriodEnd);
			oCommand.Parameters.Add(Resource.paramPurchasePeriodEnd, bPurchasePeriodEnd);
			oCommand.Parameters.Add(Resource.paramNominalPeriodEnd, bNominalPeriodEnd);
			oCommand.Parameters.Add(Resource.paramStockPeriodEnd, bStockPeriodEnd);

			// A non-zero nPeriodID selects the update procedure and adds the ID after the other
			// eight values; zero selects the insert procedure, which gets only those eight.
			if(nPeriodID != 0)
			{
				oCommand.Parameters.Add(Resource.paramPeriodID, nPeriodID);
				oCommand.CommandText = Resource.UpdatePeriod;
			}
			else
				oCommand.CommandText = Resource.InsertPeriod;
			
			
			rsData = Core.DataAccess.dataLayer.ExecuteOLEReader(sdbConnect, oCommand);

			// When nPeriodNo is 0, the number is looked up afterwards from SelectMaxPeriod and
			// read from the MaxPeriodNo column; any other nPeriodNo is returned unchanged.
			if(nPeriodNo == 0)
			{
				oCommand = new OleDbCommand(Resource.SelectMaxPeriod);
				oCommand.CommandType = System.Data.CommandType.StoredProcedure;
				oCommand.Parameters.Add(Resource.paramPeriodNo, nPeriodNo);
				rsData = Core.DataAccess.dataLayer.ExecuteOLEReader(sdbConnect, oCommand);
				if(rsData != null)
				{
					// If no row comes back, or the reader is null, the method returns 0.
					if(!rsData.Read())
					{
						if(rsData != null && rsData.IsClosed == false)
							rsData.Close();
						nPeriodNo = 0;
					}
					else
					{
						// An empty or non-numeric column value makes int.Parse throw, and with no
						// catch in this method that exception reaches the caller.
						nPeriodNo = int.Parse(rsData[Resource.MaxPeriodNo].ToString());
						if(rsData != null && rsData.IsClosed == false)
							rsData.Close();
					}		
				}
			}
			return nPeriodNo;
		}
		#endregion

		#region AgeBalances
		/// <summary>
		/// runs through all the sales or purchase ledgers and moves the period bal to 1 month 
		/// bal and moves 1 month bal to 2 and so on... on y/e tims to term is moved to last yr
		/// </summary>
		/// <param name="sConnectionString">String to connect to the database used when executing the read</param>
		/// <param name="Ledger">Identifies the ledger to the re-aged sales or purchase </param>
		/// <param name="nPeriodID">Current Period Identifier</param>
		/// <param name="bYearEnd">True of the period ending is a year end</param>
		/// <returns>-1 if succeeds, 0 otherwise</returns>
		public static int AgeBalances(string sConnectionString, PeriodEndLedger Ledger, int nPeriodID, bool bYearEnd)
		{
			bool bQuit						= false;
			OleDbDataReader rsData;
			ArrayList Balances				= new ArrayList();
			BalancesStruct AgedBalances;
			OleDbCommand oCommand			= new OleDbCommand();
			// The update command is reused for every contact, with its parameters cleared before
			// each row.
			OleDbCommand oCommandUpdate	= new OleDbCommand();

			oCommand.CommandType = System.Data.CommandType.StoredProcedure;
			oCommandUpdate.CommandType = System.Data.CommandType.StoredProcedure;
			try
			{
				// Get the balances for the correct ledger
				if(Ledger == PeriodEndLedger.eCustomer)
					oCommand.CommandText = Resource.SelectCustomerBalancesAgedByPeriodID;
				// Only eCustomer and eSupplier set a procedure here; for any other ledger
				// CommandText stays empty.
				if(Ledger == PeriodEndLedger.eSupplier)
					oCommand.CommandText = Resource.SelectSupplierBalancesAgedByPeriodID;
				
				// The select runs for the period after the one passed in, so nPeriodID 5 queries
				// period 6; in the default unchecked context, int.MaxValue would wrap to
				// int.MinValue.
				nPeriodID ++;
				oCommand.Parameters.Add(Resource.paramPeriodID, nPeriodID);
				
				rsData = Core.DataAccess.dataLayer.ExecuteOLEReader(sConnectionString, oCommand);
				
				do 
				{
					if(rsData != null)
					{
						if (rsData.Read()) 
						{
							// AgedBalances = Pass the aged balances into the struct 
							AgedBalances = new BalancesStruct();
							// A null or non-numeric column makes Parse throw. The catch below
							// turns that into a 0 return with no rows updated, because updates
							// only start after the whole read.
							AgedBalances.nContactID = int.Parse(rsData[Resource.ContactID].ToString());
							// The this-month balance and the this-month turnover are zeroed for
							// every contact, whatever kind of period end this is.
							AgedBalances.dblBalTM = 0;

							// if it is a year end then the aged balances stay the same
							AgedBalances.dblBalM1 = double.Parse(rsData[Resource.BalM1].ToString());
							AgedBalances.dblBalM2 = double.Parse(rsData[Resource.BalM2].ToString());
							AgedBalances.dblBalM3 = double.Parse(rsData[Resource.BalM3].ToString());

							AgedBalances.dblTOTM		= 0;
							AgedBalances.dblTOYTD		= double.Parse(rsData[Resource.TOYTD].ToString());							
							AgedBalances.dblTOLY		= double.Parse(rsData[Resource.TOLY].ToString());	
							// At year end, this year's turnover becomes last year's and this
							// year's restarts at zero: TOYTD 1200 and TOLY 900 become TOYTD 0 and
							// TOLY 1200. Otherwise both are written back as they were read.
							if(bYearEnd == true)
							{
								AgedBalances.dblTOLY	= AgedBalances.dblTOYTD;
								AgedBalances.dblTOYTD	= 0;
							}
							// Add to the list
							Balances.Add(AgedBalances);
						}
						else
							bQuit = true;
					}
					else 
						bQuit = true;
				} while (bQuit == false);

				// The reader is closed before any update is issued, so no update runs while it is
				// still open.
				if(rsData != null && rsData.IsClosed == false)
					rsData.Close();			

				// Now update the database with the aged balances
				foreach(BalancesStruct Bal in Balances) 
				{
					// Clearing is needed because the same command is reused; without it, each row
					// would add another set of eight parameters.
					oCommandUpdate.Parameters.Clear();

					oCommandUpdate.CommandText = Resource.UpdateBalancesAgedBals;

					oCommandUpdate.Parameters.Add(Resource.paramBalTM, Bal.dblBalTM);
					oCommandUpdate.Parameters.Add(Resource.paramBalM1, Bal.dblBalM1);
					oCommandUpdate.Parameters.Add(Resource.paramBalM2, Bal.dblBalM2);
					oCommandUpdate.Parameters.Add(Resource.paramBalM3, Bal.dblBalM3);
					oCommandUpdate.Parameters.Add(Resource.paramTOTM, Bal.dblTOTM);
					oCommandUpdate.Parameters.Add(Resource.paramTOYTD, Bal.dblTOYTD);
					oCommandUpdate.Parameters.Add(Resource.paramTOLY, Bal.dblTOLY);					
					oCommandUpdate.Parameters.Add(Resource.paramContactID, Bal.nContactID);

					// If one update throws, the contacts already updated stay updated, the rest
					// are not, and the method returns 0.
					Core.DataAccess.dataLayer.ExecuteOLEReader(sConnectionString, oCommandUpdate);
				}

				return -1;
			}
			catch 
			{
				return 0;
			}
		}
		#endregion AgeBalances

		#region UpdateTransactionPeriods
		/// <summary>  Updates the Transaction periods (heavy stuff) all trans no's are changed </summary>
		/// <param name="sConnectString">Connection string </param>
		/// <param name="Ledger">Ledger that is required to be updated - sales or purchase</param>
		/// <param name="nPeriodID">Identifies the period to be updated</param>
		public static int UpdateTransactionPeriods(string sConnectString, PeriodEndLedger Ledger, int nPeriodID, DateTime dtStartDate, DateTime dtEndDate, bool bYearEnd)
		{
			// Sales and purchase period ends take the period ID, while the stock period end takes
			// only the year-end flag.
			try
			{

				OleDbDataReader rsData;
				OleDbCommand oCommand = new OleDbCommand();

				oCommand.CommandType = System.Data.CommandType.StoredProcedure;
				if(Ledger == PeriodEndLedger.eCustomer)
				{
					oCommand.CommandText = Resource.EndSalesPeriod;
					oCommand.Parameters.Add(Resource.paramPeriodID, nPeriodID);
				}

				if(Ledger == PeriodEndLedger.eSupplier)
				{
					oCommand.CommandText = Resource.EndPurchasePeriod;
					oCommand.Parameters.Add(Resource.paramPeriodID, nPeriodID);
				}
				if(Ledger == PeriodEndLedger.Stock)
				{
					oCommand.CommandText = Resource.EndStockPeriod;
					oCommand.Parameters.Add(Resource.paramYearEnd, bYearEnd);
				}

				rsData = Core.DataAccess.dataLayer.ExecuteOLEReader(sConnectString, oCommand);

				if(rsData != null && rsData.IsClosed == false)
					rsData.Close();	

				// Returns -1 once the procedure has run, and 0 if building or running the command
				// throws.
				return -1;
			}
			catch
			{
				return 0;
			}
		}

		#endregion UpdateTransactionPeriods

		#region SelectPeriod
		/// <summary>
		/// Returns an adapter rather than a reader. It holds its own connection, which
		/// DataAdapter.Fill opens and closes itself, so the caller has no reader to close.
		/// </summary>
		public static OleDbDataAdapter SelectPeriod(string sdbConnect)
		{

			OleDbCommand oCommand =  new OleDbCommand(Resource.SelectPeriodsAll, new OleDbConnection(sdbConnect));
			oCommand.CommandType  =  System.Data.CommandType.StoredProcedure;

			return new OleDbDataAdapter(oCommand);

		}

		/// <summary>
		/// Overloaded method to allow queries on period table to return singe record
		/// </summary>
		public static OleDbDataReader SelectPeriod(string sdbConnect, int nValue, int nQryField)
		{
			OleDbDataReader rsData;
			OleDbCommand oCommand = new OleDbCommand();
					
			oCommand.CommandType = System.Data.CommandType.StoredProcedure;
			
			// nQryField 1 looks the period up by ID; any other value treats nValue as a period
			// year ID.
			if(nQryField == 1)
			{
				oCommand.CommandText = Resource.SelectPeriodByID;
				oCommand.Parameters.Add(Resource.paramPeriodID, nValue);
			}
			else
			{
				oCommand.CommandText = Resource.SelectPeriodByYearID;
				oCommand.Parameters.Add(Resource.paramPeriodYearID, nValue);
			}

			rsData = Core.DataAccess.dataLayer.ExecuteOLEReader(sdbConnect, oCommand);

			if(rsData != null)
			{
				// An empty result is closed here and reported as null, so any non-null return has
				// at least one unread row and the caller must close it.
				if(!rsData.HasRows)
				{
					if(rsData != null && rsData.IsClosed == false)
						rsData.Close();
					return null;
				}
				else
					return rsData;
			}
			else
				return	null;
		}

		/// <summary>
		/// Finds the period whose end date equals dtDate; the date goes in as a DateTime, unlike
		/// SavePeriod, which sends short date strings.
		/// </summary>
		public static OleDbDataReader SelectPeriod(string sdbConnect, DateTime dtDate)
		{
			OleDbDataReader rsData;
			OleDbCommand oCommand = new OleDbCommand();

			oCommand.CommandType = System.Data.CommandType.StoredProcedure;

			oCommand.CommandText = Resource.SelectPeriodByEndDate;
			oCommand.Parameters.Add(Resource.paramPeriodEndDate, dtDate);
		
			rsData = Core.DataAccess.dataLayer.ExecuteOLEReader(sdbConnect, oCommand);

			if(rsData != null)
			{
				if(!rsData.HasRows)
				{
					if(rsData != null && rsData.IsClosed == false)
						rsData.Close();
					return null;
				}
				else
					return rsData;
			}
			else
				return	null;
		}
		#endregion

		#region Delete Period
		/// <summary>
		/// Deletes by period number; with no catch here, a failure throws instead of returning 0,
		/// and success returns -1.
		/// </summary>
		public static int DeletePeriod(string connectString, int iPeriodNo )
		{
			OleDbDataReader rsData;
			OleDbCommand oCommand = new OleDbCommand();

			oCommand.CommandType = System.Data.CommandType.StoredProcedure;
			oCommand.Parameters.Add(Resource.paramPeriodNo, iPeriodNo );

			oCommand.CommandText = Resource.DeletePeriod;
			
			rsData = Core.DataAccess.dataLayer.ExecuteOLEReader(connectString, oCommand);
		

			if(rsData != null && rsData.IsClosed == false)
				rsData.Close();	

			return -1;
		}
		#endregion

		#region SelectVATPeriod
		/// <summary>
		/// Lists all VAT periods, with the same null-on-empty rule; cVATPeriodList.Populate reads
		/// and closes this reader.
		/// </summary>
		public static OleDbDataReader SelectVATPeriod(string sdbConnect)
		{
			OleDbDataReader rsData;
			OleDbCommand oCommand = new OleDbCommand();

			oCommand.CommandType = System.Data.CommandType.StoredProcedure;

			oCommand.CommandText = Resource.SelectVATPeriodsAll;
		
			rsData = Core.DataAccess.dataLayer.ExecuteOLEReader(sdbConnect, oCommand);

			if(rsData != null)
			{
				if(!rsData.HasRows)
				{
					if(rsData != null && rsData.IsClosed == false)
						rsData.Close();
					return null;
				}
				else
					return rsData;
			}
			else
				return	null;
		}
		#endregion SelectVATPeriod

		#region Select Year End Dates
		/// <summary>
		/// Lists the year-end dates read by GetPreviousYearDates.YearDates, returning null when
		/// there are none.
		/// </summary>
		public static OleDbDataReader SelectYearDates(string ConnectionString)
		{
			OleDbDataReader rsData;
			OleDbCommand oCommand = new OleDbCommand();

			oCommand.CommandType = System.Data.CommandType.StoredProcedure;

			oCommand.CommandText = Resource.SelectYearEndDates;
			
			rsData = Core.DataAccess.dataLayer.ExecuteOLEReader(ConnectionString, oCommand);

			if(rsData != null)
			{
				if(!rsData.HasRows)
				{
					if(rsData != null && rsData.IsClosed == false)
						rsData.Close();
					return null;
				}
				else
					return rsData;
			}
			else
				return	null;
		}
		#endregion

		/// <summary>
		/// Runs the ledger period update and then the invoice period update as two separate calls;
		/// if the second throws, the first has already been applied. Returns -1 once both have run.
		/// </summary>
		public static int UpdatePeriodIDs(string ConnectionString)
		{
			// Start Update of Ledger Records
			
			OleDbDataReader rsData;
			OleDbCommand oCommand = new OleDbCommand();

			oCommand.CommandType = System.Data.CommandType.StoredProcedure;
			oCommand.CommandText = Resource.UpdateLedgerPeriods;
		
			rsData = Core.DataAccess.dataLayer.ExecuteOLEReader(ConnectionString, oCommand);

			if(rsData != null && rsData.IsClosed == false)
				rsData.Close();	

			// Start Update of Invoice Records

			OleDbDataReader rsDataInv;
			OleDbCommand oCommandInv = new OleDbCommand();

			oCommandInv.CommandType = System.Data.CommandType.StoredProcedure;
			oCommandInv.CommandText = Resource.UpdateInvoicePeriods;
		
			rsDataInv = Core.DataAccess.dataLayer.ExecuteOLEReader(ConnectionString, oCommandInv);

			if(rsDataInv != null && rsDataInv.IsClosed == false)
				rsDataInv.Close();	

			return -1;
		}

		#region BalancesStruct
		/// <summary>
		/// Holds one contact's aged balances between the read and update phases of AgeBalances;
		/// each field is read from, and written back to, the Resource column or parameter of the
		/// same meaning.
		/// </summary>
		public struct BalancesStruct
		{ 
			public double dblBalTM;
			public double dblBalM1; 
			public double dblBalM2;
			public double dblBalM3;
			public double dblTOTM;
			public double dblTOYTD;
			public double dblTOLY;
			public int    nContactID;
		}
		#endregion BalancesStruct
	}
}
