using System;
using System.Drawing;
using System.Security.Permissions;
using System.Windows.Forms;
using System.ComponentModel;
using Infragistics.Shared;
using Infragistics.Win;

namespace Infragistics.Win.UltraWinDock
{
	/// <summary>
	/// Manages the dragging of a dockable pane.
	/// </summary>
	internal class DragManager
	{
		#region Constructor

		// We want this to present internal so only the owning object can create
		// one. Currently we only have one UltraDockManager created and cache off
		// the reference.  If we ever allow for multiple managers, we could always
		// pass the drag manager to the constructor so only one was used.
		//
		internal DragManager()
		{
		}

		#endregion Constructor

		#region Properties

		/// <summary>
		/// Gets a value indicating if a drag operation is in progress.
		/// </summary>
		internal bool IsDragging
		{
			get { return dragState == DragState.Dragging; }
		}

		/// <summary>
		/// Gets a value indicating if a drag operation is pending.
		/// </summary>
		internal bool IsDragPending
		{
			get { return dragState == DragState.Pending; }
		}

		/// <summary>
		/// Gets a value indicating if we have permission to draw a layered window drag form.
		/// </summary>
		private bool CanDragLayeredWindow
		{
			get
			{
				// Check for permission
				try
				{
					// Any exception while checking means the outline style is used instead of a
					// layered window.
					SecurityPermission perm = new SecurityPermission( SecurityPermissionFlag.UnmanagedCode );
					// Asserting before demanding stops the stack walk at this frame, so the demand
					// only fails when this assembly itself lacks unmanaged code permission.
					perm.Assert();
					perm.Demand();
					return true;
				}
				catch
				{
					// If that demand fails then do not use the layered window
					return false;
				}
			}
		}

		/// <summary>
		/// Gets a value indicating the parent pane over which the drag has been intiated.
		/// </summary>
		internal DockablePaneBase SourcePane
		{
			get { return sourcePane; }
		}

		/// <summary>
		/// Gets a value indicating the pane being dragged.
		/// </summary>
		internal DockablePaneBase DragPane
		{
			get { return dragPane; }
		}

		private Form DragForm
		{
			get
			{
				// A form that was disposed, or is being disposed, is replaced so callers always
				// get a usable form.
				if ( this.dragForm == null || dragForm.Disposing )
				{
					dragForm = new OutlineForm();
					// Preset in case the user forgot
                    //
					dragForm.StartPosition = FormStartPosition.Manual;
					dragForm.FormBorderStyle = FormBorderStyle.None;
					dragForm.ShowInTaskbar = false;
					InitializeDragForm();
					//
					// Force creation of the handle so we don't end up with a flicker
					// during the first drag operation.
                    //
					((OutlineForm)dragForm).ForceHandleCreation();
				}

				return dragForm;
			}
		}

		/// <summary>
		/// Returns true if the control key is considered to be down.
		/// </summary>
		protected bool IsControlKeyDown { get { return controlKeyDown; } }

		/// <summary>
		/// Gets a value indicating the control for the <see cref="DragPane"/>
		/// </summary>
		internal DockControlBase DragPaneControl { get { return dragPaneControl; } }

		private UltraDockManager Manager
		{
			get
			{
				if ( this.SourcePane != null )
					return this.SourcePane.Manager;

				return null;
			}
		}

		internal DockableControlPane PreviousActivePane
		{
			get { return previousActivePane; }
		}
		#endregion Properties

		#region Methods

		#region Private/Internal

		private void InitializeDragForm()
		{
			if ( dragForm == null )
				return;

			try
			{
				// Opacity is only set below 1.0; a value of 1.0 or more leaves the form fully
				// opaque.
				if ( dragOpacity < 1.0 )
					dragForm.Opacity = dragOpacity;

				dragForm.BackColor = dragColor;
			}
			catch { }
		}

		private void DisposeDragForm()
		{
			if ( dragForm == null )
				return;

			dragForm.Dispose();
			dragForm = null;
		}

