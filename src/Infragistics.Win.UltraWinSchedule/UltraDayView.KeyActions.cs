using System;
using System.Drawing.Design;
using System.Windows.Forms;
using System.Runtime.Serialization;

using Infragistics.Shared;
using Infragistics.Win.UltraWinSchedule.DayView;
using Infragistics.Win.UltraWinSchedule.Serialization;

namespace Infragistics.Win.UltraWinSchedule
{
	#region class UltraDayView

	public partial class UltraDayView : Infragistics.Win.UltraWinSchedule.UltraScheduleControlBase,
		Infragistics.Shared.IUltraLicensedComponent,
		ISelectionManager,
		ISilentTextBoxOwner,
		IEmbeddableEditorOwner
	{
		#region Methods
		
			#region Internal and Private Methods

				#region DragAppointmentsIntoAllDayEventArea
		/// <summary>
		/// Moves every unlocked selected appointment onto the day under the mouse inside the
		/// all-day area, wrapped in the BeforeAppointmentsMoved and AfterAppointmentsMoved events.
		/// It does nothing while the mouse stays over the day handled last.
		/// </summary>
		private void DragAppointmentsIntoAllDayEventArea( MouseMessageInfo msginfo )
		{
			System.Drawing.Point dropPt		= new System.Drawing.Point(msginfo.X, msginfo.Y);
			// The nearest day is taken rather than a hit test, so a point between or beyond day
			// elements still resolves to a day.
			DayUIElement currDayElem		= this.DayNearestPoint(dropPt);
			
			// Reset the flag for determining the user just received a TimeSlot initial drag into
			// the DayArea, so that the next time the user drags out of bounds and returns into
			// the AllDayEventUIElementArea we don't use the flag again to determine where to
			// place the drag TimeSlot.
			appointmentDragData.ReceivedInitialTimeSlotDrag = false;

			// IF this is the latest day dragged in the AllDayEventArea, then simply return.
			// There is nothing to do because the last UI set up was for the day being dropped
			// on right now.
			if(appointmentDragData.LastAllDayEventAreaDragDate.Date == currDayElem.Date)
			{
				// Returning before the Before event means repeated mouse moves over one day fire
				// no events and recompute nothing.
				return;
			}

			// Fire the BeforeAppointmentsMoved public event to the user so that he can
			// technically cancel the duplicate/move operation.
			CancelableAppointmentsEventArgs e = new CancelableAppointmentsEventArgs(this.CalendarInfo.SelectedAppointments.SelectedAppointmentsArray);
			// A handler may cancel, or may leave the control outside the dragging state; both
			// cases are checked right after, before any appointment is touched.
			this.FireEvent(DayViewEventIds.BeforeAppointmentsMoved, e);

			// If the user cancelled the operation OR the state of the dayview changed in the
			// event handler, "return" from this method because there is nothing to process.
			if( e.Cancel || !this.IsStateActive(UltraDayViewState.DraggingAppointments))
				return;

			{
				// Loop through selected appointments and move them to the day the mouse
				// is currently hovering over
				object[] apptArray	= this.CalendarInfo.SelectedAppointments.All;
				System.DateTime newDate	= currDayElem.Date;
				// True when the hovered day spans exactly the drag origin, from its start to the
				// latest time of the same day; every appointment then goes back to its recorded
				// original dates and all-day flag.
				bool atPrevLocation	 = (newDate == this.appointmentDragData.OriginStartDateTime && 
					UltraCalendarInfo.ForceLatestTimeOfDay(newDate) == this.appointmentDragData.OriginEndDateTime ) ? true : false;
				
				// Locked appointments are skipped and left where they are.
				Appointment appt = null;

				foreach (object o in apptArray)
				{
					// The cast assumes every selected item is an Appointment; any other item would
					// give null and throw on the Locked check.
					appt = o as Appointment;

					if(appt.Locked!= true)
					{
						AppointmentInfo apptInfo = appointmentDragData.GetAppointmentInfo(appt);
						// If the appointment is back to its old start and end date, restore the old "IsAllDayEvent" state as well
						// because there is a special case in the Appointment where it is always true when IsAllDayEvent is true.
						// (If only RestorePreviousLocation() is used, AllDayEvent will not be restored since apptDragData has no
						// knowledge of the current IsAllDayEvent state we restore to.  Therefore...) we need to manually
						//  restore IsAllDayEvent state.
						if(atPrevLocation == true)
						{
							appt.StartDateTime = apptInfo.OriginalStartDateTime;
							appt.EndDateTime = apptInfo.OriginalEndDateTime;
							appt.AllDayEvent = apptInfo.OriginalAllDayEvent;
							// DatesAdjusted is set on every branch that moves an appointment,
							// marking its dates as changed by this drag.
							apptInfo.DatesAdjusted = true;
						}
						else
						{
							// RULE:
							//
							// (1)  If the appointment being dropped displays in the AllDayEvent
							//			Area, then don't do anything made sense.  The AllDayEvent
							//			should move only to the days necessary for displaying an
							//			AllDayEvent.
							//
							// (2)	If the Appointment does not display in the AllDayEvent Area
							//			then jump to the end of the day that is being moused over.
							//			for example, if the appointment were Dragged from 10:30 am
							//			to 11:30 am on Tuesday July 15, 2003, and you dragged into
							//			a day with DateTime value 07/20/2003 10:59 PM, the resulting
							//			date would be Tuesday Jul 15, 2003 10:59 pm.
							//
							// The mouse may move over many days, so here is the best way
							// to check if the Appointment already displays in the All Day Event
							// area at this particular drop time;
							//
							bool isTargetDisplayingInADEArea = this.DisplayAppointmentInAllDayEventArea(appt);
			
							// RULE 1
							//
							if(isTargetDisplayingInADEArea)
							{
								// Days between this appointment's original start and the drag
								// origin, so each appointment keeps its offset from the primary
								// one. Example: origin on the 17th and this appointment starting
								// on the 15th gives 2 days, so a drop on the 20th starts it on the
								// 18th.
								TimeSpan totalDaysDiffCurrentDays		= appointmentDragData.OriginStartDateTime.Date.Subtract(apptInfo.OriginalStartDateTime.Date);	// [days]
								
								// These two equations calculate the difference from the first day of the OriginalSTartDateTime.Date
								// of the appointment in the AllDayEvent Area all the way to the day being moused over.
								System.DateTime initDate								= newDate.Subtract(totalDaysDiffCurrentDays);
								
								// Only the date part of the current start is used, so the shift is
								// in whole days and OffsetStartTime keeps the time of day.
								TimeSpan timeSpanDayDiffFromOriginalStartDate	= initDate.Subtract(appt.StartDateTime.Date);
							
								appt.OffsetStartTime(timeSpanDayDiffFromOriginalStartDate);
							}
							// RULE 2
							//
							else
							{
								System.DateTime daysInitDate;
				
								if(apptInfo.OriginalDisplayInAllDayEventArea)
								{
									// Simply restore the Appointment to its original AllDayEvent flag.
									// Don't use SetLocationForAppointment since the Appointment
									// is not going back to its original time, simply its original AllDayEvent state.
									appt.AllDayEvent = apptInfo.OriginalAllDayEvent;

									// This equation actually sets back to the init day.  const_TimeBeginningOfDay will be
									// replaced by the exact time passed in.
									daysInitDate = newDate.Subtract(apptInfo.OriginalOffsetFromPrimaryAppointment);
									// Restores the original time of day on the target date, since
									// the subtraction above works from the date of the hovered
									// day.
									daysInitDate = daysInitDate.Add(apptInfo.OriginalStartDateTime.TimeOfDay);
								}
								else		// "Regular" appointment
								{
									// set the appointment to an AllDayEvent
									appt.AllDayEvent = true;

									// Simply calculate the difference from the first day of the timeblock to the
									// init day.
									TimeSpan totalDaysDiffCurrentDays	= appointmentDragData.OriginStartDateTime.Date.Subtract(apptInfo.OriginalStartDateTime.Date);	// [days]

									// This equation actually sets back to the init day.  const_TimeBeginningOfDay will be
									// replaced by the exact time passed in.
									daysInitDate = newDate.Subtract(totalDaysDiffCurrentDays);
								}
								// We review this class in VSWhidbey 197278.  When copying and/or dragging appts,
								// all we need to do is make sure the startDateTime is set to exactly where
								// the mouse is over and ADD their original duration TimeSpan.
								//	See SetLocationForAppointment method description for more information.
								appt.StartDateTime	 = daysInitDate;
								// The duration comes from the recorded original dates rather than
								// the current ones, so repeated moves across days never change it.
								TimeSpan durTimeSpan = apptInfo.OriginalEndDateTime - apptInfo.OriginalStartDateTime;
								appt.EndDateTime	 = appt.StartDateTime.Add(durTimeSpan);
								apptInfo.DatesAdjusted = true;
							}
						}
					}
				}

				// Explicitly dirty the child elements and invalidate the control element so
				// that the moved appointments are redrawn.
				this.ControlUIElement.DirtyChildElements(false);
				// The Before and After events receive the same selection array; the After event
				// fires only after the elements were dirtied.
				this.ControlUIElement.Invalidate(true);

				// Fire the AfterAppointmentsMoved event
				AfterAppointmentsMovedEventArgs e1 = new AfterAppointmentsMovedEventArgs(this.CalendarInfo.SelectedAppointments.SelectedAppointmentsArray);
				this.FireEvent(DayViewEventIds.AfterAppointmentsMoved, e1);

				// The After handler may have ended the drag, so drag state is updated only while
				// dragging is still active.
				if(IsStateActive(UltraDayViewState.DraggingAppointments))
				{
					// Set the "last" day AllDayEventArea so that we don't execute/recalc this
					// code each iteration a mouse enumeration occurs over the same VisibleDay.
					appointmentDragData.LastAllDayEventAreaDragDate = currDayElem.Date;

					// Get the most recent TimeSlotUIElement object from the dragging appointments collection.
					// Get its ancestor DayUIElement
					//
					DayUIElement lastElemDayDiffDayArea			= appointmentDragData.LastTimeSlot.GetAncestor( typeof(DayUIElement) ) as DayUIElement;
					
					// IF the last mouseOver point did not allow the div class to re-calc for this
					// time, then we need to re-calc for the newly moused over area
					if( lastElemDayDiffDayArea.Date != currDayElem.Date )
					{
						// Get the TimeSlotUIElement object from the current div to copy
						// the most recent selected TimeSlotUIElement into the same time in the
						// DayUIElement area being drag over (diff than the one above)
						Infragistics.Win.UltraWinSchedule.DayView.TimeSlotUIElement timeSlotElem = null;

						// Looks in the hovered day for the slot with the same index as the last
						// highlighted one, so the drag highlight follows the mouse into the new
						// day at the same time of day; if none matches, LastTimeSlot keeps its old
						// element.
						for (int idx = 0; idx < currDayElem.ChildElements.Count; ++idx)
						{
							timeSlotElem = currDayElem.ChildElements[idx] as TimeSlotUIElement;

							if(null != timeSlotElem && timeSlotElem.TimeSlotIndex == appointmentDragData.LastTimeSlot.TimeSlotIndex)
							{
								// Set the object reference of the duplicated Timeslot object to
								// be the currently hightlighted real timeslot area.
								appointmentDragData.LastTimeSlot = timeSlotElem;
								// Slot indexes within one day are matched one to one, so the first
								// match is the only one needed.
								break;
							}
						}
					}
				}
			}
		}
				#endregion DragAppointmentsIntoAllDayEventArea

				#region EnsureDayExtraWidthUpdated

		private void EnsureDayExtraWidthUpdated()
		{
			// The per-day extra pixels are recomputed only when the visible day count or the inner
			// control width has changed since the last call; both are cached at the end.
			if (dayExtraWidthBasedOnCount == this.VisibleDays.Count && dayExtraWidthBasedOnControlWidth == this.ControlUIElement.RectInsideBorders.Width)
				return;

			// Every slot up to the maximum is cleared first so that a smaller day count leaves no
			// stale extra pixel from an earlier layout.
			for (int i = 0; i < VisibleDaysCollection.MAX_VISIBLE_DAYS; i++)
				this.dayExtraWidth[i] = 0;

			// Spreads the pixels left over after an even split one each over the leftmost days.
			// Example: a day area 703 wide over 7 days gives 100 each with remainder 3, so days 0,
			// 1 and 2 get one extra pixel and the widths sum to 703.
			int remainder = 0;
			// A zero day count would make the modulo throw, so the remainder stays 0 and no day
			// gets extra width.
			if (this.VisibleDays.Count > 0)
				remainder = this.DayAreaWidth % this.VisibleDays.Count;
			
			if (remainder > 0)
			{
				for (int k = 0; k < remainder; k++)
					dayExtraWidth[k] = 1;
			}

			this.dayExtraWidthBasedOnCount = visibleDays.Count;
			this.dayExtraWidthBasedOnControlWidth = this.ControlUIElement.RectInsideBorders.Width;
		}

				#endregion EnsureDayExtraWidthUpdated

				#region EnsurePrimaryAppointmentIsFirst

		/// <summary>
		/// Sets the primary selected Appointment at the first element in the selected Appointments collection.
		/// Also moves the other Appointment found in the array to the end of the array because it is now secondary
		/// in case at this point "if (!selectedAppts[0].Equals(primaryAppointment))" is "true".  swaps elements.
		/// </summary>
		private void EnsurePrimaryAppointmentIsFirst( ref object[] selectedAppts, Appointment primaryAppointment )
		{
			// Check to see if the equation is true in the current state.  If it is simply return from this function.
			if(((Appointment)selectedAppts[0]).Equals(primaryAppointment))
				return;
			
			// The loop does not stop at the first match, so if the primary appointment occurs more
			// than once, each match swaps with the element that was first at the start.
			Appointment currAppt = selectedAppts[0] as Appointment;
			
			for(int i=1; i<selectedAppts.Length; i++)
			{
				if(((Appointment)selectedAppts[i]).Equals(primaryAppointment))
				{
					selectedAppts[i] = currAppt;
					selectedAppts[0] = primaryAppointment;
				}
			}
			return;
		}
				#endregion EnsurePrimaryAppointmentIsFirst

				#region PerformActionNextTimeSlot
		/// <summary>
		/// Moves the selection, or extends it with shift, one slot down. Returns false only when no
		/// appointment is selected and the selection is already on the last slot, which cancels the
		/// key press.
		/// </summary>
		private bool PerformActionNextTimeSlot( bool shift, bool control )
		{
			VerifyAllDaysInSelectedTimeSlotRangeVisible();

			// Switch the selection to the NEXT timeslot
			int selIndex = this.SelectedTimeSlotRange.EndDateTimeSlotIndexAsSelectedByUser;
			
			// Flag us as selecting timeslots, so that when GetTimeSlotUIElement is called
			// to get the timeslot object, it will not fire a BeforeTimeSlotSelectionChanged
			// event, since selection is already considered as being in progress.
			this.selectingTimeSlots = true;

			// Make the timeslot adjacent to the currently selected one visible.
			if(this.CalendarInfo.SelectedAppointments.Count == 0)
			{
				// The last valid index is TotalTimeSlots - 1; at that index only the current slot
				// is scrolled into view.
				if(selIndex < this.TotalTimeSlots - 1)
				{
					EnsureTimeSlotVisible(selIndex + 1, false);
				}
				else
				{
					this.EnsureTimeSlotVisible(selIndex, false);
					// The in-progress flag must be cleared on every exit, or later
					// GetTimeSlotUIElement calls would stop firing BeforeTimeSlotSelectionChanged.
					this.selectingTimeSlots = false;
					
					// Cancel KeyDown event since action could not be perform
					//
					return false;		// Event will be canceled...
				}
			}

			// Reset timeSlotPivot pointer to null if the user is NOT drag-selecting multiple TimeSlots
			if(!shift)
				this.timeSlotPivot = null;

			// Get the timeslot element below the one currently selected.
			Infragistics.Win.UltraWinSchedule.DayView.TimeSlotUIElement currTimeSlotElem = 
				this.TimeSlotFromDateAndIndex(this.SelectedTimeSlotRange.EndDateTimeAsSelectedByUser.Date, selIndex + 1);

			// SmoothScrolling: If we are at the last visible TimeSlot and there are Appointments
			// to scroll down to, go to the next TimeSlotIndex and select that Element.  This
			// is where Scroll the calendar if necessary...
			//
			// If the element is Null and there are appointments, then tell the calendar to scroll to
			// the end of the selected appointment....
			//
			if(null == currTimeSlotElem && this.CalendarInfo.SelectedAppointments.Count > 0)
			{
				// Get the element with the appointment...
				//
				Appointment currAppt = this.appointmentPivot;
				// The interval enum is treated as its number of minutes for the division below.
				int timeslotInterval = (int)this.TimeSlotInterval;

				// The end date of the pivot appointment combined with the end time of the first
				// visible slot, so the difference below counts the minutes from that slot to the
				// appointment end on the same day.
				DateTime firstTimeSlotEndDate = new DateTime(currAppt.EndDateTime.Year, currAppt.EndDateTime.Month, currAppt.EndDateTime.Day, this.FirstVisibleTimeSlot.EndTime.Hour, this.FirstVisibleTimeSlot.EndTime.Minute, 0);
				TimeSpan lastTimeSlotDiff = currAppt.EndDateTime.Subtract(firstTimeSlotEndDate);
				// Example: first visible slot index 16 ending at 8:30, a 30-minute interval and an
				// appointment ending at 10:00 give 90 minutes, 3 slots, so the new index is 16 + 3
				// + 1 = 20.
				int totalMinutes = (int)lastTimeSlotDiff.TotalMinutes;

				// Calculate the new timeslot index, one timeslot past the last once visible...
				//
				int newTimeSlotIndex = this.FirstVisibleTimeSlotIndex + (totalMinutes / timeslotInterval) + 1;
				
				// Adjustment is needed if the start time and end time are the same and
				// this appointment is not the only (Element) visible in the calendar....
				//
				if(	currAppt.StartDateTime == currAppt.EndDateTime && newTimeSlotIndex - this.FirstVisibleTimeSlotIndex > 1 )
					newTimeSlotIndex++;

				// Get the new TimeSlot element now...
				//
				currTimeSlotElem = this.TimeSlotFromDateAndIndex(currAppt.EndDateTime, newTimeSlotIndex);
				
				this.EnsureTimeSlotVisible(newTimeSlotIndex, false);
			}
			SelectableTimeSlot selItem = null;
			// If no slot element exists for the new index, nothing is selected and the key still
			// counts as handled.
			if (currTimeSlotElem != null)
				selItem = (SelectableTimeSlot)currTimeSlotElem.SelectableItem;
			if (selItem != null)
			{
				// Keyboard selection goes through the contiguous strategy, which uses shift and
				// control to extend or replace the selection.
				ISelectionStrategy ssc = new SelectionStrategyContiguous(this);
				ssc.ProcessKeyBoardItem(selItem, shift, control);
			}
			this.selectingTimeSlots = false;
			
			return true;
		}
				#endregion PerformActionNextTimeSlot

				#region PerformActionPreviousTimeSlot
		/// <summary>
		/// Mirrors the next-slot handler one slot upward; returns false only when no appointment is
		/// selected and the selection is on slot 0.
		/// </summary>
		private bool PerformActionPreviousTimeSlot( bool shift, bool control )
		{
			VerifyAllDaysInSelectedTimeSlotRangeVisible();
			
			// Select the PREVIOUS timeslot
			int selIndex = this.SelectedTimeSlotRange.EndDateTimeSlotIndexAsSelectedByUser;
			
			// Flag us as selecting timeslots, so that when GetTimeSlotUIElement is called
			// to get the timeslot object, it will not fire a BeforeTimeSlotSelectionChanged
			// event, since selection is already occurring.
			this.selectingTimeSlots = true;

			// Make the timeslot adjacent to the currently selected one visible.
			if(this.CalendarInfo.SelectedAppointments.Count == 0)
			{
				// Slot 0 is the first one, so there is nothing above it.
				if( selIndex > 0 )
				{
					EnsureTimeSlotVisible(selIndex - 1, false);
				}
				else
				{
					this.EnsureTimeSlotVisible(selIndex, false);
					// The in-progress flag is cleared on every exit so selection events fire again
					// afterwards.
					this.selectingTimeSlots = false;
					
					// Cancel KeyDown event since action could not be perform
					//
					return false;		// Event will be canceled...
				}
			}

			// Reset timeSlotPivot pointer to null if the user is NOT drag-selecting multiple TimeSlots
			if(!shift)
				this.timeSlotPivot = null;

			// Get the timeslot element above the one currently selected.
			Infragistics.Win.UltraWinSchedule.DayView.TimeSlotUIElement currTimeSlotElem = 
				this.TimeSlotFromDateAndIndex(this.SelectedTimeSlotRange.EndDateTimeAsSelectedByUser.Date, selIndex - 1);

			// SmoothScrolling: If we are at the last visible TimeSlot and there are Appointments
			// to scroll up to, go to the previous TimeSlotIndex and select that Element. This
			// is also where we scroll the calendar according to user selection....
			//
			// If the element is Null and there are appointments, then tell the calendar to scroll to
			// the end of the selected appointment....
			//
			if(null == currTimeSlotElem && this.CalendarInfo.SelectedAppointments.Count > 0)
			{
				// Get the element with the appointment...
				//
				Appointment currAppt = this.appointmentPivot;
				// The interval enum is treated as its number of minutes.
				int timeslotInterval = (int)this.TimeSlotInterval;
				
				// Here we know we are selecting a TimeSlot above the top of the visible timeslots.
				// We need to autoscroll the calendar and then get the new TimeSlotIndex....
				DateTime firstTimeSlotEndDate = new DateTime(currAppt.StartDateTime.Year, currAppt.StartDateTime.Month, currAppt.StartDateTime.Day, this.FirstVisibleTimeSlot.EndTime.Hour, this.FirstVisibleTimeSlot.EndTime.Minute, 0);
				// Minutes from the end of the first visible slot to the start of the pivot
				// appointment on the same date; a start above that slot gives a negative count and
				// so a lower index.
				TimeSpan firstTimeSlotDiff = currAppt.StartDateTime.Subtract(firstTimeSlotEndDate);
				int totalMinutes = (int)firstTimeSlotDiff.TotalMinutes;
				
				// Calculate the new timeslot index...
				//
				// NOTE: We do not want to add one here, but only when we are going down....(+1)
				int newTimeSlotIndex = this.FirstVisibleTimeSlotIndex + (totalMinutes / timeslotInterval);
				// The element is looked up on the appointment's end date while the index came from
				// its start; for an appointment ending on a later day this chooses a slot on that
				// later day.
				currTimeSlotElem = this.TimeSlotFromDateAndIndex(currAppt.EndDateTime, newTimeSlotIndex);
				
				// Scrolls after the lookup, so the element may be null if the slot was off screen;
				// no selection change happens then.
				this.EnsureTimeSlotVisible(newTimeSlotIndex, false);
			}

				SelectableTimeSlot selItem = null;
				if (currTimeSlotElem != null)
					selItem = (SelectableTimeSlot)currTimeSlotElem.SelectableItem;
				if (selItem != null)
				{
					ISelectionStrategy ssc = new SelectionStrategyContiguous(this);
					ssc.ProcessKeyBoardItem(selItem, shift, control);
				}
			this.selectingTimeSlots = false;
			
			return true;
		}
				#endregion PerformActionPreviousTimeSlot

				#region PerformActionSameTimeSlotNextDay
		/// <summary>
		/// Moves the selected slot range one day forward. With shift the selection end moves to the
		/// same slot on the next day; without shift the whole range moves a day. Returns false when
		/// BeforeTimeSlotSelectionChanged is cancelled.
		/// </summary>
		private bool PerformActionSameTimeSlotNextDay( bool shift, bool control )
		{
			VerifyAllDaysInSelectedTimeSlotRangeVisible();

			// Hitting the shift key and the arrow key to expand the user's selection
			//
			if(shift)
			{
				// Expanding the selected timeslot range using the same logic
				// as above, but extending the end time rather then the
				// start time depending on the selected range.
				if (this.SelectedTimeSlotRange.StartDateTime.Date == this.VisibleDays.FirstVisibleDay.Date &&
					this.SelectedTimeSlotRange.EndDateTime.Date   == this.VisibleDays.LastVisibleDay.Date)
				{
					// When the selection already spans every visible day, it collapses to a single
					// slot at the start time before moving a day forward, since it cannot grow
					// past the view.
					SelectedTimeSlotRange newSelectedTimeSlotRange = new SelectedTimeSlotRange(this, this.SelectedTimeSlotRange.StartDateTime, this.SelectedTimeSlotRange.StartDateTime.AddMinutes((int)this.TimeSlotInterval-1));
					
					// The range is offset before the event so handlers see the final proposed
					// range.
					newSelectedTimeSlotRange.OffsetStartAndEndDates( 1.0 );
					BeforeTimeSlotSelectionChangedEventArgs e = new BeforeTimeSlotSelectionChangedEventArgs( this.selectedTimeSlotRange, newSelectedTimeSlotRange );
					this.FireEvent(DayViewEventIds.BeforeTimeSlotSelectionChanged, e );

					if (!e.Cancel)
					{
						this.selectedTimeSlotRange = newSelectedTimeSlotRange;
						
						// The scroll runs only after the event was not cancelled, so a cancelled
						// key press leaves the view unchanged.
						ScrollVisibleDays( true, false, false );		// "Left" snap without shift
						
						// Make the pivot TimeSlot offset the same as the SelectedRange, whose
						// DateTimes were both changed, or offsetted.  Don't use the Ultra_SelectedTimeSlotRange
						// object because the pivot is simply used for a point to switch
						// to between selections in a call to ReactToMouseAreaExpantion.  
						if(timeSlotPivot != null)
							timeSlotPivot.OffsetTimeSlot( 1.0 );

						FireEvent(DayViewEventIds.AfterTimeSlotSelectionChanged, new System.EventArgs());

						this.ControlUIElement.DirtyChildElements();

						return true;
					}
					else
						return false;
				}

				// GO DOWN  -
				if( this.SelectedTimeSlotRange.EndDateTimeAsSelectedByUser.Date == this.VisibleDays.LastVisibleDay.Date)
				{
					// Scroll the calendar if necessary BEFORE getting the next day....
					ScrollVisibleDays( true, false, false );

					// Verify the child elements of the day area so that the new day
					// area is displayed.
					this.ControlUIElement.GetDescendant( typeof( DayAreaUIElement ) ).DirtyChildElements(false);
					// Rebuilding the day area now makes sure the next day's slot elements exist
					// before they are looked up below.
					this.ControlUIElement.GetDescendant( typeof( DayAreaUIElement ) ).VerifyChildElements( true );						
				}

				// Switch the area covered by the batch selection to the NEXT DAY (VSWhidbey 197258, old SR 387956)
				//
				DateTime select = this.SelectedTimeSlotRange.EndDateTimeAsSelectedByUser;
				// The user's own end date is used rather than the normalized range end, so
				// extending keeps its anchor when the range was made backwards.
				select = select.AddDays(1);
				
				Infragistics.Win.UltraWinSchedule.DayView.TimeSlotUIElement timeSlotElem = 
					this.TimeSlotFromDateAndIndex( select.Date, this.SelectedTimeSlotRange.EndDateTimeSlotIndexAsSelectedByUser );

				// If the next day's slot has no element, the selection stays unchanged but the key
				// is still handled.
				if( null != timeSlotElem )
				{
					SelectableTimeSlot temp = (SelectableTimeSlot)timeSlotElem.SelectableItem;
					if( temp != null )
					{
						ISelectionStrategy ssc = new SelectionStrategyContiguous(this);
						ssc.ProcessKeyBoardItem(temp, shift, control);
					}
				}
			}
			// If the SHIFT key is not down, then switch the selection to the same timeslot, but
			// in the next day, while preserving the time range of the selected timeslot
			else
			{
				// The clone keeps the current range and only its copy is offset, so a cancelled
				// event leaves the selection untouched.
				SelectedTimeSlotRange newSelectedTimeSlotRange = selectedTimeSlotRange.Clone();
				
				newSelectedTimeSlotRange.OffsetStartAndEndDates( 1.0 );
				BeforeTimeSlotSelectionChangedEventArgs e = new BeforeTimeSlotSelectionChangedEventArgs( selectedTimeSlotRange, newSelectedTimeSlotRange );
				FireEvent(DayViewEventIds.BeforeTimeSlotSelectionChanged, e );
			
				if (!e.Cancel)
				{
					// Scroll the calendar if necessary BEFORE getting the next day....
					if( this.SelectedTimeSlotRange.EndDateTime.Date == this.VisibleDays.LastVisibleDay.Date)
						this.ScrollVisibleDays( true, false, false );		// "Left" snap without shift
					
					// The comparison above uses the old range, so the view scrolls only when the
					// selection was on the last visible day.
					this.selectedTimeSlotRange = newSelectedTimeSlotRange;
					
					// Make the pivot TimeSlot offset the same as the SelectedRange, whose
					// DateTimes were both changed, or offsetted.  Don't use the Ultra_SelectedTimeSlotRange
					// object because the pivot is simply used for a point to switch
					// to between selections in a call to ReactToMouseAreaExpantion.  
					if(timeSlotPivot != null)
						timeSlotPivot.OffsetTimeSlot( 1.0 );

					FireEvent(DayViewEventIds.AfterTimeSlotSelectionChanged, new System.EventArgs());
				}
				else
					return false;
			}

			this.ControlUIElement.DirtyChildElements();

			return true;
		}
				#endregion PerformActionSameTimeSlotNextDay

				#region PerformActionSameTimeSlotPreviousDay
		/// <summary>
		/// Mirrors the next-day handler one day back; returns false when
		/// BeforeTimeSlotSelectionChanged is cancelled.
		/// </summary>
		private bool PerformActionSameTimeSlotPreviousDay( bool shift, bool control )
		{
			VerifyAllDaysInSelectedTimeSlotRangeVisible();

			// Hitting the SHIFT key to expand the user's selection
			//
			if(shift)
			{
				// Expanding the selected timeslot range using the same logic
				// as WinCalendarMultiDayView.....
				if (this.SelectedTimeSlotRange.StartDateTimeAsSelectedByUser.Date == this.VisibleDays.LastVisibleDay.Date &&
					this.SelectedTimeSlotRange.EndDateTimeAsSelectedByUser.Date   == this.VisibleDays.FirstVisibleDay.Date)
				{
					// The condition holds when the user selected from the last visible day back to
					// the first; the selection then collapses to a single slot at the user's end
					// point before moving a day back.
					SelectedTimeSlotRange newSelectedTimeSlotRange = new SelectedTimeSlotRange(this, this.SelectedTimeSlotRange.EndDateTimeAsSelectedByUser, this.SelectedTimeSlotRange.EndDateTimeAsSelectedByUser.AddMinutes((int)this.TimeSlotInterval-1));
					
					// Since we are changing the start date backwards by one day, change the starttime and
					// maintain the timespan so that the entire timeslot range is offset.
					// "1" means "1" day forward and "-1" means difference "1" day back, resulting usually in a
					// '24:00'-'24:00' timespan.
					newSelectedTimeSlotRange.OffsetStartAndEndDates( -1.0 );
					
					BeforeTimeSlotSelectionChangedEventArgs e = new BeforeTimeSlotSelectionChangedEventArgs( this.selectedTimeSlotRange, newSelectedTimeSlotRange );
					FireEvent(DayViewEventIds.BeforeTimeSlotSelectionChanged, e );
					if (!e.Cancel)
					{
						// Scroll the calendar if necessary BEFORE getting the next day....
						ScrollVisibleDays( false, false, false );

						// The range is replaced only after the scroll, so the pivot lookup below
						// runs against the new set of days.
						this.selectedTimeSlotRange = newSelectedTimeSlotRange;
						
						// Verify the child elements of the day area so that the new day
						// area is displayed.
						this.ControlUIElement.GetDescendant( typeof( DayAreaUIElement ) ).DirtyChildElements(false);
						// Day elements must be rebuilt before the pivot slot lookup, or it could
						// find no element for the newly shown day.
						this.ControlUIElement.GetDescendant( typeof( DayAreaUIElement ) ).VerifyChildElements( true );						
							
						// Update the internal timeSlotPivot DayUIElement pointer to the most
						// recent timeslot....
						Infragistics.Win.UltraWinSchedule.DayView.TimeSlotUIElement timeSlotPivotElem = 
							this.TimeSlotFromDateAndIndex(this.SelectedTimeSlotRange.StartDateTimeAsSelectedByUser.Date, this.SelectedTimeSlotRange.StartDateTimeSlotIndexAsSelectedByUser);

						// A missing element leaves the old pivot in place.
						if( null != timeSlotPivotElem )
							this.timeSlotPivot = (SelectableTimeSlot)timeSlotPivotElem.SelectableItem;

						this.FireEvent(DayViewEventIds.AfterTimeSlotSelectionChanged, new System.EventArgs());

						this.ControlUIElement.DirtyChildElements(false);
						// The full invalidate is needed since scrolling changed which days are
						// drawn.
						this.ControlUIElement.Invalidate(true);

						return true;
					}
					else
						return false;
				}

				// GO UP 
				//
				// Scroll the calendar when the selection reaches the first visible day.
				//
				if( this.SelectedTimeSlotRange.EndDateTimeAsSelectedByUser.Date == this.VisibleDays.FirstVisibleDay.Date)
				{
					// Scroll the calendar if necessary.....
					ScrollVisibleDays(false , false , false );		// "Left" snap without shift
						

					// Verify the child elements of the day area so that the new day
					// area is displayed.
					this.ControlUIElement.GetDescendant( typeof( DayAreaUIElement ) ).DirtyChildElements(false);
					// Rebuilding the day area makes the previous day's slot elements available for
					// the lookup below.
					this.ControlUIElement.GetDescendant( typeof( DayAreaUIElement ) ).VerifyChildElements( true );						
				}

				// Switch the area covered by the batch selection to the PREVIOUS DAY
				//
				DateTime select = this.SelectedTimeSlotRange.EndDateTimeAsSelectedByUser;
				// Works from the user's end point, as in the next-day handler.
				select = select.AddDays(-1);

				Infragistics.Win.UltraWinSchedule.DayView.TimeSlotUIElement timeSlotElem = 
					this.TimeSlotFromDateAndIndex( select.Date, this.SelectedTimeSlotRange.EndDateTimeSlotIndexAsSelectedByUser );

				if( null != timeSlotElem )
				{
					SelectableTimeSlot temp = (SelectableTimeSlot)timeSlotElem.SelectableItem;
					if( temp != null )
					{
						ISelectionStrategy ssc = new SelectionStrategyContiguous(this);
						ssc.ProcessKeyBoardItem(temp, shift, control);
					}
				}
			}
			// If the SHIFT key is not down, then switch the selection to the same timeslot, but
			// in the previous day, while preserving the time range of the selected timeslot
			else
			{
				// Create a new SelectedTimeSlotRange to push the times in the same
				// relative time an day above
				SelectedTimeSlotRange newSelectedTimeSlotRange = selectedTimeSlotRange.Clone();
				
				// Since we are changing the start date backwards by one day, change the starttime and
				// maintain the timespan so that the entire timeslot range is offset.
				// "1" means "1" day forward and "-1" means difference "1" day back, resulting usually in a
				// '24:00'-'24:00' timespan.
				newSelectedTimeSlotRange.OffsetStartAndEndDates( -1.0 );

				BeforeTimeSlotSelectionChangedEventArgs e = new BeforeTimeSlotSelectionChangedEventArgs( selectedTimeSlotRange, newSelectedTimeSlotRange );
				FireEvent(DayViewEventIds.BeforeTimeSlotSelectionChanged, e );
				// The old range start is compared before the replacement below, so the view
				// scrolls only when the selection was on the first visible day.
				if (!e.Cancel)
				{
					// Scroll the calendar if necessary BEFORE getting the next day....
					if( this.SelectedTimeSlotRange.StartDateTime.Date == this.VisibleDays.FirstVisibleDay.Date)
						this.ScrollVisibleDays( false, false, false );		// "Left" snap without shift
					
					selectedTimeSlotRange = newSelectedTimeSlotRange;

					// Make the pivot TimeSlot offset the same as the SelectedRange, whose
					// DateTimes were both changed, or offsetted.  Don't use the Ultra_SelectedTimeSlotRange
					// object because the pivot is simply used for a point to switch
					// to between selections in a call to ReactToMouseAreaExpantion.  
					if(timeSlotPivot != null)
						timeSlotPivot.OffsetTimeSlot( -1.0 );

					FireEvent(DayViewEventIds.AfterTimeSlotSelectionChanged, new System.EventArgs());
				}
				else
					return false;
			}

			// Dirty the child elements and invalidate the control element.
			this.ControlUIElement.DirtyChildElements(false);
			this.ControlUIElement.Invalidate(true);

			return true;
		}
				#endregion PerformActionSameTimeSlotPreviousDay

				#region PerformActionWorkingHourTimeSlot
		/// <summary>
		/// Selects one slot at the work day start or end for the weekday of the current selection
		/// start, in the selection's date. No selection events fire and it always returns true.
		/// </summary>
		private bool PerformActionWorkingHourTimeSlot( bool firstWorkingHour, bool shift, bool control )
		{
			// Use the selectedTimeSlotRange.Ultra_StartDateTime and the WorkDayStartTime/WorkDayEndTime
			// to offset the selection from the next day.
			DateTime pivotDate	= this.SelectedTimeSlotRange.StartDateTime;
			// Work hours come from the calendar's per-weekday settings, so they can differ from
			// day to day.
			DayOfWeek dow = this.CalendarInfo.DaysOfWeek[pivotDate.DayOfWeek];
			DateTime newDT;
			
			if (firstWorkingHour)
			{
				newDT = new DateTime(pivotDate.Year, pivotDate.Month, pivotDate.Day, dow.WorkDayStartTime.Hour, dow.WorkDayStartTime.Minute, 0);
			}
			else
			{
				newDT = new DateTime(pivotDate.Year, pivotDate.Month, pivotDate.Day, dow.WorkDayEndTime.Hour, dow.WorkDayEndTime.Minute, 0);
			}
			
			// The range ends one minute before the next slot so it covers exactly one slot.
			// Example: a 30-minute interval at 9:00 gives 9:00 to 9:29.
			this.selectedTimeSlotRange	= new SelectedTimeSlotRange(this, newDT, newDT.AddMinutes( (int)this.TimeSlotInterval-1 ) );

			// Scroll to the new location of the current selected timeslot, if necessary...
			int tsIndex = this.SelectedTimeSlotRange.StartDateTimeSlotIndex;
			// When EnsureTimeSlotVisible returns false, the day area is repainted here so the new
			// selection shows without a scroll.
			if (!this.EnsureTimeSlotVisible(tsIndex, false))
			{
				this.ControlUIElement.GetDescendant( typeof( DayAreaUIElement ) ).DirtyChildElements(false);
				this.ControlUIElement.GetDescendant( typeof( DayAreaUIElement ) ).Invalidate(true);
			}
			return true;
		}
				#endregion PerformActionWorkingHourTimeSlot

				#region PerformActionPageUp
		private bool PerformActionPageUp( bool shift, bool control )
		{
			// One page is the number of fully visible slots, so paging keeps the view edge
			// adjacent.
			this.ScrollBy(-1 * this.TotalVisibleTimeSlots);

			return true;
		}
				#endregion PerformActionPageUp

				#region PerformActionPageDown
		private bool PerformActionPageDown( bool shift, bool control )
		{
			this.ScrollBy(TotalVisibleTimeSlots);

			return true;
		}
				#endregion PerformActionPageDown

				#region PerformActionNextVisibleDay
		/// <summary>
		/// Moves the day selection one visible day right, scrolling the view when the selection is
		/// at the right edge. Shift extends, and always returns true.
		/// </summary>
		private bool PerformActionNextVisibleDay( bool shift, bool control )
		{
			// Expand the selection because shift is pressed
			if( shift )		
			{
				// Scroll the days if necessary...
				if( this.SelectedVisibleDays.Count == this.VisibleDays.Count && firstVisibleDaySelected.Date == this.visibleDays.FirstVisibleDay.Date)
				{
					// Scroll the view by 1 day.. this resets the collection and checks the mouse
					// position.  We should not really worry about the mouse position here since
					// this is a key down event....
					ScrollVisibleDays( true, false, false );		// "Left" snap with shift key down
					
					this.SelectedVisibleDays.Clear();
					this.SelectedVisibleDays.Add( this.VisibleDays.FirstVisibleDay );
					
					visibleDayPivot			 = this.visibleDays.FirstVisibleDay;
					firstVisibleDaySelected	 = this.visibleDays.FirstVisibleDay; 
					lastVisibleDaySelected	 = this.visibleDays.FirstVisibleDay; 
				}
				else
				{
					// Scroll the visible days if the last selected VisibleDay is the
					// last displayed VisibleDay in the DayView
					if( lastVisibleDaySelected.Date == this.visibleDays.LastVisibleDay.Date)
					{
						// Since this.visibleDays collection is recreated everytime you
						// scroll the days, store the pivot position in its own separate integral
						int indexOfPivot	= this.VisibleDays.GetIndexOf(this.visibleDayPivot);
						// Indexes are read before scrolling because scrolling rebuilds the visible
						// day collection; after a one-day scroll the same dates sit one position
						// lower.
						int indexOfFirst	= this.VisibleDays.GetIndexOf(firstVisibleDaySelected);
						int indexOfLast		= this.VisibleDays.GetIndexOf(lastVisibleDaySelected);
						
						// Scroll the view by 1 day
						ScrollVisibleDays( true, false, false );	// "Left" snap with shift key down
						
						// Select these in the previous selected days collections
						visibleDayPivot			= this.VisibleDays[indexOfPivot-1];
						// An index of 0 would give -1 here; this only works while these days are
						// not the first visible day before the scroll.
						firstVisibleDaySelected	= this.VisibleDays[indexOfFirst-1];
						lastVisibleDaySelected	= this.VisibleDays[indexOfLast-1];
						
						// This call is used to update the AllDayEventAreaUIElement times to the
						// new VisibleDays.
						((AllDayEventAreaUIElement)this.ControlUIElement.GetDescendant(typeof(AllDayEventAreaUIElement))).DirtyChildElements(false);
						((AllDayEventAreaUIElement)this.ControlUIElement.GetDescendant(typeof(AllDayEventAreaUIElement))).VerifyChildElements(true);
					}
					// Select the nextVisible day in the WinCalendar.....
					VisibleDay pNextVisibleDay = this.VisibleDays[ this.VisibleDays.GetIndexOf(lastVisibleDaySelected) + 1 ];
					// The next day after the last selected one must exist; the scroll above makes
					// sure of that when the last selected day was at the right edge.
					ISelectionStrategy ssc = new SelectionStrategyContiguous(this);
					ssc.ProcessKeyBoardItem(pNextVisibleDay, shift, control );
				}
			}
			// Select the next visible day in the collection without a word
			else
			{
				// Scroll the visible days if the last selected VisibleDay is the
				// last displayed VisibleDay in the DayView
				if( lastVisibleDaySelected.Date == this.visibleDays.LastVisibleDay.Date)
				{
					// Scroll the view by 1 day
					ScrollVisibleDays( true, false, false );	// "Left" snap without shift
					
					// Select these in the previous selected days collections....
					this.SelectedVisibleDays.Clear();
					this.SelectedVisibleDays.Add( this.VisibleDays.LastVisibleDay );
					
					// Reset the other days container here.....
					this.visibleDayPivot	 = this.VisibleDays.LastVisibleDay;
					// After the scroll the new last visible day is the one just beyond the old
					// selection.
					firstVisibleDaySelected	 = this.VisibleDays.LastVisibleDay;
					lastVisibleDaySelected	 = this.VisibleDays.LastVisibleDay;
				}
				else
				{
					// Select the nextVisible day in the WinCalendar.....
					VisibleDay pNextVisibleDay = this.VisibleDays[ this.VisibleDays.GetIndexOf(lastVisibleDaySelected) + 1 ];
					ISelectionStrategy ssc = new SelectionStrategyContiguous(this);
					ssc.ProcessKeyBoardItem(pNextVisibleDay, shift, control);
				}
			}
			this.ControlUIElement.DirtyChildElements();

			return true;
		}
				#endregion PerformActionNextVisibleDay

				#region PerformActionPreviousVisibleDay
		/// <summary>
		/// Moves the day selection one visible day left, mirroring the next-day handler; always
		/// returns true.
		/// </summary>
		private bool PerformActionPreviousVisibleDay( bool shift, bool control )
		{
			// LEFT VisibleDay
			if( shift )		
			{
				// Scroll the days if necessary...
				if( this.SelectedVisibleDays.Count == this.VisibleDays.Count && firstVisibleDaySelected.Date == this.visibleDays.LastVisibleDay.Date)
				{
					// Scroll the view by 1 day.. this resets the collection and checks the mouse
					// position.  We should not really worry about the mouse position here since
					// this is a key down event....
					ScrollVisibleDays( false, false, false );		// Left snap without shift
					
					this.SelectedVisibleDays.Clear();
					this.SelectedVisibleDays.Add( this.VisibleDays.FirstVisibleDay );
					
					visibleDayPivot			 = this.visibleDays.FirstVisibleDay;
					firstVisibleDaySelected	 = this.visibleDays.FirstVisibleDay; 
					lastVisibleDaySelected	 = this.visibleDays.FirstVisibleDay; 
				}
				else
				{
					// Scroll the visible days if the last selected VisibleDay is the
					// first displayed VisibleDay and [SHIFT]-[LEFTKEY] is pressed
					if( lastVisibleDaySelected.Date == this.visibleDays.FirstVisibleDay.Date)
					{
						int indexOfPivot	= this.VisibleDays.GetIndexOf(this.visibleDayPivot);
						int indexOfFirst	= this.VisibleDays.GetIndexOf(this.firstVisibleDaySelected);
						int indexOfLast		= this.VisibleDays.GetIndexOf(this.lastVisibleDaySelected);
						
						// Scroll the view by 1 day
						this.ScrollVisibleDays( false, false, false );	// Left snap without shift
						
						// Select these in the previous selected days collections
						visibleDayPivot			= this.VisibleDays[indexOfPivot+1];
						// After a one-day scroll left, each remembered day sits one position
						// higher in the rebuilt collection.
						firstVisibleDaySelected	= this.VisibleDays[indexOfFirst+1];
						lastVisibleDaySelected	= this.VisibleDays[indexOfLast+1];
						
						// This call is used to update the AllDayEventAreaUIElement times to the
						// new VisibleDays.
						((AllDayEventAreaUIElement)this.ControlUIElement.GetDescendant(typeof(AllDayEventAreaUIElement))).DirtyChildElements(false);
						((AllDayEventAreaUIElement)this.ControlUIElement.GetDescendant(typeof(AllDayEventAreaUIElement))).VerifyChildElements(true);
					}
					// Select the previous visible day in the WinCalendar.....
					VisibleDay pNextVisibleDay = this.VisibleDays[ this.VisibleDays.GetIndexOf(lastVisibleDaySelected) - 1 ];
					ISelectionStrategy ssc = new SelectionStrategyContiguous(this);
					ssc.ProcessKeyBoardItem(pNextVisibleDay, shift, control);
				}
			}
			// No SHIFT, select single visible day.....
			else
			{
				// Scroll the visible days if the last selected VisibleDay is the
				// first displayed VisibleDay in the DayView
				if( lastVisibleDaySelected.Date == this.visibleDays.FirstVisibleDay.Date)
				{
					ScrollVisibleDays( false, false, false );	// Left snap without shift
					
					// Select these in the previous selected days collections....
					this.SelectedVisibleDays.Clear();
					this.SelectedVisibleDays.Add( this.VisibleDays.FirstVisibleDay );
					
					this.visibleDayPivot		= this.VisibleDays.FirstVisibleDay;
					firstVisibleDaySelected	= this.VisibleDays.FirstVisibleDay; 
					lastVisibleDaySelected	= this.VisibleDays.FirstVisibleDay; 
				}
				else
				{
					// Using lastVisibleDaySelected - 1 is valid because the branch above handled
					// the case where it is the first visible day.
					VisibleDay pNextVisibleDay = this.VisibleDays[ this.VisibleDays.GetIndexOf(lastVisibleDaySelected) - 1 ];
					ISelectionStrategy ssc = new SelectionStrategyContiguous(this);
					ssc.ProcessKeyBoardItem(pNextVisibleDay, shift, control);
				}
			}
			this.ControlUIElement.DirtyChildElements();
			return true;
		}
				#endregion PerformActionPreviousVisibleDay

				#region PerformActionDeleteSelectedAppointments
		/// <summary>
		/// When VK_DELETE is pressed and an appointment is selected, the appointment on
		/// the WinUltraWincalendar is removed.  This action too is only performed when
		/// SelectedAppointments has at least one selected Appointment in their collection.
		/// </summary>
		private bool PerformActionDeleteSelectedAppointments( bool shift, bool control )
		{
			// Nothing selected: returns false so the key press is not treated as handled.
			if( this.CalendarInfo.SelectedAppointments.Count < 1)
				return false;

			Appointment[] apptsToDelete = new Appointment[CalendarInfo.SelectedAppointments.Count];
			// The selection is copied first because removing appointments changes the selection
			// collection while deleting.
			this.CalendarInfo.SelectedAppointments.CopyTo(apptsToDelete, 0);
			
			BeforeAppointmentsDeletedEventArgs e1 = new BeforeAppointmentsDeletedEventArgs( apptsToDelete, true );
			// The event is built with the prompt enabled; a handler can cancel or turn the
			// confirmation off.
			this.FireEvent(DayViewEventIds.BeforeAppointmentsDeleted, e1 );
			
			if (!e1.Cancel)
			{
				// Display a message box confirmation to the user.  Check for true that the user pressed OK!
				if(e1.DisplayPromptMsg)
				{
					// The count is taken before removal, so the prompt names the number about to
					// be deleted.
					string resStr						= Infragistics.Shared.SR.GetString("DeleteSelectedDay", this.CalendarInfo.SelectedAppointments.Count.ToString());
					string title						= Infragistics.Shared.SR.GetString("LDR_UltraDayView_DeleteAppointmentsCaption");

					NativeWindowMethods.Beep();
					// No is the default button so an accidental Enter does not delete.
					DialogResult	messageBoxButtonPressed	= MessageBox.Show(resStr, title, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2);

					// If the user did not confirm the deletion of the appointments, just return from this method
					// since there is nothing else to do.
					if (messageBoxButtonPressed != DialogResult.Yes)
						return false;
				}
				
				// Remove each appointment from the appointments collection one at a time....
				foreach( Appointment appt in apptsToDelete )
					this.CalendarInfo.Appointments.Remove( appt );

				// Fire off the AfterAppointmentsDeleted event notification letting the user know
				// that the appointments have been deleted and are no longer visible on the screen
				FireEvent(DayViewEventIds.AfterAppointmentsDeleted, new System.EventArgs());
					
				// The After event runs before the redraw, so handlers see the appointments already
				// removed.
				this.ControlUIElement.DirtyChildElements();
				
				// Finally return true since the appointments were deleted
				return true;
			}
			else
				return false;
		}
				#endregion PerformActionDeleteSelectedAppointments

				#region ProcessAppointmentDragControlKey
		/// <summary>
		/// Control down during a drag adds unlocked copies of the selected appointments at their
		/// original positions, leaving the originals to be dragged; control up removes those copies
		/// again.
		/// </summary>
		private void ProcessAppointmentDragControlKey( bool down )
		{	
			if( appointmentDragData == null )
				return;

			if( down )	// Control key went down
			{
				// Copies already exist for this drag, so a repeated key down adds no more.
				if(this.appointmentDragData.DuplicatedAppointments.Count > 0)
					return;

				// Create a new duplicate appointment from the user's selection.
				Appointment origAppt = null;
				Appointment dupeAppt = null;

				foreach (Appointment x in this.CalendarInfo.SelectedAppointments)
				{
					origAppt = x;

					// If the appointment is locked, then don't add it to the duplicated appointments...
					if(origAppt.Locked != true)
					{
						// The clone is a serialization copy, so it gets its own identity and must
						// be bound to this calendar before use.
						dupeAppt = DisposableObject.CloneSerializableObject((ISerializable)origAppt, new Binder()) as Appointment;

						dupeAppt.InitCalendarInfo(this.CalendarInfo);

						// However, after cloning the Appointment, use the HoldAppointmentInfo.OriginalEndDateTime
						// to set the location of the duplicated appointment.  This is very important, because
						// the apptInfo object is already holding the original location of the primary Appointment,
						// which was losgically either moved by the multiday selection handler, or/and the mouseMove
						// handler where you can move an appointment over multiple days in the dayview.

						// Iterate throught the HoldAppointmentInfo collection and SET the cloned appointment.   
						foreach( AppointmentInfo info in this.appointmentDragData.HoldAppointmentInfo )
						{						
							// If the apptDragData object is holding the AppointmentInfo object for the Appointment_Dragging...
							if( ((AppointmentInfo)info).Appt.Equals(origAppt) )
							{
								// Store the original appointments location initially
								dupeAppt.StartDateTime	= ((AppointmentInfo)info).OriginalStartDateTime;
								dupeAppt.EndDateTime	= ((AppointmentInfo)info).OriginalEndDateTime;
								// The copy takes the pre-drag position recorded for its source; if
								// no record is found it keeps the cloned dates.
								dupeAppt.AllDayEvent	= ((AppointmentInfo)info).OriginalAllDayEvent;
								break;
							}
						}
						
						// Add the appt to the collection of dupeAppt to be used to restore the location of the Appointment
						// and add it to a collection of duplicate appointments.
						// NOTE: apptDragData.OriginalLocationsAppts is relied upon to hold the locations of the original appointments.
						// It is not a really good idea to override the values again when the user presses down[CONTROL]
						// during the dayview at run-time.  The reasong the selected appts locations are stored
						// in apptdragdata is so that we can just continue to one up on the routine below to set the original
						// location, but never lose the very original locations when the user is forced to execut this method over
						// and over without releasing the mouse button of the dayview.
						appointmentDragData.DuplicatedAppointments.Add(dupeAppt);

						// Each copy is tracked in the drag data and added to the calendar, so key
						// up can remove exactly these.
						this.CalendarInfo.Appointments.Add(dupeAppt);
					}
				}
				return;
			}
			else	// Control key went up
			{
				if(this.appointmentDragData.DuplicatedAppointments.Count < 1)
					return;

				// Remove each duplicate appointment created from the Appointments
				// collection one at a time....
				foreach( object o in this.appointmentDragData.DuplicatedAppointments )
					this.CalendarInfo.Appointments.Remove( (Appointment)o );

				// Clearing the list lets a later key down in the same drag create copies again.
				this.appointmentDragData.DuplicatedAppointments.Clear();
			}
		}
			#endregion ProcessAppointmentDragControlKey
		
			#endregion Internal and Private Methods

		#endregion Methods

	}

	#endregion class UltraDayView
}
