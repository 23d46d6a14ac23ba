using System;
using System.Drawing;
using System.Drawing.Drawing2D;

namespace Infragistics.Win.UltraWinSchedule
{
	/// <summary>
	/// Draws a small analog clock bitmap for a given time. Times before noon use the face colour as
	/// the fill; later times swap the fill and hand colours.
	/// </summary>
	internal class Clock
	{
		private const int DEFAULT_SIZE = 16;
		// The size of the graph in default clock size will be 15x15.  Color var control the color for the graph
		private static Color color_am_face = System.Drawing.SystemColors.Window;
		private static Color color_am_hands = SystemColors.WindowText;

		// The size of the graph in default clock size will be 15x15.  Color var control the color for the graph
		private static Color color_am_face_selected = System.Drawing.SystemColors.Highlight;
		private static Color color_am_hands_selected = System.Drawing.SystemColors.HighlightText;
		public static Image GetClockImage( DateTime time, AppearanceData appearance )
		{
			Color	colorAmFace = color_am_face;
			Color	colorAmHands = color_am_hands;

			// Each colour falls back to the system default unless the appearance explicitly set
			// it.
			if ( appearance.HasPropertyBeenSet( AppearancePropFlags.BackColor ) == true )
				colorAmFace = appearance.BackColor;

			if ( appearance.HasPropertyBeenSet( AppearancePropFlags.ForeColor ) == true )				
				colorAmHands = appearance.ForeColor;

			return GetClockImage( time, colorAmFace, colorAmHands );
		}

		public static Image GetClockImage(DateTime time)
		{
			return GetClockImage(time, DEFAULT_SIZE, color_am_face, color_am_hands);
		}

		public static Image GetClockImage(DateTime time, bool selected)
		{
			return GetClockImage(time, DEFAULT_SIZE, selected);
		}

		public static Image GetClockImage(DateTime time, Color colorAmFace, Color colorAmHands)
		{
			return GetClockImage(time, DEFAULT_SIZE, colorAmFace, colorAmHands);
		}

		/// <summary>
		/// When selected is true, the system highlight colours replace the window colours.
		/// </summary>
		public static Image GetClockImage(DateTime time, int size, bool selected)
		{
			if ( !selected ) 
			{
				return GetClockImage(time, size, color_am_face, color_am_hands);
			}
			else
			{
				return GetClockImage(time, size, color_am_face_selected, color_am_hands_selected);
			}
		}
		/// <summary>
		/// The caller owns the returned bitmap and must dispose it.
		/// </summary>
		public static Image GetClockImage(DateTime time, int size, Color colorAmFace, Color colorAmHands)
		{
			// This uses integer division before Max: size 16 or 24 gives 1, size 32 gives 2, and
			// size 48 gives 3.
			double mRatio = Math.Max( size / DEFAULT_SIZE, 1 );
            
			// Bitmap throws when size is zero or negative.
			Bitmap bitmap =  new Bitmap( size, size );
			SolidBrush	spot = null;
			Pen			hand = null;
			Graphics G = Graphics.FromImage( bitmap );

			// Create the space controller so that it will have the right offset according to its own size.
			double   spaceController = size / 2.0 - ( ( size + 1 ) % 2 ) / 2.0;

			// Depending on the time, the color will be controlled
			if ( time.Hour < 12 )
			{
				// Before noon, the face is filled with colorAmFace and the marks use colorAmHands.
				// After noon the two colours swap roles.
				spot = Utilities.CreateSolidBrush( colorAmFace );
				hand = Utilities.CreatePen( colorAmHands );
			}
			else
			{
				spot = Utilities.CreateSolidBrush( colorAmHands );
				hand = Utilities.CreatePen( colorAmFace );
			}

			// Utilize High Quality Drawing option to ensure that image is rendered cleanly
			G.PixelOffsetMode = PixelOffsetMode.HighQuality;

			// Base Clock
			G.FillEllipse( spot, 0, 0,
				(int)( spaceController * 2 ),
				(int)( spaceController * 2 ) );
			
			// The outline always uses colorAmHands, whether the time is before or after noon.
			Pen p = Utilities.CreatePen( colorAmHands, 1 );
			G.DrawEllipse( p, 0, 0, 
				(int)( spaceController * 2 ),
				(int)( spaceController * 2 ) );

			p.Dispose();
			
			int Xcen, Ycen;
			// Truncated centre: for size 16 the centre is (7,7).
			Xcen = Ycen = (int)spaceController;

			// Shrinks the radius by one so that hour marks and hands land inside the outline.
			spaceController = spaceController - 1;


			int ii3, ii4, ii5, ii6;
			double angle;
			for ( int ii = 1; ii <= 12; ii++ )
			{
				// Each step of ii/6 times pi is 30 degrees. Sin gives x and cos gives y, and y is
				// subtracted because bitmap y grows downward, so ii=12 lands at the top.
				angle = ii / 6.0;
				ii3 = (int)( spaceController * Math.Sin( angle * Math.PI ) );
				ii4 = (int)( spaceController * Math.Cos( angle * Math.PI ) );
				// Larger clocks get short tick lines of length mRatio. At the default size, single
				// pixels are set instead.
				if ( mRatio > 1.5 )
				{
					ii5 = (int)( (spaceController - mRatio) * Math.Sin( angle * Math.PI ) );
					ii6 = (int)( (spaceController - mRatio) * Math.Cos( angle * Math.PI ) );

					G.DrawLine( hand, Xcen+ii5, Ycen-ii6, Xcen+ii3, Ycen-ii4 );
				}
				else
				{
					bitmap.SetPixel( Xcen+ii3, Ycen-ii4, hand.Color );
				}
			}

			
           
			// Minute/30 times pi maps 60 minutes to a full turn. For example, 15 minutes gives 90
			// degrees, which points right.
			angle = time.Minute / 30.0;
			// To make sure that the clock hands are still visible
			if ( mRatio < 1.5 )
			{
				// At small sizes, both centre coordinates move one pixel down and right so the
				// hands stay clear of the fill edge. Xcen takes Ycen's incremented value.
				Xcen = ++Ycen;
			}
			ii3 = (int)( spaceController * Math.Sin( angle * Math.PI ) );
			ii4 = (int)( spaceController * Math.Cos( angle * Math.PI ) );
			G.DrawLine( hand, Xcen, Ycen, Xcen+ii3, Ycen-ii4 );

			// Hour/6 uses a 24-hour hour with no minute fraction, so the hand jumps on the hour.
			// For example, 15:40 points at 3, the same as 3:40.
			angle = time.Hour / 6.0;
			// The hour hand is drawn at 70% of the minute hand's length.
			ii3 = (int)( spaceController * 0.7 * Math.Sin( angle * Math.PI ) );
			ii4 = (int)( spaceController * 0.7 * Math.Cos( angle * Math.PI ) );
			G.DrawLine( hand, Xcen, Ycen, Xcen+ii3, Ycen-ii4 );


			G.Dispose();
			spot.Dispose();
			hand.Dispose();

			return bitmap;
		}
	}
}
