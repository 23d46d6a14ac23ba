using Infragistics.Shared;
using System.Windows.Forms;
using System.Drawing;
using Infragistics.Win;
using System.Drawing.Design;
using Infragistics.Win.UltraWinListBar;
using System.Security.Permissions;

namespace Infragistics.Win.UltraWinListBar
{
	/// <summary>
	/// Fills a group's item area with as many items as fit, starting from the parent
	/// GroupUIElement's FirstItemIndex. The parent must always be a GroupUIElement.
	/// </summary>
	public class GroupItemAreaUIElement : UIElement
	{
		public GroupItemAreaUIElement(UIElement parent) : base(parent)
		{
		}

		public Group Group
		{
			get { return ((GroupUIElement)this.Parent).Group; }
		}

		/// <summary>
		/// A cursor resolved from the group's appearance wins, and the base cursor is used only
		/// when none was resolved.
		/// </summary>
		public override Cursor Cursor
		{
			get
			{
				AppearanceData data = new AppearanceData();
				AppearancePropFlags flags = AppearancePropFlags.Cursor;
				this.Group.ResolveAppearance(ref data, ref flags);
				if (data.Cursor != null)
					return data.Cursor;
				return base.Cursor;
			}
		}

		/// <summary>
		/// The children are rebuilt from scratch on each layout pass, so an empty group leaves the
		/// area with no children.
		/// </summary>
		protected override void PositionChildElements()
		{
			bool vertical = false;
			bool largeIcons = false;
			this.ChildElements.Clear();
			if (this.Group.Items.Count > 0)
			{
				((GroupUIElement)this.Parent).SetupFlags(ref vertical, ref largeIcons);
				PositionAndSizeItems(vertical, largeIcons);
			}
		}

		protected override void InitAppearance(ref AppearanceData appearance, ref AppearancePropFlags requestedProps)
		{
			this.Group.ResolveAppearance(ref appearance, ref requestedProps);
		}

		private void PositionAndSizeItems( bool vertical, bool largeIcons )
		{
			Rectangle rectArea = this.Rect;

			// Pulls FirstItemIndex back inside the item range after items were removed. With 3
			// items and FirstItemIndex 5, it ends at 2.
			while ( ((GroupUIElement)this.Parent).FirstItemIndex > this.Group.Items.Count - 1 )
				((GroupUIElement)this.Parent).FirstItemIndex -= 1;

			// Start by positioning the items at the start of the area.
			// 
			Rectangle rectItems = rectArea;

			// Then position the items, starting with the first visible one as specified by the
			// FirstItemIndex property, till we fill up all the viewable area.
			// 
			for ( int i = ((GroupUIElement)this.Parent).FirstItemIndex; i < this.Group.Items.Count; i++ )
			{
				ItemUIElement itemElement = new ItemUIElement(this, this.Group.Items[ i ]);
				this.ChildElements.Add( itemElement );

				Rectangle rectItem = itemElement.AdjustSizeAndPosition( vertical, largeIcons, rectItems );
				((GroupUIElement)this.Parent).LastItemIndex = i;

				if ( vertical )
				{
					if ( rectItem.Height > rectItems.Height )
					{
						// The first visible item is kept even when it does not fit, so at least
						// one item always shows.
						if ( i == ((GroupUIElement)this.Parent).FirstItemIndex )
							return;

						this.ChildElements.Remove( itemElement );

						// We are setting the LastItemIndex prop even though the overlap
						// may simply be by a few pixels to indicate that the item is
						// clipped and is not completely visible.
						((GroupUIElement)this.Parent).LastItemIndex = i - 1;
						return;
					}
					else if ( rectItem.Height == rectItems.Height )
					{
						// An item that exactly fills the remaining height ends the loop, because
						// no space is left for the next item.
						return;
					}

					// Move down below the item to the next position for the next item.
					rectItems.Offset( 0, rectItem.Height );
					rectItems.Height -= rectItem.Height;
				}
				else if ( largeIcons )
				{
					// Large icons run left to right, so they are measured by width. An item that
					// exactly fills the width counts as not fitting here, unlike in the height
					// checks.
					if ( rectItem.Width >= rectItems.Width )
					{
						if ( i == ((GroupUIElement)this.Parent).FirstItemIndex )
							return;

						this.ChildElements.Remove( itemElement );
						((GroupUIElement)this.Parent).LastItemIndex = i - 1;
						return;
					}

					// Move right of the item to the next position for the next item.
					rectItems.Offset( rectItem.Width, 0 );
					rectItems.Width -= rectItem.Width;
				}
				else
				{
					if ( rectItem.Height > rectItems.Height )
					{
						if ( i == ((GroupUIElement)this.Parent).FirstItemIndex )
							return;

						this.ChildElements.Remove( itemElement );
						((GroupUIElement)this.Parent).LastItemIndex = i - 1;
						return;
					}
					else if ( rectItem.Height == rectItems.Height )
					{
						return;
					}

					// Move down below the item to the next position for the next item.
					rectItems.Offset( 0, rectItem.Height );
					rectItems.Height -= rectItem.Height;
				}
			}
		}

		/// <summary>
		/// Flat mode draws the item area without a border.
		/// </summary>
		public override UIElementBorderStyle BorderStyle
		{
			get
			{
				if (this.ControlElement.UltraControl.IsFlatMode)
					return UIElementBorderStyle.None;
				return UIElementBorderStyle.InsetSoft;
			}
		}
	}
}
