using System;
using System.IO;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.ComponentModel.Design.Serialization;
using System.Drawing.Design;
using System.Reflection;
using System.Windows.Forms;
using System.Drawing;

using Infragistics.Win;
using Infragistics.Win.UltraWinDock.Design;
using Infragistics.Shared;
using System.Runtime.Serialization;
using System.Security.Permissions;

namespace Infragistics.Win.UltraWinDock 
{
	public partial class UltraDockManager : Infragistics.Win.UltraComponentControlManagerBase, Infragistics.Shared.IUltraLicensedComponent, ISupportInitialize, ISerializable, IDeserializationCallback, IImageListProvider
	{
		#region Public

		#region PinAll

		/// <summary>
		/// Makes all dock areas 'Pinned', so that they aren't housed inside an unpinned container.
		/// </summary>
		public void PinAll( )
		{			
			// Loop through all the dock areas and pin the ones that are not floating.
			DockAreaPaneEnumerator enumerator = this.DockAreas.GetEnumerator( );
			
			while (enumerator.MoveNext())
			{				
				DockAreaPane tempPane = enumerator.Current;
				// Floating dock areas are skipped because they cannot be pinned or unpinned.
				if (tempPane.DockedState != DockedState.Floating)
					tempPane.Pin( );
			}
		}

		#endregion PinAll

		#region UnpinAll

		/// <summary>
		/// Makes all dock areas 'Unpinned', so that they are housed inside an unpinned container.
		/// </summary>
		public void UnpinAll( )
		{			
			// Loop through all the dock areas and unpin the ones that are not floating.
			DockAreaPaneEnumerator enumerator = this.DockAreas.GetEnumerator( );
			
			while (enumerator.MoveNext())
			{				
				DockAreaPane tempPane = enumerator.Current;
				if ( tempPane.DockedState != DockedState.Floating )
					tempPane.Unpin( );
			}
		}

		#endregion UnpinAll

		#region ElementFromPoint

		public UIElement ElementFromPoint(Point pt) 
		{
			// The result field is cleared first, so a point over nothing returns null rather than
			// a stale element from an earlier call.
			this.elementFromPoint = null; 
			this.ElementFromPoint(pt, new FindElementHandler(DefaultFindElement));
			return this.elementFromPoint; 
		}

		#endregion ElementFromPoint

		#region FlyIn

		/// <summary>
		/// Causes a pane to fly in automatically when the mouse enters its tab; uses animation.
		/// </summary>
		public void FlyIn() 
		{
			this.FlyIn( this.AnimationEnabled );
		}

		/// <summary>
		/// Causes a pane to fly in automatically when the mouse enters its tab; optional animation.
		/// </summary>
		/// <param name="slide">Animate the UI</param>
		public void FlyIn( bool slide ) 
		{
			if ( AutoHideControl!=null ) 
			{
				AutoHideControl.HideFlyoutPane( slide, true );
			}
		}

		#endregion FlyIn

		#region DockControls

		/// <summary>
		/// Creates a new dock area and docks the specified controls in it.
		/// </summary>
		/// <param name="controls"></param>
		/// <param name="location"></param>
		/// <param name="paneStyle"></param>
		/// <returns></returns>
		public DockAreaPane DockControls( Control[] controls, DockedLocation location, ChildPaneStyle paneStyle )
		{
			// A null or empty array returns null; so does an array holding only nulls, which the
			// count below catches.
			if ( null == controls || 0 == controls.Length )
				return null;

			// Docking needs a host control; nothing is created without one.
			if ( null == this.HostControl )
				throw new InvalidOperationException( "Controls cannot be docked if the 'HostControl' has not been assigned.");

			if ( !Enum.IsDefined( typeof( ChildPaneStyle ), paneStyle ) )
				throw new InvalidEnumArgumentException("paneStyle", (int)paneStyle, typeof(ChildPaneStyle));

			if ( !Enum.IsDefined( typeof( DockedLocation ), location ) )
				throw new InvalidEnumArgumentException("location", (int)location, typeof(DockedLocation));

			// Count the number of controls we are going to be adding.
			int numControls = 0;
			for ( int i = 0; i < controls.Length; i++ )
			{
				if ( null != controls[i] )
				{
					// A control that already has a pane is rejected, so one control never appears
					// in two panes.
					if ( this.ControlPanes.Contains( controls[i] ) )
						throw new NotSupportedException("The 'CreateDockArea' method is only used with controls that are not already docked." );

					numControls++;
				}
			}
		
			// If no controls were specified, then just exit.
			//
			if ( numControls <= 0 )
				return null;

			// Created the arry of panes to add.
			//
			int index = 0;
			DockableControlPane[] panes = new DockableControlPane[numControls];
			for ( int i = 0; i < controls.Length; i++ )
			{
				if ( null != controls[i] )
				{
					// Null entries are skipped, so the pane array is exactly as long as the count
					// of non-null controls.
					panes[index] = new DockableControlPane(null, controls[i].Name, controls[i]);
					index++;
				}
			}
			
			// Create the appropriate new dock area.
			//
			DockAreaPane newDockArea = new DockAreaPane( location );
			newDockArea.ChildPaneStyle = paneStyle;
			newDockArea.Panes.AddRange( panes );
			this.DockAreas.Add( newDockArea );

			return newDockArea;
		}

