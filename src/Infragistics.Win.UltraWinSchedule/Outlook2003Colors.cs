using System;
using System.Drawing;


using Infragistics.Shared;
namespace Infragistics.Win.UltraWinSchedule
{
    /// <summary>
    /// Summary description for Outlook2003Colors.
    /// </summary>
	internal class Outlook2003Colors
	{
		/// <summary>
		/// The constructor is private and every member is static, so the class is never
		/// instantiated.
		/// </summary>
		private Outlook2003Colors()
		{
		}

		#region CombineRgbColors

		/// <summary>
		/// Combines two Color objects, becoming a blend of the two with the oringinal Colors having the
		/// specified percentages
		/// </summary>
		/// <param name="color1">First Color from which the blend is made</param>
		/// <param name="percent1">How much of color1 will be in the resulting color (eg .5)</param>
		/// <param name="color2">Second Color from which the blend is made</param>
		/// <param name="percent2">How much of color2 will be in the resulting color (eg .5)</param>
		/// <returns>A Color that is the combination of the first and second parameters</returns>
		/// <remarks>It is suggested that you use percents that add up to 1 (eg .8f and .2f) in order to
		/// get optimal results (optimal meaning that the resulting color will look similar to Outlook's Colors)</remarks>
		private static Color CombineRgbColors( Color color1, decimal percent1, Color color2, decimal percent2)
		{
			// Color.Empty has R, G and B of zero and a weight of zero, so the third term adds
			// nothing and the three-colour overload does all the work.
			return CombineRgbColors( color1, percent1, color2, percent2, Color.Empty, 0 );
		}

		/// <summary>
		/// Combines three Color objects, becoming a blend of the three with the three Colors having the
		/// specified percentages
		/// </summary>
		/// <param name="color1">First Color from which the blend is made</param>
		/// <param name="percent1">How much of color1 will be in the resulting color (eg .5)</param>
		/// <param name="color2">Second Color from which the blend is made</param>
		/// <param name="percent2">How much of color2 will be in the resulting color (eg .5)</param>
		/// <param name="color3">Third Color from which the blend is made</param>
		/// <param name="percent3">How much of color3 will be in the resulting color (eg .5)</param>
		/// <returns>A Color that is the combination of the first, second and third parameters</returns>
		/// <remarks>It is suggested that you use percents that add up to 1 (eg .8f and .2f) in order to
		/// get optimal results (optimal meaning that the resulting color will look similar to Outlook's Colors)</remarks>
		private static Color CombineRgbColors( Color color1, decimal percent1, Color color2, decimal percent2, Color color3, decimal percent3)
		{
			// Each weight is clamped to 0..1, but the weights are not normalised, so weights that
			// add up to more than 1 can push a channel past 255 before the clamp below.
			if ( percent1 < 0 )
				percent1 = 0;
			else if ( percent1 > 1 )
				percent1 = 1;

			if ( percent2 < 0 )
				percent2 = 0;
			else if ( percent2 > 1 )
				percent2 = 1;

			if ( percent3 < 0 )
				percent3 = 0;
			else if ( percent3 > 1 )
				percent3 = 1;

			// The decimal product is truncated toward zero by the int cast, not rounded. Example:
			// R of 200 at .8 plus R of 100 at .2 gives 160 + 20 = 180.
			int r = (int)( (decimal)color1.R * percent1 + (decimal)color2.R * percent2 + (decimal)color3.R * percent3 );
			//Make sure we don't exceed the limits of a byte (0 - 255)
			if ( r < 0 )
				r = 0;
			else if ( r > 255 )
				r = 255;

			int g = (int)( (decimal)color1.G * percent1 + (decimal)color2.G * percent2 + (decimal)color3.G * percent3 );
			//Make sure we don't exceed the limits of a byte (0 - 255)
			if ( g < 0 )
				g = 0;
			else if ( g > 255 )
				g = 255;

			int b = (int)( (decimal)color1.B * percent1 + (decimal)color2.B * percent2 + (decimal)color3.B * percent3 );
			//Make sure we don't exceed the limits of a byte (0 - 255)
			if ( b < 0 )
				b = 0;
			else if ( b > 255 )
				b = 255;


            // FromArgb with three arguments gives an opaque colour, so any alpha on the inputs is
            // dropped.
            return Color.FromArgb(r, g, b);
		}

		#endregion CombineRgbColors

		#region Methods and Properties Specific To Themed UI

		#region CurrentThemeIndex/IsThemeActive

		internal const string SilverColorScheme = "Metallic";
		internal const string GreenColorScheme = "HomeStead";
		internal const string BlueColorScheme = "NormalColor";
		private static readonly int BLUE_THEME = 0;
		private static readonly int GREEN_THEME = 1;
		private static readonly int SILVER_THEME = 2;
		private static readonly int NO_THEME = 3;

