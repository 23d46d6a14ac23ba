/*
 * Declares .NET bindings for a COM property-browser control and its helper objects, so managed
 * code can drive the control through its type library. Callers create the browser coclass, add
 * keyed properties with AddProperty, and fetch per-key editor objects (number, string, color
 * combo, image combo) to configure them. The control reports activity back through the
 * dispatch-only event interface, and the delegates mirror those event signatures for managed
 * handlers. The enums supply the numeric constants that the methods and properties exchange, so
 * their values must stay as the type library defines them.
 */
namespace PVPROPBROWSERLib
{
    using System;
    using System.Runtime.InteropServices;
    using stdole;

    [ComImport, TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FDual), Guid("EB9F160D-8ABD-11D3-ABB6-00A0CC3A278C")]
    public partial interface IPVPropertyBrowser
    {
        /// <summary>
        /// Declares a dual interface with default vtable binding, so early-bound calls resolve by
        /// declaration order and not by DispId; reordering these members would send calls to the
        /// wrong native slot. DispId -512 is the standard stock Font id, and "let_" marks a
        /// by-value property put of an IFontDisp.
        /// </summary>
        [DispId(-512)]
        void let_Font([In, MarshalAs(UnmanagedType.Interface), ComAliasName("stdole.IFontDisp")] IFontDisp ppFont);
        /// <summary>
        /// Type selects the editor kind from tagPROPTYPECONST. Value travels as a VARIANT
        /// (UnmanagedType.Struct on object), and because it is Optional it can be left out.
        /// </summary>
        [DispId(1)]
        [return: MarshalAs(UnmanagedType.Interface)]
        PVPProperty AddProperty([MarshalAs(UnmanagedType.BStr), In] string Key, [MarshalAs(UnmanagedType.BStr), In] string Name, [In] tagPROPTYPECONST Type, [MarshalAs(UnmanagedType.Struct), In, Optional] object Value);
        /// <summary>
        /// Looks up the numeric editor attached to the property registered under PropertyKey; the
        /// sibling get_ methods do the same for the other editor kinds.
        /// </summary>
        [DispId(3)]
        [return: MarshalAs(UnmanagedType.Interface)]
        PVPNumEditor get_NumEditor([MarshalAs(UnmanagedType.BStr), In] string PropertyKey);
        [DispId(4)]
        [return: MarshalAs(UnmanagedType.Interface)]
        PVPStrEditor get_StrEditor([MarshalAs(UnmanagedType.BStr), In] string PropertyKey);
        [DispId(5)]
        [return: MarshalAs(UnmanagedType.Interface)]
        PVPProperty get_Property([MarshalAs(UnmanagedType.BStr), In] string PropertyKey);
        [DispId(6)]
        [return: MarshalAs(UnmanagedType.Interface)]
        PVPColorCombo get_ColorCombo([MarshalAs(UnmanagedType.BStr), In] string PropertyKey);
        [DispId(8)]
        void Reset();
        [DispId(9)]
        void RemoveAllProperties();
        [DispId(11)]
        [return: MarshalAs(UnmanagedType.Interface)]
        PVPImageCombo get_ImageCombo([MarshalAs(UnmanagedType.BStr), In] string PropertyKey);
        [DispId(12)]
        void CancelEvent();
        /// <summary>
        /// 0x13 is DispId 19.
        /// </summary>
        [DispId(0x13)]
        void Refresh();
        /// <summary>
        /// DispId -552 is the standard stock AboutBox id.
        /// </summary>
        [DispId(-552)]
        void AboutBox();
    }

    /// <summary>
    /// Follows the OLE_COLOR layout. Values with the high bit set name a system color by index in
    /// the low bits, while the rest are literal RGB stored as 0x00BBGGRR.
    /// </summary>
    public enum PVColor
    {
        /// <summary>
        /// For example, -2147483638 is 0x8000000A, which is system color index 10.
        /// </summary>
        pvcActiveBorder = -2147483638,
        pvcActiveTitleBar = -2147483646,
        pvcActiveTitleBarText = -2147483639,
        pvcApplicationWorkspace = -2147483636,
        pvcBlack = 0,
        /// <summary>
        /// Blue lives in the high byte of the RGB triple, so 0xff0000 is pure blue and 0xff
        /// (pvcRed) is pure red.
        /// </summary>
        pvcBlue = 0xff0000,
        pvcButtonDarkShadow = -2147483627,
        /// <summary>
        /// -2147483633 is 0x8000000F, which is system color index 15.
        /// </summary>
        pvcButtonFace = -2147483633,
        pvcButtonHighlight = -2147483628,
        pvcButtonLightShadow = -2147483626,
        pvcButtonShadow = -2147483632,
        pvcButtonText = -2147483630,
        pvcCyan = 0xffff00,
        pvcDesktop = -2147483647,
        pvcDisabledText = -2147483631,
        pvcGreen = 0xff00,
        pvcHighlight = -2147483635,
        pvcHighlightText = -2147483634,
        pvcInactiveBorder = -2147483637,
        pvcInactiveTitleBar = -2147483645,
        pvcInactiveTitleBarText = -2147483629,
        pvcMagenta = 0xff00ff,
        pvcMenuBar = -2147483644,
        pvcMenuText = -2147483641,
        pvcRed = 0xff,
        /// <summary>
        /// -2147483648 is 0x80000000, which is system color index 0, the lowest value in the system
        /// range.
        /// </summary>
        pvcScrollBar = -2147483648,
        pvcToolTip = -2147483624,
        pvcToolTipText = -2147483625,
        pvcWhite = 0xffffff,
        pvcWindowBackground = -2147483643,
        pvcWindowFrame = -2147483642,
        pvcWindowText = -2147483640,
        pvcYellow = 0xffff
    }

    /// <summary>
    /// ComImport with ClassInterfaceType.None and FCanCreate lets managed code instantiate the
    /// coclass by its GUID. Each extern method carries no managed body; the runtime routes the call
    /// to the COM object through the implemented interface.
    /// </summary>
    [ComImport, Guid("99685FC2-BEC7-11D3-ABB7-00A0CC3A278C"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class PVPColorComboClass : IPVPColorCombo, PVPColorCombo
    {
        /// <summary>
        /// RGB is an int in the same 0x00BBGGRR layout used by PVColor. Index is the position the
        /// entry takes in the combo.
        /// </summary>
        [DispId(1)]
        public virtual extern void AddColor([In] int RGB, [MarshalAs(UnmanagedType.BStr), In] string Text, [In] short Index);
    }

    [ComImport, Guid("D41EC142-C2B9-11D3-ABB7-00A0CC3A278C"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class PVPImageComboClass : IPVPImageCombo, PVPImageCombo
    {
        /// <summary>
        /// SelectedImageIndex defaults to -1 when omitted, through DefaultParameterValue combined
        /// with Optional.
        /// </summary>
        [DispId(1)]
        public virtual extern void InsertImage([In] short ImageIndex, [DefaultParameterValue((short)(-1)), In, Optional] short SelectedImageIndex, [MarshalAs(UnmanagedType.BStr), In] string Text, [In] short Index);
    }

    [ComImport, ClassInterface(ClassInterfaceType.None), Guid("B5024282-ABB9-11D3-ABB7-00A0CC3A278C"), TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class PVPPropertyGroupsClass : IPVPPropertyGroups, PVPPropertyGroups
    {
        /// <summary>
        /// DataVariant and Index are both Optional VARIANTs, so a group can be added with only a
        /// name.
        /// </summary>
        [DispId(1)]
        public virtual extern void Add([MarshalAs(UnmanagedType.BStr), In] string GroupName, [MarshalAs(UnmanagedType.Struct), In, Optional] object DataVariant, [MarshalAs(UnmanagedType.Struct), In, Optional] object Index);
        [DispId(2)]
        public virtual extern void Remove([In] int Index);
        [DispId(3)]
        public virtual extern void RemoveAll();
        /// <summary>
        /// Searches by name from StartingIndex. Passing the previous hit's index lets a caller walk
        /// past earlier matches when names repeat.
        /// </summary>
        [DispId(7)]
        public virtual extern int get_IndexFromGroupName([In] int StartingIndex, [MarshalAs(UnmanagedType.BStr), In] string GroupName);
        /// <summary>
        /// set_GroupName and get_GroupName share DispId 9 because they are the put and get halves
        /// of one indexed property.
        /// </summary>
        [DispId(9)]
        public virtual extern void set_GroupName([In] int Index, [MarshalAs(UnmanagedType.BStr), In] string pVal);
        [return: MarshalAs(UnmanagedType.BStr)]
        [DispId(9)]
        public virtual extern string get_GroupName([In] int Index);
    }

    [ComImport, Guid("EB9F160E-8ABD-11D3-ABB6-00A0CC3A278C"), ComSourceInterfaces(typeof(PVPROPBROWSERLib._IPVPropertyBrowserEvents)), TypeLibType(TypeLibTypeFlags.FCanCreate), ClassInterface(ClassInterfaceType.None)]
    public partial class PVPropertyBrowserClass : IPVPropertyBrowser, PVPropertyBrowser, _IPVPropertyBrowserEvents_Event
    {
        /// <summary>
        /// These declarations must match the IPVPropertyBrowser signatures exactly so each
        /// implements its interface member. The DispIds repeat the interface's ids.
        /// </summary>
        [DispId(1)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern PVPProperty AddProperty([MarshalAs(UnmanagedType.BStr), In] string Key, [MarshalAs(UnmanagedType.BStr), In] string Name, [In] tagPROPTYPECONST Type, [MarshalAs(UnmanagedType.Struct), Optional, In] object Value);
        [DispId(8)]
        public virtual extern void Reset();
        [DispId(9)]
        public virtual extern void RemoveAllProperties();
        [DispId(0x13)]
        public virtual extern void Refresh();
        [DispId(12)]
        public virtual extern void CancelEvent();
        [DispId(-512)]
        public virtual extern void let_Font([MarshalAs(UnmanagedType.Interface), In, ComAliasName("stdole.IFontDisp")] IFontDisp ppFont);
        [DispId(3)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern PVPNumEditor get_NumEditor([MarshalAs(UnmanagedType.BStr), In] string PropertyKey);
        [DispId(4)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern PVPStrEditor get_StrEditor([MarshalAs(UnmanagedType.BStr), In] string PropertyKey);
        [DispId(5)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern PVPProperty get_Property([MarshalAs(UnmanagedType.BStr), In] string PropertyKey);
        [DispId(6)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern PVPColorCombo get_ColorCombo([MarshalAs(UnmanagedType.BStr), In] string PropertyKey);
        [DispId(11)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern PVPImageCombo get_ImageCombo([MarshalAs(UnmanagedType.BStr), In] string PropertyKey);
        [DispId(-552)]
        public virtual extern void AboutBox();
    }

    /// <summary>
    /// Declared as a pure IDispatch sink, so the control invokes handlers by DispId and member
    /// order does not matter. Each DispId must match the control's outgoing event ids.
    /// </summary>
    [ComImport, TypeLibType(TypeLibTypeFlags.FDispatchable), Guid("EB9F160F-8ABD-11D3-ABB6-00A0CC3A278C"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface _IPVPropertyBrowserEvents
    {
        [DispId(1)]
        void CustomButtonClicked([MarshalAs(UnmanagedType.Interface), In] PVPProperty prop);
        [DispId(2)]
        void GroupChanged([In] int NewIndex);
        /// <summary>
        /// GroupIndex identifies which group the changed property belongs to.
        /// </summary>
        [DispId(3)]
        void Change([MarshalAs(UnmanagedType.Interface), In] PVPProperty prop, [In] int GroupIndex);
        [DispId(4)]
        void PropertySelectionChanged([MarshalAs(UnmanagedType.Interface), In] PVPProperty PreviousSelection, [MarshalAs(UnmanagedType.Interface), In] PVPProperty NewSelection);
        /// <summary>
        /// KeyCode and Shift are in/out by ref, so a handler's changes to them are marshaled back
        /// to the caller; KeyUp and KeyPress work the same way.
        /// </summary>
        [DispId(5)]
        void KeyDown([In, Out] ref short KeyCode, [In, Out] ref short Shift);
        [DispId(6)]
        void KeyUp([In, Out] ref short KeyCode, [In, Out] ref short Shift);
        [DispId(7)]
        void KeyPress([In, Out] ref short KeyAscii);
        /// <summary>
        /// x and y are aliased as OLE pixel coordinates. Button and Shift are short flag values
        /// passed in only.
        /// </summary>
        [DispId(8)]
        void MouseDown([In] short Button, [In] short Shift, [In, ComAliasName("stdole.OLE_XPOS_PIXELS")] int x, [In, ComAliasName("stdole.OLE_YPOS_PIXELS")] int y);
        [DispId(9)]
        void MouseUp([In] short Button, [In] short Shift, [In, ComAliasName("stdole.OLE_XPOS_PIXELS")] int x, [In, ComAliasName("stdole.OLE_YPOS_PIXELS")] int y);
        [DispId(10)]
        void MouseMove([In] short Button, [In] short Shift, [In, ComAliasName("stdole.OLE_XPOS_PIXELS")] int x, [In, ComAliasName("stdole.OLE_YPOS_PIXELS")] int y);
    }

    /// <summary>
    /// ComVisible(false) keeps these managed delegate types out of COM. Each mirrors one event
    /// method's signature, including the by-ref key parameters.
    /// </summary>
    [ComVisible(false)]
    public delegate void _IPVPropertyBrowserEvents_ChangeEventHandler([In, MarshalAs(UnmanagedType.Interface)] PVPProperty prop, [In] int GroupIndex);

    [ComVisible(false)]
    public delegate void _IPVPropertyBrowserEvents_CustomButtonClickedEventHandler([In, MarshalAs(UnmanagedType.Interface)] PVPProperty prop);

    [ComVisible(false)]
    public delegate void _IPVPropertyBrowserEvents_GroupChangedEventHandler([In] int NewIndex);

    [ComVisible(false)]
    public delegate void _IPVPropertyBrowserEvents_KeyDownEventHandler([In, Out] ref short KeyCode, [In, Out] ref short Shift);

    [ComVisible(false)]
    public delegate void _IPVPropertyBrowserEvents_KeyPressEventHandler([In, Out] ref short KeyAscii);

    [ComVisible(false)]
    public delegate void _IPVPropertyBrowserEvents_KeyUpEventHandler([In, Out] ref short KeyCode, [In, Out] ref short Shift);

    [ComVisible(false)]
    public delegate void _IPVPropertyBrowserEvents_MouseDownEventHandler([In] short Button, [In] short Shift, [In, ComAliasName("stdole.OLE_XPOS_PIXELS")] int x, [In, ComAliasName("stdole.OLE_YPOS_PIXELS")] int y);

    [ComVisible(false)]
    public delegate void _IPVPropertyBrowserEvents_MouseMoveEventHandler([In] short Button, [In] short Shift, [In, ComAliasName("stdole.OLE_XPOS_PIXELS")] int x, [In, ComAliasName("stdole.OLE_YPOS_PIXELS")] int y);

    [ComVisible(false)]
    public delegate void _IPVPropertyBrowserEvents_MouseUpEventHandler([In] short Button, [In] short Shift, [In, ComAliasName("stdole.OLE_XPOS_PIXELS")] int x, [In, ComAliasName("stdole.OLE_YPOS_PIXELS")] int y);

    [ComVisible(false)]
    public delegate void _IPVPropertyBrowserEvents_PropertySelectionChangedEventHandler([In, MarshalAs(UnmanagedType.Interface)] PVPProperty PreviousSelection, [In, MarshalAs(UnmanagedType.Interface)] PVPProperty NewSelection);

    /// <summary>
    /// List helper coclass, created the same way as the other helper classes above.
    /// </summary>
    [ComImport, ClassInterface(ClassInterfaceType.None), Guid("2A2A8B43-983B-11D3-ABB7-00A0CC3A278C"), TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class pvpListClass : IPVPList, pvpList
    {
        [DispId(2)]
        public virtual extern void Append([MarshalAs(UnmanagedType.BStr), In] string DisplayString, [MarshalAs(UnmanagedType.Struct), In, Optional] object Value);
        /// <summary>
        /// Index is passed by ref but marked In only, so changes made on the COM side are not
        /// copied back.
        /// </summary>
        [DispId(3)]
        public virtual extern void Insert([In] ref short Index, [MarshalAs(UnmanagedType.BStr), In] string DisplayString, [MarshalAs(UnmanagedType.Struct), In, Optional] object Value);
        /// <summary>
        /// Removes an entry identified by its display text rather than by position.
        /// </summary>
        [DispId(4)]
        public virtual extern void Remove([MarshalAs(UnmanagedType.BStr), In] string DisplayString);
    }

    /// <summary>
    /// Border styles, ordered from no border (0) through a single line (1) to a dialog frame (2).
    /// </summary>
    public enum tagBORDERSTYLECONST
    {
        pvpFixedDialog = 2,
        pvpFixedSingle = 1,
        pvpNone = 0
    }

    /// <summary>
    /// Passed as AddProperty's Type and decides which editor kind backs the property. Number,
    /// string, list, color and image map to the get_ editor accessors, and pvpOthers covers the
    /// remaining kinds.
    /// </summary>
    public enum tagPROPTYPECONST
    {
        pvpColor = 2,
        pvpImage = 4,
        pvpList = 3,
        pvpNumber = 0,
        pvpOthers = 5,
        pvpString = 1
    }

    /// <summary>
    /// Each value equals the count of colors in its palette. For example, 0x30 is 48, and pvcNone
    /// (0) selects none.
    /// </summary>
    public enum tagPVBASICCOLORS
    {
        pvc20BasicColors = 20,
        pvc48BasicColors = 0x30,
        pvc8BasicColors = 8,
        pvcNone = 0
    }
}
