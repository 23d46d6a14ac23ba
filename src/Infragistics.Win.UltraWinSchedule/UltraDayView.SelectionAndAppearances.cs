/*
 * Rebuilds the day view's visible days from the calendar's selected date ranges, and keeps the
 * selected time slot range and selected visible days in line with them. It also resizes or
 * restores appointments during mouse operations and resolves the appearances of time slot
 * descriptors, appointments, all day events and their area. Control flows from SelectedDateRanges
 * through ReloadVisibleDays into VisibleDays, and then into VerifySelectedTimeSlotRange.
 * ScrollVisibleDays edits SelectedDateRanges and then reloads. The resolve methods merge
 * appearance sources in a fixed priority. Each built-in default is applied only when the property
 * is still unset, and then its bit is cleared from requestedProps so that later merges are no
 * longer asked for it.
 */
#region Using directives

using System;
using System.Drawing;
using System.Drawing.Design;
using System.Windows.Forms;
using System.ComponentModel.Design;
using System.ComponentModel.Design.Serialization;

using Infragistics.Shared;
using Infragistics.Shared.Serialization;

using Infragistics.Win.UltraWinSchedule.DayView;
using Infragistics.Win.UltraWinSchedule.SharedControlsUI;

#endregion

namespace Infragistics.Win.UltraWinSchedule
{
	public partial class UltraDayView : UltraScheduleControlBase, IUltraLicensedComponent, ISelectionManager, ISilentTextBoxOwner, IEmbeddableEditorOwner
	{				
		#region Methods

		#region Private

		/// <summary>
		/// This method reloads all VisibleDay objects (because the SelectedDateRanges changed).
		/// The method assumes SelectedDateRanges has been set.
		/// </summary>
		private void ReloadVisibleDays( bool verifySelectedTimeSlotRange, bool updateUI )
		{
			// Reload the VisibleDays collection based on the SelectedDateRanges.
			//

			// Suspend In-place editor update, any edits in progress should end.
			//
			this.InPlaceApptEditManager.EndCurrentEdit( false );

			// The collection is cleared first so it holds only days from the current selection.
			// Earlier selections of visible days are snapshotted and restored further down.
			this.VisibleDays.Clear();

			// Ranges are walked in collection order, and each range adds its days in ascending
			// date order.
			foreach ( DateRange dateRange in this.CalendarInfo.SelectedDateRanges )
			{
				// The end date is inclusive, so a range from the 3rd to the 5th yields three
				// candidate days.
				for ( System.DateTime visibleDay = dateRange.StartDate; 
					visibleDay <= dateRange.EndDate; 
					visibleDay = visibleDay.AddDays( 1 ) )
				{
					// Stops adding once the cap is reached. This break only leaves the inner loop,
					// so the check after it is needed to stop the outer loop as well.
					if ( this.VisibleDays.Count >= VisibleDaysCollection.MAX_VISIBLE_DAYS )
						break;

					// Disabled dates are skipped and do not count toward MAX_VISIBLE_DAYS.
					if ( !this.CalendarInfo.IsDateEnabled( visibleDay ) )
						continue;

					VisibleDay vday = this.VisibleDays.Add( visibleDay );

					// InitializeVisibleDay fires for each day after it has been added, so a
					// handler already finds the day in VisibleDays.
					this.FireEvent( DayViewEventIds.InitializeVisibleDay, new VisibleDayEventArgs( vday ) );
				}

				if ( this.VisibleDays.Count >= VisibleDaysCollection.MAX_VISIBLE_DAYS )
					break;
			}

			// When there are no ranges, or every selected date is disabled, ActiveDay is used so
			// the collection is never empty. Code below and in other methods reads FirstVisibleDay
			// and LastVisibleDay.
			if ( this.VisibleDays.Count == 0 )
				this.VisibleDays.Add( this.CalendarInfo.ActiveDay );

			// We should maintain the selected VisibleDays that lie in the new VisibleDays range.
			//
			object[ ] visibleDays = this.SelectedVisibleDays.All;
			// The All snapshot is taken before clearing. Only entries whose date still exists
			// among the new visible days are added back, so selections scrolled off the view are
			// dropped.
			this.SelectedVisibleDays.Clear( );
			for ( int i = 0; i < visibleDays.Length; i++ )
			{
				if ( this.VisibleDays.Exists( ((VisibleDay)visibleDays[i]).Date ) )
					this.SelectedVisibleDays.Add( (VisibleDay)visibleDays[i] );
			}

			// When this is false, the selected time slot range is left as it is, even if none of
			// its days are visible any more.
			if ( verifySelectedTimeSlotRange )
				this.VerifySelectedTimeSlotRange();

			// The all day event layout depends on which days are visible, so it is flagged for
			// rebuilding whenever the days are reloaded.
			this.AllDayEventManager.Dirty = true;

			if ( updateUI )
			{
				// Child elements are marked dirty before the invalidate, so the repaint rebuilds
				// them for the new days. With updateUI false, no repaint is requested here.
				this.ControlUIElement.DirtyChildElements( false );
				this.ControlUIElement.Invalidate( true );
			}
		}

		/// <summary>
		/// This method is called on time slot drop and it cancels the appointment drag thus causing
		/// the appointment to return to its original position.
		/// </summary>
		private void RestoreAppointmentsToPreDragPositions( )
		{
			this.ProcessAppointmentDragControlKey( false );

			// Works on a snapshot array of the selected appointments. Locked appointments are left
			// at their current times.
			object[] appointments = this.CalendarInfo.SelectedAppointments.All;
			Appointment appointment = null;
			AppointmentInfo appointmentInfo;
			for ( int i = 0; i < appointments.Length; i++ )
			{
				appointment = (Appointment)appointments[i];

				if ( appointment.Locked )
					continue;

				// Expects appointmentDragData to hold an AppointmentInfo for each unlocked
				// selected appointment; its members are read without a null check.
				appointmentInfo = this.appointmentDragData.GetAppointmentInfo( appointment );

				// The start is set before the end, and the all day flag is restored after both
				// times.
				appointment.StartDateTime = appointmentInfo.OriginalStartDateTime;
				appointment.EndDateTime = appointmentInfo.OriginalEndDateTime;

				appointment.AllDayEvent = appointmentInfo.OriginalAllDayEvent;
			}
		}

