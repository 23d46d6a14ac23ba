using System.Drawing;
using System.Drawing.Drawing2D;
using Infragistics.Shared;

namespace Infragistics.Win.UltraWinSchedule.DayView
{
	/// <summary>
	/// Represents a ui element to display appointment's shadow on the right or the bottom edge of an appointment.
	/// </summary>
	public class AppointmentShadowUIElement : UIElement
	{
		private UIElementShadowPosition position;
		private Appointment appointment = null;

		/// <summary>
		/// Initializes a new instance of <see cref="AppointmentShadowUIElement"/> class.
		/// </summary>
		/// <param name="parent">Parent UIElement that this is a child of.</param>
		/// <param name="appointment">The appointment object that this element represents.</param>
		/// <param name="position">The position of the shadow.</param>
		public AppointmentShadowUIElement( UIElement parent, Appointment appointment, UIElementShadowPosition position )
			: base( parent )
		{
			this.Initialize( appointment, position );
		}
		
		#region Constants
		
		internal static readonly int SHADOW_DEPTH = 5;
		internal static readonly int SHADOW_OPACITY = 72;

		#endregion Constants

		#region InitAppearance override

		/// <summary>
		/// Initializes the appearance. Does nothing since the shadow is drawn without an appearance.
		/// </summary>
		/// <param name="appearance">The appearance to be initialized.</param>
		/// <param name="requestedProps">The properties requested.</param>
		protected override void InitAppearance( ref AppearanceData appearance, ref AppearancePropFlags requestedProps )
		{
			// do not initialize - we do our own thing
		}

		#endregion // InitAppearance override

		#region DrawBackColor override

		/// <summary>
		/// Overridden. Draws the shadow.
		/// </summary>
		/// <param name="drawParams"></param>
		protected override void DrawBackColor( ref UIElementDrawParams drawParams )
		{
			Color transparent = Color.Transparent;
			// 72 of 255 alpha gives roughly 28% black, fading to transparent across the shadow.
			Color shadowColor = Color.FromArgb( SHADOW_OPACITY, Color.Black );
			Rectangle rectBuild = this.RectInsideBorders;
			Rectangle shadowDot;

			switch ( position )
			{
				case UIElementShadowPosition.BottomEdge:
					shadowDot = rectBuild;
					// The bottom strip stops SHADOW_DEPTH short of the right end, where a rounded
					// corner is drawn instead.
					shadowDot.Width -= SHADOW_DEPTH;
					LinearGradientBrush shadowGradient = new LinearGradientBrush( shadowDot, shadowColor, transparent, LinearGradientMode.Vertical );
					drawParams.Graphics.FillRectangle( shadowGradient, shadowDot );
					shadowGradient.Dispose( );
					
					// add the corner

					shadowDot.X = rectBuild.Right - SHADOW_DEPTH;
					shadowDot.Y = rectBuild.Y;
					shadowDot.Width = SHADOW_DEPTH;
					shadowDot.Height = SHADOW_DEPTH;

					GraphicsPath shadowDotShape = new GraphicsPath( );
					Rectangle shadowEllipse = shadowDot;
					// The ellipse center lies at the corner cell's top-left, so the square shows
					// one quarter of a radial fade.
					shadowEllipse.X -= SHADOW_DEPTH + 1;
					shadowEllipse.Y -= SHADOW_DEPTH + 1;
					shadowEllipse.Width = 2*SHADOW_DEPTH + 1;
					shadowEllipse.Height = 2*SHADOW_DEPTH + 1;
					shadowDotShape.AddEllipse( shadowEllipse );

					PathGradientBrush shadowDotBrush = new PathGradientBrush( shadowDotShape );
					shadowDotBrush.CenterColor = shadowColor;
					shadowDotBrush.SurroundColors = new Color[] { transparent };
					shadowDotBrush.CenterPoint = new Point( shadowDot.Left - 1, shadowDot.Top - 1 );
					drawParams.Graphics.FillRectangle( shadowDotBrush, shadowDot );
					shadowDotBrush.Dispose( );
					shadowDotShape.Dispose( );

					break;
				
				case UIElementShadowPosition.RightEdge:
					shadowDot = rectBuild;
					shadowDot.Height -= SHADOW_DEPTH;
					// The right strip starts SHADOW_DEPTH down; the top corner fills that gap with
					// a radial fade.
					shadowDot.Y += SHADOW_DEPTH;
					LinearGradientBrush bottomGradient = new LinearGradientBrush( shadowDot, shadowColor, transparent, LinearGradientMode.Horizontal );
					drawParams.Graphics.FillRectangle( bottomGradient, shadowDot );
					bottomGradient.Dispose( );

					// add the top corner

					shadowDot = rectBuild;
					shadowDot.Height = SHADOW_DEPTH;
					shadowDot.Width = SHADOW_DEPTH;

					shadowDotShape = new GraphicsPath( );
					shadowEllipse = shadowDot;
					shadowEllipse.X -= SHADOW_DEPTH + 1;
					shadowEllipse.Width = 2*SHADOW_DEPTH + 1;
					shadowEllipse.Height = 2*SHADOW_DEPTH + 1;
					shadowDotShape.AddEllipse( shadowEllipse );

					shadowDotBrush = new PathGradientBrush( shadowDotShape );
					shadowDotBrush.CenterColor = shadowColor;
					shadowDotBrush.SurroundColors = new Color[] { transparent };
					shadowDotBrush.CenterPoint = new Point( rectBuild.Left, rectBuild.Top + SHADOW_DEPTH );
					drawParams.Graphics.FillRectangle( shadowDotBrush, shadowDot );
					shadowDotBrush.Dispose( );
					shadowDotShape.Dispose( );
				
					break;
			}
		}

