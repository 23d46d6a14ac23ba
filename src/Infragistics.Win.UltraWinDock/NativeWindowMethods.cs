/*
 * Wraps user32 and gdi32 calls used by the docking UI. These show a form without activating it,
 * draw inverted outline frames directly onto the screen, build tab-shaped regions, reset tree
 * tooltips, close forms through the system close command and read caption gradient colors. Public
 * methods assert UnmanagedCode before calling the private API helpers. When that throws, they fall
 * back to managed equivalents such as ControlPaint.FillReversibleRectangle, Form.Show, Form.Close
 * or Color.Empty. Frame drawing shares one lazily created pattern brush, which is deleted at
 * application exit. Inverting the same frame twice restores the screen, so callers erase an old
 * frame by drawing it again.
 */
namespace Infragistics.Win.UltraWinDock
{
	
	#region Using directives

	using System;
	using System.Drawing;
	using System.Windows.Forms;
	using System.Runtime.InteropServices;
    using System.Security;
    using System.Security.Permissions;

	#endregion // Using directives

    [ComVisibleAttribute(false), SuppressUnmanagedCodeSecurity()]
	internal partial class NativeWindowMethods
	{
		#region Structure: POINT
		/// <summary>
		/// Managed mirror of the native POINT, used as the field type of MINMAXINFO.
		/// </summary>
		internal struct POINT
		{
			internal int X;
			internal int Y;
			internal POINT( int x, int y )
			{
				this.X = x;
				this.Y = y;
			}
			internal Point Point
			{
				get { return new Point( this.X, this.Y ) ; }
			}
			internal static POINT FromPoint( Point point )
			{
				return new POINT( point.X, point.Y ) ;
			}
		} //end struct Win32.POINT
		#endregion // Structure: POINT

		#region Structure: MINMAXINFO
		// Used by the WM_GETMINMAXINFO message.
		internal struct MINMAXINFO 
		{
			/// <summary>
			/// Field order follows the native layout that WM_GETMINMAXINFO passes. Changing the
			/// order would misalign every field.
			/// </summary>
			public POINT ptReserved;
			public POINT ptMaxSize; 
			public POINT ptMaxPosition; 
			public POINT ptMinTrackSize;
			public POINT ptMaxTrackSize;
		}
		#endregion // Structure: MINMAXINFO
	
		#region Methods: PInvoke
		/// <summary>
		/// Raster operation passed to PatBlt that inverts the destination through the brush
		/// pattern, so painting the same area twice restores it.
		/// </summary>
		private const int PatInvert = 0x005A0049;
		private const int SW_SHOWNA = 8;
		private const int SW_SHOWNOACTIVATE = 4;
		private const int SWP_NOACTIVATE = 0x0010;
		private const int SWP_SHOWWINDOW = 0x0040;
		private const int HWND_TOP = 0;
		private const int HWND_BOTTOM = 1;
		private const int HWND_TOPMOST = -1;
		private const int HWND_NOTOPMOST = -2;
		private const int SWP_NOSIZE = 0x0001;
		private const int SWP_NOMOVE = 0x0002;
		private const int SWP_NOSENDCHANGING = 0x0400;
		private const int GWL_STYLE = -0x0010;
		private const int TVS_NOTOOLTIPS = 0x0080;
		private const int WM_SYSCOMMAND = 0x0112;
		private const int SC_CLOSE = 0xF060;
		private const int COLOR_GRADIENTACTIVECAPTION = 27;
		private const int COLOR_GRADIENTINACTIVECAPTION = 28;
		/// <summary>
		/// Created on first use by PatternBrush and shared by every frame drawn through
		/// DrawReversibleFrameAPI.
		/// </summary>
		private static IntPtr patternBrush= IntPtr.Zero;
		/// <summary>
		/// Set only by the static constructor. When false, the gradient caption properties return
		/// Color.Empty without calling GetSysColor.
		/// </summary>
		private static bool supportsGradientCaption = false;

		internal const int WM_GETMINMAXINFO = 0x0024;
		internal const int WM_NCRBUTTONUP = 0x00A5;


		[DllImport("gdi32.dll", SetLastError = true)]
			private static extern int PatBlt(IntPtr hdc,int x,int y,int width,int height,int rop);

		[DllImport("user32.dll", SetLastError = true)]
		private static extern IntPtr GetDC(IntPtr hwnd);

