namespace Infragistics.Win.UltraWinSchedule.MonthViewSingle
{
    using System;
    using System.Drawing;
    using System.Windows.Forms;
    using Infragistics.Win;
    using DayOfWeek = Infragistics.Win.UltraWinSchedule.DayOfWeek;

    #region DayNumberUIElement

    /// <summary>
    /// UIElement object for a day number.
    /// This element is parented by a DayUIElement.
    /// </summary>
    public class DayNumberUIElement : UIElement
    {
        private string text = "";

        #region CTOR

        /// <summary>
        /// Initiates an instance of DayNumberUIElement
        /// </summary>
        /// <param name="parent">parent of this element</param>
        public DayNumberUIElement(UIElement parent) : base(parent){}

        #endregion //CTOR

        #region InitText

        internal void InitText(string text)
        {
            this.text = text;
        }

        #endregion //InitText

        #region DrawImageBackground
        /// <summary>
        /// Do nothing
        /// </summary>
        /// <param name="drawParams">drawParams</param>
        protected override void DrawImageBackground(ref UIElementDrawParams drawParams) { }
        #endregion //DrawImageBackground

        #region DrawForeground
        /// <summary>
        /// Draws the foreground of the control, specifically the underline for the current day.
        /// </summary>
        /// <param name="drawParams">drawParams</param>
        protected override void DrawForeground(ref UIElementDrawParams drawParams)
        {
            UltraMonthViewSingle mvs = this.Control as UltraMonthViewSingle;

            // The today underline is drawn for every view style except Default.
            if(mvs.CalendarLook.ViewStyle == ViewStyle.Default)
                return;

            DayUIElement day = this.GetAncestor(typeof(DayUIElement)) as DayUIElement;

            // we only draw the under-line for the current day
            if(day.Date.Date != DateTime.Today)
                return;

            Color borderColor;

            if (mvs.ThemesActive)
            {
                borderColor = mvs.TodayBorderColor;
            }
            else
            {
                // if the 'selected day' (usually Today) is selected, we use the indicated border color
                AppearancePropFlags requestedPropsSDA = AppearancePropFlags.BackColor;

                AppearanceData sdaApp = new AppearanceData();

                // Without themes, the underline takes the back color that the selected-day
                // appearance gives for today, so it matches the selected-day highlight.
                mvs.ResolveSelectedDayAppearance(DateTime.Today, ref sdaApp, ref requestedPropsSDA);

                borderColor = sdaApp.BackColor;
            }

            Rectangle rect = this.RectInsideBorders;

            Pen linePen = Utilities.CreatePen(borderColor);

            // The underline sits on the last pixel row inside the borders, from Left to Right - 1,
            // because Bottom and Right lie just outside the rectangle.
            drawParams.Graphics.DrawLine(linePen, new Point(rect.Left, rect.Bottom - 1), new Point(rect.Right - 1, rect.Bottom - 1));

            linePen.Dispose();
        }
        #endregion //DrawForeground

        #region DrawBackColor
        /// <summary>
        /// Call base.DrawBackColor if the day is selected AND the header appearance is different to the day appearance
        /// </summary>
        /// <param name="drawParams">drawParams</param>
        protected override void DrawBackColor(ref UIElementDrawParams drawParams)
        {
            UltraMonthViewSingle mvs = (UltraMonthViewSingle)this.Control;
            DayUIElement day = (DayUIElement)this.Parent;

            // a day is selected
            if(mvs.CalendarInfo.SelectedDateRanges.Exists(day.Date))
            {
                // we aren't going to be drawing the DayUIElement if the day is selected
                // so we have to do it here.
                // the back-color of the header should be drawn if it's different to the back-color of the day
                base.DrawBackColor(ref drawParams);

                return;
            }

            // determine day appearance
            AppearanceData dayAppData = new AppearanceData();
            AppearanceData headerAppData = new AppearanceData();
            AppearancePropFlags flags = default(AppearancePropFlags);

            flags = AppearancePropFlags.BackColorDisabled | 
                AppearancePropFlags.BackColor |
                AppearancePropFlags.BorderColor | 
                AppearancePropFlags.ForeColorDisabled;

            mvs.ResolveDayAppearance(day.Date, ref dayAppData, ref flags);

            flags = AppearancePropFlags.BackColorDisabled | 
                AppearancePropFlags.BackColor |
                AppearancePropFlags.BorderColor | 
                AppearancePropFlags.ForeColorDisabled;
            
            mvs.ResolveDayHeaderAppearance(day.Date, ref headerAppData, ref flags);

            // Skip the separate number back color when the day and header resolve to equal
            // appearance data, since the day's own back color already shows through unchanged.
            if(((ValueType)dayAppData).Equals((ValueType)headerAppData))
            {
                return;
            }

            base.DrawBackColor(ref drawParams);
        }
        #endregion //DrawBackColor