		private DockablePaneBase PaneFromElement( UIElement element )
		{
			if ( element == null )
				return null;

			return element.GetContext( typeof( DockablePaneBase ), true ) as DockablePaneBase;
		}

		private void ShowForm( Point location )
		{
			// Showing is skipped when the form is already visible, so repeated moves only change
			// its bounds and region.
			if ( dragForm == null || dragForm.Visible )
				return;

			NativeWindowMethods.ShowNoActivate( dragForm, location, true );
		}

		private void ShowDragOutline( Rectangle rect, bool tab, Location tabLocation, bool clear )
		{
			if ( this.dragStyle == DragWindowStyle.LayeredWindow )
			{
				Form dragForm = this.DragForm;
				dragForm.Bounds = rect;

				if ( tab )
				{
					Region newRegion = NativeWindowMethods.GetTabRegion( rect, tabLocation );
					Region oldRegion = dragForm.Region;
					// The new region is assigned before the old one is disposed, so the form never
					// holds a disposed region.
					dragForm.Region = newRegion;
					if ( oldRegion != null )
						oldRegion.Dispose();
				}
				else if ( dragForm.Region != null )
					dragForm.Region = null;

				if ( !clear )
				{             
					ShowForm( rect.Location );
				}
				else 
					dragForm.Hide();
			}
			else
			{
				// Reversible frames are drawn by inversion, so drawing the same rectangle again
				// erases it; the previous frame must be erased before the next is drawn.
				if ( !clear )
				{
					if ( lastRectWasTab )
						NativeWindowMethods.DrawTabRectFrame( lastRect, lastRectTabLocation );
					else if ( !lastRectWasTab && tab )
						NativeWindowMethods.DrawReversibleFrame( lastRect );
				}

				// If this rectangle is supposed to be a tab then draw the tab frame
				//
				if ( tab )
					NativeWindowMethods.DrawTabRectFrame( rect, tabLocation );
				else if ( clear || lastRectWasTab )
					NativeWindowMethods.DrawReversibleFrame( rect );
				else
					NativeWindowMethods.DrawReversibleFrame( rect, lastRect );
			}

			// The last shape is remembered so the next call, or the final clear, can erase exactly
			// what was drawn.
			lastRect = rect;
			lastRectWasTab = tab;
			lastRectTabLocation = tabLocation;
		}

		private bool InitiateDrag()
		{
			UltraDockManager manager = this.Manager;

			if ( manager == null )
				return false;

			// Fire an event indicating we're initiating a drag operation. If cancelled
			// then just return.
			//
			CancelablePaneEventArgs cancelArgs = new CancelablePaneEventArgs( this.dragPane );
			// Listeners can cancel here before any drag state changes.
			manager.FireEvent( DockManagerEventIds.BeforeDockChangeStart, cancelArgs );

			if ( cancelArgs.Cancel )
				return false;

			// Initiate the drag on the content area
			if ( this.DragPaneControl.StartDrag() )
				this.dragState = DragState.Dragging;
			else
			{
				// When the control refuses to start dragging, the pending state is cleared and the
				// previous pane is activated again.
				this.CancelDrag();
				return false;
			}

            //
            //  Get the necessary drag window setup information
            //
			this.dragStyle = manager.DragWindowStyleResolved;
			this.dragColor = manager.DragWindowColor;
			this.dragOpacity = manager.DragWindowOpacity;

			if ( this.dragStyle == DragWindowStyle.LayeredWindow )
			{
				// Without unmanaged code permission the layered window falls back to the outline
				// style.
				if ( !this.CanDragLayeredWindow )
					dragStyle = DragWindowStyle.Outline;
				else
					InitializeDragForm();
			}

			// The drop location keeps the relative offsets so the preview keeps the same position
			// under the cursor as the original press.
			this.dropLocation = new DropLocation( this.DragPane, this.offsetX, this.offsetY );

			// Make sure everything is up to date
			this.DragPaneControl.Update(); 

			this.UpdateDropPoint();

			return true;
		}

