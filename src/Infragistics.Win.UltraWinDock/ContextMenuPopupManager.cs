/*
 * Takes over a popup context menu's native window so that an UltraContextMenuManager, rather than
 * the system, draws its frame and background. Subclass lazily creates one static
 * ContextMenuPopupManager and, while holding a lock on the type, registers one ContextMenuPopup
 * per window handle in a Hashtable. Each popup changes the window's border styles, records how
 * much frame those styles add, and then in WndProc resizes the window, reserves a non-client
 * border of the manager's widths, and routes erasing, frame painting and printing to the manager.
 * On WM_NCDESTROY the popup raises DestroyWindow, and the manager removes that handle from its
 * table under the same lock.
 */
using System;
using System.Drawing;
using System.Collections;
using System.Drawing.Design;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using System.Security;
using Infragistics.Win;

namespace Infragistics.Win.UltraWinDock
{
	namespace Menus
	{
		#region ContextMenuPopupManager Class

		internal class ContextMenuPopupManager
		{
			#region ContextMenuPopup class
			
			/// <summary>
			/// Wraps one menu window handle and intercepts its messages once AssignHandle has run
			/// in the constructor.
			/// </summary>
			protected class ContextMenuPopup : System.Windows.Forms.NativeWindow
			{
				#region Constants

				private const int WM_ERASEBKGND			= 0x0014;
				private const int WM_WINDOWPOSCHANGING	= 0x0046;
				private const int WM_WINDOWPOSCHANGED	= 0x0047;
				private const int WM_NCDESTROY			= 0x0082;
				private const int WM_NCCALCSIZE			= 0x0083;
				private const int WM_NCHITTEST			= 0x0084;
				private const int WM_NCPAINT			= 0x0085;
				private const int WM_PRINT				= 0x0317;
				private const int WM_PRINTCLIENT		= 0x0318;

				private const uint SWP_NOSIZE			= 0x0001;

				#endregion // Constants

				#region Private Variables

				/// <summary>
				/// Values returned by the style updates; they are later the styles passed to
				/// AdjustWindowRectEx to measure the frame.
				/// </summary>
				private NativeWindowMethods.WindowStyle originalWindowStyle;
				private NativeWindowMethods.WindowStyleEx originalWindowStyleEx;

				private	UltraContextMenuManager menu = null;

				/// <summary>
				/// Width and height that the system frame adds to the window. WINDOWPOS handling
				/// subtracts them so the manager's border widths can be added in their place.
				/// </summary>
				private int extraX = 0;
				private int extraY = 0;

				#endregion // Private Variables

				#region Delegates
				public event EventHandler DestroyWindow;
				#endregion // Delegates

				#region Constructors
				internal ContextMenuPopup(UltraContextMenuManager menu, IntPtr hwnd)
				{
					this.menu = menu;

					// The styles are changed before AssignHandle, so messages caused by the style
					// change are not routed through this WndProc.
					originalWindowStyle = NativeWindowMethods.UpdateWindowStyle(hwnd, 
						NativeWindowMethods.WindowStyle.WS_OVERLAPPED,
						NativeWindowMethods.WindowStyle.WS_BORDER);

					originalWindowStyleEx = NativeWindowMethods.UpdateWindowStyleEx(hwnd,
						NativeWindowMethods.WindowStyleEx.WS_EX_LEFT,
						NativeWindowMethods.WindowStyleEx.WS_EX_DLGMODALFRAME |
						NativeWindowMethods.WindowStyleEx.WS_EX_WINDOWEDGE);

					NativeWindowMethods.RECT rect = new NativeWindowMethods.RECT();
					// AdjustWindowRectEx grows the empty rectangle by the frame. For example, a
					// 1-pixel border gives -1,-1,1,1, so extraX and extraY are both 2.
					NativeWindowMethods.AdjustWindowRectEx(
						ref rect,
						originalWindowStyle,
						false,
						originalWindowStyleEx);

					extraX = rect.Right - rect.Left;
					extraY = rect.Bottom - rect.Top;

					base.AssignHandle(hwnd);
				}
				#endregion // Constructors

				#region Events

				/// <summary>
				/// Called when the window is destroyed.
				/// </summary>
				/// <param name="e">EventArgs that contains the event data.</param>
				protected virtual void OnDestroyWindow(EventArgs e)
				{
					// Raised from WM_NCDESTROY before base.WndProc runs, so the handle is still
					// assigned when the manager reads it.
					if (this.DestroyWindow != null)
						this.DestroyWindow(this, e);
				}
				#endregion // Events

