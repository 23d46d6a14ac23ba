using System;
using System.Collections;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing;
using System.Security;
using System.Security.Permissions;
using System.Windows.Forms;
using System.Runtime.Serialization;
using Infragistics.Win;
using Infragistics.Shared;

namespace Infragistics.Win.UltraWinDock
{
	#region UltraDockManager

	public partial class UltraDockManager : UltraComponentControlManagerBase, IUltraLicensedComponent, ISupportInitialize, ISerializable, IDeserializationCallback, IImageListProvider
	{
		#region Methods

		#region Create Winforms Control Methods

		/// <summary>
		/// Kept separate from CreateFloatingWindow so that constructing the extended container
		/// happens only inside the asserted UnmanagedCode permission there.
		/// </summary>
		private FloatingWindowContainer CreateUnmanagedFloatingWindowContainer()
		{
			return new FloatingWindowContainerEx();
		}

		/// <summary>
		/// Creates a new value of <see cref="FloatingWindowContainer"/>.
		/// </summary>
		/// <returns>New instance of <see cref="FloatingWindowContainer"/>.</returns>
		private FloatingWindowContainer CreateFloatingWindow()
		{	
			FloatingWindowContainer window = null;
			
			// Pooled windows are reused before any new one is created. The pool is taken from its
			// end, so RemoveAt does not shift the other entries.
			if (this.UnusedFloatingWindows.Count > 0)
			{
				int index = this.UnusedFloatingWindows.Count - 1;
				window = this.UnusedFloatingWindows[index] as FloatingWindowContainer;
				this.UnusedFloatingWindows.RemoveAt( index);
			}
			else
			{
				// Asserting UnmanagedCode lets the extended container be built under partial
				// trust. If that fails, the plain container is used instead.
				SecurityPermission permission = new SecurityPermission(SecurityPermissionFlag.UnmanagedCode);

				try
				{
					permission.Assert();
					window = CreateUnmanagedFloatingWindowContainer();
				}
				catch
				{
					// The failed assert is reverted before the narrower SafeTopLevelWindows
					// permission is tried, so the two asserts never overlap.
					CodeAccessPermission.RevertAssert();
					UIPermission uipermission = new UIPermission(UIPermissionWindow.SafeTopLevelWindows);

					try
					{
						uipermission.Assert();
						uipermission.Demand();					
					}
						// dont handle the exception if there are not appropriate permissions.
					catch
					{
						// A null return means no floating window can be created under the current
						// permissions. Callers must handle null, and nothing is added to
						// FloatingWindows in that case.
						return null;
					}					
					window = new FloatingWindowContainer();
				}
			}

			// Both reused and newly created windows pick up the current AllowDrop setting here, so
			// a pooled window does not keep a stale value.
			if ( this.CanSetAllowDrop )
			{
				InitializeAllowDrop( window, this.AllowDrop );
			}

			// Every window handed out is tracked as active, whether it came from the pool or was
			// just created.
			this.FloatingWindows.Add( window);
			
			return window;
		}

		/// <summary>
		/// Creates a new value of <see cref="DockableWindow"/>.
		/// </summary>
		/// <returns>New instance of <see cref="DockableWindow"/>.</returns>
		private DockableWindow CreateDockableWindow(bool inherited, bool alwaysCreateNew)
		{
			DockableWindow dockableWindow = null;

			// With alwaysCreateNew set, the pool is skipped. The recursive call below relies on
			// this to stop after one level.
			if (!alwaysCreateNew && this.UnusedDockableWindows.Count > 0)
			{
				// GetControl only returns a pooled window whose inherited-design state matches. If
				// none matches, or the one found is being torn down, a fresh window is created
				// instead.
				dockableWindow = this.GetControl( this.UnusedDockableWindows, inherited ) as DockableWindow;
				if ( null == dockableWindow || 
					dockableWindow.IsDisposed ||
					dockableWindow.Disposing )
				{
					// Passing true forces creation, so this recursion cannot come back into the
					// pool branch.
					return this.CreateDockableWindow( inherited, true );
				}
			}
			else
			{
				// We need to use the IDesignerHost to create components
				// or else the component change service gets lost, and
				// Undo/Redo gets unhappy.
				IDesignerHost designerHost = this.DesignerHost;
				if ( null != designerHost )
				{
					// Without a designer host, as at run time, the window is constructed directly.
					dockableWindow = designerHost.CreateComponent( typeof(DockableWindow) ) as DockableWindow;
				}
				else
				{
					dockableWindow = new DockableWindow();
				}
			}

			// The context menu, AllowDrop, ownership and tracking are set on pooled and new
			// windows alike.
			this.InitializeContextMenu(dockableWindow);

			if ( this.CanSetAllowDrop )
			{
				InitializeAllowDrop( dockableWindow, this.AllowDrop );
			}

			this.DockableWindows.Add( dockableWindow );
			// The owner is assigned after the window is added to DockableWindows, so the window is
			// already tracked when ownership takes effect.
			dockableWindow.Owner = (UltraComponentControlManagerBase)this;

			return dockableWindow;
		}