		private void UpdateDropPoint()
		{
			DropLocation dropLocation = this.dropLocation;

			if ( dropLocation == null )
				return;

			// If we didn't hit test successfully, just return
			if ( !dropLocation.HitTest() )
				return;

			// If we aren't dragging then just return
			if ( !this.IsDragging )
				return;

			if ( dropLocation.IsValidDropLocation )
			{
				Rectangle displayRect = dropLocation.DisplayRect;
				Location tabLocation = dropLocation.TabLocation;
				bool isTab = tabLocation != Location.Default;

				ShowDragOutline( displayRect, isTab, tabLocation, false );

				// Show a standard cursor
				if ( Cursor.Current != System.Windows.Forms.Cursors.Default )
				{
					// The cursor is only assigned when it changes, so the cursor position is not
					// reset on every move.
					Cursor.Current = System.Windows.Forms.Cursors.Default;
                    UltraDockManager.ResetCursorPosition();
				}
			}
			else
			{
				// An invalid spot erases the previous frame by drawing an empty rectangle.
				ShowDragOutline( Rectangle.Empty, false, Location.Default, false );

				// Show the no position cursor
				if ( Cursor.Current != System.Windows.Forms.Cursors.No )
				{
					Cursor.Current = System.Windows.Forms.Cursors.No;
                    UltraDockManager.ResetCursorPosition();
				}
			}
		}

		private void InitializeControlKeyState()
		{
			controlKeyDown = ( Control.ModifierKeys & Keys.Control ) != 0;
		}
		#endregion Private/Internal

		#region Event Processing

		internal bool ProcessMouseDown( UIElement element, MouseEventArgs e )
		{
            //
            // Return Immediately if this isn't the left mouse button
            //
            if ( (e.Button & MouseButtons.Left) != MouseButtons.Left )
                return false;

            //
            //  Reset drag state
            //
            if ( this.IsDragPending || this.IsDragging )
                this.CancelDrag(false);

			// We don't want to initiate the drag if this is
			// the second click.  This is because the first click just activates
			// and the second one is a click on the dock pane's node.
			//
			if ( e.Clicks > 1 )
				return false;

			// Check to see if we want to initiate a drag
			DockablePaneBase pane = this.PaneFromElement( element );

			if ( pane == null )
				return false;

			// If this pane is in an unpinned state then don't do it since
			// the assumption is the control will unpin and we stop this from
			// being a drag operation.
			//
			if ( pane.IsUnpinned )
				return false;

			// The AllowDragging can determine if we can initiate a drag operation.
			//
			if ( pane.SettingsResolved.AllowDragging != DefaultableBoolean.True )
				return false;

            //
            // Create a control pane instance based on the pane type
            //  
			DockControlBase controlPane = null;

			// In design mode the clicked control itself is used instead of the pane's containing
			// control.
			if ( pane.Manager.IsDesignMode )
				controlPane = element.Control as DockControlBase;
			else
				controlPane = pane.ContainingControl;

			// Set the drag state seeing as we may be in a wait state for a ctrl-click
			//
			this.dragState				= DragState.Pending;
			// The state is set to Pending before the checks below, so an early return leaves a
			// pending drag with no source pane or drag pane set.
			this.previousActivePane		= pane.Manager.ActivePane;

			//
			// Make sure the control was valid in the first place
			// Also verify it hasn't been disposed. If it has, return false
			//
			if ( controlPane == null || controlPane.IsDisposed )
				return false;
			// PotentialStartDrag gets called on DockControlBase
			// when a drag operation is potentially about to start and can be used
			// to stop the drag operation from intiating by returning false.
			//
			if ( ! controlPane.PotentialStartDrag( this ) )
				return false;
            //
            // Since we may be waiting on a ctrl key then we need 
            // to initiate the drag later 
            //
			this.dragState = DragState.None;

			// get the current state of the ctrl key
			this.InitializeControlKeyState();

			// set the drag pane member. This is the pane that 
			// we will be attempting to drag. It can differ
			// from the actual group pane that was clicked on.
            //
			this.dragPane = this.GetDragPane( pane, element );

			if ( this.dragPane == null )
				return false;

			this.initialMousePosition = element.Control.PointToScreen( new Point( e.X, e.Y ) );

			this.dragPaneControl = controlPane;
			this.sourcePane = pane;
			
			UIElement paneElement = element.GetAncestor( typeof( PaneUIElement ) );
			// Assumes the pressed element has a PaneUIElement ancestor; a null ancestor here would
			// throw.
			Rectangle paneElementRect = paneElement.Control.RectangleToScreen( paneElement.Rect );

            // set the offsets used when locating the sub item
            this.offsetX       = System.Decimal.Divide( this.initialMousePosition.X - paneElementRect.Left, Math.Max( paneElementRect.Width, 1) );
            // Offsets are fractions of the pane element's size at the press point; e.g. a press 30
            // pixels into a 120-pixel-wide pane gives offsetX 0.25. Math.Max keeps a zero width or
            // height from dividing by zero.
            this.offsetY       = System.Decimal.Divide( this.initialMousePosition.Y - paneElementRect.Top, Math.Max( paneElementRect.Height, 1 ) );

            // if the ctrl key is no down then wait for the mouse up 
            //
            if ( !this.IsControlKeyDown )
            {
                this.dragState = DragState.Pending;
                return false;
            }
            
            // otherwise try to begin the drag
            //
            if ( !this.InitiateDrag() )
                return false;                

			return true;
		}

