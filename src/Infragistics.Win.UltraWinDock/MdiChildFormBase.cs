using System;
using Infragistics.Win.UltraWinDock.Menus;
using System.ComponentModel;
using System.Windows.Forms;
using System.Drawing;
using Infragistics.Shared;
using System.Drawing.Design;
using Infragistics.Win.IGControls;
using Infragistics.Win.UltraWinTabs;

namespace Infragistics.Win.UltraWinDock
{
	#region MdiChildFormBase Class

	/// <summary>
	/// Base class that provides common implementation for MdiChildForm and MdiChildFormLW.
	/// </summary>
	public class MdiChildFormBase :
		System.Windows.Forms.Form,
		Infragistics.Win.UltraWinTabs.ICustomMdiTab

	{
		// Private members
		private DockableControlPane									pane						= null;
		private UltraDockManager									manager						= null;
		private MenuItem											dockableMenuItem			= null;
		private MenuItem											hideMenuItem				= null;
		private MenuItem											floatingMenuItem			= null;

		private bool												isMdiTab					= false;

		#region Constructor

		/// <summary>
		/// Constructor for the class that takes a DockableControlPane and a UltraDockManager.
		/// </summary>
		/// <param name="pane">DockableControlPane that represents the content in the MdiChildForm.</param>
		/// <param name="manager">The UltraDockManager the pane belongs to.</param>
		internal MdiChildFormBase( DockableControlPane pane, UltraDockManager manager ) : base()
		{
			this.pane  = pane;
			this.manager = manager;

			// Monitor the pane for property completion so we can update the containing form
            pane.SubObjectPropChanged += new SubObjectPropChangeEventHandler(OnSubObjectPropChanged);

			// Monitor the manager for property changes
			manager.PropertyChanged += new PropertyChangedEventHandler( this.OnDockManagerPropertyChanged );

			// Initialize the control box, maximize, and minimize box properties
			this.ControlBox	  = Pane.SettingsResolved.AllowClose    == DefaultableBoolean.True ? true : false;
			this.MaximizeBox  = Pane.SettingsResolved.AllowMaximize == DefaultableBoolean.True ? true : false;
			this.MinimizeBox  = Pane.SettingsResolved.AllowMinimize == DefaultableBoolean.True ? true : false;

			// Initialize the text.  If null or empty string, use a single space.
			string text = Pane.Text;

			// An empty caption is replaced by a single space, so a pane with no text still shows a
			// non-empty caption; the same rule applies when the pane's text changes later.
			if ( null == text || 0 == text.Length )
				text = " ";

			this.Text = text; 

			// Initialize the icon from the associated pane.
			this.Icon = Pane.MdiChildIcon;
		}

		#endregion //Constructor

		#region Properties

		#region Pane

		/// <summary>
		/// Returns the DockableControlPane associated with the MdiChildForm
		/// </summary>
		public DockableControlPane Pane
		{
			get
			{
				return this.pane;
			}
		}

		#endregion //Pane

		#region IsFullTrust

		/// <summary>
		/// Indicates whether the application is running in fulltrust
		/// </summary>
		protected virtual bool IsFullTrust
		{
			get
			{
				return false;
			}
		}

		#endregion //IsFullTrust

		#region Manager

		/// <summary>
		/// Returns a reference to the UltraDockManager manager the MdiChildForm belongs to.
		/// </summary>
		public UltraDockManager Manager
		{
			get
			{
				return this.manager;
			}
		}

		#endregion //Manager

		#region DockableMenuItem
		
		/// <summary>
		/// Returns a reference to the menu item used to turn on/off docking support
		/// </summary>
		private MenuItem DockableMenuItem
		{
			get
			{
				// Menu items are created once, on first use, and then reused. The text and enabled
				// state are set on every get, so each menu build shows the current settings.
				if ( null == this.dockableMenuItem )
					this.dockableMenuItem = new IGMenuItem( string.Empty, new EventHandler( this.OnMenuItemDockableClicked ) );

				this.dockableMenuItem.Text	= SR.GetString("ContextMenuDockable");
				
				return this.dockableMenuItem;
			}
		}

		#endregion //DockableMenuItem

		#region HideMenuItem

		/// <summary>
		/// Returns a reference to the menu item used to hide the pane
		/// </summary>
		private MenuItem HideMenuItem
		{
			get
			{
				if ( null == this.hideMenuItem )
					this.hideMenuItem = new IGMenuItem( string.Empty, new EventHandler( this.OnMenuItemHideClicked ) );

				this.hideMenuItem.Text		= SR.GetString("ContextMenuHide");
				// Hide stays enabled only while the pane allows its Close button, so the item can
				// never hide a pane that cannot be closed.
				this.hideMenuItem.Enabled	= this.Pane.IsButtonEnabled( PaneButton.Close ); 
				
				return this.hideMenuItem;
			}
		}

		#endregion //HideMenuItem

		#region FloatingMenuItem

		/// <summary>
		/// Returns a reference to the menu item used to turn on/off floating support
		/// </summary>
		private MenuItem FloatingMenuItem
		{
			get
			{
				if ( null == this.floatingMenuItem )
					this.floatingMenuItem = new IGMenuItem( string.Empty, new EventHandler( this.OnMenuItemFloatingClicked ) );

				this.floatingMenuItem.Text	  = SR.GetString("ContextMenuFloating");
				this.floatingMenuItem.Enabled = this.Pane.SettingsResolved.AllowFloating == DefaultableBoolean.True;
				
				return this.floatingMenuItem;
			}
		}
		#endregion //FloatingMenuItem

		#endregion //Properties
					
		#region Base class overrides

		/// <summary>
		/// Overridden. Raises the ParentChanged event.
		/// </summary>
		/// <param name="e">An EventArgs that contains the event data.</param>
		protected override void OnParentChanged(EventArgs e)
		{
			base.OnParentChanged(e);
		}

		#region OnClosing

		/// <summary>
		/// Overridden. Raises the Close event.
		/// </summary>
		/// <param name="e">A CancelEventArgs that contains the event data.</param>
		protected override void OnClosing(CancelEventArgs e)
		{
			base.OnClosing(e);

			// If the form is being closed and its not result of clicking the 'X' and the
			// form does not belong to a MDI container, the following code will make sure
			// the form gets closed cleanly. When the UL form gets closed due to the user
			// clicking the 'X' button, then the window does get closed and so its not alive.
			// However, if the window is attached to the non-current MDI manager and is closed,
			// it is moved into an invisible parking form. And since its invisible, it won't
			// get a 'Close' message when its parking form is destroyed.
			//
			// Also need to check whether the pane is an mdi child before moving the form
			// to the invisible form.
			//
			if ( ! e.Cancel && this.Pane.IsMdiChild && ! this.manager.IsDisposing )
			{
				// If we are loading from the layout file, don't close the pane gracefully
				// by begin invoke'ing. Witout doing this, the form is gettting closed and
				// new form is created by the manager very quickly which causes the zorder
				// is not preserved when floating forms are being recreated.
				//
				if ( this.manager.IsLoadingFromStream )
				{
					this.Pane.Closed = true;
				}
				else
				{
					// We want to close it gracefully
					//
					// With qualified build test automation we have to use the hostcontrol
					// when doing Begin/Invokes.
					//
					this.manager.HostControl.BeginInvoke( new DelayedPaneClose( this.DelayedFormClose ), new object[] { Pane } );

				}

				// Move the container control directly to the non-Mdi parent form. ReparentControl
				// so it doesn't get disposed.
				//
				this.Pane.Container.Visible = false;
				this.manager.ReparentControl( this.Pane.Container, this.Pane.Parent.ContainingControl );
			}

		}

		#endregion // OnClosing

		#region OnHandleCreated
		/// <summary>
		/// Overridden. Raises the HandleCreated event.
		/// </summary>
		/// <param name="e">An EventArgs that contains the event data.</param>
		protected override void OnHandleCreated(EventArgs e)
		{
			base.OnHandleCreated(e);

			// If there's a manager, then give it a chance to create tooltips for the window.
			if (this.Manager != null)
				this.Manager.ResetTreeToolTips(this);
		}

		#endregion //OnHandleCreated
		
		#endregion //Base class overrides
		
		#region Private methods

		#region OnDockManagerPropertyChanged

		/// <summary>
		/// Called when a property on the dockable manager the form belongs to changes
		/// </summary>
		/// <param name="sender">The object that initiated the event which called this method</param>
		/// <param name="e">Contains the property which changed</param>
		private void OnDockManagerPropertyChanged( object sender, PropertyChangedEventArgs e )
		{
			// Changes that the pane itself triggered are skipped here, because they also arrive
			// through the pane's own SubObjectPropChanged handler, which keeps the form in step.
			if ( null != e.ChangeInfo.FindTrigger( this.Pane ) )
				return;

			PropChangeInfo change = e.ChangeInfo.FindTrigger(null);

			// When an mdi child tab is being updated to close UI, the adding
			// and removing of the tabs cause the dock and auto hide areas to
			// to become empty which causes us to pretty switch in and out of
			// hosting the panes of the dockable areas unnecessarily.
			//
			base.Visible = this.manager.IsMdiChildVisible( this );

			this.Enabled = this.Manager.Enabled;

			// Only ids of the PropertyIds type are switched on; a trigger with any other id type
			// is ignored after the visibility and enabled refresh above.
			if (change.PropId is PropertyIds
				== false)
				return;

			switch ((PropertyIds)change.PropId)
			{
				case PropertyIds.Closed:
					base.Visible = this.manager.IsMdiChildVisible( this );
					break;

				case PropertyIds.AllowClose:
					this.ControlBox	  = Pane.SettingsResolved.AllowClose == DefaultableBoolean.True ? true : false;
					break;

				case PropertyIds.AllowMaximize:
					this.MaximizeBox = Pane.SettingsResolved.AllowMaximize == DefaultableBoolean.True ? true : false;
					break;

				case PropertyIds.AllowMinimize:
					this.MinimizeBox = Pane.SettingsResolved.AllowMinimize == DefaultableBoolean.True ? true : false;
					break;
 
				// AllowFloating needs no form change; the floating menu item reads the setting
				// again each time the menu is built.
				case PropertyIds.AllowFloating:
					break;
			}
		}
		#endregion //OnDockManagerPropertyChanged  

		#region OnSubObjectPropChanged

		/// <summary>
		/// Called when a property on the pane associated with the form is modified.
		/// </summary>
		/// <param name="propChange">PropChangeInfo object associated with the notification.</param>
		private void OnSubObjectPropChanged( PropChangeInfo propChange )
		{
			// It is possible we are here after the window has been destroyed.
			//
			if ( this.IsDisposed )
				return;

			// The change is reduced to the trigger that is found, so only the property that first
			// raised the notification decides which case runs.
			PropChangeInfo change = propChange.FindTrigger(null);

			if (change.PropId is PropertyIds == false)
				return;

			// Style properties we need to monitor to apply to tabs have been moved to
			// pane so we also need to monitor pane instead of the dock manager.
			//

			switch ((PropertyIds)change.PropId)
			{
				case PropertyIds.Closed:
				case PropertyIds.IsMdiChild : 
					this.Visible = manager.IsMdiChildVisible( this );
					break;

				case PropertyIds.Text:
				// TextTab shares the caption path with Text, so either change refreshes the form
				// caption from the pane text.
				case PropertyIds.TextTab:
				{
					// The caption is reassigned only when it differs from the pane text. When the
					// pane text is empty, the caption holds " " and never equals it, so the space
					// is written again on each text change.
					if ( this.Text != this.Pane.Text )
					{
						string text = Pane.Text;
											
						if ( null == text || 0 == text.Length )
							text = " ";
     
						this.Text = text; 
					}
					break;
				}
				case PropertyIds.MdiChildIcon:
					this.Icon = Pane.MdiChildIcon;
					break;

				case PropertyIds.AllowClose:
					this.ControlBox	  = Pane.SettingsResolved.AllowClose == DefaultableBoolean.True ? true : false;
					break;

				case PropertyIds.AllowMaximize:
					this.MaximizeBox  = Pane.SettingsResolved.AllowMaximize == DefaultableBoolean.True ? true : false;
					break;

				case PropertyIds.AllowMinimize:
					this.MinimizeBox  = Pane.SettingsResolved.AllowMinimize == DefaultableBoolean.True ? true : false;
					break;

				case PropertyIds.AllowFloating:
					break;
			}
		} 
		#endregion //OnSubObjectPropChanged

		#region OnMenuItemDockableClicked
		
		/// <summary>
		/// Called when the dockable menu item on the context menu is clicked
		/// </summary>
		/// <param name="sender">The object that initiated the event which called this method</param>
		/// <param name="e">Contains additional data related to the event.</param>
		private void OnMenuItemDockableClicked( object sender, EventArgs e )
		{
			Pane.IsMdiChild = !Pane.IsMdiChild;
		}

		#endregion //OnMenuItemDockableClicked      

		#region OnMenuItemHideClicked

		/// <summary>
		/// Called when the hide menu item on the context menu is clicked
		/// </summary>
		/// <param name="sender">The object that initiated the event which called this method</param>
		/// <param name="e">Contains additional data related to the event.</param>
		private void OnMenuItemHideClicked( object sender, EventArgs e )
		{
			// Use the ProcessButtonClick method which correctly
			// handles close button clicks as well.
			//
			this.Pane.ProcessButtonClick( PaneButton.Close );
		}

		#endregion //OnMenuItemHideClicked		
    
		#region OnMenuItemFloatingClicked

		/// <summary>
		/// Called when the floating menu item on the context menu is clicked
		/// </summary>
		/// <param name="sender">The object that initiated the event which called this method</param>
		/// <param name="e">Contains additional data related to the event.</param>
		private void OnMenuItemFloatingClicked( object sender, EventArgs e )
		{
			this.Pane.Float();
		}		

		#endregion //OnMenuItemFloatingClicked		
        
		#region Dispose

		/// <summary>
		/// Overridden. Releases the unmanaged resources used by the Form, and optionally 
		/// releases the managed resources.
		/// </summary>
		/// <param name="disposing">>True to release both manage and unmanaged resources; false to releases only unmanaged resources.</param>
		protected override void Dispose(bool disposing) 
		{
			if ( disposing )
			{
				// Each lazily created menu item is disposed only if it was ever built. The event
				// handlers are detached here so the manager and the pane no longer call back into
				// a disposed form.
				if ( null != this.dockableMenuItem )
				{
					this.dockableMenuItem.Dispose();
					this.dockableMenuItem = null;
				}

				if ( null != this.hideMenuItem )
				{
					this.hideMenuItem.Dispose();
					this.hideMenuItem = null;
				}

				if ( null != this.floatingMenuItem )
				{
					this.floatingMenuItem.Dispose();
					this.floatingMenuItem = null;
				}

				if ( null != this.manager )
					this.manager.PropertyChanged -= new PropertyChangedEventHandler( this.OnDockManagerPropertyChanged );

                if (null != this.pane)
                    this.pane.SubObjectPropChanged -= new SubObjectPropChangeEventHandler(this.OnSubObjectPropChanged);
			}

			base.Dispose( disposing );
		}

		#endregion // Dispose
				
		#endregion //Private methods
			

		#region DelayedFormClose

		private delegate void DelayedPaneClose( DockableControlPane pane );

		private void DelayedFormClose( DockableControlPane pane )
        {
            // If the pane has been dereferenced from it's manager (as is
            // the case for panes within MDI Children), but an exception
            // was thrown while loading the layout into the manager (causing it to be
            // removed from the IGManager), we need to carefully (somewhat redundantly)
            // check to ensure that we aren't accessing a null Manager.
            if (pane.Manager == null)
                return;

            // Need to check that the host control hasn't been destroyed
            // between calling BeginInvoke and actually calling this method.
            Form hostForm = pane.Manager.HostControl as Form;
            // The host disposal check applies only when the host is an MDI container form. For any
            // other host, the pane is closed without checking.
            if (hostForm != null && hostForm.IsMdiContainer)
            {
                if (hostForm.Disposing || hostForm.IsDisposed)
                    return;
            }

            pane.Closed = true;
		}
		#endregion // DelayedFormClose

		#region ICustomMdiTab Members

		void Infragistics.Win.UltraWinTabs.ICustomMdiTab.InitializeMenu(System.Windows.Forms.ContextMenu menu)
		{
			// The three pane commands and a separator go at fixed positions 0 to 3, ahead of any
			// items the tab menu already contains.
			menu.MenuItems.Add( 0, this.DockableMenuItem );
			menu.MenuItems.Add( 1, this.HideMenuItem );
			menu.MenuItems.Add( 2, this.FloatingMenuItem );
			menu.MenuItems.Add( 3, new IGMenuItem( "-" ) );
		}
        
		void ICustomMdiTab.ResolveAppearance( TabState tabState, ref Infragistics.Win.AppearanceData appearance, ref AppearancePropFlags requestedProps )
		{
			// The TabState flags are tested bit by bit, so a tab that is both selected and hot
			// passes true for both arguments.
			this.Pane.SettingsResolved.ResolveTabAppearance( ref appearance, ref requestedProps, 
				( (int)tabState & (int) TabState.Selected ) != 0, 
				( (int)tabState & (int) TabState.Hot ) != 0, 
				( (int)tabState & (int) TabState.Disabled ) != 0, 
				false );
		}
        
		bool Infragistics.Win.UltraWinTabs.ICustomMdiTab.AllowClose
		{
			get { return this.Pane.SettingsResolved.AllowClose == DefaultableBoolean.True; }
		}
        
		bool Infragistics.Win.UltraWinTabs.ICustomMdiTab.IsMdiTab
		{
			get
			{
				return this.isMdiTab;
			}

			set
			{
				this.isMdiTab = value;
			}
		}
        
		void Infragistics.Win.UltraWinTabs.ICustomMdiTab.Close()
		{
			this.Close();
		}
        
		int ICustomMdiTab.TabWidth
		{
			get { return this.Pane.SettingsResolved.TabWidth; }
		}
		
		object ICustomMdiTab.UniqueId
		{
			get { return this.Pane.InternalId; }
		}
		
		DefaultableBoolean ICustomMdiTab.HotTrack
		{
			get { return DefaultableBoolean.Default; }
		}
		
		string ICustomMdiTab.Text
		{
			get { return this.Pane.TextTabResolved; }
		}
		
		string ICustomMdiTab.ToolTip
		{
			get { return this.Pane.ToolTipTab; }
		}
		
		bool ICustomMdiTab.HasTabImage
		{
			get { return this.Pane.SettingsResolved.HasTabImage; }
		}
		
		ImageList ICustomMdiTab.ImageList
		{
			get { return this.Manager.ImageList; }
		}
		
		Color ICustomMdiTab.ImageTransparentColor
		{
			get { return this.Manager.ImageTransparentColor; }
		}

		#endregion
    }
	#endregion // MdiChildFormBase Class

