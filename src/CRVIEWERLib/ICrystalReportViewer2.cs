/*
 * Declares the managed binding for a COM viewer control's dual interface, which extends
 * ICrystalReportViewer with report loading, page and view navigation, printing, refreshing,
 * searching and switches for toolbar and tree features. Each member is InternalCall, so the
 * runtime forwards every property access or call to the COM object behind a runtime callable
 * wrapper. Code gets this interface by casting that wrapper, which makes the runtime query the
 * object for the IID in the Guid attribute. All state lives in the COM object; nothing here stores
 * data.
 */
namespace CRVIEWERLib
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// TypeLibType 0x1040 combines the dispatchable and dual type flags, so early-bound calls go
    /// through vtable slots taken from member declaration order, while late-bound callers use the
    /// DispIds. Reordering, inserting or removing members shifts those slots and sends calls to the
    /// wrong native function, and each DispId must match the control's type library.
    /// </summary>
    [Guid("2550FAE1-20DE-11D2-BF1D-00A0C95A6A5C"), TypeLibType((short) 0x1040), ComImport]
    public interface ICrystalReportViewer2 : ICrystalReportViewer
    {
        /// <summary>
        /// Marshaled as IUnknown, so the setter hands the COM side a raw interface pointer for
        /// whatever object is assigned, and the getter wraps the returned pointer in a runtime
        /// callable wrapper.
        /// </summary>
        [DispId(0xfa)]
        object ReportSource
        {
            // Getter and setter share one DispId; IDispatch tells them apart by the propget and
            // propput invoke kinds, so they must keep the same number.
            [MethodImpl(MethodImplOptions.InternalCall), DispId(0xfa)]
            [return: MarshalAs(UnmanagedType.IUnknown)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall), DispId(0xfa)]
            [param: In, MarshalAs(UnmanagedType.IUnknown)]
            set;
        }
        /// <summary>
        /// Bool members use the COM interop default of VARIANT_BOOL, where true crosses as -1 and
        /// false as 0.
        /// </summary>
        [DispId(0xfb)]
        bool DisplayGroupTree
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(0xfb)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall), DispId(0xfb)]
            [param: In]
            set;
        }
        [DispId(0xfc)]
        bool DisplayToolbar
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(0xfc)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall), DispId(0xfc)]
            [param: In]
            set;
        }
        [DispId(0xfd)]
        bool EnableGroupTree
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(0xfd)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall), DispId(0xfd)]
            [param: In]
            set;
        }
        [DispId(0xfe)]
        bool EnableNavigationControls
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(0xfe)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall), DispId(0xfe)]
            [param: In]
            set;
        }
        [DispId(0xff)]
        bool EnableStopButton
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(0xff)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall), DispId(0xff)]
            [param: In]
            set;
        }
        [DispId(0x100)]
        bool EnablePrintButton
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(0x100)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall), DispId(0x100)]
            [param: In]
            set;
        }
        [DispId(0x101)]
        bool EnableZoomControl
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(0x101)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall), DispId(0x101)]
            [param: In]
            set;
        }
        [DispId(0x102)]
        bool EnableCloseButton
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(0x102)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall), DispId(0x102)]
            [param: In]
            set;
        }
        [DispId(0x103)]
        bool EnableProgressControl
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(0x103)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall), DispId(0x103)]
            [param: In]
            set;
        }
        [DispId(260)]
        bool EnableSearchControl
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(260)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall), DispId(260)]
            [param: In]
            set;
        }
        [DispId(0x105)]
        bool EnableRefreshButton
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(0x105)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall), DispId(0x105)]
            [param: In]
            set;
        }
        [DispId(0x106)]
        bool EnableDrillDown
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(0x106)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall), DispId(0x106)]
            [param: In]
            set;
        }
        [DispId(0x107)]
        bool EnableAnimationCtrl
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(0x107)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall), DispId(0x107)]
            [param: In]
            set;
        }
        [DispId(0x108)]
        bool EnableSelectExpertButton
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(0x108)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall), DispId(0x108)]
            [param: In]
            set;
        }
        /// <summary>
        /// Without PreserveSig, a failing HRESULT from this or any other member here surfaces in
        /// managed code as an exception instead of a return value.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x109)]
        void ViewReport();
        [DispId(340)]
        bool EnableToolbar
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(340)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall), DispId(340)]
            [param: In]
            set;
        }
        [DispId(0x155)]
        bool DisplayBorder
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(0x155)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall), DispId(0x155)]
            [param: In]
            set;
        }
        [DispId(0x156)]
        bool DisplayTabs
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(0x156)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall), DispId(0x156)]
            [param: In]
            set;
        }
        [DispId(0x157)]
        bool DisplayBackgroundEdge
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(0x157)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall), DispId(0x157)]
            [param: In]
            set;
        }
        /// <summary>
        /// TypeLibFunc 0x40 is the hidden function flag, which keeps this property out of object
        /// browsers but still lets code read and write it. The value crosses as a BSTR allocated
        /// for each call.
        /// </summary>
        [DispId(0x158)]
        string SelectionFormula
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(0x158), TypeLibFunc((short) 0x40)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall), TypeLibFunc((short) 0x40), DispId(0x158)]
            [param: In, MarshalAs(UnmanagedType.BStr)]
            set;
        }
        /// <summary>
        /// Read-only; the getter returns an interface pointer that the runtime wraps, so the result
        /// is a proxy to the COM object rather than a managed copy.
        /// </summary>
        [DispId(0x159)]
        CRVTrackCursorInfo TrackCursorInfo
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(0x159)]
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
        }
        /// <summary>
        /// A 16-bit value, so view indexes range from -32768 to 32767.
        /// </summary>
        [DispId(0x15a)]
        short ActiveViewIndex
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(0x15a)]
            get;
        }
        [DispId(0x15b)]
        short ViewCount
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(0x15b)]
            get;
        }
        /// <summary>
        /// MarshalAs Struct turns the object argument into a VARIANT, so a boxed short, an int or
        /// another VARIANT-compatible value can be passed, and the control decides how to read it.
        /// </summary>
        [DispId(0x15c), MethodImpl(MethodImplOptions.InternalCall)]
        void ActivateView([In, MarshalAs(UnmanagedType.Struct)] object Index);
        /// <summary>
        /// The group path also crosses as a VARIANT; the managed value's type picks the VARIANT
        /// type, for example a managed array becomes a SAFEARRAY.
        /// </summary>
        [DispId(0x15d), MethodImpl(MethodImplOptions.InternalCall)]
        void AddView([In, MarshalAs(UnmanagedType.Struct)] object GroupPath);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(350)]
        void CloseView([In, MarshalAs(UnmanagedType.Struct)] object Index);
        /// <summary>
        /// The returned VARIANT is turned back into a managed object, so a SAFEARRAY result arrives
        /// as a managed array and callers must cast to the element type they expect.
        /// </summary>
        [return: MarshalAs(UnmanagedType.Struct)]
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x15f)]
        object GetViewPath([In] short Index);
        [DispId(0x160), MethodImpl(MethodImplOptions.InternalCall)]
        void PrintReport();
        [DispId(0x161), MethodImpl(MethodImplOptions.InternalCall)]
        void Refresh();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x162)]
        void SearchForText([In, MarshalAs(UnmanagedType.BStr)] string Text);
        [DispId(0x163), MethodImpl(MethodImplOptions.InternalCall)]
        void ShowFirstPage();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x164)]
        void ShowNextPage();
        [DispId(0x165), MethodImpl(MethodImplOptions.InternalCall)]
        void ShowPreviousPage();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x166)]
        void ShowLastPage();
        /// <summary>
        /// The page number is a 16-bit short while GetCurrentPageNumber returns an int, so a page
        /// read from that method must be cast to short before being passed here, which limits
        /// requests to page 32767.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x167)]
        void ShowNthPage([In] short PageNumber);
        /// <summary>
        /// The zoom level is also a 16-bit short; the range the control accepts is not checked on
        /// the managed side.
        /// </summary>
        [DispId(360), MethodImpl(MethodImplOptions.InternalCall)]
        void Zoom([In] short ZoomLevel);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x169)]
        int GetCurrentPageNumber();
        [DispId(0x16a), MethodImpl(MethodImplOptions.InternalCall)]
        void ShowGroup([In, MarshalAs(UnmanagedType.Struct)] object GroupPath);
        /// <summary>
        /// Read-only flag with no setter; assigning it through a late-bound call would fail on the
        /// COM side.
        /// </summary>
        [DispId(0x16b)]
        bool IsBusy
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(0x16b)]
            get;
        }
        [DispId(0x16c)]
        bool EnablePopupMenu
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(0x16c)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall), DispId(0x16c)]
            [param: In]
            set;
        }
        [DispId(0x16d)]
        bool EnableExportButton
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(0x16d)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall), DispId(0x16d)]
            [param: In]
            set;
        }
        [DispId(0x16f)]
        bool EnableSearchExpertButton
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(0x16f)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall), DispId(0x16f)]
            [param: In]
            set;
        }
        /// <summary>
        /// A string parameter marshaled as BStr is in-only by default, so this behaves like the
        /// members marked [In].
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x170)]
        void SearchByFormula([MarshalAs(UnmanagedType.BStr)] string formula);
        /// <summary>
        /// Returns two strings: one through the return value and one through pTabName. The
        /// marshaler turns each BSTR the control allocates into a managed string and then frees the
        /// native copy.
        /// </summary>
        [return: MarshalAs(UnmanagedType.BStr)]
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x171)]
        string GetViewName([MarshalAs(UnmanagedType.BStr)] out string pTabName);
    }
}
