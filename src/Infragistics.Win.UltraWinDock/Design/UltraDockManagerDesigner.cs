using System;
using System.Collections;
using System.Diagnostics;
using System.Text;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.ComponentModel.Design.Serialization;
using System.Drawing.Design;
using System.Reflection;
using System.Resources;
using System.Security.Permissions;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using Microsoft.Win32;
using Infragistics.Shared;
using Infragistics.Win;
using Infragistics.Win.UltraWinDock;
using Infragistics.Win.Design;

namespace Infragistics.Win.UltraWinDock.Design
{
	/// <summary>
	/// Designer used for the UltraDockManager at design time
	/// </summary>
	public class UltraDockManagerDesigner : Infragistics.Win.Design.UltraComponentManagerDesigner, IServiceProvider
	{
		private const string QuickDialogRegistryKey = @"Software\Infragistics\UltraWinDock\QuickHelp";
		private bool					verbsAdded = false;
		private bool					hooksInstalled = false;
		private DesignerVerb			globalDockVerb = null;
		private bool					hookedTransaction = false;
		private ArrayList				controlPanesToRemove = null;
		private IntPtr					ideHwnd = IntPtr.Zero;
		private TransactionManager		transactionMgr = null;
		private bool					hookedManagerEvents = false;
		private bool					hookedAllDesignerTransactions = false;

		/// <summary>
		/// Creates an instance of UltraDockManagerDesigner
		/// </summary>
		public UltraDockManagerDesigner()
		{
			this.transactionMgr = new TransactionManager( this );
		}

		/// <summary>
		/// Returns the dock manager.
		/// </summary>
		public UltraDockManager DockManager
		{
			get { return this.Component as UltraDockManager; }
		}

		/// <summary>
		/// Returns the designer host service.
		/// </summary>
		private IDesignerHost DesignerHost
		{
			get
			{
				return this.GetService( typeof( IDesignerHost ) ) as IDesignerHost;
			}
		}

		/// <summary>
		/// Called to handle the verb requested to load or save the layout from a file
		/// </summary>
        private void LoadSaveLayout(object sender, EventArgs e)
        {
            if (this.Inherited)
                return;

            if (this.DockManager == null || this.DockManager.HostControl == null)
                return;

            LoadSaveDialog	formLoadSave = new LoadSaveDialog(this.DockManager);
			ShowDialog(formLoadSave);
		}

		/// <summary>
		/// Called to handle the verb requested to make all the Hidden tab areas visible
		/// </summary>
        private void ShowHiddenPanes(object sender, EventArgs e)
        {
			this.DockManager.ShowAll();
		}

		/// <summary>
		/// Called to handle the verb used to globally insert the selected controls into a new flyout area.
		/// </summary>
        private void OnGlobalDockControl(object sender, EventArgs e)
        {
			// Update the command
			this.UpdateGlobalVerbState();

			// If the command is not enabled, bail
			if (!this.globalDockVerb.Enabled)
				return;

			// Get the selection service
			ISelectionService serviceSelection = this.GetService( typeof( ISelectionService ) ) as ISelectionService;

			// If we don't have our services, bail
			if (serviceSelection == null || this.DockManager == null)
				return;

			// Get the set of selected components
			ICollection selComps = serviceSelection.GetSelectedComponents();

			// The checked state set by UpdateGlobalVerbState tells which command this is: checked
			// means every selected control already has a pane and is undocked, unchecked means a
			// new docking area is created for them.
			if (this.globalDockVerb.Checked)
			{
				IUIService serviceUI		= this.GetService( typeof( IUIService ) ) as IUIService;
				IWin32Window dialogOwner	= serviceUI == null ? null : serviceUI.GetDialogOwnerWindow();
				string message				= SR.GetString( "DesignerUndockSelectedControlsMessage");
				string title				= SR.GetString( "DesignerDockControlsSelectedMessageTitle" );
				DialogResult result			= MessageBox.Show( dialogOwner, message, title, MessageBoxButtons.YesNo, MessageBoxIcon.Question );

				if (result != DialogResult.Yes)
					return;

				// The associated controls are marked dirty only when a new transaction was
				// actually started, so a nested start does not announce the same changes twice.
				if (this.TransactionMgr.StartTransaction( TransactionType.UndockControls, "Undocking Selected Controls" ))
					this.DirtyAssociatedControls( false );

				// Handle undocking
				foreach ( object selected in selComps )
				{
					Control ctrl					= selected as Control;
					if (ctrl == null)
						continue;

					// Remove the pane
					this.DockManager.ControlPanes.Remove( ctrl );
				}

				// Clean up any empty docking areas
				this.DockManager.RemoveUnreferencedDockAreas( );

				this.TransactionMgr.CommitTransaction( TransactionType.UndockControls );
			}
			else
			{
				DockControlsForm formDockControls		= new DockControlsForm( this.DockManager, selComps );

				if (this.TransactionMgr.StartTransaction( TransactionType.DockControls, "Create New DockArea" ))
					this.DirtyAssociatedControls( false );

				// Let the dock controls of their fate 
				IComponentChangeService serviceCompChange =	this.GetService( typeof( IComponentChangeService ) ) as IComponentChangeService;
				if (serviceCompChange != null)
				{
					// Tell em'
					foreach ( object selected in selComps )
					{
						Control ctrl				= selected as Control;
						if (ctrl == null)
							continue;

						// Announce the change
						serviceCompChange.OnComponentChanging( selected, null );
						serviceCompChange.OnComponentChanged( selected, null, null, null );
					}
				}

				// Cancelling the transaction when the dialog is dismissed rolls back the change
				// notifications raised above.
				if (this.ShowDialog( formDockControls ) == DialogResult.OK)
					this.TransactionMgr.CommitTransaction( TransactionType.DockControls );
				else
					this.TransactionMgr.CancelTransaction( TransactionType.DockControls );
			}

			// Set the selection to given on by the user
			serviceSelection.SetSelectedComponents( new object [] { }, SelectionTypes.Replace);
			serviceSelection.SetSelectedComponents( selComps, SelectionTypes.Replace);
		}

		/// <summary>
		/// Called to handle the verb used to invoke the quick help dialog used to provide quick design tips
		/// </summary>
        private void ShowQuickHelp(object sender, EventArgs e)
        {
			ShowQuickHelpDialog( false );
		}

