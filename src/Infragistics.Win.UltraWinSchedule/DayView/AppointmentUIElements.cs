using System;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Win;
using Infragistics.Shared;

namespace Infragistics.Win.UltraWinSchedule.DayView
{

	#region AppointmentUIElement class

	// ***** Appointment UIElement Classes


	/// <summary>
	/// UIElement used to show an Appointment in the UltraDayView
	/// </summary>
	public partial class AppointmentUIElement : UIElement
	{
        #region Private variables

        private Rectangle appointmentTextRect;
        private bool appointmentTextFits = false;
        private MouseButtons lastMouseDownButton = MouseButtons.None;
        private bool operationIsResize = false;
        private bool resizingFromBottom = false;
        #endregion //Private variables

        #region Constructor

		public AppointmentUIElement
			(
			UIElement parent, 
			Appointment appointment
			) : base( parent ) 
		{
			base.PrimaryContext = appointment;
		}

		#endregion Constructor

		#region PositionChildElements

		// Positions the reminder image, the appointment image and the
		// editor element that shows the appointment text.
		protected override void PositionChildElements()
		{
            // The day being laid out is stored on the view before any child is built, since the
            // editor and appearance resolution below may depend on it.
            this.DayView.childElementsPositioningDate = (DateTime)base.Parent.GetContext( typeof( DateTime ) );

            Rectangle reminderImageRect = new Rectangle( 0, 0, 0, 0 );
            Rectangle imageRect = new Rectangle( 0, 0, 0, 0 );

            // Keep the existing children so the editor element can be reused
            UIElementsCollection oldChildElements = this.ChildElements;
            // Clearing the collection makes ChildElements start empty; the old list is kept only
            // so the editor element can be taken out of it and reused.
            this.childElementsCollection = null;

            bool showReminderImage = (Appointment.Reminder != null && Appointment.Reminder.Enabled);

            ImageUIElement reminderImageElem;
            if (showReminderImage)
            {
                reminderImageElem = new ImageUIElement( this, (Image)DayView.ReminderImage );
                reminderImageRect = RectInsideBorders;
                reminderImageRect.X += LEFT_MARGIN;
                reminderImageRect.Y += 4;
                reminderImageRect.Width = (int)DayView.ReminderImage.Width;
                reminderImageRect.Height = (int)DayView.ReminderImage.Height;
                ((UIElement)reminderImageElem).Rect = reminderImageRect;
                this.ChildElements.Add( reminderImageElem );
            }

            // Use an AppearanceData to retrieve some properties that will be 
            // forwarded to child elements. We'll use the element's InitAppearance() 
            // method to properly resolve the properties in the same 
            // way that the element does.
            AppearanceData appData = new AppearanceData();
            AppearancePropFlags requestedProps = AppearancePropFlags.Image | AppearancePropFlags.ImageHAlign | AppearancePropFlags.ImageVAlign;

            // Forward the appropriate issues to any image elements
            this.InitAppearance(ref appData, ref requestedProps);

            bool picExists = (appData.Image != null && (appData.Image is Image));
            HAlign   hAlign = HAlign.Default;
            VAlign   vAlign = VAlign.Default;
			if (picExists)
			{
				#region Create the image element

                Image    i;
                ImageUIElement imageElem;

                i = (Image)appData.Image;

                // Create an image element
                imageElem = new ImageUIElement( this, i );

                if ( appData.ImageHAlign == HAlign.Default )
                    hAlign = HAlign.Left;
                else
                    hAlign = appData.ImageHAlign;

                if ( appData.ImageVAlign == VAlign.Default )
                    vAlign = VAlign.Top;
                else
                    vAlign = appData.ImageVAlign;

                // Start rect inside the left margin and give it 2 pix of 
                // padding at top
                imageRect = RectInsideBorders;
                imageRect.X += LEFT_MARGIN + 2;
                imageRect.Width -= LEFT_MARGIN + 2;

                // Give the left side some padding
                imageRect.Width -= 2;

                // Give the top some padding
                imageRect.Y += 2;
                imageRect.Height -= 2;

                // Give the bottom some padding
                imageRect.Height -= 2;

                switch (hAlign)
                {
                    case HAlign.Default:
                    case HAlign.Left:
                        if ( i.Width < imageRect.Width )
                            imageRect.Width = i.Width;
                        break;

                    case HAlign.Center:
                        // Centering is a little trickier
                        if ( i.Width < imageRect.Width )
                        {
                            int centerOffset;

                            centerOffset = (imageRect.Width - i.Width) / 2;
                            imageRect.X = imageRect.X + centerOffset;
                            imageRect.Width = i.Width;
                        }
                        break;

                    case HAlign.Right:
                        if ( i.Width < imageRect.Width )
                        {
                            imageRect.X = imageRect.Right - i.Width;
                            imageRect.Width = i.Width;
                        }
                        break;
                }

                switch (vAlign)
                {
                    case VAlign.Default:
                    case VAlign.Top:
                        // Place the image below the reminder image if both are on the left
                        if (showReminderImage && (appData.ImageHAlign == HAlign.Left || appData.ImageHAlign == HAlign.Default))
                        {
                            // The image is stacked 4 pixels below the reminder icon and stretched
                            // to the bottom border rather than trimmed to the image height.
                            imageRect.Y = reminderImageRect.Bottom + 4;
                            imageRect.Height = RectInsideBorders.Bottom - imageRect.Y;
                        }
                        else
                        {
                            if ( i.Height < imageRect.Height )
                            {
                                imageRect.Height = i.Height;
                            }
                        }
                        break;

                    case VAlign.Middle:
                        if ( i.Height < imageRect.Height )
                        {
                            int distance;

                            distance = (imageRect.Height - i.Height) / 2;
                            imageRect.Y = imageRect.Y + distance;
                            imageRect.Height = i.Height;
                        }
                        break;

                    case VAlign.Bottom:
                        if ( i.Height < imageRect.Height )
                        {
                            imageRect.Y = imageRect.Bottom - i.Height;
                            imageRect.Height = i.Height;
                        }
                        break;
                }

                imageElem.Rect = imageRect;

				this.ChildElements.Add( imageElem );
				#endregion Create the image element
			}

            // Create the editor element that displays the appointment text,
            // reusing the existing one where possible.
            Appointment appt = this.Appointment;
            IEditableActivity activity = appt as IEditableActivity;
            EmbeddableEditorBase editor = this.DayView.EditorInfoProvider.GetEditor( activity );
            // Pulling the matching editor element out of the old children lets
            // GetEmbeddableElement reuse it instead of creating a new one on every layout.
            EmbeddableUIElementBase existingApptEditorElement = UIElement.ExtractExistingElement( oldChildElements, editor.GetEmbeddableElementType(), true, appt ) as EmbeddableUIElementBase;
			bool includeEditElements = this.DayView.ShouldIncludeEditElements( activity );

			EmbeddableUIElementBase apptEditorElement = this.DayView.EditorInfoProvider.GetEditor( activity ).GetEmbeddableElement( 
				this, this.DayView.EmbeddableEditorOwner, appt, includeEditElements,
				false, false, false, existingApptEditorElement );

			// Start by setting the text element's Rect to the whole area inside the borders
			Rectangle tempRect = RectInsideBorders;

			// Inset that rect by the appropriate outer margins
			tempRect.X += LEFT_MARGIN;
			tempRect.Width -= LEFT_MARGIN;

			// Give some space at the top and bottom.
			tempRect.Y += 2;
			tempRect.Height -= 2;

			#region Adjust text element rect due to image

			// If the image and text are adjacent, reduce the text rect
			// by the size of the image...
            int imageWidth = 0;
			// With the image on the left, the text moves right past the wider of the reminder icon
			// and the image, plus 2 pixels of gap.
			if (picExists && hAlign == HAlign.Left && (vAlign == VAlign.Top || vAlign == VAlign.Middle || vAlign == VAlign.Bottom))
			{
				// We need to get the width of the images because that needs to 
				// be taken out of the rect
				//
                imageWidth = Math.Max(reminderImageRect.Width, imageRect.Width) + 2;
				tempRect.X += imageWidth;
				tempRect.Width -= imageWidth;

			}
			else if (picExists && hAlign == HAlign.Center && vAlign == VAlign.Top)
			{
				// A centered top image sits above the text, so the text moves down by the taller
				// of the two images; the value is held in imageWidth even though it is a height.
				imageWidth = Math.Max(reminderImageRect.Height, imageRect.Height) + 2;
				tempRect.Y += imageWidth;
				tempRect.Height -= imageWidth;
			}
			else if (picExists && hAlign == HAlign.Right && (vAlign == VAlign.Top || vAlign == VAlign.Middle || vAlign == VAlign.Bottom))
			{
				// With the image on the right, only the reminder icon's width is taken from the
				// left side; the right side loses the image width, less 2 pixels.
				imageWidth = reminderImageRect.Width > 0 ? reminderImageRect.Width + 2 : 0;
				tempRect.X += imageWidth;
				tempRect.Width -= imageWidth;
				tempRect.Width -= imageRect.Width - 2;
			}
			else if (picExists && hAlign == HAlign.Center && vAlign == VAlign.Middle)
			{
				imageWidth = reminderImageRect.Width;
				tempRect.X += imageWidth;
				tempRect.Width -= imageWidth;
			}
			else if (picExists && hAlign == HAlign.Center && vAlign == VAlign.Bottom)
			{
				imageWidth = reminderImageRect.Width;
				tempRect.X += imageWidth;
				tempRect.Width -= imageWidth;
				// A zero image height means no image rectangle was given a size, so no space is
				// reserved at the bottom.
				if (imageRect.Height != 0)
					tempRect.Height -= imageRect.Height + 4;
			}
			else if (showReminderImage)
			{
                // No image beside the text; make room for the reminder image
                tempRect.X += DayView.ReminderImage.Width + 2;
                tempRect.Width -= DayView.ReminderImage.Width + 2;
			}
			#endregion Adjust text element rect due to image

            apptEditorElement.Rect = tempRect;

            // Get the appointment text so that we can determine whether
            // it fits in the available area.
            object value = apptEditorElement.Owner.GetValue( apptEditorElement.OwnerContext );
            string message = string.Empty;

            if ( apptEditorElement.Editor.DataFilter != null )
			{
				// The result of this first call is not used; only the OwnerToEditor call below
				// gives the text that is measured.
				apptEditorElement.Editor.GetDataFilteredDestinationValue( value, ConversionDirection.EditorToDisplay, apptEditorElement.Owner, apptEditorElement.OwnerContext );
				message = (string)apptEditorElement.Editor.GetDataFilteredDestinationValue(value, ConversionDirection.OwnerToEditor, apptEditorElement.Owner, apptEditorElement.OwnerContext );
			}
			else
                message = apptEditorElement.Editor.DataValueToText( value, apptEditorElement.Owner, apptEditorElement.OwnerContext );

            // Measuring sets the text-fits flag and text rectangle that the tooltip logic in
            // OnMouseEnter and OnMouseLeave reads.
            this.MeasureAppointmentText(message, tempRect);

            this.ChildElements.Add( apptEditorElement );
		}
		#endregion PositionChildElements

