/*
 * Lays out the pen panel's text editing area. A horizontal scroll bar goes along the bottom edge.
 * A character area is shifted left by the scroll position so that the editor's visible cells line
 * up with the window. When nothing is selected and the caret sits in a visible text segment, a
 * correction button is sized to that segment's visible cells. Existing children are extracted and
 * reused on each layout pass, and the button is one cached instance that is removed when it is not
 * needed.
 */
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Shared;
using Infragistics.Win;
using Infragistics.Win.UltraWinScrollBar;
using Infragistics.Win.UltraWinMaskedEdit;

namespace Infragistics.Win.Ink
{
	using Infragistics.Win.UltraWinScrollBar;

	/// <summary>
	/// Text Editor UIElement.
	/// </summary>
	public class TextEditorUIElement : UIElement
	{
		#region Constructor

		/// <summary>
		/// Constructor that takes a parent element
		/// </summary>
		/// <param name="parent"></param>
		public TextEditorUIElement(UIElement parent) : base(parent)
		{
		}
	 
		#endregion Constructor

		internal TextEditor TextEditor
		{
			// Read from the owning panel on every access, so layout always reflects the editor's
			// current state.
			get {return this.UltraPenInputPanel.TextEditor;}
		}
  
		internal UltraPenInputPanelBase UltraPenInputPanel
		{
			get 
			{ 
				return this.Control as UltraPenInputPanelBase;
			}
		}

		#region Base Overrides

		/// <summary>
		/// Overriden. Gets a value indicating whether to clip child elements. true if child elements need to be clipped to this element. 
		/// </summary>
		protected override bool ClipChildren
		{
			get {return true;}
		}

		#region previous base backcolor for printing
		/// <summary>
		/// Overriden. Does not draw backcolor.
		/// </summary>
		/// <param name="drawParams"></param>
		protected override void DrawBackColor(ref UIElementDrawParams drawParams)
		{
		}

		/// <summary>
		/// Overriden. Does not draw ImageBackground
		/// </summary>
		/// <param name="drawParams"></param>
		protected override void DrawImageBackground(ref UIElementDrawParams drawParams)
		{
		}
		#endregion previous base backcolor for printing

		/// <summary>
		/// Overridden. 
		/// </summary>
		public override bool IsAccessibleElement
		{
			get { return true; }
		}

        public override System.Windows.Forms.AccessibleObject AccessibilityInstance
        {
            get
            {
                // Created once through the panel and reused afterward.
                if (null == this.accessibleObject)
                    this.accessibleObject = this.UltraPenInputPanel.CreateAccessibilityInstance(this);

                return this.accessibleObject;
            }
        }
        private System.Windows.Forms.AccessibleObject accessibleObject;


        #endregion Base Overrides

		#region Base Overrides (PositionChildElements)

		/// <summary>
		/// PositionChildElements overriden. Create and position TexteEditCharacterAreaUIElement as child.
		/// </summary>
		protected override void PositionChildElements()
		{
			Rectangle rectWithinBorders = this.RectInsideBorders;
			Rectangle newRect = new Rectangle(0,0,0,0);

			ScrollBarUIElement scrollBar = UIElement.ExtractExistingElement(
				this.ChildElements, typeof(ScrollBarUIElement),
				false) as ScrollBarUIElement;
			if ( scrollBar == null )
			{
				scrollBar = new ScrollBarUIElement(
					this, this.TextEditor.ScrollBar);

				this.ChildElements.Add(scrollBar);
			}

			newRect = rectWithinBorders;
			// The scroll bar takes the system scroll-bar height at the bottom of the inner
			// rectangle.
			newRect.Y = newRect.Bottom - SystemInformation.HorizontalScrollBarHeight;
			newRect.Height = SystemInformation.HorizontalScrollBarHeight;

			scrollBar.Rect = newRect;

			TextCharacterAreaUIElement charArea = (TextCharacterAreaUIElement)UIElement.ExtractExistingElement(
				this.ChildElements, typeof(TextCharacterAreaUIElement),
				false);
			if (charArea == null)
			{
				charArea = new TextCharacterAreaUIElement(this);
				this.ChildElements.Add(charArea);
			}

			newRect = rectWithinBorders;
			// The area spans the full text width and starts left by the scrolled cells, so
			// clipping hides cells outside the window. For example, a scroll position of 3 with
			// 22-pixel cells shifts it 66 pixels left.
			newRect.X = newRect.X - (this.TextEditor.ScrollPosition * this.TextEditor.CharacterCellSize.Width);
			newRect.Width = this.TextEditor.DisplayedTextLength * this.TextEditor.CharacterCellSize.Width;

			newRect.Y += 8;
			newRect.Height = this.TextEditor.CharacterCellSize.Height;

			charArea.Rect = newRect;


			Segment segment = this.TextEditor.GetSegmentContainingCharacterPosition(this.TextEditor.SelStart);

			// The button appears only for a bare caret inside a visible text segment. Otherwise
			// the cached button is removed below.
			if (this.TextEditor.SelLength == 0 &&
				segment != null && segment.IsVisible == true && segment.SegmentType == SegmentType.Text)
			{				
				CorrectionButtonUIElement element = (CorrectionButtonUIElement)UIElement.ExtractExistingElement(
					this.ChildElements, typeof(CorrectionButtonUIElement),
					false);
				if (element == null)
				{
					if (cachedCorrectionButtonElement == null)
					{
						cachedCorrectionButtonElement = new CorrectionButtonUIElement(this, this.UltraPenInputPanel.GetCorrectionImage(), UIElementButtonType.PushButton, null);
					}
					this.ChildElements.Add(cachedCorrectionButtonElement);
				}

				newRect = rectWithinBorders;
				newRect.Y = UltraPenInputPanelBase.CORRECTION_BUTTON_VERTPOS;
				newRect.Height = UltraPenInputPanelBase.CORRECTION_BUTTON_HEIGHT;

				
				int offset = 0;
				
				// Trims the left edge when the segment starts after the window. For example, a
				// segment at 5, scroll 3 and 22-pixel cells move the edge 44 pixels right.
				if (segment.StartPos > this.TextEditor.ScrollPosition)
				{
					offset = (segment.StartPos - this.TextEditor.ScrollPosition) * this.TextEditor.CharacterCellSize.Width;
					newRect.X += offset;
					newRect.Width -= offset;
				}
				
				// Trims the right edge when the segment ends before the window does. For example,
				// scroll 3 with 8 cells and a segment ending at 7 removes 4 cells.
				if ((segment.StartPos + segment.Length) < (this.TextEditor.ScrollPosition + this.TextEditor.MaxVisibleCharacterCells))
				{
					newRect.Width -= ((this.TextEditor.ScrollPosition + this.TextEditor.MaxVisibleCharacterCells - (segment.StartPos + segment.Length)) * this.TextEditor.CharacterCellSize.Width);
				}

				

				cachedCorrectionButtonElement.Rect = newRect;
				cachedCorrectionButtonElement.Initialize(this.TextEditor.GetSegmentContainingCharacterPosition(this.TextEditor.SelStart));
			}
			else
			{
				if (cachedCorrectionButtonElement != null)
				{
					this.ChildElements.Remove(cachedCorrectionButtonElement);
				}
			}
		}

		/// <summary>
		/// One button instance is reused across layout passes rather than rebuilt.
		/// </summary>
		private CorrectionButtonUIElement	cachedCorrectionButtonElement = null;

		#endregion Base Overrides (PositionChildElements)
	}
}
