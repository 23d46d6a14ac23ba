using System;
using System.Security;
using System.Security.Permissions;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace Infragistics.Win
{
	/// <summary>
	/// KeyHookEventHandler delegate.
	/// </summary>
	internal delegate void KeyHookEventHandler(object sender, KeyHookEventArgs e);

	/// <summary>
	/// KeyboardHookManager class.
	/// </summary>
	[ComVisible(false), SuppressUnmanagedCodeSecurity]
	internal class KeyboardHookManager
	{
		// Windows hook constants.
		internal const int WH_KEYBOARD = 2;

		// Hook codes.
		internal const int HC_ACTION = 0;
		internal const int HC_NOREMOVE = 3;

		// Flags used by processing hook events.
		internal const int KF_ALTDOWN = 0x2000;
		internal const int KF_DLGMODE = 0x0800;
		internal const int KF_EXTENDED = 0x0100;
		internal const int KF_MENUMODE = 0x1000;
		internal const int KF_REPEAT = 0x4000;
		internal const int KF_UP = 0x8000;

		// Virtual key constants.
		internal const int VK_CONTROL		= 17;
		internal const int VK_SHIFT			= 16;

		private bool hookfailed   = false;
		private IntPtr hookHandle = IntPtr.Zero;
		private HookProcCallback hookProc = null;

		/// <summary>
		/// Private default constructor.
		/// </summary>
		private KeyboardHookManager()
		{
			// The delegate is kept in a field so it stays reachable while the native hook holds a
			// pointer to it; a delegate created inline could be collected and the callback would
			// then crash.
			hookProc = new HookProcCallback( this.HookProc );
		}
        
		/// <summary>
		/// Occurs when a key hook event occurs.
		/// </summary>
		internal static event KeyHookEventHandler KeyHook
		{
			add
			{
				// Adding a handler and installing the hook happen under one lock, so concurrent
				// subscribers share a single manager and a single hook.
				lock ( typeof( KeyboardHookManager ) )
				{
					if ( keyHookDelegate == null )
						keyHookDelegate = value;
					else
						keyHookDelegate += value;

					if ( keyHookManager == null )
						keyHookManager = new KeyboardHookManager();

					// SetHook returns early when a hook is already installed or an earlier attempt
					// failed, so calling it on every add is harmless.
					keyHookManager.SetHook();
				}
			}
			remove
			{
				lock ( typeof( KeyboardHookManager ) )
				{
					if ( keyHookDelegate != null )
						keyHookDelegate -= value;

					// The hook is released only when the last handler is removed; the manager
					// instance is kept and is re-hooked on the next add.
					if ( keyHookDelegate == null && keyHookManager != null )
						keyHookManager.ReleaseHook();
				}
			}
		}
		
		/// <summary>
		/// HookProcCallback delegate.
		/// </summary>
		private delegate int HookProcCallback( int ncode, IntPtr wParam, IntPtr lParam );

		// Static members.
		private static KeyHookEventHandler keyHookDelegate = null;
		private static KeyboardHookManager keyHookManager = null;
        
		/// <summary>
		/// Hook procedure for WH_KEYBOARD hook.
		/// </summary>
		/// <param name="ncode">Hook code.</param>
		/// <param name="wParam">Virtual key.</param>
		/// <param name="lParam">Keyboard status.</param>
		/// <returns>Result.</returns>
		private int HookProc( int ncode, IntPtr wParam, IntPtr lParam )
		{
			// A negative code must go straight to CallNextHookEx without any processing.
			if ( ncode >= 0 )
			{
				Keys vkey = ( Keys )wParam.ToInt32();
				int flags = lParam.ToInt32();

				// The high word of lParam holds the KF_* flags, so it is shifted down 16 bits
				// before being tested against KF_ALTDOWN.
				vkey |= ( ( flags >> 16 ) & KF_ALTDOWN ) != 0 ? Keys.Alt : 0;
				// GetKeyState returns a negative value when the high bit is set, meaning the key
				// is down at the time of this message.
				vkey |= GetKeyState( VK_CONTROL ) < 0 ? Keys.Control : 0;
				vkey |= GetKeyState( VK_SHIFT )   < 0 ? Keys.Shift : 0;

				KeyEventType type = ( flags & KF_UP ) == 0 ? KeyEventType.KeyDown : KeyEventType.KeyUp;
				// Bit 31 of lParam is the transition state, 0 when the key is being pressed and 1
				// when it is released. This result replaces the KF_UP test above, so the type
				// always comes from bit 31.
				bool transition_state = ( ( ( flags >> 31 ) & 1 ) == 0 );

				if ( transition_state )
					type = KeyEventType.KeyDown;
				else
					type = KeyEventType.KeyUp;

				KeyHookEventArgs e = new KeyHookEventArgs( ncode, vkey, type );
				RaiseKeyHookEvent( e );

				// Returning nonzero swallows the keystroke, and the next hook and the target
				// window never receive it.
				if ( e.Handled )
					return 1;
			}
        
			return CallNextHookEx( hookHandle, ncode, wParam, lParam );
		}
        
		/// <summary>
		/// Unhooks from the keyboard event.
		/// </summary>
		private void ReleaseHook()
		{
			// After a failed hook there is nothing to unhook, and a zero handle means the hook was
			// never set or was already released.
			if ( hookfailed || hookHandle == IntPtr.Zero )
				return;
            
			try
			{
				SecurityPermission permission = new SecurityPermission(
					SecurityPermissionFlag.UnmanagedCode);
				permission.Assert();

				UnhookWindowsHookEx( hookHandle );
				hookHandle = IntPtr.Zero;

				CodeAccessPermission.RevertAssert();
			}
			catch
			{
				// we dont want to prevent the app terminating
			}
		}
        
		/// <summary>
		/// Raises the KeyHookEvent event.
		/// </summary>
		/// <param name="e">Event arguments.</param>
		private static void RaiseKeyHookEvent( KeyHookEventArgs e )
		{
			// Handlers get a null sender because the event is static.
			if ( keyHookDelegate != null )
				keyHookDelegate( null, e );
		}

		/// <summary>
		/// Hooks into a keyboard event.
		/// </summary>
		private void SetHook()
		{
			// A failed attempt is not retried, and an existing hook is not installed twice.
			if ( hookfailed || hookHandle != IntPtr.Zero )
				return;
			try
			{
				SecurityPermission permission = new SecurityPermission(
					SecurityPermissionFlag.UnmanagedCode);
				permission.Assert();

				// The hook is thread-specific, so only keystrokes on the thread that adds the
				// first handler are seen. No module handle is needed for a thread-local hook.
				hookHandle = SetWindowsHookEx(
					WH_KEYBOARD,
					hookProc,
					0,
					AppDomain.GetCurrentThreadId() );

				CodeAccessPermission.RevertAssert();
			}
			catch
			{
				// If this method fails, make sure we don't attempt to
				// hook into this event again.
				hookfailed = true;
			}
		}
        
		[DllImport("user32",
			 CharSet=CharSet.Auto,
			 ExactSpelling=true)
		]
		private static extern int CallNextHookEx(
			IntPtr  hook, 
			int nCode, 
			IntPtr wParam, 
			IntPtr lParam
        );
        
		[DllImport("user32",
			 CharSet=CharSet.Auto,
			 ExactSpelling=true)
		]
		private static extern bool UnhookWindowsHookEx(
			IntPtr hook
        );
              
		[DllImport("user32",
			 CharSet=CharSet.Auto,
			 ExactSpelling=false)
		]
		private static extern IntPtr SetWindowsHookEx(
			int id, 
			HookProcCallback hookProc, 
			int hmod, 
			int dwThreadId
        );
		
		[DllImport("user32",
			 CharSet = CharSet.Auto,
			 ExactSpelling = false)
		]
		private static extern short GetKeyState(
			int nVirtKey
		);
	}
}
