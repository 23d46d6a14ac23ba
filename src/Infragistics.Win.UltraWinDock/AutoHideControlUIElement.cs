using System.Windows.Forms;
using System.Drawing;
using Infragistics.Win;

namespace Infragistics.Win.UltraWinDock
{
	/// <summary>
	/// The UIElement for the pane which contains a single control.
	/// </summary>
	public class AutoHideControlUIElement : ControlUIElementBase
	{
		/// <summary>
		/// Initializes a new instance of the <see cref="AutoHideControlUIElement"/> class.
		/// </summary>
		/// <param name="control">The <see cref="Infragistics.Win.UltraWinDock.AutoHideControl"/> associated with this ui element.</param>
		/// <param name="manager">The <see cref="UltraDockManager"/> associated with this ui element.</param>
		public AutoHideControlUIElement(AutoHideControl control, UltraDockManager manager) 
			: base((Control)control, (IUltraControl)manager)
		{
		}

		#region Properties

		/// <summary>
		/// Gets the dock manager associated with this element.
		/// </summary>
		public UltraDockManager Manager
		{
			get
			{
				return this.UltraControl as UltraDockManager;
			}
		}

		internal AutoHideControl AutoHideControl
		{
			get { return this.Control as AutoHideControl; }
		}

		#endregion // Properties

		#region Base Overrides

		/// <summary>
		/// Positions the child elements.
		/// </summary>
		protected override void PositionChildElements()
		{
			// The old children are kept so an existing splitter element can be reused. Because the
			// collection is reset, anything not re-added in this pass disappears.
			UIElementsCollection oldElements = this.ChildElements;
			this.childElementsCollection = null;

			DockableControlPane flyoutPane = this.AutoHideControl.FlyoutPane;

			// With no fly-out pane or no manager, the element ends up with no children.
			if (flyoutPane != null && this.Manager != null)
			{
				Rectangle workRect = this.RectInsideBorders;

				//set the bound for the child elements (vertical/horizontal)
				this.PositionSplitterBar(ref workRect, flyoutPane, oldElements);
			}
		}

		#endregion // Base Overrides

		#region Sizing Code

		private void PositionSplitterBar(ref Rectangle workRect, DockableControlPane pane, UIElementsCollection oldElements)
		{
			int splitterBarWidth = pane.Manager.SplitterBarWidth;

			// A splitter width of zero means no splitter element is created.
			if (splitterBarWidth == 0)
				return;

			bool isVerticalSplitter = this.AutoHideControl.IsVertical;

			AutoHideSplitterUIElement splitterElement = UIElement.ExtractExistingElement(oldElements, typeof(AutoHideSplitterUIElement), true) as AutoHideSplitterUIElement;

			// An element is reused only when its orientation matches, since orientation is fixed
			// at construction.
			if (splitterElement == null || splitterElement.IsVerticalSplitterBar != isVerticalSplitter)
				 splitterElement = new AutoHideSplitterUIElement(this, isVerticalSplitter);

			Point splitterLocation;
			Size splitterSize = new Size(splitterBarWidth, splitterBarWidth);
			// Tab area Bottom puts the bar on the top edge, Top or any other value on the bottom
			// edge, Left on the left edge, Right on the right edge. Example: Bottom with workRect
			// (0,0,200,100) and width 4 gives a bar at (0,0) sized 200x4, and workRect becomes
			// (0,4,200,96).
			switch (this.AutoHideControl.TabArea.Dock)
			{
				case DockStyle.Bottom:

					splitterLocation = workRect.Location;

					splitterSize.Width = workRect.Width;

					// Change the Width and Location of our control
					workRect.Height -= splitterBarWidth;
					workRect.Y += splitterBarWidth;

					break;
				case DockStyle.Right:

					splitterLocation = new Point(workRect.Right - splitterBarWidth, workRect.Y);

					splitterSize.Height = workRect.Height;

					workRect.Width -= splitterBarWidth;

					break;
				case DockStyle.Left:
					splitterLocation = workRect.Location;

					splitterSize.Height = workRect.Height;

					workRect.Width -= splitterBarWidth;
					workRect.X += splitterBarWidth;

					break;
				case DockStyle.Top:
				default:
					splitterLocation = new Point(workRect.X, workRect.Bottom - splitterBarWidth);

					splitterSize.Width = workRect.Width;

					workRect.Height -= splitterBarWidth;
					break;
			}

			splitterElement.Rect = new Rectangle(splitterLocation, splitterSize);

			this.ChildElements.Add(splitterElement);
		}
		#endregion Sizing Code
	}
}
