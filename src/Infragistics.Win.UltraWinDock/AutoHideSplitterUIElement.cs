using System.Windows.Forms;
using System.Drawing;
using Infragistics.Win;
using Infragistics.Win.UltraWinDock;

namespace Infragistics.Win.UltraWinDock
{
	/// <summary>
	/// A splitter bar that controls the size of the AutoHide control.
	/// </summary>
	public class AutoHideSplitterUIElement : PaneSplitterUIElementBase
	{
		/// <summary>
		/// Initializes a new instance of the <see cref="AutoHideSplitterUIElement"/> class.
		/// </summary>
		/// <param name="parent">The parent.</param>
		/// <param name="verticalSplit">Indicates if this is a vertical or horizontal splitter bar.</param>
		public AutoHideSplitterUIElement(UIElement parent, bool verticalSplit)
			: base(parent, verticalSplit)
		{
		}

		private AutoHideControl AutoHideControl
		{
			get { return this.Control as AutoHideControl; }
		}

		private DockableControlPane Pane
		{
			get
			{
				AutoHideControl ahControl = this.AutoHideControl;
				if (ahControl != null)
					return ahControl.FlyoutPane;

				return null;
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
		protected override DockablePaneBase[] Panes
		{
			// The array always has one element. That element is null when the control is not an
			// AutoHideControl or has no fly-out pane, which makes Adjustable false.
			get { return new DockablePaneBase[] { this.Pane }; }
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
				// Default maps to Raised here. The base uses the manager's resolved style instead.
				if (manager == null || manager.BorderStyleSplitterBars == UIElementBorderStyle.Default)
					return UIElementBorderStyle.Raised;

				return manager.BorderStyleSplitterBars;
			}
		}

		/// <summary>
		/// Provides a mechanism to obtain the range of movement of the element, which is bounded
		/// by a given point on the client area and a container size.
		/// </summary>
		/// <param name="point">Point on the client area from which the calculations should start (relative).</param>
		/// <param name="range">An out param that is being populated with the limit parameters.</param>
		public override void GetAdjustmentRange(Point point, out UIElementAdjustmentRangeParams range)
		{
			// The base fills the defaults first. A disposed element keeps the base range
			// unchanged.
			base.GetAdjustmentRange(point, out range);

			if (this.Disposed)
				return;

			// The limits come from the inner unpinned tab area, so the fly-out cannot be dragged
			// past it.
			Rectangle allowedArea = this.UltraDockManager.InnerUnpinnedTabAreaBounds;

			if ( this.IsVerticalSplitterBar )
			{
				range.leftRightAdjustmentBar.Width = this.Rect.Width;
				// Example, Left dock: area Left 0 and Right 500 with control Left 20 gives
				// maxDeltaLeft -20 and maxDeltaRight 480.
				if ( this.AutoHideControl.DockLocation == DockStyle.Left )
				{
					// Moving to the Left is positive
					range.maxDeltaLeft = allowedArea.Left - this.Control.Left;

					// Moving to the Right is negative (The RectangleUIElement subtracts this from the current L/T/R/B 
					range.maxDeltaRight = allowedArea.Right - this.Control.Left;
				}
				else if ( this.AutoHideControl.DockLocation == DockStyle.Right )
				{
					//Moving to the Left is postive
					range.maxDeltaLeft = allowedArea.Left - this.Control.Right + this.Rect.Width;

					//Moving to the Right is negative (The RectangleUIElement subtracts this from the current L/T/R/B 
					range.maxDeltaRight = allowedArea.Right - this.Control.Right;
				}
			} 
			else 
			{
				range.upDownAdjustmentBar.Height = this.Rect.Height;
				// Example, Top dock: area Top 0 and Bottom 400, control Bottom 150 and bar height
				// 4 give maxDeltaDown 250 and maxDeltaUp -146.
				if ( this.AutoHideControl.DockLocation == DockStyle.Bottom )
				{
					//Moving down is postive
					range.maxDeltaDown = allowedArea.Bottom - this.Control.Top;

					//Moving up is negative (The RectangleUIElement subtracts this from the current L/T/R/B 
					range.maxDeltaUp = allowedArea.Top - this.Control.Top;
				}
				else if ( this.AutoHideControl.DockLocation == DockStyle.Top )
				{
					//Moving down is postive
					range.maxDeltaDown = allowedArea.Bottom - this.Control.Bottom;

					//Moving up is negative (The RectangleUIElement subtracts this from the current L/T/R/B 
					range.maxDeltaUp = allowedArea.Top - this.Control.Bottom + this.Rect.Height;
				}
			}
		}

		/// <summary>
		/// A callback method applies the final result of the splitter movement back to the control.
		/// </summary>
		/// <param name="delta">The resizing amount</param>
		public override void ApplyAdjustment(Point delta)
		{
			DockableControlPane pane = this.Pane;
			Control ctl = this.Control;

			if (ctl == null)
				return;

			if (pane.Manager == null)
				return;

			// FlyoutSize stores the control size minus the bar thickness, and the other dimension
			// is kept. For example, width 204 with a 4-pixel bar stores 200.
			if (this.IsVerticalSplitterBar)
			{
				// Left and Bottom docks subtract the delta and then resync bounds. Right and Top
				// docks add it with no resync.
				if (this.AutoHideControl.DockLocation == DockStyle.Left) // Left dock
				{
					// Remove the delta, because we are changing the right of the control
					ctl.Width -= delta.X;
					this.AutoHideControl.SyncControlBounds();
				}
				else
				{
					ctl.Width += delta.X;
				}

				// Calculate the new flyout size (subtract the splitter size)
				pane.FlyoutSize = new Size(
					this.Control.Width - this.Rect.Width,
					pane.FlyoutSize.Height);
			}
			else
			{
				if (this.AutoHideControl.DockLocation == DockStyle.Bottom)
				{
					//Remove the delta, because we are changing the bottom of the control
					ctl.Height -= delta.Y;
					this.AutoHideControl.SyncControlBounds();
				}
				else
				{
					ctl.Height += delta.Y;
				}
	
				//Calculate the new size (subtract the splitter size)
				pane.FlyoutSize = new Size(
					pane.FlyoutSize.Width,
					this.Control.Height - this.Rect.Height);
			}

			// The base runs after the size and FlyoutSize are set, so the AfterSplitterDrag it
			// raises sees the new size.
			base.ApplyAdjustment(delta);

			// Repaints at once rather than waiting for the next paint cycle.
			this.Control.Update();
		}
	}
}
