using System;
using System.Drawing;
using System.Windows.Forms;
using System.Runtime.Serialization.Formatters.Soap;
using System.Resources;
using Infragistics.Win;
using Infragistics.Win.UltraWinSchedule;
using Infragistics.Win.UltraWinSchedule.DayView;
using Infragistics.Shared.Serialization;
using Infragistics.Win.UltraWinSchedule.Serializer;

namespace Infragistics.Win.UltraWinSchedule.DayView
{
    /// <summary>
    /// Summary description for TimeSlotUIElement.
    /// </summary>
    public class TimeSlotUIElement : UIElement
    {
        #region Member Variables

        private int timeSlotIndex;
        private bool isFirstTimeSlot;
        private bool inFirstVisibleDay;

        /// <summary>
        /// The last mouse button that was pressed down. This variable is used
        /// to determine whether the user requested a double click via the mouse.
        /// </summary>
        private System.Windows.Forms.MouseButtons lastMouseDownButton = MouseButtons.None;
        #endregion Member Variables

        internal static readonly int COLOR_BAR_WIDTH = 6;

        #region Constructor

        public TimeSlotUIElement(UIElement parent,
            int timeSlotIndex,
            bool isFirstTimeSlot,
            bool inFirstVisibleDay)
            : base(parent)
        {
            // save variables locally
            this.timeSlotIndex = timeSlotIndex;
            this.isFirstTimeSlot = isFirstTimeSlot;
            this.inFirstVisibleDay = inFirstVisibleDay;

            // PrimaryContext must follow timeSlotIndex. The setter re-assigns it whenever the
            // index changes.
            this.PrimaryContext = this.DayView.TimeSlots[timeSlotIndex];
        }
        #endregion Constructor

        #region DrawBorders

        protected override void DrawImageBackground(ref UIElementDrawParams drawParams)
        {
            AppearanceData appData = new AppearanceData();
            AppearancePropFlags flags = AppearancePropFlags.Image;
            this.InitAppearance(ref appData, ref flags);

            // The base image background is drawn only when the image flag comes back fully
            // consumed. If any appearance still leaves it requested, nothing is drawn.
            if (flags == 0)
                base.DrawImageBackground(ref drawParams);
        }

        protected override void DrawBorders(ref UIElementDrawParams drawParams)
		{
			// the borders are drawn in the DrawForeground method
		}