        #region InitAppearance
        /// <summary>
        /// Resolves this elements appearance based on whether the day with which it's associated
        /// is selected or not
        /// </summary>
        /// <param name="appearance">Appearance data to be initialized.</param>
        /// <param name="requestedProps">The requested flags indicate which properties the UIElement's current 
        /// code is most interested in obtaining, but the resolvers are not guaranteed to resolve only these.</param>
        protected override void InitAppearance(ref AppearanceData appearance, ref AppearancePropFlags requestedProps)
        {
            DayUIElement day = this.GetAncestor(typeof(DayUIElement)) as DayUIElement;
            UltraMonthViewSingle mvs = this.Control as UltraMonthViewSingle;
            

            if(mvs.IsDaySelected(day.Date))
            {
                // we need special resolving for the selected day, if it's being drawns as a CurrentDayNumberSelectionArea
                if(this.ShouldAddCurrentDayNumberSelectionAreaElement)
                {
                    AppearancePropFlags tempFlags = AppearancePropFlags.BackColor | AppearancePropFlags.BackColorDisabled | 
                        AppearancePropFlags.BorderColor | AppearancePropFlags.ForeColor | AppearancePropFlags.ForeColorDisabled |
                        AppearancePropFlags.FontData;

                    AppearancePropFlags tempFlagsCopy = tempFlags;
                    // Only the header properties the caller asked for are resolved here, but all
                    // of them are then cleared from requestedProps, so the selected-day resolve
                    // that follows cannot override back, border, fore color or font for the
                    // highlighted today number.
                    tempFlagsCopy &= requestedProps;

                    mvs.ResolveDayHeaderAppearance(day.Date, ref appearance, ref tempFlagsCopy);

                    // mark resolution bits as taken care of
                    requestedProps &= ~tempFlags;
                }

                // bring in apps for selected state
                mvs.ResolveSelectedDayHeaderAppearance(day.Date, ref appearance, ref requestedProps);
            }
            else
            {
                mvs.ResolveDayHeaderAppearance(day.Date, ref appearance, ref requestedProps);
            }
        }
        #endregion //InitAppearance

