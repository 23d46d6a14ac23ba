namespace Infragistics.Win.UltraWinDock
{
    using System;
	
    using System.CodeDom.Compiler;    
    using System.Windows.Forms;
	using System.Drawing;
	using System.Security;
	using System.Security.Permissions;
	using Infragistics.Win.UltraWinTabs;
	using Infragistics.Shared;
    using Infragistics.Win;
    using System.ComponentModel;

    using Infragistics.Win.UltraWinDock.Design;





    /// <summary>
    /// Control that displays an unpinned pane as a sliding flyout window.
    /// </summary>
    /// <seealso cref="Infragistics.Win.UltraWinDock.DockControlBase"/>
    /// <seealso cref="Infragistics.Win.UltraWinDock.UnpinnedTabArea"/>
    /// <seealso cref="Infragistics.Win.UltraWinDock.DockableControlPane"/>
	[DesignerAttribute(typeof(AutoHideContainerDesigner), typeof(System.ComponentModel.Design.IDesigner))]
    [ToolboxItem(false)]
    public partial class AutoHideControl : DockControlBase, IDockingArea
    {
        #region Private Variables
        /// <summary>
        /// Milliseconds between animation ticks; used as the animation timer interval.
        /// </summary>
        private int animationStepInterval;
        private AutoHideControlUIElement controlElement = null;
        private DockableControlPane currentFlyoutPane = null;
	    
		private UnpinnedTabArea tabArea = null;
        private DockStyle dockLocation = DockStyle.None;
        private System.Windows.Forms.Timer hideTimer = null;
        private System.Windows.Forms.Timer animationTimer = null;
        private FlyoutState state = FlyoutState.Hidden;

        private EventHandler tabAreaResizeHandler = null;
        private EventHandler animationTimerTickHandler = null;
        private EventHandler hideTimerTickHandler = null;

        private DockableControlPane hotTrackTabPane = null;
        // Time at which the mouse left the flyout window and its tab
        //   
        private DateTime mouseLeaveTime = DateTime.MaxValue;

        // Variables controlling the sliding animation
        private Size stepOffsetSize = Size.Empty;
        private int currentAnimationStep = 0;
        /// <summary>
        /// Steps count from firstStep (collapsed) to lastStep (fully open). A tick that reaches
        /// either end finishes the slide.
        /// </summary>
        private readonly int firstStep = 1;
        private int lastStep = 10;
        private Size flyoutSize = Size.Empty;
		
        // Support for honoring the active state of the flyout pane
        private bool checkActiveState = true;
        private Control previousActiveControl = null;
        /// <summary>
        /// Set when the hide timer starts, so the first tick does not read the unchanged active
        /// control as a change.
        /// </summary>
        private bool isFirstHideTick = false;   // Skips the active control check on the first hide timer tick.
		#endregion //Private Variables

        #region Constructor
		/// <summary>
		/// Base constructor for class AutoHideControl
		/// </summary>
		public AutoHideControl()
        {
            SetStyle(ControlStyles.Selectable, false);
        }
		#endregion // Constructor
        #region ControlUIElement
        /// <summary>
        /// Returns the currently cached interface element or creates a new
        /// one if there is not one available.
        /// </summary>
        protected override ControlUIElementBase ControlUIElement
        {
            get
            {
                // Created lazily and only when owned by an UltraDockManager; otherwise null is
                // returned.
                if (this.controlElement == null && Owner is UltraDockManager)
                    this.controlElement = new AutoHideControlUIElement(this, Owner as UltraDockManager);

                return this.controlElement;
            }
        }
        #endregion //ControlUIElement

        #region Properties
        private EventHandler TabAreaResizeHandler
        {
            get
            {
                // The delegate is cached so that the same instance can later be removed from the
                // events it was added to.
                if (this.tabAreaResizeHandler == null)
                    this.tabAreaResizeHandler = new EventHandler(this.OnTabAreaResize);

                return this.tabAreaResizeHandler;
            }
        }

        private EventHandler HideTimerTickHandler
        {
            get
            {
                if (this.hideTimerTickHandler == null)
                    this.hideTimerTickHandler = new EventHandler(this.OnHideTimerTick);

                return this.hideTimerTickHandler;
            }
        }

        private EventHandler AnimationTimerTickHandler
        {
            get
            {
                if (this.animationTimerTickHandler == null)
                    this.animationTimerTickHandler = new EventHandler(this.OnAnimationTimerTick);

                return this.animationTimerTickHandler;
            }
        }

        internal DockStyle DockLocation { get { return this.dockLocation; } }

        private UltraDockManager Manager { get { return Owner as UltraDockManager; }}

        internal bool IsVertical
        {
            get
            {
                switch (this.DockLocation)
                {
                    case DockStyle.Left:
                    case DockStyle.Right:
                        return true;
                    default:
                        return false;
                }
            }
        }

        internal DockableControlPane FlyoutPane { get { return this.currentFlyoutPane; } }

        internal UnpinnedTabArea TabArea { get { return this.tabArea; } }            

        internal FlyoutState State { get { return this.state; } }

        /// <summary>
        /// Tested against DisplayRectangle, so the splitter bar strip does not count as being over
        /// the flyout.
        /// </summary>
        private bool IsMouseOverControl
        {
            get
            {
                if (!this.Visible)
                    return false;

                if (this.IsDisposed || this.Disposing)
                    return false;                    
                
                Point mousePosition = Control.MousePosition;
                mousePosition = this.PointToClient(mousePosition);

                return this.DisplayRectangle.Contains(mousePosition);
            }
        }

        // This property is overridden to adjust the display rectangle by the width of the
        // splitter bar depending on where the unpinned tab area is docked.
        // 
        /// <summary>
        /// Overridden. Returns the bounds of the control that are considered display area.        
        /// </summary>
        /// <value>Returns the bounds of the control that are considered display area.</value>      
        public override System.Drawing.Rectangle DisplayRectangle
        {
            get
            {
                Rectangle displayRect = base.DisplayRectangle;
                UnpinnedTabArea ta = this.TabArea;
                // Without a tab area or manager there is no docked edge yet, so no splitter strip
                // is taken off.
                if ( null == ta || null == this.Manager )
                    return displayRect;

                int splitterBarWidth = this.Manager.SplitterBarWidth;

                // The splitter strip is taken off the edge that faces away from the tab area. For
                // example, docked Right with a splitter width of 4, a rectangle (0,0,200,300)
                // becomes (4,0,196,300).
                switch ( this.DockLocation )
                {
                    case DockStyle.Left:
                        displayRect.Width -= splitterBarWidth;
                        break;
                    case DockStyle.Right:
                        displayRect.X += splitterBarWidth;
                        displayRect.Width -= splitterBarWidth;
                        break;
                    case DockStyle.Top:
                        displayRect.Height -= splitterBarWidth;
                        break;
                    case DockStyle.Bottom:
                        displayRect.Height -= splitterBarWidth;
                        displayRect.Y += splitterBarWidth;
                        break;
                }

                return displayRect;
            }
        }

        private bool IsMouseOverTab 
        {
            get
            {
                // The hit test is the first choice. The hot tracked pane is used only when there
                // is no manager.
                if (this.Manager != null)
                {
                    // Use Control.MousePosition. Cannot use Control.Cursor in 
                    // Windows Vista.
                    //
                    UIElement element = Manager.ElementFromPoint(Control.MousePosition);
                    
                    if (element != null &&
                        element.GetAncestor(typeof(TabItemUIElement)) != null)
                    {
                        // Only a tab that belongs to the pane now shown counts; hovering another
                        // pane's tab does not keep this flyout open.
                        object context = element.GetContext(typeof(DockablePaneBase));
                        return context == this.currentFlyoutPane;
                    }

                    return false;
                }
                return this.currentFlyoutPane == this.hotTrackTabPane;
            }
        }

        private bool IsFlyoutPaneActive
        {
            get
            {
                return ( null != this.currentFlyoutPane && this.currentFlyoutPane.IsActive );
            }
        }

        // Encapsulate getting active control so that we can use a permission assert
        private Control CurrentActiveControl
        {
            get
            {
                try
                {
                    // The assert lets Form.ActiveForm be read when the caller is partly trusted.
                    // If it is denied, null is returned, which can make the active control look
                    // changed.
                    UIPermission permission = new UIPermission(UIPermissionWindow.AllWindows);
                    permission.Assert();

                    Form activeForm = Form.ActiveForm;
                    if (null != activeForm)
                        return activeForm.ActiveControl;
                }
                catch (SecurityException)
                {
                }

                return null;
            }
        }
		#endregion //Properties

        #region Dispose

        /// <summary>
        /// Releases the <b>AutoHideControl</b>.
        /// </summary>
        /// <param name="disposing"></param>
        protected override void Dispose(bool disposing)
        {
            // Timers are stopped first so that no Tick reaches the control while it is being
            // disposed.
            StopHideTimer();
            StopAnimationTimer();
            base.Dispose(disposing);
        }

		#endregion //Dispose		
        #region Event Handlers

		#region OnTabAreaResize

        private void OnTabAreaResize(object sender, System.EventArgs e)
        {
            this.SyncControlBounds();
        }

		#endregion //OnTabAreaResize

        #region SyncControlBounds

        internal void SyncControlBounds()
        {
            // The flyout width (Left/Right) or height (Top/Bottom) is kept as it is, and the other
            // side is stretched to fill the inner tab area. Left is also used for any other dock
            // value.
            Rectangle bounds = this.Manager.InnerUnpinnedTabAreaBounds;

            switch (this.DockLocation)
            {
                case DockStyle.Left:
                default:
                    this.Bounds = new Rectangle(bounds.X, bounds.Y, this.Size.Width, bounds.Height );
                    break;
                case DockStyle.Right:
                    this.Bounds = new Rectangle(bounds.Right - this.Size.Width,bounds.Y, this.Size.Width, bounds.Height);
                    break;
                case DockStyle.Top:
                    this.Bounds = new Rectangle(bounds.X, bounds.Y, bounds.Width, this.Size.Height);
                    break;
                case DockStyle.Bottom:
                    this.Bounds = new Rectangle(bounds.X, bounds.Bottom - this.Size.Height, bounds.Width, this.Size.Height );
                    break;
            }
        }

		#endregion //SyncControlBounds

        #region OnHideTimerTick
		private void OnHideTimerTick(object sender, System.EventArgs e)
        {
            // Optionally honor the FlyoutPane.Active property
            bool checkActiveStateNow = this.checkActiveState ? this.IsFlyoutPaneActive : false;
            // A change of the active control since the flyout opened means the user moved focus,
            // so from then on the pane's active state is honoured again.
            if (this.isFirstHideTick == false && this.checkActiveState == false && this.previousActiveControl != this.CurrentActiveControl)
            {
                this.checkActiveState = true;
                checkActiveStateNow = this.IsFlyoutPaneActive;
                this.previousActiveControl = this.CurrentActiveControl;
            }
            this.isFirstHideTick = false;

            switch (State)
            {
                case FlyoutState.Hidden:
                    StopHideTimer();
                    break;

                case FlyoutState.Closing:

                    // if we were closing and the user reentered the control then
                    // cancel the closing.
                    //
                    if (this.IsMouseOverTab || this.IsMouseOverControl || checkActiveStateNow )
                        this.state = FlyoutState.OpeningMouseHover;

                    break;

                case FlyoutState.OpeningMouseHover:

                    // if we were closing (because flyout is closing)
                    // and user moved off the control prior to the flyout
                    // closing, then resume closing instead.
                    if ( false == (this.IsMouseOverTab || this.IsMouseOverControl || checkActiveStateNow) )
                        this.state = FlyoutState.Closing;

                    break;

                case FlyoutState.Displayed:

                    // if the mouse is over the flyout window, tab or the flyout
                    // pane is active, then keep the flyout open.
                    //
                    if ( checkActiveStateNow || this.IsMouseOverTab || this.IsMouseOverControl )
                        break;

                    // take note of the time if the mouse is not under the control.
                    //
                    this.mouseLeaveTime = DateTime.Now;
                    this.state = FlyoutState.DisplayedPotentialHide;

                    // set the active control prior to beginning the auto hide delay
                    if (this.checkActiveState == false)
                        this.previousActiveControl = this.CurrentActiveControl;
                    break;

                case FlyoutState.DisplayedPotentialHide:

                    // Optionally honor the FlyoutPane.Active property
                    if (this.checkActiveState == false && this.previousActiveControl != this.CurrentActiveControl)
                    {
                        this.checkActiveState = true;
                        checkActiveStateNow = this.IsFlyoutPaneActive;
                    }

                    if (this.IsMouseOverTab || this.IsMouseOverControl || checkActiveStateNow)
                    {
                        this.state = FlyoutState.Displayed;
                    }
                    else if (this.Manager.DragManager.IsDragging || this.Capture)
                    {
                        // reset the state back to Displayed and keep the flyout open.
                        //
                        this.state = FlyoutState.Displayed;
                    }
                    else
                    {
                        // hide once the mouse has been away longer than the auto hide delay.
                        //
                        TimeSpan leaveTimeSpan = DateTime.Now.Subtract(this.mouseLeaveTime);

                        // A delay of 0 or less hides on the first tick in this state.
                        if (leaveTimeSpan.TotalMilliseconds >= this.Manager.AutoHideDelay)
                            this.HideFlyoutPane(this.Manager.AnimationEnabled);
                    }

                    break;

                case FlyoutState.Opening:

                    // do nothing and wait for the animation timer to complete the show.
                    //
                    break;

                default:
                    break;
            }
        }
		#endregion //OnHideTimerTick
        #region OnAnimationTimerTick
        private void OnAnimationTimerTick(object sender, System.EventArgs e)
        {
            // The slide is paused while dragging; the timer keeps running and the step resumes
            // once the drag ends.
            if (this.Manager.DragManager.IsDragging)
                return;

            Size stepOffset = this.stepOffsetSize;
            int direction = 1;

            // if the flyout is hiding, then negate the amount the flyout is sized
            // by so that it shrinks.
            //
            switch (this.State)
            {
                case FlyoutState.Closing:
                case FlyoutState.ForceClosing:
                    stepOffset.Width *= -1;
                    stepOffset.Height *= -1;
                    direction = -1;
                    break;
                case FlyoutState.Opening:
                case FlyoutState.OpeningMouseHover:
                    break;
                case FlyoutState.Displayed:
                case FlyoutState.DisplayedPotentialHide:
                // A displayed or hidden state means nothing is moving, so a leftover animation
                // timer is stopped.
                default:
                    this.StopAnimationTimer();
                    return;
            }

            Rectangle bounds = this.Bounds;

            // size the flyout window until it reaches its correct width
            //
            switch (this.DockLocation)
            {
                // For Right and Bottom the origin moves against the growth, so the edge next to
                // the tab area stays fixed while the far edge slides.
                case DockStyle.Left:
                    bounds.Width += stepOffset.Width;
                    break;
                case DockStyle.Right:
                    bounds.Width += stepOffset.Width;
                    bounds.X -= stepOffset.Width;
                    break;
                case DockStyle.Top:
                    bounds.Height += stepOffset.Height;
                    break;
                case DockStyle.Bottom:
                    bounds.Height += stepOffset.Height;
                    bounds.Y -= stepOffset.Height;
                    break;
            }

            // A step counts 1 up while opening and 1 down while closing; reaching either end ends
            // the slide in full.
            this.currentAnimationStep += direction;

            // If we've reached the end of hiding, then hide the control
            // Otherwise, ensure the visibility and show the window
            //
            if (this.currentAnimationStep <= firstStep)
            {
                // Closing ends here at firstStep. The step is not applied, and the flyout is
                // hidden and unhooked.
                HideFlyoutImmediately();
            }
            else if (this.currentAnimationStep >= this.lastStep)
            {
                // The last step snaps to the exact stored flyoutSize, so rounding in the step size
                // does not leave a gap.
                ShowFlyoutImmediately();
                StopAnimationTimer();
            }
            else
            {
                // Brought to front on every step so that sibling controls do not cover the sliding
                // window.
                this.BringToFront();
                this.Visible = true;
                this.Bounds = bounds;
            }
        }
        #endregion //OnAnimationTimerTick
        #endregion //Event Handlers
        #region Create Timers
        private void StartHideTimer()
        {
            // At most one hide timer exists; a second start keeps the one already running.
            if (this.hideTimer != null)
                return;

            // OnHideTimerTick handles the actual closing
            this.isFirstHideTick = true;
            this.hideTimer = Utilities.CreateTimer();
            int delay = this.Manager.AutoHideDelay;
            // A timer interval has to be positive, so a delay of 0 or less is raised to 1 ms and
            // ticks as fast as it can.
            this.hideTimer.Interval = delay <= 0 ? 1 : delay;
            this.hideTimer.Tick += this.HideTimerTickHandler;
            this.hideTimer.Start();
        }

        private void StopHideTimer()
        {
            if (this.hideTimer == null)
                return;

            this.hideTimer.Stop();
            this.hideTimer.Tick -= this.HideTimerTickHandler;
            this.hideTimer.Dispose();
            this.hideTimer = null;
        }

        /// <summary>
        /// Does nothing if an animation timer already exists, so the slide goes on from the current
        /// step at the same interval.
        /// </summary>
        private void StartAnimationTimer()
        {
            if (this.animationTimer != null)
                return;

            // OnAnimationTimerTick handles the animation
            this.animationTimer = Utilities.CreateTimer();
            this.animationTimer.Interval = this.animationStepInterval;
            this.animationTimer.Tick += this.AnimationTimerTickHandler;
            this.animationTimer.Start();
        }

        private void StopAnimationTimer()
        {
            if (this.animationTimer == null)
                return;

            this.animationTimer.Stop();
            this.animationTimer.Tick -= this.AnimationTimerTickHandler;
            this.animationTimer.Dispose();
            this.animationTimer = null;
        }
        #endregion //Create Timers

        internal bool IsPaneDisplayed(DockableControlPane pane)
        {
            return pane == this.currentFlyoutPane;
        }

		/// <summary>
		/// Notifies the <see cref="Infragistics.Win.UltraWinDock.AutoHideControl"/> of a Mouse event occurring over a tab associated with a flyout window.
		/// </summary>
		/// <param name="pane">The <see cref="Infragistics.Win.UltraWinDock.DockableControlPane"/> associated with the MouseEnter event.</param>
		internal void MouseEnterAutoHideTab(DockableControlPane pane)
        {
            this.hotTrackTabPane = pane;
        }

        internal void MouseLeaveAutoHideTab(DockableControlPane pane)
        {
            this.hotTrackTabPane = null;
        }

        /// <summary>
        /// Hides the flyout when the displayed pane has been closed.
        /// </summary>
        /// <param name="propChange"></param>
        protected override void OnSubObjectPropChanged(PropChangeInfo propChange)
        {
            // Any change to a property of the shown pane is checked against Closed, so closing the
            // pane hides its flyout at once.
            if (this.currentFlyoutPane.Closed)
                this.HideFlyoutPane(false);
        }

        internal void ShowFlyoutPane( DockableControlPane pane, UnpinnedTabArea tabArea, bool slide, DefaultableBoolean honorActiveState )
        {
			//we only want to show if the passed in pane is not currently showing
			//
			if (this.IsPaneDisplayed(pane))
                return;

            // Any other flyout is hidden without sliding before the new one is shown; only one
            // pane is flown out at a time.
            this.HideFlyoutPane(false);

            if (pane == null)
                return;

            // Fire a BeforeShowFlyout event just before the flyout begins
            // its sizing calculations.
            //
            if (pane != null)
            {
                CancelableControlPaneEventArgs e = new CancelableControlPaneEventArgs(pane);
                this.Manager.FireEvent(DockManagerEventIds.BeforeShowFlyout, e);

                // A cancelled BeforeShowFlyout leaves the flyout hidden, because the previous one
                // has already gone.
                if (e.Cancel)
                    return;
            }

            // Default: the active state is honoured only for an unpinned pane that is not yet
            // active. An explicit True or False from the caller overrides this.
            this.checkActiveState = pane.IsUnpinned && !pane.IsActive;
            switch (honorActiveState)
            {
                case DefaultableBoolean.False:
                    this.checkActiveState = false;
                    break;
                case DefaultableBoolean.True:
                    this.checkActiveState = true;
                    break;
            }

            // Initial previous active control will support honoring flyout active state
            this.previousActiveControl = this.CurrentActiveControl;

			this.state = FlyoutState.Opening;
			this.tabArea = tabArea;
			this.currentFlyoutPane = pane;
			this.dockLocation = ((Control)tabArea).Dock;

			// hook the unpinned tab area locationchange/resize
			//
            TabManagerBase tabInfo = Manager.GetOwningTabInfo(pane);

			// A pane with no owning tab manager cannot be shown, so the state set above is cleared
			// again.
			if (null == tabInfo)
			{
				this.HideFlyoutImmediately();

				return;
			}

			tabInfo.SelectedTabItem = pane;
			tabInfo.Dirty( true, false, true );

            // Follows the tab area's moves and resizes so the flyout stays against it; the same
            // handler is removed in HideFlyoutImmediately.
            tabArea.Resize	   += this.TabAreaResizeHandler;
            tabArea.LocationChanged	+= this.TabAreaResizeHandler;

			pane.SubObjectPropChanged += this.SubObjectPropChangeHandler;

			Size targetSize = pane.FlyoutSize;

			//if the flyout is docked to the left or right, the width is
			//what we need to adjust, otherwise, it is the height
			//
			bool fUpDown = this.IsVertical;

            int splitterBarWidth = this.Manager.SplitterBarWidth;

			// A negative flyout size means none was stored, so the pane's docked display size is
			// used along the axis that slides.
			if (fUpDown && targetSize.Width < 0)
			{
				targetSize.Width = pane.DisplaySize.Width;
			}
			else if (!fUpDown && targetSize.Height < 0)
			{
				targetSize.Height = pane.DisplaySize.Height;
			}

            Rectangle ta = this.Manager.InnerUnpinnedTabAreaBounds;

			// The axis that does not slide always spans the whole inner tab area.
			if (fUpDown)
				targetSize.Height = ta.Height;
			else
				targetSize.Width = ta.Width;

            // Only adjust the size by the splitter bar width. The base Manager already
            // reflects the area taken by the unpinned area itself.
            //
            if (fUpDown && targetSize.Width > ta.Width - splitterBarWidth)
                targetSize.Width = ta.Width - splitterBarWidth;
            else if (!fUpDown && targetSize.Height > ta.Height - splitterBarWidth)
                targetSize.Height = ta.Height - splitterBarWidth;

			//stash away the target size
			//
			this.flyoutSize = targetSize;

			//overcome WmPaint bug that doesn't allow a visible control's size
			//to be set to zero.
			//
			this.Size = Size.Empty;

			this.SyncControlBounds();

            // The splitter width is added back after the cap, because the control's bounds include
            // the splitter strip that DisplayRectangle removes.
            if (fUpDown)
                this.flyoutSize.Width += splitterBarWidth;
            else
                this.flyoutSize.Height += splitterBarWidth;

            this.PrepareAnimationInfo();

            //begin animation
            //
            this.currentAnimationStep = this.firstStep;

            pane.Container.Visible = true;

			if (slide)
			{
				// begin by setting visible while preserving size.
				//
				this.Visible = true;
				this.StartAnimationTimer();
			}
			else
			{
				// Without sliding, the flyout is shown at full size at once. The hide timer still
				// starts, so auto hide works either way.
				this.ShowFlyoutImmediately();
			}

            this.StartHideTimer();
        }

        private void ShowFlyoutImmediately()
        {
            this.state = FlyoutState.Displayed;

			// Docking the pane container to Fill lets it follow later resizes made with the
			// splitter.
			if (this.currentFlyoutPane != null)
				this.currentFlyoutPane.Container.Dock = DockStyle.Fill;

			this.Size = this.flyoutSize;
			this.SyncControlBounds();
			this.Visible = true;
			this.BringToFront();
        }

        internal void HideFlyoutPane(bool slide)
        {
            this.HideFlyoutPane(slide, false);
        }

        internal void HideFlyoutPane( bool slide, bool force )
        {
            // With no pane shown there is nothing to animate, so the control is only reset.
            if (!slide ||
                this.currentFlyoutPane == null)
            {
                this.HideFlyoutImmediately();
                return;
            }

            this.PrepareAnimationInfo();

            if ( force )
                this.state = FlyoutState.ForceClosing;
            else
            {
                this.state = FlyoutState.Closing;
            }

            // Closing counts down from lastStep; the tick that reaches firstStep hides the flyout.
            this.currentAnimationStep = this.lastStep;

            this.StartAnimationTimer();
            return;
        }

        internal void HideFlyoutImmediately()
        {
			// Kept in locals first, because the fields are cleared before the pane and tab area
			// are unhooked.
			DockableControlPane pane = this.currentFlyoutPane;
            UnpinnedTabArea tabArea = this.TabArea;

            this.state = FlyoutState.Hidden;
            this.StopAnimationTimer();	
            this.StopHideTimer();
            this.Visible = false;
            this.currentFlyoutPane = null;

			if (pane != null)
			{
				pane.SubObjectPropChanged -= this.SubObjectPropChangeHandler;

				// The pane's container is reset only while this control still holds it, so a pane
				// that has been moved elsewhere is left alone.
				if (this.Contains(pane.Container))
				{
					pane.Container.Dock = DockStyle.None;
					pane.Container.Visible = false;
					pane.HideControls();
				}
			}

			this.tabArea = null;

			//unhook all the eventhandlers
			//
			if (tabArea != null)
			{
				tabArea.Resize			-= this.TabAreaResizeHandler;
				tabArea.LocationChanged	-= this.TabAreaResizeHandler;
			}

            // Fire a AfterHideFlyout event just after the animation is complete.
            //
            if (pane != null)
            {
                ControlPaneEventArgs e = new ControlPaneEventArgs(pane);
                this.Manager.FireEvent(DockManagerEventIds.AfterHideFlyout, e);
            }
        }

        /// <summary>
        /// Overriden to keep the size in sync
        /// </summary>
        /// <param name="e"></param>
        protected override void  OnSizeChanged(EventArgs e)
        {
            // A resize while displayed (for example by dragging the splitter) is stored back into
            // the pane's FlyoutSize, so the next show uses it. Any pending hide goes back to
            // Displayed.
            if (this.State == FlyoutState.Displayed || this.State == FlyoutState.DisplayedPotentialHide)
            {
                this.state = FlyoutState.Displayed;
                if (this.FlyoutPane != null)
                {
                    Size size = this.FlyoutPane.FlyoutSize;
                    if (this.IsVertical)
                        size.Width = this.DisplayRectangle.Width;
                    else
                        size.Height = this.DisplayRectangle.Height;

                    this.FlyoutPane.FlyoutSize = size;
                    this.flyoutSize = this.Size;
                }
            }

            base.OnSizeChanged (e);
        }

        /// <summary>
        /// Puts the fields back to their starting values without stopping timers or unhooking
        /// events.
        /// </summary>
        internal void Reset()
        {
            this.currentFlyoutPane = null;
            this.state = FlyoutState.Hidden;
            this.hotTrackTabPane = null;
            this.mouseLeaveTime = DateTime.MaxValue;
            this.stepOffsetSize = Size.Empty;
            this.currentAnimationStep = 0;
            this.lastStep = 10;
            this.flyoutSize = Size.Empty;
            this.animationStepInterval = 0;
            this.checkActiveState = true;
            this.previousActiveControl = null;
            this.isFirstHideTick = false;	
        }

        #region IDockingArea Members


        int IDockingArea.PriorityLevel
        {
            get 
            {
                // AutoHideControls will never participate in priority management
                return 0;
            }
        }

        #endregion
    }
}