		private Size GetFloatingPaneSize( DockablePaneBase pane )
		{
			DockablePaneBase floatingPaneBase = pane.ParentFloating;

			return floatingPaneBase.DisplaySize;
		}

		private DockablePaneBase GetDragPane( DockablePaneBase pane, UIElement element )
		{
			DockableGroupPane parentPane = pane.Parent;
			DockablePaneBase dragPane = null;

			// if this pane is part of a DockAreaPane then drag the 
			// DockAreaPane
            if ( parentPane == null )
                dragPane = pane;
				// If the pane is a page or tab item, we want to drag the associated pane.
				// this does mean that if you have a tabbed group with multiple panes
				// and you drag by the tabstrip button for the tabitem or you are dragging
				// the tabstrip itself that it will move the whole group.
				//
			else if ( element is Infragistics.Win.UltraWinTabs.TabItemUIElement || 
				element is Infragistics.Win.UltraWinTabs.TabItemButtonUIElement ||
				element.GetContext( typeof( Infragistics.Win.UltraWinTabs.ITabItem ), false ) == (object)pane )
				dragPane = pane;
				// otherwise if the element that was clicked on was the caption
				// then base the drag pane upon the caption style
			else if ( element is PaneCaptionUIElement )
			{
				if ( pane.SettingsResolved.ShowCaption == DefaultableBoolean.True  )
				{
                    // if this is a tab group without child captions then drag the whole thing
                    //
					if ( pane.Parent != null && pane.Parent.ChildPaneStyle == ChildPaneStyle.TabGroup && pane.Parent.SettingsResolved.ShowCaption == DefaultableBoolean.False )
						dragPane = parentPane;
					else
						dragPane = pane;
				}
				else
				{
					// With captions hidden, split panes drag themselves, a tab group drags its
					// parent, and any other style leaves dragPane null.
					switch ( pane.PaneStyle )
					{
						case ChildPaneStyle.VerticalSplit:
						case ChildPaneStyle.HorizontalSplit:
						{
							dragPane = pane;
							break;
						}
                        case ChildPaneStyle.TabGroup:
                        {
                            dragPane = parentPane;
                            break;
                        }
						default:
						{
							break;
						}
					}

				}
			}
			else if ( element is Infragistics.Win.UltraWinDock.PaneSlidingGroupUIElement )
			{
				dragPane = pane;
			}

			// When dragging from a docked state, compare visible pane counts
			// to see if we should drag the parent instead of the pane.
			//
			if ( dragPane != null && dragPane.DockedState == DockedState.Docked && !(dragPane is DockAreaPane) )
			{
                int visibleCount = dragPane is DockableGroupPane 
                    ? ((DockableGroupPane)dragPane).GetVisibleControlPaneCount() 
                    : 1;

                DockAreaPane areaPane = dragPane.DockAreaPane;

				// When the dragged pane holds every visible control pane in its dock area, the
				// whole area is dragged instead.
				if ( areaPane.GetVisibleControlPaneCount() == visibleCount )
					dragPane = areaPane;
			}
			return dragPane;
		}

