/*
 * Receives calls on the _IPVPropertyBrowserEvents interface and relays each one, with its
 * arguments unchanged, to the delegate in the matching public field. Mouse, key, selection,
 * change, group and custom-button events each have their own field and method. A method whose
 * field is null returns at once, so any event can be left unhandled. ClassInterfaceType.None keeps
 * COM from generating a class interface, so COM sees only the event interface this class
 * implements.
 */
using System.Runtime.InteropServices;
namespace PVPROPBROWSERLib
{
	[ClassInterface(ClassInterfaceType.None)]
	public sealed class _IPVPropertyBrowserEvents_SinkHelper : _IPVPropertyBrowserEvents
	{
		/// <summary>
		/// These fields are assigned from outside the class, and any of them may be null. Each one
		/// feeds only the method with the same name.
		/// </summary>
		public _IPVPropertyBrowserEvents_MouseMoveEventHandler m_MouseMoveDelegate;
		public _IPVPropertyBrowserEvents_MouseUpEventHandler m_MouseUpDelegate;
		public _IPVPropertyBrowserEvents_MouseDownEventHandler m_MouseDownDelegate;
		public _IPVPropertyBrowserEvents_KeyPressEventHandler m_KeyPressDelegate;
		public _IPVPropertyBrowserEvents_KeyUpEventHandler m_KeyUpDelegate;
		public _IPVPropertyBrowserEvents_KeyDownEventHandler m_KeyDownDelegate;
		public _IPVPropertyBrowserEvents_PropertySelectionChangedEventHandler m_PropertySelectionChangedDelegate;
		public _IPVPropertyBrowserEvents_ChangeEventHandler m_ChangeDelegate;
		public _IPVPropertyBrowserEvents_GroupChangedEventHandler m_GroupChangedDelegate;
		public _IPVPropertyBrowserEvents_CustomButtonClickedEventHandler m_CustomButtonClickedDelegate;
		public int m_dwCookie;
		public void MouseMove(short button, short shift, int x, int y)
		{
			// With no handler attached, the event is dropped here rather than raising a
			// NullReferenceException.
			if (m_MouseMoveDelegate == null)
			{
				return;
			}
			m_MouseMoveDelegate(button, shift, x, y);
		}

		public void MouseUp(short button, short shift, int x, int y)
		{
			if (m_MouseUpDelegate == null)
			{
				return;
			}
			m_MouseUpDelegate(button, shift, x, y);
		}

		public void MouseDown(short button, short shift, int x, int y)
		{
			if (m_MouseDownDelegate == null)
			{
				return;
			}
			m_MouseDownDelegate(button, shift, x, y);
		}

		/// <summary>
		/// keyAscii is passed by reference, so a value the handler writes goes back to the event's
		/// source.
		/// </summary>
		public void KeyPress(ref short keyAscii)
		{
			if (m_KeyPressDelegate == null)
			{
				return;
			}
			m_KeyPressDelegate(ref keyAscii);
		}

		/// <summary>
		/// Both keyCode and shift are passed by reference, which lets the handler alter them in the
		/// same way as in KeyPress.
		/// </summary>
		public void KeyUp(ref short keyCode, ref short shift)
		{
			if (m_KeyUpDelegate == null)
			{
				return;
			}
			m_KeyUpDelegate(ref keyCode, ref shift);
		}

		public void KeyDown(ref short keyCode, ref short shift)
		{
			if (m_KeyDownDelegate == null)
			{
				return;
			}
			m_KeyDownDelegate(ref keyCode, ref shift);
		}

		public void PropertySelectionChanged(PVPProperty firstProperty, PVPProperty secondProperty)
		{
			if (m_PropertySelectionChangedDelegate == null)
			{
				return;
			}
			m_PropertySelectionChangedDelegate(firstProperty, secondProperty);
		}

		public void Change(PVPProperty property, int argument)
		{
			if (m_ChangeDelegate == null)
			{
				return;
			}
			m_ChangeDelegate(property, argument);
		}

		public void GroupChanged(int groupIndex)
		{
			if (m_GroupChangedDelegate == null)
			{
				return;
			}
			m_GroupChangedDelegate(groupIndex);
		}

		public void CustomButtonClicked(PVPProperty property)
		{
			if (m_CustomButtonClickedDelegate == null)
			{
				return;
			}
			m_CustomButtonClickedDelegate(property);
		}

		/// <summary>
		/// The constructor is internal, so only code in this assembly creates a sink. It starts
		/// with a zero m_dwCookie and no handlers, which makes every event a no-op until the fields
		/// are set.
		/// </summary>
		internal _IPVPropertyBrowserEvents_SinkHelper()
		{
			m_dwCookie = 0;
			m_MouseMoveDelegate = null;
			m_MouseUpDelegate = null;
			m_MouseDownDelegate = null;
			m_KeyPressDelegate = null;
			m_KeyUpDelegate = null;
			m_KeyDownDelegate = null;
			m_PropertySelectionChangedDelegate = null;
			m_ChangeDelegate = null;
			m_GroupChangedDelegate = null;
			m_CustomButtonClickedDelegate = null;
		}
	}
}
