/*
 * Installs a Windows WH_MOUSE hook on the current thread and turns each hooked mouse message into
 * a cancelable MouseHookEventArgs for subscribers of the static MouseHook event. A single
 * MouseHookManager instance is created lazily on the first subscription. Adding a handler installs
 * the hook, and removing the last handler releases it, all under a lock on the type. HookProc
 * reads the native MOUSEHOOKSTRUCT and raises the event, then either swallows the message when a
 * handler sets Cancel or passes it down the hook chain. ControlFromPoint separately maps a screen
 * point to the managed control under it.
 */
#region Using Directives

using System;
using System.Runtime.InteropServices;
using System.Security.Permissions;
using System.ComponentModel;
using System.Security;
using System.Drawing;
using System.Windows.Forms;

#endregion // Using Directives

namespace Infragistics.Win
{
    #region MouseHookEventArgs
	
	/// <summary>
	/// Carries one hooked mouse message. Setting Cancel makes HookProc return 1 instead of calling
	/// the next hook, so Windows discards the message and its window does not receive it.
	/// </summary>
	internal sealed class MouseHookEventArgs : CancelEventArgs
	{
		int hookCode;
		int messageId;
		Point point;
		IntPtr hwnd;
		int hitTestCode;

		internal MouseHookEventArgs(int hookCode, int messageId, Point point, IntPtr hwnd, int hitTestCode)
		{
			this.hookCode = hookCode;
			this.messageId = messageId;
			this.point = point;
			this.hwnd = hwnd;
			this.hitTestCode = hitTestCode;

			// Derives the button from the message id. The field initializer has already set None,
			// so move messages and any id not listed here, such as wheel or X-button messages,
			// keep None. For example WM_NCRBUTTONUP (0x00A5) gives Right.
			switch(messageId)
			{
				case MouseHookManager.WM_MOUSEMOVE:
				case MouseHookManager.WM_NCMOUSEMOVE:
					this.button = MouseButtons.None;
					break;
				case MouseHookManager.WM_LBUTTONDOWN:
				case MouseHookManager.WM_LBUTTONUP:
				case MouseHookManager.WM_LBUTTONDBLCLK:
				case MouseHookManager.WM_NCLBUTTONDOWN:
				case MouseHookManager.WM_NCLBUTTONUP:
				case MouseHookManager.WM_NCLBUTTONDBLCLK:
					this.button = MouseButtons.Left;
					break;
				case MouseHookManager.WM_RBUTTONDOWN:
				case MouseHookManager.WM_RBUTTONUP:
				case MouseHookManager.WM_RBUTTONDBLCLK:
				case MouseHookManager.WM_NCRBUTTONDOWN:
				case MouseHookManager.WM_NCRBUTTONUP:
				case MouseHookManager.WM_NCRBUTTONDBLCLK:
					this.button = MouseButtons.Right;
					break;
				case MouseHookManager.WM_MBUTTONDOWN:
				case MouseHookManager.WM_MBUTTONUP:
				case MouseHookManager.WM_MBUTTONDBLCLK:
				case MouseHookManager.WM_NCMBUTTONDOWN:
				case MouseHookManager.WM_NCMBUTTONUP:
				case MouseHookManager.WM_NCMBUTTONDBLCLK:
					this.button = MouseButtons.Middle;
					break;
			}
		}

		/// <summary>
		/// The ncode the hook procedure received. It can be HC_ACTION or HC_NOREMOVE, because
		/// HookProc raises the event for any non-negative code.
		/// </summary>
		public int HookCode
		{
			get{ return this.hookCode; }
		}

		public int MessageId
		{
			get{ return this.messageId; }
		}

		// unmanaged pointer so return IntPtr
		public IntPtr Hwnd
		{
			get{ return this.hwnd; }
		}

		public Point Point
		{
			get{ return this.point; }
		}
			
		public int HitTestCode
		{
			get{ return this.hitTestCode; }
		}

		/// <summary>
		/// Classifies the message as down, up, move or double click. Ids outside those groups hit a
		/// debug failure and report MouseDown.
		/// </summary>
		public MouseAction MessageType
		{
			get{ return MouseHookManager.GetMouseActionFromMouseMessage(this.messageId); }
		}
		public MouseButtons Button
		{
			get{ return this.button; }
		}

