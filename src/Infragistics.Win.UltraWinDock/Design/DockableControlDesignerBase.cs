using System;
using System.Text;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using System.Drawing;
using System.Drawing.Design;
using System.Design;

using Infragistics.Shared;
using Infragistics.Win;

namespace Infragistics.Win.UltraWinDock.Design
{
	/// <summary>
	/// Base designer for controls that hook WM_KEYDOWN messages.
	/// </summary>
	public abstract class DockableControlDesignerBase : ParentControlDesigner
	{
		#region Member Variables

		/// <summary>
		/// True from a hit test that claimed a point until the next drag begin or end. Drag moves
		/// are forwarded to the control only while it is set.
		/// </summary>
		bool inDrag = false;
		/// <summary>
		/// Keeps the handler on the static KeyHook event attached at most once. Hit tests repeat,
		/// and each extra subscription would forward every key again.
		/// </summary>
		bool hooksInstalled = false;

		#endregion // Member Variables

		#region Constructor

		/// <summary>
		/// Initializes a new instance of <see cref="DockableControlDesignerBase"/>.
		/// </summary>
		protected DockableControlDesignerBase()
		{
		}

		#endregion // Constructor

		#region Base Overrides

		/// <summary>
		/// Performs a hit test on the specified 'point' parameter coordinates and determines whether or not the
		/// current control should perform the hit test.
		/// </summary>
		/// <param name="point">The point to hit test.</param>
		/// <returns>True if the designer should perform the hit test, otherwise false.</returns>
		protected override bool GetHitTest(Point point)
		{
			// Inherited controls always get the base hit test, so their splitters are never
			// claimed by this designer.
			if( this.Inherited == false )
			{
				IUltraControlElement ultraControl = this.Control as IUltraControlElement;

				if ( ultraControl != null &&
					this.Control != null && this.Control.IsDisposed == false && this.Control.Disposing == false )
				{
					Point pt = this.Control.PointToClient( point );

					UIElement uieMainUIElement = ultraControl.MainUIElement;

					if (uieMainUIElement != null)
					{
						UIElement uie = uieMainUIElement.ElementFromPoint( pt );

						// Returning true lets the control handle the mouse instead of the
						// designer. The keyboard hook is installed so key-downs reach the
						// control's main UI element while this lasts.
						if (uie != null && IsDockManagerReadOnly == false && IsPointActive(uie, pt))
						{
							this.inDrag = true;
							this.InstallHooks();
							return true;
						}
					}
				}
			}

			return base.GetHitTest(point);
		}

		/// <summary>
		/// Returns true if the control is currently being dragged.
		/// </summary>
		protected bool IsInDrag
		{
			get { return this.inDrag; }
		}

		internal UltraDockManager DockManager
		{
			get
			{
				ManagedContainerControlBase managed = this.Control as ManagedContainerControlBase;

				if (managed != null)
				{
					return managed.Owner as UltraDockManager;
				}

				return null;
			}
		}

		/// <summary>
		/// With no inheritance service the manager is treated as writable. With a service but no
		/// owning manager it is treated as read-only, so no hit test is claimed.
		/// </summary>
		internal bool IsDockManagerReadOnly
		{
			get
			{
				IInheritanceService iserv = this.GetService(typeof(IInheritanceService)) as IInheritanceService;

				if (iserv == null)
				{
					return false;
				}

				UltraDockManager manager = this.DockManager;

				if (manager == null)
				{
					return true;
				}

				InheritanceAttribute attrib = iserv.GetInheritanceAttribute(manager);

				return attrib == InheritanceAttribute.InheritedReadOnly;
			}
		}

		private bool IsDraggingPane
		{
			get
			{
				UltraDockManager manager = this.DockManager;
				// A drag counts as active when it is running and also when it is only pending.
				return manager != null && (manager.DragManager.IsDragging || manager.DragManager.IsDragPending);
			}
		}

		/// <summary>
		/// Raised on the start of a drag operation.
		/// </summary>
		/// <param name="x">x coordinate of the mouse when the drag started.</param>
		/// <param name="y">y coordinate of the mouse when the drag started.</param>
		protected override void OnMouseDragBegin(int x, int y)
		{
			// Begin clears the flag, so only moves after a later claiming hit test are forwarded.
			this.inDrag = false;

			base.OnMouseDragBegin(x, y);
		}

