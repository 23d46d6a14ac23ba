using System.Windows.Forms;
using System.Windows.Forms.Design;
using System.Drawing;
using System.Design;

using Infragistics.Win;
using Infragistics.Win.UltraWinDock;

namespace Infragistics.Win.UltraWinDock.Design
{
	/// <summary>
	/// Designer for AutoHideControl
	/// </summary>
	public class AutoHideContainerDesigner : DockableControlDesignerBase
	{

		#region Constructor
		/// <summary>
		/// Initializes a new instance of the <see cref="AutoHideContainerDesigner"/> class.
		/// </summary>
		public AutoHideContainerDesigner()
		{
		}
		#endregion Constructor

		#region Base Overrides

		/// <summary>
		/// Returns a boolean indicating whether the specified 'point' parameter coordinates are active for the current instance of the designer.
		/// </summary>
		/// <param name="element">The current UIElement under the specified point coordinates.</param>
		/// <param name="pt">The point to test to be active or not.</param>
		/// <returns>True if the designer point test was successful, otherwise false.</returns>
		protected override bool IsPointActive(UIElement element, Point pt)
		{
			// Only the splitter bar claims the hit test. Clicks elsewhere on the container get
			// normal designer behaviour.
			return element is AutoHideSplitterUIElement;
		}
		#endregion Base Overrides

		#region CanParent

		/// <summary>
		/// Determines if you can parent a control to the designer surface.
		/// </summary>
		/// <param name="control">The control to check.</param>
		public override bool CanParent(Control control)
		{
			// Same rule as the base: only DockableWindow children are accepted.
			return control is DockableWindow;
		}

		#endregion CanParent



	}
}