		internal void ProcessMouseMove()
		{
			// Trap for the case that we got caught in a no button down condition, this
			// happens at times during a drag operation. 
			//
			if ( this.IsDragPending || this.IsDragging )
				if ( ( Control.MouseButtons & MouseButtons.Left ) != MouseButtons.Left )
					this.CancelDrag( false );

			// if we're about to start a drag make sure it is more than a
            // click otherwise return and wait for the next mouse move
			//
			switch ( this.dragState )
			{
				case DragState.None:
					return;
				case DragState.Pending:
				{
					// if the control key isn't down then check the distance from the inital click
					if ( !this.IsControlKeyDown && this.IsOutsideDragRect() )
						return;

					// otherwise try and begin the drag
					if ( !this.InitiateDrag() )
						return;

					break;
				}
			}				

			// Update the display location during the drag
			this.UpdateDropPoint();            
		}

		private bool IsOutsideDragRect()
		{
			Point location = Control.MousePosition;

			Size ds = SystemInformation.DragSize;
			// A square of twice the system drag size centred on the current mouse position; e.g.
			// with a 4x4 drag size and the mouse at (100,100) it spans (96,96) to (104,104).
			Rectangle bounds = new Rectangle( location.X - ds.Width, location.Y - ds.Height, ds.Width * 2, ds.Height * 2 );
			bool insideBounds = bounds.Contains( this.initialMousePosition );

			// True while the start point is still within the drag square, so the caller keeps
			// waiting; the name reads the opposite way to the value returned.
			return insideBounds;
		}

		internal void ProcessMouseUp( MouseEventArgs e )
		{
			switch ( this.dragState )
			{
				case DragState.None:
					break;
				case DragState.Pending:
				{
					// A release before the drag started cancels it and activates the previous pane
					// again only if the drag control has focus.
					if ( ( e.Button & MouseButtons.Left ) == MouseButtons.Left )
						this.CancelDrag( this.DragPaneControl != null && this.DragPaneControl.Focused );
					break;
				}
				case DragState.Dragging:
				{
					// Only a left-button release drops; any other button re-captures the mouse on
					// the control so the drag goes on.
					if ( ( e.Button & MouseButtons.Left ) == MouseButtons.Left )
						this.EndDrag();
					else
						// If the user presses and releases one follows by the other quickly, the
						// underlying control (e.g. grid) doesn't process the drag_enter properly.
						// call a method on the control to work around this bug (reset the mouse
						// capture on the control).
						//
						this.DragPaneControl.DelayedMouseCapture();

					break;
				}
			}
		}
		#endregion Event Processing

		#region Dropping Support
		internal event CancelEventHandler Dropping;
		internal event EventHandler Dropped;

		internal void OnDropping( CancelEventArgs e )
		{
			if ( this.Dropping != null )
				this.Dropping(this, e);
		}

		internal void OnDropped( EventArgs e )
		{
			if ( this.Dropped != null )
				this.Dropped(this, e);
		}
		#endregion Dropping Support