		private void CreatePaneContainer( DockableControlPane pane, WindowDockingArea dockingArea )
		{
			// An existing, live container is reused. Only a missing or disposed one is replaced.
			DockableWindow dockableWindow = pane.Container;

			if (	null == dockableWindow || 
				dockableWindow.Disposing || 
				dockableWindow.IsDisposed )
			{
				dockableWindow = this.CreateDockableWindow( this.IsInheritedPane(pane), false );
				dockableWindow.ControlPane = pane;
				pane.Container = dockableWindow;
			}
			else if ( this.UnusedDockableWindows.Contains( dockableWindow ) )
			{
				this.UnusedDockableWindows.Remove( dockableWindow );
			}

			dockableWindow.Enabled = base.Enabled;
			// Dock is cleared before reparenting. The docking area lays out its windows itself
			// rather than through WinForms docking.
			dockableWindow.Dock = DockStyle.None;
			// The window is shown only when both the manager and the pane are visible.
			dockableWindow.Visible = this.Visible && pane.IsVisible;
			// The container is reparented first and the pane's control second, so the control
			// always ends up inside a container that is already in the docking area.
			this.ReparentControl( pane.Container, dockingArea );
			this.ReparentControl( pane.Control, pane.Container );
		}

		private MdiChildFormBase CreateUnmanagedMdiChildForm( DockableControlPane pane )
		{
			return new MdiChildForm( pane, this );
		}

		/// <summary>
		/// Follows the same permission fallback as CreateFloatingWindow. A null return means the
		/// MDI child form cannot be created, and nothing is tracked in that case.
		/// </summary>
		private MdiChildFormBase CreateMdiChildForm(DockableControlPane pane)
		{									
			MdiChildFormBase mdiChildForm = null;
			SecurityPermission permission = new SecurityPermission(SecurityPermissionFlag.UnmanagedCode);

			try
			{
				permission.Assert();
				mdiChildForm = this.CreateUnmanagedMdiChildForm(pane);
			}
			catch
			{
				CodeAccessPermission.RevertAssert();
				UIPermission uipermission = new UIPermission(UIPermissionWindow.SafeTopLevelWindows);

				try
				{
					uipermission.Assert();
					uipermission.Demand();					
				}
					// dont handle the exception if there are not appropriate permissions.
				catch
				{
					return null;
				}					
				mdiChildForm = new MdiChildFormBase(pane,this);
			}

			this.InitializeContextMenu(mdiChildForm);

			if ( this.CanSetAllowDrop )
			{
				InitializeAllowDrop( mdiChildForm, this.AllowDrop );
			}
			
			this.MdiChildForms.Add( mdiChildForm );

			return mdiChildForm;
		}

		#endregion Create Winforms Control Methods

		#region Methods used to determine generation of objects

		internal bool IsDisposing
		{
			get { return this.isDisposing; }
		}

		#endregion Methods used to determine generation of objects
		#region Control Initialization Methods

		/// <summary>
		/// Sorts controls restored by the designer into the manager's tables. Null is ignored.
		/// </summary>
		protected override void ManagedControlInitialized(Control control)
		{
			if ( null == control )
				return;
			
			if ( control is UnpinnedTabArea)
			{
				// A tab area with Dock None has no side yet and is parked. Only docked areas reach
				// SetTabArea, because DockStyleToDockedSide would map None to Left.
				if ( control.Dock == DockStyle.None)
					this.UnusedUnpinnedTabAreas.Add( control);
				else
					this.SetTabArea(control as UnpinnedTabArea);
			}
			else if ( control is WindowDockingArea)
			{
				// The contains checks keep a docking area from being registered twice. A newly
				// seen area is parked as unused with its Dock cleared.
				if (!this.WindowDockingAreas.Contains(control) && 
					!this.UnusedWindowDockingAreas.Contains(control) )
				{
					this.UnusedWindowDockingAreas.Add(control);
					control.Dock = DockStyle.None;
				}
			}
			else if ( control is DockableWindow)
			{
				// The contains checks keep a dockable window that is already active or pooled from
				// being registered twice.
				if (!this.DockableWindows.Contains(control) && 
					!this.UnusedDockableWindows.Contains( control) )
					this.UnusedDockableWindows.Add( control);
			}
			else if ( control is AutoHideControl)
				this.autoHideControl = (AutoHideControl)control;
		}

		private void InitializeControlPanesCollection()
		{
			// Simply enumerate the collection to initialize it.
			this.FindPaneWithCriteria( this.ControlPanes, new DoesPaneMeetCriteria(this.DoesControlPaneExist ) );
		}

		private void InitializeUnpinnedTabAreas()
		{
			// Expects all four side slots of tabAreas to be filled. A null slot would throw here,
			// unlike in ResetUnpinnedTabAreaVisibility, which skips nulls.
			for (int i = 0; i < 4; i++)
			{
				UnpinnedTabArea area = this.tabAreas[i];
				area.Enabled = base.Enabled;
				area.Visible = this.IsUnpinnedTabAreaVisible( area );
			}
		}

		
		internal bool IsUnpinnedTabAreaVisible(UnpinnedTabArea tabArea)
		{
			// An explicit False hides every tab area. Otherwise an area is shown when the resolved
			// setting is True, or when it holds at least one tab group. Either way the manager
			// itself must be visible.
			if ( null == tabArea || this.ShowUnpinnedTabAreas == DefaultableBoolean.False )
				return false;

			return this.Visible && 
				( this.ShowUnpinnedTabAreasResolved == DefaultableBoolean.True || ( tabArea.TabGroups.Count > 0 ) );
		}