	#region MdiChildForm Class
    
	/// <summary>
	/// A separate form that the DockableControlPane is is docked into for 
	/// an MDI application.
	/// </summary>
	public class MdiChildForm :
		MdiChildFormBase
	{
		#region Constructor

		internal MdiChildForm( DockableControlPane pane, UltraDockManager manager ) : base( pane, manager )
		{		
		}

		#endregion //Constructor		

		#region Base class overrides

		#region IsFullTrust

		protected override bool IsFullTrust
		{
			get
			{
				return true;
			}
		}

		#endregion //IsFullTrust
		
		#region WndProc

		/// <summary>
		/// Overridden. Called when a window message is being processed by the form.
		/// </summary>
		/// <param name="message"></param>
		protected override void WndProc(ref Message message)
		{
			// The right button up in the non-client area shows the form's ContextMenu at the click
			// point; the default handling runs first.
			if ( message.Msg == (int)NativeWindowMethods.Message.WM_NCRBUTTONUP )
			{
				base.WndProc(ref message);

				// If there is no menu, or the form is being disposed or already disposed, the
				// message is left with the default handling only.
				if ( null == this.ContextMenu || this.Disposing || this.IsDisposed )
					return;

				// Don't use content rectangle below. That's for containing controls
				// within form(s) or panels.
				//
				int lParamInt = ((IntPtr)message.LParam).ToInt32();

				// LParam carries screen coordinates: the low 16 bits hold x and the high bits hold
				// y. For example, 0x00C80064 gives x = 100 and y = 200.
				int x = unchecked( (short)( lParamInt & 0x0000ffff ) );
				int y = lParamInt >> 0x10;

				Point point = this.PointToClient( new Point( x, y ) );

				// Set the context menu's location
				//
				this.ContextMenu.Show( this, point );
				return;
			}

			base.WndProc(ref message);
		}

		#endregion //WndProc
		
		#endregion //Base class overrides
	} 
	#endregion // MdiChildForm Class
}
