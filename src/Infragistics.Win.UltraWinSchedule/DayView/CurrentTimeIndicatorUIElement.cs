#region Using directives

using Infragistics.Win;
using System.Drawing;
using Infragistics.Win.UltraWinSchedule;

#endregion //Using directives	

namespace Infragistics.Win.UltraWinSchedule.DayView
{

	/// <summary>
	/// Current Time Indicator UIElement
	/// </summary>
	/// <seealso cref="UIElement"/>
	public class CurrentTimeIndicatorUIElement : UIElement
	{
		#region Constructors

		/// <summary>
		/// Initializes a new instance of the <see cref="CurrentTimeIndicatorUIElement"/> class.
		/// </summary>
		/// <param name="parent">Parent element reference.</param>  
		public CurrentTimeIndicatorUIElement(UIElement parent): base(parent)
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
			// Outside the themed Office2003 style, the marker uses the default appearance, and
			// DrawBackColor paints no background.
			if (!this.IsViewStyleOffice2003)
			{
				base.InitAppearance (ref appearance, ref requestedProps);
				return;
			}

			this.DayView.ResolveTimeSlotDescriptorAppearance (ref appearance, ref requestedProps);

			// Each default is set only when it was requested, and its flag is then cleared so
			// later resolvers do not override it.
			if ( ( requestedProps & AppearancePropFlags.BackColor2) == AppearancePropFlags.BackColor2)
			{ 
				appearance.BackColor2 = Outlook2003Colors.GetTodayHeaderBackColor2( appearance.BackColor );
				requestedProps &= ~AppearancePropFlags.BackColor2;
			}
	
			if ( ( requestedProps & AppearancePropFlags.BackColorAlpha ) == AppearancePropFlags.BackColorAlpha )
			{
				appearance.BackColorAlpha = Alpha.Opaque;
				requestedProps &= ~AppearancePropFlags.BackColorAlpha;
			}

			if ( ( requestedProps & AppearancePropFlags.BackGradientStyle ) == AppearancePropFlags.BackGradientStyle )
			{
				appearance.BackGradientStyle = GradientStyle.Vertical;
				requestedProps &= ~AppearancePropFlags.BackGradientStyle;
			}
		}
		#endregion //InitAppearance

		#region DrawForeground

		/// <summary>
		/// Draws foreground.
		/// </summary>
		/// <param name="drawParams">Provides draw parameters.</param>  
		protected override void DrawForeground(ref UIElementDrawParams drawParams)
		{
			Rectangle r = this.RectInsideBorders;

			// The pen is created on each paint and disposed below, so the line colour follows the
			// current view style.
			Pen pen = Utilities.CreatePen( 
				Outlook2003Colors.GetTodayBorderColor(this.IsViewStyleOffice2003) );
			
			// With themes active the line goes along the bottom edge of the marker rectangle;
			// otherwise it goes along the top edge.
			int y = this.DayView.ThemesActive ?
				r.Bottom - 1 : r.Top;

			drawParams.Graphics.DrawLine (pen,
				new Point( r.Left,  y ), 
				new Point( r.Right - 1,  y ) );

			pen.Dispose();
		}

		#endregion //DrawForeground

		#region DrawBackColor

		/// <summary>
		/// Draws background.
		/// </summary>
		/// <param name="drawParams">Provides draw parameters.</param>  
		protected override void DrawBackColor(ref UIElementDrawParams drawParams)
		{
			if (!this.IsViewStyleOffice2003)
				return;

			base.DrawBackColor (ref drawParams);
		}
		#endregion //DrawBackColor

		#endregion //Methods

		#region Properties

		#region BorderStyle

		/// <summary>
		/// Determines the border style of the UIElement when the element is sizable and
		/// the UIElement is unselected and does not have mouse hovering over it.
		/// </summary>
		/// <seealso cref="UIElement.BorderSides"/>
		/// <seealso cref="UIElement.BorderStyle"/>
		/// <seealso cref="UIElement"/>
		public override UIElementBorderStyle BorderStyle 
		{
			get { return UIElementBorderStyle.None; }
		}
		#endregion //BorderStyle

		#region DayView

		internal UltraDayView DayView
		{
			get{ return (UltraDayView)this.Control; }
		}
		#endregion //DayView

		#region IsViewStyleOffice2003
		internal bool IsViewStyleOffice2003
		{
			get	
			{
				// This is true only with both the Office2003 view style and active themes;
				// Office2003 without themes is treated like the other styles.
				return this.DayView.CalendarLook.ViewStyle		
					== ViewStyle.Office2003 && this.DayView.ThemesActive;  
			}
		}
		#endregion //IsViewStyleOffice2003
		#endregion //Properties
	}
}