		/// <summary>
		/// Shows the quick tips dialog.
		/// </summary>
		/// <param name="checkFlag">Indicates whether to check the registry setting to determine whether to shwo the dialog.</param>
		private void ShowQuickHelpDialog( bool checkFlag )
		{
			QuickHelpForm dialog = new QuickHelpForm();

			// Check to see if we have the flag set
			bool bShowDialog = this.ShouldShowDialog;

			// Determin if we need to check the flag
			if ( checkFlag && ! bShowDialog )
				return;
				
			// Set the flags in the dialog
			dialog.ShowDialogOnNextCreate = bShowDialog;

			// Show the dialog
			this.ShowDialog( dialog );

			// Update the flag
			this.ShouldShowDialog = dialog.ShowDialogOnNextCreate;
		}

		/// <summary>
		/// Gets or sets the registry setting that determines whether the quick tips dialog is shown.
		/// </summary>
		private bool ShouldShowDialog
		{
			get
			{
				RegistryKey rootKey					= Registry.CurrentUser;
				RegistryKey key						= null;

				try
				{
					key								= rootKey.OpenSubKey( QuickDialogRegistryKey );

					// Default to showing the dialog
					if ( null == key )
					{
						// A missing key is written back as true, so the first read creates the
						// setting and later reads find it.
						this.ShouldShowDialog		= true;
						return true;
					}

					// Reading the default value assumes it was stored as an integer; any other
					// type or a read failure goes to the catch and reports false, so the dialog is
					// not shown.
					int flag						= (int)key.GetValue( null );
					return flag != 0;
				}
				catch
				{
					return false;
				}
				finally
				{
					if ( null != key )
						key.Close();

					if ( null != rootKey )
						rootKey.Close();
				}
			}
			set
			{
				RegistryKey rootKey					= Registry.CurrentUser;
				RegistryKey key						= null;

				try
				{
					key								= rootKey.CreateSubKey( QuickDialogRegistryKey );
					int flag						= value ? 1 : 0;
					key.SetValue( null, flag );
				}
				finally
				{
					if ( null != key )
						key.Close();

					if ( null != rootKey )
						rootKey.Close();
				}
			}
		}

		/// <summary>
		/// Called to handle the verb requested to toggle the visibility of the floating windows at design time.
		/// </summary>
        private void HideFloatingWindows(object sender, EventArgs e)
        {
			DesignerVerb verb = sender as DesignerVerb;

			// Toggle the state of the dock manager's flag
			this.DockManager.HideFloatingWindowsAtDesignTime = ! this.DockManager.HideFloatingWindowsAtDesignTime;

			// Toggle the checked state of the verb
			if ( verb != null )
				verb.Checked = this.DockManager.HideFloatingWindowsAtDesignTime;
		}

		/// <summary>
		/// Accessor for the list of control panes that are to be removed when the current transaction is committed.
		/// </summary>
		private ArrayList ControlPanesToRemove
		{
			get
			{
				if ( null == this.controlPanesToRemove )
					this.controlPanesToRemove = new ArrayList(4);

				return this.controlPanesToRemove;
			}
        }

		private System.Windows.Forms.DialogResult ShowDialog( Form form )
		{
			IUIService uiService			= this.GetService( typeof( IUIService ) ) as IUIService;

			// Get the dialog result
			if ( null != uiService )
				return uiService.ShowDialog( form );

			// Fall back
			return form.ShowDialog();
		}

		/// <summary>
		/// Adds the verbs to the verb collection
		/// </summary>
		public override DesignerVerbCollection Verbs
		{
			get
			{
				// Get the base collection
				DesignerVerbCollection verbsCollection = base.Verbs;

				// Check to see if we have have a dock manager and have not added them once already
				if (!this.verbsAdded && this.DockManager != null && this.DockManager.HostControl != null)
				{
					this.verbsAdded											= true;
					
					DesignerVerb loadsaveVerb								= new DesignerVerb( SR.GetString( "DesignerVerbLoadSaveLayout" ), new EventHandler(this.LoadSaveLayout));

					// An inherited dock manager keeps the load/save verb visible but disabled,
					// matching the early return in LoadSaveLayout.
					if ( this.Inherited )
						loadsaveVerb.Enabled = false;

					// Add a place for the user to load or save the dock manager layout from
					verbsCollection.Add( loadsaveVerb );

					// Add a place for the user to access the hidden tab areas
					verbsCollection.Add( new DesignerVerb( SR.GetString( "DesignerVerbShowHiddenPanes" ), new EventHandler(this.ShowHiddenPanes)) );
					
					// Add command for quick help
					verbsCollection.Add( new DesignerVerb( SR.GetString( "DesignerVerbQuickHelp" ), new EventHandler(this.ShowQuickHelp)) );

					// Add a place fo rht use to toggle the flag indicating if the 
					// floating windows should be automatically hidden at design 
					// time
					verbsCollection.Add( new DesignerVerb( SR.GetString( "DesignerVerbHideFloatingWindows" ),
						new EventHandler(this.HideFloatingWindows)) );
				}

				return verbsCollection;
			}
		}

        private bool StoreIDEHwnd()
        {
            IUIService serviceUI = this.GetService(typeof(IUIService)) as IUIService;
            if (serviceUI == null)
                return false;

            IWin32Window owner = serviceUI.GetDialogOwnerWindow();
            if (owner == null)
                return false;

            this.ideHwnd = owner.Handle;
            return true;
        }

