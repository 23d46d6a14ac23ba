#region Using directives

using System;
using System.ComponentModel;
using System.Collections;
using System.Drawing;
using System.Drawing.Design;
using System.Text;
using System.Windows.Forms;

using Infragistics.Shared;
using Infragistics.Win;
using Infragistics.Win.UltraWinTabs;

#endregion // Using directives

namespace Infragistics.Win.UltraWinTabbedMdi
{
	#region UltraTabbedMdiManager class

	/// <summary>
	/// The <b>UltraTabbedMdiManager</b> component manages the tabbing and grouping of MDI forms in the application. 
	/// </summary>
	public partial class UltraTabbedMdiManager
	{
		#region Methods

		#region SplitterBar Methods

		#region CreateSplitterControl
		private void CreateSplitterControl( MdiTabGroup tabGroup )
		{
			if ( !this.Enabled )
				return;

			SplitterBarControl splitter = this.CreateSplitterBarControl( );

			if ( null == splitter )
				throw new System.ArgumentNullException( SR.GetString("LE_V2_Exception_44"));

			splitter.Visible = false;
			splitter.BorderStyle = this.SplitterBorderStyleResolved;
			splitter.Orientation = this.Orientation;
			splitter.ResolveAppearanceCallback = this.SplitterAppearanceCallback;
			
			splitter.SplitterDragging += new CancelEventHandler( this.OnSplitterBarDragging );
			splitter.SplitterDragged += new SplitterDraggedEventHandler( this.OnSplitterBarDragged );
			splitter.SplitterMove += new SplitterMoveEventHandler( this.OnSplitterBarMove );
			// The splitter is keyed by its tab group; RemoveSplitterControl and
			// GetTabGroupFromSplitter depend on that mapping.
			this.SplitterControls.Add( tabGroup, splitter  );
			this.MdiParent.Controls.Add( splitter );

			// Make sure the splitter is below its companion tab group control
			this.MdiParent.Controls.SetChildIndex( splitter, 0 );
		}
		#endregion // CreateSplitterControl

		#region RemoveSplitterControls
		private void RemoveSplitterControls( )
		{
			MdiTabGroupsCollection.MdiTabGroupEnumerator tabGroupsEnumerator = this.TabGroups.GetEnumerator();

			while ( tabGroupsEnumerator.MoveNext() )
			{					
				MdiTabGroup tabGroup = tabGroupsEnumerator.Current;
				this.RemoveSplitterControl( tabGroup );
			}
		}
		#endregion // RemoveSplitterControls

		#region RemoveSplitterControl
		private void RemoveSplitterControl( MdiTabGroup tabGroup )
		{
			SplitterBarControl splitter = this.SplitterControls[ tabGroup  ] as SplitterBarControl;

			if ( null == splitter )
				return;
				
			// Unhooking before Dispose stops the disposed splitter from raising drag events into
			// this manager.
			splitter.SplitterDragging -= new CancelEventHandler( this.OnSplitterBarDragging );
			splitter.SplitterDragged -= new SplitterDraggedEventHandler( this.OnSplitterBarDragged );
			splitter.SplitterMove -= new SplitterMoveEventHandler( this.OnSplitterBarMove );

			this.SplitterControls.Remove( tabGroup );
			splitter.Dispose( );
		}
		#endregion // RemoveSplitterControl

		#endregion // SplitterBar Methods

		#region TabGroup ControlManagement

		#region OnTabGroupControlFontChanged
		private void OnTabGroupControlFontChanged( object sender, EventArgs e )
		{
			MdiTabGroupControl tgc = sender as MdiTabGroupControl;
			if ( null != tgc && null != tgc.TabGroup )
				tgc.TabGroup.DirtyTabManager( MdiTabGroup.TabManagerChangeType.Font );
		} 
		#endregion // OnTabGroupControlFontChanged

		#region OnSplitterBarDragging
		private void OnSplitterBarDragging( object sender, System.ComponentModel.CancelEventArgs e )
		{
			SplitterBarControl splitter = sender as SplitterBarControl;
			MdiTabGroup tabGroup = this.GetTabGroupFromSplitter( splitter );

			if ( null == tabGroup )
			{
				e.Cancel = true;
				return;
			}

			MdiSplitterDraggingEventArgs splitterDraggingEventArgs = new MdiSplitterDraggingEventArgs(
				tabGroup );

			this.InvokeEvent( TabbedMdiEventIds.SplitterDragging, splitterDraggingEventArgs );

			if ( splitterDraggingEventArgs.Cancel )
				e.Cancel = true;



			// Get the minimum that the current tab group extent can be changed to.
			//
			this.minDelta = - tabGroup.ClientExtent;

			// Get the maximum that the previous tab group extent can be increased.
			//
			int tabGroupIndex = tabGroup.Index + 1;
			// The splitter belongs to the group at tabGroup.Index, and the following group gives
			// up space when it moves, so the next group's client extent caps the positive delta.
			// This indexes Index + 1, so it assumes the dragged group is not the last one.
			this.maxDelta = this.TabGroups[tabGroupIndex].ClientExtent;
		}
		#endregion // OnSplitterBarDragging

		#region OnSplitterBarDragged
		private void OnSplitterBarDragged( object sender, SplitterDraggedEventArgs e )
		{
			if ( e.Cancelled )
				return;

			SplitterBarControl splitter = sender as SplitterBarControl;
			MdiTabGroup tabGroup = this.GetTabGroupFromSplitter( splitter );

			if ( null == tabGroup )
				return;
	
			int delta;
			if ( Orientation.Horizontal == this.Orientation )
				delta = e.MousePosition.Y - e.OriginalMousePosition.Y;
			else
				delta = e.MousePosition.X - e.OriginalMousePosition.X;

			this.UpdateTabGroupExtent( tabGroup, tabGroup.Extent + delta );			

			MdiTabGroupEventArgs tabGroupEventArgs = new MdiTabGroupEventArgs( tabGroup );
			this.InvokeEvent( TabbedMdiEventIds.SplitterDragged, tabGroupEventArgs );
		}
		#endregion // OnSplitterBarDragged

