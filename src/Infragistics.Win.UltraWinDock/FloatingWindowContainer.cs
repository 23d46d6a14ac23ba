using System;
using System.Windows.Forms;
using System.Drawing;
using System.ComponentModel;
using Infragistics.Win;
using Infragistics.Win.UltraWinDock;
using System.Windows.Forms.VisualStyles;
using Infragistics.Shared;
using System.Runtime.InteropServices;
using System.Security;
using System.Security.Permissions;


namespace Infragistics.Win.UltraWinDock
{
	/// <summary>
	/// Floating Window Container
	/// </summary>
	[ ToolboxItem( false ) ]
	public class FloatingWindowContainer : System.Windows.Forms.Form, Infragistics.Win.IUltraControlElement, IReceiveMouseMessage 
	{
		#region Private Members

		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;
        
		/// <summary>
		/// The dock panel that's hosted by this window
		/// </summary>
		private DockAreaPane dockArea = null;
        
		/// <summary>
		/// The dock manager
		/// </summary>
		private UltraDockManager manager = null;

		/// <summary>
		/// UIElement that represents this floating window on screen
		/// </summary>
		private FloatingWindowContainerUIElement controlElement = null;
		private Infragistics.Shared.SubObjectPropChangeEventHandler subObjectPropChangeHandler = null;
		private bool synchronizing = false;
		private bool hooksInstalled = false;
		// Flag that's used for communication between OnLocationChanged and OnSizeChanged 
		// methods about when the window is getting created.
		//
		private bool creatingHandle = false;

		#endregion Private Members

		#region Constructor

		internal FloatingWindowContainer()
        {
			// AutoScale is turned off so the form's size always comes from the pane, with no
			// font-based rescaling.
			AutoScale = false;

			InitializeComponent();
            SetStyle( System.Windows.Forms.ControlStyles.UserPaint, true );
			SetStyle( System.Windows.Forms.ControlStyles.AllPaintingInWmPaint, true );
            // With Opaque and AllPaintingInWmPaint set, the background is never erased, and the UI
            // element paints every pixel.
            SetStyle(System.Windows.Forms.ControlStyles.Opaque, true);
            SetStyle(System.Windows.Forms.ControlStyles.UserMouse, true);
            SetStyle(System.Windows.Forms.ControlStyles.Selectable, false);
            SetStyle(System.Windows.Forms.ControlStyles.SupportsTransparentBackColor, false);
            UpdateStyles();
        }

		#endregion Constructor 

		#region Methods

		internal void Initialize( DockAreaPane dockArea )
		{
			// Hooks are removed first so repeated calls never leave two handlers subscribed.
			this.UninstallHooks( );

			this.dockArea = dockArea;
			manager = dockArea.Manager;

			this.SynchronizeDockAreaProperties( );


			// Subscribe to the SubObjectPropChange so we can notify the dock area that the location, size 
			// or any other properties have changed.
			//
			dockArea.SubObjectPropChanged += this.SubObjectPropChangeHandler;

			
			// Necessary for hook to work
			//
			InstallHooks( );
		}

		internal void SynchronizeDockAreaProperties( )
		{
			// Pane could be null if the underlying pane was closed. In that case the 
			// floating window container is just about to get destroyed.
			if ( null == dockArea )
				return;

			if ( this.IsDisposed )
				return;


			// Sets the bounds that includes both size and location.
			//
			this.SynchronizeBounds( true );

			// IsFloatingWindowVisible decides visibility. It is stored as showInTaskbar, but the
			// window keeps ShowInTaskbar false.
			bool showInTaskbar = Manager.IsFloatingWindowVisible( this );

			bool currentlyVisible = this.Visible;
			// Focus moves to the owner only when a visible window is about to hide while holding
			// the active pane. Otherwise, hiding it would leave no active window.
			bool setFocusToOwner = currentlyVisible && 
				!showInTaskbar // Only set focus to the owner if form is not going to appear in taskbar (i.e. the form is a utility window)
				&& null != Manager.ActivePane 
				&& null != this.DockAreaPane && this.DockAreaPane.Contains( Manager.ActivePane, true );

			// Assert for UIPermission only when calling owner's Activate method. We don't want
			// to assert in all cases because if the security for one of the panes is enabled then
			// we want to be able to deny creation of the floating window. We do want to allow 
			// activiting the owner in the current app domain irregardless.
			// We should only do it when the setFocusToOwner is true and the owner is activatable.
			// 
			if ( setFocusToOwner )
			{
				try
				{
					// The permission assert covers only this activation, so pane security can
					// still deny creating the window itself. A refused assert is swallowed and
					// activation is skipped.
					new UIPermission( UIPermissionWindow.AllWindows ).Assert( );

					if ( null != this.Owner && this.Owner.CanSelect )
						this.Owner.Activate( );
				}
				catch ( SecurityException )
				{
				}
			}

			Visible = showInTaskbar;

			// A window that was just shown is brought to the front so it does not appear behind
			// the owner.
			if ( showInTaskbar && !currentlyVisible )
				this.BringToFront( );

			// Enable or disable form based on Manager Enabled property
			Enabled = Manager.Enabled;
		}

		
		private void InitializeComponent()
		{
			// FloatingWindowContainer
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None;

			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.ControlBox = false;
			this.Name = "FloatingWindowContainer";

			this.ShowInTaskbar = false;
			this.Text = "";
		}
		
