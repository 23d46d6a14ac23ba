/*
 * Builds the list of VAT periods from the end dates that QueryLibPeriod.SelectVATPeriod returns,
 * then appends one open period ending at vatTransPeriod.DefaultPeriodMaxDate. For example, end
 * dates 31/03 and 30/06 give period 1 from Start of Trading to 31/03, period 2 from 01/04 to
 * 30/06, and open period 3 from 01/07.
 */
using System;
using System.Data.OleDb;
using System.Windows.Forms;

namespace BRAROZO.SME.Period
{
	/// <summary>
	/// Summary description for cVATPeriodList.
	/// </summary>
	public class cVATPeriodList : cSMEBindingList
	{
		private string connectString = "";
		public cVATPeriodList() : base(typeof(cVATPeriod))
		{
		}

		#region Data Methods
		#region Populate
		/// <summary>
		/// Populate the collection with VAT Periods
		/// </summary>
		/// <param name="connectBroker"></param>
		public void Populate(string connectBroker)
		{			
			OleDbDataReader rsData = QueryLibPeriod.SelectVATPeriod(connectBroker);
			
			PopulateDetails(connectBroker, rsData);
			
			if(rsData != null && rsData.IsClosed == false)
				rsData.Close();	
		}
		#endregion

		#region PopulateDetails
		private void PopulateDetails(string connectBroker, OleDbDataReader objReader)
		{		
			cVATPeriod objItem = new cVATPeriod(connectBroker);
			
			connectString = connectBroker;
			DateTime dtEndDate = DateTime.Parse("01 January 1801");
			int nPeriodNo = 0;			

			try
			{
				// The list is cleared first, so calling Populate again replaces the earlier
				// periods.
				this.Clear();
				if(objReader != null)
				{
					while(objReader.Read())
					{
						// Rows carrying the default maximum date are skipped, because the open
						// period that uses that date is added after the loop.
						if(DateTime.Parse(objReader[Resource.VATPeriodEndDate].ToString()) != vatTransPeriod.DefaultPeriodMaxDate)
						{
							// Rows are expected to arrive in end-date order; a repeated end date
							// is skipped, so it neither adds a period nor moves the counter.
							if(dtEndDate != DateTime.Parse(objReader[Resource.VATPeriodEndDate].ToString()))
							{
								nPeriodNo++;
								objItem = new cVATPeriod(connectBroker);
								objItem.PeriodNo = nPeriodNo;
								if(nPeriodNo == 1)
									objItem.PeriodStartDate = "Start of Trading";
								else
									objItem.PeriodStartDate = dtEndDate.AddDays(1).ToShortDateString();
								
								objItem.PeriodEndDate = DateTime.Parse(objReader[Resource.VATPeriodEndDate].ToString());
								dtEndDate = objItem.PeriodEndDate;
								this.Add(objItem);
							}
						}
					}				
				}

				//Open Period
				nPeriodNo++;

				objItem = new cVATPeriod(connectBroker);
				objItem.PeriodNo = nPeriodNo;
				// With no stored periods, the open period is number 1 and starts at Start of
				// Trading.
				if(nPeriodNo == 1)
					objItem.PeriodStartDate = "Start of Trading";
				else
					objItem.PeriodStartDate = dtEndDate.AddDays(1).ToShortDateString();

				// Converting to a short date string and parsing it back drops any time part of the
				// default date.
				objItem.PeriodEndDate = DateTime.Parse(vatTransPeriod.DefaultPeriodMaxDate.ToShortDateString());
				this.Add(objItem);
			
				if(objReader != null && objReader.IsClosed == false)
					objReader.Close();	
			}		
			catch(Exception ex)
			{
				// On an exception the message goes to the console, and the list keeps whatever
				// periods were already added.
				Console.Write(ex.Message);
			}
		}
		#endregion

		#endregion
	}
}