		/// <summary>
		/// Intialize the given component
		/// </summary>
		/// <param name="component"></param>
        public override void Initialize(System.ComponentModel.IComponent component)
        {
			// Make sure we are getting a valid dock manager
			if (!(component is UltraDockManager))
				throw new System.NotSupportedException(SR.GetString("LE_V2_Exception_51"));

			// Intialize the base component
			base.Initialize( component );

            // The IDE owner window handle is kept so later application activation messages can be
            // matched against it in OnActivationChanged.
            this.StoreIDEHwnd();

			// Make sure we are the only one
			this.EnsureOnlyOneInstance();
						
			// Hook a few events to catch some states
			this.HookSelectionService();
			this.HookComponentChangeService();
			this.HookDesignerHostService();

			// Now hook the activation changed so we know when VB becomes active or 
			// is deactivated so we can deactivated our floating windows.
			try 
			{
				// Subscribing to the activation event requires unmanaged code permission; the
				// assert is reverted at once, and any failure leaves the designer without
				// activation tracking instead of failing initialization.
				SecurityPermission uiPermission = new SecurityPermission( SecurityPermissionFlag.UnmanagedCode );
				uiPermission.Assert();
				DropDownManager.ActivationChanged += new DropDownManager.ActivationChangedEventHandler(this.OnActivationChanged);
				System.Security.CodeAccessPermission.RevertAssert();
			}
			catch {}

			// Determine why we are being initialized
			IDesignerHost host							= this.DesignerHost;

			// While the host is loading or inside a transaction the root component may not be
			// ready, so attaching to the host control is put off until load completes or the
			// transaction closes.
			if (host != null && host.Loading)
			{
				// Delay initializing until load is complete
				host.LoadComplete += new EventHandler(OnDesignerHostLoadComplete);
			}
			else if (host != null && host.InTransaction)
			{
				// Delay initializing until transaction has completed
				host.TransactionClosed += new DesignerTransactionCloseEventHandler(OnDesignerTransactionClosed);
			}
			else
			{
				// Set the host control
				this.SetHostControl();

				// InitializeComponent runs after the host control is set so the dock manager sees
				// that it is hosted at design time.
				this.DockManager.InitializeComponent( );

				this.InstallHooks();
			}

			// Get the verb global dock verb
			this.globalDockVerb							= new DesignerVerb( SR.GetString("DesignerVerbDockControls"), new EventHandler(this.OnGlobalDockControl) );	

			// Hook the manager
			this.HookManagerEvents();
		}

		private void OnDesignerTransactionClosed(object sender, DesignerTransactionCloseEventArgs e)
		{

			// The handler detaches itself so the delayed initialization runs only once.
			IDesignerHost host = this.DesignerHost;
			if (host != null)
				host.TransactionClosed -= new DesignerTransactionCloseEventHandler(this.OnDesignerTransactionClosed);

			// Set the host control
			this.SetHostControl();

			this.DockManager.InitializeComponent( );

			this.InstallHooks();
		}

		/// <summary>
		/// Called to dispose of any allocated objects
		/// </summary>
		/// <param name="disposing">True if disposing</param>
        protected override void Dispose(bool disposing)
        {
			// Check the flag
			if ( disposing )
			{
				// Unhook some events
				this.UnhookSelectionService();
				this.UnhookComponentChangeService();
				this.UnhookDesignerHostService();
				this.UnhookManagerEvents( );

				// Remove our hook
				DropDownManager.ActivationChanged -= new DropDownManager.ActivationChangedEventHandler(this.OnActivationChanged);

				// Remove our hooks
				this.UninstallHooks();

				// Remove our custom verbs
				if (this.globalDockVerb != null)
				{
					// Get the command service
					IMenuCommandService serviceMenuCmds	= this.GetService( typeof( IMenuCommandService ) ) as IMenuCommandService;

					// Remove the verb, if we have the service
					if (serviceMenuCmds != null)
					{
						serviceMenuCmds.RemoveVerb( this.globalDockVerb );
						this.globalDockVerb				= null;
					}
				}
			}

			// Call the base cleanup
			base.Dispose( disposing );
		}

		/// <summary>
		/// Invoked when the designer host has finished loading
		/// </summary>
		private void OnDesignerHostLoadComplete( object sender, EventArgs e )
		{
			// Unhook the event
			IDesignerHost host							= this.DesignerHost;
			// LoadComplete is detached before the delayed work so it runs once per designer.
			if (host != null)
				host.LoadComplete						-= new EventHandler( this.OnDesignerHostLoadComplete );

			// Set the host control
			this.SetHostControl();

			this.DockManager.InitializeComponent( );

			this.InstallHooks();
		}

		/// <summary>
		/// Checks to see if there is another instance of the UltraDockManager already on the form.  If so, 
		/// the user has just tried to instantiate another instance, and an exception is thrown.
		/// </summary>
		private void EnsureOnlyOneInstance()
		{
			// Check to see if we already have a dock manager on the form
			IDesignerHost host							= this.DesignerHost;

			// Check for null
			if (host == null)
				return;

			// Check for the container
			if (host.Container == null)
				return;

			foreach ( object component in host.Container.Components )
			{
				// A second dock manager in the same container throws, so only one instance exists
				// per designed root.
				if (component is UltraDockManager && component != this.DockManager)
					throw new System.NotSupportedException(SR.GetString("LE_V2_Exception_53"));
			}
		}

		/// <summary>
		/// Called to invoke the quick help dialog when the component is added to the form.
		/// </summary>
        public override void OnSetComponentDefaults()
        {			
            // Call the base
			base.OnSetComponentDefaults();

            // Try to find the host control
            SetHostControl();

			// Show quick tips
            ShowQuickHelpDialog( true ); 
		}

		/// <summary>
		/// Attempts to set the HostControl property of the UltraDockManager to the root component of the host.
		/// </summary>
        private void SetHostControl()
        {
			// Get the host
			IDesignerHost host							= this.DesignerHost;

			// If we have a host
			if (host != null)
			{
				// If it's a control, set it to the host control
				ContainerControl ctrlFormHost			= host.RootComponent as ContainerControl;
				// A root component that is not a ContainerControl leaves the host control set to
				// null.
				this.DockManager.HostControl			= ctrlFormHost;
			}
        }

		/// <summary>
		/// InitializeNonDefault
		/// </summary>
        public override void InitializeNonDefault()
        {
			// Call the base
			base.InitializeNonDefault();

			this.EnsureOnlyOneInstance();

			// Make sure that we are hosted before we send this message
			// otherwise the dock manager looks at DesignMode
			this.SetHostControl();

			this.DockManager.InitializeComponent( );
        }