        protected override void InitAppearance(ref AppearanceData appearance, ref AppearancePropFlags requestedProps)
        {
            bool adjustBorderColor = (requestedProps & AppearancePropFlags.BorderColor) == AppearancePropFlags.BorderColor;

            // In each branch the merge order sets priority. The more specific appearances go
            // first, then the built-in defaults, and the control-wide appearance is merged last,
            // so it only fills properties still requested.
            if (this.IsSelected == true)
            {
                if (this.DayView.HasSelectedTimeSlotAppearance == true)
                    // merge the relevant properties from the day view's selected time slot appearance...
                    this.DayView.SelectedTimeSlotAppearance.MergeData(ref appearance, ref requestedProps);

                if (this.TimeSlot.HasSelectedAppearance == true)
                    // merge the relevant properties from the selected time slot appearance...
                    this.TimeSlot.SelectedAppearance.MergeData(ref appearance, ref requestedProps);

                // The defaults are applied before the DayView appearance. That lets the selection
                // and working-hour colours win over the control's general BackColor.
                this.GetDefaultAppearancePropertyValues(ref appearance, ref requestedProps, adjustBorderColor);

                if (this.DayView.HasAppearance == true)
                    // merge the relevant properties from the day view's appearance...
                    this.DayView.Appearance.MergeData(ref appearance, ref requestedProps);
            }
            else
            {
                bool bIsInWorkingDay = this.IsInWorkingHour;

                if (bIsInWorkingDay == true)
                {
                    if (this.TimeSlot.HasWorkingHourAppearance == true)
                        // merge the relevant properties from the working hour appearance...
                        this.TimeSlot.WorkingHourAppearance.MergeData(ref appearance, ref requestedProps);

                    if (this.DayView.HasWorkingHourTimeSlotAppearance == true)
                        // merge the relevant properties from the day view's working hour appearance...
                        this.DayView.WorkingHourTimeSlotAppearance.MergeData(ref appearance, ref requestedProps);

                    this.GetDefaultAppearancePropertyValues(ref appearance, ref requestedProps, adjustBorderColor);

                    if (this.DayView.HasAppearance == true)
                        // merge the relevant properties from the day view's appearance...
                        this.DayView.Appearance.MergeData(ref appearance, ref requestedProps);
                }
                else
                {
                    if (this.TimeSlot.HasNonWorkingHourAppearance == true)
                        // merge the relevant properties from the day view's hours day appearance...
                        this.TimeSlot.NonWorkingHourAppearance.MergeData(ref appearance, ref requestedProps);

                    if (this.DayView.HasNonWorkingHourTimeSlotAppearance == true)
                        // merge the relevant properties from the day view's off hours appearance...
                        this.DayView.NonWorkingHourTimeSlotAppearance.MergeData(ref appearance, ref requestedProps);

                    this.GetDefaultAppearancePropertyValues(ref appearance, ref requestedProps, adjustBorderColor);

                    if (this.DayView.HasAppearance == true)
                        // merge the relevant properties from the day view's appearance...
                        this.DayView.Appearance.MergeData(ref appearance, ref requestedProps);
                }
            }

            base.InitAppearance(ref appearance, ref requestedProps);
        }

