using System;
using System.Data;
using System.Data.OleDb;

using BRAROZO.SME.Codes;

namespace BRAROZO.SME.Ledger
{
	#region Class VatList
	public class cVatList : cSMEBindingList
	{	
		#region Member Variables
		DataSet dsVATTrans;
		
		double	dStatsBox1		= 0;
		double	dStatsBox2		= 0;
		double	dStatsBox3		= 0;
		double	dStatsBox4		= 0;
		double	dStatsBox5		= 0;
		double	dStatsBox6		= 0;
		double	dStatsBox7		= 0;
		double	dStatsBox8		= 0;
		double	dStatsBox9		= 0;

		DataTable VATTable;
		DataTable VAT101Table;
		string connectString		= "";
		cVatTrans currentInstance	= null;
		#endregion	//Member Variables
		
		#region Public Properties
		public double StatsBox1
		{
			get{return dStatsBox1;}
			set{dStatsBox1 = value;}
		}

		public double StatsBox2
		{
			get{return dStatsBox2;}
			set{dStatsBox2 = value;}
		}

		public double StatsBox3
		{
			get{return dStatsBox3;}
			set{dStatsBox3 = value;}
		}

		public double StatsBox4
		{
			get{return dStatsBox4;}
			set{dStatsBox4 = value;}
		}

		public double StatsBox5
		{
			get{return dStatsBox5;}
			set{dStatsBox5 = value;}
		}

		public double StatsBox6
		{
			get{return dStatsBox6;}
			set{dStatsBox6 = value;}
		}

		public double StatsBox7
		{
			get{return dStatsBox7;}
			set{dStatsBox7 = value;}
		}

		public double StatsBox8
		{
			get{return dStatsBox8;}
			set{dStatsBox8 = value;}
		}

		public double StatsBox9
		{
			get{return dStatsBox9;}
			set{dStatsBox9 = value;}
		}

		public DataSet VATDataSet
		{
			get{return dsVATTrans;}
			set{dsVATTrans = value;}
		}

		#endregion	//Public Properties
		
		#region Constructors
		public cVatList()	: base(typeof(cVatTrans))
		{
		}
		#endregion	//Constructors

		#region Populate Methods

		public void Populate(string connectBroker, bool draftVat)
		{
			// Selects the data from the cust.ledger based upon the query require
			OleDbDataReader objReader = QueryLibLedger.SelectVatTrans(connectBroker,draftVat, false);

			// Populates the transactions of the period into a cVatTrans type object and creates a sorted array list
			PopulateDetail(connectBroker,draftVat,objReader);

			// Closes the reader object if it still exists
			if (objReader != null && !objReader.IsClosed)
				objReader.Close();
		}
		public void Populate(string connectBroker, bool draftVat, bool IncludeOutOfScope)
		{
			// Selects the data from the cust.ledger based upon the query require
			OleDbDataReader objReader = QueryLibLedger.SelectVatTrans(connectBroker,draftVat, IncludeOutOfScope);

			// Populates the transactions of the period into a cVatTrans type object and creates a sorted array list
			PopulateDetail(connectBroker,draftVat,objReader);

			// Closes the reader object if it still exists
			if (objReader != null && !objReader.IsClosed)
				objReader.Close();
		}
		
		public void Populate(string connectBroker, bool draftVat, int nInvLedgerID, bool bInvoiceID)
		{		
			Populate(connectBroker,null,null,draftVat,nInvLedgerID,bInvoiceID);
		}

		public void Populate(string connectBroker, OleDbConnection oleConnection, OleDbTransaction oleTransaction, bool draftVat, int nInvLedgerID, bool bInvoiceID)
		{		
			Populate(connectBroker,oleConnection,oleTransaction,draftVat,nInvLedgerID,bInvoiceID,false);
		}

		public void Populate(string connectBroker, OleDbConnection oleConnection, OleDbTransaction oleTransaction, bool draftVat, int nInvLedgerID, bool bInvoiceID, bool bUnallocated)
		{		
			// Selects the data from the cust.ledger based upon the query required
			OleDbDataReader objReader = QueryLibLedger.SelectVatTrans(connectBroker, oleConnection, oleTransaction, draftVat, nInvLedgerID, bInvoiceID,bUnallocated);

			// Populates the transactions of the period into a cVatTrans type object and creates a sorted array list
			PopulateDetail(connectBroker,draftVat,objReader);
			
			// Closes the reader object if it still exists
			if (objReader != null && !objReader.IsClosed)
				objReader.Close();
		}

