/*
 * Lays out and paints one label cell in the day view's time column, covering
 * TimeSlotsPerDescriptor consecutive time slots that begin at firstTimeSlotIndex in
 * DayView.TimeSlots. PositionChildElements builds the text elements. When a cell spans several
 * slots, it builds an hour element plus a minute element that shows "00" or an am/pm designator.
 * When a cell spans one slot, it builds a single hour element with the full time text.
 * DrawForeground paints the divider lines. OnMouseDown records the button in lastMouseDownButton,
 * and OnDoubleClick reads it so that the appointment dialog opens only for a left-button double
 * click. HourPattern and Is24Hour derive the hour format from the current culture's long time
 * pattern. ShouldDrawCurrentTimeIndicator and CurrentTimeIndicatorRect decide whether and where to
 * draw the current-time marker inside the cell.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.Runtime.Serialization.Formatters.Soap;
using System.Resources;
using System.Globalization;
using Infragistics.Win;
using Infragistics.Win.UltraWinSchedule;
using Infragistics.Win.UltraWinSchedule.DayView;
using System.Text.RegularExpressions;
using Infragistics.Shared.Serialization;
using Infragistics.Win.UltraWinSchedule.Serializer;

namespace Infragistics.Win.UltraWinSchedule.DayView
{
    /// <summary>
    /// Summary description for TimeSlotDescriptorUIElement.
    /// </summary>
    public class TimeSlotDescriptorUIElement : UIElement
    {
        #region Member Variables

        /// <summary>
        /// Index into DayView.TimeSlots of the first slot this cell covers; FirstTimeSlot, the
        /// minute text and the current-time check all start from it.
        /// </summary>
        private int firstTimeSlotIndex;
        private int firstVisibleTimeSlotIndex;
        private bool isFirstDescriptor;
        /// <summary>
        /// Decides, in 12-hour mode with several slots per cell, whether the minute element shows
        /// an am/pm designator instead of "00".
        /// </summary>
        private bool isFirstCompletelyVisibleDescriptor;
        /// <summary>
        /// When set, DrawForeground adds a closing line along the bottom edge of the cell.
        /// </summary>
        private bool isLastDescriptor;

        /// <summary>
        /// The last mouse button that was pressed down. This variable is used
        /// to determine whether the user requested a double click via the mouse.
        /// </summary>
        private System.Windows.Forms.MouseButtons lastMouseDownButton = MouseButtons.None;

        /// <summary>
        /// Created on first use by HourPattern and then shared by every instance, so the compiled
        /// pattern is built once.
        /// </summary>
        private static System.Text.RegularExpressions.Regex regex = null;

        #endregion Member Variables

        #region Constants

        /// <summary>
        /// Font settings visible to the rest of the assembly; the small and large sets differ only
        /// in point size.
        /// </summary>
        internal static readonly String SMALL_FONT_NAME = "Tahoma";
        internal static readonly int SMALL_FONT_SIZE = 8;
        internal static readonly DefaultableBoolean SMALL_FONT_BOLD = DefaultableBoolean.False;
        internal static readonly DefaultableBoolean SMALL_FONT_ITALIC = DefaultableBoolean.False;
        internal static readonly DefaultableBoolean SMALL_FONT_UNDERLINE = DefaultableBoolean.False;
        internal static readonly DefaultableBoolean SMALL_FONT_STRIKEOUT = DefaultableBoolean.False;

        internal static readonly String LARGE_FONT_NAME = "Tahoma";
        internal static readonly int LARGE_FONT_SIZE = 16;
        internal static readonly DefaultableBoolean LARGE_FONT_BOLD = DefaultableBoolean.False;
        internal static readonly DefaultableBoolean LARGE_FONT_ITALIC = DefaultableBoolean.False;
        internal static readonly DefaultableBoolean LARGE_FONT_UNDERLINE = DefaultableBoolean.False;
        internal static readonly DefaultableBoolean LARGE_FONT_STRIKEOUT = DefaultableBoolean.False;
        #endregion Constants

        #region Constructor

        /// <summary>
        /// Only stores the layout flags; child elements are not created until PositionChildElements
        /// runs.
        /// </summary>
        public TimeSlotDescriptorUIElement(UIElement parent, int firstTimeSlotIndex, int firstVisibleTimeSlotIndex, bool isFirstDescriptor, bool isFirstCompletelyVisibleDescriptor, bool isLastDescriptor)
            : base(parent)
        {
            this.firstTimeSlotIndex = firstTimeSlotIndex;
            this.firstVisibleTimeSlotIndex = firstVisibleTimeSlotIndex;
            this.isFirstDescriptor = isFirstDescriptor;
            this.isFirstCompletelyVisibleDescriptor = isFirstCompletelyVisibleDescriptor;
            this.isLastDescriptor = isLastDescriptor;
        }

        #endregion Constructor

        #region PositionChildElements
        /// <summary>
        /// Takes the previous child collection and starts an empty one, then reuses a matching hour
        /// or minute element from the old collection when one is found; otherwise it creates a new
        /// element.
        /// </summary>
        protected override void PositionChildElements()
        {
            // Get a collection of the current child elements 
            UIElementsCollection oldElements = ChildElements;

            // Remove the self reference on the object and reset the reference
            childElementsCollection = null;

            // HOUR ELEMENT
            HourUIElement hourElement = (HourUIElement)ExtractExistingElement(oldElements, typeof(HourUIElement), true);

            if (hourElement == null)
                hourElement = new HourUIElement(this);

            System.Globalization.DateTimeFormatInfo formatInfo = System.Globalization.DateTimeFormatInfo.CurrentInfo;
            string hourPattern = HourPattern;
            bool is24HourClock = Is24Hour;

            // With several slots per cell, the hour goes to the left of the short divider lines
            // and a separate minute column sits at the right edge.
            if (this.DayView.TimeSlotsPerDescriptor > 1)
            {

                // The pattern may end in a space, so Trim is needed; for example, 9:00 formatted
                // with "h " gives "9 ", which becomes "9".
                hourElement.Text = this.FirstTimeSlot.StartTime.ToString(hourPattern).Trim();
                Rectangle r = this.RectInsideBorders;
                // Places the hour box left of the edge padding, the short divider line and its own
                // width plus 2, then shifts it 8 pixels right.
                r.X = this.RectInsideBorders.Right - this.DayView.TimeSlotDescriptorAreaMetrics.DividerLineEdgePadding
                    - this.DayView.TimeSlotDescriptorAreaMetrics.ShortDividerLineLength - (this.DayView.TimeSlotDescriptorAreaMetrics.HourSize.Width + 2);
                r.X = r.X + 8;
                r.Width = this.DayView.TimeSlotDescriptorAreaMetrics.HourSize.Width + 2;
                r.Y = r.Y + 2;
                // The hour box is only as tall as the measured hour text plus 2, anchored 2 pixels
                // below the top of the cell.
                r.Height = this.DayView.TimeSlotDescriptorAreaMetrics.HourSize.Height + 2;
                hourElement.Rect = r;

                hourElement.TextHAlign = Infragistics.Win.HAlign.Right;
                hourElement.TextVAlign = Infragistics.Win.VAlign.Middle;

                this.ChildElements.Add(hourElement);

                // MINUTE ELEMENT
                MinuteUIElement minuteElement = (MinuteUIElement)ExtractExistingElement(oldElements, typeof(MinuteUIElement), true);

                if (minuteElement == null)
                    minuteElement = new MinuteUIElement(this);

                if (is24HourClock == true)
                    minuteElement.Text = "00";
                else
                {
                    // The dangling else binds to the inner if, so the designator appears only on
                    // the first fully visible cell and at noon; for example, 12:00 gives "pm",
                    // 8:00 on the first visible cell gives "am", and 13:00 elsewhere gives "00".
                    if (this.isFirstCompletelyVisibleDescriptor || this.FirstTimeSlot.StartTime.Hour == 12)
                        if (this.FirstTimeSlot.StartTime.Hour > 11)
                            minuteElement.Text = formatInfo.PMDesignator.ToLower(CultureInfo.CurrentCulture);
                        else
                            minuteElement.Text = formatInfo.AMDesignator.ToLower(CultureInfo.CurrentCulture);
                    else
                        minuteElement.Text = "00";
                }

                minuteElement.TextHAlign = Infragistics.Win.HAlign.Center;
                minuteElement.TextVAlign = Infragistics.Win.VAlign.Middle;

                r = this.RectInsideBorders;
                // The minute box begins its measured width plus 1 pixel left of the edge padding
                // and then stretches to the inner right edge.
                r.X = this.RectInsideBorders.Right - this.DayView.TimeSlotDescriptorAreaMetrics.DividerLineEdgePadding - this.DayView.TimeSlotDescriptorAreaMetrics.MinuteSize.Width;
                r.X = r.X - 1;
                r.Y = r.Y + 1;
                // Limited to one slot height, so the minute text lines up with the first slot of
                // the cell.
                r.Height = this.DayView.TimeSlotHeight - 1;

                r.Width = this.RectInsideBorders.Right - r.X;
                minuteElement.Rect = r;

                this.ChildElements.Add(minuteElement);
            }
            else
            {
                // With one slot per cell, everything goes into the hour element as a single
                // string.
                string strTime = this.FirstTimeSlot.StartTime.ToString(hourPattern).Trim();
                int iHour = this.FirstTimeSlot.StartTime.Hour;

                // format the time and append the am/pm descriptor, if necessary...
                if (is24HourClock == true || (iHour % 12) != 0)
                {
                    int iMinute = this.FirstTimeSlot.StartTimeForAdditionalTimeSlot.Minute;

                    // In the additional time zone a nonzero minute of the shifted start time is
                    // shown; for example, a minute of 30 gives "9:30", while a zero minute falls
                    // back to ":00".
                    if (IsInAdditionalTimeZone && iMinute != 0)
                        strTime = strTime + ":" + iMinute.ToString();
                    else
                        strTime = strTime + ":00";
                }
                else if (iHour == 0)
                    strTime = string.Format("{0} {1}", strTime, formatInfo.AMDesignator);
                else
                    strTime = string.Format("{0} {1}", strTime, formatInfo.PMDesignator);

                hourElement.Text = strTime;

                Rectangle r = RectInsideBorders;
                // Text is right-aligned 5 pixels in from the right edge and spans one slot height
                // less one pixel.
                r.Width = r.Width - 5;
                r.Y = r.Y + 1;
                r.Height = this.DayView.TimeSlotHeight - 1;
                hourElement.Rect = r;

                hourElement.TextHAlign = Infragistics.Win.HAlign.Right;
                hourElement.TextVAlign = Infragistics.Win.VAlign.Middle;

                this.ChildElements.Add(hourElement);
            }
        }
        #endregion //PositionChildElements

        #region FirstTimeSlot

        /// <summary>
        /// Throws ArgumentException when the stored index is past the last slot, which can happen
        /// if the slot collection shrank after this element was created.
        /// </summary>
        public TimeSlot FirstTimeSlot
        {
            get
            {
                if (this.firstTimeSlotIndex > this.DayView.TimeSlots.Count - 1)
                    throw new ArgumentException();

                return this.DayView.TimeSlots[this.firstTimeSlotIndex];
            }
        }
        #endregion FirstTimeSlot

        #region DrawBorders

		/// <summary>
		/// Left empty so this element fills no background of its own.
		/// </summary>
		protected override void DrawBackColor(ref UIElementDrawParams drawParams)
        {
        }

        /// <summary>
        /// Pens come from the draw cache, and every line is inset by the divider edge padding
        /// unless noted otherwise.
        /// </summary>
        protected override void DrawForeground(ref UIElementDrawParams drawParams)
        {
            System.Drawing.Pen pen = drawParams.GetPen(DrawCache.PenType.UIElement, SystemColors.ControlDark);

            // draw the line under the first description (starting below the borders, if there are any)

            drawParams.Graphics.DrawLine
            (
                pen,
                new Point(this.RectInsideBorders.X + this.DayView.TimeSlotDescriptorAreaMetrics.DividerLineEdgePadding, this.RectInsideBorders.Y),
                new Point(this.RectInsideBorders.Right - this.DayView.TimeSlotDescriptorAreaMetrics.DividerLineEdgePadding, this.RectInsideBorders.Y)
            );

            for (int i = 0; i < this.DayView.TimeSlotsPerDescriptor; i ++)
            {
                // Top y of slot i inside the cell; for example, with a 20-pixel slot height, i = 2
                // gives Y + 40.
                int y = this.RectInsideBorders.Y + (i * this.DayView.TimeSlotHeight);

                // draw the dividing lines for the start of each TimeSlot
                if (y == this.ControlElement.GetDescendant(typeof(TimeSlotDescriptorAreaUIElement)).Rect.Top)
                {
                    // determine how far past the first and last dividing lines we should start/stop
                    int iStartOffset = (this.DayView.AdditionalTimeZoneVisible == false) ? this.DayView.TimeSlotDescriptorAreaMetrics.DividerLineEdgePadding : 0;
                    int iEndOffset = (this.DayView.AdditionalTimeZoneVisible == true && this.TimeSlotDescriptorAreaUIElement.IsMainTimeSlotDescriptorAreaElement == false) ? 0 : this.DayView.TimeSlotDescriptorAreaMetrics.DividerLineEdgePadding;

                    drawParams.Graphics.DrawLine
                    (
                        pen,
                        new Point(this.RectInsideBorders.X + iStartOffset, y),
                        new Point(this.RectInsideBorders.Right - iEndOffset, y)
                    );
                }

                // draw the short dividing lines
                if (i != this.DayView.TimeSlotsPerDescriptor - 1)
                {
                    drawParams.Graphics.DrawLine
                    (
                        pen,
                        new Point(RectInsideBorders.Right - this.DayView.TimeSlotDescriptorAreaMetrics.ShortDividerLineLength, RectInsideBorders.Y + (i + 1) * this.DayView.TimeSlotHeight),
                        new Point(RectInsideBorders.Right - this.DayView.TimeSlotDescriptorAreaMetrics.DividerLineEdgePadding, RectInsideBorders.Y + (i + 1) * this.DayView.TimeSlotHeight)
                    );
                }
            }

            // draw a line at the very bottom of the last descriptor
            if (this.IsLastDescriptor)
            {
                drawParams.Graphics.DrawLine
                (
                    pen,
                    new Point(this.RectInsideBorders.X + this.DayView.TimeSlotDescriptorAreaMetrics.DividerLineEdgePadding, this.RectInsideBorders.Bottom),
                    new Point(this.RectInsideBorders.Right - this.DayView.TimeSlotDescriptorAreaMetrics.DividerLineEdgePadding, this.RectInsideBorders.Bottom)
                );
            }
        }
        #endregion DrawBorders

        #region OnDoubleClick

        /// <summary>
        /// The double click fires on the cell rather than on a time slot, so the slot under the
        /// pointer is looked up before the dialog opens.
        /// </summary>
        protected override void OnDoubleClick(bool adjustableArea)
        {
            base.OnDoubleClick(adjustableArea);

            // Requires both the view's automatic dialog setting and a left button as the last
            // button pressed on this element.
            if (this.DayView.AutoAppointmentDialog == true && this.lastMouseDownButton == MouseButtons.Left)
            {
                // Any in-place appointment edit is ended before the dialog is shown.
                this.DayView.InPlaceApptEditManager.EndCurrentEdit(true);

                // retrieve the actual mouse point to see which time slot we clicked on
                Point cursorPoint = this.DayView.PointToClient(Cursor.Position);

                // note that we pass false for bIgnoreXCoordinate so that we are sure we search all the time slots visible
                TimeSlotUIElement element = this.DayView.TimeSlotNearestPoint(cursorPoint, false);

                // No dialog appears if no time slot is found near the pointer.
                if (element != null)
                    this.DayView.DisplayAppointmentDialog(false, element.StartDateTime);
            }		
        }
        #endregion OnDoubleClick

        #region OnMouseDown

        protected override bool OnMouseDown(MouseEventArgs e, bool adjustableArea, ref UIElement captureMouseForElement)
        {
            bool b = base.OnMouseDown(e, adjustableArea, ref captureMouseForElement);

            // Recorded after the base handler runs, so OnDoubleClick can tell which button started
            // the click; the base result passes through unchanged.
            this.lastMouseDownButton = e.Button;

            return b;
        }
        #endregion OnMouseDown

        #region SelectableItem

        public override Infragistics.Shared.ISelectableItem SelectableItem
        {
            // Resolved from the live cursor position at the time of the read, not from this
            // element's bounds, so the result changes as the pointer moves.
            get
            {
                // retrieve the actual mouse point to see which time slot we clicked on
                Point cursorPoint = this.DayView.PointToClient(Cursor.Position);

                // note that we pass false for bIgnoreXCoordinate so that we are sure we search all the time slots visible
                TimeSlotUIElement element = this.DayView.TimeSlotNearestPoint(cursorPoint, false);

                if (element != null)
                    return element.SelectableItem;

                return null;
            }
        }
        #endregion SelectableItem

        #region DayView

        internal UltraDayView DayView
        {
            get
            {
                // Casts the owning control, so this element must be hosted by an UltraDayView or
                // the cast throws.
                return (UltraDayView)this.Control;
            }
        }
        #endregion DayView

        #region FirstTimeSlotIndex

        internal int FirstTimeSlotIndex
        {
            // The setters in this group only store values; nothing here lays out or repaints the
            // element again.
            get{return this.firstTimeSlotIndex;}
            set{this.firstTimeSlotIndex = value;}
        }
        #endregion FirstTimeSlotIndex
		
        #region FirstVisibleTimeSlotIndex

        internal int FirstVisibleTimeSlotIndex
        {
            get{return this.firstVisibleTimeSlotIndex;}
            set{this.firstVisibleTimeSlotIndex = value;}
        }
        #endregion FirstVisibleTimeSlotIndex

        #region IsFirstDescriptor

        internal bool IsFirstDescriptor
        {
            get{return this.isFirstDescriptor;}
            set{this.isFirstDescriptor = value;}
        }
        #endregion IsFirstDescriptor

        #region IsFirstCompletelyVisibleDescriptor

        internal bool IsFirstCompletelyVisibleDescriptor
        {
            get{return this.isFirstCompletelyVisibleDescriptor;}
            set{this.isFirstCompletelyVisibleDescriptor = value;}
        }
        #endregion IsFirstCompletelyVisibleDescriptor

        #region IsLastDescriptor

        internal bool IsLastDescriptor
        {
            get{return this.isLastDescriptor;}
            set{this.isLastDescriptor = value;}
        }
        #endregion IsLastDescriptor

        #region HourPattern
        // Supports the hour pattern of the current culture
        private static string HourPattern
        {
            get
            {
                // Matches the first run of h or H characters in the culture's long time pattern.
                if ( regex == null )
                    regex = new Regex( "(h+|H+)" , System.Text.RegularExpressions.RegexOptions.Compiled );

                Match match = regex.Match ( DateTimeFormatInfo.CurrentInfo.LongTimePattern );
                // Falls back to a 12-hour pattern when the culture's pattern contains no hour
                // field.
                if ( !match.Success )
                    return "h ";

                // A one-character pattern gets a trailing space, because a single-character format
                // string would be read as a standard format specifier; for example, "h:mm:ss tt"
                // yields "h ", while "HH:mm:ss" yields "HH".
                if ( match.Captures[ 0 ].Length <= 1 )
                    return match.Captures[ 0 ].Value + ' ';

                return match.Captures[ 0 ].Value;
            }
        }
        #endregion HourPattern

        #region Is24Hour
        // Supports the hour pattern of the current culture
        private static bool Is24Hour
        {
            get
            {
                string hourPattern = HourPattern;

                // For example, "HH" gives true and "h " gives false.
                return hourPattern == null ? false : hourPattern.IndexOf( 'H' ) >= 0;
            }
        }
        #endregion Is24Hour

        #region TimeSlotDescriptorAreaUIElement

        internal TimeSlotDescriptorAreaUIElement TimeSlotDescriptorAreaUIElement
        {
            get
            {
                // Null unless this element sits inside a TimeSlotDescriptorAreaUIElement;
                // IsInAdditionalTimeZone dereferences it without a check.
                TimeSlotDescriptorAreaUIElement element = this.GetAncestor(typeof(TimeSlotDescriptorAreaUIElement)) as TimeSlotDescriptorAreaUIElement;

                return element;
            }
        }
        #endregion TimeSlotDescriptorAreaUIElement

        #region IsInAdditionalTimeZone

        internal bool IsInAdditionalTimeZone
        {
            get
            {
                // Any descriptor area other than the main one counts as the additional time zone.
                return this.TimeSlotDescriptorAreaUIElement.IsMainTimeSlotDescriptorAreaElement == false;
            }
        }
        #endregion IsInAdditionalTimeZone

        #region ShouldDrawCurrentTimeIndicator

        internal bool ShouldDrawCurrentTimeIndicator
        {
            get
            {
                // The marker is drawn only in the main time column.
                if (this.IsInAdditionalTimeZone == true)
                    return false;

                if ( ! this.DayView.CurrentTimeIndicatorVisibleResolved)
                    return false;

                // get the current time and convert it to minutes passed since 12:00am
                int currentTimeMinutes = DateTime.Now.Hour * 60 + DateTime.Now.Minute;

                TimeSlot timeSlot;

                // loop through each TimeSlot displayed in this descriptor and see 
                // if the current time falls inside it
                for (int i = this.FirstTimeSlotIndex; i < this.FirstTimeSlotIndex + this.DayView.TimeSlotsPerDescriptor; i++)
                {
                    // Stops once the cell runs past the end of the slot collection, for example in
                    // a final cell that is only partly filled.
                    if (i >= this.DayView.TimeSlots.Count)
                        return false;

                    timeSlot = this.DayView.TimeSlots[i];

                    // get the start time and convert it to minutes passed since 12:00 am
                    int startTimeMinutes = timeSlot.StartTime.Hour * 60 + timeSlot.StartTime.Minute;

                    // get the end time and convert it to minutes passed since 12:00 am;
                    // add 1 so the last minute falls within the end time
                    int endTimeMinutes = (timeSlot.EndTime.Hour * 60 + timeSlot.EndTime.Minute) + 1;

                    // Compares time of day only; for example, for a 9:00 to 9:30 slot, start is
                    // 540 and end is 571, so 9:15 (555) falls inside.
                    if (currentTimeMinutes >= startTimeMinutes && currentTimeMinutes < endTimeMinutes)
                        return true;
                }

                return false;
            }
        }
        #endregion ShouldDrawCurrentTimeIndicator

        #region CurrentTimeIndicatorRect

        internal Rectangle CurrentTimeIndicatorRect
        {
            get
            {
                // Returns an empty rectangle when the marker should not be drawn, so callers can
                // test for Rectangle.Empty.
                if (this.ShouldDrawCurrentTimeIndicator == false)
                    return Rectangle.Empty;

                Rectangle rect = this.RectInsideBorders;
                int iSubtractWidth = this.DayView.TimeSlotDescriptorAreaMetrics.DividerLineEdgePadding;

                int iCurrentTimeIndicatorHeight;

                // determine the height of the current time indicator
                if (this.DayView.ThemesActive == true && this.DayView.CalendarLook.ViewStyle == ViewStyle.Office2003)
                {
                    if (this.DayView.TimeSlotInterval == TimeSlotInterval.SixtyMinutes)
                        iCurrentTimeIndicatorHeight = 5;
                    else
                        iCurrentTimeIndicatorHeight = 11;
                }
                else
                    iCurrentTimeIndicatorHeight = 1;

                // Together with the next line, this shifts the left edge in by the padding while
                // keeping the right edge where it was.
                rect.Width = rect.Width - iSubtractWidth;
                rect.X = rect.X + this.DayView.TimeSlotDescriptorAreaMetrics.DividerLineEdgePadding;

                // Uses only the minute within the current hour and maps it across the whole cell
                // height.
                double percentTimeElapsedInCurrentTimeSlot = ((double)DateTime.Now.Minute) / 60.0d;

                // For example, with a 40-pixel cell and minute 15, the fraction is 0.25, so the
                // offset is ceiling(10) = 10.
                int heightOfTimePassedInCurrentTimeSlot = (int)Math.Ceiling(rect.Height * percentTimeElapsedInCurrentTimeSlot);

                int yCoordinateToUse = rect.Y + heightOfTimePassedInCurrentTimeSlot;
                // Moves up by the marker's height so that its bottom edge sits on the computed
                // point.
                yCoordinateToUse = yCoordinateToUse - iCurrentTimeIndicatorHeight;

                Rectangle currentTimeIndicatorRect = new Rectangle(rect.X, yCoordinateToUse, rect.Width, iCurrentTimeIndicatorHeight);

                return currentTimeIndicatorRect;
            }
        }
        #endregion CurrentTimeIndicatorRect
    }
}