		[DllImport("user32.dll", SetLastError = true)]
		private static extern int ReleaseDC(IntPtr hwnd, IntPtr hdc);


		[DllImport("gdi32", CharSet = CharSet.Auto, ExactSpelling = true)]
		private static extern IntPtr CreateBitmap(int width, int height,
			int nPlanes, int bitCount, short[] lpBits);

		[DllImport("gdi32", CharSet = CharSet.Auto, ExactSpelling = true)]
		private static extern IntPtr CreatePatternBrush(IntPtr hBitmap);

		[DllImport("gdi32", CharSet = CharSet.Auto, ExactSpelling = true)]
		private static extern int DeleteObject(IntPtr hObject);

		[DllImport("gdi32", CharSet = CharSet.Auto, ExactSpelling = true)]
		private static extern IntPtr SelectObject(IntPtr hdc, IntPtr hObject);
		
		[DllImport("user32", CharSet = CharSet.Auto, ExactSpelling = true)]
		private static extern bool SetWindowPos( int hWnd, int hWndInsertAfter, int x, int y, int cx, int cy, int flags ) ;
		
		[DllImport("user32", CharSet = CharSet.Auto, ExactSpelling = true)]
		private static extern bool ShowWindow( int hWnd, int nCmdShow ) ;
		
		[DllImport("user32", CharSet = CharSet.Auto)]
		private static extern int GetWindowLong( IntPtr hwnd, int nIndex ) ;
		
		[DllImport("user32", CharSet = CharSet.Auto)]
		private static extern int SetWindowLong( IntPtr hwnd, int nIndex, int dwNewLong ) ;
		
		[DllImport("user32", CharSet = CharSet.Auto)]
		private static extern int SendMessage( IntPtr hwnd, int wMsg, IntPtr wParam, IntPtr lParam ) ;
		
		[DllImport("user32", CharSet = CharSet.Auto)]
		private static extern int GetSysColor( int nIndex ) ;

		/// <summary>
		/// Gradient caption colors are read only on NT version 5 or later, or on Win9x version 4 or
		/// later. Other platforms leave the flag false; for example, NT 4.0 gives false.
		/// </summary>
		static NativeWindowMethods( )
		{
			OperatingSystem os = System.Environment.OSVersion;
			if (os.Platform == PlatformID.Win32NT)
			{
				supportsGradientCaption = os.Version.Major >= 5;
			}
			else if (os.Platform == PlatformID.Win32Windows)
			{
				supportsGradientCaption = os.Version.Major >= 4;
			}
		}

		private static IntPtr PatternBrush
		{
			get
			{
				// Built once. The ApplicationExit handler is registered at the same moment, so the
				// brush is deleted when the application exits.
				if (patternBrush == IntPtr.Zero)
				{
					Application.ApplicationExit += new EventHandler( OnApplicationExit );
					// An 8x8 monochrome bitmap with one plane and one bit per pixel, built from
					// the listed rows.
					IntPtr hBitmap = CreateBitmap(8, 8, 1, 1, new short[] 
						{
							0x55, 0xAA, 0x55, 0xAA,
							0x55, 0xAA, 0x55, 0xAA
						});
					patternBrush = CreatePatternBrush(hBitmap);
					// The brush does not depend on the bitmap once created, so the bitmap handle
					// is freed right away.
					DeleteObject(hBitmap);
				}
				return patternBrush;
			}
		}
		#endregion // Methods: PInvoke

		#region Methods: Public

		internal static void ShowNoActivate(Form form, Point location, bool topmost)
		{
			try
			{

				SecurityPermission sp = 
					new SecurityPermission(SecurityPermissionFlag.UnmanagedCode);
				sp.Assert();


				// Ensures a native handle exists before Handle is read for SetWindowPos.
				if (!form.IsHandleCreated)
				{
					form.CreateControl();
				}
				
				int hWnd = form.Handle.ToInt32();
				
				// SWP_NOSIZE makes the zero width and height be ignored, keeping the form's
				// current size. SWP_SHOWWINDOW with SWP_NOACTIVATE shows the form without taking
				// focus.
				SetWindowPosApi(hWnd, 
					topmost ? HWND_TOPMOST : HWND_TOP,
					location.X, location.Y, 
					0, 0, 
					SWP_SHOWWINDOW | SWP_NOSIZE | SWP_NOACTIVATE);
			}
			catch(Exception)
			{
				// in semi-trusted scenarios
				form.StartPosition = FormStartPosition.Manual;
				// Managed fallback path. Show can activate the form, so the owner, if there is
				// one, is passed to UltraDockManager.Focus afterward.
				form.TopMost = topmost;
				form.Location = location;
				form.Show();

				if (null != form.Owner)
					UltraDockManager.Focus(form.Owner);
			}
		} 
		
