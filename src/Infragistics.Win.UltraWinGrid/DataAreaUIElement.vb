' Lays out the grid's data area by sizing the row and column scroll regions to this element's
' bounds and then building one intersection element for each visible pair of row and column
' regions. Around those intersections it places splitter bars, split boxes, scrollbars and
' scrollbar corner elements. PositionChildElements resizes the regions and walks every row and
' column pair through AddIntersectionHelper. It then pairs up the splitter bars and disposes any
' old children that were not reused. Setting Rect re-verifies the children straight away, and a
' pair of vertical-scrollbar flags carries state from one layout pass to the next. An accessible
' object for the area is created lazily through the owning grid.
#Region ".Net Library"


Imports System
Imports System.Drawing
Imports System.Windows.Forms
Imports Infragistics.Win
Imports Infragistics.Shared

Public Class DataAreaUIElement
    Inherits UIElement


#Region "Constructor"


    Public Sub New(ByVal parent As UIElement)
        MyBase.New(parent)
    End Sub

#End Region 'Constructor

#Region "Accessible Object"


    ''' <summary>
    ''' Returns False when the searched type is the group-by box, add-new box or caption area
    ''' element, or when any non-null context is a GroupByBox or AddNewBox, so searches for those
    ''' never descend into this element's subtree. A Nothing contexts array and Nothing entries are
    ''' skipped, and every other search continues.
    ''' </summary>
    Protected Overrides Function ContinueDescendantSearch(ByVal type As System.Type, ByVal contexts() As Object) As Boolean
        If GetType(GroupByBoxUIElement) Is type _
            OrElse GetType(AddNewBoxUIElement) Is type _
            OrElse GetType(CaptionAreaUIElement) Is type Then
            Return False
        End If

        If Not contexts Is Nothing Then
            Dim context As Object
            For i As Integer = 0 To contexts.Length - 1
                context = contexts(i)

                If Not context Is Nothing Then

                    If TypeOf context Is GroupByBox OrElse TypeOf context Is AddNewBox Then
                        Return False
                    End If
                End If
            Next
        End If

        Return True
    End Function ' ContinueDescendantSearch


#End Region ' accessible

#Region "Private Property Helpers"

    ''' <summary>
    ''' Assumes this element sits beneath an UltraGridUIElement, since the ancestor is dereferenced
    ''' without a check for Nothing.
    ''' </summary>
    Public ReadOnly Property Layout() As UltraGridLayout
        Get
            Dim gridElement As UltraGridUIElement = CType(Me.GetAncestor(GetType(UltraGridUIElement)), UltraGridUIElement)
            Return gridElement.Layout
        End Get
    End Property

#End Region ' Property Helpers