        #region AddChildUIElements
        // this method will be called to add child ui elements 
        // if it's determined that the child uielements have
        // to be recreated.
        // this will happen when the control bounds change or
        // if the text changes
        private void AddChildUIElements(UIElementsCollection oldElements)
        {
            Rectangle rect = this.RectInsideBorders;
            
            //add a TextUIElement representing the Text with the
            //given rect
            UltraMonthViewSingle mvs = (UltraMonthViewSingle)this.Control;
            DayUIElement parent = this.GetAncestor(typeof(DayUIElement)) as DayUIElement;
            
            AppearanceData appData = new AppearanceData();
            AppearancePropFlags flags = default(AppearancePropFlags);

            flags = AppearancePropFlags.AllRenderingPropFlags;

            this.InitAppearance(ref appData, ref flags);

            // InitAppearance has already cleared the flags it resolved, so this call only fills in
            // what is still requested, such as images and alignment for a selected day.
            mvs.ResolveDayHeaderAppearance(parent.Date, ref appData, ref flags);

            ImageUIElement imageElem = null;
            
            if(appData.HasPropertyBeenSet(AppearancePropFlags.Image))
            {
                Image img = (Image)appData.Image;

                if(img != null)
                {
                    imageElem = new ImageUIElement(this, img);
                }

                // If the image property is set but holds null, a null child is still added and
                // passed to the image alignment call.
                this.ChildElements.Add(imageElem);

                mvs.AlignImageUIElement(imageElem, mvs.ConvertHAlignVAlignToContentAlignment(appData.ImageHAlign, appData.ImageVAlign));
            }

            Rectangle textRect = rect;

            if(imageElem != null)
            {
                int x = rect.Left, y = rect.Top, width = rect.Width, height = rect.Height;

                if(appData.ImageHAlign == HAlign.Left)
                {
                    // With the image on the left, the text starts after it and loses its width;
                    // with the image on the right only the width shrinks. Any other alignment
                    // leaves the text over the whole rect.
                    x += imageElem.Rect.Width;
                    width -= imageElem.Rect.Width;
                }
                else if(appData.ImageHAlign == HAlign.Right)
                {
                    width -= imageElem.Rect.Width;
                }

                textRect = new Rectangle(x, y, width, height);
            }

            if(this.ShouldAddCurrentDayNumberSelectionAreaElement)
            {
                int textWidth = mvs.MeasureString(this.text, parent).Width;

                Rectangle indicatorRect = textRect;
                
                indicatorRect.Width = textWidth;

                // Centering uses the full rect rather than textRect, so an image on one side does
                // not shift a centered highlight. Example: rect.X 10, width 40, text width 12
                // gives X = 10 + 20 - 6 = 24.
                if(appData.TextHAlign == HAlign.Center)
                    indicatorRect.X = rect.X + rect.Width / 2 - textWidth / 2;
                else if(appData.TextHAlign == HAlign.Right)
                    indicatorRect.X = textRect.Right - textWidth;

                // Shorten by one pixel so the highlight stops above the row where DrawForeground
                // draws today's underline.
                indicatorRect.Height -= 1;

                CurrentDayNumberSelectionAreaUIElement selArea = UIElement.ExtractExistingElement(
                    oldElements, typeof(CurrentDayNumberSelectionAreaUIElement), true) as CurrentDayNumberSelectionAreaUIElement;

                if(selArea == null)
                    selArea = new CurrentDayNumberSelectionAreaUIElement(this, this.text);
                else
                    selArea.Initialize(this.text);

                selArea.Rect = indicatorRect;

                this.ChildElements.Add(selArea);
            }
            else
            {
                TextUIElement textElem  = UIElement.ExtractExistingElement(oldElements, typeof(TextUIElement), true) as TextUIElement;

                if(textElem == null)
                    textElem = new TextUIElement(this, this.text);
                else
                    textElem.Text = this.text; 

                textElem.Rect = textRect;

                this.ChildElements.Add(textElem);
            }

        }
        #endregion AddChildUIElements

        #region DrawsFocusRect
        /// <summary>
        /// Returns true when the day with which this element is associated is activated.
        /// </summary>
        protected override bool DrawsFocusRect
        {
            get
            {
                UltraMonthViewSingle mvs = (UltraMonthViewSingle)this.Control;
                DayUIElement parent = (DayUIElement)this.Parent;

                Infragistics.Win.UltraWinSchedule.Day day = null;
                day = mvs.CalendarInfo.GetDay(parent.Date, false);

                // Only a day that already exists and is activated gets a focus rectangle; GetDay
                // is called with false, so a missing day gives null and no focus is drawn.
                if(day != null && day.Activated)
                    return true;

                return false;
            }
        }
        #endregion DrawsFocusRect

