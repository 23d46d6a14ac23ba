namespace Infragistics.Win.UltraWinSchedule.DayView
{
	using System.Windows.Forms;

	using Infragistics.Win;
	using Infragistics.Win.Layout;


	#region TimeZoneLabelUIElement Class

	/// <summary>
	/// UIElement object of the optional time zone labels.
	/// </summary>
	public class TimeZoneLabelUIElement : TextUIElement
	{
		/// <summary>
		/// Initializes a new instance of the TimeZoneLabelUIElement class.
		/// </summary>
		/// <param name="parent">The containing parent element.</param>
		/// <param name="text">The text to display for this timezone label.</param>
		public TimeZoneLabelUIElement( UIElement parent, string text ) : base( parent, text )
		{

		}

		#region InitAppearance

		/// <summary>
		/// Called before drawing to initialize the Appearance to use for this UIElement.
		/// </summary>
		/// <param name="appearance">Structure containing the appearance properties to apply.</param>
		/// <param name="requestedProps">The properties to apply.</param>
		protected override void InitAppearance(ref AppearanceData appearance, ref AppearancePropFlags requestedProps)
		{
			// Label appearance is resolved by the owning day view, so changes there apply to both
			// labels.
			this.DayView.ResolveTimeZoneLabelElementAppearance( ref appearance, ref requestedProps );
		}

		#endregion // InitAppearance

		#region DayView

		/// <summary>
		/// the owning DayView.
		/// </summary>
		internal UltraDayView DayView
		{
			get
			{
				// Cast throws if the element is hosted by a control other than UltraDayView.
				return (UltraDayView)this.Control;
			}
		}
	
		#endregion // DayView
	}

	#endregion // TimeZoneLabelUIElement Class
}
