using System;
using System.Windows.Forms;
using System.Data;
using System.Data.OleDb;

using CrystalDecisions.CrystalReports.Engine;
using CrystalDecisions.Shared;

namespace BRAROZO.SME.Period
{
	/// <summary>
	/// Year end reports: closing adjustments, balance sheet, management accounts and capital accounts.
	/// </summary>
	public class YearEndReports
	{
		
		// Description:  Constructor for YearEndReports
		public YearEndReports()
		{
		}

		/// <summary>
		/// Shared balance helpers used by the report classes. They are static only, and the private
		/// constructor stops instances being made.
		/// </summary>
		private class SharedFunctions
		{
			#region Ctor
			private SharedFunctions()
			{
			}
			#endregion

			// Desciption:  This functions checks if the passed period is the first in the year.
			// Parameters:  Int: nPeriodID is the period to check.
			// Returns:  True if the period is the first in the year, else false.
			public static bool IsFirstPeriod(int PeriodID, string ConnectionString)
			{
				// declarations
				bool bFirstPeriod = false;
				OleDbDataReader PrevPeriodDataReader = null;
				
				// check whether the supplied periodId is the first in the year
				PrevPeriodDataReader = QueryLibPeriod.SelectPeriod(ConnectionString, PeriodID - 1, 1);
				// No row for the period before this one means this period starts the year. The
				// reader is closed only when it exists.
				if (PrevPeriodDataReader == null)
				{
					bFirstPeriod = true;
				}
				else
				{
					bFirstPeriod = false;
					PrevPeriodDataReader.Close();
				}

				// success
				return bFirstPeriod;
			}

			// Description:  Returns the sum of the balances of Nominal Accounts in a 
			//				Nominal Group, for a specified Year.
			// Parameters:  String: sGroup is the Nominal Group.
			// 				Int: nPeriodYearID is the PeriodYearID of the Year.
			//				Bool: bUseDraft = False if BRAROZONominalAccountsTable should be used
			//								= True if BRAROZONominalAccountsTableDraft should be used
			public static double GetNominalGroupBalance(string ConnectionString, string sGroup, int nPeriodYearID, bool bUseDraft)
			{
				// declarations
				double dblGroupBalance = 0;
				double dblGroupBalanceTotal = 0;
				BRAROZO.SME.Codes.cNominalSubGroupsList colNoms;
				
				// loop through Nominal SubGroups populating collection with subgroups and breaking at end
				colNoms = new BRAROZO.SME.Codes.cNominalSubGroupsList();
				colNoms.Populate(ConnectionString, sGroup);
				
				// An empty sub group list gives a total of 0.
				foreach (BRAROZO.SME.Codes.cNominalSubGroups oNom in colNoms)
				{
					// get subgroup total balance
					dblGroupBalance = oNom.GetBalance(sGroup, oNom.SubGroup, nPeriodYearID, bUseDraft);
					
					// add on to group total
					dblGroupBalanceTotal = dblGroupBalanceTotal + dblGroupBalance;
				}
				
				// success, return account balance
				return dblGroupBalanceTotal;
			}

			// Description:  Returns the sum of the balances of Nominal Accounts in a 
			//				Nominal Group, for a specified Year and Period.
			// Parameters:  String: sGroup is the Nominal Group.
			// 				Int: nPeriodYearID is the PeriodYearID of the Year.
			//				Int: nPeriodID is the PeriodID of the Period.
			//				Bool: bUseDraft = False if BRAROZONominalAccountsTable should be used
			//								= True if BRAROZONominalAccountsTableDraft should be used
			public static double GetNominalGroupBalance(string ConnectionString, string sGroup, int nPeriodYearID, int nPeriodID, bool bUseDraft)
			{
				// declarations
				double dblGroupBalance = 0;
				double dblGroupBalanceTotal = 0;
				BRAROZO.SME.Codes.cNominalSubGroupsList colNoms;
				
				// loop through Nominal SubGroups populating collection with subgroups and breaking at end
				colNoms = new BRAROZO.SME.Codes.cNominalSubGroupsList();
				colNoms.Populate(ConnectionString, sGroup);
				
				foreach (BRAROZO.SME.Codes.cNominalSubGroups oNom in colNoms)
				{
					// get subgroup total balance
					dblGroupBalance = oNom.GetBalance(sGroup, oNom.SubGroup, nPeriodYearID, nPeriodID, bUseDraft);
					
					// add on to group total
					dblGroupBalanceTotal = dblGroupBalanceTotal + dblGroupBalance;
				}
				
				// success, return account balance
				return dblGroupBalanceTotal;
			}
			// Description:  Returns the sum of the balances of Nominal Accounts in a 
			//				Nominal Group, for a specified Year, with or without Balances b/f, and with or w/o
			//				year end journals
			// Parameters:  String: sGroup is the Nominal Group.
			// 				Int: nPeriodYearID is the PeriodYearID of the Year.
			//				Bool: bUseDraft = False if BRAROZONominalAccountsTable should be used
			//								= True if BRAROZONominalAccountsTableDraft should be used
			//              Bool: IncBalFwd = True if you wish to include Balances B/F
			public static double GetNominalGroupBalance(string ConnectionString, string sGroup, int nPeriodYearID, bool bUseDraft, bool IncBalFwd, bool IncYearEndJnls)
			{
				// A period of -1 asks for the whole year rather than a single period.
				return GetNominalGroupBalance(ConnectionString, sGroup, nPeriodYearID, -1, bUseDraft, IncBalFwd, IncYearEndJnls);
			}
			// Description:  Returns the sum of the balances of Nominal Accounts in a 
			//				Nominal Group, for a specified Year and Period, with or without Balances b/f, and with or w/o
			//				year end journals
			// Parameters:  String: sGroup is the Nominal Group.
			// 				Int: nPeriodYearID is the PeriodYearID of the Year.
			//				Int: nPeriodID is the PeriodID of the Period.
			//				Bool: bUseDraft = False if BRAROZONominalAccountsTable should be used
			//								= True if BRAROZONominalAccountsTableDraft should be used
			//              Bool: IncBalFwd = True if you wish to include Balances B/F
			public static double GetNominalGroupBalance(string ConnectionString, string sGroup, int nPeriodYearID, int nPeriodID, bool bUseDraft, bool IncBalFwd, bool IncYearEndJnls)
			{
				// declarations
				double dblGroupBalance = 0;
				double dblGroupBalanceTotal = 0;
				BRAROZO.SME.Codes.cNominalSubGroupsList colSubGroups;
				
				// loop through Nominal SubGroups populating collection with subgroups and breaking at end
				colSubGroups = new BRAROZO.SME.Codes.cNominalSubGroupsList();
				colSubGroups.Populate(ConnectionString, sGroup);
				
				foreach (BRAROZO.SME.Codes.cNominalSubGroups oNom in colSubGroups)
				{
					// get subgroup total balance
					dblGroupBalance = oNom.GetBalance(sGroup, oNom.SubGroup, nPeriodYearID, nPeriodID, bUseDraft, IncBalFwd, IncYearEndJnls);
					
					// add on to group total
					dblGroupBalanceTotal = dblGroupBalanceTotal + dblGroupBalance;
				}
				
				// success, return account balance
				return dblGroupBalanceTotal;
			}

			// Description:  Gets the P & L balance for a specified year.
			// Parameters:  Int: nPeriodYearID
			//				Bool: bUseDraft = False if BRAROZONominalAccountsTable should be used
			//								= True if BRAROZONominalAccountsTableDraft should be used
			//				Bool: IncBalFwd = True if balance brought forwards is to be included.
			// Returns:  Double: dblPAndLBalance is the P&L balance.
			public static double GetPAndLForYear(string ConnectionString, int nPeriodYearID, int PeriodID, bool bUseDraft, bool IncBalFwd)
			{
				// The year end journals are included unless the caller asks otherwise.
				return GetPAndLForYear(ConnectionString, nPeriodYearID, PeriodID, bUseDraft, IncBalFwd, true);
			}

			// Description:  Gets the P & L balance for a specified year, including year end journals.
			// Parameters:  Int: nPeriodYearID
			//				Bool: bUseDraft = False if BRAROZONominalAccountsTable should be used
			//								= True if BRAROZONominalAccountsTableDraft should be used
			//				Bool: IncBalFwd = True if balance brought forwards is to be included.
			// Returns:  Double: the P&L balance.
			public static double GetPAndLForYear(string ConnectionString, int nPeriodYearID, bool bUseDraft, bool IncBalFwd)
			{
				return GetPAndLForYear(ConnectionString, nPeriodYearID, bUseDraft, IncBalFwd, true);
			}
				
			// Description:  Gets the P & L balance for a specified year.
			// Parameters:  Int: nPeriodYearID
			//				Bool: bUseDraft = False if BRAROZONominalAccountsTable should be used
			//								= True if BRAROZONominalAccountsTableDraft should be used
			//				Bool: IncBalFwd = True if balance brought forwards is to be included.
			// Returns:  Double: dblPAndLBalance is the P&L balance.
			public static double GetPAndLForYear(string ConnectionString, int nPeriodYearID,  bool bUseDraft, bool IncBalFwd, bool IncYearEndJnls)
			{
				// Period -1 selects the whole year.
				return GetPAndLForYear(ConnectionString, nPeriodYearID, -1, bUseDraft, IncBalFwd, IncYearEndJnls);
			}
			// Description:  Gets the P & L balance for a specified year.
			// Parameters:  Int: nPeriodYearID
			//				Int: nPeriodID
			//				Bool: bUseDraft = False if BRAROZONominalAccountsTable should be used
			//								= True if BRAROZONominalAccountsTableDraft should be used
			//				Bool: IncBalFwd = True if balance brought forwards is to be included.
			// Returns:  Double: dblPAndLBalance is the P&L balance.
			public static double GetPAndLForYear(string ConnectionString, int nPeriodYearID, int nPeriodID, bool bUseDraft, bool IncBalFwd, bool IncYearEndJnls)
			{
				// declarations
				double dblTradingBalance = 0;
				double dblCostOfSalesBalance = 0;
				double dblOverheadBalance = 0;
				double dblPnLBalanceForYear = 0;
				string sGrp = "";
				BRAROZO.SME.Functions.Functions Functions = new BRAROZO.SME.Functions.Functions();

				// get Trading Account balance
				sGrp = BRAROZO.SME.Functions.Functions.GetNominalGroupLetter(NominalGroupIndex.TradingAccount);
				dblTradingBalance =  GetNominalGroupBalance(ConnectionString, sGrp, nPeriodYearID, nPeriodID, bUseDraft, IncBalFwd, IncYearEndJnls);

				// get Cost of Sales balance
				sGrp = BRAROZO.SME.Functions.Functions.GetNominalGroupLetter(NominalGroupIndex.CostOfSales);
				dblCostOfSalesBalance = GetNominalGroupBalance(ConnectionString, sGrp, nPeriodYearID, nPeriodID, bUseDraft, IncBalFwd, IncYearEndJnls);

				// get Overhead balance
				sGrp = BRAROZO.SME.Functions.Functions.GetNominalGroupLetter(NominalGroupIndex.Overheads);
				dblOverheadBalance = GetNominalGroupBalance(ConnectionString, sGrp, nPeriodYearID, nPeriodID, bUseDraft, IncBalFwd, IncYearEndJnls);

				// calulate p & l balance
				dblPnLBalanceForYear = dblTradingBalance - -(dblCostOfSalesBalance + dblOverheadBalance);

				// get Extraordinary P & L items, to be deducted from P & L Balance
				BRAROZO.SME.Codes.cNominalSubGroupsList colSubGroups = new BRAROZO.SME.Codes.cNominalSubGroupsList();
				colSubGroups.Populate(ConnectionString, sGrp);

				double dblExtraordPNL = 0;
				BRAROZO.SME.Codes.cNominalSubGroups oNomSub = new BRAROZO.SME.Codes.cNominalSubGroups(ConnectionString);
				sGrp = BRAROZO.SME.Functions.Functions.GetNominalGroupLetter(NominalGroupIndex.ProvisionsForLiabCharges);
				// The extraordinary P&L sub group is under the provisions group, while the others
				// that follow are under miscellaneous charges.
				dblExtraordPNL += oNomSub.GetBalance(sGrp, BRAROZO.SME.Functions.Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.ExtraordinaryPL), nPeriodYearID, nPeriodID, bUseDraft, IncBalFwd, IncYearEndJnls);

