#pragma warning disable CS1591

namespace CRVIEWERLib {
    using System.Runtime.InteropServices;
    
    
    /// <summary>
    /// ComImport means no managed class implements this interface. The Guid is the IID used by
    /// QueryInterface, so casting a COM object to this type fails unless the object supports that
    /// IID.
    /// </summary>
    [ComImport()]
    [Guid("C09F8DF1-D331-11D1-A818-00A0C92784CD")]
    [TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FDual)]
    public interface ICrystalReportViewer {
        
        /// <summary>
        /// A property's getter and setter share one DispId, because in IDispatch a property is a
        /// single member with separate get and put invocation kinds.
        /// </summary>
        [DispId(250)]
        object ReportSource {
            // Marshaled as IUnknown, so any COM object can be returned or assigned, and the
            // control decides whether it accepts it.
            [DispId(250)]
            [return: MarshalAs(UnmanagedType.IUnknown)]
            get;
            [DispId(250)]
            [param: In()]
            [param: MarshalAs(UnmanagedType.IUnknown)]
            set;
        }
        
        [DispId(251)]
        bool DisplayGroupTree {
            [DispId(251)]
            get;
            [DispId(251)]
            set;
        }
        
        [DispId(252)]
        bool DisplayToolbar {
            [DispId(252)]
            get;
            [DispId(252)]
            set;
        }
        
        [DispId(253)]
        bool EnableGroupTree {
            [DispId(253)]
            get;
            [DispId(253)]
            set;
        }
        
        [DispId(254)]
        bool EnableNavigationControls {
            [DispId(254)]
            get;
            [DispId(254)]
            set;
        }
        
        [DispId(255)]
        bool EnableStopButton {
            [DispId(255)]
            get;
            [DispId(255)]
            set;
        }

        [DispId(256)]
        bool EnablePrintButton {
            [DispId(256)]
            get;
            [DispId(256)]
            set;
        }
        
        [DispId(257)]
        bool EnableZoomControl {
            [DispId(257)]
            get;
            [DispId(257)]
            set;
        }
        
        [DispId(258)]
        bool EnableCloseButton {
            [DispId(258)]
            get;
            [DispId(258)]
            set;
        }
        
        [DispId(259)]
        bool EnableProgressControl {
            [DispId(259)]
            get;
            [DispId(259)]
            set;
        }

        [DispId(260)]
        bool EnableSearchControl {
            [DispId(260)]
            get;
            [DispId(260)]
            set;
        }
        
        [DispId(261)]
        bool EnableRefreshButton {
            [DispId(261)]
            get;
            [DispId(261)]
            set;
        }
        
        [DispId(262)]
        bool EnableDrillDown {
            [DispId(262)]
            get;
            [DispId(262)]
            set;
        }
        
        [DispId(263)]
        bool EnableAnimationCtrl {
            [DispId(263)]
            get;
            [DispId(263)]
            set;
        }
        
        [DispId(264)]
        bool EnableSelectExpertButton {
            [DispId(264)]
            get;
            [DispId(264)]
            set;
        }
        
        /// <summary>
        /// DispIds jump from 265 to 340 here; gaps are harmless because ids only need to match the
        /// type library, not be contiguous.
        /// </summary>
        [DispId(265)]
        void ViewReport();
        
        [DispId(340)]
        bool EnableToolbar {
            [DispId(340)]
            get;
            [DispId(340)]
            set;
        }
        
        [DispId(341)]
        bool DisplayBorder {
            [DispId(341)]
            get;
            [DispId(341)]
            set;
        }
        
        [DispId(342)]
        bool DisplayTabs {
            [DispId(342)]
            get;
            [DispId(342)]
            set;
        }
        
        [DispId(343)]
        bool DisplayBackgroundEdge {
            [DispId(343)]
            get;
            [DispId(343)]
            set;
        }
        
        [DispId(344)]
        string SelectionFormula {
            // TypeLibFunc flag 64 is FHidden, which hides this property from object browsers while
            // leaving it callable.
            [DispId(344)]
            [TypeLibFunc(((short)(64)))]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [DispId(344)]
            [TypeLibFunc(((short)(64)))]
            [param: In()]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }
        
        /// <summary>
        /// Read-only; the returned interface pointer is wrapped in a runtime callable wrapper.
        /// </summary>
        [DispId(345)]
        CRVTrackCursorInfo TrackCursorInfo {
            [DispId(345)]
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
        }
        
        /// <summary>
        /// The view index and count are 16-bit shorts, so their range is limited to that type.
        /// </summary>
        [DispId(346)]
        short ActiveViewIndex {
            [DispId(346)]
            get;
        }
        
        [DispId(347)]
        short ViewCount {
            [DispId(347)]
            get;
        }
        
        /// <summary>
        /// UnmanagedType.Struct on an object parameter marshals it as a VARIANT. The caller may
        /// pass any VARIANT-compatible value, and the control checks its type.
        /// </summary>
        [DispId(348)]
        void ActivateView([In()] [MarshalAs(UnmanagedType.Struct)] object Index);
        
        [DispId(349)]
        void AddView([In()] [MarshalAs(UnmanagedType.Struct)] object GroupPath);
        
        [DispId(350)]
        void CloseView([In()] [MarshalAs(UnmanagedType.Struct)] object Index);
 
        /// <summary>
        /// The result arrives as a VARIANT and is converted to the matching managed object.
        /// </summary>
        [DispId(351)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object GetViewPath([In()] short Index);
        
        [DispId(352)]
        void PrintReport();
        
        [DispId(353)]
        void Refresh();
        
        /// <summary>
        /// The search text is sent as a BSTR.
        /// </summary>
        [DispId(354)]
        void SearchForText([In()] [MarshalAs(UnmanagedType.BStr)] string Text);

        [DispId(355)]
        void ShowFirstPage();
        
        [DispId(356)]
        void ShowNextPage();
        
        [DispId(357)]
        void ShowPreviousPage();
        
        [DispId(358)]
        void ShowLastPage();
        
        /// <summary>
        /// The page number is a short, so pages above 32767 cannot be requested here, even though
        /// the current page number is returned as an int.
        /// </summary>
        [DispId(359)]
        void ShowNthPage([In()] short PageNumber);
        
        /// <summary>
        /// The zoom level is passed as a 16-bit value, and the control interprets it.
        /// </summary>
        [DispId(360)]
        void Zoom([In()] short ZoomLevel);
        
        /// <summary>
        /// A failing HRESULT from any call, including this one, surfaces as an exception rather
        /// than a return code.
        /// </summary>
        [DispId(361)]
        int GetCurrentPageNumber();
        
        [DispId(362)]
        void ShowGroup([In()] [MarshalAs(UnmanagedType.Struct)] object GroupPath);
        
        /// <summary>
        /// Read-only.
        /// </summary>
        [DispId(363)]
        bool IsBusy {
            [DispId(363)]
            get;
        }

        [DispId(364)]
        bool EnablePopupMenu {
            [DispId(364)]
            get;
            [DispId(364)]
            set;
        }
    }
}
#pragma warning restore CS1591
