Imports System.Runtime.Serialization
Imports Infragistics.Win.UltraWinScrollBar
Imports Infragistics.Shared
Imports System.Drawing
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.ComponentModel.Design.Serialization
Imports System.Reflection
Imports System.Globalization

#Region "ColScrollRegion class"

''' <summary>
''' An object of this class represents a column scroll region.
''' </summary>
<Serializable()>
<TypeConverter(GetType(ColScrollRegion.ColScrollRegionTypeConverter))>
Public NotInheritable Class ColScrollRegion
    Inherits ScrollRegionBase
    Implements ISerializable

    ''' <summary>
    ''' Base step in pixels for column scroll lines and for drag auto-scroll.
    ''' </summary>
    Private Shared ReadOnly COL_LINE_SCROLL_DELTA As Integer = 10
    Friend Shared ReadOnly HORIZONTAL_SCROLLBAR_SMALL_CHANGE As Integer = 30

    ' Origin and extent are only cached for exclusive columns of a band.
    Private lastBandOrigin As Integer
    Private lastBandExtent As Integer

    Private visibleHeadersValue As VisibleHeadersCollection = Nothing
    Private priorHeader As HeaderBase = Nothing
    Private pivotItem As GridItemBase = Nothing
    Private pivotCell As UltraGridCell = Nothing
    ''' <summary>
    ''' One-band cache for GetBandExtent and GetBandOrigin. It is valid only while the exclusive
    ''' items are unchanged.
    ''' </summary>
    Private lastBand As UltraGridBand = Nothing
    Private destroyVisibleHeaders As Boolean = True
    Private overallWidthValue As Integer = 0
    Private positionValue As Integer = 0
    Private columnToScrollIntoView As UltraGridColumn = Nothing
    Private lastPivotItem As GridItemBase = Nothing
    ''' <summary>
    ''' Set once a drag that started on a fixed header has scrolled the non-fixed area.
    ''' SetPivotItem, SetPivotCell and InternalSetLastPivotItem clear it.
    ''' </summary>
    Friend fixedToNonFixedAreaBoundaryCrossed As Boolean = False

    ''' <summary>
    ''' ColScrollRegion constructor
    ''' </summary>
    ''' <param name="extent">Width of the newly created ColScrollRegion </param>
    <EditorBrowsable(EditorBrowsableState.Never), Browsable(False)>
    Public Sub New(ByVal extent As Integer)
        Me.Extent = extent
        Me.destroyVisibleHeaders = True
    End Sub

    Friend Sub New(ByVal colScrollRegions As ColScrollRegionsCollection)
        MyBase.New(colScrollRegions)
        Me.destroyVisibleHeaders = True
    End Sub

    Friend Sub SetDestroyVisibleHeaders()
        Me.SetDestroyVisibleHeaders(True)
    End Sub

    Friend Sub SetDestroyVisibleHeaders(ByVal destroy As Boolean)
        Me.SetDestroyVisibleHeaders(destroy, False)
    End Sub

    ' setScrollToBeginning indicates whether the Position should be reset to 0.
    Friend Sub SetDestroyVisibleHeaders(ByVal destroy As Boolean, ByVal setScrollToBeginning As Boolean)
        Me.SetDestroyVisibleHeaders(destroy, setScrollToBeginning, True)
    End Sub

    ''' <summary>
    ''' destroy marks the visible headers for rebuilding on the next RegenerateVisibleHeaders.
    ''' dirtyElement also dirties the grid element, and setScrollToBeginning sets the position
    ''' to 0 without a change notification.
    ''' </summary>
    Friend Sub SetDestroyVisibleHeaders(ByVal destroy As Boolean, ByVal setScrollToBeginning As Boolean, ByVal dirtyElement As Boolean)
        If dirtyElement AndAlso Me.Layout IsNot Nothing Then
            Me.Layout.DirtyGridElement(False)
        End If

        Me.destroyVisibleHeaders = destroy
        If setScrollToBeginning Then
            Me.positionValue = 0
        End If
    End Sub

    Private Sub ISerializable_GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
        ' Check context for serialization
        Dim categories As PropertyCategories = If(TypeOf context.Context Is PropertyCategories, CType(context.Context, PropertyCategories), PropertyCategories.All)

        If 0 = (categories And PropertyCategories.ColScrollRegions) Then
            Return
        End If

        Me.GetObjectData(info, context)
    End Sub

    Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.New(info, context)
    End Sub

    ''' <summary>
    ''' Copies settings only: width, origin, scrollbar, sizing mode and hidden. Position and
    ''' headers are not copied.
    ''' </summary>
    Friend Sub CopyState(ByVal target As ColScrollRegion, ByVal source As ColScrollRegion)
        target.Width = source.Width
        target.Origin = source.Origin
        target.Scrollbar = source.Scrollbar
        target.SizingMode = source.SizingMode
        target.Hidden = source.Hidden
    End Sub

    Friend Function Clone() As ColScrollRegion
        ' MemberwiseClone is a shallow copy. The clone starts with this region's field values,
        ' and then gets a visible headers collection of its own below.
        Dim regionClone As ColScrollRegion = CType(Me.MemberwiseClone(), ColScrollRegion)
        If regionClone Is Nothing Then
            Return Nothing
        End If

        ' This link back is what makes ScrollHeaders act on the clone and write its result to
        ' this region.
        regionClone.clonedFromRegion = Me
        regionClone.visibleHeadersValue = New VisibleHeadersCollection(Me)
        If regionClone.VisibleHeaders Is Nothing Then
            Return Nothing
        End If

        regionClone.extentLastResize = Me.extentLastResize
        regionClone.overallWidthValue = Me.overallWidthValue
        regionClone.tagValue = Me.Tag
        ' for visibleHeader collection (exclusiveItems & overallExtent)
        Me.lastBand = Nothing
        Me.lastBandExtent = 0
        Me.lastBandOrigin = 0
        Me.originCached = False

        ' These flags are cleared on this region, not on the clone. InternalScroll sets
        ' scrolling again right after cloning.
        Me.scrolling = False
        Me.regeneratedDuringScrolling = False

        ' The values already match after MemberwiseClone, so the Width setter sees no change
        ' and raises nothing.
        Me.CopyState(regionClone, Me)

        Return regionClone
    End Function

    Friend ReadOnly Property IsExclusive As Boolean
        Get
            Return Me.HasExclusiveItems
        End Get
    End Property

    ''' <summary>
    ''' Indicates the current scroll position. 
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Position As Integer
        Get
            Return Me.positionValue
        End Get
        Set(ByVal value As Integer)
            If value <> Me.positionValue Then
                Me.positionValue = value
                ' Clones change Position freely while a scroll is worked out; only the
                ' original raises change notifications.
                If Not Me.IsClone Then
                    Me.NotifyPropChange(PropertyIds.Position, Nothing)
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' If applicable contains the column scroll region from which this region was cloned
    ''' </summary>
    Friend Shadows ReadOnly Property ClonedFrom As ColScrollRegion
        Get
            Return CType(MyBase.ClonedFrom, ColScrollRegion)
        End Get
    End Property

    Friend ReadOnly Property OverallWidth As Integer
        Get
            Return Me.overallWidthValue
        End Get
    End Property

    ''' <summary>
    ''' Returns the column scroll region which has exclusive items and hence the overall width.
    ''' If this region does not have exclusive items, returns null.
    ''' </summary>
    Friend ReadOnly Property ExclusiveColScrollRegion As ColScrollRegion
        Get
            ' A clone answers for its original.
            If Me.IsClone Then
                Return Me.ClonedFrom.ExclusiveColScrollRegion
            End If

            Return If(Me.ExclusiveItems.Count > 0, Me, Nothing)
        End Get
    End Property

    Friend Function GetPivotItem() As GridItemBase
        Return pivotItem
    End Function

    Friend Sub SetPivotItem(ByVal gridItem As GridItemBase)
        pivotItem = gridItem
        ' The grid item is also kept for determining the fixed unscrollables.
        lastPivotItem = gridItem
        ' A new pivot starts a drag with the fixed-to-non-fixed boundary not yet crossed.
        Me.fixedToNonFixedAreaBoundaryCrossed = False
    End Sub

    Friend Overrides Sub SetOriginAndExtent(ByVal origin As Integer, ByVal extent As Integer)
        ' Only a width change requires rebuilding the visible headers; moving the region keeps
        ' them.
        Dim repopulateVisibleHeaders As Boolean = (Me.Extent <> extent)
        MyBase.SetOriginAndExtent(origin, extent)
        If repopulateVisibleHeaders Then
            Me.destroyVisibleHeaders = True
        End If
    End Sub

    Friend Sub SetPivotCell(ByVal newPivotCell As UltraGridCell)
        pivotCell = newPivotCell
        ' The cell is also kept for determining the fixed unscrollables.
        lastPivotItem = newPivotCell
        Me.fixedToNonFixedAreaBoundaryCrossed = False
    End Sub

    Friend Function GetPivotCell() As UltraGridCell
        Return pivotCell
    End Function

    ''' <summary>
    ''' Used to reset the width requirements of this region.
    ''' </summary>
    Public Sub ResetExclusiveWidth()
        ' Clearing priorHeader makes the next AdjustExclusiveWidth start a new band run.
        Me.priorHeader = Nothing
        Me.overallWidthValue = 0

        Me.lastBand = Nothing
        Me.lastBandExtent = 0
        Me.lastBandOrigin = 0
        Me.originCached = False

        ' Clear out the exclusive items because once they are scrolled back 
        ' into view, they are no longer exclusive.
        Me.ExclusiveItems.InternalClear()

        ' Clear out the existing visible headers so they don't get reused.
        If Me.visibleHeadersValue IsNot Nothing Then
            Me.visibleHeadersValue.InternalClear()
        End If

        Me.destroyVisibleHeaders = True
    End Sub

    ''' <summary>
    ''' Returns false, since the scrollbar of a ColScrollRegion is horizontal.
    ''' </summary>
    Protected Overrides ReadOnly Property IsVerticalScrollbar As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Exposes the headers visible in this column scroll region.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property VisibleHeaders As VisibleHeadersCollection
        Get
            If Me.visibleHeadersValue Is Nothing Then
                Me.visibleHeadersValue = New VisibleHeadersCollection(Me)
            End If

            Return Me.visibleHeadersValue
        End Get
    End Property

    Friend Sub OnHeaderPropChange(ByVal visibleHeader As VisibleHeader, ByVal propChange As PropChangeInfo)
        Dim vlistChanged As Boolean = False
        Dim needsInvalidate As Boolean = False
        Dim dirtyGridElement As Boolean = False

        If TypeOf propChange.PropId Is PropertyIds Then
            Select Case DirectCast(propChange.PropId, PropertyIds)
                ' Header changes that affect layout dirty the grid element. Header and value
                ' list changes also mark the synchronized column lists and the column region
                ' metrics dirty.
                Case PropertyIds.Columns, PropertyIds.Level, PropertyIds.Hidden, PropertyIds.Width
                    dirtyGridElement = True

                Case PropertyIds.Header
                    dirtyGridElement = True
                    vlistChanged = True

                Case PropertyIds.ValueList
                    If Me.Layout.Bands IsNot Nothing Then
                        Me.Layout.Bands.OnBaseFontChanged()
                    End If
                    vlistChanged = True
            End Select
        End If

        If vlistChanged Then
            Me.Layout.SynchronizedColListsDirty = True
            Me.Layout.GetColScrollRegions(False).DirtyMetrics()
        End If

        If dirtyGridElement Then
            Me.Layout.DirtyGridElement()
        End If

        If needsInvalidate Then
            Me.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Returns the bounding rectangle of this column scroll region.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overrides ReadOnly Property Rect As Rectangle
        Get
            Dim rectangle As Rectangle = Me.Layout.DataArea

            ' The data area's top and height with this region's horizontal span: an origin of
            ' 300 and an extent of 200 give x 300 to 500.
            rectangle.Width = Me.Extent
            rectangle.Offset(Me.Origin - rectangle.Left, 0)
            Return rectangle
        End Get
    End Property

    Friend Sub AdjustExclusiveWidth(ByVal header As HeaderBase, ByVal viewStyle As ViewStyleBase)
        Dim headerExtent As Integer = header.Extent
        ' FirstItem marks a header with width that starts a new run of its band; zero-width
        ' headers are never first.
        header.FirstItem = (headerExtent <> 0) AndAlso (Me.priorHeader Is Nothing OrElse header.Band IsNot Me.priorHeader.Band)

        viewStyle.AdjustExclusiveMetrics(Me, header, Me.priorHeader)

        ' Zero-width headers neither become priorHeader nor widen the region.
        If headerExtent > 0 Then
            ' Only the latest header of a band run keeps LastItem.
            If (Me.priorHeader IsNot Nothing) AndAlso (header.Band Is Me.priorHeader.Band) Then
                Me.priorHeader.LastItem = False
            End If

            header.LastItem = True
            Me.priorHeader = header

            Me.UpdateExclusiveWidth(header)
        End If

        ' Clears the band metrics cache because the exclusive items change here.
        Me.lastBand = Nothing
        Try
            ' The header may already be in the collection, in which case the add throws.
            Me.ExclusiveItems.InternalAdd(header)
        Catch ex As Exception
        End Try
    End Sub

    Friend Sub InitializeFrom(ByVal csr As ColScrollRegion)
        Me.CopyState(Me, csr)
        ' Tag is copied only when it is set.
        If csr.ShouldSerializeTag() Then
            Me.tagValue = csr.Tag
        End If
    End Sub

    Friend Sub UpdateExclusiveWidth(ByVal header As HeaderBase)
        Dim headerExtent As Integer = header.Origin + header.Extent
        ' The overall width is the right edge of the rightmost header seen. A header at 300
        ' that is 120 wide raises it to at least 420.
        Me.overallWidthValue = Math.Max(Me.overallWidthValue, headerExtent)
    End Sub

    Friend Sub UpdateExclusiveWidthWithCardBand(ByVal band As UltraGridBand)
        ' Only child bands in card view widen the region; a root card band returns at the next
        ' check.
        If band Is Nothing OrElse Not band.CardView Then
            Return
        End If

        If band.ParentBand Is Nothing Then
            Return
        End If

        Dim headerExtent As Integer

        If Me.Layout.ViewStyleImpl.HasMultiRowTiers Then
            Dim bandParentOrigin As Integer = Me.GetBandOrigin(band.ParentBand)
            Dim bandParentExtent As Integer = Me.GetBandExtent(band.ParentBand)
            ' In a multi-tier view the card area begins after the parent band's right edge, as
            ' measured for this region, plus the band's pre-row area. A parent origin of 0, a
            ' parent extent of 300, a required card area width of 200 and a 10-pixel pre-row
            ' area give 510.
            headerExtent = bandParentOrigin + bandParentExtent + band.CalculateRequiredCardAreaWidth(1) + band.PreRowAreaExtent
        Else
            headerExtent = band.GetOrigin() + band.CalculateRequiredCardAreaWidth(1)
        End If

        ' The overall width only ever grows here.
        Me.overallWidthValue = Math.Max(Me.overallWidthValue, headerExtent)
    End Sub

    Friend Sub RegenerateVisibleHeaders()
        ' Prevent re-entrancy.
        If Me.regenerating Then
            Return
        End If

        If Me.destroyVisibleHeaders Then
            ' Cleared before rebuilding. If the rebuild throws, the flag stays cleared and the
            ' headers are not rebuilt again until something marks them.
            Me.destroyVisibleHeaders = False
            Dim repositionScrollbar As Boolean = False

            Try
                Me.regenerating = True

                ' The overall width is not part of the dirtied metrics and hence
                ' wouldn't be regenerated. Hence check here.
                If Not Me.HasExclusiveItems Then
                    Me.overallWidthValue = Me.Layout.GetOverallExtent(Me)
                End If

                ' Must follow the overall width update, since ResetScrollInfo does nothing
                ' while that width is 0.
                Me.ResetScrollInfo()

                repositionScrollbar = Me.Layout.ViewStyleImpl.RecreateHeaderList(Me)

                If repositionScrollbar Then
                    Me.PositionScrollbar(True)
                End If

                Me.regenerating = False
            Catch ex As Exception
                Me.regenerating = False

                Throw
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Returns 'true' if any values differ from default.
    ''' </summary>
    ''' <returns>True if any property differs from its default value.</returns>
    Public Overrides Function ShouldSerialize() As Boolean
        Return MyBase.ShouldSerialize()
    End Function

    ''' <summary>
    ''' Resets this object to its default values
    ''' </summary>
    Public Overrides Sub Reset()
        MyBase.Reset()
    End Sub

    ''' <summary>
    ''' Used to determine the current height of any child ColScrollRegion within an specified parent RowScrollRegion.
    ''' </summary>
    ''' <param name="rsr">The parent rowscroll region.</param>
    ''' <returns>The total rendered height of the column scroll region.</returns>
    Public Function GetClientHeight(ByVal rsr As RowScrollRegion) As Integer
        ' rsr can be null meaning the active row scroll region
        Dim activeRowScrollRegion As RowScrollRegion = Nothing
        activeRowScrollRegion = Me.Layout.ValidateRowRegionParam(rsr)

        Dim clientHeight As Integer = Me.Height

        If Me.WillScrollbarBeShown() Then
            clientHeight -= SystemInformation.HorizontalScrollBarHeight
        End If

        ' A particular row and col scroll region combination may no longer be visible.
        If clientHeight < 0 Then
            clientHeight = 0
        End If

        Return clientHeight
    End Function

    ''' <summary>
    ''' Used to determine the current width of any child RowScrollRegion within an specified parent ColScrollRegion.
    ''' </summary>
    ''' <param name="rsr">The parent rowscroll region.</param>
    ''' <returns>The total rendered width of the row scroll region.</returns>
    Public Function GetClientWidth(ByVal rsr As RowScrollRegion) As Integer
        ' A clone reports its original's client width.
        If Me.IsClone Then
            Return Me.ClonedFrom.GetClientWidth(rsr)
        End If

        If rsr Is Nothing Then
            rsr = Me.Layout.Grid.ActiveRowScrollRegion
        End If

        If rsr Is Nothing Then
            ' Thrown when no row region is given and the grid has no active one.
            Throw New InvalidOperationException(SR.GetString("LE_InvalidOperationException_46"))
        End If

        Dim clientWidth As Integer = Me.ClippedExtent

        ' Subtract the vertical scroll bar of the last visible region.
        If Me.IsLastVisibleRegion AndAlso rsr.WillScrollbarBeShown() Then
            clientWidth -= SystemInformation.VerticalScrollBarWidth
        End If

        ' A particular row and col scroll region combination may no longer be visible.
        If clientWidth < 0 Then
            clientWidth = 0
        End If

        Return clientWidth
    End Function

    ''' <summary>
    ''' Determines the height of this column scroll region.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property Height As Integer
        Get
            ' Consider the clipping area of the data area so that column headers
            ' don't extend below their parent column scroll region.
            Dim clipRect As Rectangle = Me.Layout.Grid.ClientRectangle
            ' Don't verify the element while scrolling or when cloned, because the
            ' element belongs to the original region.
            Dim gridElement As UIElement = Me.Layout.GetUIElement(Not scrolling AndAlso Not Me.IsClone)
            Dim dataArea As DataAreaUIElement = Nothing
            If gridElement IsNot Nothing Then
                dataArea = DirectCast(gridElement.GetDescendant(GetType(DataAreaUIElement)), DataAreaUIElement)
                If dataArea IsNot Nothing Then
                    clipRect = Rectangle.Intersect(clipRect, dataArea.RectInsideBorders)
                End If
            End If
            Dim clippedHeight As Integer = clipRect.Height

            ' Can become negative so validate.
            Return Math.Max(0, clippedHeight)
        End Get
    End Property

    ''' <summary>
    ''' Determines the width of this column scroll region.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Width As Integer
        Get
            Return Me.Extent
        End Get
        Set(ByVal value As Integer)
            If value <> Me.Extent Then
                Me.Extent = value

                If Me.Layout IsNot Nothing Then
                    Me.Layout.DirtyGridElement(True)
                End If

                Me.NotifyPropChange(PropertyIds.Width, Nothing)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns the left of the column scroll region.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property Left As Integer
        Get
            Return Me.Origin
        End Get
    End Property

    ''' <summary>
    ''' Returns the range of this column scroll region.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property Range As Integer
        Get
            Dim overall As Integer

            ' The overall width may not be regenerated, hence check again.
            If Me.ExclusiveItems.Count < 1 Then
                overall = Me.Layout.GetOverallExtent(Me)
            Else
                overall = Me.OverallWidth
            End If

            ' The vertical scrollbar takes width only from the last visible region.
            Dim delta As Integer = If(Me.IsLastVisibleRegion AndAlso Me.Layout.RowScrollRegions.AreScrollbarsVisible(True), SystemInformation.VerticalScrollBarWidth, 0)

            ' Equals the largest scroll position: an overall width of 1200, an extent of 500
            ' and a 17-pixel row scrollbar give 1200 - 483 = 717.
            Dim rangeValue As Integer = overall - (Me.Extent - delta)
            ' Return at least 0.
            Return Math.Max(0, rangeValue)
        End Get
    End Property

    ''' <summary>
    ''' Retrieves the specific user interface portion of the layout that is being shown in the specified row.
    ''' </summary>
    ''' <param name="rsr">The parent row scroll region.</param>
    ''' <returns>A RowColRegionIntersectionUIElement object.</returns>
    Public Function GetUIElement(ByVal rsr As RowScrollRegion) As RowColRegionIntersectionUIElement
        ' Don't verify the element while scrolling or when cloned, because the
        ' element belongs to the original region.
        Dim gridElement As UIElement = Me.Layout.GetUIElement(Not scrolling AndAlso Not Me.IsClone)

        Dim activeRowScrollRegion As RowScrollRegion = Nothing
        activeRowScrollRegion = Me.Layout.ValidateRowRegionParam(rsr)

        ' Matches the intersection element for the given or active row scroll region together
        ' with this region.
        Dim conditionParameters As Object() = New Object() {activeRowScrollRegion, Me}
        Dim retVal As RowColRegionIntersectionUIElement = DirectCast(gridElement.GetDescendant(GetType(RowColRegionIntersectionUIElement), conditionParameters), RowColRegionIntersectionUIElement)

        Return retVal
    End Function

    ''' <summary>
    ''' Scrolls through the column scroll region.
    ''' </summary>
    ''' <param name="action">Specifies the scrolling action to perform on the column scroll region</param>
    Public Sub Scroll(ByVal action As ColScrollAction)
        ' A clone can't be scrolled through this method.
        If Me.IsClone Then
            Throw New InvalidOperationException(SR.GetString("LE_InvalidOperationException_47"))
        End If

        Dim st As ScrollEventType = ScrollEventType.SmallDecrement
        Select Case action
            Case ColScrollAction.LineLeft
                st = ScrollEventType.SmallDecrement
            Case ColScrollAction.LineRight
                st = ScrollEventType.SmallIncrement
            Case ColScrollAction.PageLeft
                st = ScrollEventType.LargeDecrement
            Case ColScrollAction.PageRight
                st = ScrollEventType.LargeIncrement
            Case ColScrollAction.Left
                st = ScrollEventType.First
            Case ColScrollAction.Right
                st = ScrollEventType.Last
            Case Else
                Throw New InvalidEnumArgumentException(SR.GetString("LE_ArgumentException_48"))
        End Select
        Me.OnScroll(Me.ScrollBarInfo, st)
        ' Each call counts as a finished scroll.
        Me.lastScrollType = ScrollEventType.EndScroll
    End Sub

    ''' <summary>
    ''' Scrolls a cell into view.
    ''' </summary>
    ''' <param name="cell">The cell to scroll into view.</param>
    ''' <param name="rowScrollRegion">The parent row scroll region</param>
    Public Sub ScrollCellIntoView(ByVal cell As UltraGridCell, ByVal rowScrollRegion As RowScrollRegion)
        Me.ScrollCellIntoView(cell, rowScrollRegion, False)
    End Sub

    ''' <summary>
    ''' Scrolls a cell into view.
    ''' </summary>
    ''' <param name="cell">The cell to scroll into view.</param>
    ''' <param name="rowScrollRegion">The parent row scroll region</param>
    ''' <param name="leftAlign">Specifies if the current header is aligned to the left or right.</param>
    Public Sub ScrollCellIntoView(ByVal cell As UltraGridCell, ByVal rowScrollRegion As RowScrollRegion, ByVal leftAlign As Boolean)
        If cell.Layout IsNot Me.Layout Then
            Throw New InvalidOperationException(SR.GetString("LE_InvalidOperationException_49"))
        End If

        If Not cell.InternalHidden Then
            Dim activeRowScrollRegion As RowScrollRegion = Nothing
            activeRowScrollRegion = Me.Layout.ValidateRowRegionParam(rowScrollRegion)

            ' Scroll the cell's row into view.
            activeRowScrollRegion.ScrollRowIntoView(cell.Row)

            ' Scroll the cell's column into view.
            Me.ScrollColIntoView(cell.Column, leftAlign)
        End If
    End Sub

    ''' <summary>
    ''' Scrolls a column into view.
    ''' </summary>
    ''' <param name="column">The column to scroll into view.</param>
    Public Sub ScrollColIntoView(ByVal column As UltraGridColumn)
        Me.ScrollColIntoView(column, False)
    End Sub

    ''' <summary>
    ''' Scrolls a column into view.
    ''' </summary>
    ''' <param name="column">The column to scroll into view.</param>
    ''' <param name="leftAlign">Left aligns the column so it is not partially visible.</param>
    Public Sub ScrollColIntoView(ByVal column As UltraGridColumn, ByVal leftAlign As Boolean)
        ' During InitializeLayout the column header positions are out of sync, so
        ' a left aligned scroll is delayed until after the layout initialization.
        If Me.Layout.Grid.InInitializeLayout AndAlso AllowColSizing.Synchronized = column.Band.AllowColSizingResolved Then
            ' Only left-aligned scrolls are deferred: the column is stored and the layout's
            ' ScrollColIntoViewPending flag is set. Other scrolls go ahead at once.
            If leftAlign Then
                Me.columnToScrollIntoView = column
                Me.Layout.ScrollColIntoViewPending = True
                Return
            End If
        End If

        Me.ScrollHeaderIntoView(column.Header, leftAlign)
    End Sub

    ''' <summary>
    ''' Scrolls a group into view.
    ''' </summary>
    ''' <param name="group">The group to scroll into view.</param>
    Public Sub ScrollGroupIntoView(ByVal group As UltraGridGroup)
        Me.ScrollGroupIntoView(group, False)
    End Sub

    ''' <summary>
    ''' Scrolls a group into view.
    ''' </summary>
    ''' <param name="group">The group to scroll into view.</param>
    ''' <param name="leftAlign">Left aligns the group so it is not partially visible.</param>
    Public Sub ScrollGroupIntoView(ByVal group As UltraGridGroup, ByVal leftAlign As Boolean)
        Me.ScrollHeaderIntoView(group.Header, leftAlign)
    End Sub

    Friend ReadOnly Property SafeExtent As Integer
        Get
            ' An extent of 0 first has the layout fetch its UI element, and then the extent is
            ' read again.
            If Me.Extent = 0 Then
                Me.Layout.GetUIElement(False, True)
            End If

            Return Me.Extent
        End Get
    End Property

    ' Returns the extent clipped to the visible data area (i.e. excluding unwanted
    ' areas to the right of the data area side border).
    Friend ReadOnly Property ClippedExtent As Integer
        Get
            ' Make sure the grid ui element is up to date.
            Dim ext As Integer = Me.SafeExtent

            If ext > 0 AndAlso Me.Layout.IsDisplayLayout Then
                Dim elem As UIElement = Me.Layout.GetUIElement(False)
                If elem IsNot Nothing Then
                    elem = elem.GetDescendant(GetType(DataAreaUIElement))

                    ' The element is null when shutting down.
                    If elem IsNot Nothing Then
                        Dim clipRect As Rectangle = elem.RectInsideBorders
                        ' If the extent is larger than the remaining amount of the data area
                        ' element, then clip it.
                        If ext > clipRect.Right - Me.SafeOrigin Then
                            ext = clipRect.Right - Me.Origin
                        End If
                    Else
                        ext = 0
                    End If
                End If
            End If

            If ext < 0 Then
                ext = 0
            End If

            Return ext
        End Get
    End Property

    Friend ReadOnly Property SafeOrigin As Integer
        Get
            If Me.Extent = 0 Then
                Me.Layout.GetUIElement(False, True)
            End If

            Return Me.Origin
        End Get
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), MergableProperty(False)>
    Public ReadOnly Property Index As Integer
        Get
            If Me.collectionValue Is Nothing Then
                Return -1
            End If

            Return CType(Me.collectionValue, ColScrollRegionsCollection).IndexOf(Me)
        End Get
    End Property

#Region "ResetScrollInfos"

    ''' <summary>
    ''' Resets scrollBarinfo values.
    ''' </summary>
    Protected Overrides Sub ResetScrollInfo()
        ' With no overall width yet there is nothing to scroll, and the scrollbar is left as
        ' it is.
        If Me.overallWidthValue = 0 Then
            Return
        End If

        If Not Me.scrollbarRectSet Then
            Return
        End If

        Dim minScrollBarValue As Integer = 0

        If Me.ExclusiveItems.Count < 1 Then
            Me.overallWidthValue = Me.Layout.GetOverallExtent(Me)
        End If

        Dim scrollbarWidth As Integer = If(Me.IsLastVisibleRegion AndAlso Me.Layout.RowScrollRegions.AreScrollbarsVisible(True), SystemInformation.VerticalScrollBarWidth, 0)

        Dim scrollExtent As Integer = Me.Extent - scrollbarWidth

        ' The large change is 90% of the visible width, so a page step keeps about a tenth of
        ' the previous view on screen.
        scrollExtent = CInt(Fix(scrollExtent * 0.9F))

        Dim largeChangeScrollbarInfo As Integer = Math.Max(1, scrollExtent)
        Dim newScrollBarValue As Integer = Math.Max(0, Math.Min(Me.Position, Me.overallWidthValue - largeChangeScrollbarInfo))

        ' Take an extent of 500, a 17-pixel vertical scrollbar and an overall width of 1200.
        ' scrollExtent is 434 (483 * 0.9, truncated) and Maximum is 434 + 717 - 1 = 1150. The
        ' largest position is then 1 + 1150 - 434 = 717, which is the overall width minus the
        ' visible width.
        Dim maximumScrollbarInfo As Integer = Math.Max(newScrollBarValue, (scrollExtent + (Me.overallWidthValue - (Me.Extent - scrollbarWidth)) - 1))
        ' Reset the position if it's out of range.
        If newScrollBarValue > 0 AndAlso newScrollBarValue > 1 + maximumScrollbarInfo - largeChangeScrollbarInfo Then
            newScrollBarValue = Math.Max(minScrollBarValue, 1 + maximumScrollbarInfo - largeChangeScrollbarInfo)
            Me.destroyVisibleHeaders = True
        End If

        ' A clone only tracks the clamped position; it never sets scrollbar values.
        If Me.IsClone Then
            Me.positionValue = newScrollBarValue
            Return
        End If

        ' No point in doing this if the grid is disabled.
        If Not Me.Layout.Grid.Enabled Then
            Return
        End If

        Me.ScrollBarInfo.Minimum = minScrollBarValue
        Me.ScrollBarInfo.Maximum = maximumScrollbarInfo
        Me.ScrollBarInfo.LargeChange = largeChangeScrollbarInfo

        If Me.Layout IsNot Nothing Then
            ' A line step never exceeds a page step.
            Me.scrollBarInfoValue.SmallChange = Math.Min(largeChangeScrollbarInfo, If(Me.Layout IsNot Nothing, Me.Layout.ColumnScrollbarSmallChange, HORIZONTAL_SCROLLBAR_SMALL_CHANGE))
        End If

        Me.positionValue = newScrollBarValue
        Me.ScrollBarInfo.Value = Me.positionValue
    End Sub