		private void EndDrag()
		{
			switch ( this.dragState )
			{
				case DragState.None:
					return;
				case DragState.Pending:
					this.CancelDrag( this.DragPaneControl != null && this.DragPaneControl.Focused );
					break;
				default:
				{                    
					UltraDockManager manager = this.Manager;

                    // get current state of outline form before resetting
					this.ShowDragOutline( this.lastRect, this.lastRectWasTab, this.lastRectTabLocation, true ); 

                    // reset state
					this.dragState = DragState.None;

                    // Source pane and drop location are copied to locals because Reset clears the
                    // fields before the drop is processed.
                    DockablePaneBase sourcePane = this.SourcePane;
                    DropLocation dropLocation = this.dropLocation;

					// Allow the DragPaneControl to do any required cleanup
					if ( this.DragPaneControl != null )
						this.DragPaneControl.EndDrag();

					// reset the instance variables
					this.Reset();

					CancelEventArgs cancel = new CancelEventArgs();

					// Notify anyone of the dropping
					this.OnDropping( cancel );
				
					if ( !cancel.Cancel )
					{
                        // If the update doesn't show the flicker
						bool wasUpdating = manager.IsUpdating;

						if ( !wasUpdating )
							manager.BeginUpdate();

						dropLocation.ProcessDrop(); 

						if ( !wasUpdating )
							manager.EndUpdate();

						// if we had a child pane active then we need to ensure that the form 
						// gets the focus back after it was moved
						if ( this.previousActivePane != null )
							this.previousActivePane.Activate();
						else if ( sourcePane != null )
							sourcePane.Activate();

						// Notify anyone of the docking change
						this.OnDropped( System.EventArgs.Empty );
					}

					// Reached whether or not the drop was cancelled, so the active pane and MDI
					// state are always refreshed.
					if ( manager != null )
					{
						manager.NotifyPossibleActivePaneChange( );

						// Make sure that the active MDI child is updated if we have
						// updateManagerVisibility pending.
						manager.AfterDragChange();
					}
					break;
				}
			}            
		}

		internal void CancelDrag()
		{
			CancelDrag( true );
		}

		internal void CancelDrag( bool activatePreviousPane )
		{
			// If dragging reset the main screen display
			if ( this.IsDragging )			
				this.ShowDragOutline( this.lastRect, this.lastRectWasTab, this.lastRectTabLocation, true ); 

            // reset state
			this.dragState = DragState.None;

			UltraDockManager manager = this.Manager;
			// Read before clearing so the pane can still be activated after Reset.
			DockableControlPane previousActivePane = this.previousActivePane;
			this.previousActivePane = null;

			// Allow the DragPaneControl to do any required cleanup
			if ( this.DragPaneControl != null )
				this.DragPaneControl.EndDrag();

			this.Reset();

			if ( manager != null )
				manager.NotifyPossibleActivePaneChange();

			// Make sure the previously active pane is still visible.
			// 
			if ( activatePreviousPane && manager != null && null != previousActivePane
				// Make sure the pane hasn't been disposed. This calling activate on the pane can get
				// into an infinite cycle which puts the stack into an overflow.
				// 
				&& !previousActivePane.Disposed
				&& previousActivePane.IsVisible )
				manager.ActivatePane( previousActivePane, true );
		}

		private void Reset()
		{
			this.controlKeyDown		= false;
			this.dragColor			= Color.Empty;
			this.DisposeDragForm();
			this.dragOpacity		= 0.5;
			this.dragPane			= null;
			this.dragPaneControl	= null;
			this.dragState			= DragState.None;
			this.dragStyle			= DragWindowStyle.Outline;
			this.lastRect			= Rectangle.Empty;
			// Uses Bottom rather than the field's initial Default; it only matters when
			// lastRectWasTab is true, which Reset also clears.
			this.lastRectTabLocation= Location.Bottom;
			this.lastRectWasTab		= false;
			this.sourcePane			= null;

			// Reset the anchor point
            //
			this.initialMousePosition   = Point.Empty;
			this.offsetX                = 0;
			this.offsetY                = 0;

            this.dropLocation = null;
            Cursor.Current = System.Windows.Forms.Cursors.Default;

            UltraDockManager.ResetCursorPosition();
        }

