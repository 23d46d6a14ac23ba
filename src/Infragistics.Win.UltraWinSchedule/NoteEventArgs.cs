using System;

namespace Infragistics.Win.UltraWinSchedule
{
	/// <summary>
	/// Event arguments for Notification non-cancelable Note events.
	/// </summary>
	public class NoteEventArgs : EventArgs
	{
		#region Private Members
		
		private Note note = null;

		#endregion Private Members

		/// <summary>
		/// Constructor.
		/// <param name="note">The note for this event.</param>
		/// </summary>
		public NoteEventArgs( Note note )
		{
			// Stored without a null check, so handlers should not assume Note is non-null.
			this.note = note;
		}

		#region Public Properties

		/// <summary>
		/// The note described by this event.
		/// </summary>
		public Note Note
		{ 
			get
			{
				// This is the same instance passed in, not a copy.
				return this.note;
			}
		}

		#endregion Public Properties
	}
}
