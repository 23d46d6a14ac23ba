' Holds the settings and runtime state of one grid band: its parent band and column, its columns,
' groups, header and override, and the CurrencyManager events that keep its rows in step with the
' data source. The constructor creates each event delegate once, and WireDataSource and
' UnWireDataSource attach and detach those same instances, so removal always matches the earlier
' add. The data-source handlers share lastAddedRow, lastBoundList and lastBindingList, and they
' walk up ParentBand to find the current rows collection. CalculateBandMetrics places the headers
' and sets extent. FitColumnsToWidth then reads that extent and resizes proportional headers
' through ApplyAdjustmentToColumns, which updates both extent and header origins.
#Region "Namespaces"


Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Text
Imports Infragistics.Shared
Imports Infragistics.Win.Layout


#End Region ' Namespaces

<Serializable(), TypeConverter(GetType(UltraGridBand.UltraGridBandTypeConverter))> _
Partial Public Class UltraGridBand
    Inherits KeyedSubObjectBase
    Implements ISelectionStrategyProvider, System.Runtime.Serialization.ISerializable

    Private Const DEFAULT_SUMMARY_FOOTER_CAPTION_BAND_0 As String = "Grand Summaries"
    Private Const DEFAULT_SUMMARY_FOOTER_CAPTION As String = "Summaries for [BANDHEADER]: [SCROLLTIPFIELD]"
    Friend Const INTER_SUMMARY_FOOTER_SPACING As Integer = 4

#Region "Band Level Settable Properties and Methods"

#Region "Member Variables"

    ''' <summary>
    ''' Owning layout; the Friend constructor rejects Nothing, but the public key-and-index
    ''' constructor leaves it unset.
    ''' </summary>
    Private _layout As UltraGridLayout
    ''' <summary>
    ''' Nothing for a root band; ParentIndex and ParentColumn read through this when it is set.
    ''' </summary>
    Private _parentBand As UltraGridBand
    ''' <summary>
    ''' May start as Nothing and be resolved lazily by the ParentColumn getter from the parent
    ''' band's columns.
    ''' </summary>
    Private _parentColumn As UltraGridColumn

    ' next 7 flags allow us to have default values that are not 0 or false
    '
    Private _addButtonToolTipText As String
    Private _autoPreviewField As String

    ' Implemented a way to set a different scroll tip field for each
    ' band in a hierarhical data bound grid. Added a property called
    ' ScrollTipField off the band which defaults to the band's display
    ' column.
    '
    Private _scrollTipField As String

    Private dataMember As String
    Private _autoPreviewEnabled As Boolean
    Private _headerVisible As Boolean
    Private _colHeadersVisible As Boolean
    Private _groupHeadersVisible As Boolean
    Private _expandable As Boolean
    Private _autoPreviewMaxLines As Int32
    Private _colHeaderLines As Int32
    Private _groupHeaderLines As Int32
    Private _levelCount As Int32
    ''' <summary>
    ''' Cleared to 0 at the start of every CalculateBandMetrics pass.
    ''' </summary>
    Private synchronizationAdjustment As Int32
    Private cachedColHdrFontHeight As Int32
    Private cachedGroupHdrFontHeight As Int32
    Private cachedRowFontHeight As Int32
    Private cachedCardLabelFontHeight As Int32
    Private cachedCardCaptionFontHeight As Int32
    Private cachedCardHeight As Int32
    Private isColHdrFontHeightCached As Boolean
    Private isGroupHdrFontHeightCached As Boolean
    Private isRowFontHeightCached As Boolean
    Private isMinRowHeightCached As Boolean
    Private _indentation As Int32
    ' accessibility override for the ColsHeaderRow object
    Private colHeadersAccessibilityObject As AccessibleObject

#End Region ' Member Variables

#Region "Constructors"

#End Region ' Constructors

#Region "Columns Property"

    ''' <summary>
    ''' Created elsewhere; OnDispose detaches the property-change handler before disposing it.
    ''' </summary>
    Private _columns As ColumnsCollection = Nothing

#End Region ' Columns Property

#Region "Groups Property"

    Private _groups As GroupsCollection = Nothing

#End Region 'Groups Property

#Region "Override Property"

    Private overrideObj As UltraGridOverride = Nothing

#End Region ' Override Property

#Region "CardSettings Property"

    Private _cardSettings As UltraGridCardSettings = Nothing

#End Region ' CardSettings Property

#Region "APIs"

    ''' <summary>
    ''' When this is Nothing, GetCurrentRow returns Nothing and WireDataSource and UnWireDataSource
    ''' do nothing.
    ''' </summary>
    Private _bindingManager As BindingManagerBase = Nothing

#End Region ' APIs

#End Region ' Band Level Settable Properties and Methods

    ''' <summary>
    ''' Both ordered header caches are set to Nothing by Reset and OnDispose, so neither keeps a
    ''' stale header list past those calls.
    ''' </summary>
    Private orderedColumns As Infragistics.Win.UltraWinGrid.HeadersCollection = Nothing
    Private orderedGroups As Infragistics.Win.UltraWinGrid.HeadersCollection = Nothing

#Region "UltraGridBand Internal"

#Region "Member Variables"

    ''' <summary>
    ''' Created on first read of the Header property.
    ''' </summary>
    Private _header As BandHeader = Nothing

    ' next 2 vars used when laying out the grid
    '
    Private origin As Int32 = 0
    ''' <summary>
    ''' Total horizontal span of the band, set by CalculateBandMetrics (header widths plus
    ''' PreRowAreaExtent) and grown or shrunk by FitColumnsToWidth.
    ''' </summary>
    Private extent As Int32 = 0

    Private _addButtonCaption As String = Nothing
    Private _hidden As Boolean = False

    Private isSynchronizingRowHeights As Boolean = False
    Private synchronizedRowHeight As Int32 = 0

#End Region ' Member Variables

#End Region ' UltraGridBand Internal

#Region "Constructors"

    '/// <summary>
    '/// Direct Constructor
    '/// </summary>
    '/// <param name="layout">Layout object to which this layout object belongs.</param>
    '/// <param name="parentBand">The band relative to which this band is defined (or null for a root band).</param>
    '/// <param name="parentColumn">The column relative which this band is defined (or null for the column's band).</param>
    Friend Sub New(ByVal layout As UltraGridLayout, ByVal parentBand As UltraGridBand, ByVal parentColumn As UltraGridColumn)
        ' Only this constructor demands a layout; the public key/index constructor builds a band
        ' with no layout.
        If layout Is Nothing Then
            Throw New ArgumentNullException(SR.GetString("LE_ArgumentNullException_2"))
        End If

        Me._layout = layout
        Me._parentBand = parentBand
        Me._parentColumn = parentColumn

        '// allocate some event handlers
        '// These handlers will allow access to wrapper methods rather than associating
        '// these to the handlers directly.
        '// The event handlers are used only once and continue to be used as handles always so the allocations can happen
        '// once upfront and not change always.
        '// Using this process avoids allocations of the same handler every time they are used (which can generate 
        '// significant collectible memory over a large number of calls).
        currentChangedHandler = New EventHandler(AddressOf Me.DataSource_CurrentChanged)
        positionChangedHandler = New EventHandler(AddressOf Me.DataSource_PositionChanged)
        itemChangedHandler = New System.Windows.Forms.ItemChangedEventHandler(AddressOf Me.DataSource_ItemChanged)
        bindingsChangedHandler = New CollectionChangeEventHandler(AddressOf DataSource_BindingsChanged)
        listChangedHandler = New System.ComponentModel.ListChangedEventHandler(AddressOf Me.OnListChanged)

        ' Reset runs after the handlers exist so that every property starts at its default before
        ' the cache flags below are cleared.
        Me.Reset()

        ' Font height caches start invalid, so the first measurement after construction must
        ' compute them instead of using a zero height.
        Me.cachedColHdrFontHeight = 0
        Me.cachedGroupHdrFontHeight = 0
        Me.isColHdrFontHeightCached = False
        Me.isGroupHdrFontHeightCached = False
        Me.isRowFontHeightCached = False
        Me.isMinRowHeightCached = False

        Me.isCardCaptionFontHeightCached = False
        Me.isCardLabelFontHeightCached = False
    End Sub 'New

    '/// <summary>
    '/// Constructs a new UltraGridBand object
    '/// </summary>
    '/// <param name="key">Key to identify this object in subobject collections.</param>
    '/// <param name="parentBandIndex">Index of the band relative to which this band is defined (or -1 for a root band).</param>
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Sub New(ByVal key As String, ByVal parentBandIndex As Integer)
        ' The public constructor gets no layout and no parent band, so the parent is recorded only
        ' as an index.
        Me.Reset()

        Me.Key = key
        ' ParentIndex returns this stored value only while no ParentBand object has been assigned.
        Me._parentIndex = parentBandIndex
    End Sub 'New