		#region ClipChildren
		// By default, child elements can paint outside of their parent
		protected override bool ClipChildren
		{
			get
			{
				// Returning true keeps child images and text inside the item's bounds.
				return true;
			}
		}
		#endregion ClipChildren

		#region BorderStyle
		// This UIElement draws a solid border
		public override UIElementBorderStyle BorderStyle
		{
			get
			{
				return	UIElementBorderStyle.Solid;
			}
		}
		#endregion BorderStyle

		#region BorderSides
		// This UIElement draws borders on all sides
		public override Border3DSide BorderSides
		{
			get
			{
				return	Border3DSide.Left | Border3DSide.Top | 
					Border3DSide.Right | Border3DSide.Bottom | Border3DSide.Middle;
			}
		}
		#endregion BorderSides

		#region InitAppearance
		// Retrieve the most specific Appearance available, and tack 
		// on our own property changes
		protected override void InitAppearance ( ref AppearanceData appearance, ref AppearancePropFlags requestedProps)
		{
            this.DayView.ResolveAppointmentAppearance( this.Appointment, ref appearance, ref requestedProps );
			base.InitAppearance(ref appearance, ref requestedProps);
		}
		#endregion InitAppearance

		#region DrawForeground
        protected override void DrawForeground(ref UIElementDrawParams drawParams)
        {
            Pen gridPen = drawParams.GetPen(DrawCache.PenType.Grid, SystemColors.ControlDarkDark);

            // Draw the line to the right of the color bar
            //
            Pen borderPen = drawParams.GetPen( DrawCache.PenType.Border, drawParams.AppearanceData.BorderColor );
            
            // The separator is drawn 2 pixels inside the color bar width, at the bar's right edge.
            drawParams.Graphics.DrawLine(borderPen,
                new Point(RectInsideBorders.Left + TimeSlotUIElement.COLOR_BAR_WIDTH - 2,
                    RectInsideBorders.Top), new Point(RectInsideBorders.Left + TimeSlotUIElement.COLOR_BAR_WIDTH - 2,
                    RectInsideBorders.Bottom));

            // Just show the background in the colorbar portion
            Rectangle rectInsideColorBar = RectInsideBorders;
            rectInsideColorBar.Width = TimeSlotUIElement.COLOR_BAR_WIDTH - 2;
            // Also leave room for the outer border
            Rectangle display = rectInsideColorBar;
            // The top pixel is skipped so the idle fill does not cover the outer border.
            display.Y += 1;
            display.Height -= 1;
            SolidBrush idleBkColor = drawParams.CreateSolidBrush(this.DayView.IdleTimeBarColor);
            drawParams.Graphics.FillRectangle(idleBkColor, display);
            idleBkColor.Dispose();
           
            int slotMinutes = 0;
            int indicatorMinutes = 0;
            this.GetVisibleApptAndSlotMinutes(ref slotMinutes, ref indicatorMinutes);

            // If the appt doesn't have a scheduled visible portion, show the triangle
            // indicating an appointment is here.
            //
            if (indicatorMinutes == 0)
            {
                Point[] trianglePoints = new Point[] 
				{ 
					new Point(rectInsideColorBar.X - 1, rectInsideColorBar.Y), 
					new Point(rectInsideColorBar.Right, rectInsideColorBar.Y ),
					new Point(rectInsideColorBar.Right, rectInsideColorBar.Y + 6) 
				};

                // Fill the triangle and outline it.
                //
                SolidBrush brush = drawParams.CreateSolidBrush(this.Appointment.BarColor);
                drawParams.Graphics.FillPolygon(brush, trianglePoints);
                drawParams.Graphics.DrawPolygon(gridPen, trianglePoints);
                brush.Dispose();
            }
            else
            {
                Rectangle needToFill = rectInsideColorBar;

                // When the visible minutes equal the slot minutes minus one, the item covers every
                // visible slot exactly, so the whole bar is filled without offset or scaling.
                if (indicatorMinutes != slotMinutes - 1)
                {
                    float percentOfHeight = 0;

                    // Visible minutes can exceed the slot total by one or more, so the ratio is
                    // capped at 1 to keep the bar inside the element.
                    if (indicatorMinutes > slotMinutes)
                        percentOfHeight = 1f;
                    else
                        percentOfHeight = (float)indicatorMinutes / (float)slotMinutes;

                    // For coloring in the appointments, we'll want to start whereever
                    // the appointment starts.
                    //
                    needToFill.Y += this.GetPixelOffsetIntoTimeSlot();

                    // Adjust Rect by the % of indicator rect's height.
                    //
                    needToFill.Height = Convert.ToInt32(needToFill.Height * percentOfHeight);

                    // If it extends outside this timeSlot, move so it's entirely inside
                    //
                    if (needToFill.Y + needToFill.Height > RectInsideBorders.Bottom)
                        needToFill.Y = RectInsideBorders.Bottom - needToFill.Height;
                }

                SolidBrush brush = drawParams.CreateSolidBrush(this.Appointment.BarColor);
                drawParams.Graphics.FillRectangle(brush, needToFill);
                brush.Dispose();
            }
        }
		#endregion DrawForeground