		#region OnSplitterBarMove
		private void OnSplitterBarMove( object sender, SplitterMoveEventArgs e )
		{			
			bool isHorizontal = ( Orientation == Orientation.Horizontal );
			int delta;
			if ( isHorizontal )
				delta = e.MousePosition.Y - e.OriginalMousePosition.Y;
			else
				delta = e.MousePosition.X - e.OriginalMousePosition.X;
			
			// Restrict move
			//
			if ( this.minDelta > delta )
			{
				Rectangle rect = e.SplitRectangle;
				if ( isHorizontal )
					rect.Offset( 0, this.minDelta - delta );
				else
					rect.Offset( this.minDelta - delta, 0 );

				e.SplitRectangle = rect;
			}
			else if ( this.maxDelta < delta )
			{
				Rectangle rect = e.SplitRectangle;
				if ( isHorizontal )
					rect.Offset( 0, this.maxDelta - delta );
				else
					rect.Offset( this.maxDelta - delta, 0 );

				e.SplitRectangle = rect;
			}

			// Update the DragCursor
			if( this.HasSplitterAppearance )
			{
				if ( this.SplitterAppearance.HasPropertyBeenSet( AppearancePropFlags.Cursor ) )
					e.DragCursor = this.SplitterAppearance.Cursor;
			}
		}
		#endregion // OnSplitterBarMove

		#region OnTabGroupControlDragEnter
		private void OnTabGroupControlDragEnter( object sender, System.Windows.Forms.DragEventArgs e )
		{
			this.DragDropHelper.DragEnter( sender as MdiTabGroupControl, e );
		}
		#endregion // OnTabGroupControlDragEnter

		#region OnTabGroupControlDragLeave
		private void OnTabGroupControlDragLeave( object sender, System.EventArgs e )
		{
			this.DragDropHelper.DragLeave( sender as MdiTabGroupControl );
		}
		#endregion // OnTabGroupControlDragLeave

		#region OnTabGroupControlDragOver
		private void OnTabGroupControlDragOver( object sender, System.Windows.Forms.DragEventArgs e )
		{
			this.DragDropHelper.DragOver( sender as MdiTabGroupControl, e );
		}
		#endregion // OnTabGroupControlDragOver

		#region OnTabGroupControlDragDrop
		private void OnTabGroupControlDragDrop( object sender, System.Windows.Forms.DragEventArgs e )
		{
			this.DragDropHelper.DragDrop( sender as MdiTabGroupControl, e );
		}
		#endregion // OnTabGroupControlDragDrop

		#region PositionTabGroups

		private void PositionAndSizeTabGroups() 
		{

			if ( this.IsLayoutSuspendedResolved )
				return;
			// Do not perform layout logic if one of these is null.
			//
			MdiClient mdiClient = this.mdiClient;
			Form mdiParent = this.MdiParent;

			if ( null == mdiClient )
				return;

			if ( mdiClient.Disposing || mdiClient.IsDisposed )
				return;

			if ( this.invokeTabGroupResized )
			{
				this.invokeTabGroupResized = false;

				// When a resize was requested during an update, the event is raised only if the
				// group extents already add up to the available extent; otherwise extents are
				// re-initialized and this layout pass ends early.
				int remainingExtent = this.CalculateRemainingAvailableExtent( );

				// Only invoke the event if layout is current and no resizing is needed in order 
				// to meet space requirements of the individual tab groups.
				//
				if ( 0 == remainingExtent )
					this.InvokeEvent( TabbedMdiEventIds.TabGroupResized, new MdiTabGroupResizedEventArgs( this.TabGroups ) );
				else
				{
					this.InitializeTabGroupExtents( true );
					return;
				}
			}
			else
				this.VerifyTabGroupExtents( );
			
			// Do not perform layout logic if the control has enabled flag set to false.
			//
			if ( !this.Enabled )
				return;

			// Do not perform layout if there are no tab groups created.
			if ( !this.HasTabGroups )
				return;

			// Layout is suspended on both the parent and the MDI client so that moving every
			// splitter, group control and form causes one layout instead of one per change; the
			// finally block always resumes both.
			mdiParent.SuspendLayout();
			mdiClient.SuspendLayout();
			this.positioningControls = true;
			try
			{
				// Create all the necessary tab groups
				//
				this.CreateTabGroupControls( );
				this.CreateSplitterControls( );

				// Capacity is two per group, one splitter and one group control.
				System.Collections.ArrayList controlsToMakeVisible = new System.Collections.ArrayList( this.TabGroups.Count * 2 );

				MdiTabGroupsCollection.MdiTabGroupEnumerator tabGroupsEnumerator = this.TabGroups.GetEnumerator();

				while ( tabGroupsEnumerator.MoveNext() )
				{					
					MdiTabGroup tabGroup = tabGroupsEnumerator.Current;

					SplitterBarControl splitter = this.SplitterControls[ tabGroup ] as SplitterBarControl;
					if ( null != splitter )
					{
						Rectangle splitterRect = this.TabGroupManager.GetSplitterControlRectangle( tabGroup );
						
						splitter.Bounds = splitterRect;
						controlsToMakeVisible.Add( splitter );
					}

					MdiTabGroupControl tabGroupControl = this.TabGroupControls[ tabGroup ] as MdiTabGroupControl;

					Rectangle tabGroupControlPosition = this.TabGroupManager.GetTabGroupControlRectangle( tabGroup );					
					tabGroupControl.Bounds = tabGroupControlPosition;
					controlsToMakeVisible.Add( tabGroupControl );

					// Size and position all of the forms associated with this MdiTabGroup
					//
					Rectangle formPosition = this.TabGroupManager.GetFormPosition( tabGroup );

					MdiTabsBaseCollection.MdiTabEnumerator tabsEnumerator = tabGroup.Tabs.GetEnumerator();
					while ( tabsEnumerator.MoveNext() )
					{
						MdiTab tab = tabsEnumerator.Current;
						// Every form in the group gets the same bounds, so the selected one fills
						// the group's area.
						tab.Form.Bounds = formPosition;
					}
				}

				// Now display the positioned controls
				//
				foreach ( Control control in controlsToMakeVisible )
				{
					control.Visible = true;
				}
			}
			finally
			{
				this.positioningControls = false;

				// Resume the layouts if they were suspended
				//			
				mdiClient.ResumeLayout( );
				mdiParent.ResumeLayout( );
			}
		}
		#endregion //PositionTabGroups