		/// <summary>
		/// Only debug builds compile calls to this method; it attaches transaction handlers used
		/// only for diagnostics.
		/// </summary>
		[Conditional("DEBUG")]
		private void HookDesignerTransactions()
		{
			if ( this.hookedAllDesignerTransactions )
				return;

			IDesignerHost host = this.DesignerHost;
			if ( host == null )
				return;

			this.hookedAllDesignerTransactions = true;

            host.TransactionOpening += new EventHandler(this.OnTransactionOpening);
            host.TransactionOpened  += new EventHandler(this.OnTransactionOpened);
            host.TransactionClosing += new DesignerTransactionCloseEventHandler(this.OnTransactionClosing);
            host.TransactionClosed  += new DesignerTransactionCloseEventHandler(this.OnTransactionClosed);
		}

        private void OnTransactionOpening(object sender, EventArgs e)
        {
			this.LogTransactionInfo( "Opening" );
        }

		private void LogTransactionInfo( string prefix )
		{
			IDesignerHost host = this.DesignerHost;

			// The text is built but never written anywhere here.
			StringBuilder sb = new StringBuilder();

			sb.Append( prefix );
			if ( host == null )
			{
				sb.Append( " - DesignerHost Unavailable" );
			}
			else if ( host.InTransaction )
			{
				sb.Append(" [In Transaction] ");
				sb.AppendFormat( " - {0}", host.TransactionDescription );
			}
			else
			{
				sb.Append(" [Not In Trans] ");
			}
		}


        private void OnTransactionOpened(object sender, EventArgs e)
        {
			this.LogTransactionInfo( "Opened" );
        }

        private void OnTransactionClosing(object sender, DesignerTransactionCloseEventArgs e)
        {
			this.LogTransactionInfo( "Closing" );
        }

        private void OnTransactionClosed(object sender, DesignerTransactionCloseEventArgs e)
        {
			this.LogTransactionInfo( "Closed" );
        }

		[Conditional("DEBUG")]
		private void UnhookDesignerTransactions()
		{
			if ( ! this.hookedAllDesignerTransactions )
				return;

			IDesignerHost host = this.DesignerHost;
			if ( host == null )
				return;

			this.hookedAllDesignerTransactions = false;

			host.TransactionOpening -= new EventHandler(this.OnTransactionOpening);
			host.TransactionOpened  -= new EventHandler(this.OnTransactionOpened);
			host.TransactionClosing -= new DesignerTransactionCloseEventHandler(this.OnTransactionClosing);
			host.TransactionClosed  -= new DesignerTransactionCloseEventHandler(this.OnTransactionClosed);
		}

		/// <summary>
		/// Accessor for the transaction manager.
		/// </summary>
		private TransactionManager TransactionMgr
		{
			get
			{
                // Return the initialized transaction manager
                return this.transactionMgr;
			}
		}

		/// <summary>
		/// Hooks the drag manager so the control can create a transaction to reposition DockableControlPanes.
		/// </summary>
		private void HookManagerEvents()
		{
			// The flag makes hooking idempotent so each manager event has a single handler even if
			// this is called more than once.
			if ( this.hookedManagerEvents )
				return;

			if (this.DockManager == null)
				return;

			this.hookedManagerEvents = true;

			this.DockManager.DragManager.Dropping += new CancelEventHandler(this.OnPaneDropping);
			this.DockManager.DragManager.Dropped += new EventHandler(this.OnPaneDropped);
			this.DockManager.BeforeToggleDockState += new CancelablePaneEventHandler(this.OnBeforeToggledDockedState);
			this.DockManager.AfterToggleDockState += new PaneEventHandler(this.OnAfterToggledDockedState);
			this.DockManager.ControlPanes.BeforeClear += new EventHandler(this.OnBeforeControlPanesClear);
			this.DockManager.ControlPanes.AfterClear += new EventHandler(this.OnAfterControlPanesClear);
			this.DockManager.BeforeSplitterDrag += new CancelablePanesEventHandler(this.OnBeforeSplitterBarDrag);
			this.DockManager.AfterSplitterDrag += new PanesEventHandler(this.OnAfterSplitterBarDrag);
		}

		private void UnhookManagerEvents()
		{
			if ( !this.hookedManagerEvents )
				return;

			this.hookedManagerEvents = false;

			this.DockManager.DragManager.Dropping -= new CancelEventHandler(this.OnPaneDropping);
			this.DockManager.DragManager.Dropped -= new EventHandler(this.OnPaneDropped);
			this.DockManager.BeforeToggleDockState -= new CancelablePaneEventHandler(this.OnBeforeToggledDockedState);
			this.DockManager.AfterToggleDockState -= new PaneEventHandler(this.OnAfterToggledDockedState);
			this.DockManager.ControlPanes.BeforeClear -= new EventHandler(this.OnBeforeControlPanesClear);
			this.DockManager.ControlPanes.AfterClear -= new EventHandler(this.OnAfterControlPanesClear);
			this.DockManager.BeforeSplitterDrag -= new CancelablePanesEventHandler(this.OnBeforeSplitterBarDrag);
			this.DockManager.AfterSplitterDrag -= new PanesEventHandler(this.OnAfterSplitterBarDrag);
		}

		private void OnPaneDropping( object sender, CancelEventArgs e )
		{
			// A pane drop opens the transaction and the dropped event commits it; the selection is
			// refreshed only when that commit actually closed a transaction started here.
			if (this.TransactionMgr.StartTransaction( TransactionType.DragPanes, "Repositioning DockableControlPane" ))
				this.DirtyAssociatedControls( false );
		}

		private void OnPaneDropped( object sender, EventArgs e )
		{
			if (this.TransactionMgr.CommitTransaction( TransactionType.DragPanes ))
				this.ResetSelection();
		}

        private void OnBeforeToggledDockedState(object sender, CancelablePaneEventArgs e)
        {
			if (this.TransactionMgr.StartTransaction( TransactionType.ToggleState, "Toggle Pane Docked State" ))
				this.DirtyAssociatedControls( false );
		}

		private void OnAfterToggledDockedState(object sender, PaneEventArgs e)
		{
			if (this.TransactionMgr.CommitTransaction( TransactionType.ToggleState ))
				this.ResetSelection();
		}

		private void OnBeforeControlPanesClear( object sender, EventArgs e )
		{
			// Clearing the collection while the dock manager is initializing its collections is
			// not recorded as an undoable change.
			if ( null == this.DockManager || this.DockManager.IsInitializingCollections )
				return;

			if ( this.TransactionMgr.StartTransaction( TransactionType.ClearCollection, "Clear Control Panes" ) )
				this.DirtyAssociatedControls( false );
		}

