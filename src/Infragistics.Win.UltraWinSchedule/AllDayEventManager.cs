using System;
using System.Collections;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Shared;
using Infragistics.Win.UltraWinSchedule.DayView;

namespace Infragistics.Win.UltraWinSchedule
{
	#region AllDayEventManager
	/// <summary>
	/// This class is responsible for maintaining the
	/// VisibileDayHelper structures, handling events
	/// to create those structures, and returning information
	/// to UltraDayView.
	/// </summary>
	internal class AllDayEventManager
	{
		/// <summary>
		/// Owning view; its VisibleDays, CalendarInfo and appearance resolution drive every
		/// rebuild.
		/// </summary>
		UltraDayView dayView = null;
		/// <summary>
		/// Rebuilt from scratch on each dirty rebuild, one AllDayEvent per distinct appointment or
		/// holiday across the visible days.
		/// </summary>
		ArrayList events = null;

		/// <summary>
		/// One helper per possible visible day, indexed the same as dayView.VisibleDays, so
		/// StartDay and EndDay index straight into it.
		/// </summary>
		ArrayList visibleDayHelpers = null;
		/// <summary>
		/// Starts true so the first read of any property triggers a full rebuild.
		/// </summary>
		bool dirty = true;

		// Track the max height of each row. For example,
		// if 6 events are present in the all day event
		// area, 64 points tall, and the second event in the row
		// is 100 points tall, this array would contain 0 = 64,
		// and 1 = 100.
		int[] rowHeights = new int[UltraDayView.MAX_ALL_DAY_EVENT_ROWS];

		internal AllDayEventManager(UltraDayView dayView)
		{
			this.dayView = dayView;
			
			// Sized to the maximum visible day count rather than the current count, so the helpers
			// never need reallocating when the visible days change.
			visibleDayHelpers = new ArrayList(VisibleDaysCollection.MAX_VISIBLE_DAYS);

			// init our visible day helper certs
			for (int i=0; i<VisibleDaysCollection.MAX_VISIBLE_DAYS; i++)
			{
				visibleDayHelpers.Add(new VisibleDayHelper());
			}

			events = new ArrayList(10);

			ResetRowHeights();
		}

		/// <summary>
		/// Read-only: Returns the height to use for the AllDayEventArea
		/// </summary>
		internal int AllDayEventAreaHeight
		{
			get
			{
				// Make sure we are built and in a good state
				this.RebuildAllDayEventInfo();

				// With no rows in use the area keeps the default height instead of shrinking to
				// the padding alone.
				if (this.TotalAllDayEventAreaRowsUsed < 1)
				{
					return UltraDayView.DEFAULT_ALL_DAY_EVENT_AREA_HEIGHT;
				}

				// Padding sits above the first row and below each used row. For example, rows of
				// 16 and 20 with padding 2 give 2 + 18 + 22 = 42.
				int totalHeight = AllDayEventAreaUIElement.ALLDAYEVENT_VERTICAL_PADDING;

				foreach(int rowHeight in this.rowHeights)
				{
					// Zero-height rows are unused and add neither height nor padding.
					if (rowHeight > 0)
					{
						totalHeight += rowHeight + AllDayEventAreaUIElement.ALLDAYEVENT_VERTICAL_PADDING;
					}
				}

				// The area never gets shorter than the default height, even when a few short rows
				// fit within it.
				if (totalHeight < UltraDayView.DEFAULT_ALL_DAY_EVENT_AREA_HEIGHT)
				{
					return UltraDayView.DEFAULT_ALL_DAY_EVENT_AREA_HEIGHT;
				}

				return totalHeight;
			}
		}


		/// <summary>
		/// Read Only:
		/// An internal accessor property to Dayview events information
		/// </summary>
		internal ArrayList Events
		{
			get
			{
				//rebuild all day event information if needed
				this.RebuildAllDayEventInfo();
				return this.events;
			}
		}