#End Region ' ResetScrollInfos

    ''' <summary>
    ''' Scrolls a header into view.
    ''' </summary>
    ''' <param name="header">The header to scroll into view.</param>
    ''' <param name="leftAlign">Specifies if the current header is aligned to the left or right.</param>
    Public Sub ScrollHeaderIntoView(ByVal header As HeaderBase, ByVal leftAlign As Boolean)
        ' Return if the header's hidden.
        If header.Hidden Then
            Return
        End If

        If header.Band.CardView Then
            Return
        End If

        ' An exclusive header can only be scrolled in the column region it is visible in.
        If header.ExclusiveColScrollRegion IsNot Nothing AndAlso Me IsNot header.ExclusiveColScrollRegion Then
            Throw New InvalidOperationException(SR.GetString("LE_InvalidOperationException_50"))
        End If

        ' There is no need to scroll a fixed header into view.
        If header.Band.IsHeaderFixed(Me, header) Then
            ' Don't return if using the multitier header model and the
            ' header is in a child band.
            If header.Band.Layout.ViewStyleImpl.HasMultiRowTiers AndAlso (header.Band.ParentBand IsNot Nothing) Then
                ' Scroll the header into view, which also scrolls the
                ' corresponding parent band header into view.
            Else
                Return
            End If
        End If

        Dim regionRect As Rectangle

        ' Get this region's rectangle.
        regionRect = New Rectangle(0, 0, 0, 0)
        Me.GetRegionRect(regionRect, Me.Layout.Grid.ActiveRowScrollRegion)

        ' Narrows the area to the client width, so the part under the row region's vertical
        ' scrollbar doesn't count as visible.
        Dim clientRight As Integer = regionRect.Left + Me.GetClientWidth(Me.Layout.Grid.ActiveRowScrollRegion)
        If clientRight < regionRect.Right Then
            regionRect.Width = clientRight - regionRect.Left
        End If

        ' Get the header's extent excluding the pre-row area.
        Dim headerRect As Rectangle = regionRect

        Dim hdrOrigin As Integer = 0
        Dim hdrExtent As Integer = 0
        header.GetDimensions(PositionDimensions.InsidePreRowSelectors, DimOriginBase.Relative, hdrOrigin, hdrExtent, Me)

        ' GetDimensions gives an origin relative to the region; adding Origin makes it
        ' comparable with regionRect.
        hdrOrigin += Me.Origin
        headerRect.X = hdrOrigin
        headerRect.Width = hdrExtent

        ' If the header isn't aligned to the left, then check if the header
        ' is in view or not. If it is then return.
        If Not leftAlign Then
            Dim intRect As Rectangle = Rectangle.Intersect(headerRect, regionRect)

            ' Only a header lying fully inside the region counts as in view.
            If Not intRect.IsEmpty AndAlso intRect.Equals(headerRect) Then
                ' If the header is in view and right of the fixed headers area,
                ' there is no need to scroll it into view.
                If header.Band.UseFixedHeadersResolved(Me) Then
                    Dim fixedHeadersAreaRight As Integer = header.Band.GetFixedHeadersAreaRight(Me)

                    If headerRect.X > fixedHeadersAreaRight Then
                        Return
                    End If
                Else
                    Return
                End If
            End If
        End If

        ' If the headers are fixed, then factor them in when scrolling.
        If header.Band.UseFixedHeadersResolved(Me) Then
            Me.InternalScroll(ScrollEventType.EndScroll, 0, headerRect, leftAlign, True, header)
        Else
            Me.InternalScroll(ScrollEventType.EndScroll, 0, headerRect, leftAlign)
        End If
    End Sub

    ''' <summary>
    ''' Scrolls a row into view.
    ''' </summary>
    ''' <param name="row">The row to scroll into view.</param>
    Public Sub ScrollRowIntoView(ByVal row As UltraGridRow)
        Me.ScrollRowIntoView(row, Me.Layout.ActiveRowScrollRegion)
    End Sub

    ''' <summary>
    ''' Scrolls a row into view.
    ''' </summary>
    ''' <param name="row">The row to scroll into view.</param>
    ''' <param name="rsr">The row scroll region to scroll the row into view.</param>
    Public Sub ScrollRowIntoView(ByVal row As UltraGridRow, ByVal rsr As RowScrollRegion)
        Dim activeScrollRect As Rectangle = rsr.Rect
        Dim regionRect As Rectangle = activeScrollRect

        ' First check if a header is visible in the column region
        ' for this row. If one is found, use it to get the metrics.
        Dim header As HeaderBase = Nothing

        If Me.ExclusiveItems.Count > 0 Then
            ' If the region has exclusives, then look for the row's band
            ' within this region because exclusives are visible only here.
            Dim enumerator As HeadersCollection.HeaderEnumerator = Me.ExclusiveItems.GetEnumerator()

            While enumerator.MoveNext()
                Dim ch As HeaderBase = enumerator.Current

                If Not ch.Hidden AndAlso ch.Band Is row.Band AndAlso ch.GetFirstVisibleCol(True) IsNot Nothing Then
                    header = ch
                    Exit While
                End If
            End While
        Else
            Dim orderedHeaders As HeadersCollection = row.Band.OrderedHeaders

            If orderedHeaders IsNot Nothing Then
                Dim enumerator As HeadersCollection.HeaderEnumerator = orderedHeaders.GetEnumerator()

                While enumerator.MoveNext()
                    Dim ch As HeaderBase = enumerator.Current

                    ' Without exclusive items, the first visible header of the band that isn't
                    ' exclusive to another region is used.
                    If Not ch.Hidden AndAlso ch.ExclusiveColScrollRegion Is Nothing AndAlso ch.GetFirstVisibleCol(True) IsNot Nothing Then
                        header = ch
                        Exit While
                    End If
                End While
            End If
        End If

        ' If none of this band's columns are visible in the col region
        ' then return because there is nothing to scroll into view.
        If header Is Nothing Then
            Return
        End If

        Dim firstVisibleCol As UltraGridColumn = header.GetFirstVisibleCol(True)
        If firstVisibleCol Is Nothing Then
            Return
        End If

        Dim lastVisibleCol As UltraGridColumn = firstVisibleCol.Band.Header.GetRelatedVisibleCol(firstVisibleCol, NavigateType.Last, True)
        If lastVisibleCol Is Nothing Then
            lastVisibleCol = firstVisibleCol
        End If

        ' The span runs from the band's first to its last visible column.
        regionRect.X = firstVisibleCol.Header.OverallOrigin - Me.Position
        regionRect.Width = lastVisibleCol.Header.OverallOrigin + lastVisibleCol.Extent - Me.Position - regionRect.X

        Dim intersectionRect As Rectangle = Rectangle.Intersect(regionRect, activeScrollRect)

        If Not intersectionRect.IsEmpty AndAlso Object.Equals(intersectionRect, regionRect) Then
            Return
        End If

        ' Use InternalScroll so the scroll events get fired.
        Me.InternalScroll(ScrollEventType.EndScroll, 0, regionRect)
    End Sub

    Friend Overrides Function OnScroll(ByVal scrollBar As Infragistics.Win.UltraWinScrollBar.ScrollBarInfo, ByVal scrollType As ScrollEventType, ByVal exitEditMode As Boolean, ByVal invalidateRegion As Boolean) As Boolean
        ' Exit the edit mode (commit the changes) before scrolling. If the
        ' editor doesn't exit edit mode, cancel the scroll operation.
        If Me.Layout.ActiveCell IsNot Nothing AndAlso Me.Layout.ActiveCell.IsInEditMode Then
            If exitEditMode Then
                Me.Layout.ActiveCell.ExitEditMode()
                If Me.Layout.ActiveCell IsNot Nothing AndAlso Me.Layout.ActiveCell.IsInEditMode Then
                    scrollBar.CancelScroll(True)
                    Return False
                End If
            End If
        End If

        ' The line step passed on is always COL_LINE_SCROLL_DELTA. When exitEditMode is False,
        ' a cell in edit mode stays in it and the scroll goes ahead.
        Return Me.InternalScroll(scrollType, COL_LINE_SCROLL_DELTA)
    End Function

    Friend Function InternalScroll(ByVal scrollType As ScrollEventType, ByVal lineDelta As Integer) As Boolean
        Return Me.InternalScroll(scrollType, lineDelta, New Rectangle(0, 0, 0, 0))
    End Function

    Friend Function InternalScroll(ByVal scrollType As ScrollEventType, ByVal lineDelta As Integer, ByVal scrollIntoViewRect As Rectangle) As Boolean
        Return Me.InternalScroll(scrollType, lineDelta, scrollIntoViewRect, False)
    End Function

    Friend Function InternalScroll(ByVal scrollType As ScrollEventType, ByVal lineDelta As Integer, ByVal scrollIntoViewRect As Rectangle, ByVal leftAlign As Boolean) As Boolean
        Return Me.InternalScroll(scrollType, lineDelta, scrollIntoViewRect, leftAlign, False, Nothing)
    End Function

    ' takeIntoAccountFixedHeaders and headerBeingScrolled determine if the origins of the
    ' fixed and non-fixed headers have to be taken into account when scrolling a header into view.
    Friend Function InternalScroll(ByVal scrollType As ScrollEventType, ByVal lineDelta As Integer, ByVal scrollIntoViewRect As Rectangle, ByVal leftAlign As Boolean, ByVal takeIntoAccountFixedHeaders As Boolean, ByVal headerBeingScrolled As HeaderBase) As Boolean
        Dim grid As UltraGrid = TryCast(Me.Layout.Grid, UltraGrid)
        ' A scroll started from inside a BeforeColRegionScroll handler sets this flag on the
        ' region. ScrollHeaders on the outer clone reads it through ClonedFrom and then
        ' dirties the grid element.
        If grid IsNot Nothing AndAlso grid.EventManager IsNot Nothing AndAlso grid.EventManager.InProgress(GridEventIds.BeforeColRegionScroll) Then
            Me.dirtyGridElement = True
        End If

        ' Compared after ScrollHeaders to tell whether anything moved. An unchanged position
        ' skips the repaint and AfterColRegionScroll.
        Dim origPosition As Integer = Me.Position

        ' The scroll is worked out on a clone, so BeforeColRegionScroll handlers see the
        ' proposed position and headers while this region still shows the old ones.
        ' ScrollHeaders copies the result back only if the event is not cancelled.
        Dim colScrollRegionClone As ColScrollRegion = Me.Clone()
        If colScrollRegionClone Is Nothing Then
            ' Return if clone fails
            Return False
        End If

        Me.regeneratedDuringScrolling = False
        Me.scrolling = True
        Dim gridControl As Control = If(Me.Layout IsNot Nothing AndAlso Me.Layout.Grid IsNot Nothing, Me.Layout.Grid.ControlForGridDisplay, Nothing)
        ' Control.Update paints any pending invalidations now, so the pixels the scroll later
        ' moves are current ones.
        If gridControl IsNot Nothing AndAlso gridControl.Created Then
            gridControl.Update()
        End If

        colScrollRegionClone.ScrollHeaders(scrollType, lineDelta, scrollIntoViewRect, leftAlign, takeIntoAccountFixedHeaders, headerBeingScrolled)

        Me.scrolling = False
        Me.regeneratedDuringScrolling = False

        ' Nothing moved: the target was already in view, the position was at its limit, or the
        ' event was cancelled.
        If origPosition = Me.Position Then
            Me.lastScrollType = scrollType
            Return False
        End If

        ' Re-clamps the scrollbar to the position the clone wrote back.
        Me.ResetScrollInfo()

        Dim updating As Boolean = Me.Layout IsNot Nothing AndAlso Me.Layout.Grid IsNot Nothing AndAlso Me.Layout.Grid.IsUpdating

        If Not updating Then
            If gridControl IsNot Nothing Then
                If gridControl.Created Then
                    gridControl.Update()
                End If
            End If
        End If

        If gridControl IsNot Nothing AndAlso gridControl.Created Then
            Dim ctl As Control = Me.Layout.Grid.ControlForGridDisplay

            ' The entire col region rect including the 
            ' several row regions and respective scrollbars.
            Dim invalRect As Rectangle = New Rectangle(0, 0, 0, 0)
            Me.GetRegionRect(invalRect, Nothing, False, True)

            ' Invalidate the area occupied by the row scrollbars
            ' if this is the last visible region.
            If Me.Layout.ColScrollRegions IsNot Nothing AndAlso Me.Layout.RowScrollRegions IsNot Nothing AndAlso Me.IsLastVisibleRegion Then
                Dim vScrollBarRect As Rectangle = invalRect
                vScrollBarRect.X = invalRect.Right - SystemInformation.VerticalScrollBarWidth

                ' A row region that shows its vertical scrollbar narrows invalRect, so that
                ' scrollbar is neither scrolled nor repainted. A row region without one gets
                ' that strip repainted.
                For Each rsr As RowScrollRegion In Me.Layout.RowScrollRegions
                    If rsr.WillScrollbarBeShown() Then
                        invalRect.Width = vScrollBarRect.Left - invalRect.Left
                    Else
                        ' Invalidate the vertical scroll bar
                        ' for the right-most visible col region
                        vScrollBarRect.Y = rsr.Origin
                        vScrollBarRect.Height = rsr.Extent

                        ' Don't invalidate in update mode as that would result in
                        ' the control being painted out of order.
                        If Not updating Then
                            ctl.Invalidate(vScrollBarRect, False)
                        End If
                    End If
                Next
            End If

            ' The distance scrolled.
            Dim smoothDelta As Integer = origPosition - Me.Position
            Dim invalidationRect As Rectangle = invalRect

            If smoothDelta < 0 Then
                invalidationRect.X -= smoothDelta
                invalidationRect.Width += smoothDelta
            Else
                invalidationRect.Width -= smoothDelta
            End If

            invalidationRect = Rectangle.Intersect(invalidationRect, invalRect)

            ' Pixels are moved only when nothing has to stay put while the rest scrolls. Fixed
            ' headers, a background that can't scroll, or cards in view force a full repaint
            ' instead.
            If Not Me.Layout.UseFixedHeaders AndAlso Me.Layout.IsBackgroundScrollable(False) AndAlso Not invalidationRect.IsEmpty AndAlso Not Me.Layout.RowScrollRegions.AreCardsInView Then
                ' Adjust the invalidation rectangle taking into account
                ' the direction of the scroll.
                Dim scrollArea As Rectangle = invalidationRect
                Dim invalidationArea As Rectangle = invalidationRect

                ' scrollArea is where the kept pixels land, and invalidationArea is the strip
                ' they uncover. With invalRect spanning 0 to 500 and smoothDelta -60, the area
                ' 60..500 lands at 0..440 and 440..500 is repainted. With +60, 0..440 lands at
                ' 60..500 and 0..60 is repainted.
                scrollArea.Offset(smoothDelta, 0)

                If smoothDelta < 0 Then
                    Dim pointX As Integer = invalidationArea.X
                    invalidationArea.X = scrollArea.Right
                    invalidationArea.Width -= invalidationArea.X - pointX
                Else
                    invalidationArea.Width = (scrollArea.Left - invalidationArea.Left)
                End If

                scrollArea = Rectangle.Intersect(scrollArea, invalRect)

                ' if the scroll area is visible, perform the scroll operation 
                If Not scrollArea.IsEmpty Then
                    invalidationArea = Rectangle.Intersect(invalidationArea, invalRect)
                    ' Kept in step with the pixels moved. It is reset to SCROLL_ORIGIN_BASE
                    ' whenever the whole area is repainted instead.
                    Me.cachedScrollOriginValue -= smoothDelta

                    Dim clipRect As Rectangle = Rectangle.Empty

                    If Not updating Then
                        ctl.Update()

                        ' Scroll through the grid so that embedded controls get scrolled too.
                        Dim gridBase As UltraGridBase = TryCast(ctl, UltraGridBase)
                        If gridBase IsNot Nothing Then
                            gridBase.InternalScrollControl(smoothDelta, 0, invalRect, scrollArea, clipRect, False, True, True, 0)
                        Else
                            DrawUtility.ScrollControl(ctl, smoothDelta, 0, invalRect, scrollArea, clipRect, False, True, True, 0)
                        End If

                        ctl.Invalidate(invalidationArea, False)
                    End If
                Else
                    ' if the scroll area is not visible, invalidate the complete area
                    Me.cachedScrollOriginValue = ScrollRegionBase.SCROLL_ORIGIN_BASE
                    If Not updating Then
                        ctl.Invalidate(invalRect, False)
                    End If
                End If
            Else
                ' Invalidate the complete area
                Me.cachedScrollOriginValue = ScrollRegionBase.SCROLL_ORIGIN_BASE
                If Not updating Then
                    ctl.Invalidate(invalRect, False)
                End If
            End If

            ' Dirty the data area's child elements so they get repositioned.
            Dim dataArea As UIElement = CType(Me.Layout.UIElement, UIElement).GetDescendant(GetType(DataAreaUIElement))
            If dataArea IsNot Nothing Then
                dataArea.DirtyChildElements(False)
            End If

            If Not updating Then
                ' ScrollingColumns is true only during this synchronous paint.
                Me.Layout.ScrollingColumns = True
                ctl.Update()
                Me.Layout.ScrollingColumns = False
            End If

            Dim cellInEditMode As UltraGridCell = Me.Layout.CellInEditMode
            ' Reposition the text box control.
            If cellInEditMode IsNot Nothing Then
                Try
                    cellInEditMode.RepositionTextBoxCtl()
                Catch ex As Exception
                End Try
            End If
        End If

        Me.lastScrollType = scrollType

        If grid IsNot Nothing Then
            ' Fired only when the position changed; the early return above skips it.
            grid.FireEvent(GridEventIds.AfterColRegionScroll, New ColScrollRegionEventArgs(Me))
        End If

        Return True
    End Function

    ' takeIntoAccountFixedHeaders and headerBeingScrolled determine if the origins of the
    ' fixed and non-fixed headers have to be taken into account when scrolling a header into view.
    Friend Sub ScrollHeaders(ByVal scrollType As ScrollEventType, ByVal lineDelta As Integer, ByVal scrollIntoViewRect As Rectangle, ByVal leftAlign As Boolean, ByVal takeIntoAccountFixedHeaders As Boolean, ByVal headerBeingScrolled As HeaderBase)
        ' Only a cloned region performs the scroll.
        If Me.ClonedFrom Is Nothing Then
            Return
        End If

        ' If the scrollIntoViewRect param is not empty then scroll it into view
        If Not scrollIntoViewRect.IsEmpty Then
            Dim regionRect As Rectangle = New Rectangle(0, 0, 0, 0)
            Dim delta As Integer = 0
            Me.GetRegionRect(regionRect, Me.Layout.Grid.ActiveRowScrollRegion, Not scrollIntoViewRect.IsEmpty, False)

            ' Exclude the fixed headers area from the visible area.
            If takeIntoAccountFixedHeaders AndAlso headerBeingScrolled IsNot Nothing AndAlso headerBeingScrolled.Band.UseFixedHeadersResolved(Me) Then
                Dim fixedHeadersOrigin As Integer = 0
                If headerBeingScrolled.Band.Layout.ViewStyleImpl.HasMultiRowTiers Then
                    If Not headerBeingScrolled.Band.IsHeaderFixed(Me, headerBeingScrolled) Then
                        ' A non-fixed header in a multi-tier view is offset by the pre-row area,
                        ' the row selectors and the fixed headers of its band and all parent bands.
                        Dim band As UltraGridBand = headerBeingScrolled.Band
                        While band IsNot Nothing
                            fixedHeadersOrigin += band.PreRowAreaExtent + band.RowSelectorExtent + band.GetFixedHeadersExtent(Me)
                            band = band.ParentBand
                        End While
                    End If
                Else
                    fixedHeadersOrigin = headerBeingScrolled.Band.GetOrigin(BandOrigin.RowCellArea) + headerBeingScrolled.Band.GetFixedHeadersExtent(Me)
                End If

                regionRect.X += fixedHeadersOrigin
                regionRect.Width -= fixedHeadersOrigin
            End If

            Dim clientRight As Integer = regionRect.Left + Me.GetClientWidth(Me.Layout.Grid.ActiveRowScrollRegion)
            If clientRight < regionRect.Right Then
                regionRect.Width = clientRight - regionRect.Left
            End If

            ' leftAlign puts the rectangle's left edge at the region's left edge, scrolling in
            ' either direction. Otherwise the region scrolls just enough to show the right
            ' edge, but the left edge wins when the rectangle is wider than the region. With
            ' the region at 0..400 and the rectangle at 50..600, delta becomes 200 and is then
            ' cut back to 50.
            If leftAlign Then
                delta = scrollIntoViewRect.Left - regionRect.Left
            Else
                If scrollIntoViewRect.Right > regionRect.Right Then
                    delta = scrollIntoViewRect.Right - regionRect.Right
                End If

                If scrollIntoViewRect.Left < regionRect.Left + delta Then
                    delta = scrollIntoViewRect.Left - regionRect.Left
                End If
            End If

            ' Clamped to 0..Range, so a rectangle near either end can stay partly out of view.
            Me.Position = Math.Max(0, Me.Position + delta)

            Dim maxPosition As Integer = Me.Range
            Me.Position = Math.Min(Me.Position, maxPosition)
        Else
            ' The highest reachable position. With Maximum 1150 and LargeChange 434 this is
            ' 717, the overall width minus the visible width.
            Dim largeDecrementPositon As Integer = 1 + Me.ScrollBarInfo.Maximum - Me.ScrollBarInfo.LargeChange
            Select Case scrollType
                Case ScrollEventType.SmallDecrement
                    Me.Position = Math.Max(0, Me.Position - Me.ScrollBarInfo.SmallChange)
                Case ScrollEventType.SmallIncrement
                    Me.Position = Math.Min(largeDecrementPositon, Me.Position + Me.ScrollBarInfo.SmallChange)
                Case ScrollEventType.LargeDecrement
                    Me.Position = Math.Max(0, Me.Position - Me.ScrollBarInfo.LargeChange)
                Case ScrollEventType.LargeIncrement
                    Me.Position = Math.Min(largeDecrementPositon, Me.Position + Me.ScrollBarInfo.LargeChange)
                Case ScrollEventType.First
                    Me.Position = 0
                Case ScrollEventType.Last
                    Me.Position = largeDecrementPositon
                Case ScrollEventType.ThumbTrack, ScrollEventType.ThumbPosition
                    Me.Position = Me.ScrollBarInfo.Value
                ' EndScroll without a rectangle is only a notification and leaves the clone
                ' unchanged.
                Case ScrollEventType.EndScroll
                    Return
            End Select
        End If

        Me.ResetScrollInfo()

        If Me.ClonedFrom.Position = Me.Position Then
            Me.ClonedFrom.lastScrollType = scrollType
        End If

        ' Headers are rebuilt for the new position before BeforeColRegionScroll, so handlers
        ' can read the clone's VisibleHeaders.
        Me.destroyVisibleHeaders = True
        Me.RegenerateVisibleHeaders()

        ' Give user control of scrolling with the BeforeColRegionScroll event
        Dim grid As UltraGridBase = Me.Layout.Grid

        If grid IsNot Nothing Then
            ' A handler may change the clone's Position; the headers are rebuilt again below
            ' if it did.
            Dim originalPosition As Integer = Me.Position
            Dim e As BeforeColRegionScrollEventArgs = New BeforeColRegionScrollEventArgs(Me, Me.ClonedFrom)

            grid.FireBeforeColRegionScroll(e)

            Dim cancel As Boolean = e.Cancel

            ' Dirty the grid element in any case, since the clone might have been dirtied.
            If Me.ClonedFrom.dirtyGridElement Then
                Me.Layout.DirtyGridElement()
                Me.dirtyGridElement = False
            End If

            ' Cancelling returns before the write-back, so the original keeps its position,
            ' width and headers.
            If cancel Then
                Return
            End If

            ' When the original was flagged as regenerated during the scroll, the clone's
            ' headers are rebuilt whatever the position.
            If Me.ClonedFrom.regeneratedDuringScrolling Then
                Me.SetDestroyVisibleHeaders(True)
                Me.RegenerateVisibleHeaders()
            ElseIf originalPosition <> Me.Position Then
                Me.RegenerateVisibleHeaders()
            End If
        End If

        ' Re-apply the position property.
        Me.ClonedFrom.positionValue = Me.Position

        ' Along with the position, which is written straight to the field above so no Position
        ' change notification is raised, the overall width and the rebuilt header collection
        ' become the original's.
        Me.ClonedFrom.overallWidthValue = Me.overallWidthValue
        Me.ClonedFrom.visibleHeadersValue = Me.visibleHeadersValue
    End Sub

    ''' <summary>
    ''' This function should fill up the regionRect with the visible rect of the ColScrollRegion excluding any scrollbars or the row selector area
    ''' </summary>
    ''' <param name="regionRect">Receives the visible rectangle of the region.</param>
    Private Sub GetRegionRect(ByRef regionRect As Rectangle)
        Me.GetRegionRect(regionRect, Nothing, True, False)
    End Sub

    Private Sub GetRegionRect(ByRef regionRect As Rectangle, ByVal rsr As RowScrollRegion)
        Me.GetRegionRect(regionRect, rsr, True, False)
    End Sub

    Private Sub GetRegionRect(ByRef regionRect As Rectangle, ByVal rsr As RowScrollRegion, ByVal clipToParent As Boolean)
        Me.GetRegionRect(regionRect, rsr, clipToParent, False)
    End Sub

    Private Sub GetRegionRect(ByRef region As Rectangle, ByVal rowRegion As RowScrollRegion, ByVal clipToParent As Boolean, ByVal clipToDataArea As Boolean)
        Dim dataAreaRect As Rectangle = New Rectangle(0, 0, 0, 0)
        Dim dataArea As UIElement = Nothing

        Dim gridElement As UIElement = Me.Layout.UIElement

        If gridElement IsNot Nothing Then
            dataArea = gridElement.GetDescendant(GetType(DataAreaUIElement))

            If dataArea IsNot Nothing Then
                dataAreaRect = dataArea.RectInsideBorders
            End If
        End If

        ' The vertical span comes from the given row region, else from the data area, else
        ' from the span of all visible row regions.
        If rowRegion IsNot Nothing Then
            region.Y = rowRegion.Origin
            region.Height = rowRegion.Extent
        Else
            If dataArea IsNot Nothing Then
                region = dataArea.Rect
            Else
                ' get the first visible region (they should all have the origin)
                region.Y = Me.Layout.RowScrollRegions.GetNextVisibleRegion(Nothing, False).Origin

                Dim lastVisibleRowRegion As RowScrollRegion = CType(Me.Layout.RowScrollRegions.LastVisibleRegion, RowScrollRegion)
                region.Height = lastVisibleRowRegion.Origin + lastVisibleRowRegion.Extent - region.Y
            End If
        End If

        region.X = Me.Origin
        region.Width = Me.Extent

        If clipToDataArea AndAlso dataArea IsNot Nothing Then
            region = Rectangle.Intersect(region, dataAreaRect)
        End If

        ' Only the given row region's scrollbar is subtracted; with no row region, none is.
        If rowRegion IsNot Nothing AndAlso rowRegion.WillScrollbarBeShown() Then
            region.Width -= SystemInformation.VerticalScrollBarWidth
        End If

        If Me.WillScrollbarBeShown() Then
            region.Height -= SystemInformation.HorizontalScrollBarHeight
        End If

        If clipToParent Then
            Me.Layout.ClipToParent(region, True)
        End If
    End Sub

    ''' <summary>
    ''' Compares the extent with the last time
    ''' </summary>
    Friend Overrides Sub CheckIfSizeChanged()
        Dim grid As UltraGrid = TryCast(Me.Layout.Grid, UltraGrid)
        If grid Is Nothing Then
            Return
        End If

        ' Decide the event firing here, or else the recursion would fire it twice.
        If grid.IsEventInProgress(GridEventIds.AfterColRegionSize) Then
            ' Makes the outer call dirty the grid element after its event, so the size change
            ' seen here gets checked again.
            Me.eventInterrupted = True
            Return
        End If

        ' No size event fires before the first draw, for a hidden grid or for a hidden region.
        ' extentLastResize is left unchanged then, so the next check compares against the last
        ' reported size.
        If Not CType(grid, Control).Visible OrElse Me.Hidden OrElse grid.FirstDraw Then
            Return
        End If

        ' The extent may be clipped, so use the clipped extent.
        Dim newExtent As Integer = Me.ClippedExtent

        ' Compared with the clipped extent last reported. The stored value is updated before
        ' the event fires, so a handler that triggers another check sees no change.
        If newExtent <> Me.extentLastResize Then
            ' Then fire the event
            Me.extentLastResize = newExtent

            Dim args As ColScrollRegionEventArgs = New ColScrollRegionEventArgs(Me)
            grid.FireEvent(GridEventIds.AfterColRegionSize, args)

            If Me.eventInterrupted Then
                Me.Layout.DirtyGridElement(False, True)
            End If
        End If
    End Sub

    Friend Function GetBandOrigin(ByVal band As UltraGridBand) As Integer
        ' Shortcircuit
        If Not Me.HasExclusiveItems Then
            ' Without exclusive items, or without multi-row tiers, the band's own origin
            ' applies.
            Return band.GetOrigin()
        End If

        Dim viewStyle As ViewStyleBase = Me.Layout.ViewStyleImpl

        If Not viewStyle.HasMultiRowTiers Then
            Return band.GetOrigin()
        End If

        ' GetBandExtent fills lastBandOrigin and originCached for the band.
        If Me.lastBand IsNot band Then
            Me.GetBandExtent(band)
        End If

        ' This is the band origin, not the origin of the band's row/cell area.
        If Me.originCached Then
            Return Me.lastBandOrigin
        ElseIf band.ParentBand IsNot Nothing Then
            ' A band with no visible exclusive header here starts where its parent band ends;
            ' the root band starts at 0.
            Return Me.GetBandOrigin(band.ParentBand) + Me.GetBandExtent(band.ParentBand)
        Else
            Return 0
        End If
    End Function

    Friend Function GetBandExtent(ByVal band As UltraGridBand) As Integer
        ' Shortcircuit
        If Not Me.HasExclusiveItems Then
            Return band.GetExtent()
        End If

        ' Caches one band at a time. Anything that changes the exclusive items sets lastBand
        ' to Nothing so the next call recomputes.
        If Me.lastBand Is band Then
            Return Me.lastBandExtent
        End If

        Me.lastBand = band
        ' Starts from the band's pre-row area and row selectors, then adds each visible
        ' exclusive header of the band minus its own row selector part. A 20-pixel pre-row
        ' area, 15-pixel row selectors and headers of 100 and 80 with no row selectors give
        ' 215.
        Me.lastBandExtent = band.PreRowAreaExtent + band.RowSelectorExtent
        Me.lastBandOrigin = 0
        Me.originCached = False

        For i As Integer = 0 To Me.ExclusiveItems.Count - 1
            Dim h As HeaderBase = Me.ExclusiveItems(i)
            If Not h.Hidden AndAlso h.Band Is band Then
                If Not Me.originCached Then
                    Me.originCached = True

                    ' The band's origin, not the origin of the band's row/cell area.
                    Me.lastBandOrigin = h.OverallOrigin - h.Band.PreRowAreaExtent
                End If
                Me.lastBandExtent += h.Extent - h.RowSelectorExtent
            End If
        Next

        Return Me.lastBandExtent
    End Function

    ''' <summary>
    ''' Used to split a column scroll region into two. Two scroll regions theoretically reside in the same space in the band -- the one that will now be the left 
    ''' column region of the split ones and the right col region of the split ones. Header width can be different (because they represent different column regions)
    ''' </summary>
    ''' <returns>Newly created ColScrollRegion object</returns>
    Public Function Split() As ColScrollRegion
        Return Me.Split(0)
    End Function

    ''' <summary>
    ''' Used to split a column scroll region into two. Two scroll regions theoretically reside in the same space in the band -- the one that will now be the left 
    ''' column region of the split ones and the right col region of the split ones. Header width can be different (because they represent different column regions)
    ''' </summary>
    ''' <param name="extent">Extent of the newly created scroll region. The origin of this region is set to its previous origin plus the 
    ''' extent of the newly created column scroll region plus the splitter bar width.</param>
    ''' <returns>Newly created ColScrollRegion object</returns>
    Public Function Split(ByVal extent As Integer) As ColScrollRegion
        Dim grid As UltraGrid = TryCast(Me.Layout.Grid, UltraGrid)
        If grid Is Nothing Then
            Throw New NotSupportedException(SR.GetString("LE_NotSupportedException_51"))
        End If

        If Global.Infragistics.Win.UltraWinGrid.SizingMode.Fixed = Me.SizingMode Then
            Throw New NotSupportedException(SR.GetString("LE_NotSupportedException_52"))
        End If

        If Me.ClonedFrom IsNot Nothing Then
            Throw New ArgumentException(SR.GetString("LE_ArgumentException_53"))
        End If

        If extent < 0 Then
            Throw New ArgumentOutOfRangeException(SR.GetString("LE_ArgumentOutOfRangeException_54"))
        End If

        ' Check to see if we can add one more ColScrollRegion
        ' to the current layout.
        If Me.Layout.MaxColScrollRegions > 0 AndAlso Me.Layout.ColScrollRegions.Count >= Me.Layout.MaxColScrollRegions Then
            Throw New InvalidOperationException(SR.GetString("LE_InvalidOperationException_55"))
        End If

        ' Get current width of the col region.
        Me.Layout.GetUIElement(True, True)
        Dim currentWidth As Integer = Me.ClippedExtent

        Dim extent1 As Integer = extent
        Dim extent2 As Integer = Me.Layout.SplitterBarWidth

        ' A positive extent must leave room for the splitter bar.
        If 0 < extent AndAlso currentWidth < (extent1 + extent2) Then
            Throw New InvalidOperationException(SR.GetString("LE_InvalidOperationException_56"))
        End If

        ' Determine extent of the two column scroll regions.
        If extent1 <= 0 OrElse currentWidth - extent1 <= extent2 Then
            ' Without a usable extent, split the width in half.
            Dim totalWidth As Integer = currentWidth
            currentWidth = (currentWidth - extent2) \ 2
            extent1 = totalWidth - (currentWidth + extent2)
        ElseIf extent1 < currentWidth Then
            ' The new region gets the given extent and this region the remaining area.
            currentWidth -= extent1 + extent2
        Else
            Throw New InvalidOperationException(SR.GetString("LE_InvalidOperationException_56"))
        End If

        If currentWidth <= 0 OrElse extent1 <= 0 Then
            Throw New InvalidOperationException(SR.GetString("LE_InvalidOperationException_57"))
        End If

        ' Get the index of the existing region.
        Dim regionIndex As Integer = Me.Index

        ' Create the new col scroll region.
        Dim newColRegion As ColScrollRegion = New ColScrollRegion(CType(Me.collectionValue, ColScrollRegionsCollection))
        ' The new region takes this region's old origin, so it becomes the left part of the
        ' split.
        newColRegion.SetOriginAndExtent(Me.Origin, extent1)

        If Me.Layout.Grid IsNot Nothing Then
            Dim e As BeforeColRegionSplitEventArgs = New BeforeColRegionSplitEventArgs(Me, newColRegion)
            grid.FireEvent(GridEventIds.BeforeColRegionSplit, e)

            ' Cancelling leaves this region untouched, and the new region is never inserted.
            If e.Cancel Then
                Return Nothing
            End If
        End If

        ' Set the existing region's origin and extent.
        Me.SetOriginAndExtent(Me.Origin + extent1 + extent2, currentWidth)

        ' Inserted at this region's old index, ahead of it, matching its place on the left.
        ' The extent change above has already marked this region's headers for rebuilding.
        Me.Layout.ColScrollRegions.InternalInsert(newColRegion, regionIndex)

        Me.Layout.DirtyGridElement()
        Me.NotifyPropChange(PropertyIds.Width)

        Return newColRegion
    End Function

    Friend ReadOnly Property HorizontalAdjustment As Integer
        Get
            ' Adding this to a header's overall origin gives its screen x. An origin of 20 and
            ' a position of 150 put an overall origin of 400 at 270.
            Return Me.Origin - Me.Position
        End Get
    End Property

    Friend Overrides Function WillScrollbarBeShown(ByVal assumeRowScrollbarsVisible As Boolean) As Boolean
        ' If there are no bands then there's no need for a scrollbar
        ' because there would be no column headers.
        If Me.Layout.AutoFitColumns OrElse Me.Layout.Bands.Count < 1 Then
            Return False
        End If

        ' In card view there isn't any need for a column scroll region scrollbar.
        If Me.Layout.Bands(0).CardView Then
            Return False
        End If

        Select Case Me.ScrollbarResolved
            Case Global.Infragistics.Win.UltraWinGrid.Scrollbar.Show
                Return True

            Case Global.Infragistics.Win.UltraWinGrid.Scrollbar.ShowIfNeeded
                Dim vertScrollBarWidth As Integer = SystemInformation.VerticalScrollBarWidth
                Dim clipedWidth As Integer = 0

                Dim overall As Integer
                If Me.ExclusiveItems.Count < 1 Then
                    overall = Me.Layout.GetOverallExtent(Me)
                Else
                    overall = Me.OverallWidth
                End If

                ' The row scrollbar's width is reserved only when the overall width would
                ' overflow even without it. Take an extent of 500 and a 17-pixel row scrollbar
                ' with an overall width of 490. In the last visible region with row scrollbars
                ' visible, the bar shows (490 > 483); otherwise it stays hidden (490 <= 500).
                If overall > Me.Extent - vertScrollBarWidth Then
                    If Me.IsLastVisibleRegion AndAlso (assumeRowScrollbarsVisible OrElse Me.Layout.RowScrollRegions.AreScrollbarsVisible(True)) Then
                        clipedWidth = vertScrollBarWidth
                    End If
                End If

                Return (overall > Me.Extent - clipedWidth)

            Case Global.Infragistics.Win.UltraWinGrid.Scrollbar.Hide
                Return False

            Case Else
                ' Any other setting shows the scrollbar.
                Return True
        End Select
    End Function

    Friend Overrides Sub PositionScrollbar(ByVal resetScrollInfo As Boolean)
        ' don't call PositionScrollbar if the thumb is being dragged
        ' by the user
        If Me.scrollBarInfoValue IsNot Nothing AndAlso Me.scrollBarInfoValue.IsThumbInDrag Then
            Return
        End If

        If Not Me.scrollbarRectSet Then
            Return
        End If

        ' A clone never positions a scrollbar itself; the call goes to its original.
        If Me.IsClone Then
            Me.ClonedFrom.PositionScrollbar(resetScrollInfo)
            Return
        End If

        Me.scrollbarPositionDirty = False
        Dim scrollbarVisible As Boolean = Not Me.Hidden AndAlso Me.WillScrollbarBeShown(True)

        Me.ShowScrollbar(scrollbarVisible, resetScrollInfo)
    End Sub

    Friend Sub AdjustWidthDuringColSynch(ByVal headerParam As HeaderBase, ByVal adjustment As Integer)
        Dim header As HeaderBase, priorHeader As HeaderBase = Nothing

        Dim viewStyle As ViewStyleBase = Me.Layout.ViewStyleImpl

        ' Reapplies the exclusive metrics to the visible exclusive headers in order, each
        ' against the previous visible one.
        For i As Integer = 0 To Me.ExclusiveItems.Count - 1
            header = Me.ExclusiveItems(i)

            If Not header.Hidden Then
                viewStyle.AdjustExclusiveMetrics(Me, header, priorHeader)
                priorHeader = header
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns the visible header of lastGridItem's band whose screen span holds point.X.
    ''' Failing that, it returns a nearby header chosen relative to the pivot item's header, or
    ''' Nothing.
    ''' </summary>
    Friend Function GetNearestSameBandHeader(ByVal point As Point, ByVal lastGridItem As GridItemBase) As VisibleHeader
        Dim result As Rectangle = New Rectangle(0, 0, 0, 0)
        Me.GetRegionRect(result)

        Dim band As UltraGridBand = lastGridItem.Band
        Dim itemType As Type = lastGridItem.GetType()

        Dim higher As HeaderBase = Nothing, higherNonGroup As HeaderBase = Nothing
        Dim lowerHigherColumn As UltraGridColumn = Nothing, lowerHigherNonGroupColumn As UltraGridColumn = Nothing
        Dim higherGroup As UltraGridGroup = Nothing, higherNonGroupGroup As UltraGridGroup = Nothing

        If Me.pivotItem IsNot Nothing Then
            If GetType(GroupHeader) Is itemType AndAlso lastGridItem.GetType() Is GetType(GroupHeader) Then
                higherNonGroupGroup = DirectCast(lastGridItem, GroupHeader).Group
                If DirectCast(Me.pivotItem, GroupHeader).IsGroup Then
                    higherGroup = DirectCast(Me.pivotItem, GroupHeader).Group
                End If
            ElseIf GetType(ColumnHeader) Is itemType AndAlso lastGridItem.GetType() Is GetType(ColumnHeader) Then
                lowerHigherNonGroupColumn = DirectCast(lastGridItem, ColumnHeader).Column
                If Not DirectCast(Me.pivotItem, ColumnHeader).IsGroup Then
                    lowerHigherColumn = DirectCast(Me.pivotItem, ColumnHeader).Column
                End If
            ElseIf GetType(UltraGridCell) Is itemType Then
                lowerHigherNonGroupColumn = lastGridItem.GetColumn()
                lowerHigherColumn = Me.pivotItem.GetColumn()
            End If
        End If

        If lowerHigherColumn IsNot Nothing Then
            higherGroup = lowerHigherColumn.Group
        End If

        If lowerHigherNonGroupColumn IsNot Nothing Then
            higherNonGroupGroup = lowerHigherNonGroupColumn.Group
        End If

        ' higher is the pivot's header, or its group's header when the pivot column belongs to
        ' a group. higherNonGroup is the same for lastGridItem.
        If higherGroup IsNot Nothing Then
            higher = higherGroup.Header
        ElseIf lowerHigherColumn IsNot Nothing Then
            higher = lowerHigherColumn.Header
        End If

        If higherNonGroupGroup IsNot Nothing Then
            higherNonGroup = higherNonGroupGroup.Header
        ElseIf lowerHigherNonGroupColumn IsNot Nothing Then
            higherNonGroup = lowerHigherNonGroupColumn.Header
        End If

        ' The higher header must belong to the same band.
        If higher IsNot Nothing AndAlso higher.Band IsNot lastGridItem.Band Then
            higher = Nothing
        End If

        ' Also take into account the fixed headers, since the non-fixed headers
        ' overlap the fixed headers when they're scrolled.
        Dim higherOrigin As Integer = 0, higherEndOrigin As Integer = 0
        If higher IsNot Nothing Then
            higherOrigin = higher.OverallOrigin + Me.Origin - Me.Position
            If higher.Band.UseFixedHeadersResolved(Me) Then
                If higher.Band.IsHeaderFixed(Me, higher) Then
                    higherOrigin += higher.Band.GetFixedHeaders_OriginDelta(Me)
                Else
                    ' A non-fixed pivot header lying partly under the fixed area is treated as
                    ' starting at the fixed area's right edge.
                    Dim lowerNonFixedOriginRestriction As Integer = Me.Origin + band.GetFixedHeadersAreaRight(Me)
                    If higherOrigin < lowerNonFixedOriginRestriction Then
                        higherOrigin = lowerNonFixedOriginRestriction
                    End If
                End If
            End If
            higherEndOrigin = higherOrigin + higher.Extent
        End If

        Dim firstMatchingSameBand As VisibleHeader = Nothing
        Dim lastMatchingSameBand As VisibleHeader = Nothing

        Dim currentOrigin As Integer = 0
        Dim currentEndOrigin As Integer = 0

        ' Search from the beginning unless the point lies right of the higher header,
        ' in which case search from the end.
        Dim goingForward As Boolean = point.X <= higherOrigin OrElse higher Is Nothing
        Dim isPivotFixedHeader As Boolean = False
        Dim inLowerFixedArea As Boolean = False

        Dim nonFixedAreaOrigin As Integer = 0

        Dim useFixedHeaders As Boolean = band.UseFixedHeadersResolved(Me)

        Dim lowestMatchHeader As VisibleHeader = Nothing

        If useFixedHeaders Then
            Dim fixedHeadersPivotItem As HeaderBase = TryCast(Me.lastPivotItem, HeaderBase)
            If fixedHeadersPivotItem Is Nothing AndAlso Me.pivotCell IsNot Nothing Then
                fixedHeadersPivotItem = Me.pivotCell.Column.Header
            End If

            isPivotFixedHeader = If(fixedHeadersPivotItem IsNot Nothing, band.IsHeaderFixed(Me, fixedHeadersPivotItem), False)

            nonFixedAreaOrigin = Me.Origin + band.GetFixedHeadersAreaRight(Me)
            inLowerFixedArea = band.AreNonFixedHeadersScrolledUnderneathFixedHeaders(Me)
        End If

        ' Walks all visible headers forwards or backwards, skipping hidden ones and other
        ' bands.
        For i As Integer = If(goingForward, 0, Me.VisibleHeaders.Count - 1) To If(goingForward, Me.VisibleHeaders.Count - 1, 0) Step If(goingForward, 1, -1)
            Dim item As VisibleHeader = Me.VisibleHeaders(i)

            ' If the header is not hidden and it belongs to the same band
            If Not item.Header.Hidden AndAlso item.Header.Band Is band Then
                currentOrigin = item.Header.OverallOrigin + Me.Origin - Me.Position
                currentEndOrigin = currentOrigin + item.Header.Extent

                If useFixedHeaders Then
                    Dim isHeaderFixed As Boolean = band.IsHeaderFixed(Me, item.Header)

                    If isHeaderFixed Then
                        Dim deltaToOrigin As Integer = band.GetFixedHeaders_OriginDelta(Me)
                        currentOrigin += deltaToOrigin
                        currentEndOrigin += deltaToOrigin
                    End If

                    ' Skip non-fixed headers hidden underneath the fixed area.
                    If Not isHeaderFixed AndAlso currentEndOrigin < nonFixedAreaOrigin Then
                        Continue For
                    End If

                    ' With a non-fixed pivot and the point over the fixed area, the leftmost
                    ' non-fixed header starting right of the fixed area is kept as a fallback.
                    If Not isPivotFixedHeader AndAlso currentOrigin >= nonFixedAreaOrigin AndAlso point.X < nonFixedAreaOrigin Then
                        If Not goingForward OrElse lowestMatchHeader Is Nothing Then
                            lowestMatchHeader = item
                        End If
                    End If

                    ' Once a fixed pivot has crossed into the non-fixed area, the rightmost
                    ' non-fixed header starting left of the point is kept as a fallback.
                    If isPivotFixedHeader AndAlso currentOrigin >= nonFixedAreaOrigin AndAlso point.X > currentOrigin AndAlso Me.fixedToNonFixedAreaBoundaryCrossed Then
                        If goingForward OrElse lowestMatchHeader Is Nothing Then
                            lowestMatchHeader = item
                        End If
                    End If

                    ' Before the boundary is crossed, a fixed pivot can't reach non-fixed
                    ' headers under the fixed area. A non-fixed pivot can't reach fixed
                    ' headers while non-fixed ones are scrolled underneath.
                    If (isPivotFixedHeader AndAlso Not isHeaderFixed AndAlso inLowerFixedArea AndAlso Not Me.fixedToNonFixedAreaBoundaryCrossed) OrElse (isHeaderFixed AndAlso Not isPivotFixedHeader AndAlso inLowerFixedArea) Then
                        Continue For
                    End If

                    ' The visible part of a partly covered non-fixed header starts at the
                    ' fixed area's edge.
                    If Not isHeaderFixed AndAlso currentOrigin < nonFixedAreaOrigin Then
                        currentOrigin = nonFixedAreaOrigin
                    End If
                End If

                If point.X >= currentOrigin Then
                    If point.X <= currentEndOrigin Then
                        ' We've found the header holding the point, so return it.
                        Return item
                    End If

                    If higher IsNot Nothing AndAlso Not goingForward AndAlso currentOrigin >= higherEndOrigin Then
                        ' Going backwards past the higher header, nothing else
                        ' in this band will match.
                        lastMatchingSameBand = item
                        Exit For
                    End If
                ElseIf higher IsNot Nothing AndAlso goingForward AndAlso currentOrigin <= higherOrigin Then
                    ' Going forward before the higher header, take this header
                    ' as the best match.
                    lastMatchingSameBand = item
                    Exit For
                End If

                ' lastGridItem's own header is remembered as the final fallback.
                If higherNonGroup Is item.Header Then
                    firstMatchingSameBand = item
                End If
            End If
        Next

        ' With fixed headers, the fallback chosen above is used when the walk found no
        ' stopping point.
        If useFixedHeaders AndAlso lastMatchingSameBand Is Nothing Then
            lastMatchingSameBand = lowestMatchHeader
        End If

        If lastMatchingSameBand Is Nothing Then
            Return firstMatchingSameBand
        End If

        Return lastMatchingSameBand
    End Function

    Friend Sub InternalSetLastPivotItem(ByVal pivotItem As GridItemBase)
        Me.lastPivotItem = pivotItem
        Me.fixedToNonFixedAreaBoundaryCrossed = False
    End Sub

    Friend Function IsPivotItemFixedHeaderItem() As Boolean
        If TypeOf Me.lastPivotItem Is HeaderBase OrElse TypeOf Me.lastPivotItem Is UltraGridCell Then
            Dim heder As HeaderBase = TryCast(Me.lastPivotItem, HeaderBase)

            If heder Is Nothing Then
                heder = DirectCast(Me.lastPivotItem, UltraGridCell).Column.Header
            End If

            Return heder.Band.UseFixedHeadersResolved(Me) AndAlso heder.Band.IsHeaderFixed(Me, heder)
        End If

        Return False
    End Function

    ''' <summary>
    ''' Handles drag auto-scroll when the pivot item's band uses fixed headers. It returns True
    ''' when it handled the drag, and the caller then skips its plain edge scrolling.
    ''' doesNeedScroll and timerInterval are outputs; the scroll itself happens only with
    ''' performScroll.
    ''' </summary>
    Friend Function FixedHeaders_DragSelectScrollHelper(ByVal mouseLoc As Point, ByRef doesNeedScroll As Boolean, ByRef timerInterval As Integer, ByVal performScroll As Boolean) As Boolean
        Dim p As Rectangle = New Rectangle(0, 0, 0, 0)
        Me.GetRegionRect(p, Me.Layout.Grid.ActiveRowScrollRegion)

        doesNeedScroll = False

        If TypeOf Me.lastPivotItem Is HeaderBase OrElse TypeOf Me.lastPivotItem Is UltraGridCell Then
            Dim hdr As HeaderBase = TryCast(Me.lastPivotItem, HeaderBase)

            If hdr Is Nothing Then
                hdr = DirectCast(Me.lastPivotItem, UltraGridCell).Column.Header
            End If

            If hdr.Band.UseFixedHeadersResolved(Me) Then
                Dim delta As Integer = 0
                Dim overrideTimerInterval As Boolean = False
                Dim fixedHeadersAreaRight As Integer = hdr.Band.GetFixedHeadersAreaRight(Me)
                Dim nonFixedAreaOrigin As Integer = p.Left + hdr.Band.GetOrigin(BandOrigin.PreRowArea) - Me.Position + hdr.Band.GetFixedHeaders_OriginDelta(Me) + hdr.Band.GetExtent(BandOrigin.PreRowArea) - hdr.Band.GetFixedHeaders_ExtentDelta(Me)
                Dim isNonFixedScrolled As Boolean = hdr.Band.AreNonFixedHeadersScrolledUnderneathFixedHeaders(Me)

                If hdr.Band.IsHeaderFixed(Me, hdr) Then
                    If mouseLoc.X > p.Left + fixedHeadersAreaRight Then
                        If mouseLoc.X <= p.Right AndAlso isNonFixedScrolled Then
                            ' Scroll the first non-fixed header back under the fixed headers at once
                            ' if we started in the fixed headers, unless we're already scrolling under.
                            If Not fixedToNonFixedAreaBoundaryCrossed Then
                                ' The -25 only signals that a scroll is needed. With
                                ' performScroll the position jumps straight back, and the 1 ms
                                ' interval makes that happen on the next tick.
                                delta = -25
                                overrideTimerInterval = True
                            End If
                        ElseIf mouseLoc.X > p.Right AndAlso nonFixedAreaOrigin > p.Right Then
                            ' Scroll as far as needed to bring the non-fixed header into view.
                            delta = mouseLoc.X - p.Right
                        End If

                        ' Recorded only when scrolling, so a DoesDragNeedScroll probe never
                        ' sets the flag.
                        If performScroll Then
                            ' Once any part of the non-fixed header area has been scrolled,
                            ' the boundary has been crossed.
                            fixedToNonFixedAreaBoundaryCrossed = True
                        End If
                    Else
                        If fixedToNonFixedAreaBoundaryCrossed Then
                            If isNonFixedScrolled AndAlso mouseLoc.X < p.X + fixedHeadersAreaRight Then
                                delta = mouseLoc.X - (p.X + fixedHeadersAreaRight)
                            End If
                        End If
                    End If
                Else
                    ' If the header is not fixed, first bring the part to the right of the
                    ' visible clip area into view, otherwise the part covered by the fixed area.
                    If mouseLoc.X > p.Right AndAlso nonFixedAreaOrigin > p.Right Then
                        delta = mouseLoc.X - p.Right
                    ElseIf isNonFixedScrolled AndAlso mouseLoc.X < p.X + fixedHeadersAreaRight Then
                        delta = mouseLoc.X - (p.X + fixedHeadersAreaRight)
                    End If
                End If

                If 0 <> delta Then
                    doesNeedScroll = True
                    Dim absDelta As Integer = Math.Abs(delta)

                    If overrideTimerInterval Then
                        timerInterval = 1
                    Else
                        ' The farther the mouse is past the edge, the shorter the interval: 45
                        ' pixels gives 150 ms, 5 pixels gives 500 ms.
                        If absDelta > 100 Then
                            timerInterval = 40
                        ElseIf absDelta > 80 Then
                            timerInterval = 65
                        ElseIf absDelta > 60 Then
                            timerInterval = 80
                        ElseIf absDelta > 50 Then
                            timerInterval = 100
                        ElseIf absDelta > 40 Then
                            timerInterval = 150
                        ElseIf absDelta > 20 Then
                            timerInterval = 200
                        ElseIf absDelta > 10 Then
                            timerInterval = 300
                        ElseIf absDelta > 6 Then
                            timerInterval = 400
                        Else
                            timerInterval = 500
                        End If
                    End If

                    If performScroll Then
                        Dim scrollBarValue As Integer = Me.ScrollBarInfo.Value
                        Dim originalScrollBarValue As Integer = scrollBarValue

                        If overrideTimerInterval Then
                            ' The jump back goes to 0 in a flat view or for a root band;
                            ' otherwise to a value worked out from the parent band.
                            If Not Me.Layout.ViewStyleImpl.HasMultiRowTiers Then
                                scrollBarValue = 0
                            Else
                                If hdr.Band.ParentBand Is Nothing Then
                                    scrollBarValue = 0
                                Else
                                    Dim bandOrigin As Integer = 0
                                    Dim bandExtent As Integer = 0
                                    Dim bandEndOrigin As Integer = Me.Position

                                    UltraGridBand.GetBandOriginExtent_HorizontalViewStyle(hdr.Band.ParentBand, Me, bandEndOrigin, bandOrigin, bandExtent)

                                    scrollBarValue = Me.Position - bandEndOrigin
                                End If
                            End If
                        Else
                            Dim sign As Integer = If(delta > 0, 1, -1)
                            Dim currentLineDelta As Integer

                            ' The step per tick grows as the interval shrinks: 10 pixels above
                            ' 400 ms, 20 above 300, 30 above 200, and 40 otherwise.
                            If timerInterval > 400 Then
                                currentLineDelta = ColScrollRegion.COL_LINE_SCROLL_DELTA
                            ElseIf timerInterval > 300 Then
                                currentLineDelta = ColScrollRegion.COL_LINE_SCROLL_DELTA * 2
                            ElseIf timerInterval > 200 Then
                                currentLineDelta = ColScrollRegion.COL_LINE_SCROLL_DELTA * 3
                            Else
                                currentLineDelta = ColScrollRegion.COL_LINE_SCROLL_DELTA * 4
                            End If

                            scrollBarValue += sign * currentLineDelta
                            ' Kept between Minimum and Maximum - 1.
                            scrollBarValue = Math.Max(Me.ScrollBarInfo.Minimum, Math.Min(Me.ScrollBarInfo.Maximum - 1, scrollBarValue))
                        End If

                        Me.ScrollBarInfo.Value = scrollBarValue
                        ' ThumbPosition makes ScrollHeaders take its position from
                        ' ScrollBarInfo.Value.
                        Me.InternalScroll(ScrollEventType.ThumbPosition, scrollBarValue - originalScrollBarValue)
                    End If
                End If

                Return True
            End If
        End If

        Return False
    End Function

    Friend Function DoesDragNeedScroll(ByVal mouseLoc As Point, ByRef timerInterval As Integer) As Boolean
        ' While rows are selected, only the plain edge scrolling below is used.
        Dim useRowSelDrag As Boolean = TypeOf Me.Layout.Grid Is UltraGrid AndAlso CType(Me.Layout.Grid, UltraGrid).HasSelectedBeenAllocated AndAlso CType(Me.Layout.Grid, UltraGrid).Selected.HasRows
        Dim doesNeedScroll As Boolean = False

        If Not useRowSelDrag AndAlso Me.FixedHeaders_DragSelectScrollHelper(mouseLoc, doesNeedScroll, timerInterval, False) Then
            Return doesNeedScroll
        End If

        Dim p As Rectangle = New Rectangle(0, 0, 0, 0)
        Me.GetRegionRect(p, Me.Layout.Grid.ActiveRowScrollRegion)
        Dim delta As Integer = 0
        ' Inside the region no scroll is needed, and timerInterval is left as it was.
        If mouseLoc.X >= p.Left AndAlso mouseLoc.X <= p.Right Then
            Return False
        End If
        If mouseLoc.X < p.Left Then
            delta = p.Left - mouseLoc.X
        Else
            delta = mouseLoc.X - p.Right
        End If
        ' Same table as the fixed headers path: 30 pixels past the edge gives 200 ms.
        If delta > 100 Then
            timerInterval = 40
        ElseIf delta > 80 Then
            timerInterval = 65
        ElseIf delta > 60 Then
            timerInterval = 80
        ElseIf delta > 50 Then
            timerInterval = 100
        ElseIf delta > 40 Then
            timerInterval = 150
        ElseIf delta > 20 Then
            timerInterval = 200
        ElseIf delta > 10 Then
            timerInterval = 300
        ElseIf delta > 6 Then
            timerInterval = 400
        Else
            timerInterval = 500
        End If
        Return True
    End Function

    Friend Sub DoDragScroll(ByVal mouseLoc As Point, ByVal timerInterval As Integer)
        Dim useRowSelDrag As Boolean = TypeOf Me.Layout.Grid Is UltraGrid AndAlso CType(Me.Layout.Grid, UltraGrid).HasSelectedBeenAllocated AndAlso CType(Me.Layout.Grid, UltraGrid).Selected.HasRows
        Dim doesNeedScroll As Boolean = False

        If Not useRowSelDrag AndAlso Me.FixedHeaders_DragSelectScrollHelper(mouseLoc, doesNeedScroll, timerInterval, True) Then
            Return
        End If

        Dim p As Rectangle = New Rectangle(0, 0, 0, 0)
        Me.GetRegionRect(p, Me.Layout.Grid.ActiveRowScrollRegion)
        Dim st As ScrollEventType = ScrollEventType.SmallDecrement
        If mouseLoc.X < p.Left Then
            st = ScrollEventType.SmallDecrement
        ElseIf mouseLoc.X > p.Right Then
            st = ScrollEventType.SmallIncrement
        Else
            Return
        End If

        Dim delta As Integer
        ' Larger steps than the fixed headers path: 10 pixels above 400 ms, 30 above 300, 50
        ' above 200, and 80 otherwise.
        If timerInterval > 400 Then
            delta = COL_LINE_SCROLL_DELTA
        ElseIf timerInterval > 300 Then
            delta = COL_LINE_SCROLL_DELTA * 3
        ElseIf timerInterval > 200 Then
            delta = COL_LINE_SCROLL_DELTA * 5
        Else
            delta = COL_LINE_SCROLL_DELTA * 8
        End If

        Dim scrollBarValue As Integer = Me.ScrollBarInfo.Value
        scrollBarValue += If(st = ScrollEventType.SmallIncrement, delta, -delta)
        ' A negative value becomes 0, then the value is kept between Minimum and Maximum - 1.
        Me.ScrollBarInfo.Value = Math.Max(Me.ScrollBarInfo.Minimum, Math.Min(Me.ScrollBarInfo.Maximum - 1, If(scrollBarValue >= 0, scrollBarValue, 0)))
        Me.InternalScroll(ScrollEventType.ThumbPosition, delta)
    End Sub

