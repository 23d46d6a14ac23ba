using System;
using System.Windows.Forms;
using System.Drawing;
using Infragistics.Win.UltraWinSchedule.DayView;
using System.ComponentModel.Design;
using System.ComponentModel.Design.Serialization;
using Infragistics.Win.EmbeddableEditors;
using Infragistics.Win.UltraWinScrollBar;
using System.Security;
using Infragistics.Win.Design;
using Infragistics.Shared;
using Infragistics.Shared.Serialization;
using Infragistics.Win.UltraWinToolTip;

namespace Infragistics.Win.UltraWinSchedule
{
	/// <summary>
	/// UltraDayView is a derivative of UltraScheduleControlBase.  It displays a single or multiple days/appointments.
	/// </summary>
    public partial class UltraDayView : UltraScheduleControlBase, IUltraLicensedComponent, ISelectionManager, ISilentTextBoxOwner, IEmbeddableEditorOwner
	{
		#region Public Methods (1 Total)

        /// <summary>
        /// Obtains a reference to the VisibleDay associated with the specified point.  Point is relative to UltraDayView's coordinate system.
        /// </summary>
        /// <param name="point">Point relative to UltraDayView's coordinate system.</param>
        /// <returns>The VisibleDay associated with the specified point if a VisibleDay exists; otherwise null.</returns>
        public VisibleDay GetVisibleDayFromPoint(Point point) 
		{
			if (this.UIElement == null)
			{
				return null;
			}

			DayUIElement dayUIElement = DayNearestPoint(point);

			// Return null if we didn't find a DayUIElement.
			if (dayUIElement == null)
			{
				return null;
			}

			UIElement element = this.UIElement.ElementFromPoint(point);

			// Return null if there is no element at the point.
			if (element == null)
			{
				return null;
			}
			else if (element.GetAncestor(typeof (HeadingAreaUIElement)) != null || 
				element.GetAncestor(typeof(DayUIElement)) != null)
			{
				// Return the VisibleDay within the DayUIElement if we found its border.
				return dayUIElement.VisibleDay;
			}
			else
			{
				return null;
			}
		}
		#endregion Public Methods

		#region Protected Methods (2 Total)

		/// <summary>
		/// Called when a new UltraCalendarInfo is attached or an exsiting UltraCalendarInfo is removed from the control.
		/// </summary>
		/// <param name="newInfo">The new UltraCalendarInfo being attached (might be null).</param>
		/// <param name="oldInfo">The existing UltraCalendarInfo being detached (might be null).</param>
		protected override void OnCalendarInfoAttach(UltraCalendarInfo newInfo, UltraCalendarInfo oldInfo)
		{
			if (oldInfo != null)
			{
				oldInfo.CalendarInfoChanged -= CalendarInfoChangedEventHandler;
			}

			// Hook the new Info events.
			if (newInfo != null)
			{
				newInfo.CalendarInfoChanged += CalendarInfoChangedEventHandler;
			}

			// Reset the dirty flags.
			AllDayEventManager.Dirty = true;
			// EndCurrentEdit(true) is called on every attach or detach, so an open in-place edit
			// never outlives its CalendarInfo.
			InPlaceApptEditManager.EndCurrentEdit(true);
			timeSlotHeightDirty = true;
			dayHeaderHeightDirty = true;
			TimeSlotDescriptorAreaMetrics.HeightDirty = true;
			ResetScrollbarMetrics();

			// Dirty the child elements.
			ControlUIElement.DirtyChildElements();
		}

		/// <summary>
		/// Called when a new UltraCalendarLook is attached or an exsiting UltraCalendarLook is removed from the control.
		/// </summary>
		/// <param name="newLook">The new UltraCalendarLook being attached (might be null).</param>
		/// <param name="oldLook">The existing UltraCalendarLook being detached (might be null).</param>
		protected override void OnCalendarLookAttach(UltraCalendarLook newLook, UltraCalendarLook oldLook)
		{
			if (oldLook != null)
			{
				oldLook.CalendarLookChanged -= CalendarLookChangedEventHandler;
			}

			// Hook the new Look events.
			if (newLook != null)
			{
				newLook.CalendarLookChanged += CalendarLookChangedEventHandler;
			}

			// Set the scrollbar look style.
			if (scrollBar != null)
			{
				scrollBar.ScrollBarLook = CalendarLook.ScrollBarLook;
			}

			// Dirty the child elements.
			ControlUIElement.DirtyChildElements();
		}
		#endregion Protected Methods

		#region Private Properties

		/// <summary>
		/// The handler is created once and cached so the same instance is added and removed. A new
		/// delegate would still unhook, but this keeps one instance.
		/// </summary>
		private CalendarInfoChangedEventHandler CalendarInfoChangedEventHandler
		{
			get
			{
				if (calendarInfoChangedEventHandler == null)
				{
					calendarInfoChangedEventHandler = new CalendarInfoChangedEventHandler(CalendarInfoChanged);
				}
				return calendarInfoChangedEventHandler;
			}
		}