        #region BorderStyle
        /// <summary>
        /// Overridden
        /// </summary>
        public override UIElementBorderStyle BorderStyle
        {
            get 
            {
                return UIElementBorderStyle.None;
            }
        }
        #endregion BorderStyle

        #region ClipChildren
        /// <summary>
        /// Returns true so we don't have to worry if the day header is going to split the day over too many lines.
        /// </summary>
        protected override bool ClipChildren
        {
            get { return true; }
        }
        #endregion ClipChildren
        #region PositionChildElements
        /// <summary>
        /// This method is called in the UIElement's verify method where it determines if it's child elements are correct with respect to attributes
        /// like borders etc. - this should do whatever processing is necessary
        /// to position the child elements.
        /// </summary>
        protected override void PositionChildElements() 
        {
            // Keep the old collection so existing child elements can be pulled out and reused; the
            // field must be cleared first or the new children would be added into the very
            // collection being read from.
            UIElementsCollection oldChildren = this.ChildElements;

            // childElementsCollection must be set to null before adding 
            // it to itself
            this.childElementsCollection = null;

            this.AddChildUIElements(oldChildren);
        }
        #endregion //PositionChildElements

        /// <summary>
        /// True only in the Office2003 style when the day is today and is selected; then the number
        /// is drawn inside a separate highlight area instead of as plain text.
        /// </summary>
        private bool ShouldAddCurrentDayNumberSelectionAreaElement
        {
            get
            {
                UltraMonthViewSingle mvs = (UltraMonthViewSingle)this.Control;
                DayUIElement parent = this.GetAncestor(typeof(DayUIElement)) as DayUIElement;

                if(mvs.CalendarLook.ViewStyle == ViewStyle.Office2003)
                {
                    // Compare dates only, so the time part of the day's date does not stop it
                    // matching today.
                    if(parent.Date.Date == DateTime.Today)
                        return mvs.IsDaySelected(parent.Date);
                }

                return false;
            }
        }
    }
    #endregion //DayNumberUIElement

    #region CurrentDayNumberSelectionAreaUIElement
    public class CurrentDayNumberSelectionAreaUIElement : UIElement
    {
        #region Private Vars

        private string text = string.Empty;
                
        #endregion

        public CurrentDayNumberSelectionAreaUIElement(UIElement parent, string text) : base(parent)
        {
            this.Initialize(text);
        }

        internal void Initialize(string text)
        {
            this.text = text;
        }

        #region PositionChildElements

        protected override void PositionChildElements()
        {
            UIElementsCollection oldChildren = this.ChildElements;
            this.childElementsCollection = null;

            TextUIElement textElem = UIElement.ExtractExistingElement(oldChildren, typeof(TextUIElement), true) as TextUIElement;

            if(textElem == null)
                textElem = new TextUIElement(this, this.text);
            else
                textElem.Text = this.text;

            textElem.Rect = this.RectInsideBorders;

            this.ChildElements.Add(textElem);
        }
        #endregion //PositionChildElements

        #region InitAppearance

        protected override void InitAppearance(ref AppearanceData appearance, ref AppearancePropFlags requestedProps)
        {
            UltraMonthViewSingle mvs = (UltraMonthViewSingle)this.Control;

            // The highlight always shows today's selected-day header appearance, because it only
            // exists for today's number.
            mvs.ResolveSelectedDayHeaderAppearance(DateTime.Today, ref appearance, ref requestedProps);
        }
        #endregion //InitAppearance
    }
    #endregion //CurrentDayNumberSelectionAreaUIElement

    #region DayOfWeekHeaderAreaUIElement

    /// <summary>
    /// UIElement representing the area that includes all the day of the week headers.
    /// </summary>
    public partial class DayOfWeekHeaderAreaUIElement : UIElement
    {
        #region CTOR
        /// <summary>
        /// Initiates an instance of DayOfWeekHeaderAreaUIElement
        /// </summary>
        /// <param name="parent">parent of this element</param>
        public DayOfWeekHeaderAreaUIElement(UIElement parent) : base(parent){ }
        #endregion //CTOR