		private MouseButtons button = MouseButtons.None;
    }	
    #endregion // MouseHookEventArgs
	
    [ComVisibleAttribute(false), SuppressUnmanagedCodeSecurity()]
	internal class MouseHookManager
	{
		#region Constants
		
		/// <summary>
		/// Client-area mouse message ids, grouped per button as down, up and double click. The
		/// non-client ids below follow the same order starting from 0x00A1.
		/// </summary>
		internal const int WM_MOUSEMOVE = 0x0200;

		internal const int WM_LBUTTONDOWN = 0x0201;
		internal const int WM_LBUTTONUP = 0x0202;
		internal const int WM_LBUTTONDBLCLK = 0x0203;

		internal const int WM_RBUTTONDOWN = 0x0204;
		internal const int WM_RBUTTONUP = 0x0205;
		internal const int WM_RBUTTONDBLCLK = 0x0206;

		internal const int WM_MBUTTONDOWN = 0x0207;
		internal const int WM_MBUTTONUP = 0x0208;
		internal const int WM_MBUTTONDBLCLK = 0x0209;

		//Non client events
		internal const int WM_NCMOUSEMOVE = 0x00A0;

		internal const int WM_NCLBUTTONDOWN = 0x00A1;
		internal const int WM_NCLBUTTONUP = 0x00A2;
		internal const int WM_NCLBUTTONDBLCLK = 0x00A3;

		internal const int WM_NCRBUTTONDOWN = 0x00A4;
		internal const int WM_NCRBUTTONUP = 0x00A5;
		internal const int WM_NCRBUTTONDBLCLK = 0x00A6;

		internal const int WM_NCMBUTTONDOWN = 0x00A7;
		internal const int WM_NCMBUTTONUP = 0x00A8;
		internal const int WM_NCMBUTTONDBLCLK = 0x00A9;

		internal const int WM_MOUSEWHEEL = 0x020A;

		internal const int WM_NCXBUTTONDOWN = 0x00AB;
		internal const int WM_NCXBUTTONUP = 0x00AC;
		internal const int WM_NCXBUTTONDBLCLK = 0x00AD;
		internal const int WM_XBUTTONDOWN = 0x020B;
		internal const int WM_XBUTTONUP = 0x020C;
		internal const int WM_XBUTTONDBLCLK = 0x020D;

		//Hooks
		internal const int WH_MOUSE = 7;

		//HC_ACTION = 0; Parameter wParam and lParam contain information about a mouse message.
		//HC_NOREMOVE = 3; wParam and lParam parameters contain information about a mouse message. The HC_NOREMOVE - value indicates that the message has not been removed from the message queue (i.e. PM_NOREMOVE was specified).
		internal const int HC_ACTION = 0;
		internal const int HC_NOREMOVE = 0x0003;

		private const int DEFAULT_RETURN_VALUE = 0;
		#endregion

		#region Interop
		
		/// <summary>
		/// Matches the native two-int POINT layout, so it can be read directly out of the hook
		/// structure.
		/// </summary>
		[StructLayout(LayoutKind.Sequential)] 
			private struct POINT
		{
			public int X;
			public int Y;

			// initialize with x/y coordinates
			public POINT(int x, int y)
			{
				this.X = x;
				this.Y = y;
			}

			public Point Point
			{
				get{ return new Point(this.X, this.Y); }
			}

			internal static POINT FromPoint(Point point)
			{
				return new POINT(point.X, point.Y);
			}
		}

		/// <summary>
		/// Sequential layout mirroring the native MOUSEHOOKSTRUCT that lParam points to: cursor
		/// position, target window, hit-test code and extra info, in that order. Reordering the
		/// fields would misread the native memory.
		/// </summary>
		[StructLayout(LayoutKind.Sequential)] 
private struct MOUSEHOOKSTRUCT
{
	public POINT pt;
	public IntPtr hwnd;
	public int hitTestCode;
	public IntPtr extraInfo;
}

		/// <summary>
		/// An hmod of 0 together with a thread id installs a hook that is local to that thread
		/// rather than global.
		/// </summary>
		[DllImport("user32", CharSet = CharSet.Auto)]
		private static extern IntPtr SetWindowsHookEx(int id, HookProcCallback hookProc, System.Int32 hmod, System.Int32 dwThreadId);
			