        private void GetDefaultAppearancePropertyValues(ref AppearanceData appearance, ref AppearancePropFlags requestedProps, bool adjustBorderColor)
        {
            bool bIsSelected = this.IsSelected;
            bool bIsInWorkingDay = this.IsInWorkingHour;

            // set the gradient style to vertical by default
            // Check to see if we are using the default background gradient
            if ((requestedProps & AppearancePropFlags.BackGradientStyle) ==
                AppearancePropFlags.BackGradientStyle)
            {
                // We are using the default gradient so check to see if the property
                // has been set by the end user
                if (!appearance.HasPropertyBeenSet(AppearancePropFlags.BackGradientStyle))
                {
                    // The default Vertical setting is being used so 
                    appearance.BackGradientStyle = GradientStyle.Vertical;
                    // Once the flag is cleared, later merges can no longer override the vertical
                    // gradient.
                    requestedProps = requestedProps & ~AppearancePropFlags.BackGradientStyle;
                }
            }

            // need to clear out image by default
			if ((requestedProps & AppearancePropFlags.Image) !=
				0)
			{
				// The image flag is cleared without setting a value, so none of the merges that
				// follow can supply a background image here.
				requestedProps = requestedProps & ~AppearancePropFlags.Image;
			}

            // Now that we have the effecting appearance, we will set up the default colors
            if (this.DayView.CalendarLook.ViewStyle == ViewStyle.Standard)
            {
                if (bIsSelected)
                {
                    if ((requestedProps & AppearancePropFlags.BackColor) ==
                        AppearancePropFlags.BackColor)
                    {
                        if ( ! appearance.HasPropertyBeenSet(AppearancePropFlags.BackColor))
                        {
                            appearance.BackColor = Color.MidnightBlue;

                            requestedProps = requestedProps & ~AppearancePropFlags.BackColor;
                        }
                    }
                }
                else
                {
                    if (bIsInWorkingDay)
                    {
                        if ((requestedProps & AppearancePropFlags.BackColor) ==
                            AppearancePropFlags.BackColor)
                        {
                            if ( ! appearance.HasPropertyBeenSet(AppearancePropFlags.BackColor))
                            {
                                appearance.BackColor = Color.FromArgb(255, 255, 191);

                                requestedProps = requestedProps & ~AppearancePropFlags.BackColor;
                            }
                        }
                    }
                    else
                    {
                        if ((requestedProps & AppearancePropFlags.BackColor) ==
                            AppearancePropFlags.BackColor)
                        {
                            if ( ! appearance.HasPropertyBeenSet(AppearancePropFlags.BackColor))
                            {
                                appearance.BackColor = Color.FromArgb(181, 181, 0);

                                requestedProps = requestedProps & ~AppearancePropFlags.BackColor;
                            }
                        }
                    }
                }
            }
            else if (this.DayView.CalendarLook.ViewStyle == ViewStyle.Office2003)
            {
                if (bIsSelected == true)
                {
                    if ((requestedProps & AppearancePropFlags.BackColor) == AppearancePropFlags.BackColor)
                    {
                        if (!appearance.HasPropertyBeenSet(AppearancePropFlags.BackColor))
                        {
                            appearance.BackColor = SystemColors.Highlight;
                            requestedProps = requestedProps & ~AppearancePropFlags.BackColor;
                        }
                    }
                }
                else
                {
                    if (bIsInWorkingDay == true)
                    {
                        if ((requestedProps & AppearancePropFlags.BackColor) == AppearancePropFlags.BackColor)
                        {
                            if (!appearance.HasPropertyBeenSet(AppearancePropFlags.BackColor))
                            {
                                appearance.BackColor = Outlook2003Colors.WorkingHourTimeSlotBackColor;
                                requestedProps = requestedProps & ~AppearancePropFlags.BackColor;
                            }
                        }
                    }
                    else
                    {
                        if ((requestedProps & AppearancePropFlags.BackColor) == AppearancePropFlags.BackColor)
                        {
                            if (!appearance.HasPropertyBeenSet(AppearancePropFlags.BackColor))
                            {
                                appearance.BackColor = Outlook2003Colors.NonWorkingHourTimeSlotBackColor;
                                requestedProps = requestedProps & ~AppearancePropFlags.BackColor;
                            }
                        }
                    }
                }

                // Border colour is also resolved when the caller asked for it at entry, even if an
                // earlier merge has already cleared the flag. That way the intra-hour adjustment
                // below still runs.
                if (((requestedProps & AppearancePropFlags.BorderColor) == AppearancePropFlags.BorderColor) || adjustBorderColor == true)
                {
                    if (!appearance.HasPropertyBeenSet(AppearancePropFlags.BorderColor))
                    {
                        appearance.BorderColor = bIsInWorkingDay ? Outlook2003Colors.WorkingHourTimeSlotBorderColor : Outlook2003Colors.NonWorkingHourTimeSlotBorderColor;
                        requestedProps = requestedProps & ~AppearancePropFlags.BorderColor;
                    }

                    // Slots that do not start on the hour get the intra-hour variant of whatever
                    // border colour was resolved.
                    if (this.TimeSlot.StartTime.Minute != 0)
                        appearance.BorderColor = Outlook2003Colors.GetIntraHourTimeSlotBorderColor(appearance.BorderColor);
                }
            }
        }
        #endregion DrawBorders

        #region IsInWorkingHour
        private bool IsInWorkingHour
        {
            get
            {
                // create a dummy DateTime with dummy values so we only need to 
                // compare the Hour and Minutes values part of the DateTime
                DateTime date1 = new DateTime(1, 1, 1, this.TimeSlot.StartTime.Hour, this.TimeSlot.StartTime.Minute, 0);

                // The date comes from the parent's DateTime context, so this element must sit
                // under a parent that supplies one, or the cast fails.
                DateTime timeSlotDateTime = (DateTime)this.Parent.GetContext(typeof(DateTime));

                DayOfWeek setting = DayView.CalendarInfo.DaysOfWeek[timeSlotDateTime.DayOfWeek];

                // create a dummy DateTime with dummy values so we only need to 
                // compare the Hour and Minutes values part of the DateTime
                DateTime workDayStartTime = new DateTime(1, 1, 1, setting.WorkDayStartTime.Hour, setting.WorkDayStartTime.Minute, 0);

                // create a dummy DateTime with dummy values so we only need to 
                // compare the Hour and Minutes values part of the DateTime
                DateTime workDayEndTime = new DateTime(1, 1, 1, setting.WorkDayEndTime.AddMinutes(-1).Hour, setting.WorkDayEndTime.AddMinutes(-1).Minute, 0);

                // check to see if the TimeSlot is in a working day
                if (setting.IsWorkDay == false)
                {
                    return false;
                }
                else if (date1 >= workDayStartTime && date1 <= workDayEndTime)
                {
                    return true;
                }
                else
                {
                    return false;
                }
            }
        }

