namespace Infragistics.Win.UltraWinDock {
    using System;
    using System.Collections;
    using System.ComponentModel.Design;
    using System.ComponentModel;
    using System.ComponentModel.Design.Serialization;
    using System.Collections.Specialized;
    using System.Drawing;
    using System.Drawing.Design;
    using System.Drawing.Text;
    using System.Reflection;
    using System.Security;
    using System.Security.Permissions;
    using System.Windows.Forms;
    using System.Windows.Forms.Design;
    using Infragistics.Shared;
    using Infragistics.Win;
    using Infragistics.Win.Design;
    using IGControls = Infragistics.Win.IGControls;
    using Infragistics.Win.UltraWinDock.Design;

	public partial class UltraDockManager : 
		UltraComponentControlManagerBase,
		IUltraLicensedComponent,
		System.Runtime.Serialization.ISerializable,
		System.Runtime.Serialization.IDeserializationCallback,
		IImageListProvider,
		ISupportInitialize {

		#region GetHostControlForm & HookHostControlForm

		/// <summary>
		/// Unhooks any previous form first so handlers are never attached twice, then hooks the
		/// form holding the host control and that form's parent form. Failures are swallowed,
		/// leaving the manager unhooked.
		/// </summary>
		private void HookHostControlForm( )
		{
			this.UnhookHostControlForm( );

			if ( null == this.HostControl )
				return;

			try
			{
				new UIPermission( UIPermissionWindow.AllWindows ).Assert( );

				Form form = this.HostControl.FindForm( );

				if ( null != form )
				{
					this.hookedHostControlForm = form;

					form.Activated += this.FormActivateHandler;
					form.Deactivate += this.FormDeactivateHandler;
					form.ParentChanged += new EventHandler( this.OnFormParentChanged );
					form.VisibleChanged += new EventHandler( this.OnHostVisibleChanged );
					form.SizeChanged += new EventHandler( this.OnFormSizeChanged );

					// A form not yet created gets its floating windows reset from Load; an already
					// created modal form gets them reset now.
					if ( ! form.Created )
						form.Load += this.FormLoadHandler;
					else if ( form.Modal )
						this.ResetOwnedFloatingWindows( );
				}

				this.InitializeFloatingWindowOwnerForm( );

				this.HookHostFormParent( );
			}
			catch	{ }
		}

		private void UnhookHostControlForm( )
		{
			if ( null == this.hookedHostControlForm )
				return;

			this.UnhookHostFormParent( );

			try
			{
				new UIPermission( UIPermissionWindow.SafeTopLevelWindows ).Assert( );

				Form form = this.hookedHostControlForm as Form;

				if ( null != form )
				{
					// The field is cleared before the handlers are detached so a reentrant call
					// returns at the null check above.
					this.hookedHostControlForm = null;

					form.Activated -= this.FormActivateHandler;
					form.Deactivate -= this.FormDeactivateHandler;
					// Detaching with a new delegate works because delegate removal compares target
					// and method, not the instance.
					form.ParentChanged -= new EventHandler( this.OnFormParentChanged );
					form.VisibleChanged -= new EventHandler( this.OnHostVisibleChanged );
					form.SizeChanged -= new EventHandler( this.OnFormSizeChanged );
					form.Load -= this.FormLoadHandler;
				}
			}
			catch	{ }
		}

		private void DelayedHostFormHook( )
		{
			this.HookHostControlForm( );
		}

		// These need to be called when the parent of the form is changed.
		// The host form may be within another form and that other form may
		// become activated.
		//
		private void OnFormParentChanged( object sender, EventArgs e )
		{
			this.NotifyPossibleActivePaneChange( );

			this.HookHostFormParent( );
		}

		// Call NotifyPossibleActivePaneChange as well on the host form's parents' activated events.
		//
		private void OnFormMdiChildActivated( object sender, EventArgs e )
		{
			this.NotifyPossibleActivePaneChange( );
		}

		// Reset the visibility of the floating windows when the form size changes
		private void OnFormSizeChanged(object sender, System.EventArgs e)
		{
			if ( null != this.HostControl 
				&& ! this.IsDisposing && ! this.HostControl.Disposing && ! this.HostControl.IsDisposed )
			{
				this.ResetFloatingWindowVisibility( this.HostControl.Visible );
			}
		}

		// Host form's parent could change and the new one could be an mdi parent 
		// form in which case the dockablepanebase needs to use different
		// owner form.
		//
		private void HookHostFormParent( )
		{
			// At most one parent form is hooked; any previous one is released before looking
			// again.
			this.UnhookHostFormParent( );

			if ( null == this.hookedHostControlForm )
				return;

			try
			{
				new UIPermission( UIPermissionWindow.AllWindows ).Assert( );

			
				// A top-level host form has no parent, so nothing is hooked.
				Control parent = this.hookedHostControlForm.Parent;
				if ( null == parent )
					return;

				Form parentForm = parent.FindForm( );

				if ( null != parentForm )
				{
					this.hookedHostFormParent = parentForm;

					this.hookedHostFormParent.Activated += this.FormActivateHandler;
					this.hookedHostFormParent.Deactivate += this.FormDeactivateHandler;
					this.hookedHostFormParent.MdiChildActivate += new EventHandler( this.OnFormMdiChildActivated );
					this.hookedHostFormParent.VisibleChanged += new EventHandler( this.OnHostVisibleChanged );
					this.hookedHostFormParent.SizeChanged += new EventHandler( this.OnFormSizeChanged );
				}
			}
			catch ( Exception ){ }
		}

		private void UnhookHostFormParent( )
		{
			if ( null == this.hookedHostFormParent )
				return;

			this.hookedHostFormParent.Activated -= this.FormActivateHandler;
			this.hookedHostFormParent.Deactivate -= this.FormDeactivateHandler;
			this.hookedHostFormParent.MdiChildActivate -= new EventHandler( this.OnFormMdiChildActivated );
			this.hookedHostFormParent.VisibleChanged -= new EventHandler( this.OnHostVisibleChanged );
			this.hookedHostFormParent.SizeChanged -= new EventHandler( this.OnFormSizeChanged );
			this.hookedHostFormParent = null;
		}

		#endregion //GetHostControlForm & HookHostControlForm

		#region FormDeactivated & Related Handlers

		private void OnFormDeactivated(object sender, System.EventArgs e)
		{
			this.isHostFormActive = false;
			this.NotifyPossibleActivePaneChange( );
		}

		private void OnFormActivated(object sender, System.EventArgs e)
		{
			this.isHostFormActive = true;
			this.NotifyPossibleActivePaneChange( );
		}

		/// <summary>
		/// Cached so the same delegate instance is attached in HookHostControlForm and detached in
		/// UnhookHostControlForm.
		/// </summary>
		private EventHandler FormLoadHandler
		{
			get
			{
				if ( null == this.formLoadHandler )
					this.formLoadHandler = new EventHandler( this.OnFormLoad );

				return this.formLoadHandler;
			}
		}

		/// <summary>
		/// Disabling and re-enabling each floating window inside one update batch, so the changes
		/// are applied together.
		/// </summary>
		private void ResetOwnedFloatingWindows( )
		{
			this.BeginUpdate( );

			foreach ( FloatingWindowContainer floatingContainer in this.FloatingWindows )
			{
				floatingContainer.Enabled = false;
				floatingContainer.Enabled = true;
			}
			this.EndUpdate( );
		}

		/// <summary>
		/// Only a modal form (or an unknown sender) triggers the reset, and it is posted with
		/// BeginInvoke to run after Load finishes.
		/// </summary>
		private void OnFormLoad( object sender, EventArgs e ) 
		{
			Form form = sender as Form;

			// Call ResetOwnedFloatingWindows only if the form is modal. And delay it.
			// 
			if ( null != form && ! form.Modal )
				return;

			if ( this.HostControl != null && 
				! this.HostControl.Disposing && ! this.HostControl.IsDisposed )
				this.HostControl.BeginInvoke( new MethodInvoker( this.ResetOwnedFloatingWindows ) );
		}

		private EventHandler FormDeactivateHandler
		{
			get
			{
				if ( null == this.formDeactivateHandler )
					this.formDeactivateHandler = new EventHandler( this.OnFormDeactivated );

				return this.formDeactivateHandler;
			}
		}

		private EventHandler FormActivateHandler
		{
			get
			{
				if ( null == this.formActivateHandler )
					this.formActivateHandler = new EventHandler( this.OnFormActivated );

				return this.formActivateHandler;
			}
		}
		#endregion FormDeactivated & Related Handlers

		#region ActivatePane & Related Methods

		/// <summary>
		/// Walks the tab order from the container and returns the first control that can be
		/// selected and is a tab stop, but only if it lies inside the container; otherwise null. A
		/// security failure also yields null.
		/// </summary>
		private static Control GetContainedSelectableControl( Control container )
		{
			Control control = container.GetNextControl( container, true );
            
			try
			{
				new UIPermission( UIPermissionWindow.AllWindows ).Assert( );
                
				// over here there are two possible reasons for us to exit out of this loop.
				// one is that the condition is met and we found something to select. the
				// second is that we have a empty control.
				//
				while ( null != control )
				{
					// check the out conditions
					if (  ( control.CanSelect && control.TabStop ) ||
						null == control.Parent )
					{
						// A control with no parent ends the walk, since there is nothing left to
						// advance through.
						break;
					}
                    
					// advance. 
					control = control.Parent.GetNextControl( control, true );
				}

				// if we found something alright, then test to see its a decendant of us.
				// if its not, then return null.
				// 
				if ( null != control )
				{
					for ( Control parent = control; null != parent; parent = parent.Parent )
					{
						if ( parent == container )
						{
							// return the selected control.
							return control;
						}
					}
				}
			}
			catch ( SecurityException )
			{
			}

			return null;
		}

		/// <summary>
		/// Returns false when the pane has no control, true without work when it is already active
		/// unless force is set. In design mode it only selects the pane's control in the designer.
		/// </summary>
		internal bool ActivatePane(DockableControlPane pane, bool force) 
		{
			if ( null == pane.Control )
				return false;

			if ( pane.IsActive && !force ) 
				return true;

			if ( this.IsDesignMode ) 
			{
				ISelectionService selectionService = this.GetService(
					typeof(System.ComponentModel.Design.ISelectionService))
					as ISelectionService;

				// Assumes the designer provides ISelectionService; if not, this call throws.
				selectionService.SetSelectedComponents(
					new Component[] { pane.Control }, SelectionTypes.Replace );

				return true;
			}

			bool returnValue = false;
			try 
			{
				// demand unrestricted permissions
				//
				new UIPermission( UIPermissionWindow.AllWindows ).Assert( );

				// if the pane is unpinned then show it in the flyout area.
				//
				if (pane.IsUnpinned)
				{
					// An unpinned pane is shown in the flyout rather than through tab selection,
					// and only if it is not already the flyout pane.
					if ( !this.IsFlyoutPane( pane ) )
						this.ShowFlyoutPane( pane, true, true );
				}

					// otherwise, if it's not an mdi child, traverse the ancestry
					// so the tab stacks above it are activated.
					//
				else if ( ! pane.IsMdiChild )
				{
					DockableGroupPane parentPane = pane.Parent;
					DockablePaneBase curPane = pane;

					// Go up the chain and select the tab in each tab stack.
					while ( null != parentPane )
					{
						// Each group up the chain selects the child on the path, so every
						// enclosing tab stack shows this pane.
						parentPane.SelectedTabPane = curPane;
						curPane = parentPane;
						parentPane = parentPane.Parent;
					}
				}
				

				// get the control to focus.
				//
				Control controlToFocus = GetContainedSelectableControl(pane.Container);

				// Falls back to the pane's own control when nothing selectable is found inside the
				// container.
				if (controlToFocus == null)
					controlToFocus = pane.Control;

				// set the active control on the underlying form (if there is one).
				// Otherwise, focus wont be set properly.
				//
				Form form = pane.Container.FindForm();

				if ( form != null )
				{
					// if the form is a MDI child, then activate it so that the focus switches there.
					if (form.IsMdiChild)
						form.Activate();

					// A form cannot be its own active control, so that assignment is skipped.
					if ( form != controlToFocus )
						form.ActiveControl = controlToFocus;
				}
				else
				{
					IContainerControl containerControl = pane.Container.GetContainerControl();
					if ( containerControl != null )
						containerControl.ActiveControl = controlToFocus;
					else
						((ContainerControl)pane.Container).ActiveControl = controlToFocus;
				}

				controlToFocus.Focus();
				returnValue = true;
			}
			catch
			{
				returnValue = false;
			}

			return returnValue;
		}

		#endregion ActivatePane & Related Methods

		#region Font

		private void OnHostControlFontChanged(object sender, System.EventArgs e)
		{
			this.InitializeControlFonts( );
			this.DirtyTabManagers( Utilities.TabManagerChangeType.Font );
		}

		private void InitializeControlFonts( )
		{
			if ( null == this.HostControl )
				return;

			Font font = this.HostControl.Font;

			// do unpin tab area's                    
			UnpinnedTabArea[] unpinnedTabAreas = this.UnpinnedTabAreas;
			foreach (UnpinnedTabArea ucontrol in unpinnedTabAreas)
			{
				if ( null != ucontrol )
				{
					ucontrol.Font = font;
				}
			}
			// do docking areas
			ArrayList al = this.WindowDockingAreas;
			foreach (WindowDockingArea wcontrol in al)
			{
				if ( null != wcontrol )
				{
					wcontrol.Font = font;
				}
			}

			// do the AutoHide control
			//
			if ( null != this.AutoHideControl )
			{
				this.AutoHideControl.Font = font;				
			}
		}

		#endregion // Font

		#region HotTracking

		internal bool CanHotTrack
		{
			get 
			{
				// Hot tracking is suppressed while dragging or during a batched update, so
				// highlights do not flicker.
				return this.HotTracking && ! this.DragManager.IsDragging && ! this.IsUpdating;
			}
		}

		internal bool IsHotTracking(DockablePaneBase pane, HotTrackPaneArea area)
		{
			// if we aren't currently hot tracking then return false.
			//
			if ( ! this.CanHotTrack )
				return false;

			// check to see if the pane and their area match.
			//
			return (pane == hotTrackingPane) && (area == hotTrackingArea); 
		}

		internal void InternalMouseEnterElement(Infragistics.Win.UIElementEventArgs e)
		{
			this.lastEnteredElement = e.Element;

			Infragistics.Win.UIElement element = e.Element;
			// Only captions, tabs and sliding groups take part; for other elements the hot-tracked
			// pane is left unchanged.
			if (element is PaneCaptionUIElement ||
				element is Infragistics.Win.UltraWinTabs.TabItemUIElement || 
				element is PaneSlidingGroupUIElement)
				this.hotTrackingPane = element.GetContext(typeof(DockablePaneBase), true) as DockablePaneBase;
			else
				return;

			// see which area to look for.
			//
			if (element is PaneCaptionUIElement) this.hotTrackingArea = HotTrackPaneArea.Caption;
			else if (element is Infragistics.Win.UltraWinTabs.TabItemUIElement) this.hotTrackingArea = HotTrackPaneArea.Tab;
			else if (element is PaneSlidingGroupUIElement) this.hotTrackingArea = HotTrackPaneArea.SlidingGroup;

			// Call the CanHotTrack since it takes into account whether we are dragging or
			// the component is updating.
			//
			if ( this.CanHotTrack )
				element.Invalidate( );
		}

		internal void InternalMouseLeaveElement(Infragistics.Win.UIElementEventArgs e)
		{
			this.lastEnteredElement = null;

			Infragistics.Win.UIElement element = e.Element;
			if (element is PaneCaptionUIElement ||
				element is Infragistics.Win.UltraWinTabs.TabItemUIElement || 
				element is PaneSlidingGroupUIElement)
			{
				// release the hot tracking pane
				//
				this.hotTrackingPane = null;

				// reset the hot tracking area
				//
				this.hotTrackingArea = HotTrackPaneArea.None;

				// Call the CanHotTrack since it takes into account whether we are dragging or
				// the component is updating.
				//
				if ( this.CanHotTrack )
					element.Invalidate( );

				this.HideToolTip( );
			}
		}

		#endregion HotTracking
		#region FlyoutPane

		/// <summary>
		/// Indicates the visible DockableControlPane in the flyout area (AutoHideArea).
		/// </summary>
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public DockableControlPane FlyoutPane
		{
			get
			{
				return this.AutoHideControl == null ? null : this.AutoHideControl.FlyoutPane;
			}
		}

		#endregion FlyoutPane

		#region Child Callbacks

		/// <summary>
		/// Marks the main element dirty and repaints its control. When recursive, it descends only
		/// into child controls that are both IUltraControlElement and DockControlBase.
		/// </summary>
		private void InvalidateUIElements(Infragistics.Win.IUltraControlElement provider, 
			bool dirtyChildElements, bool recursive, bool invalidateChildControls)
		{
			if ( null == provider )
				return;

			// get the UI element
			//
			Infragistics.Win.ControlUIElementBase e = provider.MainUIElement;

			if ( null != e )
			{
				// invalidate the cache
				//
				if (dirtyChildElements)
					e.DirtyChildElements();

				// invalidate the control
				//
				e.Control.Invalidate( );

				if ( recursive )
				{
					// loop recursively
					//
					foreach ( Control ctrl in e.Control.Controls ) 
					{
						if ( ctrl is IUltraControlElement && ctrl is DockControlBase )
						{
							this.InvalidateUIElements( ctrl as Infragistics.Win.IUltraControlElement,
								dirtyChildElements, recursive, invalidateChildControls );
						}
					}
				}
			}
		}

		// Since there can only ever be one autohide area use another method to
		// invalidate the autohidecontrol. 
		//
		private void InvalidateAutoHideControl( bool dirtyChildElements, bool recalculateSize )
		{
			if ( this.AutoHideControl != null )
			{	
				if  ( recalculateSize )
				{
					this.AutoHideControl.SyncControlBounds( );
				}

				this.InvalidateUIElements( this.AutoHideControl, dirtyChildElements, false /* recursive does not apply */, true );
			}
		}

		// Since there are no child panes of the unpinned tab area we don't
		// need to recurse. Just call InvalidateUIElements.
		//
		private void InvalidateUnpinnedTabAreas( bool dirtyChildElements, bool recalculateSize )
		{
			if ( this.IsInitializing )
				return;

			// Updating size after dirtying the tab managers avoids measuring with stale tab
			// metrics.
			UnpinnedTabArea[] controls = this.UnpinnedTabAreas;
			
			foreach ( UnpinnedTabArea ucontrol in controls )
			{
				// Reposition the unpinned tab areas and recalculate
				// the size hints only if requested.
				//
				if ( recalculateSize )
				{
					//We also need to mark the tab managers dirty or it can cause
					//problems in the tabcontrolareas lines within SyncBounds

					foreach ( UnpinnedTabManager manager in ucontrol.TabGroups )
					{
						// force a full dirty of the metrics and the groups.
						manager.Dirty( true, false, true );
					}

					ucontrol.UpdateSize( );
				}

				// Dirty the UI Elements but do not invalidate the area's children.
				this.InvalidateUIElements( ucontrol, dirtyChildElements, false /* recursive does not apply */, false );
			}
		}

		/// <summary>
		/// Does nothing during initialization. Docking areas and floating windows are always
		/// repainted; dockable windows only when includeDockableWindows is set.
		/// </summary>
		private void InvalidatePaneControls( bool dirtyChildElements, bool invalidateChildControls, bool includeDockableWindows )
		{
			if ( this.IsInitializing )
				return;

			// loop through all docking areas
			//
			ArrayList al = this.WindowDockingAreas;
			foreach (WindowDockingArea wcontrol in al)
			{
				this.InvalidateUIElements( wcontrol, dirtyChildElements, false, invalidateChildControls );
			}
			
			// loop through all floating areas
			//
			foreach ( FloatingWindowContainer fcontrol in this.FloatingWindows )
			{
				this.InvalidateUIElements( fcontrol, dirtyChildElements, false, invalidateChildControls );
			}

			if ( includeDockableWindows )
			{
				// loop through all dockable windows
				//
				foreach ( DockableWindow dcontrol in this.DockableWindows )
				{
					this.InvalidateUIElements( dcontrol, dirtyChildElements, false, invalidateChildControls );
				}
			}
		}

		#endregion Child Callbacks

		#region PanesCollection

		private void IncrementPanesCollectionVersion()
		{
			// Wraps from Int32.MaxValue to Int32.MinValue so the increment never overflows; only
			// equality with the last checked version is tested, so ordering does not matter.
			if ( this.panesCollectionVersion == Int32.MaxValue )
				this.panesCollectionVersion = Int32.MinValue;
			else
				this.panesCollectionVersion++;

			// Clear the collection because it's now out of date
			//
			if ( null != this.panesCollection )
				this.panesCollection.Clear();
		}

		/// <summary>
		/// Rebuilds the id-to-pane lookup from the dock areas and the control panes. Nothing is
		/// done while unhooking.
		/// </summary>
		private void UpdatePanesCollection()
		{
			if ( this.IsUnhooking )
				return;

			if ( this.lastCheckedPanesCollectionVersion == this.panesCollectionVersion )
				return;

			// The current version is recorded as the last checked value, so the early return above
			// skips a rebuild until IncrementPanesCollectionVersion bumps the version again.
			this.lastCheckedPanesCollectionVersion = this.panesCollectionVersion;

			// Recreate the hybrid dictionary here rather than in the ctor
			// since we don't need it unless the collection is used
			//
			if ( null == this.panesCollection )
				this.panesCollection = new HybridDictionary( 10, false );
			else
				this.panesCollection.Clear( );

			// Loop through the area collection and add each of to our collection
			//
			if ( this.dockAreas != null )
			{
				DockAreaPaneEnumerator dapEnum = this.DockAreas.GetEnumerator();

				while ( ((IEnumerator)dapEnum).MoveNext() )
				{
					DockAreaPane dap = dapEnum.Current;
					// HybridDictionary.Add throws on a duplicate key, so every id must be unique
					// across all areas and their descendants.
					this.panesCollection.Add(dap.InternalIdString, dap);

					// Recurse down the docking area pane's children and add them too.
					//
					if ( dap.HasChildPanes() )
						this.AddChildPanes( dap );
				}
			}

			// Now loop thru the pane array and add any panes that haven't been
			// added already (i.e. the ones that are currently floating)
			//
			if ( this.controlPanes != null )
			{
				DockableControlPaneEnumerator cpEnum = this.controlPanes.GetEnumerator();

				while ( cpEnum.MoveNext() )
				{
					DockableControlPane cpane = cpEnum.Current;

					if ( !this.panesCollection.Contains(cpane.InternalIdString))
						this.panesCollection.Add(cpane.InternalIdString, cpane);
				}
			}

			// Now loop thru this.panesCollection and fix any pointers to stale panes
			//
			IDictionaryEnumerator idEnum = this.panesCollection.GetEnumerator();
			while (idEnum.MoveNext())
			{
				DictionaryEntry de = (DictionaryEntry)idEnum.Current;
				DockablePaneBase pane = de.Value as DockablePaneBase;

				// Area panes and panes without an area pane are skipped; only panes inside an area
				// carry parent ids to check.
				if (pane is DockAreaPane || pane.DockAreaPane == null)
					continue;

				if (pane.DockedState == DockedState.Docked)
				{
					if (pane.ParentDockedId != Guid.Empty)
					{
						if (!this.panesCollection.Contains(pane.ParentDockedId.ToString()))
							pane.SetParentDocked(null);
					}
				}
				else
				{
					if (pane.ParentFloatingId != Guid.Empty)
					{
						if (!this.panesCollection.Contains(pane.ParentFloatingId.ToString()))
							pane.SetParentFloating(null);
					}
				}
			}
		}

		private void AddChildPanes (DockableGroupPane group) 
		{
			if ( null == group )
				return;

			DockablePaneBaseEnumerator paneList = group.Panes.GetEnumerator();
			while ( paneList.MoveNext() )
			{
				DockablePaneBase dcp = paneList.Current;
				this.panesCollection.Add(dcp.InternalIdString, dcp);

				if ( dcp is DockableGroupPane )
					this.AddChildPanes ( (DockableGroupPane)dcp );
			}
		}

		private int PanesCollectionVersion
		{
			get{ return this.panesCollectionVersion; }
		}

		private int LastCheckedPanesCollectionVersion
		{
			get{ return this.lastCheckedPanesCollectionVersion; }
		}

		#endregion // PanesCollection

		#region ToolTip Related

		internal void ShowUnpinnedToolTip( DockableControlPane pane, string tooltip )
		{
			if ( null == pane || !pane.IsUnpinned )
				return;

			UnpinnedTabArea unpinnedArea = this.GetUnpinnedAreaForPane( pane );

			if ( null == unpinnedArea )
				return;

			this.ShowToolTip( unpinnedArea, tooltip, true );
		}

		internal void ShowToolTip( Infragistics.Win.UIElement element, string tooltip, bool showAlways )
		{
			// The null element is rejected here, so the conditional below always takes the
			// element's control.
			if ( null == element )
				throw new ArgumentNullException( SR.GetString("LE_V2_Exception_49") );

			this.ShowToolTip( null == element ? null : element.Control, tooltip, showAlways );
		}
		
		internal void ShowToolTip( Control control, string tooltip, bool showAlways )
		{
			if ( this.IsDesignMode )
				return;

			if ( null == control )				
				return;
			
			// release the tooltip control.
			//
			this.HideToolTip( );

			// if tooltips shouldn't be shown, then return.
			//
			if ( ! this.ShowToolTips )
				return;

			// if the tooltip is not valid, then return.
			//
			if ( null == tooltip || 0 == tooltip.Length )
				return;
			
			// when showAlways is set, don't show the tooltip if no form
			// of the application is active.
			//
			if ( showAlways )
			{
				UIPermission up = new UIPermission( UIPermissionWindow.AllWindows );

				try
				{
					up.Assert( );

					// A tooltip is shown only while some application form is active; if the
					// permission assert fails, the check is skipped and the tooltip is shown.
					if ( null == Form.ActiveForm )
						return;
				}
				catch ( SecurityException ) 
				{
				}
			}
			
			if ( null == this.tooltip )
			{
				this.tooltip = new Infragistics.Win.ToolTip( control );
			}

			this.tooltip.ToolTipText = tooltip;
			this.tooltip.Show();

			// Reset the last reported cursor position so the next time the mouse moves
			// we will make sure to update the tips.
			//
			this.ResetCursorPosition( );
		}

		/// <summary>
		/// Disposes the tooltip instead of reusing it, so ShowToolTip creates a new one bound to
		/// the current control.
		/// </summary>
		internal void HideToolTip( )
		{
			if (IsDesignMode)
				return;

			// release the current tooltip if it exists.
			//
			if (tooltip != null)
			{
				tooltip.Hide();

				tooltip.Dispose();
				tooltip = null;
			}
		}
		#endregion //ToolTip Related

		#region ContextMenu and Related Methods
		private IGControls.IGContextMenu ContextMenu
		{
			get
			{
				if ( null == this.contextMenuManager )
				{
					this.contextMenuManager = new IGControls.IGContextMenu( );

					this.contextMenuManager.Popup += new EventHandler( this.OnMenuPopup );
				}

				return this.contextMenuManager;
			}
		}

		private void AddContextMenu( Control control )
		{
			if ( this.IsDesignMode )
				return;

			if ( null == control )
				return;

			control.ContextMenu = this.ContextMenu;
		}

		private void RemoveContextMenu( Control control )
		{
			if ( this.IsDesignMode )
				return;

			// Only this manager's menu is removed, so a menu assigned by other code stays in
			// place.
			if ( null != control && control.ContextMenu == this.ContextMenu )
				control.ContextMenu = null;
		}

		private void InitializeContextMenu( Control control )
		{
			if ( this.useDefaultContextMenus )
				this.AddContextMenu( control );
			else
				this.RemoveContextMenu( control );
		}

		private void InitializeContextMenus( )
		{
			if ( this.IsDesignMode )
				return;

			UnpinnedTabArea[] unpinnedTabAreas = this.UnpinnedTabAreas;
			foreach ( UnpinnedTabArea ctrl in unpinnedTabAreas )
				this.InitializeContextMenu( ctrl as Control );

			foreach ( DockableWindow ctrl in this.DockableWindows )
				this.InitializeContextMenu( ctrl as Control );

			foreach ( WindowDockingArea ctrl in this.WindowDockingAreas )
				this.InitializeContextMenu( ctrl as Control );

			foreach ( MdiChildFormBase ctrl in this.MdiChildForms )
				this.InitializeContextMenu( ctrl as Control );
		}

		private EventHandler MenuItemClickHandler
		{
			get
			{
				if ( null == this.menuItemClickHandler )
					this.menuItemClickHandler = new EventHandler( this.OnMenuItemClick );

				return this.menuItemClickHandler;
			}
		}

		private void OnMenuItemClick( object sender, EventArgs e )
		{
			IGControls.IGMenuItem mi = sender as IGControls.IGMenuItem;
			if ( null == mi )
				return;

			try
			{
				// The tag must be a MenuItemInfo; any failure during the action, including a bad
				// cast, is swallowed.
				MenuItemInfo info = (MenuItemInfo)(mi.Tag);
				DockablePaneBase pane = info.pane;
				MenuItemAction action = info.action;

				DockableControlPane cp;

				switch (action)
				{
					case MenuItemAction.MdiChild:
						cp = pane as DockableControlPane;

						// toggle its value
						if ( null != cp )
							cp.IsMdiChild = !cp.IsMdiChild;
						break;

					case MenuItemAction.Activate:
						cp = pane as DockableControlPane;
						if ( null != cp && cp.IsUnpinned )
							cp.Flyout( true, true );
						else
							pane.Activate( );
						break;

					case MenuItemAction.AutoHide:
						pane.ProcessButtonClick( PaneButton.Pin );
						break;

					case MenuItemAction.Float:
						// A checked Float item means the pane already floats, so clicking it docks
						// the pane again.
						if ( mi.Checked )
							pane.Dock( true );
						else
							pane.Float( );

						break;

					case MenuItemAction.Hide:
						pane.ProcessButtonClick( PaneButton.Close );
						break;
				}
			}
			catch
			{
			}
		}
		#endregion ContextMenu and Related Methods
	}
}