		#region ReleaseMdiTabsAndForms

		private void ReleaseMdiTabsAndForms() 
		{
			// While this flag is set, other code can tell that tabs are being torn down on
			// purpose.
			this.isReleasingTabs = true;

			try
			{
				// Suspend the layouts
				//
				Form mdiParent = this.MdiParent;
				Control mdiClient = this.mdiClient;

				if ( null != mdiParent )
					mdiParent.SuspendLayout();
				if ( null != mdiClient )
					mdiClient.SuspendLayout();

				this.RemoveSplitterControls( );
				this.RemoveTabGroupControls( );

				// Make sure that the forms are restored to original location and size
				//
				this.InitializeMdiTabForms( true );

				MdiTabGroupsCollection.MdiTabGroupEnumerator tabGroupsEnumerator = this.TabGroups.GetEnumerator();

				while ( tabGroupsEnumerator.MoveNext() )
				{					
					MdiTabGroup tabGroup = tabGroupsEnumerator.Current;

					MdiTabsBaseCollection.MdiTabEnumerator tabEnumerator = tabGroup.Tabs.GetEnumerator();

					while ( tabEnumerator.MoveNext() )
					{					
						MdiTab tab = tabEnumerator.Current;

						// Each tab is detached from its owner before its group's Tabs collection
						// is cleared.
						tab.InitializeOwner( null );
					}

					tabGroup.InitializeTabbedMdiManager( null );

					// Remove the tabs owned by this tab group
					tabGroup.Tabs.Clear();
				}

				this.TabGroups.Clear();

				MdiTabsBaseCollection.MdiTabEnumerator iterator = this.HiddenTabs.GetEnumerator();
				while ( iterator.MoveNext() )
				{					
					MdiTab tab = iterator.Current;

					tab.InitializeOwner( null );
				}
				this.HiddenTabs.Clear();

				// Remove the tab group manager that this manager is using.
				this.TabGroupManager.RemoveUnusedTabGroups( );

				// Resume the layouts
				//
				if ( null != mdiParent )
					mdiParent.ResumeLayout();
				if ( null != mdiClient )
					mdiClient.ResumeLayout();
			}
			finally
			{
				this.isReleasingTabs = false;
			}
		}
		#endregion //ReleaseMdiTabsAndForms

		#region EnsureActiveTabIsSelected

		private void EnsureActiveTabIsSelected( bool addToGroupIfNecessary )
		{
			MdiTab activeTab = this.ActiveTab;

			if ( null != activeTab )
			{
				if ( null == activeTab.TabGroup )
				{
					if ( addToGroupIfNecessary &&
						null != activeTab.Form && activeTab.Form.Visible )
						this.AddTabToTabGroup( activeTab );
				}
				else if ( activeTab.TabGroup.SelectedTab != activeTab )
				{
					this.ActivateMdiChild( activeTab, true, true, false, false );
				}
			}
		}
		#endregion // EnsureActiveTabIsSelected

		#region EnsureTabIsSelected

		private void EnsureTabIsSelected( MdiTabGroup tabGroup, bool allowEventNotifications )
		{
			if ( null == tabGroup )
				return;

			MdiTab selectedTab = tabGroup.SelectedTab;
			MdiTab activeTab = this.ActiveTab;

			MdiTab tabToSelect = selectedTab;

			// The active tab wins if it lives in this group; otherwise the current selection is
			// kept, and only an empty selection falls back to the topmost form.
			if ( null != activeTab && activeTab.TabGroup == tabGroup )
			{
				tabToSelect = activeTab;
			}
			else if ( null == selectedTab )
			{
				tabToSelect = this.GetTopMostTab( tabGroup );
			}

			if ( selectedTab != tabToSelect )
			{
				// This flag marks the selection change as internal while it runs, and the finally
				// block always clears it.
				this.ensuringTabIsSelected = true;

				try
				{
					if ( allowEventNotifications )
						tabGroup.SelectedTab = tabToSelect;
					else
						tabGroup.InitializeSelectedTab( tabToSelect );
				}
				finally
				{
					this.ensuringTabIsSelected = false;
				}
				
				this.TabGroupManager.DirtyTabGroup( tabGroup );
			}
		}
		#endregion // EnsureTabIsSelected

		#region GetTopMostTab

