/*
 * Builds and lays out the element tree of the calculator control. The tree has a right-aligned
 * display text element on top and a row of three wide buttons below it. Under that row sit grids
 * of custom, memory and numeric buttons, and a memory text box when memory buttons show. Layout
 * scales fixed reference pixel sizes by the ratio of the current inner rectangle to a reference
 * size that depends on which button groups are shown. Each layout pass detaches the previous child
 * collection and reuses elements taken from it, re-initialised for their new button, before
 * creating new ones. The button indexes used are 0–3 memory, 4–23 numeric, 24–31 custom and 32–34
 * the top row.
 */
namespace Infragistics.Win.UltraWinEditors.UltraWinCalc
{
	using System;
	using System.Drawing;
	using Infragistics.Win;

	/// <summary>
	/// Summary description Infragistics.Win.UltraWinCalc.UltraCalculatorUIElement.
	/// </summary>
	public class UltraCalculatorUIElement : Infragistics.Win.ControlUIElementBase 
	{
		#region Vars

		//this is the default height of the text element and buttons
		private readonly int defaultTextHeight = 24;
		/// <summary>
		/// Reference sizes in pixels, as at the size OriginalControlSize reports. They are
		/// multiplied by the current scale factors during layout.
		/// </summary>
		private readonly int defaultCalcButtonHeight = 28;
		private readonly int defaultCalcButtonWidth = 36;
		private readonly int defaultEditButtonHeight = 29;
		private readonly int defaultEditButtonWidth = 63;
		private readonly int defaultEditButtonTopSpace = 12;
		private readonly int defaultButtonSpacing = 4;

		/// <summary>
		/// Created lazily and kept across layout passes, so the same display element is re-added
		/// each time.
		/// </summary>
		private CalculatorTextUIElement textElement = null;

		#endregion Vars

		#region Constructor

		/// <summary>
		/// Constructor to initialize the UltraCalculatorUIElement.
		/// </summary>
		/// <param name="ultraCalculator">The control the UltraCalculatorUIElement is attached to</param> 
		public UltraCalculatorUIElement( UltraCalculator ultraCalculator ) 
			: base( ultraCalculator, ultraCalculator )
		{
		}

		#endregion Constructor  

		#region Base Overrides

		#region InitAppearance

		/// <summary>
		/// overridden to resolve the appearance
		/// </summary>
		/// <param name="appearance"></param>
		/// <param name="requestedProps"></param>
		protected override void InitAppearance(ref Infragistics.Win.AppearanceData appearance, ref Infragistics.Win.AppearancePropFlags requestedProps )
		{
			// The control resolves the appearance before the base call, so the control's settings
			// are applied first.
			this.UltraCalculator.ResolveAppearance( ref appearance, ref requestedProps );
			base.InitAppearance( ref appearance, ref requestedProps );
		}

		#endregion InitAppearance

		#region PositionChildElements

		/// <summary>
		/// Positions the child elements of the control
		/// </summary>
		protected override void PositionChildElements() 
		{
			// Basic is the only style the enum defines. With any other value, no child elements
			// would be positioned.
			if ( this.UltraCalculator.CalculatorStyle == CalculatorStyle.Basic )
				this.PositionBasicLayout();
		}

		#endregion PositionChildElements

		#region BorderStyle

		/// <summary>
		/// Uses the border style from the UltraCalculator.
		/// </summary>
		public override UIElementBorderStyle BorderStyle
		{ 
			get
			{
				return this.UltraCalculator.BorderStyle;
			}
		}

		#endregion BorderStyle

		#endregion Base Overrides

		#region Private/Internal Properties

		#region UltraCalculator

		private UltraCalculator UltraCalculator
		{
			get
			{
				// Null if the attached control is not an UltraCalculator. The constructor always
				// passes one.
				return this.Control as UltraCalculator;
			}
		}

		#endregion UltraCalculator

		#region TextElement