        #region DrawBackColor
        /// <summary>
        /// Do nothing
        /// </summary>
        /// <param name="drawParams">drawParams</param>
        protected override void DrawBackColor(ref UIElementDrawParams drawParams) {}
        #endregion //DrawBackColor

        #region PositionChildElements
        /// <summary>
        /// This method is called in the UIElement's verify method where it determines if it's child elements are correct with respect to attributes
        /// like borders etc. - this should do whatever processing is necessary
        /// to position the child elements.
        /// </summary>
        protected override void PositionChildElements() 
        {
            // Children are rebuilt from scratch each time; nothing from the previous layout is
            // reused.
            if(this.childElementsCollection != null)
            {
                this.childElementsCollection.Clear();
            }
			this.AddDayOfWeekHeaderUIElements();
        }
        #endregion //PositionChildElements

        #region CanMergeAdjacentBorders
        /// <summary>
        /// Adjacent headers may share border lines only for single-line styles: dashed, dotted or
        /// solid. Any other style draws all four sides on each header.
        /// </summary>
        internal bool CanMergeAdjacentBorders()
        {
            UltraMonthViewSingle mvs = (UltraMonthViewSingle)this.Control;

            UIElementBorderStyle borderStyle = mvs.GetResolvedBorderStyleDayOfWeekHeader();

            if(borderStyle == UIElementBorderStyle.Dashed ||
                borderStyle == UIElementBorderStyle.Dotted ||
                borderStyle == UIElementBorderStyle.Solid)
            {
                return true;
            }

            return false;
        }
        #endregion // CanMergeAdjacentBorders
    }
    #endregion //DayOfWeekHeaderAreaUIElement

    #region DayOfWeekHeaderUIElement

    /// <summary>
    /// UIElement object for day of week header.
    /// This element is parented by the DayOfWeekHeaderAreaUIElement.
    /// </summary>
    public class DayOfWeekHeaderUIElement : UIElement
    {
        #region Private Vars
        private DayOfWeek dayOfWeek = null;
        private int visiblePosition = -1;
        #endregion //Private Vars

        #region CTOR

        /// <summary>
        /// Initiates an instance of DayOfWeekHeaderUIElement
        /// </summary>
        /// <param name="parent">parent of this element</param>
        public DayOfWeekHeaderUIElement(UIElement parent) : base(parent) { }

        /// <summary>
        /// Initiates an instance of DayOfWeekHeaderUIElement
        /// </summary>
        /// <param name="parent">parent of this element</param>
        /// <param name="dayOfWeek">DayOfWeek of this element</param>
        /// <param name="visiblePosition">Position of element in SelectedDayRange </param>
        public DayOfWeekHeaderUIElement(UIElement parent, ref DayOfWeek dayOfWeek, int visiblePosition) : base(parent)
        {
            this.dayOfWeek = dayOfWeek;
            this.visiblePosition = visiblePosition;

            // A disabled day of week makes its header disabled too; an enabled day leaves the
            // element's default state.
            if(!dayOfWeek.Enabled)
                this.Enabled = false;
        }
        #endregion //CTOR

        #region VisiblePosition
        /// <summary>
        /// Position in SelectedDayRange that this element is located at.
        /// </summary>
        public int VisiblePosition
        {
            get
            {
                return this.visiblePosition;
            }
        }
        #endregion //VisiblePosition

        #region DayOfWeek
        /// <summary>
        /// DayOfWeek of this element.
        /// </summary>
        public DayOfWeek DayOfWeek
        {
            get
            {
                return this.dayOfWeek;
            }
        }
        #endregion //DayOfWeek

