#region Using directives

using System;
using System.Text;

using Infragistics.Win;
using Infragistics.Shared;

using System.Windows.Forms;
using System.ComponentModel;
using System.ComponentModel.Design;
using Infragistics.Win.Design;
using Infragistics.Win.UltraWinTabs;
using System.Reflection;
using System.Security.Permissions;
#endregion // Using directives

namespace Infragistics.Win.UltraWinTabbedMdi
{
	#region UltraTabbedMdiManager class

	/// <summary>
	/// Instances of this class can be used to easily add tabbed MDI functionality to an application.
	/// </summary>
	/// <remarks>
	/// <p class="body">Set the <see cref="UltraComponentControlBase.MdiParent"/> property to the form instance whose children should be tabbed MDI children.</p>
	/// </remarks>
	public partial class UltraTabbedMdiManager : UltraComponentControlManagerBase,
		Infragistics.Shared.IUltraLicensedComponent, IImageListProvider, ISupportInitialize,
		Infragistics.Win.UltraWinTabs.ITabbedMdiManager
	{
		#region Overrides

		/// <summary>
		/// Called when the mouse enters an element of the control.
		/// </summary>
		/// <param name="e">Event arguments.</param>
		protected override void OnMouseEnterElement( UIElementEventArgs e )
		{

			// The event manager can veto this notification, for example while the same event is
			// already in progress, so the base handler is skipped entirely in that case.
			if ( !this.EventManager.CanFireEvent( TabbedMdiEventIds.MouseEnterElement ) )
				return;

			// The null check comes after the veto so a suppressed event never throws, even for a
			// null argument.
			if ( e == null )
				throw new ArgumentException( SR.GetString( null, "LE_V2_Exception_50" ) );



			// The in-progress count is raised before the base call so that any nested attempt to
			// raise the same event sees it as running.
			this.EventManager.IncrementInProgress( TabbedMdiEventIds.MouseEnterElement );

			// The catch only rethrows; the finally is what matters, keeping the in-progress count
			// balanced even when the base handler throws.
			try
			{
				base.OnMouseEnterElement( e );
			}
			catch
			{
				throw;
			}
			finally
			{
				// Without this decrement an exception would leave the event marked as in progress,
				// and CanFireEvent could then block it from firing again.
				this.EventManager.DecrementInProgress( TabbedMdiEventIds.MouseEnterElement );
			}
		}

		/// <summary>
		/// Called after the control is no longer the element under the mouse.
		/// </summary>
		/// <param name="e">Event arguments.</param>
		protected override void OnMouseLeaveElement( UIElementEventArgs e )
		{

			// Same guard pattern as OnMouseEnterElement: a vetoed event returns quietly before the
			// argument is checked.
			if ( !this.EventManager.CanFireEvent( TabbedMdiEventIds.MouseLeaveElement ) )
				return;

			if ( e == null )
				throw new ArgumentException( SR.GetString( null, "LE_V2_Exception_50" ) );



			// Balanced by the decrement in the finally block so an exception cannot leave the
			// event counted as running.
			this.EventManager.IncrementInProgress( TabbedMdiEventIds.MouseLeaveElement );

			try
			{
				base.OnMouseLeaveElement( e );
			}
			catch
			{
				throw;
			}
			finally
			{
				this.EventManager.DecrementInProgress( TabbedMdiEventIds.MouseLeaveElement );
			}
		}

		#endregion Overrides

		/// <summary>
		/// Raises the InitializeContextMenu event
		/// </summary>
		/// <param name="e">An MdiTabContextMenuEventArgs</param>
		/// <seealso cref="InitializeContextMenu"/>
		/// <seealso cref="MdiTabContextMenuEventArgs"/>
		protected virtual void OnInitializeContextMenu( MdiTabContextMenuEventArgs e )
		{
			if ( e == null )
				throw new ArgumentNullException( SR.GetString( null, "LE_V2_Exception_30" ), SR.GetString( null, "LE_V2_Exception_49" ) );

			// Handlers are kept in the component's shared event list under a static key rather
			// than in a delegate field, so the list entry may be null when nobody subscribed.
			MdiTabContextMenuEventHandler handler = (MdiTabContextMenuEventHandler)this.Events[ UltraTabbedMdiManager.EventInitializeContextMenu ];
			if ( handler != null )
				handler( this, e );
		}

		/// <summary>
		/// Raises the InitializeTab event
		/// </summary>
		/// <param name="e">An MdiTabEventArgs</param>
		/// <seealso cref="InitializeTab"/>
		/// <seealso cref="MdiTabEventArgs"/>
		protected virtual void OnInitializeTab( MdiTabEventArgs e )
		{
			// Every On* raiser rejects a null argument, so InvokeEvent throws when the args passed
			// in are not of the type its switch casts them to.
			if ( e == null )
				throw new ArgumentNullException( SR.GetString( null, "LE_V2_Exception_30" ), SR.GetString( null, "LE_V2_Exception_50" ) );

			MdiTabEventHandler handler = ( MdiTabEventHandler )this.Events[ UltraTabbedMdiManager.EventInitializeTab ];
			if ( handler != null )
				handler( this, e );
		}

		/// <summary>
		/// Raises the InitializeTabGroup event
		/// </summary>
		/// <param name="e">An MdiTabGroupEventArgs</param>
		/// <seealso cref="InitializeTabGroup"/>
		/// <seealso cref="MdiTabGroupEventArgs"/>
		protected virtual void OnInitializeTabGroup( MdiTabGroupEventArgs e )
		{
			if ( e == null )
				throw new ArgumentNullException( SR.GetString( null, "LE_V2_Exception_30" ), SR.GetString( null, "LE_V2_Exception_51" ) );

			MdiTabGroupEventHandler handler = ( MdiTabGroupEventHandler )this.Events[ UltraTabbedMdiManager.EventInitializeTabGroup ];
			if ( handler != null )
				handler( this, e );
		}

		/// <summary>
		/// Raises the RestoreTab event
		/// </summary>
		/// <param name="e">An RestoreTabEventArgs</param>
		/// <seealso cref="RestoreTab"/>
		/// <seealso cref="RestoreTabEventArgs"/>
		protected virtual void OnRestoreTab( RestoreTabEventArgs e )
		{
			if ( e == null )
				throw new ArgumentNullException( SR.GetString( null, "LE_V2_Exception_30" ), SR.GetString( null, "LE_V2_Exception_52" ) );

			RestoreTabEventHandler handler = ( RestoreTabEventHandler )this.Events[ UltraTabbedMdiManager.EventRestoreTab ];
			if ( handler != null )
				handler( this, e );
		}

		/// <summary>
		/// Raises the TabClosing event
		/// </summary>
		/// <param name="e">A CancelableMdiTabEventArgs</param>
		/// <seealso cref="TabClosing"/>
		/// <seealso cref="CancelableMdiTabEventArgs"/>
		protected virtual void OnTabClosing( CancelableMdiTabEventArgs e )
		{
			// Handlers may set Cancel on these args; the caller reads it after this returns to
			// decide whether the close goes ahead.
			if ( e == null )
				throw new ArgumentNullException( SR.GetString( null, "LE_V2_Exception_30" ), SR.GetString( null, "LE_V2_Exception_53" ) );

			CancelableMdiTabEventHandler handler = ( CancelableMdiTabEventHandler )this.Events[ UltraTabbedMdiManager.EventTabClosing ];
			if ( handler != null )
				handler( this, e );
		}

		/// <summary>
		/// Raises the TabClosed event
		/// </summary>
		/// <param name="e">An MdiTabEventArgs</param>
		/// <seealso cref="TabClosed"/>
		/// <seealso cref="MdiTabEventArgs"/>
		protected virtual void OnTabClosed( MdiTabEventArgs e )
		{
			if ( e == null )
				throw new ArgumentNullException( SR.GetString( null, "LE_V2_Exception_30" ), SR.GetString( null, "LE_V2_Exception_50" ) );

			MdiTabEventHandler handler = ( MdiTabEventHandler )this.Events[ UltraTabbedMdiManager.EventTabClosed ];
			if ( handler != null )
				handler( this, e );
		}

		/// <summary>
		/// Raises the TabDragging event
		/// </summary>
		/// <param name="e">A CancelableMdiTabEventArgs</param>
		/// <seealso cref="TabDragging"/>
		/// <seealso cref="CancelableMdiTabEventArgs"/>
		protected virtual void OnTabDragging( CancelableMdiTabEventArgs e )
		{
			if ( e == null )
				throw new ArgumentNullException( SR.GetString( null, "LE_V2_Exception_30" ), SR.GetString( null, "LE_V2_Exception_53" ) );

			CancelableMdiTabEventHandler handler = ( CancelableMdiTabEventHandler )this.Events[ UltraTabbedMdiManager.EventTabDragging ];
			if ( handler != null )
				handler( this, e );
		}

		/// <summary>
		/// Raises the TabDropped event
		/// </summary>
		/// <param name="e">An MdiTabDroppedEventArgs</param>
		/// <seealso cref="TabDropped"/>
		/// <seealso cref="MdiTabDroppedEventArgs"/>
		protected virtual void OnTabDropped( MdiTabDroppedEventArgs e )
		{
			if ( e == null )
				throw new ArgumentNullException( SR.GetString( null, "LE_V2_Exception_30" ), SR.GetString( null, "LE_V2_Exception_54" ) );

			MdiTabDroppedEventHandler handler = ( MdiTabDroppedEventHandler )this.Events[ UltraTabbedMdiManager.EventTabDropped ];
			if ( handler != null )
				handler( this, e );
		}

		/// <summary>
		/// Raises the TabDragOver event
		/// </summary>
		/// <param name="e">An MdiTabDragOverEventArgs</param>
		/// <seealso cref="TabDragOver"/>
		/// <seealso cref="MdiTabDragOverEventArgs"/>
		protected virtual void OnTabDragOver( MdiTabDragOverEventArgs e )
		{
			if ( e == null )
				throw new ArgumentNullException( SR.GetString( null, "LE_V2_Exception_30" ), SR.GetString( null, "LE_V2_Exception_55" ) );

			MdiTabDragOverEventHandler handler = ( MdiTabDragOverEventHandler )this.Events[ UltraTabbedMdiManager.EventTabDragOver ];
			if ( handler != null )
				handler( this, e );
		}

		/// <summary>
		/// Raises the TabGroupResizing event
		/// </summary>
		/// <param name="e">An MdiTabGroupResizingEventArgs</param>
		/// <seealso cref="TabGroupResizing"/>
		/// <seealso cref="MdiTabGroupResizingEventArgs"/>
		protected virtual void OnTabGroupResizing( MdiTabGroupResizingEventArgs e )
		{
			if ( e == null )
				throw new ArgumentNullException( SR.GetString( null, "LE_V2_Exception_30" ), SR.GetString( null, "LE_V2_Exception_56" ) );

			MdiTabGroupResizingEventHandler handler = ( MdiTabGroupResizingEventHandler )this.Events[ UltraTabbedMdiManager.EventTabGroupResizing ];
			if ( handler != null )
				handler( this, e );
		}

		/// <summary>
		/// Raises the TabGroupResized event
		/// </summary>
		/// <param name="e">An MdiTabGroupResizedEventArgs</param>
		/// <seealso cref="TabGroupResized"/>
		/// <seealso cref="MdiTabGroupResizedEventArgs"/>
		protected virtual void OnTabGroupResized( MdiTabGroupResizedEventArgs e )
		{
			if ( e == null )
				throw new ArgumentNullException( SR.GetString( null, "LE_V2_Exception_30" ), SR.GetString( null, "LE_V2_Exception_57" ) );

			MdiTabGroupResizedEventHandler handler = ( MdiTabGroupResizedEventHandler )this.Events[ UltraTabbedMdiManager.EventTabGroupResized ];
			if ( handler != null )
				handler( this, e );
		}

		/// <summary>
		/// Raises the TabGroupScrolling event
		/// </summary>
		/// <param name="e">An MdiTabGroupScrollingEventArgs</param>
		/// <seealso cref="TabGroupScrolling"/>
		/// <seealso cref="MdiTabGroupScrollingEventArgs"/>
		protected virtual void OnTabGroupScrolling( MdiTabGroupScrollingEventArgs e )
		{
			if ( e == null )
				throw new ArgumentNullException( SR.GetString( null, "LE_V2_Exception_30" ), SR.GetString( null, "LE_V2_Exception_58" ) );

			MdiTabGroupScrollingEventHandler handler = ( MdiTabGroupScrollingEventHandler )this.Events[ UltraTabbedMdiManager.EventTabGroupScrolling ];
			if ( handler != null )
				handler( this, e );
		}

		/// <summary>
		/// Raises the TabGroupScrolled event
		/// </summary>
		/// <param name="e">An MdiTabGroupScrolledEventArgs</param>
		/// <seealso cref="TabGroupScrolled"/>
		/// <seealso cref="MdiTabGroupScrolledEventArgs"/>
		protected virtual void OnTabGroupScrolled( MdiTabGroupScrolledEventArgs e )
		{
			if ( e == null )
				throw new ArgumentNullException( SR.GetString( null, "LE_V2_Exception_30" ), SR.GetString( null, "LE_V2_Exception_59" ) );

			MdiTabGroupScrolledEventHandler handler = ( MdiTabGroupScrolledEventHandler )this.Events[ UltraTabbedMdiManager.EventTabGroupScrolled ];
			if ( handler != null )
				handler( this, e );
		}

		/// <summary>
		/// Raises the TabSelecting event
		/// </summary>
		/// <param name="e">An CancelableMdiTabEventArgs</param>
		/// <seealso cref="TabSelecting"/>
		/// <seealso cref="CancelableMdiTabEventArgs"/>
		protected virtual void OnTabSelecting( CancelableMdiTabEventArgs e )
		{
			// Handlers may cancel the selection through the args; this raiser only forwards them
			// and does not act on the result itself.
			if ( e == null )
				throw new ArgumentNullException( SR.GetString( null, "LE_V2_Exception_30" ), SR.GetString( null, "LE_V2_Exception_53" ) );

			CancelableMdiTabEventHandler handler = ( CancelableMdiTabEventHandler )this.Events[ UltraTabbedMdiManager.EventTabSelecting ];
			if ( handler != null )
				handler( this, e );
		}

		// TabSelected Event
		//
		/// <summary>
		/// Occurs when an MdiTab is selected.
		/// </summary>
		/// <remarks>
        /// <para class="body">
		/// A tab is selected when you click on the tab with the mouse, use the keyboard to navigate to the tab, or programatically set the SelectedTab 
		/// of a TabGroup.
        /// </para>
		/// </remarks>
		[LocalizedDescription("LD_UltraTabbedMdiManager_E_TabSelected")]
		[LocalizedCategory("LC_Appearance")]
		public event MdiTabEventHandler TabSelected
		{
			add
			{
				// Subscriptions go through the Events list with the static key, which is the same
				// key OnTabSelected reads back.
				this.Events.AddHandler( UltraTabbedMdiManager.EventTabSelected, value );
			}
			remove
			{
				this.Events.RemoveHandler( UltraTabbedMdiManager.EventTabSelected, value );
			}
		}

		/// <summary>
		/// Raises the TabSelected event
		/// </summary>
		/// <param name="e">An MdiTabEventArgs</param>
		/// <seealso cref="TabSelected"/>
		/// <seealso cref="MdiTabEventArgs"/>
		protected virtual void OnTabSelected( MdiTabEventArgs e )
		{
			if ( e == null )
				throw new ArgumentNullException( SR.GetString( null, "LE_V2_Exception_30" ), SR.GetString( null, "LE_V2_Exception_50" ) );

			MdiTabEventHandler handler = ( MdiTabEventHandler )this.Events[ UltraTabbedMdiManager.EventTabSelected ];
			if ( handler != null )
				handler( this, e );
		}

		// TabDisplayed Event
		//
		/// <summary>
		/// Occurs after an MdiChild Window is displayed.  
		/// </summary>
		/// <remarks>
        /// <para class="body">
		/// Use this event when you need to know that that MdiChild Window is now visible.
        /// </para>
        /// <para class="body">
        /// Use the TabDisplaying event when you need to act as the MdiChild is about to be displayed.
        /// </para>
		/// </remarks>
		[LocalizedDescription("LD_UltraTabbedMdiManager_E_TabDisplayed")]
		[LocalizedCategory("LC_Appearance")]
		public event MdiTabEventHandler TabDisplayed
		{
			add
			{
				this.Events.AddHandler( UltraTabbedMdiManager.EventTabDisplayed, value );
			}
			remove
			{
				this.Events.RemoveHandler( UltraTabbedMdiManager.EventTabDisplayed, value );
			}
		}

		/// <summary>
		/// Raises the TabDisplayed event
		/// </summary>
		/// <param name="e">An MdiTabEventArgs</param>
		/// <seealso cref="TabDisplayed"/>
		/// <seealso cref="MdiTabEventArgs"/>
		protected virtual void OnTabDisplayed( MdiTabEventArgs e )
		{
			if ( e == null )
				throw new ArgumentNullException( SR.GetString( null, "LE_V2_Exception_30" ), SR.GetString( null, "LE_V2_Exception_50" ) );

			MdiTabEventHandler handler = ( MdiTabEventHandler )this.Events[ UltraTabbedMdiManager.EventTabDisplayed ];
			if ( handler != null )
				handler( this, e );
		}

		// TabDisplaying Event
		//
		/// <summary>
		/// Occurs before an MdiChild Window is displayed.  
		/// </summary>
		/// <remarks>
        /// <para class="body">
		/// Use this event when you need to act as the MdiChild is about to be displayed.
        /// </para>
        /// <para class="body">
        /// Use the TabDisplayed event when you need to know that that MdiChild Window is now visible.
        /// </para>
		/// </remarks>
		[LocalizedDescription("LD_UltraTabbedMdiManager_E_TabDisplaying")]
		[LocalizedCategory("LC_Appearance")]
		public event MdiTabEventHandler TabDisplaying
		{
			add
			{
				this.Events.AddHandler( UltraTabbedMdiManager.EventTabDisplaying, value );
			}
			remove
			{
				this.Events.RemoveHandler( UltraTabbedMdiManager.EventTabDisplaying, value );
			}
		}

		/// <summary>
		/// Raises the TabDisplaying event
		/// </summary>
		/// <param name="e">An MdiTabEventArgs</param>
		/// <seealso cref="TabDisplaying"/>
		/// <seealso cref="MdiTabEventArgs"/>
		protected virtual void OnTabDisplaying( MdiTabEventArgs e )
		{
			if ( e == null )
				throw new ArgumentNullException( SR.GetString( null, "LE_V2_Exception_30" ), SR.GetString( null, "LE_V2_Exception_50" ) );

			MdiTabEventHandler handler = ( MdiTabEventHandler )this.Events[ UltraTabbedMdiManager.EventTabDisplaying ];
			if ( handler != null )
				handler( this, e );
		}

		// TabMoving Event
		//
		/// <summary>
		/// Occurs before an internal operation moves an MdiTab.  
		/// </summary>
		[LocalizedDescription("LD_UltraTabbedMdiManager_E_TabMoving")]
		[LocalizedCategory("LC_Behavior")]
		public event MdiTabMovingEventHandler TabMoving
		{
			add
			{
				this.Events.AddHandler( UltraTabbedMdiManager.EventTabMoving, value );
			}
			remove
			{
				this.Events.RemoveHandler( UltraTabbedMdiManager.EventTabMoving, value );
			}
		}

		/// <summary>
		/// Raises the TabMoving event
		/// </summary>
		/// <param name="e">An MdiTabMovingEventArgs</param>
		/// <seealso cref="TabMoving"/>
		/// <seealso cref="MdiTabMovingEventArgs"/>
		protected virtual void OnTabMoving( MdiTabMovingEventArgs e )
		{
			if ( e == null )
				throw new ArgumentNullException( SR.GetString( null, "LE_V2_Exception_30" ), SR.GetString( null, "LE_V2_Exception_60" ) );

			MdiTabMovingEventHandler handler = ( MdiTabMovingEventHandler )this.Events[ UltraTabbedMdiManager.EventTabMoving ];
			if ( handler != null )
				handler( this, e );
		}

		// TabMoved Event
		//
		/// <summary>
		/// Occurs after an internal operation moves an MdiTab.  
		/// </summary>
		[LocalizedDescription("LD_UltraTabbedMdiManager_E_TabMoved")]
		[LocalizedCategory("LC_Behavior")]
		public event MdiTabEventHandler TabMoved
		{
			add
			{
				this.Events.AddHandler( UltraTabbedMdiManager.EventTabMoved, value );
			}
			remove
			{
				this.Events.RemoveHandler( UltraTabbedMdiManager.EventTabMoved, value );
			}
		}

		/// <summary>
		/// Raises the TabMoved event
		/// </summary>
		/// <param name="e">An MdiTabEventArgs</param>
		/// <seealso cref="TabMoved"/>
		/// <seealso cref="MdiTabEventArgs"/>
		protected virtual void OnTabMoved( MdiTabEventArgs e )
		{
			if ( e == null )
				throw new ArgumentNullException( SR.GetString( null, "LE_V2_Exception_30" ), SR.GetString( null, "LE_V2_Exception_50" ) );

			MdiTabEventHandler handler = ( MdiTabEventHandler )this.Events[ UltraTabbedMdiManager.EventTabMoved ];
			if ( handler != null )
				handler( this, e );
		}

		// Splitter Dragged Event
		//
		/// <summary>
		/// Occurs after the splitter bar is moved to a new location
		/// </summary>
		[LocalizedDescription("LD_UltraTabbedMdiManager_E_SplitterDragged")]
		[LocalizedCategory("LC_Behavior")]
		public event MdiTabGroupEventHandler SplitterDragged
		{
			add
			{
				this.Events.AddHandler( UltraTabbedMdiManager.EventSplitterDragged, value );
			}
			remove
			{
				this.Events.RemoveHandler( UltraTabbedMdiManager.EventSplitterDragged, value );
			}
		}

		/// <summary>
		/// Raises the SplitterDragged event
		/// </summary>
		/// <param name="e">An MdiTabGroupEventArgs</param>
		/// <seealso cref="SplitterDragged"/>
		/// <seealso cref="MdiTabGroupEventArgs"/>
		protected virtual void OnSplitterDragged( MdiTabGroupEventArgs e )
		{
			if ( e == null )
				throw new ArgumentNullException( SR.GetString( null, "LE_V2_Exception_30" ), SR.GetString( null, "LE_V2_Exception_51" ) );

			MdiTabGroupEventHandler handler = ( MdiTabGroupEventHandler )this.Events[ UltraTabbedMdiManager.EventSplitterDragged ];
			if ( handler != null )
				handler( this, e );
		}

		// Splitter Dragging Event
		//
		/// <summary>
		/// Occurs as a user drags the splitter bar
		/// </summary>
		[LocalizedDescription("LD_UltraTabbedMdiManager_E_SplitterDragging")]
		[LocalizedCategory("LC_Behavior")]
		public event MdiSplitterDraggingEventHandler SplitterDragging
		{
			add
			{
				this.Events.AddHandler( UltraTabbedMdiManager.EventSplitterDragging, value );
			}
			remove
			{
				this.Events.RemoveHandler( UltraTabbedMdiManager.EventSplitterDragging, value );
			}
		}

		/// <summary>
		/// Raises the SplitterDragging event
		/// </summary>
		/// <param name="e">An MdiSplitterDraggingEventArgs</param>
		/// <seealso cref="SplitterDragging"/>
		/// <seealso cref="MdiSplitterDraggingEventArgs"/>
		protected virtual void OnSplitterDragging( MdiSplitterDraggingEventArgs e )
		{
			if ( e == null )
				throw new ArgumentNullException( SR.GetString( null, "LE_V2_Exception_30" ), SR.GetString( null, "LE_V2_Exception_61" ) );

			MdiSplitterDraggingEventHandler handler = ( MdiSplitterDraggingEventHandler )this.Events[ UltraTabbedMdiManager.EventSplitterDragging ];
			if ( handler != null )
				handler( this, e );
		}

		// StoreTab Event
		//
		/// <summary>
		/// Occurs whenever an existing MdiTab instance must be cached for reuse
		/// </summary>
		[LocalizedDescription("LD_UltraTabbedMdiManager_E_StoreTab")]
		[LocalizedCategory("LC_Behavior")]
		public event StoreTabEventHandler StoreTab
		{
			add
			{
				this.Events.AddHandler( UltraTabbedMdiManager.EventStoreTab, value );
			}
			remove
			{
				this.Events.RemoveHandler( UltraTabbedMdiManager.EventStoreTab, value );
			}
		}

		/// <summary>
		/// Raises the StoreTab event
		/// </summary>
		/// <param name="e">A StoreTabEventArgs</param>
		/// <seealso cref="StoreTab"/>
		/// <seealso cref="StoreTabEventArgs"/>
		protected virtual void OnStoreTab( StoreTabEventArgs e )
		{
			// Unlike the other raisers, this one builds its message from literals rather than a
			// localized resource.
			if ( e == null )
				throw new ArgumentNullException( "e", "A valid 'StoreTabEventArgs' instance must be specified." );

			StoreTabEventHandler handler = ( StoreTabEventHandler )this.Events[ UltraTabbedMdiManager.EventStoreTab ];
			if ( handler != null )
				handler( this, e );
		}

		/// <summary>
		/// Central entry point for raising a tabbed MDI event by id; each case casts the args with
		/// "as", so a mismatched type becomes null and the raiser throws.
		/// </summary>
		internal void InvokeEvent( TabbedMdiEventIds eventId, EventArgs e )
		{
			// Vetoed events return before any counting, so a blocked event leaves the in-progress
			// count unchanged.
			if ( !this.EventManager.CanFireEvent( eventId ) )
				return;

			// An undefined id is ignored rather than counted, so no increment can be left without
			// a matching decrement.
			if ( !Enum.IsDefined( typeof( TabbedMdiEventIds ), eventId ) )
				return;

			// INVOCATION OF THIS EVENT HAS STARTED
			this.EventManager.IncrementInProgress( eventId );

			try
			{
				// Ids that are defined but have no case here are counted and uncounted without
				// raising anything.
				switch ( eventId )
				{
					case TabbedMdiEventIds.InitializeContextMenu:
						this.OnInitializeContextMenu( e as MdiTabContextMenuEventArgs );
						break;
					case TabbedMdiEventIds.InitializeTab:
						this.OnInitializeTab( e as MdiTabEventArgs );
						break;
					case TabbedMdiEventIds.InitializeTabGroup:
						this.OnInitializeTabGroup( e as MdiTabGroupEventArgs );
						break;
					case TabbedMdiEventIds.RestoreTab:
						this.OnRestoreTab( e as RestoreTabEventArgs );
						break;
					case TabbedMdiEventIds.TabClosing:
						this.OnTabClosing( e as CancelableMdiTabEventArgs );
						break;
					case TabbedMdiEventIds.TabClosed:
						this.OnTabClosed( e as MdiTabEventArgs );
						break;
					case TabbedMdiEventIds.TabDragging:
						this.OnTabDragging( e as CancelableMdiTabEventArgs );
						break;
					case TabbedMdiEventIds.TabDragOver:
						this.OnTabDragOver( e as MdiTabDragOverEventArgs );
						break;
					case TabbedMdiEventIds.TabDropped:
						this.OnTabDropped( e as MdiTabDroppedEventArgs );
						break;
					case TabbedMdiEventIds.TabGroupResizing:
						this.OnTabGroupResizing( e as MdiTabGroupResizingEventArgs );
						break;
					case TabbedMdiEventIds.TabGroupResized:
						this.OnTabGroupResized( e as MdiTabGroupResizedEventArgs );
						break;
					case TabbedMdiEventIds.TabGroupScrolling:
						this.OnTabGroupScrolling( e as MdiTabGroupScrollingEventArgs );
						break;
					case TabbedMdiEventIds.TabGroupScrolled:
						this.OnTabGroupScrolled( e as MdiTabGroupScrolledEventArgs );
						break;
					case TabbedMdiEventIds.TabSelecting:
						this.OnTabSelecting( e as CancelableMdiTabEventArgs );
						break;
					case TabbedMdiEventIds.TabSelected:
						this.OnTabSelected( e as MdiTabEventArgs );
						break;
					case TabbedMdiEventIds.TabDisplayed:
						this.OnTabDisplayed( e as MdiTabEventArgs );
						break;
					case TabbedMdiEventIds.TabDisplaying:
						this.OnTabDisplaying( e as MdiTabEventArgs );
						break;
					case TabbedMdiEventIds.SplitterDragged:
						this.OnSplitterDragged( e as MdiTabGroupEventArgs );
						break;
					case TabbedMdiEventIds.SplitterDragging:
						this.OnSplitterDragging( e as MdiSplitterDraggingEventArgs );
						break;
					case TabbedMdiEventIds.TabMoving:
						this.OnTabMoving( e as MdiTabMovingEventArgs );
						break;
					case TabbedMdiEventIds.TabMoved:
						this.OnTabMoved( e as MdiTabEventArgs );
						break;
					case TabbedMdiEventIds.StoreTab:
						this.OnStoreTab( e as StoreTabEventArgs );
						break;
				}
			}
			finally
			{
				// Runs even when a handler throws, so the id is never left marked as in progress.
				this.EventManager.DecrementInProgress( eventId );
			}
		}

		#region Focus Management related code [Accessibility]

		// Type that represents a control and gives access to the protected focus notification methods of other controls.
		internal class FocusHelper : Control
		{
			internal FocusHelper() { }

			internal void ToggleFocus( Control control )
			{
				// Don't have to do anything when the control doesn't have focus.
				if ( !control.Focused )
					return;

				// We can't change the focus from the embeddable text box because it will cause it to be closed, which will cause problems
				// in logic which is expecting editing to be accepted through a call to WndProc.
				if ( control is EmbeddableTextBox )
					return;

				// Notify the control that it lost and regained focus - it's visual and not functional.
				base.InvokeLostFocus( control, EventArgs.Empty );
				// Lost is raised before got so the control ends in its focused state; focus itself
				// never moves.
				base.InvokeGotFocus( control, EventArgs.Empty );


			}
		}
		#endregion // Focus Management related code [Accessibility]

	}

	#endregion // UltraTabbedMdiManager class  
}