				#region Private Methods

				#region Location
				/// <summary>
				/// Screen coordinates of the window's top-left corner, used to move a screen-space
				/// update region into window coordinates.
				/// </summary>
				private Point Location
				{
					get
					{
						NativeWindowMethods.RECT rect = new NativeWindowMethods.RECT();
						NativeWindowMethods.GetWindowRect(this.Handle, ref rect);
						return new Point(rect.Left, rect.Top);
					}
				}
				#endregion // Location

				#region Size
				private Size Size
				{
					get
					{
						NativeWindowMethods.RECT rect = new NativeWindowMethods.RECT();
						NativeWindowMethods.GetWindowRect(this.Handle, ref rect);
						return new Size(rect.Right - rect.Left, rect.Bottom - rect.Top);
					}
				}
				#endregion // Size

				#region DesktopBounds
				private Rectangle DesktopBounds
				{
					get
					{
						NativeWindowMethods.RECT rect = new NativeWindowMethods.RECT();
						NativeWindowMethods.GetWindowRect(this.Handle, ref rect);
						return rect.ToRectangle();
					}
				}
				#endregion // DesktopBounds

				#region DisplayRectangle
				/// <summary>
				/// Returns the rectangle into which the client object should draw to
				/// </summary>
				private Rectangle DisplayRectangle
				{
					get
					{
						// Covers the whole window, frame included, with its origin at 0,0 in
						// window coordinates.
						return new Rectangle(Point.Empty, this.Size);
					}
				}
				#endregion // DisplayRectangle

				#endregion // Private Methods

				#region Protected Methods