		/// <summary>
		/// Verify that the range we're trying to select doesn't contain any days
		/// that are not display, if it does we'll adjust the SelectedTimeSlotRange
		/// </summary>
		private void VerifySelectedTimeSlotRange()
		{
			// We will now verify that the SelectionStart and SelectionEnd times are within
			// the range of the visible dates.

			bool selectionIsInVisibleDateRange = false;
			// The selection counts as visible if any visible day falls between its start date and
			// end date inclusive. Only date parts are compared, so the times of day play no role.
			foreach ( VisibleDay visibleDay in this.VisibleDays )
			{
				if ( visibleDay.Date >= this.SelectedTimeSlotRange.StartDateTime.Date &&
					visibleDay.Date <= this.SelectedTimeSlotRange.EndDateTime.Date )
				{
					selectionIsInVisibleDateRange = true;
					break;
				}
			}

			// If the selection is not visible then we need to move the selection start
			// and end properties back into the visible date range.
			if ( !selectionIsInVisibleDateRange )
			{
				// Both operands are .Date values, so the offset is a whole number of days. For
				// example, a selection starting on the 10th with the first visible day on the 3rd
				// gives -7, and start and end are both shifted back seven days.
				TimeSpan offset = this.VisibleDays.FirstVisibleDay.Date - this.SelectedTimeSlotRange.StartDateTime.Date;
				this.SelectedTimeSlotRange.OffsetStartAndEndDates( offset.TotalDays );
			}
		}

		/// <summary>
		/// Sets the default selected time slot range to the work day start time of the first visible day.
		/// </summary>
		private void SetDefaultSelectedTimeSlotRange( )
		{
			// Requires at least one visible day, which ReloadVisibleDays guarantees through its
			// ActiveDay fallback.
			System.DateTime firstVisibleDate = this.VisibleDays.FirstVisibleDay.Date;
			System.DayOfWeek dayOfWeek = firstVisibleDate.DayOfWeek;

			// Use the work day's start time of the first visible day.
			//
			DayOfWeek dayOfWeekObj = this.CalendarInfo.DaysOfWeek[ dayOfWeek ];
			// Only the hour and minute of the work day start are taken, on January 1 of year 1.
			// Seconds are dropped.
			DateTime startTime = new DateTime( 1, 1, 1,
				dayOfWeekObj.WorkDayStartTime.Hour, dayOfWeekObj.WorkDayStartTime.Minute, 0 );

			// The end is one minute before the next slot begins, so the range covers exactly one
			// slot. For example, an 8:00 start with a 30-minute interval gives 8:00 to 8:29. The
			// cast treats TimeSlotInterval as a count of minutes.
			this.selectedTimeSlotRange = new SelectedTimeSlotRange( this, 
				startTime, 
				startTime.AddMinutes( (int)this.TimeSlotInterval - 1 ) );
		}

		// Utility function to get the TimeSlotUIElement for the specified date and time slot index.
		//
		private TimeSlotUIElement TimeSlotFromDateAndIndex( System.DateTime targetDate, int targetTimeSlotIndex )
		{			
			// The loop below dereferences dayAreaUIElement, so this method requires a
			// DayAreaUIElement to exist under the control's element.
			DayAreaUIElement dayAreaUIElement = this.UIElement.GetDescendant( typeof( DayAreaUIElement ) ) as DayAreaUIElement;
			DayUIElement dayUIElement = null;
			for ( int i = 0; i < dayAreaUIElement.ChildElements.Count; i++ )
			{
				dayUIElement = dayAreaUIElement.ChildElements[i] as DayUIElement;

				if ( dayUIElement != null )
				{
					// Compares date parts only, so any time of day in targetDate is ignored.
					if (  dayUIElement.Date == targetDate.Date )
					{
						TimeSlotUIElement timeSlotUIElement = null;
						for ( int j = 0; j < dayUIElement.ChildElements.Count; j++ )
						{
							timeSlotUIElement = dayUIElement.ChildElements[j] as TimeSlotUIElement;

							// Only direct children of the matching DayUIElement are searched, and
							// the first slot with the index is returned.
							if ( timeSlotUIElement != null && timeSlotUIElement.TimeSlotIndex == targetTimeSlotIndex )
								return timeSlotUIElement;
						}
					}
				}
			}

			// Null is returned when no day element shows targetDate or when that day has no child
			// slot with the given index.
			return null;
		}

		/// <summary>
		/// Called when the SelectedTimeSlotRange needs to be verified when a new visible day is scrolled on screen.
		/// </summary>
		private void VerifyAllDaysInSelectedTimeSlotRangeVisible()
		{
			// Loop through all of the days in the selected time slot range and make
			// sure all of those days are visible.  If we find that a day is not visible
			// then we will make the SelectedTimeSlotRange a single time slot.
			for ( System.DateTime date = this.SelectedTimeSlotRange.StartDateTime.Date; 
				date <= this.SelectedTimeSlotRange.EndDateTime.Date;
				date = date.AddDays( 1 ) )
			{
				// At the first day of the range that is not visible, the range collapses to a
				// single slot at its existing start time. For example, Mon 9:00 to Wed 10:00 with
				// Tue hidden and 30-minute slots becomes Mon 9:00 to 9:29.
				if ( !this.VisibleDays.Exists( date ) )
				{
					selectedTimeSlotRange = new SelectedTimeSlotRange( this, 
						selectedTimeSlotRange.StartDateTime, 
						selectedTimeSlotRange.StartDateTime.AddMinutes( (int)this.TimeSlotInterval - 1 ) );

					break;
				}
			}
		}