		private CalendarLookChangedEventHandler CalendarLookChangedEventHandler
		{
			get
			{
				if (calendarLookChangedEventHandler == null)
				{
					calendarLookChangedEventHandler = new CalendarLookChangedEventHandler(CalendarLookChanged);
				}
				return calendarLookChangedEventHandler;
			}
		}

		#endregion Private Properties

		#region Private Methods

		private void CalendarInfoChanged(object sender, CalendarInfoChangedEventArgs e)
		{
			if (IsDisposed)
			{
				return;
			}

            // Handle calendar Enabled prop changes right away.
            Infragistics.Shared.PropChangeInfo propChangeInfo = e.PropChangeInfo.FindPropId(PropertyIds.Enabled);
			// Enabled changes on date objects only need a repaint, so the layout is not dirtied
			// and the handler returns early.
			if (propChangeInfo != null)
			{
				Type type = propChangeInfo.Source.GetType();
				if (type == typeof(Day) || 
					type == typeof(Month) ||
					type == typeof(Week) || 
					type == typeof(Year) ||
					type == typeof(MonthOfYear) || 
					type == typeof (WeekOfYear) || 
					type == typeof (DayOfYear) || 
					type == typeof(DayOfMonth))
				{
					// Repaint the control.
					ControlUIElement.Invalidate();
					return;
				}
			}

			if (e.PropChangeInfo.PropId is PropertyIds)
			{
				switch ((PropertyIds)e.PropChangeInfo.PropId)
				{
					case PropertyIds.Appointments :
					case PropertyIds.Holidays :
						InPlaceApptEditManager.EndCurrentEdit(true);
						AllDayEventManager.Dirty = true;
						TimeSlotDescriptorAreaMetrics.HeightDirty = true;
						ResetScrollbarMetrics();
						ControlUIElement.DirtyChildElements();
						break;
						
					// Loading from a streamer can change everything, so the slot and header
					// heights are also recalculated along with the appointment layout.
					case PropertyIds.CalendarInfoStreamer :
						InPlaceApptEditManager.EndCurrentEdit(true);
						timeSlotHeightDirty = true;
						dayHeaderHeightDirty = true;
						AllDayEventManager.Dirty = true;
						TimeSlotDescriptorAreaMetrics.HeightDirty = true;
						ResetScrollbarMetrics();
						ControlUIElement.DirtyChildElements();
						break;

					case PropertyIds.SelectedDays :
						// SelectedDays changes made by this control are ignored so it does not
						// reload its own visible days.
						if (selectedDaysChangeTriggeredInternally)
						{
							return;
						}
						// Refresh the visible days.
						ReloadVisibleDays(true, true);
						break;

					case PropertyIds.ActiveDay :
						// Refresh the visible days.
						ReloadVisibleDays(true, true);
						break;

					default :
						ControlUIElement.DirtyChildElements();
						break;

				}
			}
			else
			{
				ControlUIElement.DirtyChildElements();
			}
		}

		private void CalendarLookChanged(object sender, CalendarLookChangedEventArgs e)
		{
			if (e.PropChangeInfo.PropId is PropertyIds)
			{
				switch ((PropertyIds)e.PropChangeInfo.PropId)
				{
					case PropertyIds.AppointmentAppearance :
						if (e.PropChangeInfo.FindPropId(FontDataPropIds.Height) != null || 
							e.PropChangeInfo.FindPropId(FontDataPropIds.Name) != null || 
							e.PropChangeInfo.FindPropId(AppearancePropIds.ImageBackground) != null ||
							e.PropChangeInfo.Trigger == null)
						{
							timeSlotHeightDirty = true;
							AllDayEventManager.Dirty = true;
						}
						ControlUIElement.DirtyChildElements();
						break;

					case PropertyIds.DayHeaderAppearance :
					case PropertyIds.TodayHeaderAppearance :
						if (e.PropChangeInfo.FindPropId(FontDataPropIds.Height) != null || 
							e.PropChangeInfo.FindPropId(FontDataPropIds.Name) != null)
						{
							dayHeaderHeightDirty = true;
						}
						ControlUIElement.DirtyChildElements();
						break;

					case PropertyIds.HolidayAppearance :
						if (e.PropChangeInfo.FindPropId(FontDataPropIds.Height) != null || 
							e.PropChangeInfo.FindPropId(FontDataPropIds.Name) != null)
						{
							AllDayEventManager.Dirty = true;
						}
						ControlUIElement.DirtyChildElements();
						break;

					case PropertyIds.AllDayEventAppearance :
						if (e.PropChangeInfo.FindPropId(FontDataPropIds.Height) != null || 
							e.PropChangeInfo.FindPropId(FontDataPropIds.Name) != null)
						{
							AllDayEventManager.Dirty = true;
						}
						ControlUIElement.DirtyChildElements();
						break;

					case PropertyIds.ScrollBarLook :
						// Only a complete replacement of ScrollBarLook is passed on. Changes to
						// its own properties leave the bar alone.
						if (e.PropChangeInfo.Trigger == null && scrollBar != null)
						{
							scrollBar.ScrollBarLook = CalendarLook.ScrollBarLook;
						}
						break;

					case PropertyIds.ViewStyle :
						dayHeaderHeightDirty = true;
						// The view style can change whether the current-time indicator is shown,
						// so its timer is started or stopped here.
						VerifyCurrentTimeIndicatorVisibility();
						ControlUIElement.DirtyChildElements();
						break;

					default:
						ControlUIElement.DirtyChildElements();
						break;
				}
			}
			else
			{
				ControlUIElement.DirtyChildElements();
			}
		}

