using System;
using System.Windows.Forms;
using System.Drawing;
using Infragistics.Win;

namespace Infragistics.Win.UltraWinSchedule.DayView
{
    #region DayHeaderUIElement

    /// <summary>
    /// Header for one visible day. Its position in the day view's VisibleDays is held in
    /// VisibleDayIndex, and that same VisibleDay is kept as PrimaryContext.
    /// </summary>
    public class DayHeaderUIElement : UIElement
    {
        #region Protected

        protected override void DrawForeground(ref UIElementDrawParams drawParams)
        {
            // The edge lines and the today line below are drawn only when the header paints its
            // own back color, which needs today's date plus a today appearance or Office2003
            // style.
            if (!ShouldDrawBackColor)
                return;

            System.Drawing.Pen sunkenBorderHighPen = drawParams.GetPen(Infragistics.Win.DrawCache.PenType.SunkenBorderHigh, SystemColors.ControlLightLight);
            System.Drawing.Pen sunkenBorderLowPen = drawParams.GetPen(Infragistics.Win.DrawCache.PenType.SunkenBorderLow, SystemColors.ControlDark);
            Rectangle rectInsideBorders = RectInsideBorders;

            // The first header draws a light left edge and the last draws a dark right edge, so
            // the row of headers reads as one sunken panel.
            if (IsFirstVisibleHeader)
                drawParams.Graphics.DrawLine(sunkenBorderHighPen, new Point(rectInsideBorders.Left, rectInsideBorders.Top), new Point(rectInsideBorders.Left, rectInsideBorders.Bottom - 2));


            if (IsLastVisibleHeader)
                drawParams.Graphics.DrawLine(sunkenBorderLowPen, new Point(rectInsideBorders.Right - 1, rectInsideBorders.Top), new Point(rectInsideBorders.Right - 1, rectInsideBorders.Bottom - 2));

            // This pen comes from CreatePen and not from the draw cache, so it is disposed here
            // once the line is drawn.
            System.Drawing.Pen testPen = Utilities.CreatePen(DayView.TodayBorderColor);

            // On the last header the line stops one pixel short, so it does not cover the dark
            // right edge drawn above.
            int w = IsLastVisibleHeader ? 1 : 0;

            drawParams.Graphics.DrawLine(testPen, new Point(rectInsideBorders.Left, rectInsideBorders.Bottom - 2), new Point(rectInsideBorders.Right - w, rectInsideBorders.Bottom - 2));

            testPen.Dispose();
        }

        /// <summary>
        /// The back color is painted only for a header that passes ShouldDrawBackColor, and in
        /// every other case nothing is filled.
        /// </summary>
        protected override void DrawBackColor( ref UIElementDrawParams drawParams )
        {
            if( ShouldDrawBackColor)
            {
                base.DrawBackColor( ref drawParams );
                return;
            }
        }

        protected override void InitAppearance( ref AppearanceData appearance, 
			ref AppearancePropFlags requestedProps )
        {
            // Determine if this is today
            bool isToday = this.DayView.VisibleDays[ this.VisibleDayIndex ].Date.Date == DateTime.Today;

            // Whether the day is today is worked out from the date part alone, so the time of day
            // never changes the result.
            this.DayView.ResolveDayHeaderAppearance( isToday, ref appearance, ref requestedProps );

            // Call the base's implementation
            base.InitAppearance( ref appearance, ref requestedProps );
        }

        protected override void OnDoubleClick(bool adjustableArea)
        {
            // First call the base's implementation
            base.OnDoubleClick (adjustableArea);

            // Only display the Edit dialog if AutoAppointmentDialog
            // is set to true and the user double-clicked the left
            // mouse button
            if ( this.DayView.AutoAppointmentDialog &&
                System.Windows.Forms.MouseButtons.Left == this.lastMouseDownButton )
            {
                // Any in-place edit is committed before the dialog opens, so the new appointment
                // dialog starts from saved data.
                this.DayView.InPlaceApptEditManager.EndCurrentEdit(true);
                this.DayView.DisplayAppointmentDialog(true, this.DayView.VisibleDays[this.VisibleDayIndex].Date);

            }
        }

