using System.ComponentModel;

namespace Infragistics.Win.UltraWinSchedule
{
	/// <summary>
	/// Event arguments used before the SelectedNotes collection changes.
	/// </summary>
	public class BeforeSelectedNotesEventArgs : CancelEventArgs
	{
		#region Private Members
		
		/// <summary>
		/// Inherits Cancel; setting it to true in a handler rejects the proposed selection.
		/// </summary>
		private SelectedNotesCollection newSelectedNotes = null;
		
		#endregion Private Members
		#region Constructor
		
		/// <summary>
		/// Initializes a new instance of the BeforeSelectedNotesEventArgs class.
		/// </summary>
		/// <param name="newSelectedNotes">The notes collection which will be changed</param>
		public BeforeSelectedNotesEventArgs( SelectedNotesCollection newSelectedNotes )
		{
			// Holds the proposed collection; the constructor does not check it for null.
			this.newSelectedNotes = newSelectedNotes;
		}
		#endregion Constructor
		
		#region Properties
		
		/// <summary>
		/// Returns the SelectedNotes collection which will be changed.
		/// </summary>
		public SelectedNotesCollection NewSelectedNotes
		{
			// The setter is absent, so handlers may inspect the proposed selection but cannot
			// replace the collection object.
			get { return this.newSelectedNotes; }
		}
		
		#endregion Properties
	}
}
