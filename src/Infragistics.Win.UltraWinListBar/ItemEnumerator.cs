using Infragistics.Shared;

namespace Infragistics.Win.UltraWinListBar
{
	/// <summary>
	/// Enumerator for iterating through item collection.
	/// </summary>	
	public class ItemEnumerator : DisposableObjectEnumeratorBase
	{
		#region Constructor
		// Made the constructor internal instead of public so it doesn't show up in the intellisense.
		// 
		internal ItemEnumerator( ItemsCollection items ) : base( (DisposableObjectCollectionBase) items ) { }
		#endregion // Constructor

		#region Current

		/// <summary>
		/// Current item in the enumeration.
		/// </summary>
		public Item Current { get { return (Item)((System.Collections.IEnumerator)this).Current; } }

		#endregion // Current
	}
}
