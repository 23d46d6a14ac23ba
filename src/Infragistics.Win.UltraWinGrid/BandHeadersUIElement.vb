#Region "Imports"

Imports System
Imports System.Collections
Imports System.Drawing
Imports System.Diagnostics
Imports System.Windows.Forms
Imports Infragistics.Win
Imports Infragistics.Win.Layout

#End Region

''' <summary>
''' Lays out one band's band header, then its group and column headers, inside a row and col
''' scroll region intersection. Child elements from the previous pass are reused where possible.
''' </summary>
Public Class BandHeadersUIElement
    Inherits UIElement

#Region "Private Members"

    Private rowsContext As RowsCollection = Nothing

    Private rowContext As UltraGridRow = Nothing

    Private forceAlignLeft As Boolean = False

    Friend usingFixedHeaders As Boolean = False

    Friend headerBorderStyle As UIElementBorderStyle = UIElementBorderStyle.None

#End Region

    ''' <summary>
    ''' Creates a new BandHeadersUIElement.
    ''' </summary>
    ''' <param name="parent">The parent UIElement.</param>
    Friend Sub New(ByVal parent As UIElement)
        MyBase.New(parent)
    End Sub

    ''' <summary>
    ''' Creates a new BandHeadersUIElement.
    ''' </summary>
    ''' <param name="parent">The parent UIElement.</param>
    ''' <param name="band">The band to be represented by the BandHeadersUIElement.</param>
    ''' <param name="forceAlignLeft">Indicates whether the band's headers should be aligned to the left of the grid.</param>
    ''' <param name="rowsContext">The parent collection of rows.</param>
    Public Sub New(ByVal parent As UIElement, ByVal band As UltraGridBand, ByVal forceAlignLeft As Boolean, ByVal rowsContext As RowsCollection)
        Me.New(parent)

        Me.InitializeBand(band, forceAlignLeft, rowsContext, Nothing)
    End Sub

    ''' <summary>
    ''' Creates a new BandHeadersUIElement.
    ''' </summary>
    ''' <param name="parent">The parent UIElement.</param>
    ''' <param name="band">The band to be represented by the BandHeadersUIElement.</param>
    ''' <param name="forceAlignLeft">Indicates whether the band's headers should be aligned to the left of the grid.</param>
    ''' <param name="rowsContext">The parent collection of rows.</param>
    ''' <param name="rowContext">The parent row.</param>
    Public Sub New(ByVal parent As UIElement, ByVal band As UltraGridBand, ByVal forceAlignLeft As Boolean, ByVal rowsContext As RowsCollection, ByVal rowContext As UltraGridRow)
        Me.New(parent)

        Me.InitializeBand(band, forceAlignLeft, rowsContext, rowContext)
    End Sub

    ''' <summary>
    ''' Initializes the BandHeadersUIElement.
    ''' </summary>
    ''' <param name="band">The band to be represented by the BandHeadersUIElement.</param>
    ''' <param name="forceAlignLeft">Indicates whether the band's headers should be aligned to the left of the grid.</param>
    ''' <param name="rowsContext">The parent collection of rows.</param>
    ''' <param name="rowContext">The parent row.</param>
    Friend Sub InitializeBand(ByVal band As UltraGridBand, ByVal forceAlignLeft As Boolean, ByVal rowsContext As RowsCollection, ByVal rowContext As UltraGridRow)
        ' PrimaryContext must be a BandHeader, since Band casts it back; band must not be
        ' Nothing.
        Me.PrimaryContext = band.Header
        Me.forceAlignLeft = forceAlignLeft
        Me.rowsContext = rowsContext
        Me.rowContext = rowContext
    End Sub

    ''' <summary>
    ''' Overridden. Always returns true if the band uses fixed headers.
    ''' </summary>
    Protected Overrides ReadOnly Property ClipChildren() As Boolean
        Get
            ' With fixed headers, scrolled headers are clipped against fixed ones below.
            ' Children are always clipped to this element in that mode.
            If Me.Band.UseFixedHeaders Then
                Return True
            Else
                Return MyBase.ClipChildren
            End If
        End Get
    End Property

    ''' <summary>
    ''' Gets a context of the specified type from the BandsUIElement or a parent UI Element.
    ''' </summary>
    ''' <param name="type">The type of context to get.  This can also be derived from one of the Context classes Eg type = typeof(RowContext)</param>
    ''' <param name="checkParentElementContexts">Indicates whether this element's parent's contexts should be searched.</param>
    ''' <returns>The context or null if the context is not found</returns>
    ''' <remarks> <p class="body">Context elements are used to pass providers from calling functions to the functions that return
    ''' objects. For example, an IComparer object which uses more than just the two objects to compare. An Infragistics IComparer object is passed a RowsCollectionsContext
    ''' which it then uses to supply the sort criteria to the .NET object.</p>
    ''' <p class="body">See the RowSortComparer class for an example of how this is used.</p>
    ''' </remarks>
    Public Overrides Function GetContext(ByVal type As System.Type, ByVal checkParentElementContexts As Boolean) As Object

        ' Matches only the exact types; a request for a derived type falls through to the base
        ' lookup.
        If Not type Is Nothing Then
            If Not Me.rowsContext Is Nothing AndAlso GetType(RowsCollection) Is type Then
                Return Me.rowsContext
            End If
            If Not Me.rowContext Is Nothing AndAlso GetType(UltraGridRow) Is type Then
                Return Me.rowContext
            End If
        End If

        Return MyBase.GetContext(type, checkParentElementContexts)
    End Function
    ''' <summary>
    ''' Returns false if the cells collection, bands collection or any band is encountered. 
    ''' </summary>
    ''' <param name="type">The type of context we're looking for eg RowsCollection</param>
    ''' <param name="contexts">An array of the contexts of the type we want.</param>
    ''' <remarks><p class="body">Used by overrides of <b>GetElement</b> and <b>GetDescendant</b> methods. 
    ''' If this method returns true during a tree traversal then searching continues.
    ''' If it returns false then it's pointless to search further down the tree. for example, if you're
    ''' looking for a header in a band it's pointless to search cell subtrees. A class overriding this method
    ''' should always search its PrimaryContext object and always return false if the type of the context is
    ''' UltraGridRow or UltraGridCell. If typeof(contexts) = type then any objects in teh array which are not
    ''' this element's PrimaryContext terminate the search. For example, if the type is BandContext,  and this element represents
    ''' a CA then any objects in the contexts array which are not this element's PrimaryContext terminate the search.
    ''' </p></remarks>
    Protected Overrides Function ContinueDescendantSearch(ByVal type As Type, ByVal contexts() As Object) As Boolean

        ' Stops on any row or cell context, on another object of the primary context's exact
        ' type, or on a RowsCollection other than this one. Nothing entries are skipped.
        If Not contexts Is Nothing Then
            Dim primaryCtx As Object = Me.PrimaryContext
            Dim primaryCtxType As System.Type = If(Not (primaryCtx Is Nothing), primaryCtx.GetType(), Nothing)

            Dim i As Integer = 0
            Do While i < contexts.Length
                Dim ctx As Object = contexts(i)

                If Not ctx Is Nothing Then
                    If TypeOf ctx Is UltraGridRow OrElse TypeOf ctx Is UltraGridCell Then
                        Return False
                    Else
                        Dim ctxType As Type = ctx.GetType()

                        If ctxType Is primaryCtxType AndAlso Me.PrimaryContext IsNot ctx Then
                            Return False
                        ElseIf GetType(RowsCollection) Is ctxType AndAlso Me.rowsContext IsNot ctx Then
                            Return False
                        End If
                    End If
                End If
                i += 1
            Loop
        End If

        Return True
    End Function

    ''' <summary>
    ''' Returns the band that is associated with this element.
    ''' </summary>
    Public ReadOnly Property Band() As UltraGridBand
        Get
            Debug.Assert(TypeOf MyBase.PrimaryContext Is BandHeader, "BandHeadersUIElement expects a BandHeader!")
            Return CType(MyBase.PrimaryContext, BandHeader).Band
        End Get
    End Property

#Region "RowLayoutDesignerElement"

    Private ReadOnly Property RowLayoutDesignerElement() As Boolean
        Get
            Dim cellsArea As DataAreaUIElement = _
                CType(Me.GetAncestor(GetType(DataAreaUIElement)),  _
                DataAreaUIElement)

            Return Not cellsArea Is Nothing AndAlso _
                cellsArea.RowLayoutDesignerElement
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Positions all of the child elements that comprise the BandHeadersUIElement element.
    ''' </summary>
    Protected Overrides Sub PositionChildElements()
        Debug.Assert(TypeOf Me.GetAncestor(GetType(RowColRegionIntersectionUIElement)) Is RowColRegionIntersectionUIElement, "Can't find an RowColRegionIntersectionUIElement")
        Dim rowColRegionIntersectionElement As RowColRegionIntersectionUIElement = CType(Me.GetAncestor(GetType(RowColRegionIntersectionUIElement)), RowColRegionIntersectionUIElement)

        Dim csr As ColScrollRegion = rowColRegionIntersectionElement.ColScrollRegion
        Dim gridBand As UltraGridBand = Me.Band
        Dim thisRect As Rectangle = Me.Rect

        ' Refreshed on every pass from the band, so callers read values matching the last
        ' layout.
        Me.usingFixedHeaders = gridBand.UseFixedHeaders
        Me.headerBorderStyle = gridBand.BorderStyleHeaderResolved

        ' Without a col scroll region there is nothing to position, unless
        ' this element belongs to the row layout designer.
        '
        If Not RowLayoutDesignerElement AndAlso csr Is Nothing Then
            ' Only the designer element continues without a col scroll region, and only the
            ' row layout path below handles that case.
            Return
        End If

        '::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::
        ' Position header element of this band
        '::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::
        '
        ' set up child elements
        Dim oldChildElements As UIElementsCollection = Me.ChildElements
        ' Starts a fresh child list. AddElementHelper pulls reusable HeaderUIElements from
        ' oldChildElements, and any that are not reused are dropped from the element tree.
        Me.childElementsCollection = Nothing

        Dim headerRect As System.Drawing.Rectangle = New Rectangle(0, 0, 0, 0)
        Dim haveFirstCol As Boolean = False
        Dim suppressLeftSeperator As Boolean = False
        Dim headerVisible As Boolean

        ' In the row layout designer no band header is drawn, so headers start at the top.
        Dim bandHdrHeight As Integer = If(Not RowLayoutDesignerElement, gridBand.Header.GetBandHeaderHeight(), 0)
        Dim rowColRegionIntersectionElem As RowColRegionIntersectionUIElement = _
            CType(Me.GetAncestor(GetType(RowColRegionIntersectionUIElement)), RowColRegionIntersectionUIElement)
        Dim originDelta As Integer = 0

        ' The forceAlignLeft flag, when true, indicates that we want to force
        ' the band's headers to start at the left edge of the band.
        '
        If Not Me.RowLayoutDesignerElement Then
            If Me.forceAlignLeft Then
                ' Example: a band origin of 30 plus a pre row area of 20 with group-by rows
                ' gives 50. The header is moved left 50 and widened by 50, so its right edge
                ' stays put.
                originDelta = rowColRegionIntersectionElem.ColScrollRegion.GetBandOrigin(gridBand)
                If gridBand.Layout.Rows.IsGroupByRows Then
                    originDelta += gridBand.PreRowAreaExtent
                End If
            End If

            If gridBand.HeaderVisible Then
                If gridBand.CardView Then
                    ' If this band has card view on, the header element's rect is same as that of this element.
                    headerRect = thisRect
                Else
                    ' If there are row selectors they are already a part of rectValue
                    ' so no need for additional positioning here.
                    ' 
                    headerRect.Y = thisRect.Top
                    headerRect.X = gridBand.Header.GetOnScreenOrigin(csr, gridBand.HasRowSelectors)
                    headerRect.Height = bandHdrHeight
                    headerRect.Width = gridBand.Header.GetExtent(csr)

                    If Me.forceAlignLeft Then
                        headerRect.X -= originDelta
                        headerRect.Width += originDelta
                    End If

                    ' Make sure the band header also spans the fringe area to 
                    ' the right.
                    '
                    If headerRect.Right < thisRect.Right Then
                        ' Example: a header right edge of 550 inside an element ending at 600
                        ' is widened by 50.
                        headerRect.Width += thisRect.Right - headerRect.Right
                    End If

                    ' If the text is left aligned then extend the header rect
                    ' to the left to span the fringe region. Otherwise when 
                    ' scrolling, the headers will scroll over the text area
                    ' of the row.
                    '
                    If headerRect.Left < thisRect.Left Then
                        Dim data As AppearanceData = New AppearanceData
                        Dim flags As AppearancePropFlags = CType(16L, AppearancePropFlags)

                        gridBand.Header.ResolveAppearance(data, flags)

                        If Infragistics.Win.HAlign.Left = data.TextHAlign Then
                            ' Example: thisRect.Left 10 and headerRect.Left -40 trims the
                            ' width by 50 and sets X to 10.
                            headerRect.Width -= thisRect.Left - headerRect.Left
                            headerRect.X = thisRect.Left
                        End If
                    End If

                    ' Make band header's extend all the way to the center of the border 
                    ' down to the data area when we are merging adjacent borders.
                    ' 
                    If gridBand.Layout.CanMergeAdjacentBorders(Me.headerBorderStyle) Then
                        ' Increasing the header rect's height interferes with the printing
                        ' borders code, so don't do it when printing.
                        ' 
                        Dim grid1 As UltraGrid = TryCast(gridBand.Layout.Grid, UltraGrid)
                        ' The one pixel upward overlap is applied only at the top of the
                        ' parent and only when not printing.
                        If Me.Parent.Rect.Top = thisRect.Top Then
                            If grid1 Is Nothing OrElse Not grid1.IsPrinting Then
                                headerRect.Y -= 1
                                headerRect.Height += 1
                            End If
                        End If

                        ' If the band has column or group headers below, extend the band header
                        ' 1 more pixel down so it goes all the way to the middle of the border below.
                        ' 
                        If gridBand.ColHeadersVisibleResolved OrElse gridBand.GroupsDisplayed AndAlso gridBand.GroupHeadersVisibleResolved Then
                            ' And binds tighter than OrElse: column headers visible, or groups
                            ' displayed with group headers visible.
                            headerRect.Height += 1
                        End If

                        If Me.Parent.Rect.Left = thisRect.Left Then
                            headerRect.X -= 1
                            headerRect.Width += 1
                        End If
                        If Me.Parent.Rect.Right = thisRect.Right Then
                            headerRect.Width += 1
                        End If
                    End If
                End If

                Dim bandHeaderElem As HeaderUIElement = CType(Me.AddElementHelper(oldChildElements, GetType(HeaderUIElement), headerRect, gridBand.Header, True), HeaderUIElement)

                ' We do not want the band headers to ever scroll.
                ' 
                If bandHeaderElem IsNot Nothing Then
                    bandHeaderElem.InternalSetClipSelfRegion(Rectangle.Empty)
                End If
            End If
        End If
        '::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::
        ' In card view only the band header is positioned here
        '::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::
        '
        If gridBand.CardView Then

            ' In card view, only the band header is positioned here.
            Return

        End If

        If gridBand.UseRowLayoutResolved Then
            ' Example: thisRect at Y 100, height 60, with a 22 pixel band header gives a
            ' figure area at Y 122, height 38.
            Dim figOrg As New Rectangle(thisRect.X, thisRect.Y + bandHdrHeight, _
                thisRect.Width, thisRect.Bottom - (thisRect.Y + bandHdrHeight))

            ' For bands with fixed headers expand the rect by the fixed
            ' headers' origin delta, but only if there is a col scroll region.
            '
            If gridBand.UseFixedHeaders AndAlso Not csr Is Nothing Then
                ' Fixed headers widen the area to the left by their origin delta; this needs a
                ' col scroll region.
                Dim originDelta1 As Integer = gridBand.GetFixedHeaders_OriginDelta(csr)

                figOrg.X -= originDelta1
                figOrg.Width += originDelta1
            End If

            Dim headerArea As LayoutContainerHeaderArea = gridBand.GetCachedLayoutContainerHeaderArea()

            ' The cached header area is initialized with this pass's rect and old elements
            ' before the layout manager positions into it; the manager must already exist.
            headerArea.Initialize(gridBand, figOrg, Me, oldChildElements)

            Debug.Assert(Not gridBand.HeaderLayoutManager Is Nothing, "No Header Layout Manager created!!")
            gridBand.HeaderLayoutManager.LayoutContainer(headerArea, Nothing)

            Return
        End If
        '::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::
        ' Position column header elements of this band
        '::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::
        '
        If csr Is Nothing Then
            ' Non row layout positioning needs a col scroll region.
            Return
        End If

        ' Right edge of the rightmost fixed header placed so far; it only grows. Non-fixed
        ' headers ending at or left of it are skipped, and those crossing it are clipped to
        ' the part right of it.
        Dim xBoundary As Integer = 0
        Dim lastHeader As HeaderUIElement = Nothing

        ' loop thru the 'visible' headers
        ' 
        Dim i As Integer
        For i = 0 To csr.VisibleHeaders.Count - 1
            Dim visHdr As VisibleHeader = csr.VisibleHeaders(i)

            If Nothing Is visHdr.Header Then
                Continue For
            End If

            ' If column's band doesn't match present band, continue. 
            '
            If visHdr.Header.Band IsNot gridBand Then
                ' Relies on each band's entries in VisibleHeaders being contiguous; once past
                ' them, nothing more belongs to this band.
                If haveFirstCol Then
                    ' Since VisibleHeaders' portion belonging present band is contiguous,
                    ' once we have passed this band's headers we can break out of loop
                    ' since we are no longer interested in this band's UI elements.
                    ' 
                    Return
                End If
                Continue For
            End If

            ' set flag that indicates that we are dealing with the band's headers
            haveFirstCol = True

            ':::::::::::::::::::::::::::::::::::::::::::::::::::::
            ' position visible column header
            '
            Dim isGroupHeader As Boolean = False
            Dim isColumnHeader As Boolean = False

            If visHdr.Header.IsGroup Then
                ' Draw the group header.
                '
                isGroupHeader = True
            Else
                isColumnHeader = True
            End If

            If isGroupHeader Then
                headerRect.Y = thisRect.Top + bandHdrHeight
                headerRect.Height = gridBand.GroupHeaderHeight
            End If

            If isColumnHeader Then
                headerRect.Y = thisRect.Top + bandHdrHeight + gridBand.GroupHeaderHeight
                headerRect.Height = thisRect.Height - (bandHdrHeight + gridBand.GroupHeaderHeight)
            End If

            headerRect.X = visHdr.Header.GetOnScreenOrigin(csr, True)
            headerRect.Width = visHdr.Header.Extent

            ' Make sure the first column begins with the edge of the row selector.
            '
            suppressLeftSeperator = False

            If visHdr.Header.FirstItem Then
                If Me.forceAlignLeft Then
                    headerRect.X -= originDelta
                    headerRect.Width += originDelta
                End If

                ' If the header visibile property is set to false for the 
                ' band then don't draw the header's left separator.
                '
                If gridBand.PreRowAreaExtent > 0 AndAlso Not gridBand.HeaderVisible Then
                    suppressLeftSeperator = True
                End If
            End If
            '
            ':::::::::::::::::::::::::::::::::::::::::::::::::::::

            If visHdr.Header.IsGroup Then
                headerVisible = gridBand.GroupHeadersVisibleResolved
            Else
                headerVisible = gridBand.ColHeadersVisibleResolved
            End If

            If headerVisible Then
                If gridBand.Layout.CanMergeAdjacentBorders(Me.headerBorderStyle) Then
                    ' Make the headers extend all the way to the center of the
                    ' adjacent borders when we are merging adjacent borders.
                    ' 
                    Dim grid1 As UltraGrid = TryCast(gridBand.Layout.Grid, UltraGrid)
                    ' When printing, the first item is never widened to the left; otherwise it
                    ' is widened only when this element sits at the parent's left edge.
                    If Not grid1 Is Nothing AndAlso grid1.IsPrinting Then
                        If Not visHdr.Header.FirstItem Then
                            headerRect.X -= 1
                            headerRect.Width += 1
                        End If
                    ElseIf Not visHdr.Header.FirstItem OrElse Me.Parent.Rect.Left = thisRect.Left Then
                        headerRect.X -= 1
                        headerRect.Width += 1
                    End If

                    If Me.Parent.Rect.Top = thisRect.Top Then
                        ' When printing, the upward overlap is kept only if a band header sits
                        ' above.
                        If grid1 Is Nothing OrElse Not grid1.IsPrinting OrElse gridBand.HeaderVisible Then
                            headerRect.Y -= 1
                            headerRect.Height += 1
                        End If
                    End If
                End If

                Dim isHeaderFixed As Boolean = False

                If Me.usingFixedHeaders Then
                    isHeaderFixed = gridBand.IsHeaderFixed(csr, visHdr.Header)

                    If Not isHeaderFixed AndAlso headerRect.Right <= xBoundary Then
                        ' This skips the whole visible header entry, so a group skipped here
                        ' also gets none of its column headers placed.
                        Continue For
                    End If
                End If

                Dim addedChildElement As UIElement = Me.AddElementHelper(oldChildElements, GetType(HeaderUIElement), headerRect, visHdr.Header, suppressLeftSeperator)

                lastHeader = TryCast(addedChildElement, HeaderUIElement)

                If lastHeader IsNot Nothing Then
                    Dim clipRect As System.Drawing.Rectangle = System.Drawing.Rectangle.Empty

                    If Me.usingFixedHeaders Then
                        ' if the xBoundary is greater than our left edge 
                        ' then we will let the header's ColUIElements
                        ' clean themselves up
                        '
                        If headerRect.Left < xBoundary AndAlso Not isHeaderFixed Then

                            ' in this case we will set the header element's
                            ' clip rect to be the right portion of the element
                            ' that is outside the visible rect
                            '
                            clipRect = headerRect

                            ' Example: a header at X 80, width 100 (right 180), with xBoundary
                            ' 120 gets a clip rect at X 120, width 60.
                            clipRect.Width = clipRect.Right - xBoundary
                            clipRect.X = xBoundary

                            If clipRect.Width <= 0 Then
                                Continue For
                            End If
                        End If

                        ' update our xBoundary indicator
                        '
                        If isHeaderFixed Then
                            xBoundary = Math.Max(xBoundary, lastHeader.Rect.Right)
                        End If
                    End If

                    ' Headers that do not cross xBoundary get an empty clip region, which
                    ' replaces any clip left from a reused element.
                    lastHeader.InternalSetClipSelfRegion(clipRect)
                End If
            End If

            ' A group's column headers are laid out even when its group header is not visible,
            ' because this block is outside the headerVisible check.
            If visHdr.Header.IsGroup AndAlso gridBand.ColHeadersVisibleResolved Then
                Dim groupCols As GroupColumnsCollection = visHdr.Header.Group.Columns

                If Not groupCols Is Nothing Then
                    Dim groupHdrRect As System.Drawing.Rectangle = New System.Drawing.Rectangle(0, 0, 0, 0)

                    Dim k As Integer
                    For k = 0 To groupCols.Count - 1
                        Dim col As UltraGridColumn = groupCols(k)

                        If col.Hidden Then
                            Continue For
                        End If

                        Dim groupLabelRect As System.Drawing.Rectangle = New System.Drawing.Rectangle(0, 0, 0, 0)

                        ' CalculateHeaderRect gives a rect relative to the group. It is offset
                        ' by the group header's left plus the column's relative origin, and
                        ' starts below the group header.
                        col.CalculateHeaderRect(groupHdrRect, groupLabelRect)

                        ' Make the header rect relative to our top/left coords
                        '
                        groupHdrRect.Offset(headerRect.Left + col.RelativeOrigin, headerRect.Bottom)

                        ' In the first group, the first column is widened by originDelta and
                        ' later columns are shifted by it, so the group stays aligned with its
                        ' header.
                        If visHdr.Header.FirstItem AndAlso Me.forceAlignLeft Then
                            If k = 0 Then
                                groupHdrRect.Width += originDelta
                            Else
                                groupHdrRect.X += originDelta
                            End If
                        End If

                        If gridBand.Layout.CanMergeAdjacentBorders(Me.headerBorderStyle) Then
                            If Me.Parent.Rect.Left = thisRect.Left Then
                                groupHdrRect.X -= 1
                                groupHdrRect.Width += 1
                            ElseIf Not visHdr.Header.FirstItem Then
                                groupHdrRect.Width += 1
                            ElseIf Not col.FirstItemInLevel Then
                                groupHdrRect.X -= 1
                                groupHdrRect.Width += 1
                            End If

                            ' The upward overlap also applies to columns under a visible group
                            ' header and to columns on lower levels, where another header sits
                            ' above.
                            If Me.Parent.Rect.Top = thisRect.Top OrElse gridBand.GroupHeadersVisibleResolved OrElse col.Level > 0 Then
                                groupHdrRect.Y -= 1
                                groupHdrRect.Height += 1
                            End If
                        End If

                        Dim isColumnHeaderFixed As Boolean = False

                        If Me.usingFixedHeaders Then
                            isColumnHeaderFixed = gridBand.IsHeaderFixed(csr, col.Header)

                            If Not isColumnHeaderFixed AndAlso groupHdrRect.Right <= xBoundary Then
                                Continue For
                            End If
                        End If

                        ' Left separator suppression applies only when group headers are
                        ' hidden. It is cleared after the first column.
                        Dim addedGroupElement As UIElement = Me.AddElementHelper(oldChildElements, GetType(HeaderUIElement), groupHdrRect, col.Header, If(gridBand.GroupHeadersVisibleResolved, False, suppressLeftSeperator))

                        lastHeader = TryCast(addedGroupElement, HeaderUIElement)

                        If lastHeader IsNot Nothing Then
                            Dim clipRect2 As Rectangle = Rectangle.Empty

                            If Me.usingFixedHeaders Then
                                ' If the xBoundary is greater than our left edge then we will let the
                                ' header's ColUIElements clean themselves up.
                                ' 
                                If groupHdrRect.Left < xBoundary AndAlso Not isColumnHeaderFixed Then
                                    ' In this case we will set the header element's
                                    ' clip rect to be the right portion of the element
                                    ' that is outside the visible rect.
                                    ' 
                                    clipRect2 = groupHdrRect
                                    clipRect2.Width = clipRect2.Right - xBoundary
                                    clipRect2.X = xBoundary
                                    If clipRect2.Width <= 0 Then
                                        Continue For
                                    End If
                                End If

                                ' Update our xBoundary indicator.
                                ' 
                                If isColumnHeaderFixed Then
                                    xBoundary = Math.Max(xBoundary, lastHeader.Rect.Right)
                                End If
                            End If

                            lastHeader.InternalSetClipSelfRegion(clipRect2)
                        End If

                        ' Suppress left border only for the first header in group.
                        suppressLeftSeperator = False
                    Next k
                End If
            End If
        Next i
    End Sub

