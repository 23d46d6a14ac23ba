/*
 * Receives the property browser's event callbacks through the _IPVPropertyBrowserEvents interface
 * and forwards each one to the owning AxPVPropertyBrowser. Every callback packs its arguments into
 * a matching event object and passes it, with the parent as sender, to a Raise method on the
 * parent. The parent reference given at construction is the only state, and every callback uses
 * it. For the key callbacks, whose parameters are ref, the values are read back from the event
 * object after the Raise call, so changes made to it return to the caller.
 */
#pragma warning disable 1591

namespace AxPVPROPBROWSERLib {
    
    
    public class AxPVPropertyBrowserEventMulticaster : PVPROPBROWSERLib._IPVPropertyBrowserEvents {
        
        /// <summary>
        /// Set once by the constructor and dereferenced by every callback, so a null parent makes
        /// each callback throw NullReferenceException.
        /// </summary>
        private AxPVPropertyBrowser parent;
        
        public AxPVPropertyBrowserEventMulticaster(AxPVPropertyBrowser parent) {
            this.parent = parent;
        }
        
        /// <summary>
        /// The mouse callbacks take their values by value, so nothing is copied back after the
        /// Raise call.
        /// </summary>
        public virtual void MouseMove(short button, short shift, int x, int y) {
            _IPVPropertyBrowserEvents_MouseMoveEvent e = new _IPVPropertyBrowserEvents_MouseMoveEvent(button, shift, x, y);
            this.parent.RaiseOnMouseMoveEvent(parent, e);
        }
        
        public virtual void MouseUp(short button, short shift, int x, int y) {
            _IPVPropertyBrowserEvents_MouseUpEvent e = new _IPVPropertyBrowserEvents_MouseUpEvent(button, shift, x, y);
            this.parent.RaiseOnMouseUpEvent(parent, e);
        }
        
        public virtual void MouseDown(short button, short shift, int x, int y) {
            _IPVPropertyBrowserEvents_MouseDownEvent e = new _IPVPropertyBrowserEvents_MouseDownEvent(button, shift, x, y);
            this.parent.RaiseOnMouseDownEvent(parent, e);
        }
        
        public virtual void KeyPress(ref short keyAscii) {
            _IPVPropertyBrowserEvents_KeyPressEvent e = new _IPVPropertyBrowserEvents_KeyPressEvent(keyAscii);
            this.parent.RaiseOnKeyPressEvent(parent, e);
            // Reading the field after the Raise call returns any change made to e. For example, if
            // keyAscii arrives as 97 and e.keyAscii is set to 65, the caller receives 65.
            keyAscii = e.keyAscii;
        }
        
        public virtual void KeyUp(ref short keyCode, ref short shift) {
            _IPVPropertyBrowserEvents_KeyUpEvent e = new _IPVPropertyBrowserEvents_KeyUpEvent(keyCode, shift);
            this.parent.RaiseOnKeyUpEvent(parent, e);
            keyCode = e.keyCode;
            // Both fields are copied back, so a change to either one on e reaches the caller.
            shift = e.shift;
        }
        
        public virtual void KeyDown(ref short keyCode, ref short shift) {
            _IPVPropertyBrowserEvents_KeyDownEvent e = new _IPVPropertyBrowserEvents_KeyDownEvent(keyCode, shift);
            this.parent.RaiseOnKeyDownEvent(parent, e);
            keyCode = e.keyCode;
            shift = e.shift;
        }
        
        public virtual void PropertySelectionChanged(PVPROPBROWSERLib.PVPProperty previousSelection, PVPROPBROWSERLib.PVPProperty newSelection) {
            _IPVPropertyBrowserEvents_PropertySelectionChangedEvent e = new _IPVPropertyBrowserEvents_PropertySelectionChangedEvent(previousSelection, newSelection);
            this.parent.RaiseOnPropertySelectionChanged(parent, e);
        }
        
        /// <summary>
        /// The group index is forwarded unchanged together with the changed property.
        /// </summary>
        public virtual void Change(PVPROPBROWSERLib.PVPProperty prop, int groupIndex) {
            _IPVPropertyBrowserEvents_ChangeEvent e = new _IPVPropertyBrowserEvents_ChangeEvent(prop, groupIndex);
            this.parent.RaiseOnChange(parent, e);
        }
        
        public virtual void GroupChanged(int newIndex) {
            _IPVPropertyBrowserEvents_GroupChangedEvent e = new _IPVPropertyBrowserEvents_GroupChangedEvent(newIndex);
            this.parent.RaiseOnGroupChanged(parent, e);
        }
        
        public virtual void CustomButtonClicked(PVPROPBROWSERLib.PVPProperty prop) {
            _IPVPropertyBrowserEvents_CustomButtonClickedEvent e = new _IPVPropertyBrowserEvents_CustomButtonClickedEvent(prop);
            this.parent.RaiseOnCustomButtonClicked(parent, e);
        }
    }
}
#pragma warning restore 1591
