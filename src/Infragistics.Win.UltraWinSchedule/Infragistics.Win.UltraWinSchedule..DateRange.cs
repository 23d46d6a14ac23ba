namespace Infragistics.Win.UltraWinSchedule
{
	using System;
	using System.ComponentModel;
	using Infragistics.Shared;

	/// <summary>
	/// Represents a DateRange selected in the calendar. Within a calendar, this would
	/// represent a start and stop date.
	/// </summary>
	public class DateRange : SubObjectBase
	{
		/// <summary>
		/// Dates are stored without their time part, and startDate is never after endDate.
		/// </summary>
		private UltraCalendarInfo owningCalendarInfo = null;

		private Day firstDay = null;
		private Day lastDay = null;

		private DateTime	startDate			= DateTime.MinValue;
		private DateTime	endDate				= DateTime.MaxValue;

		private DaysCollection days				= null;

		internal DateRange( UltraCalendarInfo owningCalendarInfo, DateTime startDate, DateTime endDate )
		{
			if ( null == owningCalendarInfo )
				throw new ArgumentNullException( SR.GetString("LE_ArgumentNullException_7" ) );

			this.owningCalendarInfo	= owningCalendarInfo;

			// Init to the passed in values and to set the firstDay.
			Reset( startDate, endDate );
		}

		/// <summary>
		/// Returns a reference to the Day where this range starts.
		/// </summary>
		public Day FirstDay
		{
			get
			{
				// The Day is created on demand through the owner and cached until Reset clears it.
				if( null == firstDay )
				{
					firstDay = this.owningCalendarInfo.GetDay( this.startDate, true );
				}

				return firstDay;
			}
		}
		/// <summary>
		/// Returns a reference to the Day where this range ends.
		/// </summary>
		public Day LastDay
		{
			get
			{
				if( null == lastDay )
				{
					lastDay = this.owningCalendarInfo.GetDay( this.endDate, true );
				}

				return lastDay;
			}
		}
		/// <summary>
		/// Returns the end date for this range.
		/// </summary>
		public DateTime EndDate
		{
			get
			{
				return endDate;
			}
		}
		/// <summary>
		/// Returns the start date for this range.
		/// </summary>
		public DateTime StartDate
		{
			get
			{
				return startDate;
			}
		}
		/// <summary>
		/// Resets the DateRange to the given start and end dates.
		/// </summary>
		/// <param name="startDate">The date that this range should start on.</param>
		/// <param name="endDate">The date that this range should end on.</param>
		internal void Reset( DateTime startDate, DateTime endDate )
		{
			// Arguments in either order are accepted. When they are equal, the else branch gives
			// the same single-day range.
			if( startDate < endDate )
			{
				this.startDate = UltraCalendarInfo.RemoveTime( startDate );
				this.endDate = UltraCalendarInfo.RemoveTime( endDate );
			}
			else
			{
				this.endDate = UltraCalendarInfo.RemoveTime( startDate );
				this.startDate = UltraCalendarInfo.RemoveTime( endDate );
			}

			// Cached Days become stale once the bounds change, so they are dropped and rebuilt
			// lazily.
			firstDay = null;
			lastDay = null;
			days = null;
		}
		/// <summary>
		/// Returns a DaysCollection of days in this range. Dates that are not enabled will
		/// be left out of this range.
		/// </summary>
		public DaysCollection Days
		{
			get
			{
				// Lazy initialize this collection since many times this won't be used.
				if( null == days )
				{
					// Pass in the CalendarInfo.
					days = new DaysCollection(CalendarInfo);

					// Iterate through the date range and add the days to the collection
					for( DateTime dt = this.startDate, end = this.endDate; dt <= end; dt = dt.AddDays( 1 ) )
					{
						// Dates that the calendar will not let be selected are skipped, so Count
						// can be smaller than the number of days in the span.
						if( this.CalendarInfo.IsDateSelectable( dt ) )
						{
							days.Add( this.CalendarInfo.GetDay( dt, true ) );
						}
					}

					// The SelectedDays change is raised only when the collection is first built,
					// not each time it is read.
					base.NotifyPropChange( PropertyIds.SelectedDays );
				}

				return days;
			}
		}
		/// <summary>
		/// Determines if a given date is within this range.
		/// </summary>
		internal bool IsDateInRange( DateTime date )
		{
			// The time part is removed, so any time on the end date still counts as inside the
			// range.
			DateTime p = UltraCalendarInfo.RemoveTime( date );
			if( p >= this.startDate && p <= this.endDate )
				return true;

			return false;
		}

		/// <summary>
		/// Returns a reference to the CalendarInfo object that owns this object.
		/// </summary>
		[ EditorBrowsable( EditorBrowsableState.Advanced ), Browsable( false ) ]
		public UltraCalendarInfo CalendarInfo
		{
			get
			{
				return this.owningCalendarInfo;
			}
		}

		/// <summary> 
		/// Clears the internally cashed reference to the Days.
		/// </summary>
		internal void ClearDaysCollection()
		{
			this.days = null;
		}
	}
}