        #region OnClick
        /// <summary>
        /// Called when this element is clicked
        /// </summary>
        protected override void OnClick()
        {
            UltraMonthViewSingle mvs = (UltraMonthViewSingle)this.Control;
            // A click on any header raises the control's event with this header's day of week.
            DayOfWeekHeaderClickedEventArgs e = new DayOfWeekHeaderClickedEventArgs(mvs, this.DayOfWeek);
            mvs.OnDayOfWeekHeaderClicked(e);
        }
        #endregion //OnClick

        #region BorderSides
        /// <summary>
        ///Overridden
        /// </summary>
        /// <returns></returns>
        public override System.Windows.Forms.Border3DSide BorderSides
        {
            get
            {
                // if we are not drawing a border then there are no border sides
                if(this.BorderStyle == UIElementBorderStyle.None)
                    return 0;

                return this.GetBorderSides();

            }
        }
        #endregion BorderSides

        #region BorderStyle
        /// <summary>
        /// Overridden
        /// </summary>
        public override UIElementBorderStyle BorderStyle
        {
            get 
            { 
                UltraMonthViewSingle mvs = (UltraMonthViewSingle)this.Control;
                return mvs.GetResolvedBorderStyleDayOfWeekHeader();
            }
        }
        #endregion BorderStyle

        #region ClipChildren
        /// <summary>
        /// Returns true so that if we don't have room to draw the complete day of the week header 
        /// the rest will just get clipped
        /// </summary>
        protected override bool ClipChildren
        {
            get { return true; }
        }
        #endregion ClipChildren

        #region PositionChildElements
        /// <summary>
        /// This method is called in the UIElement's verify method where it determines if it's child elements are correct with respect to attributes
        /// like borders etc. - this should do whatever processing is necessary
        /// to position the child elements.
        /// </summary>
        protected override void PositionChildElements() 
        {
            if(this.childElementsCollection != null)
            {
                this.childElementsCollection.Clear();
            }

            UltraMonthViewSingle mvs = (UltraMonthViewSingle)this.Control;

            AppearanceData appData = new AppearanceData();
            AppearancePropFlags requestedProps = default(AppearancePropFlags);

            requestedProps = AppearancePropFlags.AllRenderingPropFlags;

            // The day of week is passed by ref into the resolver, so the field is what gets used.
            mvs.ResolveDayOfWeekHeaderAppearance(ref this.dayOfWeek, ref appData, ref requestedProps);

            // Add an image element if we have an image
            if(appData.HasPropertyBeenSet(AppearancePropFlags.Image))
            {
                ImageUIElement imgElem = null;

                Image img = (Image)appData.Image;

                if(img != null)
                {
                    imgElem = new ImageUIElement(this, img);
                }

                this.ChildElements.Add(imgElem);

                mvs.AlignImageUIElement(imgElem, mvs.ConvertHAlignVAlignToContentAlignment(appData.ImageHAlign, appData.ImageVAlign));
            }

            //Add a text UIElement - is is drawn using the FontData of the
            // day of week header
            TextUIElement text = new TextUIElement(this, GetDisplayString());
            this.ChildElements.Add(text);

            // Determine the correct font to use to draw the text
            Font fontUsed = mvs.Font;
            // A font built from the appearance data belongs to this method and is disposed once
            // the text has been aligned; the control's own font is never disposed.
            Font tempFont = null;

            if(appData.HasFontData)
            {
                    tempFont = appData.CreateFont(fontUsed);

                    if(tempFont != null)
                        fontUsed = tempFont;
            }

            mvs.AlignTextUIElement(text, fontUsed, mvs.ConvertHAlignVAlignToContentAlignment(appData.TextHAlign, appData.TextVAlign));

            if(tempFont != null)
                tempFont.Dispose();
        }
        #endregion //PositionChildElements