		#endregion Control Initialization Methods
		#region UnpinnedTabArea And FloatingWindow Visibility Methods

		private UnpinnedTabArea GetUnpinnedAreaForPane(DockableControlPane pane)
		{
			// Returns the tab area docked on the same side as the pane's dock area. Returns null
			// if no such area exists.
			DockStyle dockStyle = DockAreaPane.DockedLocationToDockStyle( pane.DockAreaPane.DockedLocation );

			foreach( UnpinnedTabArea tabArea in this.UnpinnedTabAreas)
			{
				if (tabArea.Dock == dockStyle )
					return tabArea;
			}
			return null;
		}

		private void ResetUnpinnedTabAreaVisibility()
		{
			foreach ( UnpinnedTabArea tabArea in this.UnpinnedTabAreas)
			{
				if ( tabArea == null)
					continue;
								
				tabArea.Visible = this.IsUnpinnedTabAreaVisible(tabArea );
			}
		}

		private void ResetFloatingWindowVisibility(bool show)
		{
			bool parentFormIsMinimized = false;

			// Floating windows are hidden when either the host form or its hooked parent is
			// minimized, whatever the other settings say.
			if ( null != this.hookedHostControlForm && this.hookedHostControlForm.WindowState == FormWindowState.Minimized )
				parentFormIsMinimized = true;
			else if ( null != this.hookedHostFormParent && this.hookedHostFormParent.WindowState == FormWindowState.Minimized )
				parentFormIsMinimized = true;

			foreach ( FloatingWindowContainer window in this.FloatingWindows )
			{				
				if (!show ||
					//	Added check for DockAreaPane == null since this can be the case during serialization
					//	When we set the DockAreaPane to null.
					window.DockAreaPane == null ||
					parentFormIsMinimized ||
					!window.DockAreaPane.IsVisible)
					window.Visible = false;
				else 
				{
					// At design time, HideFloatingWindowsAtDesignTime can also hide the windows.
					if (this.IsDesignMode)
						window.Visible = show && this.Visible && this.ShowFloatingWindows && !this.HideFloatingWindowsAtDesignTime;
					else
						window.Visible = show && this.Visible && this.ShowFloatingWindows;
				}
			}
		}
		#endregion UnpinnedTabArea And FloatingWindow Visibility Methods
		#region Common Geometry Methods

		/// <summary>
		/// Starts from the host's display rectangle and removes the strips taken by visible docked
		/// children whose priority is at least lowestDockAreaValue. For example, with 0,0,800,600,
		/// a left child 100 wide and a right child 50 wide, the result is X=100, Width=650.
		/// </summary>
		internal Rectangle ContainingRect( int lowestDockAreaValue)
		{
			Control control = this.HostControl;
			if ( null == control)
				return Rectangle.Empty;

			//we need to get the rect inside the form
			Rectangle rect = HostControl.DisplayRectangle;

			//we now will get the available rect.
			for (int i=0; i<control.Controls.Count; ++i)
			{
				Control c = control.Controls[i];
				
				if ( ! c.Visible )
					continue;

				// Children with a lower priority are ignored, so the threshold decides which
				// layers of the dock layout count as obstructions.
				int priority = DockingAreaManager.GetPriorityLevel(c);
				
				if ( priority >= lowestDockAreaValue )
				{
					Rectangle r = c.Bounds;

					switch( c.Dock )
					{
						// Left and Top strips move the origin as well as shrinking the size. Right
						// and Bottom strips only shrink it.
						case DockStyle.Left:
							rect.Width -= r.Width;
							rect.X += r.Width;
							break;
						
						case DockStyle.Right:
							rect.Width -= r.Width;
							break;

						case DockStyle.Top:
							rect.Height -= r.Height;
							rect.Y += r.Height;
							break;
						
						case DockStyle.Bottom:
							rect.Height -= r.Height;
							break;
					}
				}
			}

			return rect;
		}

		/// <summary>
		/// Gets the area of the DockableControlPanes in the HostControl that are not obscured by an UnpinnedTabArea or a docked WindowDockingArea programmatically.
		/// </summary>
		internal Rectangle OuterUnpinnedTabAreaBounds
		{
			get
			{
				// One above the vertical tab area level, so tab areas are not subtracted and only
				// higher-priority docked controls are.
				return this.ContainingRect( DockingAreaManager.PRIORITY_LEVEL_UNPINNED_TAB_AREA_VERTICAL + 1);
			}
		}

