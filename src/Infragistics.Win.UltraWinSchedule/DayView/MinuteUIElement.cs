#region Using directives

using Infragistics.Win;
using Infragistics.Win.UltraWinSchedule;
#endregion //Using directives	

namespace Infragistics.Win.UltraWinSchedule.DayView
{
	/// <summary>
	/// Minute UIElement
	/// </summary>
	/// <seealso cref="UIElement"/>
	public class MinuteUIElement : TextUIElement
	{
		/// <summary>
		/// Initializes a new instance of the <see cref="MinuteUIElement"/> class.
		/// </summary>
		/// <param name="parent">Parent element reference.</param>  
		public MinuteUIElement(UIElement parent): base(parent,"99")
		{
		}

		/// <summary>
		/// Initializes appearance.
		/// </summary>
		protected override void InitAppearance(ref AppearanceData appearance,  ref AppearancePropFlags requestedProps)
		{
			// The day view's resolved minute appearance is applied before the base defaults, so
			// its values take precedence.
			this.DayView.ResolveMinuteElementAppearance(ref appearance, ref requestedProps);
			base.InitAppearance(ref appearance, ref requestedProps);
		}

		internal UltraDayView DayView
		{
			get{return (UltraDayView)this.Control;}
		}
	}
}