		/// <summary>
		/// Set to true when all day event information needs rebuilt
		/// </summary>
		internal bool Dirty
		{
			get
			{
				return this.dirty;
			}
			set
			{
				this.dirty = value;
			}
		}


		/// <summary>
		/// Computes the height of all preceeding rows to the one passed in
		/// </summary>
		/// <param name="targetRow"></param>
		/// <returns></returns>
		internal int GetHeightOfPreceedingRows(int targetRow)
		{
			// Rebuild first so rowHeights reflects the current events before summing.
			this.RebuildAllDayEventInfo();

			int heightOfPreceedingRows = AllDayEventAreaUIElement.ALLDAYEVENT_VERTICAL_PADDING;

			// Sums rows 0 to targetRow - 1, each with its padding. targetRow 0 returns just the
			// top padding, and a value past MAX_ALL_DAY_EVENT_ROWS throws from the array index.
			for (int i=0;i<targetRow;i++)
			{
				heightOfPreceedingRows += (this.rowHeights[i] + AllDayEventAreaUIElement.ALLDAYEVENT_VERTICAL_PADDING);
			}

			return heightOfPreceedingRows;
		}


		/// <summary>
		/// Returns the height of the row specified
		/// </summary>
		/// <param name="row"></param>
		/// <returns></returns>
		internal int GetRowHeight(int row)
		{
			this.RebuildAllDayEventInfo();

			// No range check; row must lie within 0 to MAX_ALL_DAY_EVENT_ROWS - 1, so an event
			// whose Row is -1 cannot be passed here.
			return this.rowHeights[row];
		}


		/// <summary>
		/// Returns the number of all day event rows in use
		/// </summary>
		private int TotalAllDayEventAreaRowsUsed
		{
			get
			{
				this.RebuildAllDayEventInfo();

				// Stays at -1 when no day uses any row, so the result is 0.
				int maxUsedRow = -1;


				foreach(VisibleDayHelper day in this.visibleDayHelpers)
				{
					for (int i=0;i<UltraDayView.MAX_ALL_DAY_EVENT_ROWS;i++)
					{
						if (day.RowsUsed[i])
						{
							maxUsedRow = Math.Max(i,maxUsedRow);
						}
					}
				}

				// Converts the highest used zero-based row index into a count; for example, a top
				// row of 2 gives 3.
				return maxUsedRow+1;
			}
		}

		/// <summary>
		/// Performs required rebuild operations if data is dirty.
		/// </summary>
		private void RebuildAllDayEventInfo()
		{
			// Everything below is skipped until Dirty is set back to true, so callers must set it
			// whenever appointments, holidays or visible days change.
			if (!this.dirty)
			{
				return;
			}


			// Basically the deal here is that for each day we need to build a list
			// of all day events that are visible that day. We need to know for each
			// day, which rows that day is using for the horizontal range of that day.
			// 
			// Since an event can span more than 1 day, we need to know the
			// earliest and latest day that it spans. Our VisibleDays control
			// is makes no guarentees that it will return its VisibleDayAppointments
			// in chronological order. We must therefore build our list progressively.
			// If the event already exists in our events list, we can simply set its
			// end day to our current index, which is essentially ensuring that the event
			// spans all visible days that it appears in.

			events.Clear();

			// Ensure the Events capacity doesn't grow each time they are added
			events.Capacity = 10;

			// reset our internal structures
			this.ResetAvailableAllDayEventRows();
			// Both the per-day row usage and the row heights must be cleared before rows are
			// reassigned, or stale rows would block placement and stale heights would persist.
			this.ResetRowHeights();

			// create the new events and unassigned rows
			for (int i=0; i<dayView.VisibleDays.Count; i++)
			{	
				// Queries the whole calendar day from its earliest to its latest time, so any
				// appointment touching that day is returned.
				AppointmentsSubsetCollection visibleAppointments = dayView.CalendarInfo.GetAppointmentsInRange(UltraCalendarInfo.ForceEarliestTimeOfDay(dayView.VisibleDays[i].Date), UltraCalendarInfo.ForceLatestTimeOfDay(dayView.VisibleDays[i].Date));

				// Add appointments to all day event area
				foreach(Appointment appt in visibleAppointments)
				{
					if (appt.Visible && dayView.DisplayAppointmentInAllDayEventArea(appt))
					{
						this.AddEvent(appt, i);
					}
				}		

				// Each subset collection is disposed as soon as it has been walked, since a new
				// one is created per day.
				visibleAppointments.Dispose();

				HolidaysSubsetCollection visibleHolidays = dayView.CalendarInfo.GetHolidaysInRange(UltraCalendarInfo.ForceEarliestTimeOfDay(dayView.VisibleDays[i].Date), UltraCalendarInfo.ForceLatestTimeOfDay(dayView.VisibleDays[i].Date));

				foreach(Holiday holi in visibleHolidays)
				{
					this.AddEvent(holi, i);			
				}

				visibleHolidays.Dispose();
			}
		

			// assign rows to events
			foreach(AllDayEvent evnt in events)
			{
				// Rows are assigned only after every day has been scanned, so each event's
				// StartDay to EndDay span is final. Events are placed in list order, first come
				// first served; -1 means no row was free.
				evnt.Row = this.GetNextAvailableAllDayEventRow(evnt);
			}

			// Reset our scroller
			dayView.ResetScrollbarMetrics();

			// Cleared last, after the scrollbar reset, so a failure earlier leaves the data dirty
			// for the next call.
			this.dirty = false;
		}

