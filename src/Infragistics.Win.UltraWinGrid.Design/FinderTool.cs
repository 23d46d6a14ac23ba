using System;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using System.ComponentModel;
using System.ComponentModel.Design;

namespace Infragistics.Win.UltraWinGrid.Design
{
	/// <summary>
	/// Defines delegate used when a new control is captured in the <see cref="FinderTool"/>.
	/// </summary>
	public delegate void FinderControlEventHandler(object sender, FinderControlEventArgs e);

	/// <summary>
	/// Defines a tool used to select a control by pointing at it.
	/// </summary>
	[
	DefaultEvent("CapturedControl")
	,ToolboxItem(false)
	]
	public class FinderTool : Control
	{
		private bool capturing = false;
		private Rectangle lastRect = Rectangle.Empty;
		private Cursor captureCursor = null;
		private	Stream imageStream = null;
		private	Image image = null;

		#region Unsafe Code

		[DllImport("user32", EntryPoint = "WindowFromPoint")]
		private static extern IntPtr WindowFromPoint(int xPoint, int yPoint);

		#endregion

		/// <summary>
		/// Initializes a new instance of <see cref="FinderTool"/>.
		/// </summary>
		public FinderTool() : base()
		{
			// The control draws only its own image, double buffered, and never takes focus, so
			// clicking it does not move focus away from the form.
			SetStyle(ControlStyles.ResizeRedraw, true);
			SetStyle(ControlStyles.UserMouse, true);
			SetStyle(ControlStyles.Selectable, false);
			SetStyle(ControlStyles.UserPaint, true);
			SetStyle(ControlStyles.AllPaintingInWmPaint, true);
			SetStyle(ControlStyles.DoubleBuffer, true);
		}

		/// <summary>
		/// Overriden. Releases the unmanaged resources used by control and optionally releases the managed resources.
		/// </summary>
		/// <param name="disposing">true to release both managed and unmanaged resources; false to release only unmanaged resources. </param>
		protected override void Dispose(bool disposing)
		{
			// Runs first so that any frame still on screen is erased and capture is released
			// before the control goes away.
			this.EndCapture();
			
			if (this.captureCursor != null)
			{
				this.captureCursor.Dispose();
				this.captureCursor = null;
			}

			if (this.image != null)
			{
				this.image.Dispose();
				this.image = null;
			}

			if (this.imageStream != null)
			{
				this.imageStream.Close();
				this.imageStream = null;
			}

			base.Dispose(disposing);
		}

		#region Private Properties

		#region CaptureCursor

		private Cursor CaptureCursor
		{
			get
			{
				if (this.captureCursor == null)
				{
					// Retrieve the designer image from the assembly manifest using the assembly of this type.
					//
					Type type = typeof(FinderTool);
					// The resource is looked up in this type's namespace; if it is missing the
					// property returns null and the cursor is not changed to a custom one.
					Stream stream = type.Assembly.GetManifestResourceStream(type, "Sight.cur");
					if (stream != null)
					{
						this.captureCursor = new Cursor(stream);
						stream.Close();
					}
				}

				return this.captureCursor;
			}
		}
		#endregion //CaptureCursor
		
		#region FinderImage

		private Image FinderImage
		{
			get
			{
				if (this.image == null)
				{
					// Retrieve the designer image from the assembly manifest using the assembly of this type.
					//
					Type type = typeof(FinderTool);
					// The stream is kept open in a field instead of closed here, because an image
					// loaded with Image.FromStream reads from its stream for as long as the image
					// lives; it is closed in Dispose after the image.
					this.imageStream = type.Assembly.GetManifestResourceStream(type, "FindTool.bmp");
					this.image = Image.FromStream(this.imageStream);
				}

				return this.image;
			}
		}

		#endregion FinderImage

		#region PreferredSize

		private Size PreferredSize
		{
			get
			{
				return new Size(32, 32);
			}
		}
		#endregion PreferredSize
	
		#endregion		//	Private Properties	
    
		#region Private Methods

		#region StartCapture

		/// <summary>
		/// Starts the capture process.
		/// </summary>
		private void StartCapture()
		{
			// If we are already in capture mode, stop capturing.
			//
			if (this.capturing)
				this.EndCapture();
			
			// Raise the capture started event and if the event handler cancels
			// the event, stop the process.
			//
			CancelEventArgs ce = new CancelEventArgs(false);
			// Listeners can set Cancel to keep capture from starting; in that case neither Capture
			// nor the flag is set.
			this.OnCaptureStarted(ce);

			if (ce.Cancel)
				return;

			// Start capturing the mouse events and set the bool flag to true.
			//
			this.Capture = true;
			this.capturing = true;
			// Cursor.Current lasts only while the mouse is captured, so it is set again here
			// rather than through the Cursor property.
			Cursor.Current = this.CaptureCursor;
		}
		#endregion StartCapture
	
		#region EndCapture

