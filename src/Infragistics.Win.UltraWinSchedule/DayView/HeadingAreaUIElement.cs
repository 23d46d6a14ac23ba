#region Using directives

using System.Drawing;
using System.Drawing.Design;
using System.Windows.Forms;
using Infragistics.Win;

#endregion //Using directives	

namespace Infragistics.Win.UltraWinSchedule.DayView
{
	/// <summary>
	/// Heading Area UIElement
	/// </summary>
	/// <seealso cref="UIElement"/>
	/// <seealso cref="DayHeaderAreaUIElement"/>
	/// <seealso cref="AllDayEventAreaUIElement"/> 
	public class HeadingAreaUIElement : UIElement
	{
		/// <summary>
		/// Initializes a new instance of the <see cref="HeadingAreaUIElement"/> class.
		/// </summary>
		/// <param name="parent">Parent element reference.</param>  
		public HeadingAreaUIElement(UIElement parent): base(parent)
		{
		}

		/// <summary>
		/// Draws image background
		/// </summary>
		/// <param name="drawParams">Provides draw parameters.</param>  
		protected override void DrawImageBackground(ref UIElementDrawParams drawParams)
		{
			// Returning without drawing leaves the image background to the child header and
			// all-day areas, which cover this element's whole inside rectangle.
			return;
		}

		/// <summary>
		/// Draws borders.
		/// </summary>
		/// <param name="drawParams">Provides draw parameters.</param>  
		protected override void DrawBorders(ref UIElementDrawParams drawParams)
		{
			return;
		}

		/// <summary>
		/// Draws foreground.
		/// </summary>
		/// <param name="drawParams">Provides draw parameters.</param>  
		protected override void DrawForeground(ref UIElementDrawParams drawParams)
		{
			return;
		}

		/// <summary>
		/// Draws background.
		/// </summary>
		/// <param name="drawParams">Provides draw parameters.</param>  
		protected override void DrawBackColor(ref UIElementDrawParams drawParams)
		{
			return;
		}

		/// <summary>
		/// Positions child elements.
		/// </summary>
		protected override void PositionChildElements()
		{
			// The old children are held in cc and the collection is cleared, so existing children
			// can be pulled back out by type and reused instead of rebuilt on every layout.
			UIElementsCollection cc = this.ChildElements;
			this.childElementsCollection = null;

			DayHeaderAreaUIElement dayHeaderAreaElement = (DayHeaderAreaUIElement)UIElement.ExtractExistingElement(cc, typeof(DayHeaderAreaUIElement), true);

			if (dayHeaderAreaElement == null)
			{
				dayHeaderAreaElement = new DayHeaderAreaUIElement(this);
			}

			Rectangle r = this.RectInsideBorders;

			// One extra pixel is added so the day header also covers its bottom border line; the
			// all-day area below starts after this pixel.
			r.Height = this.DayView.DayHeaderHeight + 1; // Don't forget the bottom border

			dayHeaderAreaElement.Rect = r;

			this.ChildElements.Add(dayHeaderAreaElement);

			AllDayEventAreaUIElement allDayEventAreaElement = (AllDayEventAreaUIElement)UIElement.ExtractExistingElement(cc, typeof(AllDayEventAreaUIElement), true);

			if (allDayEventAreaElement == null)
			{
				allDayEventAreaElement = new AllDayEventAreaUIElement(this);
			}

			Rectangle allDayEventAreaRect = this.RectInsideBorders;

			// The all-day event area takes whatever height is left under the day header, so it
			// shrinks when DayHeaderHeight grows.
			allDayEventAreaRect.Y += r.Height;
			allDayEventAreaRect.Height = allDayEventAreaRect.Height - r.Height;

			allDayEventAreaElement.Rect = allDayEventAreaRect;

			this.ChildElements.Add(allDayEventAreaElement);
		}

		internal UltraDayView DayView
		{
			get { return (UltraDayView)this.Control; }
		}
	}
}