		public void Populate(string connectBroker, bool draftVat, DateTime dtPeriod, bool IncludeOutOfScope)
		{
			// Selects the data from the cust.ledger based upon the query require
			OleDbDataReader objReader = QueryLibLedger.SelectVatTrans(connectBroker,draftVat,dtPeriod,IncludeOutOfScope);

			// Populates the transactions of the period into a cVatTrans type object and creates a sorted array list
			PopulateDetail(connectBroker,draftVat,objReader);

			// Closes the reader object if it still exists
			if (objReader != null && !objReader.IsClosed)
				objReader.Close();
		}
		
		public void Populate(string connectBroker, bool draftVat, DateTime dtMinDate, DateTime dtMaxDate, bool bPeriod, bool IncludeOutOfScope)
		{
			// Selects the data from the cust.ledger based upon the query require
			OleDbDataReader objReader = QueryLibLedger.SelectVatTrans(connectBroker, draftVat, dtMinDate, dtMaxDate, bPeriod, IncludeOutOfScope);

			// Populates the transactions of the period into a cVatTrans type object and creates a sorted array list
			PopulateDetail(connectBroker, draftVat, objReader);

			// Closes the reader object if it still exists
			if (objReader != null && !objReader.IsClosed)
				objReader.Close();
		}
		
		/// <summary>
		/// Replaces the list's contents. Each column is parsed through ToString, so a null numeric
		/// or date column throws a FormatException. The connection string is kept so Update can
		/// fill blank brokers.
		/// </summary>
		private void		PopulateDetail(string connectBroker, bool draftVat, OleDbDataReader objReader)
		{
			cVatTrans newVatOb = new cVatTrans(connectBroker);
			
			// Save the connet string for the updates
			connectString = connectBroker;

			Clear();
			if(objReader != null)
			{			
				while (objReader.Read()) 
				{ 
					newVatOb.InvoiceID		= int.Parse(objReader[Resource.InvoiceID].ToString());
					newVatOb.InvoiceLine	= int.Parse(objReader[Resource.InvoiceLine].ToString());
					newVatOb.InvoiceReference= objReader[Resource.InvoiceRef].ToString();
					newVatOb.VATCode.Code = objReader[Resource.VATCode].ToString();
					newVatOb.InvVAT			= double.Parse(objReader[Resource.InvVat].ToString());
					newVatOb.InvNet			= double.Parse(objReader[Resource.InvNet].ToString());
					newVatOb.VatLedger		= int.Parse(objReader[Resource.VatLedger].ToString());
					newVatOb.VATPaid		= double.Parse(objReader[Resource.VATPaid].ToString());
					newVatOb.NetPaid		= double.Parse(objReader[Resource.NetPaid].ToString());
					newVatOb.Period			= DateTime.Parse(objReader[Resource.Period].ToString());
					newVatOb.Reference		= objReader[Resource.Reference].ToString();
					newVatOb.TransDate		= DateTime.Parse(objReader[Resource.TransDate].ToString());
					newVatOb.BatchRef		= objReader[Resource.BatchRef].ToString();
					newVatOb.TransSource	= objReader[Resource.TransSource].ToString();
					newVatOb.Draft			= draftVat;
					newVatOb.NewRecord		= false;

					Add(newVatOb); 

					// Create new item for next record
					newVatOb = new cVatTrans(connectBroker);		
				}
			}

			// Closes the reader object, if it hasn't yet
			if (objReader != null && !objReader.IsClosed)
				objReader.Close();
		}

		#endregion	//Populate Methods

		#region Update Methods
		/// <summary>
		/// Only items flagged HasChanged are saved. An item with no broker gets the one from the
		/// last Populate.
		/// </summary>
		public override void Update()
		{
			for (int i = 0 ; i < Count ; i++)
			{
				cVatTrans newVatOb = (cVatTrans)this[i];
				if(newVatOb.HasChanged)
				{
					if(newVatOb.ConnectionBroker == "")
						newVatOb.ConnectionBroker = connectString;
					newVatOb.Save();
				}
			}			
		}

		#endregion	//Update Methods