		#endregion DockControls

		#endregion Public


		#region Internal

		#region InvokeProcessElement

		internal void ElementFromPoint(Point pt, FindElementHandler handler) 
		{
			// Search order sets precedence: floating windows lie above everything, then the
			// fly-out, then docked areas, then the unpinned tab strips. Floating dock areas are
			// skipped in the docked loop because their floating container was already searched.
			foreach (FloatingWindowContainer container in this.floatingWindows) 
			{
				if (this.InvokeProcessElement(pt, handler, container))
					return;
			}

			if (this.AutoHideControl!=null && InvokeProcessElement(pt, handler, this.AutoHideControl)) 
				return;

			foreach (WindowDockingArea windowingDockingArea in this.WindowDockingAreas) 
			{
				if (windowingDockingArea.DockAreaPane.DockedState != DockedState.Floating
					&& this.InvokeProcessElement( pt, handler, windowingDockingArea ) )
					return;
			}

			foreach ( UnpinnedTabArea unpinnedTabArea in this.UnpinnedTabAreas )
			{
				if ( this.InvokeProcessElement( pt, handler, unpinnedTabArea ) )
					return;
			}
		}

		/// <summary>
		/// Invokes the FindElement method
		/// </summary>
		/// <param name="pt"></param>
		/// <param name="handler"></param>
		/// <param name="control"></param>
		/// <returns></returns>
		private bool InvokeProcessElement(Point pt, FindElementHandler handler, Control control)
		{
			if (control == null)
				return false;

			if (!control.Visible)
				return false;

			if (control.IsDisposed)
				return false;

			Point ptClient = control.PointToClient(pt);

            Control child = null;
            try 
            {
                UIPermission uiPermission = new UIPermission(UIPermissionWindow.AllWindows);
                // Asserting the UI permission lets GetChildAtPoint run under partial trust; if it
                // is still refused, the point is treated as not over this control.
                uiPermission.Assert();
                
                child = control.GetChildAtPoint(ptClient);
            }
            catch ( System.Security.SecurityException )
            {
                return false;
            }

			// A dock control owned by another dock manager is not searched, so each manager only
			// reports elements from its own windows.
			if ( child is DockControlBase && ((DockControlBase)child).Owner != this )
				return false;
            
			// The child under the point is searched first, so the deepest control wins over its
			// container.
			if ( this.InvokeProcessElement( pt, handler, child ) )
				return true;
			
			// If we are dealing with an Infragistics control, then search it element tree.
			//
			IUltraControlElement c = control as IUltraControlElement;
			if ( null == c )
				return false;

			ControlUIElementBase e = c.MainUIElement;
			if ( e == null )
				return false;

			UIElement element = e.ElementFromPoint( ptClient );

			return this.InvokeHandler(element, handler, control, pt );
		}

		private bool InvokeHandler(UIElement element, FindElementHandler handler, Control control, Point pt)
		{
			if (element == null)
				return false;

			if (handler(control, element, pt))
				return true;

			// Walks up the element parents until the handler accepts one, so a hit on a child
			// element can resolve to an ancestor.
			return this.InvokeHandler(element.Parent, handler, control, pt);
		}

		private bool DefaultFindElement(Control control, UIElement element, Point pt)
		{
			// Elements are reported only from floating containers or dock controls; any other
			// hosted control stops the search without a result.
			if ( control != null && 
				!(control is FloatingWindowContainer )  &&  
				!(control is DockControlBase ) )
				
				return false; 

			this.elementFromPoint = element; 

			return true; 
		}

		#endregion InvokeProcessElement

		#region PaneFromId

		internal DockablePaneBase PaneFromId(Guid id)
		{
			return this.FindPaneWithCriteria(id.ToString(), new DoesPaneMeetCriteria(DoesPaneIdMatch) );
		}

		#endregion PaneFromId
		
		#region PaneAdded

		internal void PaneAdded(DockablePaneBase pane)
		{
			// During initialisation or a repositioning move, pane setup is skipped.
			if ( this.IsInitializing )
				return;

			if ( pane.IsBeingRepositioned )
				return;

			this.UpdatePanesCollection();

			// Wrap up the calls to SetupPaneControl in BeginUpdate and EndUpdate calls.
			//
			bool oldIsUpdating = this.IsUpdating;

			// BeginUpdate and EndUpdate are paired only when this call started the update, so an
			// outer update is not ended early.
			if ( !oldIsUpdating )
				this.BeginUpdate( );

			this.HostControl.SuspendLayout();
			this.SetupPaneControl(pane);
			this.HostControl.ResumeLayout();

			if ( !oldIsUpdating )
				this.EndUpdate( );
		}

		#endregion PaneAdded

		#region PaneRemoved
		