		#endregion // DrawBackColor override

		#region DrawForeground override

		/// <summary>
		/// Don't do anything.
		/// </summary>
		protected override void DrawForeground( ref UIElementDrawParams drawParams )
		{
		}

		#endregion // DrawForeground override

		#region DrawImageBackground override

		/// <summary>
		/// Don't do anything.
		/// </summary>
		/// <param name="drawParams"></param>
		protected override void DrawImageBackground( ref UIElementDrawParams drawParams )
		{
		}

		#endregion // DrawImageBackground override

		#region BorderStyle

		/// <summary>
		/// BorderStyle
		/// </summary>
		public override UIElementBorderStyle BorderStyle
		{
			get
			{
				return UIElementBorderStyle.None;
			}
		}

		#endregion //BorderStyle

		#region Properties

		#region DayView

		internal UltraDayView DayView
		{
			get
			{
				return (UltraDayView)this.Control;
			}
		}

		#endregion //DayView

		#region Appointment

		internal Appointment Appointment
		{
			get
			{
				return appointment;
			}
			set
			{
				appointment = value;
			}
		}

		#endregion //Appointment

		#endregion Properties

		#region Methods

		#region Initialize

		internal void Initialize( Appointment appointment, UIElementShadowPosition position )
		{
			this.appointment = appointment;
			this.position = position;
		}

		#endregion //Initialize

		#region GetRect

		/// <summary>
		/// Calculates rectangle given the position and the element that is being shadowed.
		/// </summary>
		/// <param name="elementToShadow"></param>
		/// <param name="position"></param>
		/// <returns></returns>
		internal static Rectangle GetRect( UIElement elementToShadow, UIElementShadowPosition position )
		{
			switch ( position )
			{
				case UIElementShadowPosition.BottomEdge:
					// The bottom shadow skips the color bar and reaches SHADOW_DEPTH past the
					// right edge to meet the right shadow; e.g. a width of 100 gives 100 - bar +
					// 5.
					return new Rectangle( 
						elementToShadow.Rect.Left + TimeSlotUIElement.COLOR_BAR_WIDTH, 
						elementToShadow.Rect.Bottom,
						elementToShadow.Rect.Width - TimeSlotUIElement.COLOR_BAR_WIDTH + SHADOW_DEPTH, 
						SHADOW_DEPTH );
				
				case UIElementShadowPosition.RightEdge:
					// The right shadow overlaps the element by one pixel so no gap shows between
					// them.
					return new Rectangle( 
						elementToShadow.Rect.Right - 1, 
						elementToShadow.Rect.Top,
						SHADOW_DEPTH + 1, 
						elementToShadow.Rect.Height );

			}

			// Any other position gets an empty rectangle and so no shadow.
			return Rectangle.Empty;
		}

		#endregion //GetRect

		#endregion Methods
	}
}
