/*
 * Lays out the time-slot descriptor column at the left of the day view. When an additional time
 * zone is shown, a secondary descriptor area goes at the container's left edge and the main area
 * sits beside it at an x of one area width. Otherwise only the main area is placed, at x zero.
 * Both areas get the metrics width and the full inside height.
 */
#region Using directives

using Infragistics.Win;
using System.Drawing;
using System.Drawing.Design;
using System.Windows.Forms;
using Infragistics.Win.UltraWinSchedule;

#endregion //Using directives	

namespace Infragistics.Win.UltraWinSchedule.DayView
{

	/// <summary>
	/// TimeSlot Descriptor Area Container UIElement
	/// </summary>
	/// <seealso cref="UIElement"/>
	public class TimeSlotDescriptorAreaContainerUIElement : UIElement
	{

		#region Constructors
	
		/// <summary>
		/// Initializes a new instance of the <see cref="TimeSlotDescriptorAreaContainerUIElement"/> class.
		/// </summary>
		/// <param name="parent">Parent element reference.</param>  
		public TimeSlotDescriptorAreaContainerUIElement(UIElement parent): base(parent)
		{
		}

		#endregion //Constructors

		#region Methods

		#region InitAppearance

		/// <summary>
		/// Initializes appearance.
		/// </summary>
		protected override void InitAppearance(ref AppearanceData appearance, ref AppearancePropFlags requestedProps)
		{
			// There is no base call, so only what the day view resolves applies here.
			this.DayView.ResolveTimeSlotDescriptorAppearance(ref appearance, ref requestedProps);
		}
		#endregion //InitAppearance

		#region PositionChildElements

		/// <summary>
		/// Positions child elements.
		/// </summary>
		protected override void PositionChildElements()
		{
			UIElementsCollection cc = this.ChildElements;
			// The old children are kept in cc and the live collection is rebuilt, so
			// ExtractExistingElement can reuse matching old elements.
			this.childElementsCollection = null;

			int width = this.DayView.TimeSlotDescriptorAreaMetrics.Width;

			Rectangle r = this.RectInsideBorders;
			Rectangle a = r;

			int  xOffset			   = 0;

			if (this.DayView.AdditionalTimeZoneVisible)
			{
				// Extraction returns any TimeSlotDescriptorAreaUIElement whatever its earlier
				// role, so Initialize reassigns the role each time.
				TimeSlotDescriptorAreaUIElement areaElement2 = (TimeSlotDescriptorAreaUIElement)UIElement.ExtractExistingElement(cc, typeof(TimeSlotDescriptorAreaUIElement), true);

				if (areaElement2 == null)
				{
					areaElement2 = new TimeSlotDescriptorAreaUIElement(this, false);
				}
				else
					areaElement2.Initialize(false);

				a.Width = width;

				areaElement2.Rect = a;

				this.ChildElements.Add(areaElement2);

				xOffset = width;
			}


			TimeSlotDescriptorAreaUIElement areaElement1 = (TimeSlotDescriptorAreaUIElement)UIElement.ExtractExistingElement(cc, typeof(TimeSlotDescriptorAreaUIElement), true);

			if (areaElement1 == null)
			{
				areaElement1 = new TimeSlotDescriptorAreaUIElement(this);
			}
			else
				areaElement1.Initialize(true);

			// Traced with width 40: if the extra zone is shown, the secondary area keeps r.X and
			// the main area gets x 40; if it is hidden, the main area gets x 0.
			a.X = xOffset;

				a.Width = width;

			areaElement1.Rect = a;

			this.ChildElements.Add(areaElement1);
		}
		#endregion PositionChildElements

	#endregion //Methods

		#region Properties

		#region DayView

		internal UltraDayView DayView
		{
			get { return (UltraDayView)this.Control; }
		}
		#endregion //DayView

		#endregion //Properties

	}
}