		#endregion Private Methods

		#region Event handlers

		#region ScrollHandling

		/// <summary>
		/// Returns the handler hooked to the scroll bar's Scroll event.
		/// </summary>
		protected ScrollEventHandler ScrollHandler
		{
			get
			{
				if (scrollHandler == null)
				{
					scrollHandler = new ScrollEventHandler(OnScroll);
				}
				return scrollHandler;
			}
		}

		/// <summary>
		/// Returns the handler hooked to the scroll bar's ValueChanged event.
		/// </summary>
		protected EventHandler ScrollValueChangedHandler
		{
			get
			{
				if (scrollValueChangedHandler == null)
				{
					scrollValueChangedHandler = new EventHandler(OnScrollValueChanged);
				}
				return scrollValueChangedHandler;
			}
		}

		/// <summary>
		/// Not used.
		/// </summary>
		protected void OnScrollValueChanged(object sender, EventArgs args)
		{
		}

		/// <summary>
		/// Scrolls the time slots to the scroll bar's new value.
		/// </summary>
		protected void OnScroll(object sender, ScrollEventArgs args)
		{
			FirstVisibleTimeSlotIndex = args.NewValue;
			return;
		}
		#endregion ScrollHandling

		#endregion Event handlers
		
		#region Internal Methods

		internal int GetTimeSlotPositionInDescriptor(int timeSlotIndex)
		{
			// The index wraps every TimeSlotsPerDescriptor slots. Example: with 2 slots per
			// descriptor, index 5 is at position 1.
			if (timeSlotIndex < TimeSlotsPerDescriptor)
				return timeSlotIndex;
			else
				return timeSlotIndex % TimeSlotsPerDescriptor;
		}

		internal int GetVisibleDayWidth(int visibleDayIndex)
		{
			EnsureDayExtraWidthUpdated();

			if (visibleDays.Count > 0)
			{
				// Width is split evenly and the extra pixels are added per day, so the day widths
				// together fill DayAreaWidth. visibleDayIndex must be a valid index into
				// dayExtraWidth.
				return (DayAreaWidth / visibleDays.Count) + dayExtraWidth[visibleDayIndex];
			}
			else
			{
				// With no visible days the whole day area is returned as one width, and this also
				// avoids dividing by zero.
				return DayAreaWidth;
			}
		}

		internal int GetWidthOfPreceedingVisibleDays(int currentVisibleDayIndex)
		{
			EnsureDayExtraWidthUpdated();

			int value = 0;
			// The sum is rebuilt on every call, so the cost grows with the index, and each step
			// calls GetVisibleDayWidth again.
			for (int j = 0; j < currentVisibleDayIndex; j++)
			{
				value += GetVisibleDayWidth(j);
			}
			return value;
		}

		internal void ConfigureScrollBar()
		{
			if (NeedScrollBar)
			{
				// Newly created bars force a metrics reset so the block below fills in their range
				// and value straight away.
				if (scrollBar == null)
				{
					scrollBar = new ScrollBarInfo(this, System.Windows.Forms.Orientation.Vertical, Appearances);
					scrollBar.ScrollBarLook = CalendarLook.ScrollBarLook;
					scrollBar.Scroll += ScrollHandler; 
					scrollBar.ValueChanged += ScrollValueChangedHandler; 
					scrollBar.SmallChange = 1;
					// Without this call a new bar would keep its default range until some later
					// reset.
					this.ResetScrollbarMetrics();
				}

				// The metrics are rebuilt only after ResetScrollbarMetrics has set the flag. The
				// flag is cleared at the end, so this runs once per reset.
				if (resetScrollBarMetrics)
				{
					// LargeChange pages by a fixed number of slots for each interval. 5-minute
					// slots page 12 (one hour), 15-minute slots page 4 (one hour), 30-minute slots
					// page 2, and 60-minute slots page 4 (four hours). Any other interval keeps
					// the previous LargeChange.
					switch (timeSlotInterval)
					{
						case TimeSlotInterval.FiveMinutes:
							this.scrollBar.LargeChange = 12;
							break;
						case TimeSlotInterval.SixMinutes:
							this.scrollBar.LargeChange = 10;
							break;
						case TimeSlotInterval.TenMinutes:
							this.scrollBar.LargeChange = 6;
							break;
						case TimeSlotInterval.FifteenMinutes:
						case TimeSlotInterval.SixtyMinutes:
							this.scrollBar.LargeChange = 4;
							break;
						case TimeSlotInterval.ThirtyMinutes:
							this.scrollBar.LargeChange = 2;
							break;
					}

					// The range is set before the index is clamped and assigned, so the Value
					// assigned below is always inside the new maximum.
					scrollBar.Initialize(0, LargestAllowableFirstVisibleTimeSlotIndex, scrollBar.SmallChange, scrollBar.LargeChange);

					if (FirstVisibleTimeSlotIndex > LargestAllowableFirstVisibleTimeSlotIndex)
					{
						FirstVisibleTimeSlotIndex = LargestAllowableFirstVisibleTimeSlotIndex;
					}

					scrollBar.Value = FirstVisibleTimeSlotIndex;

					resetScrollBarMetrics = false;
				}
			}
			else if (scrollBar != null)
			{
				// First remove our events
				scrollBar.Scroll -= ScrollHandler;
				scrollBar.ValueChanged -= ScrollValueChangedHandler;
				scrollBar.Dispose();
				scrollBar = null;
			}
		}