        #endregion IsInWorkingHour

        #region DrawForeground
		/// <summary>
		/// Draw the borders individually in order to set their attributes exactly as we desire.
		/// </summary>
		/// <param name="drawParams">Paint context.</param>
        protected override void DrawForeground(ref UIElementDrawParams drawParams)
        {
            System.Drawing.Color timeSlotBorderColor = Color.Empty;
            System.Drawing.Pen timeSlotBorderPen = null;
            System.Drawing.Pen pen = null;

            // Declare an AppearanceData to put our resolved properties in
            AppearanceData appearance = new AppearanceData();
            AppearancePropFlags flags = AppearancePropFlags.BorderColor;

            // Resolve the time slot border color property
            this.InitAppearance(ref appearance, ref flags);

            // See if the properties have been set								
            if (appearance.HasPropertyBeenSet(AppearancePropFlags.BorderColor))
            {
                timeSlotBorderColor = appearance.BorderColor;
                timeSlotBorderPen = drawParams.GetPen(DrawCache.PenType.UIElement, timeSlotBorderColor);
            }

            Pen elementDividerPen = drawParams.GetPen(DrawCache.PenType.ElementDivider, SystemColors.ControlDark);

            Pen elementDividerDarkPen = drawParams.GetPen(DrawCache.PenType.ElementDividerDark, SystemColors.ControlDarkDark);

            // The resolved border colour, if one was set, wins over the stock divider pen for the
            // top line.
            if (timeSlotBorderColor != Color.Empty)
                pen = timeSlotBorderPen;
            else
                pen = elementDividerPen;

            drawParams.Graphics.DrawLine(
                pen,
                new Point(RectInsideBorders.Left + TimeSlotUIElement.COLOR_BAR_WIDTH + 1, RectInsideBorders.Top - 1),
                new Point(RectInsideBorders.Right - 1, RectInsideBorders.Top - 1));

            if (this.DayView.CalendarLook.ViewStyle == ViewStyle.Standard)
            {
                // Only the Standard style draws a bottom line. In other styles the next slot's top
                // line does that job.
                drawParams.Graphics.DrawLine(
                    pen,
                    new Point(RectInsideBorders.Left + TimeSlotUIElement.COLOR_BAR_WIDTH + 1, RectInsideBorders.Bottom - 1),
                    new Point(RectInsideBorders.Right - 1, RectInsideBorders.Bottom - 1));
            }

            // The left edge of the first visible day always uses the lighter divider, whatever
            // border colour is set. Other days use the border colour, or the dark divider if none
            // was set.
            if (this.InFirstVisibleDay == true)
                pen = elementDividerPen;
            else if (timeSlotBorderColor != Color.Empty)
                pen = timeSlotBorderPen;
            else
                pen = elementDividerDarkPen;

			drawParams.Graphics.DrawLine(
				pen,
				new Point(RectInsideBorders.Left, RectInsideBorders.Top),
				new Point(RectInsideBorders.Left, RectInsideBorders.Bottom));

            if (timeSlotBorderColor != Color.Empty)
                pen = timeSlotBorderPen;
            else
                pen = elementDividerDarkPen;

            // This vertical line separates the colour bar from the body of the slot. Its X matches
            // the start of the top and bottom lines, less one pixel.
            drawParams.Graphics.DrawLine(
                pen,
                new Point(RectInsideBorders.Left + TimeSlotUIElement.COLOR_BAR_WIDTH, RectInsideBorders.Top),
                new Point(RectInsideBorders.Left + TimeSlotUIElement.COLOR_BAR_WIDTH, RectInsideBorders.Bottom));

            // Draw the idle time bar
            Rectangle rectBar = RectInsideBorders;

            rectBar.X = rectBar.X + 1;
            rectBar.Width = TimeSlotUIElement.COLOR_BAR_WIDTH - 1;

            Brush brush;

            brush = drawParams.CreateSolidBrush(this.DayView.IdleTimeBarColor);
            drawParams.Graphics.FillRectangle(brush, rectBar);
            // Each brush is disposed straight after use, because CreateSolidBrush hands back a new
            // brush on every call.
            brush.Dispose();

            // Check to see if the timeslot is being used by an all-day event and shade it's given
            // portion blue appropriately
            int startPixel = 0;
            int endPixel = 0;
            if (this.GetPortionOfTimeSlotUsedByAllDayEvents(ref startPixel, ref endPixel))
            {
                // rectBar already has the idle-bar X and width, so the event shading sits inside
                // the colour bar, drawn on top of the idle colour.
                rectBar.Y = rectBar.Y + startPixel;
                // The extra pixel includes the end row, because endPixel marks the last shaded row
                // rather than the row after it.
                rectBar.Height = (endPixel - startPixel) + 1;

                brush = drawParams.CreateSolidBrush(Color.Blue);
                drawParams.Graphics.FillRectangle(brush, rectBar);
                brush.Dispose();
            }
        }
        #endregion DrawForeground