		/// <summary>
		/// Gets the area of DockableControlPanes in the HostControl that are not obscured by an UnpinnedTabArea programmatically.
		/// </summary>
		internal Rectangle InnerUnpinnedTabAreaBounds
		{
			get
			{
				// One below the horizontal tab area level, so the tab areas themselves are also
				// subtracted.
				return this.ContainingRect( DockingAreaManager.PRIORITY_LEVEL_UNPINNED_TAB_AREA_HORIZONTAL - 1);
			}
		}

		/// <summary>
		/// Gets the area on the HostControl where DockableControlPanes can be docked programmatically.
		/// </summary>
		internal Rectangle InnerDockAreaBounds
		{
			get
			{
				// The threshold drops by one for each docking area, so every docked window area is
				// included as an obstruction.
				return this.ContainingRect( DockingAreaManager.PRIORITY_LEVEL_DOCKED_WINDOW - this.WindowDockingAreas.Count);
			}
		}

		internal Rectangle InnerDockedControlsBounds
		{
			get
			{
				if ( null == this.HostControl)
					return Rectangle.Empty;

				ContainerControl ccParent = this.HostControl;

				Rectangle dockBounds = ccParent.DisplayRectangle;

				// -1 marks a side that no docked child has set yet. Any side still at -1 falls
				// back to the display rectangle edge.
				int top = -1, right = -1, bottom = -1, left = -1 ;

				foreach ( Control ctl in ccParent.Controls )
				{
					if ( ctl.Visible )
					{
						switch( ctl.Dock )
						{
							case DockStyle.Left:  
							{
								// The innermost edge wins. A left-docked child is only taken if
								// its right edge lies further in than the one already found.
								if ( -1 != left && ctl.Right <= left )
									continue;
								
								left = ctl.Right;
								break;
							}
							
							case DockStyle.Right: 
							{
								if ( -1 != right && ctl.Left >= right )
									continue;
								
								right = ctl.Left;
								break;
							}

							case DockStyle.Top:   
							{
								// Here "bottom" holds the lowest bottom edge of the top-docked
								// children and becomes the rectangle's top. "top" holds the
								// highest top edge of the bottom-docked children and becomes the
								// rectangle's bottom. FromLTRB below is called in that order.
								if ( -1 != bottom && ctl.Bottom <= bottom )
									continue;
								
								bottom = ctl.Bottom;
								break;
							}

							case DockStyle.Bottom: 
							{
								if ( -1 != top && ctl.Top >= top )
									continue;
								
								top = ctl.Top;
								break;
							}
						}
					}
				}
				
				if ( -1 == left )
					left = dockBounds.Left;

				if ( -1 == right )
					right = dockBounds.Right;

				if ( -1 == bottom )
					bottom = dockBounds.Top;

				if ( -1 == top )
					top = dockBounds.Bottom;
				
				Rectangle temp = Rectangle.FromLTRB( left, bottom, right, top );

				return temp;
			}
		}

		#endregion Common Geometry Methods
		#region Common Mapping Methods

		internal UnpinnedTabArea GetTabArea(DockedSide side)
		{
			// The DockedSide value is used directly as the slot index into the four-entry tabAreas
			// array.
			return this.tabAreas[ (int) side ];
		}	

		private void SetTabArea( UnpinnedTabArea tabArea )
		{
			DockedSide side = UltraDockManager.DockStyleToDockedSide( tabArea.Dock );
			int index = (int) side;
			// Any tab area already registered for this side is replaced.
			this.tabAreas[index] = tabArea;
		}

		/// <summary>
		/// Gets the AutoHideControl.
		/// </summary>
		internal AutoHideControl AutoHideControl
		{
			get			
			{
				return this.autoHideControl;
			}
		}

		/// <summary>
		/// Gets the collection of WindowDockingAreas.
		/// </summary>
		internal ArrayList WindowDockingAreas
		{
			get 
			{ 
				if (this.windowDockingAreas == null)
					this.windowDockingAreas = new ArrayList(4);

				return this.windowDockingAreas;
			}
		}

		/// <summary>
		/// Gets the collection of DockableWindows.
		/// </summary>
		internal ArrayList DockableWindows
		{
			get 
			{ 
				if ( this.dockableWindows == null)
					this.dockableWindows = new ArrayList(5);

				return this.dockableWindows;
			}
		}
		#endregion Common Mapping Methods
		#region Collections used to control the creation and disposal of new objects

		/// <summary>
		/// Gets the collection of active Floating Windows.
		/// </summary>
		internal ArrayList FloatingWindows
		{
			get 
			{ 
				if (this.floatingWindows == null)
					this.floatingWindows = new ArrayList(5);

				return this.floatingWindows;
			}
		}

		/// <summary>
		/// Gets the collection of active MDI Children.
		/// </summary>
		internal ArrayList MdiChildForms
		{
			get
			{ 
				if (this.mdiChildForms == null)
					this.mdiChildForms = new ArrayList(5);

				return this.mdiChildForms; 
			}
		}

		/// <summary>
		/// Gets the collection of UnpinnedTabAreas.
		/// </summary>
		internal UnpinnedTabArea[] UnpinnedTabAreas
		{
			get 
			{ 
				return this.tabAreas; 
			}
		}

