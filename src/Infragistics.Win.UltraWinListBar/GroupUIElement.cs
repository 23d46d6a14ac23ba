using System;
using Infragistics.Shared;
using System.Windows.Forms;
using System.Drawing;
using Infragistics.Win;
using System.Security.Permissions;

namespace Infragistics.Win.UltraWinListBar
{
	/// <summary>
	/// Draws one group: the header, and for the selected group only, the item area and its scroll
	/// arrows. Its own back color, image background and borders are never drawn.
	/// </summary>
	public class GroupUIElement : UIElement
	{
		private const int scrollButtonPadding = 4;
		private const int scrollButtonSize = 16;
		/// <summary>
		/// Sample with an ascender and a descender, used to measure the full line height of the
		/// header font.
		/// </summary>
		private const string sampleText = "Wy";

		/// <summary>
		/// Set by GroupItemAreaUIElement to the last item it laid out. It drives whether a down or
		/// right arrow appears.
		/// </summary>
		private int lastItemIndex;
		private GroupHeaderUIElement groupHeader = null;
		private GroupItemAreaUIElement itemAreaElement = null;
		private int firstItemIndex = 0;

		public GroupUIElement(UIElement parent, Group group) : base(parent)
		{
			this.PrimaryContext = group;
			this.groupHeader = new GroupHeaderUIElement(this);
			this.ChildElements.Add(this.groupHeader);
			this.groupHeader.ElementClick += new UIElementEventHandler(GroupHeaderClick);
		}

		protected override void DrawBackColor(ref UIElementDrawParams drawParams)
		{
		}

		protected override void DrawImageBackground(ref UIElementDrawParams drawParams)
		{
		}

		protected override void DrawBorders(ref UIElementDrawParams drawParams)
		{
		}

		public Group Group
		{
			get { return (Group)this.GetContext(typeof(Group)); }
		}

		protected override bool ClipChildren
		{
			get { return true; }
		}

		internal int FirstItemIndex
		{
			get { return this.firstItemIndex; }
			set { this.firstItemIndex = value; }
		}

		internal int LastItemIndex
		{
			get { return this.lastItemIndex; }
			set { this.lastItemIndex = value; }
		}

		protected override void PositionChildElements()
		{
			Rectangle rectHeader;
			bool vertical = false, largeIcons = false;

			// Find out the orientation of the group and other related settings.
			SetupFlags( ref vertical, ref largeIcons );

			this.ChildElements.Clear();

			// Add the header to display the group text along with any expand/collapse
			// button and any image.
			if(((UltraListBar) this.Control).GroupHeadersVisible)
				this.ChildElements.Add(this.groupHeader);

			// The header rectangle is still computed when headers are hidden, and GetMinimumHeight
			// then returns 0, so the item area starts at the group's edge.
			rectHeader = PositionAndSizeGroupHeader(vertical);

			// Unselected groups show only their header.
			if (this.Group.Control.SelectedGroup != this.Group)
				return;

			// All the functionality pertaining to the visible items will be
			// encapsulated into GroupItemAreaUIElement, so that we won't slow
			// down the processing any more than is otherwise necessary.
			if (this.itemAreaElement == null)
				this.itemAreaElement = new GroupItemAreaUIElement(this);
			else
				this.itemAreaElement.DirtyChildElements(false);

			this.ChildElements.Add(this.itemAreaElement);

			// Then position the items relative to this element.
			this.itemAreaElement.Rect = SetupGroupAreaRect(vertical, rectHeader);

			// If there are no items in this group then we are all done.
			if (this.Group.Items.Count < 1)
				return;

			// This gives us a chance to perform some maintenance - for instance
			// fixing the FirstItemIndex if the items were deleted from underneath
			// us etc. Also this is a good place to detect if no item is visible
			// and if we need to show scroll arrow(s).
			this.itemAreaElement.VerifyChildElements();

			// The scroll buttons are used to scroll through the items.
			CreateScrollButtons(vertical, this.itemAreaElement.Rect);
		}

		internal void SetupFlags( ref bool vertical, ref bool largeIcons )
		{
			if ( ((UltraListBar)this.Control).Orientation == Orientation.Vertical )
				vertical = true;
			else
				vertical = false;

			if ( this.Group.Style == GroupStyle.LargeIcons )
				largeIcons = true;
			else
				largeIcons = false;
		}

