#region Using directives

using System.Drawing;
using System.Drawing.Design;
using System.Windows.Forms;
using Infragistics.Win;
using Infragistics.Win.UltraWinSchedule;

#endregion //Using directives	

namespace Infragistics.Win.UltraWinSchedule.DayView
{
	/// <summary>
	/// Main UIElement
	/// </summary>
	/// <seealso cref="UIElement"/>
	/// <seealso cref="HeadingAreaUIElement"/>
	public class MainUIElement : UIElement
	{
		/// <summary>
		/// Initializes a new instance of the <see cref="MainUIElement"/> class.
		/// </summary>
		/// <param name="parent">Parent element reference.</param>  
		public MainUIElement(UIElement parent): base(parent)
		{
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
		/// Initializes appearance.
		/// </summary>
		protected override void InitAppearance(ref AppearanceData appearance, ref AppearancePropFlags requestedProps) 
		{
			// Control appearance is merged only when one was created; checking HasAppearance first
			// avoids creating an Appearance object just to read it.
			if (this.DayView.HasAppearance)
			this.DayView.Appearance.MergeData(ref appearance, ref requestedProps);		 
		}

		/// <summary>
		/// Positions child elements.
		/// </summary>
		protected override void PositionChildElements()
		{
			UIElementsCollection cc = this.ChildElements;
			this.childElementsCollection = null;

			// Top Left Area UIElement
			//
			TopLeftAreaUIElement topLeftAreaElement = (TopLeftAreaUIElement)UIElement.ExtractExistingElement(cc, typeof(TopLeftAreaUIElement), true);
			
			if (topLeftAreaElement == null)
				topLeftAreaElement = new TopLeftAreaUIElement(this);

			Rectangle r = this.RectInsideBorders;

			// The top-left corner sits above the time-label column, so its width must equal the
			// label container width used by the heading and day areas.
			r.Width  = this.DayView.TimeSlotDescriptorAreaMetrics.ContainerWidth;
			r.Height = this.DayView.HeadingAreaHeight;
			
			topLeftAreaElement.Rect = r;

			this.ChildElements.Add(topLeftAreaElement);

			//---------------------------------------------------------------------------------
			// Heading Area UIElement
			//
			HeadingAreaUIElement headingAreaElement = (HeadingAreaUIElement)UIElement.ExtractExistingElement(cc, typeof(HeadingAreaUIElement), true);

			if (headingAreaElement == null)
				headingAreaElement = new HeadingAreaUIElement(this);

			r = this.RectInsideBorders;

			r.X	    += this.DayView.TimeSlotDescriptorAreaMetrics.ContainerWidth;
			r.Width	 = this.DayView.HeadingAreaWidth;
			r.Height = this.DayView.HeadingAreaHeight;

			headingAreaElement.Rect = r;

			this.ChildElements.Add(headingAreaElement);

			//---------------------------------------------------------------------------------
			// Day Area UIElement
			//
			DayAreaUIElement dayAreaElement = (DayAreaUIElement)UIElement.ExtractExistingElement(cc, typeof(DayAreaUIElement), true);

			if (dayAreaElement == null)
				dayAreaElement = new DayAreaUIElement(this);

			r = this.RectInsideBorders;

			r.X	    += this.DayView.TimeSlotDescriptorAreaMetrics.ContainerWidth;
			r.Y	    += this.DayView.HeadingAreaHeight;
			r.Width	 = this.DayView.DayAreaWidth;
			r.Height = this.DayView.DayAreaHeight;

			dayAreaElement.Rect = r;

			this.ChildElements.Add(dayAreaElement);

			// Reset this flag. The DayAreUIElement sets this flag to true only
			// if there are some TimeSlots rendered below the visible area.
			//
			this.DayView.ShowMoreItemsDownIndicator = false;

			// Reset this flag. The DayAreUIElement sets this flag to true only
			// if there are some TimeSlots rendered above the visible area.
			//
			this.DayView.ShowMoreItemsUpIndicator = false;

			// The day area is laid out here, before the time-label container is added, so that the
			// scroll indicator flags it sets are current when the label area draws its arrows.
			dayAreaElement.VerifyChildElements();

			//---------------------------------------------------------------------------------
			// TimeSlotDescriptorAreaContainerUIElement
			//
			TimeSlotDescriptorAreaContainerUIElement timeSlotDescriptorAreaContainerElement = (TimeSlotDescriptorAreaContainerUIElement)UIElement.ExtractExistingElement(cc, typeof(TimeSlotDescriptorAreaContainerUIElement), true);

			if (null == timeSlotDescriptorAreaContainerElement)
				timeSlotDescriptorAreaContainerElement = new TimeSlotDescriptorAreaContainerUIElement(this);

			r = this.RectInsideBorders;

			r.Y	     += this.DayView.HeadingAreaHeight;
			r.Width	  = this.DayView.TimeSlotDescriptorAreaMetrics.ContainerWidth;
			r.Height  = this.DayView.TimeSlotDescriptorAreaMetrics.Height;

			// The label container starts one pixel higher and is one pixel taller so that its top
			// edge overlaps the heading area's bottom border.
			r.Y		 -= 1;
			r.Height += 1; 

			timeSlotDescriptorAreaContainerElement.Rect = r;

			this.ChildElements.Add(timeSlotDescriptorAreaContainerElement);
		}

		internal UltraDayView DayView
		{
			get { return (UltraDayView)this.Control; }
		}

		
	}
}
