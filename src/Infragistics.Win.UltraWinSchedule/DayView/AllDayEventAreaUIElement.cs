/*
 * Lays out and paints the strip that holds all-day events across the visible days of an
 * UltraDayView. Appearance is resolved through the day view. The foreground draws a dark separator
 * line at the left edge of each visible day after the first. PositionChildElements rebuilds the
 * children from the previous layout, reusing elements where it can: first one day cell per visible
 * day, then one bar per all-day event that has a row. Separators, day cells and event bars all
 * take their x offsets from the day view's GetWidthOfPreceedingVisibleDays and GetVisibleDayWidth,
 * so they line up. Event bars are stacked vertically by row, using the all-day event manager's row
 * heights.
 */
using System;
using System.Drawing;
using System.Drawing.Text;
using System.Windows.Forms;
using Infragistics.Shared;
using Infragistics.Win;

namespace Infragistics.Win.UltraWinSchedule.DayView
{
	/// <summary>
	/// The ui element for the entire all day event area.
	/// </summary>
	public class AllDayEventAreaUIElement : UIElement
	{
		#region Constructor

		/// <summary>
		/// Initializes a new instance of the <see cref="AllDayEventAreaUIElement"/> class.
		/// </summary>
		/// <param name="parent">Parent UIElement.</param>
		public AllDayEventAreaUIElement( UIElement parent )
			: base( parent )
		{
		}

		#endregion Constructor

		#region Constants

		/// <summary>
		/// Horizontal inset applied on each side of an event bar; PositionChildElements subtracts
		/// it twice from the summed day width, so a one-day event in a 100-pixel column gets a bar
		/// 92 pixels wide.
		/// </summary>
		internal static readonly int ALLDAYEVENT_SIDE_PADDING = 4;
		internal static readonly int ALLDAYEVENT_VERTICAL_PADDING = 2;

		#endregion Constants

		#region BaseClass Overrides

		#region DrawBorders

		/// <summary>
		/// Overriden. Does nothing.
		/// </summary>
		/// <param name="drawParams"></param>
		protected override void DrawBorders( ref UIElementDrawParams drawParams )
		{
		}

		#endregion // DrawBorders

		#region InitAppearance

		/// <summary>
		/// Initializes the appearance.
		/// </summary>
		/// <param name="appearance">The appearance to be initialized.</param>
		/// <param name="requestedProps">The properties requested.</param>
		protected override void InitAppearance( ref AppearanceData appearance, ref AppearancePropFlags requestedProps )
		{
			this.DayView.ResolveAllDayEventAreaAppearance( ref appearance, ref requestedProps );
		}

		#endregion // InitAppearance

		#region DrawForeground

		/// <summary>
		/// Called to draw the foreground of the element.
		/// </summary>
		/// <param name="drawParams"></param>
		protected override void DrawForeground( ref UIElementDrawParams drawParams )
		{
			// With one visible day or none there is no boundary between days, so no separators are
			// drawn.
			if ( this.DayView.VisibleDays.Count < 2 )
				return;

			Pen pen = drawParams.GetPen( DrawCache.PenType.ControlDark, SystemColors.ControlDarkDark );

			for ( int i = 0; i < this.DayView.VisibleDays.Count; i ++ )
			{
				if ( 0 == i )
					continue;

				// The line sits at the offset returned for day i and is inset one pixel from the
				// top and two from the bottom; if that offset is 100, the line is drawn at Left +
				// 100.
				drawParams.Graphics.DrawLine( pen, new Point( this.RectInsideBorders.Left + this.DayView.GetWidthOfPreceedingVisibleDays(i), this.RectInsideBorders.Top + 1 )
					, new Point( this.RectInsideBorders.Left + this.DayView.GetWidthOfPreceedingVisibleDays(i), this.RectInsideBorders.Bottom - 2 ) );
			}
		}

		#endregion // DrawForeground

		#region PositionChildElements

