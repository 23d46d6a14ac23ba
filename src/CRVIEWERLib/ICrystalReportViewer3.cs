/*
 * Declares managed views of the report viewer's COM interfaces so .NET code can drive the viewer
 * through runtime-callable wrappers. No member has a managed body; the runtime forwards each call
 * to the COM object. ICrystalReportViewer3 adds view, paging, search and toolbar switches on top
 * of ICrystalReportViewer2, and ICrystalReportViewer4 extends it by redeclaring many of its
 * methods and adding group, last-page and refresh calls. ICrystalReportViewerModifyHelp is a
 * separate IUnknown-only interface for selection and drag-and-drop. A caller reaches each one by
 * casting the same viewer object, which makes the runtime query the COM object for the matching
 * GUID.
 */
namespace CRVIEWERLib
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// Dual interface: members are reachable early-bound through the vtable and late-bound through
    /// IDispatch by DispId. The Guid is the IID the runtime asks for when a wrapper is cast to this
    /// type, so changing it makes the cast fail. Early-bound slots follow declaration order, so
    /// inserting, removing or reordering members shifts every later slot and misroutes calls.
    /// </summary>
    [ComImport, TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FDual), Guid("911D0D71-17B5-11D3-BFB0-00A0C9DA4FA2")]
    public interface ICrystalReportViewer3 : ICrystalReportViewer2
    {
        /// <summary>
        /// Marshaled as a raw IUnknown in both directions, so any COM object can be assigned here.
        /// Which objects the viewer accepts is decided on the native side, not by this declaration.
        /// </summary>
        [DispId(250)]
        object ReportSource { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(250)] [return: MarshalAs(UnmanagedType.IUnknown)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(250)] [param: In, MarshalAs(UnmanagedType.IUnknown)] set; }

        /// <summary>
        /// Each bool property from here through DispId 264 maps one get/set pair onto a single
        /// DispId. In COM interop a bool defaults to VARIANT_BOOL, so true crosses as -1 and false
        /// as 0.
        /// </summary>
        [DispId(251)]
        bool DisplayGroupTree { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(251)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(251)] [param: In] set; }

        [DispId(252)]
        bool DisplayToolbar { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(252)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(252)] [param: In] set; }

        [DispId(253)]
        bool EnableGroupTree { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(253)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(253)] [param: In] set; }

        [DispId(254)]
        bool EnableNavigationControls { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(254)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(254)] [param: In] set; }

        [DispId(255)]
        bool EnableStopButton { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(255)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(255)] [param: In] set; }

        [DispId(256)]
        bool EnablePrintButton { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(256)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(256)] [param: In] set; }

        [DispId(257)]
        bool EnableZoomControl { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(257)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(257)] [param: In] set; }

        [DispId(258)]
        bool EnableCloseButton { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(258)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(258)] [param: In] set; }

        [DispId(259)]
        bool EnableProgressControl { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(259)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(259)] [param: In] set; }

        [DispId(260)]
        bool EnableSearchControl { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(260)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(260)] [param: In] set; }

        [DispId(261)]
        bool EnableRefreshButton { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(261)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(261)] [param: In] set; }

        [DispId(262)]
        bool EnableDrillDown { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(262)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(262)] [param: In] set; }

        [DispId(263)]
        bool EnableAnimationCtrl { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(263)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(263)] [param: In] set; }

        [DispId(264)]
        bool EnableSelectExpertButton { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(264)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(264)] [param: In] set; }

        /// <summary>
        /// ICrystalReportViewer4 redeclares this with DispId 0x109, which is 265. Late-bound calls
        /// through either interface therefore reach the same member.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(265)]
        void ViewReport();

        [DispId(340)]
        bool EnableToolbar { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(340)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(340)] [param: In] set; }

        [DispId(341)]
        bool DisplayBorder { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(341)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(341)] [param: In] set; }

        [DispId(342)]
        bool DisplayTabs { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(342)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(342)] [param: In] set; }

        /// <summary>
        /// DispIds switch to hex notation here, but the numbering is unbroken: 0x157 is 343 and
        /// follows 340 to 342 above. The decimal 350 and 360 further down are 0x15e and 0x168 in
        /// the same run.
        /// </summary>
        [DispId(0x157)]
        bool DisplayBackgroundEdge { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x157)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x157)] [param: In] set; }

        /// <summary>
        /// Both accessors carry BSTR marshaling, and a null string crosses as a null BSTR. FHidden
        /// only hides the property from type-library browsers; it can still be called.
        /// </summary>
        [DispId(0x158)]
        string SelectionFormula { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), TypeLibFunc(TypeLibFuncFlags.FHidden), DispId(0x158)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), TypeLibFunc(TypeLibFuncFlags.FHidden), DispId(0x158)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }

        /// <summary>
        /// Getter only, so assigning it does not compile. The returned interface pointer is wrapped
        /// in a runtime-callable wrapper.
        /// </summary>
        [DispId(0x159)]
        CRVTrackCursorInfo TrackCursorInfo { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x159)] [return: MarshalAs(UnmanagedType.Interface)] get; }

        /// <summary>
        /// This property and ViewCount are 16-bit, so they range from -32768 to 32767. GetViewPath
        /// also takes a short index, while ActivateView and CloseView take a VARIANT.
        /// </summary>
        [DispId(0x15a)]
        short ActiveViewIndex { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x15a)] get; }

        [DispId(0x15b)]
        short ViewCount { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x15b)] get; }

        /// <summary>
        /// An object marked UnmanagedType.Struct crosses as a VARIANT: a boxed int becomes VT_I4, a
        /// boxed short VT_I2, a string VT_BSTR, and null VT_EMPTY. The viewer decides which of
        /// these it accepts as an index.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x15c)]
        void ActivateView([In, MarshalAs(UnmanagedType.Struct)] object Index);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x15d)]
        void AddView([In, MarshalAs(UnmanagedType.Struct)] object GroupPath);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(350)]
        void CloseView([In, MarshalAs(UnmanagedType.Struct)] object Index);
        /// <summary>
        /// The returned VARIANT is converted back to a managed object whose type follows the
        /// VARIANT's type; for example, a SAFEARRAY becomes a managed array.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x15f)] [return: MarshalAs(UnmanagedType.Struct)]
        object GetViewPath([In] short Index);
        /// <summary>
        /// None of these methods uses PreserveSig, so a failing HRESULT from the viewer surfaces as
        /// an exception (usually COMException) rather than a return code.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x160)]
        void PrintReport();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x161)]
        void Refresh();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x162)]
        void SearchForText([In, MarshalAs(UnmanagedType.BStr)] string Text);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x163)]
        void ShowFirstPage();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x164)]
        void ShowNextPage();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x165)]
        void ShowPreviousPage();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x166)]
        void ShowLastPage();
        /// <summary>
        /// PageNumber is 16-bit, so pages above 32767 cannot be requested, even though
        /// GetCurrentPageNumber returns an int. For example, page 40000 fits the return value but
        /// not this argument.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x167)]
        void ShowNthPage([In] short PageNumber);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(360)]
        void Zoom([In] short ZoomLevel);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x169)]
        int GetCurrentPageNumber();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x16a)]
        void ShowGroup([In, MarshalAs(UnmanagedType.Struct)] object GroupPath);

        /// <summary>
        /// Read-only from managed code; its value is set only by the viewer.
        /// </summary>
        [DispId(0x16b)]
        bool IsBusy { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x16b)] get; }

        [DispId(0x16c)]
        bool EnablePopupMenu { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x16c)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x16c)] [param: In] set; }

        [DispId(0x16d)]
        bool EnableExportButton { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x16d)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x16d)] [param: In] set; }

        [DispId(0x16f)]
        bool EnableSearchExpertButton { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x16f)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x16f)] [param: In] set; }

        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x170)]
        void SearchByFormula([MarshalAs(UnmanagedType.BStr)] string formula);
        /// <summary>
        /// Returns one BSTR and writes a second through pTabName, so one call yields two strings.
        /// If the call throws, neither value is available to the caller.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x171)] [return: MarshalAs(UnmanagedType.BStr)]
        string GetViewName([MarshalAs(UnmanagedType.BStr)] out string pTabName);

        [DispId(0x172)]
        bool EnableHelpButton { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x172)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x172)] [param: In] set; }
    }

    /// <summary>
    /// In .NET interop, inherited members of a ComImport interface are not part of the derived
    /// interface's own vtable layout. The methods below are therefore redeclared with the same
    /// DispIds, and they take this interface's early-bound slots in the order shown, ahead of
    /// GetGroup, GetLastPageNumber and RefreshEx. Calls through an ICrystalReportViewer4 reference
    /// bind to these declarations, which hide the inherited ones.
    /// </summary>
    [ComImport, TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FDual), Guid("134C838B-E65A-11D3-BFF4-00A0C9DA4FA2")]
    public interface ICrystalReportViewer4 : ICrystalReportViewer3
    {
        /// <summary>
        /// 0x109 equals 265, the DispId of ICrystalReportViewer3.ViewReport, so dispatch-based
        /// callers see one member.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x109)]
        void ViewReport();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x15c)]
        void ActivateView([In, MarshalAs(UnmanagedType.Struct)] object Index);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x15d)]
        void AddView([In, MarshalAs(UnmanagedType.Struct)] object GroupPath);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(350)]
        void CloseView([In, MarshalAs(UnmanagedType.Struct)] object Index);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x15f)] [return: MarshalAs(UnmanagedType.Struct)]
        object GetViewPath([In] short Index);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x160)]
        void PrintReport();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x161)]
        void Refresh();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x162)]
        void SearchForText([In, MarshalAs(UnmanagedType.BStr)] string Text);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x163)]
        void ShowFirstPage();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x164)]
        void ShowNextPage();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x165)]
        void ShowPreviousPage();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x166)]
        void ShowLastPage();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x167)]
        void ShowNthPage([In] short PageNumber);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(360)]
        void Zoom([In] short ZoomLevel);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x169)]
        int GetCurrentPageNumber();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x16a)]
        void ShowGroup([In, MarshalAs(UnmanagedType.Struct)] object GroupPath);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x170)]
        void SearchByFormula([MarshalAs(UnmanagedType.BStr)] string formula);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x171)] [return: MarshalAs(UnmanagedType.BStr)]
        string GetViewName([MarshalAs(UnmanagedType.BStr)] out string pTabName);
        /// <summary>
        /// The DispIds for the three members added here start a new range at 400. The result
        /// arrives as a VARIANT converted to a managed object.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(400)] [return: MarshalAs(UnmanagedType.Struct)]
        object GetGroup();
        /// <summary>
        /// Both results come back through out parameters; lastPageKnown crosses as a VARIANT_BOOL.
        /// Read pageN together with the flag, since the method has no return value.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x191)]
        void GetLastPageNumber(out int pageN, out bool lastPageKnown);
        /// <summary>
        /// Unlike the parameterless Refresh, this takes a flag that crosses as a VARIANT_BOOL. What
        /// the flag changes is decided by the viewer.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x192)]
        void RefreshEx([In] bool refreshServerData);
    }

    /// <summary>
    /// Derives only from IUnknown, so it has no IDispatch support and no DispIds; late-bound
    /// callers cannot reach it. SelectSection takes the first slot after IUnknown's three methods,
    /// and the order below is the binary contract. Casting a viewer wrapper to this type throws
    /// InvalidCastException if the COM object does not implement this IID.
    /// </summary>
    [ComImport, InterfaceType(ComInterfaceType.InterfaceIsIUnknown), Guid("ABB33FD1-3E52-11D4-8010-00A0C9DA4FA2")]
    public interface ICrystalReportViewerModifyHelp
    {
        /// <summary>
        /// GroupPath crosses as a VARIANT, while the page and section numbers are 32-bit here,
        /// unlike the short page argument of ShowNthPage.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void SelectSection([In, MarshalAs(UnmanagedType.Struct)] object GroupPath, [In] int PageNumber, [In] int SectionNumber);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void EnableDragDrop([In] bool enableDrop);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [return: MarshalAs(UnmanagedType.Struct)]
        object GetSelection();
        /// <summary>
        /// The arguments are positional: the object rectangle is given left, top, width, height,
        /// but the limit rectangle is given top, left, width, height. Swapping those pairs silently
        /// passes wrong coordinates. FHidden hides the method from browsers only.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), TypeLibFunc(TypeLibFuncFlags.FHidden)]
        void StartDragDrop([In] int objectLeft, [In] int objectTop, [In] int objectWidth, [In] int objectHeight, [In] int limitTop, [In] int limitLeft, [In] int limitWidth, [In] int limitHeight);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void UpdatePages();
        /// <summary>
        /// Both strings cross as BSTRs and objectInstanceN as a 32-bit integer; a null string
        /// becomes a null BSTR.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void SelectObjectByName([In, MarshalAs(UnmanagedType.BStr)] string objectName, [In, MarshalAs(UnmanagedType.BStr)] string objectText, [In] int objectInstanceN);
        /// <summary>
        /// Takes a point as two 32-bit coordinates and returns whatever VARIANT the viewer
        /// produces, converted to a managed object.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [return: MarshalAs(UnmanagedType.Struct)]
        object GetSectionInstanceInfo([In] int x, [In] int y);
        /// <summary>
        /// The returned interface pointer is wrapped in a runtime-callable wrapper, and a failing
        /// HRESULT throws instead of returning null.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] [return: MarshalAs(UnmanagedType.Interface)]
        CRCrystalReportViewerViewInfo GetViewInfo([In] int viewIndex);
    }
}