		/// <summary>
		/// Raised on the end of a drag operation.
		/// </summary>
		/// <param name="cancel">True if the drag operation was canceled by the user.</param>
		protected override void OnMouseDragEnd(bool cancel)
		{
			// Hooks are removed on every drag end, canceled or not.
			this.inDrag = false;
			this.UninstallHooks();

			// A canceled pane drag goes to the drag manager. Any other ending gets a synthetic
			// left-button MouseUp at the current cursor position.
			if (cancel && this.IsDraggingPane)
			{
				this.DockManager.DragManager.CancelDrag();
			}
			else
			{
				// .NET never calls MouseUp at the end of a drag, so
				// we need to call into our control to let it know
				IReceiveMouseMessage iReceiveMouse = this.Control as IReceiveMouseMessage;

				if (iReceiveMouse != null && this.Control.IsDisposed == false)
				{
					Point pt = this.Control.PointToClient(Control.MousePosition);
					MouseEventArgs args = new MouseEventArgs(MouseButtons.Left, 1, pt.X, pt.Y, 0);

					iReceiveMouse.MouseUp(args);
				}
			}

			base.OnMouseDragEnd(cancel);
		}

		/// <summary>
		/// Raised when the mouse is moved during a drag operation.
		/// </summary>
		/// <param name="x">x coordinate of the mouse.</param>
		/// <param name="y">y coordinate of the mouse.</param>
		protected override void OnMouseDragMove(int x, int y)
		{
			if (this.inDrag)
			{
				// .NET never calls MouseMove during a drag, so
				// we need to call into our control to let it know of
				// the coordinates specified.
				IReceiveMouseMessage iReceiveMouse = this.Control as IReceiveMouseMessage;

				if (iReceiveMouse != null && this.Control.IsDisposed == false)
				{
					// The drag coordinates are in screen space, hence the conversion to client
					// space.
					Point pt = this.Control.PointToClient(new Point(x, y));
					MouseEventArgs args = new MouseEventArgs(Control.MouseButtons, 1, pt.X, pt.Y, 0);

					iReceiveMouse.MouseMove(args);
				}
			}

			base.OnMouseDragMove(x, y);
		}

		/// <summary>
		/// Checks to see if the specified key message can be forwarded to the host control.
		/// </summary>
		/// <param name="keyArgs">Arguments that represent the key message that was sent to keyboard hook.</param>
		/// <returns>True by default.</returns>
		protected bool CanForwardKeyMessage(KeyEventArgs keyArgs)
		{
			return true;
		}

		/// <summary>
		/// Runs only while the hook is installed, from a claiming hit test until drag end or
		/// dispose.
		/// </summary>
		private void OnKeyHookMessage(object sender, KeyHookEventArgs e)
		{
			IUltraControlElement ultraControl = this.Control as IUltraControlElement;

			if (ultraControl != null && ultraControl.MainUIElement != null && this.CanForwardKeyMessage(e))
			{
				ultraControl.MainUIElement.ProcessKeyDown(this, e);
			}
		}

		private void InstallHooks()
		{
			if (this.hooksInstalled == false)
			{
				this.hooksInstalled = true;
				KeyboardHookManager.KeyHook += new KeyHookEventHandler(this.OnKeyHookMessage);
			}
		}

		private void UninstallHooks()
		{
			if (this.hooksInstalled)
			{
				this.hooksInstalled = false;
				KeyboardHookManager.KeyHook -= new KeyHookEventHandler(this.OnKeyHookMessage);
			}
		}

		/// <summary>
		/// Releases the unmanaged resources used by the <see cref="ControlDesigner"/> and optionally releases the managed resources.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			// Removed before the disposing check, so the static event drops its reference to this
			// designer on every path.
			this.UninstallHooks();

			if (disposing)
			{
				// Detaches the handler attached in Initialize.
				if (this.Control != null)
					this.Control.MouseUp -= new MouseEventHandler(OnMouseUp);
			}

			base.Dispose (disposing);
		}

		/// <summary>
		/// Determines whether a control can be parented by the current instance of the designer.
		/// </summary>
		/// <param name="control">Control to check parenting status for.</param>
		/// <returns>True for dockable windows, otherwise false.</returns>
		public override bool CanParent(Control control)
		{
			if (control is DockableWindow)
				return true;

			return false;
		}