		internal static void FillReversibleFrame(Rectangle rect)
		{
			// Using the longer side as the border width makes GetRects treat the rect as too thin
			// for a frame and return it whole, so the entire area is inverted. For example, a
			// 100x40 rect gets width 100, and since 100 <= 200 it yields one rectangle.
			int width = Math.Max(rect.Width, rect.Height);
			NativeWindowMethods.DrawReversibleFrame(rect, width, Rectangle.Empty);
		}

		internal static void DrawReversibleFrame(Rectangle rect)
		{
			NativeWindowMethods.DrawReversibleFrame(rect, Rectangle.Empty);
		}

		
		internal static void DrawReversibleFrame(Rectangle rect, Rectangle previousRect)
		{
			// The default thickness is the system frame border width.
			int width = SystemInformation.FrameBorderSize.Width;
			DrawReversibleFrame(rect, width, previousRect);
		}

		
		internal static void DrawReversibleFrame(Rectangle rect, int width, Rectangle previousRect)
		{			
			// A zero width draws nothing. An identical previous and new rect is skipped, since
			// erasing and then redrawing the same frame would leave the screen unchanged.
			if (width == 0 || rect == previousRect)
				return;
			
			try
			{

				SecurityPermission sp = 
					new SecurityPermission(SecurityPermissionFlag.UnmanagedCode);
				sp.Assert();


				
				// The old frame is inverted again first to erase it, then the new one is drawn. An
				// empty rect on either side is skipped, so an empty previousRect only draws and an
				// empty rect only erases.
				if (!previousRect.IsEmpty)
				{
					DrawReversibleFrameAPI(previousRect, width);
				}

				if (!rect.IsEmpty)
				{
					DrawReversibleFrameAPI(rect, width);
				}
			}
			catch
			{
				// Managed fallback when the assert or GetDC throws. The same strips are inverted
				// with ControlPaint, in the same erase-then-draw order.
				if (!previousRect.IsEmpty)
				{
					Rectangle[] rects = GetRects(previousRect, width);

					foreach(Rectangle frameRect in rects)
					{
						ControlPaint.FillReversibleRectangle(frameRect, SystemColors.Control);
					}				
				}

				if (!rect.IsEmpty)
				{
					Rectangle[] rects = GetRects(rect, width);

					foreach(Rectangle frameRect in rects)
					{
						ControlPaint.FillReversibleRectangle(frameRect, SystemColors.Control);
					}
				}

			}
		}
		
		internal static void DrawTabRectFrame(Rectangle rect, Infragistics.Win.UltraWinDock.Location location)
		{
			int width = SystemInformation.FrameBorderSize.Width;
			DrawTabRectFrame(rect, width, location);
		}
		
		
		internal static void DrawTabRectFrame(Rectangle rect, int lineWidth, Infragistics.Win.UltraWinDock.Location location)
		{			
			// A zero line width or a zero-size rect draws nothing, as does a null result from
			// GetTabRects.
			if (lineWidth == 0 || rect.Width == 0 || rect.Height == 0)
				return;
			Rectangle[] rects = GetTabRects(rect, lineWidth, location);
			if (rects == null)
				return;
			
			try
			{

				SecurityPermission sp = 
					new SecurityPermission(SecurityPermissionFlag.UnmanagedCode);
				sp.Assert();
				
				// All tab strips are inverted within a single screen DC session.
				DrawReversibleFrameAPI(rects);
			}
			catch
			{
				foreach(Rectangle frameRect in rects)
				{
					ControlPaint.FillReversibleRectangle(frameRect, SystemColors.Control);
				}
			}
		}

		internal static Region GetTabRegion(Rectangle screenRect, Infragistics.Win.UltraWinDock.Location location)
		{
			int width = SystemInformation.FrameBorderSize.Width;

			return GetTabRegion(screenRect, width, location);
		}

