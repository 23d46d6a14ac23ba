/*
 * Receives viewer events through the _ICRViewerEvents interface and forwards each one to a
 * matching public delegate field. Every interface method checks its own field and, if it is set,
 * invokes it with the same arguments. If the field is null, the call does nothing and any ref
 * arguments go back to the caller unchanged. The constructor is internal, so only code in the same
 * assembly can create the helper, while the public fields let handlers be assigned or combined
 * from outside. No method reads another method's field, so each event is independent.
 */
namespace CRVIEWERLib {
    /// <summary>
    /// With ClassInterfaceType.None no class interface is generated for COM, so COM callers reach
    /// the object only through the interfaces it implements, here _ICRViewerEvents; the sealed
    /// class holds nothing but null-checked forwarding.
    /// </summary>
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    public sealed class _ICRViewerEvents_SinkHelper : _ICRViewerEvents {
        /// <summary>
        /// Each field is the only handler slot for the event of the same name, and a null field
        /// means that event is ignored. These are multicast delegates, so handlers combined into
        /// one field all run in order, and for out parameters the value written by the last handler
        /// is the one that reaches the caller.
        /// </summary>
        public _ICRViewerEvents_OnChangeObjectRectEventHandler m_OnChangeObjectRectDelegate;
        public _ICRViewerEvents_OnContextMenuEventHandler m_OnContextMenuDelegate;
        public _ICRViewerEvents_FocusChangedEventHandler m_FocusChangedDelegate;
        public _ICRViewerEvents_HelpButtonClickedEventHandler m_HelpButtonClickedDelegate;
        public _ICRViewerEvents_DrillOnSubreportEventHandler m_DrillOnSubreportDelegate;
        public _ICRViewerEvents_DrillOnGraphEventHandler m_DrillOnGraphDelegate;
        public _ICRViewerEvents_SearchExpertButtonClickedEventHandler m_SearchExpertButtonClickedDelegate;
        public _ICRViewerEvents_ExportButtonClickedEventHandler m_ExportButtonClickedDelegate;
        public _ICRViewerEvents_OnReportSourceErrorEventHandler m_OnReportSourceErrorDelegate;
        public _ICRViewerEvents_ViewChangedEventHandler m_ViewChangedDelegate;
        public _ICRViewerEvents_ViewChangingEventHandler m_ViewChangingDelegate;
        public _ICRViewerEvents_DownloadFinishedEventHandler m_DownloadFinishedDelegate;
        public _ICRViewerEvents_DownloadStartedEventHandler m_DownloadStartedDelegate;
        public _ICRViewerEvents_DblClickedEventHandler m_DblClickedDelegate;
        public _ICRViewerEvents_ClickedEventHandler m_ClickedDelegate;
        public _ICRViewerEvents_SelectionFormulaBuiltEventHandler m_SelectionFormulaBuiltDelegate;
        public _ICRViewerEvents_SelectionFormulaButtonClickedEventHandler m_SelectionFormulaButtonClickedDelegate;
        public _ICRViewerEvents_ShowGroupEventHandler m_ShowGroupDelegate;
        public _ICRViewerEvents_DrillOnDetailEventHandler m_DrillOnDetailDelegate;
        public _ICRViewerEvents_DrillOnGroupEventHandler m_DrillOnGroupDelegate;
        public _ICRViewerEvents_SearchButtonClickedEventHandler m_SearchButtonClickedDelegate;
        public _ICRViewerEvents_ZoomLevelChangedEventHandler m_ZoomLevelChangedDelegate;
        public _ICRViewerEvents_GroupTreeButtonClickedEventHandler m_GroupTreeButtonClickedDelegate;
        public _ICRViewerEvents_PrintButtonClickedEventHandler m_PrintButtonClickedDelegate;
        public _ICRViewerEvents_RefreshButtonClickedEventHandler m_RefreshButtonClickedDelegate;
        public _ICRViewerEvents_StopButtonClickedEventHandler m_StopButtonClickedDelegate;
        public _ICRViewerEvents_GoToPageNClickedEventHandler m_GoToPageNClickedDelegate;
        public _ICRViewerEvents_NextPageButtonClickedEventHandler m_NextPageButtonClickedDelegate;
        public _ICRViewerEvents_PrevPageButtonClickedEventHandler m_PrevPageButtonClickedDelegate;
        public _ICRViewerEvents_LastPageButtonClickedEventHandler m_LastPageButtonClickedDelegate;
        public _ICRViewerEvents_FirstPageButtonClickedEventHandler m_FirstPageButtonClickedDelegate;
        public _ICRViewerEvents_CloseButtonClickedEventHandler m_CloseButtonClickedDelegate;
        /// <summary>
        /// Set to zero in the constructor and neither read nor written by any other member of this
        /// class, so its use belongs to the code that holds the helper.
        /// </summary>
        public int m_dwCookie;
        
        #region _ICRViewerEvents_SinkHelper Members
        /// <summary>
        /// Passes the object and four integers straight through; with no handler the event is
        /// dropped without any effect.
        /// </summary>
        public void OnChangeObjectRect(object a, int b, int c, int d, int e) {
            if ((this.m_OnChangeObjectRectDelegate != null)) {
                this.m_OnChangeObjectRectDelegate(a, b, c, d, e);
                return;
            }
        }
        
        /// <summary>
        /// The caller's ref flag is handed to the handler as out, so the handler cannot see the
        /// incoming value and must assign one before returning. Without a handler the caller's
        /// value is left as it was: a caller that passes true with no handler set gets true back.
        /// </summary>
        public void OnContextMenu(object a, int b, int c, ref bool d) {
            if ((this.m_OnContextMenuDelegate != null)) {
                this.m_OnContextMenuDelegate(a, b, c, out d);
                return;
            }
        }
        
        public void FocusChanged(bool a) {
            if ((this.m_FocusChangedDelegate != null)) {
                this.m_FocusChangedDelegate(a);
                return;
            }
        }
        
        public void HelpButtonClicked() {
            if ((this.m_HelpButtonClickedDelegate != null)) {
                this.m_HelpButtonClickedDelegate();
                return;
            }
        }
        
        /// <summary>
        /// The object is passed by ref, so the handler can read it and replace it, and any
        /// replacement flows back to the caller. The trailing flag follows the same out pattern as
        /// OnContextMenu.
        /// </summary>
        public void DrillOnSubreport(ref object a, string b, string c, int d, int e, ref bool f) {
            if ((this.m_DrillOnSubreportDelegate != null)) {
                this.m_DrillOnSubreportDelegate(ref a, b, c, d, e, out f);
                return;
            }
        }
        
        /// <summary>
        /// The three integers are input only; only the flag can carry an answer back, and only when
        /// a handler is set.
        /// </summary>
        public void DrillOnGraph(int a, int b, int c, ref bool d) {
            if ((this.m_DrillOnGraphDelegate != null)) {
                this.m_DrillOnGraphDelegate(a, b, c, out d);
                return;
            }
        }
        
        /// <summary>
        /// Flag-only events like this one give the handler nothing to read, only a value to set.
        /// The same shape repeats for the export, print, refresh, page-navigation and close buttons
        /// below.
        /// </summary>
        public void SearchExpertButtonClicked(ref bool a) {
            if ((this.m_SearchExpertButtonClickedDelegate != null)) {
                this.m_SearchExpertButtonClickedDelegate(out a);
                return;
            }
        }
        
        public void ExportButtonClicked(ref bool a) {
            if ((this.m_ExportButtonClickedDelegate != null)) {
                this.m_ExportButtonClickedDelegate(out a);
                return;
            }
        }
        
        /// <summary>
        /// The string and integer come from the caller as plain inputs; the flag is the handler's
        /// out answer.
        /// </summary>
        public void OnReportSourceError(string a, int b, ref bool c) {
            if ((this.m_OnReportSourceErrorDelegate != null)) {
                this.m_OnReportSourceErrorDelegate(a, b, out c);
                return;
            }
        }
        
        /// <summary>
        /// ViewChanged and ViewChanging have identical signatures and forward their two integers
        /// unchanged; they differ only in which field they read.
        /// </summary>
        public void ViewChanged(int a, int b) {
            if ((this.m_ViewChangedDelegate != null)) {
                this.m_ViewChangedDelegate(a, b);
                return;
            }
        }
        
        public void ViewChanging(int a, int b) {
            if ((this.m_ViewChangingDelegate != null)) {
                this.m_ViewChangingDelegate(a, b);
                return;
            }
        }
        
        /// <summary>
        /// The CRLoadingType value is passed on exactly as received; the same enum also appears in
        /// DownloadStarted and StopButtonClicked.
        /// </summary>
        public void DownloadFinished(CRLoadingType a) {
            if ((this.m_DownloadFinishedDelegate != null)) {
                this.m_DownloadFinishedDelegate(a);
                return;
            }
        }
        
        public void DownloadStarted(CRLoadingType a) {
            if ((this.m_DownloadStartedDelegate != null)) {
                this.m_DownloadStartedDelegate(a);
                return;
            }
        }
        
        /// <summary>
        /// The object and the flag both go back to the caller, but differently: the object by ref,
        /// so the handler sees the caller's value, and the flag by out, so it does not. Clicked
        /// below has the same shape.
        /// </summary>
        public void DblClicked(int a, int b, ref object c, ref bool d) {
            if ((this.m_DblClickedDelegate != null)) {
                this.m_DblClickedDelegate(a, b, ref c, out d);
                return;
            }
        }
        
        public void Clicked(int a, int b, ref object c, ref bool d) {
            if ((this.m_ClickedDelegate != null)) {
                this.m_ClickedDelegate(a, b, ref c, out d);
                return;
            }
        }
        
        /// <summary>
        /// The built formula string is input only; the handler can answer only through the flag.
        /// </summary>
        public void SelectionFormulaBuilt(string a, ref bool b) {
            if ((this.m_SelectionFormulaBuiltDelegate != null)) {
                this.m_SelectionFormulaBuiltDelegate(a, out b);
                return;
            }
        }
        
        /// <summary>
        /// Here the string is a ref parameter forwarded as out, unlike in SearchButtonClicked. The
        /// handler therefore cannot read the caller's string and must supply a new one as well as
        /// the flag.
        /// </summary>
        public void SelectionFormulaButtonClicked(ref string a, ref bool b) {
            if ((this.m_SelectionFormulaButtonClickedDelegate != null)) {
                this.m_SelectionFormulaButtonClickedDelegate(out a, out b);
                return;
            }
        }
        
        /// <summary>
        /// The group object goes to the handler by ref, so the handler can inspect or swap it
        /// before setting the flag.
        /// </summary>
        public void ShowGroup(ref object a, ref bool b) {
            if ((this.m_ShowGroupDelegate != null)) {
                this.m_ShowGroupDelegate(ref a, out b);
                return;
            }
        }
        
        /// <summary>
        /// DrillOnDetail and DrillOnGroup share the ref object plus out flag shape. Only the middle
        /// argument differs: an integer here and a CRDrillType in DrillOnGroup.
        /// </summary>
        public void DrillOnDetail(ref object a, int b, ref bool c) {
            if ((this.m_DrillOnDetailDelegate != null)) {
                this.m_DrillOnDetailDelegate(ref a, b, out c);
                return;
            }
        }
        
        public void DrillOnGroup(ref object a, CRDrillType b, ref bool c) {
            if ((this.m_DrillOnGroupDelegate != null)) {
                this.m_DrillOnGroupDelegate(ref a, b, out c);
                return;
            }
        }
        
        /// <summary>
        /// The search text is a plain string input, so changes the handler makes to its own copy do
        /// not reach the caller.
        /// </summary>
        public void SearchButtonClicked(string a, ref bool b) {
            if ((this.m_SearchButtonClickedDelegate != null)) {
                this.m_SearchButtonClickedDelegate(a, out b);
                return;
            }
        }
        
        /// <summary>
        /// The short zoom value is forwarded without any range check, so handlers receive whatever
        /// the caller sent.
        /// </summary>
        public void ZoomLevelChanged(short a) {
            if ((this.m_ZoomLevelChangedDelegate != null)) {
                this.m_ZoomLevelChangedDelegate(a);
                return;
            }
        }
        
        /// <summary>
        /// The bool here is a plain input, not a ref flag, so nothing is returned to the caller.
        /// </summary>
        public void GroupTreeButtonClicked(bool a) {
            if ((this.m_GroupTreeButtonClickedDelegate != null)) {
                this.m_GroupTreeButtonClickedDelegate(a);
                return;
            }
        }
        
        public void PrintButtonClicked(ref bool a) {
            if ((this.m_PrintButtonClickedDelegate != null)) {
                this.m_PrintButtonClickedDelegate(out a);
                return;
            }
        }
        
        public void RefreshButtonClicked(ref bool a) {
            if ((this.m_RefreshButtonClickedDelegate != null)) {
                this.m_RefreshButtonClickedDelegate(out a);
                return;
            }
        }
        
        /// <summary>
        /// The loading type is input only and comes first; the flag after it is the handler's out
        /// result.
        /// </summary>
        public void StopButtonClicked(CRLoadingType a, ref bool b) {
            if ((this.m_StopButtonClickedDelegate != null)) {
                this.m_StopButtonClickedDelegate(a, out b);
                return;
            }
        }
        
        /// <summary>
        /// The parameter order is reversed compared with the other flag events: the out flag comes
        /// first and the short page number second, matching the handler's signature.
        /// </summary>
        public void GoToPageNClicked(ref bool a, short b) {
            if ((this.m_GoToPageNClickedDelegate != null)) {
                this.m_GoToPageNClickedDelegate(out a, b);
                return;
            }
        }
        
        public void NextPageButtonClicked(ref bool a) {
            if ((this.m_NextPageButtonClickedDelegate != null)) {
                this.m_NextPageButtonClickedDelegate(out a);
                return;
            }
        }
        
        public void PrevPageButtonClicked(ref bool a) {
            if ((this.m_PrevPageButtonClickedDelegate != null)) {
                this.m_PrevPageButtonClickedDelegate(out a);
                return;
            }
        }
        
        public void LastPageButtonClicked(ref bool a) {
            if ((this.m_LastPageButtonClickedDelegate != null)) {
                this.m_LastPageButtonClickedDelegate(out a);
                return;
            }
        }
        
        public void FirstPageButtonClicked(ref bool a) {
            if ((this.m_FirstPageButtonClickedDelegate != null)) {
                this.m_FirstPageButtonClickedDelegate(out a);
                return;
            }
        }
        
        /// <summary>
        /// As with the other button events, a missing handler leaves the caller's flag untouched.
        /// </summary>
        public void CloseButtonClicked(ref bool a) {
            if ((this.m_CloseButtonClickedDelegate != null)) {
                this.m_CloseButtonClickedDelegate(out a);
                return;
            }
        }
        #endregion
        
        /// <summary>
        /// Sets the cookie to zero and every delegate field to null, the same values the runtime
        /// gives fields by default, so a new helper ignores all events until handlers are assigned.
        /// </summary>
        internal _ICRViewerEvents_SinkHelper() {
            this.m_dwCookie = 0;
            this.m_OnChangeObjectRectDelegate = null;
            this.m_OnContextMenuDelegate = null;
            this.m_FocusChangedDelegate = null;
            this.m_HelpButtonClickedDelegate = null;
            this.m_DrillOnSubreportDelegate = null;
            this.m_DrillOnGraphDelegate = null;
            this.m_SearchExpertButtonClickedDelegate = null;
            this.m_ExportButtonClickedDelegate = null;
            this.m_OnReportSourceErrorDelegate = null;
            this.m_ViewChangedDelegate = null;
            this.m_ViewChangingDelegate = null;
            this.m_DownloadFinishedDelegate = null;
            this.m_DownloadStartedDelegate = null;
            this.m_DblClickedDelegate = null;
            this.m_ClickedDelegate = null;
            this.m_SelectionFormulaBuiltDelegate = null;
            this.m_SelectionFormulaButtonClickedDelegate = null;
            this.m_ShowGroupDelegate = null;
            this.m_DrillOnDetailDelegate = null;
            this.m_DrillOnGroupDelegate = null;
            this.m_SearchButtonClickedDelegate = null;
            this.m_ZoomLevelChangedDelegate = null;
            this.m_GroupTreeButtonClickedDelegate = null;
            this.m_PrintButtonClickedDelegate = null;
            this.m_RefreshButtonClickedDelegate = null;
            this.m_StopButtonClickedDelegate = null;
            this.m_GoToPageNClickedDelegate = null;
            this.m_NextPageButtonClickedDelegate = null;
            this.m_PrevPageButtonClickedDelegate = null;
            this.m_LastPageButtonClickedDelegate = null;
            this.m_FirstPageButtonClickedDelegate = null;
            this.m_CloseButtonClickedDelegate = null;
        }
    }
}
