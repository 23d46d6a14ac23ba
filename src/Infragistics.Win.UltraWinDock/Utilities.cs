namespace Infragistics.Win.UltraWinDock
{
    using System;
    using System.Drawing;
    using Infragistics.Win;
    using System.Windows.Forms;
    using System.Resources;
    using System.Security.Permissions;
	using Infragistics.Shared;

	/// <summary>
	/// UltraDock utility functions.
	/// </summary>
	public class Utilities
	{
		#region Constructor
		/// <summary>
		/// Static helpers only; the private constructor keeps the class from being instantiated.
		/// </summary>
		private Utilities()
		{
		}
		#endregion Constructor
		#region DrawLines
		/// <summary>
		/// Fills the specified rectangle with an MAC 9.x style caption.
		/// </summary>
		/// <param name="g">The graphics object</param>
		/// <param name="rect">The caption rectangle.</param>
		/// <param name="baseColor">The base color to use to when drawing the 3d effect.</param>
		/// <param name="vertical">Indicates whether the caption is vertical or horizontal.</param>
		public static void DrawMac9Lines(Graphics g, Rectangle rect, Color baseColor, bool vertical)
		{
			// A zero-width or zero-height rectangle has nothing to draw, so the pens are never
			// created.
			if (rect.Width == 0 || rect.Height == 0)
				return;
			// Make sure there's an even number of lines.
			Pen lightPen = new Pen(DrawUtility.LightLight(baseColor));
			Pen darkPen = new Pen(DrawUtility.DarkDark(baseColor));
			int start = vertical ? rect.Left : rect.Top;
			int end = vertical ? rect.Right : rect.Bottom;
			// Trims one line when the span is odd so the caption always ends on a complete
			// light/dark pair. For example, Top=3 and Bottom=10 gives seven rows, and the end
			// drops to 9.
			if ((end - start) % 2 != 0)
				--end;
			// Parity is taken from the start coordinate, so the first line is always light
			// whatever its absolute position.
			int parity = start % 2;
			for (int i = start; i < end; ++i)
			{
				bool isDarkPen = i % 2 != parity;
				Pen pen = isDarkPen ? darkPen : lightPen;
				if (vertical)
				{
					// Dark lines are inset by one pixel at the start, and light lines stop two
					// short of the end. This offsets the pair diagonally to give a raised 3D look.
					if (isDarkPen)
						g.DrawLine(pen, i, rect.Top + 1, i, rect.Bottom - 1);
					else
						g.DrawLine(pen, i, rect.Top, i, rect.Bottom - 2);
				}
				else
				{
					if (isDarkPen)
						g.DrawLine(pen, rect.Left + 1, i, rect.Right - 1, i);
					else
						g.DrawLine(pen, rect.Left, i, rect.Right - 2, i);
				}
			}
			// The pens are released only on normal exit; an exception from DrawLine would skip
			// this.
			lightPen.Dispose();
			darkPen.Dispose();
		}

		/// <summary>
		/// Fills the specified rectangle with an Visual C++ caption style.
		/// </summary>
		/// <param name="g">The graphics object</param>
		/// <param name="rect">The caption rectangle.</param>
		/// <param name="baseColor">The base color to use to when drawing the 3d effect.</param>
		/// <param name="vertical">Indicates whether the caption is vertical or horizontal.</param>
		public static void DrawVC6Lines(Graphics g, Rectangle rect, Color baseColor, bool vertical)
		{
			if (rect.Width == 0 || rect.Height == 0)
				return;
			// Shrinks the rectangle by one so Right and Bottom address the last pixel inside it
			// rather than one past it.
			rect.Width -= 1;
			rect.Height -= 1;
			// Two grips spaced four pixels apart need at least seven pixels across the caption,
			// otherwise nothing is drawn.
			if (!vertical && rect.Height < 7)
				return;
			if (vertical && rect.Width < 7)
				return;
			Rectangle wrect;
			if (vertical)
				wrect = new Rectangle(rect.Left, rect.Top, 2, rect.Height);
			else
				wrect = new Rectangle(rect.Left, rect.Top, rect.Width, 2);
			// The two 2-pixel grips sit at center-3 and center+1, straddling the center. For
			// example, Top=0 and Height=20 gives center 10, with grips at rows 7 and 11.
			int center = vertical ? rect.Left + rect.Width / 2 : rect.Top + rect.Height / 2;
			if (vertical)
				wrect.X = center - 3;
			else
				wrect.Y = center - 3;
			Pen light = new Pen(DrawUtility.LightLight(baseColor));
			Pen dark = new Pen(DrawUtility.Dark(baseColor));
			g.DrawLine(light, wrect.Left, wrect.Top, wrect.Left, wrect.Bottom);
			g.DrawLine(dark, wrect.Right, wrect.Top, wrect.Right, wrect.Bottom);
			g.DrawLine(light, wrect.Left, wrect.Top, wrect.Right, wrect.Top);
			g.DrawLine(dark, wrect.Left, wrect.Bottom, wrect.Right, wrect.Bottom);
			if (vertical)
				wrect.X = center + 1;
			else
				wrect.Y = center + 1;
			g.DrawLine(light, wrect.Left, wrect.Top, wrect.Left, wrect.Bottom);
			g.DrawLine(dark, wrect.Right, wrect.Top, wrect.Right, wrect.Bottom);
			g.DrawLine(light, wrect.Left, wrect.Top, wrect.Right, wrect.Top);
			g.DrawLine(dark, wrect.Left, wrect.Bottom, wrect.Right, wrect.Bottom);
			light.Dispose();
			dark.Dispose();

		}
		#endregion Win32
		#region CreateLargestFont
        /// <summary>
        /// Returns a new Font that the caller owns and must dispose, even when the base font wins.
        /// A null baseFont falls back to Control.DefaultFont.
        /// </summary>
        internal static Font CreateLargestFont(AppearanceData[] appearances, Font baseFont)
        {
			if (baseFont == null)
				baseFont = Control.DefaultFont;

			// if they didn't pass in any appearances, just return the defaut appearance font
			//
			if (appearances == null || appearances.Length == 0)
				return baseFont.Clone() as Font;

			Font[] fonts = new Font[appearances.Length];
			int fontCount = 0;

			// create a list of the unique appearances that have a font set
			//
			for (int i = 0; i < appearances.Length; i++)
			{
				AppearanceData appData = appearances[i];

				if (appData.HavePropertiesBeenSet(AppearancePropFlags.FontData))
				{
					bool duplicateEntry = false;

					// An appearance is skipped when a later one carries identical font data, so
					// only the last of each duplicate set creates a font.
					for (int j = i + 1; j < appearances.Length; j++)
					{
						AppearanceData currentData= appearances[j];

						if (currentData.HavePropertiesBeenSet(AppearancePropFlags.FontData) && !Utilities.IsFontDataDifferent(appData.FontData, currentData.FontData))
						{
							duplicateEntry = true;
							break;
						}
					}

					if (!duplicateEntry)
					{
						Font font = appData.CreateFont(baseFont);
						if (font != null)
						{
							fonts[fontCount] = font;
							fontCount++;
						}
					}
				}
			}

			// If no appearance yields a font, the result is a clone of the base font so the caller
			// never receives the shared instance.
			if (fontCount == 0)
				return baseFont.Clone() as Font;

			Font largestFont = baseFont;

			// now, loop thru the list of fonts and determine which is the largest
			//
			Graphics g = DrawUtility.GetCachedGraphics(null);

			try
			{
				// Size is compared by the area of a measured sample string, not by point size, so
				// font families with different metrics compare fairly. A tie keeps the earlier
				// candidate.
				String testString = "Wj"; // this is the standard text that we use to calculate the text height 
				Size largestSize = Size.Ceiling(g.MeasureString(testString, baseFont));
				int largestPixels = largestSize.Width * largestSize.Height;

				for ( int i = 0; i < fontCount; i++ )
				{
					Font font  = fonts[i];
					Size textSize = Size.Ceiling(g.MeasureString(testString, font));
					int pixels = textSize.Height * textSize.Width;

					if (pixels > largestPixels)
					{
						largestFont = font;
						largestPixels = pixels;
					}
				}
			}
			finally
			{
				// The finally block releases the cached graphics and disposes every losing font
				// even if measuring throws. The winner is kept because it is returned.
				if (g != null)
					DrawUtility.ReleaseCachedGraphics(g);

				// dispose any of the fonts that aren't the largest
				//
				for (int i = fontCount - 1; i >= 0; i--)
				{
					if (fonts[i] != largestFont && fonts[i] != null)
						fonts[i].Dispose();
				}
			}

			// When no candidate measured larger, the base font is cloned so the caller can dispose
			// the result.
			if (largestFont == baseFont)
				return baseFont.Clone() as Font;

			return largestFont;
		}
		#endregion CreateLargestFont
        #region IsFontDataDifferent
        /// <summary>
        /// Two nulls count as equal. Otherwise the fonts differ if the NonDefaultSettings masks
        /// differ or any compared attribute differs.
        /// </summary>
        internal static bool IsFontDataDifferent(FontData font1, FontData font2)
        {
			if (font1 == null && font2 == null)
				return false;

			if (font1 == null || font2 == null)
				return true;

			if (font1.NonDefaultSettings != font2.NonDefaultSettings)
				return true;
            
            return (font1.Bold != font2.Bold || font1.Italic != font2.Italic || font1.SizeInPoints != font2.SizeInPoints ||
					font1.Strikeout != font2.Strikeout || font1.Underline != font2.Underline || font1.Name != font2.Name);
        }
		#endregion //IsFontDataDifferent

		#region GetTabChangeType
		[Flags]
		internal enum TabManagerChangeType
		{
			/// <summary>
			/// Nothing to do.
			/// </summary>
			None				= 0,
			/// <summary>
			/// Something about the collection has changed.
			/// </summary>
			Collection			= 1,
			/// <summary>
			/// All metrics need to be recalculated.
			/// </summary>
			AllMetrics			= 2,
			/// <summary>
			/// The tab area needs to be invalidated.
			/// </summary>
			Invalidate			= 4,
			/// <summary>
			/// The font needs to be recalculated.
			/// </summary>
			Font				= 8,
		}

		/// <summary>
		/// Maps a changed property to the work the tab manager must redo. Unlisted properties map
		/// to None.
		/// </summary>
		internal static TabManagerChangeType GetTabChangeType(PropertyIds property)
		{
			switch (property)
			{
				case PropertyIds.CaptionLocation:
				case PropertyIds.TabLocation:
				case PropertyIds.TabSizing:
					return TabManagerChangeType.AllMetrics | TabManagerChangeType.Invalidate;
				case PropertyIds.ActiveTabAppearance:
				case PropertyIds.HotTrackingTabAppearance:
				case PropertyIds.TabAppearance:
				case PropertyIds.SelectedTabAppearance:
				case PropertyIds.Settings:
				case PropertyIds.DefaultPaneSettings:
				case PropertyIds.DefaultGroupSettings:
				case PropertyIds.GroupSettings:
					return TabManagerChangeType.AllMetrics | TabManagerChangeType.Invalidate | TabManagerChangeType.Font;
				case PropertyIds.TabAreaAppearance:
					return TabManagerChangeType.Invalidate;
				case PropertyIds.Text:
				case PropertyIds.TextTab:
				case PropertyIds.ChildPaneStyle:
				case PropertyIds.TabStyle:
				case PropertyIds.WindowStyle:
				case PropertyIds.Closed:
				case PropertyIds.Size:
				case PropertyIds.IsMdiChild:
				case PropertyIds.CompressUnpinnedTabs:
				case PropertyIds.UnpinnedTabStyle:
					// An individual tab change will get handled elsewhere
					//
					return TabManagerChangeType.AllMetrics | TabManagerChangeType.Invalidate;
				case PropertyIds.IsSelectedTab:
					// An individual tab change will get handled elsewhere
					//
					return TabManagerChangeType.Invalidate;
				case PropertyIds.Pinned:
					// An individual tab change will get handled elsewhere
					//
					return TabManagerChangeType.Collection | TabManagerChangeType.Invalidate;
				case PropertyIds.PinButtonBehavior:
				case PropertyIds.CloseButtonBehavior:
				case PropertyIds.ToolTipCaption:
				case PropertyIds.Panes:
				case PropertyIds.ToolTipTab:
				case PropertyIds.MdiChildIcon:
				case PropertyIds.CanDisplayAsMdiChild:
				case PropertyIds.SlidingGroupButtonStyle:
				case PropertyIds.TabWidth:
				default:
					break;
			}
			return TabManagerChangeType.None;

		}
		/// <summary>
		/// Resolves a change notification, possibly nested through Trigger, into tab manager work.
		/// A null change info means no work.
		/// </summary>
		internal static TabManagerChangeType GetTabChangeType(PropertyIds propertyChanged, PropChangeInfo propChangeInfo)
		{
			
			if (propChangeInfo == null)
				return TabManagerChangeType.None;

			if (propChangeInfo.Source is PaneSettings || 
				propChangeInfo.Source is GroupSettings || 
				propChangeInfo.Source is DockAreasCollection || 
				propChangeInfo.Source is DockablePanesCollection)
			{
				// Only PropertyIds can be mapped here; changes identified by other enum types are
				// ignored.
				if ( !(propChangeInfo.PropId is PropertyIds))
					return TabManagerChangeType.None;

				PropertyIds id = (PropertyIds)propChangeInfo.PropId;
				if (propChangeInfo.Trigger == null)
					return GetTabChangeType(id);

				// Recurses into the nested change so the innermost settings or collection change
				// decides the result.
				return GetTabChangeType(id, propChangeInfo.Trigger);
			}
			else if (propChangeInfo.Source is AppearanceBase)
			{
				// Appearance changes other than the four tab appearances are classified by the
				// owning property alone.
				switch (propertyChanged)
				{
					case PropertyIds.ActiveTabAppearance:
					case PropertyIds.HotTrackingTabAppearance:
					case PropertyIds.TabAppearance:
					case PropertyIds.SelectedTabAppearance:
						break;
					default:
						return GetTabChangeType(propertyChanged);
				}

				// Font changes affect tab text size, so they force metrics and font recalculation
				// as well as a repaint.
				if (IsFontDataChange(propChangeInfo))
					return TabManagerChangeType.AllMetrics | TabManagerChangeType.Invalidate | TabManagerChangeType.Font;

				if (propChangeInfo.PropId is Infragistics.Win.AppearancePropIds)
				{
					Infragistics.Win.AppearancePropIds appPropId = (Infragistics.Win.AppearancePropIds)propChangeInfo.PropId;
					switch (appPropId)
					{
						case AppearancePropIds.Cursor:
						case Infragistics.Win.AppearancePropIds.ForceFontCalc:
						case Infragistics.Win.AppearancePropIds.Image:
						case Infragistics.Win.AppearancePropIds.ImageBackground:
						case Infragistics.Win.AppearancePropIds.ImageBackgroundStyle:
							return TabManagerChangeType.AllMetrics | TabManagerChangeType.Invalidate;
					}
				}

				// Any other tab appearance change, such as a color, only needs a repaint.
				return TabManagerChangeType.Invalidate;
			}

			return TabManagerChangeType.None;
		}
		private static bool IsFontDataChange(PropChangeInfo propChangeInfo)
		{
			if (propChangeInfo == null)
				return false;

			if (propChangeInfo.PropId is Infragistics.Win.FontDataPropIds)
				return true;

			// Walks down the Trigger chain of nested appearance changes to find the originating
			// font change.
			if ( propChangeInfo.Source is AppearanceBase && propChangeInfo.Trigger != null)
				return IsFontDataChange(propChangeInfo.Trigger);

			if (!(propChangeInfo.PropId is AppearancePropIds))
				return false;

			AppearancePropIds id = (AppearancePropIds)propChangeInfo.PropId;

			return (id == AppearancePropIds.FontData || id == AppearancePropIds.ForceFontCalc);
		}
		#endregion //GetTabChangeType

		#region PositionDialogButtons

		internal static void PositionDialogButtons( String buttonSizeResource, Button[] buttons )
		{
			// The size comes from the resource named by the buttonSizeResource argument.
			Size buttonSize = (Size)SR.GetObject( buttonSizeResource );
			Utilities.PositionDialogButtons( buttonSize, buttons );
		}

		/// <summary>
		/// Lays the buttons out right to left in array order, ending at the right edge of the
		/// rightmost button. All of them are placed on the lowest top found among them.
		/// </summary>
		internal static void PositionDialogButtons( Size buttonSize, Button[] buttons )
		{
			if ( buttons == null || buttons.Length == 0 )
				return;

			// Get the bottom right corner of the button stack
			//
			Point origin = Point.Empty;

			foreach ( Button button in buttons )
			{
				if ( button.Right > origin.X )
					origin.X = button.Right;

				if ( button.Top > origin.Y )
					origin.Y = button.Top;
			}

			// Position the buttons by sizing them and then moving
			// the origin
			//
			int i;

			for ( i = 0; i < buttons.Length; i++ )
			{
				Button button = buttons[i];

				button.Size = buttonSize;

				// Moves the origin left by one button width before placing each button, so the
				// buttons touch edge to edge with no gap.
				origin.Offset( -buttonSize.Width, 0 );

				button.Location = origin;
			}
		}

		#endregion // PositionDialogButtons
    }
}
