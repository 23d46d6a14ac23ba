/*
 * Shared base for the dock controls that sends mouse, key, focus, click and drag-drop input to the
 * owning dock manager's drag manager while a drag is pending or running. PotentialStartDrag stores
 * the drag manager, makes the control selectable and asks the dock manager to focus it. StartDrag
 * then captures the mouse through the control's UI element, and EndDrag releases that capture and
 * makes the control non-selectable again. IsInDrag, read from the owner's drag manager, decides
 * whether each override forwards its input. It also keeps the control visible during a drag. The
 * explicit interface members feed externally delivered mouse and key messages through the same
 * overrides.
 */
namespace Infragistics.Win.UltraWinDock
{
	using System;
	
	using System.CodeDom.Compiler;
	
	using System.Windows.Forms;
    using Infragistics.Shared;
    using Infragistics.Win;
    using Infragistics.Win.UltraWinTabs;

    using Infragistics.Win.UltraWinDock.Design;





    /// <summary>
    /// Base class for the AutoHideControl and ContainerBase classes.
    /// </summary>
    /// <remarks>
    /// <seealso cref="Infragistics.Win.UltraWinDock.AutoHideControl"/>
    /// </remarks>
    public abstract class DockControlBase : ManagedContainerControlBase, IReceiveMouseMessage, IReceiveKeyMessage
    {
		#region Private Members

        /// <summary>
        /// Set by PotentialStartDrag and cleared by EndDrag or when that setup throws; IsInDrag
        /// reads the owner's drag manager rather than this field.
        /// </summary>
        private DragManager dragManager = null;
        /// <summary>
        /// True only after StartDrag actually obtained mouse capture, so EndDrag terminates capture
        /// only when it was taken.
        /// </summary>
        private bool dragStarted = false;

		#endregion //Private Members
        #region Constructor
        /// <summary>
        /// Base constructor for class DockControlBase
        /// </summary>
        protected DockControlBase()
        {
            // Starts non-selectable; the control becomes selectable only between
            // PotentialStartDrag and EndDrag.
            SetStyle(ControlStyles.Selectable, false);
        }
		#endregion //Constructor

        #region Drag Management
        /// <summary>
        /// Returns true once the drag manager is stored. In design mode it returns before styles or
        /// focus are touched. Any exception clears the stored manager and yields false.
        /// </summary>
        internal bool PotentialStartDrag(DragManager dragManager)
        {
            try
            {
                this.dragManager = dragManager;
                // Do not change these properties in design mode
                if (DockManager.IsDesignMode)
                    return true;

                // The selectable style is set and pushed to the window with UpdateStyles before
                // focus is requested, so the control can take focus and receive key messages that
                // OnKeyDown forwards to the drag manager.
                SetStyle(ControlStyles.Selectable, true);
                UpdateStyles();
                UltraDockManager.Focus(this);
                return true;
            }
            catch
            {
                this.dragManager = null;
                return false;
            }
        }

        /// <summary>
        /// Capture is posted with BeginInvoke, so it runs after the current message has been
        /// processed rather than inside it.
        /// </summary>
        internal void DelayedMouseCapture()
        {
            BeginInvoke(new MethodInvoker(this.InternalCapture));
        }

        /// <summary>
        /// Rechecks IsInDrag because the drag may have been cancelled or finished between posting
        /// and running; no capture is taken in that case.
        /// </summary>
        private void InternalCapture()
        {
            if (IsInDrag)
            {
                this.ControlUIElement.CaptureMouseForElement(this.ControlUIElement);
            }
        }

        /// <summary>
        /// Success is judged by Control.Capture after the capture request, not by the call itself,
        /// and the result is remembered for EndDrag; an exception returns false.
        /// </summary>
        internal bool StartDrag()
        {
            try
            {
                this.ControlUIElement.CaptureMouseForElement(this.ControlUIElement);
                dragStarted = this.Capture;
                return dragStarted;
            }
            catch
            {
                return false;
            }
        }