		/// <summary>
		/// Ends the capture process.
		/// </summary>
		private void EndCapture()
		{
			// If we are not capturing, just return.			
			//
			if (!this.capturing)
				return;

			// Set the bool flag to false and stop capturing the mouse events.
			//
			this.capturing = false;
			
			// Capture can already be false if Windows took the mouse away, so it is only cleared
			// when still held.
			if (this.Capture)
				this.Capture = false;

			// Clear the rectangle and set the cursor to the default one.
			//
			this.DrawScreenRect(Rectangle.Empty);
			// Restores the normal cursor after the capture cursor.
			Cursor.Current = Cursors.Default;

			// Call the OnCaptureEnded method to raise the CaptureEnded event.
			//
			this.OnCaptureEnded(EventArgs.Empty);
		}
		#endregion EndCapture
	
		#region ProcessCurrentPoint

		/// <summary>
		/// Processes the current mouse location and raises the CapturedControl event.
		/// </summary>
		private void ProcessCurrentPoint()
		{
			// Determine the winform control from the currect mouse location.
			//
			Point pt = Control.MousePosition;
			// Returns null when the point is over no window, over a window with no Windows Forms
			// control, or when the lookup is refused for security reasons.
			Control c = FinderTool.ControlFromPoint(pt);
			
			// Call the OnCapturedControl event wrapper to raise the event.
			// 
			FinderControlEventArgs e = new FinderControlEventArgs(c, pt);
			this.OnCapturedControl(e);
			
			// Draw the screen rectangle just like Spy++ does.
			//
			this.DrawScreenRect(e.DisplayRectangle);
		}
		#endregion ProcessCurrentPoint

		#region DrawScreenRect

		/// <summary>
		/// Draws a rectangle around the captured control.
		/// </summary>
		/// <param name="rect"></param>
		private void DrawScreenRect(Rectangle rect)
		{
			// If the rectangle does not need to be changed, just return.
			//
			if (rect == this.lastRect)
				return;

			// If the last rectangle was not empty, undo what was done 
			// when we drew it.
			//
			if (!this.lastRect.IsEmpty)
				ControlPaint.DrawReversibleFrame(this.lastRect, SystemColors.Control, FrameStyle.Thick);

			// Save the last rectangle and draw a new frame around it if it is not empty.
			//
			this.lastRect = rect;

			// An empty rectangle means no frame, which is how EndCapture removes the outline.
			if (!this.lastRect.IsEmpty)
				ControlPaint.DrawReversibleFrame(this.lastRect, SystemColors.Control, FrameStyle.Thick);
		}
		#endregion DrawScreenRect

		#endregion		//	Private Methods

		#region Protected Methods

		#region OnMouseDown

		/// <summary>
		/// Overriden. Handles the MouseDown event.
		/// </summary>
		/// <param name="e"></param>
		protected override void OnMouseDown(MouseEventArgs e)
		{
			base.OnMouseDown(e);

			// If the left button was pressed, capture the mouse. Otherwise,
			// end the capture process (a bit drastic perhaps, but okay for now.
			//
			if (e.Button == MouseButtons.Left)
				this.StartCapture();
			else
				this.EndCapture();
		}
		#endregion OnMouseDown

		#region OnMouseMove

		/// <summary>
		/// Overriden. Handles the MouseMove event.
		/// </summary>
		/// <param name="e"></param>
		protected override void OnMouseMove(MouseEventArgs e)
		{
			base.OnMouseMove(e);
			
			// While the mouse is captured, moves keep arriving even when the pointer is outside
			// this control, which lets the user drag across the whole screen.
			if (this.capturing)
				this.ProcessCurrentPoint();
		}
		#endregion OnMouseMove

		#region OnMouseUp

		/// <summary>
		/// Overriden. Handles the MouseUp event.
		/// </summary>
		/// <param name="e"></param>
		protected override void OnMouseUp(MouseEventArgs e)
		{
			base.OnMouseUp(e);

			// Only the left button ends a drag, because only the left button starts one; other
			// buttons are handled in OnMouseDown.
			if (this.capturing && e.Button == MouseButtons.Left)
				this.EndCapture();
		}
		#endregion OnMouseUp	

		#region OnPaint

		/// <summary>
		/// Overriden. Handles the Paint event.
		/// </summary>
		/// <param name="e"></param>
		protected override void OnPaint(PaintEventArgs e)
		{
			// Center the image in the FinderTool and draw it on the Graphics.
			//
			Image image = this.FinderImage;

			if (image != null)
			{
				Rectangle bounds = this.DisplayRectangle;
				// Centers the image; if it is larger than the control the offset goes negative and
				// the image is clipped evenly on both sides, e.g. a 40x40 image in 32x32 is drawn
				// at (-4,-4).
				Point drawPt = new System.Drawing.Point((bounds.Width - image.Width)/2, (bounds.Height - image.Height)/2);
				e.Graphics.DrawImageUnscaled(image, drawPt);
			}

			// Call the base class' OnPaint method.
			//
			base.OnPaint(e);
		}
		#endregion OnPaint
	
		#region OnCaptureStarted

