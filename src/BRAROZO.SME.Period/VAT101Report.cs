using System;
using System.Data;
using BRAROZO.SME.Ledger;
using CrystalDecisions.CrystalReports.Engine;
using CrystalDecisions.Shared;

namespace BRAROZO.SME.Period
{
	/// <summary>
	/// Class encapsulates the VAT 101 EC sales list report
	/// </summary>
	public class VAT101Report
	{
		#region Declarations
		/// <summary>
		/// Unlike the other VAT reports, this one binds a DataTable directly and logs on to the
		/// database named in the connection string.
		/// </summary>
		private string m_ConnectString;
		private string m_sCompanyName;
		private bool m_bUseDraftTable							= false;
		private bool m_bReportHasData							= false;

		// Crystal Report object
		private ReportDocument crVAT101Report					= new ReportDocument();
		#endregion

		#region properties
		/// <summary>
		/// Gets or sets the connection string
		/// </summary>
		public string ConnectionString
		{
			get{return m_ConnectString;}
			set{m_ConnectString = value;}
		}

		/// <summary>
		/// Gets or sets the company name used in the report
		/// </summary>
		public string CompnayName
		{
			get{return m_sCompanyName;}
			set{m_sCompanyName = value;}
		}

		/// <summary>
		/// Gets or sets the flag if the report to be for Draft (and not Final) transactions
		/// </summary>
		public bool DraftFormat
		{
			get{return m_bUseDraftTable;}
			set{m_bUseDraftTable = value;}
		}

		/// <summary>
		/// True if the report has data that can be displayed, false otherwise
		/// </summary>
		public bool HasData
		{
			get{return m_bReportHasData;}
		}

		/// <summary>
		/// Gets the report (crystal report) object to be displayed
		/// </summary>
		public ReportDocument Report
		{
			get{return crVAT101Report;}
		}
		#endregion

		#region constructors
		/// <summary>
		/// Constructor.  Creates the report
		/// </summary>
		/// <param name="PeriodEndDate">The vat period end date</param>
		/// <param name="RunDate">The report date</param>
		/// <param name="sCompanyName">Dispayed on the report</param>
		/// <param name="bUseDraft">Using draft data?</param>
		/// <param name="sConnectionString">Database connection string </param>
		public VAT101Report(DateTime PeriodEndDate, DateTime RunDate, string sCompanyName, bool bUseDraft, string sConnectionString)
		{
			// Initialise properties
			ConnectionString						= sConnectionString;
			CompnayName							= sCompanyName;
			DraftFormat							= bUseDraft;		

			// Create the report
			m_bReportHasData						= CreateVAT101Report(PeriodEndDate, RunDate);
		}

		#endregion

		#region methods
		/// <summary>
		/// Create the report
		/// </summary>
		/// <param name="PeriodEndDate">Vat period end date</param>
		/// <param name="RunDate">Report date</param>
		/// <returns>True if data exists to create the report, false otherwise</returns>
		private bool CreateVAT101Report(DateTime PeriodEndDate, DateTime RunDate)
		{
			// Load the records
			cVat101List objVAT101List				= new cVat101List();
			// This table is replaced by the list's own table below.
			DataTable myData							= new DataTable();
			// The same date goes in as both ends of the range, so only the one VAT period is
			// selected.
			objVAT101List.Populate(ConnectionString, DraftFormat, PeriodEndDate, PeriodEndDate, false);

			// Get the report data from the database
			myData = objVAT101List.VAT101DataTable;

			// If the dataset has rows then we will run the report
			if (myData.Rows.Count > 0)
			{
				// Get the report paths from the application folder
				string sAppPath					= System.Windows.Forms.Application.StartupPath;
				// VATReturn101.rpt must be in the application startup folder.
				string sRptPath					= sAppPath+@"\VATReturn101.rpt";
				string sdbServer					= "";

				
				// Load the report
				crVAT101Report.Load(sRptPath);
				// Get the report tables
				CrystalDecisions.CrystalReports.Engine.Tables rTables			= crVAT101Report.Database.Tables;
				// Assign the details of the Access database
				CrystalDecisions.Shared.ConnectionInfo dcon	= new CrystalDecisions.Shared.ConnectionInfo();
			
				foreach (CrystalDecisions.CrystalReports.Engine.Table rTable in rTables)
				{
					// Get the Access db server name
					sdbServer						= ConnectionString.Substring(ConnectionString.IndexOf("Data Source=")+12);
                    
					dcon.ServerName					= sdbServer;
					TableLogOnInfo logOnInfo		= rTable.LogOnInfo;
					logOnInfo.ConnectionInfo		= dcon;
					rTable.ApplyLogOnInfo(logOnInfo);
				}

				// Pass the required parameters to the report
				crVAT101Report.SetParameterValue("pfCompanyName", CompnayName);
				crVAT101Report.SetParameterValue("pfPrintDate", RunDate);
				crVAT101Report.SetParameterValue("pfTitle", "EC Sales List - VAT 101");
				crVAT101Report.SetParameterValue("pfRangeType", 0);
				crVAT101Report.SetParameterValue("pfRangeStart", PeriodEndDate.ToShortDateString());
				crVAT101Report.SetParameterValue("pfRangeEnd", PeriodEndDate.ToShortDateString());
				if (DraftFormat == true)
					crVAT101Report.SetParameterValue("pfMode", "Draft");
				else
					crVAT101Report.SetParameterValue("pfMode", "Final");
				// The data source is set after the logon info, so the rows come from the table
				// already loaded and not from a fresh query.
				crVAT101Report.SetDataSource(myData);
				return true;
			}
			else
			{
				return false;
			}
			
		}

		#endregion
	}	
}
