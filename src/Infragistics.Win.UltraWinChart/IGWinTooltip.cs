/*
 * A floating control that shows a chart scene graph as a tooltip near the pointer. Attach must run
 * first: it adds the control on top of the chart's top-level window and records the chart's offset
 * inside that window. SetLocation then adds that offset to a pointer position given relative to
 * the chart. Setting Scene repaints, and OnPaint draws only once both Scene and Renderer are set.
 */
using System;
using System.Windows.Forms;
using Infragistics.UltraChart.Core;
using Infragistics.UltraChart.Render;
using System.Drawing;
using System.ComponentModel;

namespace Infragistics.Win.UltraWinChart
{
	[ToolboxItem(false)]
	public class IGWinTooltip : Control
	{

		#region Private Members
		/// <summary>
		/// Sum of the Location values from the attached chart up to, but not including, its
		/// top-level window; stays (0,0) when there is none.
		/// </summary>
		private Point TopLocation = new Point();
		private Point locationCache;
		private Control control;
		private SceneGraph scene = null;
		private ChartRender render = null;
		#endregion // Private Members

		#region Constructors
		[ToolboxItem(false)]
		public IGWinTooltip()
		{}
		#endregion // Constructors
		new public void Invalidate()
		{
			base.Invalidate();
		}
		protected override void OnPaint(PaintEventArgs e)
		{
			base.OnPaint(e);
			if (render != null && scene != null)
			{
				// The renderer's background is cleared to transparent before it draws the scene
				// onto this control's surface.
				render.BackColor = Color.Transparent;
				render.RenderSceneGraph(scene, e.Graphics);
			}
			
		}
		/// <summary>
		/// Shifts the pointer position by the chart's offset plus 15 right and 25 down; with chart
		/// offset (15,25) and location (100,50) the tooltip lands at (130,100).
		/// </summary>
		public void SetLocation(Point location)
		{
			Point point = new Point(
				TopLocation.X + location.X + 15,
				TopLocation.Y + location.Y + 25);
			this.Location = (locationCache = point);

		}
		/// <summary>
		/// A null chart does nothing; a chart with no top-level window gets its offset computed,
		/// but the tooltip is not added to any window.
		/// </summary>
		public void Attach(Control chartControl)
		{
			if (chartControl != null)
			{
				this.control = chartControl;
				TopLocation = this.calcLocations(chartControl, SubscribeLocation.Register);
				Control topLevelWindow = chartControl.TopLevelControl;
				if (topLevelWindow != null)
				{
					topLevelWindow.SuspendLayout();
					topLevelWindow.Controls.Add(this);
					// Index 0 puts the tooltip in front of the window's other controls, and layout
					// is resumed without forcing a layout pass.
					topLevelWindow.Controls.SetChildIndex(this, 0);
					topLevelWindow.ResumeLayout(false);
				}

			}
		}
		private enum SubscribeLocation
		{
			None,
			Register,
			Unregister,
		}
		/// <summary>
		/// Walks up the Parent chain from c, summing each Location, and stops before the top-level
		/// control or at a null parent; with Register or Unregister it also adds or removes the
		/// LocationChanged handler on each control it passes.
		/// </summary>
		private Point calcLocations(Control c, SubscribeLocation registerListener)
		{
			int x = 0;
			int y = 0;
			Control tlc = c.TopLevelControl;
			if(tlc == null)
				return new Point(x,y);

			for(Control prev = c; prev != tlc && prev != null; prev = prev.Parent)
			{
				switch(registerListener)
				{
					case SubscribeLocation.Register:
						prev.LocationChanged += new EventHandler(this.handleLocationChanged);
						break;
					case SubscribeLocation.Unregister:
						prev.LocationChanged -= new EventHandler(this.handleLocationChanged);
						break;
				}
				x += prev.Location.X;
				y += prev.Location.Y;
			}
			return new Point(x,y);
		}
		/// <summary>
		/// When the chart or any ancestor moves, the offset is recomputed without subscribing
		/// again; the tooltip itself moves only on the next SetLocation.
		/// </summary>
		private void handleLocationChanged(object sender, EventArgs e)
		{
			this.TopLocation = this.calcLocations(this.control, SubscribeLocation.None);
		}
		public SceneGraph Scene
		{
			get
			{
				return this.scene;
			}
			set
			{
				this.scene = value;
				Invalidate();
			}
		}
		public ChartRender Renderer
		{
			set
			{
				this.render = value;
			}
		}


	}
}