		internal void PaneRemoved(DockablePaneBase pane)
		{
			if ( this.IsInitializing )
				return;

			if ( pane.IsBeingRepositioned )
				return;

			this.UpdatePanesCollection();

			// Break up the logic for removing an individual pane.
			// This particular logic is for dock area panes.
			//
			this.InternalPaneRemoved( pane );

			// Panes that are no longer tracked as control panes lose their manager link; the
			// remaining control panes then have it re-established, since InitControl(null) may
			// have cleared shared state.
			if ( ! ( pane is DockableControlPane ) 
				|| ! ((Infragistics.Shared.KeyedSubObjectsCollectionBase)this.ControlPanes).Contains((Infragistics.Shared.IKeyedSubObject)pane) )
			{
				pane.InitControl( null );
				this.ResetControlPaneManager( );
			}
		}

		/// <summary>
		/// This method resets the UltraDockManager object associated with the DockableControlPanes
		/// that are associated with the UltraDockManager on which we are calling this function.
		/// </summary>
		private void ResetControlPaneManager( )
		{
			DockableControlPaneEnumerator enumerator = this.ControlPanes.GetEnumerator( );
			while( enumerator.MoveNext( ) )
			{
				DockableControlPane pane = enumerator.Current;

				pane.InitControl( this );
			}
		}

		private void RemoveDockAreaContainer(DockAreaPane dockArea)
		{
			WindowDockingArea windowDockingArea = dockArea.Container;

			// Since we are assigning reconstructed DockAreaPane.Container it could be null.
			//
			if ( null != windowDockingArea )
			{
				// The floating container is read before the area is destroyed, since destroying it
				// would lose the parent link.
				FloatingWindowContainer container = this.GetParent(windowDockingArea) as FloatingWindowContainer;

				// Break the association between dock area pane and the container (window docking area).
				//
				windowDockingArea.DockAreaPane = null;
				dockArea.Container = null;

				this.RemoveContextMenu( windowDockingArea );
			
				this.WindowDockingAreas.Remove(windowDockingArea);
				this.DestroyControl(windowDockingArea);

				if (container!=null) 
				{
					// A floating window holds one docking area, so it is removed and disposed
					// together with that area.
					this.FloatingWindows.Remove(container);
					container.Dispose();
				}
			}
		}

		private void InternalPaneRemoved( DockablePaneBase pane )
		{
			if ( pane is DockableGroupPane )
			{
				DockableGroupPane groupPane = (DockableGroupPane)pane;
				DockablePaneBaseEnumerator enumerator = groupPane.Panes.GetEnumerator( );
				while ( enumerator.MoveNext() )
				{
					DockablePaneBase childPane = enumerator.Current;
					
					if ( childPane.DockedState == DockedState.Floating )
						childPane.SetParentFloating( null );
					else
						childPane.SetParentDocked( null );

					this.InternalPaneRemoved( childPane );
				}

				// Set the IsBeingRepositioned flag to true so we won't get called back
				// while the child panes are being removed from the collection.
				//
				bool tmpIsBeingRepositioned = groupPane.IsBeingRepositioned;
				// Clearing the children would otherwise call PaneRemoved again for each child; the
				// flag is restored afterwards rather than reset, so an outer repositioning keeps
				// its state.
				groupPane.IsBeingRepositioned = true;

				groupPane.Panes.Clear();

				// Restore the IsBeingRepositioned flag to what it
				// used to be.
				//
				groupPane.IsBeingRepositioned = tmpIsBeingRepositioned;
				
				if (pane is DockAreaPane)
				{
					this.RemoveDockAreaContainer((DockAreaPane)pane);

					this.VerifyFillPane( false );
				}
			}
			else if ( pane is DockableControlPane )
			{
				// When a control pane that has its visibility set to false is removed from
				// the dock area, we get messed up because the reparenting code skips over
				// control panes that are not visible. As a result the control stays on the
				// unpinned tav area and never gets reparented in the auto hide control.
				//
				DockableControlPane controlPane = (DockableControlPane)pane;
				if ( null != controlPane.Container )
					this.ReparentControl( controlPane.Container, this.AutoHideControl );
			}
		}
		#endregion // PaneRemoved 

		#region ControlPaneRemoved

		internal void ControlPaneRemoved( DockableControlPane pane )
		{
			if ( this.IsInitializing )
				return;

			// Removing control panes while collections are being filled is ignored, so loading
			// does not undo itself.
			if ( this.initializingCollections )
				return;

			if (pane.IsUnpinned == true)
			{
				// An unpinned pane is pinned first so its control leaves the auto-hide container
				// before it is detached.
				pane.Pin();
			}

			// If the pane has parent then remove it from its parent.
			// Also deallocate the dock control associated with the pane.
			//
			if ( null != pane.Parent )
				pane.Parent.Panes.Remove( pane );

			this.RemoveControlPaneContainer( pane );

			pane.SetParentDocked( null );
			pane.SetParentFloating( null );
			pane.InitControl(null);
		}

		private void RemoveControlPaneContainer(DockableControlPane pane)
		{
			DockableWindow dockableWindow = pane.Container;

			if (dockableWindow!=null) 
			{
				this.RemoveContextMenu( dockableWindow );
			
				this.DockableWindows.Remove(dockableWindow);
				pane.Container = null;
				this.DestroyControl(dockableWindow);
			}
		}

		#endregion // ControlPaneRemoved 

