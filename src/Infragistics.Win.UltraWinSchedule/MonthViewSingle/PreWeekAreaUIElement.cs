/*
 * Lays out the column of week-number cells beside the month grid. It creates one
 * WeekNumberUIElement per visible week, stacked top to bottom inside this element's borders. The
 * first cell is dated on the first visible day, and each later cell is seven days on. The element
 * paints no background. It also reports whether the resolved week-number border style lets
 * adjacent borders merge.
 */
using System;
using System.Drawing;

using Infragistics.Shared;
using Infragistics.Win;
using Infragistics.Win.Layout;
using Infragistics.Win.UltraWinSchedule;

namespace Infragistics.Win.UltraWinSchedule.MonthViewSingle
{
	/// <summary>
	/// Pre week area UI Element
	/// </summary>
	public class PreWeekAreaUIElement : UIElement
	{
		/// <summary>
		///  Constructor
		/// </summary>
		/// <param name="parent"></param>
		public PreWeekAreaUIElement( UIElement parent ) : base( parent ) 
		{		
		}

		/// <summary>
		/// Does not draw a background.
		/// </summary>
		protected override void DrawBackColor( ref UIElementDrawParams drawParams )
		{			
			// Don't draw any background
		}

		protected override void PositionChildElements()
		{
			// The cells are discarded and rebuilt on every layout pass, and none are reused.
			if( this.childElementsCollection != null)
				this.childElementsCollection.Clear();

			this.AddWeekNumberUIElements();
		}

		private void AddWeekNumberUIElements()
		{
			UltraMonthViewSingle viewBase = (UltraMonthViewSingle)Control;
			int visibleWeeks = viewBase.VisibleWeeks;
			// With zero or negative visible weeks, no cells are created.
			if( visibleWeeks < 1 )
				return;

			
			int width = this.RectInsideBorders.Width;
			// Example: an inside height of 100 with 6 weeks gives 1000 / 6 = 166, then 166 / 10 =
			// 16 pixels per row.
			int cellHeight = (this.RectInsideBorders.Height * 10) / visibleWeeks;
			cellHeight /= 10;

			int yPos = this.RectInsideBorders.Top;

			DateTime date = viewBase.GetFirstVisibleDayAsDateTime();

			for( int week = 0; week < visibleWeeks; week++ )
			{
				// The last row takes the remainder so the rows fill the height exactly. In the
				// example, 100 - 16 * 5 = 20.
				if( week == visibleWeeks -1 )
				{
					cellHeight = this.RectInsideBorders.Height - cellHeight * ( visibleWeeks -1 );
				}
				// The week number comes from CalendarInfo for the row's first date, and the row
				// index is passed along with it.
				int weekNum = viewBase.CalendarInfo.GetWeek( date ).WeekNumber;
				WeekNumberUIElement weekUIElement = new WeekNumberUIElement( this, weekNum, date, week );
				Rectangle rect = new Rectangle( this.RectInsideBorders.Left, yPos, width, cellHeight );
				weekUIElement.Rect = rect;

				this.ChildElements.Add( weekUIElement );
				yPos += cellHeight;
				date = date.AddDays( 7 );
			}
		}

		internal Boolean CanMergeAdjacentBorders()
		{
			UltraMonthViewSingle calendarView = (UltraMonthViewSingle)Control;
			UIElementBorderStyle borderStyle = (UIElementBorderStyle)calendarView.GetResolvedBorderStyleWeekNumber();
			// Only Inset, Solid and Raised allow merging. Every other style returns false.
			if( borderStyle == UIElementBorderStyle.Inset || 
				borderStyle == UIElementBorderStyle.Solid || 
				borderStyle == UIElementBorderStyle.Raised )
				return true;

			return false;
		}
	}	
}