		private void OnAfterControlPanesClear( object sender, EventArgs e )
		{
			if (this.TransactionMgr.CommitTransaction( TransactionType.ClearCollection ))
				this.ResetSelection();
		}

		private void DirtyAssociatedControls( 
			bool managerOnly )
		{
			IComponentChangeService cs = this.GetService( typeof( IComponentChangeService ) ) as IComponentChangeService;

			// Check for null
			if ( null == cs )
			{
				return;
			}			

			// check for null because during deserialization our UltraDockManager can be null
			if ( null == this.DockManager )
				return;

			// Always do this
			cs.OnComponentChanging( this.DockManager, null );
			cs.OnComponentChanged( this.DockManager, null, null, null );

			// Process the dock areas (WindowDockingArea)
			foreach ( WindowDockingArea area in this.DockManager.WindowDockingAreas )
			{
				// Inherited components are skipped because changes to them cannot be serialized in
				// the derived designer.
				if ( ! this.DockManager.IsInheritedDesignComponent( area ) )
				{
					// Exceptions from the change service are swallowed so one failing component
					// does not stop the rest being marked.
					try
					{
						cs.OnComponentChanging( area, null );
						cs.OnComponentChanged( area, null, null, null );
					}
					catch
					{
					}
				}
			}

			// Process the dockable windows
			foreach ( DockableWindow window in this.DockManager.DockableWindows )
			{
				if ( this.DockManager.IsInheritedDesignComponent( window ) )
					continue;

				// Walk all child controls
				foreach ( Control child in window.Controls )
				{
					if ( this.DockManager.IsInheritedDesignComponent( child ) )
						continue;

					// Check to see if we can bail early
					if (managerOnly)
						break;

					try
					{
						cs.OnComponentChanging( child, null );
						cs.OnComponentChanged( child, null, null, null );
					}
					catch
					{
					}
				}

				try
				{
					cs.OnComponentChanging( window, null );
					cs.OnComponentChanged( window, null, null, null );
				}
				catch
				{
				}
			}

			// Process auto hide controls
			foreach ( Control area in this.DockManager.AutoHideControl.Controls )
			{
				if ( this.DockManager.IsInheritedDesignComponent( area ) )
					continue;

				try
				{
					cs.OnComponentChanging( area, null );
					cs.OnComponentChanged( area, null, null, null );
				}
				catch
				{
				}
			}
		}

		internal void RemovingDockableControlPane( DockableControlPane pane )
		{
			// Outside a tracked transaction, removing a pane marks only the dock manager and its
			// containers dirty, not the hosted controls.
			if ( ! this.TransactionMgr.IsInTransaction )
				this.DirtyAssociatedControls( true );
		}

        private void OnBeforeSplitterBarDrag(object sender, CancelablePanesEventArgs e)
        {
			if (this.TransactionMgr.StartTransaction( TransactionType.SplitterDrag, "Splitter Bar Reposition" ))
				this.DirtyAssociatedControls( false );
		}

		private void OnAfterSplitterBarDrag( object sender, PanesEventArgs e )
		{
			// Commit the reposition transaction
			this.TransactionMgr.CommitTransaction( TransactionType.SplitterDrag );

			this.ResetSelection();
		}

		private void HookSelectionService()
		{
			ISelectionService serviceSelection			= this.GetService( typeof( ISelectionService ) ) as ISelectionService;

			if ( null != serviceSelection )
			{
				serviceSelection.SelectionChanging		+= new EventHandler( this.OnDesignerSelectionChanging );
				serviceSelection.SelectionChanged		+= new EventHandler( this.OnDesignerSelectionChanged );
			}
		}

		private void UnhookSelectionService()
		{
			ISelectionService serviceSelection			= this.GetService( typeof( ISelectionService ) ) as ISelectionService;

			if ( null != serviceSelection )
			{
				serviceSelection.SelectionChanging		-= new EventHandler( this.OnDesignerSelectionChanging );
				serviceSelection.SelectionChanged		-= new EventHandler( this.OnDesignerSelectionChanged );
			}
		}

        private void OnDesignerSelectionChanged( object sender, EventArgs e )
        {
			// Check to see if we are unhooking
			if ( this.DockManager.IsUnhooking )
				return;

			// Update the dock manager
			if ( null != this.DockManager )
			{
				this.DockManager.DesignTimeSelectionChanged();

				// Hide the flyout unless the designer still has controls inside of it selected.
				this.PotentialHideFlyoutPane( );
			}

			// If we have a selection service, set the selections
			if (this.DockManager != null && this.DockManager.HostControl != null)
			{
				IMenuCommandService serviceMenuCommands	= this.GetService( typeof( IMenuCommandService ) ) as IMenuCommandService;
				if (serviceMenuCommands != null)
				{
					// Remove it
					serviceMenuCommands.RemoveVerb( this.globalDockVerb );
					serviceMenuCommands.AddVerb( this.globalDockVerb );
				}

				// Update the verb
				this.UpdateGlobalVerbState();			
			}
		}

