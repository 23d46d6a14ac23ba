#region Using directives

using System;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing;
using System.Security;
using System.Security.Permissions;
using System.Threading;
using System.Windows.Forms;
using System.Windows.Forms.Design;

using Infragistics.Win;
using Infragistics.Win.Design;
using Infragistics.Win.IGControls;
using Infragistics.Win.UltraWinDock.Design;
using Infragistics.Win.UltraWinTabs;
using Infragistics.Shared;

#endregion // Using directives

namespace Infragistics.Win.UltraWinDock
{
	public partial class UltraDockManager :
		UltraComponentControlManagerBase, 
		IUltraLicensedComponent,
		Infragistics.Win.IImageListProvider
	{
		#region Internal Properties

		private void OnMenuPopup( object sender, EventArgs e )
		{
			// The mouse position is read when the popup opens, in screen coordinates, and
			// converted to the source control's client space further down.
			Point mp = Control.MousePosition;

			Control sourceControl = this.ContextMenu.SourceControl;
			// Items are rebuilt on every popup because they depend on the control and the element
			// under the mouse; clearing first also leaves an empty menu for every early return
			// below.
			this.ContextMenu.MenuItems.Clear( );

			// It can be null since we have dereferencing popuop menus when 
			// unpinning or floating a pane.
			//
			if ( null == sourceControl || sourceControl.IsDisposed )
				return;

			// An MDI child form always gets the three items and never the auto-hide item; its
			// Dockable item is left enabled and unchecked here.
			if ( sourceControl is MdiChildFormBase )
			{
				DockableControlPane pane = ( (MdiChildFormBase)sourceControl ).Pane;

				MenuItem miHide = new IGMenuItem( );
				MenuItem miFloating = new IGMenuItem( );
				MenuItem miDockable = new IGMenuItem( );
				miHide.Text = SR.GetString( "ContextMenuHide" );
				miFloating.Text = SR.GetString( "ContextMenuFloating" );
				miDockable.Text = SR.GetString( "ContextMenuDockable" );

				miHide.Click += this.MenuItemClickHandler;
				miFloating.Click += this.MenuItemClickHandler;
				miDockable.Click += this.MenuItemClickHandler;

				miHide.Tag = new MenuItemInfo( pane, MenuItemAction.Hide );
				miFloating.Tag = new MenuItemInfo( pane, MenuItemAction.Float );
				miDockable.Tag = new MenuItemInfo( pane, MenuItemAction.MdiChild );

				miHide.Enabled = pane.IsButtonEnabled( PaneButton.Close );
				miFloating.Enabled = DefaultableBoolean.True == pane.SettingsResolved.AllowFloating;

				this.ContextMenu.MenuItems.AddRange( new MenuItem[] { miHide, miFloating, miDockable } );
				return;
			}

			// If the mouse is over a child control of the source control then
			// there is no popup menu to show.
			//
			mp = sourceControl.PointToClient( mp );
			// Only a point inside the client area is tested for a child control; clicks outside it
			// fall through to the per-control menus.
			bool containsPoint = sourceControl.ClientRectangle.Contains( mp );
			if ( containsPoint )
			{
				try 
				{
					// The assert lets GetChildAtPoint run in partial trust; if it throws
					// SecurityException the child test is skipped and the menu is still built. On
					// the early return the assert is left in place until this frame exits.
					new UIPermission( UIPermissionWindow.AllWindows ).Assert( );
					if ( null != sourceControl.GetChildAtPoint( mp ) )
						return;

					CodeAccessPermission.RevertAssert( );
				}
				catch ( SecurityException )
				{
				}
			}

			if ( sourceControl is UnpinnedTabArea )
			{
				UnpinnedTabArea unpinArea = (UnpinnedTabArea)sourceControl;
				// One item per unpinned tab across all tab groups; choosing it activates that
				// pane. A tab that is not a DockablePaneBase still gets an item, with a null pane
				// in its Tag.
				foreach ( TabManagerBase unpinMgr in unpinArea.TabGroups )
				{
					foreach ( ITabItem tabItem in unpinMgr.Tabs )
					{
						DockablePaneBase pane = tabItem as DockablePaneBase;
						
						MenuItem miTabItem = new IGMenuItem( );
						miTabItem.Text = tabItem.Text;
						miTabItem.Tag = new MenuItemInfo( pane, MenuItemAction.Activate );

						miTabItem.Click += this.MenuItemClickHandler;

						this.ContextMenu.MenuItems.Add( miTabItem );
					}
				}
				return;
			}

			if ( sourceControl is WindowDockingArea ||
				sourceControl is DockableWindow )
			{
				UIElement element = 
					( (IUltraControlElement)sourceControl ).MainUIElement.ElementFromPoint( mp );

				if ( null == element )
					return;

				// Shortcut for splitters.
				//
				if ( element is PaneSplitterUIElementBase )
					return;

				DockablePaneBase pane = element.GetContext( typeof( DockablePaneBase ) ) as DockablePaneBase;
				if ( null == pane )
					return;

				// If this is a tab then bring up the popup menu for the tabs tool window pane
				// rather than the group.
				//
				TabRowUIElement tabRow = element.GetAncestor( typeof( TabRowUIElement ) ) as TabRowUIElement;
				// Inside a tab row of a group, the menu acts on the group's selected tab pane
				// rather than the group itself.
				if ( null != tabRow && pane is DockableGroupPane )
				{
					DockableGroupPane gpane = (DockableGroupPane)pane;
					pane = gpane.SelectedTabPane;
				}

				MenuItem miHide = new IGMenuItem( );
				MenuItem miFloating = new IGMenuItem( );
				MenuItem miDockable = null;

				bool isFloating = pane.DockedState == DockedState.Floating;

				miHide.Text = SR.GetString( "ContextMenuHide" );
				miFloating.Text = SR.GetString( "ContextMenuFloating" );

				miHide.Click += this.MenuItemClickHandler;
				miFloating.Click += this.MenuItemClickHandler;

				miHide.Tag = new MenuItemInfo( pane, MenuItemAction.Hide );
				miFloating.Tag = new MenuItemInfo( pane, MenuItemAction.Float );

				// The Dockable item is added before Hide and Floating so it appears first; it is
				// checked because the pane is currently docked rather than an MDI child.
				if ( this.CanCreateMdiChildForms && pane is DockableControlPane )
				{
					miDockable = new IGMenuItem( );
					miDockable.Text = SR.GetString( "ContextMenuDockable" );
					miDockable.Click += this.MenuItemClickHandler;
					miDockable.Tag = new MenuItemInfo( pane, MenuItemAction.MdiChild );
					miDockable.Checked = true;

					if ( pane.IsUnpinned )
						miDockable.Enabled = false;

					this.ContextMenu.MenuItems.Add( miDockable );
				}

				// While a pane is unpinned, Hide and Floating are always disabled whatever its
				// settings say.
				if ( pane.IsUnpinned )
				{
					miHide.Enabled = false;
					miFloating.Enabled = false;
				}
				else
				{
					miHide.Enabled = pane.IsButtonEnabled( PaneButton.Close );
					// A floating pane keeps Floating at its default enabled state so the checked
					// item can be used to dock it again.
					if ( !isFloating )
						miFloating.Enabled = DefaultableBoolean.True == pane.SettingsResolved.AllowFloating;
				}

				miFloating.Checked = isFloating;

				// Auto-hide is offered only for non-floating panes and only when pin buttons are
				// shown.
				if ( ! isFloating && this.ShowPinButton )
				{
					MenuItem miAutoHide = new IGMenuItem( );
					miAutoHide.Text = SR.GetString( "ContextMenuAutoHide" );
                    
					miAutoHide.Click += this.MenuItemClickHandler;

					miAutoHide.Tag = new MenuItemInfo( pane, MenuItemAction.AutoHide );

					// Check it if the pane is currently unpinned (auto hidden)
					miAutoHide.Checked = pane.IsUnpinned;

					// check the pin pane button state 
					miAutoHide.Enabled = pane.IsButtonEnabled( PaneButton.Pin );

					this.ContextMenu.MenuItems.AddRange( new MenuItem[] { miHide, miFloating, miAutoHide } );
				}
				else
				{
					this.ContextMenu.MenuItems.AddRange( new MenuItem[] { miHide, miFloating } );
				}

				return;
			}
		}
    
		/// <summary>
		/// Called when a property value has changed.
		/// </summary>
		/// <param name="e">PropertyChangedEventArgs</param>
		protected override void OnPropertyChanged(Infragistics.Win.PropertyChangedEventArgs e)
		{
			// don't allow properties to be set while reading the layout info from the
            // designer file...
            if (this.IsDesignMode && this.initializingComponent)
				return;

			// don't allow properties to be set while this is disposing
			if (this.IsDisposing)
				return;

			// don't fire OnProperty changed when deserializing from a stream
			if (this.isLoadingFromStream)
				return;

			// Changes are forwarded only when not loading from the designer, not disposing and not
			// loading from a stream.
			base.OnPropertyChanged(e);
		}
    
		#endregion Internal Properties

		#region Internal

		/// <summary>
		/// Without a host control there is no client space to map from, so the rectangle comes back
		/// unchanged.
		/// </summary>
		internal Rectangle RectangleToScreen( Rectangle rect ) 
		{
			if ( null == this.HostControl )
				return rect;

			return this.HostControl.RectangleToScreen( rect );
		}

		/// <summary>
		/// Same rule as RectangleToScreen: no host control means the rectangle is returned as
		/// given.
		/// </summary>
		internal Rectangle RectangleToClient( Rectangle rect ) 
		{
			if ( null == this.HostControl )
				return rect;

			return this.HostControl.RectangleToClient( rect );
		}
    
		#endregion Internal

		#region Debugging

		[System.Diagnostics.Conditional("DEBUG")]
		internal static void LogEvent(string message)
		{						
			
		}

		#endregion Debugging

		#region Mnemonics

		/// <summary>
		/// Processes a dialog character.
		/// </summary>
		/// <param name="charCode">The character to process.</param>
		/// <param name="control">Control instance</param>
		/// <returns>True if Ehe character was processed as a mnemonic by the control; otherwise, false.</returns>
		protected internal virtual bool ProcessMnemonic( char charCode, Control control )
		{
			// Don't process mnemonics on invisible controls
			if ( control == null || !control.Visible )
				return false;

			// Should consider the visibility of the control as well as the
			// visibility of the dockmanager.
			//
			if (false == this.Enabled || false == this.Visible)
				return false;

			// The auto-hide control covers all sliding panes, so every unpinned control pane is
			// searched; the first one whose mnemonic matches handles it.
			if ( control is AutoHideControl )
			{
				DockableControlPaneEnumerator enumerator = this.ControlPanes.GetEnumerator( );
				
				while ( enumerator.MoveNext( ) )
				{
					DockableControlPane pane = enumerator.Current;
					
					if ( pane.IsUnpinned && pane.IsMnemonic( charCode ) )
						return pane.ProcessMnemonic( charCode );										
				}
			}
			else if ( control is DockableWindow )
			{
				DockableWindow dw = (DockableWindow)control;
				DockablePaneBase pane = dw.Pane;
				if ( null == pane )
					return false;

				return pane.ProcessMnemonic( charCode );
			}
			else if ( control is UnpinnedTabArea )
			{
				UnpinnedTabArea unpinArea = (UnpinnedTabArea)control;
				foreach ( TabManagerBase unpinMgr in unpinArea.TabGroups )
				{
					foreach ( ITabItem tabItem in unpinMgr.Tabs )
					{
						DockablePaneBase pane = tabItem as DockablePaneBase;
						if ( null != pane )
						{
							if ( pane.IsMnemonic( charCode ) )
								return pane.ProcessMnemonic( charCode );
						}
					}
				}
			}
			else if ( control is WindowDockingArea )
			{
				WindowDockingArea wdarea = (WindowDockingArea)control;
				// A docking area's root pane is a group; its nested panes are searched before the
				// group itself.
				return this.ProcessMnemonic( charCode, (DockableGroupPane)wdarea.Pane );
			}

			return false;
		}

		/// <summary>
		/// Processes mnemonics on tool window panes of tool window tab group.
		/// </summary>
		/// <param name="charCode">Mnemonic character to process.</param>
		/// <param name="group">Tab group.</param>
		/// <returns>True if character was processed.</returns>
		private bool ProcessMnemonic( char charCode, DockableGroupPane group )
		{
			if ( null == group )
				return false;

			foreach ( DockablePaneBase pane in group.Panes )
			{
				// Nested groups are searched depth first; when a nested group does not consume the
				// character, its own IsMnemonic is then tested as an ordinary pane.
				if ( pane is DockableGroupPane && this.ProcessMnemonic( charCode, (DockableGroupPane)pane ) )
				{
					return true;
				}
				else if ( pane.IsMnemonic( charCode ) )
				{
					return pane.ProcessMnemonic( charCode );
				}
			}
			
			// The group gets the character only when none of its child panes handled it.
			return group.ProcessMnemonic( charCode );
		}

		#endregion Mnemonics

		#region Allow Drop

		/// <summary>
		/// When not yet initialized this does nothing; the value is applied once the dock manager
		/// is initialized, since floating windows must be initialized before their AllowDrop can be
		/// set.
		/// </summary>
		private void InitializeAllowDrop( bool value )
		{
			// If dock manager has not been initialized then we will 
			// process AllowDrop when the dock manager gets initialized.
			// Note: Initializing AllowDrop on floating windows require
			//	that floating window is initialized.
			
			if ( !this.IsInitialized )
				return;

			// Setting AllowDrop registers OLE drag and drop, which requires a single-threaded
			// apartment thread.
			if ( !this.CanSetAllowDrop )
				return;

			try 
			{
				// The clipboard demand fails in partial trust; then AllowDrop is left as it is on
				// every control rather than raising an error.
				UIPermission clipPerm = new UIPermission( UIPermissionClipboard.AllClipboard );
				clipPerm.Demand( );

				foreach ( UnpinnedTabArea area in this.UnpinnedTabAreas )
					area.AllowDrop = value;
  
				foreach ( WindowDockingArea area in this.WindowDockingAreas )
					area.AllowDrop = value;

				foreach ( DockableWindow dw in this.DockableWindows )
					dw.AllowDrop = value;
	
				foreach ( FloatingWindowContainer fwc in this.FloatingWindows )
					fwc.AllowDrop = value;

				this.AutoHideControl.AllowDrop = value;
			}
			catch ( SecurityException )
			{

			}
		}

		private void InitializeAllowDrop( Control control, bool value )
		{
			try 
			{
				UIPermission clipPerm = new UIPermission( UIPermissionClipboard.AllClipboard );
				clipPerm.Demand( );

				control.AllowDrop = value;
			}
			catch ( SecurityException )
			{

			}
		}

		private bool CanSetAllowDrop
		{
			get
			{
				return ApartmentState.STA == Thread.CurrentThread.ApartmentState;
			}
		}

		#endregion Allow Drop

		#region ProcessDragDropAction

		/// <summary>
		/// Processes a drag and drop action.
		/// </summary>
		/// <param name="control">Control that generated the drag and drop event.</param>
		/// <param name="e">EventArgs</param>
		/// <param name="action">Drag and drop action</param>
		protected internal virtual void ProcessDragDropAction( DockControlBase control,
			System.Windows.Forms.DragEventArgs e, DragDropAction action )
		{
			switch ( action )
			{
				case DragDropAction.DragLeave:
				case DragDropAction.DragDrop:
					// Clearing the cached element on leave or drop makes the next drag over the
					// same element act again instead of being filtered out as unchanged.
					this.dragOverElement = null;
					return;
			}

			// Unpinned tab area can show sliding panes when the mouse is over its tabs.
			if ( control is UnpinnedTabArea || 
				control is WindowDockingArea || 
				control is DockableWindow )
			{
				if ( null == control || control.IsDisposed || control.Disposing )
					return;

                IUltraControlElement c = control;
				if ( null == c || null == c.MainUIElement )
					return;

                ControlUIElementBase e2 = c.MainUIElement;

				Point mp = new Point( e.X, e.Y );
				mp = control.PointToClient( mp );
				UIElement element = e2.ElementFromPoint( mp );
				// Drag-over fires repeatedly while the mouse is still; acting only when the
				// element under the mouse changes keeps the flyout or tab from being re-triggered
				// on every event.
				if ( element == this.dragOverElement )
					return;

				// The element is cached before the null test, so moving onto empty space also
				// resets the cache and a later return to the same tab is treated as new.
				this.dragOverElement = element;
				if ( null == element )
					return;

				// If the mouse is not over a tab item and not over a sliding area then
				// there is nothing to do.
				//
				if ( null == element.GetAncestor( typeof( TabItemButtonUIElement ) ) &&
					null == element.GetAncestor( typeof( TabItemUIElement ) ) &&
					null == element.GetAncestor( typeof( Infragistics.Win.UltraWinDock.PaneSlidingGroupUIElement ) ) )
					return;
                
				DockablePaneBase pane = element.GetContext( typeof( DockablePaneBase ), true ) as DockablePaneBase;
				if ( null == pane )
					return;

				// If the pane is a sliding tool window pane then make the 
				// slide panel show the sliding pane.
				//
				if ( pane.IsUnpinned && pane is DockableControlPane )
				{
					// An auto-hidden control pane has no tab to select, so hovering a drag over
					// its tab slides it out instead.
					this.ShowFlyoutPane( (DockableControlPane)pane, false, true, DefaultableBoolean.False );
				}
				else
				{
					pane.IsSelectedTab = true;
				}
			}
		}

		#endregion ProcessDragDropAction

		internal Font CreateMetricsFont( TabManagerBase tabManager )
		{
            // The host control can be null here
            if (this.HostControl == null)
                return null;

			int nTabs = tabManager.Tabs.Count;
			// Four states are measured: normal, selected and active, hot, and all three together,
			// so the font chosen fits the tab in any state.
			TabState[] tabStates = { TabState.None, TabState.Selected | TabState.Active, TabState.Hot, TabState.Selected | TabState.Active | TabState.Hot };
			int nTabStates = tabStates.Length;

			// One slot per tab per state; for example 3 tabs give 3 * 4 = 12 slots, with tab i,
			// state j at index i * 4 + j.
			AppearanceData[] appDatas = new AppearanceData[ nTabs * nTabStates ];

			// Create appearance data for all the combination of tabs in the group panes that
			// are hot, selected and normal.
			//
			for ( int i = 0; i < nTabs; i++ )
			{
				DockablePaneBase tabPane = tabManager.Tabs[i] as DockablePaneBase;
				for ( int j = 0; j < nTabStates; j++ )
				{
					int appDataIndex = i * nTabStates + j;

					appDatas[ appDataIndex ] = new AppearanceData( );

					// A tab that is not a DockablePaneBase keeps an empty appearance and so adds
					// no font data.
					if ( null != tabPane )
					{
						AppearancePropFlags requestedProps = AppearancePropFlags.FontData;
						tabPane.SettingsResolved.ResolveTabAppearance( 
							ref appDatas[ appDataIndex ], ref requestedProps, tabStates[j], false );
					}
				}
			}

			// Get the largest font out of all these tab states.
			//
			return Utilities.CreateLargestFont( appDatas, this.HostControl.Font );
		}

		private void DirtyTabManagers( Utilities.TabManagerChangeType changeType )
		{
			// Dock areas dirty their own tab managers; unpinned tab managers live in the unpinned
			// tab areas and are dirtied separately.
			foreach ( DockAreaPane area in this.DockAreas )
				area.DirtyTabInfo( changeType, true );

			this.DirtyUnpinnedTabManagers( changeType );
		}

		private void DirtyUnpinnedTabManagers( Utilities.TabManagerChangeType changeType )
		{
			// UnpinnedTabAreas can be null, and individual entries can be null too, so both are
			// checked.
			if ( null == this.UnpinnedTabAreas )
				return;

			foreach ( UnpinnedTabArea area in this.UnpinnedTabAreas )
			{
				if ( null != area )
				{
					foreach ( UnpinnedTabManager tm in area.TabGroups )
						tm.DirtyTabInfo( changeType );
				}
			}
		}

		#region Event handlers

		/// <summary>
		/// Occurs before a pane's dock state is toggled.
		/// </summary>
		/// <remarks>
		/// <seealso cref="AfterToggleDockState"/>
		/// </remarks>
		[LocalizedDescription("LD_UltraDockManager_E_BeforeToggleDockState")]
		[LocalizedCategory("LC_Layout")]
		public event CancelablePaneEventHandler BeforeToggleDockState
		{
			add { base.Events.AddHandler(EventBeforeToggleDockState, value); }
			remove { base.Events.RemoveHandler(EventBeforeToggleDockState, value); }
		}


		/// <summary>
		/// Occurs after a pane's dock state has been toggled.
		/// </summary>
		/// <remarks>
		/// <seealso cref="BeforeToggleDockState"/>
		/// </remarks>
		[LocalizedDescription("LD_UltraDockManager_E_AfterToggleDockState")]
		[LocalizedCategory("LC_Layout")]
		public event PaneEventHandler AfterToggleDockState
		{
			add { base.Events.AddHandler(EventAfterToggleDockState, value); }
			remove { base.Events.RemoveHandler(EventAfterToggleDockState, value); }
		}	


		/// <summary>
		/// Occurs when the docking layout changes.
		/// </summary>
		[LocalizedDescription("LD_MenuItemInfo_E_AfterDockChange")]
		[LocalizedCategory("LC_Layout")]
		public event PaneEventHandler AfterDockChange
		{
			add { base.Events.AddHandler(EventAfterDockChange, value); }
			remove { base.Events.RemoveHandler(EventAfterDockChange, value); }
		}	


		/// <summary>
		/// Occurs after a pane button on a tool window is clicked.
		/// </summary>
		[LocalizedDescription("LD_MenuItemInfo_E_AfterPaneButtonClick")]
		[LocalizedCategory("LC_Behavior")]
		public event PaneButtonEventHandler AfterPaneButtonClick
		{
			add { base.Events.AddHandler(EventAfterPaneButtonClick, value); }
			remove { base.Events.RemoveHandler(EventAfterPaneButtonClick, value); }
		}	

		/// <summary>
		/// Occurs after a splitter between two adjacent tool windows is dragged.
		/// </summary>
		[LocalizedDescription("LD_MenuItemInfo_E_AfterSplitterDrag")]
		[LocalizedCategory("LC_Layout")]
		public event PanesEventHandler AfterSplitterDrag
		{
			add { base.Events.AddHandler(EventAfterSplitterDrag, value); }
			remove { base.Events.RemoveHandler(EventAfterSplitterDrag, value); }
		}	

		/// <summary>
		/// Occurs before a docking change starts.
		/// </summary>
		[LocalizedDescription("LD_MenuItemInfo_E_BeforeDockChangeStart")]
		[LocalizedCategory("LC_Layout")]
		public event CancelablePaneEventHandler BeforeDockChangeStart
		{
			add { base.Events.AddHandler(EventBeforeDockChangeStart, value); }
			remove { base.Events.RemoveHandler(EventBeforeDockChangeStart, value); }
		}	


		/// <summary>
		/// Occurs before the docking layout changes.
		/// </summary>
		[LocalizedDescription("LD_MenuItemInfo_E_BeforeDockChange")]
		[LocalizedCategory("LC_Layout")]
		public event BeforeDockChangeEventHandler BeforeDockChange
		{
			add { base.Events.AddHandler(EventBeforeDockChange, value); }
			remove { base.Events.RemoveHandler(EventBeforeDockChange, value); }
		}	

		/// <summary>
		/// Occurs before a pane button on a tool window is clicked.
		/// </summary>
		/// <remarks>
		/// <seealso cref="AfterPaneButtonClick"/>
		/// </remarks>
		[LocalizedDescription("LD_MenuItemInfo_E_BeforePaneButtonClick")]
		[LocalizedCategory("LC_Action")]
		public event CancelablePaneButtonEventHandler BeforePaneButtonClick
		{
			add { base.Events.AddHandler(EventBeforePaneButtonClick, value); }
			remove { base.Events.RemoveHandler(EventBeforePaneButtonClick, value); }
		}	

		/// <summary>
		/// Occurs before a splitter between two adjacent tool windows is dragged.
		/// </summary>
		/// <remarks>
		/// <seealso cref="AfterSplitterDrag"/>
		/// </remarks>
		[LocalizedDescription("LD_MenuItemInfo_E_BeforeSplitterDrag")]
		[LocalizedCategory("LC_Layout")]
		public event CancelablePanesEventHandler BeforeSplitterDrag
		{
			add { base.Events.AddHandler(EventBeforeSplitterDrag, value); }
			remove { base.Events.RemoveHandler(EventBeforeSplitterDrag, value); }
		}	

		/// <summary>
		/// Occurs when the user double clicks on a splitter between tool windows.
		/// </summary>
		[LocalizedDescription("LD_MenuItemInfo_E_DoubleClickSplitterBar")]
		[LocalizedCategory("LC_Action")]
		public event PanesEventHandler DoubleClickSplitterBar
		{
			add { base.Events.AddHandler(EventDoubleClickSplitterBar, value); }
			remove { base.Events.RemoveHandler(EventDoubleClickSplitterBar, value); }
		}	

		/// <summary>
		/// Occurs when a pane is initialized.
		/// </summary>
		[LocalizedDescription("LD_MenuItemInfo_E_InitializePane")]
		[LocalizedCategory("LC_Behavior")]
		public event InitializePaneEventHandler InitializePane
		{
			add { base.Events.AddHandler(EventInitializePane, value); }
			remove { base.Events.RemoveHandler(EventInitializePane, value); }
		}	

		/// <summary>
		/// Occurs when a DockableControlPane is activated.
		/// </summary>
		[LocalizedDescription("LD_MenuItemInfo_E_PaneActivate")]
		[LocalizedCategory("LC_Focus")]
		public event ControlPaneEventHandler PaneActivate
		{
			add { base.Events.AddHandler(EventPaneActivate, value); }
			remove { base.Events.RemoveHandler(EventPaneActivate, value); }
		}	

		/// <summary>
		/// Occurs when a DockableControlPane is deactivated.
		/// </summary>
		[LocalizedDescription("LD_MenuItemInfo_E_PaneDeactivate")]
		[LocalizedCategory("LC_Focus")]
		public event ControlPaneEventHandler PaneDeactivate
		{
			add { base.Events.AddHandler(EventPaneDeactivate, value); }
			remove { base.Events.RemoveHandler(EventPaneDeactivate, value); }
		}	

		#endregion Event handlers

		#region Events

		#region BeforeShowFlyout

		/// <summary>
		/// Occurs when a sliding pane is about to be shown.
		/// </summary>
		/// <remarks>
		/// <p class="body">
		/// You may cancel this event if are not interested in showing the sliding pane.
		/// </p>
		/// </remarks>
		[LocalizedDescription("LD_UltraDockManager_E_BeforeShowFlyout")]
		[LocalizedCategory("LC_Action")]
		public event CancelableControlPaneEventHandler BeforeShowFlyout
		{
			add
			{
				this.Events.AddHandler( EventBeforeShowFlyout, value );
			}
			
			remove
			{
				this.Events.RemoveHandler( EventBeforeShowFlyout, value );
			}
		}

		#endregion // BeforeShowFlyout

		#region AfterHideFlyout

		/// <summary>
		/// Occurs after a sliding pane has been closed.
		/// </summary>
		[LocalizedDescription("LD_UltraDockManager_E_AfterHideFlyout")]
		[LocalizedCategory("LC_Action")]
		public event ControlPaneEventHandler AfterHideFlyout
		{
			add
			{
				this.Events.AddHandler( EventAfterHideFlyout, value );
			}

			remove
			{
				this.Events.RemoveHandler( EventAfterHideFlyout, value );
			}
		}

		#endregion // AfterHideFlyout

		#endregion // Events 

		#region FireEvents

		internal void FireEvent( DockManagerEventIds id, EventArgs e )
		{
			// Events that are disabled or already in progress are not raised again; the
			// in-progress count set below is what guards against reentry.
			if (!this.EventManager.CanFireEvent(id))
				return;

			// Unknown ids are dropped before the counter is touched, so no count is left behind.
			if ( !Enum.IsDefined( typeof( DockManagerEventIds ), id ) )
				return;

			// The count is always decremented in the finally block, so it stays balanced even when
			// a handler throws.
			this.EventManager.IncrementInProgress( id );
			try 
			{

				// Each argument object is cast with "as"; a mismatched type becomes null, which
				// the On methods treat as an error.
				switch ( id )
				{
					#region Switch

                    case DockManagerEventIds.AfterDockChange:
						this.OnAfterDockChange( e as PaneEventArgs );
						break;
					case DockManagerEventIds.AfterPaneButtonClick:
						this.OnAfterPaneButtonClick( e as PaneButtonEventArgs );
						break;
					case DockManagerEventIds.AfterSplitterDrag:
						this.OnAfterSplitterDrag( e as PanesEventArgs );
						break;
					case DockManagerEventIds.BeforeDockChange:
						this.OnBeforeDockChange( e as BeforeDockChangeEventArgs );
						break;
					case DockManagerEventIds.BeforeDockChangeStart:
						this.OnBeforeDockChangeStart( e as CancelablePaneEventArgs );
						break;
					case DockManagerEventIds.BeforePaneButtonClick:
						this.OnBeforePaneButtonClick( e as CancelablePaneButtonEventArgs );
						break;
					case DockManagerEventIds.BeforeSplitterDrag:
						this.OnBeforeSplitterDrag( e as CancelablePanesEventArgs );
						break;
					case DockManagerEventIds.DoubleClickSplitterBar:
						this.OnDoubleClickSplitterBar( e as PanesEventArgs );
						break;
					case DockManagerEventIds.InitializePane:
						this.OnInitializePane( e as InitializePaneEventArgs );
						break;
					case DockManagerEventIds.PaneActivate:
						this.OnPaneActivate( e as ControlPaneEventArgs );
						break;
					case DockManagerEventIds.PaneDeactivate:
						this.OnPaneDeactivate( e as ControlPaneEventArgs );
						break;
					case DockManagerEventIds.BeforeToggleDockState:
						this.OnBeforeToggleDockState( e as CancelablePaneEventArgs );
						break;
					case DockManagerEventIds.AfterToggleDockState:
						this.OnAfterToggleDockState( e as PaneEventArgs );
						break;
					case DockManagerEventIds.BeforeShowFlyout:
						this.OnBeforeShowFlyout( e as CancelableControlPaneEventArgs );
						break;
					case DockManagerEventIds.AfterHideFlyout:
						this.OnAfterHideFlyout( e as ControlPaneEventArgs );
						break;

					#endregion Switch

				}
			}
			catch ( Exception ex )
			{
				// Rethrowing this way resets the exception's stack trace to this method.
				throw ex;
			}
			finally
			{
				this.EventManager.DecrementInProgress( id );
			}
		}
		
		#endregion

		#region Base Overrides

		/// <summary>
		/// Raises the MouseEnterElement event.
		/// </summary>
		/// <param name="e">UIElementEventArgs object</param>
		protected override void OnMouseEnterElement(UIElementEventArgs e)
		{
			// Call InternalMouseEnterElement regardless of whether the event is enabled or not.
			//
			this.InternalMouseEnterElement( e );
			
			if ( !this.EventManager.CanFireEvent( DockManagerEventIds.MouseEnterElement ) )
				return;

			// The null check comes after the internal call, so InternalMouseEnterElement receives
			// the argument unchecked.
			if ( e == null )
				throw new ArgumentException( SR.GetString( "LE_V2_Exception_50" ) );

			this.EventManager.IncrementInProgress( DockManagerEventIds.MouseEnterElement );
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
				this.EventManager.DecrementInProgress( DockManagerEventIds.MouseEnterElement );
			}
		}