		private Rectangle PositionAndSizeGroupHeader( bool vertical )
		{
			Rectangle rectHeader = this.RectInsideBorders;

			if ( vertical )
				// The header is already set to span the width,
				rectHeader.Height = this.GetMinimumHeight();
			else
				rectHeader.Width = this.GetMinimumHeight();

			this.groupHeader.Rect = rectHeader;
			this.groupHeader.Text = this.Group.Text;
			// The header text runs across the group's orientation, so a horizontal list bar gets
			// vertical header text.
			this.groupHeader.Vertical = !vertical;

			return rectHeader;
		}

		private Rectangle SetupItemsRect( bool vertical, Rectangle rectHeader )
		{
			Rectangle rectItems = this.RectInsideBorders;

			if ( vertical )
			{
				rectItems.Offset( 0, rectHeader.Height );
				rectItems.Height -= rectHeader.Height;
			}
			else
			{
				rectItems.Offset( rectHeader.Width, 0 );
				rectItems.Width -= rectHeader.Width;
			}

			return rectItems;
		}

		/// <summary>
		/// Uses the full rect, including borders, unlike SetupItemsRect, which uses
		/// RectInsideBorders.
		/// </summary>
		private Rectangle SetupGroupAreaRect( bool vertical, Rectangle rectHeader)
		{
			Rectangle rectGroup = this.rectValue;

			if ( vertical )
			{
				rectGroup.Offset( 0, rectHeader.Height );
				rectGroup.Height -= rectHeader.Height;
			}
			else
			{
				rectGroup.Offset( rectHeader.Width, 0 );
				rectGroup.Width -= rectHeader.Width;
			}

			return rectGroup;
		}

		private void CreateScrollButtons(bool vertical, Rectangle rectItems)
		{
			// We only position and show scroll buttons if the items do not fit in
			// the proper dimension. For example if the group is vertical, we only
			// show the scroll buttons if the items do not fit the vertical space.
			if ( vertical )
				CreateVerticalScrollButtons( rectItems );
			else
				CreateHorizontalScrollButtons( rectItems );
		}

		private void CreateVerticalScrollButtons( Rectangle rectItems )
		{
			if ( this.FirstItemIndex != 0 )
			{
				ItemScrollButtonUIElement scrollButton = new ItemScrollButtonUIElement(this, System.Windows.Forms.ScrollButton.Up);
				this.ChildElements.Add(scrollButton);
				// Placed in the top-right corner, inset 4 px. With Right at 200 and Top at 30, the
				// button is 16×16 at (180, 34).
				scrollButton.Rect = new Rectangle( rectItems.Right - scrollButtonPadding - scrollButtonSize, rectItems.Top + scrollButtonPadding, scrollButtonSize, scrollButtonSize);
				scrollButton.ElementClick += new UIElementEventHandler(this.ScrollUpClick);
			}

			if ( this.LastItemIndex < this.Group.Items.Count - 1 )
			{
				ItemScrollButtonUIElement scrollButton = new ItemScrollButtonUIElement(this, System.Windows.Forms.ScrollButton.Down);
				this.ChildElements.Add(scrollButton);
				scrollButton.Rect = new Rectangle( rectItems.Right - scrollButtonPadding - scrollButtonSize, rectItems.Bottom - scrollButtonPadding - scrollButtonSize, scrollButtonSize, scrollButtonSize);
				scrollButton.ElementClick += new UIElementEventHandler(this.ScrollDownClick);
			}
		}

		private void CreateHorizontalScrollButtons( Rectangle rectItems )
		{
			if ( this.FirstItemIndex != 0 )
			{
				ItemScrollButtonUIElement scrollButton;

				// Large icons scroll sideways, so they get left and right arrows in the bottom
				// corners. Other styles get up and down arrows on the right.
				if (this.Group.Style == GroupStyle.LargeIcons)
				{
					scrollButton = new ItemScrollButtonUIElement(this, System.Windows.Forms.ScrollButton.Left);
					this.ChildElements.Add(scrollButton);
					scrollButton.Rect = new Rectangle( rectItems.Left + scrollButtonPadding, rectItems.Bottom - scrollButtonPadding - scrollButtonSize, scrollButtonSize, scrollButtonSize);
				}
				else
				{
					scrollButton = new ItemScrollButtonUIElement(this, System.Windows.Forms.ScrollButton.Up);
					this.ChildElements.Add(scrollButton);
					scrollButton.Rect = new Rectangle( rectItems.Right - scrollButtonPadding - scrollButtonSize, rectItems.Top + scrollButtonPadding, scrollButtonSize, scrollButtonSize);
				}

				scrollButton.ElementClick += new UIElementEventHandler(this.ScrollUpClick);
			}

			if ( this.LastItemIndex < this.Group.Items.Count - 1 )
			{
				ItemScrollButtonUIElement scrollButton;

				if (this.Group.Style == GroupStyle.LargeIcons)
				{
					scrollButton = new ItemScrollButtonUIElement(this, System.Windows.Forms.ScrollButton.Right);
				}
				else
				{
					scrollButton = new ItemScrollButtonUIElement(this, System.Windows.Forms.ScrollButton.Down);
				}

				this.ChildElements.Add(scrollButton);
				scrollButton.Rect = new Rectangle( rectItems.Right - scrollButtonPadding - scrollButtonSize, rectItems.Bottom - scrollButtonPadding - scrollButtonSize, scrollButtonSize, scrollButtonSize);
				scrollButton.ElementClick += new UIElementEventHandler(this.ScrollDownClick);
			}
		}