		/// <summary>
		/// Either adds an new AllDayEvent with the passed in
		/// object that originates on the VisibleDay calling this
		/// method, or adjusts a pre-existing
		/// all day event that the object spans to this day.
		/// </summary>
		/// <param name="eventToAdd"></param>
		/// <param name="originatingDay"></param>
		private void AddEvent(object eventToAdd, int originatingDay)
		{ 
			// The key here is that we viewer the events and make sure that the current assumptions are correct
			foreach(AllDayEvent existingAllDayEvent in this.events)
			{
                // A second sighting of the same object extends the span to this day. Days are
                // visited in ascending index, so EndDay only ever grows, and StartDay stays at the
                // first day the object was seen.
                if (existingAllDayEvent.EventReference.Equals(eventToAdd))
				{
					// Assumes the event covers every day between its first and latest sighting;
					// the days in between are not checked.
					existingAllDayEvent.EndDay = originatingDay;
					return;
				}
			}

			// got to here, the event must not be in the list already
			this.events.Add( new AllDayEvent(eventToAdd, originatingDay));
		}

		/// <summary>
		/// Returns the next available row that can accomodate the
		/// passed in AllDayEvent
		/// </summary>
		/// <param name="allDayEvent"></param>
		/// <returns></returns>
		private int GetNextAvailableAllDayEventRow(AllDayEvent allDayEvent)
		{
			// First-fit: takes the lowest row that is free on every day of the span.
			for (int row=0; row<UltraDayView.MAX_ALL_DAY_EVENT_ROWS; row++)
			{	
				bool allDaysFreeOnThisRow = true;
					
				for (int visibleday = allDayEvent.StartDay; visibleday <= allDayEvent.EndDay; visibleday++)
				{
					// A single day already using this row disqualifies it for the whole span,
					// keeping each event on one row across all its days.
					if (((VisibleDayHelper)this.visibleDayHelpers[visibleday]).RowsUsed[row])
					{
						allDaysFreeOnThisRow = false;
						break;
					}
				}
			
				if (allDaysFreeOnThisRow)
				{
					// Marks the row on every spanned day only after all of them have been
					// confirmed free.
					for (int visibleday = allDayEvent.StartDay; visibleday <= allDayEvent.EndDay; visibleday++)
					{
						VisibleDayHelper vday = ((VisibleDayHelper)this.visibleDayHelpers[visibleday]);

						vday.RowsUsed[row] = true;
					}
					
					// Assign the needed height to the row array, if greater than it already contains
					this.SetAllDayEventRowHeight(row, allDayEvent);

					return row;
				}
			}

			// got to here we couldn't find a spot?
			return -1;
		}