#Region "VerifyChildElements Related"

    ''' <summary>
    ''' Verifies the child elements created by this element. Recurse if true.
    ''' </summary>
    ''' <param name="controlElement">The control element</param>
    ''' <param name="recursive">If true, the visible rows and headers of the visible scroll regions are regenerated first</param>
    Protected Overrides Sub VerifyChildElements(ByVal controlElement As ControlUIElementBase, ByVal recursive As Boolean)
        ' On a recursive pass the base is called twice: once non-recursively before the visible
        ' rows and headers of each non-hidden region are regenerated, and once recursively
        ' afterwards. A non-recursive pass makes only the final base call.
        If recursive Then
            ' Call the base implementation first
            MyBase.VerifyChildElements(controlElement, False)

            Dim layout As UltraGridLayout = Me.Layout

            For i As Integer = 0 To layout.RowScrollRegions.Count - 1
                Dim rsr As RowScrollRegion = layout.RowScrollRegions(i)
                If Not rsr.Hidden Then
                    rsr.RegenerateVisibleRows()
                End If
            Next i

            For i As Integer = 0 To layout.ColScrollRegions.Count - 1
                Dim csr As ColScrollRegion = layout.ColScrollRegions(i)
                If Not csr.Hidden Then
                    csr.RegenerateVisibleHeaders()
                End If
            Next i
        End If

        MyBase.VerifyChildElements(controlElement, recursive)
    End Sub 'VerifyChildElements

    ''' <summary>
    ''' This method creates child elements for this UIElement.
    ''' </summary>
    Protected Overrides Sub PositionChildElements()

        ' Reset the flag that indicates whether this contains any 
        ' vertical scrollbars that are visible.
        '
        hasVerticalScrollbar = False

        ' Resize the row and column scroll regions
        '
        Me.ResizeRowScrollRegions()
        ' The regions are resized first so that every origin and extent read below is current for
        ' this pass.
        Me.ResizeColScrollRegions()

        Dim layout As UltraGridLayout = Me.Layout

        ' The old children are kept aside and the live collection is cleared. Each element found
        ' in the old list by ExtractExistingElement is taken out and reused, and whatever is still
        ' in the list at the end is disposed.
        Dim allChildElements As UIElementsCollection = Me.ChildElements

        ' After this, childElementsCollection stays Nothing until something is added, which the
        ' fallback check below relies on.
        Me.childElementsCollection = Nothing

        ' Metrics are initialized after the resize and before any intersection reads column
        ' origins or extents.
        layout.ColScrollRegions.InitializeMetrics()

        Dim rc As System.Drawing.Rectangle = Me.RectInsideBorders

        Dim rsr As RowScrollRegion
        Dim csr As ColScrollRegion

        Dim rsrPrevious As RowScrollRegion = Nothing
        Dim csrPrevious As ColScrollRegion = Nothing


        ' Get the last visible row and col scroll regions so we can tell the intersection to
        ' size itself to the full extent of the data area if it is the last one
        '
        Dim lastVisibleRsr As RowScrollRegion = CType(layout.RowScrollRegions.LastVisibleRegion, RowScrollRegion)
        Dim lastVisibleCsr As ColScrollRegion = CType(layout.ColScrollRegions.LastVisibleRegion, ColScrollRegion)

        ' When printing, only the first row and first column region are used: one intersection
        ' clipped to the area, with no splitters or scrollbars. The method returns before the
        ' disposal loop and the scrollbar-flag update.
        If Me.Layout.Grid.IsPrinting Then
            rsr = Me.Layout.RowScrollRegions(0)
            csr = Me.Layout.ColScrollRegions(0)

            Dim intersectionElement As RowColRegionIntersectionUIElement = CType(UIElement.ExtractExistingElement(CType(allChildElements, ArrayList), GetType(RowColRegionIntersectionUIElement), True), RowColRegionIntersectionUIElement)

            If intersectionElement Is Nothing Then
                intersectionElement = New RowColRegionIntersectionUIElement(Me)
            End If

            intersectionElement.Initialize(rsr, csr)
            Me.ChildElements.Add(intersectionElement)

            Dim r As System.Drawing.Rectangle = RectInsideBorders
            Dim intersectionRect As Rectangle = r
            ' Origins are absolute coordinates, so the offset moves the rectangle's corner onto
            ' them. For example, r.Left 2 and csr.Origin 50 give an x offset of 48, so the left
            ' edge becomes 50.
            intersectionRect.Offset(csr.Origin - r.Left, rsr.Origin - r.Top)
            intersectionRect.Width = csr.Extent
            intersectionRect.Height = rsr.Extent
            intersectionRect.Intersect(r)

            intersectionElement.Rect = intersectionRect

            Return
        End If

        ' Regions are visited in index order, and their origins increase with the index as set by
        ' ResizeRowScrollRegions, so the first visible region starting at or below the bottom edge
        ' ends the loop.
        For i As Integer = 0 To layout.RowScrollRegions.Count - 1
            rsr = layout.RowScrollRegions(i)

            If Not rsr.Hidden Then
                If rsr.Origin >= rc.Bottom Then
                    Exit For
                End If

                Dim isLastVisibleRsr As Boolean = False
                Dim nextRsr As RowScrollRegion = Nothing

                ' A region counts as last when the next region by index starts at or past the
                ' bottom edge. A hidden next region has origin 0 from the resize, so it does not
                ' trigger this.
                If i + 1 < layout.RowScrollRegions.Count Then
                    nextRsr = layout.RowScrollRegions(i + 1)
                End If

                If Not nextRsr Is Nothing AndAlso nextRsr.Origin >= rc.Bottom Then
                    isLastVisibleRsr = True
                End If

                ' csrPrevious is reset for each row, so the first column region drawn in every row
                ' is treated as the leftmost one.
                csrPrevious = Nothing

                For j As Integer = 0 To layout.ColScrollRegions.Count - 1
                    csr = layout.ColScrollRegions(j)

                    ' Column regions that start at or past the right edge are skipped rather than
                    ' ending the loop.
                    If Not csr.Hidden AndAlso csr.Origin < rc.Right Then
                        Dim isLastVisibleCsr As Boolean = False
                        Dim nextCsr As ColScrollRegion = Nothing

                        If j + 1 < layout.ColScrollRegions.Count Then
                            nextCsr = layout.ColScrollRegions(j + 1)
                        End If

                        If Not nextCsr Is Nothing AndAlso nextCsr.Origin >= rc.Right Then
                            isLastVisibleCsr = True
                        End If

                        ' A region is last either because the next one falls outside the area or
                        ' because the collection reports it as its last visible region.
                        Me.AddIntersectionHelper(allChildElements, rsr, csr, rsrPrevious, csrPrevious, isLastVisibleRsr OrElse (lastVisibleRsr Is rsr), isLastVisibleCsr OrElse (lastVisibleCsr Is csr))

                        csrPrevious = csr
                    End If ' csr.Hidden

                Next j

                ' From here on, later rows know there is a region above them, and they get
                ' splitter bars and skip the row split box.
                rsrPrevious = rsr

            End If ' rsr.Hidden

        Next i

        ' If no intersection was added, add one for the first visible
        ' row and col scroll regions.
        '
        If childElementsCollection Is Nothing Then
            ' When the loops added nothing, for instance because no region starts inside the area,
            ' the first visible regions get one intersection that fills the whole area in both
            ' directions.
            Me.AddIntersectionHelper(allChildElements, DirectCast(layout.RowScrollRegions.FirstVisibleRegion, RowScrollRegion), DirectCast(layout.ColScrollRegions.FirstVisibleRegion, ColScrollRegion), Nothing, Nothing, True, True)
        End If

        ' Add splitter intersections.
        ' 
        Dim i2 As Integer
        Dim j2 As Integer

        ' Each row splitter bar is paired with each column splitter bar. The For bounds are
        ' evaluated once, so intersections added inside the loop are not revisited.
        For i2 = 0 To Me.childElementsCollection.Count - 1
            If Me.childElementsCollection(i2).GetType() Is GetType(RowSplitterBarUIElement) Then
                For j2 = 0 To Me.childElementsCollection.Count - 1
                    If Me.childElementsCollection(j2).GetType() Is GetType(ColSplitterBarUIElement) Then
                        ' An existing SplitterIntersectionUIElement is reused and re-initialized
                        ' with the column bar, then the row bar. Otherwise a new
                        ' RowColSplitterIntersectionUIElement is created with the same argument
                        ' order.
                        Dim rowColSplitterIntersection As SplitterIntersectionUIElement = DirectCast(UIElement.ExtractExistingElement(CType(allChildElements, ArrayList), GetType(SplitterIntersectionUIElement), True), SplitterIntersectionUIElement)
                        If rowColSplitterIntersection Is Nothing Then
                            rowColSplitterIntersection = New RowColSplitterIntersectionUIElement(Me, DirectCast(Me.childElementsCollection(j2), SplitterUIElement), DirectCast(Me.childElementsCollection(i2), SplitterUIElement))
                        Else
                            rowColSplitterIntersection.Initialize(DirectCast(Me.childElementsCollection(j2), SplitterUIElement), DirectCast(Me.childElementsCollection(i2), SplitterUIElement))
                        End If
                        Me.ChildElements.Add(rowColSplitterIntersection)
                    End If
                Next j2
            End If
        Next i2

        ' Only old elements that no step above extracted remain in this list.
        For Each element As UIElement In allChildElements
            If Not element Is Nothing Then
                element.Dispose()
            End If
        Next element

        ' The vertical scrollbar takes width from the intersection, so column metrics are dirtied
        ' when its presence flips between passes. For example, a scrollbar present last pass and
        ' absent now triggers DirtyMetrics(False).
        If Me.hadVerticalScrollbar <> Me.hasVerticalScrollbar Then
            Me.Layout.ColScrollRegions.DirtyMetrics(False)
        End If

        Me.hadVerticalScrollbar = Me.hasVerticalScrollbar

    End Sub 'PositionChildElements

    ' Add a presenter element for the given row and col scroll region
    '
    Private Function AddIntersectionHelper(ByVal oldElements As UIElementsCollection, ByVal rsr As RowScrollRegion, ByVal csr As ColScrollRegion, ByVal rsrPrevious As RowScrollRegion, ByVal csrPrevious As ColScrollRegion, ByVal lastVisibleRsr As Boolean, ByVal lastVisibleCsr As Boolean) As RowColRegionIntersectionUIElement

        ' Returns Nothing and adds nothing when either region is missing, for example when the
        ' fallback call finds no visible region.
        If rsr Is Nothing Then
            Return Nothing
        End If

        If csr Is Nothing Then
            Return Nothing
        End If


        Dim element As RowColRegionIntersectionUIElement = CType((ExtractExistingElement(CType(oldElements, ArrayList), GetType(RowColRegionIntersectionUIElement), True)), RowColRegionIntersectionUIElement)

        If element Is Nothing Then
            element = New RowColRegionIntersectionUIElement(Me)
        End If

        element.Initialize(rsr, csr)
        Me.ChildElements.Add(element)

        ' Get the effective data area extent
        '
        Dim r As System.Drawing.Rectangle = RectInsideBorders

        Dim intersectionRect As Rectangle = r
        intersectionRect.Offset(csr.Origin - r.Left, rsr.Origin - r.Top)
        intersectionRect.Width = csr.Extent
        intersectionRect.Height = rsr.Extent

        ' If it is the last visible region, its length should extend to
        ' the end of the data area
        '
        If lastVisibleCsr Then
            intersectionRect.Width = r.Right - intersectionRect.Left
        End If

        If lastVisibleRsr Then
            intersectionRect.Height = r.Bottom - intersectionRect.Top
        End If

        ' Clipping keeps the intersection inside the borders even when origin plus extent
        ' overshoots.
        intersectionRect.Intersect(r)

        Dim spacingBetweenRegions As Integer = 0

        ' Splitter bars are only added for the UltraGrid
        ' 
        If TypeOf Me.Layout.Grid Is UltraGrid Then
            spacingBetweenRegions = Me.Layout.SplitterBarWidth

            ' A column splitter bar is made only in the first row of regions, once for each column
            ' boundary. It fills the gap left of the intersection, spans the element's full height
            ' and is bound to the region on its left.
            If rsrPrevious Is Nothing AndAlso Not csrPrevious Is Nothing Then
                Dim splitterBar As ColSplitterBarUIElement = CType(UIElement.ExtractExistingElement(CType(oldElements, ArrayList), GetType(ColSplitterBarUIElement), True), ColSplitterBarUIElement)

                If splitterBar Is Nothing Then
                    splitterBar = New ColSplitterBarUIElement(CType(Me, UIElement))
                End If

                splitterBar.initialize(csrPrevious)
                Me.ChildElements.Add(splitterBar)


                CType(splitterBar, UIElement).Rect = New System.Drawing.Rectangle(intersectionRect.Left - spacingBetweenRegions, intersectionRect.Top, spacingBetweenRegions, Me.Rect.Height)
            End If


            ' A row splitter bar is made only for the first column region of each later row. It
            ' sits in the gap above the intersection, spans the full width and is bound to the
            ' region above.
            If csrPrevious Is Nothing AndAlso Not rsrPrevious Is Nothing Then
                Dim splitterBar As RowSplitterBarUIElement = CType(UIElement.ExtractExistingElement(CType(oldElements, ArrayList), GetType(RowSplitterBarUIElement), True), RowSplitterBarUIElement)

                If splitterBar Is Nothing Then
                    splitterBar = New RowSplitterBarUIElement(Me)
                End If

                splitterBar.initialize(rsrPrevious)
                Me.ChildElements.Add(splitterBar)

                CType(splitterBar, UIElement).Rect = New System.Drawing.Rectangle(intersectionRect.Left, intersectionRect.Top - spacingBetweenRegions, Me.Rect.Width, spacingBetweenRegions)
            End If


        End If


        Dim scrollbarRect As System.Drawing.Rectangle = New Rectangle(0, 0, 0, 0)


        Dim splitBoxRectCol As System.Drawing.Rectangle = New Rectangle(0, 0, 0, 0)
        Dim splitBoxRectRow As System.Drawing.Rectangle = New Rectangle(0, 0, 0, 0)

        Dim showScrollbarCol As Boolean = False
        Dim showScrollbarRow As Boolean = False

        ' A horizontal scrollbar appears only in the bottom row of regions. Its height comes off
        ' the intersection's bottom: a height of 300 with a 17 pixel bar leaves 283, and the bar
        ' is offset to start at 283.
        showScrollbarCol = lastVisibleRsr AndAlso csr.WillScrollbarBeShown()


        If showScrollbarCol Then
            scrollbarRect = intersectionRect
            intersectionRect.Height = intersectionRect.Height - SystemInformation.HorizontalScrollBarHeight
            scrollbarRect.Height = SystemInformation.HorizontalScrollBarHeight
            scrollbarRect.Offset(0, intersectionRect.Height)

            ' Only the leftmost column region gets the column split box, which takes the spacing
            ' width from the scrollbar's left end. For example, with spacing 6 and a 400-wide bar,
            ' the box is 6 wide and the bar becomes 394 wide, shifted 6 to the right.
            If csrPrevious Is Nothing AndAlso csr.Layout.ColScrollRegions.IsSplitBoxVisible Then
                splitBoxRectCol = scrollbarRect
                splitBoxRectCol.Width = spacingBetweenRegions
                scrollbarRect.Width = scrollbarRect.Width - spacingBetweenRegions
                scrollbarRect.Offset(spacingBetweenRegions, 0)

                Dim splitboxElement As ColSplitBoxUIElement = CType(UIElement.ExtractExistingElement(CType(oldElements, ArrayList), GetType(ColSplitBoxUIElement), True), ColSplitBoxUIElement)

                If splitboxElement Is Nothing Then
                    splitboxElement = New ColSplitBoxUIElement(Me, csr.Layout.ColScrollRegions)
                End If

                Me.ChildElements.Add(splitboxElement)

                splitboxElement.Rect = splitBoxRectCol
            End If
        End If
        ' A vertical scrollbar appears only in the rightmost column region.
        showScrollbarRow = lastVisibleCsr AndAlso rsr.WillScrollbarBeShown()


        ' The flag accumulates across every call in one pass: once any intersection shows a
        ' vertical scrollbar, it stays True until the next pass resets it.
        hasVerticalScrollbar = (If(hasVerticalScrollbar, True, showScrollbarRow))

        If showScrollbarRow Then

            ' The rectangle built here, a strip of the system scrollbar width cut from the
            ' intersection's right side, becomes the vertical scrollbar's bounds.
            splitBoxRectRow = intersectionRect
            intersectionRect.Width = intersectionRect.Width - SystemInformation.VerticalScrollBarWidth
            splitBoxRectRow.Width = SystemInformation.VerticalScrollBarWidth
            splitBoxRectRow.Offset(intersectionRect.Width, 0)
            ' When both bars show, the horizontal bar is shortened by the vertical bar's width. A
            ' corner element fills the square below the vertical bar and to the right of the
            ' horizontal bar.
            If showScrollbarCol Then

                scrollbarRect.Width = scrollbarRect.Width - splitBoxRectRow.Width

                Dim r2 As New Rectangle(scrollbarRect.Right, splitBoxRectRow.Bottom, splitBoxRectRow.Width, scrollbarRect.Height)

                Dim intersectionElement As ScrollbarIntersectionUIElement = CType(UIElement.ExtractExistingElement(CType(oldElements, ArrayList), GetType(ScrollbarIntersectionUIElement), True), ScrollbarIntersectionUIElement)
                If intersectionElement Is Nothing Then
                    intersectionElement = New ScrollbarIntersectionUIElement(CType(Me, UIElement))
                End If

                Me.ChildElements.Add(intersectionElement)
                intersectionElement.Rect = r2
            End If


            ' Only the topmost row region gets the row split box, which takes the spacing height
            ' from the top of the vertical bar's rectangle and pushes the bar down by the same
            ' amount.
            If rsrPrevious Is Nothing AndAlso csr.Layout.RowScrollRegions.IsSplitBoxVisible Then
                Dim splitBoxBounds As Rectangle = splitBoxRectRow
                splitBoxBounds.Height = spacingBetweenRegions
                splitBoxRectRow.Height = splitBoxRectRow.Height - spacingBetweenRegions
                splitBoxRectRow.Offset(0, spacingBetweenRegions)

                Dim splitboxElement As RowSplitBoxUIElement = CType(UIElement.ExtractExistingElement(CType(oldElements, ArrayList), GetType(RowSplitBoxUIElement), True), RowSplitBoxUIElement)

                If splitboxElement Is Nothing Then
                    splitboxElement = New RowSplitBoxUIElement(Me, csr.Layout.RowScrollRegions)
                End If

                Me.ChildElements.Add(splitboxElement)

                splitboxElement.Rect = splitBoxBounds
            End If
        End If

        ' The bar's bounds are also stored on the region. When no bar is shown, only the bottom
        ' row clears that rectangle, so other rows never overwrite it.
        If showScrollbarCol Then

            Dim scrollbar As ColScrollbarUIElement = CType(UIElement.ExtractExistingElement(CType(oldElements, ArrayList), GetType(ColScrollbarUIElement), True), ColScrollbarUIElement)

            If scrollbar Is Nothing Then
                scrollbar = New ColScrollbarUIElement(Me, csr.ScrollBarInfo)
            End If

            scrollbar.initialize(csr, csr.ScrollBarInfo)
            Me.ChildElements.Add(scrollbar)
            scrollbar.Rect = scrollbarRect
            csr.ScrollbarRect = scrollbarRect

        ElseIf Not csr Is Nothing Then
            If lastVisibleRsr Then
                csr.ScrollbarRect = System.Drawing.Rectangle.Empty
            End If
        End If

        If showScrollbarRow Then
            Dim scrollbar As RowScrollbarUIElement = CType(UIElement.ExtractExistingElement(CType(oldElements, ArrayList), GetType(RowScrollbarUIElement), True), RowScrollbarUIElement)

            If scrollbar Is Nothing Then
                scrollbar = New RowScrollbarUIElement(Me, rsr.ScrollBarInfo)
            End If

            scrollbar.initialize(rsr, rsr.ScrollBarInfo)
            Me.ChildElements.Add(scrollbar)
            scrollbar.Rect = splitBoxRectRow
            rsr.ScrollbarRect = splitBoxRectRow
        ElseIf Not csr Is Nothing Then
            If lastVisibleCsr Then
                rsr.ScrollbarRect = System.Drawing.Rectangle.Empty
            End If
        End If

        ' The intersection keeps only what is left after the scrollbar strips were removed.
        element.Rect = intersectionRect

        Return element
    End Function

    Protected Overrides ReadOnly Property ClipSelf() As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Setting the bounds immediately re-verifies the children non-recursively, so the layout
    ''' follows each resize.
    ''' </summary>
    Public Overrides Property Rect() As System.Drawing.Rectangle
        Get
            Return MyBase.rectValue
        End Get

        Set(ByVal Value As Rectangle)
            MyBase.Rect = Value
            Me.VerifyChildElements(MyBase.ControlElement, False)
        End Set
    End Property

    ' Resize the row scroll region
    '
    Protected Sub ResizeRowScrollRegions()

        ' Visible regions are stacked from the top with a splitter gap between them, and hidden
        ' regions get origin 0 and extent 0. The last visible region absorbs the leftover height:
        ' with height 400, spacing 5 and extents 150 and 100, the running total reaches 255, so
        ' the last extent becomes 100 + 400 - 255 = 245.
        Dim layout As UltraGridLayout = Me.Layout

        Dim rowOrigin As Integer = Me.Rect.Top
        Dim totalRegionExtent As Integer = 0

        ' Set the origin and extents of the regions
        '
        Dim spacingBetweenRegions As Integer = layout.SplitterBarWidth

        Dim rsr As RowScrollRegion = Nothing

        For Each rsr In layout.RowScrollRegions
            If rsr.Hidden Then
                rsr.SetOriginAndExtent(0, 0)
            Else

                totalRegionExtent = totalRegionExtent + rsr.Extent

                If rsr.IsLastVisibleRegion Then
                    rsr.SetOriginAndExtent(rowOrigin, rsr.Extent + Me.Rect.Height - totalRegionExtent)
                Else
                    rsr.SetOriginAndExtent(rowOrigin, rsr.Extent)
                End If

                rowOrigin = rowOrigin + rsr.Extent + spacingBetweenRegions
                totalRegionExtent = totalRegionExtent + spacingBetweenRegions
            End If
        Next rsr
    End Sub 'ResizeRowScrollRegions

    ' Resize the column scroll region
    '
    Protected Sub ResizeColScrollRegions()

        ' This mirrors the row version along the horizontal axis, starting at the left edge and
        ' letting the last visible column region absorb the leftover width.
        Dim layout As UltraGridLayout = Me.Layout

        Dim origin As Integer = Me.Rect.Left
        Dim totalRegionExtent As Integer = 0

        ' Set the origin and extents of the regions
        '
        Dim spacingBetweenRegions As Integer = layout.SplitterBarWidth

        Dim csr As ColScrollRegion = Nothing

        For Each csr In layout.ColScrollRegions
            If csr.Hidden Then
                csr.SetOriginAndExtent(0, 0)
            Else

                totalRegionExtent = totalRegionExtent + csr.Extent

                If csr.IsLastVisibleRegion Then
                    csr.SetOriginAndExtent(origin, csr.Extent + Me.Rect.Width - totalRegionExtent)
                Else
                    csr.SetOriginAndExtent(origin, csr.Extent)
                End If

                origin = origin + csr.Extent + spacingBetweenRegions
                totalRegionExtent = totalRegionExtent + spacingBetweenRegions
            End If
        Next csr
    End Sub 'ResizeColScrollRegions

    ''' <summary>
    ''' The back color and background image are suppressed, so only the child elements paint inside
    ''' this area.
    ''' </summary>
    Protected Overrides Sub DrawBackColor(ByRef drawParams As UIElementDrawParams)
        ' Do not draw anything.
        '
    End Sub 'DrawBackColor

    Protected Overrides Sub DrawImageBackground(ByRef drawParams As UIElementDrawParams)
        ' Do not draw anything.
        '
    End Sub 'DrawImageBackground