		#region ShowFlyoutPane

		internal void ShowFlyoutPane( DockableControlPane pane, bool forceFocus, bool slide, DefaultableBoolean honorActiveState ) 
		{
			// Added a null check.
			//
			if ( null == pane )
				throw new ArgumentNullException( SR.GetString("LE_V2_Exception_17") );

			UnpinnedTabArea unpinnedTabArea = this.GetUnpinnedAreaForPane( pane );
			
			this.AutoHideControl.ShowFlyoutPane( pane, 
				unpinnedTabArea, 
				slide && this.AnimationEnabled, 
				honorActiveState );

			// Activation happens only if the pane actually ended up as the displayed fly-out.
			if ( forceFocus && this.IsFlyoutPane( pane ) )
				pane.Activate( );
		}

		internal void ShowFlyoutPane( DockableControlPane pane, bool forceFocus, bool slide ) 
		{
			// Forcing focus also forces the active state to be honoured; otherwise the default
			// rule applies.
			DefaultableBoolean honorActiveState = forceFocus ? DefaultableBoolean.True : DefaultableBoolean.Default;
			this.ShowFlyoutPane( pane, forceFocus, slide, honorActiveState );
		}

		#endregion ShowFlyoutPane

		#region IsFlyoutPane

		internal bool IsFlyoutPane(DockableControlPane pane) 
		{
			if (AutoHideControl==null) return false;
			return AutoHideControl.IsPaneDisplayed(pane);
		}

		#endregion IsFlyoutPane

		#region HideFlyoutPane

		internal void HideFlyoutPane( bool slide ) 
		{
			if (AutoHideControl!=null) 
				this.AutoHideControl.HideFlyoutPane( slide && this.AnimationEnabled );
		}

		#endregion HideFlyoutPane

		#region PinPane

		internal void PinPane(DockableControlPane pane) 
		{
			if ( !pane.IsUnpinned )
				return;
		
			// The flag is reset in finally so an exception while pinning cannot leave the manager
			// in the pinning state.
			isPinning = true;

			try 
			{
				// The fly-out is hidden without animation before the control is moved back into
				// its docked container.
				HideFlyoutPane( false );

				ReparentControl( pane.Container, pane.Parent.ContainingControl );

				// Make sure that the pane control and the visibility is ok for the calc layouts.
				//
				if ( null != pane.Container ) 
				{
					pane.Container.Dock = DockStyle.None;
					// Docking is cleared and visibility set from the pane so the layout pass sizes
					// the control inside the dock area, not as a filled auto-hide child.
					pane.Container.Visible = pane.IsVisible;
				}

				UnpinnedTabArea unpinnedTabArea = this.GetUnpinnedAreaForPane( pane );

				unpinnedTabArea.RemoveUnpinnedPane( pane );			
			}
			finally 
			{
				isPinning = false;
			}
		}

		#endregion PinPane

		#region UnpinPane

		internal void UnpinPane(DockableControlPane pane) 
		{
			if (pane.IsUnpinned)
				return;

			// Floating panes cannot be unpinned; this throws instead of silently ignoring the
			// call.
			if ( DockedState.Floating == pane.DockedState )
                throw new NotSupportedException(SR.GetString("LE_V2_Exception_45") );
						
			isUnpinning = true;

			try 
			{
				UnpinnedTabArea unpinnedTabArea = this.GetUnpinnedAreaForPane( pane );
				
				unpinnedTabArea.AddUnpinnedPane( pane );

				bool isActive = pane.IsActive;

				// Set the visibility to false so the calculation of the layout is
				// proper as the rest of dock areas may become visible.
				//
				pane.Container.Visible = false;

				this.ReparentControl( pane.Container, this.AutoHideControl );
				// The pane is shown as the fly-out without focus and without animation right after
				// unpinning.
				this.ShowFlyoutPane( pane, false, false );
			}
			finally 
			{
				isUnpinning = false;
			}
		}

		#endregion UnpinPane

		#region GetPaneUIElement

		internal PaneUIElement GetPaneUIElement(DockablePaneBase pane, bool ignoreControlPaneContainer) 
		{
			if ( null == pane )
				throw new ArgumentNullException( SR.GetString("LE_V2_Exception_46") );

			PaneUIElement paneUIElement = null;

			IUltraControlElement container = null;

			if ( pane is DockableControlPane && !ignoreControlPaneContainer ) 
			{
				container = pane.ContainingControl;
			}
			else 
			{
				DockAreaPane dockAreaPane = pane.DockAreaPane;
				if ( null != dockAreaPane )
					container = dockAreaPane.ContainingControl;
			}

			if ( null != container )
			{
				ControlUIElementBase rootElement = container.MainUIElement;
				if ( null != rootElement )
				{
					// A custom search is used so that matching is by type and pane context alone.
					paneUIElement = this.CustomGetDescendant(rootElement, typeof(PaneUIElement), pane) as PaneUIElement;
				}
			}
			
			return paneUIElement;
		}