		[DllImport("user32", CharSet = CharSet.Auto, ExactSpelling = true)]
		private static extern int CallNextHookEx(IntPtr hook, int nCode, IntPtr wParam, IntPtr lParam);
			
		[DllImport("user32", CharSet = CharSet.Auto, ExactSpelling = true)]
		private static extern bool UnhookWindowsHookEx(IntPtr hook); 

		/// <summary>
		/// Managed signature of the hook procedure. One instance is held in hookProc so the native
		/// side never calls a delegate that has been garbage collected.
		/// </summary>
		private delegate int HookProcCallback(int ncode, System.IntPtr wParam, IntPtr lParam);

		[DllImport("user32", CharSet = CharSet.Auto, ExactSpelling = true)]
		private static extern IntPtr WindowFromPoint(Point point);
		#endregion

		#region Events

		/// <summary>
		/// Combined handlers of all subscribers. When removal brings this back to null, the hook is
		/// released.
		/// </summary>
		private static MouseHookEventHandler mouseHookDelegate = null;
		
		internal static event MouseHookEventHandler MouseHook
			{
				add
				{
					// Locking the type serializes subscription with the lazy creation of the
					// single manager and with hook installation, so two threads cannot create two
					// managers.
					lock (typeof(MouseHookManager))
					{
						if (mouseHookDelegate == null)
						{
							mouseHookDelegate = value;
						}
						else
						{
							mouseHookDelegate += value;
						}

						if (mouseHookManager == null)
						{
							mouseHookManager = new MouseHookManager();
						}
						
						// Called on every add. SetHook returns early when a hook is already
						// installed or an earlier attempt threw, so only the first successful
						// subscription actually installs it.
						mouseHookManager.SetHook();
					}
				}
				remove
				{
					lock (typeof(MouseHookManager))
					{
						if (mouseHookDelegate != null)
							mouseHookDelegate -= value;

						// The hook is removed only once the last handler is gone. The manager
						// instance is kept, so a later subscription re-installs the hook through
						// the same object.
						if (mouseHookDelegate == null)
						{
							if (mouseHookManager != null)
							{
								mouseHookManager.ReleaseHook();
							}
						}
					}
				}
			}
		#endregion

		#region ControlFromPoint
		/// <summary>
		/// Asks Windows for the window under the screen point and maps it to its managed Control.
		/// Windows that do not belong to a Control give null, and any exception, such as a refused
		/// permission assert, also gives null.
		/// </summary>
		internal static Control ControlFromPoint(Point pt)
		{
			try
			{

				SecurityPermission sp = 
					new SecurityPermission(SecurityPermissionFlag.UnmanagedCode);
				sp.Assert();


				
				IntPtr hWnd = WindowFromPoint(pt);

				return Control.FromHandle(hWnd);
			}
			catch
			{
				return null;
			}
		}
		#endregion

		#region Member Variables
		//Non Static
		private bool hookfailed = false;
		/// <summary>
		/// Handle returned by SetWindowsHookEx; IntPtr.Zero means no hook is installed. The
		/// hookfailed flag above never resets, so after one install throws, SetHook and ReleaseHook
		/// do nothing on this single manager.
		/// </summary>
		private IntPtr hookHandle = IntPtr.Zero;

		private HookProcCallback hookProc = null;
		private MouseHookManager()
		{
			// The delegate is created once and kept in a field for the life of the manager, so the
			// native hook always refers to the same live callback object.
			this.hookProc = new HookProcCallback(this.HookProc);
		}
		
		private static MouseHookManager mouseHookManager = null;
		#endregion

		#region Implementation

		#region SetHook
		/// <summary>
		/// If SetWindowsHookEx returns IntPtr.Zero without throwing, hookHandle stays zero and the
		/// next subscription tries to install the hook again.
		/// </summary>
		private void SetHook()
		{
			if (this.hookfailed || this.hookHandle != IntPtr.Zero)
				return;
			
			try
			{
				SecurityPermission sp = 
					new SecurityPermission(SecurityPermissionFlag.UnmanagedCode);
				sp.Assert();
				
				// Passes the current native thread id, so only mouse messages for this thread's
				// windows reach HookProc.
				this.hookHandle = (IntPtr)SetWindowsHookEx(MouseHookManager.WH_MOUSE, 
					this.hookProc, 
					0, 
					AppDomain.GetCurrentThreadId());

				CodeAccessPermission.RevertAssert();
			}
			catch
			{
				// A thrown exception, for example from the UnmanagedCode assert, marks the manager
				// as failed so no further install is attempted.
				System.Diagnostics.Debug.Assert(false, "Mouse Hook Failed");
				this.hookfailed = true;
			}
			
		}
		#endregion

