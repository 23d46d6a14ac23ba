using System.Drawing;

using Infragistics.Shared;

namespace Infragistics.Win.UltraWinListBar
{
	/// <summary>
	/// Item image UIElement.
	/// </summary>
	public class ItemImageUIElement : ImageUIElement
	{

		public ItemImageUIElement( UIElement parent, Image image) : base( parent, image )
		{
		}

		#region ibutton-like methods
		
		// Overrode DrawBackColor and checked for specific conditions.
		// Base implementation of this method doesn't take into account
		// ibutton like settings.
		//
		protected override void DrawBackColor( ref UIElementDrawParams drawParams )
		{
			// Outside flat mode nothing is drawn, so the back color appears only in flat mode
			// while the button is pressed, hovered, or the item's image or text is under the
			// mouse.
			if ( this.ControlElement.UltraControl.IsFlatMode )
			{
				if ( null == this.Parent || ! ( this.Parent is ItemUIElement )
					|| ! ( this.Control is  UltraListBar ) )
					return;

				ItemUIElement itemElement = (ItemUIElement)this.Parent;
				
				bool c1 = 0 != ( itemElement.ButtonState & UIElementButtonState.MouseDown );
				bool c2 = 0 != ( itemElement.ButtonState & UIElementButtonState.MouseOver ) ||
					itemElement.Item.MouseInItemImage || 
					itemElement.Item.MouseInItemText;
				
				if ( c1 || c2 )
				{
					drawParams.DrawBackColor( drawParams.InvalidRect );
				}
			}
		}
		#endregion ibutton-like methods


		#region PositionChildElements
		/// <summary>
		/// Overridden to do nothing.
		/// </summary>
		protected override void PositionChildElements()
		{
		}
		#endregion //PositionChildElements

		#region Item
		public Item Item
		{
			get
			{
				return (Item)this.GetContext(typeof(Item));
			}
		}
		#endregion Item

		protected override void AdjustImageDisplayRect(ref Rectangle displayRect)
		{
			if ( null == this.Parent || ! ( this.Control is  UltraListBar ) )
				return;

			UltraListBar listBar = (UltraListBar)this.Control;

			// Adjust the display rect based on the itembuttonstyle, because
			// that is what would happen in the native outlook
			displayRect = DrawUtility.CalculateSmallestButtonClientRect( listBar.ItemButtonStyleResolved, this.Rect, this );		
		}

		/// <summary>
		/// Draws the borders.
		/// </summary>
		protected override void DrawBorders( ref UIElementDrawParams drawParams )
		{
			if ( null == this.Parent || ! ( this.Parent is ItemUIElement )
				|| ! ( this.Control is  UltraListBar ) )
				return;

			ItemUIElement itemElement = (ItemUIElement)this.Parent;

			UIElementButtonStyle itemButtonStyle = ((UltraListBar)this.Control).ItemButtonStyleResolved;

			drawParams.DrawButtonBorders( itemButtonStyle, itemElement.ButtonState );
		}

		#region InitAppearance
		/// <summary>
		/// Overridden to assign appropriate appearance
		/// </summary>
		protected override void InitAppearance( ref AppearanceData appearance,
			ref AppearancePropFlags requestedProps )
		{
			bool largeImages = false;
			bool x2 = false;

			// Only the large-images flag is used. The target size is 32x32 for large images and
			// 16x16 otherwise, and scaling is turned on whenever ImageRect differs from that size.
			this.Item.Group.UIElement.SetupFlags( ref x2, ref largeImages );

			Size smallImageUIElementSize;
			if ( largeImages )
				smallImageUIElementSize = new Size( 32, 32);
			else
				smallImageUIElementSize = new Size( 16, 16);

			// If the image did does not match the size to be drawn
			// at then create a scaled version of small image for drawing
			// at that size.
			// 
			if ( this.ImageRect.Size == smallImageUIElementSize )
				this.Scaled = false;
			else
				this.Scaled = true;      

		}

		/// <summary>
		/// The element grows by exactly the shortfall between its display area and the image. For
		/// example, a 20x20 display area with a 24x16 image adds 4 to the width and nothing to the
		/// height. The element never shrinks.
		/// </summary>
		internal void EnsureImageSize( Size imageSize )
		{
			Size rectSize = this.Rect.Size;

			Rectangle displayRect = this.Rect;
			this.AdjustImageDisplayRect( ref displayRect );
			Size displaySize = displayRect.Size;
			Size newSize = rectSize;
			if ( displaySize.Width < imageSize.Width )
				newSize.Width += imageSize.Width - displaySize.Width;
			if ( displaySize.Height < imageSize.Height )
				newSize.Height += imageSize.Height - displaySize.Height;

			if ( newSize != rectSize )
				this.Rect = new Rectangle( this.Rect.Location, newSize );
		}

		#endregion // InitAppearance


    }
}
