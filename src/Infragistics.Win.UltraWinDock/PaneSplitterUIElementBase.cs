using System.Windows.Forms;
using System.Drawing;
using Infragistics.Win;

namespace Infragistics.Win.UltraWinDock
{
	/// <summary>
	/// Base class for all splitter ui elements used to adjust <see cref="DockablePaneBase"/>s.
	/// </summary>
	public abstract class PaneSplitterUIElementBase : SplitterUIElement
	{
		#region Constructor

		/// <summary>
		/// Initializes a new instance of <see cref="PaneSplitterUIElementBase"/>
		/// </summary>
		/// <param name="parent">UIElement of a splitter</param>
		/// <param name="verticalSplit">Indicates whether this is a vertical splitter bar.</param>
		protected PaneSplitterUIElementBase(UIElement parent, bool verticalSplit)
			: base(parent, verticalSplit)
		{
		}

		#endregion // Constructor

		#region Properties

		/// <summary>
		/// Indicates if this is the vertical splitter bar.
		/// </summary>
		/// <remarks>
		/// A vertical splitter bar is the splitter bar that allows the <see cref="DockablePaneBase"/>s 
		/// next to it to be resized in the x-direction.
		/// </remarks>
		public bool IsVerticalSplitterBar
		{
			// A vertical bar is one that supports left-right adjustment.
			get { return this.SupportsLeftRightAdjustments; }
		}

		/// <summary>
		/// Gets a bitflag value indicating which border sides will be drawn for this <see cref="UIElementBorderStyle"/>.
		/// </summary>
		/// <value>A border side flag value that can be a combination of Left, Top, Right and or Bottom flags.</value>
		public override System.Windows.Forms.Border3DSide BorderSides
		{
			get
			{
				if (this.IsVerticalSplitterBar)
				{
					return Border3DSide.Left | Border3DSide.Right;
				}

				return Border3DSide.Top | Border3DSide.Bottom;
			}
		}

		/// <summary>
		/// Returns the appearance of the border for the element. Read-only.
		/// </summary>
		/// <value>
		/// <para class="body">The appearance of the border for the element is one of the 
		/// <see cref="UIElementBorderStyle"/> values.
		/// </para>
		/// </value> 
		public override UIElementBorderStyle BorderStyle
		{
			get
			{
				UltraDockManager manager = this.UltraDockManager;
				if (manager != null)
					return manager.BorderStyleSplitterBarsResolved;

				// With no manager, the base border style is used.
				return base.BorderStyle;
			}
		}

		/// <summary>
		/// Returns the <see cref="UltraDockManager"/> control associated with this UIElement.
		/// </summary>
		public UltraDockManager UltraDockManager
		{
			get { return this.ControlElement.UltraControl as UltraDockManager; }
		}

		/// <summary>
		/// Returns false if any of the panes do not allow resizing.
		/// </summary>
		public override bool Adjustable
		{
			get
			{
				// Not adjustable if there are no panes, any pane is null, disposed or has no
				// resolved settings, or any pane has AllowResize False. Default and True both
				// allow resizing.
				DockablePaneBase[] panes = this.Panes;
				if (panes == null || panes.Length < 1)
					return false;

				foreach (DockablePaneBase pane in panes)
				{
					if (pane == null || pane.Disposed || pane.SettingsResolved == null)
						return false;

					if (pane.SettingsResolved.AllowResize == DefaultableBoolean.False)
						return false;
				}

				// The array is non-empty here, so this is always true.
				return panes.Length > 0;
			}
		}

		/// <summary>
		/// Gets the panes that are affected by this splitter.
		/// </summary>
		/// <value>
		/// A single or collection of panes that are influenced by the splitter from where it is getting
		/// its <see cref="DockablePaneBase.SettingsResolved"/> object. A single bar should not get its settings object
		/// from more than one pane. 
		/// </value>
		protected abstract DockablePaneBase[] Panes
		{
			get;
		}
		#endregion // Properties

		#region Base Overrides

