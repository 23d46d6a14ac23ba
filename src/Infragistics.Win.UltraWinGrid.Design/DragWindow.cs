/*
 * Manages a drag feedback window as a hidden child control, created on first access to
 * DragControl. That control is parented to the owner's top-level control, or to the owner itself,
 * and brought to the front. Callers pass and receive bounds in the owner's client coordinates,
 * which are converted through screen coordinates to and from the drag control's parent. The inner
 * control routes painting back to the virtual OnPaint. DragEffect overrides it to stretch an owned
 * image over the client area, falling back to a red fill. Dispose releases the control, and a
 * later access to DragControl creates a fresh one.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using Infragistics.Shared;
using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;

namespace Infragistics.Win.UltraWinGrid.Design
{
	//=======================================================
	internal class DragWindow : IDisposable
	{	
		/// <summary>
		/// Null until DragControl is first read and again after Dispose.
		/// </summary>
		private Control dragControl = null;
		private Control owner = null;

		//----------------------------------------------------------------------
		internal DragWindow(Control owner)
		{
			if (owner == null)
			{
				throw new ArgumentNullException("owner");
			}
			this.owner = owner;
		}

		//----------------------------------------------------------------------
		protected Control DragControl
		{
			get
			{
				if (this.dragControl != null)
				{
					return this.dragControl;
				}

				// create the drag window
				//
				this.dragControl = new DragConrol(this);
				Control parentControl = owner;

				// Any exception from TopLevelControl is swallowed and the owner remains the
				// parent.
				try
				{
					Control topLevelControl = parentControl.TopLevelControl;

					if (topLevelControl != null)
					{
						parentControl = topLevelControl;
					}
				}
				catch (System.Exception)
				{
				}

				// Parenting to the top-level control lets the window extend past the owner's own
				// bounds.
				parentControl.Controls.Add(this.dragControl);
				
				dragControl.BringToFront();

				return this.dragControl;
			}
		}

		//----------------------------------------------------------------------
		internal bool IsVisible
		{
			get
			{
                // Reads the field directly, so checking visibility never creates the control;
                // Show, Hide, SetBounds and Move go through DragControl and do.
                return (this.dragControl != null && this.dragControl.Visible);
			}
		}

		//----------------------------------------------------------------------
		internal void Show()
		{
			if (this.DragControl != null)
			{
				this.DragControl.Show();
			}
		}

		//----------------------------------------------------------------------
		internal void Hide()
		{
            if (this.DragControl != null)
			{
				this.DragControl.Hide();
			}
		}

		//----------------------------------------------------------------------
		internal void SetBounds(Rectangle rect)
		{
			// rect is in the owner's client coordinates and is mapped through screen space into
			// the drag control's parent.
			if (this.DragControl != null)
			{
				// get rect in screen coords
				//
				rect = this.owner.RectangleToScreen(rect);
				
				// convert back to drag windows parents coordinate space
				//
				if (this.DragControl.Parent != null)
				{
					rect = this.DragControl.Parent.RectangleToClient( rect );
				}
				
				// position the drag window
				//
				this.DragControl.SetBounds(rect.X, rect.Y, rect.Width, rect.Height, BoundsSpecified.All);
			}
		}

		//----------------------------------------------------------------------
		internal void Move(Point newLocation)
		{
            if (this.DragControl != null)
			{
				// Keeps the current size and changes only the location.
				this.SetBounds(new Rectangle(newLocation, this.DragControl.Size ) );
			
			}
		}

		//----------------------------------------------------------------------
		internal Rectangle GetBounds()
		{
			// Reverses SetBounds, returning the drag control's bounds in the owner's client
			// coordinates.
			if (this.DragControl != null)
			{
				Rectangle rect = this.DragControl.Bounds;

				// convert to screen coords
				//
				if (this.DragControl.Parent != null)
				{
					rect = this.DragControl.Parent.RectangleToScreen(rect);
				}
				// convert back to client coords for owner control
				//
				return this.owner.RectangleToClient(rect);
			}
			return Rectangle.Empty;
		}

		//----------------------------------------------------------------------
		internal void SetClientRegion(Region region)
		{
			// The region clips the control's shape; reading DragControl here creates the control
			// if needed.
			this.DragControl.Region = region;
		}

		//----------------------------------------------------------------------
		protected virtual void OnPaint(PaintEventArgs e, Rectangle clientRect)
		{
			// just redraw red rect
			//
			Graphics g = e.Graphics;
			g.FillRectangle(Brushes.Red, clientRect);
		}

		//----------------------------------------------------------------------
		public void BringToFront()
		{
			if (this.dragControl != null)
			{
				this.dragControl.BringToFront();
			}
		}

		//----------------------------------------------------------------------
		internal void Update(bool invalidate)
		{
			// Does nothing while hidden. With invalidate set, the whole control is marked dirty
			// before Update repaints synchronously.
			if (this.dragControl != null && this.dragControl.Visible)
			{
				if (invalidate)
				{
					this.dragControl.Invalidate();
				}
				this.dragControl.Update();
			}
		}

		//----------------------------------------------------------------------
		public virtual void Dispose()
		{
			if (this.dragControl != null)	
			{
				this.dragControl.Dispose();
			}
			this.dragControl = null;
		}

		//======================================================
		private class DragConrol : Control
		{
			private DragWindow dragWindow = null;
			
			internal DragConrol(DragWindow dragWindow)
			{	
				if (dragWindow == null)
				{
					throw new ArgumentNullException("dragWindow");
				}
				this.dragWindow = dragWindow;
				// The control starts hidden until Show is called.
				base.Visible = false;
				base.Hide();

				// User painting with all painting done in WM_PAINT and double buffering. Together
				// with the empty OnPaintBackground, only OnPaint draws.
				this.SetStyle(ControlStyles.UserPaint, true);
				this.SetStyle(ControlStyles.AllPaintingInWmPaint, true);
				this.SetStyle(ControlStyles.SupportsTransparentBackColor, true);
				this.SetStyle(ControlStyles.DoubleBuffer, true);
			}

			protected override void OnPaintBackground(PaintEventArgs e)
			{
			}

			protected override void OnPaint(PaintEventArgs e)
			{
				Rectangle clientRect = base.ClientRectangle;
				// Delegates to the owning DragWindow, so subclasses customise drawing by
				// overriding its OnPaint.
				this.dragWindow.OnPaint(e, clientRect);
			}
		}
		//
		//======================================================
	}
	//
	//=======================================================

	//=======================================================
	internal class DragEffect : DragWindow
	{
		/// <summary>
		/// Owned by this instance: disposed when replaced and on Dispose.
		/// </summary>
		private Image image = null;

		//----------------------------------------------------------------------
		internal DragEffect(Control owner):base(owner)
		{
		}

		//----------------------------------------------------------------------
		internal void SetImage(Image image)
		{
			// Takes ownership of the new image. The previous one is disposed first, so passing the
			// image already held disposes it.
			if (this.image != null)
			{
				this.image.Dispose();
			}
			this.image = image;
		}

		//----------------------------------------------------------------------
		internal Image GetImage()
		{
			// Returns the held instance, which this object still owns.
			return image;
		}

		//----------------------------------------------------------------------
		protected override void OnPaint(PaintEventArgs e, Rectangle clientRect)
		{
			Graphics g = e.Graphics;

			// draw the image if we have one
			//
			if (this.image != null)
			{
				// Scales the whole image, from its origin at its pixel size, into the client
				// rectangle.
				g.DrawImage( 
					image, 
					clientRect, 
					new Rectangle(new Point(),image.Size),
					GraphicsUnit.Pixel);
			}
			else
			{
				g.FillRectangle(Brushes.Red, this.DragControl.ClientRectangle);
			}
		}

		//----------------------------------------------------------------------
		public override void Dispose()
		{
			if (this.image != null)
			{
				this.image.Dispose();
			}
			this.image = null;
			base.Dispose();
		}
	}
	//
	//=======================================================
}
