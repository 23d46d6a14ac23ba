using System;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Win.UltraWinSchedule;
using Infragistics.Shared;
using System.Runtime.Serialization.Formatters.Soap;

namespace Infragistics.Win.UltraWinSchedule.WeekView
{
	/// <summary>
	/// A UIElement for the WeekView WeekView class which displays the day number.
	/// </summary>
	public class DayNumberUIElement : UIElement
	{
		// Appearance properties used to resolve the background of the day and the day header
		private const AppearancePropFlags BackRenderProps = (AppearancePropFlags)0x1C110001;

		// All appearance properties
		private const AppearancePropFlags AllAppearanceProps = (AppearancePropFlags)0x3FFFFFFFF;

		// Appearance properties taken from the day header when the current day number is highlighted
		private const AppearancePropFlags UseSelectedCurrentDayNumberAppearancePropFlags = (AppearancePropFlags)0x314010003;

		// The string that is displayed on this element
		private string displayString = "";

		/// <summary>
		/// The display string is stored here and only turned into a child text element when child
		/// elements are positioned.
		/// </summary>
		public DayNumberUIElement( UIElement parent, string displayString ) : base(parent)
		{
			this.displayString = displayString;
		}

		// reinitalize
		internal void ReInitializeElement(string displayString )
		{
			// Changing the string alone does not update the text that is already shown; that
			// happens when child elements are positioned again.
			this.displayString = displayString;
		}

		// don't actually want to draw a background
		protected override void DrawImageBackground(ref UIElementDrawParams drawParams)
		{
		}

		// overriden drawing to allow a border around the day header
		protected override void DrawForeground(ref UIElementDrawParams drawParams)
		{
			UltraWeekView eventManager = this.Control as UltraWeekView;

			// Don't draw if in Windows style.
			if ( ViewStyle.Standard == eventManager.CalendarLook.ViewStyle )
			{
				// The bottom line is drawn only for non-standard view styles and only when the day
				// header border style is left at Default.
				return;
			}

			// Don't draw if we don't need to.
			if (eventManager.BorderStyleDayHeader != UIElementBorderStyle.Default)
				return;

			// Default the appearance we will be using to draw borders.
			DayUIElement dayUIElement = this.GetAncestor( typeof(DayUIElement)) as DayUIElement;
			// Comparing the date parts means a time of day on the element's date never hides
			// today.
			bool isToday = (dayUIElement.Date.Date == DateTime.Today);
			AppearanceData appearance = new AppearanceData();
			AppearancePropFlags flags = AppearancePropFlags.BorderColor;
			// Only the border colour is requested, so the rest of the resolved appearance is not
			// used here.
			eventManager.ResolveDayHeaderAppearance(dayUIElement.Date, ref appearance, ref flags);

			// if today then draw as if active
			Rectangle r = this.RectInsideBorders;
			Pen pen = Utilities.CreatePen(appearance.BorderColor);
			if(isToday)
			{
				// Today's line runs the full inner width, while other days are inset by two pixels
				// at each end; Right and Bottom are exclusive, hence the minus one.
				drawParams.Graphics.DrawLine(pen, new Point(r.Left, r.Bottom - 1), new Point(r.Right - 1, r.Bottom - 1));
			}
			else 
			{
				drawParams.Graphics.DrawLine(pen,  new Point(r.Left + 2, r.Bottom - 1), new Point(r.Right - 3, r.Bottom - 1)	);
			}
			// The pen is disposed right after drawing; if DrawLine throws, it is not disposed.
			pen.Dispose();
		}

		// overridden so we don't draw a background if the day is not activated
		protected override void DrawBackColor(ref UIElementDrawParams drawParams)
		{
			UltraWeekView weekView = (UltraWeekView)this.Control;
			DayUIElement dayUIElement = (DayUIElement) this.Parent;

			// A selected day always paints its resolved back colour.
			if ( weekView.CalendarInfo.SelectedDateRanges.Exists(dayUIElement.Date) )
			{
				base.DrawBackColor (ref drawParams);
				return;
			}

			AppearanceData dayAppearance = new AppearanceData();
			AppearanceData dayHeaderAppearance = new AppearanceData();
			AppearancePropFlags flags = 0;

			flags = BackRenderProps;
			// Both resolves start from the same flags, so the two appearances are compared over
			// the same set of back properties.
			weekView.ResolveDayAppearance( dayUIElement.Date, ref dayAppearance, ref flags );

			flags = BackRenderProps;
			weekView.ResolveDayHeaderAppearance( dayUIElement.Date, ref dayHeaderAppearance, ref flags );

			// Draw the background only if day and day header appearances are different.
			if (dayAppearance.Equals(dayHeaderAppearance)) return;

			// An unselected header that matches its day's background is left unpainted and blends
			// into the day.
			base.DrawBackColor (ref drawParams);
		}