        /// <summary>
        /// Undoes PotentialStartDrag and StartDrag; every exception is swallowed so cleanup never
        /// throws to the caller.
        /// </summary>
        internal void EndDrag()
        {
            try
            {
                dragManager = null;
                if (dragStarted )
                    ControlUIElement.TerminateCapture();
                dragStarted = false;
                // Do not chagne these properties in design mode
                if (DockManager.IsDesignMode == false)
                {
                    // Skipped in design mode, matching PotentialStartDrag, which never made the
                    // control selectable there.
                    SetStyle(ControlStyles.Selectable, false);
                    UpdateStyles();
                }
            }
            catch
            {
            }
        }

		        /// <summary>
		        /// A pending drag counts as well as an active one; false when there is no dock
		        /// manager or no drag manager.
		        /// </summary>
		        private bool IsInDrag
        {
            get
            {
                DragManager dm = DragManager;
                return dm != null && (dm.IsDragPending || dm.IsDragging);
            }
        }
        #endregion //Drag Management
        #region Dock Manager
                /// <summary>
                /// Null whenever Owner is not an UltraDockManager, which is why the handlers below
                /// test it before use.
                /// </summary>
                private UltraDockManager DockManager
        {
            get
            {
                return Owner as UltraDockManager;
            }
        }
        #endregion //Dock Manager
        #region DragManager
        private DragManager DragManager
        {
            get
            {
                if (DockManager != null)
                    return DockManager.DragManager;
                else
                    return null;
            }
        }
        #endregion //DragManager
        #region OnKeyDown
        /// <summary>
        /// Overrides base class method
        /// </summary>
        /// <remarks>
        /// </remarks>
        /// <param name="e">KeyEventArgs</param>
        protected override void OnKeyDown(KeyEventArgs e)
        {
            // The drag manager sees the key first; if it marks the event handled, the base handler
            // and its KeyDown event are skipped.
            if (IsInDrag)
                DragManager.KeyDown(e);
            if (e.Handled)
                return;

            base.OnKeyDown(e);
        }
        #endregion //OnKeyDown
        #region OnKeyUp
        /// <summary>
        /// Overrides base class method
        /// </summary>
        /// <remarks>
        /// </remarks>
        /// <param name="e">KeyEventArgs</param>
        protected override void OnKeyUp(KeyEventArgs e)
        {
            // Same order as OnKeyDown: the drag manager can consume the key-up before the base
            // handler runs.
            if (IsInDrag)
                DragManager.KeyUp(e);
            if (e.Handled)
                return;

            base.OnKeyUp(e);
        }

		#endregion //OnKeyUp
        #region OnLostFocus
        /// <summary>
        /// On Lost Focus
        /// </summary>
        /// <param name="e"></param>
        protected override void OnLostFocus(EventArgs e)
        {
            // No need to use the drag manager in design mode
            if (IsInDrag && DockManager.IsDesignMode == false)
                DragManager.LostFocus(e);

            base.OnLostFocus(e);
        }
		#endregion //OnLostFocus
        #region OnMouseDown
        /// <summary>
        /// Overrides base class method
        /// </summary>
        /// <remarks>
        /// </remarks>
        /// <param name="e">MouseEventArgs</param>
        protected override void OnMouseDown(MouseEventArgs e)
        {
            // Unlike move and up, mouse-down reaches the drag manager before the base handler
            // raises MouseDown.
            if (IsInDrag)
                DragManager.MouseDown(e);

            base.OnMouseDown(e);
            // A drag still pending while the left button is no longer down means the release was
            // never delivered here, so the drag is cancelled; whether this control has focus is
            // passed along.
            DragManager dm = DragManager;

            // This makes sure that stranded drag loops are terminated.
            if (dm != null && dm.IsDragPending && 0 == (uint)(Control.MouseButtons & MouseButtons.Left))
                dm.CancelDrag(this.Focused);
        }
        #endregion //OnMouseDown
        #region OnMouseMove
        /// <summary>
        /// Overrides base class method
        /// </summary>
        /// <remarks>
        /// </remarks>
        /// <param name="e">MouseEventArgs</param>
        protected override void OnMouseMove(MouseEventArgs e)
        {
            // The base MouseMove event is raised before the drag manager processes the move.
            base.OnMouseMove(e);
            
            if (IsInDrag)
                DragManager.MouseMove(e);
        }
        #endregion //OnMouseMove
        #region OnMouseUp
        /// <summary>
        /// Overrides base class method
        /// </summary>
        /// <remarks>
        /// </remarks>
        /// <param name="e">MouseEventArgs</param>
        protected override void OnMouseUp(MouseEventArgs e)
        {
            // Listeners see MouseUp before the drag manager ends or cancels the drag.
            base.OnMouseUp(e);
            
            if (IsInDrag)
                DragManager.MouseUp(e);
        }
        #endregion //OnMouseUp
        #region SetVisibleCore