		/// <summary>
		/// Called to update the availability of the global dock control verb
		/// </summary>
		internal void UpdateGlobalVerbState()
		{
			if (this.globalDockVerb == null)
				return;

			// Check to see if we are in a state not to provide
			if (this.DockManager == null || this.DockManager.IsUnhooking || this.DockManager.HostControl == null || this.DockManager.IsDisposing)
			{
				this.globalDockVerb.Enabled			= false;
				return;
			}
			
			// Attempt to get the selection service
			ISelectionService serviceSelection		= this.GetService( typeof( ISelectionService ) ) as ISelectionService;

			// Fail if we don't have one
			if (serviceSelection == null)
			{
				this.globalDockVerb.Enabled			= false;
				return;
			}
			
			// Get the selected Components
			ICollection selComps					= serviceSelection.GetSelectedComponents();

			// Fail if we don't have any components
			if (selComps == null || selComps.Count == 0)
			{
				this.globalDockVerb.Enabled			= false;
				return;
			}

			// Get the host and it's root control
			IDesignerHost host						= this.DesignerHost;
			// The root is only compared against selected controls, so a missing host simply means
			// nothing is treated as root.
			IComponent hostRoot						= host == null ? null : this.DesignerHost.RootComponent;

			// Assume not containing DocablePanes
			bool containsDockablePanes				= false;
			bool containsNonDockablePanes			= false;
			bool containsNonControls				= false;
			bool containsRoot						= false;
			bool containsDock						= false;
			bool containsNonDockingControl			= false;

			// Start going through the selectet components
			foreach ( object selected in selComps )
			{
				Control ctrl						= selected as Control;
				if (ctrl == null)
				{
					containsNonControls				= true;
					continue;
				}

				// See if we are attempting to dock the host control
				if (ctrl == hostRoot)
				{
					containsRoot					= true;
					continue;
				}

				// See if they are DockControlPanes
				if ( this.DockManager.ControlPanes.Contains(ctrl) )
				{
					containsDockablePanes			= true;
					continue;
				}
			
				// See if we are trying to undock a dock control
				if (ctrl.Dock == DockStyle.Fill)
					containsDock					= true;

				// Check to see if we are a dockable control
				if (ctrl is IDockableControl && !((IDockableControl) ctrl).AllowDocking)
					containsNonDockingControl		= true;
				
				// Check to see if we are a tab page
				if (ctrl is System.Windows.Forms.TabPage)
					containsNonDockingControl		= true;

				// Every control reaching this point, even ones flagged above, counts as a control
				// not yet managed by a pane.
				containsNonDockablePanes			= true;
			}

			// If we have a host root or non controls, disable the command
			// also if we are attempting to isolate the dock control, disable the command
			if (containsNonControls || containsRoot || containsDock || containsNonDockingControl)
			{
				this.globalDockVerb.Enabled			= false;
				this.globalDockVerb.Checked			= false;
				this.globalDockVerb.Visible			= false;
			}

				// Otherwise, if the set is only of DockableControlPanes, allow undock
			else if (containsDockablePanes)
			{
				this.globalDockVerb.Checked			= true;
				this.globalDockVerb.Enabled			= !containsNonDockablePanes;
				this.globalDockVerb.Visible			= true;
			}

				// Otherwise, if it contains other controls, allow
			else if (containsNonDockablePanes)
			{
				this.globalDockVerb.Checked			= false;
				this.globalDockVerb.Enabled			= !containsDockablePanes;
				this.globalDockVerb.Visible			= true;
			}
		}

		/// <summary>
		/// Potentially hides a flyout if none of the controls contained within it are selected at design-time.
		/// </summary>
		private void PotentialHideFlyoutPane()
		{
			if ( null == this.DockManager || null == this.DockManager.FlyoutPane )
				return;

			Control flyoutControl = this.DockManager.FlyoutPane.Container;

			ISelectionService ss = this.GetService( typeof( ISelectionService ) ) as ISelectionService;

			// Look through the select components to see if any of the selected components
			// are within the flyout pane
			if ( null != ss && null != flyoutControl )
			{
				ICollection coll = ss.GetSelectedComponents();
				if ( null != coll )
				{
					foreach ( Object obj in coll )
					{
						// A selected control anywhere inside the flyout keeps it open; the check
						// walks up through the parents.
						if ( this.IsContainedByFlyout( flyoutControl, obj as Control ) )
						{
							return;
						}
					}
				}
			}

			// Otherwise, hide the flyout
			this.DockManager.HideFlyoutPane( true );
		}

		/// <summary>
		/// Returns true if the specified control is contained by the flyout control. This is done recursively.
		/// </summary>
		/// <param name="flyoutControl"></param>
		/// <param name="control"></param>
		private bool IsContainedByFlyout(Control flyoutControl, Control control )
		{
			if ( null == control )
				return false;

			// Control.Contains also matches deeper descendants; the recursion on Parent covers
			// controls that are not yet inside in the hierarchy.
			if ( flyoutControl.Contains( control ) )
				return true;
			
			return this.IsContainedByFlyout(flyoutControl, control.Parent);
		}

        private void OnDesignerSelectionChanging(object sender, EventArgs e)
        {
			// Check to see if we are unhooking
			if ( this.DockManager.IsUnhooking )
				return;

			// Exit now if we are no longer hosted
			if (this.DockManager.HostControl == null)
				return;

			ISelectionService serviceSelection			= this.GetService( typeof( ISelectionService ) ) as ISelectionService;
			// The selection service is assumed present here; a missing service would throw.
			ICollection selComps						= serviceSelection.GetSelectedComponents();

			// Check for nulls
			if ( null == selComps )
				return;

			// Check the set to see if they are trying to invoke a configure dialog for a piece the dock manager
			// Missing or auto hidden dock control pane most
			bool containsConfigurables					= false;
			foreach ( object obj in selComps )
			{
				// This first pass only looks for any dock-manager-internal piece in the selection;
				// when there is none the selection is left untouched and no copy is made.
				if ( ( obj is UnpinnedTabArea )|| 
                     ( obj is AutoHideControl )||
					 ( obj is DockableWindow ) || 
					 ( obj is WindowDockingArea ) ||
					 ( obj is FloatingWindowContainer ) )
				{
					containsConfigurables			= true;
					break;
				}
			}
			
			// Check to see if any of the configurables were found, if not, exit now
			if ( !containsConfigurables )
				return;

			// Get a collection of selected components that we can modify					   
			ArrayList selectedComponents				= new ArrayList( selComps );

			// Walk the array in reverse order so we don't have to requery the list
			for ( int i = selectedComponents.Count - 1; i >= 0; i-- )
			{
				// Check to see if the object at the current index is foo
				if ( ( selectedComponents[i] is UnpinnedTabArea ) ||
					 ( selectedComponents[i] is AutoHideControl ) ||
					 ( selectedComponents[i] is DockableWindow)  ||
					 ( selectedComponents[i] is WindowDockingArea ) ||
					 ( selectedComponents[i] is FloatingWindowContainer ) )
				{
					selectedComponents.RemoveAt( i );
				}
			}

			// If we removed them all simply set the selection to the dock manager
			if ( selectedComponents.Count == 0 )
			{
				selectedComponents.Add (this.DockManager );
			}

			// Otherwise reset the selection
			serviceSelection.SetSelectedComponents( selectedComponents, SelectionTypes.Replace );
		}