		// Overriden so we only draw a focus rect if this day is active
		protected override bool DrawsFocusRect
		{
			get
			{
				UltraWeekView weekView = (UltraWeekView)this.Control;
				DayUIElement dayElement = (DayUIElement)this.Parent;
				Day day=null;

				// Get the 'fully' initialzed day (based on properties tie in on the pane
				// otherwise a default true value for 'Active' is used
				day = weekView.CalendarInfo.GetDay(dayElement.Date,false);

				// Only allow focus if the day is active
				if ( day != null && day.Activated )
					return true;

				// A day that cannot be found counts as inactive, so no focus rectangle is drawn
				// for it.
				return false;
			}
		}

		public override UIElementBorderStyle BorderStyle
		{
			get
			{
				UltraWeekView weekView = (UltraWeekView)this.Control;
				return weekView.GetResolvedBorderStyleDayHeader();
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
			UIElementsCollection oldElements = this.ChildElements;
			// Clearing the collection lets AddChildUIElements rebuild it, reusing matching old
			// elements instead of creating new ones on every layout pass.
			this.childElementsCollection = null; 
			this.AddChildUIElements( oldElements );
		}

		// Gets a flag indicating whether we should add a CurrentDayNumberSelectionAreaUIElement
		private bool ShouldAddCurrentDayNumberSelectionAreaElement
		{
			get
			{
				UltraWeekView eventManager = this.Control as UltraWeekView;
				DayUIElement dayUIElement = this.GetAncestor( typeof(DayUIElement)) as DayUIElement;

				// The highlight is added only in the Office2003 style, only for today, and only
				// when today is selected.
				if (eventManager.CalendarLook.ViewStyle == ViewStyle.Office2003)
					if (dayUIElement.Date.Date == DateTime.Today)
						return eventManager.IsDaySelected(dayUIElement.Date);

				return false;
			}
		}

		// Called from PositionChildElements to create and position the child elements.
		private void AddChildUIElements( UIElementsCollection oldElements )
		{
			Rectangle remainingRect = this.RectInsideBorders;
			UltraWeekView eventManager = (UltraWeekView)this.Control;
			DayUIElement dayUIElement = this.GetAncestor( typeof(DayUIElement)) as DayUIElement;

			AppearanceData appearance = new AppearanceData();
			AppearancePropFlags flags = 0;
			flags = AllAppearanceProps;
			// InitAppearance picks the selected or normal header appearance, so the image, font
			// and alignment follow the selection state.
			this.InitAppearance( ref appearance, ref flags );

			ImageUIElement imageElement = null;
			if ( appearance.HasPropertyBeenSet( AppearancePropFlags.Image ) )
			{
				Image image = (Image)appearance.Image;
				if ( image != null )
				{
					imageElement = new ImageUIElement( this, image );
				}
				// When an image property is set but resolves to null, a null element is still
				// added and aligned.
				this.ChildElements.Add( imageElement );
				eventManager.AlignImageUIElement( imageElement, eventManager.ConvertHAlignVAlignToContentAlignment(appearance.ImageHAlign,appearance.ImageVAlign) );
			}

			Font font = eventManager.Font;
			Font tempFont = null;
			if (appearance.HasFontData)
			{
				tempFont = appearance.CreateFont( font );
				if (tempFont != null)
				{
					font = tempFont;
				}
			}

			Rectangle textRect = remainingRect;
			if ( imageElement == null )
			{
				textRect = remainingRect;
				// If the font is bold or italic we know that the last character extends further than
				// 5 pixels and we want to seperate the text
				if ( (font.Bold || font.Italic) && appearance.TextHAlign == HAlign.Right )
				{
					// Right-aligned bold or italic text is pulled 5 pixels in from the right edge
					// so the last character is not clipped.
					textRect = new Rectangle(remainingRect.Left, remainingRect.Top, remainingRect.Width - 5, remainingRect.Height);
				}
			}
			else 
			{
				int left   = remainingRect.Left;
				int top	   = remainingRect.Top;
				int width  = remainingRect.Width;
				int height = remainingRect.Height;

				if ( appearance.ImageHAlign == HAlign.Left )
				{
					// A left image pushes the text to the right of it, and a right image only
					// narrows the text; any other image alignment leaves the text over the image.
					left  += imageElement.Rect.Width;
					width -= imageElement.Rect.Width;
				}
				else if ( appearance.ImageHAlign == HAlign.Right )
				{
					width -= imageElement.Rect.Width;
				}

				textRect = new Rectangle( left, top, width, height );
			}

			// If there is going to be a current day number selection area, we need to adjust
			// the rect that we position the timeslot note ui element at, since it may be
			// bigger than a the text element should be in some cases.
			if ( this.ShouldAddCurrentDayNumberSelectionAreaElement )
			{
				// The highlight is sized to the measured text, not the whole header. For example,
				// with a 100-pixel area starting at 0 and text 20 pixels wide, centred text gives
				// X = 50 - 10 = 40.
				int textWidth = eventManager.MeasureString(this.displayString, dayUIElement).Width;
				Rectangle currentDayNumberElementRect = textRect;
				currentDayNumberElementRect.Width = textWidth;
				if (appearance.TextHAlign == HAlign.Center)
					currentDayNumberElementRect.X = (( ( remainingRect.X + remainingRect.Width / 2) - ( textWidth / 2 )));
				else if (appearance.TextHAlign == HAlign.Right)
					currentDayNumberElementRect.X = textRect.Right - textWidth;

				// One pixel is taken off the height so the highlight does not cover the bottom
				// border line.
				currentDayNumberElementRect.Height -= 1;

				CurrentDayNumberSelectionAreaUIElement currentDayNumberSelectionAreaElement =
				    UIElement.ExtractExistingElement(oldElements, typeof(CurrentDayNumberSelectionAreaUIElement), true) as CurrentDayNumberSelectionAreaUIElement;

				if (currentDayNumberSelectionAreaElement == null)
					currentDayNumberSelectionAreaElement = new CurrentDayNumberSelectionAreaUIElement(this, this.displayString);
				else
				{
					currentDayNumberSelectionAreaElement.Initialize(this.displayString);
				}

				currentDayNumberSelectionAreaElement.Rect = currentDayNumberElementRect;
				this.ChildElements.Add( currentDayNumberSelectionAreaElement );
			}
			else 
			{
				TextUIElement textElement = UIElement.ExtractExistingElement(oldElements, typeof(TextUIElement), true) as TextUIElement;

				if (textElement == null)
					textElement = new TextUIElement(this, this.displayString);
				else
				{
					textElement.Text = this.displayString;
				}

				textElement.Rect = textRect;
				this.ChildElements.Add( textElement );
			}

			if (tempFont != null)
			{
				// The derived font is needed only for the bold and italic check, so it is disposed
				// once layout is finished.
				tempFont.Dispose();
			}
		}

		// overriden so will use the DayHeader apparances
		protected override void  InitAppearance(ref AppearanceData appearance, ref AppearancePropFlags requestedProps)
		{
			DayUIElement dayUIElement = this.GetAncestor( typeof(DayUIElement)) as DayUIElement;
			UltraWeekView weekView = (UltraWeekView)this.Control;

			if ( weekView.IsDaySelected( dayUIElement.Date ) )
			{
				if (this.ShouldAddCurrentDayNumberSelectionAreaElement)
				{
					AppearancePropFlags maskProps = UseSelectedCurrentDayNumberAppearancePropFlags;
					// Only the masked properties that were requested come from the plain header
					// appearance; they are then removed from the request so the selected
					// appearance cannot override them.
					AppearancePropFlags oldProps = maskProps & requestedProps;
					weekView.ResolveDayHeaderAppearance(dayUIElement.Date, ref appearance, ref oldProps);
					requestedProps = requestedProps & ~maskProps;
				}

				weekView.ResolveSelectedDayHeaderAppearance( dayUIElement.Date, ref appearance, ref requestedProps );
			}
			else 
			{
				weekView.ResolveDayHeaderAppearance( dayUIElement.Date, ref appearance, ref requestedProps );
			}
		}

		// get the border sides based on the current border style
		public override Border3DSide BorderSides
		{
			get
			{
				// A None border style means no sides at all; every other style draws only the
				// bottom edge.
				return BorderStyle == UIElementBorderStyle.None ? 0 : Border3DSide.Bottom;
			}
		}
	}
}