        static Outlook2003Colors()
        {
        }

		/// <summary>
		/// The result is NO_THEME unless the application is themed, its controls are themed and a
		/// non-empty theme name is reported. Any name other than the green or silver scheme is
		/// treated as blue.
		/// </summary>
		private static int CurrentThemeIndex
		{ 
			get
			{
				if ( Infragistics.Win.XPThemes.IsAppThemed 
					&& Infragistics.Win.XPThemes.AppControlsThemeThemed 
					&& null != Infragistics.Win.XPThemes.CurrentThemeName 
					&& 0 < Infragistics.Win.XPThemes.CurrentThemeName.Length )
				{
					string colorScheme = Infragistics.Win.XPThemes.CurrentThemeName;
					if ( colorScheme == GreenColorScheme )
						return GREEN_THEME;
					else if ( colorScheme == SilverColorScheme )
						return SILVER_THEME;
					else
						return BLUE_THEME;
				}
				else
					return NO_THEME;
			}
		}

		private static bool IsThemeActive
		{ 
			get
			{
				// This reads CurrentThemeIndex fresh on every call, so a theme change shows on the
				// next paint with nothing cached.
				return NO_THEME != CurrentThemeIndex;
			}
		}

		#endregion CurrentThemeIndex/IsThemeActive

        #region WorkingHourTimeSlotBackColor

        public static Color WorkingHourTimeSlotBackColor
        {
            get
            { 
				return Color.FromArgb(255, 255, 213);
            }
        }

        #endregion WorkingHourTimeSlotBackColor

        #region NonWorkingHourTimeSlotBackColor

        public static Color NonWorkingHourTimeSlotBackColor
        {
            get
            {
				return Color.FromArgb(255, 244, 188);
            }
        }

        #endregion NonWorkingHourTimeSlotBackColor

        #region WorkingHourTimeSlotBorderColor

        public static Color WorkingHourTimeSlotBorderColor
        {
            get
            {
				return Color.FromArgb(246, 219, 162);
            }
        }

        #endregion WorkingHourTimeSlotBorderColor

        #region NonWorkingHourTimeSlotBorderColor

        public static Color NonWorkingHourTimeSlotBorderColor
        {
            get
            {
				return Color.FromArgb(234, 208, 152);
            }
        }

        #endregion NonWorkingHourTimeSlotBorderColor

		#region GetTodayHeaderBackColor2

		public static Color GetTodayHeaderBackColor2(Color backColor)
		{
			if ( IsThemeActive )
			{
				Color result = Color.FromArgb( 0xdd, 0xb0, 0x45 );

				// 255 / backColor.R is integer division, so the offset only comes in steps of 30.
				// Example: R of 128 gives 1 * 30 = 30, R of 255 gives 30, R of 100 gives 2 * 30 =
				// 60. A zero channel takes 30 so there is no divide by zero.
				double R = 0 < backColor.R ? 255 / backColor.R * 30 : 30;
				double G = 0 < backColor.G ? 255 / backColor.G * 30 : 30;
				double B = 0 < backColor.B ? 255 / backColor.B * 30 : 30;

				// Each sum is clamped to 255 before FromArgb, which throws ArgumentException for a
				// value over 255. Example: G of 0xb0 plus an offset of 90, from a G of 60, gives
				// 266, which becomes 255.
				return Color.FromArgb( (int)Math.Min( result.R + R, 255 ), 
					(int)Math.Min( result.G + G, 255 ), 
					(int)Math.Min( result.B + B, 255 ) );
			}

			return SystemColors.Control;
		}

		#endregion GetTodayHeaderBackColor2

		#region GetIntraHourTimeSlotBorderColor

