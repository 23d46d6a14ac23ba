using System.Drawing;
using System.Windows.Forms;
using Infragistics.Shared;

namespace Infragistics.Win.UltraWinSchedule.DayView
{
	/// <summary>
	/// Represents a ui element to display a border around the appointment to indicate that it's selected.
	/// </summary>
	public class AppointmentSelectedUIElement : UIElement
	{
		private Appointment appointment = null;

		/// <summary>
		/// Initializes a new instance of the <see cref="AppointmentSelectedUIElement"/> class.
		/// </summary>
		public AppointmentSelectedUIElement( UIElement parent, Appointment appointment )
			: base( parent )
		{
			this.appointment = appointment;
		}
	


		#region DrawImageBackground override

		/// <summary>
		/// Overriden. Don't draw backcolor or background image.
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
				return UIElementBorderStyle.Solid;
			}
		}

		#endregion //BorderStyle

		#region BorderSides

		/// <summary>
		/// Gets the sides on which borders are painted.
		/// </summary>
		public override Border3DSide BorderSides
		{
			get
			{
				return Border3DSide.All;
			}
		}

		#endregion //BorderSides

		#region InitAppearance override

		/// <summary>
		/// Initializes the appearance.
		/// </summary>
		/// <param name="appearance">The appearance to be initialized.</param>
		/// <param name="requestedProps">The properties requested.</param>
		protected override void InitAppearance( ref AppearanceData appearance, ref AppearancePropFlags requestedProps )
		{
			// The bar color is set first and its flag cleared, so the resolved appointment
			// appearance can't replace the back color.
			appearance.BackColor = appointment.BarColor;
			requestedProps &= ~AppearancePropFlags.BackColor;

			this.DayView.ResolveAppointmentAppearance( appointment, ref appearance, ref requestedProps );
			
			// A window-frame border is the default only when the border color is still requested
			// and no appearance has set it.
			if ( 0 != (requestedProps & AppearancePropFlags.BorderColor)
				&& !appearance.HasPropertyBeenSet( AppearancePropFlags.BorderColor ) )
			{
				appearance.BorderColor = SystemColors.WindowFrame;
				requestedProps &= ~AppearancePropFlags.BorderColor;
			}

			base.InitAppearance ( ref appearance, ref requestedProps );
		}

		#endregion // InitAppearance override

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
	}
}