		/// <summary>
		/// Returns a value indicating if the rectangle should be drawn on drag operations. Read-only. Always false.
		/// </summary>
		protected override bool EnableDragRect
		{
			get { return false; }
		}

		private void OnMouseUp(object sender, MouseEventArgs e)
		{
			// Only a single right click opens the menu. The menu is also skipped during an active
			// or pending pane drag.
			if (e.Button != MouseButtons.Right || e.Clicks != 1)
				return;

			if (this.DockManager == null || this.DockManager.DragManager.IsDragging || this.DockManager.DragManager.IsDragPending)
				return;

			if (this.Control == null || this.Control.IsDisposed)
				return;

			// ShowContextMenu takes screen coordinates.
			Point control = this.Control.PointToScreen(new Point(e.X, e.Y));

			ISelectionService serviceSel = this.GetService(typeof(ISelectionService)) as ISelectionService;
			if (serviceSel == null)
				return;
			// The dock manager is selected first, so the selection menu shown applies to the
			// manager rather than this container.
			serviceSel.SetSelectedComponents(new object[] { this.DockManager }, SelectionTypes.Replace);

			IMenuCommandService serviceMenu = this.GetService(typeof(IMenuCommandService)) as IMenuCommandService;
			if (serviceMenu == null)
				return;
			serviceMenu.ShowContextMenu(System.Windows.Forms.Design.MenuCommands.SelectionMenu, control.X, control.Y);
		}

		/// <summary>
		/// Initializes the designer with the specified component.
		/// </summary>
		/// <param name="component">The IComponent to associate with the designer.</param>
		public override void Initialize(IComponent component)
		{
			// Base initialization runs first so that Control is available for the handler below.
			base.Initialize (component);

			// Initialize our right-click designer drop-down.
			if (this.Control != null)
				this.Control.MouseUp += new MouseEventHandler(this.OnMouseUp);

			// Hide the design-time grid.
			this.DrawGrid = false;
		}

		/// <summary>
		/// Called during visual design mode when something is dragged over the control.
		/// </summary>
		protected override void OnDragOver(DragEventArgs de)
		{
			// Control/Pane containers can't be nested so we need to set the
			// drag and drop effects to disallow the drop to occur.
			de.Effect = DragDropEffects.None;
		}

		/// <summary>
		/// Not applicable to this control (mouse hover is not supported by the control being designed).
		/// </summary>
		protected override void OnMouseHover()
		{
		}

		/// <summary>
		/// Gets or sets a value indicating whether or not to draw the design-time grid lines in the current instance of the designer. 
		/// Read/Write. Default is false.
		/// </summary>
		protected override bool DrawGrid
		{
			// The getter is fixed at false, so the grid is never drawn whatever the setter stores.
			get { return false; }
			set { base.DrawGrid = value; }
		}

		/// <summary>
		/// Determines if ToolboxItems may be dropped onto the control. False by default.
		/// </summary>
		protected virtual bool AllowCreateTool
		{
			get { return false; }
		}

		/// <summary>
		/// Toolbox drops throw unless a derived designer overrides AllowCreateTool to return true.
		/// </summary>
		protected override IComponent[] CreateToolCore(ToolboxItem tool, int x, int y, int width, int height, bool hasLocation, bool hasSize)
		{
			if (!this.AllowCreateTool)
			{
				throw new NotSupportedException(SR.GetString("LE_V2_Exception_71"));
			}

			return base.CreateToolCore(tool, x, y, width, height, hasLocation, hasSize);

		}

		internal bool IsInheritedControl
		{
			get
			{
                return this.Inherited;
			}
		}

		#endregion // Base Overrides

		#region Abstract/Virtual methods

		/// <summary>
		/// When implemented in the derived class, returns true if the specified point coordinates, relative to the 
		/// master UIElementsCollection, is considered active for this designer.
		/// </summary>
		/// <param name="element">The current UIElement under the specified point coordinates.</param>
		/// <param name="pt">The position to test. Relative to the master UIElementsCollection.</param>
		/// <returns>True if the point is considered active, otherwise false.</returns>
		protected abstract bool IsPointActive(UIElement element, Point pt);

		#endregion // Abstract/Virtual methods

	}
}