		internal CalculatorTextUIElement TextElement
		{
			get
			{
				// The default text is "0" followed by the decimal symbol current at creation, e.g.
				// "0." when the symbol is a period.
				if ( this.textElement == null )
				{
					//we need a default string to display
					this.textElement = new CalculatorTextUIElement( this, "0" + this.UltraCalculator.DecimalSymbol );
					this.textElement.TextHAlign = Infragistics.Win.HAlign.Right;
				}

				return this.textElement;
			}
		}

		#endregion TextElement

		#region OriginalControlSize

		/// <summary>
		/// Returns the original size of the calculator
		/// </summary>
		private Size OriginalControlSize 
		{
			get
			{
				// One calculator button width plus spacing (36 + 4 = 40) is the unit by which the
				// reference width grows or shrinks.
				int width = this.defaultCalcButtonWidth + this.defaultButtonSpacing;
				// The first value ends up as the Width of the returned Size and the second as its
				// Height. With memory buttons shown and custom buttons hidden, the size is
				// 248×195.
				int height = 248; 
				int h = 195;
				// With memory buttons hidden: 248 − (40 + 4) = 204. With custom buttons also
				// shown: 204 + (2·40 + 4) = 288.
				if ( !this.UltraCalculator.ShowMemoryButtons )
					height -= width + this.defaultButtonSpacing;
				if ( this.UltraCalculator.ShowCustomButtons )
					height += 2 * width + this.defaultButtonSpacing;
				
				return new Size( height, h );
			}
		}

		#endregion //OriginalControlSize

		#endregion Private/Internal Properties

		#region Private/Internal Methods

		#region PositionBasicLayout

