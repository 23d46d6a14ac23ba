''' <summary>
''' Declares the handler delegate types for the grid's events, each taking the raising object as
''' sender and a typed argument object as e, the usual .NET event shape. A delegate fixes only the
''' signature, and what a handler can read rests on its argument class. Delegate types are matched
''' by type and not by shape, so an event declared with one of these accepts only that delegate. One
''' method with a matching parameter list can still be bound to several of them.
''' </summary>
Public Delegate Sub BandEventHandler(ByVal sender As Object, ByVal e As BandEventArgs)
Public Delegate Sub CellEventHandler(ByVal sender As Object, ByVal e As CellEventArgs)
Public Delegate Sub CancelableRowEventHandler(ByVal sender As Object, ByVal e As CancelableRowEventArgs)
''' <summary>
''' Pairs with BeforeColPosChangedEventHandler further down, and each of the two has its own
''' argument type.
''' </summary>
Public Delegate Sub AfterColPosChangedEventHandler(ByVal sender As Object, ByVal e As AfterColPosChangedEventArgs)
''' <summary>
''' Pairs with BeforeGroupPosChangedEventHandler, whose argument type is distinct from this one's.
''' </summary>
Public Delegate Sub AfterGroupPosChangedEventHandler(ByVal sender As Object, ByVal e As AfterGroupPosChangedEventArgs)
''' <summary>
''' Pairs with BeforeSelectChangeEventHandler; the two signatures differ only in the argument class.
''' </summary>
Public Delegate Sub AfterSelectChangeEventHandler(ByVal sender As Object, ByVal e As AfterSelectChangeEventArgs)
''' <summary>
''' Pairs with BeforeRowFilterChangedEventHandler declared in the region below.
''' </summary>
Public Delegate Sub AfterRowFilterChangedEventHandler(ByVal sender As Object, ByVal e As AfterRowFilterChangedEventArgs)
Public Delegate Sub BeforeRowFilterDropDownEventHandler(ByVal sender As Object, ByVal e As BeforeRowFilterDropDownEventArgs)
Public Delegate Sub ColScrollRegionEventHandler(ByVal sender As Object, ByVal e As ColScrollRegionEventArgs)
Public Delegate Sub CancelableCellEventHandler(ByVal sender As Object, ByVal e As CancelableCellEventArgs)
Public Delegate Sub CancelableAutoSizeEditEventHandler(ByVal sender As Object, ByVal e As CancelableAutoSizeEditEventArgs)
Public Delegate Sub CellDataErrorEventHandler(ByVal sender As Object, ByVal e As CellDataErrorEventArgs)
Public Delegate Sub DropDownEventHandler(ByVal sender As Object, ByVal e As DropDownEventArgs)
''' <summary>
''' Its simple name matches System.IO.ErrorEventHandler, so where both namespaces are imported an
''' unqualified reference is ambiguous and must be qualified.
''' </summary>
Public Delegate Sub ErrorEventHandler(ByVal sender As Object, ByVal e As ErrorEventArgs)
Public Delegate Sub FilterRowEventHandler(ByVal sender As Object, ByVal e As FilterRowEventArgs)
Public Delegate Sub InitializeGroupByRowEventHandler(ByVal sender As Object, ByVal e As InitializeGroupByRowEventArgs)
Public Delegate Sub InitializeLayoutEventHandler(ByVal sender As Object, ByVal e As InitializeLayoutEventArgs)
Public Delegate Sub InitializeRowEventHandler(ByVal sender As Object, ByVal e As InitializeRowEventArgs)
Public Delegate Sub InitializeTemplateAddRowEventHandler(ByVal sender As Object, ByVal e As InitializeTemplateAddRowEventArgs)

#Region "Begin Cancelable Print Events"

''' <summary>
''' This shares CancelablePrintEventArgs with InitializePrintEventHandler, so one method can handle
''' both, yet neither delegate type can be assigned to the other.
''' </summary>
Public Delegate Sub BeforePrintEventHandler(ByVal sender As Object, ByVal e As CancelablePrintEventArgs)
Public Delegate Sub InitializePrintEventHandler(ByVal sender As Object, ByVal e As CancelablePrintEventArgs)
''' <summary>
''' The logical page and preview delegates each take their own argument class rather than the shared
''' print one.
''' </summary>
Public Delegate Sub InitializeLogicalPrintPageEventHandler(ByVal sender As Object, ByVal e As CancelableLogicalPrintPageEventArgs)
Public Delegate Sub InitializePrintPreviewEventHandler(ByVal sender As Object, ByVal e As CancelablePrintPreviewEventArgs)

