using System.Drawing;
using System.Drawing.Text;
using System.Windows.Forms;
using Infragistics.Shared;
using Infragistics.Win;

namespace Infragistics.Win.UltraWinSchedule.DayView
{
	/// <summary>
	/// The ui element for a single day in the all day event area.
	/// </summary>
	public class AllDayEventAreaDayUIElement : UIElement
	{
		#region Member Variables

		/// <summary>
		/// Index into DayView.VisibleDays, not a date; it is reassigned when elements are reused,
		/// so the date this element shows can change between layouts.
		/// </summary>
		private int visibleDayIndex;
		/// <summary>
		/// Double-click only carries a flag for the adjustable area, so the button from the
		/// preceding mouse down is kept to tell a left double-click from others.
		/// </summary>
		private MouseButtons lastMouseDownButton = MouseButtons.None;

		#endregion Member Variables

		#region Constructor

		/// <summary>
		/// Initializes a new instance of the <see cref="AllDayEventAreaDayUIElement"/> class.
		/// </summary>
		/// <param name="parent">Parent UIElement.</param>
		/// <param name="visibleDayIndex">Visible day index.</param>
		public AllDayEventAreaDayUIElement( UIElement parent, int visibleDayIndex )
			: base( parent )
		{
			this.visibleDayIndex = visibleDayIndex;
			// Set up the primary context in order for the tooltips to work.
			//
			this.PrimaryContext = this.DayView.VisibleDays[ visibleDayIndex ];
		}

		#endregion Constructor

		#region Base class overrides

		#region DrawImageBackground

		/// <summary>
		/// Overridden. Called to draw the image background.
		/// </summary>
		/// <param name="drawParams"></param>
		protected override void DrawImageBackground( ref UIElementDrawParams drawParams )
		{
			UltraDayView dayView = this.Control as UltraDayView;

			// With no all-day area appearance nothing is drawn here at all, so the parent's
			// background shows through.
			if ( null != dayView && dayView.HasAllDayEventAreaAppearance )
			{
				AppearanceData appearanceData = new AppearanceData( );
				AppearancePropFlags requestedProps = AppearancePropFlags.Image;
				dayView.ResolveAllDayEventAreaAppearance( ref appearanceData, ref requestedProps );

				// Call the base class's DrawImageBackground only if the parent's 
				// background image is specified.
				if ( (AppearancePropFlags.Image & requestedProps) == 0 )
					base.DrawImageBackground( ref drawParams );
			}
		}

		#endregion // DrawImageBackground

		#region DrawBorders

		/// <summary>
		/// Overriden. Does nothing.
		/// </summary>
		/// <param name="drawParams"></param>
		protected override void DrawBorders( ref UIElementDrawParams drawParams )
		{
		}

		#endregion // DrawBorders

		#region DrawForeground

		/// <summary>
		/// Overriden. Does nothing.
		/// </summary>
		/// <param name="drawParams"></param>
		protected override void DrawForeground( ref UIElementDrawParams drawParams )
		{
		}

		#endregion // DrawForeground

		#region InitAppearance

		/// <summary>
		/// Initializes the appearance.
		/// </summary>
		/// <param name="appearance">The appearance to be initialized.</param>
		/// <param name="requestedProps">The properties requested.</param>
		protected override void InitAppearance( ref AppearanceData appearance, ref AppearancePropFlags requestedProps )
		{
			// Only a selected day gets an opaque fill; unselected days are made transparent so the
			// parent area's appearance shows.
			if ( ((ISelectableItem)this.DayView.VisibleDays[visibleDayIndex]).IsSelected )
			{
				if ( this.DayView.HasSelectedVisibleDayAppearance )
					this.DayView.SelectedVisibleDayAppearance.MergeData( ref appearance, ref requestedProps );

				// Defaults apply only after the selected-day appearance merged, so a user color
				// wins; clearing the flag stops the later control appearance from overriding the
				// default.
				if ( !appearance.HasPropertyBeenSet( AppearancePropFlags.BackColor ) )
				{
					appearance.BackColor = Color.White;
					requestedProps &= ~AppearancePropFlags.BackColor;
				}

				if ( !appearance.HasPropertyBeenSet( AppearancePropFlags.BackGradientStyle ) )
				{
					appearance.BackGradientStyle = GradientStyle.Vertical;
					requestedProps &= ~AppearancePropFlags.BackGradientStyle;
				}

				if ( this.DayView.HasAppearance )
					this.DayView.Appearance.MergeData( ref appearance, ref requestedProps );
			}
			else
			{
				appearance.BackColor = Color.Transparent;
				requestedProps &= ~AppearancePropFlags.BackColor;
			}
		}

		#endregion // InitAppearance

		#region OnDoubleClick

		/// <summary>
		/// Overridden. Ends any in-place edit and displays the appointment dialog for this day
		/// if the user double-clicks within the bounds of this element with the left mouse button
		/// when the AutoAppointmentDialog property is set to True.
		/// </summary>
		/// <param name="adjustableArea"></param>
		protected override void OnDoubleClick( bool adjustableArea )
		{
			base.OnDoubleClick( adjustableArea );

			if ( this.DayView.AutoAppointmentDialog
				&& this.lastMouseDownButton == MouseButtons.Left )
			{
				this.DayView.InPlaceApptEditManager.EndCurrentEdit( true );

				// Opens a new appointment dialog for a half-hour slot at midnight of this day,
				// e.g. 00:00 to 00:30; the final argument is passed as true.
				this.DayView.CalendarInfo.DisplayAppointmentDialog
					(
					this.DayView.VisibleDays[VisibleDayIndex].Date,
					this.DayView.VisibleDays[VisibleDayIndex].Date.AddMinutes( 30 ),
					true
					);
			}
		}

		#endregion // OnDoubleClick

		#region OnMouseDown

		/// <summary>
		/// Overridden. Performs necessary pre and post processing for mouse down.
		/// </summary>
		protected override bool OnMouseDown( MouseEventArgs e,
			bool adjustableArea,
			ref UIElement captureMouseForElement )
		{
			bool result = base.OnMouseDown( e
				, adjustableArea
				, ref captureMouseForElement );

			// Recorded after the base call so OnDoubleClick sees the button of the click that
			// started it.
			lastMouseDownButton = e.Button;

			return result;
		}

		#endregion // OnMouseDown

		#endregion Base class overrides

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

		#region VisibleDayIndex

		internal int VisibleDayIndex
		{
			get
			{
				return visibleDayIndex;
			}
			set
			{
				visibleDayIndex = value;

				// Set up the primary context in order for the tooltips to work.
				//
				this.PrimaryContext = this.DayView.VisibleDays[value];
			}
		} 

		#endregion //VisibleDayIndex

		#endregion Properties
	}
}