		/// <summary>
		/// Positions the layout of of the UltraWinCalc.Calculator
		/// </summary>
		private void PositionBasicLayout() 
		{
			// Need to reserve the current elements so we don't
			// dispose of them too early.  The CalcButton None positioning uses the
			// oldElements as a boundries of control-type so any control-type found
			// but not used is disposed of.
			UIElementsCollection old = null;
			// Detaching the old collection makes ChildElements start empty. The old elements
			// remain available to the Get… helpers for reuse.
			if ( this.childElementsCollection != null )
			{
				old = this.childElementsCollection;
				this.childElementsCollection = null;
			}

			// Scale factor: inner width ÷ reference width. For example, an inner width of 496
			// against a reference of 248 gives 2.0, so a 36-pixel button becomes 72.
			float widthInc = 1.0f / (float)this.OriginalControlSize.Width * this.RectInsideBorders.Width;
			float heightInc = 1.0f / (float)this.OriginalControlSize.Height * this.RectInsideBorders.Height;

			// The width is based on the inner rectangle's Right edge, not its Width. The height is
			// the scaled 24-pixel default.
			SizeF textSize = new SizeF( this.RectInsideBorders.Right - 2, this.defaultTextHeight * heightInc );
			SizeF editSize = new SizeF( this.defaultEditButtonWidth * widthInc, this.defaultEditButtonHeight * heightInc );
			SizeF calcSize = new SizeF( this.defaultCalcButtonWidth * widthInc, this.defaultCalcButtonHeight * heightInc );
			// Spacings are truncated to whole pixels after scaling.
			int hSpacing = (int)(this.defaultButtonSpacing * widthInc);
			int vSpacing = (int)(this.defaultButtonSpacing * heightInc);
			int vEditSpacing = (int)(this.defaultEditButtonTopSpace * heightInc);
			int memTxtVSpace = (int)(this.defaultButtonSpacing * 2 * heightInc);
			
			//Add the text element
			this.TextElement.Rect = new Rectangle( this.RectInsideBorders.Location, textSize.ToSize() );
			this.ChildElements.Add( this.TextElement );

			// The row of three wide buttons is right-aligned with the display text element,
			// sitting vEditSpacing below it. boundryRect is the rightmost slot.
			Rectangle boundryRect = new Rectangle ( 
				new Point( this.TextElement.Rect.Location.X + this.TextElement.Rect.Size.Width - editSize.ToSize().Width, 
				this.TextElement.Rect.Location.Y + this.TextElement.Rect.Size.Height + vEditSpacing ), 
				editSize.ToSize() );
			Rectangle rectCalculateButton;
			CalculatorButtonUIElement buttonElement;

			//calculate button
			rectCalculateButton = new Rectangle ( boundryRect.Location, editSize.ToSize() );
			// Indexes 34, 33 and 32 are placed right to left. Each Offset moves one wide-button
			// width plus spacing to the left.
			buttonElement = this.GetCalculatorButtonUIElement( old, this.UltraCalculator.Buttons[34] );
			buttonElement.Rect = rectCalculateButton;
			this.ChildElements.Add( buttonElement );

			//equals button
			rectCalculateButton.Offset( -( rectCalculateButton.Width + hSpacing ), 0 );
			buttonElement = this.GetCalculatorButtonUIElement( old, this.UltraCalculator.Buttons[33] );
			buttonElement.Rect = rectCalculateButton;
			this.ChildElements.Add( buttonElement );

			//clear button
			rectCalculateButton.Offset( -( rectCalculateButton.Width + hSpacing ), 0 );
			buttonElement = this.GetCalculatorButtonUIElement( old, this.UltraCalculator.Buttons[32] );
			buttonElement.Rect = rectCalculateButton;
			this.ChildElements.Add( buttonElement );

			// Each group starts just below the wide-button row and is four rows tall (four button
			// heights plus three spacings). Memory is one column wide, custom two and numeric
			// five.
			Rectangle rectMemoryButtons = new Rectangle (
				this.TextElement.Rect.Location.X, 
				boundryRect.Bottom + memTxtVSpace, 
				calcSize.ToSize().Width, 4 * calcSize.ToSize().Height + vSpacing * 3 );

			Rectangle rectCustomButtonsMem = new Rectangle ( 
				this.TextElement.Rect.Location.X, 
				boundryRect.Bottom + memTxtVSpace, 
				2 * calcSize.ToSize().Width + hSpacing, 4 * calcSize.ToSize().Height + vSpacing * 3 );

			Rectangle rectNumericButtons = new Rectangle( 
				this.TextElement.Rect.Location.X, 
				boundryRect.Bottom + memTxtVSpace, 
				5 * calcSize.ToSize().Width + hSpacing * 4, 4 * calcSize.ToSize().Height + vSpacing * 3 );

			int totalBoundWidth = rectNumericButtons.Width;
			int remainingSpace = 0;
			int controlSpacer = 3 * hSpacing;

			TextUIElement txtElement;

			Rectangle rectText;
			// With both extra groups shown, the space left after their natural widths, the numeric
			// width and two spacers is split in thirds. Custom and memory each take a third, and
			// the numeric group gets the rest through the final stretch. For example, with a text
			// width of 400 and 332 used, each gets 68 / 3 = 22. The leftover can be negative,
			// which shrinks the groups.
			if ( this.UltraCalculator.ShowCustomButtons && this.UltraCalculator.ShowMemoryButtons )
			{
				totalBoundWidth += rectCustomButtonsMem.Width + rectMemoryButtons.Width + 2 * controlSpacer;
				remainingSpace = this.TextElement.Rect.Width - totalBoundWidth ;
				remainingSpace /= 3;
				rectCustomButtonsMem.Width += remainingSpace;
				rectMemoryButtons.Width += remainingSpace;

				//Position Calc Buttons
				rectMemoryButtons.X = rectCustomButtonsMem.Right + controlSpacer;
				rectNumericButtons.X = rectMemoryButtons.Right + controlSpacer;

				// Custom buttons 24–31 form two columns of four, and memory buttons 0–3 form one
				// column.
				this.PositionCalcButtonSet( 24, 32, 4, rectCustomButtonsMem, old );
				this.PositionCalcButtonSet( 0, 4, 4, rectMemoryButtons, old );

				//Memory text in memory button set
				txtElement = this.GetTextUIElement( old, this.UltraCalculator.GetMemoryText() );
				// The memory text box lies above the memory group, at the same height as the
				// wide-button row. Inflate(-4, -2) shrinks it by 4 pixels on each side and 2 at
				// top and bottom.
				rectText = new Rectangle( rectMemoryButtons.X, 
					rectMemoryButtons.Y - ((int)editSize.Height + memTxtVSpace), 
					rectMemoryButtons.Width, 
					(int)editSize.Height );
				rectText.Inflate( -4, -2 );
				txtElement.Rect = rectText;
				this.ChildElements.Add( txtElement );
			}
			else if ( this.UltraCalculator.ShowCustomButtons ) 
			{
				totalBoundWidth += rectCustomButtonsMem.Width + controlSpacer;
				// With only one extra group, the leftover is halved. One half widens that group,
				// and the numeric group gets the other half through the final stretch.
				remainingSpace = this.TextElement.Rect.Width - totalBoundWidth ;
				remainingSpace /= 2;
				rectCustomButtonsMem.Width += remainingSpace;
				rectNumericButtons.X = rectCustomButtonsMem.Right + controlSpacer;

				this.PositionCalcButtonSet( 24, 32, 4, rectCustomButtonsMem, old );
			}
			else if ( this.UltraCalculator.ShowMemoryButtons )
			{
				totalBoundWidth += rectMemoryButtons.Width + controlSpacer;
				remainingSpace = this.TextElement.Rect.Width - totalBoundWidth ;
				remainingSpace /= 2;
				rectMemoryButtons.Width += remainingSpace;
				rectNumericButtons.X = rectMemoryButtons.Right + controlSpacer;

				//Position Calc Buttons
				this.PositionCalcButtonSet( 0, 4, 4, rectMemoryButtons, old );

				//Memory text in memory button set
				txtElement = this.GetTextUIElement( old, this.UltraCalculator.GetMemoryText() );
				rectText = new Rectangle( rectMemoryButtons.X, 
					rectMemoryButtons.Y - ((int)editSize.Height + memTxtVSpace), 
					rectMemoryButtons.Width, 
					(int)editSize.Height );
				rectText.Inflate( -4, -2 );
				txtElement.Rect = rectText;
				this.ChildElements.Add( txtElement );
			}
			else
			{
				// With neither extra group shown, the numeric grid spans the display text
				// element's full width.
				rectNumericButtons.X = this.TextElement.Rect.Location.X;
				rectNumericButtons.Width = this.TextElement.Rect.Size.Width;
			}

			// Stretches the numeric group so its right edge meets the display text element's right
			// edge, absorbing rounding and leftover space.
			rectNumericButtons.Width = rectNumericButtons.Width + ( this.TextElement.Rect.Location.X + this.TextElement.Rect.Size.Width - rectNumericButtons.Right );
			// Numeric buttons 4–23 are 20 buttons in 4 rows, giving 5 columns.
			this.PositionCalcButtonSet( 4, 24, 4, rectNumericButtons, old );
		}