		/// <summary>
		/// Scrolls one visible day forward or back
		/// </summary>
		/// <param name="forward">If true the days are scrolled forward, else the days are scrolled back</param>
		private void ScrollVisibleDays( bool forward, bool verifySelectedTimeSlotRange, bool updateUI )
		{
			// The flag is true only while the two edits to SelectedDateRanges run. It is reset
			// before ReloadVisibleDays.
			this.selectedDaysChangeTriggeredInternally = true;

			if ( forward )
			{
				// Forward scrolling adds the closest selectable date searching forward from the
				// last visible day, then removes the first visible day. Backward scrolling mirrors
				// this at the other end.
				this.CalendarInfo.SelectedDateRanges.Add( this.GetNearestEnabledDate( this.VisibleDays.LastVisibleDay.Date, true ) );
				this.CalendarInfo.SelectedDateRanges.Remove( this.VisibleDays.FirstVisibleDay.Date );
			}
			else
			{
				this.CalendarInfo.SelectedDateRanges.Add( this.GetNearestEnabledDate( this.VisibleDays.FirstVisibleDay.Date, false ) );
				this.CalendarInfo.SelectedDateRanges.Remove( this.VisibleDays.LastVisibleDay.Date );
			}

			this.selectedDaysChangeTriggeredInternally = false;
		  
			// VisibleDays is built from SelectedDateRanges, so it has to be reloaded after the
			// edits above.
			this.ReloadVisibleDays( verifySelectedTimeSlotRange, updateUI );
		}		

		/// <summary>
		/// Gets the nearest enabled date
		/// </summary>
		/// <param name="date">The date to start searching from.</param>
		/// <param name="directionForward">True to search forward, false to search back.</param>
		/// <returns>The nearest selectable date.</returns>
		private System.DateTime GetNearestEnabledDate( System.DateTime date, bool directionForward )
		{
			// validDate starts as the input, so if GetClosestSelectableDate leaves the ref
			// unchanged, the input date is what is returned.
			System.DateTime validDate = date;
			ClosestDayToReturn closestDayToReturn = ( directionForward ? ClosestDayToReturn.ClosestForward : ClosestDayToReturn.ClosestBack );
			this.CalendarInfo.GetClosestSelectableDate( date, closestDayToReturn, ref validDate );
			return validDate;
		}

		/// <summary>
		/// Resizes the appointment being resized so that it reaches the specified time slot.
		/// </summary>
		/// <param name="selectableTimeSlot">The time slot the resize has reached.</param>
		private void ResizeAppointment( SelectableTimeSlot selectableTimeSlot )
		{
			// Does nothing unless a resize is in progress.
			if ( !this.AppointmentResizeData.Resizing )
				return;
			
			// The span is signed and relative to the pivot slot. For example, pivot 10 and current
			// slot 13 give +3, which moves the edge 45 minutes with 15-minute slots. A current
			// slot of 8 gives -2.
			int currentTotalTimeSlotsSpanned = selectableTimeSlot.OverallPosition - this.AppointmentResizeData.PivotTimeSlotOverallPosition;
			// Mouse moves that stay within the same slot count are ignored.
			if ( currentTotalTimeSlotsSpanned != this.AppointmentResizeData.LastTotalTimeSlotsSpanned )
			{
				if ( this.AppointmentResizeData.ResizingFromBottom )
				{
					// The new end is computed from the original end time rather than the current
					// one, so repeated moves do not accumulate.
					System.DateTime newEndDate = this.AppointmentResizeData.OriginalAppointmentEndTime.AddMinutes( currentTotalTimeSlotsSpanned * (int)this.TimeSlotInterval );
					// The end is clamped so it never goes before the original start. An equal
					// value is allowed, which gives a zero-length appointment.
					if ( newEndDate <= this.AppointmentResizeData.OriginalAppointmentStartTime )
						newEndDate = this.AppointmentResizeData.OriginalAppointmentStartTime;

					// This return skips updating LastTotalTimeSlotsSpanned, so the same span is
					// evaluated again on the next call.
					if ( newEndDate == this.AppointmentResizeData.Appointment.EndDateTime )
						return;

					BeforeAppointmentResizedEventArgs e = new BeforeAppointmentResizedEventArgs( 
						this.AppointmentResizeData.Appointment, 
						this.AppointmentResizeData.OriginalAppointmentStartTime, 
						newEndDate );
					// Handlers can cancel the change. LastTotalTimeSlotsSpanned is still updated
					// after a cancel, so the same span is not offered again until the slot count
					// changes.
					FireEvent( DayViewEventIds.BeforeAppointmentResized, e );
					if ( !e.Cancel )
					{
						this.AppointmentResizeData.Appointment.EndDateTime = newEndDate;

						AppointmentEventArgs args = new AppointmentEventArgs( this.AppointmentResizeData.Appointment );
						FireEvent( DayViewEventIds.AfterAppointmentResized, args );
					}
				}
				else
				{
					// Resizing from the top moves the start relative to the original start, and
					// the start is clamped so it never passes the original end.
					System.DateTime newStartDate = this.AppointmentResizeData.OriginalAppointmentStartTime.AddMinutes( currentTotalTimeSlotsSpanned * (int)this.TimeSlotInterval );
					if ( newStartDate >= this.AppointmentResizeData.OriginalAppointmentEndTime )
						newStartDate = this.AppointmentResizeData.OriginalAppointmentEndTime;

					if ( newStartDate == this.AppointmentResizeData.Appointment.StartDateTime )
						return;

					BeforeAppointmentResizedEventArgs e = new BeforeAppointmentResizedEventArgs(
						this.AppointmentResizeData.Appointment, 
						newStartDate, 
						this.AppointmentResizeData.OriginalAppointmentEndTime );
					FireEvent( DayViewEventIds.BeforeAppointmentResized, e);
					if ( !e.Cancel )
					{
						this.AppointmentResizeData.Appointment.StartDateTime = newStartDate;

						AppointmentEventArgs args = new AppointmentEventArgs( this.AppointmentResizeData.Appointment );
						FireEvent( DayViewEventIds.AfterAppointmentResized, args );
					}
				}

				// Records the span that has now been handled. Only the early returns above skip
				// this step.
				this.AppointmentResizeData.LastTotalTimeSlotsSpanned = currentTotalTimeSlotsSpanned;
			}
		}
		