#End Region 'End Cancelable Print Events

#Region "Begin Before and After Events"

Public Delegate Sub AfterCardsScrollEventHandler(ByVal sender As Object, ByVal e As AfterCardsScrollEventArgs)
Public Delegate Sub BeforeCellUpdateEventHandler(ByVal sender As Object, ByVal e As BeforeCellUpdateEventArgs)
''' <summary>
''' Pairs with BeforeSummaryDialogEventHandler near the end of this region.
''' </summary>
Public Delegate Sub AfterSummaryDialogEventHandler(ByVal sender As Object, ByVal e As AfterSummaryDialogEventArgs)
''' <summary>
''' Pairs with BeforeUltraGridPerformActionEventHandler, the last delegate in the region.
''' </summary>
Public Delegate Sub AfterUltraGridPerformActionEventHandler(ByVal sender As Object, ByVal e As AfterUltraGridPerformActionEventArgs)
Public Delegate Sub BeforeColPosChangedEventHandler(ByVal sender As Object, ByVal e As BeforeColPosChangedEventArgs)
Public Delegate Sub BeforeColRegionRemovedEventHandler(ByVal sender As Object, ByVal e As BeforeColRegionRemovedEventArgs)
Public Delegate Sub BeforeColRegionScrollEventHandler(ByVal sender As Object, ByVal e As BeforeColRegionScrollEventArgs)
Public Delegate Sub BeforeColRegionSizeEventHandler(ByVal sender As Object, ByVal e As BeforeColRegionSizeEventArgs)
Public Delegate Sub BeforeColRegionSplitEventHandler(ByVal sender As Object, ByVal e As BeforeColRegionSplitEventArgs)
Public Delegate Sub BeforeCustomRowFilterDialogEventHandler(ByVal sender As Object, ByVal e As BeforeCustomRowFilterDialogEventArgs)
Public Delegate Sub BeforeExitEditModeEventHandler(ByVal sender As Object, ByVal e As BeforeExitEditModeEventArgs)
Public Delegate Sub BeforeGroupPosChangedEventHandler(ByVal sender As Object, ByVal e As BeforeGroupPosChangedEventArgs)
Public Delegate Sub BeforeRowFilterChangedEventHandler(ByVal sender As Object, ByVal e As BeforeRowFilterChangedEventArgs)
Public Delegate Sub BeforeRowInsertEventHandler(ByVal sender As Object, ByVal e As BeforeRowInsertEventArgs)
Public Delegate Sub BeforeRowRegionRemovedEventHandler(ByVal sender As Object, ByVal e As BeforeRowRegionRemovedEventArgs)
Public Delegate Sub BeforeRowRegionScrollEventHandler(ByVal sender As Object, ByVal e As BeforeRowRegionScrollEventArgs)
Public Delegate Sub BeforeRowRegionSizeEventHandler(ByVal sender As Object, ByVal e As BeforeRowRegionSizeEventArgs)
Public Delegate Sub BeforeRowRegionSplitEventHandler(ByVal sender As Object, ByVal e As BeforeRowRegionSplitEventArgs)
Public Delegate Sub BeforeRowResizeEventHandler(ByVal sender As Object, ByVal e As BeforeRowResizeEventArgs)
Public Delegate Sub BeforeRowsDeletedEventHandler(ByVal sender As Object, ByVal e As BeforeRowsDeletedEventArgs)
Public Delegate Sub BeforeSelectChangeEventHandler(ByVal sender As Object, ByVal e As BeforeSelectChangeEventArgs)
Public Delegate Sub BeforeSortChangeEventHandler(ByVal sender As Object, ByVal e As BeforeSortChangeEventArgs)
''' <summary>
''' This is declared before its Before counterpart on the next line, so the order here does not
''' follow event order.
''' </summary>
Public Delegate Sub AfterRowLayoutItemResizedEventHandler(ByVal sender As Object, ByVal e As AfterRowLayoutItemResizedEventArgs)
Public Delegate Sub BeforeRowLayoutItemResizedEventHandler(ByVal sender As Object, ByVal e As BeforeRowLayoutItemResizedEventArgs)
Public Delegate Sub BeforeSummaryDialogEventHandler(ByVal sender As Object, ByVal e As BeforeSummaryDialogEventArgs)
Public Delegate Sub BeforeUltraGridPerformActionEventHandler(ByVal sender As Object, ByVal e As BeforeUltraGridPerformActionEventArgs)

#End Region 'End Before and After Events