		#region VAT Stats Methods
		public bool GetVATStats()
		{
			// new DateTime throws ArgumentOutOfRangeException if these parts do not form a real
			// date.
			DateTime dtMinDate	= new DateTime(vatTransPeriod.MinYear, vatTransPeriod.MinMonth, vatTransPeriod.MinDay);
			DateTime dtMaxDate	= new DateTime(vatTransPeriod.MaxYear, vatTransPeriod.MaxMonth, vatTransPeriod.MaxDay);

			return GenerateVATStats(dtMinDate, dtMaxDate, false);
		}
		
		public bool GetVATStats(DateTime StartDate, DateTime EndDate, bool bUsePeriodDate)
		{
			// Call generate function
			return GenerateVATStats(StartDate, EndDate, bUsePeriodDate);
		}

		/// <summary>
		/// Start and end are the same value, so only transactions whose Period equals it exactly,
		/// time included, are counted.
		/// </summary>
		public bool GetVATStats(DateTime PeriodEndDate)
		{
			// Call generate function
			return GenerateVATStats(PeriodEndDate, PeriodEndDate, true);
		}

		/// <summary>
		/// Works out the nine return boxes from the transactions already loaded into this list, so
		/// one of the Populate overloads must run first. Both range ends are inclusive. Returns
		/// true only if at least one transaction was written to the report table.
		/// </summary>
		bool GenerateVATStats(DateTime StartDate, DateTime EndDate, bool bUsePeriodDate)
		{
			DataTable totalsTable;
			DataTable analysisTable;
			cVatList vatTrans = new cVatList();
			bool bRes = false;
			double outputSales = 0;
			bool bIncludeTrans = false;

			//Create cVatCodeList to hold stats
			cVatCodeList sumList = new cVatCodeList();
			// Each run replaces the dataset and the transaction table, so earlier results do not
			// carry into a new run.
			VATDataSet = new DataSet();
			CreateDataSet();

			// populate all vat codes to be updated
			sumList.Populate(true, connectString);

			// Sums are zeroed before accumulating, so stored values from an earlier run never
			// carry over.
			foreach (cVATCode sumVal in sumList)
			{
				sumVal.SumIn = 0;
				sumVal.SumOut = 0;
				sumVal.NetSumIn = 0;
				sumVal.NetSumOut = 0;
			}

			dStatsBox1 = 0;
			dStatsBox2 = 0;
			dStatsBox3 = 0;
			dStatsBox4 = 0;
			dStatsBox5 = 0;
			dStatsBox6 = 0;
			dStatsBox7 = 0;
			dStatsBox8 = 0;
			dStatsBox9 = 0;

			foreach (cVatTrans vatTran in this)
			{
				bIncludeTrans = false;
				
				if (bUsePeriodDate)
				{
					if (vatTran.Period >= StartDate && vatTran.Period <= EndDate)
					{
						bIncludeTrans = true;
					}
				}
				else
				{
					if (vatTran.TransDate >= StartDate && vatTran.TransDate <= EndDate)
					{
						bIncludeTrans = true;
					}
				}

				if (bIncludeTrans)
				{
					// Rows whose paid VAT and paid net are both zero add nothing to any box or
					// code sum.
					if (vatTran.VATPaid != 0 || vatTran.NetPaid != 0)
					{ 
						//if the vat code is not 9, get the standard vat value
						if (vatTran.VATCode.Code != "9" && int.Parse(vatTran.VATCode.Code) != 9)
						{
							//if this is not ECS codes, get the box no
							if (int.Parse(vatTran.VATCode.Code) != 8)
							{
								// Sales-side ledgers 2, 4, 5 and 7 add output VAT to boxes 1, 3
								// and 5. The additions to box 6 here are discarded, because boxes
								// 6 to 9 are reset after the loop.
								if (vatTran.VatLedger == 2 || vatTran.VatLedger == 4 || vatTran.VatLedger == 5 || vatTran.VatLedger == 7)
								{
									this.StatsBox1 += vatTran.VATPaid;	//In MAC, .RVVAT records.[tot1id] = 26, 27
									this.StatsBox3 += vatTran.VATPaid;	//In MAC, .RVVAT records.[tot2id] = 96, 52, 8, 7, 45
									this.StatsBox5 += vatTran.VATPaid;	//In MAC, .RVVAT records.[totalid] = 1, 2
									this.StatsBox6 += vatTran.NetPaid;	//In MAC, .RVVAT records.[tot3id] = 97, 53, 9, 7, 45

									//Store the individual VAT transactions for reports
									CreateDataSetRow(vatTran, 1);
									CreateDataSetRow(vatTran, 6);
									bRes = true;
								}
							}
							else
							{
								if (vatTran.VatLedger == 2 || vatTran.VatLedger == 4 || vatTran.VatLedger == 5 || vatTran.VatLedger == 7)
								{
									this.StatsBox1 += vatTran.VATPaid;	//In MAC, .RVVAT records.[tot1id] = 26, 27
									this.StatsBox3 += vatTran.VATPaid;	//In MAC, .RVVAT records.[tot2id] = 96, 52, 8, 7, 45
									this.StatsBox5 += vatTran.VATPaid;	//In MAC, .RVVAT records.[totalid] = 1, 2
									this.StatsBox6 += vatTran.NetPaid;	//In MAC, .RVVAT records.[tot3id] = 97, 53, 9, 7, 45							
									this.StatsBox8 += vatTran.NetPaid;	//In MAC, .RVVAT records.[val2]
									
									//Store the individual VAT transactions for reports
									CreateDataSetRow(vatTran, 1);
									CreateDataSetRow(vatTran, 6);
									CreateDataSetRow(vatTran, 8);
									bRes = true;
								}
								// Ledger 10 with code 8 shows in the report under boxes 1 and 6
								// but adds to no box here. Its net counts only through
								// outputSales, which is taken off box 8 at the end.
								if(vatTran.VatLedger == 10)
								{
									//Store the individual VAT transactions for reports
									CreateDataSetRow(vatTran, 1);
									CreateDataSetRow(vatTran, 6);					
									bRes = true;
								}

							}

							// Purchase-side ledgers 1, 3, 6 and 8. Code 8 adds its VAT to boxes 2,
							// 3 and 4, so the same amount is both due and reclaimable. Other codes
							// reduce box 5 by the input VAT.
							if (vatTran.VatLedger == 1 || vatTran.VatLedger == 3 || vatTran.VatLedger == 6 || vatTran.VatLedger == 8)
							{
								if(int.Parse(vatTran.VATCode.Code) == 8)
								{
									this.StatsBox7 += vatTran.NetPaid;	//In MAC, .RVVAT records.[input2id] = 139, 144, 40, 38, 63, 120, 96
									this.StatsBox9 += vatTran.NetPaid;	//In MAC, .RVVAT records.[FullBox] = 93.00
									this.StatsBox2 += vatTran.VATPaid;	//In MAC, .RVVAT records.[tot2id] = 8, 48, 96
									this.StatsBox4 += vatTran.VATPaid;	//In MAC, .RVVAT records.[tot4id] = 140, 116, 41, 39, 64, 59, 121, 97
									this.StatsBox3 += vatTran.VATPaid;	//In MAC, .RVVAT records.[tot2id] = 96, 52, 8, 7, 45

									//Store the individual VAT transactions for reports
									CreateDataSetRow(vatTran, 2);
									CreateDataSetRow(vatTran, 4);
									CreateDataSetRow(vatTran, 7);	
									CreateDataSetRow(vatTran, 9);	
									bRes = true;
								}
								else
								{
									// Input VAT is rounded per transaction before it goes into box
									// 4. Box 5 is reduced by the unrounded value.
									this.StatsBox4 += Math.Round(vatTran.VATPaid, 2);	//In MAC, .RVVAT records.[tot4id] = 140, 116, 41, 39, ...
									this.StatsBox5 -= vatTran.VATPaid;	//In MAC, .RVVAT records.[totalid] = 2, 2
									this.StatsBox7 += vatTran.NetPaid;	//In MAC, .RVVAT records.[input2id] = 139, 144, 40, 38, 63, 120, 96
		
									//Store the individual VAT transactions for reports
									CreateDataSetRow(vatTran, 4);
									CreateDataSetRow(vatTran, 7);
									bRes = true;
								}
							}
							// Ledger 9 adds to both the output boxes (1, 3, 6) and the input boxes
							// (4, 7).
							if(vatTran.VatLedger == 9)
							{
								this.StatsBox1 += vatTran.VATPaid;	//In MAC, .RVVAT records.[tot1id] = 26, 27
								this.StatsBox3 += vatTran.VATPaid;	//In MAC, .RVVAT records.[tot2id] = 96, 52, 8, 7, 45
								this.StatsBox4 += vatTran.VATPaid;	//In MAC, .RVVAT records.[tot4id] = 140, ...
								this.StatsBox6 += vatTran.NetPaid;	//In MAC, .RVVAT records.[tot3id] = 97, 53, 9, 7, 45
								this.StatsBox7 += vatTran.NetPaid;	//In MAC, .RVVAT records.[input2id] = 139, ...

								//Store the individual VAT transactions for reports
								CreateDataSetRow(vatTran, 1);
								CreateDataSetRow(vatTran, 4);
								CreateDataSetRow(vatTran, 6);
								CreateDataSetRow(vatTran, 7);
								bRes = true;
							}

							//In MAC, .RVVAT records.[val1]
							if(vatTran.VatLedger == 10)
								outputSales += vatTran.NetPaid;
						}
						//update all sum vat values.
						foreach (cVATCode sumVal in sumList)
						{
							if(sumVal.Code == vatTran.VATCode.Code)
							{
								// Ledger 9 takes the first branch and then also the else branch,
								// because 9 is not in the purchase set. Its amounts therefore land
								// in both the In and Out sums.
								if(vatTran.VatLedger == 9)
								{
									sumVal.SumIn += vatTran.VATPaid;
									sumVal.NetSumIn += vatTran.NetPaid;
								}
								if (vatTran.VatLedger == 1 || vatTran.VatLedger == 3 || vatTran.VatLedger == 6 || vatTran.VatLedger == 8) 
								{ 
									sumVal.SumIn += vatTran.VATPaid;
									sumVal.NetSumIn += vatTran.NetPaid;
								}
								else
								{
									sumVal.SumOut += vatTran.VATPaid;
									sumVal.NetSumOut += vatTran.NetPaid;
								}
							
							}
						}

					}//end if !zero vat or net.
				}//end vat trans date check.
			}//end for each loop.

			//resave all vat values.
			sumList.Update();

			//Calculate the rest of the totals
			dStatsBox6 = dStatsBox7 = dStatsBox8 = dStatsBox9 = 0;

			foreach (cVATCode sumVal in sumList) 
			{
				// Code "9" is compared as text before int.Parse, so a non-numeric code other than
				// "9" throws here.
				if (sumVal.Code != "9") 
				{            
					if(int.Parse(sumVal.Code) == 8)
					{
						dStatsBox6 += sumVal.NetSumOut;
						dStatsBox7 += sumVal.NetSumIn;
						//No games for tot1id and tot2id & input1id this run as vat on these types are already rounded
						dStatsBox8 += Math.Round(sumVal.NetSumOut, 2);
						dStatsBox9 += sumVal.NetSumIn;
					}
					else
					{
						dStatsBox6 += sumVal.NetSumOut;

						dStatsBox7 += sumVal.NetSumIn; 
					}
				}
			}
			//round vat return stats to 2dp.
			dStatsBox1 = Math.Round(dStatsBox1, 2);
			dStatsBox2 = Math.Round(dStatsBox2, 2);
			dStatsBox3 = Math.Round(dStatsBox3, 2);
			dStatsBox4 = Math.Round(dStatsBox4, 2);
			dStatsBox5 = Math.Round(dStatsBox5, 2);
			dStatsBox6 = Math.Round(dStatsBox6, 2);
			dStatsBox7 = Math.Round(dStatsBox7, 2);
			// Box 8 is the rounded code 8 output net less the ledger 10 sales. For example,
			// 1200.004 rounds to 1200.00, and with outputSales of 200 the result is 1000.00.
			dStatsBox8 = Math.Round(dStatsBox8 - outputSales, 2);
			dStatsBox9 = Math.Round(dStatsBox9, 2);

			//Add created vat trans datatable to dataset
			VATDataSet.Tables.Add(VATTable);

			//create totals data table and populate
			totalsTable = new DataTable();

			CreateTotalsDataSet(totalsTable);
			CreateTotalsDataSetRows(totalsTable);

			//Add created vat data table to dataset
			VATDataSet.Tables.Add(totalsTable);

			// create VAt Analysis datatable
			analysisTable = new DataTable();
			CreateVATAnalysisDataSet(analysisTable);
			CreateVATAnalysisDataSetRow(analysisTable);
			VATDataSet.Tables.Add(analysisTable);

			return bRes;	//return if source data was found within date/period parameters
		}
		
