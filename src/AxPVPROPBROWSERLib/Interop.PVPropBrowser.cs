/*
 * Hosts a COM property-browser ActiveX control on Windows Forms through AxHost, forwarding its
 * properties and methods and re-raising its events as .NET events. The constructor names the COM
 * class. AxHost then calls AttachInterfaces, which fills the ocx field, and CreateSink, which
 * connects an event sink to the control's connection point; DetachSink later disconnects it. Every
 * property and method except Font checks ocx and throws InvalidActiveXStateException while it is
 * null, so calls made before the control is created fail. The small classes and delegates after
 * the host class carry each event's arguments to subscribers.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using System.Security.Permissions;
namespace AxPVPROPBROWSERLib {
	/// <summary>
	/// The CLSID here and the string passed to the base constructor name the same COM class.
	/// DefaultEvent makes CustomButtonClicked the handler a designer creates on double-click.
	/// </summary>
	[AxHost.ClsidAttribute("{eb9f160e-8abd-11d3-abb6-00a0cc3a278c}")]
	[DefaultEvent("CustomButtonClicked")]
	[DesignTimeVisible(true)]
	public class AxPVPropertyBrowser : AxHost {
		/// <summary>
		/// Stays null until AttachInterfaces casts the created control to this interface; every
		/// wrapper below tests it before forwarding.
		/// </summary>
		private PVPROPBROWSERLib.IPVPropertyBrowser ocx = null;
		/// <summary>
		/// The sink object passed to the connection point in CreateSink, built with a reference to
		/// this host and kept for as long as the connection lasts.
		/// </summary>
		private AxPVPropertyBrowserEventMulticaster eventMulticaster;
		/// <summary>
		/// The handle returned when the sink is connected; DetachSink needs it to disconnect.
		/// </summary>
		private AxHost.ConnectionPointCookie cookie;

		/// <summary>
		/// The GUID string must match the ClsidAttribute above. Registering AboutBox lets AxHost
		/// offer the control's about dialog.
		/// </summary>
		public AxPVPropertyBrowser() : base("eb9f160e-8abd-11d3-abb6-00a0cc3a278c") {
			SetAboutBoxDelegate(new AboutBoxDelegate(AboutBox));
		}
		#region PROPERTIES
		/// <summary>
		/// Hidden from designer serialization, so the value is not written into form code but is
		/// read and set at run time.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[Browsable(true)]
		[System.Runtime.InteropServices.DispId(-512)]
		[System.Runtime.InteropServices.ComAliasNameAttribute("stdole.IFontDisp")]
		public override Font Font { 
			get {
				// Reads the control's font only when the control exists and AxHost reports its
				// properties valid; otherwise the font stored by the base Control is returned, so
				// the getter works before the control is created.
				if (ocx != null && PropsValid()) {
					return (Font) AxHost.GetFontFromIFont(ocx.Font);
				}
				return base.Font;
			}
			set {
				// The base font is stored first and always, so a font set before creation
				// survives; it reaches the control only once ocx exists.
				base.Font = value;
				if (ocx != null) {
					ocx.Font = (stdole.IFontDisp) AxHost.GetIFontFromFont(value);
				}
			}
		}
		/// <summary>
		/// Read-only: the groups object comes straight from the control, and this host keeps no
		/// copy of it.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[Browsable(false)]
		[System.Runtime.InteropServices.DispId(7)]
		public virtual PVPROPBROWSERLib.PVPPropertyGroups PropertyGroups { 
			get {
				if (ocx == null) throw new AxHost.InvalidActiveXStateException("PropertyGroups", AxHost.ActiveXInvokeKind.PropertyGet);
				return ocx.PropertyGroups;
			}
		}
		/// <summary>
		/// The control's window handle exposed as a plain int, as the ComAlias marks it, rather
		/// than as an IntPtr.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[Browsable(false)]
		[System.Runtime.InteropServices.DispId(10)]
		[System.Runtime.InteropServices.ComAliasNameAttribute("System.Int32")]
		public virtual int hWnd { 
			get {
				if (ocx == null) throw new AxHost.InvalidActiveXStateException("hWnd", AxHost.ActiveXInvokeKind.PropertyGet);
				return ocx.hWnd;
			}
		}
		/// <summary>
		/// An enum value passed to and from the control unchanged; the values it accepts are set by
		/// the control's type library.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[System.Runtime.InteropServices.DispId(13)]
		public virtual PVPROPBROWSERLib.tagBORDERSTYLECONST BorderStyle { 
			get {
				if (ocx == null) throw new AxHost.InvalidActiveXStateException("BorderStyle", AxHost.ActiveXInvokeKind.PropertyGet);
				return ocx.BorderStyle;
			}
			set {
				if (ocx == null) throw new AxHost.InvalidActiveXStateException("BorderStyle", AxHost.ActiveXInvokeKind.PropertySet);
				ocx.BorderStyle = value;
			}
		}
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[System.Runtime.InteropServices.DispId(14)]
		[System.Runtime.InteropServices.ComAliasNameAttribute("System.UInt32")]
		public virtual System.Drawing.Color SelForeColor { 
			get {
				if (ocx == null) throw new AxHost.InvalidActiveXStateException("SelForeColor", AxHost.ActiveXInvokeKind.PropertyGet);
				// OLE colours travel as unsigned 32-bit values, as the control's property is typed,
				// so high-bit values such as system colours reach the conversion without being
				// treated as negative.
				return AxHost.GetColorFromOleColor(ocx.SelForeColor);
			}
			set {
				if (ocx == null) throw new AxHost.InvalidActiveXStateException("SelForeColor", AxHost.ActiveXInvokeKind.PropertySet);
				// Converts to the OLE 0x00BBGGRR layout; for example, Color.Red (R=255, G=0, B=0)
				// becomes 0x000000FF.
				ocx.SelForeColor = AxHost.GetOleColorFromColor(value);
			}
		}
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[System.Runtime.InteropServices.DispId(15)]
		[System.Runtime.InteropServices.ComAliasNameAttribute("System.UInt32")]
		public virtual System.Drawing.Color SelBackColor { 
			get {
				if (ocx == null) throw new AxHost.InvalidActiveXStateException("SelBackColor", AxHost.ActiveXInvokeKind.PropertyGet);
				return AxHost.GetColorFromOleColor(ocx.SelBackColor);
			}
			set {
				if (ocx == null) throw new AxHost.InvalidActiveXStateException("SelBackColor", AxHost.ActiveXInvokeKind.PropertySet);
				ocx.SelBackColor = AxHost.GetOleColorFromColor(value);
			}
		}
		/// <summary>
		/// The getter and setter follow the same conversion path as SelForeColor, reading and
		/// writing the control's SelBackColor.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[System.Runtime.InteropServices.DispId(16)]
		[System.Runtime.InteropServices.ComAliasNameAttribute("System.UInt32")]
		public virtual System.Drawing.Color CtlBackColor { 
			get {
				if (ocx == null) throw new AxHost.InvalidActiveXStateException("CtlBackColor", AxHost.ActiveXInvokeKind.PropertyGet);
				return AxHost.GetColorFromOleColor(ocx.BackColor);
			}
			set {
				if (ocx == null) throw new AxHost.InvalidActiveXStateException("CtlBackColor", AxHost.ActiveXInvokeKind.PropertySet);
				ocx.BackColor = AxHost.GetOleColorFromColor(value);
			}
		}
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[System.Runtime.InteropServices.DispId(17)]
		[System.Runtime.InteropServices.ComAliasNameAttribute("System.UInt32")]
		public virtual System.Drawing.Color CtlForeColor { 
			get {
				if (ocx == null) throw new AxHost.InvalidActiveXStateException("CtlForeColor", AxHost.ActiveXInvokeKind.PropertyGet);
				return AxHost.GetColorFromOleColor(ocx.ForeColor);
			}
			set {
				if (ocx == null) throw new AxHost.InvalidActiveXStateException("CtlForeColor", AxHost.ActiveXInvokeKind.PropertySet);
				ocx.ForeColor = AxHost.GetOleColorFromColor(value);
			}
		}
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[System.Runtime.InteropServices.DispId(18)]
		public virtual int RowHeight { 
			get {
				if (ocx == null) throw new AxHost.InvalidActiveXStateException("RowHeight", AxHost.ActiveXInvokeKind.PropertyGet);
				return ocx.RowHeight;
			}
			set {
				if (ocx == null) throw new AxHost.InvalidActiveXStateException("RowHeight", AxHost.ActiveXInvokeKind.PropertySet);
				ocx.RowHeight = value;
			}
		}
		#endregion

		#region EVENTS
		/// <summary>
		/// Each event is raised only by the matching internal Raise method below; with no
		/// subscriber, the notification is dropped.
		/// </summary>
		public event _IPVPropertyBrowserEvents_MouseMoveEventHandler MouseMoveEvent;
		public event _IPVPropertyBrowserEvents_MouseUpEventHandler MouseUpEvent;
		public event _IPVPropertyBrowserEvents_MouseDownEventHandler MouseDownEvent;
		public event _IPVPropertyBrowserEvents_KeyPressEventHandler KeyPressEvent;
		public event _IPVPropertyBrowserEvents_KeyUpEventHandler KeyUpEvent;
		public event _IPVPropertyBrowserEvents_KeyDownEventHandler KeyDownEvent;
		public event _IPVPropertyBrowserEvents_PropertySelectionChangedEventHandler PropertySelectionChanged;
		public event _IPVPropertyBrowserEvents_ChangeEventHandler Change;
		public event _IPVPropertyBrowserEvents_GroupChangedEventHandler GroupChanged;
		public event _IPVPropertyBrowserEvents_CustomButtonClickedEventHandler CustomButtonClicked;
		#endregion

		#region METHODS
		/// <summary>
		/// Also the delegate registered in the constructor; it throws like any other wrapper if the
		/// control is not yet created.
		/// </summary>
		public virtual void AboutBox() {
			if (ocx == null) throw new AxHost.InvalidActiveXStateException("AboutBox", AxHost.ActiveXInvokeKind.MethodInvoke);
			ocx.AboutBox();
		}

		/// <summary>
		/// Calls the control's Refresh method, not the Refresh inherited from Control.
		/// </summary>
		public virtual void CtlRefresh() {
			if (ocx == null) throw new AxHost.InvalidActiveXStateException("CtlRefresh", AxHost.ActiveXInvokeKind.MethodInvoke);
			ocx.Refresh();
		}

		/// <summary>
		/// Forwards to the control's CancelEvent; this host keeps no state about events.
		/// </summary>
		public virtual void CancelEvent() {
			if (ocx == null) throw new AxHost.InvalidActiveXStateException("CancelEvent", AxHost.ActiveXInvokeKind.MethodInvoke);
			ocx.CancelEvent();
		}

		/// <summary>
		/// This method and the other get_ methods below are keyed COM properties exposed as
		/// methods. The key string goes to the control as given, and the returned object comes
		/// straight from it.
		/// </summary>
		public virtual PVPROPBROWSERLib.PVPImageCombo get_ImageCombo(string propertyKey) {
			if (ocx == null) throw new AxHost.InvalidActiveXStateException("get_ImageCombo", AxHost.ActiveXInvokeKind.MethodInvoke);
			return ocx.get_ImageCombo(propertyKey);
		}

		public virtual void RemoveAllProperties() {
			if (ocx == null) throw new AxHost.InvalidActiveXStateException("RemoveAllProperties", AxHost.ActiveXInvokeKind.MethodInvoke);
			ocx.RemoveAllProperties();
		}

		public virtual void Reset() {
			if (ocx == null) throw new AxHost.InvalidActiveXStateException("Reset", AxHost.ActiveXInvokeKind.MethodInvoke);
			ocx.Reset();
		}

		public virtual PVPROPBROWSERLib.PVPColorCombo get_ColorCombo(string propertyKey) {
			if (ocx == null) throw new AxHost.InvalidActiveXStateException("get_ColorCombo", AxHost.ActiveXInvokeKind.MethodInvoke);
			return ocx.get_ColorCombo(propertyKey);
		}

		public virtual PVPROPBROWSERLib.PVPProperty get_Property(string propertyKey) {
			if (ocx == null) throw new AxHost.InvalidActiveXStateException("get_Property", AxHost.ActiveXInvokeKind.MethodInvoke);
			return ocx.get_Property(propertyKey);
		}

		public virtual PVPROPBROWSERLib.PVPStrEditor get_StrEditor(string propertyKey) {
			if (ocx == null) throw new AxHost.InvalidActiveXStateException("get_StrEditor", AxHost.ActiveXInvokeKind.MethodInvoke);
			return ocx.get_StrEditor(propertyKey);
		}

		public virtual PVPROPBROWSERLib.PVPNumEditor get_NumEditor(string propertyKey) {
			if (ocx == null) throw new AxHost.InvalidActiveXStateException("get_NumEditor", AxHost.ActiveXInvokeKind.MethodInvoke);
			return ocx.get_NumEditor(propertyKey);
		}

		public virtual PVPROPBROWSERLib.pvpList get_List(string propertyKey) {
			if (ocx == null) throw new AxHost.InvalidActiveXStateException("get_List", AxHost.ActiveXInvokeKind.MethodInvoke);
			return ocx.get_List(propertyKey);
		}

		/// <summary>
		/// Key, display name, type and optional initial value are handed to the control, which
		/// returns the new property object.
		/// </summary>
		public virtual PVPROPBROWSERLib.PVPProperty AddProperty(string key, string name, PVPROPBROWSERLib.tagPROPTYPECONST type, [Optional] object value) {
			if (ocx == null) throw new AxHost.InvalidActiveXStateException("AddProperty", AxHost.ActiveXInvokeKind.MethodInvoke);
			return ocx.AddProperty(key, name, type, value);
		}
		#endregion
 	
		/// <summary>
		/// Runs after AttachInterfaces, because the connection point is looked up on ocx. Any
		/// failure is caught, which leaves the control working without events reaching the .NET
		/// handlers.
		/// </summary>
		protected override void CreateSink() {
			try {
				eventMulticaster = new AxPVPropertyBrowserEventMulticaster(this);
				cookie = new AxHost.ConnectionPointCookie(ocx, eventMulticaster, typeof(PVPROPBROWSERLib._IPVPropertyBrowserEvents));
			}
			catch (Exception) {}
		}

		/// <summary>
		/// Disconnects the sink through the cookie saved in CreateSink; an exception here is caught
		/// and not rethrown.
		/// </summary>
		protected override void DetachSink() {
			try {
				cookie.Disconnect();
			}
			catch (Exception) {}
		}

		/// <summary>
		/// If GetOcx or the interface cast throws, the exception is caught and ocx stays null, so
		/// every member that checks ocx throws InvalidActiveXStateException.
		/// </summary>
		protected override void AttachInterfaces() {
			try {
				ocx = (PVPROPBROWSERLib.IPVPropertyBrowser) GetOcx();
			}
			catch (Exception) {}
		}

		#region RaiseProxyMethods
		/// <summary>
		/// The Raise methods are internal, so only code in this assembly can fire the public
		/// events. Each checks for subscribers, then passes sender and arguments through unchanged.
		/// </summary>
		internal void RaiseOnMouseMoveEvent(object sender, _IPVPropertyBrowserEvents_MouseMoveEvent e) {
			if (MouseMoveEvent != null) MouseMoveEvent(sender, e);
		}
		internal void RaiseOnMouseUpEvent(object sender, _IPVPropertyBrowserEvents_MouseUpEvent e) {
			if (MouseUpEvent != null) MouseUpEvent(sender, e);
		}
		internal void RaiseOnMouseDownEvent(object sender, _IPVPropertyBrowserEvents_MouseDownEvent e) {
			if (MouseDownEvent != null) MouseDownEvent(sender, e);
		}
		internal void RaiseOnKeyPressEvent(object sender, _IPVPropertyBrowserEvents_KeyPressEvent e) {
			if (KeyPressEvent != null) KeyPressEvent(sender, e);
		}
		internal void RaiseOnKeyUpEvent(object sender, _IPVPropertyBrowserEvents_KeyUpEvent e) {
			if (KeyUpEvent != null) KeyUpEvent(sender, e);
		}
		internal void RaiseOnKeyDownEvent(object sender, _IPVPropertyBrowserEvents_KeyDownEvent e) {
			if (KeyDownEvent != null) KeyDownEvent(sender, e);
		}
		internal void RaiseOnPropertySelectionChanged(object sender, _IPVPropertyBrowserEvents_PropertySelectionChangedEvent e) {
			if (PropertySelectionChanged != null) PropertySelectionChanged(sender, e);
		}
		internal void RaiseOnChange(object sender, _IPVPropertyBrowserEvents_ChangeEvent e) {
			if (Change != null) Change(sender, e);
		}
		internal void RaiseOnGroupChanged(object sender, _IPVPropertyBrowserEvents_GroupChangedEvent e) {
			if (GroupChanged != null) GroupChanged(sender, e);
		}
		internal void RaiseOnCustomButtonClicked(object sender, _IPVPropertyBrowserEvents_CustomButtonClickedEvent e) {
			if (CustomButtonClicked != null) CustomButtonClicked(sender, e);
		}
		#endregion
	}
	/// <summary>
	/// Mouse arguments: button and shift are 16-bit codes, and x and y are position values, all
	/// copied as given from the constructor into public, writable fields.
	/// </summary>
	public class _IPVPropertyBrowserEvents_MouseMoveEvent {
		public short button;
		public short shift;
		public int x;
		public int y;

		public _IPVPropertyBrowserEvents_MouseMoveEvent(short button, short shift, int x, int y) {
			this.button = button;
			this.shift = shift;
			this.x = x;
			this.y = y;
		}
	}
	/// <summary>
	/// Each event below has its own delegate type, taking the sender and that event's argument
	/// object.
	/// </summary>
	public delegate void _IPVPropertyBrowserEvents_MouseMoveEventHandler(object sender, _IPVPropertyBrowserEvents_MouseMoveEvent e);
	public class _IPVPropertyBrowserEvents_MouseUpEvent {
		public short button;
		public short shift;
		public int x;
		public int y;

		public _IPVPropertyBrowserEvents_MouseUpEvent(short button, short shift, int x, int y) {
			this.button = button;
			this.shift = shift;
			this.x = x;
			this.y = y;
		}
	}
	public delegate void _IPVPropertyBrowserEvents_MouseUpEventHandler(object sender, _IPVPropertyBrowserEvents_MouseUpEvent e);
	public class _IPVPropertyBrowserEvents_MouseDownEvent {
		public short button;
		public short shift;
		public int x;
		public int y;

		public _IPVPropertyBrowserEvents_MouseDownEvent(short button, short shift, int x, int y) {
			this.button = button;
			this.shift = shift;
			this.x = x;
			this.y = y;
		}
	}
	public delegate void _IPVPropertyBrowserEvents_MouseDownEventHandler(object sender, _IPVPropertyBrowserEvents_MouseDownEvent e);
	/// <summary>
	/// The key arrives as a single 16-bit character code in a writable field.
	/// </summary>
	public class _IPVPropertyBrowserEvents_KeyPressEvent {
		public short keyAscii;

		public _IPVPropertyBrowserEvents_KeyPressEvent(short keyAscii) {
			this.keyAscii = keyAscii;
		}
	}
	public delegate void _IPVPropertyBrowserEvents_KeyPressEventHandler(object sender, _IPVPropertyBrowserEvents_KeyPressEvent e);
	/// <summary>
	/// Key-up and key-down both carry a 16-bit key code and a shift-state value.
	/// </summary>
	public class _IPVPropertyBrowserEvents_KeyUpEvent {
		public short keyCode;
		public short shift;

		public _IPVPropertyBrowserEvents_KeyUpEvent(short keyCode, short shift) {
			this.keyCode = keyCode;
			this.shift = shift;
		}
	}
	public delegate void _IPVPropertyBrowserEvents_KeyUpEventHandler(object sender, _IPVPropertyBrowserEvents_KeyUpEvent e);
	public class _IPVPropertyBrowserEvents_KeyDownEvent {
		public short keyCode;
		public short shift;

		public _IPVPropertyBrowserEvents_KeyDownEvent(short keyCode, short shift) {
			this.keyCode = keyCode;
			this.shift = shift;
		}
	}
	public delegate void _IPVPropertyBrowserEvents_KeyDownEventHandler(object sender, _IPVPropertyBrowserEvents_KeyDownEvent e);
	/// <summary>
	/// Holds both the property that lost the selection and the one that gained it.
	/// </summary>
	public class _IPVPropertyBrowserEvents_PropertySelectionChangedEvent {
		public PVPROPBROWSERLib.PVPProperty previousSelection;
		public PVPROPBROWSERLib.PVPProperty newSelection;

		public _IPVPropertyBrowserEvents_PropertySelectionChangedEvent(PVPROPBROWSERLib.PVPProperty previousSelection, PVPROPBROWSERLib.PVPProperty newSelection) {
			this.previousSelection = previousSelection;
			this.newSelection = newSelection;
		}
	}
	public delegate void _IPVPropertyBrowserEvents_PropertySelectionChangedEventHandler(object sender, _IPVPropertyBrowserEvents_PropertySelectionChangedEvent e);
	/// <summary>
	/// Pairs the changed property with a group index, both given by whoever raises the event.
	/// </summary>
	public class _IPVPropertyBrowserEvents_ChangeEvent {
		public PVPROPBROWSERLib.PVPProperty prop;
		public int groupIndex;

		public _IPVPropertyBrowserEvents_ChangeEvent(PVPROPBROWSERLib.PVPProperty prop, int groupIndex) {
			this.prop = prop;
			this.groupIndex = groupIndex;
		}
	}
	public delegate void _IPVPropertyBrowserEvents_ChangeEventHandler(object sender, _IPVPropertyBrowserEvents_ChangeEvent e);
	/// <summary>
	/// Carries only the index of the newly current group.
	/// </summary>
	public class _IPVPropertyBrowserEvents_GroupChangedEvent {
		public int newIndex;

		public _IPVPropertyBrowserEvents_GroupChangedEvent(int newIndex) {
			this.newIndex = newIndex;
		}
	}
	public delegate void _IPVPropertyBrowserEvents_GroupChangedEventHandler(object sender, _IPVPropertyBrowserEvents_GroupChangedEvent e);
	/// <summary>
	/// Identifies the property whose custom button was clicked; the default event named on the host
	/// class.
	/// </summary>
	public class _IPVPropertyBrowserEvents_CustomButtonClickedEvent {
		public PVPROPBROWSERLib.PVPProperty prop;

		public _IPVPropertyBrowserEvents_CustomButtonClickedEvent(PVPROPBROWSERLib.PVPProperty prop) {
			this.prop = prop;
		}
	}
	public delegate void _IPVPropertyBrowserEvents_CustomButtonClickedEventHandler(object sender, _IPVPropertyBrowserEvents_CustomButtonClickedEvent e);
}