		#region OnMouseEnter

		// Display ToolTip for too-long text
		protected override void OnMouseEnter()
		{
			base.OnMouseEnter();
			
			// don't display a tooltip while the appointment is being resized
			if (!this.AppointmentTextFits && !this.DayView.AppointmentResizeData.Resizing)
			{
                this.DayView.DisplayAppointmentToolTip(this.Appointment, appointmentTextRect);
			}
		}

		#endregion // OnMouseEnter

		#region OnMouseLeave

		// Hide ToolTip displayed by OnMouseEnter
		protected override void OnMouseLeave()
		{
			base.OnMouseLeave ();
			
			// Hiding only when the text does not fit mirrors the condition under which
			// OnMouseEnter may show the tooltip.
			if (!this.AppointmentTextFits)
			{
                this.DayView.HideAppointmentToolTip();
			}
		}

        #endregion // OnMouseLeave

        #region OnDoubleClick

        // when auto dialog is true, we should open for the appointment 
        protected override void OnDoubleClick(bool adjustableArea)
        {
            base.OnDoubleClick( adjustableArea );

            // The dialog opens only when the last mouse-down was a left click, so double-clicks
            // with other buttons do nothing here; any in-place edit is ended first.
            if ( this.DayView.AutoAppointmentDialog && MouseButtons.Left == this.lastMouseDownButton )
            {
                this.DayView.InPlaceApptEditManager.EndCurrentEdit( true );
                this.DayView.CalendarInfo.DisplayAppointmentDialog( this.Appointment );
            }
        }