		/// <summary>
		/// Known base colours map to fixed border colours. Any other colour is scaled per channel
		/// in the last branch.
		/// </summary>
		public static Color GetIntraHourTimeSlotBorderColor( Color color )
		{
			if ( 0xba == color.R &&
				0xd1 == color.G &&
				0xa2 == color.B )
			{
				return Color.FromArgb( 0xcd, 0xe4, 0xb4 );
			}
			else if ( 0x8c == color.R &&
				0xb4 == color.G &&
				0x68 == color.B )
			{
				return Color.FromArgb( 0xa8, 0xcb, 0x8a );
			}
			else if ( 0xa1 == color.R &&
				0xaf == color.G &&
				0xcc == color.B )
			{
				return Color.FromArgb( 0xc1, 0xc9, 0xdb );
			}
			else if ( 0x61 == color.R &&
				0x74 == color.G &&
				0x98 == color.B )
			{
				return Color.FromArgb( 0x80, 0x93, 0xb5 );
			}
			else if ( 0xc5 == color.R &&
				0xa3 == color.G &&
				0xab == color.B )
			{
				return Color.FromArgb( 0xda, 0xbd, 0xc7 );
			}
			else if ( 0x9c == color.R &&
				0x65 == color.G &&
				0x7a == color.B )
			{
				return Color.FromArgb( 0xb4, 0x7c, 0x95 );
			}
			else if ( 0x91 == color.R &&
				0xb6 == color.G &&
				0xad == color.B )
			{
				return Color.FromArgb( 0xae, 0xca, 0xc3 );
			}
			else if ( 0x54 == color.R &&
				0x8e == color.G &&
				0x80 == color.B )
			{
				return Color.FromArgb( 0x7b, 0xa8, 0x9c );
			}
			else if ( 0xe1 == color.R &&
				0xa6 == color.G &&
				0x76 == color.B )
			{
				return Color.FromArgb( 0xee, 0xc4, 0xa3 );
			}
			else if ( 0xca == color.R &&
				0x83 == color.G &&
				0x47 == color.B )
			{
				return Color.FromArgb( 0xeb, 0xa7, 0x71 );
			}
			else if ( 0xde == color.R &&
				0xa4 == color.G &&
				0xa6 == color.B )
			{
				return Color.FromArgb( 0xe9, 0xbb, 0xbd );
			}
			else if ( 0xb3 == color.R &&
				0x64 == color.G &&
				0x65 == color.B )
			{
				return Color.FromArgb( 0xd2, 0x81, 0x83 );
			}
			else if ( 0xac == color.R &&
				0xb5 == color.G &&
				0xa9 == color.B )
			{
				return Color.FromArgb( 0xc4, 0xcf, 0xbf );
			}
			else if ( 0x66 == color.R &&
				0x64 == color.G &&
				0x59 == color.B )
			{
				return Color.FromArgb( 0x81, 0x8a, 0x7a );
			}
			else if ( 0x54 == color.R &&
				0xcb == color.G &&
				0xcc == color.B )
			{
				return Color.FromArgb( 0x90, 0xe2, 0xe3 );
			}
			else if ( 0x00 == color.R &&
				0x97 == color.G &&
				0x99 == color.B )
			{
				return Color.FromArgb( 0x00, 0xba, 0xbb );
			}
			else if ( 0xb9 == color.R &&
				0xa9 == color.G &&
				0xd8 == color.B )
			{
				return Color.FromArgb( 0xd2, 0xc7, 0xe6 );
			}
			else if ( 0x76 == color.R &&
				0x63 == color.G &&
				0x9b == color.B )
			{
				return Color.FromArgb( 0x9b, 0x88, 0xc2 );
			}
			else if ( 0xb1 == color.R &&
				0xb1 == color.G &&
				0xb1 == color.B )
			{
				return Color.FromArgb( 0xcc, 0xcc, 0xcc );
			}
			else if ( 0x79 == color.R &&
				0x79 == color.G &&
				0x79 == color.B )
			{
				return Color.FromArgb( 0xbd, 0xbd, 0xbd );
			}
			else
			{
				// The blue channel is lifted the most and red the least. Example: a colour of
				// (100, 100, 100) becomes (103, 109, 119).
				int r = (int)( (double)( color.R * ( 1.035f ) ) );
				int g = (int)( (double)( color.G * ( 1.09f ) ) );
				int b = (int)( (double)( color.B * ( 1.19f ) ) );

				// Only the upper bound needs a clamp, because the channels start at zero or more
				// and the factors are positive.
				r = Math.Min( r, 255 );
				g = Math.Min( g, 255 );
				b = Math.Min( b, 255 );

				return Color.FromArgb( r, g, b );
			}
		}

		#endregion GetIntraHourTimeSlotBorderColor

		#region GetSelectedDayBackColor

		public static Color GetSelectedDayBackColor(bool supportThemes)
		{
			// The themed colour is used only when a theme is active and the caller also allows
			// themes. Otherwise the code falls through to the non-themed colour.
			if ( IsThemeActive )
			{
				if ( supportThemes )
					return Office2003Colors.OutlookNavPaneSelectedGroupHeaderGradientLight;
			}
			
			return Infragistics.Shared.XPItemColor.HighlightStateToolPressed;
		}

		#endregion GetSelectedDayBackColor

		#region GetMonthHeaderColor

		public static Color GetMonthHeaderColor(bool supportThemes)
		{
			if ( IsThemeActive )
			{
				if ( supportThemes )
					return Office2003Colors.DockAreaGradientDark;
			}

			return SystemColors.Control;
		}

		#endregion GetMonthHeaderColor

		#region GetTodayBorderColor

		public static Color GetTodayBorderColor(bool supportThemes)
		{
			if ( IsThemeActive )
			{
				if ( supportThemes )
					return Color.FromArgb(0xbb, 0x55, 0x03);
			}
			
			return SystemColors.Highlight;
		}

		#endregion GetTodayBorderColor

		#endregion Methods and Properties Specific To Themed UI
	}
}
