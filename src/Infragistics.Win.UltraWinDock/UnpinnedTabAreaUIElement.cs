#region Using directives

using System.Drawing;
using System.Windows.Forms;
using Infragistics.Win;
using Infragistics.Win.Layout;
using Infragistics.Win.UltraWinTabs;

#endregion Using directives

namespace Infragistics.Win.UltraWinDock
{
	#region UnpinnedTabAreaUIElement
	/// <summary>
	/// UI element designed to contain and display unpinned tabs for DockableControl's.
	/// </summary>
	public class UnpinnedTabAreaUIElement : ControlUIElementBase
	{
		#region Constructor
		/// <summary>
		/// Initializes a new <see cref="UnpinnedTabAreaUIElement"/>
		/// </summary>
		/// <param name="control">The <see cref="UnpinnedTabArea"/> this element represents</param>
		/// <param name="dockManager">The owning <see cref="UltraDockManager"/>.</param>
		public UnpinnedTabAreaUIElement(UnpinnedTabArea control, UltraDockManager dockManager) : 
			base(control, dockManager)
		{
		}
		#endregion Constructor

		#region Base Class Overrides

		#region Manager

		/// <summary>
		/// Returns the owning <see cref="UltraDockManager"/>.
		/// </summary>
		public Infragistics.Win.UltraWinDock.UltraDockManager Manager
		{
			get { return this.UltraControl as Infragistics.Win.UltraWinDock.UltraDockManager; }
		}

		#endregion Manager

		#region BorderStyle
		/// <summary> Gets or sets the border style of the Control Element. (Overridden)
		/// </summary>
		public override UIElementBorderStyle BorderStyle 
		{ 
			get
			{
				UltraDockManager manager = this.Manager;

				if ( manager == null )
					return UIElementBorderStyle.None;

				// Without a manager no border is drawn.
				return manager.BorderStyleUnpinnedTabAreaResolved;
			}
		}
		#endregion BorderStyle

		#region TabArea

		/// <summary>
		/// Returns the control as an <see cref="UnpinnedTabArea"/>.
		/// </summary>
		public UnpinnedTabArea TabArea
		{
			get { return (UnpinnedTabArea)this.Control; }
		}

		#endregion TabArea

		#endregion Base Class Overrides

		#region Methods

		#region InitAppearance

		/// <summary>
		/// Initialize the specified appearance based on the specified requested properties.
		/// </summary>
		/// <param name="appearance">The appearance object to initialize</param>
		/// <param name="requestedProps">A bit-array indicating the properties that need to be initialized on the appearance.</param>
		protected override void InitAppearance(ref AppearanceData appearance, ref AppearancePropFlags requestedProps )
		{
			// The manager resolves its values first; the base class then applies explicitly set
			// appearance properties.
			UltraDockManager manager = this.Manager;

			// allow manager to resolve appearance properties
			//
			if (manager != null)
				manager.ResolveUnpinnedTabAreaAppearance(ref appearance, ref requestedProps);

			// now apply base class implementation, which considers 
			// explicitly set appearance properties
			//
			base.InitAppearance(ref appearance, ref requestedProps);
		}

		#endregion InitAppearance

		#region PositionChildElements

		/// <summary>
		/// Positions the child elements.
		/// </summary>
		protected override void PositionChildElements()
		{
			// get the child element collection
			//
			UIElementsCollection oldChildElements = this.ChildElements;
			// The old children are kept so matching elements can be reused, and the collection is
			// rebuilt from scratch.
			this.childElementsCollection = null;

			// start with rect inside borders
			//
			System.Drawing.Rectangle rRect = this.RectInsideBorders;

			// if right or bottom docked, then offset the starting rectangle
			//
			if (this.TabArea.Dock == DockStyle.Right)
				rRect.Offset(UnpinnedTabArea.ExtraSpace, 0);
			else if (this.TabArea.Dock == DockStyle.Bottom)
				rRect.Offset(0, UnpinnedTabArea.ExtraSpace);

			// Despite the name this is true for vertical strips, where groups are stacked top to
			// bottom.
			bool isHorizontal = this.TabArea.IsVertical;

			// check to see if the manager has a smaller availabe
			// size than we have, and if so, offset the location
			// appropriately and adjust the available size so
			// all tab groups are aware of the area which the
			// manager would like us to use for our unpinned tab
			// area
			//
			UltraDockManager manager = this.Manager;
			// The manager can limit the area, shifting the start and shrinking the space by the
			// same amount.
			Rectangle managerLimit = manager.InnerUnpinnedTabAreaBounds;

			Point possibleOffset;

			if (isHorizontal)
				possibleOffset = new Point(0, managerLimit.Top - this.Control.Top);
			else
				possibleOffset = new Point(managerLimit.Left - this.Control.Left, 0);

			if (!possibleOffset.IsEmpty)
			{
				rRect.Offset(possibleOffset);
				rRect.Width -= possibleOffset.X;
				rRect.Height -= possibleOffset.Y;
			}
			
			// loop over the collection of tab groups
			//
			foreach (UnpinnedTabManager info in this.TabArea.TabGroups)
			{
				// if we have reached the end of the control, then exit
				//
				if (rRect.Width <= 0 || rRect.Height <= 0)
					break;

				// obtain the tab group element
				//
				UIElement element = UIElement.ExtractExistingElement(oldChildElements, typeof(TabGroupUIElement), true, info) as UIElement;
				
				// A reused element must belong to this same tab group; otherwise a new one is
				// created.
				if (element == null || (element is TabGroupUIElement && ((TabGroupUIElement)element).TabManager != info))
					element = info.CreateTabAreaUIElement(this);

				// set the tab group's available size, and retrieve it's required size
				//
				info.AvailableSize = rRect.Size;
				System.Drawing.Size elementSize = info.GetRequiredSize();
				element.Rect = new System.Drawing.Rectangle(rRect.Location, elementSize);

				this.ChildElements.Add(element);

				// now readjust the start location depending on horizontal or vertical docking
				//
				if (isHorizontal)
				{
					// Example: a group 80 high moves the next group down by 91, its height plus
					// 11.
					rRect.Y += elementSize.Height + UnpinnedTabArea.InterGroupSpace;
					rRect.Height -= elementSize.Height + UnpinnedTabArea.InterGroupSpace;
				}
				else
				{
					rRect.X += elementSize.Width + UnpinnedTabArea.InterGroupSpace;
					rRect.Width -= elementSize.Width + UnpinnedTabArea.InterGroupSpace;
				}
			}
		}

		#endregion PositionChildElements

		#endregion Methods
	}

	#endregion UnpinnedTabAreaUIElement
}