        #region SelectableItem

        public override Infragistics.Shared.ISelectableItem SelectableItem
        {
            get
            {
                return new SelectableTimeSlot
                (
                    this.DayView,
                    this.StartDateTime,
                    this.EndDateTime,
                    SelectableTimeSlotType.TimeSlotSelection,
                    this.OverallPosition
                );
            }
        }
        #endregion SelectableItem

        #region OnDoubleClick

        protected override void OnDoubleClick(bool adjustableArea)
        {
            base.OnDoubleClick(adjustableArea);

            // The dialog opens only on a left-button double click. The button comes from the last
            // OnMouseDown, so a right double click does nothing.
            if (this.DayView.AutoAppointmentDialog == true && this.lastMouseDownButton == MouseButtons.Left)
            {
                // Any in-place edit is committed before the dialog opens.
                this.DayView.InPlaceApptEditManager.EndCurrentEdit(true);

                this.DayView.DisplayAppointmentDialog(false, this.StartDateTime);
            }
        }
        #endregion OnDoubleClick

        #region OnMouseDown

        protected override bool OnMouseDown(MouseEventArgs e, bool adjustableArea, ref UIElement captureMouseForElement)
        {
            bool b = base.OnMouseDown(e, adjustableArea, ref captureMouseForElement);

            this.lastMouseDownButton = e.Button;

            return b;
        }
        #endregion OnMouseDown

        #region DayView

        internal UltraDayView DayView
        {
            get
            {
                return (UltraDayView)this.Control;
            }
        }
        #endregion DayView

        #region TimeSlotIndex

        internal int TimeSlotIndex
        {
            get{return this.timeSlotIndex;}
			set{
                   // If the index is unchanged, the context is not looked up again.
                   if(value == this.timeSlotIndex) return;

				timeSlotIndex = value;
				
				this.PrimaryContext = this.DayView.TimeSlots[timeSlotIndex];
               }
        }
        #endregion TimeSlotIndex

        #region OverallPosition