		/// <summary>
		/// Raises the MouseLeaveElement event.
		/// </summary>
		/// <param name="e">UIElementEventArgs object</param>
		protected override void OnMouseLeaveElement(UIElementEventArgs e)
		{
			// Call InternalMouseLeaveElement regardless of whether the event is enabled or not.
			//
			this.InternalMouseLeaveElement( e );

			if ( !this.EventManager.CanFireEvent( DockManagerEventIds.MouseLeaveElement ) )
				return;

			if ( e == null )
				throw new ArgumentException( SR.GetString( "LE_V2_Exception_50" ) );

			this.EventManager.IncrementInProgress( DockManagerEventIds.MouseLeaveElement );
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
				this.EventManager.DecrementInProgress( DockManagerEventIds.MouseLeaveElement );
			}
		}

		#endregion Base Overrides

		#region Virtual methods

		/// <summary>
		/// Raises the AfterDockChange event.
		/// </summary>
		/// <param name="e">EventArgs</param>
		protected virtual void OnAfterDockChange( PaneEventArgs e )
		{
           // A null argument raises ArgumentException rather than ArgumentNullException.
           if ( e == null )
				throw new ArgumentException( SR.GetString( "LE_V2_Exception_50" ) );            

            // Handlers are stored in the component's Events list under a key, so only events that
            // have subscribers take up storage.
            PaneEventHandler eventHandler = (PaneEventHandler)this.Events[EventAfterDockChange];
			if ( null != eventHandler)
				eventHandler( this, e );
		}

		#endregion Virtual methods
	}
}