		/// <summary>
		/// Since the SyncKeyedSubObjectsCollectionBase.GetDescendant method uses the CanAnchor method
		/// we need to write our own descendant locating method that doesn't do that.
		/// </summary>
		private UIElement CustomGetDescendant(UIElement element, Type type, object context)
		{
			Type elementType = element.GetType();

			if ( type == elementType ||	elementType.IsSubclassOf( type ) )
			{
				if (element.HasContext(context, false) )
					return element;
			}

			for (int i = 0; i < element.ChildElements.Count; i++)
			{
				UIElement tempElement = this.CustomGetDescendant(element.ChildElements[i], type, context );

				if (tempElement != null)
					return tempElement;
			}

			return null;
		}

		#endregion GetPaneUIElement

		#endregion Internal // Internal


		#region Private

		#region ResolveSplitterBarAppearance
		
		internal void ResolveSplitterBarAppearance(ref AppearanceData appearance, ref AppearancePropFlags requestedProps)
		{
			// If the dock manager has its own appearance, resolve that first
			//
			if ( this.HasSplitterBarAppearance )
				this.SplitterBarAppearance.MergeData( ref appearance, ref requestedProps );

			if ( !appearance.HasPropertyBeenSet(AppearancePropFlags.BackColor) && 
				(requestedProps & AppearancePropFlags.BackColor) != 0 )
			{
				appearance.BackColor = SystemColors.Control;

				// Clearing the flag tells later resolution steps that back colour is already
				// settled.
				requestedProps = (AppearancePropFlags)(requestedProps & ~AppearancePropFlags.BackColor);
			}

			// Resolve border color.
			//
			if ( ! appearance.HasPropertyBeenSet( AppearancePropFlags.BorderColor3DBase ) && 
				( requestedProps & AppearancePropFlags.BorderColor3DBase ) != 0 )
			{
				// The border falls back to the resolved back colour, which may come from the
				// merged appearance or the default set just above.
				appearance.BorderColor3DBase = appearance.BackColor;

				requestedProps = (AppearancePropFlags)(requestedProps & ~AppearancePropFlags.BorderColor3DBase);
			}
		}

		#endregion ResolveSplitterBarAppearance

		#region ResolveUnpinnedTabAreaAppearance

		internal void ResolveUnpinnedTabAreaAppearance(ref AppearanceData appearance, ref AppearancePropFlags requestedProps)
		{
			// If the dock manager has its own appearance, resolve that first
			//
			if ( this.HasUnpinnedTabAreaAppearance )
				this.UnpinnedTabAreaAppearance.MergeData(ref appearance, ref requestedProps);

			if ( !appearance.HasPropertyBeenSet(AppearancePropFlags.BackColor) && 
				(requestedProps & AppearancePropFlags.BackColor) != 0 )
			{
				Color systemBackcolor = SystemColors.Control;

				// Lightens the system control colour by scaling its brightness, capped at 1. For a
				// brightness of 0.8 the result is about 0.85; a brightness of 0.95 gives about
				// 1.01, which is clamped to 1.
				float luminance = Math.Min(systemBackcolor.GetBrightness() * 1.0627451F, 1);

				appearance.BackColor = XPItemColor.ColorFromHLS(systemBackcolor.GetHue(), luminance, systemBackcolor.GetSaturation());

				requestedProps = (AppearancePropFlags)(requestedProps & ~AppearancePropFlags.BackColor);
			}

			// Resolve border color.
			//
			if ( ! appearance.HasPropertyBeenSet( AppearancePropFlags.BorderColor3DBase ) && 
				( requestedProps & AppearancePropFlags.BorderColor3DBase ) != 0 )
			{
				appearance.BorderColor3DBase = appearance.BackColor;

				requestedProps = (AppearancePropFlags)(requestedProps & ~AppearancePropFlags.BorderColor3DBase);
			}
		}

		#endregion ResolveUnpinnedTabAreaAppearance

		#region GetPaneButtonImage