		/// <summary>
		/// Does an ElementFromPoint then parses out the first appointment UIElement.
		/// </summary>
		/// <param name="point">The point in control coordinates.</param>
		/// <returns>The appointment element at the point, or null.</returns>
		private UIElement GetAppointmentUIElementFromPoint( Point point )
		{
			// ElementFromPoint returns the innermost element at the point. Walking its parents
			// finds the nearest enclosing appointment element, so points on an appointment's text
			// or child elements still resolve to the appointment.
			UIElement dayViewElement = this.ControlUIElement.ElementFromPoint( point );

			if ( dayViewElement != null )
			{
				for ( UIElement e = dayViewElement; e != null; e = e.Parent )
				{
					if ( e is AppointmentUIElement )
						return e;

					// Appointments are also rendered on AllDayEventUIElements; the IsAppointment
					// property distinguishes them from all day events.
					//
					if ( e is AllDayEventUIElement && ((AllDayEventUIElement)e).IsAppointment )
						return e;
				}				
			}

			// Null is returned when nothing is at the point or when no ancestor is an appointment
			// element.
			return null;
		}

		/// <summary>
		/// Does an ElementFromPoint then parses out the first time slot UIElement.
		/// </summary>
		/// <param name="point">The point in control coordinates.</param>
		/// <returns>The time slot element at the point, or null.</returns>
		private TimeSlotUIElement GetTimeSlotUIElementFromPoint( Point point )
		{
			UIElement dayViewElement = this.ControlUIElement.ElementFromPoint( point );

			if ( dayViewElement != null )
			{
				// Returns the nearest enclosing TimeSlotUIElement, so points on a slot's children
				// resolve to the slot itself.
				for ( UIElement e = dayViewElement; e != null; e = e.Parent )
				{
					if ( e is TimeSlotUIElement )
						return (TimeSlotUIElement)e;
				}				
			}

			return null;
		}

		#endregion // Private
		
		#region Internal
		
