/*
 * Shows the time part of a single-day appointment at the left of its parent row. Depending on
 * TimeDisplayStyle, this is formatted text or one or two clock images. The constructor sizes the
 * element right away: it starts at the parent's inside left edge, takes the full inside height,
 * and gets its width from the measured time string or from the clock size. PositionChildElements
 * then recreates the text or clock children inside that rectangle. The cursor comes from the
 * appointment's resolved appearance, with SizeAll as the default.
 */
using System;
using System.Drawing;
using System.Resources;
using System.Windows.Forms;

using Infragistics.Shared;
using Infragistics.Win;
using Infragistics.Win.Layout;
using Infragistics.Win.UltraWinSchedule;

namespace Infragistics.Win.UltraWinSchedule.MonthViewSingle
{
	/// <summary>
	/// UI element that displays the time range of a single-day Appointment
	/// </summary>
	public class SingleDayAppointmentTimeRangeUIElement : UIElement
	{

		// Initialize an added element.
		public SingleDayAppointmentTimeRangeUIElement(UIElement parent) : base( parent )
		{
			// The size is set here in the constructor, so the parent must already be a
			// SingleDayAppointmentUIElement whose rectangle is laid out.
			UltraMonthViewSingleBase viewBase = (UltraMonthViewSingleBase)Control;

			int clockStandard = viewBase.GetClockImageSizeConst();
			int padding = viewBase.AppointmentPadding;
			
			SingleDayAppointmentUIElement app = (SingleDayAppointmentUIElement)Parent;
			int width = 0;
			if( viewBase.TimeDisplayStyle != TimeDisplayStyleEnum.Clock )
			{
				// For text styles, the width is the measured width of the same string that
				// AddChildUIElements shows.
				Size timeSize = viewBase.MeasureString( app.GetTimeRangeDisplayString( false ), Parent );
				width = timeSize.Width;
				int height = timeSize.Height;
			}
			else
			{
				if( viewBase.AppointmentEndTimeVisible )
				{
					// Example: with a clock size of 12 and padding of 4, a parent wider than 48
					// gets 12 * 2 + 2 = 26 for two clocks; otherwise the width is 14 for one
					// clock. This threshold matches the test in AddChildUIElements that adds the
					// end clock.
					if( Parent.RectInsideBorders.Width > clockStandard * 4 )
						width = clockStandard * 2 + padding / 2;
					else
						width = clockStandard + padding / 2;
				}
				else
					width = clockStandard + padding / 2;
			}

			this.Rect = new Rectangle( Parent.RectInsideBorders.Left, Parent.RectInsideBorders.Top, width, Parent.RectInsideBorders.Height );
		}

		protected override void DrawBackColor( ref UIElementDrawParams drawParams )
		{
		}

		public override UIElementBorderStyle BorderStyle
		{
			get
			{
				return UIElementBorderStyle.None;
			}
		}

		protected override bool ClipChildren
		{
			get
			{
				return true;
			}
		}

		protected override void PositionChildElements()
		{
			// The children are cleared and rebuilt on every layout pass.
			if( this.childElementsCollection != null)
				this.childElementsCollection.Clear();

			this.AddChildUIElements();
		}



		/// <summary>
		/// Return the Cursor used for this UIElement, as resolved from the
		/// appointment's appearance, or the SizeAll cursor if none is set.
		/// </summary>
		public override Cursor Cursor
		{
			get
			{
				UltraMonthViewSingleBase viewBase = (UltraMonthViewSingleBase)Control;
				SingleDayAppointmentUIElement app = (SingleDayAppointmentUIElement)Parent;
				AppearanceData appData = new AppearanceData();
				// Only the cursor is requested, so the resolve call does no extra appearance work.
				AppearancePropFlags flags = AppearancePropFlags.Cursor;

				viewBase.ResolveAppointmentAppearance( app.Appointment, ref appData, ref flags );

				if( appData.Cursor != null )
					return appData.Cursor;
				else
					return Cursors.SizeAll;
			}
		}
		
		private void AddChildUIElements()
		{
			UltraMonthViewSingleBase viewBase = (UltraMonthViewSingleBase)Control;
			SingleDayAppointmentUIElement singleDayAppUIElement = (SingleDayAppointmentUIElement)Parent;
			AppearanceData appData = new AppearanceData();
			AppearancePropFlags flags = 0;

			flags = AppearancePropFlags.AllRender;

			// AllRender resolves the text alignment and font data used below.
			viewBase.ResolveAppointmentAppearance( singleDayAppUIElement.Appointment, ref appData, ref flags );

			Font font = viewBase.Font;
			Font newFont = null;
			if( appData.HasFontData )
			{
				newFont = appData.CreateFont( font );
				if( newFont != null )
					font = newFont;
			}

			if( viewBase.TimeDisplayStyle != TimeDisplayStyleEnum.Clock )
			{
				// AlignTextUIElement positions the text child according to the resolved font and
				// the horizontal and vertical text alignment.
				TextUIElement dateTimeElement = new TextUIElement( this, singleDayAppUIElement.GetTimeRangeDisplayString( false ) );
				ChildElements.Add( dateTimeElement );

				Size timeSize = viewBase.MeasureString( singleDayAppUIElement.GetTimeRangeDisplayString( false ), this.Parent );
		
				viewBase.AlignTextUIElement( dateTimeElement, font, viewBase.ConvertHAlignVAlignToContentAlignment( appData.TextHAlign, appData.TextVAlign ) );

			}
			else
			{
				int clockStandard = viewBase.GetClockImageSizeConst();
				SingleDayAppointmentUIElement app = (SingleDayAppointmentUIElement)Parent;

				Appointment apt = app.Appointment;
				AppearanceData data = appData;
				// The clock images are generated with a transparent back color.
				data.BackColor = Color.Transparent;
				
				
				ImageUIElement imageUIElementStart = new ImageUIElement( this, Clock.GetClockImage( apt.StartDateTime, data ) );
				this.ChildElements.Add( imageUIElementStart );

				ImageUIElement imageUIElementEnd = null;
				if( viewBase.AppointmentEndTimeVisible )
				{
					// The end clock is added only when end times are visible and the parent is
					// wider than four clock sizes, the same condition the constructor used for the
					// width.
					if( app.RectInsideBorders.Width > clockStandard * 4 )
					{
						data.BackColor = Color.Transparent;
						imageUIElementEnd = new ImageUIElement( this, Clock.GetClockImage( apt.EndDateTime, data ) );
						this.ChildElements.Add( imageUIElementEnd );
					}
				}

				int clockLeft = RectInsideBorders.Left + viewBase.AppointmentPadding / 2;
				// Example: an inside height of 20 with a clock size of 12 gives 10 - 6 + 1, so the
				// clock top sits 5 pixels below the inside top. The halves use integer division,
				// so an inside height of 21 also gives 10.
				int clockTop = RectInsideBorders.Top + (int)( System.Math.Ceiling((double)(this.RectInsideBorders.Height / 2)) - System.Math.Ceiling((double)(clockStandard / 2)) ) + 1;

				// Both clocks are the standard size, and the end clock sits 1 pixel to the right
				// of the start clock.
				imageUIElementStart.Rect = new Rectangle( clockLeft, clockTop, clockStandard, clockStandard );
				if( imageUIElementEnd != null )
					imageUIElementEnd.Rect = new Rectangle( imageUIElementStart.Rect.Right + 1, clockTop, clockStandard, clockStandard );
			}

			
			// Only the font created from appearance data here is disposed.
			if( newFont != null )
				newFont.Dispose();
		}

		
	}
}