        /// <summary>
        /// SetVisibleCore
        /// </summary>
        /// <param name="value"></param>
        protected override void SetVisibleCore(bool value)
        {
            // Captured before the base call, since Visible changes afterwards. It reflects the
            // requested value, so a hide asked for during a drag still counts as changing.
            bool valueChanging = value != Visible;

            // While a drag is pending or running the control is forced visible whatever value is
            // requested.
            if (IsInDrag)
                base.SetVisibleCore(true);
            else
                base.SetVisibleCore(value);

            if (valueChanging &&
                DockManager != null)
            {
                // The dock manager re-verifies its fill pane after any requested visibility
                // change; passing false is left as the caller chose.
                DockManager.VerifyFillPane(false);
            }
        }

		#endregion //SetVisibleCore
        #region OnGotFocus
        /// <summary>
        /// OnGotFocus
        /// </summary>
        /// <param name="e"></param>
        protected override void OnGotFocus(EventArgs e)
        {
            base.OnGotFocus (e);
        }
		#endregion //OnGotFocus
        #region OnClick
        /// <summary>
        /// Overrides base class
        /// </summary>
        /// <param name="e">EventArgs</param>
        protected override void OnClick(EventArgs e)
        {
            // A click during a drag is reported to the drag manager before the base Click event.
            if (IsInDrag)
                DragManager.Click();

            base.OnClick(e);
        }
        #endregion //OnClick
        #region OnDoubleClick
        /// <summary>
        /// Overrides base class
        /// </summary>
        /// <param name="e">EventArgs</param>
        protected override void OnDoubleClick(EventArgs e)
        {
            base.OnDoubleClick(e);
        }
        #endregion //OnDoubleClick
        #region ProcessTabKey
        /// <summary>
        /// Overrides base class method
        ///</summary>
        ///<remarks>
        ///
        ///</remarks>
        ///<param name="forward"></param>
        ///<returns></returns>
        protected override bool ProcessTabKey(bool forward)
        {
            // Disallow tabbing.
            //
            return false;
        }
        #endregion //ProcessTabKey
        #region ProcessMnemonic
        /// <summary>
        /// Overrides the default behavior to allow activation of tabs.
        /// </summary>
        /// <param name="charCode"></param>
        /// <returns></returns>
        protected override bool ProcessMnemonic(char charCode)
        {
            // Mnemonics go to the dock manager, with this control as the source, so it can
            // activate tabs; the base handling is used only when there is no dock manager.
            if (DockManager != null)
                return DockManager.ProcessMnemonic(charCode, this);
            else
                return base.ProcessMnemonic(charCode);
        }
        #endregion //ProcessMnemonic
        #region OnDragOver
        /// <summary>
        /// Overrides base class method
        /// </summary>
        /// <remarks>
        /// </remarks>
        /// <param name="drgevent">DragEventArgs</param>
        protected override void OnDragOver(DragEventArgs drgevent)
        {
            // Each OLE drag-drop override tags the event with its action and hands it to the dock
            // manager before the base event is raised.
            if (DockManager != null)
                DockManager.ProcessDragDropAction(this, drgevent, DragDropAction.DragOver);

            base.OnDragOver(drgevent);
        }
        #endregion //OnDragOver
        #region OnDragEnter
        /// <summary>
        /// Overrides base class method
        /// </summary>
        /// <remarks>
        /// </remarks>
        /// <param name="drgevent">DragEventArgs</param>
        protected override void OnDragEnter(DragEventArgs drgevent)
        {
            if (DockManager != null)
                DockManager.ProcessDragDropAction(this, drgevent, DragDropAction.DragEnter);

            base.OnDragEnter(drgevent);
        }
        #endregion //OnDragEnter
        #region OnDragLeave
        /// <summary>
        /// Overrides base class method
        /// </summary>
        /// <remarks>
        /// </remarks>
        /// <param name="e">EventArgs</param>
        protected override void OnDragLeave(EventArgs e)
        {
            // DragLeave carries no DragEventArgs, so null is passed as the event data.
            if (DockManager != null)
                DockManager.ProcessDragDropAction(this, null, DragDropAction.DragLeave);

            base.OnDragLeave(e);
        }
        #endregion //OnDragLeave
        #region OnDragDrop
        /// <summary>
        /// Overrides base class method
        /// </summary>
        /// <remarks>
        /// </remarks>
        /// <param name="drgevent">DragEventArgs</param>
        protected override void OnDragDrop(DragEventArgs drgevent)
        {
            if (DockManager != null)
                DockManager.ProcessDragDropAction(this, drgevent, DragDropAction.DragDrop);

            base.OnDragDrop(drgevent);
        }
        #endregion //OnDragDrop