				sGrp = BRAROZO.SME.Functions.Functions.GetNominalGroupLetter(NominalGroupIndex.MiscellaneousCharges);
				dblExtraordPNL += oNomSub.GetBalance(sGrp, BRAROZO.SME.Functions.Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.VariableSharePreTaxApprops), nPeriodYearID, nPeriodID, bUseDraft, IncBalFwd, IncYearEndJnls);
				dblExtraordPNL += oNomSub.GetBalance(sGrp, BRAROZO.SME.Functions.Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.ApportionmentFixShares), nPeriodYearID, nPeriodID, bUseDraft, IncBalFwd, IncYearEndJnls);
				dblExtraordPNL += oNomSub.GetBalance(sGrp, BRAROZO.SME.Functions.Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.Tax), nPeriodYearID, nPeriodID, bUseDraft, IncBalFwd, IncYearEndJnls);
				dblExtraordPNL += oNomSub.GetBalance(sGrp, BRAROZO.SME.Functions.Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.Dividends), nPeriodYearID, nPeriodID, bUseDraft, IncBalFwd, IncYearEndJnls);
				dblExtraordPNL += oNomSub.GetBalance(sGrp, BRAROZO.SME.Functions.Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.InterestOnCapital), nPeriodYearID, nPeriodID, bUseDraft, IncBalFwd, IncYearEndJnls);


				// The provision and appropriation sub groups (extraordinary P&L, variable and
				// fixed shares, tax, dividends and interest on capital) are added into the figure
				// with their stored signs.
				dblPnLBalanceForYear += dblExtraordPNL;

				// success, return p & l balance
				return dblPnLBalanceForYear;
			}

			// Description:  This function gets the balance for the partnerships capital balances.
			// Parameters:  Bool: DraftFormat = True if ist is to be taken from BRAROZONominalAccountsTableDraft
			//									False if list is to be taken from BRAROZONominalAccountsTable
			// 				Int: nPeriodYearID is the PeriodYearID
			//				Int: nPeriodID is the PeriodID
			//				Bool: bUseDraft = False if BRAROZONominalAccountsTable should be used
			//								= True if BRAROZONominalAccountsTableDraft should be used
			//				Bool: IncBalFwd = True if balance brought forwards is to be included.
			//				Bool: IncPLBalance = True if current year's p & l balance is to be included
			// Returns:  Double: dblPartnershipsCapitalBalance is the balance of the partnership capitals.
			public static double GetPartnershipsCapitalBalance(string ConnectionString, bool DraftFormat, int nPeriodYearID, int nPeriodID, bool bUseDraft, bool IncBalFwd, bool IncYEJnls, bool IncPLBalance)
			{
				// declarations
				BRAROZO.SME.Codes.cNominalSubGroups oNominalSubGroup = new BRAROZO.SME.Codes.cNominalSubGroups(ConnectionString);
				BRAROZO.SME.Functions.Functions Functions = new BRAROZO.SME.Functions.Functions();
				string  sGroup = "";
				string sSubGroup = "";
				double dblNetCashBalE = 0;

				sGroup = BRAROZO.SME.Functions.Functions.GetNominalGroupLetter(NominalGroupIndex.CapitalAccount);
				sSubGroup = BRAROZO.SME.Functions.Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.Capital);
				double dblCapitalBalance = oNominalSubGroup.GetBalance(sGroup, sSubGroup, nPeriodYearID, nPeriodID, DraftFormat, IncBalFwd, IncYEJnls);

				// get partners cash introduced
				sSubGroup = BRAROZO.SME.Functions.Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.CashIntroduced);
				double dblPartnersCashIntrod = oNominalSubGroup.GetBalance(sGroup, sSubGroup, nPeriodYearID, nPeriodID, DraftFormat, IncBalFwd, IncYEJnls);
				
				// get drawings
				sSubGroup = BRAROZO.SME.Functions.Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.Drawings);
				double dblDrawings = oNominalSubGroup.GetBalance(sGroup, sSubGroup, nPeriodYearID, nPeriodID, DraftFormat, IncBalFwd, IncYEJnls);

				// get exceptional drawings
				sSubGroup = BRAROZO.SME.Functions.Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.ExceptionalDrawings);
				double dblExceptionalDrawings = oNominalSubGroup.GetBalance(sGroup, sSubGroup, nPeriodYearID, nPeriodID, DraftFormat, IncBalFwd, IncYEJnls);

				// get share of profits
				sSubGroup = BRAROZO.SME.Functions.Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.ShareOfProfits);
				double dblShareOfProfits = oNominalSubGroup.GetBalance(sGroup, sSubGroup, nPeriodYearID, nPeriodID, DraftFormat, IncBalFwd, IncYEJnls);

				// The double minus adds the two drawings balances as stored. For example, capital
				// -5000, cash introduced -1000, share of profits -2000 and drawings 3000 give
				// -5000.
				dblNetCashBalE = dblCapitalBalance + dblPartnersCashIntrod + dblShareOfProfits - -(dblDrawings + dblExceptionalDrawings);
				
				// if required, add on the P&L balance for the current period
				if(IncPLBalance == true)
				{
					// The P&L uses bUseDraft, while the capital sub groups above use DraftFormat.
					// Callers pass the same value to both.
					double dblPLBalance = GetPAndLForYear(ConnectionString, nPeriodYearID, nPeriodID, bUseDraft, IncBalFwd, IncYEJnls);
					dblNetCashBalE = dblNetCashBalE + dblPLBalance;
				}

				// success, return balance
				return dblNetCashBalE;
			}
		}

		// Description:  Creates and object to run the Closing Adjustments
		//				 Report.
		public class ClosingAdjustmentsReport
		{
			#region Private Member Variables
			/// <summary>
			/// The report is built in the constructor, and loading needs ClosingAdjustments.rpt in
			/// the start folder.
			/// </summary>
			private ReportDocument m_crClosingAdj = new ReportDocument();
			private string m_sCompanyName = "";
			private DateTime m_nRunDate= DateTime.Now;
			#endregion

			// Gets the ClosingAdjustmentsReport.
			public ReportDocument Report
			{
				get{return m_crClosingAdj;}
				set{m_crClosingAdj = value;}
			}

			// Gets or sets the CompanyName.
			public string CompnayName
			{
				get{return m_sCompanyName;}
				set{m_sCompanyName = value;}
			}

			// Gets or sets the RunDate.
			public DateTime RunDate
			{
				get{return m_nRunDate;}
				set{m_nRunDate = value;}
			}

			// Description:  Constructor method for the ClosingAdjustmentsReport
			// Parameters:	 tblClosingAdj contains the data for the report.
			//				 sCompanyName is the name of the Company
			//				 nRunDate is the date the report is run for
			public ClosingAdjustmentsReport(DataTable tblClosingAdj, string sCompanyName, DateTime nRunDate)
			{
				ReportDocument crClosingAdj = new ReportDocument();
				
				// set report variables
				m_sCompanyName = sCompanyName;
				m_nRunDate = nRunDate;
				
				// create report
				CreateClosingAdjReport(crClosingAdj, tblClosingAdj);
				
				// send back report
				Report = crClosingAdj;
			}

			// Description:  Creates the Closing Adjustments Report.
			// Parameters:	 ReportDocument Contains a Reference to the Closing Adjustment report.
			//				 DataTable Contains the Data for the report.
			private void CreateClosingAdjReport(ReportDocument crClosingAdj, DataTable tblClosingAdj)
			{
				// delcarations
				string sAppPath = Application.StartupPath;
				string sReportPath = "";

				// set crystal report file
				sReportPath = sAppPath + "\\ClosingAdjustments.rpt";
				crClosingAdj.Load(sReportPath);

				// set crystal report parameters
				crClosingAdj.SetParameterValue("pfCompanyName",CompnayName);
				crClosingAdj.SetParameterValue("pfRunDate",RunDate);

				// set recordset
				crClosingAdj.SetDataSource(tblClosingAdj);
			}
		}

		// Description:  Creates and object to run the Balance Sheet
		//				 Report.
		public class BalanceSheetReport
		{
			#region Private Member Variables
			private string m_ConnectString;
			private string m_sCompanyName;
			#endregion
			
			/// <summary>
			/// Chart format 1 adds the budgeted cost reserve and 2 uses capital accounts. Any other
			/// value is treated the same as 0.
			/// </summary>
			private int m_chartFormat = 0; // 0 = sole, 1 = partnership, 2 = ltd
			private bool m_bUseDraftTable = false;
			private ReportMode m_ReportMode = ReportMode.Draft;
			private ReportDocument m_crBalSheet = new ReportDocument();
			private int m_PeriodID = 0;

			// Gets the BalanceSheetReport.
			public ReportDocument Report
			{
				get{return m_crBalSheet;}
				set{m_crBalSheet = value;}
			}

			// Gets or sets the ConnectionString.
			public string ConnectionString
			{
				get{return m_ConnectString;}
				set{m_ConnectString = value;}
			}

			// Gets or sets the CompanyName.
			public string CompnayName
			{
				get{return m_sCompanyName;}
				set{m_sCompanyName = value;}
			}

			// Gets or sets the DraftFormat.
			public bool DraftFormat
			{
				get{return m_bUseDraftTable;}
				set{m_bUseDraftTable = value;}
			}

			// Gets or sets the ChartFormat.
			public int ChartFormat
			{
				get{return m_chartFormat;}
				set{m_chartFormat = value;}
			}

			// Gets or sets the Report Mode.
			public ReportMode Mode
			{
				get{return m_ReportMode;}
				set{m_ReportMode = value;}
			}

			// Gets or sets the Period ID.
			public int PeriodID
			{
				get{return m_PeriodID;}
				set{m_PeriodID = value;}
			}

			// Description:  Constructor method for the BalanceSheetReport.
			public BalanceSheetReport(string sConnectionString, string sCompanyName, ReportMode Mode, string runDate, int ChartFormat)
			{
				// Period -1 gives a year end balance sheet.
				InitialiseBalanceSheetReport(sConnectionString, sCompanyName, Mode, runDate, ChartFormat, -1);
			}

			// Description:  Constructor method for the BalanceSheetReport.
			public BalanceSheetReport(string sConnectionString, string sCompanyName, ReportMode Mode, string runDate, int ChartFormat, int ReportPeriodID)
			{
				InitialiseBalanceSheetReport(sConnectionString, sCompanyName, Mode, runDate, ChartFormat, ReportPeriodID);
			}


			// Description:  Constructs the Balance Sheet Report.
			// Parameters:	 sConnectionString is the ADO connection string to the Database.
			//				 sCompanyName is the name of the Company
			//				 Mode is the Report Mode
			//				 runDate is the date to run the report to
			//				 ChartFormat
			//				 ReportPeriodID is the period if this is an interim balance sheet.
			private void InitialiseBalanceSheetReport(string sConnectionString, string sCompanyName, ReportMode Mode, string runDate, int ChartFormat, int ReportPeriodID)
			{
				ConnectionString = sConnectionString;
				CompnayName = sCompanyName;
				this.ChartFormat = ChartFormat;
				this.Mode = Mode;

				// if the type of report to run is the draft then set the according value
				if (Mode == ReportMode.Draft || Mode == ReportMode.Copy)
					DraftFormat = true;

				// get final period data
				cPeriod FinalPeriod = new cPeriod(ConnectionString);
				int nFinalPeriodId;
				nFinalPeriodId = FinalPeriod.GetYearEndPeriodID();
				FinalPeriod.GetPeriod(nFinalPeriodId);
				
				// create report
				CreateBalanceSheetReport(FinalPeriod, runDate, ReportPeriodID);
				
				// send back report
				Report = m_crBalSheet;
			}

			// Description:  Creates the balance sheet RecordSet.
			// Parameters:	 tblBalanceSheet is a DataTable class.
			private void CreateBalanceSheetRecordset(DataTable tblBalanceSheet)
			{
				string sTempString = "";
				double dTemp = 0;
				int nTemp = 0;
				bool bTemp = false;
				
				// create columns for Balance Sheet Table
				tblBalanceSheet.Columns.Add("Group",sTempString.GetType());
				tblBalanceSheet.Columns.Add("SubGroup",sTempString.GetType());
				tblBalanceSheet.Columns.Add("GroupDesc",sTempString.GetType());
				tblBalanceSheet.Columns.Add("SubGroupDesc",sTempString.GetType());
				tblBalanceSheet.Columns.Add("BalTY",dTemp.GetType());
				tblBalanceSheet.Columns.Add("BalLY",dTemp.GetType());
				tblBalanceSheet.Columns.Add("Section",nTemp.GetType());
				tblBalanceSheet.Columns.Add("SubSection",nTemp.GetType());
				tblBalanceSheet.Columns.Add("Suppress",bTemp.GetType());
			}


			// Description:  Adds a Record to the DataTable
			// Parameters:	 tblBalSheet is the Data Table to add the blank record to
			//				 sDesc is the desription of the section
			//				 nSection is the balance sheet section
			//				 nSubSection is the balance sheet subsection
			private void AddBlankRowToBalsheetRecordset(DataTable tblBalSheet, string sDesc, int nSection, int nSubSection)
			{
				// There are nine elements, in the same order as the columns created in
				// CreateBalanceSheetRecordset. Changing either one needs the other changed too.
				object[] itemArray = new object[9];
				
				// write data into table
				SetBalsheetItemArrayElement("","",sDesc,"",0,0,nSection,nSubSection,true, itemArray);
				
				
				DataRow crRow = null;
				crRow = tblBalSheet.NewRow();
				crRow.ItemArray = itemArray;
				tblBalSheet.Rows.Add(crRow);

			}
			
			// Description:  Adds a Row to the Balance Sheet Recordset Datatable
			// Parameters:	 tblBalSheet is a DataTable class.
			// 				 sGroup is the Nominal Group Letter for this item.
			//				 sSubGroup is the Nominal SubGroup Letter for this item.
			//				 sGroupDesc is the Description of the Nominal Group
			//				 sSubGroupDesc is the Description of the Nominal SubGroup
			//				 nSection, nSubSection are the balance sheet section and subsection
			//				 dblBalTY, dblBalLY are this year's and last year's balances
			private void AddMiscellaneousRowToBalsheetRecordset(DataTable tblBalSheet, string sGroup , string sSubGroup, string sGroupDesc, string sSubGroupDesc, int nSection, int nSubSection, double dblBalTY, double dblBalLY)
			{
				object[] itemArray = new object[9];
				
				SetBalsheetItemArrayElement(sGroup, sSubGroup, sGroupDesc, sSubGroupDesc, dblBalTY, dblBalLY, nSection, nSubSection, false, itemArray);

				// write data to table
				DataRow crRow = null;
				crRow = tblBalSheet.NewRow();
				crRow.ItemArray = itemArray;
				tblBalSheet.Rows.Add(crRow);	// add row to table

			}

			// Description:  Creates the Balance Sheet.
			// Parameters:	 FinalPeriod is a cPeriod OBject, used for getting the Final Period Data.
			//				 runDate is the date to run the report to
			//				 PeriodID is the period id that the balance sheet is to be run for.  If -1, then
			//				 the Periodid of Final Period will be used,, otherwise the date will be set as the 
			//				 supplied period enddate.
			private void CreateBalanceSheetReport(cPeriod FinalPeriod, string runDate, int PeriodID)
			{
				// declarations
				string sAppPath = Application.StartupPath;
				string sReportPath = "";
				bool bIsByPeriod = false ;
				cPeriod objPeriod = new cPeriod(ConnectionString);
				DateTime RunDate = FinalPeriod.PeriodEndDate;
				DateTime PrevRunDate = FinalPeriod.PeriodEndDate.AddYears(-1);
				DataTable tblBalanceSheet = new DataTable("BalanceSheet");
				DateTime ActualPeriodEndDate = DateTime.MinValue;
				bool IsFirstPeriod = false;


				// determine whether this is the first period of the year
				if(PeriodID != -1)
				{
					// determine whether this is the first period
					IsFirstPeriod = YearEndReports.SharedFunctions.IsFirstPeriod(PeriodID, ConnectionString);
				}

				// create BalanceSheet Report Recordset - first by creating the recordset
				CreateBalanceSheetRecordset(tblBalanceSheet);
				int nPeriodYearID = FinalPeriod.PeriodYearID;
				if(Mode == ReportMode.Copy)
				{
					// A copy reports the year before the year end period. Both column dates move
					// back one year so the headings still match the figures.
					nPeriodYearID--;
					RunDate = FinalPeriod.PeriodEndDate.AddYears(-1);
					PrevRunDate = FinalPeriod.PeriodEndDate.AddYears(-2);
				}
				PopulateBalanceSheetRecordset(tblBalanceSheet, nPeriodYearID, PeriodID);
				
				// get the actual period end date
				bIsByPeriod = PeriodID > 0;
				// For a year end sheet, the date is the final period's end date when the sales
				// ledger's current period is the final period. Otherwise it is the current
				// period's end date.
				objPeriod.GetPeriod(objPeriod.GetCurrentPeriodID(PeriodEndLedger.SalesLedger));
				if (bIsByPeriod == false)
				{
					if (objPeriod.PeriodId == FinalPeriod.PeriodId)
					{
						ActualPeriodEndDate = FinalPeriod.PeriodEndDate;
					}
					else
					{
						ActualPeriodEndDate = objPeriod.PeriodEndDate;
					}
				}
				// This lookup is made even when PeriodID is -1. Its dates then feed only the
				// period date text, which the report uses when pfByPeriod is true.
				objPeriod.GetPeriod(PeriodID);
				if (bIsByPeriod == true)
				{
					ActualPeriodEndDate = objPeriod.PeriodEndDate;
				}
				string periodStartDatesA = objPeriod.PeriodStartDate.ToShortDateString() + " To " + objPeriod.PeriodEndDate.ToShortDateString();
				objPeriod.GetPeriod(PeriodID - 1);
				string periodStartDatesB = "";
				// The previous period's dates are shown only for a period report.
				if (bIsByPeriod == true)
				{
					periodStartDatesB = objPeriod.PeriodStartDate.ToShortDateString() + " To " + objPeriod.PeriodEndDate.ToShortDateString();
				}

				// set crystal report file
				sReportPath = sAppPath + "\\BalanceSheet.rpt";
				// The report file must sit in the application start folder. Its parameter names,
				// section and field names must match the ones used here.
				m_crBalSheet.Load(sReportPath);
					
				// set crystal report parameters
				m_crBalSheet.SetParameterValue("pfCompanyName",CompnayName);
				if (bIsByPeriod == true)
				{
					m_crBalSheet.SetParameterValue("pfReportTitle", "Balance Sheet for Period Ending : " + ActualPeriodEndDate.ToShortDateString());
				}
				else
				{
					m_crBalSheet.SetParameterValue("pfReportTitle", "Balance Sheet for Period Ending : " + RunDate.ToShortDateString());
				}
				m_crBalSheet.SetParameterValue("pfDateTY",RunDate);
				m_crBalSheet.SetParameterValue("pfDateLY",PrevRunDate);
				
				// check for first period, if so hide the last year columns
				if (IsFirstPeriod)
				{
					// In the first period there is no previous year to compare with. The last year
					// fields are shrunk to nothing instead of showing zeros.
					m_crBalSheet.ReportDefinition.Sections["Section12"].ReportObjects["Field20"].Width = 0;
					m_crBalSheet.ReportDefinition.Sections["Section12"].ReportObjects["Field20"].Height = 0;
					m_crBalSheet.ReportDefinition.Sections["Section12"].ReportObjects["Field26"].Width = 0;
					m_crBalSheet.ReportDefinition.Sections["Section12"].ReportObjects["Field26"].Height = 0;
				}

				m_crBalSheet.SetParameterValue("pfByPeriod", bIsByPeriod);
				m_crBalSheet.SetParameterValue("pfPeriodDates", periodStartDatesA);
				m_crBalSheet.SetParameterValue("pfPeriodDatesPrevious", periodStartDatesB);

				// set Balancesheet Recordset
				m_crBalSheet.SetDataSource(tblBalanceSheet);
			}


			// Description:  Populates the balance sheet RecordSet with values.
			// Parameters:	 tblBalanceSheet is a DataTable class.
			//				 nPeriodYearID is the Nominal Period Year ID.
			//				 nPeriodID is the Nominal Period ID.  This is required for where the year end hasn't been run.
			private void PopulateBalanceSheetRecordset(DataTable tblBalanceSheet, int nPeriodYearID, int nPeriodID)
			{
				// declarations
				BRAROZO.SME.Codes.cNominalGroups oNominalGroup = new BRAROZO.SME.Codes.cNominalGroups(ConnectionString);
				string sGroup = "";
				string sSubGroup = "";
				double dblBalanceTY = 0;
				double dblBalanceLY = 0;
				double dblTempTotalAssets = 0;
				double dblTempTotalLiabs = 0;
				double dblAssetValue = 0;
				double dblLiabilityValue = 0;
				string  sDescription = "";
				DataRow crRow = null;
				BRAROZO.SME.Functions.Functions Functions = new BRAROZO.SME.Functions.Functions();
				int nReportSection = 0;
				int nReportSubSection = 0;
				string sSection = "";
				string sSectionGroup = "";
				object[] itemArray = new object[9];
				// set up variables
				bool bAsset = false;
				bool bLiability = false;

				bool IsFirstPeriod = false;

				// IsFirstPeriod stays false for a year end run (-1), so last year figures are
				// always read then.
				if (nPeriodID != -1)
				{
					// determine whether this is the first period
					IsFirstPeriod = YearEndReports.SharedFunctions.IsFirstPeriod(nPeriodID, ConnectionString);
				}

				// get balance of fixed assets
				BRAROZO.SME.Codes.cNominalSubGroups oNomSubGroup = new BRAROZO.SME.Codes.cNominalSubGroups(ConnectionString);
				nReportSection = 1;
				nReportSubSection = 1;

				BRAROZO.SME.Codes.cNominalList colNoms = new BRAROZO.SME.Codes.cNominalList();
				BRAROZO.SME.Codes.cNominalRate oAccount = new BRAROZO.SME.Codes.cNominalRate(ConnectionString);

				// fixed assets
				sGroup = BRAROZO.SME.Functions.Functions.GetNominalGroupLetter(NominalGroupIndex.FixedAssets);
				sSubGroup = BRAROZO.SME.Functions.Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.DisposalsAtCost);
				colNoms.Populate(ConnectionString, sGroup, sSubGroup, false);
				foreach(BRAROZO.SME.Codes.cNominalAccount oNominalAccount in colNoms)
				{
					oAccount.AccountID = oAccount.GetChargeForYearNominalID(oNominalAccount);
					oAccount.Refresh();
					// Fixed asset and other asset balances are negated for display. Liability
					// balances below are shown as stored.
					dblBalanceTY = -GetFixedAssetBalance(oNominalAccount.NominalSet, nPeriodYearID, nPeriodID, DraftFormat);
					if (!IsFirstPeriod)
					{
						// Last year uses period id minus one together with year id minus one. The
						// last year values keep their previous contents when this is skipped, and
						// they start at zero.
						dblBalanceLY = -GetFixedAssetBalance(oNominalAccount.NominalSet, nPeriodYearID - 1, nPeriodID - 1, DraftFormat);
					}

					sSectionGroup = BRAROZO.SME.Functions.Functions.GetNominalGroupLetter(NominalGroupIndex.FixedAssets);
					sSection = "FIXED ASSETS";
					AddBalanceSheetItem
						(
							dblBalanceTY,
							dblBalanceLY,
							sSectionGroup,						
							oNominalAccount.SubGroup,
							sSection,				
							oAccount.RateDescription,
							nReportSection,
							nReportSubSection,
							false,
							tblBalanceSheet
						);
				}

				// Assets added
				AddSubGroupToBalanceSheet
					(
						NominalGroupIndex.MiscellaneousCharges,
						NominalSubGroupIndex.AssetsAdded,
						nReportSection,
						nReportSubSection,
						sSectionGroup,
						sSection,
						nPeriodYearID,
						nPeriodID,
						"",
						tblBalanceSheet		
					);

				// ivestments
				AddSubGroupToBalanceSheet
					(
						NominalGroupIndex.FutureDevelopment,
						NominalSubGroupIndex.Investments,
						nReportSection,
						nReportSubSection,
						sSectionGroup,
						sSection,
						nPeriodYearID,
						nPeriodID,
						"Investments",
						tblBalanceSheet		
					);

				// goodwill
				dblBalanceTY = -GetGoodwillBalance(nPeriodYearID, nPeriodID, DraftFormat);

				if (!IsFirstPeriod)
				{
					dblBalanceLY = -GetGoodwillBalance(nPeriodYearID - 1, nPeriodID - 1, DraftFormat);
				}

				sSectionGroup = BRAROZO.SME.Functions.Functions.GetNominalGroupLetter(NominalGroupIndex.FutureDevelopment);
				sSection = "FIXED ASSETS";
				AddBalanceSheetItem
					(
						dblBalanceTY,
						dblBalanceLY,
						sSectionGroup,						
						"",
						sSection,				
						"Goodwill",
						nReportSection,
						nReportSubSection,
						false,
						tblBalanceSheet
					);
				// add a blank line for the LAST total
				AddBlankRowToBalsheetRecordset(tblBalanceSheet, sSection, nReportSection, nReportSubSection);



				
				// ASSETS
				nReportSubSection = 2;

				BRAROZO.SME.Codes.cNominalSubGroupsList colAssets = new BRAROZO.SME.Codes.cNominalSubGroupsList();
				sGroup = BRAROZO.SME.Functions.Functions.GetNominalGroupLetter(NominalGroupIndex.Assets);
				colAssets.Populate(ConnectionString, sGroup);

				string sItemGroup, sItemSubGroup;
				foreach(BRAROZO.SME.Codes.cNominalSubGroups oItem in colAssets)
				{
					dblTempTotalAssets = 0;
					dblTempTotalLiabs = 0;
					dblAssetValue = 0;
					dblLiabilityValue = 0;
					dblBalanceTY = -oNomSubGroup.GetBalance(sGroup, oItem.SubGroup, nPeriodYearID, nPeriodID, DraftFormat);
					// In the first period the last year value is not reset. It holds whatever the
					// previous item left, so last year figures must stay zero throughout in that
					// case.
					if (!IsFirstPeriod)
					{
						dblBalanceLY = -oNomSubGroup.GetBalance(sGroup, oItem.SubGroup, nPeriodYearID - 1, nPeriodID - 1, DraftFormat);
					}

					// deal with assets
					bAsset = false;
					bLiability = false;
					sItemGroup = BRAROZO.SME.Functions.Functions.GetNominalGroupLetter(NominalGroupIndex.Assets);
					sItemSubGroup = BRAROZO.SME.Functions.Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.CrVatControlAccount);
					GetAssetLiabilityGroup(oItem, sGroup, sItemSubGroup, ref dblBalanceTY, ref dblBalanceLY, ref dblAssetValue, ref dblTempTotalAssets, ref dblLiabilityValue, ref dblTempTotalLiabs, ref bAsset, ref bLiability);

					// deal with assets
					sItemGroup = BRAROZO.SME.Functions.Functions.GetNominalGroupLetter(NominalGroupIndex.Assets);
					sItemSubGroup = BRAROZO.SME.Functions.Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.DrVatControlAccount);
					GetAssetLiabilityGroup(oItem, sGroup, sItemSubGroup, ref dblBalanceTY, ref dblBalanceLY, ref dblAssetValue, ref dblTempTotalAssets, ref dblLiabilityValue, ref dblTempTotalLiabs, ref bAsset, ref bLiability);

					// deal with assets
					sItemGroup = BRAROZO.SME.Functions.Functions.GetNominalGroupLetter(NominalGroupIndex.Assets);
					sItemSubGroup = BRAROZO.SME.Functions.Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.VAT);
					GetAssetLiabilityGroup(oItem, sGroup, sItemSubGroup, ref dblBalanceTY, ref dblBalanceLY, ref dblAssetValue, ref dblTempTotalAssets, ref dblLiabilityValue, ref dblTempTotalLiabs, ref bAsset, ref bLiability);

					// if sub groups weren't in listed subgroups
					if (!bAsset && !bLiability) 
					{
						// A sub group that matched none of the VAT letters, or whose balances were
						// both zero, is shown under current assets unchanged.
						bAsset = true;
						dblAssetValue = dblBalanceTY;
						dblTempTotalAssets = dblBalanceLY;
					}


					// populate report recordset
					sDescription = BRAROZO.SME.Functions.Functions.CapitaliseFirstLettersofWordsInString(oItem.Description);
					if (bAsset == true)
					{
						nReportSubSection = 2;
						sSection = "CURRENT ASSETS";
						sSectionGroup = BRAROZO.SME.Functions.Functions.GetNominalGroupLetter(NominalGroupIndex.Assets);
						dblBalanceTY = dblAssetValue;
						dblBalanceLY = dblTempTotalAssets;
						AddBalanceSheetItem(dblBalanceTY, dblBalanceLY, sSectionGroup, oItem.SubGroup, sSection, sDescription, nReportSection, nReportSubSection, false, tblBalanceSheet);
					}
					if (bLiability == true)
					{
						nReportSubSection = 3;
						sSection = "CURRENT LIABILITIES";
						sSectionGroup = BRAROZO.SME.Functions.Functions.GetNominalGroupLetter(NominalGroupIndex.Liabilities);
						dblBalanceTY = dblLiabilityValue;
						dblBalanceLY = dblTempTotalLiabs;
						AddBalanceSheetItem(dblBalanceTY, dblBalanceLY, sSectionGroup, oItem.SubGroup, sSection, sDescription, nReportSection, nReportSubSection, false, tblBalanceSheet);
					}
				}

				// Stock (stock and work in progress)
				BRAROZO.SME.Codes.cNominalSubGroups oNom = new BRAROZO.SME.Codes.cNominalSubGroups(ConnectionString);
				string sNomGrp = "";
				sNomGrp = BRAROZO.SME.Functions.Functions.GetNominalGroupLetter(NominalGroupIndex.Stock);
				string sStockSubGrp = BRAROZO.SME.Functions.Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.Stock);
				string sWIPSubGrp = BRAROZO.SME.Functions.Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.WorkInProgress);

				// get balance for stock and work in progress
				dblBalanceTY = -YearEndReports.SharedFunctions.GetNominalGroupBalance(ConnectionString, sNomGrp, nPeriodYearID, nPeriodID, DraftFormat);
				if (!IsFirstPeriod)
				{
					dblBalanceLY = -YearEndReports.SharedFunctions.GetNominalGroupBalance(ConnectionString, sNomGrp, nPeriodYearID - 1, nPeriodID - 1, DraftFormat);
				}

				// Stock is added only when this year or last year is non-zero. It is placed under
				// current assets with the fixed sub group letter "Z".
				sSection = "CURRENT ASSETS";
				nReportSubSection = 2;
				if (!(dblBalanceTY == 0) || !(dblBalanceLY == 0))
					AddMiscellaneousRowToBalsheetRecordset(tblBalanceSheet, sNomGrp, "Z", sSection, "Stock", nReportSection, nReportSubSection, dblBalanceTY, dblBalanceLY);


				// Other Debtors
				AddSubGroupToBalSheetAssetsLiabs(NominalGroupIndex.MiscellaneousCharges, NominalSubGroupIndex.OtherCreditors, nPeriodYearID, nPeriodID, "", "CURRENT ASSETS", 2, nReportSection, tblBalanceSheet);

				// Prepayments and accrued income
				AddSubGroupToBalSheetAssetsLiabs(NominalGroupIndex.MiscellaneousCharges, NominalSubGroupIndex.ProvExpenses, nPeriodYearID, nPeriodID, "", "", 0, nReportSection, tblBalanceSheet);
				// A blank row closes each block for the report's total.
				AddBlankRowToBalsheetRecordset(tblBalanceSheet, sSection , nReportSection, nReportSubSection);

				// LIABILITIES - CURRENT
				nReportSubSection = 3;

				BRAROZO.SME.Codes.cNominalSubGroupsList colLiabs = new BRAROZO.SME.Codes.cNominalSubGroupsList();
				sGroup = BRAROZO.SME.Functions.Functions.GetNominalGroupLetter(NominalGroupIndex.Liabilities);
				colLiabs.Populate(ConnectionString, sGroup);

				foreach(BRAROZO.SME.Codes.cNominalSubGroups oItem in colLiabs)
				{
					dblBalanceTY = oNomSubGroup.GetBalance(sGroup, oItem.SubGroup, nPeriodYearID, nPeriodID, DraftFormat);
					if (!IsFirstPeriod)
					{
						dblBalanceLY = oNomSubGroup.GetBalance(sGroup, oItem.SubGroup, nPeriodYearID - 1, nPeriodID - 1, DraftFormat);
					}

					nReportSubSection = 3;
					sSection = "CURRENT LIABILITIES";
					sSectionGroup = BRAROZO.SME.Functions.Functions.GetNominalGroupLetter(NominalGroupIndex.Liabilities);
					sDescription = BRAROZO.SME.Functions.Functions.CapitaliseFirstLettersofWordsInString(oItem.Description);
					AddBalanceSheetItem(dblBalanceTY, dblBalanceLY, sSectionGroup, oItem.SubGroup, sSection, sDescription, nReportSection, nReportSubSection, false, tblBalanceSheet);
				}			

				// Provisions
				BRAROZO.SME.Codes.cNominalSubGroupsList colProvs = new BRAROZO.SME.Codes.cNominalSubGroupsList();
				sGroup = BRAROZO.SME.Functions.Functions.GetNominalGroupLetter(NominalGroupIndex.ProvisionsForLiabCharges);
				colProvs.Populate(ConnectionString, sGroup);

				foreach(BRAROZO.SME.Codes.cNominalSubGroups oItem in colProvs)
				{
					// initialise variables
					bAsset = false;
					bLiability = false;
					dblAssetValue = 0;
					dblTempTotalAssets = 0;
					dblLiabilityValue = 0;
					dblTempTotalLiabs = 0;

					// get balances
					dblBalanceTY = oNomSubGroup.GetBalance(sGroup, oItem.SubGroup, nPeriodYearID, nPeriodID, DraftFormat);
					
					if (!IsFirstPeriod)
					{
						dblBalanceLY = oNomSubGroup.GetBalance(sGroup, oItem.SubGroup,nPeriodYearID - 1,nPeriodID - 1,DraftFormat);
					}

					// populate report recordset
					sItemGroup = BRAROZO.SME.Functions.Functions.GetNominalGroupLetter(NominalGroupIndex.ProvisionsForLiabCharges);

					// in the case of deferred new col1
					sItemSubGroup = BRAROZO.SME.Functions.Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.Col1FitterProvsN);
					GetProvisionsGroup(oItem, sGroup, sItemSubGroup, ref dblBalanceTY, ref dblBalanceLY, ref dblAssetValue, ref dblTempTotalAssets, ref dblLiabilityValue, ref dblTempTotalLiabs, ref bAsset, ref bLiability);

					// in the case of deferred maints col2
					sItemSubGroup = BRAROZO.SME.Functions.Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.Col2FitterProvsM);
					// Deferred maintenance, reconditions and deferred fee provisions are always
					// shown as liabilities, whatever the sign of the balance.
					if (sGroup == sItemGroup)
						if (oItem.SubGroup == sItemSubGroup)
						{
							dblLiabilityValue = dblBalanceTY;
							dblTempTotalLiabs = dblBalanceLY;
							bLiability = true;
						}

					// in the case of reconditions col3
					sItemSubGroup = BRAROZO.SME.Functions.Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.Col3FitterProvsRc);
					if (sGroup == sItemGroup)
						if (oItem.SubGroup == sItemSubGroup)
						{
							dblLiabilityValue = dblBalanceTY;
							dblTempTotalLiabs = dblBalanceLY;
							bLiability = true;
						}

					// in the case of deferred acc fee col4
					sItemSubGroup = BRAROZO.SME.Functions.Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.Col4ACFeeProvsN);
					if (sGroup == sItemGroup)
						if (oItem.SubGroup == sItemSubGroup)
						{
							dblLiabilityValue = dblBalanceTY;
							dblTempTotalLiabs = dblBalanceLY;
							bLiability = true;
						}

					// in the case of claim provision col5
					sItemSubGroup = BRAROZO.SME.Functions.Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.Col5DilapidationProvs);
					GetProvisionsGroup(oItem, sGroup, sItemSubGroup, ref dblBalanceTY, ref dblBalanceLY, ref dblAssetValue, ref dblTempTotalAssets, ref dblLiabilityValue, ref dblTempTotalLiabs, ref bAsset, ref bLiability);

					sDescription = BRAROZO.SME.Functions.Functions.CapitaliseFirstLettersofWordsInString(oItem.Description);
					if (bAsset == true)
					{
						nReportSubSection = 2;
						sSection = "CURRENT ASSETS";
						sSectionGroup = BRAROZO.SME.Functions.Functions.GetNominalGroupLetter(NominalGroupIndex.Assets);
						dblBalanceTY = dblAssetValue;
						dblBalanceLY = dblTempTotalAssets;
						AddBalanceSheetItem(dblBalanceTY, dblBalanceLY, sSectionGroup, oItem.SubGroup, sSection, sDescription, nReportSection, nReportSubSection, false, tblBalanceSheet);
					}
					if (bLiability == true)
					{
						nReportSubSection = 3;
						sSection = "CURRENT LIABILITIES";
						sSectionGroup = BRAROZO.SME.Functions.Functions.GetNominalGroupLetter(NominalGroupIndex.Liabilities);
						dblBalanceTY = dblLiabilityValue;
						dblBalanceLY = dblTempTotalLiabs;
						AddBalanceSheetItem(dblBalanceTY, dblBalanceLY, sSectionGroup, oItem.SubGroup, sSection, sDescription, nReportSection, nReportSubSection, false, tblBalanceSheet);
					}
				}		

				AddBlankRowToBalsheetRecordset(tblBalanceSheet, sSection , nReportSection, nReportSubSection);

				// LONG TERM LIABILITIES
				nReportSection = 2;
				nReportSubSection = 4;

				BRAROZO.SME.Codes.cNominalSubGroupsList colLTLiabs = new BRAROZO.SME.Codes.cNominalSubGroupsList();
				sGroup = BRAROZO.SME.Functions.Functions.GetNominalGroupLetter(NominalGroupIndex.LongTermLiabilities);
				colLTLiabs.Populate(ConnectionString, sGroup);

				// The three reserves are skipped here because they appear under capital and
				// reserves further down.
				foreach(BRAROZO.SME.Codes.cNominalSubGroups oItem in colLTLiabs)
				{
					// reserves are not included here, since they are done under capital and reserves
					string sTempLetter = "";
					bool bIgnore = false;
					sTempLetter = BRAROZO.SME.Functions.Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.BudgetedCostReserve);
					if (oItem.SubGroup == sTempLetter)
						bIgnore = true;
					sTempLetter = BRAROZO.SME.Functions.Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.ProfitandLossReserve);
					if (oItem.SubGroup == sTempLetter)
						bIgnore = true;
					sTempLetter = BRAROZO.SME.Functions.Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.RevaluationReserve);
					if (oItem.SubGroup == sTempLetter)
						bIgnore = true;
					if(!bIgnore)
					{
						dblBalanceTY = oNomSubGroup.GetBalance(sGroup, oItem.SubGroup, nPeriodYearID, nPeriodID, DraftFormat);
						if (!IsFirstPeriod)
						{
							dblBalanceLY = oNomSubGroup.GetBalance(sGroup, oItem.SubGroup, nPeriodYearID - 1, nPeriodID - 1, DraftFormat);
						}

						sDescription = BRAROZO.SME.Functions.Functions.CapitaliseFirstLettersofWordsInString(oItem.Description);
						sSection = "LONG TERM LIABILITIES";
						AddBalanceSheetItem(dblBalanceTY, dblBalanceLY, sGroup, oItem.SubGroup, sSection, sDescription, nReportSection, nReportSubSection, false, tblBalanceSheet);
					}
				}
				AddBlankRowToBalsheetRecordset(tblBalanceSheet, sSection , nReportSection, nReportSubSection);

				// CAPITAL AND RESERVES
				nReportSubSection = 5;
				BRAROZO.SME.Codes.cNominalSubGroups oTempSubGroup = new BRAROZO.SME.Codes.cNominalSubGroups(ConnectionString);
				
				// Budgeted Cost Reserve
				if(ChartFormat == 1)
				{
					sGroup = BRAROZO.SME.Functions.Functions.GetNominalGroupLetter(NominalGroupIndex.LongTermLiabilities);
					sSubGroup = BRAROZO.SME.Functions.Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.BudgetedCostReserve);
					oTempSubGroup.Populate(ConnectionString, sGroup, sSubGroup);
					sDescription = BRAROZO.SME.Functions.Functions.CapitaliseFirstLettersofWordsInString(oTempSubGroup.Description);
					dblBalanceTY = oTempSubGroup.GetBalance(sGroup, sSubGroup, nPeriodYearID,nPeriodID, DraftFormat);
					if (!IsFirstPeriod)
					{
						dblBalanceLY = oTempSubGroup.GetBalance(sGroup, sSubGroup, nPeriodYearID - 1,nPeriodID - 1, DraftFormat);
					}

					sSection = "CAPITAL AND RESERVES";
					AddBalanceSheetItem(dblBalanceTY, dblBalanceLY, "", "", sSection, sDescription, nReportSection, nReportSubSection, false, tblBalanceSheet);
				}

				// Profit & Loss Reserve
				sGroup = BRAROZO.SME.Functions.Functions.GetNominalGroupLetter(NominalGroupIndex.LongTermLiabilities);
				sSubGroup = BRAROZO.SME.Functions.Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.ProfitandLossReserve);
				oTempSubGroup.Populate(ConnectionString, sGroup, sSubGroup);
				sDescription = BRAROZO.SME.Functions.Functions.CapitaliseFirstLettersofWordsInString(oTempSubGroup.Description);
				dblBalanceTY = oTempSubGroup.GetBalance(sGroup, sSubGroup, nPeriodYearID, nPeriodID, DraftFormat);
				if (!IsFirstPeriod)
				{
					dblBalanceLY = oTempSubGroup.GetBalance(sGroup, sSubGroup, nPeriodYearID - 1, nPeriodID - 1, DraftFormat);
				}

				sSection = "CAPITAL AND RESERVES";
				AddBalanceSheetItem(dblBalanceTY, dblBalanceLY, "", "", sSection, sDescription, nReportSection, nReportSubSection, false, tblBalanceSheet);

				// Revaluation Reserve
				sGroup = BRAROZO.SME.Functions.Functions.GetNominalGroupLetter(NominalGroupIndex.LongTermLiabilities);
				sSubGroup = BRAROZO.SME.Functions.Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.RevaluationReserve);
				oTempSubGroup.Populate(ConnectionString, sGroup, sSubGroup);
				sDescription = BRAROZO.SME.Functions.Functions.CapitaliseFirstLettersofWordsInString(oTempSubGroup.Description);
				dblBalanceTY = oTempSubGroup.GetBalance(sGroup, sSubGroup, nPeriodYearID,nPeriodID, DraftFormat);
				if (!IsFirstPeriod)
				{
					dblBalanceLY = oTempSubGroup.GetBalance(sGroup, sSubGroup, nPeriodYearID - 1,nPeriodID - 1, DraftFormat);
				}

				sSection = "CAPITAL AND RESERVES";
				AddBalanceSheetItem(dblBalanceTY, dblBalanceLY, "", "", sSection, sDescription, nReportSection, nReportSubSection, false, tblBalanceSheet);

				// Profit and Loss Figure, starting from the P&L brought forward
				crRow = tblBalanceSheet.NewRow();
				sGroup = BRAROZO.SME.Functions.Functions.GetNominalGroupLetter(NominalGroupIndex.MiscellaneousCharges);
				sSubGroup = BRAROZO.SME.Functions.Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.ProfitandLossBalanceBroughtForward);
				oTempSubGroup.Populate(ConnectionString, sGroup, sSubGroup);
				// For a period report, the P&L brought forward comes from the year before paired
				// with the current period id. Balances brought forward and year end journals are
				// excluded.
				if (nPeriodID > 0)
				{
					dblBalanceTY = oTempSubGroup.GetBalance(sGroup, sSubGroup, nPeriodYearID - 1, nPeriodID, DraftFormat, false, false);
					if (!IsFirstPeriod)
					{
						dblBalanceLY = oTempSubGroup.GetBalance(sGroup, sSubGroup, nPeriodYearID - 2, nPeriodID - 1, DraftFormat, false, false);
					}
				}
				else
				{
					dblBalanceTY = oTempSubGroup.GetBalance(sGroup, sSubGroup, nPeriodYearID, nPeriodID, DraftFormat);
					if (!IsFirstPeriod)
					{
						dblBalanceLY = oTempSubGroup.GetBalance(sGroup, sSubGroup, nPeriodYearID - 1, nPeriodID - 1, DraftFormat);
					}
				}

				// Chart format 2 shows the combined capital accounts, including the P&L for the
				// year, in place of the P&L line.
				if(ChartFormat == 2)
				{
					if (nPeriodID > 0)
					{
						dblBalanceTY += YearEndReports.SharedFunctions.GetPartnershipsCapitalBalance(ConnectionString, DraftFormat, nPeriodYearID, nPeriodID, DraftFormat, false, false, true);
						if (!IsFirstPeriod)
						{
							dblBalanceLY += YearEndReports.SharedFunctions.GetPartnershipsCapitalBalance(ConnectionString, DraftFormat, nPeriodYearID - 1, nPeriodID - 1, DraftFormat, false, false, true);
						}
					}
					else
					{
						dblBalanceTY += YearEndReports.SharedFunctions.GetPartnershipsCapitalBalance(ConnectionString, DraftFormat, nPeriodYearID, nPeriodID, DraftFormat, true, true, true);
						if (!IsFirstPeriod)
						{
							dblBalanceLY += YearEndReports.SharedFunctions.GetPartnershipsCapitalBalance(ConnectionString, DraftFormat, nPeriodYearID - 1, nPeriodID - 1, DraftFormat, true, true, true);
						}
					}
					sDescription = "Capital";
				}
				else
				{
					if (nPeriodID > 0)
					{
						dblBalanceTY += YearEndReports.SharedFunctions.GetPAndLForYear(ConnectionString, nPeriodYearID, nPeriodID, DraftFormat, false, false);
						if (!IsFirstPeriod)
						{
							dblBalanceLY += YearEndReports.SharedFunctions.GetPAndLForYear(ConnectionString, nPeriodYearID - 1, nPeriodID - 1, DraftFormat, false, false);
						}
					}
					else
					{
						// For a year end sheet the P&L includes year end journals but not balances
						// brought forward.
						dblBalanceTY += YearEndReports.SharedFunctions.GetPAndLForYear(ConnectionString, nPeriodYearID, nPeriodID, DraftFormat, false, true);
						if (!IsFirstPeriod)
						{
							dblBalanceLY += YearEndReports.SharedFunctions.GetPAndLForYear(ConnectionString, nPeriodYearID - 1, nPeriodID - 1, DraftFormat, false, true);
						}
					}
					sDescription = "Profit & Loss";
				}
				sSection = "CAPITAL AND RESERVES";
				AddBalanceSheetItem(dblBalanceTY, dblBalanceLY, "", "", sSection, sDescription, nReportSection, nReportSubSection, false, tblBalanceSheet);
				

				// Trading / Revenue brought forward
				sGroup = BRAROZO.SME.Functions.Functions.GetNominalGroupLetter(NominalGroupIndex.MiscellaneousCharges);
				sSubGroup = BRAROZO.SME.Functions.Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.TradingBalanceBroughtForward);
				oTempSubGroup.Populate(ConnectionString, sGroup, sSubGroup);
				dblBalanceTY = 0;
				dblBalanceLY = 0;
				// A year end sheet also adds the previous year's trading brought forward to this
				// year's movement.
				if (nPeriodID <= 0)
				{
					dblBalanceTY = oTempSubGroup.GetBalance(sGroup, sSubGroup, nPeriodYearID - 1, nPeriodID - 1, DraftFormat);
					if (!IsFirstPeriod)
					{
						dblBalanceLY = oTempSubGroup.GetBalance(sGroup, sSubGroup, nPeriodYearID - 2, nPeriodID - 2, DraftFormat);
					}
				}
				dblBalanceTY += oTempSubGroup.GetBalance(sGroup, sSubGroup, nPeriodYearID, nPeriodID, DraftFormat, false, false);
				if (!IsFirstPeriod)
				{
					dblBalanceLY += oTempSubGroup.GetBalance(sGroup, sSubGroup, nPeriodYearID - 1, nPeriodID - 1, DraftFormat, false, false);
				}

				sDescription = "Trading / Revenue Account";
				sSection = "CAPITAL AND RESERVES";
				AddBalanceSheetItem(dblBalanceTY, dblBalanceLY, "", "", sSection, sDescription, nReportSection, nReportSubSection, false, tblBalanceSheet);
				AddBlankRowToBalsheetRecordset(tblBalanceSheet, sSection , nReportSection, nReportSubSection);
			}
			
			// Splits a sub group balance into an asset or liability value, a credit balance being a liability
			// parameters:  Item - the sub group being processed
			//				sGroupLetter - the group letter the item must belong to
			//				sItemSubGroup - the sub group letter the item must match
			//				dblBalTY, dblBalLY - this year's and last year's balances
			//				dblBalTYAsset, dblBalLYAsset - receive the asset values
			//				dblBalTYLiab, dblBalLYLiab - receive the liability values
			//				bAsset, bLiability - set when an asset or liability value is found
			private void GetAssetLiabilityGroup(BRAROZO.SME.Codes.cNominalSubGroups Item, string sGroupLetter, string sItemSubGroup, ref double dblBalTY, ref double dblBalLY, ref double dblBalTYAsset, ref double dblBalLYAsset, ref double dblBalTYLiab, ref double dblBalLYLiab, ref bool bAsset, ref bool bLiability)
			{
				if (sGroupLetter == Item.Group)
				{
					if (Item.SubGroup == sItemSubGroup)
					{
						// The else belongs to the inner if. A zero balance leaves the asset and
						// liability outputs and both flags as they were. Only a non-zero balance
						// is split, with a negative balance becoming a positive liability.
						if (dblBalTY != 0)
							if (dblBalTY < 0)
						{
							dblBalTYLiab = -dblBalTY;
							dblBalTYAsset = 0;
							bLiability = true;
						}
						else
						{
							dblBalTYLiab = 0;
							dblBalTYAsset = dblBalTY;
							bAsset = true;
						}

						if (dblBalLY != 0)
							if (dblBalLY < 0)
						{
							dblBalLYLiab = -dblBalLY;
							dblBalLYAsset = 0;
							bLiability = true;
						}
						else
						{
							dblBalLYLiab = 0;
							dblBalLYAsset = dblBalLY;
							bAsset = true;
						}
					}
				}
			}

			// Splits a provision balance into an asset or liability value, a positive balance being a liability
			// parameters:  Item - the sub group being processed
			//				sGroupLetter - the group letter the item must belong to
			//				sItemSubGroup - the sub group letter the item must match
			//				dblBalTY, dblBalLY - this year's and last year's balances
			//				dblBalTYAsset, dblBalLYAsset - receive the asset values
			//				dblBalTYLiab, dblBalLYLiab - receive the liability values
			//				bAsset, bLiability - set when an asset or liability value is found
			private void GetProvisionsGroup(BRAROZO.SME.Codes.cNominalSubGroups Item, string sGroupLetter, string sItemSubGroup, ref double dblBalTY, ref double dblBalLY, ref double dblBalTYAsset, ref double dblBalLYAsset, ref double dblBalTYLiab, ref double dblBalLYLiab, ref bool bAsset, ref bool bLiability)
			{
				if (sGroupLetter == Item.Group)
				{
					if (Item.SubGroup == sItemSubGroup)
					{
						// The else pairs with the inner if. A zero balance changes nothing here.
						// Unlike the asset split, a positive provision is the liability and a
						// negative one becomes a positive asset.
						if (dblBalTY != 0)
							if (dblBalTY > 0)
						{
							dblBalTYLiab = dblBalTY;
							dblBalTYAsset = 0;
							bLiability = true;
						}
						else
						{
							dblBalTYLiab = 0;
							dblBalTYAsset = -dblBalTY;
							bAsset = true;
						}

						if (dblBalLY != 0)
							if (dblBalLY > 0)
						{
							dblBalLYLiab = dblBalLY;
							dblBalLYAsset = 0;
							bLiability = true;
						}
						else
						{
							dblBalLYLiab = 0;
							dblBalLYAsset = -dblBalLY;
							bAsset = true;
						}
					}
				}
			}

			// Description:  Adds a Row to the Balance Sheet Recordset Datatable, if it has a balance
			// Parameters:	 dblBalTY, dblBalLY are this year's and last year's balances
			// 				 sSectionGroup is the Nominal Group Letter for this item.
			//				 sSection is the balance sheet section description
			//				 sItemDesc is the item description
			//				 nSection, nSubSection are the balance sheet section and subsection
			//				 tblBalanceSheet is a DataTable class.
			private void AddBalanceSheetItem(double dblBalTY, double dblBalLY, string sSectionGroup, string sSubGroup, string sSection, string sItemDesc, int nSection, int nSubSection, bool bSupress, DataTable tblBalanceSheet)
			{
				object[] itemArray = new object[9];

				// create a new record in table
				DataRow crRow = tblBalanceSheet.NewRow();

				// only commit an item to the collection if it has a balance
				if (!(dblBalTY == 0) || !(dblBalLY == 0))
				{
					// write data into table
					SetBalsheetItemArrayElement(sSectionGroup, "", sSection, sItemDesc, dblBalTY, dblBalLY, nSection, nSubSection, false, itemArray);
					
					// write data to table
					crRow.ItemArray = itemArray;
					tblBalanceSheet.Rows.Add(crRow);	// add row to table
				}

			}

			private void AddSubGroupToBalanceSheet(NominalGroupIndex GroupIndex, NominalSubGroupIndex SubGroupIndex, int nSection, int nSubSection, string sSectionGroup, string sSection, int nPeriodYearID, int nPeriodID, string sItemDesc, DataTable tblBalanceSheet)
			{
				BRAROZO.SME.Functions.Functions Functions = new BRAROZO.SME.Functions.Functions();
				string sGroup = BRAROZO.SME.Functions.Functions.GetNominalGroupLetter(GroupIndex);
				string sSubGroup = BRAROZO.SME.Functions.Functions.GetNominalSubGroupLetter(SubGroupIndex);

				BRAROZO.SME.Codes.cNominalSubGroups colNoms = new BRAROZO.SME.Codes.cNominalSubGroups(ConnectionString);
				colNoms.Populate(ConnectionString, sGroup, sSubGroup);

				double dblBalanceTY = 0;
				double dblBalanceLY = 0;
				
				dblBalanceTY = -colNoms.GetBalance(sGroup, sSubGroup, nPeriodYearID, nPeriodID, DraftFormat);
				// The last year balance here is read even in the first period of the year.
				dblBalanceLY = -colNoms.GetBalance(sGroup, sSubGroup, nPeriodYearID - 1, nPeriodID - 1, DraftFormat);
				
				if (sItemDesc == "")
					sItemDesc = BRAROZO.SME.Functions.Functions.CapitaliseFirstLettersofWordsInString(colNoms.Description);
				// add into balance sheet	
				AddBalanceSheetItem(dblBalanceTY, dblBalanceLY, sSectionGroup, "", sSection, sItemDesc, nSection, nSubSection, false, tblBalanceSheet);
			}

			// Desciption: This function adds a sub group group of the balance sheet
			//				for those assets that have liability balances and vice versa
			private void AddSubGroupToBalSheetAssetsLiabs(NominalGroupIndex GroupIndex, NominalSubGroupIndex SubGroupIndex, int nPeriodYearID, int nPeriodID, string sSectionGroup, string sSectionDesc, int nReportSubSection, int nReportSection, DataTable tblBalanceSheet)
			{
				BRAROZO.SME.Functions.Functions Functions = new BRAROZO.SME.Functions.Functions();
				BRAROZO.SME.Codes.cNominalSubGroups oNomSubGroup = new BRAROZO.SME.Codes.cNominalSubGroups();

				DataRow crRow = null;
				string sGroup = BRAROZO.SME.Functions.Functions.GetNominalGroupLetter(GroupIndex);
				string sSubGroup = BRAROZO.SME.Functions.Functions.GetNominalSubGroupLetter(SubGroupIndex);
				object[] itemArray = new object[9];

				bool bAsset = false;
				bool bLiability = false;

				double dblBalanceTY = 0;
				double dblBalanceLY = 0;
				double dblAssetValue = 0;
				double dblLiabilityValue = 0;
				double dblTempTotalAssets = 0;
				double dblTempTotalLiabs = 0;

				// deal with assets/liabilities
				oNomSubGroup.Populate(ConnectionString, sGroup, sSubGroup);
				crRow = tblBalanceSheet.NewRow();
				dblBalanceTY = -oNomSubGroup.GetBalance(sGroup, oNomSubGroup.SubGroup, nPeriodYearID, nPeriodID, DraftFormat);
				dblBalanceLY = -oNomSubGroup.GetBalance(sGroup, oNomSubGroup.SubGroup, nPeriodYearID - 1, nPeriodID - 1, DraftFormat);
				sSectionGroup = BRAROZO.SME.Functions.Functions.GetNominalGroupLetter(GroupIndex);
				string sDescription = BRAROZO.SME.Functions.Functions.CapitaliseFirstLettersofWordsInString(oNomSubGroup.Description);

				// This corrects the capital letter that the word capitalising leaves lower case
				// after the slash.
				if (sDescription == "Contras/suspense")
				{
					sDescription = "Contras/Suspense";
				}

				// A sub section of 0 asks for the balance to be placed by its sign, under current
				// assets or current liabilities. Any other value writes the row into that sub
				// section as it is.
				if (nReportSubSection == 0)
				{
					GetAssetLiabilityGroup(oNomSubGroup, oNomSubGroup.Group, oNomSubGroup.SubGroup, ref dblBalanceTY, ref dblBalanceLY, ref dblAssetValue, ref dblTempTotalAssets, ref dblLiabilityValue, ref dblTempTotalLiabs, ref bAsset, ref bLiability);
					if (bAsset == true)
					{
						nReportSubSection = 2;
						sSectionDesc = "CURRENT ASSETS";
						dblBalanceTY = dblAssetValue;
						dblBalanceLY = dblTempTotalAssets;
						AddBalanceSheetItem(dblBalanceTY, dblBalanceLY, sSectionGroup, oNomSubGroup.SubGroup, sSectionDesc, sDescription, nReportSection, nReportSubSection, false, tblBalanceSheet);
					}
					if (bLiability == true)
					{
						dblBalanceTY = dblLiabilityValue;
						dblBalanceLY = dblTempTotalLiabs;
						nReportSubSection = 3;
						sSectionDesc = "CURRENT LIABILITIES";
						AddBalanceSheetItem(dblBalanceTY, dblBalanceLY, sSectionGroup, oNomSubGroup.SubGroup, sSectionDesc, sDescription, nReportSection, nReportSubSection, false, tblBalanceSheet);
					}
				}
				else
				{
					AddBalanceSheetItem(dblBalanceTY, dblBalanceLY, sSectionGroup, oNomSubGroup.SubGroup, sSectionDesc, sDescription, nReportSection, nReportSubSection, false, tblBalanceSheet);
				}
			}

			// Description:  Returns the balance of fixed assets
			// Parameters:  Int: nNominalSet is the Nominal Set.
			// 				Int: nPeriodYearID is the PeriodYearID of the Year.
			//				Int: nPeriodID
			//				Bool: bUseDraft = False if BRAROZONominalAccountsTable should be used
			//								= True if BRAROZONominalAccountsTableDraft should be used
			private double GetFixedAssetBalance(int nNominalSet, int nPeriodYearID, int nPeriodID, bool bUseDraft)
			{
				// declarations
				BRAROZO.SME.Codes.cNominalAccountBalance nomAcc;
				BRAROZO.SME.Functions.Functions Functions = new BRAROZO.SME.Functions.Functions();
				string sGrp = "";
				double dblFixedAssetBalance = 0;
				double dblAdditionsCost = 0;
				double dblAdditionsWIP = 0;
				double dblDisposalsCost = 0;
				double dblDisposalsWIP = 0;
				double dblDisposalsNIL = 0;

				// get fixed assets balance
				sGrp = BRAROZO.SME.Functions.Functions.GetNominalGroupLetter(NominalGroupIndex.FixedAssets);

				// B - additions
				nomAcc = new BRAROZO.SME.Codes.cNominalAccountBalance(ConnectionString, sGrp, BRAROZO.SME.Functions.Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.AdditionsAtCost), nNominalSet, nPeriodYearID, nPeriodID, bUseDraft, true);
				dblAdditionsCost =  nomAcc.NomBalance;
				// get work in progress for fixed assets
				nomAcc = new BRAROZO.SME.Codes.cNominalAccountBalance(ConnectionString, sGrp, BRAROZO.SME.Functions.Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.AdditionsAtWIP), nNominalSet, nPeriodYearID, nPeriodID, bUseDraft, true);
				dblAdditionsWIP = nomAcc.NomBalance;

				// D - Disposals
				nomAcc = new BRAROZO.SME.Codes.cNominalAccountBalance(ConnectionString, sGrp, BRAROZO.SME.Functions.Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.DisposalsAtCost), nNominalSet, nPeriodYearID, nPeriodID, bUseDraft, true);
				dblDisposalsCost =  nomAcc.NomBalance;
				// get work in progress for fixed assets
				nomAcc = new BRAROZO.SME.Codes.cNominalAccountBalance(ConnectionString, sGrp, BRAROZO.SME.Functions.Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.DisposalsAtWIP), nNominalSet, nPeriodYearID, nPeriodID, bUseDraft, true);
				dblDisposalsWIP = nomAcc.NomBalance;
				nomAcc = new BRAROZO.SME.Codes.cNominalAccountBalance(ConnectionString, sGrp, BRAROZO.SME.Functions.Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.DisposalsAtNIL), nNominalSet, nPeriodYearID, nPeriodID, bUseDraft, true);
				dblDisposalsNIL = nomAcc.NomBalance;

				// Disposals are added with their stored sign, as in the P&L total, so the result
				// is additions plus all three disposal balances.
				dblFixedAssetBalance = dblAdditionsCost + dblAdditionsWIP - -(dblDisposalsCost + dblDisposalsWIP + dblDisposalsNIL);

				// return results
				return dblFixedAssetBalance;
			}

			// Description:  Returns the balance of Goodwill
			// Parameters:  Int: nPeriodYearID
			//				Int: nPeriodID
			//				Bool: bUseDraft = False if BRAROZONominalAccountsTable should be used
			//								= True if BRAROZONominalAccountsTableDraft should be used
			private double GetGoodwillBalance(int nPeriodYearID, int nPeriodID, bool bUseDraft)
			{
				// declarations
				BRAROZO.SME.Codes.cNominalAccountBalance nomAcc;
				BRAROZO.SME.Functions.Functions Functions = new BRAROZO.SME.Functions.Functions();
				string sGrp = "";
				double dblGoodwillBalance = 0;
				double dblTempBalance = 0;
				double dblTempBalance2 = 0;
				double dblTotalD = 0;

				// get goodwill group
				sGrp = BRAROZO.SME.Functions.Functions.GetNominalGroupLetter(NominalGroupIndex.FutureDevelopment);

				// B - additions
				nomAcc = new BRAROZO.SME.Codes.cNominalAccountBalance(ConnectionString, sGrp, BRAROZO.SME.Functions.Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.Goodwill), 0, nPeriodYearID, nPeriodID, bUseDraft, true);
				dblTempBalance =  nomAcc.NomBalance;
				nomAcc = new BRAROZO.SME.Codes.cNominalAccountBalance(ConnectionString, sGrp, BRAROZO.SME.Functions.Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.Goodwill2), 0, nPeriodYearID, nPeriodID, bUseDraft);
				dblTempBalance2 = nomAcc.NomBalance;

				// D - Disposals
				nomAcc = new BRAROZO.SME.Codes.cNominalAccountBalance(ConnectionString, sGrp, BRAROZO.SME.Functions.Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.Provisionformaintenance), 0, nPeriodYearID, nPeriodID, bUseDraft);
				dblTotalD = nomAcc.NomBalance;

				// Both goodwill balances and the provision balance are summed with their stored
				// signs.
				dblGoodwillBalance = dblTempBalance + dblTempBalance2 - -dblTotalD;

				// return results
				return dblGoodwillBalance;
			}

			// Description:  This function gets the balance of the specified nominal group
			//				 for the specified period year.
			// Parameters:	 sGroup is a string containing the nominal group letter.
			//				 PeriodYearID is an integer containing the periodyearid.
			private double GetNominalGroupBalance(string  sGroup, int nPeriodYearID, bool bUseDraft)
			{
				// declarations
				double dblGroupBalance = 0;
				double dblGroupBalanceTotal = 0;
				BRAROZO.SME.Codes.cNominalSubGroupsList colNoms;
				
				// loop through Nominal SubGroups populating collection with subgroups and breaking at end
				colNoms = new BRAROZO.SME.Codes.cNominalSubGroupsList();
				colNoms.Populate(ConnectionString, sGroup);
				
				// Balances are summed across all sub groups of the group. This overload reads the
				// whole year using DraftFormat, not bUseDraft.
				foreach (BRAROZO.SME.Codes.cNominalSubGroups oNom in colNoms)
				{
					// get subgroup total balance
					dblGroupBalance = oNom.GetBalance(sGroup, oNom.SubGroup, nPeriodYearID, DraftFormat);
					
					// add on to group total
					dblGroupBalanceTotal = dblGroupBalanceTotal + dblGroupBalance;
				}
				
				// success, return account balance
				return dblGroupBalanceTotal;
			}

			// sets a DataRow's ItemArray
			// parameters:  sGroup - the group letter of the group for this Nominal
			//				sSubGroup - the subgroup letter of the subgroup for this Nominal
			//				sGroupDesc - description of the group for this Nominal
			//				sSubGroupDesc - description of the subgroup for this Nominal
			//				dblBalTY - this year's balance for this Nominal
			//				dblBalLY - last year's balance for this Nominal
			//				nSection - the balance sheet section to which this item belongs to
			//				nSubSection - the balance sheet sub section number to which this item belongs to
			//				bSupress - whether to supress this item
			//				itemArray - an object array passed in by call to hold return values
			private void SetBalsheetItemArrayElement(string sGroup, string sSubGroup, string sGroupDesc, string sSubGroupDesc, double dblBalTY, double dblBalLY, int nSection, int nSubSection, bool bSuppress, object[] itemArray)
			{
				// The element order must follow the column order of the balance sheet table.
				itemArray[0] = sGroup;
				itemArray[1] = sSubGroup;
				itemArray[2] = sGroupDesc;
				itemArray[3] = sSubGroupDesc;
				itemArray[4] = dblBalTY;
				itemArray[5] = dblBalLY;
				itemArray[6] = nSection;
				itemArray[7] = nSubSection;
				itemArray[8] = bSuppress;
			}
		}


		// Description:  Creates and object to run the Management Report
		//				 Report.
		public class ManagementReport
		{
			#region Private Member Variables
			private string m_ConnectString;
			private string m_sCompanyName;
			public int m_chartFormat = 0;
			private bool m_bUseDraftTable = false;
			private double m_dblTotalTurnoverTY = 0;
			private double m_dblTotalTurnoverLY = 0;
			private ReportDocument m_crManagementAccs = new ReportDocument();
			private ReportMode m_ReportMode = ReportMode.Draft;
			#endregion

			// Gets the ManagementReport.
			public ReportDocument Report
			{
				get{return m_crManagementAccs;}
				set{m_crManagementAccs = value;}
			}

			// Gets or sets the ConnectionString.
			public string ConnectionString
			{
				get{return m_ConnectString;}
				set{m_ConnectString = value;}
			}

			// Gets or sets the CompanyName.
			public string CompnayName
			{
				get{return m_sCompanyName;}
				set{m_sCompanyName = value;}
			}

			// Gets or sets the DraftFormat.
			public bool DraftFormat
			{
				get{return m_bUseDraftTable;}
				set{m_bUseDraftTable = value;}
			}

			// Gets or sets the ChartFormat.
			public int ChartFormat
			{
				get{return m_chartFormat;}
				set{m_chartFormat = value;}
			}

			// Gets or sets the ReportMode.
			public ReportMode Mode
			{
				get{return m_ReportMode;}
				set{m_ReportMode = value;}
			}

			// Description:  Constructor method for the ManagementReport
			// Parameters:	 sConnectionString is the ADO connection string to the Database.
			//				 sCompanyName is the name of the Company
			//				 chartFormat type of chart company has.
			//				 Mode is the ReportMode
			public ManagementReport(string sConnectionString, string sCompanyName, int ChartFormat, ReportMode Mode, int ReportPeriodID)
			{
				InitialiseManagementReport(sConnectionString, sCompanyName, ChartFormat, Mode, ReportPeriodID);
			}
			public ManagementReport(string sConnectionString, string sCompanyName, int ChartFormat, ReportMode Mode)
			{
				// Period -1 gives the full year management accounts.
				InitialiseManagementReport(sConnectionString, sCompanyName, ChartFormat, Mode, -1);
			}

			// Description:  Initialises the Management Accounts Report.
			// Parameters:	 sConnectionString is the ADO connection string to the Database.
			//				 sCompanyName is the name of the Company
			//				 ChartFormat
			//				 Mode is the ReportMode
			private void InitialiseManagementReport(string sConnectionString, string sCompanyName, int ChartFormat, ReportMode Mode, int ReportPeriodID)
			{
				ConnectionString = sConnectionString;
				CompnayName = sCompanyName;

				// if the type of report to run is the draft then set the according value
				if (Mode == ReportMode.Draft || Mode == ReportMode.Copy)
					DraftFormat = true;

				this.ChartFormat = ChartFormat;
				this.Mode = Mode;

				// get final period data
				cPeriod FinalPeriod = new cPeriod(ConnectionString);
				int nFinalPeriodId;
				nFinalPeriodId = FinalPeriod.GetYearEndPeriodID();
				FinalPeriod.GetPeriod(nFinalPeriodId);
	
				// create report
				CreateManagementAccountsReport(FinalPeriod, ReportPeriodID);
				
				// send back report
				Report = m_crManagementAccs;
			}

			// Description:  Creates the management accounts RecordSet.
			// Parameters:	 tblManagementAcc is a DataTable class.
			private void CreateManagementAccountsRecordset(DataTable tblManagementAcc)
			{
				string sTempString = "";
				double dTemp = 0;
				bool bTemp = false;
				int nTemp = 0;
				
				// create columns for management accounts report
				tblManagementAcc.Columns.Add("Group",sTempString.GetType());
				tblManagementAcc.Columns.Add("SubGroup",sTempString.GetType());
				tblManagementAcc.Columns.Add("GroupDesc",sTempString.GetType());
				tblManagementAcc.Columns.Add("SubGroupDesc",sTempString.GetType());
				tblManagementAcc.Columns.Add("BalTY",dTemp.GetType());
				tblManagementAcc.Columns.Add("BalLY",dTemp.GetType());
				tblManagementAcc.Columns.Add("PercentTY",dTemp.GetType());
				tblManagementAcc.Columns.Add("PercentLY",dTemp.GetType());
				tblManagementAcc.Columns.Add("Section",nTemp.GetType());
				tblManagementAcc.Columns.Add("SubSection",nTemp.GetType());
				tblManagementAcc.Columns.Add("Suppress",bTemp.GetType());

			}
			// Description:  Creates the appropriation of profits RecordSet.
			// Parameters:	 tblBalanceSheet is a DataTable class.
			private void CreateAppropriationOfProfitsRecordset(DataTable tblBalanceSheet)
			{
				string sTempString = "";
				double dTemp = 0;
				
				// create columns for Appropriation of PRofits report
				tblBalanceSheet.Columns.Add("Name",sTempString.GetType());
				tblBalanceSheet.Columns.Add("Share",dTemp.GetType());
				tblBalanceSheet.Columns.Add("Amount",dTemp.GetType());
			}

			// Description:  Populates the appropriation of profits RecordSet with values.
			// Parameters:	 tblAppropProfs is a DataTable class.
			private void PopulateAppropriationOfProfitsRecordset(DataTable tblAppropProfs)
			{
				BRAROZO.SME.Functions.Functions Functions = new BRAROZO.SME.Functions.Functions();
				object[] itemArray = new object[3];
				BRAROZO.SME.Codes.cNominalRateList appropProfsCol = new BRAROZO.SME.Codes.cNominalRateList();
				DataRow crRow = null;
				double dblPartnershipShare = 0;
				double dblShare = 0;

				// populate collection with appropriation of profits
				string sGroup = BRAROZO.SME.Functions.Functions.GetNominalGroupLetter(NominalGroupIndex.CapitalAccount);
				string sSubGroup = BRAROZO.SME.Functions.Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.ShareOfProfits);
				appropProfsCol.Populate(ConnectionString, sGroup, sSubGroup);
				foreach (BRAROZO.SME.Codes.cNominalRate oNominal in appropProfsCol)
				{
					// new row in report
					crRow = tblAppropProfs.NewRow();
					dblPartnershipShare = oNominal.NomRate;
					// Only the partner name and share are filled in. Amount is always written as
					// 0.
					SetAppropProfsArrayElement(oNominal.RateDescription, oNominal.NomRate, 0, itemArray);	
					crRow.ItemArray = itemArray;
					tblAppropProfs.Rows.Add(crRow);	// add row to
				}
			}

			// Description:  Populates the Management Accounts RecordSet with values.
			// Parameters:	 tblManagementAcc is a DataTable class.
			// 				 nPeriodYearID is an int that contains the required period year id
			private void PopulateManagementAccountsRecordset(DataTable tblManagementAcc, int nPeriodYearID)
			{
				PopulateManagementAccountsRecordset(tblManagementAcc, nPeriodYearID, -1);
			}
			private void PopulateManagementAccountsRecordset(DataTable tblManagementAcc, int nPeriodYearID, int nPeriodID)
			{
				// declarations
				BRAROZO.SME.Functions.Functions Functions = new BRAROZO.SME.Functions.Functions();
				int nReportSection = 0;
				int nReportSubSection = 0;
				// There are eleven elements, in the order of the management accounts columns.
				object[] itemArray = new object[11];
				BRAROZO.SME.Codes.cNominalSubGroups oNom = new BRAROZO.SME.Codes.cNominalSubGroups(ConnectionString);

				// populate turn over
				double dblBalTY = 0;
				double dblBalLY = 0;

				double dblTotalTurnoverTY = 0;
				double dblTotalTurnoverLY = 0;

				nReportSection = 1;
				nReportSubSection = 1;
				// The turnover totals are gathered only from rows written with sub section 1. They
				// feed pfTotalTurnoverTY and LY.
				AddSubGroupToManagementAccountsRecordset(nReportSection, nReportSubSection, "Turnover", NominalGroupIndex.TradingAccount, NominalSubGroupIndex.TurnoverFromOnlinePayments, nPeriodYearID, nPeriodID, dblTotalTurnoverTY, dblTotalTurnoverLY, tblManagementAcc, 1);
				AddBlankRowToManagementAccountRecordset(tblManagementAcc, "Turnover", nReportSection, nReportSubSection);

				// Cost of sales
				nReportSection = 1;
				nReportSubSection = 2;
				// A multiplier of -1 flips the sign of cost and expense balances, and 1 keeps
				// income as stored.
				AddSubGroupToManagementAccountsRecordset(nReportSection, nReportSubSection, "Cost of Sales", NominalGroupIndex.CostOfSales, NominalSubGroupIndex.SalesFees, nPeriodYearID, nPeriodID, dblBalTY, dblBalLY, tblManagementAcc, -1);
				AddSubGroupToManagementAccountsRecordset(nReportSection, nReportSubSection, "Cost of Sales", NominalGroupIndex.CostOfSales, NominalSubGroupIndex.CostofSales, nPeriodYearID, nPeriodID, dblBalTY, dblBalLY, tblManagementAcc, -1);
				AddSubGroupToManagementAccountsRecordset(nReportSection, nReportSubSection, "Cost of Sales", NominalGroupIndex.CostOfSales, NominalSubGroupIndex.VatonCostOfSales, nPeriodYearID, nPeriodID, dblBalTY, dblBalLY, tblManagementAcc,-1);
				AddBlankRowToManagementAccountRecordset(tblManagementAcc, "Cost of Sales", nReportSection, nReportSubSection);

				// Sundry & Other Income
				nReportSection = 2;
				nReportSubSection = 3;
				AddSubGroupToManagementAccountsRecordset(nReportSection, nReportSubSection, "Sundry & Other Income", NominalGroupIndex.TradingAccount, NominalSubGroupIndex.SundryIncome, nPeriodYearID, nPeriodID, dblBalTY, dblBalLY, tblManagementAcc, 1);
				AddSubGroupToManagementAccountsRecordset(nReportSection, nReportSubSection, "Sundry & Other Income", NominalGroupIndex.TradingAccount, NominalSubGroupIndex.BankInterestReceivable, nPeriodYearID, nPeriodID, dblBalTY, dblBalLY, tblManagementAcc, 1);			
				AddBlankRowToManagementAccountRecordset(tblManagementAcc, "Sundry & Other Income", nReportSection, nReportSubSection);

				// Overheads & Expenses
				nReportSection = 2;
				nReportSubSection = 4;

				AddSubGroupToManagementAccountsRecordset(nReportSection, nReportSubSection, "Overheads & Expenses", NominalGroupIndex.Overheads, NominalSubGroupIndex.PoolWagesSalaries, nPeriodYearID, nPeriodID, dblBalTY, dblBalLY, tblManagementAcc, -1);
				AddSubGroupToManagementAccountsRecordset(nReportSection, nReportSubSection, "Overheads & Expenses", NominalGroupIndex.Overheads, NominalSubGroupIndex.NSSalaries, nPeriodYearID, nPeriodID, dblBalTY, dblBalLY, tblManagementAcc,-1);
				AddSubGroupToManagementAccountsRecordset(nReportSection, nReportSubSection, "Overheads & Expenses", NominalGroupIndex.Overheads, NominalSubGroupIndex.PayrollCosts, nPeriodYearID, nPeriodID, dblBalTY, dblBalLY, tblManagementAcc, -1);
				AddSubGroupToManagementAccountsRecordset(nReportSection, nReportSubSection, "Overheads & Expenses", NominalGroupIndex.Overheads, NominalSubGroupIndex.InterestChargesOther, nPeriodYearID, nPeriodID, dblBalTY, dblBalLY, tblManagementAcc, -1);			
				AddSubGroupToManagementAccountsRecordset(nReportSection, nReportSubSection, "Overheads & Expenses", NominalGroupIndex.Overheads, NominalSubGroupIndex.VehicleExpenses, nPeriodYearID, nPeriodID, dblBalTY, dblBalLY, tblManagementAcc, -1);
				AddSubGroupToManagementAccountsRecordset(nReportSection, nReportSubSection, "Overheads & Expenses", NominalGroupIndex.Overheads, NominalSubGroupIndex.AdminExpenses, nPeriodYearID, nPeriodID, dblBalTY, dblBalLY, tblManagementAcc, -1);
				AddSubGroupToManagementAccountsRecordset(nReportSection, nReportSubSection, "Overheads & Expenses", NominalGroupIndex.Overheads, NominalSubGroupIndex.AlmondsEx, nPeriodYearID, nPeriodID, dblBalTY, dblBalLY, tblManagementAcc, -1);
				AddSubGroupToManagementAccountsRecordset(nReportSection, nReportSubSection, "Overheads & Expenses", NominalGroupIndex.Overheads, NominalSubGroupIndex.MemberBenefits, nPeriodYearID, nPeriodID, dblBalTY, dblBalLY, tblManagementAcc, -1);
				AddSubGroupToManagementAccountsRecordset(nReportSection, nReportSubSection, "Overheads & Expenses", NominalGroupIndex.Overheads, NominalSubGroupIndex.AdministrationChanrges, nPeriodYearID, nPeriodID, dblBalTY, dblBalLY, tblManagementAcc, -1);
				AddSubGroupToManagementAccountsRecordset(nReportSection, nReportSubSection, "Overheads & Expenses", NominalGroupIndex.MiscellaneousCharges, NominalSubGroupIndex.VariableSharePreTaxApprops, nPeriodYearID, nPeriodID, dblBalTY, dblBalLY, tblManagementAcc, -1);			
				AddSubGroupToManagementAccountsRecordset(nReportSection, nReportSubSection, "Overheads & Expenses", NominalGroupIndex.MiscellaneousCharges, NominalSubGroupIndex.ApportionmentFixShares, nPeriodYearID, nPeriodID, dblBalTY, dblBalLY, tblManagementAcc, -1);
				AddSubGroupToManagementAccountsRecordset(nReportSection, nReportSubSection, "Overheads & Expenses", NominalGroupIndex.MiscellaneousCharges, NominalSubGroupIndex.InterestOnCapital, nPeriodYearID, nPeriodID, dblBalTY, dblBalLY, tblManagementAcc, -1);
				AddBlankRowToManagementAccountRecordset(tblManagementAcc, "Overheads & Expenses", nReportSection, nReportSubSection);


				// taxation and dividends
				nReportSection = 3;
				nReportSubSection = 5;
				AddSubGroupToManagementAccountsRecordset(nReportSection, nReportSubSection, "Taxation", NominalGroupIndex.MiscellaneousCharges, NominalSubGroupIndex.Tax, nPeriodYearID, nPeriodID, dblBalTY, dblBalLY, tblManagementAcc, -1);
				nReportSection = 4;
				nReportSubSection = 6;
				AddSubGroupToManagementAccountsRecordset(nReportSection, nReportSubSection, "Dividends", NominalGroupIndex.MiscellaneousCharges, NominalSubGroupIndex.Dividends, nPeriodYearID, nPeriodID, dblBalTY, dblBalLY, tblManagementAcc, -1);
				
				// Extraordinary P & L
				nReportSubSection = 9;
				AddSubGroupToManagementAccountsRecordset(nReportSection, nReportSubSection, "Extraordinary P & L", NominalGroupIndex.ProvisionsForLiabCharges, NominalSubGroupIndex.ExtraordinaryPL, nPeriodYearID, nPeriodID, dblBalTY, dblBalLY, tblManagementAcc, -1);

				// profit and loss b/f
				nReportSection = 5;
				nReportSubSection = 7;
				DataRow crRow;
				double dblBalanceTY= 0;
				double dblBalanceLY=0;
				BRAROZO.SME.Codes.cNominalSubGroups DVPsubGroup = new BRAROZO.SME.Codes.cNominalSubGroups(ConnectionString);
				crRow = tblManagementAcc.NewRow();
				string sGroupLetter; 
				string sSubGroupLetter;
				sGroupLetter = BRAROZO.SME.Functions.Functions.GetNominalGroupLetter(NominalGroupIndex.MiscellaneousCharges);
				sSubGroupLetter = BRAROZO.SME.Functions.Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.ProfitandLossBalanceBroughtForward);
				DVPsubGroup.Populate(ConnectionString, sGroupLetter, sSubGroupLetter);
				// For a year end run, the brought forward line starts from the previous year's
				// balance.
				if (nPeriodID <= 0)
				{
					// get data for report
					dblBalanceTY = DVPsubGroup.GetBalance(sGroupLetter, sSubGroupLetter, nPeriodYearID - 1, nPeriodID, DraftFormat);
					dblBalanceLY = DVPsubGroup.GetBalance(sGroupLetter, sSubGroupLetter, nPeriodYearID - 2, nPeriodID - 1, DraftFormat);
				}
				// Chart format 2 includes year end journals in this year's brought forward
				// movement. Last year's movement and the other formats leave them out.
				if (ChartFormat == 2)
				{
					dblBalanceTY += DVPsubGroup.GetBalance(sGroupLetter, sSubGroupLetter, nPeriodYearID, nPeriodID, DraftFormat, false, true);
					dblBalanceLY += DVPsubGroup.GetBalance(sGroupLetter, sSubGroupLetter, nPeriodYearID - 1, nPeriodID - 1, DraftFormat, false, false);
				}
				else
				{
					dblBalanceTY += DVPsubGroup.GetBalance(sGroupLetter, sSubGroupLetter, nPeriodYearID, nPeriodID, DraftFormat, false, false);
					dblBalanceLY += DVPsubGroup.GetBalance(sGroupLetter, sSubGroupLetter, nPeriodYearID - 1, nPeriodID - 1, DraftFormat, false, false);
				}
				SetManagementAccItemArrayElement	// write data into table
					(
						sGroupLetter,
						sSubGroupLetter,
						"",
						"Profit & Loss B/F",
						dblBalanceTY,
						dblBalanceLY,
						0,
						0,
						nReportSection,
						nReportSubSection,
						true,
						itemArray
					);

				crRow.ItemArray = itemArray;
				// write data to table
				tblManagementAcc.Rows.Add(crRow);	
				nReportSubSection = 8;
				DVPsubGroup = new BRAROZO.SME.Codes.cNominalSubGroups(ConnectionString);
				crRow = tblManagementAcc.NewRow();
				sGroupLetter = BRAROZO.SME.Functions.Functions.GetNominalGroupLetter(NominalGroupIndex.MiscellaneousCharges);
				sSubGroupLetter = BRAROZO.SME.Functions.Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.TradingBalanceBroughtForward);
				DVPsubGroup.Populate(ConnectionString, sGroupLetter, sSubGroupLetter);


				// The trading brought forward starts from zero. Only a year end run adds the
				// earlier years.
				dblBalanceTY = 0;
				dblBalanceLY = 0;
				if (nPeriodID <= 0)
				{
					// get data for report
					dblBalanceTY = DVPsubGroup.GetBalance(sGroupLetter, sSubGroupLetter, nPeriodYearID - 1, nPeriodID - 1, DraftFormat);
					dblBalanceLY = DVPsubGroup.GetBalance(sGroupLetter, sSubGroupLetter, nPeriodYearID - 2, nPeriodID - 2, DraftFormat);
				}
				dblBalanceTY += DVPsubGroup.GetBalance(sGroupLetter, sSubGroupLetter, nPeriodYearID, nPeriodID, DraftFormat, false, false);
				dblBalanceLY += DVPsubGroup.GetBalance(sGroupLetter, sSubGroupLetter, nPeriodYearID - 1, nPeriodID - 1, DraftFormat, false, false);
				SetManagementAccItemArrayElement	// write data into table
					(
						sGroupLetter,
						sSubGroupLetter,
						"",
						"Trading Account",
						dblBalanceTY,
						dblBalanceLY,
						0,
						0,
						nReportSection,
						nReportSubSection,
						true,
						itemArray
					);
				crRow.ItemArray = itemArray;
				// write data to table
				tblManagementAcc.Rows.Add(crRow);			// commit item
			}

			// Description:  Adds a Record to the DataTable
			// Parameters:	 tblManagementAcc is the Data Table to add the blank record to
			//				 sDesc is the desription of the section
			//				 nSection is the report section
			//				 nSubSection is the report subsection
			private void AddBlankRowToManagementAccountRecordset(DataTable tblManagementAcc, string sDesc, int nSection, int nSubSection)
			{
				object[] itemArray = new object[11];
				
				// write data into table
				SetManagementAccItemArrayElement("","",sDesc,"",0,0,0,0,nSection,nSubSection,true, itemArray);
				
				DataRow crRow = null;
				crRow = tblManagementAcc.NewRow();
				crRow.ItemArray = itemArray;
				tblManagementAcc.Rows.Add(crRow);			// commit item

			}

			// Description:  Adds a Row per nominal account of a sub group to the Management Accounts Recordset Datatable
			// Parameters:	 nSection, nSubSection are the report section and subsection
			//				 sSection is the section description
			// 				 GroupIndex is the Nominal Group for this item.
			//				 SubGroupIndex is the Nominal SubGroup for this item.
			//				 nPeriodYearID is the Nominal Period Year ID.
			//				 tblManagementAccs is a DataTable class.
			//				 nBalMultiplier is the sign applied to the balances
			private void AddSubGroupToManagementAccountsRecordset(int nSection, int nSubSection, string sSection, NominalGroupIndex GroupIndex, NominalSubGroupIndex SubGroupIndex, int nPeriodYearID, int nPeriodID, double dblRTBalTY, double dblRTBalLY, DataTable tblManagementAccs, int nBalMultiplier)
			{
				// declarations
				double dblBalTY = 0;
				double dblBalLY = 0;
				double dblPercentTY = 0;
				double dblPercentLY = 0;
				object[] itemArray = new object[11];
				BRAROZO.SME.Functions.Functions Functions = new BRAROZO.SME.Functions.Functions();
				DataRow crRow = null;
				string sGroup = BRAROZO.SME.Functions.Functions.GetNominalGroupLetter(GroupIndex);
				string sSubGroup = BRAROZO.SME.Functions.Functions.GetNominalSubGroupLetter(SubGroupIndex);
				
				BRAROZO.SME.Codes.cNominalList colNominals = new BRAROZO.SME.Codes.cNominalList();
				
				BRAROZO.SME.Codes.cNominalAccountBalance oNominalAccount = null;
				
				colNominals.Populate(ConnectionString, sGroup, sSubGroup, false);
	
				foreach (BRAROZO.SME.Codes.cNominalAccount oNomAcc in colNominals)
				{
					// Each account gives its own row, with this year's and last year's balances
					// multiplied by nBalMultiplier.
					oNominalAccount = new BRAROZO.SME.Codes.cNominalAccountBalance(ConnectionString, nPeriodYearID, nPeriodID, oNomAcc.AccountID, DraftFormat, false);
					dblBalTY = nBalMultiplier * oNominalAccount.NomBalance;
					
					oNominalAccount = new BRAROZO.SME.Codes.cNominalAccountBalance(ConnectionString, nPeriodYearID - 1, nPeriodID - 1, oNomAcc.AccountID, DraftFormat, false);
					dblBalLY = nBalMultiplier * oNominalAccount.NomBalance;
	
					// create a new row
					crRow = tblManagementAccs.NewRow();	

					if (!(dblBalTY == 0) || !(dblBalLY == 0))
					{
						// write data into table
						SetManagementAccItemArrayElement
							(
								oNomAcc.Group,
								oNomAcc.SubGroup,
								sSection,
								oNomAcc.Description,
								dblBalTY,
								dblBalLY,
								dblPercentTY,
								dblPercentLY,
								nSection,
								nSubSection,
								false,
								itemArray
							);
					
						// write data into record
						crRow.ItemArray = itemArray;
					
						// commit item
						tblManagementAccs.Rows.Add(crRow);			
					}
					
					dblRTBalTY	+=  dblBalTY;
					dblRTBalLY	+=  dblBalLY;
					// The turnover totals are instance fields. They add up across every call made
					// for this report, so the report must be built only once for each object.
					if (nSubSection == 1)
					{
						m_dblTotalTurnoverTY	+=  dblBalTY;
						m_dblTotalTurnoverLY	+=  dblBalLY;
					}
				}

			}

			// Description:  Creates the Management Accounts.
			// Parameters:	 FinalPeriod is a cPeriod OBject, used for getting the Final Period Data.
			private void CreateManagementAccountsReport(cPeriod FinalPeriod)
			{
				CreateManagementAccountsReport(FinalPeriod, 0);
			}
			private void CreateManagementAccountsReport(cPeriod FinalPeriod, int PeriodID)
			{
				// declarations
				string sAppPath = Application.StartupPath;
				string sReportPath = "";
				bool bIsByPeriod = false;
				bool bPartnershipType = false;
				ReportDocument crManPL = new ReportDocument();
				cPeriod objPeriod = new cPeriod(ConnectionString);
				DateTime RunDate = FinalPeriod.PeriodEndDate;
				DateTime PrevRunDate = FinalPeriod.PeriodEndDate.AddYears(-1);
				DataTable tblMgtAccs = new DataTable("ManagementAccs");
				DataTable tblAppropProfs = new DataTable("AppropriationProfs");
				
				// create management accounts recordset - first by creating the recordset
				CreateManagementAccountsRecordset(tblMgtAccs);
				int nPeriodYearID = FinalPeriod.PeriodYearID;
				if(Mode == ReportMode.Copy)
				{
					nPeriodYearID--;
					RunDate = FinalPeriod.PeriodEndDate.AddYears(-1);
					PrevRunDate = FinalPeriod.PeriodEndDate.AddYears(-2);
				}

				// then populate it.
				PopulateManagementAccountsRecordset(tblMgtAccs, nPeriodYearID, PeriodID);
				
				// if this is a Ltd type chart, then set this var to true
				if(ChartFormat == 2)
					bPartnershipType = true;

				CreateAppropriationOfProfitsRecordset(tblAppropProfs);
				PopulateAppropriationOfProfitsRecordset(tblAppropProfs);
				// determine the period dates here
				bIsByPeriod = PeriodID > 0;
				objPeriod.GetPeriod(PeriodID);
				string periodStartDates = objPeriod.PeriodStartDate.ToShortDateString() + " To " + objPeriod.PeriodEndDate.ToShortDateString();

				objPeriod.GetPeriod(PeriodID - 1);

				string periodStartDatesPrevious = "";
				// The previous period's dates are left empty when there is no earlier period id.
				if (objPeriod.PeriodId > 0)
				{
					periodStartDatesPrevious = objPeriod.PeriodStartDate.ToShortDateString() + " To " + objPeriod.PeriodEndDate.ToShortDateString();
				}


				// set crystal report file
				sReportPath = sAppPath + "\\ManagementAccs.rpt";
				m_crManagementAccs.Load(sReportPath);
					
				// set crystal report parameters
				m_crManagementAccs.SetParameterValue("pfCompanyName",CompnayName);
				m_crManagementAccs.SetParameterValue("pfDateTY",RunDate);
				m_crManagementAccs.SetParameterValue("pfDateLY",PrevRunDate);
				m_crManagementAccs.SetParameterValue("pfTotalTurnoverTY",m_dblTotalTurnoverTY);
				m_crManagementAccs.SetParameterValue("pfTotalTurnoverLY",m_dblTotalTurnoverLY);
				m_crManagementAccs.SetParameterValue("pfPartnership", bPartnershipType);

				m_crManagementAccs.SetParameterValue("pfByPeriod",bIsByPeriod);
				m_crManagementAccs.SetParameterValue("pfPeriodDates", periodStartDates);
				m_crManagementAccs.SetParameterValue("pfPeriodDatesPrevious", periodStartDatesPrevious);

				// open sub report
				ReportDocument subRpt;
				// The subreport name must match the one inside ManagementAccs.rpt. Its data is set
				// separately from the main report.
				subRpt = m_crManagementAccs.OpenSubreport("AppropriationOfProfits");
				subRpt.SetDataSource(tblAppropProfs);

				// set Managemnet Accounts Recordset
				m_crManagementAccs.SetDataSource(tblMgtAccs);
		
			}

			// sets a DataRow's ItemArray
			// parameters:  sGroup - the group character for this item
			//				sSubGroup - the subgroup character for this item
			//				sGroupDesc - the section description
			//				sSubGroupDesc - this items description
			//				dblBalTY - this year's balance
			//				dblBalLY - last year's balance
			//				dblPercentTY, dblPercentLY - the percentages
			//				nSection - the section number to which this item belongs to
			//				nSubSection - the sub section number to which this item belongs to
			//				bSupress - whether to supress this item
			//				itemArray - an object array passed in by call to hold return values
			private void SetManagementAccItemArrayElement(string sGroup, string sSubGroup, string sGroupDesc, string sSubGroupDesc, double dblBalTY, double dblBalLY, double dblPercentTY, double dblPercentLY, int nSection, int nSubSection, bool bSuppress, object[] itemArray)
			{
				itemArray[0] = sGroup;
				itemArray[1] = sSubGroup;
				itemArray[2] = sGroupDesc;
				itemArray[3] = sSubGroupDesc;
				itemArray[4] = dblBalTY;
				itemArray[5] = dblBalLY;
				itemArray[6] = dblPercentTY;
				itemArray[7] = dblPercentLY;
				itemArray[8] = nSection;
				itemArray[9] = nSubSection;
				itemArray[10] = bSuppress;
			}

			// sets a DataRow's ItemArray
			// parameters:  Name - name of the partner
			//				Share - this Nominal's share
			//				Amount - the amount
			//				itemArray - an object array passed in by call to hold return values
			private void SetAppropProfsArrayElement(string Name, double Share, double Amount, object[] itemArray)
			{
				itemArray[0] = Name;
				itemArray[1] = Share;
				itemArray[2] = Amount;
			}
		}

		// Description:  Creates and object to run the Capital Accounts
		//				 Schedule Report.
		public class CapitalAccountsSchedule
		{
			#region Private Member Variables
			private string m_ConnectString;
			private string m_sCompanyName;
			private bool m_bUseDraftTable = false;
			private ReportMode m_ReportMode = ReportMode.Draft;
			private ReportDocument m_crCapitalAccs = new ReportDocument();
			#endregion

			// Gets the CapitalAccountsSchedule.
			public ReportDocument Report
			{
				get{return m_crCapitalAccs;}
				set{m_crCapitalAccs = value;}
			}

			// Gets or sets the ConnectionString.
			public string ConnectionString
			{
				get{return m_ConnectString;}
				set{m_ConnectString = value;}
			}

			// Gets or sets the CompanyName.
			public string CompnayName
			{
				get{return m_sCompanyName;}
				set{m_sCompanyName = value;}
			}

			// Gets or sets the DraftFormat.
			public bool DraftFormat
			{
				get{return m_bUseDraftTable;}
				set{m_bUseDraftTable = value;}
			}

			// Gets or sets the ReportMode.
			public ReportMode Mode
			{
				get{return m_ReportMode;}
				set{m_ReportMode = value;}
			}

			// Description:  Constructor method for the CapitalAccountsSchedule.
			// Parameters:	 sConnectionString is the ADO connection string to the Database.
			//				 sCompanyName is the name of the Company
			//				 Mode is the ReportMode
			public CapitalAccountsSchedule(string sConnectionString, string sCompanyName, ReportMode Mode)
			{
				// Period -1 gives the full year capital accounts.
				InitialiseCapitalAccountsSchedule(sConnectionString, sCompanyName, Mode, -1);
			}

			// Description:  Constructor method for the CapitalAccountsSchedule.
			public CapitalAccountsSchedule(string sConnectionString, string sCompanyName, ReportMode Mode, int PeriodID)
			{
				InitialiseCapitalAccountsSchedule(sConnectionString, sCompanyName, Mode, PeriodID);
			}

			// Description:  Initialises the CapitalAccounts Schedule Report
			// Parameters:	 sConnectionString is the ADO connection string to the Database.
			//				 sCompanyName is the name of the Company
			//				 Mode is the ReportMode
			private void InitialiseCapitalAccountsSchedule(string sConnectionString, string sCompanyName, ReportMode Mode, int ReportPeriodID)
			{
				ConnectionString = sConnectionString;
				CompnayName = sCompanyName;

				// if the type of report to run is the draft then set the according value
				if (Mode == ReportMode.Draft || Mode == ReportMode.Copy)
					DraftFormat = true;

				this.Mode = Mode;

				// get final period data
				cPeriod FinalPeriod = new cPeriod(ConnectionString);
				int nFinalPeriodId;
				nFinalPeriodId = FinalPeriod.GetYearEndPeriodID();
				FinalPeriod.GetPeriod(nFinalPeriodId);
	
				// create report
				CreateCapitalAccountsReport(FinalPeriod, ReportPeriodID);
				
				// send back report
				Report = m_crCapitalAccs;
			}

			// Description:  Creates the Capital Accounts RecordSet.
			// Parameters:	 tblCapitalAccs is a DataTable class.
			private void CreateCapitalAccountsRecordset(DataTable tblCapitalAccs)
			{
				string sTempString = "";
				double dTemp = 0;
				int nTemp = 0;
				
				// create columns for Capital Accounts report
				tblCapitalAccs.Columns.Add("Group",sTempString.GetType());
				tblCapitalAccs.Columns.Add("SubGroup",sTempString.GetType());
				tblCapitalAccs.Columns.Add("GroupDesc",sTempString.GetType());
				tblCapitalAccs.Columns.Add("AccountDesc",sTempString.GetType());
				tblCapitalAccs.Columns.Add("BalTY",dTemp.GetType());
				tblCapitalAccs.Columns.Add("BalLY",dTemp.GetType());
				tblCapitalAccs.Columns.Add("Section",nTemp.GetType());
				tblCapitalAccs.Columns.Add("SubSection",nTemp.GetType());

			}

			// Description:  Creates the Capital Accounts Schedule.
			// Parameters:	 FinalPeriod is a cPeriod OBject, used for getting the Final Period Data.
			//				 PeriodID is the period the report is run for
			private void CreateCapitalAccountsReport(cPeriod FinalPeriod, int PeriodID)
			{
				// declarations
				string sAppPath = Application.StartupPath;
				string sReportPath = "";
				bool bIsByPeriod = false;
				cPeriod objPeriod = new cPeriod(ConnectionString);
				DateTime RunDate = FinalPeriod.PeriodEndDate;
				DateTime PrevRunDate = FinalPeriod.PeriodEndDate.AddYears(-1);
				DataTable tblCapitalAccs = new DataTable("CapitalAccs");
			
				// create capital accounts recordset - first by creating the recordset
				CreateCapitalAccountsRecordset(tblCapitalAccs);
				int nPeriodYearID = FinalPeriod.PeriodYearID;
				if(Mode == ReportMode.Copy)
				{
					nPeriodYearID--;
					RunDate = FinalPeriod.PeriodEndDate.AddYears(-1);
					PrevRunDate = FinalPeriod.PeriodEndDate.AddYears(-2);
				}
				PopulateCapitalAccountsRecordset(tblCapitalAccs, nPeriodYearID, PeriodID);
				
				// determine the period dates
				bIsByPeriod = PeriodID > 0;
				objPeriod.GetPeriod(PeriodID);
				string periodStartDates = objPeriod.PeriodStartDate.ToShortDateString() + " To " + objPeriod.PeriodEndDate.ToShortDateString();
				objPeriod.GetPeriod(PeriodID - 1);

				string periodStartDatesPrevious = "";
				if (objPeriod.PeriodId > 0)
				{
					periodStartDatesPrevious = objPeriod.PeriodStartDate.ToShortDateString() + " To " + objPeriod.PeriodEndDate.ToShortDateString();
				}

				
				// set crystal report file
				sReportPath = sAppPath + "\\CapitalAccs.rpt";
				m_crCapitalAccs.Load(sReportPath);
					
				// set crystal report parameters
				m_crCapitalAccs.SetParameterValue("pfCompanyName",CompnayName);
				m_crCapitalAccs.SetParameterValue("pfDateTY",RunDate);
				m_crCapitalAccs.SetParameterValue("pfDateLY",PrevRunDate);

				m_crCapitalAccs.SetParameterValue("pfByPeriod",bIsByPeriod);
				m_crCapitalAccs.SetParameterValue("pfPeriodDates", periodStartDates);
				m_crCapitalAccs.SetParameterValue("pfPeriodDatesPrevious", periodStartDatesPrevious);

				// set Capital Accounts Recordset
				m_crCapitalAccs.SetDataSource(tblCapitalAccs);
			}

			// Description:  Populates the Capital Accounts RecordSet with values.
			// Parameters:	 tblCapitalAccs is a DataTable class.
			// 				 nPeriodYearID is an int to contain the selected period year id
			private void PopulateCapitalAccountsRecordset(DataTable tblCapitalAccs, int nPeriodYearID, int PeriodID)
			{
				// declarations
				int nReportSection = 0;
				int nReportSubSection = 0;
				string sItemSubGroup = "";
				int nNomSet = 0;
				BRAROZO.SME.Codes.cNominalRateList capAccounts = new BRAROZO.SME.Codes.cNominalRateList();
				BRAROZO.SME.Functions.Functions Functions = new BRAROZO.SME.Functions.Functions();
			
				// populate collection with Capital Accounts
				capAccounts.Populate(ConnectionString, BRAROZO.SME.Functions.Functions.GetNominalGroupLetter(NominalGroupIndex.CapitalAccount), BRAROZO.SME.Functions.Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.ShareOfProfits));
			
				// loop through Partners, each partner getting a section of their own
				string sGroup = BRAROZO.SME.Functions.Functions.GetNominalGroupLetter(NominalGroupIndex.CapitalAccount);
				foreach (BRAROZO.SME.Codes.cNominalRate oPartner in capAccounts)
				{
					// Each partner gets its own section, numbered from 1 in list order.
					nReportSection++;
					nReportSubSection = 1;
					nNomSet = oPartner.NominalSet;
	
					// capital
					sItemSubGroup = BRAROZO.SME.Functions.Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.Capital);
					BRAROZO.SME.Codes.cNominalAccountBalance objNominalAccountTY = new BRAROZO.SME.Codes.cNominalAccountBalance(ConnectionString, sGroup, sItemSubGroup, nNomSet, nPeriodYearID, PeriodID, DraftFormat ,true);
					// Last year uses both the previous year id and the previous period id.
					BRAROZO.SME.Codes.cNominalAccountBalance objNominalAccountLY = new BRAROZO.SME.Codes.cNominalAccountBalance(ConnectionString, sGroup, sItemSubGroup, nNomSet, nPeriodYearID - 1, PeriodID - 1, DraftFormat, true, false);
					AddPartnerAccountToDataTable(nReportSection, nReportSubSection, nPeriodYearID, oPartner.NominalSet, objNominalAccountTY.NomBalance, objNominalAccountLY.NomBalance, sGroup, sItemSubGroup, "Capital", oPartner.RateDescription, tblCapitalAccs);

					// cash introduced
					sItemSubGroup = BRAROZO.SME.Functions.Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.CashIntroduced);
					BRAROZO.SME.Codes.cNominalAccountBalance objNominalAccountTY2 = new BRAROZO.SME.Codes.cNominalAccountBalance(ConnectionString, sGroup, sItemSubGroup, nNomSet, nPeriodYearID, PeriodID, DraftFormat ,true);
					BRAROZO.SME.Codes.cNominalAccountBalance objNominalAccountLY2 = new BRAROZO.SME.Codes.cNominalAccountBalance(ConnectionString, sGroup, sItemSubGroup, nNomSet, nPeriodYearID - 1, PeriodID - 1, DraftFormat, true, false);
					AddPartnerAccountToDataTable(nReportSection, nReportSubSection, nPeriodYearID, oPartner.NominalSet, objNominalAccountTY2.NomBalance, objNominalAccountLY2.NomBalance, sGroup, sItemSubGroup, "Cash Introduced", oPartner.RateDescription, tblCapitalAccs);
		
					// share of profits
					sItemSubGroup = BRAROZO.SME.Functions.Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.ShareOfProfits);
					BRAROZO.SME.Codes.cNominalAccountBalance objNominalAccountTY3 = new BRAROZO.SME.Codes.cNominalAccountBalance(ConnectionString, sGroup, sItemSubGroup, nNomSet, nPeriodYearID, PeriodID, DraftFormat ,true);
					BRAROZO.SME.Codes.cNominalAccountBalance objNominalAccountLY3 = new BRAROZO.SME.Codes.cNominalAccountBalance(ConnectionString, sGroup, sItemSubGroup, nNomSet, nPeriodYearID - 1, PeriodID - 1, DraftFormat, true, false);

					// need to include the partner's share of the P & L and balances brought forward
					BRAROZO.SME.Codes.cNominalSubGroups oTmpPAndL = new BRAROZO.SME.Codes.cNominalSubGroups();
					string sTmpGroup = BRAROZO.SME.Functions.Functions.GetNominalGroupLetter(NominalGroupIndex.MiscellaneousCharges);
					string sTmpSubGroup = BRAROZO.SME.Functions.Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.ProfitandLossBalanceBroughtForward);
					oTmpPAndL.Populate(ConnectionString, sTmpGroup, sTmpSubGroup);
					BRAROZO.SME.Codes.cNominalSubGroups oTmpPAndL2 = new BRAROZO.SME.Codes.cNominalSubGroups();
					string sTmpGroup2;
					sTmpGroup2 = BRAROZO.SME.Functions.Functions.GetNominalGroupLetter(NominalGroupIndex.MiscellaneousCharges);
					string sTmpSubGroup2;
					sTmpSubGroup2 = BRAROZO.SME.Functions.Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.TradingBalanceBroughtForward);			
					oTmpPAndL2.Populate(ConnectionString, sTmpGroup2, sTmpSubGroup2);

					double dblPnlTotal;
					// The total uses the P&L for the year with year end journals, plus the P&L
					// brought forward without balances brought forward. It also adds trading
					// brought forward with balances brought forward.
					dblPnlTotal = YearEndReports.SharedFunctions.GetPAndLForYear(ConnectionString, nPeriodYearID, PeriodID, DraftFormat, false);
					dblPnlTotal += oTmpPAndL.GetBalance(sTmpGroup, sTmpSubGroup, nPeriodYearID, PeriodID, DraftFormat, false, false);
					dblPnlTotal += oTmpPAndL2.GetBalance(sTmpGroup2, sTmpSubGroup2, nPeriodYearID, PeriodID, DraftFormat, true, false);
					double dblPnlBalance = 0;
					// NomRate is a percentage share. For example, a rate of 25 with a total of
					// 8000 gives 2000 added to the partner's own share of profits balance.
					dblPnlBalance = dblPnlTotal * (oPartner.NomRate / 100f);
					double dblTotalBalanceTY = 0;
					dblTotalBalanceTY = objNominalAccountTY3.NomBalance + dblPnlBalance;

					dblPnlTotal = YearEndReports.SharedFunctions.GetPAndLForYear(ConnectionString, nPeriodYearID - 1, PeriodID - 1, DraftFormat, false, false);
					dblPnlTotal += oTmpPAndL.GetBalance(sTmpGroup, sTmpSubGroup, nPeriodYearID - 1, PeriodID - 1, DraftFormat, false, false);
					dblPnlTotal += oTmpPAndL2.GetBalance(sTmpGroup2, sTmpSubGroup2, nPeriodYearID - 1, PeriodID - 1, DraftFormat, true, false);
					dblPnlBalance = dblPnlTotal * (oPartner.NomRate / 100f);
					double dblTotalBalanceLY = 0;
					dblTotalBalanceLY = objNominalAccountLY3.NomBalance + dblPnlBalance;
		
					AddPartnerAccountToDataTable(nReportSection, nReportSubSection, nPeriodYearID, oPartner.NominalSet, dblTotalBalanceTY, dblTotalBalanceLY, sGroup, sItemSubGroup, "Share of Profits", oPartner.RateDescription, tblCapitalAccs);

					// drawings
					nReportSubSection = 2;
					sItemSubGroup = BRAROZO.SME.Functions.Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.Drawings);
					// This overload reads this year's and last year's balances for the partner's
					// nominal set itself.
					AddPartnerAccountToDataTable(nReportSection, nReportSubSection, nPeriodYearID, oPartner.NominalSet, sGroup, sItemSubGroup, "Drawings", oPartner.RateDescription, tblCapitalAccs, PeriodID);	// takes the netcash account of each partner and adds the record
					sItemSubGroup = BRAROZO.SME.Functions.Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.ExceptionalDrawings);
					AddPartnerAccountToDataTable(nReportSection, nReportSubSection, nPeriodYearID, oPartner.NominalSet, sGroup, sItemSubGroup, "Exceptional Drawings", oPartner.RateDescription, tblCapitalAccs, PeriodID);
				}
			}

			// Description:  Adds a record to the data table associated with Capital Accounts
			// Parameters:	 nSection is the Report Section
			//				 nSubSection is the Report subsection
			//				 nPeriodYearID is the PeriodYearID
			//				 nNomSet is the NominalSet
			//				 sCapitalGroup is the Nominals 2-digit group letter
			//				 sSubGroup is the Nominals 2-digit subgroup letter
			//				 sDesc is the description of the record, either "Capital", "Share of Profits" etc
			//				 sPartnerName is the partners name in 30 or less characters
			//				 tblCapitalAccs is the Capital Accounts table which holds the records for the report.
			private void AddPartnerAccountToDataTable(int nSection, int nSubSection, int nPeriodYearID, int nNomSet, string sCapitalGroup, string sSubGroup, string sDesc, string sPartnerName, DataTable tblCapitalAccs, int PeriodID)
			{
				// declarations
				object[] itemArray = new object[8];
				BRAROZO.SME.Codes.cNominalAccountBalance oNominalAccountTY = new BRAROZO.SME.Codes.cNominalAccountBalance(ConnectionString, sCapitalGroup, sSubGroup, nNomSet, nPeriodYearID, PeriodID ,DraftFormat, true);
				BRAROZO.SME.Codes.cNominalAccountBalance oNominalAccountLY = new BRAROZO.SME.Codes.cNominalAccountBalance(ConnectionString, sCapitalGroup, sSubGroup, nNomSet, nPeriodYearID - 1, PeriodID - 1, DraftFormat, true, false);
					
				// write data into table
				SetCapitalAccsItemArrayElement(sCapitalGroup, sSubGroup, sPartnerName + " - CAPITAL ACCOUNT", sDesc, oNominalAccountTY.NomBalance, oNominalAccountLY.NomBalance, nSection, nSubSection, itemArray);
				
				// write data to table
				tblCapitalAccs.Rows.Add(itemArray);			// commit item
			}

			// Description:  Adds a record to the data table
			// Parameters:	 the sum of the required nominal balances
			private void AddPartnerAccountToDataTable(int nSection, int nSubSection, int nPeriodYearID, int nNomSet, double dblNomBalTY, double dblNomBalLY, string sCapitalGroup, string sSubGroup, string sDesc, string sPartnerName, DataTable tblCapitalAccs)
			{
				// declarations
				object[] itemArray = new object[8];
					
				// write data into table
				SetCapitalAccsItemArrayElement(sCapitalGroup, sSubGroup, sPartnerName + " - CAPITAL ACCOUNT", sDesc, dblNomBalTY, dblNomBalLY, nSection, nSubSection, itemArray);
				
				// write data to table
				tblCapitalAccs.Rows.Add(itemArray);			// commit item
			}

			// sets a DataRow's ItemArray
			// parameters:  sGroup - the group character for this item
			//				sSubGroup - the subgroup character for this item
			//				sGroupDesc - the group description
			//				sAccountDesc - the item description
			//				dblBalTY - this year's balance
			//				dblBalLY - last year's balance
			//				nSection - the Capital Accounts section to which this item belongs to
			//				nSubSection - the Capital Accounts sub section number to which this item belongs to
			//				itemArray - an object array passed in by call to hold return values
			private void SetCapitalAccsItemArrayElement(string sGroup, string sSubGroup, string sGroupDesc, string sAccountDesc, double dblBalTY, double dblBalLY, int nSection, int nSubSection, object[] itemArray)
			{
				itemArray[0] = sGroup;
				itemArray[1] = sSubGroup;
				itemArray[2] = sGroupDesc;
				itemArray[3] = sAccountDesc;
				itemArray[4] = dblBalTY;
				itemArray[5] = dblBalLY;
				itemArray[6] = nSection;
				itemArray[7] = nSubSection;
			}
		}

	}
}