        protected override bool OnMouseDown(System.Windows.Forms.MouseEventArgs e, 
			bool adjustableArea, ref UIElement captureMouseForElement)
        {
            // First call the base's implementation
            bool result = base.OnMouseDown(e, adjustableArea, ref captureMouseForElement);
            
            // The button is kept so OnDoubleClick can open the dialog only for a left-button
            // double click, since that handler gets no mouse args.
            this.lastMouseDownButton = e.Button;

            return result;
        }

        protected override void PositionChildElements()
        {
            // Don't bother clearing out the collection - the helpers
            // that extract the elements called later in this method do
            // the job for us
			string format = string.Empty;
			int nAdjustment = 0;
			// Old children are kept aside and the collection is set to null.
			// ExtractExistingElement then pulls reusable elements out of oldElements, and anything
			// not taken is dropped.
			UIElementsCollection oldElements = this.ChildElements;
			this.childElementsCollection = null;

			// Get initial element data to determine whether an image is used
			AppearanceData appData = new AppearanceData();
			AppearancePropFlags flags = (AppearancePropFlags.FontData | AppearancePropFlags.Image | AppearancePropFlags.ImageHAlign |
					AppearancePropFlags.ImageVAlign | AppearancePropFlags.TextHAlign | AppearancePropFlags.TextVAlign);
			
			this.InitAppearance(ref appData, ref flags);

			// Determine if image has been set to differentiate between base Font property and Appearance.Font
			bool hasImage = ((appData.Image != null) && (appData.Image is System.Drawing.Image));

			// Cast data object back to Image
			System.Drawing.Image imgIcon = (appData.Image) as System.Drawing.Image;

			// Incorporate space used by image if one has been set
			int maxWidthPerDay = this.DayView.GetVisibleDayWidth(0);
			// One pixel less than the inner height. With an image, the height is capped at the
			// image height, e.g. inner height 20 and image height 16 give 16.
			int maxHeightPerDay = this.RectInsideBorders.Height - 1;

			if ( hasImage )
			{
				// Determine the amount of space available for the text, taking the location of the icon into account
				maxWidthPerDay -= imgIcon.Size.Width + 4; // Assuming icon will be placed left of or to right of day text
				maxHeightPerDay = Math.Min (maxHeightPerDay, imgIcon.Size.Height);
			}

			
			// Setup variables for day header string
			VisibleDay visibleDay = DayView.VisibleDays[ this.VisibleDayIndex ];

			// A non-empty VisibleDay.Text is shown as it stands, and no format is chosen.
			bool hasDayTextFormat = ((visibleDay.Text != null) && visibleDay.Text.Length > 0);

			if( false == hasDayTextFormat )
			{
				// Calculate the long date pattern that should be used to display
				// the day of the week and the date. This is dependent upon
				// the dimensions of the control as well
				format = this.GetDayHeaderFormat( maxWidthPerDay, appData );
			}

			// Reuse an existing text element or create a new one
			TextUIElement textElement = (TextUIElement) UIElement.ExtractExistingElement (oldElements, typeof(TextUIElement), true);

			if (textElement == null )
			{
                // The placeholder text is always replaced by strTextContent before the element is
                // added.
                textElement = new TextUIElement( this, "foo" );
			}
			else
			{
				// A reused element may still carry the alignment from its last layout, so it is
				// reset to the defaults.
				textElement.TextHAlign = HAlign.Default;
				textElement.TextVAlign = VAlign.Default;
			}
			
			Rectangle rect = this.RectInsideBorders;
            Rectangle textRect = rect;					// Set default to current rect
			ImageUIElement imgElement;
			Rectangle imgRect;

			// If there is an image, determine whether it should be placed left or right
			if ( hasImage )
			{
				if ( (appData.ImageHAlign == HAlign.Left) || (appData.ImageHAlign == HAlign.Right) )
				{
					// Create element and size the upper "area" to have it fit the image with two pixel padding
					imgElement = new ImageUIElement(this, imgIcon);
					imgRect = rect;
					
					if ( appData.ImageHAlign == HAlign.Left )
					{
						// Left image: 2 pixels of padding, and the text starts 2 pixels after the
						// image.
						imgRect.X += 2;
						imgRect.Width = imgIcon.Width;
                        imgRect.Height = maxHeightPerDay;

						// Resize text placement					
                        textRect.X += imgRect.Width + 2;
						textRect.Width -= imgRect.Width + 2;
					}
					else	// imgRect.X will not be compensated since text will continue to start on the left side
					{
						// Right image: it is pinned 2 pixels in from the right edge, then moved
						// further left by 2 in flat mode or 4 otherwise, so it clears the border.
						imgRect.X = imgRect.Right - imgIcon.Width - 2;
						imgRect.Width = imgIcon.Width;
                        imgRect.Height = maxHeightPerDay;
						
						// Resize text placement
						nAdjustment = (this.DayView.FlatMode == true ? 2 : 4);
						imgRect.X -= nAdjustment;
                        textRect.Width -= imgRect.Width + 2;
					}

					// if image wont completely fit inside allocated region, align top, 
					// center, or bottom according to user specified ImageVAlign property
					if ( imgRect.Height < rect.Height)
					{
						switch (appData.ImageVAlign)
						{
							case VAlign.Top:
								imgRect.Y += 2;
								break;

							case VAlign.Default:
							case VAlign.Middle:
								imgRect.Y += (rect.Height - imgRect.Height) / 2;
								break;

							case VAlign.Bottom:
								imgRect.Y = (rect.Bottom - imgRect.Height) - 3;
								break;
						}
					}
					
					imgElement.Rect = imgRect;
					this.ChildElements.Add(imgElement);
				}
			}

			Size s = Size.Empty;
			string strTextContent = string.Empty;

			if(hasDayTextFormat)
			{
				strTextContent = visibleDay.Text;
			}
			else if("d".Equals(format))
			{
				// The format "d" on its own is the standard short date pattern, so "%d" is used to
				// get the day number alone.
				strTextContent = visibleDay.Date.ToString("%d");
			}
			else
			{
				string dayFormat = format;
				if (this.DayView.DayTextFormat == null || this.DayView.DayTextFormat.Length == 0)
				{
					this.DayView.ApplyDayOfWeekDescriptionToFormatString(visibleDay.Day.Date, ref dayFormat);
					this.DayView.ApplyMonthOfYearDescriptionToFormatString(visibleDay.Day.Date, ref dayFormat);
				}
				strTextContent = visibleDay.Date.ToString(dayFormat);
			}

			// Determine the amount of space needed to display this header
			s = this.DayView.MeasureString( appData, null, strTextContent);
			// Width the text needs. For a center or default image, the image width plus 4 is
			// added, because such an image sits just before the text.
			int currentWidth = s.Width;

			// Incorporate the width of a centered or default aligned image

			if ( hasImage )
			{
				if ( (appData.ImageHAlign == HAlign.Center) || (appData.ImageHAlign == HAlign.Default) )
				{
					currentWidth += imgIcon.Size.Width + 4;
				}
			}
			
			// The text must be compensated so that it is aligned relevantly, if the width of text is less than the width of the allocated area for the text
            if (appData.TextHAlign != HAlign.Left && currentWidth < textRect.Width)	// Left aligned text needs no adjustment
			{
				if (appData.TextHAlign == HAlign.Right)
				{
                    // Right-aligned text also moves in 2 pixels in flat mode or 4 otherwise,
                    // matching the right image inset.
                    textRect.X = textRect.Right - currentWidth;
					nAdjustment = (this.DayView.FlatMode == true ? 2 : 4);
                    textRect.X -= nAdjustment;
				}
				else	//	Center the text within the allocated area
				{
                    // Example: 100 wide with 60 needed moves the text 20 pixels in.
                    textRect.X += (textRect.Width - currentWidth) / 2;
				}

                textRect.Width = currentWidth;
			}
			
			// A centered or default aligned image is placed in front of the text
			if ( hasImage )
			{
				if ( (appData.ImageHAlign == HAlign.Center) || (appData.ImageHAlign == HAlign.Default) )
				{
					imgElement = new ImageUIElement(this, imgIcon);
                    // A center or default image starts 2 pixels inside the text rect that was just
                    // aligned, and the text is then pushed right by the image width plus 4.
                    imgRect = textRect;
					imgRect.X += 2;	// Provide 2 pixel padding between left edge of image and textRect
					imgRect.Width = imgIcon.Width;
					imgRect.Height = maxHeightPerDay;
					
                    // Vertical alignment is applied only when the image plus 2 pixels is shorter
                    // than the text rect.
                    if ((imgRect.Height + 2) < textRect.Height) // Only apply if the image can't fill the entire height of the textRect
					{
						switch (appData.ImageVAlign)
						{
							case VAlign.Top:
								imgRect.Y += 2;
								break;

							case VAlign.Default:
							case VAlign.Middle:
                                imgRect.Y += (textRect.Height - imgRect.Height) / 2;
								break;

							case VAlign.Bottom:
                                imgRect.Y = (textRect.Bottom - imgRect.Height) - 3;
								break;
						}
					}

					imgElement.Rect = imgRect;
					this.ChildElements.Add(imgElement);

					// Resize bounding rect to position textContent to the right of the icon
                    textRect.X += imgRect.Width + 4; // Set text to start to 2 pixel padding after bounding rect for image
                    textRect.Width -= imgRect.Width + 4;
				}
			}

			// Finally, wrap up the method call
			textElement.Rect = textRect;
			textElement.Text = strTextContent;
			this.ChildElements.Add (textElement);
        }
        #endregion Protected