		void CreateTotalsDataSet(DataTable totalsTable)
		{
			DataColumn colField = new DataColumn();

			colField.Caption = "TotalBoxNo1";
			colField.ColumnName = "TotalBoxNo1";
			colField.DataType = Type.GetType("System.Double");
			totalsTable.Columns.Add(colField);

			colField = new DataColumn();
			colField.Caption = "TotalBoxNo2";
			colField.ColumnName = "TotalBoxNo2";
			colField.DataType = Type.GetType("System.Double");
			totalsTable.Columns.Add(colField);

			colField = new DataColumn();
			colField.Caption = "TotalBoxNo3";
			colField.ColumnName = "TotalBoxNo3";
			colField.DataType = Type.GetType("System.Double");
			totalsTable.Columns.Add(colField);

			colField = new DataColumn();
			colField.Caption = "TotalBoxNo4";
			colField.ColumnName = "TotalBoxNo4";
			colField.DataType = Type.GetType("System.Double");
			totalsTable.Columns.Add(colField);

			colField = new DataColumn();
			colField.Caption = "TotalBoxNo5";
			colField.ColumnName = "TotalBoxNo5";
			colField.DataType = Type.GetType("System.Double");
			totalsTable.Columns.Add(colField);

			colField = new DataColumn();
			colField.Caption = "TotalBoxNo6";
			colField.ColumnName = "TotalBoxNo6";
			colField.DataType = Type.GetType("System.Double");
			totalsTable.Columns.Add(colField);

			colField = new DataColumn();
			colField.Caption = "TotalBoxNo7";
			colField.ColumnName = "TotalBoxNo7";
			colField.DataType = Type.GetType("System.Double");
			totalsTable.Columns.Add(colField);

			colField = new DataColumn();
			colField.Caption = "TotalBoxNo8";
			colField.ColumnName = "TotalBoxNo8";
			colField.DataType = Type.GetType("System.Double");
			totalsTable.Columns.Add(colField);

			colField = new DataColumn();
			colField.Caption = "TotalBoxNo9";
			colField.ColumnName = "TotalBoxNo9";
			colField.DataType = Type.GetType("System.Double");
			totalsTable.Columns.Add(colField);
		}

