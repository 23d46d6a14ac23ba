using System;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinSchedule.DayView
{
	/// <summary>
	/// This UIElement encapsulates all the DayUIElements
	/// </summary>
	public class DayAreaUIElement : UIElement
	{
		public DayAreaUIElement( UIElement parent) : base(parent)
		{
		}

        // We need to clip the child elements since scaling can cause
        // the appointment descriptors to be larger than the area
        // they are suppose to be clipped to.
        //
        protected override bool ClipChildren
        {
            // Scaling can make the appointment descriptors larger than this area, so children are
            // clipped to its bounds.
            get 
            { 
                return true; 
            }
        }

        /// <summary>
        /// No painting is done here; the back color, image background, borders and foreground are
        /// all drawn by the child day elements.
        /// </summary>
        protected override void DrawBackColor(ref UIElementDrawParams drawParams)
        {
        }

        protected override void DrawImageBackground(ref UIElementDrawParams drawParams)
        {
        }

        protected override void DrawBorders(ref UIElementDrawParams drawParams)
        {
        }
        
        protected override void DrawForeground(ref UIElementDrawParams drawParams)
        {
        }

        protected override void InitAppearance(ref AppearanceData appearance, ref AppearancePropFlags requestedProps)
        {
            // The control's own appearance is merged first, so a back color set there takes
            // priority over the default below.
            if ( this.DayView.HasAppearance )
                this.DayView.Appearance.MergeData( ref appearance, ref requestedProps );

            // Default the back color to the control color
            if ( (requestedProps & AppearancePropFlags.BackColor) != 0 &&
                 !appearance.HasPropertyBeenSet( AppearancePropFlags.BackColor ) )
            {
                appearance.BackColor = SystemColors.Control;
                // Removing the flag marks the back color as resolved, so later merges do not
                // override it.
                requestedProps &= ~AppearancePropFlags.BackColor;
            }
        }

        protected override void OnMousePanVertical(int delta)
        {
            bool scrollUp = delta < 0;
            int distance = Math.Abs( delta );

            // The further the mouse has moved, the more lines we scroll
            int lines;
            // Maps the pan distance to 1 to 4 lines; for example, a delta of -12 scrolls 3 lines
            // up.
            if ( distance > 15 )
                lines = 4;
            else if ( distance > 10 )
                lines = 3;
            else if ( distance > 5 )
                lines = 2;
            else
                lines = 1;

            this.DayView.ScrollBy( scrollUp ? -lines : lines );
        }

        protected override bool SupportsVerticalMousePanning
        {
            get
            {
                return true;
            }
        }

		protected override void PositionChildElements()
		{  
			UIElementsCollection oldElements = this.ChildElements;

			// Old children are kept only as a pool for ExtractExistingElement, so day elements are
			// reused instead of recreated.
			this.childElementsCollection = null;

            // We should loop thru the visible dates and create a
            // DayUIElement for each
            //
            for ( int i = 0; i < this.DayView.VisibleDays.Count; i++ )
            {
                DayUIElement dayElement =
                    (DayUIElement)UIElement.ExtractExistingElement(oldElements, typeof(DayUIElement),true);

                if ( dayElement == null )
                    dayElement = new DayUIElement(this, i == 0, this.DayView.VisibleDays[i].Date);
                else
                {
                    dayElement.IsFirstVisibleDay = (i == 0);
                    dayElement.Date = this.DayView.VisibleDays[i].Date;
                }

                // Set the rect of the day element based on its parents rect inside borders
                Rectangle dayRect = this.RectInsideBorders;

                // Adjust the left by the widths of any preceeding days's widths
                dayRect.X += this.DayView.GetWidthOfPreceedingVisibleDays(i);

                // Set the Width of the day rect
                dayRect.Width = this.DayView.GetVisibleDayWidth(i);

                // Each day is offset by the total width of the days before it, so the days tile
                // the area left to right with no gaps.
                dayElement.Rect = dayRect;

                base.ChildElements.Add(dayElement);

				// Children are verified right after the rect is set, so they lay out against the
				// new bounds.
				dayElement.VerifyChildElements();

            }

		}

        internal UltraDayView DayView 
        {
            get
            {
                return (UltraDayView)this.Control;
            }
        }
	}
}
