using System;
using System.Data;
using System.Data.OleDb;
using CrystalDecisions.CrystalReports.Engine;


namespace BRAROZO.SME.Contact
{
	/// <summary>
	/// Contact Reports Class
	/// </summary>
	public class cContactReports
	{
		public cContactReports()
		{}

		/// <summary>
		/// Turnover Report
		/// </summary>
		public class TurnoverReport
		{
			/// <summary>
			/// Gets the Turnover Report
			/// </summary>
			public ReportDocument Report
			{
				get{ return crTurnover; }
			}

			private ReportDocument crTurnover = new ReportDocument();

			/// <summary>
			/// Create the Turnover Report
			/// </summary>
			/// <param name="sConnectString">Connection String</param>
			/// <param name="sStartDate">Start Date of Period</param>
			/// <param name="sEndDate">End Date of Period</param>
			/// <param name="nStartPeriod">Start Period Code</param>
			/// <param name="nEndPeriod">End Period Code</param>
			public TurnoverReport(string sConnectString, string appPath, string sStartDate, string sEndDate, int nStartPeriod, int nEndPeriod)
			{
				// Define Data Source Table
				DataTable dTable = new DataTable("Turnover");

				// Populate the Data Set with Data
				OleDbDataAdapter dRead = QueryLibContact.SelectTurnover(sConnectString, sStartDate, sEndDate, nStartPeriod, nEndPeriod);
				// A null adapter leaves the table empty, so the report still loads but shows no
				// rows.
				if(dRead!=null)
					dRead.Fill(dTable);

				// Define the Report to use
				string sReportFile = appPath + "\\TurnoverComplex.rpt";
                				
				// Set up the Report DataSource
				crTurnover.Load(sReportFile);
				// The table named "Turnover" must match what TurnoverComplex.rpt expects.
				crTurnover.SetDataSource(dTable);
			}
		}

		/// <summary>
		/// The Summary Bank Reconciliation Report
		/// </summary>
		public class BankReconcileReport
		{
			/// <summary>
			/// Gets the Bank Reconcilition Report
			/// </summary>
			public ReportDocument Report
			{
				get{ return crBankRec; }
			}

			private DataTable Receipts = new DataTable("Receipts");
			private DataTable Remittances = new DataTable("Remittances");
			private ReportDocument crBankRec = new ReportDocument();

			/// <summary>
			/// The Constructor for the Summary Bank Reconciliation Report
			/// </summary>
			/// <param name="appPath">The virtual path to the application server</param>
			/// <param name="connectionString">Connection String</param>
			/// <param name="NominalID">The Bank Nominal ID</param>
			/// <param name="CompanyName">Company Name</param>
			/// <param name="RunDate">Date to place on Report - normally system date</param>
            /// <param name="AccName">Account name</param>
            /// <param name="StatementDate">Statement Date as string</param>
            /// <param name="StatementBal">Statement Bal as string</param>
            /// <param name="NominalBal">Nominal bal as string</param>
			public BankReconcileReport (string appPath, string connectionString, int NominalID, string CompanyName, 
                        DateTime RunDate, string AccName, string StatementDate, string StatementBal, string NominalBal)
			{
				// The connection is never opened here; each Fill opens and closes it when it finds
				// it closed.
				OleDbConnection oConn = new OleDbConnection(connectionString);
				
				ReportDocument subBankReceipts = new ReportDocument();
				ReportDocument subBankRemittances = new ReportDocument();

				// Both tables are filled before the report loads, because each subreport takes its
				// table as its data source.
				this.PopulateBankRecReceipts(oConn, NominalID);
				this.PopulateBankRecRemittances(oConn, NominalID);

				// Define the Report to use
				string sReportFile = appPath + "\\BankRec.rpt";
				
				crBankRec.Load(sReportFile);

				//Get the handle to the report to be used for the subreport
				subBankReceipts = crBankRec.OpenSubreport("Receipts");
				subBankRemittances = crBankRec.OpenSubreport("Remittances");				
			
				// Set up the Report DataSources
				subBankReceipts.SetDataSource(Receipts);
				subBankRemittances.SetDataSource(Remittances);

				//Add the report parameters, if any
				crBankRec.SetParameterValue("pfCompanyName", CompanyName);
				// The date is formatted with the current culture's short pattern, and the other
				// values are passed as text as given.
				crBankRec.SetParameterValue("pfPrintDate", RunDate.ToShortDateString());
				crBankRec.SetParameterValue("pfReportTitle", "Bank Reconciliation Report - " + AccName);
				crBankRec.SetParameterValue("pfStatementDate", StatementDate);
				crBankRec.SetParameterValue("pfStatementBalance", StatementBal);
				crBankRec.SetParameterValue("pfNominalBalance", NominalBal);

				// Closing is needed only when Fill left the connection open; calling Close on a
				// connection that is already closed is allowed.
				oConn.Close();
			}

