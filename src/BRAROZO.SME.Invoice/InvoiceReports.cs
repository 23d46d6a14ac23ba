/*
 * Loads one of four invoice Crystal report layouts into a ReportDocument that the caller supplies,
 * and prepares it for printing. The constructor does all the work through one call to
 * CreateInvoiceReport. Nothing is kept afterwards, so the caller's document holds the result. The
 * layout is chosen from the invoice type and the caption setting. Report parameters, margin
 * offsets for pre-printed stationery, company-detail subreport filters and database log-on are
 * then applied in that order, all after Load so they act on the loaded layout.
 */
using System;
using System.Windows.Forms;
using CrystalDecisions.CrystalReports;
using CrystalDecisions.CrystalReports.Engine;
using CrystalDecisions.Shared;
using BRAROZO.SME.Functions;

namespace BRAROZO.SME.Invoice
{
	/// <summary>
	/// Summary description for Invoice_Reports.
	/// </summary>
	public class InvoiceReports
	{
		#region Constructors
		#endregion

		#region Methods
		#region BRAROZO.IRD.Method methods
		#endregion

		#region "Invoice" Print Methods
		#region "Invoice" class
		/// <summary>
		/// Class used to define the properties and methods of a single Invoice Print object 
        /// Methods are used to print an Invoice
		/// </summary>
		public class InvoiceReport
		{
			public InvoiceReport(string sConnectionString, CrystalDecisions.CrystalReports.Engine.ReportDocument crInvoice, int nInvoiceID, string sBatchRef, 
				InvoiceType InvType,bool bUseCoLogo, bool bPrintDeliveryAddress, 
				bool bPrintCaptions, int AddressID, Double LeftMargin, double TopMargin, bool AddressPositionRight)
			{
				CreateInvoiceReport(crInvoice, nInvoiceID, sBatchRef, InvType, sConnectionString, bUseCoLogo,
					bPrintDeliveryAddress, bPrintCaptions,AddressID, LeftMargin, TopMargin, AddressPositionRight);
			}
			/// <summary>
			/// crInvoice is loaded and filled in place, so the caller must keep its own reference
			/// to print or show the report.
			/// </summary>
			private void CreateInvoiceReport(CrystalDecisions.CrystalReports.Engine.ReportDocument crInvoice, int nInvoiceID, 
				string sBatchRef, 
				InvoiceType InvType, 
				string sConnectionString,
				bool bUseCoLogo,
				bool bPrintDeliveryAddress,
				bool bPrintCaptions,
				int AddressID,
				Double LeftMargin,
				double TopMargin,
				bool AddressPositionRight)
			{
				ReportDocument subReportObject = new ReportDocument();
				ReportDocument subReportObject2 = new ReportDocument();
				Functions.Functions functions = new Functions.Functions();
				string sRptPath = System.Windows.Forms.Application.StartupPath;
				string reportPath = "" ;
				
					// Any type other than TradingInvoice takes the service layouts. A true
					// bPrintCaptions picks the full laser layout, and false picks the layout for
					// pre-printed stationery.
					if(InvType == InvoiceType.TradingInvoice)
						if (bPrintCaptions)
							reportPath = sRptPath + @"\TradingInvoice_Laser.rpt";
						else
							reportPath = sRptPath + @"\TradingInvoice_LaserPrePrinted.rpt";
					else
						if (bPrintCaptions)
							reportPath = sRptPath + @"\ServiceInvoice_Laser.rpt";
						else
							reportPath = sRptPath + @"\ServiceInvoice_LaserPrePrinted.rpt";

				// Load must run before every SetParameterValue and OpenSubreport call below,
				// because those calls act on the loaded layout.
				crInvoice.Load(reportPath);

				crInvoice.SetParameterValue("pfPrintCaptions", bPrintCaptions);
				crInvoice.SetParameterValue("pfUseCoLogo", bUseCoLogo);
				crInvoice.SetParameterValue("pfPrintDeliveryAddress", bPrintDeliveryAddress);
				crInvoice.SetParameterValue("pfAddressPositionRight", AddressPositionRight);
		
				// pfPrePrinted is always the inverse of pfPrintCaptions.
				if (!bPrintCaptions)
					crInvoice.SetParameterValue("pfPrePrinted", true);
				else
					crInvoice.SetParameterValue("pfPrePrinted", false);
				PageMargins pm;
				// Offsets apply only to pre-printed stationery. Each offset is multiplied by 57
				// and rounded. For example, TopMargin 1.5 gives Math.Round(85.5) = 86, which is
				// added to the top and taken from the bottom, so the two still add up to the same
				// total unless one is clamped at zero.
				if (!bPrintCaptions)
				{
					try
					{
						pm = crInvoice.PrintOptions.PageMargins;


							pm.leftMargin = pm.leftMargin + (int) System.Math.Round(LeftMargin * 57);
							if (pm.leftMargin < 0) pm.leftMargin = 0;
							pm.topMargin = pm.topMargin + (int) System.Math.Round(TopMargin * 57);
							if (pm.topMargin < 0) pm.topMargin = 0;
							pm.bottomMargin = pm.bottomMargin - (int) System.Math.Round(TopMargin * 57);
							if (pm.bottomMargin < 0) pm.bottomMargin = 0;
							crInvoice.PrintOptions.ApplyPageMargins(pm);

					}
					catch(System.Exception)
					{
						// On failure the report keeps its earlier margins, and setup carries on.
						MessageBox.Show("Invalid Page Margins. Check the Page Margin Setting in Stationery Options","Print Invoice");
					}
				}

				// An ID of 0 selects batch mode, where sBatchRef drives the report. Any other ID
				// prints that one invoice with a blank batch reference.
				if (nInvoiceID == 0)
				{
					crInvoice.SetParameterValue("pfPrintBatch", true);
					crInvoice.SetParameterValue("pfBatchRef", sBatchRef);
					crInvoice.SetParameterValue("pfInvoiceID", nInvoiceID);
				}
				else
				{
					crInvoice.SetParameterValue("pfPrintBatch", false);
					crInvoice.SetParameterValue("pfBatchRef", "");
					crInvoice.SetParameterValue("pfInvoiceID", nInvoiceID);
				}

				//Open Company Details sub  regardless of its printing or not (To activate Logo Display)
				subReportObject = crInvoice.OpenSubreport("CompanyDetails.rpt");
				// With an AddressID of 0 or less no selection formula is set, so the subreport
				// keeps its own record selection.
				if (AddressID > 0)
					subReportObject.RecordSelectionFormula = "{qrySelectPrintedInvoiceCoDetails.AddressID} = " + AddressID.ToString();

				if (bPrintCaptions)
				{
					// The second company details subreport is opened and filtered only for the
					// captioned layout.
					subReportObject2 = crInvoice.OpenSubreport("CompanyDetails.rpt - 01");
					if (AddressID > 0)
						subReportObject2.RecordSelectionFormula = "{qrySelectPrintedInvoiceCoDetails.AddressID} = " + AddressID.ToString();
				}

				CrystalDecisions.CrystalReports.Engine.Tables crTables;
				CrystalDecisions.Shared.ConnectionInfo crConnectionInfo = new CrystalDecisions.Shared.ConnectionInfo();
				CrystalDecisions.Shared.TableLogOnInfo crTableLogOnInfo = new CrystalDecisions.Shared.TableLogOnInfo();
				string sDbPath = "";

				sDbPath = functions.ReturnDatabasePathFromConnectionString(sConnectionString);

				crTables = crInvoice.Database.Tables;
       
				// Every table shares one ConnectionInfo, and only its ServerName is set, to the
				// database path taken from the connection string.
				foreach(CrystalDecisions.CrystalReports.Engine.Table crTable in crTables)
				{
					crConnectionInfo.ServerName = sDbPath;
					crTableLogOnInfo = crTable.LogOnInfo;
					crTableLogOnInfo.ConnectionInfo = crConnectionInfo;
					crTable.ApplyLogOnInfo(crTableLogOnInfo);

				}
				// The company details subreports read the same file.
				foreach(CrystalDecisions.CrystalReports.Engine.Table crTable in subReportObject.Database.Tables)
					crTable.ApplyLogOnInfo(crTableLogOnInfo);
				// Like the first subreport, these tables take the log-on info left from the last
				// main-report table, or the empty one created above if the main report has no
				// tables.
				if (bPrintCaptions)
					foreach(CrystalDecisions.CrystalReports.Engine.Table crTable in subReportObject2.Database.Tables)
						crTable.ApplyLogOnInfo(crTableLogOnInfo);
			}
		}
		#endregion
		#endregion
		#endregion
	}
}