		private MdiTab GetTopMostTab( MdiTabGroup tabGroup )
		{
			if ( null == tabGroup )
				return null;

			// Without an MDI client there is no z-order to query, so the first visible tab item is
			// used instead.
			if ( null == this.mdiClient )
			{
				return tabGroup.TabManager.FirstVisibleTabItem as MdiTab;
			}

			MdiTab topMostTab = null;
			int lowestIndex = int.MaxValue;

			foreach ( MdiTab tab in tabGroup.Tabs )
			{
				int tabIndex = this.mdiClient.Controls.GetChildIndex( tab.Form, false );

				// A lower child index is nearer the top of the z-order; forms not found in the
				// client's controls are skipped.
				if ( tabIndex >= 0 && tabIndex < lowestIndex )
				{
					topMostTab = tab;
					lowestIndex = tabIndex;
				}
			}

			return topMostTab;
		}
		#endregion // GetTopMostTab

		#region AddTabToTabGroup

		private void AddTabToTabGroup( MdiTab tab)
		{
			// The target is the active group, then the previously active group, then the first
			// group, and a new group filling the whole client extent is created only when none
			// exist.
			MdiTabGroup tabGroupToAdd = this.ActiveTabGroup;

			if ( null == tabGroupToAdd )
				tabGroupToAdd = this.PreviousActiveTabGroup;

			if ( null == tabGroupToAdd )
			{
				if ( this.TabGroups.Count > 0 )
					tabGroupToAdd = this.TabGroups[0];
				else
					tabGroupToAdd = this.CreateNewTabGroup( 0, this.AvailableMdiClientExtent );
			}

			// Passing Tabs.Count appends the tab at the end.
			this.MoveTab( tab, tabGroupToAdd, tabGroupToAdd.Tabs.Count, true );
		}
		#endregion // AddTabToTabGroup

		#region CreateNewTabGroup

		private MdiTabGroup CreateNewTabGroup( int index, int initialExtent )
		{
			MdiTabGroup newTabGroup = this.CreateMdiTabGroup( );

			this.TabGroups.Insert( index, newTabGroup );

			newTabGroup.InitializeExtent( initialExtent );
			newTabGroup.DirtyTabManager( MdiTabGroup.TabManagerChangeType.AllMetrics );
			this.TabGroupManager.DirtyAllTabGroups( );

			this.InvokeEvent( TabbedMdiEventIds.InitializeTabGroup, 
				new MdiTabGroupEventArgs( newTabGroup ) );

			return newTabGroup;
		}
		#endregion // CreateNewTabGroup

		#region RemoveTabGroupTabItem

		private void RemoveTabGroupTabItem( MdiTabGroup tabGroup, MdiTab tab )
		{
			if ( tabGroup.FirstDisplayedTab == tab )
			{
				int tabIndex = ( (ITabItem)tab ).Index;

				tabGroup.Tabs.Remove( tab );

				if ( tabGroup.Tabs.Count == 0 )
					return;

				// The next tab slides into the removed tab's index, clamped to the last tab; e.g.
				// removing index 3 of 4 tabs leaves 3 tabs, so index 2 becomes the first
				// displayed.
				int newTabIndex = Math.Max( 0, Math.Min( tabGroup.Tabs.Count - 1, tabIndex ) );

				// Set the first displayed tab of the tab group to its new position.
				//
				tabGroup.FirstDisplayedTab = tabGroup.Tabs[ newTabIndex ];
			}
			else
				tabGroup.Tabs.Remove( tab );
		}
		#endregion // RemoveTabGroupTabItem

		#region MoveTab

		private void MoveTab( MdiTab tab, MdiTabGroup newTabGroup, int tabIndex, bool invokeDisplayEvents )
		{
			MdiTabGroup oldTabGroup = tab.TabGroup;

			this.SuspendLayout( );

			
			MdiTabEventArgs args = null;

			try
			{
				// Moving within the same group only reorders the tab, so no groups are removed and
				// no display events are raised.
				if ( null != oldTabGroup && oldTabGroup == newTabGroup )
				{
					this.RepositionTabInTabGroup( tab, tabIndex );
				}
				else
				{
					// Remove the tab from the tab list
					//

					// null if tab is in the hidden tabs collection
					//
					if ( null == oldTabGroup )
					{
						this.HiddenTabs.Remove( tab );
					}
					else
					{
						this.RemoveTabGroupTabItem( oldTabGroup, tab );
					}

					// Attach the tab to the new tab group and the manager. The
					// TabGroup of the tab is automatically set when the tab is 
					// inserted into the tab groups tabs collection.
					//
					newTabGroup.Tabs.Add( tab );
					tab.InitializeOwner( newTabGroup );

					// Ensure that the old tab group had a valid tab selected
					//
					this.EnsureTabIsSelected( newTabGroup, true );
					this.EnsureTabIsSelected( oldTabGroup, true );

					// Notify that this tab is being displayed
					if ( invokeDisplayEvents )
					{
						args = new MdiTabEventArgs( tab );
						this.InvokeEvent( TabbedMdiEventIds.TabDisplaying, args );
					}

					this.RemoveEmptyTabGroups( );
				}
			}
			finally
			{
				// Cache the active tab group
				//
				this.CacheLastActiveTabGroup();

				// Resume the layouts
				//

                this.ResumeLayout( true );
			}

			// Notify that this tab is being displayed
			if ( null != args )
			{
				// TabDisplayed is raised only after layout has resumed, so handlers see the final
				// positions.
				this.InvokeEvent( TabbedMdiEventIds.TabDisplayed, args );
			}
		}
		#endregion // MoveTab

		#region RemoveTabFromTabGroup
		