#Region "AddElementHelper"

    Friend Function AddElementHelper( _
        ByVal oldList As UIElementsCollection, _
        ByVal type As System.Type, _
        ByVal rect As System.Drawing.Rectangle, _
        ByVal header As HeaderBase, _
        ByVal bDrawHeaderCut As Boolean _
    ) As UIElement

        ' 
        ' if the rect isn't visible then don't add this element to the ui element hierachy
        '
        If Not rect.IntersectsWith(Me.rectValue) Then
            ' Callers must handle Nothing for headers entirely outside this element.
            Return Nothing
        End If

        ' Extract the old element first, if it exists
        Dim rowColUI As HeaderUIElement
        ' Any existing HeaderUIElement is reused whatever header it showed before, and
        ' InitializeHeader rebinds it.
        rowColUI = CType(Infragistics.Win.UIElement.ExtractExistingElement(oldList, GetType(HeaderUIElement), True), _
            HeaderUIElement)

        ' if there is no old element of the correct type create 
        ' a new one and stick it in the list
        '
        If rowColUI Is Nothing Then
            rowColUI = New HeaderUIElement(Me)
        End If

        rowColUI.InitializeHeader(header)
        rowColUI.Rect = rect

        If Not rowColUI Is Nothing Then
            Me.ChildElements.Add(rowColUI)
        End If

        Return rowColUI
    End Function

#End Region 'AddElementHelper

#Region "DrawBackColor"

    ''' <summary>
    ''' Left empty so this element paints no background behind its headers.
    ''' </summary>
    Protected Overrides Sub DrawBackColor(ByRef drawParams As  _
    UIElementDrawParams)
    End Sub

#End Region

#Region "DrawImageBackground"

    ''' <summary>
    ''' Left empty so this element paints no background image.
    ''' </summary>
    Protected Overrides Sub DrawImageBackground(ByRef drawParams As _
    UIElementDrawParams)
    End Sub

#End Region

#Region "BorderStyle"

    ''' <summary>
    ''' Returns the border style
    ''' </summary>
    Public Overrides ReadOnly Property BorderStyle() As Infragistics.Win.UIElementBorderStyle
        Get
            ' Borders are drawn by the header elements, not this container.
            Return UIElementBorderStyle.None
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Returns the border sides
    ''' </summary>
    Public Overrides ReadOnly Property BorderSides() As System.Windows.Forms.Border3DSide
        Get
            Return CType(0, Border3DSide)
        End Get
    End Property

End Class
