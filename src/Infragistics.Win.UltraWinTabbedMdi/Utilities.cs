#region Using directives

using System.Drawing;

using Infragistics.Win;
using Infragistics.Win.UltraWinTabs;

#endregion Using directives

namespace Infragistics.Win.UltraWinTabbedMdi
{
	/// <summary>
	/// Utility class
	/// </summary>
	internal class Utilities
	{
		private  Utilities() {}

		/// <summary>
		/// Default, and any value without a case, falls back to Automatic.
		/// </summary>
		internal static TabScrollButtons ToTabScrollButtons( DefaultableTabScrollButtons buttons )
		{
			switch (buttons)
			{
				case DefaultableTabScrollButtons.Always:
					return TabScrollButtons.Always;
				case DefaultableTabScrollButtons.None:
					return TabScrollButtons.None;
				default:
					return TabScrollButtons.Automatic;
			}
		}

		/// <summary>
		/// Returns true if the specified property was requested and it has not already been set.
		/// </summary>
		/// <param name="appearance">AppearanceData</param>
		/// <param name="requestedProps">Requested properties</param>
		/// <param name="appearanceProperty">Property to check for</param>
		/// <returns>Return true if the specified property was requested and it has not already been set.</returns>
		internal static bool ShouldSetAppearanceProperty( ref AppearanceData appearance, ref AppearancePropFlags requestedProps, AppearancePropFlags appearanceProperty )
		{
			// if property not set on appearance, then return true if has been requested
			//
			if ( !appearance.HasPropertyBeenSet( appearanceProperty ) )
				return ( requestedProps & appearanceProperty ) == appearanceProperty;
			
			return false;
		}

		/// <summary>
		/// Returns a font the caller owns, either a clone of the base font or a newly created one,
		/// so disposing it never disposes the base font or a shared font.
		/// </summary>
		internal static Font CreateLargestFont( AppearanceData[] appearances, Font baseFont )
		{
			if (baseFont == null)
				baseFont = System.Windows.Forms.Control.DefaultFont;

			if (appearances == null || appearances.Length == 0)
				return baseFont.Clone() as Font;

			Font[] newFonts = new Font[appearances.Length];
			int newFontsCount = 0;

			// First, create all the needed fonts.
			for (int i = 0; i < appearances.Length; i++)
			{
				AppearanceData appearance = appearances[i];

				// Only consider appearances which can actually have an affect.
				if (appearance.HavePropertiesBeenSet(AppearancePropFlags.FontData | AppearancePropFlags.FontSize))
				{
					// First, we check to make sure the appearance isn't a duplicate.  Generally the
					// same appearance will be in each tab, so this is important.
					bool isDuplicate = false;
					// Only later entries are compared, so of several equal appearances only the
					// last one creates a font. For example, three tabs with identical font data
					// yield one font, not three.
					for (int j = i + 1; j < appearances.Length; j++)
					{
						AppearanceData appearance2 = appearances[j];
						if (!appearance2.HavePropertiesBeenSet(AppearancePropFlags.FontData | AppearancePropFlags.FontSize))
							continue;

						if (!IsFontDataDifferent(appearance.FontData, appearance2.FontData))
						{
							isDuplicate = true;
							break;
						}
					}

					if (!isDuplicate)
					{
						Font newFont = appearance.CreateFont(baseFont);
						if (newFont != null)
						{
							newFonts[newFontsCount] = newFont;
							newFontsCount++;
						}
					}
				}
			}

			// No new fonts?  OK.
			if (newFontsCount == 0)
				return baseFont.Clone() as Font;

			// Otherwise look for the largest;
			Font resultFont = baseFont;
			Graphics graphics = DrawUtility.GetCachedGraphics(null);
			try
			{
				string testString = "Wj"; // Use a 'W' to test for width and a 'j' for height.
				Size baseSize = Size.Ceiling(graphics.MeasureString(testString, baseFont));
				// The "largest" font is ranked by the area of the measured text. For example,
				// 20x15 gives 300, so a font only wins when its area is strictly greater.
				int largestHeight = baseSize.Width * baseSize.Height;

				for (int i = 0; i < newFontsCount; i++)
				{
					Font fnt = newFonts[i];
					Size size = Size.Ceiling(graphics.MeasureString(testString, fnt));
					int height = size.Height * size.Width;

					if (height > largestHeight)
					{
						resultFont = fnt;
						largestHeight = height;
					}
				}
			}
			finally
			{
				if (graphics != null)
					DrawUtility.ReleaseCachedGraphics(graphics);

				// Every created font except the winner is disposed here, so the only new font that
				// survives is the one returned.
				for (int i = newFontsCount - 1; i >= 0; i--)
					if (newFonts[i] != resultFont && newFonts[i] != null)
						newFonts[i].Dispose();
			}

			// Ties and smaller fonts keep the base font, which is cloned so the caller can dispose
			// the result without affecting the base font.
			if (resultFont == baseFont)
				return baseFont.Clone() as Font;

			return resultFont;
		}

		internal static bool IsFontDataDifferent(FontData font1, FontData font2)
		{
			// If they're the same, we're done
			if (font1 == null && font2 == null)
				return false;
			// One null and one non-null counts as different; two nulls count as equal.
			if (font1 == null || font2 == null)
				return true;

			// If one isn't set and one is set, we're done
			if (font1.NonDefaultSettings != font2.NonDefaultSettings)
				return true;

			// Check the props
			return font1.Bold != font2.Bold ||
				font1.Italic != font2.Italic ||
				font1.SizeInPoints != font2.SizeInPoints ||
				font1.Strikeout != font2.Strikeout ||
				font1.Underline != font2.Underline ||
				font1.Name != font2.Name;
		}

		/// <summary>
		/// Returns true if the tab orientation is vertical.
		/// </summary>
		/// <param name="tabOrientation">
		/// Orientation to compare.</param>
		internal static bool IsVerticalTabOrientation( TabOrientation tabOrientation )
		{
			// Left and right orientations are vertical; every other value, including any added
			// later, is treated as horizontal.
			switch ( tabOrientation )
			{
				case TabOrientation.LeftTop:
				case TabOrientation.LeftBottom:
				case TabOrientation.RightTop:
				case TabOrientation.RightBottom:
					return true;
			}

			return false;
		}
	}
}
