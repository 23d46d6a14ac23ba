#region Using directives
using System;
using System.ComponentModel;
#endregion // Using directives

namespace Infragistics.Win.UltraWinListBar
{
	#region BeforeDefaultContextMenuClickArgs

	/// <summary>
	/// BeforeDefaultContextMenuClickArgs.
	/// </summary>
	public class BeforeDefaultContextMenuClickArgs : CancelEventArgs
	{
		#region Private members

		// We need to hide the context menu before we leave the react loop.
		// Because once we leave the react loop, AslChecker would downclick
		// on somewhere which would execute the sort. That is why we raise 
		// an event here to give user a chance to cancel it.
		// 
		ContextMenuAction action;

		// Renamed the property to Context as it can be either an Item, Group or
		// the control itself.
		// 
		private object context = null;

		#endregion // Private members

		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="context">Context</param>
		/// <param name="action">Action</param>
		public BeforeDefaultContextMenuClickArgs( object context, ContextMenuAction action )
		{
			// The context may be an Item, a Group or the control itself, so handlers must test its
			// type before casting.
			this.context = context;
			// Setting Cancel on these args lets a handler stop the default menu action before it
			// runs.
			this.action = action;
		}

		#region Public Properties

		/// <summary>
		/// Context
		/// </summary>
		public object Context
		{
			get
			{
				return this.context;
			}
		}

		/// <summary>
		/// Action
		/// </summary>
		public ContextMenuAction Action
		{
			get
			{
				return this.action;
			}
		}

		#endregion // Public Properties
	}

	#endregion // BeforeDefaultContextMenuClickArgs
}