#End Region 'VerifyChildElements Related

#Region "Element Properties"

    ''' <summary>
    ''' Overridden - Returns the style of border. Returns UIElementBorderStyle.None
    ''' </summary>
    Public Overrides ReadOnly Property BorderStyle() As UIElementBorderStyle
        Get
            Return UIElementBorderStyle.None
        End Get
    End Property

    ''' <summary>
    ''' Nothing converts to the zero value of Border3DSide, meaning no sides.
    ''' </summary>
    Public Overrides ReadOnly Property BorderSides() As System.Windows.Forms.Border3DSide
        Get
            Return Nothing
        End Get
    End Property


#End Region 'Element Properties

    ''' <summary>
    ''' Returns False here, and derived elements can override it.
    ''' </summary>
    Protected Friend Overridable ReadOnly Property RowLayoutDesignerElement() As Boolean
        Get
            Return False
        End Get
    End Property

#Region "Private Member Variables"

    ''' <summary>
    ''' Both flags start True. PositionChildElements resets the current flag at the start of each
    ''' pass and then compares it with the value kept from the previous pass.
    ''' </summary>
    Private hadVerticalScrollbar As Boolean = True
    Private hasVerticalScrollbar As Boolean = True
#End Region

#Region "Internal DataAreaAccessibleObject"


    ''' <summary>
    ''' Exposes the data area with the Grouping role and a name read from the resource string.
    ''' </summary>
    Public Class DataAreaAccessibleObject
        Inherits UIElementAccessibleObject

        Public Sub New(ByVal dataAreaElement As DataAreaUIElement)
            MyBase.New(dataAreaElement, AccessibleRole.Grouping, Infragistics.Shared.SR.GetString("AccessibleName_DataArea"))
        End Sub 'New


        ''' <summary>
        ''' There is no selected child to report, so this returns Nothing.
        ''' </summary>
        Public Overrides Function GetSelected() As AccessibleObject
            ' Should return a child that is selected.
            Return Nothing
        End Function 'GetSelected

        Public Overrides Sub [Select](ByVal flags As System.Windows.Forms.AccessibleSelection)
            Return
        End Sub 'Select


        ''' <summary>
        ''' Returns Nothing when the element has no UltraGridUIElement ancestor.
        ''' </summary>
        Public ReadOnly Property Grid() As UltraGridBase
            Get
                Dim gridUIElement As UltraGridUIElement = TryCast(Me.UIElement.GetAncestor(GetType(UltraGridUIElement)), UltraGridUIElement)
                If gridUIElement IsNot Nothing Then
                    Return gridUIElement.Grid
                End If
                Return Nothing
            End Get
        End Property
    End Class

#End Region 'DataAreaAccessibilityObject


#Region "AccessibilityInstance"

    ''' <summary>
    ''' Holds the object created by the owning grid the first time it is requested.
    ''' </summary>
    Private accessibilityObject As AccessibleObject

    Public Overrides ReadOnly Property IsAccessibleElement() As Boolean
        Get
            Return True
        End Get
    End Property


    ''' <summary>
    ''' Created once through the grid's factory. It stays Nothing, and is retried on the next
    ''' request, while there is no grid ancestor or grid.
    ''' </summary>
    Public Overrides ReadOnly Property AccessibilityInstance() As AccessibleObject
        Get
            If accessibilityObject Is Nothing Then
                Dim myUIElement As UltraGridUIElement = TryCast(Me.GetAncestor(GetType(UltraGridUIElement)), UltraGridUIElement)
                If myUIElement IsNot Nothing Then
                    Dim grid As UltraGridBase = myUIElement.Grid
                    If Not grid Is Nothing Then
                        accessibilityObject = grid.CreateAccessibilityInstance(Me)
                    End If
                End If
            End If
            Return accessibilityObject
        End Get
    End Property
#End Region ' AccessibilityInstance

End Class

#End Region
