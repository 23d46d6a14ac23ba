using Infragistics.Shared;

namespace Infragistics.Win.UltraWinSchedule
{
	/// <summary>
	/// Enumerator for NotesSubsetCollection.
	/// </summary>
	public class NotesSubsetEnumerator : DisposableObjectEnumeratorBase
	{
		// Constructor is internal, in the event that we need to control notes creation, etc.
		internal NotesSubsetEnumerator( NotesSubsetCollection notesSubset ) : base( notesSubset )
		{

		}

		/// <summary>
		/// Gets the current <see cref="Note"/> in the enumeration.
		/// </summary>
		public Note Current
		{
            get
            {
                // The cast throws InvalidCastException if the collection yields an item that is
                // not a Note.
                return (Note)((System.Collections.IEnumerator)this).Current;
            }
		}
	}
}