            /// <summary>
            /// Fill the table.
            /// </summary>
			private void PopulateBankRecReceipts(OleDbConnection Conn, int NominalID)
			{
				// The procedure name is run as a stored procedure, with the nominal ID as its only
				// parameter.
				OleDbDataAdapter myCommand = new OleDbDataAdapter("qrySelectBankRecsReceipts",Conn);
				myCommand.SelectCommand.CommandType = CommandType.StoredProcedure;
				myCommand.SelectCommand.Parameters.Add("pnNominalID",NominalID);
				//Populate the data for Receipts
				myCommand.Fill(Receipts);
			}

			private void PopulateBankRecRemittances(OleDbConnection Conn, int NominalID)
			{
                OleDbDataAdapter myCommand = new OleDbDataAdapter("qrySelectBankRecsRemittances",Conn);
                myCommand.SelectCommand.CommandType = CommandType.StoredProcedure;
                myCommand.SelectCommand.Parameters.Add("pnNominalID",NominalID);
                //Populate the data for Remittances
                myCommand.Fill(Remittances);
			}
		}

		/// <summary>
		/// The Detail Bank Reconciliation Report
		/// </summary>
		public class BankReconciliationReportRemittances
		{
			/// <summary>
			/// Gets the Bank Reconciliation Report Remittances
			/// </summary>
			public ReportDocument Report
			{
				get{ return crBankRecRemittances; }
			}

			/// <summary>
			/// Gets the report's DataTable
			/// </summary>
			public DataTable dTable
			{
				get{ return tblBankReconciliationRemittances; }
			}

			private ReportDocument crBankRecRemittances = new ReportDocument();
			DataTable tblBankReconciliationRemittances = new DataTable("BankReconciliationRemittances");
			/// <summary>
			/// The constructor for the Bank Reconciliation Report
			/// </summary>
			/// <param name="sConnectString">The connection String</param>
			/// <param name="appPath">The virtual path to the website.</param>
			/// <param name="nNominalID">The nominal Account Code</param>
			public BankReconciliationReportRemittances(string sConnectString, string appPath, int nNominalID)
			{
				//Run the Stored Proc to get data for the Report
				OleDbDataAdapter dRead = QueryLibContact.SelectBankRecRemittances(sConnectString, nNominalID);
				//Fill the data table with the returned data
				if(dRead != null)
					dRead.Fill(tblBankReconciliationRemittances);

				// Define the Report to use
				string sReportFile = appPath +  "\\BankRec.rpt";
				
				//Run the Bank Reconciliation Report
				crBankRecRemittances.Load(sReportFile);

				// This loads the same BankRec.rpt as the summary report, whose remittances are read
				// by its Remittances subreport, so the table is bound there.
				crBankRecRemittances.OpenSubreport("Remittances").SetDataSource(tblBankReconciliationRemittances);
			}
		}
	}
}