        #region Internal

        /// <summary>
		/// Retrieves the appropriate string to be applied as a format to the day header.
		/// </summary>
		/// <param name="availableSpace">The amount of space currently available for the text</param>
		/// <param name="appearanceData">Resolved appearance data for the AppearanceData object containing the appropriate font information</param>
		/// <returns>The day header format associated with the space requirements and font dimensions</returns>
		internal string GetDayHeaderFormat(int availableSpace, AppearanceData appearanceData)
		{
			// If a user-defined DayTextFormat has been defined, this should be used, instead of determing the format based on the amount of available space
			if (this.DayView.DayTextFormat != null && this.DayView.DayTextFormat.Length > 0)
			{
				return this.DayView.DayTextFormat;
			}
			// Declare control method variables
			bool			maxDimensionExceeded	= false;
			// The cached Graphics and any font built here are released in the finally block, even
			// when measuring throws.
			Graphics		graphics		= DrawUtility.GetCachedGraphics( this.DayView );
			System.Drawing.Font			facelessFont;
			bool			destroyFont;
			Size			textDimensions;
			string			formatString;
			string			dayheaderFormat			= string.Empty;
			

			// Get the font data to apply to the DayTextFormat string
			facelessFont = appearanceData.CreateFont( this.DayView.Font );
			if ( facelessFont == null )
			{
				// Fall back on Control's font
				destroyFont = false;
				facelessFont = this.DayView.Font;
			}
			else
			{
				// Since this font has been created, it needs to be destroyed later
				destroyFont = true;
			}

			// Enter try-finally statement to destroy font back and graphics object ASAP
			try
			{
				// Iterate through the four custom pattern strings. The first pattern whose text fits
				// the available space for all visible days is used
				for (int counter = 0; counter < 4; counter++)
				{
					maxDimensionExceeded = false;

					switch (counter)
					{						
						case 0:
							formatString = System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.LongDatePattern;

							UltraScheduleControlBase.StripYearPortionFromFormatString( ref formatString );
							UltraScheduleControlBase.CleanFormatString( ref formatString );
							UltraScheduleControlBase.StripLiteralsOffEndsOfDateFormatString( ref formatString );

							break;

						case 1:
							formatString = System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.LongDatePattern;
							
							UltraScheduleControlBase.StripYearPortionFromFormatString( ref formatString );
							UltraScheduleControlBase.CleanFormatString( ref formatString );
							UltraScheduleControlBase.StripLiteralsOffEndsOfDateFormatString( ref formatString );

							UltraScheduleControlBase.ReplaceIfNotInsideLiteralString( "MMMM", "MMM", ref formatString );
							UltraScheduleControlBase.StripLiteralsOffEndsOfDateFormatString( ref formatString );

							break;

						case 2:
							formatString = System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.LongDatePattern;
							
							UltraScheduleControlBase.StripYearPortionFromFormatString( ref formatString );
							UltraScheduleControlBase.CleanFormatString( ref formatString );
							UltraScheduleControlBase.StripLiteralsOffEndsOfDateFormatString( ref formatString );
							
							UltraScheduleControlBase.ReplaceIfNotInsideLiteralString( "MMMM", "MMM", ref formatString );
							UltraScheduleControlBase.StripLiteralsOffEndsOfDateFormatString( ref formatString );

							UltraScheduleControlBase.ReplaceIfNotInsideLiteralString("dddd", "ddd", ref formatString );
							UltraScheduleControlBase.StripLiteralsOffEndsOfDateFormatString( ref formatString );
							break;

						case 3:
							formatString = System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.LongDatePattern;
							
							UltraScheduleControlBase.StripYearPortionFromFormatString( ref formatString );
							UltraScheduleControlBase.CleanFormatString( ref formatString );
							UltraScheduleControlBase.StripLiteralsOffEndsOfDateFormatString( ref formatString );
							
							UltraScheduleControlBase.ReplaceIfNotInsideLiteralString( "M", string.Empty, ref formatString );
							UltraScheduleControlBase.StripLiteralsOffEndsOfDateFormatString( ref formatString );

							UltraScheduleControlBase.ReplaceIfNotInsideLiteralString("dddd", "ddd", ref formatString );
							
							// If only "d" is left, it becomes "dd", because "d" on its own is read
							// as the short date pattern.
							if ( "d".Equals( formatString ) )
								formatString = "dd";
							
							UltraScheduleControlBase.ReplaceIfNotInsideLiteralString(",", string.Empty, ref formatString );
							UltraScheduleControlBase.ReplaceIfNotInsideLiteralString("  ", " ", ref formatString );
							UltraScheduleControlBase.StripLiteralsOffEndsOfDateFormatString( ref formatString );
							break;

						// Out of luck: Just use the ShortDatePattern scrubbed of year references
						default:
							formatString = System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern;
							
							UltraScheduleControlBase.StripYearPortionFromFormatString( ref formatString );
							UltraScheduleControlBase.CleanFormatString( ref formatString );
							UltraScheduleControlBase.StripLiteralsOffEndsOfDateFormatString( ref formatString );
							break;
					}

					// Each day is measured after its day and month descriptions are applied, since
					// names differ in length from day to day. The first one that does not fit
					// rejects this format.
					for (int i = 0; i < this.DayView.VisibleDays.Count; i++)
					{
						string dayHeaderString = formatString;

						// Fetch the appropriate day of week and month of year to display
						this.DayView.ApplyDayOfWeekDescriptionToFormatString(this.DayView.VisibleDays[i].Day.Date, ref dayHeaderString);
						this.DayView.ApplyMonthOfYearDescriptionToFormatString(this.DayView.VisibleDays[i].Day.Date, ref dayHeaderString);

						// Determine the space requirement
						textDimensions = graphics.MeasureString( this.DayView.VisibleDays[i].Day.Date.ToString( dayHeaderString ), facelessFont).ToSize();

						if (textDimensions.Width > availableSpace)
						{
							maxDimensionExceeded = true;
							break;
						}

					}

					if ( false == maxDimensionExceeded )
					{
						// Cut the iteration short if the exact match to the available screen real estate is met
						dayheaderFormat = formatString;
						break; // Exit loop - display string has been determined
					}
					else
					{
						continue; // Try next format string
					}
				}

				// If no step fits, the short date pattern without the year is used, even if it is
				// still too wide.
				if ( true == maxDimensionExceeded )
				{
					// Can we get any further than this? Use the short date pattern with no year description
					formatString = System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern;

					UltraScheduleControlBase.StripYearPortionFromFormatString( ref formatString );
					UltraScheduleControlBase.CleanFormatString( ref formatString );
					UltraScheduleControlBase.StripLiteralsOffEndsOfDateFormatString( ref formatString );

					dayheaderFormat = formatString;
				}
			}
			finally
			{
				// Release cached graphics object as soon as possible
				DrawUtility.ReleaseCachedGraphics( graphics );

				if ( destroyFont )
					facelessFont.Dispose();
			}
			
			return dayheaderFormat;
		}