		void CreateTotalsDataSetRows(DataTable totalsTable)
		{
			DataRow newRow = totalsTable.NewRow();

			newRow["TotalBoxNo1"]	= this.StatsBox1;
			newRow["TotalBoxNo2"]	= this.StatsBox2;
			newRow["TotalBoxNo3"]	= this.StatsBox3;
			newRow["TotalBoxNo4"]	= this.StatsBox4;
			newRow["TotalBoxNo5"]	= this.StatsBox5;
			newRow["TotalBoxNo6"]	= this.StatsBox6;
			newRow["TotalBoxNo7"]	= this.StatsBox7;
			newRow["TotalBoxNo8"]	= this.StatsBox8;
			newRow["TotalBoxNo9"]	= this.StatsBox9;

			totalsTable.Rows.Add(newRow);
		}

		void CreateVATAnalysisDataSet(DataTable analysisTable)
		{
			DataColumn colField = new DataColumn();

			colField.Caption = "Code";
			colField.ColumnName = "Code";
			colField.DataType = Type.GetType("System.Int32");
			analysisTable.Columns.Add(colField);

			colField = new DataColumn();
			colField.Caption = "Description";
			colField.ColumnName = "Description";
			colField.DataType = Type.GetType("System.String");
			analysisTable.Columns.Add(colField);

			colField = new DataColumn();
			colField.Caption = "Rate";
			colField.ColumnName = "Rate";
			colField.DataType = Type.GetType("System.Double");
			analysisTable.Columns.Add(colField);

			colField = new DataColumn();
			colField.Caption = "Net Outputs";
			colField.ColumnName = "NetOutputs";
			colField.DataType = Type.GetType("System.Double");
			analysisTable.Columns.Add(colField);

			colField = new DataColumn();
			colField.Caption = "Net Inputs";
			colField.ColumnName = "NetInputs";
			colField.DataType = Type.GetType("System.Double");
			analysisTable.Columns.Add(colField);

			colField = new DataColumn();
			colField.Caption = "VAT Output";
			colField.ColumnName = "SumOut";
			colField.DataType = Type.GetType("System.Double");
			analysisTable.Columns.Add(colField);

			colField = new DataColumn();
			colField.Caption = "VAT Input";
			colField.ColumnName = "SumIn";
			colField.DataType = Type.GetType("System.Double");
			analysisTable.Columns.Add(colField);
		}

