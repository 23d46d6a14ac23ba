using System;
using System.Collections;
using System.Security;
using System.Windows.Forms;
using Infragistics.Win.UltraWinDock;
using System.Security.Permissions;

namespace Infragistics.Win.UltraWinDock
{	
	/// <summary>
	/// This class tracks a control and every ancestor above it. It listens for parent changes and
	/// disposal so that ParentChainChanged can be raised when anything in the chain moves.
	/// </summary>
	internal class ControlParentManager
	{
		#region Private Members

		/// <summary>
		/// The root is pushed first and each parent after it, so the bottom of the stack is the
		/// root control and the top is its outermost ancestor.
		/// </summary>
		private System.Collections.Stack parentChain = new System.Collections.Stack( 5 );

		#endregion // Private Members

		#region Constructor

		internal ControlParentManager( Control rootControl )
		{
			Push( rootControl );
		}

		internal ControlParentManager( )
		{
		}

		#endregion // Constructor

		#region Events

		internal event ControlEventHandler ParentChainChanged;

		#endregion // Events

		#region Methods		

		#region Clear

		internal void Clear( )
		{
			// Passing null never matches a control, so every entry is popped and unhooked.
			this.Pop( null );
		}

		#endregion // Clear

		#region Initialize

		internal void Initialize( Control rootControl )
		{
			this.Clear( );

			this.Push( rootControl );
		}

		#endregion // Initialize

		#region OnParentChanged

		/// <summary>
		/// Only the part of the chain above the moved control is stale. Popping down to and
		/// including that control, then pushing it again, rebuilds the chain from its new parent
		/// upward.
		/// </summary>
		private void OnParentChanged( object sender, EventArgs e )
		{
			Control control = sender as Control;

			// Pop the top most control in the chain - all the controls in the
			// chain that below this control 
			this.Pop( control );

			// Push this control and all its parent controls back onto the stack
			this.Push( control );

			// Fire the ParentChainChanged event.
			if ( this.ParentChainChanged != null )
				this.ParentChainChanged( this, new ControlEventArgs( control ) );
		}

		#endregion // OnParentChanged

		#region Push

		/// <summary>
		/// A null control leaves the chain unchanged.
		/// </summary>
		private void Push( Control ctrl )
		{
			if ( ctrl == null )
				return;

			UIPermission blockUIPermission = new UIPermission( UIPermissionWindow.AllWindows );
			try
			{
				blockUIPermission.Assert( );
				this.PushHelper( ctrl );
			}
			catch ( SecurityException )
			{
				// If the host control is not on a UI thread then accessing control.Parent could
				// demand CheckForIllegalCrossThread security.
				//
			}
		}

		private void PushHelper( Control ctrl )
		{
			if ( ctrl == null  )
				return;

			// Handlers are hooked before the push, and Pop() unhooks them. Each entry on the stack
			// therefore holds exactly one subscription of each kind.
			ctrl.ParentChanged += new EventHandler( this.OnParentChanged );
			ctrl.Disposed += new EventHandler( this.OnParentDisposed );
			this.parentChain.Push( ctrl );

			try
			{
				UIPermission blockUIPermission = new UIPermission( UIPermissionWindow.AllWindows );
				blockUIPermission.Assert( );
				// The recursion climbs Parent until it reaches null. If a security exception is
				// raised partway up, the chain stops at the last control reached.
				this.PushHelper( ctrl.Parent );
			}
			catch ( SecurityException )
			{
				// If the host control is not on a UI thread then accessing control.Parent could
				// demand CheckForIllegalCrossThread security.
				//
			}
		}

		#endregion // Push

		#region Pop

		private void Pop( Control parent )
		{
			// The loop pops from the top and stops after removing the given control, or when the
			// stack is empty if that control is not on it.
			for ( Control ctrl = this.Pop( ); null != ctrl && !object.ReferenceEquals( ctrl, parent ); ctrl = this.Pop( ) );
		}

		private Control Pop( )
		{
			// An empty stack gives null, and that null ends the Pop(Control) loop.
			if ( this.parentChain.Count == 0 )
				return null;

			Control ctrl = this.parentChain.Pop( ) as Control;
			ctrl.ParentChanged -= new EventHandler( this.OnParentChanged );
			ctrl.Disposed -= new EventHandler( this.OnParentDisposed );
			return ctrl;
		}

		#endregion // Pop

		#region OnParentDisposed

		private void OnParentDisposed( object sender, EventArgs e )
		{
			Control ctrl = sender as Control;

			// Pop the disposed control and all controls that are in the chain
			// after it.
			//
			this.Pop( ctrl );

			// Pop the controls under the disposed control off the stack and 
			// push them back up. That will clean out disposed controls from
			// the parent chain.
			// 
			this.Push( this.Pop( ) );

			// Fire the ParentChainChanged event.
			//
			if ( this.ParentChainChanged != null )
				this.ParentChainChanged( this, new ControlEventArgs( ctrl ) );
		}

		#endregion // OnParentDisposed

		#endregion // Methods
	}
}