		#region OwnerChanged

        /// <summary>
        /// Invoked when the owner property is changed.
        /// </summary>
        protected override void OwnerChanged()
        {
            // ContainerControl style is on only while owned by a dock manager in design mode and
            // is cleared otherwise; UpdateStyles applies the change to the handle.
            this.SetStyle(ControlStyles.ContainerControl, this.DockManager != null && this.DockManager.IsDesignMode);

            this.UpdateStyles();
        }

		#endregion // OwnerChanged 

        #region Interface IReceiveMouseMessage
		/// <summary>
		/// Routes messages delivered from outside into the protected overrides, so they pass
		/// through the same drag checks as native input.
		/// </summary>
		void IReceiveMouseMessage.MouseDown( MouseEventArgs e )
        {
            this.OnMouseDown(e);
        }
        void IReceiveMouseMessage.MouseMove( MouseEventArgs e )
        {
            this.OnMouseMove(e);
        }
        void IReceiveMouseMessage.MouseUp( MouseEventArgs e)
        {
            this.OnMouseUp(e);
        }
        /// <summary>
        /// The mouse arguments are dropped; OnDoubleClick receives EventArgs.Empty.
        /// </summary>
        void IReceiveMouseMessage.DoubleClick( MouseEventArgs e)
        {
            this.OnDoubleClick(EventArgs.Empty);
        }
        #endregion Interface IReceiveMouseMessage
        #region Interface IReceiveKeyMessage
		/// <summary>
		/// Key messages delivered this way also reach the drag manager first through OnKeyDown and
		/// OnKeyUp.
		/// </summary>
		void IReceiveKeyMessage.KeyDown( KeyEventArgs e )
        {
            this.OnKeyDown(e);
        }
        void IReceiveKeyMessage.KeyUp( KeyEventArgs e)
        {
            this.OnKeyUp(e);
        }
		#endregion Interface IReceiveKeyMessage
    }
}
