/*
 * Reads every year-end date from QueryLibPeriod.SelectYearDates into an ArrayList of DateTime
 * values, one entry per row, in the order the rows arrive.
 */
using System;
using System.Data.OleDb;
using System.Collections;

namespace BRAROZO.SME.Period
{
	/// <summary>
	/// Summary description for GetPreviousYearDates.
	/// </summary>
	public class GetPreviousYearDates
	{
		public GetPreviousYearDates()
		{
		}

		#region Year Dates

		#region YearDates
		/// <summary>
		/// Returns the list of year end dates
		/// </summary>
		/// <param name="ConnectionString"></param>
		public ArrayList YearDates(string ConnectionString)
		{	
			bool bQuit = false;
			ArrayList objYearEndDates = new ArrayList();
			// A null reader means the query returned no rows, so the loop ends at once and an
			// empty list is returned.
			OleDbDataReader rsYear = QueryLibPeriod.SelectYearDates(ConnectionString);
			try
			{
				do
				{
					if(rsYear != null)
					{
						if(rsYear.Read())
							objYearEndDates.Add(DateTime.Parse(rsYear[Resource.YearEndDate].ToString()));
						else
							bQuit = true;
					}
					else 
						bQuit = true;
				}while (bQuit == false);
				
			
				if(rsYear != null && rsYear.IsClosed == false)
					rsYear.Close();		

				return objYearEndDates;
		
			}		
			catch(Exception ex)
			{
				// If a date fails to parse, reading stops and the dates already added are still
				// returned.
				Console.Write(ex.Message);
				return objYearEndDates;
			}
		}
		#endregion
		#endregion Year Dates	
	}
}