		private void RemoveTabFromTabGroup( MdiTab tab )
		{
			if ( tab == null )
				return;

			MdiTabGroup tabGroup = tab.TabGroup;

			if ( null != tabGroup )
			{
				this.RemoveTabGroupTabItem( tabGroup, tab );
			}

			// A tab whose form is gone or is no longer an MDI child is detached completely;
			// otherwise it is parked in HiddenTabs and stays owned by this manager.
			if ( tab.Disposed || null == tab.MdiChild || !tab.MdiChild.IsMdiChild
				|| tab.MdiChild.IsDisposed || tab.MdiChild.Disposing )
			{
				tab.MdiChild = null;

				// Remove the tab if it is in the hidden tabs collection
				//
				if ( this.HiddenTabs.Contains( tab ) )
					this.HiddenTabs.Remove( tab );

				tab.InitializeOwner( null );
				if ( this.cachedActiveTab == tab )
				{
					this.cachedActiveTab = null;
                }
			}
			else
			{
				tab.InitializeOwner( this );
				if ( !this.HiddenTabs.Contains( tab ) )
					this.HiddenTabs.Add( tab );
			}

			if ( null != tabGroup )
			{
				if ( tabGroup.HasTabs )
				{
					// A new selection is needed only if the group had none or the removed tab was
					// the selected one.
					if ( tabGroup.SelectedTab == null || tabGroup.SelectedTab == tab )
						this.EnsureTabIsSelected( tabGroup, false );
				}
				else
					this.RemoveEmptyTabGroups( );
			}
			
			this.CacheLastActiveTabGroup();
		}
		#endregion // RemoveTabFromTabGroup

		#region CreateTabsForForms
	
		private void CreateTabsForForms( Form[] forms )
		{
			MdiTab[] tabs = this.CreateMdiTabs( forms );

			if ( null != tabs )
			{

				// All tabs are registered as hidden first, so InitializeTab handlers see a
				// consistent set before any tab is placed into a group.
				for ( int i = 0; i < tabs.Length; i++ )				
				{
					MdiTab tab = tabs[i];

					if ( tab.IsCustomTab )
						tab.PersistedInfo = tab.CustomMdiTab.UniqueId;

					tab.InitializeOwner( this );
					this.HiddenTabs.Add( tab );

					// force the tab to get the MdiChild because that's what the 
					// MdiTab uses to ensure it has a valid MdiChild
					Form mdiChild = tab.MdiChild;
				}

				// Fire the InitializeTab event for all of the new tabs
				//
				for ( int i = 0; i < tabs.Length; i++ )				
				{
					MdiTabEventArgs args = new MdiTabEventArgs( tabs[ i ] );
					this.InvokeEvent( TabbedMdiEventIds.InitializeTab, args );
				}

				if ( this.Enabled )
				{
					foreach ( MdiTab tab in tabs )
					{
						this.InitializeTabFormSettings( tab );
					}
				}

				// Loop through the tabs checking if they are visible and adding
				// them to a tab group.
				//
				foreach ( MdiTab tab in tabs )
				{
					// Only visible forms that are not already grouped get a group; a handler may
					// already have placed one.
					if ( tab.IsFormVisible && tab.TabGroup == null )
						this.AddTabToTabGroup( tab );					
				}
			}
		}
		#endregion CreateTabsForForms	

		#region RemoveEmptyTabGroups
		
		private void RemoveEmptyTabGroups()
		{
			if ( !this.HasTabGroups )
				return;

			bool tabGroupRemoved = false;


			try
			{
				// The loop runs backwards because removing a group shifts the indexes of those
				// after it.
				for ( int i = this.TabGroups.Count - 1; i >= 0; i-- )					
				{
					MdiTabGroup tabGroup = this.TabGroups[ i ];

					if ( !tabGroup.HasTabs )
					{
						// Suspend the layouts.
						//
						if ( !tabGroupRemoved )
						{
							tabGroupRemoved = true;

							this.SuspendLayout();
						}

						this.RemoveEmptyTabGroup( tabGroup );
					}
				}

				// Only adjust extents resume layout if a tab group was removed.
				//
				if ( tabGroupRemoved )
				{
					this.EnsureActiveTabIsSelected( true );
					this.InitializeTabGroupExtents( true );
				}
			}
			finally
			{
				// Only resume layout if a tab group was removed.
				if ( tabGroupRemoved )
					this.ResumeLayout( true );
			}
		}
		#endregion // RemoveEmptyTabGroups

		#region RemoveEmptyTabGroup
		private void RemoveEmptyTabGroup( MdiTabGroup tabGroup )
		{
			if ( null == tabGroup )
				return;

			// With a single group there is no neighbour to take its space.
			if ( this.TabGroups.Count > 1 )
			{
				// First get the previous tab group and adjust its extent accordingly
				MdiTabGroup prevTabGroup = this.TabGroupFromPosition( tabGroup, MdiTabGroupPosition.Previous );

				// If the returned tab group is the same as the one we are removing
				// then get the next tab group.
				//
				if ( null == prevTabGroup ||
					prevTabGroup == tabGroup )
					prevTabGroup = this.TabGroupFromPosition( tabGroup, MdiTabGroupPosition.Next );


				// The prevTabGroup can't be same as the tabGroup.
				//
				if ( null != prevTabGroup && prevTabGroup != tabGroup )
					prevTabGroup.InitializeExtent( tabGroup.Extent + prevTabGroup.Extent );
			}

			// Remove the tab group from the collection of tab groups
			this.TabGroups.Remove( tabGroup );

			// Remove the tab group from the tab group manager
			//
			tabGroup.InitializeTabbedMdiManager( null );

			// Remove the tab group tab group control
			//
			this.RemoveTabGroupControl( tabGroup );

			// Remove the splitter control from the list
			//
			this.RemoveSplitterControl( tabGroup );

			// Remove unused manager references
			this.TabGroupManager.RemoveUnusedTabGroups( );
		}
		#endregion //RemoveEmptyTabGroup

