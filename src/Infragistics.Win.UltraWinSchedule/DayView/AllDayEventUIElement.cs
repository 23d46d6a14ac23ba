/*
 * Draws one all-day event bar, an Appointment or a Holiday held as PrimaryContext, covering
 * visible days startDay through endDay of the day view. BorderSides leaves out the left or right
 * border where an appointment continues beyond the span, which matches the one-pixel bound
 * adjustments made by the parent area. PositionChildElements resolves the appearance first and
 * then fills the inner rectangle in steps. It places an optional start clock on the left and an
 * end clock on the right, then a left- or right-aligned image, then aligns the text area, then a
 * centered image and a reminder image, and gives what is left to the text. Holidays show their
 * name in a TextUIElement. Appointments use an embeddable editor element from the day view, which
 * takes the full inner bounds while the appointment is in in-place edit mode. Double-clicking an
 * appointment opens the appointment dialog when AutoAppointmentDialog is set.
 */
using System;
using System.Globalization;
using System.Drawing;
using System.Drawing.Text;
using System.Windows.Forms;
using Infragistics.Shared;
using Infragistics.Win;

namespace Infragistics.Win.UltraWinSchedule.DayView
{
	/// <summary>
	/// The ui element for an allday event.
	/// </summary>
	public class AllDayEventUIElement : UIElement
	{
		#region Constructor

		/// <summary>
		/// Initializes a new instance of the <see cref="AllDayEventUIElement"/> class.
		/// </summary>
		/// <param name="parent">Parent UIElement.</param>
		/// <param name="allDayEvent">Calendar activity object instance.</param>
		/// <param name="startDay">Visible start day index.</param>
		/// <param name="endDay">Visible end day index.</param>
		public AllDayEventUIElement( UIElement parent, object allDayEvent, int startDay, int endDay )
			: base( parent )
		{
			this.startDay = startDay;
			this.endDay = endDay;
			this.PrimaryContext = allDayEvent;
		}

		#endregion Constructor

		#region Constants
		internal static readonly string FONT_NAME = "Tahoma";
		internal static readonly int FONT_SIZE = 8;
		internal static readonly DefaultableBoolean FONT_BOLD = DefaultableBoolean.False;
		internal static readonly DefaultableBoolean FONT_ITALIC = DefaultableBoolean.False;
		internal static readonly DefaultableBoolean FONT_UNDERLINE = DefaultableBoolean.False;
		internal static readonly DefaultableBoolean FONT_STRIKEOUT = DefaultableBoolean.False;
		#endregion Constants

		#region Member Variables

		/// <summary>
		/// Indexes into DayView.VisibleDays for the first and last day the bar covers; appointment
		/// dates are compared against these days' dates to decide borders and clocks.
		/// </summary>
		private int startDay;
		private int endDay;

		#endregion Member Variables

		#region Base class Overrides

		#region ClipChildren

		/// <summary>
		/// Overriden. Returns True.
		/// </summary>
		protected override bool ClipChildren
		{
			get
			{
				return true;
			}
		}

		#endregion // ClipChildren

		#region DrawForeground

		/// <summary>
		/// Called to draw the foreground of the element.
		/// </summary>
		/// <param name="drawParams"></param>
		protected override void DrawForeground( ref UIElementDrawParams drawParams )
		{
		}