		#endregion PositionBasicLayout

		#region PositionCalcButtonSet
		/// <summary>
		/// Positions a set of calculator buttons on the calculator control
		/// starting at index 'startIndex' in the button collection and ending
		/// at index 'endIndex'. Positioned inside the rectangle rectBounds.
		/// </summary>
		/// <param name="startIndex"></param>
		/// <param name="endIndex"></param>
		/// <param name="rowCount"></param>
		/// <param name="rectBound"></param>
		/// <param name="oldElements"></param>
		private void PositionCalcButtonSet( int startIndex, int endIndex, int rowCount, Rectangle rectBound, UIElementsCollection oldElements ) 
		{
			// The scale factors are recomputed the same way as in PositionBasicLayout.
			float widthInc = 1.0f / (float)this.OriginalControlSize.Width * this.RectInsideBorders.Width;
			float heightInc = 1.0f / (float)this.OriginalControlSize.Height * this.RectInsideBorders.Height;

			SizeF calcSize = new SizeF( this.defaultCalcButtonWidth * widthInc, this.defaultCalcButtonHeight * heightInc );
			int hSpacing = (int)(this.defaultButtonSpacing * widthInc);
			int vSpacing = (int)(this.defaultButtonSpacing * heightInc);

			//Determine how many columns of buttons we have
			int columnCount = (endIndex - startIndex) / rowCount;
			// Rounds the column count up. For example, 20 / 4 = 5, 4 / 4 = 1 and 8 / 4 = 2.
			if ( ((endIndex - startIndex) % rowCount) != 0 )
				columnCount ++;

			Rectangle rectButtonBound = new Rectangle( rectBound.Location, calcSize.ToSize() );

			//Determine how wide the buttons should be
			int totalWidthOfBound = rectBound.Width;
			int totalWidthOfButtons = rectButtonBound.Width * columnCount + hSpacing * (columnCount - 1);
			// Extra width added to each column except the last: the bound width minus the natural
			// width of all columns and spacings, divided by the column count. It can be negative.
			int buttonWidth = (totalWidthOfBound - totalWidthOfButtons) / columnCount;
				
			int calcBtnIndexCounter = startIndex;
			//this loop positions the buttons for the calculator
			for ( int i = 0; i < columnCount; i++ ) 
			{
				rectButtonBound.Y = rectBound.Location.Y;
				// Buttons are filled column by column, so indexes run down each column first. In
				// the numeric set, 4–7 form the first column.
				for ( int j = 0; j < rowCount; j++ ) 
				{
					//Get button from oldLocation
					CalculatorButtonUIElement buttonElement = this.GetCalculatorButtonUIElement( oldElements, this.UltraCalculator.Buttons[ calcBtnIndexCounter ] );
					buttonElement.Rect = rectButtonBound;
					//if it is the last column then apply any extra remaining space to get it at the right edge
					if ( i == columnCount - 1 )
					{
						Rectangle rect = buttonElement.Rect;
						// The last column stretches to the bound's right edge, taking any leftover
						// from the integer division.
						rect.Width += rectBound.Right - rect.Right;
						buttonElement.Rect = rect;
					}
					else
					{
						Rectangle rect = buttonElement.Rect;
						rect.Width += buttonWidth;
						buttonElement.Rect = rect;
					}

					//if last row set the size to the bottom of the client rect
					if ( j == rowCount - 1 )
					{
						Rectangle rect = buttonElement.Rect;
						// The last row stretches to one pixel above the inner bottom edge.
						rect.Height += this.RectInsideBorders.Bottom - rectButtonBound.Bottom - 1;
						buttonElement.Rect = rect;
					}
					
					this.ChildElements.Add( buttonElement );
					rectButtonBound.Y += rectButtonBound.Height + vSpacing;
					calcBtnIndexCounter ++;
				}
				rectButtonBound.X = rectButtonBound.Right + hSpacing;
			}
		}

