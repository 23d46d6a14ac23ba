using System.ComponentModel;

namespace Infragistics.Win.UltraWinSchedule
{
	/// <summary>
	/// Event arguments for Cancel-able before UltraCalendarData events.
	/// This will raise the events that will be responded to by UltraCalendarInfo before the
	/// events are raised back on the UltraCalendarData object.
	/// </summary>
	public class CancelableNoteEventArgs : CancelEventArgs
	{
		#region Private Members
		
		/// <summary>
		/// The note is paired with the Cancel flag inherited from CancelEventArgs.
		/// </summary>
		private Note note = null;
	
		#endregion Private Members

		#region Constructor
		
		/// <summary>
		/// Constructor.
		/// <param name="note">The note that is associated with this event.</param>
		/// </summary>
		public CancelableNoteEventArgs( Note note )
		{
			// Stored without a null check, so handlers should not assume Note is non-null.
			this.note = note;
		}
		
		#endregion Constructor

		#region Public Properties

		/// <summary>
		/// The note described by this event.
		/// </summary>
		public Note Note
		{ 
			get
			{
				// This is the same instance passed to the constructor, so handler changes act on
				// that object.
				return this.note;
			}
		}

		#endregion Public Properties
	}
}