		internal void ResetScrollbarMetrics()
		{
			resetScrollBarMetrics = true;
		}

		internal Size MeasureString(AppearanceData appearance, Font font, string stringToMeasure)
		{
			Graphics graphics = DrawUtility.GetCachedGraphics(this);
			Font fontToMeasure;
			bool disposeOfFont;

			if (font != null)
			{
				fontToMeasure = font;
				disposeOfFont = false;
			}
			else
			{
				// A font made from the appearance belongs to this method and is disposed after
				// measuring. A passed-in font or this.Font is never disposed here.
				fontToMeasure = appearance.CreateFont(Font);

				if (fontToMeasure == null)
				{
					disposeOfFont = false;
					fontToMeasure = this.Font;
				}
				else
				{
					disposeOfFont = true;
				}
			}

			Size stringSize;
			SizeF stringMeasureSize = graphics.MeasureString(stringToMeasure, fontToMeasure);
			// The measured size is rounded up so text fitted to it is not clipped by a fraction of
			// a pixel.
			stringSize = new Size((int)System.Math.Ceiling(stringMeasureSize.Width), (int)System.Math.Ceiling(stringMeasureSize.Height));

			DrawUtility.ReleaseCachedGraphics(graphics);

			if (disposeOfFont)
			{
				fontToMeasure.Dispose();
			}

			return stringSize;
		}

		internal bool IsDateTimeInSelectedTimeSlotRange(DateTime dateTime)
		{
			// Both ends of the range are inclusive.
			if (dateTime < SelectedTimeSlotRange.StartDateTime || dateTime > SelectedTimeSlotRange.EndDateTime)
			{
				return false;
			}
			else
			{
				return true;
			}
		}

		internal bool DisplayAppointmentInAllDayEventArea(Appointment appointment)
		{
			if (appointment.AllDayEvent == true)
			{
				return true;
			}

			TimeSpan timeSpan = appointment.EndDateTime - appointment.StartDateTime;
			// Timed appointments longer than a full day are shown in the all-day area as well.
			// Exactly 24 hours is not more than one day, so it stays in the time slots.
			return (timeSpan.TotalDays > 1);
		}

		internal UIElement GetUIElementFromAppointment(Appointment appointment, DateTime date)
		{
			DayAreaUIElement timeSlotDayAreaUIElement = ControlUIElement.GetDescendant( typeof(DayAreaUIElement) ) as DayAreaUIElement;
			DayUIElement dayUIElement = null;
			AppointmentUIElement timeSlotAppointmentUIElement = null;

			for (int i = 0; i < timeSlotDayAreaUIElement.ChildElements.Count; i++)
			{
				dayUIElement = timeSlotDayAreaUIElement.ChildElements[i] as DayUIElement;
				if (dayUIElement != null)
				{
					if (dayUIElement.Date.Date == date)
					{
						for (int j = 0; j < dayUIElement.ChildElements.Count; j++)
						{
							timeSlotAppointmentUIElement = dayUIElement.ChildElements[j] as AppointmentUIElement;
							if (timeSlotAppointmentUIElement != null && timeSlotAppointmentUIElement.Appointment.Equals(appointment) == true)
								return timeSlotAppointmentUIElement;
						}
					}
				}
			}

			AllDayEventAreaUIElement allDayEventAreaUIElement = ControlUIElement.GetDescendant( typeof(AllDayEventAreaUIElement) ) as AllDayEventAreaUIElement;
			AllDayEventUIElement allDayEventUIElement = null;

			for (int i = 0; i < allDayEventAreaUIElement.ChildElements.Count; i++)
			{
				allDayEventUIElement = allDayEventAreaUIElement.ChildElements[i] as AllDayEventUIElement;
				if (allDayEventUIElement != null && allDayEventUIElement.AllDayEvent.Equals(appointment) == true)
					return allDayEventUIElement;
			}	
			
			return null;
		}

