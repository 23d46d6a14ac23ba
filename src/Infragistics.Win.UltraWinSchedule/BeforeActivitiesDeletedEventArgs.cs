using System.ComponentModel;

namespace Infragistics.Win.UltraWinSchedule
{
	/// <summary>
	/// UltraMonthViewBase.BeforeActivitiesDeleted Event Arguments
	/// </summary>
	public class BeforeActivitiesDeletedEventArgs : System.ComponentModel.CancelEventArgs
	{
		private UltraMonthViewSingleBase control = null;
		/// <summary>
		/// Defaults to true, so users are asked about recurring-series items unless a handler sets
		/// DisplayPromptMsg to false.
		/// </summary>
		private bool displayPromptMsg = true;
		/// <summary>
		/// The constructor
		/// </summary>
		/// <param name="control">The specified UltraMonthViewSingleBase instance</param>
		public BeforeActivitiesDeletedEventArgs( UltraMonthViewSingleBase control )
		{
			// Stored as given, with no null check.
			this.control = control;
		}

		/// <summary>
		/// Indicates whether a dialog is displayed letting the end user choose 
		/// the option to delete the selected items following, preceding, or in the series.
		/// </summary>
		public bool DisplayPromptMsg
		{
			get
			{
				return displayPromptMsg;
			}
			set
			{
				displayPromptMsg = value;
			}
		}
	}
}
