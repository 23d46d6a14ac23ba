/*
 * Acts as the root element of the single month view control, delegating border style, appearance,
 * cursor, state and key handling to the control. On each layout pass it lays out up to four
 * children, reusing elements of the same type from the previous pass where it can. These are a
 * day-of-week header band across the top, a week-number area down the left, the month area filling
 * the rest, and a vertical scroll bar down the right. Vertical mouse panning is turned into scroll
 * requests whose size and event type grow with the pan distance.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinSchedule
{
	public class UltraMonthViewSingleUIElement : ControlUIElementBase
	{
		public UltraMonthViewSingleUIElement( UltraMonthViewSingle ultraMonthViewSingle) : base( ultraMonthViewSingle, ultraMonthViewSingle)
		{
		}

		protected override bool SupportsVerticalMousePanning
		{
			get
			{
				return true;
			}
		}

		/// <summary>
		/// A zero delta does nothing; a negative delta scrolls up as a decrement, a positive one
		/// down as an increment.
		/// </summary>
		protected override void OnMousePanVertical(int delta)
		{
			if ( delta == 0 )
				return;

			UltraMonthViewSingle ctrl = this.Control as UltraMonthViewSingle;

			bool up = delta < 0;

			int amount = ctrl.ScrollChangeSmall;

			System.Windows.Forms.ScrollEventType scrollEventType = System.Windows.Forms.ScrollEventType.SmallIncrement;

			if ( up )
			{
				scrollEventType = System.Windows.Forms.ScrollEventType.SmallDecrement;
			}
			else
			{
				scrollEventType = System.Windows.Forms.ScrollEventType.SmallIncrement;
			}

			// Pans beyond 200 scale the amount. With ScrollChangeSmall 1 and ScrollChangeLarge 5,
			// delta -500 gives 1*500/100 = 5, equal to the large change, so LargeDecrement. Delta
			// 800 gives 8, above it, so ThumbTrack. Delta 150 stays at 1 with SmallIncrement.
			// Integer division truncates: 3*250/100 = 7.
			if ( Math.Abs( delta ) > 200 )
			{
				amount = ctrl.ScrollChangeSmall * Math.Abs( delta ) / 100;

				if ( amount == ctrl.ScrollChangeLarge )
				{
					if ( up )
					{
						scrollEventType = System.Windows.Forms.ScrollEventType.LargeDecrement;
					}
					else
					{
						scrollEventType = System.Windows.Forms.ScrollEventType.LargeIncrement;
					}
				}
				else if ( amount > ctrl.ScrollChangeLarge )
				{
					scrollEventType = ScrollEventType.ThumbTrack;
				}
			}

			ctrl.ScrollControl( amount, up, scrollEventType, true );
		}



		public override UIElementBorderStyle BorderStyle
		{
			get
			{
				UltraMonthViewSingle ctrl = (UltraMonthViewSingle) Control;

				return ctrl.GetResolvedBorderStyle();
			}
		}



		protected override long CurrentState
		{
			get
			{
				UltraMonthViewSingle ctrl = (UltraMonthViewSingle) Control;

				// The control's state enum is converted to int and then widened to the long the
				// base property returns.
				return (int)ctrl.CurrentState;
			}
		}

		protected override KeyActionMappingsBase KeyActionMappings
		{
			get
			{
				UltraMonthViewSingle ctrl = (UltraMonthViewSingle) Control;

				return ctrl.KeyActionMappings;
			}
		}

		protected override bool PerformKeyAction( Enum actionCode,
													bool shiftKeyDown,
													bool ctlKeyDown )
		{
			UltraMonthViewSingle ctrl = (UltraMonthViewSingle) Control;

			ctrl.PerformKeyAction( actionCode, shiftKeyDown, ctlKeyDown );

			// we need to return true otherwise the UI will try to perform
			// the key again via the UIElement base class
			//
			return true;
		}


		public override Border3DSide BorderSides
		{
			get
			{
				return Border3DSide.All;
			}
		}

		protected override int ChildElementArrayCapacity
		{
			get
			{
				return 10;
			}
		}

		protected override void PositionChildElements()
		{
			int dowHeaderHeight = 0;
			UltraMonthViewSingle monthCtrl = (UltraMonthViewSingle) Control;
			MonthViewSingle.PreWeekAreaUIElement preWeekAreaUIElement = null;
			// The previous children are captured before the collection is dropped, so the Create
			// methods can pull matching elements out of them instead of constructing new ones.
			UIElementsCollection oldElements = this.ChildElements;

			if (childElementsCollection != null )
				childElementsCollection = null;

			// With no visible weeks or no visible days, the element is left with no children at
			// all.
			if (monthCtrl.VisibleWeeks < 1 || monthCtrl.GetNumberOfVisibleDays() == 0 )
			{
				return;
			}

			// Add the day element if they are supposed to be visible (day of the week band)				
			if( monthCtrl.DayOfWeekHeadersVisible)
			{
				//add day of week header area element
				dowHeaderHeight = this.AddDayOfWeekHeaderAreaUIElement( oldElements ).Height;
			}
			// Stays empty, with width 0, when the scroll bar is hidden, so nothing is then
			// subtracted from the month area width.
			Rectangle verticalScrollBarRectangle = new Rectangle();
			// Add the scroll bar element if it's visible
			if( monthCtrl.ScrollbarVisible)
			{
				verticalScrollBarRectangle = ConfigureScrollbar ();				
			}
	
			// Add the pre week area UI Element if it's visible
			if( monthCtrl.WeekNumbersVisible)
			{
				int height = this.RectInsideBorders.Height;
				int width = monthCtrl.GetPreWeekAreaWidth ();
				// The week-number area starts under the header band (offset 0 when headers are
				// hidden) and spans the remaining height; its width comes from the control.
				Rectangle rect = new Rectangle (
					this.RectInsideBorders.Left,
					this.RectInsideBorders.Top + dowHeaderHeight,
					width,
					height - dowHeaderHeight);

				preWeekAreaUIElement = CreatePreWeekAreaUIElement( oldElements, rect );
			}
			
//			Offset for the week of the year band
			int preWeekAreaUIElementWidth = 0;
			if ( preWeekAreaUIElement != null )
			{
				preWeekAreaUIElementWidth = preWeekAreaUIElement.Rect.Width;
			}
			// Example: an inside area at (0, 0) sized 300 by 200, with a 20-pixel header, a
			// 30-pixel week-number area and a 17-pixel scroll bar, gives a month area at (30, 20)
			// sized 253 by 180.
			Rectangle ultraMonthViewRect = 	new Rectangle(
				RectInsideBorders.Left + preWeekAreaUIElementWidth,
				RectInsideBorders.Top + dowHeaderHeight,
				RectInsideBorders.Width - verticalScrollBarRectangle.Width - preWeekAreaUIElementWidth,
				RectInsideBorders.Height - dowHeaderHeight);

			this.CreateMonthAreaUIElement( oldElements, ultraMonthViewRect );
			if ( monthCtrl.ScrollbarVisible )
			{
				// The scroll bar spans the full inside height beside the header band, whose width
				// was already reduced by the scroll bar width.
				ultraMonthViewRect = verticalScrollBarRectangle;
				this.CreateScrollbarUIElement( oldElements, ultraMonthViewRect );
			}



		}

		

		public override Cursor Cursor
		{
			get
			{
				UltraMonthViewSingleBase ctrl = (UltraMonthViewSingleBase) Control;

				AppearanceData appearance = new AppearanceData();
				AppearancePropFlags requestedProps = 
					AppearancePropFlags.Cursor;

			
				// Only the cursor is requested; when the control appearance supplies none, the
				// default cursor is returned.
				ctrl.ResolveControlAppearance (ref appearance, ref requestedProps );
				
				if ( appearance.Cursor != null )
				{
					return appearance.Cursor;
				}
				return Cursors.Default;
			}

		}

		protected override bool ClipChildren
		{
			get
			{
				return true;
			}
		}
		private Rectangle ConfigureScrollbar()			
		{
			UltraMonthViewSingle monthCtrl = (UltraMonthViewSingle) Control;
			// The scroll bar is pinned to the right edge inside the borders: a Left of 0, a Width
			// of 300 and a 17-pixel scroll bar give a left of 283.
			int left = RectInsideBorders.Left + (RectInsideBorders.Width - UltraMonthViewSingle.GetScrollbarWidth());
			int top = RectInsideBorders.Top;
			Rectangle elementsRect = new Rectangle (
				left,
				top,
				monthCtrl.GetScrollbarWidth(),
				this.RectInsideBorders.Height);

			return elementsRect;
		}


		private Rectangle AddDayOfWeekHeaderAreaUIElement ( UIElementsCollection oldElements )
		{
			UltraMonthViewSingle monthCtrl = (UltraMonthViewSingle) Control;
			Rectangle headerRect = UltraMonthViewSingle.GetGenericHeaderRect ();
			// Add it as big as the width of the range element but only as high
			// as the header's height
			int height = headerRect.Height;
			// The width is taken from the control element's inside area and reduced by the scroll
			// bar width when it is visible, so the header ends where the scroll bar begins.
			int width = ((UIElement) this.ControlElement).RectInsideBorders.Width;

			// Subtract the scroll bar width if it's visible
			if( UltraMonthViewSingle.ScrollbarVisible )
				width -= UltraMonthViewSingle.GetScrollbarWidth();
			
			Rectangle elementsRect = new Rectangle(
				this.RectInsideBorders.Left,	
				this.RectInsideBorders.Top,
				width, 
				height );

			this.CreateDayOfWeekHeaderAreaUIElement( oldElements, elementsRect );
			return elementsRect;
		}
		
		/// <summary>
		/// creates a PreWeekAreaUIElement and adds it to the child elements collection.
		/// </summary>
		/// <param name="oldElements"></param>
		/// <param name="rect"></param>
		/// <returns>Infragistics.Win.UltraWinSchedule.MonthViewSingle.PreWeekAreaUIElement</returns>
		private MonthViewSingle.PreWeekAreaUIElement CreatePreWeekAreaUIElement( UIElementsCollection oldElements, Rectangle rect )
		{
			// An element of this type from the previous pass is reused when found, otherwise a new
			// one is made; either way it gets the new rectangle and joins the fresh collection.
			// The other Create methods follow the same pattern.
			MonthViewSingle.PreWeekAreaUIElement preWeekAreaElement = ( MonthViewSingle.PreWeekAreaUIElement )ExtractExistingElement( oldElements, typeof( MonthViewSingle.PreWeekAreaUIElement ), true );
			if ( preWeekAreaElement == null )
			{
				preWeekAreaElement = new MonthViewSingle.PreWeekAreaUIElement( this );
			}

			preWeekAreaElement.Rect = rect;
			this.ChildElements.Add ( preWeekAreaElement);

			return preWeekAreaElement;
		}
		/// <summary>
		/// creates a DayOfWeekHeaderAreaUIElement and adds it to the child elements collection.
		/// </summary>
		/// <param name="oldElements"></param>
		/// <param name="rect"></param>
		private void CreateDayOfWeekHeaderAreaUIElement( UIElementsCollection oldElements, Rectangle rect )
		{
			MonthViewSingle.DayOfWeekHeaderAreaUIElement element = ( MonthViewSingle.DayOfWeekHeaderAreaUIElement )ExtractExistingElement( oldElements, typeof( MonthViewSingle.DayOfWeekHeaderAreaUIElement ), true );
			if ( element == null )
			{
				element = new MonthViewSingle.DayOfWeekHeaderAreaUIElement( this );
			}

			element.Rect = rect;
			this.ChildElements.Add ( element);
		}

		private void CreateScrollbarUIElement( UIElementsCollection oldElements, Rectangle rect )
		{
			 Infragistics.Win.UltraWinScrollBar.ScrollBarUIElement element = ( Infragistics.Win.UltraWinScrollBar.ScrollBarUIElement )ExtractExistingElement( oldElements, typeof( Infragistics.Win.UltraWinScrollBar.ScrollBarUIElement ), true );
			if ( element == null )
			{
				// A newly created scroll bar element is bound to the control's scrollBar field.
				element = new Infragistics.Win.UltraWinScrollBar.ScrollBarUIElement( this, this.UltraMonthViewSingle.scrollBar);
			}

			element.Rect = rect;
			this.ChildElements.Add ( element);

		}

		private void CreateMonthAreaUIElement( UIElementsCollection oldElements, Rectangle rect )
		{
			 MonthViewSingle.MonthAreaUIElement element = ( MonthViewSingle.MonthAreaUIElement )ExtractExistingElement( oldElements, typeof(  MonthViewSingle.MonthAreaUIElement ), true );
			if ( element == null )
			{
				element = new  MonthViewSingle.MonthAreaUIElement( this);
			}

			element.Rect = rect;
			this.ChildElements.Add ( element);

		}

		
		

		public UltraMonthViewSingle UltraMonthViewSingle
		{
			get
			{
				return ( UltraMonthViewSingle ) this.Control;
			}
		}

      		
		protected override void InitAppearance(ref AppearanceData appearance, ref AppearancePropFlags requestedProps)
		{
			UltraMonthViewSingle ctrl = ( UltraMonthViewSingle ) this.Control;
			
			// Control-level appearance resolution supplies the colours and borders for this root
			// element, and the same call feeds the Cursor property.
			ctrl.ResolveControlAppearance( ref appearance, ref requestedProps );
		}
	}
}