		#endregion // OnDoubleClick

		#region OnMouseDown

		protected override bool OnMouseDown(
			MouseEventArgs e,
			bool adjustableArea,
			ref UIElement captureMouseForElement)
		{
			// The appointment is resized when the point is at its upper or
			// lower extremity.
			//
            this.operationIsResize = this.PointInAdjustableArea( new Point( e.X, e.Y ), ref this.resizingFromBottom );

			bool captureMouse = base.OnMouseDown( e, adjustableArea, ref captureMouseForElement );

            this.lastMouseDownButton = e.Button;

            return captureMouse;
        }

		#endregion // OnMouseDown

		#region Cursor

		// Set the Cursor appropriately if we're over the "treadmill" part
		public override System.Windows.Forms.Cursor Cursor
		{
			get
			{
                // Locked items keep the default cursor, so no resize or move cursor is offered.
                if ( this.Appointment.Locked )
                    return base.Cursor;

                Point mouseLoc = this.DayView.PointToClient( System.Windows.Forms.Cursor.Position );
                bool pointInLowerAdjustableArea = false;

                // show the resize cursor over the upper or lower edge
                if ( PointInAdjustableArea( mouseLoc, ref pointInLowerAdjustableArea ) )
                    return Cursors.SizeNS;

                // Show the 4-way arrow for the "draggish" part
				if ( PointInColorBar( mouseLoc ) )
					return Cursors.SizeAll; 

				return base.Cursor;
			}
		}