		#endregion PositionCalcButtonSet

		#region GetUIElements

		private CalculatorButtonUIElement GetCalculatorButtonUIElement( UIElementsCollection oldElements, CalculatorButton buttonContext )
		{
			// Reuses an element of this type from the previous pass when one is found and
			// re-initialises it for the new button. Otherwise a new element is created.
			CalculatorButtonUIElement element = (CalculatorButtonUIElement)Infragistics.Win.UIElement.ExtractExistingElement( oldElements, typeof( CalculatorButtonUIElement ), true );
			if ( element == null )
				element = new CalculatorButtonUIElement( this, buttonContext );
			else
				element.Initialize( buttonContext );
			return element;
		}

		private TextUIElement GetTextUIElement( UIElementsCollection oldElements, string text )
		{
			TextUIElement element = (TextUIElement)Infragistics.Win.UIElement.ExtractExistingElement( oldElements, typeof( TextUIElement ), true );
			if ( element == null )
				element = new TextUIElement( this, text );
			else
				element.Text = text;
			// The inset border and centred alignment are applied on every call, both to reused and
			// to new elements.
			element.BorderStyle = UIElementBorderStyle.Inset;
			element.TextHAlign = Infragistics.Win.HAlign.Center;
			element.TextVAlign = Infragistics.Win.VAlign.Middle;
			return element;
		}

		#endregion GetUIElements

		#endregion Private/Internal Methods
	}
}
