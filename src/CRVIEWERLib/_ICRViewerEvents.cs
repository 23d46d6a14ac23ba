/*
 * Declares, for COM interop, the dispatch interface through which the viewer raises its events,
 * one managed delegate type per event, and a few interfaces with no members. The event provider
 * and sink helper in the same namespace build on these. The sink implements _ICRViewerEvents so
 * the viewer can call it by DispId. It then forwards each call to a delegate of the matching type
 * declared here. Each delegate takes the same parameters, in the same order, as the interface
 * method with the same event name.
 */
namespace CRVIEWERLib
{
    using System.Runtime.InteropServices;

    /// <summary>
    /// The viewer's outgoing dispatch interface, which the sink helper implements. The IID is the
    /// one the event provider passes to FindConnectionPoint; the DispIds are those of
    /// _ICRViewerEvents_Event, save HelpButtonClicked, whose 1210 there repeats DrillOnSubreport's.
    /// </summary>
    [ComImport, Guid("CFDF4A60-6FFC-11D1-BE46-00A0C95A6A5C"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch), TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FHidden)]
    public interface _ICRViewerEvents
    {
        /// <summary>
        /// The DispIds rise by one from 0x4b0 (1200) for Clicked to 0x4ba (1210) for
        /// DrillOnSubreport. They then jump to 0x4bd and 0x4bf, and run without gaps from 0x4c0 to
        /// 0x4d1. The viewer invokes a method by this number, so changing one sends the viewer's
        /// call to a different member or to none.
        /// </summary>
        [DispId(0x4b0)]
        void Clicked(object CrField, object CrFormatting);
        [DispId(0x4b1)]
        void DblClicked(object CrField, object CrFormatting);
        [DispId(0x4b2)]
        void DownloadStarted();
        [DispId(0x4b3)]
        void DownloadFinished();
        [DispId(0x4b4)]
        void ViewChanging();
        [DispId(0x4b5)]
        void ViewChanged();
        [DispId(0x4b6)]
        void OnReportSourceError(object theError, string pBuffer, string pLocation, int nLocLength);
        [DispId(0x4b7)]
        void ExportButtonClicked();
        [DispId(0x4b8)]
        void SearchExpertButtonClicked();
        [DispId(0x4b9)]
        void DrillOnGraph(object propertyBag);
        [DispId(0x4ba)]
        void DrillOnSubreport(object propertyBag);
        void HelpButtonClicked();
        [DispId(0x4bd)]
        void FocusChanged(bool HasFocus);
        [DispId(0x4bf)]
        void OnContextMenu(int source, bool HasSelection, bool AllowOpen, bool AllowExport, bool AllowPrint, bool AllowCopy, bool AllowCopy_Data, bool AllowGroupTree, int xClientPos, int yClientPos);
        /// <summary>
        /// Movable and Sizable are the only values in this interface that travel back to the
        /// viewer. Every other method returns void and passes data one way.
        /// </summary>
        [DispId(0x4c0)]
        void OnChangeObjectRect(string pObjectName, int NewLeft, int NewTop, int NewRight, int NewBottom, out bool Movable, out bool Sizable);
        [DispId(0x4c1)]
        void DrillOnGroup(string groupNamePath);
        [DispId(0x4c2)]
        void DrillOnDetail(string fieldName, int SectionCode, string CollapseOptionsCallback);
        [DispId(0x4c3)]
        void ShowGroup(string groupNamePath);
        [DispId(0x4c4)]
        void SelectionFormulaButtonClicked();
        [DispId(0x4c5)]
        void SelectionFormulaBuilt(bool HasFormula);
        [DispId(0x4c6)]
        void SearchButtonClicked();
        /// <summary>
        /// ZoomLevel arrives as a double. Neither this declaration nor the sink rounds it or checks
        /// its range.
        /// </summary>
        [DispId(0x4c7)]
        void ZoomLevelChanged(double ZoomLevel);
        [DispId(0x4c8)]
        void GroupTreeButtonClicked(bool Enabled, bool Visible);
        [DispId(0x4c9)]
        void PrintButtonClicked();
        [DispId(0x4ca)]
        void RefreshButtonClicked();
        [DispId(0x4cb)]
        void StopButtonClicked();
        [DispId(0x4cc)]
        void GoToPageNClicked(int PageNumber);
        [DispId(0x4cd)]
        void NextPageButtonClicked();
        [DispId(0x4ce)]
        void PrevPageButtonClicked();
        [DispId(0x4cf)]
        void LastPageButtonClicked();
        [DispId(0x4d0)]
        void FirstPageButtonClicked();
        [DispId(0x4d1)]
        void CloseButtonClicked();
    }

    /// <summary>
    /// Handler types of the viewer's events, one per event, with the arguments the sink helper
    /// forwards.
    /// </summary>
    [ComVisible(false)]
    public delegate void _ICRViewerEvents_ClickedEventHandler(object CrField, object CrFormatting);

    /// <summary>
    /// Like the Clicked handler above, each delegate below is invoked by exactly one sink method,
    /// which passes its own arguments through in declaration order. Changing a parameter here
    /// without changing the matching interface method stops the sink from compiling.
    /// </summary>
    [ComVisible(false)]
    public delegate void _ICRViewerEvents_DblClickedEventHandler(object CrField, object CrFormatting);

    [ComVisible(false)]
    public delegate void _ICRViewerEvents_DownloadStartedEventHandler();

    [ComVisible(false)]
    public delegate void _ICRViewerEvents_DownloadFinishedEventHandler();

    [ComVisible(false)]
    public delegate void _ICRViewerEvents_ViewChangingEventHandler();

    [ComVisible(false)]
    public delegate void _ICRViewerEvents_ViewChangedEventHandler();

    [ComVisible(false)]
    public delegate void _ICRViewerEvents_OnReportSourceErrorEventHandler(object theError, string pBuffer, string pLocation, int nLocLength);

    [ComVisible(false)]
    public delegate void _ICRViewerEvents_ExportButtonClickedEventHandler();

    [ComVisible(false)]
    public delegate void _ICRViewerEvents_SearchExpertButtonClickedEventHandler();

    [ComVisible(false)]
    public delegate void _ICRViewerEvents_DrillOnGraphEventHandler(object propertyBag);

    [ComVisible(false)]
    public delegate void _ICRViewerEvents_DrillOnSubreportEventHandler(object propertyBag);

    [ComVisible(false)]
    public delegate void _ICRViewerEvents_HelpButtonClickedEventHandler();

    [ComVisible(false)]
    public delegate void _ICRViewerEvents_FocusChangedEventHandler(bool HasFocus);

    [ComVisible(false)]
    public delegate void _ICRViewerEvents_OnContextMenuEventHandler(int source, bool HasSelection, bool AllowOpen, bool AllowExport, bool AllowPrint, bool AllowCopy, bool AllowCopy_Data, bool AllowGroupTree, int xClientPos, int yClientPos);

    /// <summary>
    /// C# requires a handler of this type to assign both Movable and Sizable on every return path,
    /// so a handler cannot leave either one unset.
    /// </summary>
    [ComVisible(false)]
    public delegate void _ICRViewerEvents_OnChangeObjectRectEventHandler(string pObjectName, int NewLeft, int NewTop, int NewRight, int NewBottom, out bool Movable, out bool Sizable);

    [ComVisible(false)]
    public delegate void _ICRViewerEvents_DrillOnGroupEventHandler(string groupNamePath);

    [ComVisible(false)]
    public delegate void _ICRViewerEvents_DrillOnDetailEventHandler(string fieldName, int SectionCode, string CollapseOptionsCallback);

    [ComVisible(false)]
    public delegate void _ICRViewerEvents_ShowGroupEventHandler(string groupNamePath);

    [ComVisible(false)]
    public delegate void _ICRViewerEvents_SelectionFormulaButtonClickedEventHandler();

    [ComVisible(false)]
    public delegate void _ICRViewerEvents_SelectionFormulaBuiltEventHandler(bool HasFormula);

    [ComVisible(false)]
    public delegate void _ICRViewerEvents_SearchButtonClickedEventHandler();

    [ComVisible(false)]
    public delegate void _ICRViewerEvents_ZoomLevelChangedEventHandler(double ZoomLevel);

    /// <summary>
    /// Enabled and Visible are passed by position. Renaming the parameters here would not reorder
    /// the values the handler receives.
    /// </summary>
    [ComVisible(false)]
    public delegate void _ICRViewerEvents_GroupTreeButtonClickedEventHandler(bool Enabled, bool Visible);

    [ComVisible(false)]
    public delegate void _ICRViewerEvents_PrintButtonClickedEventHandler();

    [ComVisible(false)]
    public delegate void _ICRViewerEvents_RefreshButtonClickedEventHandler();

    [ComVisible(false)]
    public delegate void _ICRViewerEvents_StopButtonClickedEventHandler();

    [ComVisible(false)]
    public delegate void _ICRViewerEvents_GoToPageNClickedEventHandler(int PageNumber);

    [ComVisible(false)]
    public delegate void _ICRViewerEvents_NextPageButtonClickedEventHandler();

    [ComVisible(false)]
    public delegate void _ICRViewerEvents_PrevPageButtonClickedEventHandler();

    [ComVisible(false)]
    public delegate void _ICRViewerEvents_LastPageButtonClickedEventHandler();

    [ComVisible(false)]
    public delegate void _ICRViewerEvents_FirstPageButtonClickedEventHandler();

    [ComVisible(false)]
    public delegate void _ICRViewerEvents_CloseButtonClickedEventHandler();

    /// <summary>
    /// Types the viewer interfaces name whose interface ids are not in the tree; plain managed
    /// declarations.
    /// </summary>
    public interface CRField
    {
    }

    /// <summary>
    /// These interfaces declare no members and carry neither ComImport nor a Guid. Any managed
    /// class can implement them, and no COM call is made through them.
    /// </summary>
    public interface IEnumCRFields
    {
    }

    public interface IEnumCrystalReportSource
    {
    }

    public interface CRCrystalReportViewerViewInfo
    {
    }

    public interface CRVTrackCursorInfo
    {
    }
}