		/// <summary>
		/// Assigns the needed height to the rowHeights array, based on an AllDayEvent
		/// </summary>
		/// <param name="row"></param>
		/// <param name="allDayEvent"></param>
		private void SetAllDayEventRowHeight(int row, AllDayEvent allDayEvent)
		{
			// Have to figgure out the necessary height for the event
			AppearanceData appearance = new AppearanceData();

			// Only the fore color and font are resolved, since the height measurement needs
			// nothing else.
			AppearancePropFlags requestedProps = AppearancePropFlags.ForeColor | AppearancePropFlags.FontData;

			this.dayView.ResolveAllDayEventAppearance(allDayEvent.EventReference, ref appearance, ref requestedProps);
	
			Size eventSize;

			try
			{
                Font font = new Font(appearance.FontData.Name, appearance.FontData.SizeInPoints);
				// "Wy" covers both an ascender and a descender, so the measured height spans the
				// font's full line.
				eventSize = dayView.MeasureString( appearance, font, "Wy");
				font.Dispose();
			}
			catch
			{
                // Any failure building the resolved font, such as an unset name or size, falls
                // back to the element's fixed font so measuring still succeeds.
                Font font = new Font(AllDayEventUIElement.FONT_NAME, AllDayEventUIElement.FONT_SIZE);
                eventSize = dayView.MeasureString(appearance, font, "Wy");
                font.Dispose();	
			}

            // Added a 2 pixel top and bottom padding
            eventSize.Height += 2;

			// Save the events preffered height
			//
			allDayEvent.Height = eventSize.Height;
			
			// A row's height is the tallest event placed in it.
			if (eventSize.Height > this.rowHeights[row])
			{
				this.rowHeights[row] = eventSize.Height;
			}
		}
		
		/// <summary>
		/// Clears all VisibleDayArray Rows Used arrays
		/// </summary>
		private void ResetAvailableAllDayEventRows()
		{
			foreach(VisibleDayHelper visibleDay in visibleDayHelpers)
			{
				for (int i=0; i<UltraDayView.MAX_ALL_DAY_EVENT_ROWS; i++)
				{
					visibleDay.RowsUsed[i] = false;
				}	
			}
		}

		/// <summary>
		/// Sets every element in the rowHeights array to zero.
		/// </summary>
		private void ResetRowHeights()
		{
			for (int i=0; i<UltraDayView.MAX_ALL_DAY_EVENT_ROWS; i++)
			{
				this.rowHeights[i] = 0;
			}
		}
	}
	#endregion AllDayEventManager
	
	#region AllDayEvent
	/// <summary>
	/// This is helper class. 
	/// </summary>
	internal class AllDayEvent
	{
		//
		// private member variables
		//


		// object contructed this class,
		// either an alldayappoint, or Holiday
		// object
		//
        object allDayEvent;

		/// <summary>
		/// The starting day of the all day event, relative
		/// to zero. It is zero based since the Ultra visibileDays collections
		/// array is zero-based.
		/// </summary>
		int startDay;

		/// <summary>
		/// The end day of the all day event, relative
		/// to zero. It is zero based since the Ultra VisibleDays collection
		/// is zero based.
		/// </summary>
		int endDay;	

		/// <summary>
		/// The row which this event appears in. This number
		/// can change if insufficient rows for VisibleDays exist,
		/// for instance, 6 all day events overlapping.
		/// This item is zero based, since its calculated by
		/// the Ultra helper class VisibleDayHelper
		/// </summary>
		int row;

		/// <summary>
		/// height of all day event row
		/// </summary>
		int height;


		//
		// constructor
		//
		internal AllDayEvent(object allDayEvent, int originatingDay)
		{
            this.allDayEvent = allDayEvent;
			this.startDay=originatingDay;
			this.endDay=originatingDay;
			this.row=-1;
		}