		#endregion // Cursor

		#region SelectableItem

		public override Infragistics.Shared.ISelectableItem SelectableItem
		{
			get 
			{
                // When resizing, the edge slot is found 3 pixels inside the edge being dragged so
                // that the point falls in the slot at that edge rather than its neighbor.
                if (this.operationIsResize)
                {
                    TimeSlotUIElement end;

                    // Find the TimeSlot at the edge being resized
                    if (this.resizingFromBottom)
                        end = this.DayView.TimeSlotNearestPoint(new Point(RectInsideBorders.X + 3, RectInsideBorders.Bottom - 3 ), true);
                    else
                        end = this.DayView.TimeSlotNearestPoint(new Point(RectInsideBorders.X + 3, RectInsideBorders.Y + 3 ), true);

                    // With no slot near the edge, no resize is started and nothing is selected.
                    if (end == null)
                        return null;

                    // Start the resizing...
                    this.DayView.AppointmentResizeData.StartResize(this.resizingFromBottom, this.Appointment, end.OverallPosition);

                    return new SelectableTimeSlot(this.DayView, end.StartDateTime, end.EndDateTime, SelectableTimeSlotType.AppointmentResizing, end.OverallPosition);
                }

				return this.Appointment;
			}
		}

		#endregion // SelectableItem

