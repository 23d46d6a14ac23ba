#region Using directives
using System;
#endregion

namespace Infragistics.Win.UltraWinListBar
{
	/// <summary>
	/// Used by <see cref="UltraListBar.GroupHeaderClick"/> and
	/// <see cref="UltraListBar.GroupHeaderDoubleClick"/> events.
	/// </summary>
	/// <seealso cref="UltraListBar.GroupHeaderClick"/>
	/// <seealso cref="UltraListBar.GroupHeaderDoubleClick"/>
	public class GroupEventArgs : EventArgs
	{
		/// <summary>
		/// Set once in the constructor and never changed, so handlers all see the same group.
		/// </summary>
		private Group group;

		/// <summary>
		/// Initializes a new instance of <b>GroupEventArgs</b>.
		/// </summary>
		/// <param name="group">The <see cref="Group"/> object for which the
		/// event was raised.</param>
		public GroupEventArgs(Group group)
		{
			// A null group is stored as is; handlers should not assume a non-null value.
			this.group = group;
		}

		/// <summary>
		/// Returns the <see cref="UltraWinListBar.Group"/> object for which the event was raised.
		/// </summary>
		public Group Group
		{
			get
			{
				return this.group;
			}
		}
	}
}
