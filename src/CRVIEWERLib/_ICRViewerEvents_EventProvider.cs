/*
 * Turns the viewer's connection-point events into .NET add and remove calls. Each subscription,
 * made through an explicit event accessor or a public add_ method, creates one
 * _ICRViewerEvents_SinkHelper, advises it on the viewer's connection point, stores the cookie in
 * it and appends it to a shared list. The viewer then calls every advised sink for every event,
 * and a sink passes a call on only when its field for that event is set. The connection point is
 * looked up on the first subscription and released when a removal empties the list, all under a
 * lock on the provider.
 */
namespace CRVIEWERLib
{
    using System;
    using System.Collections;
    using System.Runtime.InteropServices;
    using System.Threading;

    /// <summary>
    /// Event-style view of the viewer's events. The DispId on each event is the dispatch id under
    /// which the viewer raises it. An event must keep its DispId for calls to reach the right
    /// handler.
    /// </summary>
    [ComConversionLoss, TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FHidden), Guid("4F81CC15-033F-11D3-9FA1-00C04F79AC89")]
    public interface _ICRViewerEvents_Event
    {
        /// <summary>
        /// 0x4b0 here equals the DispId on _ICRViewerEvents.Clicked, the method the viewer calls.
        /// The provider implements every event of this interface with explicit accessors that
        /// forward to its add_ and remove_ methods.
        /// </summary>
        [DispId(0x4b0)]
        event _ICRViewerEvents_ClickedEventHandler Clicked;
        [DispId(0x4b1)]
        event _ICRViewerEvents_DblClickedEventHandler DblClicked;
        [DispId(0x4b2)]
        event _ICRViewerEvents_DownloadStartedEventHandler DownloadStarted;
        [DispId(0x4b3)]
        event _ICRViewerEvents_DownloadFinishedEventHandler DownloadFinished;
        [DispId(0x4b4)]
        event _ICRViewerEvents_ViewChangingEventHandler ViewChanging;
        [DispId(0x4b5)]
        event _ICRViewerEvents_ViewChangedEventHandler ViewChanged;
        [DispId(0x4b6)]
        event _ICRViewerEvents_OnReportSourceErrorEventHandler OnReportSourceError;
        [DispId(0x4b7)]
        event _ICRViewerEvents_ExportButtonClickedEventHandler ExportButtonClicked;
        [DispId(0x4b8)]
        event _ICRViewerEvents_SearchExpertButtonClickedEventHandler SearchExpertButtonClicked;
        [DispId(0x4b9)]
        event _ICRViewerEvents_DrillOnGraphEventHandler DrillOnGraph;
        [DispId(0x4ba)]
        event _ICRViewerEvents_DrillOnSubreportEventHandler DrillOnSubreport;
        [DispId(1210)]
        event _ICRViewerEvents_HelpButtonClickedEventHandler HelpButtonClicked;
        [DispId(0x4bd)]
        event _ICRViewerEvents_FocusChangedEventHandler FocusChanged;
        [DispId(0x4bf)]
        event _ICRViewerEvents_OnContextMenuEventHandler OnContextMenu;
        [DispId(0x4c0)]
        event _ICRViewerEvents_OnChangeObjectRectEventHandler OnChangeObjectRect;
        [DispId(0x4c1)]
        event _ICRViewerEvents_DrillOnGroupEventHandler DrillOnGroup;
        [DispId(0x4c2)]
        event _ICRViewerEvents_DrillOnDetailEventHandler DrillOnDetail;
        [DispId(0x4c3)]
        event _ICRViewerEvents_ShowGroupEventHandler ShowGroup;
        [DispId(0x4c4)]
        event _ICRViewerEvents_SelectionFormulaButtonClickedEventHandler SelectionFormulaButtonClicked;
        [DispId(0x4c5)]
        event _ICRViewerEvents_SelectionFormulaBuiltEventHandler SelectionFormulaBuilt;
        [DispId(0x4c6)]
        event _ICRViewerEvents_SearchButtonClickedEventHandler SearchButtonClicked;
        [DispId(0x4c7)]
        event _ICRViewerEvents_ZoomLevelChangedEventHandler ZoomLevelChanged;
        [DispId(0x4c8)]
        event _ICRViewerEvents_GroupTreeButtonClickedEventHandler GroupTreeButtonClicked;
        [DispId(0x4c9)]
        event _ICRViewerEvents_PrintButtonClickedEventHandler PrintButtonClicked;
        [DispId(0x4ca)]
        event _ICRViewerEvents_RefreshButtonClickedEventHandler RefreshButtonClicked;
        [DispId(0x4cb)]
        event _ICRViewerEvents_StopButtonClickedEventHandler StopButtonClicked;
        [DispId(0x4cc)]
        event _ICRViewerEvents_GoToPageNClickedEventHandler GoToPageNClicked;
        [DispId(0x4cd)]
        event _ICRViewerEvents_NextPageButtonClickedEventHandler NextPageButtonClicked;
        [DispId(0x4ce)]
        event _ICRViewerEvents_PrevPageButtonClickedEventHandler PrevPageButtonClicked;
        [DispId(0x4cf)]
        event _ICRViewerEvents_LastPageButtonClickedEventHandler LastPageButtonClicked;
        [DispId(0x4d0)]
        event _ICRViewerEvents_FirstPageButtonClickedEventHandler FirstPageButtonClicked;
        [DispId(0x4d1)]
        event _ICRViewerEvents_CloseButtonClickedEventHandler CloseButtonClicked;
    }
    /// <summary>
    /// The object passed to Advise; the viewer calls the _ICRViewerEvents methods on it.
    /// ClassInterfaceType.None exposes only the implemented interface to COM. Each instance created
    /// by the provider carries exactly one delegate, and all the other delegate fields stay null.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FHidden), ComConversionLoss, ClassInterface(ClassInterfaceType.None), Guid("4F81CC15-033F-11D3-9FA1-00C04F79AC89")]
    public sealed class _ICRViewerEvents_SinkHelper : _ICRViewerEvents
    {
        /// <summary>
        /// The cookie returned by Advise. The provider hands it back to Unadvise to detach this
        /// single sink, and it means something only while the sink is advised.
        /// </summary>
        public int m_dwCookie;
        /// <summary>
        /// The fields are public so the provider can assign a delegate after Advise and compare it
        /// on removal. Only the field for the event this sink was created for is non-null.
        /// </summary>
        public _ICRViewerEvents_ClickedEventHandler m_ClickedDelegate;
        /// <summary>
        /// Each of these fields is read only by the sink method with the same event name. In this
        /// file it is written only by the matching add_ method, right after Advise, and no remove_
        /// method clears it.
        /// </summary>
        public _ICRViewerEvents_DblClickedEventHandler m_DblClickedDelegate;
        public _ICRViewerEvents_DownloadStartedEventHandler m_DownloadStartedDelegate;
        public _ICRViewerEvents_DownloadFinishedEventHandler m_DownloadFinishedDelegate;
        public _ICRViewerEvents_ViewChangingEventHandler m_ViewChangingDelegate;
        public _ICRViewerEvents_ViewChangedEventHandler m_ViewChangedDelegate;
        public _ICRViewerEvents_OnReportSourceErrorEventHandler m_OnReportSourceErrorDelegate;
        public _ICRViewerEvents_ExportButtonClickedEventHandler m_ExportButtonClickedDelegate;
        public _ICRViewerEvents_SearchExpertButtonClickedEventHandler m_SearchExpertButtonClickedDelegate;
        public _ICRViewerEvents_DrillOnGraphEventHandler m_DrillOnGraphDelegate;
        public _ICRViewerEvents_DrillOnSubreportEventHandler m_DrillOnSubreportDelegate;
        public _ICRViewerEvents_HelpButtonClickedEventHandler m_HelpButtonClickedDelegate;
        public _ICRViewerEvents_FocusChangedEventHandler m_FocusChangedDelegate;
        public _ICRViewerEvents_OnContextMenuEventHandler m_OnContextMenuDelegate;
        public _ICRViewerEvents_OnChangeObjectRectEventHandler m_OnChangeObjectRectDelegate;
        public _ICRViewerEvents_DrillOnGroupEventHandler m_DrillOnGroupDelegate;
        public _ICRViewerEvents_DrillOnDetailEventHandler m_DrillOnDetailDelegate;
        public _ICRViewerEvents_ShowGroupEventHandler m_ShowGroupDelegate;
        public _ICRViewerEvents_SelectionFormulaButtonClickedEventHandler m_SelectionFormulaButtonClickedDelegate;
        public _ICRViewerEvents_SelectionFormulaBuiltEventHandler m_SelectionFormulaBuiltDelegate;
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
        /// Every advised sink receives every event. The null check makes a sink created for another
        /// event ignore this one. An exception thrown by the handler goes back to the viewer as a
        /// failed HRESULT.
        /// </summary>
        void _ICRViewerEvents.Clicked(object CrField, object CrFormatting)
        {
            // The field is read twice, once for the test and once for the call. In this file it is
            // written once, before the sink joins the list, and never cleared, so both reads see
            // the same delegate.
            if (this.m_ClickedDelegate != null)
            {
                // A multicast delegate here runs its targets in order, and an exception from one
                // of them stops the rest.
                this.m_ClickedDelegate(CrField, CrFormatting);
            }
        }

        /// <summary>
        /// The sink methods are explicit interface implementations, reachable only through
        /// _ICRViewerEvents. The viewer finds them by DispId, not by their order in this class.
        /// </summary>
        void _ICRViewerEvents.CloseButtonClicked()
        {
            if (this.m_CloseButtonClickedDelegate != null)
            {
                this.m_CloseButtonClickedDelegate();
            }
        }

        /// <summary>
        /// DblClicked has its own field. A sink made by add_Clicked leaves this field null and so
        /// ignores double clicks, even when both events were subscribed with the same handler.
        /// </summary>
        void _ICRViewerEvents.DblClicked(object CrField, object CrFormatting)
        {
            if (this.m_DblClickedDelegate != null)
            {
                this.m_DblClickedDelegate(CrField, CrFormatting);
            }
        }

        /// <summary>
        /// DownloadFinished and DownloadStarted are separate events with separate sinks. Nothing
        /// here pairs them or checks that one came before the other.
        /// </summary>
        void _ICRViewerEvents.DownloadFinished()
        {
            if (this.m_DownloadFinishedDelegate != null)
            {
                this.m_DownloadFinishedDelegate();
            }
        }

        /// <summary>
        /// No arguments travel with this event, so the handler learns only that it fired.
        /// </summary>
        void _ICRViewerEvents.DownloadStarted()
        {
            if (this.m_DownloadStartedDelegate != null)
            {
                this.m_DownloadStartedDelegate();
            }
        }

        /// <summary>
        /// All three DrillOnDetail arguments reach the handler by position: fieldName, then
        /// SectionCode, then CollapseOptionsCallback.
        /// </summary>
        void _ICRViewerEvents.DrillOnDetail(string fieldName, int SectionCode, string CollapseOptionsCallback)
        {
            if (this.m_DrillOnDetailDelegate != null)
            {
                this.m_DrillOnDetailDelegate(fieldName, SectionCode, CollapseOptionsCallback);
            }
        }

        /// <summary>
        /// propertyBag is passed on as the reference the sink received. The sink neither reads it
        /// nor releases it.
        /// </summary>
        void _ICRViewerEvents.DrillOnGraph(object propertyBag)
        {
            if (this.m_DrillOnGraphDelegate != null)
            {
                this.m_DrillOnGraphDelegate(propertyBag);
            }
        }

        /// <summary>
        /// groupNamePath reaches the handler as received, so a null string from the viewer is
        /// forwarded as null.
        /// </summary>
        void _ICRViewerEvents.DrillOnGroup(string groupNamePath)
        {
            if (this.m_DrillOnGroupDelegate != null)
            {
                this.m_DrillOnGroupDelegate(groupNamePath);
            }
        }

        /// <summary>
        /// DrillOnSubreport, like DrillOnGraph, hands over an untyped object, and the handler has
        /// to cast it to whatever it expects.
        /// </summary>
        void _ICRViewerEvents.DrillOnSubreport(object propertyBag)
        {
            if (this.m_DrillOnSubreportDelegate != null)
            {
                this.m_DrillOnSubreportDelegate(propertyBag);
            }
        }

        /// <summary>
        /// Example: with five ExportButtonClicked handlers and two PrintButtonClicked handlers, one
        /// export click calls this method on all seven sinks. Five forward it and two return at the
        /// null test.
        /// </summary>
        void _ICRViewerEvents.ExportButtonClicked()
        {
            if (this.m_ExportButtonClickedDelegate != null)
            {
                this.m_ExportButtonClickedDelegate();
            }
        }

        /// <summary>
        /// FirstPage, LastPage, NextPage and PrevPage each have their own field and DispId. A
        /// handler for one page button never sees clicks on another.
        /// </summary>
        void _ICRViewerEvents.FirstPageButtonClicked()
        {
            if (this.m_FirstPageButtonClickedDelegate != null)
            {
                this.m_FirstPageButtonClickedDelegate();
            }
        }

        /// <summary>
        /// HasFocus is forwarded as received.
        /// </summary>
        void _ICRViewerEvents.FocusChanged(bool HasFocus)
        {
            if (this.m_FocusChangedDelegate != null)
            {
                this.m_FocusChangedDelegate(HasFocus);
            }
        }

        /// <summary>
        /// PageNumber is forwarded as received; no range is applied here.
        /// </summary>
        void _ICRViewerEvents.GoToPageNClicked(int PageNumber)
        {
            if (this.m_GoToPageNClickedDelegate != null)
            {
                this.m_GoToPageNClickedDelegate(PageNumber);
            }
        }

        void _ICRViewerEvents.GroupTreeButtonClicked(bool Enabled, bool Visible)
        {
            if (this.m_GroupTreeButtonClickedDelegate != null)
            {
                this.m_GroupTreeButtonClickedDelegate(Enabled, Visible);
            }
        }

        void _ICRViewerEvents.HelpButtonClicked()
        {
            if (this.m_HelpButtonClickedDelegate != null)
            {
                this.m_HelpButtonClickedDelegate();
            }
        }

        void _ICRViewerEvents.LastPageButtonClicked()
        {
            if (this.m_LastPageButtonClickedDelegate != null)
            {
                this.m_LastPageButtonClickedDelegate();
            }
        }

        void _ICRViewerEvents.NextPageButtonClicked()
        {
            if (this.m_NextPageButtonClickedDelegate != null)
            {
                this.m_NextPageButtonClickedDelegate();
            }
        }

        /// <summary>
        /// Both out values are set to false first. C# requires out parameters to be assigned on
        /// every path, and with no handler attached the viewer receives false for both.
        /// </summary>
        void _ICRViewerEvents.OnChangeObjectRect(string pObjectName, int NewLeft, int NewTop, int NewRight, int NewBottom, out bool Movable, out bool Sizable)
        {
            Movable = false;
            Sizable = false;
            if (this.m_OnChangeObjectRectDelegate != null)
            {
                // The handler's own assignments replace the false defaults, and whatever it leaves
                // is what the viewer receives.
                this.m_OnChangeObjectRectDelegate(pObjectName, NewLeft, NewTop, NewRight, NewBottom, out Movable, out Sizable);
            }
        }

        /// <summary>
        /// The ten arguments are forwarded in the order the COM method declares them. The delegate
        /// signature must keep that order, or values land in the wrong parameters.
        /// </summary>
        void _ICRViewerEvents.OnContextMenu(int source, bool HasSelection, bool AllowOpen, bool AllowExport, bool AllowPrint, bool AllowCopy, bool AllowCopy_Data, bool AllowGroupTree, int xClientPos, int yClientPos)
        {
            if (this.m_OnContextMenuDelegate != null)
            {
                this.m_OnContextMenuDelegate(source, HasSelection, AllowOpen, AllowExport, AllowPrint, AllowCopy, AllowCopy_Data, AllowGroupTree, xClientPos, yClientPos);
            }
        }

        /// <summary>
        /// All four arguments pass through unchanged. nLocLength is forwarded as received.
        /// </summary>
        void _ICRViewerEvents.OnReportSourceError(object theError, string pBuffer, string pLocation, int nLocLength)
        {
            if (this.m_OnReportSourceErrorDelegate != null)
            {
                this.m_OnReportSourceErrorDelegate(theError, pBuffer, pLocation, nLocLength);
            }
        }

        /// <summary>
        /// The page-navigation events carry no page number. Of them, only GoToPageNClicked passes
        /// one.
        /// </summary>
        void _ICRViewerEvents.PrevPageButtonClicked()
        {
            if (this.m_PrevPageButtonClickedDelegate != null)
            {
                this.m_PrevPageButtonClickedDelegate();
            }
        }

        void _ICRViewerEvents.PrintButtonClicked()
        {
            if (this.m_PrintButtonClickedDelegate != null)
            {
                this.m_PrintButtonClickedDelegate();
            }
        }

        void _ICRViewerEvents.RefreshButtonClicked()
        {
            if (this.m_RefreshButtonClickedDelegate != null)
            {
                this.m_RefreshButtonClickedDelegate();
            }
        }

        /// <summary>
        /// SearchButtonClicked and SearchExpertButtonClicked use different fields, so a handler
        /// added for one is never run for the other.
        /// </summary>
        void _ICRViewerEvents.SearchButtonClicked()
        {
            if (this.m_SearchButtonClickedDelegate != null)
            {
                this.m_SearchButtonClickedDelegate();
            }
        }

        void _ICRViewerEvents.SearchExpertButtonClicked()
        {
            if (this.m_SearchExpertButtonClickedDelegate != null)
            {
                this.m_SearchExpertButtonClickedDelegate();
            }
        }

        /// <summary>
        /// HasFormula is forwarded as the viewer sent it. The sink keeps no copy, so no later call
        /// can read it back.
        /// </summary>
        void _ICRViewerEvents.SelectionFormulaBuilt(bool HasFormula)
        {
            if (this.m_SelectionFormulaBuiltDelegate != null)
            {
                this.m_SelectionFormulaBuiltDelegate(HasFormula);
            }
        }

        void _ICRViewerEvents.SelectionFormulaButtonClicked()
        {
            if (this.m_SelectionFormulaButtonClickedDelegate != null)
            {
                this.m_SelectionFormulaButtonClickedDelegate();
            }
        }

        /// <summary>
        /// ShowGroup takes the same kind of groupNamePath argument as DrillOnGroup but has its own
        /// field and DispId, 0x4c3.
        /// </summary>
        void _ICRViewerEvents.ShowGroup(string groupNamePath)
        {
            if (this.m_ShowGroupDelegate != null)
            {
                this.m_ShowGroupDelegate(groupNamePath);
            }
        }

        void _ICRViewerEvents.StopButtonClicked()
        {
            if (this.m_StopButtonClickedDelegate != null)
            {
                this.m_StopButtonClickedDelegate();
            }
        }

        /// <summary>
        /// Each call stands alone. The sink keeps no state between calls, so nothing records
        /// whether ViewChanging came first.
        /// </summary>
        void _ICRViewerEvents.ViewChanged()
        {
            if (this.m_ViewChangedDelegate != null)
            {
                this.m_ViewChangedDelegate();
            }
        }

        void _ICRViewerEvents.ViewChanging()
        {
            if (this.m_ViewChangingDelegate != null)
            {
                this.m_ViewChangingDelegate();
            }
        }

        /// <summary>
        /// The zoom value is forwarded unchanged as a double.
        /// </summary>
        void _ICRViewerEvents.ZoomLevelChanged(double ZoomLevel)
        {
            if (this.m_ZoomLevelChangedDelegate != null)
            {
                this.m_ZoomLevelChangedDelegate(ZoomLevel);
            }
        }
    }
    /// <summary>
    /// Exposes the viewer's connection-point events as ordinary .NET events. Each handler that is
    /// added becomes one advised sink in m_aEventSinkHelpers. The connection point is held only
    /// while that list has at least one sink.
    /// </summary>
    internal sealed class _ICRViewerEvents_EventProvider : _ICRViewerEvents_Event, IDisposable
    {
        /// <summary>
        /// Set once in the constructor. Init asks it for the connection point every time the
        /// provider goes from no handlers to one.
        /// </summary>
        private UCOMIConnectionPointContainer m_ConnectionPointContainer;
        /// <summary>
        /// One sink per registered handler, in registration order. It is null exactly when
        /// m_ConnectionPoint is null.
        /// </summary>
        private ArrayList m_aEventSinkHelpers;
        /// <summary>
        /// Obtained by Init on the first add_ call and released when the last sink of any event is
        /// removed.
        /// </summary>
        private UCOMIConnectionPoint m_ConnectionPoint;

        /// <summary>
        /// Keeps the viewer object as a connection point container. The cast throws
        /// InvalidCastException here, at construction, if the object does not implement it. No
        /// connection is made until the first handler is added.
        /// </summary>
        public _ICRViewerEvents_EventProvider(object container)
        {
            // A null container also passes this cast and is stored. The first add_ call then fails
            // inside Init with a NullReferenceException while the lock is held, and its finally
            // releases the lock.
            this.m_ConnectionPointContainer = (UCOMIConnectionPointContainer) container;
        }

        /// <summary>
        /// The explicit accessors forward to the public add_/remove_ methods. Subscribing through
        /// the interface and calling those methods directly therefore share the same lock and
        /// bookkeeping.
        /// </summary>
        event _ICRViewerEvents_ClickedEventHandler _ICRViewerEvents_Event.Clicked
        {
            // Subscribing with += on a reference typed as _ICRViewerEvents_Event lands here,
            // because the accessors are explicit and the class itself exposes no events.
            add { this.add_Clicked(value); }
            // -= through the interface lands here. Like a direct remove_Clicked call, it removes
            // at most one matching sink per call.
            remove { this.remove_Clicked(value); }
        }

        event _ICRViewerEvents_CloseButtonClickedEventHandler _ICRViewerEvents_Event.CloseButtonClicked
        {
            // Both accessors pass value unchanged, so a null value reaches add_CloseButtonClicked
            // as a null handler.
            add { this.add_CloseButtonClicked(value); }
            remove { this.remove_CloseButtonClicked(value); }
        }

        event _ICRViewerEvents_DblClickedEventHandler _ICRViewerEvents_Event.DblClicked
        {
            add { this.add_DblClicked(value); }
            remove { this.remove_DblClicked(value); }
        }

        event _ICRViewerEvents_DownloadFinishedEventHandler _ICRViewerEvents_Event.DownloadFinished
        {
            add { this.add_DownloadFinished(value); }
            remove { this.remove_DownloadFinished(value); }
        }

        event _ICRViewerEvents_DownloadStartedEventHandler _ICRViewerEvents_Event.DownloadStarted
        {
            add { this.add_DownloadStarted(value); }
            remove { this.remove_DownloadStarted(value); }
        }

        event _ICRViewerEvents_DrillOnDetailEventHandler _ICRViewerEvents_Event.DrillOnDetail
        {
            // Subscribing the same method of the same object twice through this accessor produces
            // two delegates that are equal under Equals. Each later -= removes one of the two
            // sinks.
            add { this.add_DrillOnDetail(value); }
            remove { this.remove_DrillOnDetail(value); }
        }

        event _ICRViewerEvents_DrillOnGraphEventHandler _ICRViewerEvents_Event.DrillOnGraph
        {
            add { this.add_DrillOnGraph(value); }
            remove { this.remove_DrillOnGraph(value); }
        }

        event _ICRViewerEvents_DrillOnGroupEventHandler _ICRViewerEvents_Event.DrillOnGroup
        {
            add { this.add_DrillOnGroup(value); }
            remove { this.remove_DrillOnGroup(value); }
        }

        event _ICRViewerEvents_DrillOnSubreportEventHandler _ICRViewerEvents_Event.DrillOnSubreport
        {
            add { this.add_DrillOnSubreport(value); }
            remove { this.remove_DrillOnSubreport(value); }
        }

        event _ICRViewerEvents_ExportButtonClickedEventHandler _ICRViewerEvents_Event.ExportButtonClicked
        {
            add { this.add_ExportButtonClicked(value); }
            remove { this.remove_ExportButtonClicked(value); }
        }

        event _ICRViewerEvents_FirstPageButtonClickedEventHandler _ICRViewerEvents_Event.FirstPageButtonClicked
        {
            add { this.add_FirstPageButtonClicked(value); }
            remove { this.remove_FirstPageButtonClicked(value); }
        }

        event _ICRViewerEvents_FocusChangedEventHandler _ICRViewerEvents_Event.FocusChanged
        {
            // Accessor pairs for different events share only the provider's lock, list and
            // connection point. Each pair touches only its own sink field.
            add { this.add_FocusChanged(value); }
            remove { this.remove_FocusChanged(value); }
        }

        event _ICRViewerEvents_GoToPageNClickedEventHandler _ICRViewerEvents_Event.GoToPageNClicked
        {
            // A handler subscribed through the interface can be removed with a direct
            // remove_GoToPageNClicked call, and the other way round, since both paths end in the
            // same methods.
            add { this.add_GoToPageNClicked(value); }
            remove { this.remove_GoToPageNClicked(value); }
        }

        event _ICRViewerEvents_GroupTreeButtonClickedEventHandler _ICRViewerEvents_Event.GroupTreeButtonClicked
        {
            add { this.add_GroupTreeButtonClicked(value); }
            remove { this.remove_GroupTreeButtonClicked(value); }
        }

        event _ICRViewerEvents_HelpButtonClickedEventHandler _ICRViewerEvents_Event.HelpButtonClicked
        {
            add { this.add_HelpButtonClicked(value); }
            remove { this.remove_HelpButtonClicked(value); }
        }

        event _ICRViewerEvents_LastPageButtonClickedEventHandler _ICRViewerEvents_Event.LastPageButtonClicked
        {
            add { this.add_LastPageButtonClicked(value); }
            remove { this.remove_LastPageButtonClicked(value); }
        }

        event _ICRViewerEvents_NextPageButtonClickedEventHandler _ICRViewerEvents_Event.NextPageButtonClicked
        {
            add { this.add_NextPageButtonClicked(value); }
            remove { this.remove_NextPageButtonClicked(value); }
        }

        event _ICRViewerEvents_OnChangeObjectRectEventHandler _ICRViewerEvents_Event.OnChangeObjectRect
        {
            add { this.add_OnChangeObjectRect(value); }
            remove { this.remove_OnChangeObjectRect(value); }
        }

        event _ICRViewerEvents_OnContextMenuEventHandler _ICRViewerEvents_Event.OnContextMenu
        {
            add { this.add_OnContextMenu(value); }
            remove { this.remove_OnContextMenu(value); }
        }

        event _ICRViewerEvents_OnReportSourceErrorEventHandler _ICRViewerEvents_Event.OnReportSourceError
        {
            add { this.add_OnReportSourceError(value); }
            remove { this.remove_OnReportSourceError(value); }
        }

        event _ICRViewerEvents_PrevPageButtonClickedEventHandler _ICRViewerEvents_Event.PrevPageButtonClicked
        {
            add { this.add_PrevPageButtonClicked(value); }
            remove { this.remove_PrevPageButtonClicked(value); }
        }

        event _ICRViewerEvents_PrintButtonClickedEventHandler _ICRViewerEvents_Event.PrintButtonClicked
        {
            add { this.add_PrintButtonClicked(value); }
            remove { this.remove_PrintButtonClicked(value); }
        }

        event _ICRViewerEvents_RefreshButtonClickedEventHandler _ICRViewerEvents_Event.RefreshButtonClicked
        {
            add { this.add_RefreshButtonClicked(value); }
            remove { this.remove_RefreshButtonClicked(value); }
        }

        event _ICRViewerEvents_SearchButtonClickedEventHandler _ICRViewerEvents_Event.SearchButtonClicked
        {
            add { this.add_SearchButtonClicked(value); }
            remove { this.remove_SearchButtonClicked(value); }
        }

        event _ICRViewerEvents_SearchExpertButtonClickedEventHandler _ICRViewerEvents_Event.SearchExpertButtonClicked
        {
            add { this.add_SearchExpertButtonClicked(value); }
            remove { this.remove_SearchExpertButtonClicked(value); }
        }

        event _ICRViewerEvents_SelectionFormulaBuiltEventHandler _ICRViewerEvents_Event.SelectionFormulaBuilt
        {
            add { this.add_SelectionFormulaBuilt(value); }
            remove { this.remove_SelectionFormulaBuilt(value); }
        }

        event _ICRViewerEvents_SelectionFormulaButtonClickedEventHandler _ICRViewerEvents_Event.SelectionFormulaButtonClicked
        {
            add { this.add_SelectionFormulaButtonClicked(value); }
            remove { this.remove_SelectionFormulaButtonClicked(value); }
        }

        event _ICRViewerEvents_ShowGroupEventHandler _ICRViewerEvents_Event.ShowGroup
        {
            add { this.add_ShowGroup(value); }
            remove { this.remove_ShowGroup(value); }
        }

        event _ICRViewerEvents_StopButtonClickedEventHandler _ICRViewerEvents_Event.StopButtonClicked
        {
            add { this.add_StopButtonClicked(value); }
            remove { this.remove_StopButtonClicked(value); }
        }

        event _ICRViewerEvents_ViewChangedEventHandler _ICRViewerEvents_Event.ViewChanged
        {
            add { this.add_ViewChanged(value); }
            remove { this.remove_ViewChanged(value); }
        }

        event _ICRViewerEvents_ViewChangingEventHandler _ICRViewerEvents_Event.ViewChanging
        {
            add { this.add_ViewChanging(value); }
            remove { this.remove_ViewChanging(value); }
        }

        event _ICRViewerEvents_ZoomLevelChangedEventHandler _ICRViewerEvents_Event.ZoomLevelChanged
        {
            add { this.add_ZoomLevelChanged(value); }
            remove { this.remove_ZoomLevelChanged(value); }
        }

        /// <summary>
        /// Every registration gets its own sink object and its own Advise call. N handlers
        /// therefore mean N advised sinks, each holding one delegate. The viewer calls every sink
        /// for every event, and each sink forwards only the event its delegate belongs to.
        /// </summary>
        public void add_Clicked(_ICRViewerEvents_ClickedEventHandler handler)
        {
            // num only carries the cookie from Advise into the sink and is not read after that.
            int num;
            // Locks on the provider instance itself. Every add_ and remove_ call takes this lock,
            // so changes to the list and the connection point never overlap. Outside code that
            // locks this same object contends for the same lock.
            Monitor.Enter(this);
            try
            {
                // The connection point is fetched lazily, on the first subscription, so nothing is
                // attached to the viewer while no handler is registered. m_ConnectionPoint and
                // m_aEventSinkHelpers are always set and cleared together, so testing one of them
                // is enough.
                if (this.m_ConnectionPoint == null)
                {
                    // If Init throws, no sink is created, and the exception leaves add_Clicked
                    // after the finally has released the lock.
                    this.Init();
                }
                // A fresh sink starts with all 32 delegate fields null and a cookie of 0, so it
                // forwards nothing until m_ClickedDelegate is assigned below.
                _ICRViewerEvents_SinkHelper sinkObject = new _ICRViewerEvents_SinkHelper();
                // Advise runs before the sink joins the list. If Advise throws, nothing is
                // recorded and the finally still releases the lock.
                this.m_ConnectionPoint.Advise(sinkObject, out num);
                // The cookie is what Unadvise later needs to detach exactly this sink. Without it,
                // the sink could never be removed from the viewer.
                sinkObject.m_dwCookie = num;
                // The delegate is assigned after Advise. An event that arrives in between finds
                // the field null and is dropped by the sink.
                sinkObject.m_ClickedDelegate = handler;
                // The list keeps the sink reachable from managed code and lets remove_Clicked find
                // it by its delegate.
                this.m_aEventSinkHelpers.Add(sinkObject);
            }
            finally
            {
                // Exit runs in finally so that an exception from Init or Advise does not leave the
                // provider locked.
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Same steps as add_Clicked. This sink carries only the CloseButtonClicked delegate.
        /// </summary>
        public void add_CloseButtonClicked(_ICRViewerEvents_CloseButtonClickedEventHandler handler)
        {
            int num;
            // Enter stands before the try. If taking the lock fails, the finally never runs, so
            // Exit is never called for a lock this thread does not hold.
            Monitor.Enter(this);
            try
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                _ICRViewerEvents_SinkHelper sinkObject = new _ICRViewerEvents_SinkHelper();
                // Advise is a COM call made while the lock is held. Any other add_ or remove_ call
                // on this provider waits until it returns.
                this.m_ConnectionPoint.Advise(sinkObject, out num);
                sinkObject.m_dwCookie = num;
                sinkObject.m_CloseButtonClickedDelegate = handler;
                // Appending keeps registration order. remove_CloseButtonClicked scans from index
                // 0, so of two equal handlers the one added first is removed first.
                this.m_aEventSinkHelpers.Add(sinkObject);
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Same steps as add_Clicked, for DblClicked. A handler added for both Clicked and
        /// DblClicked gets two separate sinks.
        /// </summary>
        public void add_DblClicked(_ICRViewerEvents_DblClickedEventHandler handler)
        {
            int num;
            Monitor.Enter(this);
            try
            {
                // The test is made under the lock, so two threads adding their first handlers at
                // the same time cannot both run Init.
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                _ICRViewerEvents_SinkHelper sinkObject = new _ICRViewerEvents_SinkHelper();
                // The sink is passed as object. Because it uses ClassInterfaceType.None, the
                // wrapper COM sees exposes _ICRViewerEvents and no class interface.
                this.m_ConnectionPoint.Advise(sinkObject, out num);
                sinkObject.m_dwCookie = num;
                // The same delegate instance may be stored in a Clicked sink and a DblClicked
                // sink. Each field is matched only by its own remove_ method.
                sinkObject.m_DblClickedDelegate = handler;
                this.m_aEventSinkHelpers.Add(sinkObject);
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Same steps as add_Clicked, for DownloadFinished. The first add_ call of any event
        /// creates the connection point shared by all events.
        /// </summary>
        public void add_DownloadFinished(_ICRViewerEvents_DownloadFinishedEventHandler handler)
        {
            int num;
            Monitor.Enter(this);
            try
            {
                // Example: with no handlers, add_DownloadFinished runs Init and advises sink 1. A
                // later add_PrintButtonClicked finds m_ConnectionPoint already set and advises
                // sink 2 on the same connection point.
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                _ICRViewerEvents_SinkHelper sinkObject = new _ICRViewerEvents_SinkHelper();
                this.m_ConnectionPoint.Advise(sinkObject, out num);
                // The cookie is stored before the sink is listed, so every listed sink already
                // holds the cookie its removal will need.
                sinkObject.m_dwCookie = num;
                sinkObject.m_DownloadFinishedDelegate = handler;
                // Besides letting removal find the sink, the list holds a managed reference to it
                // for as long as it stays listed.
                this.m_aEventSinkHelpers.Add(sinkObject);
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Same steps as add_Clicked, for DownloadStarted. Adding the same handler twice makes it
        /// run twice per event, once from each sink.
        /// </summary>
        public void add_DownloadStarted(_ICRViewerEvents_DownloadStartedEventHandler handler)
        {
            int num;
            // The lock is a Monitor on this, which is reentrant. A thread already holding it can
            // call another add_ method without blocking itself.
            Monitor.Enter(this);
            try
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                _ICRViewerEvents_SinkHelper sinkObject = new _ICRViewerEvents_SinkHelper();
                // If Advise throws after Init succeeded in this same call, the connection point
                // and an empty list stay set. The next add_ call skips Init and reuses them.
                this.m_ConnectionPoint.Advise(sinkObject, out num);
                sinkObject.m_dwCookie = num;
                // A null handler still leaves an advised, listed sink. Its null field makes it
                // forward nothing.
                sinkObject.m_DownloadStartedDelegate = handler;
                this.m_aEventSinkHelpers.Add(sinkObject);
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Same steps as add_Clicked, for DrillOnDetail. Its three arguments reach the handler
        /// unchanged through the sink.
        /// </summary>
        public void add_DrillOnDetail(_ICRViewerEvents_DrillOnDetailEventHandler handler)
        {
            int num;
            Monitor.Enter(this);
            try
            {
                // Init succeeds at most once while any sink is listed. After the last removal
                // clears both fields, this test is true again.
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                _ICRViewerEvents_SinkHelper sinkObject = new _ICRViewerEvents_SinkHelper();
                // A failed HRESULT from Advise surfaces as an exception, which reaches the caller
                // after the finally has released the lock. num is then never stored.
                this.m_ConnectionPoint.Advise(sinkObject, out num);
                sinkObject.m_dwCookie = num;
                sinkObject.m_DrillOnDetailDelegate = handler;
                this.m_aEventSinkHelpers.Add(sinkObject);
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Same steps as add_Clicked, for DrillOnGraph. The propertyBag object is passed to the
        /// handler as received.
        /// </summary>
        public void add_DrillOnGraph(_ICRViewerEvents_DrillOnGraphEventHandler handler)
        {
            int num;
            Monitor.Enter(this);
            try
            {
                // Only m_ConnectionPoint is tested. Init sets the list in the same locked step, so
                // a non-null connection point means the list is ready for use.
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                _ICRViewerEvents_SinkHelper sinkObject = new _ICRViewerEvents_SinkHelper();
                this.m_ConnectionPoint.Advise(sinkObject, out num);
                // Cookies are issued by this connection point. After a teardown and a new Init,
                // the cookies from the old connection point belong to sinks that have already left
                // the list.
                sinkObject.m_dwCookie = num;
                sinkObject.m_DrillOnGraphDelegate = handler;
                this.m_aEventSinkHelpers.Add(sinkObject);
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Same steps as add_Clicked, for DrillOnGroup.
        /// </summary>
        public void add_DrillOnGroup(_ICRViewerEvents_DrillOnGroupEventHandler handler)
        {
            int num;
            // All add_ and remove_ methods lock the same object, so the list never takes an Add
            // and a RemoveAt at the same time.
            Monitor.Enter(this);
            try
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                _ICRViewerEvents_SinkHelper sinkObject = new _ICRViewerEvents_SinkHelper();
                this.m_ConnectionPoint.Advise(sinkObject, out num);
                sinkObject.m_dwCookie = num;
                // Event calls from the viewer never take the provider's lock. The sink's only
                // guard is its null test on this field.
                sinkObject.m_DrillOnGroupDelegate = handler;
                this.m_aEventSinkHelpers.Add(sinkObject);
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Same steps as add_Clicked, for DrillOnSubreport.
        /// </summary>
        public void add_DrillOnSubreport(_ICRViewerEvents_DrillOnSubreportEventHandler handler)
        {
            int num;
            Monitor.Enter(this);
            try
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                // Each call makes a new sink even when an equal handler is already listed. The
                // provider never merges subscriptions.
                _ICRViewerEvents_SinkHelper sinkObject = new _ICRViewerEvents_SinkHelper();
                this.m_ConnectionPoint.Advise(sinkObject, out num);
                sinkObject.m_dwCookie = num;
                sinkObject.m_DrillOnSubreportDelegate = handler;
                this.m_aEventSinkHelpers.Add(sinkObject);
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Same steps as add_Clicked, for ExportButtonClicked.
        /// </summary>
        public void add_ExportButtonClicked(_ICRViewerEvents_ExportButtonClickedEventHandler handler)
        {
            int num;
            Monitor.Enter(this);
            try
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                _ICRViewerEvents_SinkHelper sinkObject = new _ICRViewerEvents_SinkHelper();
                // Example: three ExportButtonClicked subscriptions cost three Advise calls and
                // three cookies. If all three use the same handler, each export click runs it
                // three times.
                this.m_ConnectionPoint.Advise(sinkObject, out num);
                sinkObject.m_dwCookie = num;
                sinkObject.m_ExportButtonClickedDelegate = handler;
                // ArrayList.Add grows the list as needed, and the list sets no limit of its own on
                // how many sinks it holds.
                this.m_aEventSinkHelpers.Add(sinkObject);
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Same steps as add_Clicked, for FirstPageButtonClicked.
        /// </summary>
        public void add_FirstPageButtonClicked(_ICRViewerEvents_FirstPageButtonClickedEventHandler handler)
        {
            int num;
            Monitor.Enter(this);
            try
            {
                if (this.m_ConnectionPoint == null)
                {
                    // Init can throw a COMException from FindConnectionPoint. Nothing is advised
                    // then, and the caller sees the exception after the lock is released.
                    this.Init();
                }
                _ICRViewerEvents_SinkHelper sinkObject = new _ICRViewerEvents_SinkHelper();
                this.m_ConnectionPoint.Advise(sinkObject, out num);
                sinkObject.m_dwCookie = num;
                sinkObject.m_FirstPageButtonClickedDelegate = handler;
                // The new sink goes to the end of the list, after the sinks of every other event.
                // The list is not grouped by event.
                this.m_aEventSinkHelpers.Add(sinkObject);
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Same steps as add_Clicked, for FocusChanged.
        /// </summary>
        public void add_FocusChanged(_ICRViewerEvents_FocusChangedEventHandler handler)
        {
            int num;
            Monitor.Enter(this);
            try
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                // The sink has to exist before Advise, because Advise needs the object the viewer
                // will call.
                _ICRViewerEvents_SinkHelper sinkObject = new _ICRViewerEvents_SinkHelper();
                this.m_ConnectionPoint.Advise(sinkObject, out num);
                sinkObject.m_dwCookie = num;
                // Only FocusChanged calls reach this handler. The same sink receives and ignores
                // every other event.
                sinkObject.m_FocusChangedDelegate = handler;
                this.m_aEventSinkHelpers.Add(sinkObject);
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Same steps as add_Clicked, for GoToPageNClicked.
        /// </summary>
        public void add_GoToPageNClicked(_ICRViewerEvents_GoToPageNClickedEventHandler handler)
        {
            int num;
            Monitor.Enter(this);
            try
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                _ICRViewerEvents_SinkHelper sinkObject = new _ICRViewerEvents_SinkHelper();
                this.m_ConnectionPoint.Advise(sinkObject, out num);
                // num holds whatever cookie the connection point returned. The provider stores it
                // without checking it and later hands it back to Unadvise.
                sinkObject.m_dwCookie = num;
                sinkObject.m_GoToPageNClickedDelegate = handler;
                this.m_aEventSinkHelpers.Add(sinkObject);
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Same steps as add_Clicked, for GroupTreeButtonClicked.
        /// </summary>
        public void add_GroupTreeButtonClicked(_ICRViewerEvents_GroupTreeButtonClickedEventHandler handler)
        {
            int num;
            Monitor.Enter(this);
            try
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                _ICRViewerEvents_SinkHelper sinkObject = new _ICRViewerEvents_SinkHelper();
                // Under the COM connection-point contract, the connection point keeps its own
                // reference to the sink from Advise until Unadvise is called with this cookie.
                this.m_ConnectionPoint.Advise(sinkObject, out num);
                sinkObject.m_dwCookie = num;
                sinkObject.m_GroupTreeButtonClickedDelegate = handler;
                this.m_aEventSinkHelpers.Add(sinkObject);
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Same steps as add_Clicked, for HelpButtonClicked.
        /// </summary>
        public void add_HelpButtonClicked(_ICRViewerEvents_HelpButtonClickedEventHandler handler)
        {
            int num;
            Monitor.Enter(this);
            try
            {
                // The pattern is the same for every event. Only the field set after Advise
                // differs.
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                _ICRViewerEvents_SinkHelper sinkObject = new _ICRViewerEvents_SinkHelper();
                this.m_ConnectionPoint.Advise(sinkObject, out num);
                sinkObject.m_dwCookie = num;
                sinkObject.m_HelpButtonClickedDelegate = handler;
                this.m_aEventSinkHelpers.Add(sinkObject);
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Same steps as add_Clicked, for LastPageButtonClicked.
        /// </summary>
        public void add_LastPageButtonClicked(_ICRViewerEvents_LastPageButtonClickedEventHandler handler)
        {
            int num;
            Monitor.Enter(this);
            try
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                _ICRViewerEvents_SinkHelper sinkObject = new _ICRViewerEvents_SinkHelper();
                this.m_ConnectionPoint.Advise(sinkObject, out num);
                sinkObject.m_dwCookie = num;
                sinkObject.m_LastPageButtonClickedDelegate = handler;
                // After this Add, m_aEventSinkHelpers.Count equals the number of advised sinks
                // across all events. The remove_ methods rely on that count.
                this.m_aEventSinkHelpers.Add(sinkObject);
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Same steps as add_Clicked, for NextPageButtonClicked.
        /// </summary>
        public void add_NextPageButtonClicked(_ICRViewerEvents_NextPageButtonClickedEventHandler handler)
        {
            int num;
            Monitor.Enter(this);
            // If another thread holds the lock, for example during its Advise or Unadvise call,
            // this call blocks here until that thread leaves its finally.
            try
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                _ICRViewerEvents_SinkHelper sinkObject = new _ICRViewerEvents_SinkHelper();
                this.m_ConnectionPoint.Advise(sinkObject, out num);
                sinkObject.m_dwCookie = num;
                sinkObject.m_NextPageButtonClickedDelegate = handler;
                this.m_aEventSinkHelpers.Add(sinkObject);
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Same steps as add_Clicked, for OnChangeObjectRect. Each added handler gets its own sink,
        /// so the viewer receives one Movable/Sizable answer per sink.
        /// </summary>
        public void add_OnChangeObjectRect(_ICRViewerEvents_OnChangeObjectRectEventHandler handler)
        {
            int num;
            Monitor.Enter(this);
            try
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                _ICRViewerEvents_SinkHelper sinkObject = new _ICRViewerEvents_SinkHelper();
                // Example: with two OnChangeObjectRect handlers, one assigning Movable true and
                // one assigning false, the viewer makes two calls. It receives true from one sink
                // and false from the other, and nothing here combines the answers.
                this.m_ConnectionPoint.Advise(sinkObject, out num);
                sinkObject.m_dwCookie = num;
                sinkObject.m_OnChangeObjectRectDelegate = handler;
                this.m_aEventSinkHelpers.Add(sinkObject);
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Same steps as add_Clicked, for OnContextMenu.
        /// </summary>
        public void add_OnContextMenu(_ICRViewerEvents_OnContextMenuEventHandler handler)
        {
            int num;
            Monitor.Enter(this);
            try
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                _ICRViewerEvents_SinkHelper sinkObject = new _ICRViewerEvents_SinkHelper();
                this.m_ConnectionPoint.Advise(sinkObject, out num);
                sinkObject.m_dwCookie = num;
                // The handler receives all ten context-menu arguments, and the sink keeps none of
                // them after the call.
                sinkObject.m_OnContextMenuDelegate = handler;
                this.m_aEventSinkHelpers.Add(sinkObject);
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Same steps as add_Clicked, for OnReportSourceError.
        /// </summary>
        public void add_OnReportSourceError(_ICRViewerEvents_OnReportSourceErrorEventHandler handler)
        {
            int num;
            Monitor.Enter(this);
            try
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                _ICRViewerEvents_SinkHelper sinkObject = new _ICRViewerEvents_SinkHelper();
                this.m_ConnectionPoint.Advise(sinkObject, out num);
                sinkObject.m_dwCookie = num;
                // An error already raised is not replayed to a handler added later, because the
                // sink stores nothing between calls.
                sinkObject.m_OnReportSourceErrorDelegate = handler;
                this.m_aEventSinkHelpers.Add(sinkObject);
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Same steps as add_Clicked, for PrevPageButtonClicked.
        /// </summary>
        public void add_PrevPageButtonClicked(_ICRViewerEvents_PrevPageButtonClickedEventHandler handler)
        {
            int num;
            Monitor.Enter(this);
            try
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                // The sink type is sealed and declares no constructor, so this is its default
                // constructor, and only fields are set afterwards.
                _ICRViewerEvents_SinkHelper sinkObject = new _ICRViewerEvents_SinkHelper();
                this.m_ConnectionPoint.Advise(sinkObject, out num);
                sinkObject.m_dwCookie = num;
                sinkObject.m_PrevPageButtonClickedDelegate = handler;
                this.m_aEventSinkHelpers.Add(sinkObject);
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Same steps as add_Clicked, for PrintButtonClicked.
        /// </summary>
        public void add_PrintButtonClicked(_ICRViewerEvents_PrintButtonClickedEventHandler handler)
        {
            int num;
            Monitor.Enter(this);
            try
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                _ICRViewerEvents_SinkHelper sinkObject = new _ICRViewerEvents_SinkHelper();
                // Advise receives the sink by reference, and the provider keeps the same object in
                // its list. The cookie and delegate set afterwards are therefore seen by the
                // viewer's calls.
                this.m_ConnectionPoint.Advise(sinkObject, out num);
                sinkObject.m_dwCookie = num;
                sinkObject.m_PrintButtonClickedDelegate = handler;
                this.m_aEventSinkHelpers.Add(sinkObject);
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Same steps as add_Clicked, for RefreshButtonClicked.
        /// </summary>
        public void add_RefreshButtonClicked(_ICRViewerEvents_RefreshButtonClickedEventHandler handler)
        {
            int num;
            Monitor.Enter(this);
            try
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                _ICRViewerEvents_SinkHelper sinkObject = new _ICRViewerEvents_SinkHelper();
                this.m_ConnectionPoint.Advise(sinkObject, out num);
                sinkObject.m_dwCookie = num;
                sinkObject.m_RefreshButtonClickedDelegate = handler;
                // Nothing checks for an existing equal handler before this Add. Duplicates are
                // allowed, and each one needs its own removal.
                this.m_aEventSinkHelpers.Add(sinkObject);
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Same steps as add_Clicked, for SearchButtonClicked.
        /// </summary>
        public void add_SearchButtonClicked(_ICRViewerEvents_SearchButtonClickedEventHandler handler)
        {
            int num;
            Monitor.Enter(this);
            try
            {
                if (this.m_ConnectionPoint == null)
                {
                    // On the first subscription of any event, Init runs here inside this add_
                    // call, so this call also pays for the FindConnectionPoint round trip.
                    this.Init();
                }
                _ICRViewerEvents_SinkHelper sinkObject = new _ICRViewerEvents_SinkHelper();
                this.m_ConnectionPoint.Advise(sinkObject, out num);
                sinkObject.m_dwCookie = num;
                sinkObject.m_SearchButtonClickedDelegate = handler;
                this.m_aEventSinkHelpers.Add(sinkObject);
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Same steps as add_Clicked, for SearchExpertButtonClicked.
        /// </summary>
        public void add_SearchExpertButtonClicked(_ICRViewerEvents_SearchExpertButtonClickedEventHandler handler)
        {
            int num;
            Monitor.Enter(this);
            try
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                _ICRViewerEvents_SinkHelper sinkObject = new _ICRViewerEvents_SinkHelper();
                this.m_ConnectionPoint.Advise(sinkObject, out num);
                sinkObject.m_dwCookie = num;
                // Only this field is set. m_SearchButtonClickedDelegate stays null, so this sink
                // ignores plain search clicks.
                sinkObject.m_SearchExpertButtonClickedDelegate = handler;
                this.m_aEventSinkHelpers.Add(sinkObject);
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Same steps as add_Clicked, for SelectionFormulaBuilt.
        /// </summary>
        public void add_SelectionFormulaBuilt(_ICRViewerEvents_SelectionFormulaBuiltEventHandler handler)
        {
            int num;
            Monitor.Enter(this);
            try
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                _ICRViewerEvents_SinkHelper sinkObject = new _ICRViewerEvents_SinkHelper();
                this.m_ConnectionPoint.Advise(sinkObject, out num);
                sinkObject.m_dwCookie = num;
                // HasFormula from each SelectionFormulaBuilt call reaches this handler unchanged
                // through the sink.
                sinkObject.m_SelectionFormulaBuiltDelegate = handler;
                this.m_aEventSinkHelpers.Add(sinkObject);
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Same steps as add_Clicked, for SelectionFormulaButtonClicked.
        /// </summary>
        public void add_SelectionFormulaButtonClicked(_ICRViewerEvents_SelectionFormulaButtonClickedEventHandler handler)
        {
            int num;
            Monitor.Enter(this);
            try
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                _ICRViewerEvents_SinkHelper sinkObject = new _ICRViewerEvents_SinkHelper();
                this.m_ConnectionPoint.Advise(sinkObject, out num);
                sinkObject.m_dwCookie = num;
                sinkObject.m_SelectionFormulaButtonClickedDelegate = handler;
                this.m_aEventSinkHelpers.Add(sinkObject);
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Same steps as add_Clicked, for ShowGroup.
        /// </summary>
        public void add_ShowGroup(_ICRViewerEvents_ShowGroupEventHandler handler)
        {
            int num;
            Monitor.Enter(this);
            try
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                _ICRViewerEvents_SinkHelper sinkObject = new _ICRViewerEvents_SinkHelper();
                this.m_ConnectionPoint.Advise(sinkObject, out num);
                sinkObject.m_dwCookie = num;
                // ShowGroup and DrillOnGroup handlers live in different sinks, even when one
                // method handles both events.
                sinkObject.m_ShowGroupDelegate = handler;
                this.m_aEventSinkHelpers.Add(sinkObject);
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Same steps as add_Clicked, for StopButtonClicked.
        /// </summary>
        public void add_StopButtonClicked(_ICRViewerEvents_StopButtonClickedEventHandler handler)
        {
            int num;
            Monitor.Enter(this);
            try
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                _ICRViewerEvents_SinkHelper sinkObject = new _ICRViewerEvents_SinkHelper();
                this.m_ConnectionPoint.Advise(sinkObject, out num);
                sinkObject.m_dwCookie = num;
                sinkObject.m_StopButtonClickedDelegate = handler;
                // Once listed, this sink stays advised until remove_StopButtonClicked is called
                // with an equal handler.
                this.m_aEventSinkHelpers.Add(sinkObject);
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Same steps as add_Clicked, for ViewChanged.
        /// </summary>
        public void add_ViewChanged(_ICRViewerEvents_ViewChangedEventHandler handler)
        {
            int num;
            Monitor.Enter(this);
            try
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                _ICRViewerEvents_SinkHelper sinkObject = new _ICRViewerEvents_SinkHelper();
                this.m_ConnectionPoint.Advise(sinkObject, out num);
                sinkObject.m_dwCookie = num;
                sinkObject.m_ViewChangedDelegate = handler;
                this.m_aEventSinkHelpers.Add(sinkObject);
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Same steps as add_Clicked, for ViewChanging. It has its own sink, separate from any
        /// ViewChanged sink.
        /// </summary>
        public void add_ViewChanging(_ICRViewerEvents_ViewChangingEventHandler handler)
        {
            int num;
            Monitor.Enter(this);
            try
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                _ICRViewerEvents_SinkHelper sinkObject = new _ICRViewerEvents_SinkHelper();
                this.m_ConnectionPoint.Advise(sinkObject, out num);
                sinkObject.m_dwCookie = num;
                sinkObject.m_ViewChangingDelegate = handler;
                this.m_aEventSinkHelpers.Add(sinkObject);
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Same steps as add_Clicked, for ZoomLevelChanged.
        /// </summary>
        public void add_ZoomLevelChanged(_ICRViewerEvents_ZoomLevelChangedEventHandler handler)
        {
            int num;
            Monitor.Enter(this);
            try
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                _ICRViewerEvents_SinkHelper sinkObject = new _ICRViewerEvents_SinkHelper();
                // From the time this call returns, the handler runs for each ZoomLevelChanged call
                // the viewer makes to this sink.
                this.m_ConnectionPoint.Advise(sinkObject, out num);
                sinkObject.m_dwCookie = num;
                sinkObject.m_ZoomLevelChangedDelegate = handler;
                this.m_aEventSinkHelpers.Add(sinkObject);
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Only suppresses finalisation. It does not Unadvise any sink or release the connection
        /// point. Detaching happens through the remove_ methods, and the last removal releases the
        /// connection point.
        /// </summary>
        public void Dispose()
        {
            // Dispose leaves m_ConnectionPoint and every listed sink as they were, and add_ and
            // remove_ keep working afterwards.
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// Runs only under the lock, and only when m_ConnectionPoint is null. It looks up the
        /// viewer's connection point for the event interface and starts an empty sink list.
        /// </summary>
        private void Init()
        {
            // ppCP starts as null only so the local has a value. FindConnectionPoint assigns it
            // through its out parameter.
            UCOMIConnectionPoint ppCP = null;
            // FindConnectionPoint takes the interface id of the outgoing interface, here built
            // from its 16 bytes. If the viewer publishes no connection point for it, the call
            // fails with a COMException.
            Guid iid = new Guid(new byte[] { 0x60, 0x4a, 0xdf, 0xcf, 0xfc, 0x6f, 0xd1, 0x11, 190, 70, 0, 160, 0xc9, 90, 0x6a, 0x5c });
            // If this throws, neither field has been assigned yet. The provider stays
            // uninitialised and the next add_ call tries again.
            this.m_ConnectionPointContainer.FindConnectionPoint(ref iid, out ppCP);
            // Both fields are set only after FindConnectionPoint has returned, so callers never
            // see a connection point without a list, or a list without a connection point.
            this.m_ConnectionPoint = ppCP;
            // This is the only place the list is created. After teardown it comes back only
            // through the next Init.
            this.m_aEventSinkHelpers = new ArrayList();
        }

        /// <summary>
        /// Detaches one Clicked handler. A handler that was never added matches nothing and leaves
        /// every sink and the connection point as they were.
        /// </summary>
        public void remove_Clicked(_ICRViewerEvents_ClickedEventHandler handler)
        {
            // This is the same lock every add_ call takes, so a removal never overlaps an Advise
            // call or Init.
            Monitor.Enter(this);
            try
            {
                // The count is read once, before RemoveAt, and kept. That is what makes count == 1
                // below mean "the list has just become empty". Before the first add_ call, and
                // again after the last sink is removed, the list is null and count is 0.
                int count = (this.m_aEventSinkHelpers != null) ? this.m_aEventSinkHelpers.Count : 0;
                // When no sink holds an equal Clicked delegate, the loop runs all count
                // iterations, changes nothing and returns without error.
                for (int i = 0; i < count; i++)
                {
                    // The cast cannot fail for the list's entries, because only the add_ methods
                    // add to the list and each adds a _ICRViewerEvents_SinkHelper.
                    _ICRViewerEvents_SinkHelper helper = (_ICRViewerEvents_SinkHelper) this.m_aEventSinkHelpers[i];
                    // Delegate.Equals compares target and method, and for a multicast delegate the
                    // whole invocation list. The handler passed in only needs to equal the one
                    // added, not be the same instance. Sinks created for other events have a null
                    // field here and are skipped.
                    if ((helper.m_ClickedDelegate != null) && helper.m_ClickedDelegate.Equals(handler))
                    {
                        // The sink leaves the list before Unadvise runs. If Unadvise throws, the
                        // sink is already gone from the list and the finally still releases the
                        // lock, but the connection point is kept.
                        this.m_aEventSinkHelpers.RemoveAt(i);
                        // The cookie belongs to this one sink, so only this sink is detached.
                        // Other handlers stay connected, including other handlers of the same
                        // event.
                        this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                        // count was taken before the removal, so 1 means no sinks of any event
                        // remain. Only then is the shared connection point given up. Example:
                        // adding Clicked twice and Print once gives three sinks with three
                        // cookies. Removing one Clicked handler leaves two sinks. Only the third
                        // removal releases the connection point.
                        if (count == 1)
                        {
                            // ReleaseComObject drops the runtime callable wrapper's hold on the
                            // viewer's connection point. The field is cleared straight after,
                            // because a released wrapper must not be called again.
                            Marshal.ReleaseComObject(this.m_ConnectionPoint);
                            this.m_ConnectionPoint = null;
                            // Clearing the list together with the connection point restores the
                            // state from before the first add_ call. The next add_ call therefore
                            // runs Init again and gets a new connection point and an empty list.
                            this.m_aEventSinkHelpers = null;
                        }
                        // Only one sink is removed per call. A handler that was added twice was
                        // advised twice, so it must be removed twice. The break is also needed
                        // because count is stale after RemoveAt: continuing the loop would index
                        // past the end of the shortened list.
                        break;
                    }
                }
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Same steps as remove_Clicked. Only the CloseButtonClicked field is compared, so sinks of
        /// other events never match.
        /// </summary>
        public void remove_CloseButtonClicked(_ICRViewerEvents_CloseButtonClickedEventHandler handler)
        {
            Monitor.Enter(this);
            try
            {
                // Before any add_ call the list is null and count is 0, so the loop never reaches
                // m_ConnectionPoint, which is also null then.
                int count = (this.m_aEventSinkHelpers != null) ? this.m_aEventSinkHelpers.Count : 0;
                for (int i = 0; i < count; i++)
                {
                    _ICRViewerEvents_SinkHelper helper = (_ICRViewerEvents_SinkHelper) this.m_aEventSinkHelpers[i];
                    // Passing null matches nothing. The field test keeps Equals off null fields,
                    // and Delegate.Equals returns false for a null argument.
                    if ((helper.m_CloseButtonClickedDelegate != null) && helper.m_CloseButtonClickedDelegate.Equals(handler))
                    {
                        this.m_aEventSinkHelpers.RemoveAt(i);
                        // The sink's delegate field is not cleared. Once Unadvise has returned,
                        // the viewer stops calling the sink through this cookie.
                        this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                        if (count == 1)
                        {
                            Marshal.ReleaseComObject(this.m_ConnectionPoint);
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                        }
                        break;
                    }
                }
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Same steps as remove_Clicked, for DblClicked. A Clicked sink holding the same handler is
        /// left alone.
        /// </summary>
        public void remove_DblClicked(_ICRViewerEvents_DblClickedEventHandler handler)
        {
            Monitor.Enter(this);
            try
            {
                // Example: the list holds a Clicked sink and then a DblClicked sink. Removing the
                // DblClicked handler reads count 2 and matches at i = 1. It removes that sink and
                // keeps the connection point, because count is not 1.
                int count = (this.m_aEventSinkHelpers != null) ? this.m_aEventSinkHelpers.Count : 0;
                for (int i = 0; i < count; i++)
                {
                    _ICRViewerEvents_SinkHelper helper = (_ICRViewerEvents_SinkHelper) this.m_aEventSinkHelpers[i];
                    if ((helper.m_DblClickedDelegate != null) && helper.m_DblClickedDelegate.Equals(handler))
                    {
                        this.m_aEventSinkHelpers.RemoveAt(i);
                        this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                        if (count == 1)
                        {
                            Marshal.ReleaseComObject(this.m_ConnectionPoint);
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                        }
                        break;
                    }
                }
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Same steps as remove_Clicked, for DownloadFinished. If this was the last sink of any
        /// event, the connection point is released too.
        /// </summary>
        public void remove_DownloadFinished(_ICRViewerEvents_DownloadFinishedEventHandler handler)
        {
            Monitor.Enter(this);
            try
            {
                int count = (this.m_aEventSinkHelpers != null) ? this.m_aEventSinkHelpers.Count : 0;
                for (int i = 0; i < count; i++)
                {
                    _ICRViewerEvents_SinkHelper helper = (_ICRViewerEvents_SinkHelper) this.m_aEventSinkHelpers[i];
                    // The scan starts at index 0, so among equal DownloadFinished handlers the one
                    // added earliest is removed.
                    if ((helper.m_DownloadFinishedDelegate != null) && helper.m_DownloadFinishedDelegate.Equals(handler))
                    {
                        this.m_aEventSinkHelpers.RemoveAt(i);
                        this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                        if (count == 1)
                        {
                            // ReleaseComObject lowers the wrapper's reference count. After it, the
                            // next add_ call gets a new wrapper through Init.
                            Marshal.ReleaseComObject(this.m_ConnectionPoint);
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                        }
                        break;
                    }
                }
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Same steps as remove_Clicked, for DownloadStarted. It removes one sink per call, even if
        /// the handler was added several times.
        /// </summary>
        public void remove_DownloadStarted(_ICRViewerEvents_DownloadStartedEventHandler handler)
        {
            Monitor.Enter(this);
            try
            {
                // The loop covers the sinks of every event, so removal time grows with the total
                // number of subscriptions, not only with DownloadStarted's.
                int count = (this.m_aEventSinkHelpers != null) ? this.m_aEventSinkHelpers.Count : 0;
                for (int i = 0; i < count; i++)
                {
                    _ICRViewerEvents_SinkHelper helper = (_ICRViewerEvents_SinkHelper) this.m_aEventSinkHelpers[i];
                    if ((helper.m_DownloadStartedDelegate != null) && helper.m_DownloadStartedDelegate.Equals(handler))
                    {
                        this.m_aEventSinkHelpers.RemoveAt(i);
                        this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                        if (count == 1)
                        {
                            Marshal.ReleaseComObject(this.m_ConnectionPoint);
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                        }
                        break;
                    }
                }
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Same steps as remove_Clicked, for DrillOnDetail.
        /// </summary>
        public void remove_DrillOnDetail(_ICRViewerEvents_DrillOnDetailEventHandler handler)
        {
            Monitor.Enter(this);
            try
            {
                int count = (this.m_aEventSinkHelpers != null) ? this.m_aEventSinkHelpers.Count : 0;
                for (int i = 0; i < count; i++)
                {
                    _ICRViewerEvents_SinkHelper helper = (_ICRViewerEvents_SinkHelper) this.m_aEventSinkHelpers[i];
                    // A multicast handler matches only a stored delegate with the same invocation
                    // list. Example: a sink added with a+b is not found by removing a alone.
                    if ((helper.m_DrillOnDetailDelegate != null) && helper.m_DrillOnDetailDelegate.Equals(handler))
                    {
                        this.m_aEventSinkHelpers.RemoveAt(i);
                        this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                        if (count == 1)
                        {
                            Marshal.ReleaseComObject(this.m_ConnectionPoint);
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                        }
                        break;
                    }
                }
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Same steps as remove_Clicked, for DrillOnGraph.
        /// </summary>
        public void remove_DrillOnGraph(_ICRViewerEvents_DrillOnGraphEventHandler handler)
        {
            Monitor.Enter(this);
            try
            {
                int count = (this.m_aEventSinkHelpers != null) ? this.m_aEventSinkHelpers.Count : 0;
                for (int i = 0; i < count; i++)
                {
                    _ICRViewerEvents_SinkHelper helper = (_ICRViewerEvents_SinkHelper) this.m_aEventSinkHelpers[i];
                    if ((helper.m_DrillOnGraphDelegate != null) && helper.m_DrillOnGraphDelegate.Equals(handler))
                    {
                        this.m_aEventSinkHelpers.RemoveAt(i);
                        // Unadvise runs after RemoveAt but still under the lock, so no add_ call
                        // can advise a new sink between the list change and the detach.
                        this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                        if (count == 1)
                        {
                            Marshal.ReleaseComObject(this.m_ConnectionPoint);
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                        }
                        break;
                    }
                }
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Same steps as remove_Clicked, for DrillOnGroup.
        /// </summary>
        public void remove_DrillOnGroup(_ICRViewerEvents_DrillOnGroupEventHandler handler)
        {
            Monitor.Enter(this);
            try
            {
                int count = (this.m_aEventSinkHelpers != null) ? this.m_aEventSinkHelpers.Count : 0;
                for (int i = 0; i < count; i++)
                {
                    _ICRViewerEvents_SinkHelper helper = (_ICRViewerEvents_SinkHelper) this.m_aEventSinkHelpers[i];
                    if ((helper.m_DrillOnGroupDelegate != null) && helper.m_DrillOnGroupDelegate.Equals(handler))
                    {
                        this.m_aEventSinkHelpers.RemoveAt(i);
                        this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                        // Example: with three sinks listed, count is 3 for this call. The matched
                        // sink is removed, this test fails, and the connection point stays for the
                        // other two.
                        if (count == 1)
                        {
                            Marshal.ReleaseComObject(this.m_ConnectionPoint);
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                        }
                        break;
                    }
                }
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Same steps as remove_Clicked, for DrillOnSubreport.
        /// </summary>
        public void remove_DrillOnSubreport(_ICRViewerEvents_DrillOnSubreportEventHandler handler)
        {
            Monitor.Enter(this);
            try
            {
                int count = (this.m_aEventSinkHelpers != null) ? this.m_aEventSinkHelpers.Count : 0;
                for (int i = 0; i < count; i++)
                {
                    _ICRViewerEvents_SinkHelper helper = (_ICRViewerEvents_SinkHelper) this.m_aEventSinkHelpers[i];
                    // A DrillOnGraph sink with the same handler is not touched, because only
                    // m_DrillOnSubreportDelegate is compared here.
                    if ((helper.m_DrillOnSubreportDelegate != null) && helper.m_DrillOnSubreportDelegate.Equals(handler))
                    {
                        this.m_aEventSinkHelpers.RemoveAt(i);
                        this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                        if (count == 1)
                        {
                            Marshal.ReleaseComObject(this.m_ConnectionPoint);
                            this.m_ConnectionPoint = null;
                            // After this assignment both fields are null, the state the
                            // constructor leaves. remove_ calls then find nothing, and the next
                            // add_ call runs Init.
                            this.m_aEventSinkHelpers = null;
                        }
                        break;
                    }
                }
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Same steps as remove_Clicked, for ExportButtonClicked.
        /// </summary>
        public void remove_ExportButtonClicked(_ICRViewerEvents_ExportButtonClickedEventHandler handler)
        {
            Monitor.Enter(this);
            try
            {
                int count = (this.m_aEventSinkHelpers != null) ? this.m_aEventSinkHelpers.Count : 0;
                for (int i = 0; i < count; i++)
                {
                    _ICRViewerEvents_SinkHelper helper = (_ICRViewerEvents_SinkHelper) this.m_aEventSinkHelpers[i];
                    if ((helper.m_ExportButtonClickedDelegate != null) && helper.m_ExportButtonClickedDelegate.Equals(handler))
                    {
                        this.m_aEventSinkHelpers.RemoveAt(i);
                        // The cookie read from helper is the one stored right after its Advise. It
                        // identifies this sink, and no other, to the connection point.
                        this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                        if (count == 1)
                        {
                            Marshal.ReleaseComObject(this.m_ConnectionPoint);
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                        }
                        // Because the method stops here, a second equal handler later in the list
                        // stays advised until another remove_ExportButtonClicked call.
                        break;
                    }
                }
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Same steps as remove_Clicked, for FirstPageButtonClicked.
        /// </summary>
        public void remove_FirstPageButtonClicked(_ICRViewerEvents_FirstPageButtonClickedEventHandler handler)
        {
            Monitor.Enter(this);
            try
            {
                int count = (this.m_aEventSinkHelpers != null) ? this.m_aEventSinkHelpers.Count : 0;
                for (int i = 0; i < count; i++)
                {
                    _ICRViewerEvents_SinkHelper helper = (_ICRViewerEvents_SinkHelper) this.m_aEventSinkHelpers[i];
                    if ((helper.m_FirstPageButtonClickedDelegate != null) && helper.m_FirstPageButtonClickedDelegate.Equals(handler))
                    {
                        // RemoveAt shifts the entries after i down by one. The break below means
                        // the shifted indices are never read in this call.
                        this.m_aEventSinkHelpers.RemoveAt(i);
                        this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                        if (count == 1)
                        {
                            Marshal.ReleaseComObject(this.m_ConnectionPoint);
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                        }
                        break;
                    }
                }
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Same steps as remove_Clicked, for FocusChanged.
        /// </summary>
        public void remove_FocusChanged(_ICRViewerEvents_FocusChangedEventHandler handler)
        {
            Monitor.Enter(this);
            try
            {
                int count = (this.m_aEventSinkHelpers != null) ? this.m_aEventSinkHelpers.Count : 0;
                for (int i = 0; i < count; i++)
                {
                    _ICRViewerEvents_SinkHelper helper = (_ICRViewerEvents_SinkHelper) this.m_aEventSinkHelpers[i];
                    if ((helper.m_FocusChangedDelegate != null) && helper.m_FocusChangedDelegate.Equals(handler))
                    {
                        this.m_aEventSinkHelpers.RemoveAt(i);
                        this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                        if (count == 1)
                        {
                            // The release happens only in this branch, while the lock is still
                            // held, so no add_ call can use the wrapper between the release and
                            // the null assignment.
                            Marshal.ReleaseComObject(this.m_ConnectionPoint);
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                        }
                        break;
                    }
                }
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Same steps as remove_Clicked, for GoToPageNClicked.
        /// </summary>
        public void remove_GoToPageNClicked(_ICRViewerEvents_GoToPageNClickedEventHandler handler)
        {
            Monitor.Enter(this);
            try
            {
                // A removal that finds nothing, including one made before any add_ call, leaves
                // m_ConnectionPoint as it was, null or not.
                int count = (this.m_aEventSinkHelpers != null) ? this.m_aEventSinkHelpers.Count : 0;
                for (int i = 0; i < count; i++)
                {
                    _ICRViewerEvents_SinkHelper helper = (_ICRViewerEvents_SinkHelper) this.m_aEventSinkHelpers[i];
                    if ((helper.m_GoToPageNClickedDelegate != null) && helper.m_GoToPageNClickedDelegate.Equals(handler))
                    {
                        this.m_aEventSinkHelpers.RemoveAt(i);
                        this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                        if (count == 1)
                        {
                            Marshal.ReleaseComObject(this.m_ConnectionPoint);
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                        }
                        break;
                    }
                }
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Same steps as remove_Clicked, for GroupTreeButtonClicked.
        /// </summary>
        public void remove_GroupTreeButtonClicked(_ICRViewerEvents_GroupTreeButtonClickedEventHandler handler)
        {
            Monitor.Enter(this);
            try
            {
                int count = (this.m_aEventSinkHelpers != null) ? this.m_aEventSinkHelpers.Count : 0;
                for (int i = 0; i < count; i++)
                {
                    _ICRViewerEvents_SinkHelper helper = (_ICRViewerEvents_SinkHelper) this.m_aEventSinkHelpers[i];
                    if ((helper.m_GroupTreeButtonClickedDelegate != null) && helper.m_GroupTreeButtonClickedDelegate.Equals(handler))
                    {
                        this.m_aEventSinkHelpers.RemoveAt(i);
                        this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                        if (count == 1)
                        {
                            Marshal.ReleaseComObject(this.m_ConnectionPoint);
                            this.m_ConnectionPoint = null;
                            // Clearing the list reference drops the provider's last managed hold
                            // on the now empty ArrayList.
                            this.m_aEventSinkHelpers = null;
                        }
                        break;
                    }
                }
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Same steps as remove_Clicked, for HelpButtonClicked.
        /// </summary>
        public void remove_HelpButtonClicked(_ICRViewerEvents_HelpButtonClickedEventHandler handler)
        {
            Monitor.Enter(this);
            try
            {
                int count = (this.m_aEventSinkHelpers != null) ? this.m_aEventSinkHelpers.Count : 0;
                for (int i = 0; i < count; i++)
                {
                    _ICRViewerEvents_SinkHelper helper = (_ICRViewerEvents_SinkHelper) this.m_aEventSinkHelpers[i];
                    // Only a sink made by add_HelpButtonClicked has this field set, so the sinks
                    // of other events are passed over.
                    if ((helper.m_HelpButtonClickedDelegate != null) && helper.m_HelpButtonClickedDelegate.Equals(handler))
                    {
                        this.m_aEventSinkHelpers.RemoveAt(i);
                        this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                        if (count == 1)
                        {
                            Marshal.ReleaseComObject(this.m_ConnectionPoint);
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                        }
                        break;
                    }
                }
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Same steps as remove_Clicked, for LastPageButtonClicked.
        /// </summary>
        public void remove_LastPageButtonClicked(_ICRViewerEvents_LastPageButtonClickedEventHandler handler)
        {
            Monitor.Enter(this);
            try
            {
                int count = (this.m_aEventSinkHelpers != null) ? this.m_aEventSinkHelpers.Count : 0;
                for (int i = 0; i < count; i++)
                {
                    _ICRViewerEvents_SinkHelper helper = (_ICRViewerEvents_SinkHelper) this.m_aEventSinkHelpers[i];
                    if ((helper.m_LastPageButtonClickedDelegate != null) && helper.m_LastPageButtonClickedDelegate.Equals(handler))
                    {
                        // The sink leaves the list before its Unadvise, so the list never holds a
                        // sink the provider has already detached.
                        this.m_aEventSinkHelpers.RemoveAt(i);
                        this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                        if (count == 1)
                        {
                            Marshal.ReleaseComObject(this.m_ConnectionPoint);
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                        }
                        break;
                    }
                }
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Same steps as remove_Clicked, for NextPageButtonClicked.
        /// </summary>
        public void remove_NextPageButtonClicked(_ICRViewerEvents_NextPageButtonClickedEventHandler handler)
        {
            // Removal waits for the same lock as subscription, so a remove_ call on one thread and
            // an add_ call on another run one after the other.
            Monitor.Enter(this);
            try
            {
                int count = (this.m_aEventSinkHelpers != null) ? this.m_aEventSinkHelpers.Count : 0;
                for (int i = 0; i < count; i++)
                {
                    _ICRViewerEvents_SinkHelper helper = (_ICRViewerEvents_SinkHelper) this.m_aEventSinkHelpers[i];
                    if ((helper.m_NextPageButtonClickedDelegate != null) && helper.m_NextPageButtonClickedDelegate.Equals(handler))
                    {
                        this.m_aEventSinkHelpers.RemoveAt(i);
                        this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                        if (count == 1)
                        {
                            Marshal.ReleaseComObject(this.m_ConnectionPoint);
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                        }
                        break;
                    }
                }
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Same steps as remove_Clicked, for OnChangeObjectRect. After removal the viewer no longer
        /// gets this handler's Movable/Sizable answer.
        /// </summary>
        public void remove_OnChangeObjectRect(_ICRViewerEvents_OnChangeObjectRectEventHandler handler)
        {
            Monitor.Enter(this);
            try
            {
                int count = (this.m_aEventSinkHelpers != null) ? this.m_aEventSinkHelpers.Count : 0;
                for (int i = 0; i < count; i++)
                {
                    _ICRViewerEvents_SinkHelper helper = (_ICRViewerEvents_SinkHelper) this.m_aEventSinkHelpers[i];
                    if ((helper.m_OnChangeObjectRectDelegate != null) && helper.m_OnChangeObjectRectDelegate.Equals(handler))
                    {
                        this.m_aEventSinkHelpers.RemoveAt(i);
                        this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                        if (count == 1)
                        {
                            Marshal.ReleaseComObject(this.m_ConnectionPoint);
                            this.m_ConnectionPoint = null;
                            // With no sinks left, the viewer gets no Movable or Sizable answer
                            // from this provider until a new sink is advised.
                            this.m_aEventSinkHelpers = null;
                        }
                        break;
                    }
                }
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Same steps as remove_Clicked, for OnContextMenu.
        /// </summary>
        public void remove_OnContextMenu(_ICRViewerEvents_OnContextMenuEventHandler handler)
        {
            Monitor.Enter(this);
            try
            {
                int count = (this.m_aEventSinkHelpers != null) ? this.m_aEventSinkHelpers.Count : 0;
                for (int i = 0; i < count; i++)
                {
                    _ICRViewerEvents_SinkHelper helper = (_ICRViewerEvents_SinkHelper) this.m_aEventSinkHelpers[i];
                    if ((helper.m_OnContextMenuDelegate != null) && helper.m_OnContextMenuDelegate.Equals(handler))
                    {
                        // RemoveAt(i) uses the index where the match was found. It is valid
                        // because the list has not changed since the loop began.
                        this.m_aEventSinkHelpers.RemoveAt(i);
                        this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                        if (count == 1)
                        {
                            Marshal.ReleaseComObject(this.m_ConnectionPoint);
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                        }
                        break;
                    }
                }
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Same steps as remove_Clicked, for OnReportSourceError.
        /// </summary>
        public void remove_OnReportSourceError(_ICRViewerEvents_OnReportSourceErrorEventHandler handler)
        {
            Monitor.Enter(this);
            try
            {
                int count = (this.m_aEventSinkHelpers != null) ? this.m_aEventSinkHelpers.Count : 0;
                for (int i = 0; i < count; i++)
                {
                    _ICRViewerEvents_SinkHelper helper = (_ICRViewerEvents_SinkHelper) this.m_aEventSinkHelpers[i];
                    if ((helper.m_OnReportSourceErrorDelegate != null) && helper.m_OnReportSourceErrorDelegate.Equals(handler))
                    {
                        this.m_aEventSinkHelpers.RemoveAt(i);
                        this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                        if (count == 1)
                        {
                            // The wrapper released here is the one Init stored, and no other field
                            // in this class holds it.
                            Marshal.ReleaseComObject(this.m_ConnectionPoint);
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                        }
                        break;
                    }
                }
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Same steps as remove_Clicked, for PrevPageButtonClicked.
        /// </summary>
        public void remove_PrevPageButtonClicked(_ICRViewerEvents_PrevPageButtonClickedEventHandler handler)
        {
            Monitor.Enter(this);
            try
            {
                int count = (this.m_aEventSinkHelpers != null) ? this.m_aEventSinkHelpers.Count : 0;
                for (int i = 0; i < count; i++)
                {
                    _ICRViewerEvents_SinkHelper helper = (_ICRViewerEvents_SinkHelper) this.m_aEventSinkHelpers[i];
                    if ((helper.m_PrevPageButtonClickedDelegate != null) && helper.m_PrevPageButtonClickedDelegate.Equals(handler))
                    {
                        this.m_aEventSinkHelpers.RemoveAt(i);
                        // Example: two PrevPage sinks hold cookies 5 and 9, in that order.
                        // Removing the handler detaches cookie 5 first, and the sink with cookie 9
                        // keeps forwarding.
                        this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                        if (count == 1)
                        {
                            Marshal.ReleaseComObject(this.m_ConnectionPoint);
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                        }
                        break;
                    }
                }
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Same steps as remove_Clicked, for PrintButtonClicked.
        /// </summary>
        public void remove_PrintButtonClicked(_ICRViewerEvents_PrintButtonClickedEventHandler handler)
        {
            Monitor.Enter(this);
            try
            {
                int count = (this.m_aEventSinkHelpers != null) ? this.m_aEventSinkHelpers.Count : 0;
                for (int i = 0; i < count; i++)
                {
                    _ICRViewerEvents_SinkHelper helper = (_ICRViewerEvents_SinkHelper) this.m_aEventSinkHelpers[i];
                    if ((helper.m_PrintButtonClickedDelegate != null) && helper.m_PrintButtonClickedDelegate.Equals(handler))
                    {
                        this.m_aEventSinkHelpers.RemoveAt(i);
                        this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                        // Example: with Clicked added twice and Print once, removing Print first
                        // reads count 3 and keeps the connection point, and the two Clicked sinks
                        // still forward.
                        if (count == 1)
                        {
                            Marshal.ReleaseComObject(this.m_ConnectionPoint);
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                        }
                        break;
                    }
                }
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Same steps as remove_Clicked, for RefreshButtonClicked.
        /// </summary>
        public void remove_RefreshButtonClicked(_ICRViewerEvents_RefreshButtonClickedEventHandler handler)
        {
            Monitor.Enter(this);
            try
            {
                // count is read under the lock, so no add_ or remove_ call on another thread can
                // change the list between this read and the loop.
                int count = (this.m_aEventSinkHelpers != null) ? this.m_aEventSinkHelpers.Count : 0;
                for (int i = 0; i < count; i++)
                {
                    _ICRViewerEvents_SinkHelper helper = (_ICRViewerEvents_SinkHelper) this.m_aEventSinkHelpers[i];
                    if ((helper.m_RefreshButtonClickedDelegate != null) && helper.m_RefreshButtonClickedDelegate.Equals(handler))
                    {
                        this.m_aEventSinkHelpers.RemoveAt(i);
                        this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                        if (count == 1)
                        {
                            Marshal.ReleaseComObject(this.m_ConnectionPoint);
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                        }
                        break;
                    }
                }
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Same steps as remove_Clicked, for SearchButtonClicked.
        /// </summary>
        public void remove_SearchButtonClicked(_ICRViewerEvents_SearchButtonClickedEventHandler handler)
        {
            Monitor.Enter(this);
            try
            {
                int count = (this.m_aEventSinkHelpers != null) ? this.m_aEventSinkHelpers.Count : 0;
                for (int i = 0; i < count; i++)
                {
                    _ICRViewerEvents_SinkHelper helper = (_ICRViewerEvents_SinkHelper) this.m_aEventSinkHelpers[i];
                    // A SearchExpertButtonClicked sink holding the same handler stays advised,
                    // because only the plain search field is compared.
                    if ((helper.m_SearchButtonClickedDelegate != null) && helper.m_SearchButtonClickedDelegate.Equals(handler))
                    {
                        this.m_aEventSinkHelpers.RemoveAt(i);
                        this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                        if (count == 1)
                        {
                            Marshal.ReleaseComObject(this.m_ConnectionPoint);
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                        }
                        break;
                    }
                }
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Same steps as remove_Clicked, for SearchExpertButtonClicked.
        /// </summary>
        public void remove_SearchExpertButtonClicked(_ICRViewerEvents_SearchExpertButtonClickedEventHandler handler)
        {
            Monitor.Enter(this);
            try
            {
                int count = (this.m_aEventSinkHelpers != null) ? this.m_aEventSinkHelpers.Count : 0;
                for (int i = 0; i < count; i++)
                {
                    _ICRViewerEvents_SinkHelper helper = (_ICRViewerEvents_SinkHelper) this.m_aEventSinkHelpers[i];
                    if ((helper.m_SearchExpertButtonClickedDelegate != null) && helper.m_SearchExpertButtonClickedDelegate.Equals(handler))
                    {
                        this.m_aEventSinkHelpers.RemoveAt(i);
                        this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                        if (count == 1)
                        {
                            // This release runs only when the removed sink was the only one
                            // listed, whatever event it served.
                            Marshal.ReleaseComObject(this.m_ConnectionPoint);
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                        }
                        break;
                    }
                }
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Same steps as remove_Clicked, for SelectionFormulaBuilt.
        /// </summary>
        public void remove_SelectionFormulaBuilt(_ICRViewerEvents_SelectionFormulaBuiltEventHandler handler)
        {
            Monitor.Enter(this);
            try
            {
                int count = (this.m_aEventSinkHelpers != null) ? this.m_aEventSinkHelpers.Count : 0;
                for (int i = 0; i < count; i++)
                {
                    _ICRViewerEvents_SinkHelper helper = (_ICRViewerEvents_SinkHelper) this.m_aEventSinkHelpers[i];
                    if ((helper.m_SelectionFormulaBuiltDelegate != null) && helper.m_SelectionFormulaBuiltDelegate.Equals(handler))
                    {
                        this.m_aEventSinkHelpers.RemoveAt(i);
                        // After Unadvise the viewer no longer passes HasFormula to this sink,
                        // while other SelectionFormulaBuilt sinks still receive it.
                        this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                        if (count == 1)
                        {
                            Marshal.ReleaseComObject(this.m_ConnectionPoint);
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                        }
                        break;
                    }
                }
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Same steps as remove_Clicked, for SelectionFormulaButtonClicked.
        /// </summary>
        public void remove_SelectionFormulaButtonClicked(_ICRViewerEvents_SelectionFormulaButtonClickedEventHandler handler)
        {
            Monitor.Enter(this);
            try
            {
                int count = (this.m_aEventSinkHelpers != null) ? this.m_aEventSinkHelpers.Count : 0;
                for (int i = 0; i < count; i++)
                {
                    _ICRViewerEvents_SinkHelper helper = (_ICRViewerEvents_SinkHelper) this.m_aEventSinkHelpers[i];
                    if ((helper.m_SelectionFormulaButtonClickedDelegate != null) && helper.m_SelectionFormulaButtonClickedDelegate.Equals(handler))
                    {
                        this.m_aEventSinkHelpers.RemoveAt(i);
                        // The cookie handed to Unadvise comes from the removed sink itself, so the
                        // list entry and the COM connection always refer to the same subscription.
                        this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                        if (count == 1)
                        {
                            Marshal.ReleaseComObject(this.m_ConnectionPoint);
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                        }
                        break;
                    }
                }
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Same steps as remove_Clicked, for ShowGroup.
        /// </summary>
        public void remove_ShowGroup(_ICRViewerEvents_ShowGroupEventHandler handler)
        {
            Monitor.Enter(this);
            try
            {
                int count = (this.m_aEventSinkHelpers != null) ? this.m_aEventSinkHelpers.Count : 0;
                for (int i = 0; i < count; i++)
                {
                    _ICRViewerEvents_SinkHelper helper = (_ICRViewerEvents_SinkHelper) this.m_aEventSinkHelpers[i];
                    // A handler added to both ShowGroup and DrillOnGroup has two sinks, and this
                    // call reaches only the ShowGroup one.
                    if ((helper.m_ShowGroupDelegate != null) && helper.m_ShowGroupDelegate.Equals(handler))
                    {
                        this.m_aEventSinkHelpers.RemoveAt(i);
                        this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                        if (count == 1)
                        {
                            Marshal.ReleaseComObject(this.m_ConnectionPoint);
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                        }
                        break;
                    }
                }
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Same steps as remove_Clicked, for StopButtonClicked.
        /// </summary>
        public void remove_StopButtonClicked(_ICRViewerEvents_StopButtonClickedEventHandler handler)
        {
            Monitor.Enter(this);
            try
            {
                int count = (this.m_aEventSinkHelpers != null) ? this.m_aEventSinkHelpers.Count : 0;
                for (int i = 0; i < count; i++)
                {
                    _ICRViewerEvents_SinkHelper helper = (_ICRViewerEvents_SinkHelper) this.m_aEventSinkHelpers[i];
                    if ((helper.m_StopButtonClickedDelegate != null) && helper.m_StopButtonClickedDelegate.Equals(handler))
                    {
                        this.m_aEventSinkHelpers.RemoveAt(i);
                        this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                        // Example: a lone StopButtonClicked sink gives count 1, so this branch
                        // releases the connection point and the provider returns to its starting
                        // state.
                        if (count == 1)
                        {
                            Marshal.ReleaseComObject(this.m_ConnectionPoint);
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                        }
                        break;
                    }
                }
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Same steps as remove_Clicked, for ViewChanged.
        /// </summary>
        public void remove_ViewChanged(_ICRViewerEvents_ViewChangedEventHandler handler)
        {
            Monitor.Enter(this);
            try
            {
                int count = (this.m_aEventSinkHelpers != null) ? this.m_aEventSinkHelpers.Count : 0;
                for (int i = 0; i < count; i++)
                {
                    _ICRViewerEvents_SinkHelper helper = (_ICRViewerEvents_SinkHelper) this.m_aEventSinkHelpers[i];
                    // The matching ViewChanging sink, if there is one, is left alone. Each event
                    // of the pair is removed through its own method.
                    if ((helper.m_ViewChangedDelegate != null) && helper.m_ViewChangedDelegate.Equals(handler))
                    {
                        this.m_aEventSinkHelpers.RemoveAt(i);
                        this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                        if (count == 1)
                        {
                            Marshal.ReleaseComObject(this.m_ConnectionPoint);
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                        }
                        break;
                    }
                }
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Same steps as remove_Clicked, for ViewChanging.
        /// </summary>
        public void remove_ViewChanging(_ICRViewerEvents_ViewChangingEventHandler handler)
        {
            Monitor.Enter(this);
            try
            {
                int count = (this.m_aEventSinkHelpers != null) ? this.m_aEventSinkHelpers.Count : 0;
                for (int i = 0; i < count; i++)
                {
                    _ICRViewerEvents_SinkHelper helper = (_ICRViewerEvents_SinkHelper) this.m_aEventSinkHelpers[i];
                    if ((helper.m_ViewChangingDelegate != null) && helper.m_ViewChangingDelegate.Equals(handler))
                    {
                        // Removing this sink does not affect the ViewChanged sinks, which keep
                        // forwarding for as long as they stay listed.
                        this.m_aEventSinkHelpers.RemoveAt(i);
                        this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                        if (count == 1)
                        {
                            Marshal.ReleaseComObject(this.m_ConnectionPoint);
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                        }
                        break;
                    }
                }
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Same steps as remove_Clicked, for ZoomLevelChanged.
        /// </summary>
        public void remove_ZoomLevelChanged(_ICRViewerEvents_ZoomLevelChangedEventHandler handler)
        {
            Monitor.Enter(this);
            try
            {
                int count = (this.m_aEventSinkHelpers != null) ? this.m_aEventSinkHelpers.Count : 0;
                for (int i = 0; i < count; i++)
                {
                    _ICRViewerEvents_SinkHelper helper = (_ICRViewerEvents_SinkHelper) this.m_aEventSinkHelpers[i];
                    if ((helper.m_ZoomLevelChangedDelegate != null) && helper.m_ZoomLevelChangedDelegate.Equals(handler))
                    {
                        this.m_aEventSinkHelpers.RemoveAt(i);
                        this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                        if (count == 1)
                        {
                            // When the last sink was this zoom sink, the connection point is
                            // released here, and the next add_ call for any event starts again
                            // with Init.
                            Marshal.ReleaseComObject(this.m_ConnectionPoint);
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                        }
                        break;
                    }
                }
            }
            finally
            {
                Monitor.Exit(this);
            }
        }
    }
}