		#region GetVisibleApptAndSlotMinutes

		private void GetVisibleApptAndSlotMinutes(ref int slotMinutes, ref int apptMinutes)
		{
            DateTime currDate = (DateTime)this.Parent.GetContext(typeof(DateTime));

            // Clamping to the visible slot range keeps the TimeSlots indexers below within the
            // slots currently shown, so hidden parts of the item do not add to the bar.
            int start = Math.Max(this.DayView.GetStartingTimeSlotIndexForAppointmentOnDate(this.Appointment, currDate),
                this.DayView.FirstVisibleTimeSlotIndex);
            int end = Math.Min(this.DayView.GetEndingTimeSlotIndexForAppointmentOnDate(this.Appointment, currDate),
                this.DayView.LastVisibleTimeSlotIndex);

            // The item's start and end on this day are clamped to the clamped slots' bounds so
            // that the minute difference matches only the visible span.
            DateTime start2 = this.DayView.GetStartingDateTimeForAppointmentOnDay(this.Appointment, currDate);
            if (start2 < this.DayView.TimeSlots[start].GetStartDateTimeOnDate(currDate))
                start2 = this.DayView.TimeSlots[start].GetStartDateTimeOnDate(currDate);

            DateTime end2 = this.DayView.GetEndingDateTimeForAppointmentOnDay(this.Appointment, currDate);
            if (end2 > this.DayView.TimeSlots[end].GetEndDateTimeOnDate(currDate))
                end2 = this.DayView.TimeSlots[end].GetEndDateTimeOnDate(currDate);

            TimeSpan diff = end2 - start2;
            apptMinutes = Convert.ToInt32(diff.TotalMinutes);
            // The trailing minus one makes a fully covered range line up with apptMinutes; for
            // example, 2 slots of 30 minutes give 59, which DrawForeground treats as a full bar.
            slotMinutes = (end - start + 1) * (int)DayView.TimeSlotInterval - 1;
        }

		#endregion // GetVisibleApptAndSlotMinutes
		
		#region GetPixelOffsetIntoTimeSlot

		private int GetPixelOffsetIntoTimeSlot()
		{
            // figure the minute offset
			int StartTimeSlotIndex = this.DayView.TimeSlots.GetTimeSlotFromTime(this.Appointment.StartDateTime);
			// The slot's start is rebuilt on the item's own date so that subtracting it leaves
			// only the minutes into the slot.
			DateTime slotTime = new DateTime(this.Appointment.StartDateTime.Year,
				this.Appointment.StartDateTime.Month, this.Appointment.StartDateTime.Day,
				this.DayView.TimeSlots[StartTimeSlotIndex].StartTime.Hour,
				this.DayView.TimeSlots[StartTimeSlotIndex].StartTime.Minute, 0);

			TimeSpan offset = new TimeSpan(0);
            // The offset applies only on the item's starting day; on later days of a multi-day
            // item the bar starts at the top.
            if (this.Appointment.StartDateTime.Date == (DateTime)this.Parent.GetContext(typeof(DateTime)))
                offset = this.Appointment.StartDateTime - slotTime;

            // figure the pixel offset
            float minuteOffsetPercent = (float)offset.TotalMinutes / (int)this.DayView.TimeSlotInterval;
            float pixelOffset = minuteOffsetPercent * this.DayView.TimeSlotHeight;
            return Convert.ToInt32( pixelOffset );
		}

		#endregion // GetPixelOffsetIntoTimeSlot

		#region PointInAdjustableArea