		private void GroupHeaderClick(object sender, UIElementEventArgs e)
		{
			this.Group.Selected = true;
		}

		private void ScrollUpClick(object sender, UIElementEventArgs e)
		{
			if ( this.FirstItemIndex < 1 )
				return;

			((System.Windows.Forms.Control)this.Group.Control).Update();
			this.firstItemIndex--;
			((UltraListBar)this.Control).UIElement.DirtyChildElements(false);
			this.Invalidate();
		}

		private void ScrollDownClick(object sender, UIElementEventArgs e)
		{
			if ( this.Group.Items.Count < 1 )
				return;

			// Scrolling stops once the last item is visible, so the list cannot scroll past its
			// end.
			if ( this.Group.Items[ this.Group.Items.Count - 1 ].IsVisible )
				return;

			((System.Windows.Forms.Control)this.Group.Control).Update();

			// Make sure we don't increment the FirstItemIndex beyond the last item.
			if (this.firstItemIndex < (this.Group.Items.Count - 1))
				this.firstItemIndex++;

			((UltraListBar)this.Control).UIElement.DirtyChildElements(false);
			this.Invalidate();
		}

		internal void ResetScrollPosition()
		{
			this.firstItemIndex = 0;
		}

		/// <summary>
		/// Header thickness is the sample text height plus 7 px of padding, for example 13 + 7 =
		/// 20. It is 0 when headers are hidden.
		/// </summary>
		internal int GetMinimumHeight()
		{
			// Create a graphics object and get the min height required for the
			// header UI element.
			AppearanceData appearanceData = new AppearanceData();
			AppearancePropFlags flags = AppearancePropFlags.FontData |		// Included for height calc
										AppearancePropFlags.Image |			// Included for position calc
										AppearancePropFlags.ImageHAlign |	// Included for position calc
										AppearancePropFlags.ImageVAlign |	// Included for position calc
										AppearancePropFlags.TextHAlign |
										AppearancePropFlags.TextVAlign;

			this.Group.ResolveHeaderAppearance(ref appearanceData, ref flags);

			System.Drawing.Graphics graphics = this.Control.CreateGraphics();

			// use the font from the appearance if it was resolved
			Font fontToUse = ((System.Windows.Forms.Control)this.Group.Control).Font;
			Font newFont   = null;

			if ( appearanceData.HasFontData )
			{
				// A font created from the appearance is disposed after measuring. The control's
				// own font is never disposed here.
				newFont = appearanceData.CreateFont( fontToUse );

				if ( null != newFont )
					fontToUse = newFont;
			}

			// use a reasonable sample text against which the current font will be measured
			SizeF sizeText = graphics.MeasureString(sampleText, fontToUse );

			graphics.Dispose();
			graphics = null;

			if ( null != newFont )
			{
				newFont.Dispose();
				newFont = null;
			}

			// The height will also be padded by 7.
			if (((UltraListBar) this.Control).GroupHeadersVisible)
				return (int)sizeText.Height + 7;

			return 0;
		}

		protected override bool OnMouseDown(MouseEventArgs e, bool adjustableArea, ref UIElement captureMouseForElement)
		{
			UltraListBar control = this.Control as UltraListBar;

			// Right-click outside design mode shows the group menu and stops the default
			// mouse-down handling.
			if (control != null && !control.IsDesignMode && control.ShowContextMenus && e.Button == MouseButtons.Right)
			{
				control.GetGroupContextMenu().Show(this.Control, new Point(e.X, e.Y));
				return false;
			}
			else
				return base.OnMouseDown (e, adjustableArea, ref captureMouseForElement);
		}
	}
}
