using System;
using System.Data.OleDb;
using System.Windows.Forms;

namespace BRAROZO.SME.Period
{
	/// <summary>
	/// This class is used to lookup the start and end dates for periods using the populate periodlist and getperioddates functions
	/// </summary>
	public class SelectPeriodDates
	{
		string ConnectionString="";
		cPeriodList PeriodList = new cPeriodList();

		/// <summary>
		/// Creates a new instance of the SelectPeriodDates object
		/// </summary>
		public SelectPeriodDates()
		{
		}

		/// <summary>
		/// Populates the period list with the periods in the system
		/// </summary>
		/// <param name="ConnectString">connection string</param>
		public void populatePeriodList(string ConnectString)
		{
			PeriodList.Populate(ConnectString);
		}

		/// <summary>
		/// returns a string of formatted period dates
		/// </summary>
		/// <param name="periodID">ID of the period to look up</param>
		/// <returns>period number followed by its start and end dates</returns>
		public string getPeriodDates(int periodID)
		{
			// This instance is replaced by the first list item before it is ever used;
			// ConnectionString is always empty here.
			cPeriod objAPeriod = new cPeriod(ConnectionString);
			bool isValue = false;
			int cnt = 0;
			string periodDates="";
			// Linear search that stops at the first period whose ID matches, so with duplicate IDs
			// only the first is used.
			do
			{
				// The list must be populated first; on an empty list this indexer is reached with
				// cnt 0 before Count is checked.
				objAPeriod = PeriodList[cnt];
				if(periodID == objAPeriod.PeriodId)
				{
					// For example "3: 01/03/2024 - 31/03/2024"; the date format follows the
					// current culture's short date pattern.
					periodDates = objAPeriod.PeriodNo.ToString() + ": " + objAPeriod.PeriodStartDate.ToShortDateString() + " - " + objAPeriod.PeriodEndDate.ToShortDateString();
					isValue=true;
				}

				cnt++;
			} while( (isValue==false) && (cnt < PeriodList.Count) );

			// Returns an empty string when no period matches.
			return periodDates;
		}
	}
}
