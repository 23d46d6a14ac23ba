using System;
using System.Data;
using BRAROZO.SME.Ledger;
using CrystalDecisions.CrystalReports.Engine;
using CrystalDecisions.Shared;

namespace BRAROZO.SME.Period
{
	/// <summary>
	/// Class encapsulates the Detailed VAT Report
	/// </summary>
	public class DetailedVATReport
	{
		#region variable declarations
		private string m_ConnectString;
		private string m_sCompanyName;
		/// <summary>
		/// When true the report reads draft VAT data, and the mode parameter is printed as Draft.
		/// </summary>
		private bool m_bUseDraftTable					= false;
		private bool m_bReportHasData					= false;

		// Crystal Report object
		private ReportDocument crDetailedVATReport	= new ReportDocument();
		#endregion

		#region properties
		/// <summary>
		/// Gets or sets the Connection String
		/// </summary>
		public string ConnectionString
		{
			get{return m_ConnectString;}
			set{m_ConnectString = value;}
		}

		/// <summary>
		/// Gets or sets the Company Name to be displayed on the report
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
		/// Returns true if the report has data that can be displayed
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
			get{return crDetailedVATReport;}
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
		public DetailedVATReport(DateTime PeriodEndDate, DateTime RunDate, string sCompanyName, bool bUseDraft, string sConnectionString)
		{
			// Initialise properties
			ConnectionString						= sConnectionString;
			// The property name is spelled CompnayName and is public, so renaming it breaks
			// callers.
			CompnayName							= sCompanyName;
			DraftFormat							= bUseDraft;		

			// Create the report
			m_bReportHasData						= CreateDetailedVATReport(PeriodEndDate, RunDate);
		}

		#endregion

		#region methods
		/// <summary>
		/// Create the report
		/// </summary>
		/// <param name="PeriodEndDate">Vat period end date</param>
		/// <param name="RunDate">Report date</param>
		/// <returns>True if data exists to create the report, false otherwise</returns>
		private bool CreateDetailedVATReport(DateTime PeriodEndDate, DateTime RunDate)
		{
			// Load the records
			cVatList objVATList					= new cVatList();
			objVATList.ConnectionBroker	= ConnectionString;
			// The list is filled from the draft or the final tables, matching DraftFormat.
			objVATList.Populate(ConnectionString, DraftFormat);

			// Get the report data from the database
			bool bSuccess						= objVATList.GetVATStats(PeriodEndDate);
			// When GetVATStats fails, the report file is never loaded and the method returns
			// false.
			if (bSuccess == true)
			{
				// Set the required datasource
				DataSet ds						= objVATList.VATDataSet;

				// Get the report paths from the application folder
				string sAppPath					= System.Windows.Forms.Application.StartupPath;
				// The .rpt file and its XML data file must sit in the application startup folder.
				string sRptPath					= sAppPath+@"\DetailedVAT.rpt";
				// The XML file is rewritten on every run, and the VAT 100 report uses the same
				// file name.
				string sSchemaPath				= sAppPath+@"\DetailedVAT.XML";

				// Write the schema file
				ds.WriteXml(sSchemaPath);

				// Load the report
				crDetailedVATReport.Load(sRptPath);

				// apply the XML schema file
				CrystalDecisions.CrystalReports.Engine.Tables rTables			= crDetailedVATReport.Database.Tables;
				// Assign the details of the xml to the Crytal data
				CrystalDecisions.Shared.ConnectionInfo dcon	= new CrystalDecisions.Shared.ConnectionInfo();
				foreach (CrystalDecisions.CrystalReports.Engine.Table rTable in rTables)
				{
					// The report tables read from the XML file just written, so the server name is
					// set to its path, not to a database.
					dcon.ServerName					= sSchemaPath;
					TableLogOnInfo logOnInfo		= rTable.LogOnInfo;
					logOnInfo.ConnectionInfo		= dcon;
					rTable.ApplyLogOnInfo(logOnInfo);
				}

				// Pass the required parameters to the report
				crDetailedVATReport.SetParameterValue("pfCompanyName", CompnayName);
				crDetailedVATReport.SetParameterValue("pfPrintDate", RunDate);
				crDetailedVATReport.SetParameterValue("pfTitle", "Detailed VAT Report");
				// Range type 0 with the same start and end date prints a single period-end date as
				// the range.
				crDetailedVATReport.SetParameterValue("pfRangeType", 0);
				crDetailedVATReport.SetParameterValue("pfRangeStart", PeriodEndDate.ToShortDateString());
				crDetailedVATReport.SetParameterValue("pfRangeEnd", PeriodEndDate.ToShortDateString());
				if (DraftFormat == true)
					crDetailedVATReport.SetParameterValue("pfMode", "Draft");
				else
					crDetailedVATReport.SetParameterValue("pfMode", "Final");
			}
			return bSuccess;
		}
		#endregion
	}	
}