		/// <summary>
		/// Gets and sets the start day of this event
		/// </summary>
		internal int  StartDay
		{
			get
			{
				return this.startDay;
			}
			set
			{
				this.startDay = value;
			}
		}

		/// <summary>
		/// Gets and sets the end day of this event
		/// </summary>
		internal int EndDay
		{
			get
			{
				return this.endDay;
			}
			set
			{
				this.endDay = value;
			}
		}


		/// <summary>
		/// Gets and sets the row thats assigned to this event
		/// </summary>
		internal int Row
		{
			get
			{
				return this.row;
			}
			set
			{
				this.row = value;
			}
		}

		/// <summary>
		/// Gets and sets the height of this event
		/// </summary>
		internal int Height
		{
			get
			{
				return this.height;
			}
			set
			{
				this.height = value;
			}
		}

		/// <summary>
		/// Gets the total number of days this event spans
		/// </summary>
		internal int TotalDays 
		{
			get
			{
				return this.endDay - this.startDay + 1;
			}
		}


        internal object EventReference
		{
			get
			{
				return allDayEvent;
			}
			set
			{
                allDayEvent = value;
			}

		}


		/// <summary>
		/// Gets the startTime of the all day event.
		/// </summary>
		internal DateTime StartTime
		{
			get
			{
				// Only Appointment and Holiday are supported; any other reference type throws.
				if (allDayEvent is Appointment)
				{
					// All-day appointments are widened to midnight of their start day, while timed
					// ones keep their exact start.
					if (((Appointment)allDayEvent).AllDayEvent)
					{
						return UltraCalendarInfo.ForceEarliestTimeOfDay(((Appointment)allDayEvent).StartDateTime);
					}
					else
					{
						return ((Appointment)allDayEvent).StartDateTime;
					}
				}
				else if (allDayEvent is Holiday)
				{
					return UltraCalendarInfo.ForceEarliestTimeOfDay(((Holiday)allDayEvent).StartDate);
				}
				else
				{
					throw new System.InvalidOperationException(SR.GetString("LE_InvalidOperationException_82"));
				
				}
			  
			}
		}


		/// <summary>
		/// Gets the endTime of the all day event.
		/// </summary>
		internal DateTime EndTime
		{
			get
			{
				if (allDayEvent is Appointment)
				{
					if (((Appointment)allDayEvent).AllDayEvent)
					{
						// All-day appointments extend to the last moment of their end day.
						return UltraCalendarInfo.ForceLatestTimeOfDay(((Appointment)allDayEvent).EndDateTime);
					}
					else
					{
						return ((Appointment)allDayEvent).EndDateTime;
					}
				}
				else if (allDayEvent is Holiday)
				{
					return UltraCalendarInfo.ForceLatestTimeOfDay(((Holiday)allDayEvent).EndDate);
				}
				else
				{
					throw new System.InvalidOperationException(SR.GetString("LE_InvalidOperationException_82"));
				
				}
			  
			}
		}

	}
	#endregion AllDayEvents

	#region VisibleDayHelper
	/// <summary>
	/// This class is a helper class for flushing out
	/// all day events calendar. Each VisibleDay in the DayView
	/// will have a corresponding VisibleDayHelper assigned to
	/// it. The VisibleDayHelper contains a simple array
	/// of bools, which indicates which rows the VisibleDay
	/// using in the horizontal element.
	/// </summary>
	internal class VisibleDayHelper
	{
		/// <summary>
		/// Indexed by all-day row; true means some event occupies that row on this day. Every
		/// element starts false as the array is created.
		/// </summary>
		internal bool[] RowsUsed = new bool[UltraDayView.MAX_ALL_DAY_EVENT_ROWS];

		internal VisibleDayHelper()
		{
			// initializes all rows to be unassinged
			
		}


	}
	#endregion VisibleDayHelper	
}
