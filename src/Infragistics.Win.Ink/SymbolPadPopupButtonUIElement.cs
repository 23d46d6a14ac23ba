using System.Windows.Forms;
using Microsoft.Win32;
using Microsoft.Ink;

using Infragistics.Win;


namespace Infragistics.Win.Ink
{
	/// <summary>
	/// The UIElement used to represent the child of a popup menu that allows
	/// the user to change the symbol pad size. These elements are created in response to
	/// the open of that popup so that we don't unnecessarily create a whole bunch of
	/// elements that may never be used.
	/// </summary>
	internal class SymbolPadPopupButtonUIElement : CommandButtonUIElement
	{
		// ============
		// constructors
		// ============
		public SymbolPadPopupButtonUIElement( UIElement parentElement,
			CommandButtonFontSize fontSize,
			UIElementButtonType buttonType,
			CommandButtonDescriptor commandButtonDescriptor )
			: base( parentElement, fontSize, buttonType, commandButtonDescriptor )
		{
		}



		// ==================
		// protected overrides
		// ==================
		//

		/// <summary>
		/// Overriden. Notifies the UltraPenInputPanel that the mouse just entered this element.
		/// </summary>
		protected override void OnMouseEnter()
		{
			// The base handling runs first so the element's own hot tracking state is updated
			// before the panel is told.
			base.OnMouseEnter();
			this.UltraPenInputPanel.OnMouseEnterSymbolPadPopupButtonElement();
		}

		/// <summary>
		/// Overriden. Notifies the UltraPenInputPanel that the mouse just left this element.
		/// </summary>
		protected override void OnMouseLeave()
		{
			// The base handling runs first, and only then is the panel notified that the mouse has
			// left.
			base.OnMouseLeave();
			this.UltraPenInputPanel.OnMouseLeaveSymbolPadPopupButtonElement();
		}
		
	}
}
