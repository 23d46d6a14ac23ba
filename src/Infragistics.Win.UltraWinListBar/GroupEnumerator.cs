namespace Infragistics.Win.UltraWinListBar
{
	#region GroupEnumerator Class

	/// <summary>
	/// Enumerates the <see cref="Group"/> objects within a <see cref="GroupsCollection"/>
	/// </summary>
	public class GroupEnumerator : Infragistics.Shared.DisposableObjectEnumeratorBase
	{
		internal GroupEnumerator( GroupsCollection groups ) : base( groups ) {}

		/// <summary>
		/// Returns the current <see cref="Group"/>
		/// </summary>
		public Group Current
		{
			get { return (Group)(((System.Collections.IEnumerator)this).Current); }
		}
	}

	#endregion
}
