#region Using directives
using System;
#endregion // Using directives

namespace Infragistics.Win.UltraWinListBar
{
	/// <summary>
	/// Used by <see cref="UltraListBar.ItemClick"/> and
	/// <see cref="UltraListBar.ItemDoubleClick"/> events.
	/// </summary>
	/// <seealso cref="UltraListBar.ItemClick"/>
	/// <seealso cref="UltraListBar.ItemDoubleClick"/>
	public class ItemEventArgs : EventArgs
	{
		/// <summary>
		/// Set once in the constructor and never changed, so handlers all see the same item.
		/// </summary>
		private Item item;

		/// <summary>
		/// Initializes a new instance of <b>ItemEventArgs</b>
		/// </summary>
		/// <param name="item">The <see cref="Item"/> object for which the
		/// event was raised.</param>
		public ItemEventArgs(Item item)
		{
			// A null item is stored as is; handlers should not assume a non-null value.
			this.item = item;
		}

		/// <summary>
		/// Returns the <see cref="UltraWinListBar.Item"/> object for which the event was raised.
		/// </summary>
		public Item Item
		{
			get
			{
				return this.item;
			}
		}
	}
}