		#region ResolveTimeSlotDescriptorAppearance
		/// <summary>
		/// Merges the descriptor appearance first, then fills the border color, drops BackColor2,
		/// merges the control Appearance, and then fills the back color, fore color and font
		/// defaults. Because a bit is cleared as soon as a default is used, the ordering decides
		/// which source wins each property.
		/// </summary>
		internal void ResolveTimeSlotDescriptorAppearance( ref AppearanceData appearanceData, ref AppearancePropFlags requestedProps )
		{
			if ( this.HasTimeSlotDescriptorAppearance )
				timeSlotDescriptorAppearanceHolder.Appearance.MergeData( ref appearanceData, ref requestedProps );

			// The border default is applied before the control Appearance is merged, so that merge
			// is no longer asked for BorderColor.
			if ( (requestedProps & AppearancePropFlags.BorderColor) == AppearancePropFlags.BorderColor &&
				!appearanceData.HasPropertyBeenSet( AppearancePropFlags.BorderColor ) )
			{
				appearanceData.BorderColor = SystemColors.ControlDark;
				requestedProps &= ~AppearancePropFlags.BorderColor;
			}

			// BackColor2 is removed from the request, so neither of the appearances merged below
			// is asked for it here.
			if ( (requestedProps & AppearancePropFlags.BackColor2) != 0 )
				requestedProps &= ~AppearancePropFlags.BackColor2;

			// Merge the time slot descriptor appearance first, then the control's appearance,
			// and only then apply the built in defaults.
			//
			if ( this.HasAppearance )
				this.appearanceHolder.Appearance.MergeData( ref appearanceData, ref requestedProps );

			// Merge the built in defaults.
			//
			if ( (requestedProps & AppearancePropFlags.BackColorAlpha) != 0 &&
				!appearanceData.HasPropertyBeenSet( AppearancePropFlags.BackColorAlpha ) &&
				(requestedProps & AppearancePropFlags.BackColor) != 0 &&
				!appearanceData.HasPropertyBeenSet( AppearancePropFlags.BackColor ) )
			{
				// Making this inherit helps out in performance.
				appearanceData.BackColorAlpha = Alpha.UseAlphaLevel;
			}

			// Falls back to the control's BackColor. If reading it throws, SystemColors.Control is
			// used instead.
			if ( (requestedProps & AppearancePropFlags.BackColor) != 0 &&
				!appearanceData.HasPropertyBeenSet( AppearancePropFlags.BackColor ) )
			{
				try
				{
					appearanceData.BackColor = this.BackColor;
				}
				catch
				{
					appearanceData.BackColor = System.Drawing.SystemColors.Control;
				}
				requestedProps &= ~AppearancePropFlags.BackColor;
			}

			// The same fallback applies to the fore color, with SystemColors.ControlText used if
			// reading ForeColor throws.
			if ( (requestedProps & AppearancePropFlags.ForeColor) != 0 &&
				!appearanceData.HasPropertyBeenSet( AppearancePropFlags.ForeColor ) )
			{
				try
				{
					appearanceData.ForeColor = this.ForeColor;
				}
				catch
				{
					appearanceData.ForeColor = SystemColors.ControlText;
				}
				requestedProps &= ~AppearancePropFlags.ForeColor;
			}

			if ( (requestedProps & AppearancePropFlags.FontName) != 0 &&
				!appearanceData.HasPropertyBeenSet( AppearancePropFlags.FontName ) )
			{
				// Each font property that is still unset takes its value from the matching LARGE_
				// constant of TimeSlotDescriptorUIElement.
				appearanceData.FontData.Name = TimeSlotDescriptorUIElement.LARGE_FONT_NAME;
				requestedProps &= ~AppearancePropFlags.FontName;
			}

			if ( ( requestedProps & AppearancePropFlags.FontSizeDelta ) != 0 &&
				!appearanceData.HasPropertyBeenSet( AppearancePropFlags.FontSizeDelta ) )
			{
				// The request flag is FontSizeDelta, but an absolute point size is written.
				appearanceData.FontData.SizeInPoints = TimeSlotDescriptorUIElement.LARGE_FONT_SIZE;

				requestedProps &= ~AppearancePropFlags.FontSizeDelta;
			}

			if ( 0 != ( requestedProps & AppearancePropFlags.FontBold ) && 
				! appearanceData.HasPropertyBeenSet( AppearancePropFlags.FontBold ) ) 
			{
				appearanceData.FontData.Bold =  TimeSlotDescriptorUIElement.LARGE_FONT_BOLD;

				requestedProps &= ~AppearancePropFlags.FontBold;
			}

			if ( 0 != ( requestedProps & AppearancePropFlags.FontItalic ) && 
				! appearanceData.HasPropertyBeenSet( AppearancePropFlags.FontItalic ) ) 
			{
				appearanceData.FontData.Italic =  TimeSlotDescriptorUIElement.LARGE_FONT_ITALIC;

				requestedProps &= ~AppearancePropFlags.FontItalic;
			}

			if ( 0 != ( requestedProps & AppearancePropFlags.FontStrikeout ) && 
				! appearanceData.HasPropertyBeenSet( AppearancePropFlags.FontStrikeout ) ) 
			{
				appearanceData.FontData.Strikeout =  TimeSlotDescriptorUIElement.LARGE_FONT_STRIKEOUT;

				requestedProps &= ~AppearancePropFlags.FontStrikeout;
			}

			if ( 0 != ( requestedProps & AppearancePropFlags.FontUnderline ) && 
				! appearanceData.HasPropertyBeenSet( AppearancePropFlags.FontUnderline ) ) 
			{
				appearanceData.FontData.Underline =  TimeSlotDescriptorUIElement.LARGE_FONT_UNDERLINE;

				requestedProps &= ~AppearancePropFlags.FontUnderline;
			}
		}
		#endregion // ResolveTimeSlotDescriptorAppearance

		#region ResolveAppointmentAppearance
		/// <summary>
		/// Priority order: the edit appearance (only while the appointment is in edit mode), the
		/// selected appearance, the appointment's own appearance, and the look's appointment
		/// appearance. Next come the back color, border and alignment defaults, then the control
		/// Appearance, and then the font and fore color defaults. The control Appearance can
		/// therefore still supply font and fore color, but it is never asked for back color, border
		/// or alignment.
		/// </summary>
		internal void ResolveAppointmentAppearance( Appointment appointment,
			ref AppearanceData appearance, ref AppearancePropFlags requestedProps )
		{

			// Resolve the appearance from the edit appearance.
			//
			if ( this.EditorInfoProvider.IsActivityInEditMode( appointment ) && this.HasEditAppearance )
				this.EditAppearance.MergeData( ref appearance, ref requestedProps );

			// Selected appearance outranks the appointment's own Appearance because it is merged
			// first.
			if ( appointment.IsSelected && this.CalendarLook.HasSelectedAppointmentAppearance )
				this.CalendarLook.SelectedAppointmentAppearance.MergeData( ref appearance, ref requestedProps );

			if ( appointment.HasAppearance )
				appointment.Appearance.MergeData( ref appearance, ref requestedProps );

			if ( this.CalendarLook.HasAppointmentAppearance )
				this.CalendarLook.AppointmentAppearance.MergeData( ref appearance, ref requestedProps );

			// The defaults here are Window back color, WindowText border, and left and top text
			// alignment.
			if ( 0 != ( requestedProps & AppearancePropFlags.BackColor ) && 
				! appearance.HasPropertyBeenSet( AppearancePropFlags.BackColor ) ) 
			{
				appearance.BackColor = System.Drawing.SystemColors.Window;
				requestedProps &= ~AppearancePropFlags.BackColor;
			}

			if ( 0 != ( requestedProps & AppearancePropFlags.BorderColor ) && 
				! appearance.HasPropertyBeenSet( AppearancePropFlags.BorderColor ) ) 
			{
				appearance.BorderColor = System.Drawing.SystemColors.WindowText;
				requestedProps &= ~AppearancePropFlags.BorderColor;
			}

			if ( 0 != ( requestedProps & AppearancePropFlags.TextHAlign ) && 
				! appearance.HasPropertyBeenSet( AppearancePropFlags.TextHAlign ) ) 
			{
				appearance.TextHAlign = HAlign.Left;

				requestedProps &= ~AppearancePropFlags.TextHAlign;
			}

			if ( 0 != ( requestedProps & AppearancePropFlags.TextVAlign ) && 
				! appearance.HasPropertyBeenSet( AppearancePropFlags.TextVAlign ) ) 
			{
				appearance.TextVAlign = VAlign.Top;

				requestedProps &= ~AppearancePropFlags.TextVAlign;
			}

			// Merged after the back color, border and alignment defaults have cleared their bits,
			// so this merge only gets properties that are still requested.
			if ( this.HasAppearance )
				this.Appearance.MergeData( ref appearance, ref requestedProps );

			if ( 0 != ( requestedProps & AppearancePropFlags.FontName ) && 
				! appearance.HasPropertyBeenSet( AppearancePropFlags.FontName ) ) 
			{
				// The default font name and size come from the constants on AppointmentUIElement.
				appearance.FontData.Name = AppointmentUIElement.FONT_NAME;
				requestedProps &= ~AppearancePropFlags.FontName;
			}

			if ( 0 != ( requestedProps & AppearancePropFlags.FontSizeDelta ) && 
				! appearance.HasPropertyBeenSet( AppearancePropFlags.FontSizeDelta ) ) 
			{
				appearance.FontData.SizeInPoints = AppointmentUIElement.FONT_SIZE;
				requestedProps &= ~AppearancePropFlags.FontSizeDelta;
			}
        
			if ( 0 != ( requestedProps & AppearancePropFlags.ForeColor ) && 
				! appearance.HasPropertyBeenSet( AppearancePropFlags.ForeColor ) ) 
			{
				appearance.ForeColor = System.Drawing.SystemColors.WindowText;
				requestedProps &= ~AppearancePropFlags.ForeColor;
			}
		}
		#endregion // ResolveAppointmentAppearance
		