		/// <summary>
		/// Gets/Sets the cursor for the form
		/// </summary>
		public override Cursor Cursor
		{
			get
			{
                // Let the dock area cursor always override whether there is cursor set on the dock
                // manager or not.
                //
                if ( null != this.ControlUIElement )
                {
                    // A cursor from the element under the mouse overrides the manager's cursor.
                    // The manager's cursor overrides the form's own.
                    Cursor cursor = this.ControlUIElement.CurrentCursor;

                    if ( null != cursor )
                        return cursor;
                }

				if ( manager != null )
					return manager.Cursor;

				return base.Cursor;
			}
			set
			{
				base.Cursor = value;
			}
		}

		/// <summary>
		/// Overridden 'DisplayRectangle' property.
		/// </summary>
		public override System.Drawing.Rectangle DisplayRectangle
		{
			get
			{
				System.Drawing.Rectangle displaySize = base.DisplayRectangle;
				Size frameSize = this.FrameSize;
				// Inflating by a negative frame size shrinks the rectangle on all four sides,
				// which leaves room for the border this form draws itself.
				displaySize.Inflate( -frameSize.Width, -frameSize.Height );
				return displaySize;
			}
		}

		/// <summary>
		/// DockManager associated with the window
		/// </summary>
		public UltraDockManager Manager 
		{
			get
			{
				return manager;
			}
		}

		/// <summary>
		/// The dock panel "pane" that is displayed in this window
		/// </summary>
		public DockAreaPane DockAreaPane 
		{
			get
			{
				return dockArea;
			}
		}

		// Returns the docking area that is associated with this floating window.
		//
		internal WindowDockingArea DockingArea
		{
			get
			{
				return null == this.DockAreaPane ? null : this.DockAreaPane.Container;
			}
		}

		/// <summary>
		/// Gets the UIElement associated with this control. This is the control's
		/// Main UIElement - i.e. the UIElement that is the container for others
		/// and paints it entire client area. ( May be overridden by the control's implementation )
		/// </summary>
		/// <remarks>
		/// <p class="body">The Control's UIElement is created and initialized before any Drawing or Hit-testing is done on the control and represents the visual aspect of the control. 
		/// The UIElements along with their associated logical/functional layers provide a great deal of extensibility and control over all aspects of our controls look and functionality. 
		/// UIElements Internally keep track of state such as the element's rectangle, 
		/// Appearance, visibility,etc. and provide a convenient hierarchy that facilitates userinterface design (<B>NOTE:</B> We can add additional child elements to the control at run time as necessary); 
		/// In addition UIElements provide a facility that allows us to customize the Controls behavior and capabilities (See <a target='_blank' href="vbwiconuiguidelines.htm">Understanding UIElement Guidelines</a> for more on this).</p>
		/// </remarks>
		protected virtual Infragistics.Win.ControlUIElementBase ControlUIElement
		{
			get
			{
				if ( this.controlElement == null && this.Manager != null )
				{
					// The element is created lazily, only once a manager exists. Before
					// Initialize, this returns null, and callers check for that.
					this.controlElement = new FloatingWindowContainerUIElement( this, this.Manager );
				}

				return this.controlElement;
			}
		}