#End Region ' Constructors

    Private cachedCardLabelAreaWidth As Int32 = 0
    Private cachedCardCellAreaWidth As Int32 = 0

    Private isCardLabelFontHeightCached As Boolean = False
    Private isCardCaptionFontHeightCached As Boolean = False
    Private isColumnCardFontCacheDirty As Boolean = False

    Private isRowHeightDirty As Boolean = False

    Private _cardView As Boolean = False

    ''' <summary>
    ''' Paired with synchronizedRowHeight; the version allows a cached synchronized height to be
    ''' told apart from an outdated one.
    ''' </summary>
    Private synchronizedRowHeightVersion As Int32 = 0

    Private orderedColumnsDirty As Boolean = False
    Private orderedGroupsDirty As Boolean = False

    Private _autoPreviewIndentation As Int32 = 0

    Private majorRowHeightVersion As Int32 = 0

    Private _sortedColumns As SortedColumnsCollection = Nothing

    Private positionChangedHandler As EventHandler = Nothing
    Private currentChangedHandler As EventHandler = Nothing
    Private itemChangedHandler As System.Windows.Forms.ItemChangedEventHandler = Nothing
    Private bindingsChangedHandler As CollectionChangeEventHandler = Nothing
    Private listChangedHandler As System.ComponentModel.ListChangedEventHandler = Nothing

    ''' <summary>
    ''' -1 is the default and stands for a root band, as the constructor's parameter notes state.
    ''' </summary>
    Private _parentIndex As Int32 = -1

    Private groupByHierarchyVersion As Int32 = 0
    Private columnsVersion As Int32 = 0

    ''' <summary>
    ''' Add-new and delete bookkeeping is Friend so that row and collection code can mark and read
    ''' an operation in progress on this band.
    ''' </summary>
    Friend inAddNew As Boolean = False
    Friend addedRow As UltraGridRow = Nothing
    Friend parentGroupByRowToAddTheRowTo As UltraGridGroupByRow = Nothing
    Friend inDeleteRow As Boolean = False
    Friend rowBeingDeleted As UltraGridRow = Nothing

#Region "Col and Group Header Related Stuff"

#End Region

#Region "GetColumnAtOverallPosition"

#End Region ' GetColumnAtOverallPosition

    ''' <summary>
    ''' Stretches or shrinks proportional headers so that the band's right edge lands on right.
    ''' Example: right 500, row-selector origin 20 and border 1 give availableWidth 479. With
    ''' PreRowAreaExtent 0 and extent 400, delta is 79. If the qualifying headers total 300,
    ''' scaleFactor is 379/300, about 1.263. If the scaled pass places only 70 pixels, a second pass
    ''' offers the remaining 9. extent then grows by whatever was actually applied.
    ''' </summary>
    Friend Sub FitColumnsToWidth(ByVal right As Int32)

        Dim availableWidth As Int32 = right - Me.GetOrigin(BandOrigin.RowSelector) - If(Not Me.Layout Is Nothing, Me.Layout.GetBorderThickness(Me.Layout.BorderStyleResolved), 0)

        ' Nothing to fit into when the grid is narrower than the row selector and border.
        If availableWidth < 1 Then Exit Sub

        ' An extent below 1 means CalculateBandMetrics has not produced a layout yet, so there is
        ' nothing to scale.
        If Me.extent < 1 Then Exit Sub

        ' PreRowAreaExtent is added back because extent already includes it (see
        ' CalculateBandMetrics), while availableWidth covers only the column area.
        Dim delta As Int32 = availableWidth + Me.PreRowAreaExtent - Me.extent

        If delta = 0 Then Exit Sub


        ' Handle Row Layout
        If Me.UseRowLayoutResolved Then
            ' In row layout mode the cells are placed by the grid-bag layout, so only the band's
            ' extent is adjusted and no header is resized here.
            Me.extent = Me.extent + delta
            Return
        End If


        Dim trailingEdge As Int32 = 0
        Dim leadingEdge As Int32 = 0
        Dim originalDelta As Int32 = delta
        Dim totalWidth As Int32 = 0
        Dim proportionalHeaderCount As Int32 = 0


        '/ algorithm notes.  
        '/ 1. We need to adjust every visible column proportional to the amount of free space.  The key here
        '/    is the exact same adjustment has to be applied to every column.  The difference is in determining
        '/    how much.  The logic is to determine how much is needed, and then keep adjusting column widths
        '/    by that amount or until a column is added that can't be resized anymore.  If this can't happen then 
        '/    the loop will exit, but will try to make one more pass using a percentage to make up the difference.
        '/ 2. There may be a case when not all of the columns can be reduced or exapnded.  In this case, the individual columns
        '/    will try to reduced by the same percentage.  However, they won't exceed the min/max column widths.


        ' Skip the non visible columns and the ones with ProportionalResize set to false.
        Dim [loop] As Int32
        Dim group As UltraGridGroup, column As UltraGridColumn
        For [loop] = 0 To Me.OrderedHeaders.Count - 1
            If Me.OrderedHeaders([loop]).Hidden = False Then

                If TypeOf Me.OrderedHeaders([loop]) Is GroupHeader Then
                    group = Me.OrderedHeaders([loop]).Group
                    If Not group Is Nothing AndAlso Not group.ProportionalResizeResolved Then Continue For
                End If

                If TypeOf Me.OrderedHeaders([loop]) Is ColumnHeader Then
                    column = Me.OrderedHeaders([loop]).Column
                    If Not column Is Nothing AndAlso Not column.ProportionalResizeResolved Then Continue For
                End If

                ' leadingEdge is the header's minimum width and trailingEdge its maximum; a
                ' trailingEdge of 0 is treated as having no maximum, here and in
                ' ApplyAdjustmentToColumns.
                Me.OrderedHeaders([loop]).GetResizeRange(leadingEdge, trailingEdge)

                Dim width As Int32 = Me.OrderedHeaders([loop]).Extent

                ' When shrinking, headers already at their minimum are left out of the total; when
                ' growing, headers already at their maximum are left out. This way scaleFactor is
                ' based only on headers that can still move.
                If delta < 0 Then
                    If width <= leadingEdge Then Continue For
                Else
                    If trailingEdge > 0 AndAlso width >= trailingEdge Then Continue For
                End If

                proportionalHeaderCount += 1
                totalWidth += width
            End If
        Next [loop]

        ' Every visible header is hidden, non-proportional or already at its limit, so no width
        ' can change.
        If proportionalHeaderCount < 1 Then Exit Sub

        '// algorithm notes.  Part two.
        '// The scaleFactor is a multiplier which when applied to the totalwidth yields a new total exactly
        '// matching right.

        Dim scaleFactor As Double = CDbl(delta + totalWidth) / CDbl(totalWidth)

        ' delta is passed ByRef and comes back reduced by the pixels actually applied; rounding
        ' down and min/max clamps can leave a remainder.
        ApplyAdjustmentToColumns(delta, scaleFactor)

        ' get here when the first pass failed to make all of the columns so try one more passs using
        ' a different approach based on percentages but now clean.
        If delta <> 0 Then
            ' A factor of 0 switches to the second mode, which offers the whole remainder to one
            ' header after another until it is used up.
            ApplyAdjustmentToColumns(delta, 0)
        End If

        ' use the original delta not the local one.
        Me.extent += originalDelta - delta
    End Sub 'FitColumnsToWidth

    ''' <summary>
    ''' Kept across calls and starting at -1. In factor-0 mode, the first pass skips headers at or
    ''' below this index and records each header it reaches.
    ''' </summary>
    Private autoFit_columnLastAdjustmentFullyAppliedToIndex As Int32 = -1

    ''' <summary>
    ''' Moves adjustment pixels into header widths and reduces adjustment by what was applied. A
    ''' non-zero factor scales each header in one pass; for example, a 100-wide header with factor
    ''' 1.263 gets Fix(126.3) - 100 = 26. A factor of 0 makes two passes, offering each header the
    ''' full remainder clamped to its range. Later visible headers are shifted by each header's
    ''' actual change so that the origins stay contiguous.
    ''' </summary>
    Private Sub ApplyAdjustmentToColumns(ByRef adjustment As Int32, ByVal factor As Double)

        Dim trailingEdge As Int32 = 0
        Dim leadingEdge As Int32 = 0


        Dim [loop] As Int32
        ' Upper bound 0 gives a single pass for a scale factor; upper bound 1 gives two passes for
        ' the factor-0 remainder mode.
        For [loop] = 0 To If(0.0 <> factor, 0, 1)
            Dim headerLoop As Int32
            For headerLoop = 0 To Me.OrderedHeaders.Count - 1

                ' Stops as soon as the whole adjustment has been placed, so later headers are left
                ' unchanged.
                If adjustment = 0 Then
                    Return
                End If

                If Me.OrderedHeaders(headerLoop).Hidden = False Then

                    ' Added code to adjust columns proportionately only if the
                    ' ProportionateResize is true for column.
                    '
                    If TypeOf Me.OrderedHeaders(headerLoop) Is GroupHeader Then
                        Dim group As UltraGridGroup = Me.OrderedHeaders(headerLoop).Group
                        If Not group Is Nothing AndAlso Not group.ProportionalResizeResolved Then
                            Continue For
                        End If
                    End If

                    If TypeOf Me.OrderedHeaders(headerLoop) Is ColumnHeader Then
                        Dim column As UltraGridColumn = Me.OrderedHeaders(headerLoop).Column
                        If Not column Is Nothing AndAlso Not column.ProportionalResizeResolved Then
                            Continue For
                        End If
                    End If

                    Me.OrderedHeaders(headerLoop).GetResizeRange(leadingEdge, trailingEdge)

                    Dim extent As Int32 = Me.OrderedHeaders(headerLoop).Extent


                    Dim adjustmentPortion As Int32

                    If 0.0 = factor Then
                        ' Only the first of the two passes honours the skip index; the second pass
                        ' visits every header again.
                        If 0 = [loop] AndAlso headerLoop <= autoFit_columnLastAdjustmentFullyAppliedToIndex Then
                            Continue For
                        Else
                            ' if the first pass (factor = 0) was successfully applied to a pass then don't try to 
                            ' apply it again or adjust its indent.
                            autoFit_columnLastAdjustmentFullyAppliedToIndex = headerLoop
                        End If

                        ' In remainder mode the header is offered everything that is left; the
                        ' range clamp below decides how much it can take.
                        adjustmentPortion = adjustment
                    Else
                        ' Account for the row selector and or header image.
                        ' Scale is a positive increase or negative decrease to the
                        ' adjust minus the row selector and or image.
                        Dim columnHeaderExtentExcludingExtras As Int32 = extent - Me.OrderedHeaders(headerLoop).RowSelectorExtent
                        ' The row selector part is excluded so that only the column's own width is
                        ' scaled; Fix truncates toward zero.
                        adjustmentPortion = CInt(Fix(factor * columnHeaderExtentExcludingExtras)) - columnHeaderExtentExcludingExtras


                        ' Limits the portion so that one header never takes more than the
                        ' adjustment still remaining, in either direction.
                        If adjustment < 0 Then
                            adjustmentPortion = Math.Max(adjustmentPortion, adjustment)
                        Else
                            adjustmentPortion = Math.Min(adjustmentPortion, adjustment)
                        End If
                    End If

                    Dim newextent As Int32 = extent + adjustmentPortion

                    ' A trailingEdge of 0 means no upper limit, so only the minimum is enforced.
                    If trailingEdge > 0 Then
                        newextent = Math.Min(trailingEdge, newextent)
                    End If

                    newextent = Math.Max(leadingEdge, newextent)

                    ' Added optional paramater allowing fitToWidthOfGrid resize
                    ' to pass through the diff value so that the resize property
                    ' won't be taken into account when setng the new width.
                    If newextent <> extent Then
                        Me.OrderedHeaders(headerLoop).InternalSetWidth(newextent, True)

                        ' The width is read back instead of using newextent, because the width
                        ' actually stored decides how far the following headers move and how much
                        ' adjustment is used.
                        adjustmentPortion = Me.OrderedHeaders(headerLoop).Extent - extent

                        Dim nextLoop As Int32 = headerLoop + 1

                        ' Each later visible header is shifted by the same change, so the header
                        ' positions stay end to end.
                        While (nextLoop < Me.OrderedHeaders.Count)
                            If Not Me.OrderedHeaders(nextLoop).Hidden Then
                                Me.OrderedHeaders(nextLoop).SetOrigin(Me.OrderedHeaders(nextLoop).Origin + adjustmentPortion)
                            End If
                            nextLoop += 1
                        End While

                        ' The caller sees this through ByRef; FitColumnsToWidth uses the remainder
                        ' to decide whether to run the second mode.
                        adjustment -= adjustmentPortion

                    End If


                End If

            Next headerLoop

        Next [loop] '// this will force the loop twice if factor is zero.

    End Sub 'ApplyAdjustmentToColumns

    ''' <summary>
    ''' Maps a position in overall column order to a column. When groups are shown, the count runs
    ''' through each group's columns in group display order. Example: groups holding 3 and 4 columns
    ''' with position 5 give 5-3 = 2, so the second group's column at index 2 is returned. Negative
    ''' or too-large positions return Nothing.
    ''' </summary>
    Friend Function GetColumnAtOverallPosition(ByVal position As Int32) As UltraGridColumn

        ' When the right side of the last column is dragged, then exception is thrown due to the
        ' starting point requested being equal to the count of columns

        If position < 0 Then Return Nothing

        If Me.GroupsDisplayed Then
            Dim [loop] As Int32
            For [loop] = 0 To Me.OrderedGroupHeaders.Count - 1
                If position < Me.OrderedGroupHeaders([loop]).Group.Columns.Count Then
                    Return Me.OrderedGroupHeaders([loop]).Group.Columns(position)
                Else
                    position -= Me.OrderedGroupHeaders([loop]).Group.Columns.Count
                End If
            Next [loop]

            Return Nothing

        Else
            If position < Me.OrderedColumnHeaders.Count Then
                Return Me.OrderedColumnHeaders(position).Column
            Else
                Return Nothing
            End If
        End If
    End Function

#Region "HookIntoList"

    Private _hookIntoList As Boolean = False

    ''' <summary>
    ''' The getter returns False whenever the layout or grid is missing or the grid is in design
    ''' mode, whatever value was stored.
    ''' </summary>
    Friend Property HookIntoList() As Boolean
        Get
            'We should not listen to ListChanged if grid is in the designer
            If Me.Layout Is Nothing OrElse Me.Layout.Grid Is Nothing OrElse Me.Layout.Grid.DesignMode Then
                Return False
            End If
            Return _hookIntoList
        End Get
        Set(ByVal Value As Boolean)
            _hookIntoList = Value

        End Set
    End Property 'HookIntoList

#End Region 'HookIntoList

    Private lastBindingList As IBindingList = Nothing

    Private lastAddedRow As UltraGridRow = Nothing

    ''' <summary>
    ''' Keeps at most one row flagged as the add row: the previous row's flag is cleared before the
    ''' new one is set. Passing the same row does nothing, and Nothing just clears the flag.
    ''' </summary>
    Friend Sub InternalSetLastAddedRow(ByVal row As UltraGridRow)
        If Me.lastAddedRow Is row Then Exit Sub
        If Not Me.lastAddedRow Is Nothing Then
            Me.lastAddedRow.InternalSetIsAddRow(False)
        End If

        Me.lastAddedRow = row
        If Not row Is Nothing Then
            row.InternalSetIsAddRow(True)
        End If
    End Sub

    ''' <summary>
    ''' Gives "Band[2]" for an unkeyed band at index 2 and the key otherwise, with " [hidden]"
    ''' appended for hidden bands, for example "Orders [hidden]".
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim sb As New StringBuilder()
        If Key Is Nothing OrElse Key.Length = 0 Then
            sb.Append("Band[")
            sb.Append(Index)
            sb.Append("]")
        Else
            sb.Append(Key)
        End If
        If Hidden Then
            sb.Append(" [hidden]")
        End If
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Data-source events are detached first. Each sub-object's property-change handler is then
    ''' removed before it is disposed, so the band stops hearing from objects it is releasing.
    ''' </summary>
    Protected Overrides Sub OnDispose()
        UnWireDataSource()
        If Not _header Is Nothing Then
            RemoveHandler _header.SubObjectPropChanged, MyBase.SubObjectPropChangeHandler
            _header.Dispose()
            _header = Nothing
        End If
        If Not overrideObj Is Nothing Then
            RemoveHandler overrideObj.SubObjectPropChanged, MyBase.SubObjectPropChangeHandler
            overrideObj.Dispose()
            overrideObj = Nothing
        End If
        If Not _columns Is Nothing Then
            RemoveHandler _columns.SubObjectPropChanged, MyBase.SubObjectPropChangeHandler
            _columns.Dispose()
            _columns = Nothing
        End If
        If Not _groups Is Nothing Then
            RemoveHandler _groups.SubObjectPropChanged, MyBase.SubObjectPropChangeHandler
            _groups.Dispose()
            _groups = Nothing
        End If
        orderedColumns = Nothing
        orderedGroups = Nothing
        MyBase.OnDispose()
    End Sub

    ''' <summary>
    ''' True as soon as any one setting differs from its default; OrElse stops at the first such
    ''' setting.
    ''' </summary>
    Protected Friend Function ShouldSerialize() As Boolean
        Return ShouldSerializeAddButtonCaption() OrElse ShouldSerializeAddButtonToolTipText() OrElse ShouldSerializeAutoPreviewField() OrElse ShouldSerializeAutoPreviewEnabled() OrElse ShouldSerializeAutoPreviewMaxLines() OrElse ShouldSerializeColHeaderLines() OrElse ShouldSerializeColHeadersVisible() OrElse ShouldSerializeExpandable() OrElse ShouldSerializeIndentation() OrElse ShouldSerializeGroupHeaderLines() OrElse ShouldSerializeGroupHeadersVisible() OrElse ShouldSerializeHeaderVisible() OrElse ShouldSerializeLevelCount() OrElse ShouldSerializeScrollTipField() OrElse ShouldSerializeOverride() OrElse ShouldSerializeColumns() OrElse ShouldSerializeGroups() OrElse ShouldSerializeHeader() OrElse ShouldSerializeHidden() OrElse ShouldSerializeSortedColumns() OrElse ShouldSerializeCardView() OrElse ShouldSerializeCardSettings() OrElse ShouldSerializeAutoPreviewIndentation() OrElse MyBase.ShouldSerializeTag() OrElse ShouldSerializeSummaryFooterCaption() OrElse ShouldSerializeColumnFilters() OrElse ShouldSerializeSummaries() OrElse ShouldSerializeUseRowLayout() OrElse ShouldSerializeRowLayoutLabelPosition() OrElse ShouldSerializeRowLayoutLabelStyle() OrElse ShouldSerializeRowLayouts()
    End Function

    ''' <summary>
    ''' Returns every band-level setting and sub-object to its default and drops the ordered header
    ''' caches. Both constructors call this before doing anything else with the band.
    ''' </summary>
    Public Sub Reset()
        ResetAddButtonCaption()
        ResetAddButtonToolTipText()
        ResetAutoPreviewField()
        ResetAutoPreviewEnabled()
        ResetAutoPreviewMaxLines()
        ResetColHeaderLines()
        ResetColHeadersVisible()
        ResetExpandable()
        ResetIndentation()
        ResetGroupHeaderLines()
        ResetGroupHeadersVisible()
        ResetHeaderVisible()
        ResetLevelCount()
        ResetScrollTipField()
        ResetOverride()
        ResetSortedColumns()
        ResetColumns()
        ResetGroups()
        ResetHeader()
        ResetHidden()
        ResetLevelCount()
        ResetAutoPreviewIndentation()
        ResetCardView()
        ResetCardSettings()
        ResetSummaryFooterCaption()
        orderedColumns = Nothing
        orderedGroups = Nothing
        ResetColumnFilters()
        ResetSummaries()
        ResetUseRowLayout()
        ResetRowLayouts()
        ResetRowLayoutLabelPosition()
        ResetRowLayoutLabelStyle()
    End Sub

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content), _
     LocalizedDescription("LD_UltraGridBand_P_Header"), _
     LocalizedCategory("LC_Display")> _
    Public ReadOnly Property Header() As BandHeader
        Get
            ' The header is created on demand and hooked to the band's property-change handler, so
            ' header changes bubble up like the other sub-objects.
            If _header Is Nothing Then
                _header = New BandHeader(Me)
                AddHandler _header.SubObjectPropChanged, MyBase.SubObjectPropChangeHandler
            End If
            Return _header
        End Get
    End Property

    Protected Function ShouldSerializeHeader() As Boolean
        Return Not _header Is Nothing AndAlso _header.ShouldSerialize()
    End Function

    ''' <summary>
    ''' Resets only an existing header and never creates one just to reset it.
    ''' </summary>
    Public Sub ResetHeader()
        If Not _header Is Nothing Then
            _header.Reset()
        End If
    End Sub

    ''' <summary>
    ''' The band's override takes precedence; when it has none, or its strategy is Nothing, the
    ''' layout's strategy is used. The three other strategy properties below follow the same
    ''' fallback.
    ''' </summary>
    Private ReadOnly Property ISelectionStrategyProvider_SelectionStrategyCell() As SelectionStrategyBase Implements ISelectionStrategyProvider.SelectionStrategyCell
        Get
            Dim strategy As SelectionStrategyBase = Nothing
            If HasOverride Then
                strategy = CType(overrideObj, ISelectionStrategyProvider).SelectionStrategyCell
            End If
            If strategy Is Nothing Then
                strategy = CType(_layout, ISelectionStrategyProvider).SelectionStrategyCell
            End If
            Return strategy
        End Get
    End Property

    Private ReadOnly Property ISelectionStrategyProvider_SelectionStrategyRow() As SelectionStrategyBase Implements ISelectionStrategyProvider.SelectionStrategyRow
        Get
            Dim strategy As SelectionStrategyBase = Nothing
            If HasOverride Then
                strategy = CType(overrideObj, ISelectionStrategyProvider).SelectionStrategyRow
            End If
            If strategy Is Nothing Then
                strategy = CType(_layout, ISelectionStrategyProvider).SelectionStrategyRow
            End If
            Return strategy
        End Get
    End Property

    Private ReadOnly Property ISelectionStrategyProvider_SelectionStrategyGroupByRow() As SelectionStrategyBase Implements ISelectionStrategyProvider.SelectionStrategyGroupByRow
        Get
            Dim strategy As SelectionStrategyBase = Nothing
            If HasOverride Then
                strategy = CType(overrideObj, ISelectionStrategyProvider).SelectionStrategyGroupByRow
            End If
            If strategy Is Nothing Then
                strategy = CType(_layout, ISelectionStrategyProvider).SelectionStrategyGroupByRow
            End If
            Return strategy
        End Get
    End Property

    Private ReadOnly Property ISelectionStrategyProvider_SelectionStrategyColumn() As SelectionStrategyBase Implements ISelectionStrategyProvider.SelectionStrategyColumn
        Get
            Dim strategy As SelectionStrategyBase = Nothing
            If HasOverride Then
                strategy = CType(overrideObj, ISelectionStrategyProvider).SelectionStrategyColumn
            End If
            If strategy Is Nothing Then
                strategy = CType(_layout, ISelectionStrategyProvider).SelectionStrategyColumn
            End If
            Return strategy
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Layout() As UltraGridLayout
        Get
            Return _layout
        End Get
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overrides Property Key() As String
        Get
            Return MyBase.Key
        End Get
        Set(ByVal Value As String)
            ' Keys can be changed only on bands whose layout is not a display, print or export
            ' layout; otherwise NotSupportedException is thrown.
            If Not Me.Layout Is Nothing Then
                If Me.Layout.IsDisplayLayout OrElse _layout.IsPrintLayout OrElse _layout.IsExportLayout Then
                    Throw New NotSupportedException(SR.GetString("LE_NotSupportedException_3"))
                End If
            End If
            MyBase.Key = Value
        End Set
    End Property

    ''' <summary>
    ''' The key is never serialized through this property, and ResetKey below deliberately leaves it
    ''' unchanged.
    ''' </summary>
    Public Overrides Function ShouldSerializeKey() As Boolean
        Return False
    End Function

    Public Overrides Sub ResetKey()
    End Sub

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property ParentBand() As UltraGridBand
        Get
            Return _parentBand
        End Get
    End Property

    Friend Sub SetParentBand(ByVal band As UltraGridBand)
        _parentBand = band
    End Sub

    ''' <summary>
    ''' A live parent band's current Index is used when one is assigned; otherwise the index given
    ''' to the public constructor, or -1, is returned.
    ''' </summary>
    Friend ReadOnly Property ParentIndex() As Integer
        Get
            If Not _parentBand Is Nothing Then
                Return _parentBand.Index
            End If
            Return _parentIndex
        End Get
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Public ReadOnly Property ParentColumn() As UltraGridColumn
        Get
            ' Searches the parent band for a column whose Key equals this band's key, using
            ' case-sensitive ordinal comparison, and caches the first match. If nothing matches,
            ' the field stays Nothing and the search runs again on the next read.
            If _parentColumn Is Nothing AndAlso Not _parentBand Is Nothing Then
                For Each column As UltraGridColumn In _parentBand.Columns
                    If String.Equals(column.Key, Key) Then
                        _parentColumn = column
                        Exit For
                    End If
                Next
            End If
            Return _parentColumn
        End Get
    End Property

    ''' <summary>
    ''' Has no body, but WireDataSource still attaches it to the binding manager's Bindings
    ''' collection.
    ''' </summary>
    Private Sub DataSource_BindingsChanged(ByVal sender As Object, ByVal e As CollectionChangeEventArgs)
    End Sub

    ''' <summary>
    ''' Moves the ListChanged subscription only when the binding list object has changed. This way
    ''' one list never holds the handler twice, and a replaced list stops raising into the band. The
    ''' shared delegate instance lets RemoveHandler match the earlier AddHandler.
    ''' </summary>
    Private Sub EnsureProperlyHookedIntoBindingListListChanged()
        Dim currentBindingList As IBindingList = BindingList
        If Not lastBindingList Is currentBindingList Then
            If Not lastBindingList Is Nothing Then
                RemoveHandler lastBindingList.ListChanged, listChangedHandler
            End If
            If Not currentBindingList Is Nothing Then
                AddHandler currentBindingList.ListChanged, listChangedHandler
            End If
        End If
        lastBindingList = currentBindingList
    End Sub

    Private Sub UnHookFromBindingList()
        If Not lastBindingList Is Nothing Then
            RemoveHandler lastBindingList.ListChanged, listChangedHandler
        End If
        lastBindingList = Nothing
    End Sub

    Private Sub DataSource_ItemChanged(ByVal sender As Object, ByVal ea As System.Windows.Forms.ItemChangedEventArgs)
        EnsureProperlyHookedIntoBindingListListChanged()

        ' For a child band whose current parent has not yet created this band's rows, there is
        ' nothing to refresh.
        If Not IsCurrentRowRowsCollectionCreated() Then
            Return
        End If

        ' Summaries are refreshed here only for sources that are not IBindingList.
        If Not IsBoundToIBindingList Then
            InternalRefreshSummaries()
        End If

        ' Child bands are ignored when the view style shows a single band, because their rows are
        ' not displayed.
        If Not _parentBand Is Nothing AndAlso Not _layout.ViewStyleImpl.IsMultiBandDisplay Then
            Return
        End If

        If HiddenResolved Then
            Return
        End If

        Dim parentRows As RowsCollection = GetCurrentParentRows(False, True)

        ' The bound list object itself was replaced; for the root band all rows are marked dirty
        ' and the grid element is rebuilt instead of patching single rows.
        If Not List Is lastBoundList Then
            lastBoundList = List
            If ParentBand Is Nothing AndAlso Not parentRows Is Nothing AndAlso Not Me.Layout Is Nothing Then
                parentRows.DirtyRows()
                If Not Me.Layout Is Nothing Then
                    Me.Layout.DirtyGridElement()
                End If
                Return
            End If
        End If

        ' Leaves the change alone while hooked into the list, the rows are current and the manager
        ' reports fewer items than there are rows (with more than one row).
        If Not parentRows Is Nothing AndAlso Not parentRows.IsRowsDirty AndAlso HookIntoList AndAlso BindingManager.Count < parentRows.ActualRowsCount AndAlso parentRows.ActualRowsCount > 1 Then
            Return
        End If

        If Not BindingManager Is Nothing AndAlso Not parentRows Is Nothing AndAlso Not parentRows.IsRowsDirty Then
            ' VB gives AndAlso higher precedence than OrElse, so this fires on a count mismatch,
            ' or when Index and Position are both negative.
            If BindingManager.Count <> parentRows.ActualRowsCount OrElse ea.Index < 0 AndAlso BindingManager.Position < 0 Then
                If parentRows.ParentRow Is Nothing OrElse parentRows.ParentRow.Expanded Then
                    parentRows.DirtyRows()
                Else
                    parentRows.DirtyRows()
                End If
                _layout.Grid.Invalidate()
                Return
            End If
        End If

        ' A single-item change re-raises InitializeRow for the row at that list index and repaints
        ' it, instead of rebuilding the collection.
        If Not parentRows Is Nothing AndAlso ea.Index >= 0 AndAlso Not Me.Layout.Grid.RowSynchronizationSuspended AndAlso ea.Index < parentRows.ActualRowsCount Then
            Dim row As UltraGridRow = parentRows.GetRowWithListIndex(ea.Index)
            If Not row Is Nothing Then
                row.FireInitializeRow()
                row.InvalidateItemAllRegions()
                Return
            End If
        ElseIf Not parentRows Is Nothing AndAlso ea.Index < 0 AndAlso Not Me.Layout.Grid Is Nothing AndAlso Not Me.Layout.Grid.RowSynchronizationSuspended Then
            Me.Layout.UIElement.DirtyChildElements()
        End If
    End Sub

    ''' <summary>
    ''' Walks up the parent chain: the root always returns True, and a child returns True only if
    ''' every ancestor passes and the parent's current row has already created this band's rows. The
    ''' lookup passes dontSyncRows True, so checking never triggers row synchronization.
    ''' </summary>
    Private Function IsCurrentRowRowsCollectionCreated() As Boolean
        If Not ParentBand Is Nothing Then
            If Not ParentBand.IsCurrentRowRowsCollectionCreated() Then
                Return False
            End If
            Dim parentRow As UltraGridRow = ParentBand.GetCurrentRow(False, True)
            If Not parentRow Is Nothing AndAlso parentRow.HaveChildRowsBeenCreated(Me) Then
                Return True
            End If
            Return False
        End If
        Return True
    End Function

    Private Sub DataSource_CurrentChanged(ByVal sender As Object, ByVal ea As EventArgs)
        If Not IsCurrentRowRowsCollectionCreated() Then
            Return
        End If

        ' Position changes are ignored while the layout asks for it, so changes the grid makes
        ' itself are not handled again here.
        If Me.Layout.IgnoreDataSourePositionChange Then
            Return
        End If

        If Not _parentBand Is Nothing AndAlso Not _layout.ViewStyleImpl.IsMultiBandDisplay Then
            Return
        End If

        If HiddenResolved Then
            Return
        End If

        Dim parentRows As RowsCollection = GetCurrentParentRows(False, True)
        ' A collapsed parent row means the current child row is not visible, so there is nothing
        ' to repaint.
        If Not parentRows Is Nothing AndAlso Not parentRows.ParentRow Is Nothing AndAlso Not parentRows.ParentRow.Expanded Then
            Return
        End If

        Dim row As UltraGridRow = GetCurrentRow(False, True)
        If Not row Is Nothing Then
            row.InvalidateItemAllRegions()
        End If
    End Sub

    Private Sub DataSource_PositionChanged(ByVal sender As Object, ByVal ea As EventArgs)
        ' Runs before every early exit below, so the add-row flag is dropped whenever the position
        ' moves off that row, even when no rows are displayed.
        If Not lastAddedRow Is Nothing AndAlso lastAddedRow.ListIndex <> BindingManager.Position Then
            lastAddedRow.InternalSetIsAddRow(False)
            lastAddedRow = Nothing
        End If

        If Not IsCurrentRowRowsCollectionCreated() Then
            Return
        End If

        If Me.Layout.IgnoreDataSourePositionChange Then
            Return
        End If

        If Not _parentBand Is Nothing AndAlso Not _layout.ViewStyleImpl.IsMultiBandDisplay Then
            Return
        End If

        If HiddenResolved Then
            Return
        End If

        Dim parentRows As RowsCollection = GetCurrentParentRows(False, True)

        If Not parentRows Is Nothing AndAlso Not parentRows.IsRowsDirty AndAlso HookIntoList AndAlso BindingManager.Count < parentRows.ActualRowsCount AndAlso parentRows.ActualRowsCount > 1 Then
            Return
        End If

        ' A mismatch between the manager's count and the row count means rows were added or
        ' removed outside the grid, so the collection is rebuilt and the grid repainted.
        If Not BindingManager Is Nothing AndAlso Not parentRows Is Nothing AndAlso Not parentRows.IsRowsDirty AndAlso BindingManager.Count <> parentRows.ActualRowsCount Then
            If parentRows.ParentRow Is Nothing OrElse parentRows.ParentRow.Expanded Then
                parentRows.DirtyRows()
            Else
                parentRows.DirtyRows()
            End If
            _layout.Grid.Invalidate()
        End If

        ' The data source's position drives the grid's temporary active row. When row
        ' synchronization is suspended, the lookup is done without syncing.
        If TypeOf Me.Layout.Grid Is UltraGrid AndAlso Not BindingManager Is Nothing AndAlso BindingManager.Position >= 0 Then
            If parentRows Is Nothing OrElse Not parentRows.IsRowsDirty Then
                Dim row As UltraGridRow = If(Not Me.Layout.Grid.RowSynchronizationSuspended, GetCurrentRow(False), GetCurrentRow(False, True))
                If Not row Is Nothing Then
                    Me.Layout.Grid.TempActiveRow = row
                End If
            End If
        End If
    End Sub

    Friend Function GetCurrentRow(ByVal ensureExpanded As Boolean) As UltraGridRow
        Return GetCurrentRow(ensureExpanded, False)
    End Function

    ''' <summary>
    ''' The root band reads the layout's rows at the manager's position. A child band first finds
    ''' its parent's current row recursively, optionally expands it, and then indexes that row's
    ''' child rows for this band. Returns Nothing if expansion is refused (Expanded stays False) or
    ''' the position is past the last row.
    ''' </summary>
    Friend Function GetCurrentRow(ByVal ensureExpanded As Boolean, ByVal dontSyncRows As Boolean) As UltraGridRow
        If _bindingManager Is Nothing Then
            Return Nothing
        End If

        Dim rowCount As Integer
        If _parentBand Is Nothing Then
            ' With dontSyncRows set, the _NoSync count is used so that reading the current row
            ' does not rebuild the rows collection.
            rowCount = If(Not dontSyncRows, _layout.Rows.ActualRowsCount, _layout.Rows.ActualRowsCount_NoSync)
            If _bindingManager.Position < rowCount Then
                Return _layout.Rows.GetRowWithListIndex(_bindingManager.Position, dontSyncRows)
            End If
            Return Nothing
        End If

        Dim parentRow As UltraGridRow = _parentBand.GetCurrentRow(ensureExpanded, dontSyncRows)
        If Not parentRow Is Nothing Then
            If ensureExpanded AndAlso Not parentRow.Expanded Then
                parentRow.Expanded = True
                If Not parentRow.Expanded Then
                    Return Nothing
                End If
            End If

            Dim childBand As UltraGridChildBand = parentRow.ChildBands(Me)
            If Not childBand Is Nothing AndAlso _bindingManager.Position >= 0 Then
                Dim childRowCount As Integer = If(Not dontSyncRows, childBand.TopLevelRows.ActualRowsCount, childBand.TopLevelRows.ActualRowsCount_NoSync)
                If _bindingManager.Position < childRowCount Then
                    Return childBand.TopLevelRows.GetRowWithListIndex(_bindingManager.Position, dontSyncRows)
                End If
            End If
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Removes exactly the delegate instances that WireDataSource added, including the ListChanged
    ''' handler on the binding list.
    ''' </summary>
    Friend Sub UnWireDataSource()
        If Not _bindingManager Is Nothing Then
            Dim manager As CurrencyManager = TryCast(BindingManager, CurrencyManager)
            RemoveHandler manager.CurrentChanged, currentChangedHandler
            RemoveHandler manager.PositionChanged, positionChangedHandler
            RemoveHandler manager.ItemChanged, itemChangedHandler
            RemoveHandler _bindingManager.Bindings.CollectionChanged, bindingsChangedHandler
            UnHookFromBindingList()
        End If
    End Sub

    Private Sub WireDataSource()
        If Not _bindingManager Is Nothing Then
            Dim manager As CurrencyManager = TryCast(BindingManager, CurrencyManager)
            AddHandler manager.CurrentChanged, currentChangedHandler
            AddHandler manager.PositionChanged, positionChangedHandler
            AddHandler manager.ItemChanged, itemChangedHandler
            AddHandler _bindingManager.Bindings.CollectionChanged, bindingsChangedHandler
            EnsureProperlyHookedIntoBindingListListChanged()
            ' Records the list now bound, so DataSource_ItemChanged can tell when the underlying
            ' list object is replaced.
            lastBoundList = List
        End If
    End Sub

    ''' <summary>
    ''' Places visible headers end to end from 0 and sets extent. Example: widths 80, 0 and 120 give
    ''' origins 0, 80 and 80 and a position of 200. The zero-width header is not counted as first or
    ''' last. Hidden headers get origin 0, row-layout headers take their cached rectangle's left,
    ''' and headers tied to an exclusive column scroll region are sized by that region. Finally the
    ''' view style places the band's origin relative to priorBand.
    ''' </summary>
    Friend Sub CalculateBandMetrics(ByVal priorBand As UltraGridBand)
        Dim position As Int32 = 0
        Dim width As Int32
        Dim isFirst As Boolean = True

        Me.Layout.ValidateSynchronizedColLists()

        synchronizationAdjustment = 0

        Dim exclusiveRegion As ColScrollRegion = Nothing
        Dim lastVisibleHeader As HeaderBase = Nothing
        Dim headers As HeadersCollection = OrderedHeaders
        Dim viewStyle As ViewStyleBase = Me.Layout.ViewStyleImpl

        If UseRowLayoutResolved Then
            ' The row layout cache must be current before CachedHeaderRect is read in the loop
            ' below.
            VerifyRowLayoutCache()
        End If

        For Each headerItem As HeaderBase In headers
            headerItem.InitSynchronization()
            If headerItem.Hidden Then
                headerItem.SetOrigin(0)
            ElseIf UseRowLayoutResolved Then
                headerItem.SetOrigin(headerItem.Column.RowLayoutColumnInfo.CachedHeaderRect.Left)
            Else
                exclusiveRegion = headerItem.ExclusiveColScrollRegion
                If Not exclusiveRegion Is Nothing Then
                    exclusiveRegion.AdjustExclusiveWidth(headerItem, viewStyle)
                Else
                    width = headerItem.Extent
                    headerItem.FirstItem = isFirst
                    headerItem.SetOrigin(position)
                    headerItem.LastItem = False
                    ' Only headers with positive width advance the position and can become the
                    ' last visible item.
                    If width > 0 Then
                        position += headerItem.Extent
                        isFirst = False
                        lastVisibleHeader = headerItem
                    End If
                End If
            End If
        Next

        If Not lastVisibleHeader Is Nothing Then
            lastVisibleHeader.LastItem = True
        End If

        ' Card view uses a nominal extent of 1 instead of summing header widths.
        If CardView Then
            extent = 1
        ElseIf UseRowLayoutResolved Then
            extent = GetExtentLayout()
        Else
            extent = position
        End If

        ' An empty band (extent 0) still gets room for the row selector as well as the pre-row
        ' area, so it never ends up with zero width.
        If extent < 1 Then
            extent += RowSelectorExtent + PreRowAreaExtent
        Else
            extent += PreRowAreaExtent
        End If

        ' A hidden row-layout band in the designer keeps its extent but skips the origin
        ' adjustment.
        If HiddenResolved AndAlso UseRowLayoutResolved AndAlso Not Me.Layout.Grid Is Nothing AndAlso Me.Layout.Grid.DesignMode Then
            Return
        End If

        viewStyle.AdjustBandOrigin(Me, priorBand, origin)
    End Sub

#Region "Row Filters Property"

    ' Incrementing and decrementing version number are necessary to make caching work.
    '
    Private rowFiltersVersion As Int32 = 0

    Private _columnFilters As ColumnFiltersCollection = Nothing

#End Region ' Row Filters Property

#Region "Summaries Property"

    Private _summaries As SummarySettingsCollection = Nothing

#End Region ' Summaries Property

    ''' <summary>
    ''' Compared by reference in DataSource_ItemChanged to detect a replaced list; WireDataSource
    ''' sets it.
    ''' </summary>
    Private lastBoundList As IList

#Region "SummaryFooterCaption"



    Private _summaryFooterCaption As String = Nothing

#End Region ' SummaryFooterCaption

#Region "UseRowLayout"

    Private _useRowLayout As Boolean = False

#End Region ' UseRowLayout

#Region "Row Layout"

#Region "LayoutManagers"
    Private gridBagRowLayoutManager As GridBagLayoutManager = Nothing
    Private gridBagHeaderLayoutManager As GridBagLayoutManager = Nothing
    ' This layout manager is only used as a helper.
    ' This is the one that is assigned to the various LayoutContainers 
    ' (Cells and Headers)
    ' When we need to layout the Grid, we set its Rows, Columns, and Constraints 
    ' collections to those of the one that we are currently using. 
    Private gridBagLayoutManagerHelper As GridBagLayoutManager = Nothing
    Private gridBagSummaryLayoutManager As GridBagLayoutManager = Nothing

#End Region

    Private rowLayoutCacheVersion As Int32 = 0
    ''' <summary>
    ''' Starts at -1 while rowLayoutCacheVersion starts at 0, so the two do not match before any
    ''' verification.
    ''' </summary>
    Private verifiedRowLayoutCacheVersion As Int32 = -1

    Private layoutItemDimensions As GridBagLayoutItemDimensionsCollection = Nothing
    Private layoutItemDimensionsHeaderArea As GridBagLayoutItemDimensionsCollection = Nothing
    Private layoutItemDimensionsCellArea As GridBagLayoutItemDimensionsCollection = Nothing
    Private preferredRowLayoutSize As Size = Size.Empty
    Private preferredHeaderLayoutSize As Size = Size.Empty
    Private preferredSummaryLayoutSize As Size = Size.Empty

    Private layoutOrderedVisibleColumnHeaders As HeadersCollection = Nothing
    Private layoutOrderedVisibleColumnHeadersVertical As HeadersCollection = Nothing

    Private _rowLayouts As RowLayoutsCollection = Nothing

    Private _rowLayoutLabelPosition As LabelPosition = LabelPosition.Default
    Private _rowLayoutLabelStyle As Infragistics.Win.UltraWinGrid.RowLayoutLabelStyle = Infragistics.Win.UltraWinGrid.RowLayoutLabelStyle.Separate

#End Region

#Region "LayoutContainers"

    Private inVerifyRowLayoutCache As Boolean = False
    Private dontVerifyRowLayoutCache As Boolean = False

    Private layoutContainerCellArea As LayoutContainerCellArea = Nothing
    Private layoutContainerHeaderArea As LayoutContainerHeaderArea = Nothing
    Private layoutContainerCardCellArea As LayoutContainerCardCellArea = Nothing
    Private layoutContainerCardLabelArea As LayoutContainerCardLabelArea = Nothing
    Private layoutContainerSummaryArea As LayoutContainerSummaryArea = Nothing
    Private layoutContainerCalcSize As LayoutContainerCalcSize = Nothing

#End Region

    ' Initialize the 'addedInBandsSerializer' variable to false.
    ' If/when the code in InitializeComponent() is run, then 'addedInBandsSerializer'
    ' is set True. When this variable is false, we can assume that we are not loading 
    ' with the InitializeComponent routine.
    '
    ' See also UltraGridBandSerializer.Deserialize() and
    ' UltraGridLayout.AddBand().
    '
    Friend addedInBandsSerializer As Boolean = False

    Private fixedHeadersCached() As HeaderBase = Nothing
    Private fixedHeadersVerifyVersion As Int32 = 0
    ''' <summary>
    ''' Starts at -1 against fixedHeadersVerifyVersion 0, so the cached fixed headers never match
    ''' the current version before the first verification.
    ''' </summary>
    Private verifiedFixedHeadersVersion As Int32 = -1

End Class 'UltraGridBand