		#endregion // DrawForeground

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
		/// Gets the sides on which borders are present on the item.
		/// </summary>
		public override Border3DSide BorderSides
		{
			get
			{
				// Appointments always get top and bottom borders; the left and right sides depend
				// on whether the appointment starts and ends within the span.
				Border3DSide retVal = Border3DSide.Top | Border3DSide.Bottom;

				// With multiple day events don't show borders between day transitions.
				//
				if ( this.IsAppointment )
				{
					Appointment appointment = (Appointment)this.AllDayEvent;

					// paint a border on the left side when the event starts on this day
					//
					if ( appointment.StartDateTime.Date == this.DayView.VisibleDays[this.startDay].Date )
						retVal |= Border3DSide.Left;

					// paint a border on the right side when the event ends on this day
					// 
					DateTime endVisibleDateTime = this.DayView.VisibleDays[ this.endDay ].Date;
					// The right border also appears when the appointment ends exactly at midnight
					// of the day after the last visible day. For example, an end of 00:00 on the
					// 5th with the 4th as the last visible day has EndDateTime.Date on the 5th,
					// but AddDays(-1) gives midnight of the 4th, which matches.
					if ( appointment.EndDateTime.Date == endVisibleDateTime 
						|| ( appointment.EndDateTime == appointment.EndDateTime.Date 
						&& appointment.EndDateTime.AddDays( -1 ) == endVisibleDateTime ) )
						retVal |= Border3DSide.Right;
				}
				else
				{
					// Anything that is not an Appointment, such as a holiday, gets a border on all
					// four sides.
					retVal = Border3DSide.All;
				}

				return retVal;
			}
		}

		#endregion //BorderSides

		#region InitAppearance

		/// <summary>
		/// Initializes the appearance.
		/// </summary>
		/// <param name="appearance">The appearance to be initialized.</param>
		/// <param name="requestedProps">The properties requested.</param>
		protected override void InitAppearance( ref AppearanceData appearance, ref AppearancePropFlags requestedProps )
		{
			this.DayView.ResolveAllDayEventAppearance( this.AllDayEvent, ref appearance, ref requestedProps );
		}

		#endregion // InitAppearance

		#region OnDoubleClick

		/// <summary>
		/// Overridden. Displays a dialog for editing the appointment if it is double clicked.
		/// </summary>
		/// <param name="adjustableArea"></param>
		protected override void OnDoubleClick( bool adjustableArea )
		{
			base.OnDoubleClick( adjustableArea );

			// For holidays, or when AutoAppointmentDialog is off, a double-click runs only the
			// base behavior.
			if ( this.IsAppointment && this.DayView.AutoAppointmentDialog )
			{
				this.DayView.InPlaceApptEditManager.EndCurrentEdit( true );

				this.DayView.CalendarInfo.DisplayAppointmentDialog( (Appointment)this.AllDayEvent );
			}
		}

		#endregion // OnDoubleClick

		#region PositionChildElements

