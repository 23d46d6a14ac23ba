/*
 * Renders the week-number cell shown before each week row of a single month view. It keeps three
 * values: the week number, the first visible day of that week, and its visible row index. The
 * first visible day is used both to resolve the week header appearance and to supply the year when
 * looking up the selectable Week. The row index decides which border sides are drawn, so that
 * neighbouring cells share borders. Each layout pass clears and rebuilds an optional aligned image
 * plus a text element holding the number.
 */
using System;
using System.Drawing;
using Infragistics.Shared;

namespace Infragistics.Win.UltraWinSchedule.MonthViewSingle
{
	public class WeekNumberUIElement : UIElement
	{
		private const AppearancePropFlags AllRenderProps = (AppearancePropFlags)0x3FFFFFFFFL;

		private DateTime firstVisibleDayInWeek;
		/// <summary>
		/// The -1 defaults remain when the parent-only constructor is used, since it sets neither
		/// the week nor the position.
		/// </summary>
		private int  weekNumber = -1;
		private int visiblePosition = -1;

		public WeekNumberUIElement( UIElement parent ) : base ( parent )
		{
		}

		public WeekNumberUIElement( UIElement parent, int weekNumber, DateTime firstVisibleDayInWeek, int visiblePosition )
			: base ( parent )
		{
			this.weekNumber = weekNumber;
			this.firstVisibleDayInWeek = firstVisibleDayInWeek;
			this.visiblePosition = visiblePosition;
		}

		public override System.Windows.Forms.Border3DSide BorderSides
		{
			get
			{
				// A None border style draws no sides at all and skips the merge logic in
				// GetBorderSides.
				if (this.BorderStyle == UIElementBorderStyle.None )
				{
					return 0;
				}
				return this.GetBorderSides();
			}
		}

		public override UIElementBorderStyle BorderStyle
		{
			get
			{
				UltraMonthViewSingle ctrl = (UltraMonthViewSingle) Control;
				return ctrl.GetResolvedBorderStyleWeekNumber();
			}
		}

		protected override void PositionChildElements()
		{
			if (childElementsCollection != null)
			{
				childElementsCollection.Clear();
			}

			AddChildUIElements();
		}

		protected override void InitAppearance(ref AppearanceData appearance, ref AppearancePropFlags requestedProps)
		{
			UltraMonthViewSingle ctrl = ( UltraMonthViewSingle ) Control;

			ctrl.ResolveWeekHeaderAppearance(this.firstVisibleDayInWeek, ref appearance, ref requestedProps);			
		}


		#region Properties
		public int WeekNumber
		{
			get
			{
				return this.weekNumber;
			}
		}
		internal DateTime FirstVisibleDayInWeek
		{
			get
			{
				return firstVisibleDayInWeek;
			}
		}

		#endregion Properties

		#region Implementation

		
		private void AddChildUIElements()
		{
			UltraMonthViewSingle ctrl = ( UltraMonthViewSingle ) Control;

			// resolve the full appearance
			AppearanceData appearanceFull = new AppearanceData();
			AppearancePropFlags requestedProps = 0;

			requestedProps = AllRenderProps;

			// Here the day is trimmed to its date part, while InitAppearance passes the stored
			// value as is.
			ctrl.ResolveWeekHeaderAppearance(this.firstVisibleDayInWeek.Date, ref appearanceFull, ref requestedProps);

			// add image element
			if ( appearanceFull.HasPropertyBeenSet( AppearancePropFlags.Image) )
			{
				ImageUIElement iue = null;
				Image img = (Image)appearanceFull.Image;
				if ( img != null)
				{
					iue = new ImageUIElement( this, img);
				}

				// Add the iue to the child elements collection
				this.ChildElements.Add (iue);
								
				//position the image
				ctrl.AlignImageUIElement (iue, ctrl.ConvertHAlignVAlignToContentAlignment (appearanceFull.ImageHAlign, appearanceFull.ImageVAlign) );
			}

			// The text is the plain integer, so an element built without a week number shows -1.
			string text = this.weekNumber.ToString ();
			// add text element
			TextUIElement tue = new TextUIElement ( this, text );
			
			// build the font
			Font font = ctrl.Font;
			Font f = null;
			// The derived font is used when aligning the text, then disposed at the end; the
			// control's own font is never disposed.
			if ( appearanceFull.HasFontData )
			{
				f = appearanceFull.CreateFont( font );
				if ( f != null)
				{
					font = f;
				}
			}

			//position the cell text
			ctrl.AlignTextUIElement ( tue, font, ctrl.ConvertHAlignVAlignToContentAlignment (appearanceFull.TextHAlign, appearanceFull.TextVAlign));
		
			// add the tue to the child elements
			this.ChildElements.Add ( tue );
			if ( f != null)
				f.Dispose();
		}

		private System.Windows.Forms.Border3DSide GetBorderSides()
		{
			UltraMonthViewSingle ctrl = ( UltraMonthViewSingle )this.Control;
			MonthViewSingle.PreWeekAreaUIElement parent = ( MonthViewSingle.PreWeekAreaUIElement )this.Parent;
			System.Windows.Forms.Border3DSide border = System.Windows.Forms.Border3DSide.All;

			// When the parent area cannot merge adjacent borders, every side is drawn.
			if ( ! parent.CanMergeAdjacentBorders() )
			{
				return border;
			}

			// if we are the first, set the top border to none
			if ( this.visiblePosition == 0 )
			{
				border &= ~System.Windows.Forms.Border3DSide.Top;
			}

			// unless the control has no border, set the left border to none
			if ( ctrl.BorderStyle != UIElementBorderStyle.None )
			{
				border &= ~System.Windows.Forms.Border3DSide.Left;
			}

			// set the bottom border to none unless we are the last
			// and the control has no border
			if ( this.visiblePosition != ( ctrl.VisibleWeeks - 1) 
				|| ctrl.BorderStyle != UIElementBorderStyle.None )
			{
				border &= ~System.Windows.Forms.Border3DSide.Bottom;
			}

			// Example with VisibleWeeks 6: row 0 under a bordered control keeps only Right. Row 5
			// under a borderless control keeps All. A middle row under a borderless control keeps
			// Top, Left and Right.
			return border;
		}
		
		#endregion Implementation


        public override ISelectableItem SelectableItem
		{
			get 
			{
				UltraMonthViewSingle ctrl = ( UltraMonthViewSingle )this.Control;
				// The week is looked up by its number together with the calendar year of the first
				// visible day of that row.
				Week week = ctrl.CalendarInfo.GetWeek( this.weekNumber, this.firstVisibleDayInWeek.Year );
				return week;
			}
		}
	}
}
