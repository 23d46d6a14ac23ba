/*
 * Creates, reuses, moves and destroys the WinForms controls that a dock manager places on its host
 * control: unpinned tab areas, the auto-hide control, docking areas, dockable windows and floating
 * windows. InitializeComponent builds controls only once a host control is set; it calls
 * CreateManagedControls and then InitializePaneControls, which rebuilds the lists of live controls
 * from the current panes and hands leftovers to DestroyControl. Controls that are not needed are
 * parked in the Unused lists while loading from a stream, while collections are initializing, or
 * when they are inherited at design time. CreateDockingArea, CreateDockAreaContainer and
 * CreateUnpinnedTabArea take parked controls back before making new ones. Every move between
 * parents goes through ReparentControl, and UninitializeComponent undoes the setup with
 * IsUnhooking true for its duration.
 */
using System;
using System.ComponentModel;
using System.Collections;
using System.Security;
using System.Security.Permissions;
using System.Windows.Forms;
using System.Drawing;
using System.Drawing.Design;
using System.ComponentModel.Design;
using System.ComponentModel.Design.Serialization;
using System.Globalization;
using System.Runtime.InteropServices;
using System.Runtime.Serialization;

using Infragistics.Shared;
using Infragistics.Shared.Serialization;
using Infragistics.Win;
using Infragistics.Win.UltraWinDock.Design;