		#region RepositionTabInTabGroup

		private void RepositionTabInTabGroup( MdiTab tab, int newIndex )
		{
			if ( tab == null )
				return;

			if ( tab.TabGroup == null )
				return;

			// If the tab is already at that index, it is left where it is.
			if ( ( (ITabItem)tab ).Index == newIndex )
				return;

			// Get the tabs from the current tab group
			tab.TabGroup.Tabs.Reposition( tab, newIndex );

		}
		#endregion // RepositionTabInTabGroup

		#region SplitTabGroup

		private void SplitTabGroup( MdiTab tabToAdd , MdiTabGroup groupToSplit, RelativePosition relation )
		{
			// If we can't show the form for whatever reason, we cannot show the tab.
			if ( !tabToAdd.IsFormVisible )
				throw new InvalidOperationException(SR.GetString(
					"LE_V2_Exception_35" ) );

			if ( this.TabGroups.Count == 0 )
				throw new InvalidOperationException( SR.GetString("LE_V2_Exception_46"));

			if ( !this.CanCreateNewGroup )
				throw new InvalidOperationException( SR.GetString("LE_V2_Exception_47"));

			int newIndex = groupToSplit.Index;

			// Insert before the target by default, or after it for AfterTarget.
			if ( relation == RelativePosition.AfterTarget )
				newIndex += 1;

			this.SuspendLayout();
			try
			{
				// Create the new tab group
				//
				MdiTabGroup newGroup = this.CreateNewTabGroup( newIndex, 0 );

				int availableExtent = groupToSplit.Extent;

				int tabGroupIndex = 0;	// The new tab will always be added to the end of the list
										// of tabs, so this will always be zero.

				// Fire the tab moving event 
				//
				MdiTabMovingEventArgs tabMovingEventArgs = new MdiTabMovingEventArgs( tabToAdd, newGroup, tabGroupIndex );

				this.InvokeEvent( TabbedMdiEventIds.TabMoving, tabMovingEventArgs );

				// If the tab is being cancelled, then remove the tab group and
				// return
				//
				if ( tabMovingEventArgs.Cancel )
				{
					// The cancelled move leaves the new group empty, so this removes it again.
					this.RemoveEmptyTabGroups();
					return;
				}
			
				// add the tab to the new tab group. We will initialize the extents right away
				// so don't resize them here.
				bool tmpSuspendExtents = this.suspendExtentInitialization;
				// Extents are assigned explicitly right after the move, so extent initialization
				// is held off during it; the previous flag value is restored so nested calls keep
				// their state.
				this.suspendExtentInitialization = true;

				try
				{
					this.MoveTab( tabToAdd, newGroup, tabGroupIndex, false);
				}
				finally
				{
					this.suspendExtentInitialization = tmpSuspendExtents;
				}

				// Now adjust the size of the two tab groups, only adjust the extents if 
				// the tab group still exists. Its possible that the moving of the tab
				// caused the group to be automatically removed.
				//
				MdiTabGroupsCollection tabGroupsCollection;
				int[] tabGroupExtents;
				// Moving the tab out may have emptied groupToSplit and removed it, in which case
				// the new group takes the whole former extent.
				if ( ! this.TabGroups.Contains( groupToSplit ) )
				{
					tabGroupsCollection = new MdiTabGroupsCollection( new MdiTabGroup[] { newGroup } );
					tabGroupExtents = new int[] { availableExtent };
					this.UpdateTabGroupExtentsHelper( tabGroupsCollection, tabGroupExtents, true );
				}
				else
				{
					// The split group keeps the odd pixel; e.g. 301 becomes 151 for the old group
					// and 150 for the new one.
					int half = availableExtent / 2;
					tabGroupsCollection = new MdiTabGroupsCollection( new MdiTabGroup[] { groupToSplit, newGroup } );
					tabGroupExtents = new int[] { availableExtent - half, half };
					this.UpdateTabGroupExtentsHelper( tabGroupsCollection, tabGroupExtents, true );
				}

				MdiTabEventArgs tabEventArgs = new MdiTabEventArgs( tabToAdd );

				this.InvokeEvent( TabbedMdiEventIds.TabMoved, tabEventArgs );
			}
			finally
			{
				this.ResumeLayout( true );
			}
		}
		#endregion // SplitTabGroup

		#region GetMinimumTabGroupExtent
		private int GetMinimumTabGroupExtent( MdiTabGroup tabGroup )
		{
			// The minimum group size is the splitter width, whatever the group.
			return this.SplitterWidth;
		}
		#endregion // GetMinimumTabGroupExtent