		void CreateVATAnalysisDataSetRow(DataTable analysisTable)
		{
			DataRow newRow;
			// populate all vat codes
			cVatCodeList sumList = new cVatCodeList();
			// Uses a newly loaded list with false rather than the sumList used above. The amounts
			// shown are whatever that load returns.
			sumList.Populate(false, ConnectionBroker);

			foreach (cVATCode sumVal in sumList)
			{
				newRow = analysisTable.NewRow();

				newRow["Code"] = sumVal.Code;
				// A blank description is replaced with a single space, never left as an empty
				// string.
				if (sumVal.Description.Length > 0)
					newRow["Description"] = sumVal.Description;
				else
					newRow["Description"] = " ";
				newRow["Rate"] = sumVal.Rate;
				newRow["SumOut"] = sumVal.SumOut;
				newRow["SumIn"] = sumVal.SumIn;
				newRow["NetOutputs"] = sumVal.NetSumOut;
				newRow["NetInputs"] = sumVal.NetSumIn;

				analysisTable.Rows.Add(newRow);
			}
		}

		private void CreateDataSet()
		{
			VATTable = new DataTable();

			DataColumn colField = new DataColumn();
			colField.Caption = "Invoice ID";
			colField.ColumnName = "InvoiceID";
			colField.DataType = Type.GetType("System.Int32");
			VATTable.Columns.Add(colField);

			colField = new DataColumn();
			colField.Caption = "Date";
			colField.ColumnName = "Date";
			colField.DataType = Type.GetType("System.String");
			VATTable.Columns.Add(colField);

			colField = new DataColumn();
			colField.Caption = "Payee/From";
			colField.ColumnName = "TransSource";
			colField.DataType = Type.GetType("System.String");
			VATTable.Columns.Add(colField);

			colField = new DataColumn();
			colField.Caption = "Reference";
			colField.ColumnName = "Reference";
			colField.DataType = Type.GetType("System.String");
			VATTable.Columns.Add(colField);

			colField = new DataColumn();
			colField.Caption = "Ledger";
			colField.ColumnName = "Ledger";
			colField.DataType = Type.GetType("System.Int32");
			VATTable.Columns.Add(colField);

			colField = new DataColumn();
			colField.Caption = "VAT Code";
			colField.ColumnName = "VATCode";
			colField.DataType = Type.GetType("System.Int32");
			VATTable.Columns.Add(colField);

			colField = new DataColumn();
			colField.Caption = "Batch";
			colField.ColumnName = "BatchRef";
			colField.DataType = Type.GetType("System.String");
			VATTable.Columns.Add(colField);

			colField = new DataColumn();
			colField.Caption = "NET Paid";
			colField.ColumnName = "NETPaid";
			colField.DataType = Type.GetType("System.Double");
			VATTable.Columns.Add(colField);

			colField = new DataColumn();
			colField.Caption = "VAT Paid";
			colField.ColumnName = "VATPaid";
			colField.DataType = Type.GetType("System.Double");
			VATTable.Columns.Add(colField);

			colField = new DataColumn();
			colField.Caption = "BoxNo";
			colField.ColumnName = "BoxNo";
			colField.DataType = Type.GetType("System.Int32");
			VATTable.Columns.Add(colField);
		}