		internal int GetStartingTimeSlotIndexForAppointmentOnDate(Appointment appointment, DateTime date)
		{
			// An appointment that began on an earlier date starts at the first slot of this date.
			if (appointment.StartDateTime.Date != date)
				return 0;

			return TimeSlots.GetTimeSlotFromTime(appointment.StartDateTime);
		}

		internal int GetEndingTimeSlotIndexForAppointmentOnDate(Appointment appointment, DateTime date)
		{
			// If the appointment continues past this date, it fills the day through the last slot.
			if (appointment.EndDateTime.Date != date)
				return TotalTimeSlots - 1;

			// Without this case a zero-length appointment would step back a minute into the slot
			// before its start.
			if (appointment.StartDateTime == appointment.EndDateTime)
			{
				// zero duration appointment.  Allow to span one time slot.
				return TimeSlots.GetTimeSlotFromTime(appointment.EndDateTime);
			}

			// Returns too late a time slot index when appointment ends just after given time slot index.  Subtract a minute.
			return TimeSlots.GetTimeSlotFromTime(appointment.EndDateTime.AddMinutes(-1));
		}

		internal DateTime GetStartingDateTimeForAppointmentOnDay(Appointment appointment, DateTime date)
		{
			if (appointment.StartDateTime.Date != date)
				return UltraCalendarInfo.ForceEarliestTimeOfDay(date);

			return appointment.StartDateTime;
		}

		internal DateTime GetEndingDateTimeForAppointmentOnDay(Appointment appointment, DateTime date)
		{
			if (appointment.EndDateTime.Date != date)
				return UltraCalendarInfo.ForceLatestTimeOfDay(date);

			return appointment.EndDateTime;
		}

		internal bool ScrollAppointmentIntoView(Appointment appointment, DateTime date)
		{
			// Don't adjust anything if we're dealing with all-day events.
			if (DisplayAppointmentInAllDayEventArea(appointment) == true)
			{
				return false;
			}

			int startingTimeSlotIndexForAppointmentOnDay = GetStartingTimeSlotIndexForAppointmentOnDate(appointment, date);
			if (startingTimeSlotIndexForAppointmentOnDay < firstVisibleTimeSlotIndex ||
				startingTimeSlotIndexForAppointmentOnDay > LastVisibleTimeSlotIndex)
			{
				FirstVisibleTimeSlotIndex = Math.Min(LargestAllowableFirstVisibleTimeSlotIndex, startingTimeSlotIndexForAppointmentOnDay); 
				return true;
			}

			return false;
		}

		internal void ScrollBy(int numberOfTimeSlots)
		{
			int originalFirstVisibleTimeSlotIndex = FirstVisibleTimeSlotIndex;
			FirstVisibleTimeSlotIndex += numberOfTimeSlots;

			// If we actually moved the scrollbar then reset its metrics.
			if (FirstVisibleTimeSlotIndex != originalFirstVisibleTimeSlotIndex)
			{
				ResetScrollbarMetrics();
			}
		}

		internal bool IsAppointmentInView(Appointment appointment, DateTime date)
		{
			// Don't adjust anything if we're dealing with all-day events.
			if (DisplayAppointmentInAllDayEventArea(appointment) == true)
			{
				return true;
			}

			int startingTimeSlotIndexForAppointmentOnDay = GetStartingTimeSlotIndexForAppointmentOnDate(appointment, date);
			return startingTimeSlotIndexForAppointmentOnDay >= firstVisibleTimeSlotIndex && startingTimeSlotIndexForAppointmentOnDay <= LastVisibleTimeSlotIndex; 
		}

		internal void HideAppointmentToolTip()
		{
			if (toolTip != null)
			{
				toolTip.Hide();
				toolTip.Dispose();
				toolTip = null;
			}
		}