		internal Image GetPaneButtonImage(PaneButton button, DockablePaneBase pane) 
		{
			PaneButtonImage paneButtonImage;
			string resourceName;

			switch (button) 
			{
				case PaneButton.Maximize:
					if (pane.MaximizedResolved) 
					{
						if ( this.IsVCStyleCaption ) 
						{
							resourceName = "ExpandButtonVC.ico";
							if (pane.HasVerticalCaption)
								paneButtonImage = PaneButtonImage.VCExpandRight;
							else
								paneButtonImage = PaneButtonImage.VCExpandDown;
						} 
						else 
						{
							paneButtonImage = PaneButtonImage.Restore;
							resourceName = "RestoreButton.ico";
						}
					} 
					else if ( this.IsVCStyleCaption ) 
					{
						resourceName = "ExpandButtonVC.ico";
						if (pane.HasVerticalCaption)
							paneButtonImage = PaneButtonImage.VCExpandLeft;
						else
							paneButtonImage = PaneButtonImage.VCExpandUp;
					}
					else 
					{
						paneButtonImage = PaneButtonImage.Maximize;
						resourceName = "MaximizeButton.ico";
					}					
					break;
				
				case PaneButton.Minimize:
					if ( this.IsVCStyleCaption ) 
					{
						resourceName = "ExpandButtonVC.ico";
						if (pane.HasVerticalCaption)
							paneButtonImage = PaneButtonImage.VCExpandLeft;
						else
							paneButtonImage = PaneButtonImage.VCExpandUp;
					} 
					else if (pane.Minimized) 
					{
						paneButtonImage = PaneButtonImage.Restore;
						resourceName = "RestoreButton.ico";
					} 
					else 
					{
						paneButtonImage = PaneButtonImage.Minimize;
						resourceName = "MinimizeButton.ico";
					}
					break;
				
				case PaneButton.Pin:
					if (pane.IsUnpinned) 
					{
						paneButtonImage = PaneButtonImage.Unpin;
						resourceName = "UnpinButton.ico";
					}
					else 
					{
						paneButtonImage = PaneButtonImage.Pin;
						resourceName = "PinButton.ico";
					}					
					break;
				
				case PaneButton.Close:
				default:
					if ( this.IsVCStyleCaption ) 
					{
						paneButtonImage = PaneButtonImage.VCClose;
						resourceName = "CloseButtonVC.ico";
					}
					else 
					{
						paneButtonImage = PaneButtonImage.Close;
						// The themed close icon is used only when the system, the application and
						// the current theme all have visual styles active.
						if (isXP && XPThemes.ThemesSupported && XPThemes.AppControlsThemeThemed && XPThemes.IsThemeActive) 
							resourceName = "CloseButtonXP.ico";
						else
							resourceName = "CloseButton.ico";
					}					
					break;
			}

			// Images are cached by the image value, not by the resource name, so one icon can be
			// stored several times with different rotations.
			int index = (int)paneButtonImage;
			if (paneButtonImages==null) 
			{
				// The cache is sized by the count of image values, so each PaneButtonImage value
				// is assumed to be usable as an index from 0 upward.
				int delta = Enum.GetValues(typeof(PaneButtonImage)).Length;
				paneButtonImages = new Image[delta];
				paneButtonImageStreams = new Stream[delta];
			}
			if (paneButtonImages[index]==null) 
			{
				Stream stream = typeof(UltraDockManager).Module.Assembly.GetManifestResourceStream(typeof(UltraDockManager), resourceName);

				// Save off the stream so we can release it later.
				paneButtonImageStreams[index] = stream;

				paneButtonImages[index] = Image.FromStream(stream);
				// All vertical-caption expand images come from one icon; the rotation for each
				// direction is applied once, when the image is first cached.
				switch (paneButtonImage) 
				{
					case PaneButtonImage.VCExpandUp:
						break;
					case PaneButtonImage.VCExpandDown:
						paneButtonImages[index].RotateFlip(RotateFlipType.RotateNoneFlipY);
						break;
					case PaneButtonImage.VCExpandLeft:
						paneButtonImages[index].RotateFlip(RotateFlipType.Rotate90FlipX);
						break;
					case PaneButtonImage.VCExpandRight:
						paneButtonImages[index].RotateFlip(RotateFlipType.Rotate90FlipNone);
						break;
				}
			}
			return paneButtonImages[index];
		}

		#endregion GetPaneButtonImage

		#endregion Private // Private


		#region RepositionPane

		internal void RepositionPane(DockablePaneBase paneToReposition, DockableGroupPane newParent, int index, bool flatten, bool removeUnused) 
		{
			if ( paneToReposition is DockAreaPane && !flatten ) 
			{
				DockableGroupPane newPane = new DockableGroupPane();
				newPane.InitializeFrom(paneToReposition, Infragistics.Win.UltraWinDock.PropertyCategories.All);

				DockAreaPane tempDockArea = (DockAreaPane)paneToReposition;
				newParent.Panes.Insert(newPane, index);
				
				// Children are moved from last to first so that removing each one does not shift
				// the indexes of those still to be moved.
				for (int i = tempDockArea.Panes.Count - 1; i >= 0; i--)
				{
					DockablePaneBase tempPane = tempDockArea.Panes[i];
					this.MovePanes(tempPane, newPane, i, flatten);
				}
			} 
			else
				this.MovePanes(paneToReposition, newParent, index, flatten); 

			if ( removeUnused ) 
			{
				this.RemoveUnreferencedDockAreas();
			}
		}

		#endregion RepositionPane

		#region MovePanes
		internal void MovePanes(DockablePaneBase pane, DockableGroupPane newParent, int index, bool flatten) 
		{
			this.MovePanes( pane, newParent, index, flatten, false );
		}

