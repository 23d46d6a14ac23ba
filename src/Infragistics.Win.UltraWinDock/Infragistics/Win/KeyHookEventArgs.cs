using System.Windows.Forms;

namespace Infragistics.Win
{
	/// <summary>
	/// Event arguments for KeyHookEvents.
	/// </summary>
	internal class KeyHookEventArgs : KeyEventArgs
	{
		private KeyEventType eventType;
		/// <summary>
		/// This is the raw hook code passed to the hook procedure, and it is always zero or
		/// greater.
		/// </summary>
		private int hookCode;

		/// <summary>
		/// Initializes the event arguments for KeyDown and KeyUp events.
		/// </summary>
		internal KeyHookEventArgs( int hookCode, Keys keyData, KeyEventType eventType )
		: base( keyData )
		{
			this.eventType = eventType;
			this.hookCode = hookCode;
		}

		/// <summary>
		/// Returns the type of keyboard event.
		/// </summary>
		public KeyEventType EventType
		{
			get
			{
				return this.eventType;
			}
		}

		/// <summary>
		/// Returns the hook code.
		/// </summary>
		public int HookCode
		{
			get
			{
				return this.hookCode;
			}
		}
	}
}