		/// <summary>
		/// Writes one report row per box. A transaction that feeds several boxes therefore appears
		/// several times, once with each BoxNo.
		/// </summary>
		void CreateDataSetRow(cVatTrans vatTran, int BoxNo)
		{
			DataRow tableRow = VATTable.NewRow();
			tableRow["InvoiceID"] = vatTran.InvoiceID;
			// The date is stored as text in the current culture's format, so sorting on this
			// column is textual.
			tableRow["Date"] = vatTran.TransDate.Date.ToString();
			// Blank source, reference and batch values are stored as a single space.
			if (vatTran.TransSource.Length > 0)
				tableRow["TransSource"] = vatTran.TransSource;
			else
				tableRow["TransSource"] = " ";
			if (vatTran.Reference.Length > 0)
				tableRow["Reference"] = vatTran.Reference;
			else
				tableRow["Reference"] = " ";
			tableRow["Ledger"] = vatTran.VatLedger;
			tableRow["VATCode"] = vatTran.VATCode.Code;
			if (vatTran.BatchRef.Length > 0)
				tableRow["BatchRef"] = vatTran.BatchRef;
			else
				tableRow["BatchRef"] = " ";
			tableRow["NETPaid"] = vatTran.NetPaid;
			tableRow["VATPaid"] = vatTran.VATPaid;
			tableRow["BoxNo"] = BoxNo;

			VATTable.Rows.Add(tableRow);
		}