		internal static Region GetTabRegion(Rectangle screenRect, int width, Infragistics.Win.UltraWinDock.Location location)
		{
			// The give screen rect's location might not be (0,0). We need a region whose
			// top left will always be (0,0) and below or to the right of its location is 
			// when it occupies a non-zero area. In other words, as the result of this
			// method we need to create a region of the screenRect and offset its location
			// to (0,0).
			//					
			screenRect.Location = Point.Empty;

			// Rects 0 to 3 are unioned into one bounding rectangle. When at least six exist, rects
			// 5 onward are unioned into a second rectangle that is added to the region. Rect 4 is
			// in neither union.
			Rectangle[] rects = GetTabRects(screenRect, width, location);

			// If fewer than expected number of rects were returned
			if (rects.Length < 4)
			{
				return new Region( screenRect );
			}

			Rectangle outerRect = rects[0];
			
			for (int i = 1; i < 4; i++)
			{
				Rectangle r = rects[i];

				// Rectangle.Union gives the bounding box, so any gaps between the strips are
				// filled in the region.
				outerRect = Rectangle.Union(outerRect, r);
			}
			
			Region winRgn = new Region( outerRect );

			// If fewer than expected number of rects were returned
			if (rects.Length < 6)
			{
				return winRgn;
			}

			outerRect = rects[5];
			
			for (int i = 6; i < rects.Length; i++)
			{
				Rectangle r = rects[i];

				outerRect = Rectangle.Union(outerRect, r);
			}

			winRgn.Union( outerRect );

			return winRgn;
		}

		// Resets the tooltips of the tree.

		internal static void ResetTreeTooltips( TreeView tree )
		{
			// Control.Handle will create the handle.
			//
			if ( null == tree || ! tree.IsHandleCreated )
				return;

			// Failures such as a refused assert are ignored, leaving the tree unchanged.
			try
			{
				SecurityPermission sp = 
					new SecurityPermission(SecurityPermissionFlag.UnmanagedCode);
				sp.Assert();
				ResetTreeToolTipsAPI( tree );
			}
			catch{}
		}
		
		internal static void CloseForm( Form form )
		{
			// Nothing is done without a live handle or while the form is being disposed.
			if ( null == form || ! form.IsHandleCreated || form.Disposing || form.IsDisposed )
				return;
			
			// If the control doesn't have the unmanned code security permission
			// then call form.Close() which should still work. We can't send the
			// WM_SYSCOMMAND because there isn't any fire wall for it.
            SecurityPermission sp = 
                new SecurityPermission(SecurityPermissionFlag.UnmanagedCode);
            try
            {
                // Demand checks the callers' permission rather than asserting it. Without that
                // permission, the form is closed through the managed Close instead.
                sp.Demand();
            }
            catch
            {
                form.Close();
                return;
            }

			// WM_SYSCOMMAND with SC_CLOSE closes the form the same way the Close command of its
			// system menu does.
			SendMessageApi( form.Handle, WM_SYSCOMMAND, new IntPtr(SC_CLOSE), IntPtr.Zero );
		}

		internal static Color ActiveCaptionGradient
		{
			get
			{
				// Color.Empty signals that no gradient color is available, both on older systems
				// and when reading the color fails.
				return supportsGradientCaption ? GetSystemColor( COLOR_GRADIENTACTIVECAPTION ) : Color.Empty;
			}
		}

		internal static Color InactiveCaptionGradient
		{
			get
			{
				return supportsGradientCaption ? GetSystemColor( COLOR_GRADIENTINACTIVECAPTION ) : Color.Empty;
			}
		}
		#endregion // Methods: Public

		#region Methods: Private

		#region GetRects
		/// <summary>
		/// Splits a frame of the given thickness into four non-overlapping strips, so each pixel is
		/// inverted exactly once; overlapping corners would be inverted twice and reappear
		/// unchanged. For rect (0,0,100,50) and width 4 this gives top (0,0,100,4), right
		/// (96,4,4,42), bottom (0,46,100,4) and left (0,4,4,42).
		/// </summary>
		private static Rectangle[] GetRects(Rectangle rect, int width)
		{
			Rectangle[] rects;

			// A rect no wider or taller than twice the thickness has no hollow center, so it is
			// inverted as one piece.
			if (rect.Width <= width * 2 || rect.Height <= width * 2)
			{
				rects = new Rectangle[] { rect };
			}
			else
			{
				rects = new Rectangle[] { 
											new Rectangle(rect.X , rect.Y, rect.Width, width),
											new Rectangle(rect.Right - width , rect.Y + width,  width, rect.Height - width * 2),
											new Rectangle(rect.X, rect.Bottom - width, rect.Width, width),
											new Rectangle(rect.X, rect.Y + width, width , rect.Height - width * 2 )
										};
			}
			return rects;

		}
		#endregion