		/// <summary>
		/// Overriden. Positions child elements.
		/// </summary>
		protected override void PositionChildElements( )
		{
			Rectangle rect;

			// remember the old child elements in a temp variable
			//
			UIElementsCollection oldChildElements = this.ChildElements;
			// Clearing the collection means the Add calls below build the child list anew, while
			// the old elements stay reachable through oldChildElements for reuse.
			this.childElementsCollection = null;

			int i;
			AllDayEventAreaDayUIElement allDayEventAreaDayUIElement;

			for ( i = 0; i < this.DayView.VisibleDays.Count; i ++ )
			{
				// An element of the matching type from the previous layout is reused when one is
				// returned; otherwise a new one is created for this day.
				allDayEventAreaDayUIElement = (AllDayEventAreaDayUIElement)UIElement.ExtractExistingElement( oldChildElements, typeof( AllDayEventAreaDayUIElement ), true );

				if ( null == allDayEventAreaDayUIElement )
					allDayEventAreaDayUIElement = new AllDayEventAreaDayUIElement( this, i );
				else
					allDayEventAreaDayUIElement.VisibleDayIndex = i;

				rect = this.RectInsideBorders;
				// The cell is shifted right one pixel and narrowed by one to stay clear of the
				// separator at the day's left edge, and it is inset one pixel at top and bottom;
				// with offset 100 and width 100 it gets X = Left + 101 and width 99.
				rect.X += this.DayView.GetWidthOfPreceedingVisibleDays(i) + 1;
				rect.Width = this.DayView.GetVisibleDayWidth( i ) - 1;
				rect.Y += 1;
				rect.Height -= 2;

				allDayEventAreaDayUIElement.Rect = rect;

				this.ChildElements.Add( allDayEventAreaDayUIElement );
			}

			AllDayEventUIElement e;
			int c;

			foreach( AllDayEvent allDayEvent in this.DayView.AllDayEventManager.Events )
			{
				// Events with a negative Row get no element and are not shown.
				if ( allDayEvent.Row < 0 )
					continue;

				e = (AllDayEventUIElement)UIElement.ExtractExistingElement( oldChildElements, typeof( AllDayEventUIElement ), true );

				if (e == null)
					e = new AllDayEventUIElement( this, allDayEvent.EventReference, allDayEvent.StartDay, allDayEvent.EndDay );
				else
				{
					// A reused element takes this event's reference and day span; the AllDayEvent
					// setter replaces its PrimaryContext.
					e.AllDayEvent = allDayEvent.EventReference;
					e.StartDay = allDayEvent.StartDay;
					e.EndDay = allDayEvent.EndDay;
				}

				rect = this.RectInsideBorders;
				// The bar spans every visible day from StartDay through EndDay inclusive, less the
				// padding on both sides; for two 100-pixel days starting at offset 100, X = Left +
				// 104 and Width = 200 - 8 = 192.
				rect.X += this.DayView.GetWidthOfPreceedingVisibleDays(allDayEvent.StartDay) + ALLDAYEVENT_SIDE_PADDING;
				rect.Width = 0;
				
				for ( c = allDayEvent.StartDay; c <= allDayEvent.EndDay; c ++ )
					rect.Width += this.DayView.GetVisibleDayWidth( c );

				rect.Width -= 2 * ALLDAYEVENT_SIDE_PADDING;

				// With multiple day events don't show borders between day transitions
				// instead adjust the bounds of the allday event element.
				//
				if ( allDayEvent.EventReference is Appointment )
				{
					// When the appointment starts on a date other than the first day of the span,
					// it continues past the left edge; the bar moves one pixel right, which
					// matches AllDayEventUIElement leaving out its left border in that case.
					if ( ( (Appointment)allDayEvent.EventReference ).StartDateTime.Date != this.DayView.VisibleDays[allDayEvent.StartDay].Date )
					{
						rect.X += 1;
						rect.Width -= 1;
					}
					// Likewise, an end date other than the span's last day trims one pixel from
					// the right.
					if ( ( (Appointment)allDayEvent.EventReference ).EndDateTime.Date != this.DayView.VisibleDays[allDayEvent.EndDay].Date )
					{
						rect.Width -= 1;
					}
				}
				else if ( allDayEvent.EventReference is Holiday )
				{
					// Holidays use the same edge adjustment, based on StartDate and EndDate.
					if ( ( (Holiday)allDayEvent.EventReference ).StartDate.Date != this.DayView.VisibleDays[allDayEvent.StartDay].Date )
					{
						rect.X += 1;
						rect.Width -= 1;
					}
					if ( ( (Holiday)allDayEvent.EventReference ).EndDate.Date != this.DayView.VisibleDays[allDayEvent.EndDay].Date )
					{
						rect.Width -= 1;
					}
				}

				// Rows are stacked: the bar's top is offset by the heights of the rows before its
				// row, and its height comes from the event itself.
				rect.Y += this.DayView.AllDayEventManager.GetHeightOfPreceedingRows(allDayEvent.Row);
				rect.Height = allDayEvent.Height;

				e.Rect = rect;

				this.ChildElements.Add( e );
			}
		}

		#endregion // PositionChildElements

		#endregion // BaseClass Overrides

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

		#endregion Properties
	}
}