		/// <summary>
		/// Initialize the element's appearance.
		/// </summary>
		/// <param name="appearance">Appearance object that should be initialized.</param>
		/// <param name="requestedProps">Specifies which properties need to be resolved.</param>
		protected override void InitAppearance(ref AppearanceData appearance, ref AppearancePropFlags requestedProps)
		{
			// Ask the ultradockmanager if it resolves These appearances.
			UltraDockManager um = this.UltraDockManager;
			if (um != null)
			{
				um.ResolveSplitterBarAppearance(ref appearance, ref requestedProps);
			}

			// Call base from last since it sets the background color to default control appearance

			base.InitAppearance(ref appearance, ref requestedProps);

			// Make sure to strip out the Image flags since we won't do anything with them,
			requestedProps = requestedProps & (~AppearancePropFlags.Image);
		}

		/// <summary>
		/// Draws a reversible frame around the specified rectangle.
		/// </summary>
		/// <param name="rect">Rectangle drawn by the InvertRect method in client coordinates. </param>
		[System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Security", "CA2122:DoNotIndirectlyExposeMethodsWithLinkDemands")]
		protected override void InvertRect(Rectangle rect)
		{
			// The rect is in client coordinates. Since we're drawing the XOR frame on the client rect, we need to convert the rect to the 
			// screen coordinates before drawing.
			rect = this.Control.RectangleToScreen(rect);
			NativeWindowMethods.FillReversibleFrame(rect);
		}

		/// <summary>
		/// Sets the visible rectangle of the SplitterUIElementBase when the user drags the splitter 
		/// using no captured (or outlined) resizing style.
		/// </summary>
		/// <remarks>
		/// <para>An outline of the splitter's rectangle will be drawn in methods that override this method.</para>
		/// </remarks>
		/// <param name="rect">The rectangle to be drawn.</param>
		protected override void InvertLine(Rectangle rect)
		{
			// Both resize styles draw the same frame outline.
			this.InvertRect(rect);
		}

		/// <summary>
		/// Handles pressing of a mouse button
		/// </summary>
		/// <param name="e">Event parameters</param>
		/// <param name="adjustableArea">True if within an adjustable area </param>
		/// <param name="captureMouseForElement">(ref) set to 'this' if mouse should be captured by the element</param>
		/// <returns>True if the event was cancelled; otherwise false</returns>
		protected override bool OnMouseDown(MouseEventArgs e, bool adjustableArea, ref UIElement captureMouseForElement)
		{
			// Only the left button starts a drag. Other buttons return false without reaching the
			// base.
			if (e.Button != MouseButtons.Left)
				return false;

			UltraDockManager dockManager = this.UltraDockManager;

			if (dockManager == null)
				return false;

			// A handler that sets Cancel stops the drag, and the base mouse-down never runs.
			CancelablePanesEventArgs args = new CancelablePanesEventArgs(this.Panes);
			dockManager.FireEvent(DockManagerEventIds.BeforeSplitterDrag, args);

			if (args.Cancel)
				return false;

			return base.OnMouseDown(e, adjustableArea, ref captureMouseForElement);
		}

        /// <summary>
        /// A call back method invokes after the process of resizing
        /// has been completed. This method gets invoked both in the case
        /// where the resizing was completed with the final location or
        /// with no change in location (i.e. documentation of SplitterUIElementBase mentions this case, too.)
        /// </summary>
        /// <param name="delta">The resizing amount</param>
        public override void ApplyAdjustment(System.Drawing.Point delta)
        {
            // AfterSplitterDrag fires after the base applies the change, whether or not the
            // location changed.
            base.ApplyAdjustment(delta);

            this.InvokeAfterSplitterDrag();
        }

		/// <summary>
		/// Invokes the <see cref="UltraDockManager.AfterSplitterDrag"/> event.
		/// </summary>
		private void InvokeAfterSplitterDrag()
		{
			UltraDockManager dockManager = this.UltraDockManager;

			if (dockManager == null)
				return;

			PanesEventArgs args = new PanesEventArgs(this.Panes);
			dockManager.FireEvent(DockManagerEventIds.AfterSplitterDrag, args);
		}

		/// <summary>
		/// A method being implemented by the elements. It is called when ESC key or the right mouse
		/// button interrupted the resize operation.
		/// </summary>
		public override void OnElementAdjustmentAborted()
		{
			// Aborted drags raise AfterSplitterDrag too, so handlers see an After event for
			// completed and aborted drags alike.
			base.OnElementAdjustmentAborted();

			this.InvokeAfterSplitterDrag();
		}

		#endregion Base Overrides
	}
}