		internal void KeyDown( KeyEventArgs e )
		{
			switch ( e.KeyCode )
			{
				case Keys.Escape:
					this.CancelDrag();
					break;
				case Keys.ControlKey:
				{
                    // if we're not already draggin and the drag can't initiate then stop
                    //
					if ( !this.IsDragging && !this.InitiateDrag() )
						this.CancelDrag();

					this.controlKeyDown = true;
					this.ProcessMouseMove();
					break;
				}
			}
		}

		internal void KeyUp( KeyEventArgs e )
		{
			switch ( e.KeyCode )
			{
				case Keys.ControlKey:
					this.controlKeyDown = false;
					break;
			}            
		}

		internal void LostFocus( EventArgs e )
		{
			CancelDrag( false );
		}

		internal void MouseDown( MouseEventArgs e )
		{
			// Don't currently need this since we get notification
			// directly from the form rather than going via the control
		}

		internal void MouseMove( MouseEventArgs e )
		{
			this.ProcessMouseMove();
		}

		internal void MouseUp( MouseEventArgs e )
		{
			this.ProcessMouseUp( e );
		}

		internal void Click()
		{
            // Notification of Click occurs after the MouseUp
            if ( ( Control.MouseButtons & MouseButtons.Left ) != MouseButtons.Left )
                this.EndDrag();
        }
        #endregion Methods

		#region Fields
		private DragState dragState = DragState.None;
		private DockablePaneBase sourcePane = null;
		private DockablePaneBase dragPane = null;
		private DockControlBase dragPaneControl = null;
		private DragWindowStyle dragStyle = DragWindowStyle.Outline;
		private Color dragColor = SystemColors.Highlight;
		private double dragOpacity = 0.5;
		private Form dragForm = null;
		private bool controlKeyDown = false;
		private bool lastRectWasTab = false;
		private Rectangle lastRect = Rectangle.Empty;
		private Location lastRectTabLocation = Location.Default;

		// Use an Anchor point pattern to position the windows relative
		// to the mouse drop point 
		//
		#region Reusable Member Vars
		private Point initialMousePosition = Point.Empty;
		private decimal offsetX = 0;
		private decimal offsetY = 0;
		#endregion Reusable Member Vars

        private DropLocation dropLocation = null;
		private DockableControlPane previousActivePane = null;
		#endregion Fields
	}

	internal class OutlineForm : Form
	{
		internal OutlineForm()
		{
		}

		internal void ForceHandleCreation()
		{
			this.CreateHandle();
		}
	}

	internal struct DropInfo
	{
		// Reset the instance variables
		//
		public void Reset()
		{
			this.DockLocation		= DockedLocation.Floating;
			this.IsValidLocation	= false;
			this.DockType			= DockChangeType.NewDockArea;
			this.NewParent			= null;
			this.NewSibling			= null;
			this.PaneIndex			= 0;
			this.PaneStyle			= ChildPaneStyle.HorizontalSplit;
		}

		#region Properties
		public DockedState DockState
		{
			get 
			{ 
				// Every location except Floating counts as docked.
				if ( this.dockLocation == DockedLocation.Floating )
					return DockedState.Floating;

				return DockedState.Docked;
			}
		}

		public DockedLocation DockLocation
		{
			get { return this.dockLocation; }
			set { this.dockLocation = value; }
		}
		#endregion Properties

		#region Fields
		// Private Members
		private DockedLocation	dockLocation;

		// Public Members
		public bool			IsValidLocation;
		public DockChangeType	DockType;
		public DockableGroupPane		NewParent;
		public DockablePaneBase NewSibling;
		public Point		Location;

		// This member indicates the index that the pane will assume after the
		// docking change happens.
		public int			PaneIndex;
		public ChildPaneStyle		PaneStyle;
		#endregion Fields
	}
}