		private void MovePanes(DockablePaneBase pane, DockableGroupPane newParent, int index, bool flatten, bool includeHiddenPanes) 
		{
			// Closed and unpinned panes are left where they are unless hidden panes are explicitly
			// included.
			if ( !includeHiddenPanes )
			{
				if (pane.Closed == true)
					return;

				if ( pane.IsUnpinned )
					return;
			}

			if ( pane.Parent != null && pane is DockableControlPane )
			{
				// Raising IsBeingRepositioned around Remove makes PaneRemoved return early, so the
				// move is not treated as a real removal and the control is not torn down.
				pane.IsBeingRepositioned = true;

				// If the index is specified as -1 then find it out before removing the pane
				// from its parent, at which point it's IndexOf would return -1
				// since it's no longer in the collection.
				//
				if ( -1 == index )
					index = pane.Parent.Panes.IndexOf( pane );
				pane.Parent.Panes.Remove( pane );	

				pane.IsBeingRepositioned = false;

			}

			// Default the index to zero if the -1 is passed in because 
			// Insert(-1) throws an exception.
			//
			if ( -1 == index )
				index = 0;

			if ( pane is DockableControlPane )
				newParent.Panes.Insert( pane, index );
			else if ( pane is DockableGroupPane && ((DockableGroupPane)pane).HasChildControlPane( true ) )
			{
				DockableGroupPane groupSourcePane, groupDestinationPane;
				if ( flatten )
				{
					groupSourcePane = (DockableGroupPane)pane;
					groupDestinationPane = newParent;
				}
				else
				{
					groupSourcePane = (DockableGroupPane)pane;
					// Without flattening, a clone of the group keeps the nesting; it is marked as
					// generated so it can be recognised as not user-created.
					groupDestinationPane = (DockableGroupPane)pane.Clone();
					groupDestinationPane.AutomaticallyGenerated = true;
					newParent.Panes.Insert( groupDestinationPane, index );
				}

				// Moving in reverse and inserting each at 0 keeps the original child order in the
				// destination.
				for (int i = groupSourcePane.Panes.Count - 1; i >= 0; i--)
				{
					DockablePaneBase tempPane = groupSourcePane.Panes[i];
					this.MovePanes(tempPane, groupDestinationPane, 0, flatten);
				}
			}
		}
		#endregion MovePanes

		#region 

		/// <summary>
		/// This moves panes to/from floating container based upon the floatPane flag.
		/// </summary>
		/// <param name="pane"></param>
		/// <param name="floatPane"></param>
		private void TogglePanes(DockablePaneBase pane, bool floatPane)
		{
			if ( pane.Closed == true )
				return;

			if ( pane.IsUnpinned )
				return;

			bool isLayoutSuspended = this.IsLayoutSuspended;

			if ( ! isLayoutSuspended )
				this.SuspendLayout( );

			DockableGroupPane groupPane = pane as DockableGroupPane;

			if ( null != groupPane )
			{
				if ( ( floatPane && groupPane.HasControlPaneWithDockedParent ) || 
					( !floatPane && groupPane.HasControlPaneWithFloatingParent ) )
				{
					int next = 0;
					for ( int i = groupPane.Panes.Count - 1; i >= 0; i-- )
					{
						// Reads the current front position because each toggled control pane is
						// moved out of this group, so the next child shifts into it; a child that
						// stays is skipped. The loop runs once per original child count.
						DockablePaneBase tempPane = groupPane.Panes[next];
						this.TogglePanes( tempPane, floatPane );
						if ( next < groupPane.Panes.Count && groupPane.Panes[next] == tempPane )
							next++;
					}
				}
			}
			else if ( pane is DockableControlPane ) 
			{
				if ( ( floatPane && null != pane.ParentFloating ) )
				{
					this.MovePanes(	pane, pane.ParentFloating, pane.ParentFloatingIndex, false );
				}
				else if ( !floatPane && null != pane.ParentDocked )
				{
					this.MovePanes( pane, pane.ParentDocked, pane.ParentDockedIndex, false );
				}
			}
			
			if ( ! isLayoutSuspended )
				this.ResumeLayout( );
		}

		private bool DoesPaneHaveFloatingParent(DockablePaneBase paneToCheck, object pane)
		{
			if (paneToCheck == pane)
				return false;

			return paneToCheck.ParentFloating == ((DockablePaneBase)pane).ParentFloating;
		}

		#endregion

		#region FloatPane

		internal void FloatPane(DockablePaneBase pane, bool toggleState, Rectangle bounds)
		{
			if ( pane.Closed || pane.IsUnpinned )
				return;

			// We cannot float child panes of an MDI-Style tab group.
			if(pane is DockableControlPane && ((DockableControlPane)pane).IsMdiChild)
				((DockableControlPane)pane).IsMdiChild = false;

			DockableGroupPane groupPane = pane as DockableGroupPane;

			// Store the current indexes before they can get used.
			//
			pane.StoreCurrentIndexes( );

			if ( null != groupPane && ! groupPane.HasChildControlPane( true ) )
				throw new NotSupportedException( SR.GetString("LE_V2_Exception_47") );
			// Toggling is only possible when there is a prior floating parent to return to;
			// otherwise a new floating dock area is created.
			if (toggleState && !(groupPane==null || groupPane.HasControlPaneWithFloatingParent))
				toggleState = false;
			if ( pane is DockableControlPane && null == pane.ParentFloating )
				toggleState = false;

			if ( toggleState )
				this.TogglePanes( pane, true );

			// A group can be partly toggled back; panes that had no floating parent still need a
			// new floating dock area.
			if ( !toggleState || ( null != groupPane && groupPane.HasControlPaneWithoutFloatingParent ) )
			{
				DockAreaPane newDockArea;
				if ( null != groupPane )
				{
					newDockArea = new DockAreaPane(DockedLocation.Floating);

					// Copy any other panes properties
					//
					newDockArea.InitializeFrom(pane, Infragistics.Win.UltraWinDock.PropertyCategories.All);

					// Mark it as automatically generated.
					//
					newDockArea.AutomaticallyGenerated = true;

					for (int i = groupPane.Panes.Count - 1; i >= 0; i--)
					{
						DockablePaneBase tempPane = groupPane.Panes[i];
						this.MovePanes(tempPane, newDockArea, 0, false);
					}
				}
				else
				{
					newDockArea = new DockAreaPane(DockedLocation.Floating);

					// Mark it as automatically generated.
					//
					newDockArea.AutomaticallyGenerated = true;

					this.MovePanes(pane, newDockArea, 0, false);
				}
				newDockArea.FloatingLocation = bounds.Location;
				newDockArea.Size = bounds.Size;

				this.DockAreas.Add(newDockArea);
			}

			// Moving panes can leave dock areas empty; those are removed last, after all moves are
			// done.
			this.RemoveUnreferencedDockAreas();
		}