        #region InitAppearance
        /// <summary>
        /// Resolves the appearance of this elements
        /// </summary>
        /// <param name="appearance">Appearance to be initialized.</param>
        /// <param name="requestedProps">The requested flags indicate which properties the UIElement's current 
        /// code is most interested in obtaining, but the resolvers are not guaranteed to resolve only these.</param>
        protected override void InitAppearance(ref AppearanceData appearance, ref AppearancePropFlags requestedProps)
        {
            UltraMonthViewSingle mvs = (UltraMonthViewSingle)this.Control;
            mvs.ResolveDayOfWeekHeaderAppearance(ref this.dayOfWeek, ref appearance, ref requestedProps);
        }
        #endregion //InitAppearance

        #region Private Methods

        #region GetDisplayString

        /// <summary>
        /// Returns the correct display string for this DayOfWeekHeaderUIElement.
        /// </summary>
        private string GetDisplayString()
        {
            UltraMonthViewSingle mvs = (UltraMonthViewSingle)this.Control;

            //If the header area being drawn has the compressed-weekend option enabled, then we'll need to do some checking...
            if(mvs.InternalGetWeekendDisplayStyle() == WeekendDisplayStyle.CompressedSaturday && this.dayOfWeek.DayOfTheWeek == DayOfWeekEnum.Saturday)
            {
                // Return the compressed version of this day-of-week header
                return GetCompressedDisplayString();
            }

            // When the display style is based on the size of the control, we need to do some more checking...
            if(mvs.DayOfWeekHeaderDisplayStyle == DayDisplayStyleEnum.AsSpaceAllows)
            {
                AppearanceData appData = new AppearanceData();
                AppearancePropFlags requestedProps = default(AppearancePropFlags);

                requestedProps = AppearancePropFlags.FontData
                    | AppearancePropFlags.TextHAlign
                    | AppearancePropFlags.TextVAlign;

                mvs.ResolveDayOfWeekHeaderAppearance(ref this.dayOfWeek, ref appData, ref requestedProps);

                // Determine the correct font to use to draw the text
                Font fontUsed = mvs.Font;
                Font tempFont = null;

                if(appData.HasFontData)
                {
                    tempFont = appData.CreateFont(fontUsed);

                    if(tempFont != null)
                        fontUsed = tempFont;
                }

                // Determine how wide the day-of-week headers will need to be to fit this string (in pixels).
                int areaWidth = mvs.GetPreWeekAreaWidth();
                int headerWidth = this.Parent.RectInsideBorders.Width - areaWidth;

                headerWidth /= mvs.GetNumberOfVisibleHeaders();

                // Every header measures the widest visible name, not its own, so all headers
                // shorten at the same point. The check is strict: a name exactly as wide as the
                // header counts as too wide.
                if(this.GetWidthOfWidestDayOfWeek(fontUsed, false) < headerWidth)
                {
                    // Each return path disposes the temporary font first, because it is only
                    // needed to pick the string.
                    if(tempFont != null)
                        tempFont.Dispose();

                    return this.dayOfWeek.LongDescriptionResolved;
                }
                else if(this.GetWidthOfWidestDayOfWeek(fontUsed, true) < headerWidth)
                {
                    if(tempFont != null)
                        tempFont.Dispose();

                    return this.dayOfWeek.ShortDescriptionResolved;
                }
                else
                {
                    if(tempFont != null)
                        tempFont.Dispose();

                    // return the first letter of the full day-of-week name
                    return this.dayOfWeek.LongDescriptionResolved.Substring(0, 1);
                }
            }
            else if(mvs.DayOfWeekHeaderDisplayStyle == DayDisplayStyleEnum.Full)
            {
                return this.dayOfWeek.LongDescriptionResolved;
            }
            else if(mvs.DayOfWeekHeaderDisplayStyle == DayDisplayStyleEnum.Medium)
            {
                return this.dayOfWeek.ShortDescriptionResolved;
            }
            else if(mvs.DayOfWeekHeaderDisplayStyle == DayDisplayStyleEnum.Short)
            {
                return this.dayOfWeek.ShortDescriptionResolved.Substring(0, 1);
            }
            else
                return "";
        }
        #endregion //GetDisplayString