		/// <summary>
		/// Gets the collection of DockableWindows marked for reuse.
		/// </summary>
		internal ArrayList UnusedDockableWindows
		{
			get
			{ 
				if ( this.unusedDockableWindows == null)
					this.unusedDockableWindows = new ArrayList(3);

				return this.unusedDockableWindows;
			}
		}

		/// <summary>
		/// Gets the collection of WindowDockingAreas marked for reuse.
		/// </summary>
		internal ArrayList UnusedWindowDockingAreas
		{
			get
			{ 
				if ( this.unusedWindowDockingAreas == null)
					this.unusedWindowDockingAreas = new ArrayList(3);

				return this.unusedWindowDockingAreas;
			}
		}

		/// <summary>
		/// Gets the collection of FloatingWindows marked for reuse.
		/// </summary>
		internal ArrayList UnusedFloatingWindows
		{
			get
			{ 
				if ( this.unusedFloatingWindows == null)
					this.unusedFloatingWindows = new ArrayList(3);

				return this.unusedFloatingWindows;
			}
		}

		/// <summary>
		/// Gets the collection of UnpinnedTabAreas marked for reuse.
		/// </summary>
		internal ArrayList UnusedUnpinnedTabAreas
		{
			get 
			{ 
				if ( this.uninitializedTabAreas == null)
					this.uninitializedTabAreas = new ArrayList(4);

				return this.uninitializedTabAreas;
			}
		}

		#endregion Collections used to control the creation and disposal of new objects
		#region Common ControlCollection Manipulation

		/// <summary>
		/// Gets the control from the specified collection if it can be located.
		/// </summary>
		/// <param name="list"></param>
		/// <returns></returns>
		private Control GetControl(IList list, bool inherited )
		{
			// Removes and returns the first control whose inherited-design state matches. Returns
			// null if none matches.
			foreach( Control control in list )
			{
				if ( this.IsInheritedDesignComponent( control ) == inherited )
				{
					// The collection is changed during the foreach, but the method returns
					// straight away, so the enumerator is never advanced afterwards.
					list.Remove(control);
					// A matching control that is disposed or disposing has already been taken out
					// of the list. The search then recurses on the shorter list.
					return control.IsDisposed || control.Disposing ? this.GetControl( list, inherited ) : control;
				}
			}
			return null;
		}

		/// <summary>
		/// Gets a control from this UltraDockManager based on its name.
		/// </summary>
		/// <param name="name">The name of the control.</param>
		/// <returns></returns>
		internal Control GetControlFromName( string name, bool allowInternal )
		{
			Control control = this.GetControlFromName( name );
			// Unless allowInternal is set, a name that resolves to one of the manager's own layout
			// controls counts as not found.
			if ( !allowInternal && control != null )
			{
				if ( control is WindowDockingArea || control is FloatingWindowContainer || 
					control is AutoHideControl || control is DockableWindow || control is UnpinnedTabArea )
					control = null;
			}
			return control;
		}

		/// <summary>
		/// Gets a control from this UltraDockManager based on its name.
		/// </summary>
		/// <param name="name">The name of the control.</param>
		/// <returns></returns>
		private Control GetControlFromName( string name )
		{
			// The search runs in a fixed order: the host, then floating windows, then docking
			// areas, then the auto-hide control. The first match wins.
			if (this.hostControl == null)
				return null;

			Control control = this. FindControlWithName( this.hostControl, name);
			if (control != null)
				return control;

			foreach (FloatingWindowContainer window in this.FloatingWindows)
			{
				control = this.FindControlWithName( window, name);
				if (control != null)
					return control;
			}

			foreach (WindowDockingArea area in this.WindowDockingAreas)
			{
				control = this.FindControlWithName( area, name);
				if (control != null)
					return control;
			}
			
			return this.FindControlWithName( this.AutoHideControl, name);
		}

		/// <summary>
		/// Gets a control from the specified control based on its name.
		/// </summary>
		/// <param name="control">The UltraControlContainer for which to resolve the name.</param>
		/// <param name="name">The name of the control.</param>
		/// <returns></returns>
		private Control FindControlWithName( Control control, String name)
		{
			// Searches depth first. A control matches by its Name or by its designer site name.
			if (control == null || control.Disposing )
				return null;
			
			if (control.Name == name)
				return control;

			if ( control.Site != null && control.Site.Name == name )
				return control;

			foreach (Control c in control.Controls)
			{
				Control c1 = this.FindControlWithName( c, name);
				if (c1 != null)
					return c1;
			}
			return null;
		}

		#endregion Common ControlCollection Manipulation
		#region Common Mapping Methods
		/// <summary>
		/// Methods used to map from one form of DockStyle/DockedSide to another.
		/// </summary>
		/// <param name="side">A DockedSide to be mapped to a DockStyle.</param>
		/// <returns>A DockStyle equivalent of side.</returns>
		internal static DockStyle DockedSideToDockStyle(DockedSide side)
		{
			switch ( side)
			{
				case DockedSide.Left:		return DockStyle.Left;		
				case DockedSide.Right:		return DockStyle.Right;		
				case DockedSide.Top:		return DockStyle.Top;		
				case DockedSide.Bottom:		return DockStyle .Bottom;	
				// None, Fill and any other value map to DockStyle.None.
				default:					return DockStyle.None;
			}
		}