				#region WndProc
				/// <summary>
				/// Called when the window procedure gets a message
				/// </summary>
				/// <param name="m"></param>
				protected override void WndProc(ref Message m)
				{
					// Only a few messages get custom handling, all others go
					// straight to the default window procedure.
					switch (m.Msg)
					{
						// Messages outside this list go straight to the default procedure and skip
						// the second switch.
						case WM_ERASEBKGND:
						case WM_WINDOWPOSCHANGING:
						case WM_NCCALCSIZE:
						case WM_PRINT:
						case WM_NCDESTROY:
						case WM_NCPAINT:
							break;

						default:
							base.WndProc(ref m);
							return;
					}

					switch(m.Msg)
					{
						// Composes the window offscreen: the manager draws the background and
						// frame, and the client then prints itself through WM_PRINTCLIENT. The
						// bitmap is copied to the DC in WParam. On success the method returns
						// without calling base. On an exception, break runs the finally block and
						// then passes the message to base.
						case WM_PRINT:
						{
							Rectangle wholeRect = this.DisplayRectangle;
							Bitmap bmp = null;
							PaintEventArgs pea = null;
							Graphics graphics = null, dcGraphics = null;
							IntPtr dcHandle = IntPtr.Zero;
							try
							{
								bmp = new Bitmap( wholeRect.Width, wholeRect.Height );
								graphics = Graphics.FromImage( bmp );
								pea = new PaintEventArgs( graphics, wholeRect );

								// Draw the background around the contents
								//
								this.menu.EraseBackground( pea );

								// Erase the non client background
								//
								this.menu.NonClientPaint( pea, wholeRect );

								// Set the DC viewport for the client area printing
								//
								UIElementBorderWidths borderWidth = this.menu.GetBorderWidth();
								dcHandle = graphics.GetHdc();
								NativeWindowMethods.POINT prevOrg = new NativeWindowMethods.POINT();
								prevOrg.X = borderWidth.Left;
								prevOrg.Y = borderWidth.Top;
								// The same struct supplies the new origin and receives the old
								// one. The later call with its values therefore restores the
								// origin, and the border offset makes client drawing land inside
								// the frame.
								NativeWindowMethods.SetViewportOrgEx( dcHandle, prevOrg.X, prevOrg.Y, ref prevOrg );

								NativeWindowMethods.SendMessage( m.HWnd, WM_PRINTCLIENT, dcHandle, m.LParam );

								// Restore the original viewport
								//
								NativeWindowMethods.SetViewportOrgEx( dcHandle, prevOrg.X, prevOrg.Y, ref prevOrg );

								// The HDC is released before the bitmap is read. Zeroing the field
								// keeps the finally block from releasing it a second time.
								graphics.ReleaseHdc( dcHandle );
								dcHandle = IntPtr.Zero;

								// For WM_PRINT, WParam carries the target device context.
								dcGraphics = Graphics.FromHdc( m.WParam );
								dcGraphics.DrawImage( bmp, wholeRect, 0, 0, wholeRect.Width, wholeRect.Height, GraphicsUnit.Pixel );
							}
							catch
							{
								// Leave the message to the default window procedure
								break;
							}
							finally
							{
								if ( IntPtr.Zero != dcHandle )
									graphics.ReleaseHdc( dcHandle );

								if ( null != pea )
									pea.Dispose();

								if ( null != graphics )
									graphics.Dispose();

								if ( null != dcGraphics )
									dcGraphics.Dispose();

								if ( null != bmp )
									bmp.Dispose();
							}
							return;
						}

						case WM_NCDESTROY:
							OnDestroyWindow(EventArgs.Empty);
							break;

						// A WParam of 1 means the whole frame needs repainting. Any other value is
						// a region handle in screen coordinates, and its bounding box is clipped
						// to the window and moved into window coordinates.
						case WM_NCPAINT:
						{
							IntPtr dc	   = IntPtr.Zero;
							Graphics graphics = null;
							IntPtr hwnd	   = m.HWnd;

							try
							{
								Rectangle boundRect;

								if ( 1 == m.WParam.ToInt32() )
								{
									dc	 = NativeWindowMethods.GetWindowDC(m.HWnd);
									boundRect = this.DisplayRectangle;
								}
								else
								{
									dc = NativeWindowMethods.GetWindowDC(m.HWnd);

									NativeWindowMethods.RECT bounds = new NativeWindowMethods.RECT();
									NativeWindowMethods.GetRgnBox(m.WParam, ref bounds);
									boundRect = bounds.ToRectangle();

									// Make sure the window area and the update region intersects
									//
									Rectangle desktop = this.DesktopBounds;
									boundRect.Intersect(desktop);
									Point p = this.Location;
									// For example, a window at 100,200 with a region box at
									// 110,205 of size 40x10 yields 10,5 of size 40x10.
									boundRect.Offset(-p.X, -p.Y);
								}

								if (dc != IntPtr.Zero)
								{
									graphics = Graphics.FromHdc(dc);

									PaintEventArgs pea = new PaintEventArgs(graphics, boundRect);
									// When the manager reports that it painted the frame, the
									// method returns zero without calling base, so the system
									// frame is not drawn. The finally block still releases the DC.
									if (this.menu.NonClientPaint(pea, this.DisplayRectangle))
									{
										m.Result = IntPtr.Zero;
										return;
									}
								}
							}
							finally
							{
								if ( null != graphics )
									graphics.Dispose();

								if (dc != IntPtr.Zero)
									NativeWindowMethods.ReleaseDC(hwnd, dc);
							}
							break;
						}

						case WM_NCHITTEST:
							break;

						// Never forwarded to the default procedure, so the system's background
						// erase does not run.
						case WM_ERASEBKGND:
						{
							Graphics graphics = null;

							try
							{
								graphics = Graphics.FromHdc(m.WParam);

								Rectangle bounds = this.DisplayRectangle;

								PaintEventArgs pea = new PaintEventArgs(graphics, bounds);
								if (this.menu.EraseBackground(pea))
									m.Result = new IntPtr(0);
							}
							finally
							{
								if ( null != graphics )
									graphics.Dispose();
							}
							return;
						}
							 
						case WM_WINDOWPOSCHANGING:
						case WM_WINDOWPOSCHANGED:
						{
							NativeWindowMethods.WINDOWPOS windowPos = 
								(NativeWindowMethods.WINDOWPOS)m.GetLParam(typeof(NativeWindowMethods.WINDOWPOS));

							// Messages that carry no new size are left unchanged.
							if ( 0 != (windowPos.flags & SWP_NOSIZE) )
								break;

							UIElementBorderWidths border = this.menu.GetBorderWidth();
							// Swaps the system frame for the manager's border. For example, a
							// width of 120 with extraX 6 and left plus right borders of 1 each
							// becomes 116.
							windowPos.cx -= extraX;
							windowPos.cy -= extraY;

							windowPos.cx += border.Left + border.Right;
							windowPos.cy += border.Top + border.Bottom;

							// Writes the adjusted struct back into the message memory so the
							// system uses the new size.
							Marshal.StructureToPtr(windowPos, m.LParam, false);
							break;
						}

						case WM_NCCALCSIZE:
							// When WParam is 1, the first rectangle holds the proposed window
							// bounds and, on return, gives the client area. Shrinking it by the
							// border widths reserves the non-client border that WM_NCPAINT draws.
							if ( 1 == m.WParam.ToInt32() )
							{
								NativeWindowMethods.NCCALCSIZE_PARAMS parms = (NativeWindowMethods.NCCALCSIZE_PARAMS)m.GetLParam(typeof(NativeWindowMethods.NCCALCSIZE_PARAMS));

								UIElementBorderWidths borderWidth	= this.menu.GetBorderWidth();

								parms.rectProposed.Left   += borderWidth.Left;
								parms.rectProposed.Right  -= borderWidth.Right;

								parms.rectProposed.Top    += borderWidth.Top;
								parms.rectProposed.Bottom -= borderWidth.Bottom;

								Marshal.StructureToPtr(parms, m.LParam, false);
							}
							break;

						default:
							break;
					}

					// Every handled message that did not return earlier still reaches the default
					// procedure.
					base.WndProc(ref m);
				}
				#endregion // WndProc