		/// <summary>
		/// SubObject Prop Change Handler
		/// </summary>
		protected Infragistics.Shared.SubObjectPropChangeEventHandler SubObjectPropChangeHandler
		{
			get
			{
				if ( null == this.subObjectPropChangeHandler )
					this.subObjectPropChangeHandler = new Infragistics.Shared.SubObjectPropChangeEventHandler( this.OnSubObjectPropChanged );

				return this.subObjectPropChangeHandler;
			}
		}

		private Size FrameSize
		{
			get
			{
				DockAreaPane currentPane = this.DockAreaPane;
				if ( null == currentPane )
					return Size.Empty;
				
				// The border thickness depends on whether the pane can be resized. It must be read
				// the same way each time, or frame-adjusted sizes will disagree.
				if ( currentPane.SettingsResolved.AllowResize == DefaultableBoolean.True )
					return System.Windows.Forms.SystemInformation.FrameBorderSize;
				else
					return System.Windows.Forms.SystemInformation.FixedFrameBorderSize;
			}
		}

		private void OnKeyHookMessage( object sender, KeyHookEventArgs e )
		{
			// we only need to listen for key down typed messages
			if ( e.EventType == KeyHookEventType.Down && null != this.ControlUIElement )
				this.ControlUIElement.ProcessKeyDown( this, e );
		}

		private void InstallHooks()
		{
			// Make sure it only gets called once
			//
			if ( this.hooksInstalled )
				return;

			// The keyboard hook is installed only in design mode. At run time, keys reach the
			// element through normal processing.
			if ( this.Manager == null || this.Manager.IsDesignMode == false )
			{
				return;
			}
			// The flag is set before AddHook, and UninstallHooks clears it, so add and remove
			// always stay paired.
			this.hooksInstalled = true;

			this.AddHook( );
		}

		private void AddHook()
		{
			KeyboardHookManager.KeyHook += new Infragistics.Win.KeyHookEventHandler(this.OnKeyHookMessage);
		}

		private void RemoveHook()
		{
			KeyboardHookManager.KeyHook -= new Infragistics.Win.KeyHookEventHandler(this.OnKeyHookMessage);
		}

		private void UninstallHooks()
		{
			// Make sure it only gets called once
			//
			if ( !this.hooksInstalled )
				return;

			this.hooksInstalled = false;

			this.RemoveHook( );
		}

