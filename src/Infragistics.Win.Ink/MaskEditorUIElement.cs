using System.Drawing;
using System.Windows.Forms;
using Microsoft.Win32;
using Microsoft.Ink;

using Infragistics.Win;
using Infragistics.Shared;
using Infragistics.Win.UltraWinScrollBar;


namespace Infragistics.Win.Ink
{
	/// <summary>
	/// Represents the mask editor UIElement
	/// </summary>
	public class MaskEditorUIElement : TextEditorUIElement
	{
		// ============
		// constructors
		// ============
		//

		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="parent">The parent element.</param>
		public MaskEditorUIElement( UIElement parent )
			: base( parent )
		{
		}


		// ===============
		// protected overrides
		// ===============
		//
		
		/// <summary>
		/// Positions the non-border child elements of this element.
		/// </summary>
		protected override void PositionChildElements()
		{
			// The character area keeps the full client height for now and the scroll bar overlaps
			// its bottom strip, so the height is narrowed to one cell below.
			Rectangle allChildrenRect = this.RectInsideBorders;
			Rectangle childRect = new Rectangle( 0,0,0,0 );



			// check to see if the scrollBar element needs to be positioned
			// 
			ScrollBarUIElement scrollBarElement = UIElement.ExtractExistingElement( this.ChildElements, typeof( ScrollBarUIElement ), false ) as ScrollBarUIElement;
			// The scroll bar is created once but repositioned on every pass, so it follows the
			// element's current bottom edge.
			if ( scrollBarElement == null )
			{
				scrollBarElement = new ScrollBarUIElement( this, this.MaskEditor.ScrollBar );

				this.ChildElements.Add( scrollBarElement );
			}

			childRect = allChildrenRect;
			// Pins the scroll bar to the bottom edge at the system height for a horizontal
			// scroll bar.
			childRect.Y = childRect.Bottom - SystemInformation.HorizontalScrollBarHeight;
			childRect.Height = SystemInformation.HorizontalScrollBarHeight;

			scrollBarElement.Rect = childRect;


			// check to see if the characterAreaElement element needs to be positioned
			// 
			MaskCharacterAreaUIElement characterAreaElement = UIElement.ExtractExistingElement( this.ChildElements, typeof( MaskCharacterAreaUIElement ), false ) as MaskCharacterAreaUIElement;
			if ( characterAreaElement == null )
			{
				characterAreaElement = new MaskCharacterAreaUIElement( this );

				this.ChildElements.Add( characterAreaElement );
			}

			// Like the scroll bar, the character area is repositioned on every pass because
			// scrolling and text length change it.
			childRect = allChildrenRect;
			// Shifts left by whole cells, so with ScrollPosition 3 and cells 12 pixels wide the
			// area starts 36 pixels left of the client edge.
			childRect.X = childRect.X - (this.MaskEditor.ScrollPosition * this.MaskEditor.CharacterCellSize.Width );
			// DisplayedTextLength may include an extra cell for the caret, so the width can exceed
			// the text by one cell.
			childRect.Width = this.MaskEditor.DisplayedTextLength * this.MaskEditor.CharacterCellSize.Width;
			childRect.Height = this.MaskEditor.CharacterCellSize.Height;
			
			characterAreaElement.Rect = childRect;
		}



		// ===============
		// internal stuff
		// ===============
		//
		internal MaskEditor MaskEditor { get { return this.UltraPenInputPanel.MaskEditor; } }

	}
}