		#region UpdateTabGroupExtent
		internal void UpdateTabGroupExtent( MdiTabGroup tabGroup, int newExtent )
		{
			// If we are in the middle of loading from a layout, then 
			// then the extents will be sized after the load.
			//
			if ( this.IsUpdating )
			{
				this.invokeTabGroupResized = true;
				tabGroup.InitializeExtent( newExtent );

				return;
			}

			// Bumping the version lets UpdateTabGroupExtentsHelper detect that an event handler
			// started another extent update while its own events were running.
			this.currentTabGroupExtentVersion ++;

			int tabGroupIndex = tabGroup.Index;
			int totalNumTabGroups = this.TabGroups.Count;
			int[] extents;
			MdiTabGroupsCollection tabGroupsCollection;

			 // A single group always takes the whole available extent, whatever value was
			 // requested.
			 if ( totalNumTabGroups == 1)
			 {
				 extents = new int[] { this.AvailableMdiClientExtent };
				 tabGroupsCollection = new MdiTabGroupsCollection( new MdiTabGroup[] { tabGroup } );
				 this.UpdateTabGroupExtentsHelper( tabGroupsCollection, extents, true );					
			 }
			 else
			 {
				// Get the minimum tab group extent to prevent the 
				// extent from changing to less than that.
				// 
				int minimumExtent = this.GetMinimumTabGroupExtent( tabGroup );

				if ( newExtent <= minimumExtent )
					newExtent = minimumExtent;

				// Get the amount that will added or subtracted from the extent
				// of this tab group.
				int delta = newExtent - tabGroup.Extent;

				// Get the tab group recently added and subtract from that as well
				int recentlyAddedGroupIndex = tabGroupIndex;

				// The neighbour that absorbs the change is the next group, or the previous one
				// when this is the last group, so the total extent stays constant.
				if ( recentlyAddedGroupIndex == totalNumTabGroups - 1 )
					recentlyAddedGroupIndex -= 1;
				else
					recentlyAddedGroupIndex += 1;


				MdiTabGroup recentlyAddedGroup;
				recentlyAddedGroup = this.TabGroups[ recentlyAddedGroupIndex ];

				int recentlyAddedGroupExtent = recentlyAddedGroup.Extent;
				int minimumRecentlyAddedGroupExtent = this.GetMinimumTabGroupExtent( recentlyAddedGroup );

				recentlyAddedGroupExtent -= delta;

				// If the neighbour would drop to or below its minimum, it is pinned at the minimum
				// and this group's new extent is adjusted by how far the neighbour falls short of
				// its minimum; e.g. minimum 4, neighbour 100, delta 110 gives neighbour -10, so
				// newExtent drops by 14 and neighbour becomes 4.
				if ( recentlyAddedGroupExtent <= minimumRecentlyAddedGroupExtent )
				{
					newExtent += recentlyAddedGroupExtent - minimumRecentlyAddedGroupExtent;
					recentlyAddedGroupExtent = minimumRecentlyAddedGroupExtent;
				}

				extents = new int[] { newExtent, recentlyAddedGroupExtent };
				tabGroupsCollection = new MdiTabGroupsCollection( new MdiTabGroup[] { tabGroup, recentlyAddedGroup } );
				this.UpdateTabGroupExtentsHelper( tabGroupsCollection, extents, true );
			}
		}
		#endregion // UpdateTabGroupExtent

		#region UpdateTabGroupExtentsHelper
		private bool UpdateTabGroupExtentsHelper( MdiTabGroupsCollection tabGroups,
			int[] newExtents, bool invokeEvents )
		{
			// Check for changes
			//
			bool changed = false;
			int i;
				

			// Only the groups passed in are compared, index for index with newExtents; both must
			// have the same length and the same order.
			for ( i = 0; i < newExtents.Length; i++ )
			{
				if ( tabGroups[i].Extent != newExtents[i] )
				{
					changed = true;
					break;
				}
			}

			if ( !changed )
				return false;

			int version = this.currentTabGroupExtentVersion;

			// Give the user a chance to change the new extents.
			//
			bool cancelResizeEvent = false;
			if ( invokeEvents )
			{
				MdiTabGroupResizingEventArgs e = new MdiTabGroupResizingEventArgs( tabGroups, newExtents );
				this.InvokeEvent( TabbedMdiEventIds.TabGroupResizing, e );
				cancelResizeEvent = e.Cancel;
			}

			// If the resize is cancelled, or the extents were reset by one of the events
			// that just got invoked then return without initializing the extents.
			//
			if ( cancelResizeEvent || version != this.currentTabGroupExtentVersion )
				return false;

			this.SuspendLayout();

			try
			{
				// Now set all the extent variables
				for ( i = 0; i < newExtents.Length; i++ )
				{
					tabGroups[i].InitializeExtent( newExtents[i] );
				}

				// Verify that all the extent variables are valid
				//
				this.VerifyTabGroupExtents();
			}
			finally 
			{
				this.ResumeLayout( true );
			}

			// Notify that the tab groups were resized
			//
			if ( invokeEvents )
			{
				MdiTabGroupResizedEventArgs e1 = new MdiTabGroupResizedEventArgs( tabGroups );
				this.InvokeEvent( TabbedMdiEventIds.TabGroupResized, e1 );
			}

			return true;
		}
		#endregion // UpdateTabGroupExtentsHelper

		#region VerifyTabGroupExtents
		private void VerifyTabGroupExtents()
		{
			int remainingExtent = this.CalculateRemainingAvailableExtent();

			// If the remaining extent is zero then the translated extents and 
			// the available extent are in sync, which means all is good and no
			// further action is needed.
			//
			if ( 0 == remainingExtent )
				return;

			this.SuspendLayout();
			try
			{
				this.InitializeTabGroupExtents( false );
			}
			finally 
			{
				// ResumeLayout(false) leaves the next layout to the caller instead of forcing one
				// here.
				this.ResumeLayout( false );
			}
		}
		#endregion // VerifyTabGroupExtents

		#region CalculateRemainingAvailableExtent
		private int CalculateRemainingAvailableExtent( )
		{
			if ( !this.HasTabGroups )
				return 0;

			int availableExtent = this.AvailableMdiClientExtent;
			int translatedExtent = 0;
			
			MdiTabGroupsCollection.MdiTabGroupEnumerator tabGroupsEnumerator = this.TabGroups.GetEnumerator();
			while ( tabGroupsEnumerator.MoveNext() )
			{					
				MdiTabGroup tabGroup = tabGroupsEnumerator.Current;

				translatedExtent += tabGroup.Extent;
			}

			// Zero means the group extents exactly fill the client; a positive value is unused
			// space, a negative one means the groups exceed it. Without groups this returns 0.
			return availableExtent - translatedExtent;
		}
		#endregion //CalculateRemainingAvailableExtent

