using System;
using System.Data;
using BRAROZO.SME.Ledger;
using CrystalDecisions.CrystalReports.Engine;
using CrystalDecisions.Shared;

namespace BRAROZO.SME.Period
{
	/// <summary>
	/// Class encapsulates the VAT 100 customs point report
	/// </summary>
	public class VAT100Report
	{
		#region variable declarations
		/// <summary>
		/// This class mirrors DetailedVATReport, differing only in the .rpt file and the title.
		/// </summary>
		private string m_ConnectString;
		private string m_sCompanyName;
		private bool m_bUseDraftTable					= false;
		private bool m_bReportHasData					= false;

		// Crystal Report object
		private ReportDocument crVAT100Report			= new ReportDocument();
		#endregion

		#region properties

		/// <summary>
		/// Gets or sets the connection string for creating the report
		/// </summary>
		public string ConnectionString
		{
			get{return m_ConnectString;}
			set{m_ConnectString = value;}
		}

		/// <summary>
		/// The company name as displayed on the report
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
			get{return crVAT100Report;}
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
		public VAT100Report(DateTime PeriodEndDate, DateTime RunDate, string sCompanyName, bool bUseDraft, string sConnectionString)
		{
			// Initialise properties
			ConnectionString						= sConnectionString;
			CompnayName							= sCompanyName;
			DraftFormat							= bUseDraft;		

			// Create the report
			m_bReportHasData						= CreateVAT100Report(PeriodEndDate, RunDate);
		}

		#endregion

		#region methods
		/// <summary>
		/// Create the report
		/// </summary>
		/// <param name="PeriodEndDate">Vat period end date</param>
		/// <param name="RunDate">Report date</param>
		/// <returns>True if data exists to create the report, false otherwise</returns>
		private bool CreateVAT100Report(DateTime PeriodEndDate, DateTime RunDate)
		{
			// Load the records
			cVatList objVATList					= new cVatList();
			objVATList.ConnectionBroker	= ConnectionString;
			// Draft or final VAT data is chosen by DraftFormat.
			objVATList.Populate(ConnectionString, DraftFormat);

			// Get the report data from the database
			bool bSuccess						= objVATList.GetVATStats(PeriodEndDate);
			if (bSuccess == true)
			{
				// Set the required datasource
				DataSet ds						= objVATList.VATDataSet;

				// Get the report paths from the application folder
				string sAppPath					= System.Windows.Forms.Application.StartupPath;
				string sRptPath					= sAppPath+@"\VATReturn100.rpt";
				// This writes to the same DetailedVAT.XML file as the detailed report, so running
				// both in one folder overwrites the data of whichever was built first.
				string sSchemaPath				= sAppPath+@"\DetailedVAT.XML";

				// Write the schema file
				ds.WriteXml(sSchemaPath);

				// Load the report
				crVAT100Report.Load(sRptPath);

				// apply the XML schema file
				CrystalDecisions.CrystalReports.Engine.Tables rTables			= crVAT100Report.Database.Tables;
				// Assign the details of the xml to the Crytal data
				CrystalDecisions.Shared.ConnectionInfo dcon	= new CrystalDecisions.Shared.ConnectionInfo();
				// Each report table is pointed at the XML file just written.
				foreach (CrystalDecisions.CrystalReports.Engine.Table rTable in rTables)
				{
					dcon.ServerName					= sSchemaPath;
					TableLogOnInfo logOnInfo		= rTable.LogOnInfo;
					logOnInfo.ConnectionInfo		= dcon;
					rTable.ApplyLogOnInfo(logOnInfo);
				}

				// Pass the required parameters to the report
				crVAT100Report.SetParameterValue("pfCompanyName", CompnayName);
				crVAT100Report.SetParameterValue("pfPrintDate", RunDate);
				crVAT100Report.SetParameterValue("pfTitle", "VAT 100");
				// Range type 0 with the same start and end date prints a single period-end date.
				crVAT100Report.SetParameterValue("pfRangeType", 0);
				crVAT100Report.SetParameterValue("pfRangeStart", PeriodEndDate.ToShortDateString());
				crVAT100Report.SetParameterValue("pfRangeEnd", PeriodEndDate.ToShortDateString());
				if (DraftFormat == true)
					crVAT100Report.SetParameterValue("pfMode", "Draft");
				else
					crVAT100Report.SetParameterValue("pfMode", "Final");
			}
			return bSuccess;
		}
		#endregion
	}	
}