		/// <summary>
		/// Overriden. Positioned child elements. 
		/// </summary>
		protected override void PositionChildElements( )
		{
			Rectangle rect;

			// remember the old child elements in a temp variable
			//
			UIElementsCollection oldChildElements = this.ChildElements;
			this.childElementsCollection = null;

			AppearanceData appearanceData = new AppearanceData();
			AppearancePropFlags requestedProps = AppearancePropFlags.AllRender;
			// Every render property is resolved up front so that the image, colors and alignments
			// used for layout match those used when drawing.
			this.InitAppearance( ref appearanceData, ref requestedProps );

			// Only an appearance image that is an Image instance is laid out; an image in any
			// other form is ignored here.
			bool dibImage = null != appearanceData.Image && appearanceData.Image is Image;
			Image dib = appearanceData.Image as Image;

			// Clocks and icons are square with a side one pixel less than the inner height, capped
			// at the image height; an inner height of 18 gives 16 with a 16-pixel image and 17
			// with a 24-pixel image.
			int clockHeight = this.RectInsideBorders.Height - 1;

			if ( dibImage )
				clockHeight = Math.Min( clockHeight, dib.Height );

			string text;
			Appointment appointment = null;
			Holiday holiday = null;

			bool showReminderImage = false;
			bool showClockStart = false;
			bool showClockEnd = false;
			EmbeddableUIElementBase embeddableElement = null;
			bool isActivityInInPlaceEditMode = false;
			IEmbeddableEditorOwner owner = this.DayView;

			Rectangle rectInplace = this.RectInsideBorders;

			if ( this.IsAppointment )
			{
				appointment = (Appointment)this.AllDayEvent;

				// An appointment counts as being edited when the owner reports it or when the day
				// view is entering edit mode on it. In that case the reminder, start clock and
				// image are suppressed, and showClockEnd stays false, so the editor has the whole
				// area.
				isActivityInInPlaceEditMode =
					owner.IsActivityInEditMode( appointment ) ||
					this.DayView.activityEnteringEditMode == appointment;

				if ( isActivityInInPlaceEditMode )
				{
					showReminderImage = false;
					showClockStart = false;
					dibImage = false;
				}
				else
				{
					showReminderImage =
						null != appointment.Reminder &&
						true == appointment.Reminder.Enabled;

					// The start clock is shown only for timed appointments, not all-day ones,
					// whose start date is the bar's first visible day.
					showClockStart =
						false == appointment.AllDayEvent &&
						appointment.StartDateTime.Date == this.DayView.VisibleDays[this.startDay].Date;

					if (
						false == appointment.AllDayEvent )
					{
						// show the end clock when the event ends on this day
						// 
						DateTime endVisibleDateTime = this.DayView.VisibleDays[ this.endDay ].Date;
						// This follows the same end-of-span rule as the right border in
						// BorderSides, including the midnight case.
						showClockEnd = appointment.EndDateTime.Date == endVisibleDateTime 
							|| ( appointment.EndDateTime == appointment.EndDateTime.Date 
							&& appointment.EndDateTime.AddDays( -1 ) == endVisibleDateTime );
					}
				}

				text = appointment.Subject;
			}
			else
			{
				holiday = (Holiday)this.AllDayEvent;
				text = holiday.Name;
			}

			TextUIElement textUIElement = null;

			// A holiday's name is shown as plain text; a reused text element has its alignment
			// reset to Default.
			if ( this.IsHoliday )
			{
				textUIElement = (TextUIElement)UIElement.ExtractExistingElement( oldChildElements, typeof( TextUIElement ), true );

				if ( null == textUIElement )
					textUIElement = new TextUIElement( this, text );
				else
				{
					textUIElement.Text = text;
					textUIElement.TextHAlign = HAlign.Default;
					textUIElement.TextVAlign = VAlign.Default;
				}
			}
			else
			{
				IEditableActivity activity = appointment;
				EmbeddableEditorBase editor = this.DayView.EditorInfoProvider.GetEditor( activity );

				// The element type comes from the editor chosen for this activity, and any
				// previous element of that type is passed to GetEmbeddableElement for reuse.
				EmbeddableUIElementBase existingElement = (EmbeddableUIElementBase)UIElement.ExtractExistingElement( oldChildElements, editor.GetEmbeddableElementType( ), true );
				bool includeEditElements = this.DayView.ShouldIncludeEditElements( activity );

				embeddableElement = this.DayView.EditorInfoProvider.GetEditor( activity ).GetEmbeddableElement( this, this.DayView.EmbeddableEditorOwner, appointment, includeEditElements, false, false, false, existingElement );
			}

			// The text is measured with two extra characters appended, which gives a margin to the
			// width used below for right or center alignment.
			Size textSize = this.DayView.MeasureString( appearanceData, null, text + "xx" );
			Rectangle remainingRect = this.RectInsideBorders;
 
			if ( true == showClockStart )
			{
				// The start clock sits at the inner top-left, clockHeight square and one pixel
				// down, and its width is taken from the left of the remaining area.
				ImageUIElement clockStart = new ImageUIElement( this, Clock.GetClockImage( appointment.StartDateTime, clockHeight, appearanceData.BackColor, appearanceData.ForeColor ) );
				rect = this.RectInsideBorders;
				rect.Width = clockHeight;
				rect.Height = clockHeight;
				rect.Y += 1;
				clockStart.Rect = rect;

				this.ChildElements.Add( clockStart );

				remainingRect.X += clockHeight;
				remainingRect.Width -= clockHeight;
			}
			if( true == showClockEnd )
			{
				ImageUIElement clockEnd = new ImageUIElement( this, Clock.GetClockImage( appointment.EndDateTime, clockHeight, appearanceData.BackColor, appearanceData.ForeColor ) );
				rect = this.RectInsideBorders;
				// The end clock hugs the right edge but is clamped so it never starts left of the
				// inner left edge on a narrow bar; only its width is removed from the remaining
				// area.
				rect.X = this.RectInsideBorders.Right - clockHeight;
				rect.X = Math.Max( this.RectInsideBorders.Left, rect.X );
				rect.Width = clockHeight;
				rect.Height = clockHeight;
				rect.Y += 1;
				clockEnd.Rect = rect;
				
				this.ChildElements.Add( clockEnd );

				remainingRect.Width -= clockHeight;
			}

			if ( true == dibImage )
			{
				// draw appointment icon
				//
				if ( HAlign.Left == appearanceData.ImageHAlign ||
					HAlign.Right == appearanceData.ImageHAlign )
				{					
					var imageUIElement = new ImageUIElement(this, dib);
					rect = remainingRect;
					if (HAlign.Left == appearanceData.ImageHAlign)
					{
						// With the remaining area at X=20, width 100, and a 16-pixel image, the
						// image goes at X=22 and the remaining area becomes X=38, width 82.
						rect.X += 2;
						rect.Width = dib.Width;
						rect.Height = clockHeight;
						remainingRect.X += rect.Width + 2;
						remainingRect.Width -= rect.Width + 2;
					}
					else
					{
						rect.X = rect.Right - dib.Width - 2;
						rect.Width = dib.Width;
						rect.Height = clockHeight;
						remainingRect.Width -= rect.Width + 2;
					}
					// Vertical alignment applies only when the image plus 2 pixels fits in the
					// remaining height; otherwise the image keeps the area's top. Middle and
					// Default both center it.
					if (rect.Height + 2 < remainingRect.Height)
					{
						switch(appearanceData.ImageVAlign)
						{
							case VAlign.Bottom:
								rect.Y = remainingRect.Bottom - rect.Height - 2;
								break;

							case VAlign.Middle:
							case VAlign.Default:
								rect.Y += (remainingRect.Height - rect.Height) / 2;
								break;

							case VAlign.Top:
								rect.Y += 2;
								break;
						}						
					}
					imageUIElement.Rect = rect;
					this.ChildElements.Add( imageUIElement );
				}
			}

			// draw text
			//
			// Take into account the reminder image and the width of images
			// that are centered along with the text.
			//
			int textWidthNeededToAccomadateEverything = textSize.Width;
			// The total width is the text plus, where shown, the reminder image and a centered
			// image, each with a 2-pixel gap.
			if ( showReminderImage )
				textWidthNeededToAccomadateEverything += clockHeight + 2;
			if ( dibImage )
			{
				if ( appearanceData.ImageHAlign == HAlign.Center || appearanceData.ImageHAlign == HAlign.Default )
					textWidthNeededToAccomadateEverything += dib.Width + 2;
			}
			// Unless the text is left-aligned, and only when everything fits, the remaining area
			// shrinks to that total and moves right or to the center. With width 100, a total of
			// 60 and center alignment, X moves by 20 and the width becomes 60.
			if ( appearanceData.TextHAlign != HAlign.Left && textWidthNeededToAccomadateEverything < remainingRect.Width )
			{
				if ( appearanceData.TextHAlign == HAlign.Right )
					remainingRect.X = remainingRect.Right - textWidthNeededToAccomadateEverything;
				else
					remainingRect.X += ( remainingRect.Width - textWidthNeededToAccomadateEverything ) / 2;
				remainingRect.Width = textWidthNeededToAccomadateEverything;
			}

			// A centered image is placed at the start of the aligned area, and the text area moves
			// past it.
			if ( dibImage )
			{
				if ( appearanceData.ImageHAlign == HAlign.Center ||
					appearanceData.ImageHAlign == HAlign.Default )
				{
					// draw appointment icon
					//
					ImageUIElement imageUIElement = new ImageUIElement( this, dib );
					rect = remainingRect;
					rect.Width = dib.Width;
					rect.Height = clockHeight;
					if (rect.Height + 2 < remainingRect.Height)
					{
						switch(appearanceData.ImageVAlign)
						{
							case VAlign.Bottom:
								rect.Y = remainingRect.Bottom - rect.Height - 2;
								break;

							case VAlign.Middle:
							case VAlign.Default:
								rect.Y += (remainingRect.Height - rect.Height) / 2;
								break;

							case VAlign.Top:
								rect.Y += 2;
								break;
						}						
					}

					imageUIElement.Rect = rect;

					remainingRect.X += rect.Width + 2;
					remainingRect.Width -= rect.Width + 2;

					this.ChildElements.Add( imageUIElement );
				}
			}

			if ( showReminderImage )
			{
				// The reminder image follows any centered image and is centered vertically in the
				// remaining area.
				ImageUIElement reminderImage = new ImageUIElement( this, this.DayView.ReminderImage );
				rect = remainingRect;
				rect.Width = clockHeight;
				rect.Y += ( rect.Height - clockHeight ) / 2;
				// The height is set to clockHeight, so the image bounds stay square and within
				// the row.
				rect.Height = clockHeight;
				reminderImage.Rect = rect;

				this.ChildElements.Add( reminderImage );
				
				remainingRect.X += rect.Width + 2;
				remainingRect.Width -= rect.Width + 2;
			}

			// Whatever width is left after the clocks and images becomes the text area.
			Rectangle textRect = remainingRect;
			
			if ( true == this.IsHoliday )
			{
				textUIElement.Rect = textRect;
				this.ChildElements.Add( textUIElement );
			}
			else
			{
				// Set the bounds to the full bounds if the appointment is in edit mode.
				// 
				if ( isActivityInInPlaceEditMode )
					embeddableElement.Rect = rectInplace;
				else
					embeddableElement.Rect = textRect;

				this.ChildElements.Add( embeddableElement );
			}
		}