namespace Infragistics.Win.UltraWinDock
{
	public partial class UltraDockManager : 
		    Infragistics.Win.UltraComponentControlManagerBase, 
            ISupportInitialize, 
			IUltraLicensedComponent,
  		    ISerializable,
		    IDeserializationCallback,
		    IImageListProvider
    {
		#region Internal/Private Methods

			#region InitializePanes

		/// <summary>
		/// Rebuilds the manager's control lists so they match the current panes. Live dockable
		/// windows and docking areas are first moved into the unused lists so the pane collections
		/// can take them back during InitControl. After the panes are registered, the lists are
		/// rebuilt from the panes' containers, and any control no pane claimed is destroyed.
		/// PaneAdded and ResumeLayout run for every dock area both before and after that rebuild.
		/// </summary>
		private void InitializePaneControls()
		{
			// Walks backwards because each matching control is removed from DockableWindows inside
			// the loop; a forward loop would skip the element after each removal.
			for ( int i = this.DockableWindows.Count - 1; i >= 0; i-- )
			{
				Control ctrl = this.DockableWindows[i] as Control;
				if ( !ctrl.IsDisposed && !ctrl.Disposing )
				{
					this.UnusedDockableWindows.Add( ctrl );
					this.DockableWindows.Remove( ctrl );
				}
			}
			for ( int i = this.WindowDockingAreas.Count - 1; i >= 0; i-- )
			{
				Control ctrl = this.WindowDockingAreas[i] as Control;
				if ( !ctrl.IsDisposed && !ctrl.Disposing )
				{
					this.UnusedWindowDockingAreas.Add( ctrl );
					this.WindowDockingAreas.Remove( ctrl );
				}
			}

			this.DockAreas.InitControl( this );
			this.ControlPanes.InitControl( this );

			this.InitializeUnpinnedTabAreas();
			
			this.ReparentControl( this.AutoHideControl, this.HostControl );
	
            this.IncrementPanesCollectionVersion();
			this.UpdatePanesCollection();
		    
            // Control panes whose Control is null are dropped; the loop runs backwards so removals
            // do not shift the panes still to be visited.
            for (int i = this.ControlPanes.Count -1;  i >= 0 ; i--)
            {
                DockableControlPane p = this.ControlPanes[i];
                if (p.Control == null)
                {
                    this.ControlPanes.Remove(p);
                }
            }

			foreach ( DockAreaPane pane in this.DockAreas )
			{
				this.PaneAdded( pane );

				pane.ResumeLayout();
			}

			try
			{
				// The asserted UIPermission stays in force for the rest of this try block,
				// covering the reparenting and destroying of windows below.
				UIPermission permission = new UIPermission( UIPermissionWindow.AllWindows );								
				permission.Assert( );

				// put all window and docking frame winforms into the unused arrays and let 
				// DockingArea collection take what it needs
				this.UnusedWindowDockingAreas.Clear();
				this.UnusedDockableWindows.Clear();

				foreach ( WindowDockingArea area in this.WindowDockingAreas )
				{
					this.UnusedWindowDockingAreas.Add( area );
				}

				this.WindowDockingAreas.Clear();

				foreach ( DockAreaPane pane in this.DockAreas )
				{
					// don't discard winforms either currently being
					// used or to be reused
					//
					if (this.UnusedWindowDockingAreas.Contains(pane.Container))
						this.UnusedWindowDockingAreas.Remove(pane.Container);
					
					// Every dock area's container, whether it was parked or already live, is
					// listed as a live docking area again.
					this.WindowDockingAreas.Add( pane.Container );
				}

				foreach ( DockableWindow control in this.DockableWindows )
				{
					this.UnusedDockableWindows.Add( control );
				}

				this.DockableWindows.Clear();

				foreach ( DockableControlPane pane in this.ControlPanes )
				{
					// don't discard winforms either currently being
					// used or to be reused
					//
					if (this.UnusedDockableWindows.Contains(pane.Container))
						this.UnusedDockableWindows.Remove(pane.Container);

					// Each control pane's container is listed as a live dockable window once it
					// has been taken out of the unused list.
					this.DockableWindows.Add( pane.Container );
				}


				// first keep track of all the existing winforms you currently have
				foreach ( FloatingWindowContainer floater in this.FloatingWindows )
				{
					this.UnusedFloatingWindows.Add( floater );
				}

				// clear out  floating windows list so it will be 
				// rebuilt from dockAreasCollection
				this.FloatingWindows.Clear();

				foreach ( DockAreaPane pane in this.DockAreas )
				{
					// A dock area that is not docked is hosted in a floating window, which is the
					// parent of its container; that parent is kept out of the discard list and
					// listed again in FloatingWindows.
					if ( pane.DockedState != DockedState.Docked && pane.Container != null )
					{
						// make sure the floatingWindow is not in the list
						// of frames to be discarded
						if (this.UnusedFloatingWindows.Contains(pane.Container.Parent))
							this.UnusedFloatingWindows.Remove(pane.Container.Parent);

						this.FloatingWindows.Add( pane.Container.Parent );
					}
				}

				// Whatever remains in the unused lists was claimed by no pane; its pane link is
				// cleared before DestroyControl so a parked or reused control holds no stale pane.
				foreach ( DockableWindow control in this.UnusedDockableWindows )
				{
					control.ControlPane = null;
					this.DestroyControl( control );
				}

				foreach ( WindowDockingArea area in this.UnusedWindowDockingAreas )
				{
					area.DockAreaPane = null;
					this.DestroyControl( area );
				}

				foreach ( FloatingWindowContainer floater in this.UnusedFloatingWindows )
				{
					this.DestroyControl( floater );
				}

				// now clear out any unused controls left over
				this.UnusedFloatingWindows.Clear();
			} 
			catch( Exception )
			{
			}

			foreach ( DockAreaPane pane in this.DockAreas )
			{
				this.PaneAdded( pane );

				pane.ResumeLayout();
			}

			// Panes whose IsInitialized is still false get InitializePane raised here, after every
			// container is in place.
			foreach ( DictionaryEntry entry in this.panesCollection )
			{
				DockablePaneBase pane= entry.Value as DockablePaneBase;
				if (!pane.IsInitialized)
					this.OnInitializePane( new InitializePaneEventArgs( pane, false ) );
			}
		}
			#endregion //InitializePanes

			#region GetFrameFloaterVisibility
		/// <summary>
		/// Checks in order that the window has a dock area, the manager is visible and floating
		/// windows are allowed, design-time hiding does not apply, and the host control exists and
		/// is visible; only then does the dock area's own IsVisible decide. For example, with
		/// ShowFloatingWindows false it returns false even when the pane itself is visible.
		/// </summary>
		internal bool IsFloatingWindowVisible( FloatingWindowContainer floater )
		{
			if ( floater.DockAreaPane == null )
				return false;

			if ( this.Visible == false || this.ShowFloatingWindows == false )
				return false;

			if ( this.HideFloatingWindowsAtDesignTime == true && this.IsDesignMode == true )
				return false;

			if ( this.HostControl == null || this.HostControl.Visible == false )
			{
				return false;
			}
			return floater.DockAreaPane.IsVisible;
		}
			#endregion //GetFrameFloaterVisibility	
    
			#region GetMdiChildFormVisibility
		/// <summary>
		/// An MDI child form counts as visible while it has a pane, the manager is visible, and
		/// neither the pane nor any ancestor is closed; unlike floating windows, the host control
		/// is not consulted.
		/// </summary>
		internal bool IsMdiChildVisible( MdiChildFormBase mdiChild )
		{
			if ( mdiChild.Pane == null )
				return false;

			if ( this.Visible == false || mdiChild.Pane.Closed == true || mdiChild.Pane.IsAncestorClosed )
				return false;

			return true;
		}
			#endregion //GetMdiChildFormVisibility

			#region IsWindowDockingAreaVisible
		/// <summary>
		/// Visible only when linked to a dock area pane and the manager is visible, in which case
		/// the pane's IsVisible decides.
		/// </summary>
		internal bool IsWindowDockingAreaVisible( WindowDockingArea dockingArea )
		{
			if ( dockingArea.DockAreaPane == null )
				return false;

			if ( this.Visible == false )
				return false;

			return dockingArea.DockAreaPane.IsVisible;
		}
			#endregion //IsWindowDockingAreaVisible


			#region CreateDockAreaContainer
		
		/// <summary>
		/// Returns the docking area that hosts a dock area pane, making one when the pane has none
		/// or its container is disposed. A new container is linked to the pane in both directions
		/// and sized from it. A floating pane gets a new floating window as parent, owned by the
		/// hooked host form, while a docked pane is placed on the host control. An existing live
		/// container is taken out of the unused list so cleanup will not destroy it, and in every
		/// case Dock is reset from DockedLocation.
		/// </summary>
		private WindowDockingArea CreateDockAreaContainer( DockAreaPane pane )
		{
			bool floating = pane.DockedLocation == DockedLocation.Floating;

			WindowDockingArea container = pane.Container;

			if ( container == null ||
				 container.Disposing ||
				 container.IsDisposed )
			{
				container = this.CreateDockingArea( this.IsInheritedPane( pane ), false );
				container.DockAreaPane = pane;
				pane.Container = container;
				container.Size = pane.Size;

				if ( floating == true )
				{
					FloatingWindowContainer floatingWin = this.CreateFloatingWindow();
					this.ReparentControl( container, floatingWin );
					floatingWin.Owner = hookedHostControlForm;
					floatingWin.Initialize( pane );
				}
				else
					this.ReparentControl( container, this.HostControl );
			}
				else if ( this.UnusedWindowDockingAreas.Contains( container ) == true )
				{
					this.UnusedWindowDockingAreas.Remove( container );
				}

			container.Dock = DockAreaPane.DockedLocationToDockStyle( pane.DockedLocation );

			return container;
		}
			#endregion //CreateDockAreaContainer	
    
			#region IsInheritedReadOnly
		/// <summary>
		/// True only when a design-time inheritance service is available and reports this manager
		/// as InheritedReadOnly; without the service it is false.
		/// </summary>
		private bool IsInheritedReadOnly
		{
			get
			{
				IInheritanceService iss = this.GetService( typeof( IInheritanceService ) ) as IInheritanceService;
				if ( iss != null )
				{
					InheritanceAttribute attribute = iss.GetInheritanceAttribute( this );
					if ( attribute == InheritanceAttribute.InheritedReadOnly )
					{
						return true;
					}
				}

				return false;
			}
		}
			#endregion //IsInheritedReadOnly

		/// <summary>
		/// Used as a criteria check that adds a control pane to the given collection when it is not
		/// there yet. It returns false for every pane, so FindPaneWithCriteria never stops early
		/// and the check reaches each pane. Other pane types and arguments that are not this
		/// collection type are ignored.
		/// </summary>
		private bool DoesControlPaneExist( DockablePaneBase pane, object collection )
		{
			if ( pane is DockableControlPane )
			{
				DockableControlPanesCollection controlPanes = collection as DockableControlPanesCollection;

				if ( controlPanes != null && !controlPanes.Contains( (DockableControlPane)pane ) )
					controlPanes.Add( (DockableControlPane)pane );
			}

			return false;
		}

		/// <summary>
		/// Case-sensitive comparison, under the current culture, of the criteria string against the
		/// pane's internal id. A criteria object that is not a string becomes null, which
		/// String.Compare treats as equal only to a null id.
		/// </summary>
		private bool DoesPaneIdMatch(DockablePaneBase pane, object id)
		{
			return	0 == String.Compare( id as string, 
				pane.InternalIdString, 
				false, 
				System.Globalization.CultureInfo.CurrentCulture );
		}


		/// <summary>
		/// Same comparison as DoesPaneIdMatch but against the pane's Key, so the key "Tools" does
		/// not match a pane keyed "tools".
		/// </summary>
		private bool DoesPaneKeyMatch(DockablePaneBase pane, object key)
		{
			return 0 == String.Compare( key as string,
				pane.Key,
				false,
				System.Globalization.CultureInfo.CurrentCulture );
		}

		/// <summary>
		/// Returns the first pane, in the panes collection's enumeration order, for which the check
		/// returns true, or null when none does. The collection is updated first so the search sees
		/// panes added since the last update; entries whose value is not a DockablePaneBase are
		/// skipped.
		/// </summary>
		private DockablePaneBase FindPaneWithCriteria( object criteria,
			DoesPaneMeetCriteria criteriaCheck )
		{	
			if ( criteriaCheck == null )
				throw new ArgumentNullException(Shared.SR.GetString("LE_V2_Exception_48"));
            
			this.UpdatePanesCollection();

			foreach ( DictionaryEntry entry in this.panesCollection )
			{
				DockablePaneBase pane = entry.Value as DockablePaneBase;

				if (pane != null && criteriaCheck( pane, criteria ))
					return pane;
			}

			return null;
		}

		#region InitializingComponent
		/// <summary>
		/// True only while InitializeComponent is running.
		/// </summary>
		internal bool InitializingComponent
		{
			get
			{
			return this.initializingComponent;
			}
		}
		#endregion //InitializingComponent


		#region InitializeComponent
		
		/// <summary>
		/// Returns at once while base-class settings are loading. Both initializing flags stay set
		/// for the whole run, and BeginUpdate and EndUpdate wrap it only when no update was already
		/// open, so a caller's own update is not ended here. The initializing flag is cleared just
		/// around InitializePaneControls, so IsInitialized reads true during that call. Control
		/// building is skipped without a host control, but hooking and activation state are still
		/// set.
		/// </summary>
		internal void InitializeComponent()
		{
			if ( this.loadingBaseClassSettings == true )
			{
				return;
			}

			this.initializing = true;
			this.initializingComponent = true;

			bool wasUpdating = this.IsUpdating;
			if ( !wasUpdating )
				this.BeginUpdate();

			#region InitializeHostControl

			// defer control creation until the host control has been set.
			//
			if ( this.HostControl != null )
			{
				this.CreateManagedControls();

				this.initializing = false;
				this.InitializePaneControls();
				this.initializing = true;

				this.InitializeContextMenus();

				this.InitializeControlFonts();
			}
			#endregion //InitializeHostControl

			// autohide control should always be initialized 
			if ( this.autoHideControl != null )
			{
				this.autoHideControl.Visible = false;
			}
			this.HookHostControl();

			this.activePane = null;
			this.InitializeHostFormActivationState();
			this.NotifyPossibleActivePaneChange();

			this.InitializeAllowDrop( this.AllowDrop );

			if ( !wasUpdating )
				this.EndUpdate();

			this.initializing = false;
			this.initializingComponent = false;
		}

		#endregion //InitializeComponent

		#region IsUnhooking
		/// <summary>
		/// True while UninitializeComponent tears down controls; a finally block resets it so an
		/// exception does not leave it set.
		/// </summary>
		internal bool IsUnhooking
		{
			get
			{
				return this.isUnhooking;
			}
		}
		#endregion //IsUnhooking

		#region UninitializeComponent

		/// <summary>
		/// Undoes InitializeComponent, and does nothing without a host control. Control pane
		/// containers are removed first, then dock area containers. MDI child forms lose their
		/// context menus and are disposed before DestroyManagedControls removes the tab areas and
		/// the auto-hide control.
		/// </summary>
		private void UninitializeComponent()
		{
			if (null == this.HostControl)
				return;

			bool wasUpdating = this.IsUpdating;
			// The flag returned here decides the end of the method: ResumeLayout runs only when it
			// is false, just as EndUpdate runs only when no update was open before.
			bool wasLayoutSuspended = this.SuspendLayout( );

			if ( !wasUpdating )
				this.BeginUpdate();

			try
			{
				this.isUnhooking = true;

				this.UnhookHostControl();
    
				foreach ( DockableControlPane pane in this.ControlPanes )
				{
					// IsBeingRepositioned is set just around RemoveControlPaneContainer and
					// cleared right after, one pane at a time.
					pane.IsBeingRepositioned = true;
					this.RemoveControlPaneContainer( pane );
					pane.IsBeingRepositioned = false;
				}

				foreach ( DockAreaPane pane in this.DockAreas )
				{
					this.RemoveDockAreaContainer( pane );
				}

				foreach ( MdiChildFormBase child in this.MdiChildForms )
				{
					this.RemoveContextMenu( child );
                    child.Dispose();
				}
                // Destroyed after the MdiChildForms cleanup.
                this.DestroyManagedControls();
			}
			catch
			{
				throw;
			}
            finally
			{
				this.isUnhooking = false;
			}

			if ( !wasUpdating )
				this.EndUpdate();

			if ( !wasLayoutSuspended )
				this.ResumeLayout( );
		}

		#endregion //UninitializeComponent

        #region InitializationMethods

			#region InitializeInheritanceProperties

			/// <summary>
			/// True whenever initializing is false, including before InitializeComponent has ever
			/// run.
			/// </summary>
			internal bool IsInitialized
			{
				get
				{
					return ( this.initializing == false );
				}
			}

			internal bool IsInitializing
			{
				get
				{
					return initializing;
				}
			}
			#endregion
       
        #endregion //InitializationMethods
        #region AdditionalObjectManagementMethods
			#region DisposePane
		/// <summary>
		/// Destroys the unpinned tab areas and the auto-hide control, and is skipped while
		/// base-class settings load. When loading from a stream, each tab area's groups are cleared
		/// before it is destroyed, and the auto-hide control is Reset and kept rather than set to
		/// null.
		/// </summary>
		private void DestroyManagedControls()
		{
			if ( loadingBaseClassSettings )
			{
				return;
			}

			foreach (UnpinnedTabArea tabArea in this.tabAreas)
			{
				this.RemoveContextMenu( tabArea );

				// Remove the groups before we destroy the control
				if ( tabArea != null && this.IsLoadingFromStream )
					tabArea.TabGroups.Clear();

				this.DestroyControl( tabArea );
			}

			if ( this.autoHideControl != null )
			{
				this.DestroyControl( this.autoHideControl );

				// Keep the object when loading from stream so that we don't have to
				// recreate it each time the settings are deserialized
				if ( this.IsLoadingFromStream )
				{
					this.autoHideControl.Reset();
					return;
				}

				this.autoHideControl = null;
			}
		}
			#endregion //DisposePane

			#region DestroyControl

		/// <summary>
		/// Null whenever no designer host service is available, as at run time; several methods use
		/// this to choose between design-time and run-time handling.
		/// </summary>
		private System.ComponentModel.Design.IDesignerHost DesignerHost
		{
			get
			{
				return this.GetService( typeof( System.ComponentModel.Design.IDesignerHost ) ) as System.ComponentModel.Design.IDesignerHost;
			}
		}

		/// <summary>
		/// Gets rid of a managed control in the way the current context allows. Container controls
		/// first hand their children back to the host control; a child that is a DockableWindow has
		/// its own children moved first, so the hosted control ends on the host and not inside the
		/// window being discarded. Inherited design components, and controls released during stream
		/// loading or collection initialization, are hidden, unlinked and parked for reuse.
		/// Otherwise the designer host destroys the control, or at run time it is unparented and
		/// disposed.
		/// </summary>
		private void DestroyControl( System.Windows.Forms.Control control )
		{
			if ( null == control )
				return;

			System.ComponentModel.Design.IDesignerHost designerHost = this.DesignerHost;

			if (control is DockableWindow || 
				control is WindowDockingArea ||
				control is AutoHideControl)
			{
				// Move all the children out of the control
				foreach (Control containerControl in new ArrayList(control.Controls))
				{
					if (containerControl != null)
					{
						// If this is a dockable window, also move all its children out of it.
						if ( containerControl is DockableWindow )
						{
							// Children are copied into an ArrayList because ReparentControl
							// removes them from Controls, which would change the collection while
							// it is being enumerated.
							foreach ( Control grandChild in new ArrayList( containerControl.Controls ) )
							{
								if ( grandChild != null
									&& !grandChild.Disposing
									&& !grandChild.IsDisposed )
								{
									this.ReparentControl( grandChild, this.HostControl );
								}
							}
						}

						if ( !containerControl.Disposing
							&& !containerControl.IsDisposed )
						{
							this.ReparentControl( containerControl, this.HostControl );
						}
					}
				}
			}

			// A control already disposed needs nothing more; its children have been moved out
			// above.
			if (control.IsDisposed)
				return;

			// Inherited controls and controls released while loading keep
			// their place so they can be reused.
			if ( this.IsInheritedDesignComponent( control ) || this.IsLoadingFromStream || this.initializingCollections == true )
			{
				control.Visible = false;

				// While the manager itself is disposing, parked controls are only hidden; they are
				// not added to the unused lists.
				if ( !this.IsDisposing )
				{
					if ( control is DockableWindow )
					{
						((DockableWindow)control).ControlPane = null;

						if ( this.UnusedDockableWindows.Contains( control ) == false )
							this.UnusedDockableWindows.Add( control );
					}
					else if ( control is WindowDockingArea )
					{
						// dockingArea controls keep a reference to the DockAreaPane 
						// and will crash if we reuse them improperly.
						((WindowDockingArea)control).DockAreaPane = null;

						if ( this.UnusedWindowDockingAreas.Contains( control ) == false )
							this.UnusedWindowDockingAreas.Add( control );
					}
					else if ( control is UnpinnedTabArea )
					{
						// Must clear the tab groups so that reused areas start from scratch.
						((UnpinnedTabArea)control).TabGroups.Clear();
				
						if ( this.UnusedUnpinnedTabAreas.Contains( control ) == false )
							this.UnusedUnpinnedTabAreas.Add( control );
					}
				
					// Parked controls stay on the host control, hidden, so they can be taken back
					// without being created again.
					this.ReparentControl( control, this.HostControl );
				}
			}
			else if ( designerHost != null )
			{
				// This method removes it from the component list
				try
				{
					// Exceptions from DestroyComponent are ignored, so the control is left as it
					// is if the designer cannot remove it.
					designerHost.DestroyComponent( control );
				}
				catch {}
			}
			else if (control.Disposing == false)
			{
				// At run time the control is detached from its parent before Dispose.
				this.ReparentControl( control, null );
				control.Dispose();
			}
		}

			#endregion //DestroyControl

        #region InheritanceProperties
			#region IsInheritedDesignComponent
		/// <summary>
		/// At design time, asks the component's dock designer whether it is inherited. Components
		/// without such a designer fall back to the inheritance service, where both Inherited and
		/// InheritedReadOnly count. Without a designer host the result is false.
		/// </summary>
		internal bool IsInheritedDesignComponent( Component component )
		{
			IDesignerHost designerHost = this.DesignerHost;
			if ( designerHost == null )
				return false;

			Infragistics.Win.UltraWinDock.Design.DockableControlDesignerBase dcDesigner;
			dcDesigner = designerHost.GetDesigner( component ) as Infragistics.Win.UltraWinDock.Design.DockableControlDesignerBase;

			if ( dcDesigner != null )
				return dcDesigner.IsInheritedControl;
			else
			{
				IInheritanceService iss = this.GetService( typeof( IInheritanceService ) ) as IInheritanceService;
				if ( iss == null )
					return false;
				InheritanceAttribute attribute = iss.GetInheritanceAttribute( component );

				return attribute == System.ComponentModel.InheritanceAttribute.Inherited || attribute == System.ComponentModel.InheritanceAttribute.InheritedReadOnly;
			}
		}
			#endregion //IsInheritedDesignComponent
        #endregion //InheritanceProperties

			#region CreateControl
		/// <summary>
		/// Creates a named control through the designer host so it joins the design surface.
		/// Returns null at run time or when the type is not a Control subclass; callers then
		/// construct the control themselves.
		/// </summary>
		private Control CreateControl( Type type, string name )
		{
			if ( type == null || !type.IsSubclassOf( typeof( Control ) ) )
				return null;

			IDesignerHost designerHost = this.DesignerHost;
			if ( designerHost != null )
				return designerHost.CreateComponent( type, name ) as Control;

			return null;
		}
			#endregion //CreateControl

		#region TabArea
        
		/// <summary>
		/// The tab area list may hold null entries; this is true as soon as any entry is non-null.
		/// </summary>
		private bool HasUnpinnedTabAreas
		{
			get
			{
				foreach (UnpinnedTabArea tabArea in this.tabAreas)
				{
					if (tabArea != null)
						return true;
				}

				return false;
			}
		}

		#region GetUnpinnedTabAreaName
		/// <summary>
		/// Builds a name from the host control's name and the side: a host named "Form1" with
		/// DockedSide.Left gives "_Form1UnpinnedTabAreaLeft".
		/// </summary>
		internal string GetUnpinnedTabAreaName(DockedSide side)
		{
			string controlName = this.HostControl.Name;
			return string.Format("_{0}UnpinnedTabArea{1}", controlName, side.ToString());
		}
		#endregion //GetUnpinnedTabAreaName

		#region CreateUnpinnedTabArea

		/// <summary>
		/// Provides the tab area for one side. A parked area is reused only when its Dock matches
		/// that side's DockStyle and it is not disposed, so an area parked for the left side is
		/// never handed to the right. Otherwise a new area is created through the designer host, or
		/// directly at run time, then docked, owned by this manager and placed on the host control.
		/// </summary>
		private void CreateUnpinnedTabArea(DockedSide side)
		{
			UnpinnedTabArea area = null;

			// See if we can reuse an unused area
			if ( this.UnusedUnpinnedTabAreas.Count > 0 )
			{
				System.Windows.Forms.DockStyle dockStyle = DockedSideToDockStyle(side);

				foreach ( UnpinnedTabArea candidate in this.UnusedUnpinnedTabAreas )
				{
					// Ensure the area that is being reused is for the proper docklocation
					// in addition to ensure it is not disposed.
					if ( candidate.Dock == dockStyle && !candidate.IsDisposed )
					{
						area = candidate;
						break;
					}
				}

				if ( area != null )
				{
					this.UnusedUnpinnedTabAreas.Remove( area );
					this.SetTabArea( area );
					return;
				}
			}

			string tabAreaName = this.GetUnpinnedTabAreaName( side );

			area = this.CreateControl( typeof( UnpinnedTabArea ), tabAreaName ) as UnpinnedTabArea;
			if ( null == area )
			{
				area = new UnpinnedTabArea();
				area.Name = tabAreaName;
			}

			area.Dock = DockedSideToDockStyle(side);
			area.Owner = this;

			this.SetTabArea( area );
			this.ReparentControl( area, this.HostControl );
		}

		#endregion //CreateUnpinnedTabArea

		#endregion //TabArea

			#region ReparentControl

		/// <summary>
		/// Moves a control to a new parent, or off any parent when newParent is null. It does
		/// nothing for a null or disposed control, a disposed target, or a designer host with no
		/// root component. When parents already match, it only ensures the control is in the
		/// parent's Controls. Layout of the new parent and its form is suspended around the add,
		/// and every exception inside the try is swallowed.
		/// </summary>
		internal void ReparentControl( System.Windows.Forms.Control control, System.Windows.Forms.Control newParent )
		{
			if ( control == null )
				return;

			System.ComponentModel.Design.IDesignerHost designerHost = this.DesignerHost;
			// We are exiting during disposal. None of the
			// rest of the method applies during disposal and can cause errors.
			if ( designerHost != null && designerHost.RootComponent == null )
				return;

			if ( control.Disposing || control.IsDisposed )
				return;

			if ( newParent != null )
			{
				if ( newParent.IsDisposed || newParent.Disposing )
					return;
			}

			if ( control.IsHandleCreated == true )
			{
				// read value so as to avoid the warning "the result of the expressionn.... is never used"
				bool temp = control.Created;
			}

			try
			{
				UIPermission permission = new UIPermission( UIPermissionWindow.AllWindows );								
				permission.Assert( );

                
                Control originalParent = control.Parent;
                if ( originalParent == newParent )
				{
                    if ( newParent != null && !newParent.Contains( control ) )
                        newParent.Controls.Add( control );

					this.ResetTreeToolTips(control);
					return;
				}

				if ( originalParent != null )
				{
					Form form = originalParent.FindForm();

                    if ( false == this.IsDesignMode && null != form && this.ContainsActiveControl( control, form ) )
                    {
                        try
                        {
                            // At run time, if the control leaving the form holds focus, focus
                            // moves to its parent and the inner container's active control is
                            // cleared, so the form does not keep a moved control as active.
                            if ( control.Parent != form )
								((ContainerControl)form).ActiveControl = control.Parent;

                            IContainerControl container = control.GetContainerControl();

							if ( container != null && container != form && ContainsActiveControl( control ) )
								container.ActiveControl = null;
                        }
                        catch{}
                    }

					// Only a move to no parent uses Controls.Remove; in both cases Parent is then
					// cleared before any new parent is set.
					if ( newParent == null )
						originalParent.Controls.Remove( control );

					control.Parent = null;
				}

				if ( newParent != null )
				{
					newParent.SuspendLayout();
					Form targetForm = newParent.FindForm();
					if ( targetForm != null )
					{
						targetForm.SuspendLayout();
					}
					// Layout resumes with false so no layout pass is forced here; at run time the
					// target form is then activated.
					newParent.Controls.Add( control );
					if ( targetForm != null )
					{
						newParent.ResumeLayout( false );
						targetForm.ResumeLayout( false );
						if ( this.IsDesignMode == false )
							targetForm.Activate();
					}
					else
					{
						newParent.ResumeLayout( false );
					}
				}
				else
				{
					control.Parent = null;
				}

				this.ResetTreeToolTips(control);

				// Reset the scrollbars setting on text box to refresh the contents.
				//
				TextBox textBox = control as TextBox;
				if ( textBox != null )
				{
					ScrollBars sbs = textBox.ScrollBars;
					if ( sbs == ScrollBars.None )
						textBox.ScrollBars = ScrollBars.Both;
					else
						textBox.ScrollBars = ScrollBars.None;

					textBox.ScrollBars = sbs;
				}

                // When the host control is a UserControl, recreate the handles of
                // the reparented controls so they show up properly.
                //
                if ( !this.DesignMode && this.HostControl is System.Windows.Forms.UserControl )
                    this.RecreateControlHandles( control );
            }
			catch{ }
		}

        /// <summary>
        /// Recreates the handles for the controls so that if they did get corrupted during the reparenting
        /// operation, recreating handles will refresh them and restore them to be useable.
        /// </summary>
        /// <param name="control"></param>
        private void RecreateControlHandles( Control control )
        {
            // Only the handled control types with a created handle are refreshed. Reflection is
            // tried first, and the property toggle in ForceRecreateHandleManually is the fallback
            // when reflection is refused or the method is not found.
            if ( IsHandleRecreationNeeded( control ) )
            {
                if ( !ForceRecreateHandle( control ) )
					ForceRecreateHandleManually( control );
            }
        }

		/// <summary>
		/// Each branch changes one property and then restores it, so the control keeps its original
		/// setting but has to apply a style change. For example, a TextBox with ScrollBars None is
		/// set to Both and then back to None. Controls of other types are left alone.
		/// </summary>
		private static void ForceRecreateHandleManually( Control hostControl )
		{
			if ( hostControl is TextBox )
			{
				TextBox textBox = hostControl as TextBox;
				if ( textBox != null )
				{
					ScrollBars sbs = textBox.ScrollBars;
					if ( sbs == ScrollBars.None )
						textBox.ScrollBars = ScrollBars.Both;
					else
						textBox.ScrollBars = ScrollBars.None;

					textBox.ScrollBars = sbs;
				}
			}
            else if ( hostControl is TreeView )
            {
				TreeView tree = hostControl as TreeView;

				tree.CheckBoxes = !tree.CheckBoxes;
				tree.CheckBoxes = !tree.CheckBoxes;
            }
            else if ( hostControl is TrackBar )
            {
				TrackBar track = hostControl as TrackBar;

                System.Windows.Forms.TickStyle oldStyle = track.TickStyle;

                if ( oldStyle == System.Windows.Forms.TickStyle.None )
                    track.TickStyle = System.Windows.Forms.TickStyle.Both;
                else
                    track.TickStyle = System.Windows.Forms.TickStyle.None;

                track.TickStyle = oldStyle;
            }
            else if ( hostControl is MonthCalendar )
            {
				MonthCalendar cal = hostControl as MonthCalendar;

                // Assigning MonthlyBoldedDates its own value makes the calendar apply those dates
                // again.
                cal.MonthlyBoldedDates = cal.MonthlyBoldedDates;
            }
            else if ( hostControl is ListView )
            {
				ListView listView = hostControl as ListView;

                listView.Scrollable = !listView.Scrollable;
                listView.Scrollable = !listView.Scrollable;
            }
            else if ( hostControl is DateTimePicker )
            {
				DateTimePicker dtp = hostControl as DateTimePicker;

                dtp.ShowCheckBox = !dtp.ShowCheckBox;
                dtp.ShowCheckBox = !dtp.ShowCheckBox;
            }
            else if ( hostControl is RichTextBox )
            {
				RichTextBox textBox = hostControl as RichTextBox;
				if ( textBox != null )
				{
					RichTextBoxScrollBars sbs = textBox.ScrollBars;
					if ( sbs == RichTextBoxScrollBars.None )
						textBox.ScrollBars = RichTextBoxScrollBars.Both;
					else
						textBox.ScrollBars = RichTextBoxScrollBars.None;

					textBox.ScrollBars = sbs;
				}
            }
            else if ( hostControl is ToolBar )
            {
                ToolBar toolbar = hostControl as ToolBar;
                toolbar.Divider = !toolbar.Divider;
                toolbar.Divider = !toolbar.Divider;
        }
            else if ( hostControl is StatusBar )
        {
                StatusBar statusbar = hostControl as StatusBar;
                statusbar.SizingGrip = !statusbar.SizingGrip;
                statusbar.SizingGrip = !statusbar.SizingGrip;
            }
        }

        /// <summary>
        /// Names the same nine control types that ForceRecreateHandleManually handles; a control
        /// without a created handle needs nothing.
        /// </summary>
        private static bool IsHandleRecreationNeeded( Control control )
        {
            if ( control == null || !control.IsHandleCreated )
                return false;

            return control is TextBox
                || control is TrackBar
                || control is MonthCalendar
                || control is ListView
                || control is RichTextBox
                || control is DateTimePicker
                || control is StatusBar
                || control is ToolBar
                || control is TreeView;
        }

		/// <summary>
		/// Invokes a non-public instance method of that name on the control by reflection, with
		/// member access asserted. Returns false when the permission is refused or no such method
		/// exists; any other exception, including one thrown by the invoked method, reaches the
		/// caller.
		/// </summary>
		private static bool ForceRecreateHandle( Control hostControl )
        {
            ReflectionPermission reflPermission = new ReflectionPermission( ReflectionPermissionFlag.MemberAccess );			

            try
            {
                reflPermission.Assert( );
                System.Reflection.BindingFlags flags = System.Reflection.BindingFlags.InvokeMethod |
                    System.Reflection.BindingFlags.NonPublic |
                    System.Reflection.BindingFlags.Instance;

				hostControl.GetType( ).InvokeMember( "RecreateHandles", flags, null, hostControl, null );
				return true;
			}
            catch( SecurityException )
        {
                return false;
        }
			catch( MissingMethodException )
        {
				return false;
			}
		}

        /// <summary>
        /// True when the container's active control is the control or one of its descendants. An
        /// inner ContainerControl keeps its own ActiveControl, so the search recurses into it. For
        /// a form whose ActiveControl is a UserControl holding the control, the first test fails
        /// and the UserControl's ActiveControl is compared next.
        /// </summary>
        private bool ContainsActiveControl( Control control, ContainerControl container )
        {
            if ( null == control || null == container )
                return false;

            Control active = container.ActiveControl;
            if ( control == active || control.Contains( active ) )
                return true;

			// Inner containers are not checked above, so
			// call ContainsActiveControl recursively.
			//
            return active is ContainerControl && this.ContainsActiveControl( control, active as ContainerControl );
        }

        /// <summary>
        /// Walks up from the active control of the control's container through its parents; the
        /// result is true when the control is reached, meaning it is that active control or one of
        /// its ancestors.
        /// </summary>
        private static bool ContainsActiveControl( Control control )
        {
            IContainerControl c = control.GetContainerControl( );

            if ( null == c )
                return false;

            Control active = c.ActiveControl;

            while ( null != active )
            {
                if ( active == control )
                    return true;

                active = active.Parent;
            }

            return false;
        }

		/// <summary>
		/// Recurses through the child tree and resets tooltips on each TreeView found; the children
		/// of a TreeView are not visited.
		/// </summary>
		internal void ResetTreeToolTips(Control control)
		{
			if (control is TreeView)
				NativeWindowMethods.ResetTreeTooltips(control as TreeView);
			else
			{
				foreach (Control child in control.Controls)
				{
					this.ResetTreeToolTips(child);
				}
			}
		}
			#endregion //ReparentControl

			#region AutoHideControl

		#region GetAutoHideControlName
		/// <summary>
		/// A host control named "Form1" gives "_Form1AutoHideControl".
		/// </summary>
		internal string GetAutoHideControlName()
		{
			string controlName = this.HostControl.Name;
			return string.Format("_{0}AutoHideControl", controlName);
		}
		#endregion //GetAutoHideControlName

		#region CreateAutoHideControl
		/// <summary>
		/// Makes the auto-hide control through the designer host, or directly at run time, then
		/// names it, sets this manager as owner and places it on the host control.
		/// </summary>
		private void CreateAutoHideControl()
		{
			// our class level reference should not be disposed
			if ( null != this.AutoHideControl && !this.AutoHideControl.IsDisposed )
				return;

			string name = this.GetAutoHideControlName();
			this.autoHideControl = this.CreateControl( typeof( AutoHideControl ), name ) as AutoHideControl;
			if ( null == this.autoHideControl )
			{
				this.autoHideControl = new AutoHideControl();
				this.autoHideControl.Name = name;
			}

			this.autoHideControl.Owner = this;
			this.ReparentControl( this.autoHideControl, this.HostControl );
		}
		#endregion //CreateAutoHideControl
			#endregion //AutoHideControl

		#region CreateManagedControls
		private void CreateManagedControls()
		{
			// The four tab areas are made only when none exists, so a repeated call keeps the
			// current ones; each side may reuse a parked area.
			if ( this.HasUnpinnedTabAreas == false )
			{
				this.CreateUnpinnedTabArea( DockedSide.Left );
				this.CreateUnpinnedTabArea( DockedSide.Right );
				this.CreateUnpinnedTabArea( DockedSide.Top );
				this.CreateUnpinnedTabArea( DockedSide.Bottom );
			}

			this.CreateAutoHideControl();
		}
		#endregion //CreateManagedControls

		#region CreateDockingArea
		
		/// <summary>
		/// Takes a parked docking area chosen by GetControl, or creates one when alwaysCreateNew is
		/// set or nothing is parked. If the pick is null or disposed, the method calls itself with
		/// alwaysCreateNew true, which skips the reuse branch, so the recursion goes only one level
		/// deep. Every result, reused or new, gets the context menu, drop settings and host font,
		/// is added to WindowDockingAreas and is owned by this manager. The inherited flag is
		/// passed only to GetControl.
		/// </summary>
		private WindowDockingArea CreateDockingArea( bool inherited, bool alwaysCreateNew )
		{
			WindowDockingArea dockArea = null;

			if ( alwaysCreateNew == false && this.UnusedWindowDockingAreas.Count > 0 )
			{
				dockArea = this.GetControl( this.UnusedWindowDockingAreas, inherited ) as WindowDockingArea;
				if ( null == dockArea || dockArea.IsDisposed || dockArea.Disposing )
				{
					return this.CreateDockingArea(inherited, true);
				}
			}
			else
			{
				IDesignerHost designHost = this.DesignerHost;
				if ( null != designHost )
				{
					dockArea = designHost.CreateComponent( typeof( WindowDockingArea ) ) as WindowDockingArea;
				}
				else
				{
					dockArea = new WindowDockingArea();
				}
			}

			this.InitializeContextMenu( dockArea );
			if ( this.CanSetAllowDrop )
				this.InitializeAllowDrop( dockArea, this.AllowDrop );

			if ( this.HostControl != null )
				dockArea.Font = this.HostControl.Font;

			this.WindowDockingAreas.Add( dockArea );

			dockArea.Owner = this;

			return dockArea;
		}
		#endregion //CreateDockingArea

        #endregion //AdditionalObjectManagementMethods

		#endregion //Internal/Private Methods
    }
}