        internal int OverallPosition
        {
            get
            {
                int index = this.DayView.VisibleDays.GetIndexOf(this.VisibleDay);

                // Flattens the day and the slot into one position, day index * slots per day +
                // slot index. For example, day 2 with 48 slots and slot 5 gives 101.
                return index * this.DayView.TotalTimeSlots + this.TimeSlotIndex;
            }
        }
        #endregion OverallPosition

        #region TimeSlot

        internal TimeSlot TimeSlot
        {
            get{return this.DayView.TimeSlots [ this.TimeSlotIndex ];}
        }
        #endregion TimeSlot

        #region IsFirstTimeSlot
        internal bool IsFirstTimeSlot
        {
            get{return this.isFirstTimeSlot;}
            set{this.isFirstTimeSlot = value;}
        }
        #endregion IsFirstTimeSlot

        #region InFirstVisibleDay
        internal bool InFirstVisibleDay
        {
            get{return this.inFirstVisibleDay;}
            set{this.inFirstVisibleDay = value;}
        }
        #endregion InFirstVisibleDay

        #region StartDateTime
        internal DateTime StartDateTime
        {
            get
            {
                DateTime retValue = (DateTime)this.Parent.GetContext(typeof(DateTime));

                // Seconds are dropped, so the result carries the parent day's date with only the
                // slot's hour and minute.
                return new DateTime(retValue.Year, retValue.Month, retValue.Day, this.TimeSlot.StartTime.Hour, this.TimeSlot.StartTime.Minute, 0);
            }
        }
        #endregion StartDateTime

        #region EndDateTime

        internal DateTime EndDateTime
        {
            get
            {
                DateTime retValue = (DateTime)this.Parent.GetContext(typeof(DateTime));

                return new DateTime(retValue.Year, retValue.Month, retValue.Day, this.TimeSlot.EndTime.Hour, this.TimeSlot.EndTime.Minute, 0);
            }
        }
        #endregion EndDateTime

        #region IsSelected

        internal bool IsSelected
        {
            get
            {
                return this.DayView.IsDateTimeInSelectedTimeSlotRange(this.StartDateTime);
            }
        }
        #endregion IsSelected

        #region VisibleDay

        internal VisibleDay VisibleDay
        {
            get
            {
                return this.DayView.VisibleDays[this.StartDateTime.Date];
            }
        }
        #endregion VisibleDay

        #region GetPortionOfTimeSlotUsedByAllDayEvents