        internal void ResetSelection()
        {
			ISelectionService serviceSelection			= this.GetService( typeof( ISelectionService ) ) as ISelectionService;
			ICollection selComponents					= null;

			// Check for null
			if ( null == serviceSelection )
				return;

			selComponents							= serviceSelection.GetSelectedComponents();

			// If nothing is selected, we don't want to re-select anything
			//
			if ( null != selComponents && 
				selComponents.Count > 0  )
			{
				// Clearing the selection first and then restoring the same set forces the
				// selection service to raise change events even though the set is unchanged, so
				// property grids and adorners refresh after panes have moved.
				serviceSelection.SetSelectedComponents( new object [] { }, SelectionTypes.Replace);
				serviceSelection.SetSelectedComponents( selComponents, SelectionTypes.Replace);
			}
		}

		/// <summary>
		/// Hooks the events needed to determined how associated controls should be handled with respect to the UltraDockManager
		/// </summary>
		private void HookComponentChangeService()
		{
			IComponentChangeService serviceComChange	= this.GetService(typeof(IComponentChangeService) ) as IComponentChangeService;

			if (serviceComChange != null)
			{
				serviceComChange.ComponentRemoving		+= new ComponentEventHandler( this.OnComponentRemoving );
				serviceComChange.ComponentRemoved		+= new ComponentEventHandler( this.OnComponentRemoved );
				serviceComChange.ComponentRename		+= new ComponentRenameEventHandler( this.OnComponentRename );
				serviceComChange.ComponentChanged		+= new ComponentChangedEventHandler( this.OnComponentChanged );
			}
		}

		private void UnhookComponentChangeService()
		{
			IComponentChangeService serviceComChange	= this.GetService(typeof(IComponentChangeService) ) as IComponentChangeService;

			if (serviceComChange != null)
			{
				serviceComChange.ComponentRemoving		-= new ComponentEventHandler( this.OnComponentRemoving );
				serviceComChange.ComponentRemoved		-= new ComponentEventHandler( this.OnComponentRemoved );
				serviceComChange.ComponentRename		-= new ComponentRenameEventHandler( this.OnComponentRename );
				serviceComChange.ComponentChanged		-= new ComponentChangedEventHandler( this.OnComponentChanged );
			}
		}

		private void OnComponentChanged( object sender, ComponentChangedEventArgs e )
		{
			// Check to see if the component is the dock manager
			if ( e.Component == this.DockManager && e.Member != null && e.Member.Name == "Modifiers" )
			{
				// Get the property
				PropertyDescriptorCollection props = TypeDescriptor.GetProperties( this.DockManager );
				// The descriptor is read from the dock manager and then applied to the child
				// components; it is assumed that each of them exposes the same Modifiers property.
				PropertyDescriptor prop = props["Modifiers"];

				// Dirty all of the child objects
				foreach ( WindowDockingArea area in this.DockManager.WindowDockingAreas )
				{
					prop.SetValue( area, e.NewValue );
				}

				foreach ( DockableWindow window in this.DockManager.DockableWindows )
				{
					prop.SetValue( window, e.NewValue );
				}

				foreach ( UnpinnedTabArea area in this.DockManager.UnpinnedTabAreas )
				{
					prop.SetValue( area, e.NewValue );
				}

				prop.SetValue( this.DockManager.AutoHideControl, e.NewValue );
			}
		}

		/// <summary>
		/// Called when a component is about to be removed
		/// </summary>
        private void OnComponentRemoving(object sender, ComponentEventArgs e)
        {
			// Check to see if we are unhooking
			if ( this.DockManager.IsUnhooking )
				return;

			// See if the UltraDockManager is being removed
			if (e.Component == this.DockManager)
			{
				// Clearing the host control while the dock manager itself is removed detaches it
				// from the form before its child components are torn down.
				this.DockManager.HostControl = null;
				return;
			}

			// Walk all DockAreas, DockableWindows
			if (e.Component is WindowDockingArea || e.Component is DockableWindow)
			{
				// Get the container control that is being removed
				Control ctrlContainer			= (Control)e.Component;

				// Walk the controls
				foreach ( Control ctrl in new ArrayList( ctrlContainer.Controls ) )
				{
                    if (ctrl != null)
                    {
                        if (ctrl is DockableWindow)
                        {
                            // Walk the owned controls
                            foreach (Control ctrlChild in new ArrayList(ctrl.Controls))
                            {
                                // Children of a nested dockable window are moved to the host
                                // first, so they survive when the window that is being removed is
                                // destroyed; controls already disposing are skipped.
                                if (ctrlChild != null && !ctrlChild.Disposing && !ctrlChild.IsDisposed)
                                    this.DockManager.ReparentControl(ctrlChild, this.DockManager.HostControl);
                            }
                        }

						if ( !ctrl.Disposing && !ctrl.IsDisposed )
							this.DockManager.ReparentControl(ctrl, this.DockManager.HostControl);
                    }
				}
				return;
			}

			// Remove any references to ControlPanes
			foreach ( DockableControlPane pane in this.DockManager.ControlPanes )
			{
                // Look for our control
				if (pane.Control == e.Component)
				{
					// Update our dirty state
					this.DirtyAssociatedControls( false );

					// Check to see if the control is unpinned
					if ( pane.IsUnpinned )
					{
						// Pin the pane so it is managed
						// Pin will "validate" the component
						pane.Pin();

						// Short circut
						return;
					}

					// Break out
					break;
				}
			}
        }

        private void OnComponentRemoved(object sender, ComponentEventArgs e)
		{
            if (this.DockManager.IsUnhooking)
                return;

			// Check to see if the control is being disposed
			if (this.DockManager.IsDisposing)
				return;

			// Look for removed components in the dock manager
			foreach ( DockableControlPane pane in this.DockManager.ControlPanes )
			{
				if (pane.Control == e.Component)
				{
					// Only the first pane whose control matches is queued, since the loop stops at
					// the first match.
					this.ControlPanesToRemove.Add(pane);
					break;
				}
			}

			// Check to see if we should remove them now or delay till the transaction is over
			// We should delay removal in case of a cut and paste since we get removing/removed and then an added
			if (this.ControlPanesToRemove.Count > 0 && ! this.hookedTransaction )
			{
				IDesignerHost host						= this.DesignerHost;
				if (host != null && host.InTransaction)
				{
					// The flag keeps the closing handler from being attached more than once while
					// several components are removed inside the same transaction.
					this.hookedTransaction				= true;
					host.TransactionClosing				+= new DesignerTransactionCloseEventHandler( this.RemovingControlPanesTransaction );
				}
				else
				{
					this.RemoveUnreferencedControlPanes();
				}
			}
		}