		internal void DisplayAppointmentToolTip(Appointment appointment, Rectangle displayRect)
		{
			// No tooltip is shown during an appointment drag or an in-place edit.
			if (appointmentDragData != null)
			{
				return;
			}

			if (InPlaceApptEditManager.EditIsPending || InPlaceApptEditManager.EditInProgress)
			{
				return;
			}

			string toolTipText = GetAppointmentToolTipText(appointment);
			BeforeAppointmentToolTipDisplayedEventArgs e = new BeforeAppointmentToolTipDisplayedEventArgs(appointment, toolTipText);
			FireEvent(DayViewEventIds.BeforeAppointmentToolTipDisplayed, e);

			// Handlers of BeforeAppointmentToolTipDisplayed can cancel the tooltip or change its
			// text before it is shown.
			if (e.Cancel == true)
			{
				return;
			}

			ToolTip.ToolTipText = e.ToolTipText;
			ToolTip.BackColor = SystemColors.Info;
			ToolTip.ForeColor = SystemColors.InfoText;
			ToolTip.InitialDelay = 750;
			// An AutoPopDelay of 0 is assigned so the tooltip stays up until
			// HideAppointmentToolTip hides it.
			ToolTip.AutoPopDelay = 0;
			ToolTip.BorderStyle = ToolTipBorderStyle.FixedSingle;
			
			try
			{
				// Protect us against an invalid cast.
				ToolTip.Owner = this.FindForm();
			}
			catch
			{}

			// The tooltip is given the font and the local copy is disposed right away, so this
			// relies on the Font setter not keeping that instance.
			Font toolTipTextFont = new Font(AppointmentUIElement.FONT_NAME, AppointmentUIElement.FONT_SIZE);
			ToolTip.Font = toolTipTextFont;
			toolTipTextFont.Dispose();

			// displayRect is in client coordinates, so it is converted to screen coordinates
			// before Show.
			Point toolTipPoint = this.PointToScreen(new Point(displayRect.X, displayRect.Y));
			displayRect.X = toolTipPoint.X;
			displayRect.Y = toolTipPoint.Y;

			ToolTip.Show(displayRect);
		}

		internal bool IsStateActive(UltraDayViewState state)
		{
			// A state counts as active only if all of its flag bits are set in CurrentState.
			return ((this.CurrentState & state) == state);
		}

		internal TimeSlotUIElement TimeSlotNearestPoint(Point point, bool restrictPointToTimeSlotArea)
		{
			// Get a reference to the day area.
			DayAreaUIElement timeSlotDayAreaUIElement = ControlUIElement.GetDescendant( typeof(DayAreaUIElement) ) as DayAreaUIElement;

			// Return null if we didn't find a DayAreaUIElement.
			if (timeSlotDayAreaUIElement == null)
			{
				return null;
			}

			// Get the Day nearest to the provided point.
			DayUIElement dayUIElement = DayNearestPoint(point);

			// Return null if we didn't find a DayUIElement.
			if (dayUIElement == null)
			{
				return null;
			}

			if (restrictPointToTimeSlotArea == true)
			{
				// In multi-day mode, the DayAreaUIElement isn't as wide as this, so we will take this 
				// factor into account so that when checking point inclusion below we always match correctly.
				Rectangle nonBorderRectangle = ControlUIElement.RectInsideBorders;

				// Also take this factor into account - if there is a scrollbar the DayUIElement will be wider, so account for
				// that here as well.
				nonBorderRectangle.Width -= this.ScrollBarWidth;

				nonBorderRectangle.Y = timeSlotDayAreaUIElement.RectInsideBorders.Y;
				nonBorderRectangle.Height = timeSlotDayAreaUIElement.RectInsideBorders.Height;

				// Return null if the point is not found inside the non-border rectangle.
				if (nonBorderRectangle.Contains(point) == false)
				{
					return null;
				}
			}

			// Local variable where we can keep track of our position and return the appropriate TimeSlotUIElement.
			int remainingTimeSlots = -1;
			
			// Iterate over the child elements of the DayUIElement.
			for (int i = 0; i < dayUIElement.ChildElements.Count; i++)
			{
				if (dayUIElement.ChildElements[i].GetType() == typeof(TimeSlotUIElement))
				{
					remainingTimeSlots++;

					// Only look at the first element because the second 
					// element might have a different rectangle height.
					if (remainingTimeSlots == 0)
					{
						if (point.Y < dayUIElement.ChildElements[i].Rect.Top)
						{
							// Nearest TimeSlot is the first TimeSlot in the day.
							return dayUIElement.ChildElements[i] as TimeSlotUIElement;
						}
					}

					// Look at the last visible time slot.
					if (remainingTimeSlots == TotalVisibleTimeSlots - 1)
					{
						// We've examined all of the TimeSlots in the DayUIElement already, and found that the 
						// point is below the DayUIElement.
						if (point.Y > dayUIElement.ChildElements[i].Rect.Bottom)
						{
							// Nearest TimeSlot to the DayUIElement is the last TimeSlot in the DayUIElement.
							return dayUIElement.ChildElements[i] as TimeSlotUIElement;
						}
					}

					if (point.Y >= dayUIElement.ChildElements[i].Rect.Top && point.Y <= dayUIElement.ChildElements[i].Rect.Bottom)
					{
						// Nearest TimeSlot is the exact TimeSlot found.
						return dayUIElement.ChildElements[i] as TimeSlotUIElement;
					}
				}
			}

			// Null means the point fell between slots or the day has no time slots.
			return null;
		}