		/// <summary>
		/// Mapping method.
		/// </summary>
		/// <param name="dock">A DockStyle to be mapped to a DockedSide.</param>
		/// <returns>A DockedSide equivalent of dock.</returns>
		internal static DockedSide DockStyleToDockedSide(DockStyle dock)
		{
			switch ( dock)
			{
				case DockStyle.Left:	return DockedSide.Left;
				case DockStyle.Right:	return DockedSide.Right;
				case DockStyle.Top:		return DockedSide.Top;	
				case DockStyle.Bottom:	return DockedSide.Bottom;
				// Any non-side DockStyle, including None and Fill, maps to Left.
				default:				return DockedSide.Left;
			}		
		}

		#endregion Common Mapping Methods

		#region Common Environment Methods

		internal static void ResetCursorPosition()
		{
			try
			{
				UIPermission permission = new UIPermission(UIPermissionWindow.AllWindows);
				permission.Assert();
				// Reassigns the current cursor position without moving it. If the permission
				// cannot be asserted, the SecurityException is swallowed and nothing happens.
				Cursor.Position = Cursor.Position;
			}
			catch ( SecurityException ) {}
		}

		internal static void Focus( Control control )
		{
			// A null control, or one that cannot take focus, is ignored. A SecurityException from
			// the assert is also swallowed.
			if ( null == control || !control.CanFocus )
				return;

			try
			{
				UIPermission permission = new UIPermission(UIPermissionWindow.AllWindows);
				permission.Assert();
				control.Focus();
			}
			catch ( SecurityException ) {}
		}

		#endregion Common Control Methods

		/// <summary>
		/// Notifies the dock manager that the designer hosting it has been activated.
		/// </summary>
		/// <seealso cref="DesignerDeactivated"/>
		internal void DesignerActivated()
		{
			this.ResetFloatingWindowVisibility( true );
		}

		/// <summary>
		/// Notifies the dock manager that the designer hosting it has been deactivated.
		/// </summary>
		/// <seealso cref="DesignerActivated"/>
		internal void DesignerDeactivated()
		{
			this.ResetFloatingWindowVisibility( false );
		}

		#region Active Pane

		internal bool IsActivePane( DockableControlPane pane )
		{
			// If the cached active pane is no longer active, the cache is cleared and the pane is
			// repainted, so its caption drops the active look.
			bool isActive = this.VerifyActivePane( pane );
			if ( pane == this.activePane && !isActive )
			{
				this.activePane = null;
				this.InvalidatePaneAndAncestors( pane );
			}
			return isActive;
		}

		private bool VerifyActivePane( DockableControlPane pane )
		{
			// No pane is ever reported active while the manager is initializing.
			if ( this.IsInitializing )
				return false;

			// First check to see if we are dragging something, and we need to return a new activeness
			// for the dragging pane or its source pane 
			if ( this.DragManager.IsDragging || this.DragManager.IsDragPending )
			{
				// If the pane being queried is the one being dragged return true
				//
				if ( pane == this.DragManager.DragPane )
					return true;

				// If the pane being queried is the source pane return true
				//
				if ( pane == this.DragManager.SourcePane )
					return true;

				// If the pane being queried is the pane last active
				//
				if ( pane == this.DragManager.PreviousActivePane )
					return true;
			}

			// If we are in design mode, return whether the pane or its children
			// contain the selected design-time objects.
			//
			if ( this.IsDesignMode )
				return this.ContainsDesignTimeSelectedControl( pane );

			// When a group pane is being dragged, only the cached active pane counts as active.
			if ( this.DragManager.DragPane is DockableGroupPane )
			{
				return pane == this.activePane;
			}
			// If the drag manager is currently dragging, and the dragging pane is not
			// empty, return false.  If it is dragging, and the dragging pane is empty,
			// it continue to perform isActive checks
			else if ( this.DragManager.IsDragging && this.DragManager.DragPane != null )
				return false;

            
			// A pane without a container or control can never be active.
			if ( pane.Container == null || pane.Control == null )
				return false;

			Form containingForm = null;
			
			try
			{
				UIPermission permission = new UIPermission(UIPermissionWindow.AllWindows);
				permission.Assert();
			
				containingForm = pane.Control.FindForm();

				// FindForm returns the control itself when the pane's control is a form, so that
				// form's ParentForm is used instead.
				if ( containingForm != null &&
					containingForm == pane.Control )
				{
					containingForm = ((ContainerControl)containingForm).ParentForm;
				}
			}
			catch
			{
			}

			// If the permission assert throws, containingForm stays null and the pane is reported
			// inactive.
			if ( null == containingForm || !containingForm.ContainsFocus )
				return false;			
			
			// An MDI child is active only when its MDI parent is the active form and this child is
			// that parent's active MDI child.
			if ( containingForm.IsMdiChild )
			{
				Form parent = containingForm.MdiParent;
				if ( parent != System.Windows.Forms.Form.ActiveForm || parent.ActiveMdiChild != containingForm )
					return false;
			}
			// if the form is not the active form, the pane is not activated.
			else if ( containingForm != System.Windows.Forms.Form.ActiveForm)
				return false;

			// The first loop walks up from the form's active control. The second walks down
			// through nested IContainerControl active controls, reaching focus held inside inner
			// containers.
			Control ctl = ((ContainerControl)containingForm).ActiveControl;
            
			// First determine the lowest active control...
			
			for ( Control parent = ctl; parent != null; parent = parent.Parent )
			{
				// if the pane, in which the control is in, is active, returns true
				if (pane.Container == parent || pane.Container.Contains(parent) )
					return true;

			}

			// searchs the tree top to bottom
			while (ctl != null)
			{
				// if the pane, in which the container is in, is active, returns true
				if (ctl == pane.Container)
					return true;
				
				if (pane.Container.Contains(ctl))
					return true;

				// A control that is not a container ends the downward walk.
				if ( !(ctl is IContainerControl) )
					return false;

				ctl = ((IContainerControl)ctl).ActiveControl;
			}
			
			return false;
		}

