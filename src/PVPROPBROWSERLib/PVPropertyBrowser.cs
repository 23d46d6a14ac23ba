/*
 * Declares the managed view of an ActiveX property browser control and its helper objects for COM
 * interop. The coclass interfaces let code write new on an interface and get the class its CoClass
 * attribute names. IPVPropertyBrowser and PVPropertyBrowserClass declare the same properties under
 * the same DispIds. Events run the other way: the control's source interface is exposed as
 * ordinary .NET events through _IPVPropertyBrowserEvents_Event, whose attribute points the runtime
 * at the event provider. The provider keeps the connection point and the sink helpers, and
 * Finalize detaches and releases them under the provider's lock.
 */
using System;
using System.Runtime.InteropServices;
using System.Threading;
using stdole;
namespace PVPROPBROWSERLib
{
	/// <summary>
	/// Coclass interfaces: each carries the IID of its class's default interface, so new on the
	/// interface creates the class named by CoClass.
	/// </summary>
	[ComImport, Guid("99685FC1-BEC7-11D3-ABB7-00A0CC3A278C"), CoClass(typeof(PVPColorComboClass))]
	public interface PVPColorCombo : IPVPColorCombo
	{
	}

	[ComImport, Guid("D41EC141-C2B9-11D3-ABB7-00A0CC3A278C"), CoClass(typeof(PVPImageComboClass))]
	public interface PVPImageCombo : IPVPImageCombo
	{
	}

	[ComImport, Guid("B5024281-ABB9-11D3-ABB7-00A0CC3A278C"), CoClass(typeof(PVPPropertyGroupsClass))]
	public interface PVPPropertyGroups : IPVPPropertyGroups
	{
	}

	[ComImport, Guid("2A2A8B42-983B-11D3-ABB7-00A0CC3A278C"), CoClass(typeof(pvpListClass))]
	public interface pvpList : IPVPList
	{
	}

	/// <summary>
	/// Besides the default interface, this one also joins the event interface, so handlers can be
	/// attached through a PVPropertyBrowser variable directly.
	/// </summary>
	[ComImport, Guid("EB9F160D-8ABD-11D3-ABB6-00A0CC3A278C"), CoClass(typeof(PVPropertyBrowserClass))]
	public interface PVPropertyBrowser : IPVPropertyBrowser, _IPVPropertyBrowserEvents_Event
	{
	}

	/// <summary>
	/// The entry and editor objects the control hands out. Their interface ids are not in the
	/// tree, so these are plain managed declarations.
	/// </summary>
	public interface PVPProperty
	{
	}

	public interface PVPNumEditor
	{
	}

	public interface PVPStrEditor
	{
	}

	/// <summary>
	/// The properties the ActiveX wrapper reads and writes; the DispIds are the ones it declares.
	/// </summary>
	public partial interface IPVPropertyBrowser
	{
		/// <summary>
		/// -512 is the standard DISPID_FONT of the stock Font property, and the font travels as an
		/// OLE IFontDisp from stdole, not as a System.Drawing.Font.
		/// </summary>
		[DispId(-512)]
		IFontDisp Font { [return: MarshalAs(UnmanagedType.Interface)] get; [param: In, MarshalAs(UnmanagedType.Interface)] set; }
		/// <summary>
		/// Read-only: the groups collection comes from the control and cannot be set.
		/// </summary>
		[DispId(7)]
		PVPPropertyGroups PropertyGroups { [return: MarshalAs(UnmanagedType.Interface)] get; }
		/// <summary>
		/// The window handle is read-only and declared as a 32-bit int.
		/// </summary>
		[DispId(10)]
		int hWnd { get; }
		[DispId(13)]
		tagBORDERSTYLECONST BorderStyle { get; [param: In] set; }
		[DispId(14)]
		uint SelForeColor { get; [param: In] set; }
		[DispId(15)]
		uint SelBackColor { get; [param: In] set; }
		[DispId(16)]
		uint BackColor { get; [param: In] set; }
		[DispId(17)]
		uint ForeColor { get; [param: In] set; }
		[DispId(18)]
		int RowHeight { get; [param: In] set; }
		/// <summary>
		/// The list is reached through a method taking the key rather than an indexed property; the
		/// key is marshaled as a BSTR and the list returns as an interface pointer.
		/// </summary>
		[return: MarshalAs(UnmanagedType.Interface)]
		pvpList get_List([MarshalAs(UnmanagedType.BStr), In] string PropertyKey);
	}

