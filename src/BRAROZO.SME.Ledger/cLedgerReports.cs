/*
 * Builds a Crystal Reports trial balance. The nested class fetches trial balance rows through
 * QueryLibLedger, loads a layout file from the application folder, binds the rows to it and
 * exposes the finished document through Report.
 */
using System.Data;

namespace BRAROZO.SME.Ledger
{
	public class cLedgerReports
	{
		public cLedgerReports()
		{
		}

		public class TrialBalanceReport
		{
			public CrystalDecisions.CrystalReports.Engine.ReportDocument Report
			{
				get{return crTrialBalance;}
			}
			private CrystalDecisions.CrystalReports.Engine.ReportDocument crTrialBalance
				= new CrystalDecisions.CrystalReports.Engine.ReportDocument();
			
			public TrialBalanceReport(string sConnectString, string appPath, string sStartDate, string sEndDate)
			{
				DataTable dt = new DataTable("TrialBalance");
				System.Data.OleDb.OleDbDataAdapter oda = QueryLibLedger.SelectTrialBalance(sConnectString, sStartDate, sEndDate);
				// When no adapter comes back, the table stays empty but the report is still loaded
				// and bound, so it shows no rows instead of failing.
				if(oda != null) oda.Fill(dt);
				
				string sRptPath = appPath+"\\TrialBalanceActive.rpt";
				crTrialBalance.Load(sRptPath);
				crTrialBalance.SetDataSource(dt);

			}

			/// <summary>
			/// This follows the same steps as the date-range constructor, but the range is given as
			/// start and end period numbers.
			/// </summary>
			public TrialBalanceReport(string sConnectString, string appPath, int nStartPeriod, int nEndPeriod)
			{
				DataTable dt = new DataTable("TrialBalance");
				System.Data.OleDb.OleDbDataAdapter oda = QueryLibLedger.SelectTrialBalance(sConnectString, nStartPeriod, nEndPeriod);
				if(oda != null) oda.Fill(dt);
				
				string sRptPath = appPath+"\\TrialBalanceActive.rpt";
				crTrialBalance.Load(sRptPath);
				crTrialBalance.SetDataSource(dt);

			}

		}
	}
}
