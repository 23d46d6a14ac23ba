/*
 * Turns a period schedule and a period end date into runs of consecutive accounting periods.
 * CalculatePeriod works out one period's start from its end and applies leap-year and month-end
 * adjustments. CalculatePeriodsForYear chains it, taking each next end date from the previous
 * period's adjusted end, and CalculatePeriodsAtYearEnd first moves the given date one step
 * forward. CalculatePeriodsAdHoc builds evenly spaced periods up to a fixed year end.
 * OnDataChanged on each created period is forwarded through OnPeriodDetailsChanged.
 */
using System;

namespace BRAROZO.SME.Period.Reworked
{
	public class PeriodCalculator
	{
		/// <summary>
		/// BiMonthly maps to 13 periods, which matches the 28-day steps used below (13 × 28 = 364
		/// days). Any schedule value not listed returns 0, and the period loops then run no times.
		/// </summary>
		public int GetDefaultPeriodCountBySchedule(PeriodEndType schedule) 
		{
			int temp=0;
			switch(schedule) 
			{
				case PeriodEndType.Annually     : temp=1; break;
				case PeriodEndType.BiMonthly    : temp=13; break;
				case PeriodEndType.Monthly      : temp=12; break;
				case PeriodEndType.Quarterly    : temp=4; break;
				case PeriodEndType.Unassigned   : throw new ApplicationException("PeriodSchedule is unassigned");
			}
			return temp;
		}

		public cPeriod CalculatePeriod(int Number,DateTime NextPeriodEndDate,PeriodEndType Schedule,bool IsFirstPeriod,string ConnectionString ,bool IsYearEndCalculation, int PeriodYearId)
		{		
			cPeriod NewPeriod = new cPeriod(ConnectionString);
			NewPeriod.PeriodNo = Number;;
			NewPeriod.Schedule = Schedule;
			NewPeriod.PeriodEndDate = NextPeriodEndDate;
			NewPeriod.PeriodYearID = PeriodYearId;
			int intTemp;
			switch(Schedule)
			{
				case PeriodEndType.Annually : 
				{
					// Annual - 1 year, use the end date of the period, use year -1, +1 day
					NewPeriod.PeriodStartDate = NextPeriodEndDate.AddYears(-1);
					NewPeriod.PeriodStartDate = NewPeriod.PeriodStartDate.AddDays(1);
					// In a leap year, an annual period ending on 28 February is moved to the 29th.
					// The start then moves forward a day when it fell on the 29th of a leap year
					// and start to end differs by exactly 365 days.
					if(IsYearEndCalculation)
						if(System.DateTime.IsLeapYear(NewPeriod.PeriodEndDate.Year))
							if(NewPeriod.EndsInFebruary)
								if(NewPeriod.PeriodEndDate.Day == 28)
									NewPeriod.PeriodEndDate = NewPeriod.PeriodEndDate.AddDays(1);
					if(IsYearEndCalculation)
						if(System.DateTime.IsLeapYear(NewPeriod.PeriodStartDate.Year))
							if(NewPeriod.PeriodStartDate.Day == 29)
								if((NewPeriod.PeriodEndDate - NewPeriod.PeriodStartDate).Days == 365)
									NewPeriod.PeriodStartDate = NewPeriod.PeriodStartDate.AddDays(1);
					break;
				}

				case PeriodEndType.Monthly :
				{					
					// Month - should always be a month !!!
					NewPeriod.PeriodStartDate = NextPeriodEndDate.AddMonths(-1);
					if(IsFirstPeriod)
						NewPeriod.PeriodStartDate = NewPeriod.PeriodStartDate.AddDays(1);
					// intTemp is the month before the end month, with January wrapping to 12. For
					// example, a first period ending 30 April starts on 30 March + 1 = 31 March,
					// which is month 3, so the helper call applies.
					intTemp = NewPeriod.PeriodEndDate.Month - 1;
	
					if(intTemp == 0)
						intTemp = 12;

					if(NewPeriod.EndsOnLastDayOfMonth) 
						if (NewPeriod.PeriodStartDate.Month == intTemp) 
							NewPeriod.SetStartToFirstDayOfNextMonth();
			
					break;
				}

				case PeriodEndType.BiMonthly :
				{
					// 4 weeks - 28 days
					NewPeriod.PeriodStartDate = NextPeriodEndDate.AddDays(-28);

					// Only periods after the first add a day. Because ends step by 28 days, each
					// later period starts the day after the previous end.
					if(!IsFirstPeriod) NewPeriod.PeriodStartDate = NewPeriod.PeriodStartDate.AddDays(1);

					// The Day >= 1 test always holds, so any start in February of a leap year
					// extends the end by a day. Otherwise, an end on 28 or 29 February of a leap
					// year is extended.
					if (NewPeriod.PeriodStartDate.Month == 2) 
					{
						if(System.DateTime.IsLeapYear(NewPeriod.PeriodStartDate.Year)) 
							if(NewPeriod.PeriodStartDate.Day >= 1)
								NewPeriod.PeriodEndDate = NewPeriod.PeriodEndDate.AddDays(1);
					} 
					else if(NewPeriod.PeriodEndDate.Month == 2) 
						if(System.DateTime.IsLeapYear(NewPeriod.PeriodEndDate.Year))
							if(NewPeriod.PeriodEndDate.Day == 28 || NewPeriod.PeriodEndDate.Day == 29)
								NewPeriod.PeriodEndDate = NewPeriod.PeriodEndDate.AddDays(1);
		
					break;
				}

				case PeriodEndType.Quarterly :
				{
					// 3 months
					NewPeriod.PeriodStartDate = NewPeriod.PeriodEndDate.AddMonths(-3);
					
					NewPeriod.PeriodStartDate = NewPeriod.PeriodStartDate.AddDays(1);
				
					if(NewPeriod.StartsOnLastDayOfMonth)
						NewPeriod.SetStartToFirstDayOfNextMonth();
					else if(NewPeriod.EndsOnLastDayOfMonth)
						if(NewPeriod.EndsInFebruary)
							NewPeriod.SetStartToFirstDayOfNextMonth();
						else
							NewPeriod.SetStartToFirstDayOfMonth();
					else if(!NewPeriod.EndsOnLastDayOfMonth)
						NewPeriod.SetEndToLastDayOfMonth();
		
					break;
				}
			}

			NewPeriod.OnDataChanged += new cPeriod.DataChanged(NewPeriod_OnDataChanged);
			return NewPeriod;
		}