		/// <summary>
		/// Called to paint the border.
		/// </summary>
		/// <param name="pe">Paint event properties.</param>
		/// <returns>Nothing.</returns>
		protected override void OnPaint( System.Windows.Forms.PaintEventArgs pe )
		{
			if ( null != this.ControlUIElement 
				&& null != manager
				// Don't paint if the manager is updating.
				//
				&& !manager.IsUpdating )
			{                
				// Layout is suspended during drawing so that element drawing cannot trigger a
				// relayout partway through a paint.
				this.SuspendLayout( );
				this.ControlUIElement.Draw( pe.Graphics, pe.ClipRectangle, !this.GetStyle( ControlStyles.DoubleBuffer ), manager.AlphaBlendMode );
				this.ResumeLayout( true );
			}

			base.OnPaint( pe );
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		/// <param name="disposing">true if disposing.</param>
		/// <returns>Nothing.</returns>
		protected override void Dispose( bool disposing )
		{

			if( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			// Hooks are released regardless of the disposing flag, since the static hook manager
			// would otherwise keep a reference to this form.
			this.UninstallHooks( );

			base.Dispose( disposing );
		}

		internal void EnsureCaptionIsVisible( )
		{
			PaneCaptionUIElement captionUIElem = this.GetMainCaptionElement( );

			if ( null == captionUIElem || null == captionUIElem.Control )
				return;

			// A Left of -10000 marks a control that has not been placed yet. Correcting its
			// position now would move the form based on a caption that is not on screen.
			if ( captionUIElem.Control.Left == -10000 )
			{
				// HACK: For now, just bail out because we want to avoid
				// situation where condition below moves the form to desired
				// position before the form has been opened and laid out
				//
				return;
			}
			
			Rectangle captionRect = captionUIElem.Control.RectangleToScreen( captionUIElem.Rect );
            
			if ( captionRect.IsEmpty )
				return;

            Rectangle workArea = UIElement.GetDeskTopWorkArea( captionRect );

			// If the caption is visible then we don't need to adjust the form's location.
			//
			if ( workArea.IntersectsWith( captionRect ) )
				return;

			Rectangle frmRect = this.Bounds;

			// Only one edge is corrected per call, checked top first. Top overflow takes priority
			// because it hides the caption bar.
			if ( captionRect.Top < workArea.Top )
			{
				this.Top = workArea.Top;
			}
			else if ( captionRect.Top >= workArea.Bottom )
			{
				// Bottom overflow moves the whole form up by its own height so its bottom aligns
				// with the work area.
				this.Top = workArea.Bottom - frmRect.Height;
			}
			else if ( captionRect.Left < workArea.Left )
			{
				this.Left = workArea.Left;
			}
			else if ( captionRect.Left >= workArea.Right )
			{
				this.Left = workArea.Right - frmRect.Width;
			}
		}

		private PaneCaptionUIElement GetMainCaptionElement( )
		{
			if ( null == this.DockAreaPane )
				return null;

			// First, check the containing control of the pane itself.
			//
			DockControlBase area = this.DockAreaPane.ContainingControl;

			PaneCaptionUIElement captionUIElem = this.GetCaptionElement( area );

			if ( null != captionUIElem )
				return captionUIElem;

			DockAreaPane areaPane = this.DockAreaPane;

			// Only the first child pane is examined. Every branch of the switch returns, so the
			// loop never advances past it.
			foreach ( DockablePaneBase pane in areaPane.Panes )
			{
				switch ( areaPane.ChildPaneStyle )
				{
					case ChildPaneStyle.TabGroup:
						DockablePaneBase selectedPane = areaPane.SelectedTabPane;

						return null == selectedPane 
							? null : this.GetCaptionElement( selectedPane.ContainingControl );

					case ChildPaneStyle.SlidingGroup:
						return null;

					default:
						if ( pane is DockableControlPane )
						{
							// Prevent DockableControlPanes that may exist within a TabGroupPane
							// but are actually owned by some other Dock Manager from being used
							// by this one.
							//
							if ( area.Contains( pane.ContainingControl ) == false)
								return null;    

							return this.GetCaptionElement( pane.ContainingControl );
						}
						else
							return null;
				}
			}

			return null;
		}

		private PaneCaptionUIElement GetCaptionElement( DockControlBase control )
		{
			if ( null == control )
				return null;

			Infragistics.Win.UIElement mainElement = ((Infragistics.Win.IUltraControlElement)control).MainUIElement;

			if ( null == mainElement )
				return null;
            
			// Child elements are rebuilt only when layout is not suspended, so the caption
			// rectangle is current. An empty rectangle is first filled from the client area so the
			// layout has something to measure.
			if ( !this.manager.IsLayoutSuspended && mainElement.ChildElementsDirty )
			{
                if ( mainElement.Rect.IsEmpty )
					mainElement.Rect = control.ClientRectangle;

				mainElement.VerifyChildElements( true );
			}

			return mainElement.GetDescendant( typeof( PaneCaptionUIElement ) ) as PaneCaptionUIElement;
		}

		/// <summary>
		/// Called when the location changes.
		/// </summary>
		/// <param name="e">Event properties</param>
		/// <returns>Nothing.</returns>
		protected override void OnLocationChanged( EventArgs e )
		{
			if ( this.DockAreaPane != null )
			{
				// The synchronizing flag breaks the loop where setting FloatingLocation raises
				// SubObjectPropChanged, which calls SynchronizeBounds, which moves the form and
				// lands back here.
				if ( ! this.synchronizing )
				{
					this.synchronizing = true;

					// Make sure the window is positioned not out of the screen and
					// that the caption is visible on the screen.
					this.EnsureCaptionIsVisible( );

					this.DockAreaPane.FloatingLocation = this.Location;

					this.synchronizing = false;
				}
				else if ( this.DockAreaPane.FloatingLocation == DockAreaPane.FloatingLocationDefault )
				{
					this.DockAreaPane.FloatingLocation = this.Location;
				}
			}

			base.OnLocationChanged( e );
		}

		private Size AddFrameSize( Size size )
		{
			Size frameSize = this.FrameSize;
			// The frame is counted twice per axis, once for each side. For example, a 200x100 pane
			// with a 4x4 frame gives 208x108. This must match the subtraction in OnSizeChanged, or
			// sizes drift each time they round-trip.
			size.Width += (frameSize.Width * 2);
			size.Height += (frameSize.Height * 2);

			return size;
		}

		private Size RemoveFrameSize( Size size )
		{
			Size frameSize = this.FrameSize;
			size.Width -= (frameSize.Width * 2);
			size.Height -= (frameSize.Height * 2);

			return size;
		}

		private Rectangle CalculateBounds( )
		{
			if ( null == this.DockAreaPane )
				return this.Bounds;

			Size sizeIncludingFrame = this.DockAreaPane.Size;
			sizeIncludingFrame = this.AddFrameSize( sizeIncludingFrame );

			return new Rectangle( this.Location, sizeIncludingFrame );
		}

		private void SynchronizeBounds( bool initialize )
		{
			if ( this.synchronizing )
				return;

			this.synchronizing = true;

			Point location = this.DockAreaPane.FloatingLocation;

			// If the pane has a floating location that has not been set, let windows
			// choose the default location
			//
			if ( initialize )
			{
				if ( location == DockAreaPane.FloatingLocationDefault )
					this.StartPosition = System.Windows.Forms.FormStartPosition.WindowsDefaultLocation;
				else
					this.StartPosition = System.Windows.Forms.FormStartPosition.Manual;
			}
            
			Size size = this.DockAreaPane.Size;
			size = this.AddFrameSize( size );

			bool locationChanged = location != this.Location;
			bool sizeChanged = this.Size != size;

			if ( locationChanged && sizeChanged )
			{
				Rectangle rect = new Rectangle( location, size );

				// A bordered form has Bounds larger than ClientRectangle, so the non-client extent
				// is added to keep the client area at the requested size. For example, a 4-pixel
				// border on each side adds 8 to both width and height.
				if ( this.Bounds != this.ClientRectangle )
				{
					rect.Width += this.Width - this.ClientSize.Width;
					rect.Height += this.Height - this.ClientSize.Height;
				}

                this.Bounds = rect;
			}
			else if ( locationChanged )
				this.Location = location;
			else if ( sizeChanged )
				this.ClientSize = size;

			// A move can push the caption off the work area, so it is pulled back. A resize alone
			// leaves the caption's top-left corner in place.
			if ( locationChanged )
				this.EnsureCaptionIsVisible( );

			this.synchronizing = false;
		}

		/// <summary>
		/// Called when the SubObjectPropChanged event is fired by the underlying pane.
		/// </summary>
		/// <param name="propChange"></param>
		protected virtual void OnSubObjectPropChanged( Infragistics.Shared.PropChangeInfo propChange )
		{
			this.SynchronizeDockAreaProperties( );
		}

		/// <summary>
		/// Called when the size of the window changes.
		/// </summary>
		/// <param name="e">Event properties.</param>
		/// <returns>Nothing.</returns>
		protected override void OnSizeChanged( EventArgs e )
		{
			base.OnSizeChanged( e );
			
			// The checks run after base.OnSizeChanged so the Resize event still fires, even though
			// the pane is not updated.
			if ( synchronizing || null == this.DockAreaPane )
				return;

			// Don't update the pane while the window is getting created.
			//
			if ( this.creatingHandle )
				return;

			Size frameSize = this.FrameSize;
			Size windowSize = this.Size;

			// Window size minus the frame on both sides gives the pane size. For example, a
			// 208x108 window with a 4x4 frame gives a 200x100 pane. The result is clamped at zero
			// because a tiny window could make it negative.
			windowSize.Width -= (frameSize.Width * 2);
			windowSize.Height -= (frameSize.Height * 2);

			if ( windowSize.Width < 0 )
				windowSize.Width = 0;

			if ( windowSize.Height < 0 )
				windowSize.Height = 0;

			this.DockAreaPane.Size = windowSize;
		}

		/// <summary>
		/// Overridden. Sets the bounds of the form so as WS_THICKFRAME style doesn't get applied.
		/// </summary>
		protected override void CreateHandle( )
		{
			// Bounds are computed before the handle exists so they can be reapplied in the finally
			// block; a native window created mid-layout may pick its own size and position.
			Rectangle r = this.CalculateBounds( );

			// The previous value is saved rather than cleared, because CreateHandle can run while
			// SynchronizeBounds already holds the flag.
			bool origSynchronizing = this.synchronizing;
			this.synchronizing = true;

			// Set the flag for the duration of this method. It's used for communication 
			// between OnLocationChanged and OnSizeChanged methods about when the window 
			// is getting created.
			//
			this.creatingHandle = true;

			try
			{
				this.SuspendLayout();
				base.CreateHandle();
				this.ResumeLayout( false );
			}
			finally
			{
				// Reapplying the bounds in the finally block restores the pane-driven size even if
				// base.CreateHandle throws, so the form never keeps a size Windows chose.
				this.Bounds = r;
				this.synchronizing = origSynchronizing;

				this.creatingHandle = false;
			}
		}

		/// <summary>
		/// Overridden. Raises the Activated event.
		/// </summary>
		/// <param name="e">The EventArgs that contains the event data.</param>
		protected override void OnActivated( EventArgs e )
		{
			base.OnActivated( e );

			if ( null != this.Manager )
				this.Manager.NotifyPossibleActivePaneChange( );

			// Make sure the activated window's caption is visible. It might have been
			// optionally moved by the windows inactive window dragging code.
			//
			this.EnsureCaptionIsVisible( );

			// Need to repaint the border when getting the focus.
			//
			if ( null != this.ControlUIElement )
				this.ControlUIElement.Invalidate( );
		}

		/// <summary>
		/// Overridden. Raises the Deactivate event.
		/// </summary>
		/// <param name="e">The EventArgs that contains the event data.</param>
		protected override void OnDeactivate( EventArgs e )
		{
			base.OnDeactivate (e);

			if ( null != this.Manager )
				this.Manager.NotifyPossibleActivePaneChange( );

			// Need to repaint the border when losing the focus.
			//
			if ( null != this.ControlUIElement )
				this.ControlUIElement.Invalidate( );
		}

		/// <summary>
		/// Overridden. Interprets mnemonics.
		/// </summary>
		/// <param name="keyData">One of the <see cref="System.Windows.Forms.Keys" /> values that represents the key to process.</param>
		/// <returns>Returns true if the character was processed, otherwise false.</returns>
		protected override bool ProcessDialogKey( System.Windows.Forms.Keys keyData )
		{
            // Alt+F4 closes the owner form instead of this floating window.
            //
            if ((int)keyData == (int)( Keys.Alt | Keys.F4 ) )					
			{
                if (this.Owner != null) 
					NativeWindowMethods.CloseForm(this.Owner);
				
				return true;
			}

			return base.ProcessDialogKey( keyData );
		}

		/// <summary>
		/// Overridden. Raises the HandleCreated event.
		/// </summary>
		/// <param name="e">The EventArgs that contains the event data.</param>
		protected override void OnHandleCreated( EventArgs e )
		{
			base.OnHandleCreated( e );

			if ( null != this.Manager )
				this.Manager.ResetTreeToolTips( this );
		}

		/// <summary>
		/// Indicates whether the container is running with full trust.
		/// </summary>
		protected virtual bool IsFullTrust
		{
			get
			{
				// The base class reports partial trust, and only the Ex subclass reports full
				// trust.
				return false;
			}
		}

		#endregion Methods 

		#region IUltraControlElement Implementation
		Infragistics.Win.ControlUIElementBase Infragistics.Win.IUltraControlElement.MainUIElement
		{
			get
			{
				return this.ControlUIElement;
			}
		}

		#endregion 

		#region IReceiveMouseMessage Implementation
		void IReceiveMouseMessage.MouseDown( System.Windows.Forms.MouseEventArgs e )
		{
			this.OnMouseDown( e );
		}

		void IReceiveMouseMessage.MouseMove( System.Windows.Forms.MouseEventArgs e )
		{
			this.OnMouseMove( e );
		}

		void IReceiveMouseMessage.MouseUp( System.Windows.Forms.MouseEventArgs e )
		{
			this.OnMouseUp( e );
		}

		void IReceiveMouseMessage.DoubleClick( System.Windows.Forms.MouseEventArgs e )
		{
			this.OnDoubleClick( EventArgs.Empty );
		}

		#endregion IReceiveMouseMessage Implementation
	}

	#region Class FloatingWindowContainerEx

	// Container used to differentiate between the partial trust and full trust cases.
	//
	internal class FloatingWindowContainerEx : FloatingWindowContainer
	{
		#region Constructor
		
		internal FloatingWindowContainerEx( ) : base( )
		{
		}

		#endregion Constructor

		#region IsFullTrust

		/// <summary>
		/// Overridden.
		/// </summary>
		protected override bool IsFullTrust
		{
			get
			{
				return true;
			}
		}

		#endregion IsFullTrust
	}

	#endregion Class FloatingWindowContainerEx
}