		private void RemovingControlPanesTransaction( object sender, DesignerTransactionCloseEventArgs e )
		{
			
			// Unhook
			IDesignerHost host							= this.DesignerHost;
			if (host != null)
				host.TransactionClosing					-= new DesignerTransactionCloseEventHandler( this.RemovingControlPanesTransaction );

			this.RemoveUnreferencedControlPanes();
			
			// Unhook the transaction
			this.hookedTransaction									= false;

			// Refire the selection
			this.ResetSelection();
		}

		private void RemoveUnreferencedControlPanes()
		{
			// Remove any references to ControlPanes
			foreach ( DockableControlPane pane in this.ControlPanesToRemove )
			{
				// A pane is removed only if its control is gone, disposing or has no parent; a
				// control that was re-added during the transaction keeps its pane.
				if (pane.Control == null || pane.Control.Disposing || pane.Control.Parent == null)
					this.DockManager.ControlPanes.Remove( pane );
			}

			// Clear the list
			this.ControlPanesToRemove.Clear();

			// Remove unreferenced dock areas
			this.DockManager.RemoveUnreferencedDockAreas();
		}

		/// <summary>
		/// Called when a component has changed its name.
		/// </summary>
		private void OnComponentRename( object sender, ComponentRenameEventArgs e )
		{
			// Check to see if the renamed is the host component
			if (e.Component == this.DockManager.HostControl)
			{
				// Update the names of the UTLs
				this.DockManager.GetTabArea(DockedSide.Left).Site.Name   = this.DockManager.GetUnpinnedTabAreaName( DockedSide.Left );
				this.DockManager.GetTabArea(DockedSide.Right).Site.Name  = this.DockManager.GetUnpinnedTabAreaName( DockedSide.Right );
				this.DockManager.GetTabArea(DockedSide.Top).Site.Name    = this.DockManager.GetUnpinnedTabAreaName( DockedSide.Top );
				this.DockManager.GetTabArea(DockedSide.Bottom).Site.Name = this.DockManager.GetUnpinnedTabAreaName( DockedSide.Bottom );
				this.DockManager.AutoHideControl.Site.Name	 = this.DockManager.GetAutoHideControlName();
			}
		}

		private void HookDesignerHostService()
		{
			IDesignerHost host = this.DesignerHost;
			if (host != null)
			{
				host.Activated += new EventHandler( this.OnDesignerHostActivated );
				host.Deactivated += new EventHandler( this.OnDesignerHostDeactivated );
			}
		}

		private void UnhookDesignerHostService()
		{
			IDesignerHost host = this.DesignerHost;
			if (host != null)
			{
				host.Activated -= new EventHandler( this.OnDesignerHostActivated );
				host.Deactivated -= new EventHandler( this.OnDesignerHostDeactivated );
			}
		}

		private void OnDesignerHostActivated( object sender, EventArgs e )
		{
			this.DockManager.DesignerActivated();

			// Install the hooks
			this.InstallHooks();
		}

		private void OnDesignerHostDeactivated( object sender, EventArgs e )
		{
			this.DockManager.DesignerDeactivated();
	
			// Uninstall the hooks
			this.UninstallHooks();
		}

		private void OnActivationChanged( object sender, Infragistics.Win.DropDownManager.ActivationChangedEventArgs e )
		{
			// Check for application activation
			if ( e.Type == Infragistics.Win.DropDownManager.ActivationChangeType.Application )
			{
				
				// Check to see if we are being deactivated
				if ( this.ideHwnd == e.HwndDeactivated )
				{
					// Deactivate the dock manager
					this.DockManager.DesignerDeactivated();

					// Remove our hooks
					this.UninstallHooks();
				}
					// Check to see if we are activating
				else if ( this.ideHwnd == e.HwndActivated )
				{
					// Get the active designer host
					IDesignerHost desHost					= this.DesignerHost;
					IDesignerEventService serviceEvent		= this.GetService( typeof( System.ComponentModel.Design.IDesignerEventService ) ) as IDesignerEventService;

					// Check to see if we are the active
					if (desHost != null && serviceEvent != null && serviceEvent.ActiveDesigner == desHost)
					{
						this.DockManager.DesignerActivated();

						// Install the hooks
						this.InstallHooks();
					}
				}
			}
		}

		private void InstallHooks()
		{
			// The flag stops the keyboard hook from being attached twice, since activation, load
			// completion and transaction close can all call this.
			if ( hooksInstalled )
				return;

			hooksInstalled = true;

			KeyboardHookManager.KeyHook += new KeyHookEventHandler( this.OnKeyHookMessage );
		}

		private void UninstallHooks()
		{
			if ( ! hooksInstalled )
				return;

			hooksInstalled = false;

			KeyboardHookManager.KeyHook -= new KeyHookEventHandler( this.OnKeyHookMessage );
		}

		private void OnKeyHookMessage( object sender, Infragistics.Win.KeyHookEventArgs e )
		{
			// Check the hook code
			if ( e.HookCode != 0 )
				return;

			// Check for a dock manager
			if ( null == this.DockManager )
				return;

			// Check for a drag manager and dragging
			if ( null == this.DockManager.DragManager || ! this.DockManager.DragManager.IsDragging )
				return;

			// Check for KeyDown
			if ( e.EventType == KeyHookEventType.KeyDown )
				this.DockManager.DragManager.KeyDown( e );
			else
				this.DockManager.DragManager.KeyUp( e );
		}

		object System.IServiceProvider.GetService(Type serviceType)
		{
			// The explicit interface implementation passes the request to the designer's own
			// GetService.
			return this.GetService(serviceType);
		}
	}
}
