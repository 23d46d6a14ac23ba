namespace Infragistics.Win.UltraWinDock.Design
{
    using System.Drawing;
	using System.ComponentModel.Design;
	using System.Windows.Forms;
	using System.Windows.Forms.Design;
    using Infragistics.Win;
    using Infragistics.Win.UltraWinDock;
    using Infragistics.Win.UltraWinTabs;

	#region WindowDockingAreaDesigner
	public class WindowDockingAreaDesigner : DockableControlDesignerBase
	{
		#region Constructor
		/// <summary>
		/// WindowDockingAreaDesigner Constructor
		/// </summary>
		public WindowDockingAreaDesigner()
		{
		}
		#endregion //Constructor

		#region IsPointActive

		/// <summary>
		/// Overrides the UltraControlBaseDesigner's method to indicate when the mouse cursor is over an active area of the element.
		/// </summary>
		/// <param name="element">The element that is being checked.</param>
		/// <param name="pt">The point to check.</param>
		/// <returns>True if the point indicates an active region, otherwise false.</returns>
		protected override bool IsPointActive(UIElement element, System.Drawing.Point pt)
		{
			// Only these elements take mouse input at design time, so splitters, tabs, scroll and
			// close buttons, and captions stay interactive. Anything else goes to the designer.
			if ( element is PaneSplitterUIElement ||		// The user should be able to drag the pane splitter
				element is WindowDockingAreaSplitterUIElement ||	// The user should be able to drag the dockarea splitter
				element is TabCloseButtonUIElement ||		// The user should be able to click the standard tab close button
				null != element.GetAncestor( typeof( TabScrollButtonUIElement ) ) ||		// The user should be able to click the standard tab scrolling arrow buttons
				null != element.GetAncestor( typeof( PaneSlidingGroupUIElement ) ) ||		// The user should be able to click on the standard pane selection equal space region
				null != element.GetAncestor( typeof( TabItemUIElement ) ) ||		// The user should be able to click on the standard pane tab item
				null != element.GetAncestor( typeof( TabItemButtonUIElement ) ) ||	// The user should be able to click the standard pane tab item close button
				null != element.GetAncestor( typeof( PaneCaptionUIElement ) ) )		// The user should be able to move the pane around by clicking and dragging on the caption UIElements
				return true;

			return false;
		}

		#endregion //IsPointActive
	}
	#endregion //WindowDockingAreaDesigner
}