		#region ResolveAllDayEventAppearance
		internal void ResolveAllDayEventAppearance( object allDayEvent,
			ref AppearanceData appearance, ref AppearancePropFlags requestedProps )
		{
			// This overload always includes the edit appearance.
			this.ResolveAllDayEventAppearance( allDayEvent, ref appearance, ref requestedProps, true );
		}
		
		/// <summary>
		/// Appointments and holidays each get their own chain of merges. Any other object gets only
		/// the shared defaults and the control Appearance below.
		/// </summary>
		internal void ResolveAllDayEventAppearance( object allDayEvent,
			ref AppearanceData appearance, ref AppearancePropFlags requestedProps,
			bool includeEditAppearance )
		{
			if ( allDayEvent is Appointment )
			{
				IEditableActivity activity = allDayEvent as IEditableActivity;
				IEmbeddableEditorOwner owner = this as IEmbeddableEditorOwner;
				// isInEditMode is computed even when includeEditAppearance is false, because it
				// also picks the selected back color below.
				bool isInEditMode = owner.IsActivityInEditMode( activity );
				if ( includeEditAppearance && isInEditMode )
				{
					if ( this.HasEditAppearance )
						this.EditAppearance.MergeData( ref appearance, ref requestedProps );
				}

				// For a selected appointment, the back color is fixed here, before the
				// appointment's own appearance is merged, so that appearance cannot supply
				// BackColor. Office2003 uses Control, other styles use White, and edit mode uses
				// Window.
				if ( ((Appointment) allDayEvent).Selected )
				{
					if ( this.CalendarLook.HasSelectedAppointmentAppearance )
						this.CalendarLook.SelectedAppointmentAppearance.MergeData( ref appearance, ref requestedProps );

					if ( 0 != ( requestedProps & AppearancePropFlags.BackColor ) && 
						! appearance.HasPropertyBeenSet( AppearancePropFlags.BackColor ) ) 
					{
						if ( ! isInEditMode )
						{
							switch ( this.CalendarLook.ViewStyle )
							{
								case ViewStyle.Office2003:
									appearance.BackColor = System.Drawing.SystemColors.Control;
									break;
								default:
									appearance.BackColor = System.Drawing.Color.White;
									break;
							}
						}
						else
						{
							appearance.BackColor = System.Drawing.SystemColors.Window;
						}

						requestedProps &= ~AppearancePropFlags.BackColor;
					}
				}

				// The appointment's own appearance is merged first, then the all day event look,
				// then the look's appointment appearance, so the all day event look outranks the
				// general appointment look.
				if ( ((Appointment) allDayEvent).HasAppearance )
					((Appointment) allDayEvent).Appearance.MergeData( ref appearance, ref requestedProps );

				if ( this.CalendarLook.HasAllDayEventAppearance )
					this.CalendarLook.AllDayEventAppearance.MergeData( ref appearance, ref requestedProps );

				if ( this.CalendarLook.HasAppointmentAppearance )
					this.CalendarLook.AppointmentAppearance.MergeData( ref appearance, ref requestedProps );
			}
			else if ( allDayEvent is Holiday )
			{
				// Selected holidays follow the same pattern as selected appointments, with no edit
				// mode case.
				if ( ((Holiday) allDayEvent).Selected )
				{
					if ( this.CalendarLook.HasSelectedHolidayAppearance )
						this.CalendarLook.SelectedHolidayAppearance.MergeData( ref appearance, ref requestedProps );

					if ( 0 != ( requestedProps & AppearancePropFlags.BackColor ) && 
						! appearance.HasPropertyBeenSet( AppearancePropFlags.BackColor ) ) 
					{
						switch ( this.CalendarLook.ViewStyle )
						{
							case ViewStyle.Office2003:
								appearance.BackColor = System.Drawing.SystemColors.Control;
								break;
							default:
								appearance.BackColor = System.Drawing.Color.White;
								break;
						}

						requestedProps &= ~AppearancePropFlags.BackColor;
					}
				}

				if ( ((Holiday) allDayEvent).HasAppearance )
					((Holiday) allDayEvent).Appearance.MergeData( ref appearance, ref requestedProps );

				if ( this.CalendarLook.HasHolidayAppearance )
					this.CalendarLook.HolidayAppearance.MergeData( ref appearance, ref requestedProps );
			}

			// The unselected default is the reverse of the selected default: Office2003 uses White
			// and other styles use Control.
			if ( 0 != ( requestedProps & AppearancePropFlags.BackColor ) && 
				! appearance.HasPropertyBeenSet( AppearancePropFlags.BackColor ) ) 
			{
				switch ( this.CalendarLook.ViewStyle )
				{
					case ViewStyle.Office2003:
						appearance.BackColor = System.Drawing.Color.White;
						break;
					default:
						appearance.BackColor = System.Drawing.SystemColors.Control;
						break;
				}

				requestedProps &= ~AppearancePropFlags.BackColor;
			}

			// The defaults here are a WindowFrame border and centered text both horizontally and
			// vertically.
			if ( 0 != ( requestedProps & AppearancePropFlags.BorderColor ) && 
				! appearance.HasPropertyBeenSet( AppearancePropFlags.BorderColor ) ) 
			{
				appearance.BorderColor = System.Drawing.SystemColors.WindowFrame;
				requestedProps &= ~AppearancePropFlags.BorderColor;
			}

			if ( 0 != ( requestedProps & AppearancePropFlags.TextHAlign ) && 
				! appearance.HasPropertyBeenSet( AppearancePropFlags.TextHAlign ) ) 
			{
				appearance.TextHAlign = HAlign.Center;
				requestedProps &= ~AppearancePropFlags.TextHAlign;
			}

			if ( 0 != ( requestedProps & AppearancePropFlags.TextVAlign ) && 
				! appearance.HasPropertyBeenSet( AppearancePropFlags.TextVAlign ) ) 
			{
				appearance.TextVAlign = VAlign.Middle;
				requestedProps &= ~AppearancePropFlags.TextVAlign;
			}
		
			// Since we are drawing the Appointment with its appearance, we want
			// to make sure we apply the control's appearance.
			//
			if ( this.HasAppearance )
				this.Appearance.MergeData( ref appearance, ref requestedProps );

			// The fore color and font defaults come after the control Appearance merge, so that
			// appearance can still supply them.
			if ( 0 != ( requestedProps & AppearancePropFlags.ForeColor ) && 
				! appearance.HasPropertyBeenSet( AppearancePropFlags.ForeColor ) ) 
			{
				appearance.ForeColor = System.Drawing.SystemColors.WindowText;
				requestedProps &= ~AppearancePropFlags.ForeColor;
			}

			if ( 0 != ( requestedProps & AppearancePropFlags.FontName ) && 
				! appearance.HasPropertyBeenSet( AppearancePropFlags.FontName ) ) 
			{
				// The default font name and size come from the constants on AllDayEventUIElement.
				appearance.FontData.Name = AllDayEventUIElement.FONT_NAME;
				requestedProps &= ~AppearancePropFlags.FontName;
			}

			if ( 0 != ( requestedProps & AppearancePropFlags.FontSizeDelta ) && 
				! appearance.HasPropertyBeenSet( AppearancePropFlags.FontSizeDelta ) ) 
			{
				appearance.FontData.SizeInPoints = AllDayEventUIElement.FONT_SIZE;
				
				requestedProps &= ~AppearancePropFlags.FontSizeDelta;
			}

			// Resolved here so the resolve methods of AllDayEventUIElement and
			// AllDayEventAreaUIElement don't have to pay the additional
			// cost of merging appearances.
			//
			if ( ( requestedProps & AppearancePropFlags.BackColorAlpha ) != 0 &&
				! appearance.HasPropertyBeenSet( AppearancePropFlags.BackColorAlpha ) )
			{
				appearance.BackColorAlpha = Alpha.Transparent;
				requestedProps &= ~AppearancePropFlags.BackColorAlpha;
			}
			if ( ( requestedProps & AppearancePropFlags.ForegroundAlpha ) != 0 &&
				! appearance.HasPropertyBeenSet( AppearancePropFlags.ForegroundAlpha ) )
			{
				appearance.ForegroundAlpha = Alpha.Transparent;
				requestedProps &= ~AppearancePropFlags.ForegroundAlpha;
			}
		}
		#endregion // ResolveAllDayEventAppearance
		