		#region ReleaseHook
		private void ReleaseHook()
		{
			if (this.hookfailed || this.hookHandle == IntPtr.Zero)
				return;

			try
			{
				SecurityPermission sp = 
					new SecurityPermission(SecurityPermissionFlag.UnmanagedCode);
				sp.Assert();
				
				UnhookWindowsHookEx(this.hookHandle);
				// Zeroing the handle lets a later SetHook install a fresh hook.
				this.hookHandle = IntPtr.Zero;

				CodeAccessPermission.RevertAssert();
			}
			catch{}
		}
		#endregion

		#region HookProc
		/// <summary>
		/// Called by Windows for each mouse message this thread retrieves. A negative ncode is
		/// passed straight on without inspection. Otherwise lParam points to a MOUSEHOOKSTRUCT and
		/// wParam holds the message id.
		/// </summary>
		private int HookProc(int ncode, System.IntPtr wParam, IntPtr lParam)
			{
				//If ncode is less than zero then return the call to CallNextHookEx, don't 
				//process the message
				if (ncode >= 0)
				{
					// Copies the native structure into a managed value before building the event
					// arguments.
					MouseHookManager.MOUSEHOOKSTRUCT mhs = (MouseHookManager.MOUSEHOOKSTRUCT)Marshal.PtrToStructure(lParam, typeof(MouseHookManager.MOUSEHOOKSTRUCT));
					MouseHookEventArgs e = new MouseHookEventArgs(ncode, (int)wParam, mhs.pt.Point, mhs.hwnd,(int)mhs.hitTestCode);

					RaiseMouseHookEvent(e);

					// Returning nonzero tells Windows to discard the message, and the next hook in
					// the chain is skipped.
					if (e.Cancel)
						return 1;
				}
				// Messages that were not cancelled continue down the chain, so other hooks and the
				// target window still receive them.
				return CallNextHookEx(this.hookHandle, ncode, wParam, lParam);
			}
		#endregion

		#region GetMouseActionFromMouseMessage
		/// <summary>
		/// Client and non-client variants of the left, right and middle button messages map the
		/// same way. For example, WM_NCMBUTTONDBLCLK gives DoubleClick.
		/// </summary>
		internal static MouseAction GetMouseActionFromMouseMessage(int messageID)
		{
			switch(messageID)
			{
				case WM_NCLBUTTONDOWN:
				case WM_RBUTTONDOWN:
				case WM_NCRBUTTONDOWN:
				case WM_MBUTTONDOWN:
				case WM_NCMBUTTONDOWN:
				case WM_LBUTTONDOWN:
					return MouseAction.MouseDown;

				case WM_NCLBUTTONUP:
				case WM_RBUTTONUP:
				case WM_NCRBUTTONUP:
				case WM_MBUTTONUP:
				case WM_NCMBUTTONUP:
				case WM_LBUTTONUP:
					return MouseAction.MouseUp;
				
				case WM_MOUSEMOVE:
				case WM_NCMOUSEMOVE:
					return MouseAction.MouseMove;


				case WM_NCLBUTTONDBLCLK:
				case WM_LBUTTONDBLCLK:
				case WM_RBUTTONDBLCLK:
				case WM_NCRBUTTONDBLCLK:
				case WM_MBUTTONDBLCLK:
				case WM_NCMBUTTONDBLCLK:
					return MouseAction.DoubleClick;

				default:
					System.Diagnostics.Debug.Fail(string.Concat("Unknown Messge Type in GetEventTypeFromMouseMessage: ", messageID));
					return MouseAction.MouseDown;
			}
		}
		#endregion

		#region OnMouseHook
		/// <summary>
		/// Invokes every handler with a null sender, in subscription order, on the hooked thread.
		/// Each handler sees the Cancel value left by the one before it.
		/// </summary>
		private static void RaiseMouseHookEvent(MouseHookEventArgs e)
		{
			if (mouseHookDelegate != null)
					mouseHookDelegate(null, e);
		}
		#endregion

		#endregion
	}
}