		/// <summary>
		/// Raise the CaptureStarted event.
		/// </summary>
		/// <param name="e"></param>
		protected virtual void OnCaptureStarted(CancelEventArgs e)
		{
			if (this.CaptureStarted != null)
				this.CaptureStarted(this, e);
		}
		#endregion OnCaptureStarted

		#region OnCaptureEnded

		/// <summary>
		/// Raises the CaptureEnded event.
		/// </summary>
		/// <param name="e"></param>
		protected virtual void OnCaptureEnded(EventArgs e)
		{
			if (this.CaptureEnded != null)
				this.CaptureEnded(this, e);
		}
		#endregion OnCaptureEnded

		#region OnCapturedControl

		/// <summary>
		/// Raises the CapturedControl event.
		/// </summary>
		/// <param name="e"></param>
		protected virtual void OnCapturedControl(FinderControlEventArgs e)
		{
			if (this.CapturedControl != null)
				this.CapturedControl(this, e);
		}
		#endregion OnCapturedControl

		#endregion		//	Protected Methods	
			
		#region Overrides

		#region SetBoundsCore

		/// <summary>
		/// Overriden. Forces the control to have a fixed size.
		/// </summary>
		/// <param name="x"></param>
		/// <param name="y"></param>
		/// <param name="width"></param>
		/// <param name="height"></param>
		/// <param name="specified"></param>
		protected override void SetBoundsCore(int x, int y, int width, int height, BoundsSpecified specified)
		{
			// always default to our preferred width/height
			Size sz = this.PreferredSize;
			// Any requested size is ignored, so the control always stays 32x32 whatever the
			// designer or layout asks for.
			width = sz.Width;
			height = sz.Height;

			base.SetBoundsCore (x, y, width, height, specified);
		}
		#endregion

		#endregion

		#region Events

		#region CaptureStarted

		/// <summary>
		/// Occurs when a new capture process is started.
		/// </summary>
		public event CancelEventHandler CaptureStarted;
		#endregion CaptureStarted
	
		#region CaptureEnded

		/// <summary>
		/// Occurs when the current capture process is complete.
		/// </summary>
		public event EventHandler CaptureEnded;
		#endregion CaptureEnded

		#region CapturedControl

		/// <summary>
		/// Occurs when a new winforms control is captured. A window control is captured by 
		/// positioning the mouse over it so that it is directly under the FinderTool.
		/// </summary>
		public event FinderControlEventHandler CapturedControl;
		#endregion CapturedControl
            
		#endregion Events
	
		#region Static Methods

		#region ControlFromPoint

		/// <summary>
		/// Retrieves the winforms Control at a given mouse location.
		/// </summary>
		/// <param name="pt"></param>
		/// <returns></returns>
		public static Control ControlFromPoint(Point pt)
		{
			try
			{
				// A SecurityException from the native call is swallowed so callers in restricted
				// environments get null instead of an exception.
				return FinderTool.ControlFromPointUnsafe(pt);
			}
			catch (System.Security.SecurityException)
			{
			}

			return null;
		}

		/// <summary>
		/// Retrieves the winforms Control at a given mouse location. Will throw a unauthorized security
		/// exception if called in an untrusted environment.
		/// </summary>
		/// <param name="pt"></param>
		/// <returns></returns>
		private static Control ControlFromPointUnsafe(Point pt)
		{
			// Use unsafe code to call the user32 WindowFromPoint. That should be okay in our visual designers.
			//
			IntPtr hWnd = FinderTool.WindowFromPoint(pt.X, pt.Y);
			
			// WindowFromPoint returns a zero handle when there is no window at the point.
			if (hWnd == IntPtr.Zero)
				return null;

			// Use the static method of the winforms Control to retrieve the Control from hWnd.
			//
			return Control.FromChildHandle(hWnd);
		}
		#endregion ControlFromPoint
	
		#endregion Static Methods
	}

	/// <summary>
	/// Encapsulates data for the CapturedControl event of <see cref="FinderTool"/>.
	/// </summary>
	public class FinderControlEventArgs : ControlEventArgs
	{
		private Rectangle rect = Rectangle.Empty;
		private Point pt = Point.Empty;

		/// <summary>
		/// Initializes a new instance of <see cref="FinderControlEventArgs"/>. 
		/// </summary>
		/// <param name="control"></param>
		/// <param name="pt"></param>
		public FinderControlEventArgs(Control control, Point pt) : base(control)
		{
			// The screen point is kept so listeners can see where the pointer was, even when no
			// control was found.
			this.pt = pt;
		}

		/// <summary>
		/// Gets or sets the display rectangle (in screen coordinates) that will be used to
		/// draw a rectangle around the captured control. This is set to Rectangle.Empty by default.
		/// </summary>
		public Rectangle DisplayRectangle
		{
			get
			{
				return this.rect;
			}
			set
			{ 
				this.rect = value;
			}
		}

		/// <summary>
		/// Gets the mouse location.
		/// </summary>
		public Point ScreenLocation
		{
			get
			{
				return this.pt;
			}
		}
	}
}