        internal void SetPrimaryContext(object context)
        {
            this.PrimaryContext = context;
        }

        internal UltraDayView DayView
		{
			get
			{
				return (UltraDayView)this.Control;
			}
		}

        internal int VisibleDayIndex
        {
            get
            {
                return this.visibleDayIndex;
            }
            set
            {
                this.visibleDayIndex = value;
                // Changing the index also moves PrimaryContext to the matching VisibleDay, so the
                // two stay in step.
                this.PrimaryContext = this.DayView.VisibleDays[value];
            }
        }
        #endregion Internal

        #region Constants

        internal static readonly System.String FONT_NAME			= "Tahoma";
		internal static readonly System.Int32  FONT_SIZE			= 8;
        internal static readonly DefaultableBoolean FONT_BOLD			= DefaultableBoolean.False;
        internal static readonly DefaultableBoolean FONT_ITALIC		= DefaultableBoolean.False;
        internal static readonly DefaultableBoolean FONT_UNDERLINE	= DefaultableBoolean.False;
        internal static readonly DefaultableBoolean FONT_STRIKEOUT	= DefaultableBoolean.False;

        #endregion Constants

        #region Private


        private bool ShouldDrawBackColor
        {
            get
            {
                // The back color is drawn only for today. Office2003 style always draws it. Other
                // styles need a today header appearance with a back color or ForceApply set for
                // the current enabled state.
                bool isTodaysDate = this.DayView.VisibleDays[ this.VisibleDayIndex ].Date.Date == DateTime.Today;

                if ( ! isTodaysDate )
                    return false;

                if ( this.DayView.CalendarLook.ViewStyle == ViewStyle.Office2003 )
                    return true;

                if ( ! this.DayView.CalendarLook.HasTodayHeaderAppearance )
                    return false;
					
                AppearanceBase todayHeaderAppearance = this.DayView.CalendarLook.TodayHeaderAppearance;

                if ( this.Enabled )
                {
                    if ( todayHeaderAppearance.HasPropertyBeenSet(AppearancePropFlags.BackColor) || 
						todayHeaderAppearance.HasPropertyBeenSet(AppearancePropFlags.ForceApply) )
                        return true;					
                }

                if ( ! this.Enabled )
                {
                    if (todayHeaderAppearance.HasPropertyBeenSet(AppearancePropFlags.BackColorDisabled) || 
						todayHeaderAppearance.HasPropertyBeenSet( AppearancePropFlags.ForceApplyDisabled) )
                        return true;
                }

                return false;
            }
        }

        private bool IsFirstVisibleHeader
        {
            get
            {				
                return this.VisibleDayIndex == 0;
            }
        }

        private bool IsLastVisibleHeader
        {
            get
            {
                // This is true only for the header at the last index of VisibleDays.
                return ( this.VisibleDayIndex == this.DayView.VisibleDays.Count - 1 );
            }
        }
        #endregion Private

        #region Members

        private int visibleDayIndex;
        System.Windows.Forms.MouseButtons lastMouseDownButton = 0;

        #endregion Members

        #region Constructor

        public DayHeaderUIElement(UIElement parent, int visibleDayIndex) : base( parent )
        {
            this.visibleDayIndex = visibleDayIndex;
            this.PrimaryContext = this.DayView.VisibleDays[ visibleDayIndex ];
        }
        #endregion Constructor
    }

	#endregion DayHeaderUIElement
}
