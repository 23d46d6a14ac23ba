using System.Drawing;
using System.Windows.Forms;
using Microsoft.Win32;
using Microsoft.Ink;

using Infragistics.Win;
using Infragistics.Shared;


namespace Infragistics.Win.Ink
{
	/// <summary>
	/// The UIElement representing the area where the top toolbar appears.
	/// </summary>
	public class ToolbarAreaUIElement : UIElement
	{
		// =======
		// members
		// =======
		//
		private AccessibleObject	accessibleObject = null;



		// ============
		// constructors
		// ============
		// Constructor
		//
		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="parent"></param>
		internal ToolbarAreaUIElement( UIElement parent )
			: base( parent )
		{}



		// ===============
		// drawing methods
		// ===============
		//
		/// <summary>
		/// Overriden. Doesn't do anything.
		/// </summary>
		/// <param name="drawParams"></param>
		protected override void DrawBackColor( ref UIElementDrawParams drawParams )
		{}

		/// <summary>
		/// Overriden. Doesn't do anything.
		/// </summary>
		/// <param name="drawParams"></param>
		protected override void DrawImageBackground( ref UIElementDrawParams drawParams )
		{}



		// ==============================
		// IsAccessibleElement Methods
		//===============================
		//
		/// <summary>
		/// Determines whether or not this element supports accessibility.
		/// </summary>
		public override bool IsAccessibleElement
		{
			get
			{ 
				// no matter how we do this, we will always return true
				return true;
			}
		}

		/// <summary>
		/// Retrieves the AccessibleObject associated with this element
		/// </summary>
		public override AccessibleObject AccessibilityInstance
		{
			get
			{
				// Created lazily on first request and then reused for the life of this element.
				if ( this.accessibleObject == null )
				{
					// create the default accessible object
					// because this control supports accessibility
					this.accessibleObject = this.UltraPenInputPanel.CreateAccessibilityInstance( this );
				}

				// return the accessible object.
				// fxcop is complaining about returning an implementation
				// of AccessibleObject because its scared that someone else
				// may subsequently derive from it. instead this should
				// return AccessibleObject, but that won't work because the
				// AccessibleObject doesn't hook up the AccessibleChildren and other
				// methods for us, so we need to be able to implement these in
				// subsequently derived classes. we can safely ignore this fxcop error
				return this.accessibleObject;
			}
		}



		// ===============
		// protected stuff
		// ===============
		//
		protected override void PositionChildElements()
		{
			// only create the child elements if necessary
			if ( this.ChildElements.Count > 0 )
				return;


			// The buttons are laid out as a grid with a 1 pixel gap: undo and redo on the first
			// row, then cut, copy and paste on the second row.
			CommandButtonUIElement commandButtonElement = null;
			// leftX and topY equal TOOLBARAREA_LOCATION, which the undo button uses directly
			// below.
			int leftX = UltraPenInputPanelBase.TOOLBARAREA_LOCATION.X;
			int topY = UltraPenInputPanelBase.TOOLBARAREA_LOCATION.Y;
			int buttonWidth = UltraPenInputPanelBase.TOOLBAR_BUTTON_SIZE.Width;
			int buttonHeight = UltraPenInputPanelBase.TOOLBAR_BUTTON_SIZE.Height;

			commandButtonElement = new CommandButtonUIElement( this, 
				this.UltraPenInputPanel.GetUndoImage(), UIElementButtonType.ButtonElement, 	
				new CommandButtonDescriptor( CommandButtonAction.Undo, string.Empty, string.Empty, CommandButtonDisplayStyle.DisplayImageOnly ) );
			// Children are created only once, so changing any of these constants takes effect only
			// for a newly built element.
			commandButtonElement.Rect = new Rectangle( UltraPenInputPanelBase.TOOLBARAREA_LOCATION, UltraPenInputPanelBase.TOOLBAR_BUTTON_SIZE );
			this.ChildElements.Add( commandButtonElement );

			commandButtonElement = new CommandButtonUIElement( this, 
				this.UltraPenInputPanel.GetRedoImage(), UIElementButtonType.ButtonElement, 
				new CommandButtonDescriptor( CommandButtonAction.Redo, string.Empty, string.Empty, CommandButtonDisplayStyle.DisplayImageOnly ) );
			// Second column: one button width plus the 1 pixel gap to the right of undo.
			commandButtonElement.Rect = new Rectangle( new Point( leftX + buttonWidth + 1, topY ), UltraPenInputPanelBase.TOOLBAR_BUTTON_SIZE );
			this.ChildElements.Add( commandButtonElement );

			commandButtonElement = new CommandButtonUIElement( this, 
				this.UltraPenInputPanel.GetCutImage(), UIElementButtonType.ButtonElement, 
				new CommandButtonDescriptor( CommandButtonAction.Cut, string.Empty, string.Empty, CommandButtonDisplayStyle.DisplayImageOnly ) );
			// Second row: one button height plus the 1 pixel gap below undo.
			commandButtonElement.Rect = new Rectangle( new Point( leftX, topY + buttonHeight + 1 ), UltraPenInputPanelBase.TOOLBAR_BUTTON_SIZE );
			this.ChildElements.Add( commandButtonElement );

			commandButtonElement = new CommandButtonUIElement( this, 
				this.UltraPenInputPanel.GetCopyImage(), UIElementButtonType.ButtonElement,
				new CommandButtonDescriptor( CommandButtonAction.Copy, string.Empty, string.Empty, CommandButtonDisplayStyle.DisplayImageOnly ) );
			commandButtonElement.Rect = new Rectangle( new Point( leftX + buttonWidth + 1, topY + buttonHeight + 1 ), UltraPenInputPanelBase.TOOLBAR_BUTTON_SIZE );
			this.ChildElements.Add( commandButtonElement );

			commandButtonElement = new CommandButtonUIElement( this, 
				this.UltraPenInputPanel.GetPasteImage(), UIElementButtonType.ButtonElement,
				new CommandButtonDescriptor( CommandButtonAction.Paste, string.Empty, string.Empty, CommandButtonDisplayStyle.DisplayImageOnly ) );
			// Third column, so with 20 pixel buttons it sits 42 pixels right of leftX.
			commandButtonElement.Rect = new Rectangle( new Point( leftX + (2 * (buttonWidth + 1)), topY + buttonHeight + 1 ), UltraPenInputPanelBase.TOOLBAR_BUTTON_SIZE );
			this.ChildElements.Add( commandButtonElement );
		}



		// ===============
		// internal stuff
		// ===============
		//
		internal TextEditor TextEditor					{ get { return this.UltraPenInputPanel.TextEditor; } }
		/// <summary>
		/// Null when the owning control is not an UltraPenInputPanelBase, and every caller in this
		/// class dereferences it without checking.
		/// </summary>
		internal UltraPenInputPanelBase UltraPenInputPanel	{ get { return this.Control as UltraPenInputPanelBase; } }
		
	}
}
