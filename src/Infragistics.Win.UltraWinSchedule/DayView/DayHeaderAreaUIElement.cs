using System;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinSchedule.DayView
{
	/// <summary>
	/// Encapsulates the DayHeading UIElement's of the DayUIElement
	/// </summary>
	public class DayHeaderAreaUIElement : UIElement
	{
	
		public DayHeaderAreaUIElement(UIElement parent) : base(parent)
		{
			
		}

		protected override void PositionChildElements()
		{
			UIElementsCollection oldElements = this.ChildElements;

			// Same reuse pattern as the day area: the old headers are pooled and re-added in
			// visible-day order.
			this.childElementsCollection = null;

			// Loop through the visible days and create a day header for each one
			// We need to adjust the right by the widths of any preceeding
			// days's widths so that our headers are only the width they
			// need to cover the days they are based on.			
			for (int i=0;i<this.DayView.VisibleDays.Count; i++)
			{
				// yank out any reuseable UIElements
				DayHeaderUIElement dayHeaderElement = ( DayHeaderUIElement ) UIElement.ExtractExistingElement( oldElements,typeof( DayHeaderUIElement ), true );
				if ( dayHeaderElement == null )
				{
					// we used all the existing elements so create a new one
					dayHeaderElement = new DayHeaderUIElement(this, i);
				}
				else
				{
					// just update the visibility index
					dayHeaderElement.VisibleDayIndex = i;
				}
				
				Rectangle dayHeaderRect = this.RectInsideBorders;				

				// Shifted 1 pixel left and narrowed by 2. For example, a day at offset 100 with
				// width 80 gives a header at X + 99, 78 wide.
				dayHeaderRect.X += this.DayView.GetWidthOfPreceedingVisibleDays(i) - 1;

				// subtract 2 so that there visually all the same distance
				// from the end
				dayHeaderRect.Width = this.DayView.GetVisibleDayWidth(i) - 2;

				// Every header shares the same height taken from the view, not the area's full
				// height.
				dayHeaderRect.Height = this.DayView.DayHeaderHeight;
				

              	dayHeaderElement.Rect = dayHeaderRect; 

				base.ChildElements.Add(dayHeaderElement);
				
			}
		}

		// Need to suppress the bottom border
		/// <summary>
		/// Indicates which border sides to draw.  DayHeaderAreaUIElement
		/// suppresses the Bottom border, since one doesn't appear in Outlook
		/// </summary>
		public override Border3DSide BorderSides
		{
			get
			{
				// No bottom border, so the headers run straight into the day area below.
				return Border3DSide.Left | Border3DSide.Top | Border3DSide.Right;

			}            
		}




        /// <summary>
        /// Indicates the border style for the element
        /// </summary>
        public override UIElementBorderStyle BorderStyle
        {
            get 
            { 
                if ( this.DayView.FlatMode )
                    return UIElementBorderStyle.Solid;

                return UIElementBorderStyle.Etched;
            }
        }


        protected override void InitAppearance(ref AppearanceData appearance, ref AppearancePropFlags requestedProps)
        {
            // Day-header appearance is resolved before the base class runs, so the base only fills
            // properties still unset.
            this.DayView.ResolveDayHeaderAppearance(false, ref appearance, ref requestedProps);

            base.InitAppearance (ref appearance, ref requestedProps);
        }

        protected override void DrawForeground(ref UIElementDrawParams drawParams)
        {
            // A single day needs no separator lines.
            if ( this.DayView.VisibleDays.Count < 2 )
                return;

            Pen lightPen  = drawParams.GetPen( DrawCache.PenType.ControlLightLight, SystemColors.ControlLightLight );
            Pen darkPen   = drawParams.GetPen( DrawCache.PenType.ControlDark, SystemColors.ControlDark       );

  
            for ( int i=0; i < this.DayView.VisibleDays.Count; i++ )
            {
                if ( this.DayView.FlatMode )
                {
                    // Flat mode draws one dark line at each boundary between days; none follows
                    // the last day.
                    if ( i != this.DayView.VisibleDays.Count - 1 )
                        drawParams.Graphics.DrawLine( darkPen,
                                new Point( this.Rect.Left + this.DayView.GetWidthOfPreceedingVisibleDays(i+1), this.RectInsideBorders.Top + 1 ),
                                new Point( this.Rect.Left + this.DayView.GetWidthOfPreceedingVisibleDays(i+1), this.RectInsideBorders.Bottom - 2 ) );
                }
                else
                {
                    // Otherwise a light line on each day's left edge, other than the first, and a
                    // dark line 1 pixel inside each right edge, other than the last, give an
                    // etched look.
                    if ( i != 0 )
                        drawParams.Graphics.DrawLine( lightPen,
                                new Point( this.Rect.Left + this.DayView.GetWidthOfPreceedingVisibleDays(i), this.RectInsideBorders.Top + 1 ),
                                new Point( this.Rect.Left + this.DayView.GetWidthOfPreceedingVisibleDays(i), this.RectInsideBorders.Bottom - 2 ) );
                    
                    if ( i != this.DayView.VisibleDays.Count - 1 )
                        drawParams.Graphics.DrawLine( darkPen,
                                new Point( this.Rect.Left + this.DayView.GetWidthOfPreceedingVisibleDays(i+1) - 1, this.RectInsideBorders.Top + 1 ),
                                new Point( this.Rect.Left + this.DayView.GetWidthOfPreceedingVisibleDays(i+1) - 1, this.RectInsideBorders.Bottom - 2 ) );
                }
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