	public partial class PVPropertyBrowserClass
	{
		/// <summary>
		/// Each property repeats the interface member with the same DispId and accessors; being
		/// extern, none has a managed body, so a change to one declaration must be matched in the
		/// interface.
		/// </summary>
		[DispId(-512)]
		public virtual extern IFontDisp Font { [return: MarshalAs(UnmanagedType.Interface)] get; [param: In, MarshalAs(UnmanagedType.Interface)] set; }
		[DispId(7)]
		public virtual extern PVPPropertyGroups PropertyGroups { [return: MarshalAs(UnmanagedType.Interface)] get; }
		[DispId(10)]
		public virtual extern int hWnd { get; }
		[DispId(13)]
		public virtual extern tagBORDERSTYLECONST BorderStyle { get; [param: In] set; }
		[DispId(14)]
		public virtual extern uint SelForeColor { get; [param: In] set; }
		[DispId(15)]
		public virtual extern uint SelBackColor { get; [param: In] set; }
		[DispId(16)]
		public virtual extern uint BackColor { get; [param: In] set; }
		[DispId(17)]
		public virtual extern uint ForeColor { get; [param: In] set; }
		[DispId(18)]
		public virtual extern int RowHeight { get; [param: In] set; }
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern pvpList get_List([MarshalAs(UnmanagedType.BStr), In] string PropertyKey);

		/// <summary>
		/// These ten events match, name for name and in the same order, those declared on
		/// _IPVPropertyBrowserEvents_Event.
		/// </summary>
		public virtual extern event _IPVPropertyBrowserEvents_MouseMoveEventHandler MouseMove;
		public virtual extern event _IPVPropertyBrowserEvents_MouseUpEventHandler MouseUp;
		public virtual extern event _IPVPropertyBrowserEvents_MouseDownEventHandler MouseDown;
		public virtual extern event _IPVPropertyBrowserEvents_KeyPressEventHandler KeyPress;
		public virtual extern event _IPVPropertyBrowserEvents_KeyUpEventHandler KeyUp;
		public virtual extern event _IPVPropertyBrowserEvents_KeyDownEventHandler KeyDown;
		public virtual extern event _IPVPropertyBrowserEvents_PropertySelectionChangedEventHandler PropertySelectionChanged;
		public virtual extern event _IPVPropertyBrowserEvents_ChangeEventHandler Change;
		public virtual extern event _IPVPropertyBrowserEvents_GroupChangedEventHandler GroupChanged;
		public virtual extern event _IPVPropertyBrowserEvents_CustomButtonClickedEventHandler CustomButtonClicked;
	}

	/// <summary>
	/// The control's events as .NET events; the runtime routes them to the event provider, which
	/// advises one sink helper per handler.
	/// </summary>
	[ComEventInterface(typeof(_IPVPropertyBrowserEvents), typeof(_IPVPropertyBrowserEvents_EventProvider)), ComVisible(false), TypeLibType(TypeLibTypeFlags.FHidden)]
	public interface _IPVPropertyBrowserEvents_Event
	{
		event _IPVPropertyBrowserEvents_MouseMoveEventHandler MouseMove;
		event _IPVPropertyBrowserEvents_MouseUpEventHandler MouseUp;
		event _IPVPropertyBrowserEvents_MouseDownEventHandler MouseDown;
		event _IPVPropertyBrowserEvents_KeyPressEventHandler KeyPress;
		event _IPVPropertyBrowserEvents_KeyUpEventHandler KeyUp;
		event _IPVPropertyBrowserEvents_KeyDownEventHandler KeyDown;
		event _IPVPropertyBrowserEvents_PropertySelectionChangedEventHandler PropertySelectionChanged;
		event _IPVPropertyBrowserEvents_ChangeEventHandler Change;
		event _IPVPropertyBrowserEvents_GroupChangedEventHandler GroupChanged;
		event _IPVPropertyBrowserEvents_CustomButtonClickedEventHandler CustomButtonClicked;
	}

