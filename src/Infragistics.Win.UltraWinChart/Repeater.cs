/*
 * Calls a delegate over and over on a Windows Forms timer whose interval is recomputed on each
 * tick from the time since repeating started. The delay object must be set before Repeating is
 * switched on, or the timer never starts.
 */
using System;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinChart
{
	public class Repeater : IRepeat, IDisposable
	{
		private Timer timer;

		object[] param = null;

		ICalculateDelay delay;

		DateTime then;

		Delegate function;

		public Repeater()
		{
			timer = new Timer();
			// Starts with the largest interval so nothing fires before Repeating sets a real one.
			timer.Interval = int.MaxValue;
			timer.Tick += new EventHandler(RepeatingHandler);
		}

		public void Dispose()
		{
			if (timer != null)
				timer.Dispose();
		}

		private void RepeatingHandler(object sender, EventArgs e)
		{
			// For each tick the next interval comes from the delay object before the delegate
			// runs; with ExpDecay, one second in gives 100·e^-1, about 36 ms.
			TimeSpan elapsedTime = DateTime.Now.Subtract(then);

			if (delay != null)
				timer.Interval = delay.GetDelay(elapsedTime.TotalMilliseconds);
		
			if (function != null)
				function.DynamicInvoke(param);
		}

		public bool Repeating
		{
			get
			{
				return timer.Enabled;
			}
			set
			{
				if (value)//This means that repeating true
				{
					if (delay != null)
					{
						// The first interval is the delay at zero elapsed time, and the start time
						// is reset on each start; the timer requires an interval of at least 1.
						timer.Interval = delay.GetDelay(0);
						then = DateTime.Now;
						timer.Start();
					}
				}
				else //Stop Repeating
				{
					timer.Stop();
				}
			}
		}

		public Delegate Function
		{
			get
			{
				return function;
			}
			set
			{
				function = value;
			}
		}

		public object[] Parameters
		{
			get
			{
				return param;
			}
			set
			{
				param = value;
			}
		}

		public ICalculateDelay DelayClass
		{
			get
			{
				return delay;
			}
			set
			{
				delay = value;
			}
		}
	}
}
