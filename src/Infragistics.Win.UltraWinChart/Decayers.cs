using System;
using System.Drawing;

namespace Infragistics.Win.UltraWinChart
{
	/// <summary>
	/// Decay that controls timing of events along a line between a start and an end point
	/// </summary>
	public class LinearDecay : ICalculateDelay
	{
		private Point P1;
		private Point P2;

		/// <summary>
		/// The start point for the animation
		/// </summary>
		public Point StartDecay
		{
			get
			{
				return P1;
			}
			set
			{
				P1 = value;
			}
		}

		/// <summary>
		/// The end point for the animation
		/// </summary>
		public Point EndDecay
		{
			get
			{
				return P2;
			}
			set
			{
				P2 = value;
			}
		}

		/// <summary>
		/// Calculate the delay for the animation event based on how long the animation has been elapsing
		/// </summary>
		/// <param name="milisecondsElapsed">How long the chert has been animating in miliseconds</param>
		/// <returns>A recommend timer delay</returns>
		public int GetDelay(double milisecondsElapsed)
		{
			// int.MaxValue is returned if none of the branches below applies.
			int delaytime = int.MaxValue;

			// Before P1.X the delay stays P1.Y, and after P2.X it stays P2.Y. In between it is
			// interpolated: with P1=(0,100), P2=(1000,20) and 500 ms elapsed, 100 - 80*500/1000 =
			// 60.
			if (milisecondsElapsed < P1.X)
				delaytime = P1.Y;
			else if (milisecondsElapsed < P2.X)
				delaytime = (int)(P1.Y - ((P1.Y - P2.Y) * (milisecondsElapsed - P1.X)) / (P2.X - P1.X));
			else if(milisecondsElapsed >= P2.X)
				delaytime = P2.Y;

			return delaytime;
		}
	}

	/// <summary>
	/// Decay that controls timing of events based on the exponential function
	/// </summary>
	public class ExpDecay : ICalculateDelay
	{
		public ExpDecay()
		{
		}

		/// <summary>
		/// Calculate the delay for the animation event based on how long the animation has been elapsing
		/// </summary>
		/// <param name="milisecondsElapsed">How long the chert has been animating in miliseconds</param>
		/// <returns>A recommend timer delay</returns>
		public int GetDelay(double milisecondsElapsed)
		{
			// Starts at 100 ms and shrinks by a factor of e each second: at 1000 ms it is 36.8, so
			// 36. It reaches the floor of 10 at about 2303 ms.
			double currentTime = 100 * Math.Exp( -.001 * milisecondsElapsed );
			if ( currentTime < 10 )
				currentTime = 10;

			return (int)currentTime;
		}
	}
}