		// Is a certain point within 4 pixels of this element's upper or lower edge;
		// the ref parameter returns whether the point is near the lower edge.
		private bool PointInAdjustableArea( Point mouseLoc, ref bool pointInLowerAdjustableArea )
		{
			Rectangle r = RectInsideBorders;
			r.X += TimeSlotUIElement.COLOR_BAR_WIDTH;
			r.Width -= TimeSlotUIElement.COLOR_BAR_WIDTH;
			// Each edge zone is 8 pixels tall and centered on its edge, reaching 4 pixels outside
			// and 4 inside; the color bar strip is excluded so that it stays the move area.
			r.Offset( 0, -4 );
			r.Height = 8;

			Rectangle r2 = RectInsideBorders;
			r2.X += TimeSlotUIElement.COLOR_BAR_WIDTH;
			r2.Width -= TimeSlotUIElement.COLOR_BAR_WIDTH;
			r2.Offset( 0, r2.Height - 4 );
			r2.Height = 8;

			// When both zones contain the point, as in a very short item, the lower edge wins.
			pointInLowerAdjustableArea = r2.Contains( mouseLoc );
			return r.Contains( mouseLoc ) || r2.Contains( mouseLoc );
		}

		#endregion // PointInAdjustableArea
		
		#region PointInColorBar

		// Is a certain point inside this element's color bar
		internal bool PointInColorBar( Point point )
		{
            Rectangle r = RectInsideBorders;
            r.Width = LEFT_MARGIN;

            return r.Contains( point );
		}

		#endregion // PointInColorBar

        #region PointInBodyArea

        // Is a certain point inside this element's "body";
        // the part to the right of the Color Bar rect
        internal bool PointInBodyArea(Point point)
        {
            Rectangle r = RectInsideBorders;
            r.X += LEFT_MARGIN;
            r.Width -= LEFT_MARGIN;

            return r.Contains(point);
        }
        #endregion //PointInBodyArea

		#region Constants

		internal static readonly string	FONT_NAME = "Tahoma";
		internal static readonly int	FONT_SIZE = 8;
		internal static readonly DefaultableBoolean FONT_BOLD = DefaultableBoolean.False;
		internal static readonly DefaultableBoolean FONT_ITALIC = DefaultableBoolean.False;
		internal static readonly DefaultableBoolean FONT_UNDERLINE = DefaultableBoolean.False;
		internal static readonly DefaultableBoolean FONT_STRIKEOUT = DefaultableBoolean.False;
		/// <summary>
		/// The left margin is the color bar width plus 2 pixels of gap before content.
		/// </summary>
		internal static readonly int LEFT_MARGIN = TimeSlotUIElement.COLOR_BAR_WIDTH + 2;

		#endregion

		#region DayView
		internal UltraDayView DayView
		{
			get
			{
				return (UltraDayView) this.Control;
			}
		}
		#endregion    

		#region Appointment
		internal Appointment Appointment
		{
			get
			{
				return	(Appointment) this.PrimaryContext;
			}
			set
			{
				this.PrimaryContext = value;
			}
		}
		#endregion // Appointment
		
		#region AppointmentTextFits

		internal bool AppointmentTextFits
		{
			get { return appointmentTextFits; }
		}

		#endregion // AppointmentTextFits
		
		#region InPlaceEditorBounds

		internal Rectangle InPlaceEditorBounds
		{
			get 
			{ 
				Point location = this.InPlaceEditorLocation;
				Size size = this.InPlaceEditorSize;

				return new Rectangle( location.X, location.Y, size.Width, size.Height ); 
			}
		}

		#endregion // InPlaceEditorBounds

		#region InPlaceEditorLocation

		internal Point InPlaceEditorLocation
		{
			get 
			{
				// The in-place editor starts just right of the color bar and 1 pixel below the
				// top, and its size leaves the same insets.
				return new Point( this.RectInsideBorders.Left + TimeSlotUIElement.COLOR_BAR_WIDTH + 2,
					this.RectInsideBorders.Y + 1 );
			}
		}

		#endregion // InPlaceEditorLocation

		#region InPlaceEditorSize

		internal Size InPlaceEditorSize
		{
			get 
			{
				return new Size( RectInsideBorders.Width - ( TimeSlotUIElement.COLOR_BAR_WIDTH + 2 ), 
					RectInsideBorders.Height - 1 ); 
			}
		}

		#endregion // InPlaceEditorSize
	}

	#endregion	AppointmentUIElement class
}