		#endregion FloatPane
		#region DockPane

		internal void DockPane(DockablePaneBase pane, DockedSide side, int index, Size size)
		{
			DockAreaPane newDockArea = null;

			DockableGroupPane groupPane = pane as DockableGroupPane;
			
			DockedLocation myLocation = DockAreaPane.DockedSideToDockedLocation( side );

			if (groupPane!=null)
			{
				newDockArea = new DockAreaPane(myLocation);
				
				// Copy any other panes properties
				//
				newDockArea.InitializeFrom(pane, Infragistics.Win.UltraWinDock.PropertyCategories.All);

				// Mark it as automatically generated.
				//
				newDockArea.AutomaticallyGenerated = true;

				for (int i = groupPane.Panes.Count - 1; i >= 0; i--)
				{
					DockablePaneBase tempPane = groupPane.Panes[i];
					this.MovePanes(tempPane, newDockArea, 0, false);
				}
			}
			else
			{
				newDockArea = new DockAreaPane(myLocation);

				// Mark it as automatically generated.
				//
				newDockArea.AutomaticallyGenerated = true;
				
				this.MovePanes(pane, newDockArea, 0, false);
			}
			newDockArea.Size = size;
			// The new dock area is inserted at the given index.
			this.DockAreas.Insert(newDockArea, index);

			this.RemoveUnreferencedDockAreas();
		}

		/// <summary>
		/// Returns null if the pane was not docked or the newly created DockAreaPane if
		/// the pane did get docked.
		/// This is different from the other DockPane method in that this one toggles. 
		/// So if the pane if floating, it will dock the pane and if the pane is docked, it will
		/// float the pane (by moving it to a DockAreaPane with floating location).
		/// </summary>
		/// <param name="pane"></param>
		/// <param name="toggleState"></param>
		/// <param name="side"></param>
		/// <param name="size"></param>
		/// <returns></returns>
		internal DockAreaPane DockPane(DockablePaneBase pane, bool toggleState, DockedSide side, Size size)
		{
			if ( pane.Closed )
				return null;

			if ( pane.IsUnpinned )
				return null;

			pane.StoreCurrentIndexes( );

			DockableGroupPane groupPane = pane as DockableGroupPane;

			if ( null != groupPane && ! groupPane.HasChildControlPane( true ) )
				throw new NotSupportedException( SR.GetString("LE_V2_Exception_47") );
			// Toggling back to docked needs a remembered docked parent; otherwise the pane goes to
			// a new dock area on the given side.
			if (toggleState && !(groupPane==null || groupPane.HasControlPaneWithDockedParent))
				toggleState = false;
			if ( pane is DockableControlPane && null == pane.ParentDocked )
				toggleState = false;

			if ( toggleState )
				this.TogglePanes( pane, false );

			DockAreaPane newDockArea = null;
			if ( ! toggleState || ( null != groupPane && groupPane.HasControlPaneWithoutDockedParent  ) )
			{
				DockedLocation myLocation = DockAreaPane.DockedSideToDockedLocation( side );

				if (groupPane!=null)
				{
					newDockArea = new DockAreaPane(myLocation);
				
					// Copy any other panes properties
					//
					newDockArea.InitializeFrom(pane, Infragistics.Win.UltraWinDock.PropertyCategories.All);

					// Mark it as automatically generated.
					//
					newDockArea.AutomaticallyGenerated = true;

					for (int i = groupPane.Panes.Count - 1; i >= 0; i--)
					{
						DockablePaneBase tempPane = groupPane.Panes[i];

						this.MovePanes(tempPane, newDockArea, i, false);
					}
				}
				else
				{
					newDockArea = new DockAreaPane(myLocation);

					// Mark it as automatically generated.
					//
					newDockArea.AutomaticallyGenerated = true;
				
					this.MovePanes(pane, newDockArea, 0, false);
				}
				newDockArea.Size = size;
				this.DockAreas.Add(newDockArea);
			}

			this.RemoveUnreferencedDockAreas();

			// Returns null when every pane went back to a remembered docked parent, as well as for
			// closed or unpinned panes.
			return newDockArea;
		}

		#endregion DockPane

		
	}
}
