namespace Infragistics.Win.UltraWinTabbedMdi
{
    using System;
    using System.ComponentModel;
    using System.ComponentModel.Design;
    using System.Drawing;
    using System.Drawing.Design;
    using System.Threading;
    using System.Windows.Forms;
    using System.Security;
    using System.Security.Permissions;
    using Infragistics.Shared;
    using Infragistics.Win;
    using Infragistics.Win.UltraWinTabs;
    using Infragistics.Win.IGControls;
    using Infragistics.Win.UltraWinTabbedMdi.Design;

    /// <summary>
    /// Manages tabs for an MDI parent form.
    /// </summary>
    public partial class UltraTabbedMdiManager : UltraComponentControlManagerBase, 
        IUltraLicensedComponent,
        IImageListProvider, 
        ISupportInitialize, 
        Infragistics.Win.UltraWinTabs.ITabbedMdiManager
    {
        #region Private Methods

        /// <summary>
        /// Gets the tab containing the specified form.
        /// </summary>
        /// <param name="form">the form to get the tab for</param>
        /// <param name="verifyFormIsInitialized">indicates if the form should be reinitialized if the TabbedMdi hasn't initialized the form</param>
        /// <param name="verifyTabGroup">indicates if the associated tab group should be verified based on the form's current visiblity state</param>
        /// <param name="createIfNull">indicates if a tab should be created if one doesn't already exist</param>
        /// <returns>MdiTab instance</returns>
        private MdiTab GetTabFromForm(Form form, bool verifyFormIsInitialized, bool verifyTabGroup, bool createIfNull)
        {
            // The lookup runs before any verification. A tab created further down by
            // CreateTabsForForms is looked up again and returned.
            MdiTab tab = this.GetTabFromForm(form);

            if (tab != null)
            {
                if (verifyFormIsInitialized && !tab.IsFormInitialized)
                    this.InitializeTabFormSettings(tab);

                // While an InitializeTab handler is running, the tab's group membership is left as
                // it is. Adding it to or removing it from a group here could re-enter tab setup
                // partway through.
                bool isTabInitializing = this.EventManager.InProgress(TabbedMdiEventIds.InitializeTab);

                if (verifyTabGroup && !isTabInitializing)
                {
                    // Group membership follows form visibility. A visible form with no group is
                    // placed in one. A hidden form still in a group is taken out.
                    if (tab.IsFormVisible && tab.TabGroup == null)
                        AddTabToTabGroup(tab);
                    else if (!tab.IsFormVisible && tab.TabGroup != null)
                        this.RemoveTabFromTabGroup(tab);
                }
            }
            // if a tab wasn't found, create one if requested and the form is in fact
            // a child of this control's parent.
            else if (createIfNull &&
                        this.MdiParent != null &&
                        !this.IsRestoringTabs &&
                        !this.restoringTabGroup &&
                        form != null &&
                        form.IsMdiChild &&
                        form.MdiParent == this.MdiParent &&
                        !form.IsDisposed &&
                        !form.Disposing &&
                        !this.IsDisposing)
                
            {
                // Made temp variable for readability.
                //
                Form[] forms = new Form[] { form };
                // Creation is refused while tabs or a tab group are being restored, while anything
                // is disposing, and for a form that is not an MDI child of this manager's parent.
                // Otherwise restored layouts would get duplicate tabs, and tabs would be made for
                // foreign forms.
                this.CreateTabsForForms(forms);
                tab = this.GetTabFromForm(form);
            }

            return tab;
        }

        /// <summary>
        /// Gets the tab containing the specified form.
        /// </summary>
        /// <param name="form">the form whos tab needs to be found</param>
        /// <returns>MdiTab instance</returns>
        private MdiTab GetTabFromForm(Form form)
        {
            // search the tab groups and their tabs
            foreach (MdiTabGroup tabGroup in this.TabGroups)
            {
                // Grouped tabs are searched before hidden tabs. The first tab whose Form matches
                // wins, and null is returned when no tab matches.
                foreach (MdiTab tab in tabGroup.Tabs)
                    if (tab.Form == form)
                        return tab;
            }

            // search the hidden tabs
            foreach (MdiTab tab in this.HiddenTabs)
            {
                if (tab.Form == form)
                    return tab;
            }

            return null;
        }

        /// <summary>
        /// Caches the last active tab.
        /// </summary>
        private void CacheLastActiveTabGroup()
        {
            MdiTab activeTab = this.ActiveTab;

            // The cached group changes only while an active tab sits in a group. With no active
            // tab, the cache is kept as long as that group still exists, so a later activation can
            // return to it.
            if (activeTab != null &&
				activeTab.TabGroup != null &&
				activeTab.TabGroup != this.lastActiveTabGroup)
			{
				this.lastActiveTabGroup = activeTab.TabGroup;
			}        
			// if there are no active tabs, see if the last
			// active tab group is still in existence. if not
			// reset it
			else if (activeTab == null && 
						this.lastActiveTabGroup != null &&
						!this.TabGroups.Contains( this.lastActiveTabGroup ))
			{
                this.lastActiveTabGroup = null;
            }
        }

        /// <summary>
        /// Increments the number of pending suspend layout requests.
        /// </summary>
        /// <returns>The number of suspend layout requests.</returns>
        private int SuspendLayout()
        {
            // Calls nest. Each SuspendLayout needs a matching ResumeLayout, and layout runs only
            // when the count falls back to zero.
            return ++suspendLayoutRequests;
        }

        /// <summary>
        /// Decrements the number of pending suspend layout requests and
        /// performs the layout if the last request was complete.
        /// </summary>
        /// <param name="positionControls">indicates if the controls should be positioned when the suspend requests hit 0</param>
        /// <returns>The number of pending suspend layout requests.</returns>
        private int ResumeLayout(bool positionControls)
        {
            // An unmatched resume is ignored instead of driving the count negative. A negative
            // count would never reach zero again.
            if (suspendLayoutRequests == 0)
                return 0;

            suspendLayoutRequests--;

            // Only the outermost resume positions the groups. For example, with two nested
            // suspends, the first resume leaves the count at 1 and does no layout.
            if (suspendLayoutRequests == 0)
            {
                if (positionControls)
                    this.PositionAndSizeTabGroups();
            }

            return suspendLayoutRequests;
        }

        /// <summary>
        /// Returns the associated tab group based on the splitter.
        /// </summary>
        /// <param name="splitter">the splitter bar</param>
        /// <returns>an MdiTabGroup instance or null</returns>
        private MdiTabGroup GetTabGroupFromSplitter(SplitterBarControl splitter)
        {
            if (splitter != null)
            {
                foreach (MdiTabGroup tabGroup in this.TabGroups)
                {
                    // The SplitterControls map is keyed by tab group, so this is a reverse lookup.
                    // It returns null when the splitter belongs to no current group.
                    if (this.SplitterControls[tabGroup] == splitter)
                        return tabGroup;
                }
            }

            return null;
        }

        /// <summary>
        /// Updates the last cached mdi client size.
        /// </summary>
        private void CachedMdiClientSize()
        {
            this.lastMdiClientSize = this.MdiClientSize;
        }

        private void ResetComponent(bool deserializing)
        {
            // Layout is held for all the resets below so the groups are positioned once at the
            // end, not after each property. The finally clause makes sure the count is released
            // even if a reset throws.
            this.SuspendLayout();

            try
            {
                this.ResetAllowHorizontalTabGroups();
                this.ResetAllowVerticalTabGroups();
                this.ResetAppearance();
                this.ResetAppearances();
                base.ResetCursor();

                // During deserialization the image list is left alone, because the serialized
                // value will assign it.
                if (!deserializing)
                    this.ResetImageList();

                this.ResetImageSize();
                this.ResetImageTransparentColor();
                this.ResetMaxTabGroups();
                this.ResetOrientation();
                this.ResetShowToolTips();
                this.ResetSplitterAppearance();
                this.ResetSplitterBorderStyle();
                this.ResetSplitterWidth();
                this.ResetTabGroups();
                this.ResetTabGroupSettings();
                this.ResetTabSettings();
                this.ResetUseMnemonics();
                this.ResetBorderColor();
                // These properties have no Reset method called here, so they are set to their
                // default values directly.
                this.BorderStyle = MdiClientBorderStyle.Solid;
                this.AlphaBlendMode = AlphaBlendMode.Disabled;
                this.FlatMode = false;
                this.SupportThemes = true;
                this.Enabled = true;
            }
            finally
            {
                this.ResumeLayout(true);
            }
        }

        /// <summary>
        /// Recursively finds the control with focus and reactivates it.
        /// </summary>
        private void ReactivateFocusedControl(Control control)
        {
            if (control == null)
                return;

            // Only the chain of controls that contains focus is walked. At each level the descent
            // follows the first child holding focus, and the loop then stops.
            if (!control.ContainsFocus)
                return;

            if (control.Focused)
            {
                using (UltraTabbedMdiManager.FocusHelper focuser = new FocusHelper())
                {
                    // Disabling and re-enabling a focusable control makes it give up focus and get
                    // it back.
                    focuser.ToggleFocus(control);
                }
            }

            foreach (Control subControl in control.Controls)
            {
                if (subControl.Focused || subControl.ContainsFocus)
                {
                    this.ReactivateFocusedControl(subControl);
                    break;
                }
            }
        }

        private void SetRedraw(bool redrawOn)
        {
            // Once an assert has been refused, hasUnmanagedCodeRights stays false, and later calls
            // return at once instead of failing again.
            if (this.mdiClient == null || !hasUnmanagedCodeRights)
                return;

            try
            {
                // The native redraw call needs unmanaged code permission. The assert lets
                // partially trusted callers reach it when this assembly holds that right.
                new SecurityPermission(SecurityPermissionFlag.UnmanagedCode).Assert();
                NativeWindowMethods.SetRedraw(this.mdiClient, redrawOn, redrawOn);

                if (redrawOn && this.mdiClient != null)
                {
                    // After redraw is turned back on, the focused control inside the MDI client is
                    // reactivated.
                    this.ReactivateFocusedControl(this.mdiClient);
                }
            }
            catch (SecurityException)
            {
                hasUnmanagedCodeRights = false;
            }
        }

        private void UpdateBorderStyle()
        {
            if (!this.IsMdiClientSubclassed)
                return;

            this.mdiClientSubclasser.VerifyBorderStyle();
        }

        private void DisableMdiClientRedraw()
        {
            // The native call is made only for a live, created handle. It would fail on a client
            // whose handle is missing or being destroyed.
            if (this.mdiClient != null &&
                this.mdiClient.IsHandleCreated &&
                !this.mdiClient.IsDisposed &&
                !this.mdiClient.Disposing)
                NativeWindowMethods.SetRedraw(this.mdiClient, false, false);
        }

        private void DelayedRedraw()
        {
            if (!this.WaitingForDelayedRedraw)
            {
                // Without a parent handle, BeginInvoke cannot post the call, so the redraw is
                // deferred until the application goes idle.
                if (this.MdiParent == null || !this.MdiParent.IsHandleCreated)
                {
                    this.hookedIdle = true;
                    Application.Idle += new EventHandler(this.OnApplicationIdle);
                    return;
                }

                // The IAsyncResult is kept so WaitingForDelayedRedraw can tell that a redraw is
                // already queued, and so that a second one is not posted.
                this.delayedRedraw = this.MdiParent.BeginInvoke(new MethodInvoker(this.DelayedMdiClientRedraw));
            }
        }

        private void InitializeTabContextMenu(MdiTab tab, MdiTabContextMenu menuType)
        {
            // The menu is cleared first, so a tab with no group gets an empty menu rather than the
            // previous tab's items.
            this.TabContextMenu.MenuItems.Clear();

            if (tab == null ||
                tab.TabGroup == null)
                return;

            bool canCreateNewGroup = this.CanCreateNewGroup;
            
            // A new group may split the other way only while there is at most one group. With two
            // or more groups, only the current orientation is offered.
            bool showNewHorizontalGroup = this.AllowHorizontalTabGroups &&
                                            canCreateNewGroup &&
                                            (this.Orientation == Orientation.Horizontal || this.TabGroups.Count <= 1);
            
            bool showNewVerticalGroup = this.AllowVerticalTabGroups &&
                                        canCreateNewGroup && 
                                        (this.Orientation == Orientation.Vertical || this.TabGroups.Count <= 1);

            MdiTabGroup tabGroup = tab.TabGroup;
            int tabGroupIndex = tabGroup.Index;

            // "Next" needs a group after this one, and "Previous" needs a group before it. For
            // example, with 3 groups, index 0 gets only Next, index 2 gets only Previous, and
            // index 1 gets both.
            bool showMoveToNextGroupItem = (tabGroupIndex >= 0 && tabGroupIndex < this.TabGroups.Count - 1);

            bool showMoveToPreviousGroupItem = (tabGroupIndex > 0 && tabGroupIndex <= this.TabGroups.Count - 1);

            bool showClose = tab.SettingsResolved.AllowClose;

            // A group with a single tab cannot split off a new group, because that would leave the
            // source group empty.
            if (tabGroup.Tabs.Count == 1)
            {
                showNewVerticalGroup = false;
                showNewHorizontalGroup = false;
            }

            // Any move between groups, new groups included, requires the tab to allow dragging
            // across groups.
            if (tab.SettingsResolved.AllowDrag != MdiTabDragStyle.WithinAndAcrossGroups)
            {
                showMoveToNextGroupItem = false;
                showMoveToPreviousGroupItem = false;
                showNewVerticalGroup = false;
                showNewHorizontalGroup = false;
            }

            // A neighbouring group that refuses drops hides the matching move item.
            if (showMoveToNextGroupItem && this.TabGroups[tabGroupIndex + 1].SettingsResolved.AllowDrop == false)
                showMoveToNextGroupItem = false;

            if (showMoveToPreviousGroupItem && this.TabGroups[tabGroupIndex - 1].SettingsResolved.AllowDrop == false)
                showMoveToPreviousGroupItem = false;

            switch (menuType)
            {
                case MdiTabContextMenu.Default:

                    if (showClose)
                    {
                        this.TabContextMenu.MenuItems.Add(this.GetMenuItem(MdiTabMenuItems.Close));
                        this.GetMenuItem(MdiTabMenuItems.CloseSeparator);
                        // The separator after Close is added only when at least one group item
                        // follows it, so the menu never ends in a separator.
                        if (showNewHorizontalGroup ||
                            showNewVerticalGroup ||
                            showMoveToNextGroupItem ||
                            showMoveToPreviousGroupItem)
                            this.TabContextMenu.MenuItems.Add(this.GetMenuItem(MdiTabMenuItems.CloseSeparator));
                    }

                    if (showNewHorizontalGroup)
                        this.TabContextMenu.MenuItems.Add(this.GetMenuItem(MdiTabMenuItems.NewHorizontalGroup));

                    if (showNewVerticalGroup)
                        this.TabContextMenu.MenuItems.Add(this.GetMenuItem(MdiTabMenuItems.NewVerticalGroup));

                    if (showMoveToNextGroupItem)
                        this.TabContextMenu.MenuItems.Add(this.GetMenuItem(MdiTabMenuItems.MoveToNextGroup));

                    if (showMoveToPreviousGroupItem)
                        this.TabContextMenu.MenuItems.Add(this.GetMenuItem(MdiTabMenuItems.MoveToPreviousGroup));
                    break;

                case MdiTabContextMenu.Reposition:
                    if (showNewHorizontalGroup)
                        this.TabContextMenu.MenuItems.Add(this.GetMenuItem(MdiTabMenuItems.NewHorizontalGroup));

                    if (showNewVerticalGroup)
                        this.TabContextMenu.MenuItems.Add(this.GetMenuItem(MdiTabMenuItems.NewVerticalGroup));
                    if (showMoveToNextGroupItem)
                        this.TabContextMenu.MenuItems.Add(this.GetMenuItem(MdiTabMenuItems.MoveToNextGroup));

                    if (showMoveToPreviousGroupItem)
                        this.TabContextMenu.MenuItems.Add(this.GetMenuItem(MdiTabMenuItems.MoveToPreviousGroup));

                    // In the reposition menu, the group items come first. The separator goes
                    // before Cancel only when there is something above it, and Cancel is always
                    // present.
                    if (showNewHorizontalGroup ||
                        showNewVerticalGroup ||
                        showMoveToNextGroupItem ||
                        showMoveToPreviousGroupItem)
                        this.TabContextMenu.MenuItems.Add(this.GetMenuItem(MdiTabMenuItems.CancelSeparator));

                    this.TabContextMenu.MenuItems.Add(this.GetMenuItem(MdiTabMenuItems.Cancel));
                    break;
            }
        }

		internal MdiTabMenuItems GetMenuType(MenuItem menuItem )
		{
			if ( this.menuItems != null && menuItem != null )
			{
				for ( int i = 0; i < this.menuItems.Length; i++ )
				{
					if ( this.menuItems[i] == menuItem )
						return (MdiTabMenuItems)i;
				}
			}

			// Returns one below the first menu value when the item is null or not one of the
			// cached items. That value is outside the enum, so OnMenuItemDisposed's Enum.IsDefined
			// check skips it and OnMenuItemClick's switch matches no case.
			return MdiTabMenuItems.Close - 1;
		}

		private MenuItem GetMenuItem( MdiTabMenuItems menuItem )
		{
			// Create the items array on demand since we may not need them and
			// it takes up memory
			//
			if ( this.menuItems == null )
				this.menuItems = new MenuItem[Enum.GetValues(typeof(MdiTabMenuItems)).Length];

			// The enum value doubles as the cache index, so the enum values must stay contiguous
			// from zero. The array length comes from the count of enum values.
			int menuItemIndex = (int)menuItem;

			if ( this.menuItems[menuItemIndex] == null )
			{
				switch ( menuItem )
				{
					case MdiTabMenuItems.Close:
						this.menuItems[menuItemIndex] = new IGMenuItem( SR.GetString( "MenuItemClose" ), new System.EventHandler( MenuItemClickHandler ) );
						break;
					case MdiTabMenuItems.CloseSeparator:
						this.menuItems[menuItemIndex] = new IGMenuItem( "-" );
						break;
					case MdiTabMenuItems.NewHorizontalGroup:
						this.menuItems[menuItemIndex] = new IGMenuItem( SR.GetString( "MenuItemNewHorizontalGroup" ), new System.EventHandler(MenuItemClickHandler) );
                        ((IGMenuItem)this.menuItems[menuItemIndex]).Image = this.NewHorizontalGroupImage;
						break;
					case MdiTabMenuItems.NewVerticalGroup:
						this.menuItems[menuItemIndex] = new IGMenuItem( SR.GetString( "MenuItemNewVerticalGroup" ), new System.EventHandler(MenuItemClickHandler) );
                        ((IGMenuItem)this.menuItems[menuItemIndex]).Image = this.NewVerticalGroupImage;
						break;
					case MdiTabMenuItems.MoveToNextGroup:
						this.menuItems[menuItemIndex] = new IGMenuItem( SR.GetString( "MenuItemMoveToNextGroup" ), new System.EventHandler(MenuItemClickHandler) );
						break;
					case MdiTabMenuItems.MoveToPreviousGroup:
						this.menuItems[menuItemIndex] = new IGMenuItem( SR.GetString( "MenuItemMoveToPreviousGroup" ), new System.EventHandler(MenuItemClickHandler) );
						break;
					case MdiTabMenuItems.CancelSeparator:
						this.menuItems[menuItemIndex] = new IGMenuItem( "-" );
						break;
					case MdiTabMenuItems.Cancel:
						this.menuItems[menuItemIndex] = new IGMenuItem( SR.GetString( "MenuItemCancel" ), new System.EventHandler(MenuItemClickHandler) );
						break;
				}

				// need to unhook from the event
				//
				this.menuItems[menuItemIndex].Disposed += this.MenuItemDisposedHandler;
			}
			else
			{
				switch ( menuItem )
				{
					// A cached item has its text refreshed on every fetch, so a change to the
					// resource strings shows on the next popup. Separators keep their "-" text.
					case MdiTabMenuItems.Close:
						this.menuItems[menuItemIndex].Text = SR.GetString("MenuItemClose");
						break;
					case MdiTabMenuItems.NewHorizontalGroup:
						this.menuItems[menuItemIndex].Text = SR.GetString("MenuItemNewHorizontalGroup");
						break;
					case MdiTabMenuItems.NewVerticalGroup:
						this.menuItems[menuItemIndex].Text = SR.GetString("MenuItemNewVerticalGroup");
						break;
					case MdiTabMenuItems.MoveToNextGroup:
						this.menuItems[menuItemIndex].Text = SR.GetString("MenuItemMoveToNextGroup");
						break;
					case MdiTabMenuItems.MoveToPreviousGroup:
						this.menuItems[menuItemIndex].Text = SR.GetString("MenuItemMoveToPreviousGroup");
						break;
					case MdiTabMenuItems.Cancel:
						this.menuItems[menuItemIndex].Text = SR.GetString("MenuItemCancel");
						break;
				}

			}

			return this.menuItems[menuItemIndex];
			
		}

		private void OnContextMenuPopup( object sender, EventArgs e)
		{
            if (this.ignoreContextMenuPopup)
                return;

			if ( sender == this.tabContextMenu )
			{
				// The tab is found from the current mouse position. A popup away from any tab
				// clears the menu so that nothing is shown.
				MdiTab tab = this.TabFromPoint( Control.MousePosition );

				if ( tab == null )
				{
					this.tabContextMenu.MenuItems.Clear();
					return;
				}

				this.InitializeTabContextMenu( tab, MdiTabContextMenu.Default );

				ICustomMdiTab customTab = tab.CustomMdiTab;

				// The custom tab may adjust the menu before the InitializeContextMenu event, so
				// handlers see its changes.
				if ( customTab != null )
					customTab.InitializeMenu( this.TabContextMenu );                

				// The tab is stored for OnMenuItemClick, because the click arrives later with only
				// the menu item as sender.
				this.tabForContextMenu = tab;

				MdiTabContextMenuEventArgs initContextMenuArgs = new MdiTabContextMenuEventArgs(this, tab, this.TabContextMenu, MdiTabContextMenu.Default);
				this.InvokeEvent( TabbedMdiEventIds.InitializeContextMenu, initContextMenuArgs );
		
				// A handler that cancels the event gets an empty menu.
				if ( initContextMenuArgs.Cancel )
				{
					this.TabContextMenu.MenuItems.Clear();
					return;
				}
			}
			else
			{
				// Popups from any other menu drop the stored tab, so a later click acts on no tab.
				this.tabForContextMenu = null;
			}
		}

		private void OnMenuItemClick( object sender, EventArgs e )
		{
			if ( this.tabForContextMenu == null )
				return;

			MdiTabMenuItems type = this.GetMenuType( sender as MenuItem );

			MdiTab tab = this.tabForContextMenu;

			if ( tab == null )
				return;

			switch ( type )
			{
				case MdiTabMenuItems.Close:
					tab.Close();
					break;
				case MdiTabMenuItems.MoveToNextGroup:
					this.MoveToGroup( tab, MdiTabGroupPosition.Next );

					// Activation happens after the move, so the tab becomes active in its new
					// group.
					if ( tab.CanActivate )
						tab.Activate();
					break;
				case MdiTabMenuItems.MoveToPreviousGroup:
					this.MoveToGroup( tab, MdiTabGroupPosition.Previous );

					if ( tab.CanActivate )
						tab.Activate();
					break;
				case MdiTabMenuItems.NewHorizontalGroup:
					// The manager's orientation is switched before the move, so the new group is
					// laid out in the requested direction.
					this.Orientation = Orientation.Horizontal;
					tab.MoveToNewGroup();                    

					if ( tab.CanActivate )
						tab.Activate();
					break;
				case MdiTabMenuItems.NewVerticalGroup:
					this.Orientation= Orientation.Vertical;
					tab.MoveToNewGroup();                    

					if ( tab.CanActivate )
						tab.Activate();
					break;
				case MdiTabMenuItems.Cancel:
					break;
				case MdiTabMenuItems.CloseSeparator:
					break;
				case MdiTabMenuItems.CancelSeparator:
					break;
			}
		}

		private void OnMenuItemDisposed( object sender, EventArgs e )
		{
			MenuItem item = sender as MenuItem;

			if ( item == null )
				return;

			// Detached first so a repeated Disposed notification does not run this cleanup twice.
			item.Disposed -= this.MenuItemDisposedHandler;

            // Wrap this in a try-catch since in some cases, the menuitem
            // may already have been disposed.
            //
            if (!this.IsDisposing)
            {
                // If the manager is itself being disposed, the click handler is not unhooked here.
                // In the other case the unhook is guarded because the item may already be torn
                // down.
                try
                {
                    item.Click -= this.MenuItemClickHandler;
                }
                catch (NullReferenceException) { }
            }

			// Now clear the appropriate reference
			//
			MdiTabMenuItems menuItem = this.GetMenuType( item );

			// Only a slot for a defined item is cleared. An item not found in the cache gives the
			// out-of-range value from GetMenuType, which would otherwise index outside the array.
			if ( Enum.IsDefined( typeof(MdiTabMenuItems), menuItem ) )
				menuItems[(int)menuItem] = null;
		}
        #endregion //Private Methods

        #region SetAllowDrop

        private bool CanSetAllowDrop
        {
            get
            {
                // Setting AllowDrop needs a single-threaded apartment thread, and is skipped at
                // design time.
                return !this.DesignMode &&
                        Thread.CurrentThread.ApartmentState == ApartmentState.STA;
            }
        }

        private void InitializeAllowDrop(bool value)
        {
            // While initializing, the value is not pushed to controls.
            if (this.IsInitializing || this.DesignMode)
                return;

            if (!this.CanSetAllowDrop)
                return;

            foreach (MdiTabGroupControl control in this.TabGroupControls.Values)
            {
                control.AllowDrop = value;
            }
        }

        #endregion // SetAllowDrop

        #region Interface Implementations

        ImageList IImageListProvider.ImageList
        {
            get { return imageList; }
        }

        void ISupportInitialize.BeginInit()
        {
            // The flag is set before OnBeginInit, so code run from it sees the initializing state.
            this.isInitializing = true;
            this.OnBeginInit();
        }

        void ISupportInitialize.EndInit()
        {
            // The flag is cleared before hooking the MDI parent, so hooking and OnEndInit do the
            // work that was skipped while initializing, including the enabled-state handling.
            this.isInitializing = false;
            this.HookMdiParent();
            this.OnEndInit();
        }

        bool Infragistics.Win.UltraWinTabs.ITabbedMdiManager.Enabled
        {
            get { return base.Enabled; }
            set { base.Enabled = value; }
        }

        Form Infragistics.Win.UltraWinTabs.ITabbedMdiManager.MdiParent
        {
            get { return this.MdiParent; }
        }

        #endregion // Interface Implementations

    #region ElementsInternal

    /// <summary>
       /// Contains the component's license, extender providers should demand a valid license at all entry points where functionality is being used, if the provider is licensed at design time, licenses should be embedded into the assembly
       /// </summary>
       UltraLicense Infragistics.Shared.IUltraLicensedComponent.License
    {
           get { return this.license; }
       }

    #endregion // ElementsInternal

        #region Properties

        #region Public Properties

        #region About

        /// <summary>
        /// Opens the 'About' dialog
        /// </summary>
                [LocalizedDescription("LD_MenuItemInfo_P_About")]
        [LocalizedCategory("LC_Design")]
        [EditorBrowsable(EditorBrowsableState.Never)]
        [MergableProperty(false)]
        [DesignOnly(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [ParenthesizePropertyName(true)]        
        [Editor(typeof(Infragistics.Shared.AboutDialogEditor), typeof(UITypeEditor))]
        public object About
        {
            get
            {
                return null;
            }
        }

            #endregion // About

		/// <summary>Indicates if the control is visible</summary>
        [EditorBrowsable(EditorBrowsableState.Never)]
        [Browsable(false)]
        public override bool Visible
        {
            get
            {
                return base.Visible;
            }
            set
            {
                // Visibility cannot be changed. See ChangeControlsVisibleState.
                throw new NotSupportedException(SR.GetString("LE_V2_Exception_48"));
            }
        }
        #endregion //Public Properties

        #endregion //Properties

        #region Protected Methods

        #region InvalidateControls

        /// <summary>
        /// Invalidates all the contols contained by the WinControlsHolder.
        /// </summary>
        protected override void InvalidateControls()
        {
            // invalidate all the contained tab group control
            foreach (MdiTabGroupControl tabGroupControl in this.TabGroupControls.Values)
            {
                // Invalidating a control without a handle would have nothing to repaint, so such
                // controls are skipped.
                if (tabGroupControl.IsHandleCreated)
                    tabGroupControl.Invalidate();
            }

            // invalidate all the contained swapper controls
            foreach (SplitterBarControl splitterControl in this.SplitterControls.Values)
            {
                if (splitterControl.IsHandleCreated)
                    splitterControl.Invalidate();
            }
        }

        #endregion // InvalidateControls

        #region DirtyChildElements

        /// <summary>
        /// Dirties the child elements of all the contained controls
        /// </summary>
        protected override void DirtyChildElements()
        {
            // dirty the child elements of all the contained tab group controls
            foreach (MdiTabGroupControl tabGroupControl in this.TabGroupControls.Values)
            {
                UIElement mainElement = ((IUltraControlElement)tabGroupControl).MainUIElement;

                // The current drawing state is passed on, so elements that are mid-paint are
                // dirtied accordingly.
                if (mainElement != null)
                    mainElement.DirtyChildElements(mainElement.IsDrawing);
            }

            // dirty the child elements of all the contained splitter controls
            foreach (SplitterBarControl splitterControl in this.SplitterControls.Values)
            {
                UIElement mainElement = ((IUltraControlElement)splitterControl).MainUIElement;

                if (mainElement != null)
                    mainElement.DirtyChildElements(mainElement.IsDrawing);
            }
        }

        #endregion // DirtyChildElements

        /// <summary>
        /// Changing the visible state of the contained controls is not supported.
        /// </summary>
        protected override void ChangeControlsVisibleState()
        {
            //changing a parent form's visibility state resets
            //all its child forms to visile if before it was visible.
            //This is by design in Windows.Forms.Form control and
            //is constrained by the operating system.
            throw new NotSupportedException(SR.GetString("LE_V2_Exception_48"));
        }

        /// <summary>
        /// Updates the contained controls when the enabled state changes.
        /// </summary>
        protected override void ChangeControlsEnabledState()
        {
            // if we're initializing, don't worry about it now, because
            // we'll do it in endinit
            if (this.IsInitializing)
                return;

			//	We need to initialize (or restore) the intialization 
			//	state of the mdi tab forms when the mdi manager is
			//	enabled or disabled.
			//
			if (this.Enabled)
			{
				this.InitializeMdiTabForms(false);
                this.CreateTabGroupControls();
                this.CreateSplitterControls();
                this.UpdateBorderStyle();
                this.PositionAndSizeTabGroups();
			}
			else
			{
                // Disabling tears down in reverse: splitters before the groups they separate. The
                // forms then get their settings restored, and Cascade lays the plain MDI children
                // out again.
                this.RemoveSplitterControls();
                this.RemoveTabGroupControls();
				this.InitializeMdiTabForms(true);
                this.UpdateBorderStyle();
                this.mdiClient.LayoutMdi(MdiLayout.Cascade);
			}
        }

        #endregion // Protected Methods

        #region End Update

        /// <summary>
        /// Ends the update and repositions the tab groups.
        /// </summary>
        public override void EndUpdate()
        {
            base.EndUpdate();

            // Positioning happens after the base class ends the update, so layout held back during
            // the update is applied once.
            this.PositionAndSizeTabGroups();
        }

        #endregion // End Update

        #region Events

        #region InitializeContextMenu

        /// <summary>
        /// Event that is fired to initialize menu to be displayed in response to a user right clicking on a TabGroup.
        /// </summary>
		[LocalizedCategory("LC_Behavior")]
		[LocalizedDescription("LD_UltraTabbedMdiManager_E_InitializeContextMenu")]
		public event MdiTabContextMenuEventHandler InitializeContextMenu
		{			
			add
			{
				Events.AddHandler( EventInitializeContextMenu, value );
			}

			remove
			{
				Events.RemoveHandler( EventInitializeContextMenu, value );
			}
		}

        #endregion //InitializeContextMenu

        #region InitializeTab

        /// <summary>
        /// Event that is fired to initialize a <see cref="MdiTab"/>.
        /// </summary>
		[LocalizedCategory("LC_Appearance")]
		[LocalizedDescription("LD_UltraTabbedMdiManager_E_InitializeTab")]
		public event MdiTabEventHandler InitializeTab
		{
			add
			{
				Events.AddHandler( EventInitializeTab, value );
			}

			remove
			{
				Events.RemoveHandler( EventInitializeTab, value );
			}
		}

        #endregion //InitializeTab

        #region InitializeTabGroup

        /// <summary>
        /// Event that is fired to initialize a <see cref="MdiTabGroup"/>.
        /// </summary>
		[LocalizedCategory("LC_Appearance")]
		[LocalizedDescription("LD_UltraTabbedMdiManager_E_InitializeTabGroup")]
		public event MdiTabGroupEventHandler InitializeTabGroup
		{
			add
			{
				Events.AddHandler( EventInitializeTabGroup, value );
			}

			remove
			{
				Events.RemoveHandler( EventInitializeTabGroup, value );
			}
		}

        #endregion //InitializeTabGroup

        #region RestoreTab

        /// <summary>
        /// Event that is fired to provide the manager with information about a tab to that only existed in XML.
        /// </summary>
		[LocalizedCategory("LC_Data")]
		[LocalizedDescription("LD_UltraTabbedMdiManager_E_RestoreTab")]
		public event RestoreTabEventHandler RestoreTab
		{
			add
			{
				Events.AddHandler( EventRestoreTab, value );
			}

			remove
			{
				Events.RemoveHandler( EventRestoreTab, value );
			}
		}

        #endregion //RestoreTab

        #region TabClosing
        /// <summary>
        /// Occurs immediately before a <see cref="MdiTab"/> is closed. This event can be cancelled.
        /// </summary>
		[LocalizedCategory("LC_Behavior")]
		[LocalizedDescription("LD_UltraTabbedMdiManager_E_TabClosing")]
		public event CancelableMdiTabEventHandler TabClosing
		{			
			add
			{
				Events.AddHandler( EventTabClosing, value );
			}

			remove
			{
				Events.RemoveHandler( EventTabClosing, value );
			}
		}

        #endregion //TabClosing

        #region TabClosed
        /// <summary>
        /// Occurs after tab is closed. This event cannot be cancelled.
        /// </summary>
		[LocalizedCategory("LC_Behavior")]
		[LocalizedDescription("LD_UltraTabbedMdiManager_E_TabClosed")]
		public event MdiTabEventHandler TabClosed
		{			
			add
			{
				Events.AddHandler( EventTabClosed, value );
			}

			remove
			{
				Events.RemoveHandler( EventTabClosed, value );
			}
		}

        #endregion //TabClosed

        #region TabDragging
        /// <summary>
        /// Occurs immediately after a drag operation starts on a tab. This event provides an opportunity to verify the tab can be dragged and also enables you to override the default drag image. This event can be cancelled.
        /// </summary>
		[LocalizedCategory("LC_DragDrop")]
		[LocalizedDescription("LD_UltraTabbedMdiManager_E_TabDragging")]
		public event CancelableMdiTabEventHandler TabDragging
		{			
			add
			{
				Events.AddHandler( EventTabDragging, value );
			}

			remove
			{
				Events.RemoveHandler( EventTabDragging, value );
			}
		}

        #endregion //TabDragging

        #region TabDropped
        /// <summary>
        /// Occurs immediately after a tab is dropped. This event can be cancelled.
        /// </summary>
		[LocalizedCategory("LC_DragDrop")]
		[LocalizedDescription("LD_UltraTabbedMdiManager_E_TabDropped")]
		public event MdiTabDroppedEventHandler TabDropped
		{			
			add
			{
				Events.AddHandler( EventTabDropped, value );
			}

			remove
			{
				Events.RemoveHandler( EventTabDropped, value );
			}
		}

        #endregion //TabDropped
		
		#region TabDragOver
        /// <summary>
        /// Occurs when a dragged tab is over a <see cref="MdiTabGroup"/>.
        /// This event enables verifying information prior to the <see cref="TabDropped"/> event. Additionally this event enables special cases of cancelling a drop on a specific group. 
        /// </summary>
		[LocalizedCategory("LC_DragDrop")]
		[LocalizedDescription("LD_UltraTabbedMdiManager_E_TabDragOver")]
		public event MdiTabDragOverEventHandler TabDragOver
		{			
			add
			{
				Events.AddHandler( EventTabDragOver, value );
			}

			remove
			{
				Events.RemoveHandler( EventTabDragOver, value );
			}
		}

        #endregion //TabDragOver

        #region TabGroupResizing
        /// <summary>
        /// Occurs when a user resizes a group of tabs. This event is raised during the resize operation, and can be cancelled.
        /// </summary>
		[LocalizedCategory("LC_Layout")]
		[LocalizedDescription("LD_UltraTabbedMdiManager_E_TabGroupResizing")]
		public event MdiTabGroupResizingEventHandler TabGroupResizing
		{			
			add
			{
				Events.AddHandler( EventTabGroupResizing, value );
			}

			remove
			{
				Events.RemoveHandler( EventTabGroupResizing, value );
			}
		}

        #endregion //TabGroupResizing

        #region TabGroupResized
        /// <summary>
        /// Occurs after a group of tabs is resized. This event cannot be cancelled.
        /// </summary>
		[LocalizedCategory("LC_Layout")]
		[LocalizedDescription("LD_UltraTabbedMdiManager_E_TabGroupResized")]
		public event MdiTabGroupResizedEventHandler TabGroupResized
		{			
			add
			{
				Events.AddHandler( EventTabGroupResized, value );
			}

			remove
			{
				Events.RemoveHandler( EventTabGroupResized, value );
			}
		}

        #endregion //TabGroupResized

		#region TabGroupScrolling
        /// <summary>
        /// Occurs when a <see cref="MdiTabGroup"/> is about to be scrolled. This event can be cancelled.
        /// </summary>
		[LocalizedCategory("LC_Layout")]
		[LocalizedDescription("LD_UltraTabbedMdiManager_E_TabGroupScrolling")]
		public event MdiTabGroupScrollingEventHandler TabGroupScrolling
		{			
			add
			{
				Events.AddHandler( EventTabGroupScrolling, value );
			}

			remove
			{
				Events.RemoveHandler( EventTabGroupScrolling, value );
			}
		}

        #endregion //TabGroupScrolling 

        #region TabGroupScrolled
        /// <summary>
        /// Occurs after a <see cref="MdiTabGroup"/> is scrolled. This event cannot be cancelled.
        /// </summary>
		[LocalizedCategory("LC_Layout")]
		[LocalizedDescription("LD_UltraTabbedMdiManager_E_TabGroupScrolled")]
		public event MdiTabGroupScrolledEventHandler TabGroupScrolled
		{			
			add
			{
				Events.AddHandler( EventTabGroupScrolled, value );
			}

			remove
			{
				Events.RemoveHandler( EventTabGroupScrolled, value );
			}
		}

        #endregion //TabGroupScrolled 

        #region TabSelecting
        /// <summary>
        /// Occurs when a tab is selecting in response to a user action. Unlike the <see cref="MdiTab.Activate"></see> or <see cref="MdiTab.Select"></see> methods, this event is only raised when  a tab is selected as a result of a user action.
        /// </summary>
		[LocalizedCategory("LC_Appearance")]
		[LocalizedDescription("LD_UltraTabbedMdiManager_E_TabSelecting")]
		public event CancelableMdiTabEventHandler TabSelecting
		{			
			add
			{
				Events.AddHandler( EventTabSelecting, value );
			}

			remove
			{
				Events.RemoveHandler( EventTabSelecting, value );
			}
		}
        #endregion //TabSelecting

        #endregion //Events

        #region FocusHelper

        /// <summary>
        /// This class owns no resources. Dispose only suppresses finalization, and the using block
        /// in ReactivateFocusedControl just scopes the call.
        /// </summary>
        internal class FocusHelper :IDisposable
        {
            internal void ToggleFocus(Control control)
            {
                // A control that cannot take focus is left enabled and untouched.
                if (control.CanFocus)
                {
                    control.Enabled = false;
                    control.Enabled = true;
                }
            }

            #region IDisposable Members

            public void Dispose()
            {
                GC.SuppressFinalize(this);
            }

            #endregion
        }

        #endregion FocusHelper
    }
}