		#region DrawReversibleFrameAPI
		private static bool DrawReversibleFrameAPI(Rectangle[] rects)
		{
			if (rects == null)
				return false;

			IntPtr screen = IntPtr.Zero;
			IntPtr prevBrush = IntPtr.Zero;
			// A zero window handle gives a device context for the whole screen, so drawing lands
			// on top of all windows.
			IntPtr hdc = GetDC(screen);
			// A missing DC is thrown as an exception, so the public caller's catch falls back to
			// ControlPaint.
			if(hdc == IntPtr.Zero)
				throw new ArgumentOutOfRangeException();

			try
			{
				// Keeps the previously selected brush so the finally block can restore it before
				// releasing the DC.
				prevBrush = SelectObject(hdc, PatternBrush);
				
				foreach(Rectangle frameRect in rects)
				{
					PatBlt(hdc, frameRect.X, frameRect.Y, frameRect.Width, frameRect.Height, PatInvert);
				}

				return true;
			}
			catch
			{
				// Errors raised while drawing are returned as false rather than thrown, so they
				// never reach the callers' ControlPaint fallback.
				return false;
			}
			finally
			{
				SelectObject(hdc, prevBrush);
				ReleaseDC(screen, hdc);
			}
		}  
		#endregion

		#region DrawReversibleFrameAPI
		/// <summary>
		/// Splits the rect into frame strips with GetRects and inverts them on the screen DC.
		/// </summary>
		private static void DrawReversibleFrameAPI(Rectangle rect, int width)
		{
			Rectangle[] rects = NativeWindowMethods.GetRects(rect, width);
			NativeWindowMethods.DrawReversibleFrameAPI(rects);
		}  
		#endregion

		#region OnApplicationExit
		/// <summary>
		/// Frees the shared pattern brush if PatternBrush ever created it.
		/// </summary>
		private static void OnApplicationExit( object sender, EventArgs e )
		{
			if ( patternBrush != IntPtr.Zero )
			{
				DeleteObject(patternBrush) ;
			}
		}
		#endregion

		#region ResetTreeToolTipsAPI
		/// <summary>
		/// Returns early when the tree already has TVS_NOTOOLTIPS. Otherwise it sets that style bit
		/// and then clears it, leaving the style word as it started.
		/// </summary>
		private static void ResetTreeToolTipsAPI( TreeView tree )
		{
			IntPtr hWnd = tree.Handle;
			int style = GetWindowLong( hWnd, GWL_STYLE );
			if ( 0 != ( style & TVS_NOTOOLTIPS ) )
				return;

			SetWindowLong( hWnd, GWL_STYLE, style | TVS_NOTOOLTIPS );
			SetWindowLong( hWnd, GWL_STYLE, style & ~TVS_NOTOOLTIPS );
		}
		#endregion

		#region SendMessageApi
		private static void SendMessageApi( IntPtr hwnd, int msg, IntPtr wParam, IntPtr lParam )
		{
			SendMessage( hwnd, msg, wParam, lParam );
		}
		#endregion

		#region SetWindowPosApi
		private static bool SetWindowPosApi( int hWnd, int hWndInsertAfter, int x, int y, int cx, int cy, int flags )
		{
			return SetWindowPos( hWnd, hWndInsertAfter, x, y, cx, cy, flags ) ;
		}
		#endregion

		#region GetSystemColor
		/// <summary>
		/// If the UnmanagedCode assert or the native call throws, Color.Empty is returned instead
		/// of the exception.
		/// </summary>
		private static Color GetSystemColor( int colorIndex )
		{
            SecurityPermission sp =
                new SecurityPermission(SecurityPermissionFlag.UnmanagedCode);
            try
            {
                sp.Assert();
			    return GetSystemColorUnsafe( colorIndex );
            }
            catch
            {
                // cant call the unsafe version, return something 
                // to avoid the exception
                return Color.Empty;
            }
		}
		#endregion

		#region GetSystemColorUnsafe
		private static Color GetSystemColorUnsafe( int colorIndex )
		{
			// GetSysColor returns a Win32 COLORREF value, which ColorTranslator.FromWin32 converts
			// to a Color.
			int color = GetSysColor( colorIndex );
			return ColorTranslator.FromWin32( color );
		}
		#endregion

		#endregion // Methods: Private
	}
}