        #region GetCompressedDisplayString

        /// <summary>
        /// Returns the correct display string for this DayOfWeekHeaderUIElement when a compressed-weekend is enabled.
        /// </summary>
        private string GetCompressedDisplayString()
        {
            UltraMonthViewSingle mvs = (UltraMonthViewSingle)this.Control;

            // The same check as the caller, so this returns an empty string for any other day or
            // style.
            if(mvs.InternalGetWeekendDisplayStyle() == WeekendDisplayStyle.CompressedSaturday && this.dayOfWeek.DayOfTheWeek == DayOfWeekEnum.Saturday)
            {
                string combinedDescription = mvs.CalendarInfo.DaysOfWeek[DayOfWeekEnum.Saturday].ShortDescriptionResolved;
                combinedDescription += "/";
                combinedDescription += mvs.CalendarInfo.DaysOfWeek[DayOfWeekEnum.Sunday].ShortDescriptionResolved;

                return combinedDescription;
            }

			return "";
        }
        #endregion //GetCompressedDisplayString

        #region GetWidthOfWidestDayOfWeek

        private int GetWidthOfWidestDayOfWeek(Font font, bool shortDesc)
        {
            UltraMonthViewSingle mvs = (UltraMonthViewSingle)this.Control;
            Graphics g = DrawUtility.GetCachedGraphics(mvs);

            int width = 0;

            // The loop casts 0 to 6 to the day enum, so it relies on the seven days having those
            // values; hidden or missing days are not measured.
            for(int i = 0; i < 7;i++)
            {
                DayOfWeek dayOfWeek = mvs.CalendarInfo.DaysOfWeek[(DayOfWeekEnum)i];

                if(dayOfWeek != null && dayOfWeek.Visible)
                {
                    string str;

                    if(shortDesc)
                        str = dayOfWeek.ShortDescriptionResolved;
                    else
                        str = dayOfWeek.LongDescriptionResolved;
                    // The width is measured twice when it is larger; the second result is the one
                    // stored.
                    if(mvs.MeasureString(str, dayOfWeek).Width > width)
                        width = mvs.MeasureString(str, dayOfWeek).Width;
                }
            }

            DrawUtility.ReleaseCachedGraphics(g);
            return width;
        }
        #endregion //GetWidthOfWidestDayOfWeek

        #region GetBorderSides
        private System.Windows.Forms.Border3DSide GetBorderSides()
        {
            UltraMonthViewSingle mvs = (UltraMonthViewSingle)this.Control;
            DayOfWeekHeaderAreaUIElement parent = (DayOfWeekHeaderAreaUIElement)this.Parent;

            System.Windows.Forms.Border3DSide borderSides = System.Windows.Forms.Border3DSide.Bottom |
                System.Windows.Forms.Border3DSide.Right |
                System.Windows.Forms.Border3DSide.Top |
                System.Windows.Forms.Border3DSide.Left |
                System.Windows.Forms.Border3DSide.Middle;

            // if we can't merge adjacent borders, return all
            if(!parent.CanMergeAdjacentBorders())
                return borderSides;

            //As the header area is made up of separate elements being contained by their parent, the sides 
            //need to merge correctly to look right
            if(this.visiblePosition == 0 && mvs.BorderStyle != UIElementBorderStyle.None)
                borderSides = borderSides & ~System.Windows.Forms.Border3DSide.Left;

            // Every header drops its right edge and the next header's left edge stands in for it;
            // the last header's right edge is left to the enclosing border.
            borderSides = borderSides & ~System.Windows.Forms.Border3DSide.Right;

            // The top edge is left to the control's border when one is drawn.
            if(mvs.BorderStyle != UIElementBorderStyle.None)
                borderSides = borderSides & ~System.Windows.Forms.Border3DSide.Top;

            return borderSides;
        }
        #endregion //GetBorderSides
        #endregion //Private Methods
    }
    #endregion //DayOfWeekHeaderUIElement
}