		/// <summary>
		/// Moves the given end one schedule step forward before building the year. Monthly snaps to
		/// the last day of the following month, 28-day periods add 29 days, and an unlisted
		/// schedule keeps the date.
		/// </summary>
		public cPeriodList CalculatePeriodsAtYearEnd(DateTime FirstPeriodEnd,PeriodEndType Schedule,int NoOfPeriods,string ConnectionString, int PeriodYearId)
		{
			switch(Schedule)
			{
				case PeriodEndType.Annually :
					FirstPeriodEnd = FirstPeriodEnd.AddYears(1);
					break;

				case PeriodEndType.BiMonthly :
					FirstPeriodEnd = FirstPeriodEnd.AddDays(28);
					FirstPeriodEnd = FirstPeriodEnd.AddDays(1);
					break;
				
				case PeriodEndType.Monthly :
					FirstPeriodEnd = FirstPeriodEnd.AddMonths(1);
					int DaysInMonth = DateTime.DaysInMonth(FirstPeriodEnd.Year, FirstPeriodEnd.Month);
					FirstPeriodEnd = new DateTime(FirstPeriodEnd.Year, FirstPeriodEnd.Month, DaysInMonth);
					break;
				
				case PeriodEndType.Quarterly :
					FirstPeriodEnd = FirstPeriodEnd.AddMonths(3);
					break;
				default :
					FirstPeriodEnd = FirstPeriodEnd;
					break;
			}
			return CalculatePeriodsForYear(FirstPeriodEnd,Schedule,NoOfPeriods, ConnectionString, PeriodYearId);
		}

