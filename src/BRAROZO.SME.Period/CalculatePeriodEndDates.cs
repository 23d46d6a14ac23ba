/*
 * Builds financial periods for a new period year and recalculates the later periods after one is
 * edited, handing the date arithmetic to a PeriodCalculator kept for the object's life. Calculate
 * reads the highest stored period year ID through a stored procedure and gives the new periods the
 * next ID. It then picks a year-end or in-year calculation and, if asked, saves each period in
 * list order.
 */
using System;
using System.Data;
using System.Data.OleDb;

using BRAROZO.SME.Codes;
using BRAROZO.Core.DataAccess;
using BRAROZO.SME.Functions;
using BRAROZO.SME.Period.Reworked;

namespace BRAROZO.SME.Period
{
	public class CalculatePeriodEndDates
	{
		private PeriodCalculator m_PeriodCalculator;

		public CalculatePeriodEndDates() 
		{
			m_PeriodCalculator = new PeriodCalculator();
		}

		public int GetDefaultPeriodCountBySchedule(PeriodEndType schedule) 
		{
			return m_PeriodCalculator.GetDefaultPeriodCountBySchedule(schedule);
		}

		/// <summary>
		/// Only periods after the changed one are rebuilt, and the year end is read from the last
		/// entry of allPeriods, so that list must not be empty. For a monthly schedule and a change
		/// to period 5, 12 - 5 = 7 periods are recalculated, numbered 6 to 12.
		/// </summary>
		public cPeriodList CalculateOnPeriodDetailsChanged(ref cPeriod changedPeriod,ref cPeriodList allPeriods) 
		{
			int defaultPeriodCount = m_PeriodCalculator.GetDefaultPeriodCountBySchedule(changedPeriod.Schedule);
			int requiredNumberOfPeriodsToCalculate = defaultPeriodCount - changedPeriod.PeriodNo;
			DateTime yearEnd = allPeriods[allPeriods.Count-1].PeriodEndDate;
			TimeSpan remainingDays = yearEnd - changedPeriod.PeriodEndDate;
			// When the changed period is the last default period there is nothing to spread and the
			// average is 0; e.g. 210 days over 7 periods gives 30.
			int averageDays = requiredNumberOfPeriodsToCalculate != 0 ? remainingDays.Days / requiredNumberOfPeriodsToCalculate : 0;

			cPeriodList recalculatedPeriods = m_PeriodCalculator.CalculatePeriodsAdHoc(changedPeriod.PeriodEndDate,yearEnd,
				averageDays,requiredNumberOfPeriodsToCalculate,changedPeriod.PeriodNo,changedPeriod.Schedule);

			return recalculatedPeriods;
		}


		public cPeriodList Calculate(string ConnectionString,PeriodEndType periodEndType,
			DateTime dtLastDate,bool bSavePeriod,
			bool bCalculateAfterPeriodEnd)
		{
			cPeriodList List = null;
			
			// The new year takes the next ID after the highest stored one, so an empty table gives
			// 1.
			int iMaxPeriodYearID = GetMaxPeriodYearID(ConnectionString);
			iMaxPeriodYearID ++;

			int iPeriodCount = 	m_PeriodCalculator.GetDefaultPeriodCountBySchedule(periodEndType);

			if(bCalculateAfterPeriodEnd == true)
			{
				List = m_PeriodCalculator.CalculatePeriodsAtYearEnd(dtLastDate,periodEndType,iPeriodCount, ConnectionString, iMaxPeriodYearID);
			}
			else
				List = m_PeriodCalculator.CalculatePeriodsForYear(dtLastDate,periodEndType,iPeriodCount, ConnectionString, iMaxPeriodYearID);

			// A null list counts as a failed calculation, and nothing is saved.
			if(List != null)
			{
				if(bSavePeriod == true)
				{
					for(int i=0;i<List.Count;i++)
					{
						List[i].Save();
					}
				}
			}
			else
				throw new ApplicationException("An error occurred during the calculation of the financial periods");

			return List;
		}

		/// <summary>
		/// Returns 0 when the reader is null, has no row, or the column is DBNull; otherwise it
		/// parses MaxPeriodID from the first row only.
		/// </summary>
		public int GetMaxPeriodID(string ConnectionString) 
		{
			OleDbDataReader drMaxID;
			OleDbCommand cmdSelect = new OleDbCommand();
			cmdSelect.CommandType = CommandType.StoredProcedure;
			int iMaxID = 0;

			cmdSelect.CommandText = "qrySelectMaxPeriodID";

			drMaxID = dataLayer.ExecuteOLEReader(ConnectionString,cmdSelect);
		
			if(drMaxID != null)
			{
				if(drMaxID.Read() == true)
				{
					if(drMaxID["MaxPeriodID"] != DBNull.Value)
						iMaxID = int.Parse(drMaxID["MaxPeriodID"].ToString());
				}

				if(drMaxID != null) if(drMaxID.IsClosed == false) drMaxID.Close();
			}

			return iMaxID;
		}

		public int GetMaxPeriodYearID(string ConnectionString)
		{
			OleDbDataReader drMaxID;
			OleDbCommand cmdSelect = new OleDbCommand();
			cmdSelect.CommandType = CommandType.StoredProcedure;
			int iMaxID = 0;

			cmdSelect.CommandText = "qrySelectMaxPeriodYearID";

			drMaxID = dataLayer.ExecuteOLEReader(ConnectionString,cmdSelect);
		
			if(drMaxID != null)
			{
				if(drMaxID.Read() == true)
				{
					// This is the same lookup as GetMaxPeriodID, but it reads the PeriodYearID
					// column.
					if(drMaxID["PeriodYearID"] != DBNull.Value)
						iMaxID = int.Parse(drMaxID["PeriodYearID"].ToString());
				}

				if(drMaxID != null) if(drMaxID.IsClosed == false) drMaxID.Close();
			}

			return iMaxID;
		}

		public void UpdateLedgerAndInvoicePeiords(string ConnectionString) 
		{
			int iResult = 0;
			iResult = QueryLibPeriod.UpdatePeriodIDs(ConnectionString);
		}

	}
}