		private void GetVisibleApptAndSlotMinutes(Appointment appointment, ref int slotMinutes, ref int apptMinutes)
		{
			// Uses the date saved for positioning child elements, not a parameter, so this is only
			// meaningful while elements for that date are laid out.
			DateTime date = childElementsPositioningDate;
			int startTimeSlotIndex = Math.Max(GetStartingTimeSlotIndexForAppointmentOnDate(appointment, date), this.FirstVisibleTimeSlotIndex);
			int endTimeSlotIndex = Math.Min(GetEndingTimeSlotIndexForAppointmentOnDate(appointment, date), this.LastVisibleTimeSlotIndex);

			// The slot indexes are used to index TimeSlots below, so a negative index returns
			// early and leaves both ref values as the caller passed them.
			if (startTimeSlotIndex < 0 || endTimeSlotIndex < 0)
				return;

			DateTime startingDateTime = GetStartingDateTimeForAppointmentOnDay(appointment, date);
			if (startingDateTime < TimeSlots[startTimeSlotIndex].GetStartDateTimeOnDate(date))
				startingDateTime = TimeSlots[startTimeSlotIndex].GetStartDateTimeOnDate(date);

			DateTime endingDateTime = GetEndingDateTimeForAppointmentOnDay(appointment, date);
			if (endingDateTime > TimeSlots[endTimeSlotIndex].GetEndDateTimeOnDate(date))
				endingDateTime = TimeSlots[endTimeSlotIndex].GetEndDateTimeOnDate(date);

			TimeSpan timeSpan;
			timeSpan = endingDateTime - startingDateTime;
			// Start and end are clamped to the visible slot range first, so this counts only the
			// minutes the appointment covers inside the visible slots.
			apptMinutes = Convert.ToInt32(timeSpan.TotalMinutes);
			// Slot minutes are one less than the full span so they compare with appointment
			// minutes that end a minute early. Example: three visible 30-minute slots give (2 + 1)
			// * 30 - 1 = 89.
			slotMinutes = (int)((endTimeSlotIndex - startTimeSlotIndex) + 1) * (int)this.TimeSlotInterval - 1;
		}

		private void DoAppointmentDoubleClick(Appointment appointment)
		{
			if (AutoAppointmentDialog)
			{
				// Fixes Q153501.
				this.InPlaceApptEditManager.EndCurrentEdit(true);

				CalendarInfo.DisplayAppointmentDialog(appointment);
			}
		}

		internal void StartCurrentTimeIndicatorTimer()
		{
			if (currentTimeIndicatorTimer == null)
			{
				currentTimeIndicatorTimer = Utilities.CreateTimer();
				currentTimeIndicatorTimer.Interval = 50;
				currentTimeIndicatorTimer.Enabled = true;

				currentTimeIndicatorTimer.Tick += new EventHandler(OnCurrentTimeIndicatorTimerTick);
			}
		}

		internal void StopCurrentTimeIndicatorTimer()
		{
			if (currentTimeIndicatorTimer != null)
			{
				currentTimeIndicatorTimer.Tick -= new EventHandler(OnCurrentTimeIndicatorTimerTick);
				// The timer is unhooked, stopped, disposed and dropped here, and the tick handler
				// checks for null to ignore any stray tick.
				currentTimeIndicatorTimer.Enabled = false;
				currentTimeIndicatorTimer.Dispose();
				currentTimeIndicatorTimer = null;
			}
		}

		private void OnCurrentTimeIndicatorTimerTick(object sender, EventArgs e)
		{
			if (IsDisposed || Disposing || currentTimeIndicatorTimer == null)
			{
				return;
			}

			if (this.UIElement == null)
			{
				return;
			}

			if (HideTimeSlotDescriptorArea)
			{
				return;
			}

			TimeSlotDescriptorAreaContainerUIElement timeSlotDescriptorAreaContainerUIElement = this.UIElement.GetDescendant(typeof(TimeSlotDescriptorAreaContainerUIElement)) as TimeSlotDescriptorAreaContainerUIElement;

			if (timeSlotDescriptorAreaContainerUIElement == null)
			{
				return;
			}

			TimeSlotDescriptorAreaUIElement timeSlotDescriptorAreaUIElement = null;
			foreach (UIElement childElement in timeSlotDescriptorAreaContainerUIElement.ChildElements)
			{
				timeSlotDescriptorAreaUIElement = childElement as TimeSlotDescriptorAreaUIElement;
				if (timeSlotDescriptorAreaUIElement != null && timeSlotDescriptorAreaUIElement.IsMainTimeSlotDescriptorAreaElement == true)
				{
					timeSlotDescriptorAreaUIElement.DirtyChildElements(true);
					break;
				}
			}

			// The timer starts at 50 ms so the first tick repaints almost at once, then realigns
			// to the next minute boundary. Example: at 10:15:42 the next interval is (60 - 42) *
			// 1000 = 18000 ms, after which every tick is 60000 ms so the indicator moves on each
			// whole minute.
			if (currentTimeIndicatorTimer.Interval == 50)
			{
				// DateTime.Now.Second is 0 to 59, so this interval is between 1000 and 60000 ms
				// and never zero.
				currentTimeIndicatorTimer.Interval = (60 - DateTime.Now.Second) * 1000;
			}
			else if (currentTimeIndicatorTimer.Interval != 60000)
			{
				currentTimeIndicatorTimer.Interval = 60000;
			}
		}