		private bool ContainsDesignTimeSelectedControl( DockableControlPane pane )
		{
			// Returns true when any currently selected designer component is the pane's container
			// or lies inside it.
			if (	!this.IsDesignMode || 
					null == pane.Container )
				return false;

			ISelectionService selectionService = this.GetService( typeof(ISelectionService) ) as ISelectionService;
			if ( null == selectionService )
				return false;

			ICollection selectedComponents = selectionService.GetSelectedComponents();
			if ( null == selectedComponents )
				return false;

			foreach (object component in selectedComponents)
			{
				Control control = component as Control;
				if (	null != control &&
						(	pane.Container.Contains(control) || 
							( pane.Container == control ) ) )
				{
					return true;
				}
			}

			return false;
		}

		internal void DesignTimeSelectionChanged()
		{
			this.NotifyPossibleActivePaneChange();
		}

		private void InvalidatePaneAndAncestors( DockablePaneBase pane)
		{
			if (pane == null)
				return;
			
			// The pane's own element is repainted, along with the floating window and dock area
			// that hold it, and the auto-hide control.
			UIElement element = this.GetPaneUIElement(pane,false);

			if ( element != null)
				element.Invalidate();
			
			DockAreaPane areaPane = pane.DockAreaPane;
			if ( areaPane != null && areaPane.Container != null)
			{
				Control parent = UltraDockManager.GetParent(areaPane.Container);

				if ( parent is FloatingWindowContainer)
					parent.Invalidate();

				this.InvalidateUIElements(areaPane.Container,true,true, true);
			}

			this.InvalidateAutoHideControl(true,false);
		}

		internal void NotifyPossibleActivePaneChange()
		{
			//	When the user clicks on the control in the UltraDockableManager
			//	we want to keep the title bars active. Since there isn't an
			//	active form (because of the designer), we need to add extra logic
			//	here.
			if ( this.IsDesignMode )
			{
				this.InvalidatePaneControls( false, false, true );
				return;
			}

			// Part of this code causes the caption area to appear flicker, so
			// prevent other threads from causing the active pane to get
			// recalculated until this code is complete for the main thread...
			//
			// An alternative solution would be to make the code left entirely 
			// single threaded.  The problem is the WndProc method is invoked by
			// some of the actions on another thread.  This leads to a call to this
			// method which when processed indirectly causes this method to get 
			// reentered again (now on the main thread).
			//
			if ( this.isCheckingActivePane )
				return;

			this.isCheckingActivePane = true;
			
			try
			{
				// If we have a valid active pane, see if it is still active...
				if ( this.activePane != null )
				{
					DockableControlPane pane = this.activePane;
					// Returns early when the current pane is still active. No events are fired in
					// that case.
					if ( pane.IsActive )
						return;

					ControlPaneEventArgs args = new ControlPaneEventArgs( pane );
					// PaneDeactivate fires while activePane still refers to the old pane. The
					// field is cleared only after the repaint.
					FireEvent( DockManagerEventIds.PaneDeactivate, args );					

					this.InvalidatePaneAndAncestors( pane );
					this.activePane = null;
				}

				// Takes the first pane found whose IsActive is true.
				this.activePane = this.FindPaneWithCriteria( null, new DoesPaneMeetCriteria( this.IsControlPaneActive ) ) as DockableControlPane;
				if ( this.activePane != null )
				{
					//	If the new active pane is inside a TabGroup,
					//	the make that tab the visible one.
					for ( DockablePaneBase pane = this.activePane; pane != null; pane = pane.Parent )
					{
						ChildPaneStyle paneeStyle = pane.PaneStyle;
						if (	paneeStyle == ChildPaneStyle.TabGroup ||
								paneeStyle == ChildPaneStyle.SlidingGroup )
						{
							pane.IsSelectedTab = true;
						}
					}

					this.InvalidatePaneAndAncestors( this.activePane );
					ControlPaneEventArgs args = new ControlPaneEventArgs( this.activePane );
					this.FireEvent( DockManagerEventIds.PaneActivate, args );
				}
			}
			finally
			{
				this.isCheckingActivePane = false;
			}
		}
		
