/*
 * Creates the mask editor toolbar's two image-only command buttons, Undo stacked above Redo, on
 * the first layout pass. Later passes return early because child elements already exist, so the
 * buttons keep their initial fixed positions.
 */
using System.Drawing;
using System.Windows.Forms;
using Microsoft.Win32;
using Microsoft.Ink;

using Infragistics.Win;


namespace Infragistics.Win.Ink
{
	/// <summary>
	/// The UIElement representing the area where the top toolbar appears.
	/// </summary>
	public class MaskToolbarAreaUIElement : ToolbarAreaUIElement
	{
		// ============
		// constructors
		// ============
		// Constructor
		//
		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="parent"></param>
		public MaskToolbarAreaUIElement( UIElement parent )
			: base( parent )
		{}



		// ===============
		// protected stuff
		// ===============
		//
		protected override void PositionChildElements()
		{
			// only create the child elements if necessary
			if ( this.ChildElements.Count > 0 )
				return;


			CommandButtonUIElement commandButtonElement = null;
			int leftX = UltraPenInputPanelBase.MASKTOOLBARAREA_LOCATION.X;
			int topY = UltraPenInputPanelBase.MASKTOOLBARAREA_LOCATION.Y;
			int buttonWidth = UltraPenInputPanelBase.TOOLBAR_BUTTON_SIZE.Width;
			int buttonHeight = UltraPenInputPanelBase.TOOLBAR_BUTTON_SIZE.Height;

			commandButtonElement = new CommandButtonUIElement( this, 
				this.UltraPenInputPanel.GetUndoImage(), UIElementButtonType.ButtonElement, 	
				new CommandButtonDescriptor( CommandButtonAction.Undo, string.Empty, string.Empty, CommandButtonDisplayStyle.DisplayImageOnly ) );
			// Undo sits exactly at the mask toolbar origin and uses the shared toolbar button
			// size.
			commandButtonElement.Rect = new Rectangle( UltraPenInputPanelBase.MASKTOOLBARAREA_LOCATION, UltraPenInputPanelBase.TOOLBAR_BUTTON_SIZE );
			this.ChildElements.Add( commandButtonElement );

			commandButtonElement = new CommandButtonUIElement( this, 
				this.UltraPenInputPanel.GetRedoImage(), UIElementButtonType.ButtonElement, 
				new CommandButtonDescriptor( CommandButtonAction.Redo, string.Empty, string.Empty, CommandButtonDisplayStyle.DisplayImageOnly ) );
			// Redo keeps Undo's left edge and starts one button height plus one pixel lower. For
			// example, with an origin Y of 10 and 24-pixel-high buttons, Redo starts at Y 35,
			// which leaves a one-pixel gap between the buttons.
			commandButtonElement.Rect = new Rectangle( new Point( leftX, topY + buttonHeight + 1 ), UltraPenInputPanelBase.TOOLBAR_BUTTON_SIZE );
			this.ChildElements.Add( commandButtonElement );
		}
	}
}