		#endregion // PositionChildElements

		#endregion // Base class Overrides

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

		#region AllDayEvent

		internal object AllDayEvent
		{
			get
			{
				return this.PrimaryContext;
			}
			set
			{
				this.PrimaryContext = value;
			}
		}

		#endregion //AllDayEvent

		#region StartDay

		internal int StartDay
		{
			get
			{
				return startDay;
			}
			set
			{
				startDay = value;
			}
		}

		#endregion //StartDay

		#region EndDay

		internal int EndDay
		{
			get
			{
				return endDay;
			}
			set
			{
				endDay = value;
			}
		}

		#endregion //EndDay

		#region InPlaceEditorBounds

		internal Rectangle InPlaceEditorBounds
		{
			get
			{
				Point location = this.InPlaceEditorLocation;
				Size size = this.InPlaceEditorSize;

				return new Rectangle( location.X, location.Y, size.Width, size.Height );
			}
		}

		#endregion //InPlaceEditorBounds

		#region InPlaceEditorLocation

		internal Point InPlaceEditorLocation
		{
			get
			{
				// The in-place editor rectangle is the inner rectangle inset 3 pixels on the left
				// and 1 on top, keeping the right and bottom edges; an inner rectangle of (10, 5,
				// 100, 20) gives (13, 6, 97, 19).
				return new Point(
					this.RectInsideBorders.Left + 3,
					this.RectInsideBorders.Y + 1 );
			}
		}

		#endregion //InPlaceEditorLocation

		#region InPlaceEditorSize

		internal Size InPlaceEditorSize
		{
			get
			{
				return new Size(
					this.RectInsideBorders.Width - 3,
					this.RectInsideBorders.Height - 1 );
			}
		}

		#endregion //InPlaceEditorSize

		#region IsAppointment

		internal bool IsAppointment
		{
			get
			{
				// IsAppointment also accepts types derived from Appointment, whereas IsHoliday
				// matches only the exact Holiday type.
				return this.AllDayEvent is Appointment;
			}
		}

		#endregion //IsAppointment

		#region IsHoliday

		internal bool IsHoliday
		{
			get
			{
				return this.AllDayEvent.GetType( ) == typeof( Holiday );
			}
		}

		#endregion //IsHoliday

		#endregion Properties
	}
}