		private void CreateDataSet101Report()
		{
			VAT101Table = new DataTable();

			DataColumn colField = new DataColumn();
			
			colField.Caption = "Code";
			colField.ColumnName = "Code";
			colField.DataType = Type.GetType("System.String");
			VAT101Table.Columns.Add(colField);

			colField = new DataColumn();
			colField.Caption = "Name";
			colField.ColumnName = "Name";
			colField.DataType = Type.GetType("System.String");
			VAT101Table.Columns.Add(colField);

			colField = new DataColumn();
			colField.Caption = "EC Code";
			colField.ColumnName = "EC Code";
			colField.DataType = Type.GetType("System.String");
			VAT101Table.Columns.Add(colField);

			colField = new DataColumn();
			colField.Caption = "VAT No";
			colField.ColumnName = "VAT No";
			colField.DataType = Type.GetType("System.String");
			VAT101Table.Columns.Add(colField);

			colField = new DataColumn();
			colField.Caption = "Turnover";
			colField.ColumnName = "Turnover";
			colField.DataType = Type.GetType("System.Double");
			VAT101Table.Columns.Add(colField);
		}

		void CreateDataSetRow101Row(cVatTrans vatTran, int BoxNo)
		{
			DataRow tableRow = VATTable.NewRow();
			tableRow["InvoiceID"] = vatTran.InvoiceID;
			tableRow["Date"] = vatTran.TransDate.Date.ToString();
			if (vatTran.TransSource.Length > 0)
				tableRow["TransSource"] = vatTran.TransSource;
			else
				tableRow["TransSource"] = " ";
			if (vatTran.Reference.Length > 0)
				tableRow["Reference"] = vatTran.Reference;
			else
				tableRow["Reference"] = " ";
			tableRow["Ledger"] = vatTran.VatLedger;
			tableRow["VATCode"] = vatTran.VATCode.Code;
			if (vatTran.BatchRef.Length > 0)
				tableRow["BatchRef"] = vatTran.BatchRef;
			else
				tableRow["BatchRef"] = " ";
			tableRow["NETPaid"] = vatTran.NetPaid;
			tableRow["VATPaid"] = vatTran.VATPaid;
			tableRow["BoxNo"] = BoxNo;

			VATTable.Rows.Add(tableRow);
		}
		#endregion	//VAT Stats Methods
	
		public cVatTrans Instance
		{
			get{return currentInstance;}
			set{currentInstance = value;}
		}

	}
	#endregion	//Class VatList

	#region Class Vat101List
   public class cVat101List
   {
		#region Member Variables
		DataTable VAT101Table;
		#endregion	//Member Variables

		#region Constructors
		public cVat101List()
		{
		}
		#endregion	//Constructors

		#region Public Properties
		public DataTable VAT101DataTable
		{
			get{return VAT101Table;}
			set{VAT101Table = value;}
		}
		#endregion	//Public Properties

		#region Populate Methods

		public void Populate(string connectBroker, bool draftVat)
		{
			// Selects the data from the cust.ledger based upon the query required
			OleDbDataAdapter vat101Adapter = QueryLibLedger.SelectVAT101Data(connectBroker, draftVat);

			PopulateDetail(vat101Adapter);			
		}

		public void Populate(string connectBroker, bool draftVat, DateTime dtMinDate, DateTime dtMaxDate, bool bDates)
		{
			// Selects the data from the cust.ledger based upon the query required
			OleDbDataAdapter vat101Adapter = QueryLibLedger.SelectVAT101DataByDate(connectBroker, draftVat, dtMinDate, dtMaxDate, bDates);

			PopulateDetail(vat101Adapter);			
		}

		/// <summary>
		/// The table is replaced only when an adapter is returned. Otherwise the previous table, or
		/// null, is kept.
		/// </summary>
		private void		PopulateDetail(OleDbDataAdapter objAdapter)
		{
			if(objAdapter != null)
			{
				VAT101Table = new DataTable();
				objAdapter.Fill(VAT101Table);
			}	
		}

		#endregion	//Populate Methods

   }
	#endregion	//Class Vat101List

}
