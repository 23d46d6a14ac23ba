/*
 * Draws one holiday inside a single month view as a clipped, solid-bordered element whose context
 * is the holiday itself. Each layout pass clears the children and rebuilds them from the holiday
 * appearance the control resolves. That means an optional image, which the control aligns, then a
 * text element showing the first line of the holiday name. The text fills the area inside the
 * borders, narrowed by the image width when the image is aligned left or right.
 */
using System.Drawing;
using Infragistics.Shared;

namespace Infragistics.Win.UltraWinSchedule.MonthViewSingle
{
	public class SingleDayHolidayUIElement : UIElement
	{
		/// <summary>
		/// Passed as the requested-property mask in AddChildUIElements so the holiday appearance is
		/// resolved in full before the children are built.
		/// </summary>
		private const AppearancePropFlags AllRenderProps = (AppearancePropFlags)0x3FFFFFFFFL;

        public SingleDayHolidayUIElement( UIElement parent, Holiday holiday) : base( parent)
		{
			// The holiday is stored as the primary context, and Holiday and SelectableItem read it
			// back, so selecting this element selects that holiday.
			this.PrimaryContext = holiday;
		}

        public Holiday Holiday { get { return ( Holiday ) PrimaryContext; } } 

        public override ISelectableItem SelectableItem
		{
			get 
			{
				return Holiday;
			}
		}

        public override UIElementBorderStyle BorderStyle
		{
			get
			{
				return UIElementBorderStyle.Solid;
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
			// Children are discarded and rebuilt from scratch on every layout pass rather than
			// reused.
			if (childElementsCollection != null)
			{
				childElementsCollection.Clear();
			}
			
			AddChildUIElements();
		}

        protected override void InitAppearance(ref AppearanceData appearance, ref AppearancePropFlags requestedProps)
		{
			UltraMonthViewSingleBase ctrl = ((UltraMonthViewSingleBase)Control);

			// Appearance is resolved per holiday, so the control can style each holiday
			// separately.
			ctrl.ResolveHolidayAppearance( Holiday, ref appearance, ref requestedProps);
		}


		void AddChildUIElements()
		{
			UltraMonthViewSingleBase ctrl = ((UltraMonthViewSingleBase)Control);

			// resolve the full appearance
			AppearanceData appearanceFull = new AppearanceData();
			AppearancePropFlags requestedProps = 0;

			requestedProps = AllRenderProps;

			ctrl.ResolveHolidayAppearance( Holiday, ref appearanceFull, ref requestedProps);	

			// add image element
			ImageUIElement iue = null;
			if ( appearanceFull.HasPropertyBeenSet( AppearancePropFlags.Image ) )
			{

				Image img = (Image)appearanceFull.Image;
				if (img != null)
				{
					iue = new ImageUIElement(this, img);
				}

				// Add the ImageUIElement to the child elements collection
				this.ChildElements.Add(iue);

				//position the Image
				ctrl.AlignImageUIElement (iue, ctrl.ConvertHAlignVAlignToContentAlignment (appearanceFull.ImageHAlign, appearanceFull.ImageVAlign));
			}

			// build the font
			Font font = ctrl.Font;
			Font f = null;
			if ( appearanceFull.HasFontData )
			{
				f = appearanceFull.CreateFont( font );
				if ( f != null)
				{
					font = f;
				}
			}

            // Only the first line of the name is displayed, so a multi-line name stays on one row.
            TextUIElement ui = new TextUIElement(this, UltraScheduleControlBase.GetFirstLineOfString(this.Holiday.Name));

            if (ctrl.MeasureString(Holiday.Name, Holiday).Width >= Rect.Width - ctrl.HolidayPadding * 2)
            {
                appearanceFull.TextHAlign = HAlign.Left ;
            }

            if (iue == null)
            {
                ui.Rect = this.RectInsideBorders;
            }
            else
            {
                // Example: with an inside area at Left 10 and Width 100 and a 16-pixel image, a
                // left-aligned image gives the text Left 26 and Width 84. A right-aligned one
                // gives Left 10 and Width 84. Any other image alignment leaves the text over the
                // full area.
                int prevRectL = this.RectInsideBorders.Left;
                int prevRectT = this.RectInsideBorders.Top;
                int prevRectW = this.RectInsideBorders.Width;
                int prevRectH = this.RectInsideBorders.Height;
                if (appearanceFull.ImageHAlign == HAlign.Left)
                {
                    prevRectL += iue.Rect.Width;
                    prevRectW -= iue.Rect.Width;
                }
                else if (appearanceFull.ImageHAlign == HAlign.Right)
                {
                    prevRectW -= iue.Rect.Width;
                }

                ui.Rect = new Rectangle(prevRectL, prevRectT, prevRectW, prevRectH);
            }

            this.ChildElements.Add(ui);

			// Only a font created from the appearance is disposed here, after every child is
			// built; the control's own font is left alone.
			if ( f != null)
				f.Dispose();
		}
	}
}