		internal void VerifyCurrentTimeIndicatorVisibility()
		{
			if (HideTimeSlotDescriptorArea == true || CurrentTimeIndicatorVisibleResolved == false)
			{
				StopCurrentTimeIndicatorTimer();
			}
			else
			{
				StartCurrentTimeIndicatorTimer();
			}
		}

		private void ClearSelections(bool repaint, bool clearTimeSlotSelections, bool clearVisibleDaySelections, bool clearAppointmentSelections, bool clearHolidaySelections)
		{
			// Each selection kind is cleared and repainted only if it is non-empty, so repeated
			// calls cause no repaints.
			if (clearVisibleDaySelections && this.SelectedVisibleDays.Count > 0)
			{
				this.SelectedVisibleDays.Clear();
                if (repaint)
                {
                    ControlUIElement.GetDescendant(typeof(HeadingAreaUIElement)).Invalidate(true);
                }
			}

			if (clearAppointmentSelections)
			{
				// Fixes Q145889.
				this.InPlaceApptEditManager.EndCurrentEdit(true);

				if (this.CalendarInfo.SelectedAppointments.Count > 0)
				{
					this.CalendarInfo.SelectedAppointments.Clear();

					if (repaint)
					{
						// Repaint day area since old selected appointments are out of list, we cannot repaint them individually
						// if further modification will be applied to the selected list.
						ControlUIElement.GetDescendant(typeof(DayAreaUIElement)).Invalidate(true);
					}
				}
			}

			if (clearTimeSlotSelections)
			{
				if (selectedTimeSlotRange != null)
				{
					selectedTimeSlotRange = null;
					if (repaint)
					{
						// Repaint day area.
						ControlUIElement.GetDescendant(typeof(DayAreaUIElement)).Invalidate(true);
					}
				}
			}

			if (clearHolidaySelections)
			{
				if (this.CalendarInfo.SelectedHolidays.Count > 0)
				{
					this.CalendarInfo.SelectedHolidays.Clear();
					if (repaint)
					{
						// Repaint day area.
						ControlUIElement.GetDescendant(typeof(DayAreaUIElement)).Invalidate(true);
					}
				}
			}
		}

		private DayUIElement DayNearestPoint(Point point)
		{
			// Get a reference to the day area.
			DayAreaUIElement timeSlotDayAreaUIElement = ControlUIElement.GetDescendant( typeof(DayAreaUIElement) ) as DayAreaUIElement;

			// If we found the timeslot area, loop through its children until we find the nearest DayUIElement.
			if (timeSlotDayAreaUIElement != null)
			{
				DayUIElement dayUIElement = null;
				for (int i = 0; i < timeSlotDayAreaUIElement.ChildElements.Count; i++)
				{
					dayUIElement = timeSlotDayAreaUIElement.ChildElements[i] as DayUIElement;

					if (dayUIElement != null)
					{
						// Remember, the effective rect of the day UI element accounts for the appropriate day width inclusion.
						if (i == 0)
						{
							// If this is the first day we're examining.
							if (point.X < dayUIElement.Rect.Left)
							{
								return dayUIElement as DayUIElement;
							}
						}

						if (i == timeSlotDayAreaUIElement.ChildElements.Count - 1)
						{
							// If this is the last day we're examining.
							if (point.X > dayUIElement.Rect.Right)
							{
								return dayUIElement as DayUIElement;
							}
						}

						if (dayUIElement.IsXCoordinateInElement(point.X))
						{
							// If the X coordinate is within the rectangle.
							return dayUIElement as DayUIElement;
						}
					}
				}
			}

			return null;
		}

		private void DragAppointments(MouseMessageInfo msginfo)
		{
			// Hide the tooltip being shown.
			HideAppointmentToolTip();

			bool dragAppointmentIntoAllDayEventArea = false;

			// Get a reference to the All-Day Event Area of the UltraDayView.
			AllDayEventAreaUIElement allDayEventAreaUIElement = 
				ControlUIElement.GetDescendant( typeof(AllDayEventAreaUIElement) ) as AllDayEventAreaUIElement;

			// Determine whether we're over the All-Day Events Area of the UltraDayView.
			if (allDayEventAreaUIElement != null)
			{
				if (allDayEventAreaUIElement.PointInElement(new Point(msginfo.X, msginfo.Y)) == true)
				{
					dragAppointmentIntoAllDayEventArea = true;
				}
			}

			if (dragAppointmentIntoAllDayEventArea == true)
			{
				DragAppointmentsIntoAllDayEventArea(msginfo);
			}
			else
			{
				DragAppointmentsToTimeSlot(msginfo);
			}
		}
		#endregion Internal Methods
	}
}