#Region "ColScrollRegionTypeConverter class"

    ''' <summary>
    ''' Type converter for ColScrollRegion objects. You cannot sort the properties of a 
    ''' ColScrollRegion object.
    ''' </summary>
    Public NotInheritable Class ColScrollRegionTypeConverter
        Inherits ExpandableObjectConverter

        ''' <summary>
        ''' Returns True if we can convert to the given destination type.
        ''' </summary>
        ''' <param name="context">A formatter context.</param> 
        ''' <param name="destinationType">A Type that represents the type you want to 
        ''' convert to</param>
        ''' <returns>Returns True if we can convert to the given destination type. </returns>
        Public Overrides Function CanConvertTo(ByVal context As ITypeDescriptorContext, ByVal destinationType As Type) As Boolean
            If destinationType Is GetType(InstanceDescriptor) Then
                Return True
            End If

            Return MyBase.CanConvertTo(context, destinationType)
        End Function

        ''' <summary>
        ''' Converts the given value object to the specified destination type.
        ''' </summary>
        ''' <param name="context">An ITypeDescriptorContext that provides a  Format context. </param>
        ''' <param name="culture">Not used.</param>
        ''' <param name="value">The ColScrollRegion you want to convert.</param>
        ''' <param name="destinationType">The Type into which you want to convert.</param>
        ''' <returns>The object cast as the destination type. </returns>
        Public Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal value As Object, ByVal destinationType As Type) As Object
            If destinationType Is Nothing Then
                Throw New ArgumentNullException(SR.GetString("LE_ArgumentNullException_20"))
            End If

            If destinationType Is GetType(InstanceDescriptor) AndAlso TypeOf value Is ColScrollRegion Then
                Dim csr As ColScrollRegion = CType(value, ColScrollRegion)

                Dim ultraGridColScrollRegionType As Type = GetType(ColScrollRegion)

                ' get the constructor taking the extent
                Dim constructor As ConstructorInfo = ultraGridColScrollRegionType.GetConstructor(New Type() {GetType(Integer)})

                ' if the constructor exists
                If constructor IsNot Nothing Then
                    ' return a new instance descriptor for the region
                    Return New InstanceDescriptor(constructor, New Object() {csr.Extent}, False)
                End If
            End If

            Return MyBase.ConvertTo(context, culture, value, destinationType)
        End Function
    End Class

#End Region

End Class

#End Region ' ColScrollRegion class