		#region CreateMdiTabs

		private MdiTab[] CreateMdiTabs( System.Collections.ICollection forms )
		{

			// This returns null, not an empty array, for null or empty input or when no element is
			// a Form; callers check for null.
			if ( null == forms || forms.Count == 0 )
				return null;
			int count = 0;
			foreach ( Object o in forms )
			{
				if ( o is Form )
					count ++;
			}

			if ( count == 0 )
				return null;

			MdiTab[] tabs = new MdiTab[ count ];

			// The array is sized to the number of Form elements, so non-Form entries are skipped
			// without leaving gaps.
			count = 0;

			foreach ( Object o in forms )
			{
				if ( !( o is Form ) )
					continue;

				tabs[ count ] = this.CreateMdiTab( o as Form );
				count ++;
			}

			return tabs;
		}
		#endregion // CreateMdiTabs
		

		#region GetBaseFont

		private Font GetBaseFont( MdiTabGroup tabGroup )
		{						
			// Use the tab group control if we have one for the tab group.
			// 
			MdiTabGroupControl mdiTabGroupControl = this.TabGroupControls[tabGroup] as MdiTabGroupControl;
			if ( null != mdiTabGroupControl )
				return mdiTabGroupControl.Font;

			if ( null != this.MdiParent )
				return this.MdiParent.Font;

			if ( null != this.mdiClient )
				return this.mdiClient.Font;

			return System.Windows.Forms.Control.DefaultFont;
		}

		#endregion // GetBaseFont

		#region InitializeMdiTabForms

		private void InitializeMdiTabForms( bool restore )
		{
			if ( restore )
			{
				// Redraw is turned off while every form is restored, so the changes do not paint
				// one by one.
				this.SetRedraw( false );
				
				foreach ( MdiTabGroup tabGroup in TabGroups )
				{
					foreach ( MdiTab tab in tabGroup.Tabs )
					{
						// Reset the IsMdiTab flag of custom tabs.
						// 
						if ( tab.IsCustomTab )
							tab.CustomMdiTab.IsMdiTab = false;

						tab.RestoreTabFormSettings();
					}
				}

				foreach ( MdiTab tab in HiddenTabs )
				{
					// Reset the IsMdiTab flag of custom tabs.
					// 
					if ( tab.IsCustomTab )
						tab.CustomMdiTab.IsMdiTab = false;

					tab.RestoreTabFormSettings( );
				}

				this.SetRedraw( true );

				return;
			}

			// Loop through the tab groups and tabs initializing them for MDI display
			foreach ( MdiTabGroup tabGroup in TabGroups )
			{
				foreach ( MdiTab tab in tabGroup.Tabs )
				{
					this.InitializeTabFormSettings( tab );
				}
			}

			// Loop through the hidden tabs initializing them for MDI display
			foreach ( MdiTab tab in HiddenTabs )
			{
				this.InitializeTabFormSettings( tab );
			}
		}
		#endregion // InitializeMdiTabForms

		#region SynchronizeSplitterProperties
		private void SynchronizeSplitterProperties( )
		{
			// During initialization or while the manager is disabled, splitters keep their
			// settings; CreateSplitterControl sets them at creation.
			if ( this.IsInitializing || !this.Enabled )
				return;

			foreach ( SplitterBarControl splitter in this.SplitterControls.Values )
			{
				splitter.BorderStyle = this.SplitterBorderStyleResolved;
				splitter.Orientation = this.Orientation;
				splitter.ResolveAppearanceCallback = this.SplitterAppearanceCallback;
			}
		}
		#endregion // SynchronizeSplitterProperties

		/// <summary>
		/// Returns the MdiTabGroup that is either the First or Last in the collection, or a relative x positions from the tabGroup specified.
		/// </summary>
		/// <returns>The MdiTabGroup on the specified position.</returns>
		/// <param name="tabGroup">The tabGroup on which we are basing the relative position.</param>
		/// <param name="relativePosition">The relative position relative to the tabGroup.</param>
		private MdiTabGroup TabGroupFromPosition( MdiTabGroup tabGroup, MdiTabGroupPosition relativePosition )
		{
			MdiTabGroup tabGroupToActiveate = null;

			if ( this.HasTabGroups )
			{
				switch ( relativePosition )
				{
					case MdiTabGroupPosition.First:
						tabGroupToActiveate = this.TabGroups[ 0 ];
						break;

					case MdiTabGroupPosition.Last:
						tabGroupToActiveate = this.TabGroups[ this.TabGroups.Count - 1 ];
						break;

					case MdiTabGroupPosition.Next:
					case MdiTabGroupPosition.Previous:
						int index = 0;
						if ( null != tabGroup )
							index = tabGroup.Index;
						int newIndex = ( relativePosition == MdiTabGroupPosition.Next ) ? index + 1 : index - 1;

						// Next and Previous clamp at the ends rather than wrapping, so at either
						// end the group itself can be returned. A null tabGroup is treated as
						// index 0.
						if ( newIndex < 0 )
							newIndex = 0;
						else if ( newIndex > this.TabGroups.Count - 1 )
							newIndex = this.TabGroups.Count - 1;

						tabGroupToActiveate = this.TabGroups[ newIndex ];

						break;
				}
			}

			return tabGroupToActiveate;
		}		

		#endregion // TabGroup ControlManagement

		#endregion Methods
	}
	#endregion UltraTabbedMdiManager class
}