        internal bool GetPortionOfTimeSlotUsedByAllDayEvents(ref int returnStartPixel, ref int returnEndPixel)
        {
            // Note that we set iStartMinutes and iEndMinutes to their largest and smallest values, respectively,
            // so we can ensure that they are overridden by distinct minutes later on.

            // The first minute in this TimeSlot that is used by an all-day Event (default to 99)
            int iStartMinutes = 99;

            // The last minute in this TimeSlot that is used by an all-day Event (default to -1)
            int iEndMinutes = -1;

            foreach (AllDayEvent allDayEvent in this.DayView.AllDayEventManager.Events)
            {
                Appointment appt = allDayEvent.EventReference as Appointment;

                if (appt != null)
                {
                    // Only appointments that are not all-day but still appear in the all-day area
                    // are counted, which means the multi-day timed appointments. True all-day
                    // appointments are skipped.
                    if (appt.AllDayEvent == false && this.DayView.DisplayAppointmentInAllDayEventArea(appt) == true)
                    {
                        #region Check to see if Appointment falls in this time slot

                        // check to see if this all-day event started sometime 
                        // between the start and end time of this Time Slot OR if 
                        // this all-day event ended sometime between the start 
                        // and end time of this Time Slot
                        if (this.StartDateTime >= allDayEvent.StartTime && this.StartDateTime <= allDayEvent.EndTime
                            || this.EndDateTime >= allDayEvent.StartTime && this.EndDateTime <= allDayEvent.EndTime)
                        {
                            // If this event begins anytime in this time slot, then we have to
                            // offset the start time of the event relative to the time slot interval.
                            // For example, if this event occurs during a 30-minute Time Slot, we will
                            // want to know to shade half the area of the Time Slot, if this event 
                            // takes up half the time.
                            if (allDayEvent.StartTime <= this.StartDateTime)
                            {
                                // An event that started at or before this slot fills it from its
                                // first minute.
                                iStartMinutes = 0;
                            }
                            else
                            {
                                // Get the difference in minutes between the start of this
                                // event and the start of this time slot
                                TimeSpan ts = allDayEvent.StartTime - this.StartDateTime;

                                // Across several events the earliest start minute wins. Starting
                                // at 99 means the first event found always replaces it, as long as
                                // the interval is at most 99 minutes.
                                if (ts.TotalMinutes < iStartMinutes)
                                    // remember to cast it to int 
                                    iStartMinutes = Convert.ToInt32(ts.TotalMinutes);
                            }

                            if (allDayEvent.EndTime >= this.EndDateTime)
                            {
                                // When the event runs past the slot's end, the last used minute is
                                // the slot's final minute. For a 30-minute interval that is 29,
                                // not 30, so the bar ends on the slot's last row.
                                iEndMinutes = (int)this.DayView.TimeSlotInterval - 1;
                            }
                            else
                            {
                                // Get the difference in minutes between the end of this
                                // event and the start of this time slot
                                TimeSpan ts = allDayEvent.EndTime - this.StartDateTime;

                                // Across several events the latest end minute wins. Starting at -1
                                // means any event found replaces it.
                                if (ts.TotalMinutes > iEndMinutes)
                                    iEndMinutes = Convert.ToInt32(ts.TotalMinutes);
                            }

                            // Check to see if we are finished - we already know that
                            // the event is in this time slot...if we've found the
                            // whole slot being used already, there is no need
                            // to go through the rest of the events, so just break out
                            // of the loop
                            if (iStartMinutes == 0 && iEndMinutes == (int)this.DayView.TimeSlotInterval - 1)
                                break;
                        }
                        #endregion Check to see if Appointment falls in this time slot
                    }
                }
            }

            // If we found an event that occurred in this time slot, mark this Time Slot
            // accordingly
            if (iStartMinutes != 99 && iEndMinutes != -1)
            {
                // We need to know what percent of this time slot will be shaded based on
                // how many minutes out of the time slot interval are occupied.  For
                // example, in a 30-minute time slot, if 15 minutes are occupied, we know
                // we will want to shade the first half of this time slot blue
                float tempPercent = (float)iStartMinutes / (float)(int)this.DayView.TimeSlotInterval;
                // Turns minutes into pixels. For a 30-minute interval and a 20-pixel slot, a start
                // at minute 15 gives 0.5 * 20 = 10 pixels.
                returnStartPixel = Convert.ToInt32(tempPercent * this.DayView.TimeSlotHeight);

                tempPercent = (float)iEndMinutes / (float)(int)this.DayView.TimeSlotInterval;
                // With the same numbers, an end at minute 29 gives 29/30 * 20 = 19.33, which
                // rounds to 19. The caller adds 1, so the bar is 10 pixels tall.
                returnEndPixel = Convert.ToInt32(tempPercent * this.DayView.TimeSlotHeight);

                return true;
            }		

            return false;
        }
        #endregion GetPortionOfTimeSlotUsedByAllDayEvents

        #region IsXCoordinateInElement
        internal bool IsXCoordinateInElement(int xCoordinate)
        {
            Rectangle rect = this.Rect;
            // Tests the X value against the element's own top row, so the Y of the point being hit
            // is ignored.
            return rect.Contains(xCoordinate, this.Rect.Top);
        }
        #endregion IsXCoordinateInElement

        #region IsYCoordinateInElement
        internal bool IsYCoordinateInElement(int yCoordinate)
        {
            Rectangle rect = this.Rect;
            return rect.Contains(this.Rect.Left, yCoordinate);
        }
        #endregion IsYCoordinateInElement
    }
}
