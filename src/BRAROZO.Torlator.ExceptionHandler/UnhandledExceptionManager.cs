using System;
using System.Threading;
using System.Windows.Forms;
using BRAROZO.Torlator.Diagnostics;

namespace BRAROZO.Torlator.ExceptionHandler
{
	/// <summary>
	/// Catches the exceptions no code handles, writes each to the diagnostic log and shows it to
	/// the user (or, for a console application, writes it to the error stream).
	/// </summary>
	public sealed class UnhandledExceptionManager
	{
		private static bool consoleApp;

		private UnhandledExceptionManager()
		{
		}

		/// <summary>
		/// Hooks the handlers for the whole application. Calling it again leaves one of each hooked.
		/// </summary>
		public static void AddHandler(bool consoleApp)
		{
			UnhandledExceptionManager.consoleApp = consoleApp;
			AppDomain.CurrentDomain.UnhandledException -= new UnhandledExceptionEventHandler(OnUnhandledException);
			AppDomain.CurrentDomain.UnhandledException += new UnhandledExceptionEventHandler(OnUnhandledException);
			if(!consoleApp)
			{
				Application.ThreadException -= new ThreadExceptionEventHandler(OnThreadException);
				Application.ThreadException += new ThreadExceptionEventHandler(OnThreadException);
			}
		}

		private static void OnThreadException(object sender, ThreadExceptionEventArgs e)
		{
			HandleException(e.Exception);
		}

		private static void OnUnhandledException(object sender, UnhandledExceptionEventArgs e)
		{
			HandleException(e.ExceptionObject as Exception);
		}

		private static void HandleException(Exception ex)
		{
			if(ex == null)
				return;
			try
			{
				Logging.WriteLine(ex.ToString(), "UnhandledException", Logging.Configuration.Trace);
			}
			catch(Exception)
			{
				// A failing log must not hide the exception from the user.
			}

			if(consoleApp)
				Console.Error.WriteLine(ex.ToString());
			else
				MessageBox.Show(ex.Message + Environment.NewLine + Environment.NewLine + ex.StackTrace,
					Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error);
		}
	}
}
