using System.ComponentModel;

namespace Infragistics.Win.UltraWinSchedule
{
	/// <summary>
	/// Event arguments used before the SelectedDateRanges  changes.
	/// </summary>
	public class BeforeSelectedDateRangeChangeEventArgs : CancelEventArgs
	{
		#region Private Members

		/// <summary>
		/// The proposed ranges; setting Cancel to true (inherited from CancelEventArgs) rejects
		/// them.
		/// </summary>
		private SelectedDateRanges newSelectedDateRanges = null;
        /// <summary>
        /// Fixed at construction, so handlers can only read whether the limit was crossed.
        /// </summary>
        private bool wasMaxSelectedDaysExceeded = false;
		/// <summary>
		/// This is the only writable flag here, so a handler can suppress the default message or
		/// turn it on.
		/// </summary>
		private bool displayMaxSelectedDaysErrorMsg = false;
		
		#endregion Private Members
		#region Constructor
		
		/// <summary>
		/// Initializes a new instance of the BeforeSelectedDateRangeChangeEventArgs class.
		/// </summary>
		/// <param name="newSelectedDateRanges">The object which will be changed</param>
		/// <param name="wasMaxSelectedDaysExceeded">True if max number of max selected dates was exceeded.</param>
		/// <param name="displayMaxSelectedDaysErrorMsg">True if the error message was switched on.</param>
		public BeforeSelectedDateRangeChangeEventArgs( SelectedDateRanges newSelectedDateRanges, bool wasMaxSelectedDaysExceeded, bool displayMaxSelectedDaysErrorMsg )
		{
			this.newSelectedDateRanges = newSelectedDateRanges;
			this.wasMaxSelectedDaysExceeded = wasMaxSelectedDaysExceeded;
			this.displayMaxSelectedDaysErrorMsg = displayMaxSelectedDaysErrorMsg;
		}

		#endregion Constructor
		
		#region Properties
		
		/// <summary>
		/// Returns the SelectedDateRanges which will be changed.
		/// </summary>
		public SelectedDateRanges NewSelectedDateRanges
		{
			get { return this.newSelectedDateRanges; }
		}
		
		/// <summary>
		/// Returns if maximum number of selected days was exceeded.
		/// </summary>
		public bool WasMaxSelectedDaysExceeded
		{
			get { return this.wasMaxSelectedDaysExceeded; }
		}

		/// <summary>
		/// Controls if the default error message should displayed.
		/// </summary>
		public bool DisplayMaxSelectedDaysErrorMsg
		{
			get { return this.displayMaxSelectedDaysErrorMsg; }
			// The value set by the handler is what the raiser reads back after the event returns.
			set { this.displayMaxSelectedDaysErrorMsg = value; }
		}

		#endregion Properties
	}
}