	internal sealed partial class _IPVPropertyBrowserEvents_EventProvider
	{
		/// <summary>
		/// The interface events forward to the add_/remove_ methods, which hold the lock and the
		/// sink list.
		/// </summary>
		event _IPVPropertyBrowserEvents_MouseMoveEventHandler _IPVPropertyBrowserEvents_Event.MouseMove { add { add_MouseMove(value); } remove { remove_MouseMove(value); } }
		event _IPVPropertyBrowserEvents_MouseUpEventHandler _IPVPropertyBrowserEvents_Event.MouseUp { add { add_MouseUp(value); } remove { remove_MouseUp(value); } }
		event _IPVPropertyBrowserEvents_MouseDownEventHandler _IPVPropertyBrowserEvents_Event.MouseDown { add { add_MouseDown(value); } remove { remove_MouseDown(value); } }
		event _IPVPropertyBrowserEvents_KeyPressEventHandler _IPVPropertyBrowserEvents_Event.KeyPress { add { add_KeyPress(value); } remove { remove_KeyPress(value); } }
		event _IPVPropertyBrowserEvents_KeyUpEventHandler _IPVPropertyBrowserEvents_Event.KeyUp { add { add_KeyUp(value); } remove { remove_KeyUp(value); } }
		event _IPVPropertyBrowserEvents_KeyDownEventHandler _IPVPropertyBrowserEvents_Event.KeyDown { add { add_KeyDown(value); } remove { remove_KeyDown(value); } }
		event _IPVPropertyBrowserEvents_PropertySelectionChangedEventHandler _IPVPropertyBrowserEvents_Event.PropertySelectionChanged { add { add_PropertySelectionChanged(value); } remove { remove_PropertySelectionChanged(value); } }
		event _IPVPropertyBrowserEvents_ChangeEventHandler _IPVPropertyBrowserEvents_Event.Change { add { add_Change(value); } remove { remove_Change(value); } }
		event _IPVPropertyBrowserEvents_GroupChangedEventHandler _IPVPropertyBrowserEvents_Event.GroupChanged { add { add_GroupChanged(value); } remove { remove_GroupChanged(value); } }
		event _IPVPropertyBrowserEvents_CustomButtonClickedEventHandler _IPVPropertyBrowserEvents_Event.CustomButtonClicked { add { add_CustomButtonClicked(value); } remove { remove_CustomButtonClicked(value); } }

		/// <summary>
		/// Called by Dispose: unadvises every sink still connected and releases the connection
		/// point, as the remove_ methods do for the last one.
		/// </summary>
		public void Finalize()
		{
			// Locking the provider itself serializes this teardown with any other code that locks
			// the same object, so the sink list is not changed while it is walked.
			Monitor.Enter(this);
			try
			{
				// With no connection point there is nothing to detach, so a second call, after the
				// fields below are cleared, does nothing.
				if (m_ConnectionPoint != null)
				{
					foreach (_IPVPropertyBrowserEvents_SinkHelper tmp_sinkHelper in m_aEventSinkHelpers)
					{
						// Each sink helper keeps the cookie its Advise returned, and that cookie
						// is what tells the connection point which sink to drop.
						m_ConnectionPoint.Unadvise(tmp_sinkHelper.m_dwCookie);
					}
					// Releases the runtime's reference to the connection point, which is no longer
					// used once every sink is detached.
					Marshal.ReleaseComObject(m_ConnectionPoint);
					m_ConnectionPoint = null;
					// Both fields return to null together, the state in which the check above
					// skips the loop.
					m_aEventSinkHelpers = null;
				}
			}
			finally
			{
				// Exit sits in finally so the lock is released even when Unadvise or the release
				// throws.
				Monitor.Exit(this);
			}
		}
	}
}