		public cPeriodList CalculatePeriodsForYear(DateTime FirstPeriodEnd,PeriodEndType Schedule,int NoOfPeriods,string ConnectionString, int PeriodYearId)
		{
			cPeriodList oPeriodList = new cPeriodList();
			bool FirstPeriod = true;
			DateTime NextDate = FirstPeriodEnd;
			int DaysInMonth;
			for(int i=0;i<NoOfPeriods;i++)
			{				
				// Every period is built as a year-end calculation. Only the first gets
				// IsFirstPeriod, which changes the monthly and 28-day start offsets.
				cPeriod oPeriod = CalculatePeriod(i+1,NextDate,Schedule,FirstPeriod, ConnectionString, true, PeriodYearId);
				oPeriodList.Add(oPeriod);
				// The next end comes from the stored period's end, so an end moved by
				// CalculatePeriod carries into every later period.
				switch(Schedule)
				{
					case PeriodEndType.Annually :
						NextDate = oPeriodList[i].PeriodEndDate.AddYears(1);
						break;

					case PeriodEndType.BiMonthly :
						NextDate = oPeriodList[i].PeriodEndDate.AddDays(28);
						break;

					case PeriodEndType.Monthly :
						NextDate = oPeriodList[i].PeriodEndDate.AddMonths(1);
						DaysInMonth = DateTime.DaysInMonth(NextDate.Year, NextDate.Month);
						NextDate = new DateTime(NextDate.Year, NextDate.Month, DaysInMonth);
						break;

					case PeriodEndType.Quarterly :
						NextDate = oPeriodList[i].PeriodEndDate.AddMonths(3);
						break;
					default :
						NextDate = oPeriodList[i].PeriodEndDate;
						break;
				}

				if(FirstPeriod==true) FirstPeriod = false;
			}
			return oPeriodList;
		}

		public cPeriodList CalculatePeriodsAdHoc(DateTime FirstPeriodEnd,DateTime YearEnd, int AverageDaysInPeriod, int NoOfPeriods, int StartNumber,PeriodEndType Schedule) 
		{
			cPeriodList Result = new cPeriodList();
			DateTime lastPeriodEnd = FirstPeriodEnd;
			for(int i=0;i<NoOfPeriods;i++) 
			{
				cPeriod period = new cPeriod();
				period.Schedule = Schedule;
				// StartNumber is incremented before it is used, so periods are numbered from
				// StartNumber + 1.
				period.PeriodNo = StartNumber = StartNumber + 1;
				period.PeriodStartDate = lastPeriodEnd.AddDays(1);
				// The last period always ends on YearEnd and absorbs the remainder left by the
				// integer average.
				if(i==NoOfPeriods-1) period.PeriodEndDate = YearEnd;
				else 
				{
					switch(Schedule) 
					{
						case PeriodEndType.Monthly :
							// Non-quarterly periods end AverageDaysInPeriod + 1 days after their
							// start. With 30, a period starting on day 1 ends on day 32, and the
							// next starts on day 33.
							period.PeriodEndDate = period.PeriodStartDate.AddDays(AverageDaysInPeriod+1);
							break;
						case PeriodEndType.Quarterly : 
							period.PeriodEndDate = period.PeriodStartDate.AddDays(AverageDaysInPeriod);
							break;
						default : 
							period.PeriodEndDate = period.PeriodStartDate.AddDays(AverageDaysInPeriod+1);
							break;
					}
				}
				lastPeriodEnd = period.PeriodEndDate;
				period.OnDataChanged += new cPeriod.DataChanged(NewPeriod_OnDataChanged);	
				Result.Add(period);
			}
			return Result;
		}


		public event PeriodDetailsChanged OnPeriodDetailsChanged;

		// Methods - Implementation
		private void NewPeriod_OnDataChanged(object sender) 
		{
			if(OnPeriodDetailsChanged!=null) OnPeriodDetailsChanged(sender);
		}

		// - Delegates
		public delegate void PeriodDetailsChanged(object sender);
	}
}