				#endregion // Protected Methods
			}
			#endregion // ContextMenuPopup class

			#region Private Variables

			/// <summary>
			/// Created on first use by GetManager. Its creation is protected by the lock taken in
			/// Subclass, not by any lock of its own.
			/// </summary>
			static private ContextMenuPopupManager manager = null;

			#endregion // Private Variables

			#region Constructors
			private ContextMenuPopupManager()
			{
			}
			#endregion // Constructors

			#region Private Methods

			private EventHandler destroyWindowHandler = null;
			/// <summary>
			/// Caches a single delegate instance, so every popup is subscribed through the same
			/// handler.
			/// </summary>
			private EventHandler DestroyWindowHandler
			{
				get
				{
					if ( null == this.destroyWindowHandler )
						this.destroyWindowHandler = new EventHandler(this.OnDestroyWindow);

					return this.destroyWindowHandler;
				}
			}

			private void OnDestroyWindow( object sender, EventArgs e )
			{
				// Takes the same lock as Subclass, so removal cannot interleave with an AddItem on
				// the shared table.
				lock (typeof(ContextMenuPopupManager))
				{
					ContextMenuPopup window = sender as ContextMenuPopup;

					if ( null != window )
						this.Menus.Remove( window.Handle );
				}
			}

			#region Menus

			/// <summary>
			/// Maps a window handle to its ContextMenuPopup and is created on first access.
			/// </summary>
			private Hashtable menus = null;
			private Hashtable Menus
			{
				get
				{
					if ( null == this.menus )
						this.menus = new Hashtable(5);

					return this.menus;
				}
			}
			#endregion // Menus
        
			private void AddItem(UltraContextMenuManager contextMenu, IntPtr hwnd)
			{
				// Destroyed or invalid handles are ignored, and a handle that is already
				// registered is not wrapped twice.
				if (NativeWindowMethods.IsWindow(hwnd) == false)
					return;

				ContextMenuPopup item = manager.FindItem(hwnd);

				// If item exist return
				//
				if (null != item)
					return;
                
				item = new ContextMenuPopup(contextMenu, hwnd);
				// Hashtable.Add would throw on a duplicate key, which the FindItem check above
				// prevents.
				this.Menus.Add(hwnd, item);
				item.DestroyWindow += this.DestroyWindowHandler;
			}

			private ContextMenuPopup FindItem( IntPtr hwnd ) 
			{
				if ( false == this.Menus.ContainsKey(hwnd) )
					return null;

				ContextMenuPopup item = this.Menus[hwnd] as ContextMenuPopup;
				return item;
			}

			private static ContextMenuPopupManager GetManager() 
			{
				if (manager == null)
					manager = new ContextMenuPopupManager();

				return manager;
			}
			#endregion // Private Methods

			#region Internal Methods
			/// <summary>
			/// Entry point for subclassing a menu window. The lock guards both the creation of the
			/// singleton and the changes to its table.
			/// </summary>
			internal static void Subclass(UltraContextMenuManager contextMenu, IntPtr hwnd)
			{
				lock (typeof(ContextMenuPopupManager))
				{
					ContextMenuPopupManager manager = ContextMenuPopupManager.GetManager();
					manager.AddItem(contextMenu, hwnd);
				}
			}
			#endregion // Internal Methods
		}
		#endregion // ContextMenuPopupManager Class
	}
}