		private bool IsControlPaneActive(DockablePaneBase pane, object criteria)
		{
			return pane is DockableControlPane && ((DockableControlPane)pane).IsActive;
		}

		private void InitializeHostFormActivationState()
		{
			try
			{
				UIPermission permission = new UIPermission(UIPermissionWindow.AllWindows);
				permission.Assert();
				Form hostForm = this.HostControl.FindForm();
				this.isHostFormActive = hostForm != null && hostForm.ContainsFocus;
			}
			catch
			{
				// Any failure, including a denied permission, leaves the host form treated as
				// inactive.
				this.isHostFormActive = false;
			}
		}

		#endregion Active Pane
		#region HostControlParent

		// This property needs to be created in order to host the parent control
		// to be monitored for changes.  This parent control is hooked so that
		// the client code can hook the AllowDrop property in the form and change
		// the setting throught the dock manager...
		//

		private ControlParentManager ParentManager
		{
			get
			{
				if ( null == this.parentManager )
				{
					this.parentManager = new ControlParentManager();
					// The handler is attached once, when the manager is lazily created.
					this.parentManager.ParentChainChanged += new ControlEventHandler( this.OnHostParentChainChanged );
				}

				return this.parentManager;
			}
		}

		private void OnHostParentChainChanged(object sender, ControlEventArgs e)
		{
			// Parent chain changes are ignored while the manager or the host is being disposed.
			if (	null != this.HostControl &&
					!this.IsDisposing &&
					!this.HostControl.Disposing && !this.HostControl.IsDisposed )
			{
				// The form is re-hooked first, so the visibility and activation checks below see
				// the new form.
				this.HookHostControlForm();

				this.ResetFloatingWindowVisibility( this.HostControl.Visible );
				this.NotifyPossibleActivePaneChange();
			}
		}

		private void HookHostControl()
		{
			this.HookHostControlForm();

			if ( null != this.HostControl )
			{
				// Call AttachControl on the ParentManager passing in the
				//	HostControl as the initial value to the control to be
				//	watched for control parent changes.
				//
				this.ParentManager.Initialize( this.HostControl );

				this.HostControl.FontChanged += new System.EventHandler( this.OnHostControlFontChanged );

				// Hook DockChanged events on the current child controls
				//
				foreach ( Control control in this.HostControl.Controls )
					if ( !( control is DockControlBase ) )
						control.DockChanged += new System.EventHandler(OnHostChildDockChanged);

				// We need to hook the DockChanged event on any new controls
				//
				this.HostControl.ControlAdded += new ControlEventHandler(OnHostControlControlAdded);
				this.HostControl.ControlRemoved += new ControlEventHandler(OnHostControlControlRemoved);
				this.HostControl.VisibleChanged += new System.EventHandler( OnHostVisibleChanged );
			}
		}

		private void UnhookHostControl()
		{
			this.UnhookHostControlForm();

			if ( null != this.HostControl )
			{
				this.ParentManager.Clear();
				
				this.HostControl.FontChanged -= new System.EventHandler( this.OnHostControlFontChanged );

				foreach (Control c in this.HostControl.Controls)
					c.DockChanged -= new System.EventHandler(OnHostChildDockChanged);

				this.HostControl.ControlAdded -= new ControlEventHandler(OnHostControlControlAdded);
				this.HostControl.ControlRemoved -= new ControlEventHandler(OnHostControlControlRemoved);

				// Every handler attached in HookHostControl is detached here. The two methods must
				// be kept in step.
				this.HostControl.VisibleChanged -= new System.EventHandler( this.OnHostVisibleChanged );
			}
		}

		private void OnHostVisibleChanged(object sender, System.EventArgs e)
		{
			if ( null != this.HostControl && 
				!this.IsDisposing &&
				!this.HostControl.Disposing && !this.HostControl.IsDisposed )
			{
				this.ResetFloatingWindowVisibility( this.HostControl.Visible );
			}
		}

		private void OnHostControlControlAdded(object sender, ControlEventArgs e)
		{
			// Dock controls get dockchanged events themselves.
			
			if ( e.Control is DockControlBase)
				return;
			
			e.Control.DockChanged += new System.EventHandler(OnHostChildDockChanged);
		}

		private void OnHostControlControlRemoved(object sender, ControlEventArgs e)
		{
			e.Control.DockChanged -= new System.EventHandler(OnHostChildDockChanged);
		}

		/// <summary>
		/// A change of Dock on any non-dock child can change the fill pane, so it is checked again.
		/// </summary>
		private void OnHostChildDockChanged(object sender, System.EventArgs e)
		{
			this.VerifyFillPane( false );
		}

		private void InitializeFloatingWindowOwnerForm()
		{
			foreach ( FloatingWindowContainer window in this.FloatingWindows )
			{
				// Floating windows are owned by the hooked host form, which may be null. Each must
				// be reassigned whenever that form changes.
				window.Owner = this.hookedHostControlForm;
			}
		}
		
		#endregion HostControlParent

		#endregion Methods



	}	// class UltraDockManager

	#endregion // UltraDockManager
} // namespace Infragistics.Win.UltraWinDock
