namespace Infragistics.Win.UltraWinExplorerBar
{
	using System.Windows.Forms;
	using System.Security.Permissions;

	/// <summary>
	/// The uielement for the quick customize button of the overflow button area.
	/// </summary>
	public class NavigationOverflowQuickCustomizeButtonUIElement : NavigationOverflowButtonUIElement
	{
		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="parent">Parent UIElement of this UIElement.</param>
		public NavigationOverflowQuickCustomizeButtonUIElement( UIElement parent ) : base( parent, null )
		{
		}

		/// <summary>
		/// Returns true if the UIElement should draw the focus rect.
		/// </summary>
		protected override bool DrawsFocusRect
		{
			get
			{
				// The button is drawn with a focus rectangle only while the bar exists and marks
				// the quick customize button as active.
				if ( null == this.ExplorerBar )
					return false;

				if ( this.ExplorerBar.IsQuickCustomizeButtonActive )
					return true;

				return false;
			}
		}

		/// <summary>
		/// Called to initialize the appearance of the uielement.
		/// </summary>
		/// <param name="appearance"></param>
		/// <param name="requestedProps">List of properties that are being requested. Initialized to the list of all properties, so normally you need not modify this parameter.</param>
		protected override void InitAppearance(ref AppearanceData appearance, ref AppearancePropFlags requestedProps)
		{
			// The hover state is passed so the resolved appearance can differ while the mouse is
			// over the button.
			this.ExplorerBar.ResolveNavigationOverflowQuickCustomizeButtonAppearance( ref appearance, ref requestedProps, this.IsMouseOver );
		}

		/// <summary>
		/// Called when the element is clicked. When the element is clicked without any mouse movement in between starting from the mouse up 
		/// to the next mouse down.
		/// </summary>
		protected override void OnClick()
		{
			// A click is the only thing that opens the quick customize menu; a press alone just
			// marks the button active.
			this.ExplorerBar.ShowNavigationOverflowButtonAreaQuickCustomizeMenu( );
		}

		/// <summary>
		/// Called when the mouse button is pressed down when over the element.
		/// </summary>
		/// <param name="e">Specifies standard mouse event arguments.</param>
		/// <param name="adjustableArea">If false then this element is a non-resizable hot spot element, caption, statusarea, etc...</param>
		/// <param name="captureMouseForElement">If you need to capture the mouse and events come to the element you return, set this value
		/// to the element that you want events to go to.</param>
		/// <returns>True if the MouseDown was handled. To handle set captureMouseForElement to the element that should get the mouse events.</returns>
		protected override bool OnMouseDown(MouseEventArgs e, bool adjustableArea, ref UIElement captureMouseForElement)
		{
			// We need to do this for the case the menu won't popup.
			// 
			if ( 0 != ( e.Button & MouseButtons.Left ) )
				this.ExplorerBar.IsQuickCustomizeButtonActive = true;

			// Presses with any button still reach the base handler, after the active flag has been
			// set for left presses.
			return base.OnMouseDown( e, adjustableArea, ref captureMouseForElement );
		}
	}
}
