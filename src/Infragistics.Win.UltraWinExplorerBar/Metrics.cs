/*
 * Hands out one lazily built metrics helper per kind for an explorer bar and computes header
 * sizes. Metrics creates its HeaderMetrics, ItemMetrics and NavigationPaneMetrics on first access.
 * Its ResetCachedMetrics passes the reset call to each of them, creating any that do not exist
 * yet. HeaderMetrics builds each padding once, from the explorer bar's style flags at that moment,
 * until ResetCachedMetrics clears it. GetHeight combines the measured text height, the image
 * height and the button border width. Padding is an immutable set of four integer sides.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Win;
using Infragistics.Shared;

namespace Infragistics.Win.UltraWinExplorerBar
{
	/// <summary>
	/// The Metrics class contains scale factored uniform repeatedly used sizes and rectangles within the UltraExplorerBar.
	/// </summary>
    internal class Metrics
	{
		/// <summary>
		/// Constructor for Metrics class. Initializes a new instance of the Metrics class. 
		/// </summary>
		internal Metrics( UltraExplorerBar explorerBar )
		{
			this.explorerBar = explorerBar;
		}
		
		internal HeaderMetrics Header
		{
			get
			{
				// Built on first access and kept for the life of this Metrics, so every caller
				// shares the same instance.
				if ( null == this.headerMetrics )
					this.headerMetrics = new HeaderMetrics( this.explorerBar );

				return this.headerMetrics;
			}
		}

		internal ItemMetrics Item
		{
			get
			{
				if ( null == this.itemMetrics )
					this.itemMetrics = new ItemMetrics( this.explorerBar );

				return this.itemMetrics;
			}
		}

		internal NavigationPaneMetrics NavigationPane
		{
			get
			{
				if ( null == this.navigationPaneMetrics )
					this.navigationPaneMetrics = new NavigationPaneMetrics( this.explorerBar );

				return this.navigationPaneMetrics;
			}
		}

		/// <summary>
		/// Accesses each helper through its property, so a helper that has not yet been built is
		/// created before it is reset.
		/// </summary>
		internal void ResetCachedMetrics( )
		{
			this.Header.ResetCachedMetrics();
			this.Item.ResetCachedMetrics();
			this.NavigationPane.ResetCachedMetrics();
		}

		private UltraExplorerBar explorerBar = null;

		private HeaderMetrics	headerMetrics = null;
		private ItemMetrics		itemMetrics = null;
		private NavigationPaneMetrics	navigationPaneMetrics = null;
	}

	internal partial class HeaderMetrics
	{
		private UltraExplorerBar explorerBar;

		private Padding focusRectPadding;
		private Padding imagePadding;
		private Padding textPadding;
		private Padding paddingBetweenTextAndImage;
		private Padding expandButtonPadding;
		/// <summary>
		/// Fixed zero values returned for styles that show no expand button, so the cached fields
		/// below are never replaced by them.
		/// </summary>
		private Padding expandButtonPaddingZero = new Padding( 0, 0, 0, 0 );
		private System.Drawing.Size	expandButtonSize;
		private System.Drawing.Size expandButtonSizeZero = new System.Drawing.Size( 0, 0 );

		private Padding textPaddingNavigationPaneHeader;

		internal Padding ExpandButtonPadding
		{
			get
			{
				// Any style other than the ExplorerBar style gets zero padding, so
				// ExpandButtonPaddingHorzTotal is 0; otherwise the padding is (1, 2, 4, 2) and the
				// total is 5. ResetCachedMetrics does not clear this field.
				if ( !this.explorerBar.IsExplorerBarStyle )
					return this.expandButtonPaddingZero;

				if (null == expandButtonPadding)
					expandButtonPadding = new Padding(1, 2, 4, 2);
				return expandButtonPadding;
			}
		}

		internal int ExpandButtonPaddingHorzTotal
		{
			get 
			{
				return this.ExpandButtonPadding.Left + this.ExpandButtonPadding.Right;
			}
		}

		internal Padding FocusRectPadding
		{
			get
			{
				if (null == focusRectPadding)
				{
					// The choice is fixed at first access: ExplorerBar view style gives (2, 2, 2,
					// 0), and any other style gives (3, 3, 3, 2).
					if (this.explorerBar.IsViewStyleExplorerBar)
						focusRectPadding = new Padding(2, 2, 2, 0);
					else
						focusRectPadding = new Padding(3, 3, 3, 2);
				}
				return focusRectPadding;
			}
		}

		internal Padding ImagePadding
		{
			get
			{
				if (null == imagePadding)
				{
					if (this.explorerBar.IsViewStyleExplorerBar)
						imagePadding = new Padding(1, 1, 1, 1);
					else
						imagePadding = new Padding(3, 3, 3, 3);
				}
				return imagePadding;
			}
		}

		internal int ImagePaddingHorzTotal
		{
			get 
			{
				return this.ImagePadding.Left + this.ImagePadding.Right;
			}
		}

		internal int ImagePaddingVertTotal
		{
			get 
			{
				return this.ImagePadding.Top + this.ImagePadding.Bottom;
			}
		}

		internal Padding PaddingBetweenTextAndImage
		{
			get
			{
				if (null == paddingBetweenTextAndImage)
					paddingBetweenTextAndImage = new Padding(3, 3, 3, 3);
				return paddingBetweenTextAndImage;
			}
		}

		internal Padding TextPadding
		{
			get
			{
				if (null == textPadding)
				{
					// Toolbox style is checked first, so it wins even when another flag also
					// holds. Example: ExplorerBar view style gives (11, 6, 1, 5), a horizontal
					// total of 12 and a vertical total of 11.
					if (this.explorerBar.IsToolboxStyle)
						textPadding = new Padding(3, 1, 3, 1);
					else if (this.explorerBar.IsViewStyleExplorerBar)
						textPadding = new Padding(11, 6, 1, 5);
					else if (this.explorerBar.IsViewStyleOffice2003)
						textPadding = new Padding(3, 5, 3, 5);
					else
						textPadding = new Padding(3, 3, 3, 3);
				}
				return textPadding;
			}
		}

		internal Padding TextPaddingNavigationPaneHeader
		{
			get
			{
				if (null == this.textPaddingNavigationPaneHeader)
					this.textPaddingNavigationPaneHeader = new Padding(1, 1, 1, 1);
				return this.textPaddingNavigationPaneHeader;
			}
		}

		internal int TextPaddingHorzTotal
		{
			get 
			{
				return this.TextPadding.Left + this.TextPadding.Right;
			}
		}

		internal int TextPaddingHorzTotalNavigationPaneHeader
		{
			get 
			{
				return this.TextPaddingNavigationPaneHeader.Left + this.TextPaddingNavigationPaneHeader.Right;
			}
		}

		internal int TextPaddingVertTotal
		{
			get 
			{
				return this.TextPadding.Top + this.TextPadding.Bottom;
			}
		}

		internal int TextPaddingVertTotalNavigationPaneHeader
		{
			get 
			{
				return this.TextPaddingNavigationPaneHeader.Top + this.TextPaddingNavigationPaneHeader.Bottom;
			}
		}

		internal int GetHeight(UltraExplorerBarGroup group, int width)
		{
			return GetHeight( group, width, false );
		}

		/// <summary>
		/// Throws on a null group and returns 0 when the group has no explorer bar or its header is
		/// hidden. Otherwise the result is max(text height plus vertical text padding, image height
		/// plus vertical image padding) plus the top and bottom button border. Example: a 14-pixel
		/// line with MaxLines 3 whose wrapped text measures 70 gives min(42, 70) = 42. Office2003
		/// padding adds 10, giving 52. A 16-pixel image with 3+3 padding gives 22, so 52 is kept
		/// before the border is added.
		/// </summary>
		internal int GetHeight(UltraExplorerBarGroup group, int width, bool isNavigationPaneHeader)
		{
			if (group == null)
				throw new ArgumentException(SR.GetString("LE_V2_Exception_22"));

			UltraExplorerBar explorerBar = group.ExplorerBar;
			if (explorerBar == null)
				return 0;

			if (!group.SettingsResolved.HeaderVisible)
				return 0;

			// Determine the height of the text for the header
			int textHeight = 0;

			int overallHeight = 0;

			AppearanceData appearance = new AppearanceData();

			// Initialize the font and image properties.
			//
			AppearancePropFlags requestedProps = AppearancePropFlags.FontData | AppearancePropFlags.Image | AppearancePropFlags.ImageHAlign | AppearancePropFlags.ImageVAlign;

			// Init the header's appearance
			//
			group.ResolveHeaderAppearance(
				ref appearance,
				ref requestedProps,
				group.IsInEditMode,
				group.IsHeaderHotTracking,
				group.Active,
				group.Selected,
				group.IsDisplayingLargeHeaderImages,
                isNavigationPaneHeader );

			// Determine the font we are going to use to draw
			// the group header
			Font font = explorerBar.Font;
			Font fontNew = null;

			if (appearance.HasFontData)
			{
				// A font built from the appearance is used only for measuring and is disposed
				// below; the explorer bar's own font is left alone.
				fontNew = appearance.CreateFont( font );

				if ( fontNew != null )
					font = fontNew;
			}

			// Sanity check the group's text
			string text = group.Text == null || group.Text.Length == 0 ? "Wj" : group.Text;

			// Get the height of the text based on the text settings.
            Graphics g = DrawUtility.GetCachedGraphics( explorerBar );

            Size sizeText = g.MeasureString( text, font ).ToSize( );

            // Wrapping is measured only for real text with more than one allowed line; the
            // single-line height times MaxLines caps the wrapped height.
            if ( group.SettingsResolved.MaxLines > 1 && group.Text != null && group.Text.Length > 0 )
            {
                int widthForText = UltraExplorerBarUtility.GetWidthAvailableForHeaderText( group, width, ref appearance, isNavigationPaneHeader );

                Size sizeTextWithMaxLines = g.MeasureString( group.Text, font, widthForText ).ToSize( );

				textHeight = Math.Min( sizeText.Height * group.SettingsResolved.MaxLines,
					sizeTextWithMaxLines.Height );
			}
			else
				textHeight = sizeText.Height;

			if (isNavigationPaneHeader)
				textHeight += explorerBar.Metrics.Header.TextPaddingVertTotalNavigationPaneHeader;
			else
				textHeight += explorerBar.Metrics.Header.TextPaddingVertTotal;

            DrawUtility.ReleaseCachedGraphics( g );

			if ( fontNew != null )
				fontNew.Dispose();

			// Determine the height of the image for the header
			int imageHeight = 0;
			
			if (appearance.Image != null)
			{
				// Large group header images in ExplorerBar style with the ExplorerBar view style
				// add no image height here.
				if (!(explorerBar.IsExplorerBarStyle &&
						explorerBar.IsViewStyleExplorerBar && explorerBar.UseLargeGroupHeaderImagesResolved))
					imageHeight = explorerBar.GroupHeaderImageSize.Height + explorerBar.Metrics.Header.ImagePaddingVertTotal;
			}
	
			overallHeight = Math.Max(textHeight, imageHeight);

			// Adjust for the button border thickness.
			int buttonBorderThickness = 0;

			// With the ExplorerBar view style and themes active, no border height is added; every
			// other case adds the top and bottom widths for the header button style.
			if (!explorerBar.IsViewStyleExplorerBar || !explorerBar.ThemesActive)
			{
				UIElementBorderWidths borders = DrawUtility.CalculateButtonBorderWidths( group.SettingsResolved.HeaderButtonStyle, UIElementButtonState.Normal );
				buttonBorderThickness = borders.Top + borders.Bottom;
			}
		 	
			return overallHeight + buttonBorderThickness;
		}

		/// <summary>
		/// Clears the cached paddings so that each is rebuilt from the current style flags on next
		/// access.
		/// </summary>
		internal void ResetCachedMetrics( )
		{
			this.imagePadding = null;
			this.textPadding = null;
			this.paddingBetweenTextAndImage = null;
			this.focusRectPadding = null;
			this.textPaddingNavigationPaneHeader = null;
		}
	}

	/// <summary>
	/// Immutable after construction: the four sides can only be read.
	/// </summary>
	internal class Padding
	{
		private int left = 0;
		private int top = 0;
		private int right = 0;
		private int bottom = 0;

		internal Padding(int left, int top, int right, int bottom)
		{
			this.left = left;
			this.top = top;
			this.right = right;
			this.bottom = bottom;
		}

		internal int Left
		{
			get
			{
				return this.left;
			}
		}

		internal int Top
		{
			get
			{
				return this.top;
			}
		}

		internal int Right
		{
			get
			{
				return this.right;
			}
		}

		internal int Bottom
		{
			get
			{
				return this.bottom;
			}
		}
	}
}