		#region ResolveAllDayEventAreaAppearance
		
		/// <summary>
		/// Resolves the appearance of the all day event area.
		/// </summary>
		/// <param name="appearance">The appearance data being resolved.</param>
		/// <param name="requestedProps">The properties still to be resolved.</param>
		internal void ResolveAllDayEventAreaAppearance( ref AppearanceData appearance,
			ref AppearancePropFlags requestedProps )
		{
			// The font properties are not resolved for the all day event area.
			//
			requestedProps &= ~ ( AppearancePropFlags.FontName | AppearancePropFlags.FontBold | AppearancePropFlags.FontItalic |
				AppearancePropFlags.FontUnderline | AppearancePropFlags.FontStrikeout | AppearancePropFlags.FontSizeDelta );

			// Only the area's own appearance is merged before the defaults, so it alone can
			// override the ControlDark back color and the transparent alpha.
			if ( this.HasAllDayEventAreaAppearance )
				this.AllDayEventAreaAppearance.MergeData( ref appearance, ref requestedProps );

			if ( 0 != ( requestedProps & AppearancePropFlags.BackColor ) && 
				! appearance.HasPropertyBeenSet( AppearancePropFlags.BackColor ) )
			{
				appearance.BackColor = System.Drawing.SystemColors.ControlDark;

				requestedProps &= ~AppearancePropFlags.BackColor;
			}

			if ( ( requestedProps & AppearancePropFlags.BackColorAlpha ) != 0 &&
				! appearance.HasPropertyBeenSet( AppearancePropFlags.BackColorAlpha )
				)
			{
				appearance.BackColorAlpha = Alpha.Transparent;
				requestedProps &= ~AppearancePropFlags.BackColorAlpha;
			}

			// BackColor2 is removed from the request, so the control Appearance merged below is
			// never asked for it here.
			if ( 0 != ( requestedProps & AppearancePropFlags.BackColor2 ) )
				requestedProps &= ~AppearancePropFlags.BackColor2;

			// Vertical is used only when no merged source set a gradient style.
			if (  ( requestedProps & AppearancePropFlags.BackGradientStyle ) != 0 &&
				! appearance.HasPropertyBeenSet( AppearancePropFlags.BackGradientStyle )  )
			{
				appearance.BackGradientStyle = GradientStyle.Vertical;
				requestedProps &= ~AppearancePropFlags.BackGradientStyle;
			}

			// Apply the standard appearance after the above built in defaults are applied.
			//
			if ( this.HasAppearance )
				this.Appearance.MergeData( ref appearance, ref requestedProps );
		}
		#endregion // ResolveAllDayEventAreaAppearance
		
