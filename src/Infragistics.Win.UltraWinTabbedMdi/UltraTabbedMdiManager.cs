namespace Infragistics.Win.UltraWinTabbedMdi {
	using System;
	using System.Drawing;
	using System.Windows.Forms;
	using System.ComponentModel;

	using System.Collections;
	using System.ComponentModel.Design;
	using System.IO;
	using System.Runtime.Serialization;
	using System.Runtime.InteropServices;
	using System.Security.Permissions;

	// Serialization/Deserialization
	using System.Runtime.Serialization.Formatters;
	using System.Runtime.Serialization.Formatters.Binary;
	using System.Runtime.Serialization.Formatters.Soap;

	using Infragistics.Shared;
	using Infragistics.Shared.Serialization;

	using Infragistics.Win.UltraWinTabbedMdi.Serialization;

	using Infragistics.Win;
	using Infragistics.Win.UltraWinTabs;
	using Infragistics.Win.IGControls;

    /// <summary>
    /// A component used to implement a tabbed UI in an MDI application
    /// </summary>
	public partial class UltraTabbedMdiManager : Infragistics.Win.UltraComponentControlManagerBase, Infragistics.Shared.IUltraLicensedComponent, IImageListProvider, System.ComponentModel.ISupportInitialize, ITabbedMdiManager
	{
		#region Internal Methods

		#region ActivateMdiChild

		internal void ActivateMdiChild( MdiTab tab, bool invokeTabSelecting, bool invokeTabSelected, bool allowCancel, bool activate )
		{
			// Recursive nature of this method can cause unnecessary events
			// in some cases. Also, this method is called by the MdiTab object
			// so it is internal.
			//
			if ( this.isActivatingMdiChild )
				return;

			if ( null == tab || null == tab.Form )
				return;

			// Set the flag so we are sure we don't reintroduce this.
			//
			this.isActivatingMdiChild = true;

			try
			{
				if ( invokeTabSelecting )
				{
					// Fire the TabSelecting event before activating the mdi child.
					//
					CancelableMdiTabEventArgs e = new CancelableMdiTabEventArgs( tab );
					this.InvokeEvent( TabbedMdiEventIds.TabSelecting, e );

					if ( allowCancel && e.Cancel )
						return;
				}

				if ( activate )
				{
					// Perform the activation of the form.
					//
					if ( tab.IsFormActive )
					{
						// if the mdi parent hasn't been deactivated and the form has been
						// actived then restore focus back on the form. this handles the
						// situation where the form has beenActivated while the mdi was
						// deactivated and then the mdi was activated and you never
						// received a gotfocus event
						//
						// If any child of the form has focus and we lost focus then we 
						// need to restore focus back to that control. If it doesn't
						// have focus then don't activate it as it will cause it to gain
						// focus when it otherwise wouldn't have.
						if ( null != this.MdiParent && this.MdiParent.ActiveControl != tab.Form )
						{
							Control ctl = tab.Form.ActiveControl;

							// If there is a contained control, get its
							// active control.
							while ( ctl is IContainerControl )
								ctl = ((IContainerControl)ctl).ActiveControl;

							// Don't focus it if it already had focus.
							if ( null != ctl && !ctl.ContainsFocus && ctl.CanFocus )
							{
								// Ignore the security exception thrown by the inner control when there is
								// a modal form loaded.
								//
								try
								{
									ctl.Focus();
								}
								catch ( System.Security.SecurityException ) { }
							}
						}
					}
					else
						tab.Form.Activate();
				}

				// Initialize the selected tab for the associated tab group.
				//                 
				tab.TabGroup.InitializeSelectedTab( tab );
				tab.EnsureTabInView();

				if ( invokeTabSelected )
				{
					// Fire the TabSelected event after activating the mdi child.
					//
					this.InvokeEvent( TabbedMdiEventIds.TabSelected, new MdiTabEventArgs( tab ) );
				}
			}
			finally
			{
				// Reset the flag.
				//
				this.isActivatingMdiChild = false;
			}
		}

		#endregion ActivateMdiChild

		#region ShouldSubclasserAllowFormActivation

		internal bool ShouldSubclasserAllowFormActivation( Form form )
		{
			if ( this.IsInitializing )
				return true;
			if ( this.IsActivatingMdiChild )
				return true;

			MdiTab tab = this.GetTabFromForm( form, false, false, false );
			if ( null == tab )
				return true;

			CancelableMdiTabEventArgs e = new CancelableMdiTabEventArgs( tab );
			this.InvokeEvent( TabbedMdiEventIds.TabSelecting, e );
			return !e.Cancel;
		}

		#endregion ShouldSubclasserAllowFormActivation

		#region ShouldSubclasserNotifyFormActivation

		internal bool ShouldSubclasserNotifyFormActivation( Form form )
		{
			MdiTab tab = this.GetTabFromForm( form, true, true, true );
			return null == tab ? true : !tab.IsSelected;
		}

		#endregion ShouldSubclasserNotifyFormActivation

		#region AfterSubclasserFormActivation

		internal void AfterSubclasserFormActivation( Form form )
		{
			if ( this.IsInitializing )
				return;
			if ( this.IsActivatingMdiChild )
				return;

			MdiTab tab = this.TabFromForm( form );
			
			if ( tab == null )
				return;

			MdiTabGroup tabGroup = tab.TabGroup;

			if ( tabGroup != null )
				tabGroup.InitializeSelectedTab( tab );

			tab.EnsureTabInView();

			MdiTabEventArgs e = new MdiTabEventArgs( tab );
			this.InvokeEvent( TabbedMdiEventIds.TabSelected, e );
		}

		#endregion AfterSubclasserFormActivation

		#region CanAllowSelectionCancel

		internal bool CanAllowSelectionCancel( MdiTab tab )
		{
			// if the tab passed in is a null reference then allow cancel
			if ( null == tab )
				return true;

			// if the tab passed in is selected then disallow cancel
			if ( tab == this.ActiveTab )
				return false;

			MdiTab topMostTab = this.GetTopMostTab( tab.TabGroup );

			// if the tab passed in is the top MdiTab then disallow cancel
			// because by canceling the selection we'll have just the two tabs
			// that we're switching with so it would just be a toggle
			if ( topMostTab == tab )
				return false;

			// Otherwise allow it
			return true;
		}

		#endregion CanAllowSelectionCancel

		#region DirtyGroupPosition

		internal void DirtyGroupPosition( MdiTabGroup tabGroup )
		{
			this.TabGroupManager.DirtyTabGroup( tabGroup );
			this.PositionAndSizeTabGroups();
		}

		#endregion DirtyGroupPosition

		#region InitializeTabFormSettings

		internal void InitializeTabFormSettings( MdiTab tab )
		{
			if ( null == tab || tab.IsFormInitialized || !this.Enabled )
				return;

			if ( null == tab.MdiChild )
				return;

			if ( tab.IsCustomTab )
				tab.CustomMdiTab.IsMdiTab = true;

			SecurityPermission perm = new SecurityPermission( SecurityPermissionFlag.UnmanagedCode );

			try
			{
				perm.Assert( );

				// Disable redraws in the mdi client window so that if - anything in the initialize
				// causes a new tab to be created and we create new tab groups, we won't redraw 
				// everytime we create a new tab group.
				//
				this.SetRedraw( false );

				// Initialize the form and let any windowsproc subclasser monkey around all it wants.
				//
				tab.InitializeTabFormSettings( );

				// Now that we've architected (possibly) other tabs and created the new tab we're
				// done creating new tab groups so delay redraw until the next idle loop
				//
				this.DelayedRedraw( );
			}
			catch ( System.Security.SecurityException )
			{
				// if the demand failed we can't disable redraw in the mdi client so simply
				// initialize the form settings
				//
				tab.InitializeTabFormSettings();
			}
		}

		#endregion InitializeTabFormSettings

		#region DelayedMdiClientRedraw

		private void DelayedMdiClientRedraw( )
		{
			this.SetRedraw( true );
		}

		#endregion DelayedMdiClientRedraw

		private void OnApplicationIdle( object sender, EventArgs e )
		{
			Application.Idle -= new EventHandler( this.OnApplicationIdle );
			this.hookedIdle = false;

			this.SetRedraw( true );
		}

		#region MdiChildVisibilityChanged

		internal void MdiChildVisibilityChanged( MdiTab tab )
		{
			if ( tab.IsFormVisible )
			{
				if ( null != tab.TabGroup )
				{
					tab.TabGroup.DirtyTabManager( MdiTabGroup.TabManagerChangeType.Collection | MdiTabGroup.TabManagerChangeType.Invalidate );
				}
				else
				{
					// The tab is no longer hidden. Add it back to one of the tab groups
					//
					this.AddTabToTabGroup( tab );
				}
			}
			else
			{
				this.RemoveTabFromTabGroup( tab );
			}
		}

		#endregion MdiChildVisibilityChanged

		#region MoveAllTabs

		internal void MoveAllTabs( MdiTabGroup tabGroup, MdiTabGroupPosition position )
		{
			if ( this.EventManager.InProgress( TabbedMdiEventIds.RestoreTab ) )
				throw new InvalidOperationException( SR.GetString( null, "LE_V2_Exception_64" ) );

			MdiTabGroup newTabGroup = this.TabGroupFromPosition( tabGroup, position );

			// Bail if the tab group has not changed.
			//
			if ( newTabGroup == tabGroup )
				return;

			this.SuspendLayout();

			try
			{
				for ( int i = tabGroup.Tabs.Count - 1; i >= 0; i-- )
				{
					MdiTab tab = tabGroup.Tabs[i];
					this.MoveTab( tab, newTabGroup, 0, true );
				}
			}
			finally
			{
				this.ResumeLayout( true );
			}
		}

		#endregion MoveAllTabs

		#region RepositionTab

		internal void RepositionTab( MdiTab tabToReposition, 
			MdiTab relativeTab, MdiTabPosition relativePosition )
		{
			if ( this.EventManager.InProgress( TabbedMdiEventIds.RestoreTab ) )
				throw new InvalidOperationException( SR.GetString( null, "LE_V2_Exception_64" ) );

			if ( !tabToReposition.IsFormVisible )
				throw new InvalidOperationException( SR.GetString( null, "LE_V2_Exception_35" ) );

			if ( !relativeTab.IsFormVisible )
				throw new InvalidOperationException( SR.GetString( null, "LE_V2_Exception_38" ) );

			switch ( relativePosition )
			{
				case MdiTabPosition.First:
					this.MoveTab( tabToReposition, relativeTab.TabGroup, 0, true );
					return;
				case MdiTabPosition.Last:
					this.MoveTab( tabToReposition, relativeTab.TabGroup, relativeTab.TabGroup.Tabs.Count, true );
					return;
				case MdiTabPosition.Previous:
				{
					if ( tabToReposition == relativeTab )
						return;

					if ( relativeTab.TabGroup != tabToReposition.TabGroup )
					{
						this.MoveTab( tabToReposition, relativeTab.TabGroup, ((ITabItem)relativeTab).Index, true );
						return;
					}

					// Account for the fact that we should move the tab to the previous position
					// but this logic adds one because moving it to the same tab group
					// just inserts it there.
					//
					int relativeTabIndex = ((ITabItem)relativeTab).Index;
					int tabToRepositionIndex = ((ITabItem)tabToReposition).Index;

					int newIndex;
					if ( tabToRepositionIndex < relativeTabIndex )
						newIndex = relativeTabIndex - 1;
					else
						newIndex = relativeTabIndex;

					this.MoveTab( tabToReposition, relativeTab.TabGroup, newIndex, true );
					return;
				} 
				case MdiTabPosition.Next:
				{
					if ( tabToReposition == relativeTab )
						return;

					if ( relativeTab.TabGroup != tabToReposition.TabGroup )
					{
						this.MoveTab( tabToReposition, relativeTab.TabGroup, ((ITabItem)relativeTab).Index + 1, true );
						return;
					}

					// Account for the fact that we should move the tab to the next position
					// but this logic adds one because moving it to the same tab group
					// just inserts it there.
					//
					int relativeTabIndex = ((ITabItem)relativeTab).Index;
					int tabToRepositionIndex = ((ITabItem)tabToReposition).Index;

					int newIndex;
					if ( tabToRepositionIndex < relativeTabIndex )
						newIndex = relativeTabIndex;
					else
						newIndex = relativeTabIndex + 1;

					this.MoveTab( tabToReposition, relativeTab.TabGroup, newIndex, true );
					return;
				} 
			}
		}

		#endregion RepositionTab

		#region CreateTabMetricsFont

		internal Font CreateTabMetricsFont( MdiTabGroup tabGroup )
		{
			Font baseFont = this.GetBaseFont( tabGroup );

			MdiTabSettings tabGroupSettings = tabGroup.HasTabSettings ? tabGroup.TabSettings : null;
			MdiTabSettings tabManagerSettings = this.HasTabSettings ? this.TabSettings : null;

			if ( null == tabGroupSettings && null == tabManagerSettings )
			{
				return baseFont.Clone() as Font;
			}

			// if we have different font's for our various states then we should
			// find the largest one and then use that as the metrics font so
			// the text can't exceed the tab width
			//
			AppearanceData[] fonts = new AppearanceData[ 6 ];

			fonts[0] = MdiTab.ResolveTabFontAppearance( tabGroup, TabState.Selected | TabState.Hot | TabState.Active, tabGroupSettings, tabManagerSettings );
			fonts[1] = MdiTab.ResolveTabFontAppearance( tabGroup, TabState.Selected | TabState.Active, tabGroupSettings, tabManagerSettings );
			fonts[2] = MdiTab.ResolveTabFontAppearance( tabGroup, TabState.Selected | TabState.Hot, tabGroupSettings, tabManagerSettings );

			fonts[3] = MdiTab.ResolveTabFontAppearance( tabGroup, TabState.Selected, tabGroupSettings, tabManagerSettings );
			fonts[4] = MdiTab.ResolveTabFontAppearance( tabGroup, TabState.Hot, tabGroupSettings, tabManagerSettings );

			fonts[5] = MdiTab.ResolveTabFontAppearance( tabGroup, TabState.Selected, tabGroupSettings, tabManagerSettings );

			return Utilities.CreateLargestFont( fonts, baseFont );
		}

		#endregion CreateTabMetricsFont

		#region GetUIElement

		internal UIElement GetUIElement( MdiTab tab )
		{
			if ( null == tab )
				return null;

			MdiTabGroup tabGroup = tab.TabGroup;

			if ( null == tabGroup || !tabGroup.HasTabManager )
				return null;

			return tabGroup.TabManager.GetUIElement( tab );
		}

		#endregion GetUIElement

		#region ProcessMnemonic

		internal bool ProcessMnemonic( char character, MdiTabGroup tabGroup )
		{
			if ( this.TabGroups.Count == 0 || tabGroup != this.TabGroups[0] )
				return false;

			MdiTab currentTab = this.ActiveTab;
			if ( null == currentTab )
				return false;

			MdiTabGroup currentGroup = currentTab.TabGroup;
			int prevOrEqualIndex = currentGroup.Index;
			int prevOrEqualTabIndex = ((ITabItem)currentTab).Index + 1;

			int nextTabIndex = prevOrEqualTabIndex;

			// process all tabs in all next groups.
			for ( int i = prevOrEqualIndex; i < this.TabGroups.Count; i++ )
			{
				MdiTabGroup nextGroup = this.TabGroups[i];

				for ( int j = nextTabIndex; j < nextGroup.Tabs.Count; j++ )
				{
					if ( this.ProcessMnemonic( character, nextGroup.Tabs[j] ) )
						return true;
				}

				nextTabIndex = 0;
			}

			// if we're not in the first position in TabGroups
			// then check all the prevOrEqual groups
			if ( prevOrEqualIndex > 0 )
			{
				// process all tabs in all previous groups.
				for ( int i = 0; i < prevOrEqualIndex; i++ )
				{
					MdiTabGroup nextGroup = this.TabGroups[i];

					for ( int j = 0; j < nextGroup.Tabs.Count; j++ )
					{
						if ( this.ProcessMnemonic( character, nextGroup.Tabs[j] ) )
							return true;
					}
				}
			}

			// now do the current group using 0 to prevOrEqualIndex
			for ( int i = 0; i < prevOrEqualTabIndex; i++ )
			{
				if ( this.ProcessMnemonic( character, currentGroup.Tabs[i] ) )
					return true;
			}

			// no match was found
			//
			return false;
		}

		private bool ProcessMnemonic( char character, MdiTab tab )
		{
			// We need to be able to skip tabs with disabled or hidden forms.
			//
			if ( !tab.IsFormEnabled || !tab.IsFormVisible )
				return false;

			if ( Control.IsMnemonic( character, tab.TextResolved ) )
			{
				// Activate the tab.
				//
				tab.Activate( );

				return true;
			}

			return false;
		}

		#endregion ProcessMnemonic

		#region PointToClient

		internal Point PointToClient( MdiTabGroup tabGroup, Point screenPt )
		{
			// Get the control corresponding to the tab group
			//
			MdiTabGroupControl tabGroupControl = this.TabGroupControls[ tabGroup ] as MdiTabGroupControl;

			if ( null == tabGroupControl )
				return Point.Empty;

			return tabGroupControl.PointToClient( screenPt );
		}

		#endregion PointToClient

		#region PointToScreen

		internal Point PointToScreen( MdiTabGroup tabGroup, System.Drawing.Point clientPt )
		{
			// Get the control corresponding to the tab group
			//
			MdiTabGroupControl tabGroupControl = this.TabGroupControls[ tabGroup ] as MdiTabGroupControl;

			if ( null == tabGroupControl )
				return Point.Empty;

			return tabGroupControl.PointToScreen( clientPt );
		}

		#endregion PointToScreen

		#region RectangleToClient

		internal Rectangle RectangleToClient( MdiTabGroup tabGroup, System.Drawing.Rectangle screenRect )
		{
			// Get the control corresponding to the tab group
			//
			MdiTabGroupControl tabGroupControl = this.TabGroupControls[ tabGroup ] as MdiTabGroupControl;

			if ( null == tabGroupControl )
				return Rectangle.Empty;

			return tabGroupControl.RectangleToClient( screenRect );
		}

		#endregion RectangleToClient

		#region RectangleToScreen

		internal Rectangle RectangleToScreen( MdiTabGroup tabGroup, System.Drawing.Rectangle clientRect )
		{
			// Get the control corresponding to the tab group
			//
			MdiTabGroupControl tabGroupControl = this.TabGroupControls[ tabGroup ] as MdiTabGroupControl;

			if ( null == tabGroupControl )
				return Rectangle.Empty;

			return tabGroupControl.RectangleToScreen( clientRect );
		}

		#endregion RectangleToScreen

		#region ShowDragDropContextMenu

		internal void ShowDragDropContextMenu( MdiTab tab, System.Drawing.Point screenPt )
		{
			this.InitializeTabContextMenu( tab, MdiTabContextMenu.Reposition );

			this.tabForContextMenu = tab;
			
			MdiTabGroup tabGroup = tab.TabGroup;

			// Show the context menu.
			//		
			MdiTabContextMenuEventArgs e = new MdiTabContextMenuEventArgs( this, tab, this.TabContextMenu, MdiTabContextMenu.Reposition );
			this.InvokeEvent( TabbedMdiEventIds.InitializeContextMenu, e );

			if ( e.Cancel )
			{
				this.TabContextMenu.MenuItems.Clear( );
				return;
			}

			// Get the control corresponding to the tab group
			//
			Control tabGroupControl = this.TabGroupControls[ tabGroup ] as Control;

			if ( null == tabGroupControl )
			{
				this.TabContextMenu.MenuItems.Clear( );
				return;
			}

			// Convert the screen point into tab group's coordinates.
			//
			Point ptClient = tabGroupControl.PointToClient( screenPt );

			// Pop up the context menu.
			//
			this.ignoreContextMenuPopup = true;

			try
			{
				this.TabContextMenu.Show( tabGroupControl, ptClient );
			}
			finally
			{
				this.ignoreContextMenuPopup = false;
			}
		}

		#endregion ShowDragDropContextMenu

		#region ResetFormPosition

		internal void ResetFormPosition( MdiTab tab )
		{
			// If the form is maximized, then restore it.
			//
			Form form = tab.Form;
			if ( tab.IsFormInitialized && null != form && form.WindowState != FormWindowState.Normal )
				form.WindowState = FormWindowState.Normal;
          
			// Don't reset the position when in the process 
			// of layout positioning controls
			//
			if ( this.PositioningControls )
				return;

			if ( this.IsLayoutSuspended || this.IsUpdating || !this.Enabled )
				return;

			if ( null == form || form.IsDisposed || form.Disposing )
				return;

			// Get the controining group
			//
			MdiTabGroup tabGroup = tab.TabGroup;

			if ( null == tabGroup )
				return;
	
			// Get the form position
			//
			Rectangle formRect = this.TabGroupManager.GetFormPosition( tabGroup );

			// Position the form
			//
			form.Bounds = formRect;
		}

		#endregion ResetFormPosition

		#region MdiClientCreateNotification

		internal void MdiClientCreateNotification()
		{
			// Only do the handling if we are not currently in the process of delaying
			// the redraw
			//
			if ( this.WaitingForDelayedRedraw )
				return;

			this.DisableMdiClientRedraw();
			this.DelayedRedraw();
		}

		#endregion MdiClientCreateNotification

		#region DirtyTabGroups

		private void DirtyTabGroups( TabbedMdiPropertyIds property )
		{
			if ( !this.HasTabGroups )
				return;

			this.DirtyTabGroups( MdiTabGroup.GetTabChangeType( property ) );
		}

		private void DirtyTabGroups( TabbedMdiPropertyIds property, Infragistics.Shared.PropChangeInfo propChangeInfo )
		{
			if ( !this.HasTabGroups )
				return;

			this.DirtyTabGroups( MdiTabGroup.GetTabChangeType( property, propChangeInfo ) );
		}

		private void DirtyTabGroups( MdiTabGroup.TabManagerChangeType changeType )
		{
			if ( 0 == changeType )
				return;

			// suspend layout to speed things up
			//
			this.SuspendLayout( );

			try
			{
				foreach ( MdiTabGroup tabGroup in this.TabGroups )
				{
					tabGroup.DirtyTabManager( changeType );
				}
			}
			finally
			{
				// If we are dirtying all metrics or the collection then always perform a layout.
				//
				bool performLayout = ( changeType & MdiTabGroup.TabManagerChangeType.AllMetrics ) != 0
					|| ( changeType & MdiTabGroup.TabManagerChangeType.Collection ) != 0;
				this.ResumeLayout( performLayout );
			}
		}

		#endregion DirtyTabGroups

		#endregion Internal Methods

		#region Private Methods


		#region Save

		private void Save( Stream stream, bool xml )
		{
			if ( null == stream )
				throw new ArgumentNullException(SR.GetString(null, "LE_V2_Exception_39"), SR.GetString(null, "LE_V2_Exception_40"));

			if ( this.HasMdiTabs )
			{
				// Fire the store tab event for every tab.
				//
				StoreTabEventArgs storeTabEvent = new StoreTabEventArgs( null );
				foreach ( MdiTabGroup tabGroup in this.TabGroups )
				{
					foreach ( MdiTab tab in tabGroup.Tabs )
					{
						storeTabEvent.Initialize( tab );
                        this.InvokeEvent(TabbedMdiEventIds.StoreTab, storeTabEvent);

					}
				}

				foreach ( MdiTab tab in this.HiddenTabs )
				{
					storeTabEvent.Initialize( tab );
                    this.InvokeEvent(TabbedMdiEventIds.StoreTab, storeTabEvent);

				}
			}

			IFormatter formatter = this.CreateFormatter( xml );

			ObjectStreamer streamer = this.CreateObjectStreamer( );
			formatter.Serialize( stream, streamer );
		}

		private IFormatter CreateFormatter( bool xml )
		{
			if ( xml )
			{
				SoapFormatter soapFormatter = new SoapFormatter();
				soapFormatter.AssemblyFormat = FormatterAssemblyStyle.Simple;

				return soapFormatter;
			}

			BinaryFormatter formatter = new BinaryFormatter();
			formatter.AssemblyFormat = FormatterAssemblyStyle.Simple;

			return formatter;
		}

		#endregion Save

		#region Load

		private void Load( Stream stream, bool xml )
		{
			if ( null == stream )
				throw new ArgumentNullException(SR.GetString(null, "LE_V2_Exception_39"), SR.GetString(null, "LE_V2_Exception_40"));

			IFormatter formatter = this.CreateFormatter( xml );
			
			formatter.Binder = new Infragistics.Win.UltraWinTabbedMdi.Serialization.Binder();

			ObjectStreamer streamer = formatter.Deserialize( stream ) as ObjectStreamer;

			try
			{
				if ( null != this.MdiParent )
					this.MdiParent.SuspendLayout();

				if ( null != this.mdiClient  )
					this.mdiClient.SuspendLayout();

				this.SuspendLayout();

				this.LoadHelper( streamer );
			}
			finally
			{
				if ( null != this.MdiParent )
					this.MdiParent.ResumeLayout( false );

				if ( null != this.mdiClient  )
					this.mdiClient.ResumeLayout( false );

				this.ResumeLayout( true );
			}
		}

		private void LoadHelper( ObjectStreamer streamer )
		{
			try
			{
				this.ReleaseMdiTabsAndForms();

				this.isInitializing = true;

				this.InitializeFrom( streamer );
			}
			finally
			{
				this.isInitializing = false;
			}

			this.TabGroupManager.DirtyAllTabGroups();
			this.lastActiveTabGroup = null;
			this.cachedActiveTab = null;

			// Safety check that the mdi parent be not null. This could happend if
			// 1) The client app instantiated us as an empty component in the .NET 
			//    Designer and then loaded the layout. Or
			// 2) The layout wasn't really saved by us.
			// 
			if ( null == this.MdiParent )
				this.ReleaseMdiTabsAndForms( );
			else
				this.InitializeDeserializedTabs( );

			// Since border style is serialized independantly of the subclasser for use at
			// design time, if we are at runtime, then we want to ignore the set border style
			// so the IManager implementation's subclasser will use the user's border settings
			// with regards to the tabbed mdi developer. We subscribe to the Control.CreateHandle/DestroyHandle
			// to work this out at runtime.
			//
			if ( this.IsMdiClientSubclassed )
			{
				this.UpdateBorderStyle( );

				if ( null != this.mdiClientSubclasser )
					this.mdiClientSubclasser.BorderColorChanged();
			}
		}

		private void InitializeDeserializedTabs( )
		{
			try
			{
				if ( this.HasMdiTabs )
				{
					if ( this.HasHiddenTabs )
					{
						this.RestoreTabs( this.HiddenTabs );
					}

					// Restore the tab groups along with their selected tabs.
					//
					this.RestoreTabGroups( );

					if ( this.HasTabGroups )
					{
						foreach ( MdiTabGroup tg in this.TabGroups )
						{
							for ( int i = tg.Tabs.Count - 1; i >= 0; i-- )
							{
								if ( null == tg.Tabs[i].Form )
								{
									// Sanity check.
									// 
									tg.Tabs[i].InitializeOwner( null );
									tg.Tabs.RemoveAt( i );
								}
							}
						}
					}

					if ( this.HasHiddenTabs )
					{
						for ( int i = this.HiddenTabs.Count - 1; i >= 0; i-- )
						{
							if ( null == this.HiddenTabs[i].Form )
							{
								// Sanity check.
								// 
								this.HiddenTabs[i].InitializeOwner( null );
								this.HiddenTabs.RemoveAt( i );
							}
						}
					}

					// Move all the tabs to the hidden tabs that forms are not visible.
					//
					if ( this.HasTabGroups )
					{
						foreach ( MdiTabGroup tg in this.TabGroups )
						{
							for ( int i = tg.Tabs.Count - 1; i >= 0; i-- )
							{
								MdiTab tab = tg.Tabs[i];
								if ( !tab.IsFormVisible )
								{
									// Remove the tab from it's tab group and add it to the 
									// hiddden tabs.
									//
									tg.Tabs.RemoveAt( i );
									this.HiddenTabs.Add( tab );
									tab.InitializeOwner( this );
								}
							}
						}
					}

					// Move all the tabs from the hidden tabs that have form visible = true.
					//
					if ( this.HasHiddenTabs )
					{
						for ( int i = this.HiddenTabs.Count - 1; i >= 0; i-- )
						{
							MdiTab tab = this.HiddenTabs[i];

							if ( tab.IsFormVisible )
							{
								this.AddTabToTabGroup( tab );
							}							
						}
					}

					// Remove any empty tab groups that've been left out.
					// 
					this.RemoveEmptyTabGroups();
				}

				// Create MdiTabs for the children which currently are contained in the mdiClient or the mdiParent itself
				//
				if ( this.MdiParent.MdiChildren.Length > 0 )
				{
					ArrayList newChildrenList = new ArrayList();

					foreach ( Form form in this.MdiParent.MdiChildren )
					{
						MdiTab tab = this.GetTabFromForm(form, false, false, false);

						if ( null == tab )
							newChildrenList.Add( form );
					}

					if ( newChildrenList.Count > 0 )
					{
						this.CreateTabsForForms((Form[])newChildrenList.ToArray( typeof(Form) ));
					}				
				}
			}
			finally
			{
				this.CacheLastActiveTabGroup( );
				this.cachedActiveTab = this.ActiveTab;

				this.DirtyTabGroups( MdiTabGroup.TabManagerChangeType.AllMetrics );

				// Pass in true for collapseTabGroup parameter so it doesn't lose the serialized
				// selected tab that the tab group has.
				//
				this.InitializeTabGroupExtents( true );

				foreach ( MdiTabGroup tg in this.TabGroups )
				{
					this.EnsureTabIsSelected( tg, false );
				}
			}
		}

		private void RestoreTabGroups( )
		{
			// If there aren't any tab groups then return.
			//
			if ( 0 == this.TabGroups.Count )
				return;

			int activeTabGroupIndex = this.serializedActiveTabGroupIndex;
			int tabGroupCount = this.TabGroups.Count;

			// If invalid index is stored then that must mean that this was saved
			// by an older version. In that case no tab group is restored last.
			//
			if ( activeTabGroupIndex < 0 || activeTabGroupIndex >= tabGroupCount )
				activeTabGroupIndex = -1;

			for ( int i = 0; i < tabGroupCount; i++ )
			{
				if ( i != activeTabGroupIndex )
					this.RestoreTabGroup( this.TabGroups[i] );
			}

			// Restore the tab group corresponding to the actively selected tab group.
			// Restore it last.
			//
			if ( activeTabGroupIndex >= 0 && activeTabGroupIndex < this.TabGroups.Count )
				this.RestoreTabGroup( this.TabGroups[ activeTabGroupIndex ] );
		}

		private void RestoreTabGroup( MdiTabGroup tabGroup )
		{
			// Set the flag while re-storing a tab group
			//
			this.restoringTabGroup = true;

			try
			{
				MdiTab selectedTab = tabGroup.SerializedSelectedTab;
				MdiTab firstDisplayedTab = tabGroup.SerializedFirstDisplayedTab;

				// First restore all the form instances to their tabs.
				//
				this.RestoreTabs( tabGroup.Tabs );

				// Set the first displayed tab and activate the selected tab.
				//
				if ( null != firstDisplayedTab && null != firstDisplayedTab.Form 
					&& ((ITabItem)firstDisplayedTab).Visible 
					&& tabGroup.Tabs.Contains( firstDisplayedTab ) )
				{
					tabGroup.FirstDisplayedTab = firstDisplayedTab;
				}

				if ( null != selectedTab && null != selectedTab.Form 
					&& ((ITabItem)selectedTab).Visible
					&& tabGroup.Tabs.Contains( selectedTab ) )
				{
					selectedTab.Activate( );
				}
			}
			finally
			{
				// Reset the flag after re-storing a tab group
				//
				this.restoringTabGroup = false;
			}
		}

		#endregion // Load

		#endregion Private Methods
	}
}