		#region ResolveHourElementAppearance
		/// <summary>
		/// Resolves the appearance of the hour elements in the time slot descriptor area.
		/// </summary>
		/// <param name="appearance">The appearance data being resolved.</param>
		/// <param name="requestedProps">The properties still to be resolved.</param>
		internal void ResolveHourElementAppearance( ref AppearanceData appearance, ref AppearancePropFlags requestedProps )
		{
			// The descriptor appearance is merged first, then the font defaults, then the control
			// Appearance.
			if ( this.HasTimeSlotDescriptorAppearance )
				this.TimeSlotDescriptorAppearance.MergeData( ref appearance, ref requestedProps );

			// The flag passed to SetFontAppearanceDefaults is true only when more than one time
			// slot shares a descriptor. For example, 2 slots per descriptor gives true and 1 gives
			// false.
			if ( this.TimeSlotsPerDescriptor > 1 )
			{
				HourUIElement.SetFontAppearanceDefaults( true, ref appearance, ref requestedProps );
			}
			else 
			{
				HourUIElement.SetFontAppearanceDefaults( false, ref appearance, ref requestedProps );
			}

			if ( this.HasAppearance )
				this.Appearance.MergeData( ref appearance, ref requestedProps );
 		}
		#endregion // ResolveHourElementAppearance
		
		#region ResolveMinuteElementAppearance
		/// <summary>
		/// Resolves the appearance of the minute elements in the time slot descriptor area.
		/// </summary>
		/// <param name="appearance">The appearance data being resolved.</param>
		/// <param name="requestedProps">The properties still to be resolved.</param>
		internal void ResolveMinuteElementAppearance( ref AppearanceData appearance, ref AppearancePropFlags requestedProps )
		{
			if ( this.HasTimeSlotDescriptorAppearance )
			{
				// FontSizeDelta is masked during the descriptor merge so that appearance does not
				// supply the size. The OR then sets the bit again whether or not the caller had
				// requested it, so SetFontAppearanceDefaults and the control Appearance see it as
				// requested.
				requestedProps &= ~AppearancePropFlags.FontSizeDelta;
				this.TimeSlotDescriptorAppearance.MergeData( ref appearance, ref requestedProps );
				requestedProps |= AppearancePropFlags.FontSizeDelta;
			}

			// Always passes false, whatever the value of TimeSlotsPerDescriptor.
			HourUIElement.SetFontAppearanceDefaults( false, ref appearance, ref requestedProps );

			if ( this.HasAppearance )
				this.Appearance.MergeData( ref appearance, ref requestedProps );
 		}
		#endregion // ResolveMinuteElementAppearance
		
		#region ResolveTimeZoneLabelElementAppearance
		internal void ResolveTimeZoneLabelElementAppearance( ref AppearanceData appearance, ref AppearancePropFlags requestedProps )
		{
			if ( this.HasTimeSlotDescriptorAppearance )
			{
				// Uses the same FontSizeDelta masking as ResolveMinuteElementAppearance, so the
				// descriptor appearance is not asked for the label's size.
				requestedProps &= ~AppearancePropFlags.FontSizeDelta;
				this.TimeSlotDescriptorAppearance.MergeData( ref appearance, ref requestedProps );
				requestedProps |= AppearancePropFlags.FontSizeDelta;
			}

			HourUIElement.SetFontAppearanceDefaults( false, ref appearance, ref requestedProps );

			// The label defaults are left and bottom text alignment with character trimming. They
			// are applied before the control Appearance, so that merge is no longer asked for
			// them.
			if ( 0 != ( requestedProps & AppearancePropFlags.TextHAlign ) && 
				! appearance.HasPropertyBeenSet( AppearancePropFlags.TextHAlign ) ) 
			{
				appearance.TextHAlign = HAlign.Left;
				requestedProps &= ~AppearancePropFlags.TextHAlign;
			}

			if ( 0 != ( requestedProps & AppearancePropFlags.TextVAlign ) && 
				! appearance.HasPropertyBeenSet( AppearancePropFlags.TextVAlign ) ) 
			{
				appearance.TextVAlign = VAlign.Bottom;
				requestedProps &= ~AppearancePropFlags.TextVAlign;
			}

			if ( 0 != ( requestedProps & AppearancePropFlags.TextTrimming ) && 
				! appearance.HasPropertyBeenSet( AppearancePropFlags.TextTrimming ) ) 
			{
				appearance.TextTrimming = TextTrimming.Character;
				requestedProps &= ~AppearancePropFlags.TextTrimming;
			}

			if ( this.HasAppearance )
				this.Appearance.MergeData( ref appearance, ref requestedProps );
		}
		#endregion // ResolveTimeZoneLabelElementAppearance
		
		#endregion // Internal
		
		#endregion // Methods

	}
}
