Imports Infragistics.Shared
Imports System.Drawing
Imports System.Windows.Forms

''' <summary>
''' Represents the element used in resolving the visible intersection of particular row and column scrolling regions.
''' </summary>
''' <seealso cref="RowColRegionIntersectionUIElement"/>
''' <seealso cref="UltraGrid.AccessibilityObject"/>
''' <seealso cref="UltraGrid.CreateAccessibilityInstance"/>
Public Class RowColRegionIntersectionUIElement
Inherits UIElement 


''' <summary>
''' Creates a new instance of a UIElement.
''' </summary>
''' <param name="parent">The parent element.</param>
Public Sub New(parent As UIElement) 
MyBase.New(parent)
End Sub

''' <summary>
''' The row region is set as the primary context, and GetContext answers the column region.
''' </summary>
Protected Friend Sub Initialize(rsr As RowScrollRegion, csr As ColScrollRegion)
Me.rsr = rsr
Me.csr = csr

MyBase.PrimaryContext = rsr
End Sub 

''' <summary>
    ''' This methods overrides the UIElement.ContinueDescendantSearch method. 
''' </summary>
''' <param name="type">The type of element being searched for.</param>
''' <param name="contexts">Object array which specifies contexts to check against.</param>
''' <returns>A boolean indicating whether a descending search should continue</returns>
Protected Overrides Function ContinueDescendantSearch( type As Type, contexts As Object() ) As Boolean
' A descendant search is cut off here when it asks for a row or column scroll region
' other than this element's own. Types are compared exactly, so contexts of derived
' region types do not prune. Null entries and a null array never prune.
If Nothing Is contexts Then
Return True
End If

Dim i As Integer
For i = 0 To contexts.Length - 1
Dim context As Object = contexts( i )

If Nothing Is context Then
	Continue For
End If

Dim contextType As Type = context.GetType()

If GetType( RowScrollRegion ) Is contextType AndAlso context IsNot Me.rsr Then
	Return False
End If

If GetType( ColScrollRegion ) Is contextType AndAlso context IsNot Me.csr Then
	Return False
End If
Next i

Return True
End Function

' When UIElement.ElementFromPoint() is called, if a context is specified then
' only the descendent elements with this context are considered.
'
Private rsr As RowScrollRegion
Private csr As ColScrollRegion

''' <summary>
''' <p class="body">Returns the <see cref="RowScrollRegion"/> that is used to define the vertical extent of the <see cref="RowColRegionIntersectionUIElement"/>.</p>
''' </summary>
''' <seealso cref="RowColRegionIntersectionUIElement"/>
''' <seealso cref="RowScrollRegion"/>
Public ReadOnly Property RowScrollRegion() As RowScrollRegion
Get
Return Me.rsr
End Get
End Property

''' <summary>
''' <p class="body">Returns the <see cref="ColScrollRegion"/> that is used to define the horizontal extent of the <see cref="RowColRegionIntersectionUIElement"/>.</p>
''' </summary>
''' <seealso cref="RowColRegionIntersectionUIElement"/>
''' <seealso cref="ColScrollRegion"/>
Public ReadOnly Property ColScrollRegion() As ColScrollRegion
Get
Return Me.csr
End Get
End Property

''' <summary>
''' The column region is answered directly because the row region is set as the primary
''' context. Other types go to the base.
''' </summary>
Public Overrides Function [GetContext]( type As Type, checkParentElementContexts As Boolean ) As Object
If GetType( ColScrollRegion ) Is type Then
Return csr
End If

Return MyBase.GetContext( type, checkParentElementContexts )
End Function

''' <summary>
''' Rows and headers can extend past the intersection, so drawing is clipped to it.
''' </summary>
Protected Overrides ReadOnly Property ClipChildren As Boolean
Get
Return True
End Get
End Property

''' <summary>
''' Counts ancestors. A root row gives 0, and a row with a parent and a grandparent gives 2.
''' </summary>
Private Function CalcVisibleRowLevel( vr As VisibleRow ) As Integer
Dim indentation As Integer = 0

vr = vr.ParentVisibleRow
Do While Not vr Is Nothing
indentation += 1
vr = vr.ParentVisibleRow
Loop

Return indentation
End Function

''' <summary>
''' Extracts reusable summary footer element from the given elements collection for given summary values object.
''' </summary>
''' <param name="oldElements">The collection of pre-existing elements that can be reused.</param>
''' <param name="summaryValues">The summary values the footer element is to display.</param>
''' <returns>The reusable summary footer element, or Nothing if there is none.</returns>
Private Function ExtractSummaryFooterElement( oldElements As UIElementsCollection, summaryValues As SummaryValuesCollection ) As SummaryFooterUIElement
' Prefers a footer element already showing the same summaryValues. Failing that, it
' takes the last footer element in the list. The taken slot is set to Nothing, so the
' element is neither handed out again nor disposed with the leftovers.
Dim lastMatch As Integer = -1
For i As Integer = 0 To oldElements.Count - 1
Dim elem As SummaryFooterUIElement = TryCast( oldElements( i ), SummaryFooterUIElement )

If Not elem Is Nothing Then
	lastMatch = i

	If elem.SummaryValues Is summaryValues Then
		oldElements( i ) = Nothing
		Return elem
	End If
End If
Next

If lastMatch >= 0 AndAlso TypeOf oldElements( lastMatch ) Is SummaryFooterUIElement Then
Dim reusedElement As SummaryFooterUIElement = CType( oldElements( lastMatch ), SummaryFooterUIElement )
oldElements( lastMatch ) = Nothing
Return reusedElement
End If

Return Nothing
End Function

''' <summary>
''' Helper function for adding summary footer element after the given row element rect.
''' </summary>
''' <param name="oldElements">The collection of pre-existing elements that can be reused.</param>
''' <param name="rowElementRect">The rectangle of the row element.</param>
''' <param name="visibleRow">The visible row after which the summary footers are displayed.</param>
''' <param name="summaryFooterElementTops">Receives the tops of the added summary footers by row level.</param>
    Friend Sub AddSummaryFooterElement(oldElements As UIElementsCollection, rowElementRect As Rectangle, visibleRow As VisibleRow, _
        summaryFooterElementTops() As Integer)
        If visibleRow Is Nothing OrElse visibleRow.Row Is Nothing Then
            Return
        End If

        Dim summaryFooters As SummaryValuesCollection() = visibleRow.GetSummaryFootersToBeDisplayed(visibleRow.Row)
        If Nothing Is summaryFooters OrElse summaryFooters.Length <= 0 Then
            Return
        Else
            ' Footers start 1 pixel below the row element. A row at Y 100 with height 20 puts
            ' them at 121.
            Dim top As Integer = rowElementRect.Y

            ' Hidden rows don't display a row element, so the footers start at the top of the row rect.
            '
            If visibleRow.Row.HiddenResolved Then
                top += 0
            Else
                top += 1 + rowElementRect.Height
            End If

            For i As Integer = 0 To summaryFooters.Length - 1
                Dim summaryValues As SummaryValuesCollection = summaryFooters( i )
                If Nothing Is summaryValues Then
                    Continue For
                End If

                Dim summaryFooterHeight As Integer = summaryValues.GetSummaryFooterHeight()

                ' Find the visible row of the band in which the summary footers appear.
                Dim summaryVisibleRow As VisibleRow = visibleRow
                ' Walks up to the visible row of the footer's band. When no ancestor is in
                ' that band, the footer is skipped.
                Do While Not summaryVisibleRow Is Nothing AndAlso summaryVisibleRow.Band IsNot summaryValues.Band
                    summaryVisibleRow = summaryVisibleRow.ParentVisibleRow
                Loop
                If summaryVisibleRow Is Nothing Then
                    Continue For
                End If

                Dim rowRect As Rectangle = summaryVisibleRow.GetDimensions(Me.ColScrollRegion, _
                    VisibleRowDimensions.OutsideRow, DimOriginBase.OnScreen)
                ' The footer spans from after the band's pre-row area to the row's right edge.
                ' For example, X 10, Right 400 and a pre-row area of 18 give left 28 and width
                ' 372.
                Dim left As Integer = rowRect.X
                If Not Nothing Is summaryValues.Band Then
                    Dim preRowAreaExtent As Integer = summaryValues.Band.PreRowAreaExtent
                    left += preRowAreaExtent
                End If

                Dim width As Integer = rowRect.Right - left

                ' Make the summary footers account for the fixed headers.
                Dim b As UltraGridBand = summaryValues.Band
                Dim fixedHeadersRightDelta As Integer
                If Not b Is Nothing AndAlso b.UseFixedHeadersResolved(Me.ColScrollRegion) Then
                    fixedHeadersRightDelta = b.GetFixedHeaders_BandHeader_SummaryFooter_RightDelta(Me.ColScrollRegion)
                    width += fixedHeadersRightDelta
                End If

                Dim summaryRect As New Rectangle(left, top, width, summaryFooterHeight)

                ' A 4-pixel gap precedes every footer after the first, and also a first footer
                ' from a band other than the row's own. Two 20-pixel footers from 121 take 121
                ' to 141 and 145 to 165.
                If i > 0 OrElse (Not visibleRow.Row Is Nothing AndAlso Not visibleRow.Row.Band Is summaryValues.Band) Then
                    summaryRect.Y += 4
                    top += 4
                End If

                ' Increment the top only after adding the additional 4. The code above depends on
                ' the incremented top (the incremented top equals summaryRect.Bottom).
                '
                top += summaryRect.Height

                ' Empty footers are skipped after top has advanced, so later footers keep
                ' their places.
                If summaryRect.Width <= 0 OrElse summaryRect.Height <= 0 Then
                    Continue For
                End If

                Dim summaryFooterElement As SummaryFooterUIElement = Me.ExtractSummaryFooterElement(oldElements, summaryValues)
                If Nothing Is summaryFooterElement Then
                    summaryFooterElement = New SummaryFooterUIElement(Me, summaryValues.Rows)
                End If
                summaryFooterElement.Initialize(summaryValues.Rows)
                summaryFooterElement.Rect = summaryRect

                Me.ChildElements.Add(summaryFooterElement)

                ' The footer's top is recorded by its row's nesting level.
                ' PositionChildElements passes the per-level array so that group-by
                ' indentation lines stop at these footers. Levels outside the array are
                ' ignored.
                Dim level As Integer = Me.CalcVisibleRowLevel(summaryVisibleRow)
                If Not summaryFooterElementTops Is Nothing AndAlso level >= 0 AndAlso level < summaryFooterElementTops.Length Then
                    summaryFooterElementTops(level) = summaryRect.Top
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Lays out every child for one row region and one column region. The old children are kept
    ''' in oldElements and mined for reuse. Any slot taken for reuse is set to Nothing, so each
    ''' element is placed at most once, and whatever is left at the end is disposed. Rows come
    ''' first, then indentation connectors, fixed headers and sibling connectors, and that order
    ''' sets their order in the child list.
    ''' </summary>
    Protected Overrides Sub PositionChildElements()
        ' We are positioning the child elements of this element within the intersection of one
        ' row scrolling region and one column scrolling region. Since the two regions can resize
        ' themselves in any order, make sure the visible headers and the visible rows are up to
        ' date before using them. Errors raised while regenerating them are ignored.
        Try
            Me.csr.RegenerateVisibleHeaders()
        Catch
        End Try
        Try
            Me.rsr.RegenerateVisibleRows()
        Catch
        End Try

Dim v As Integer
Dim oldElements As UIElementsCollection = Me.ChildElements
Dim newConnectors As UIElementsCollection = Nothing
        ' From here ChildElements.Add fills a new list, while the previous children stay
        ' reachable only through oldElements.
        Me.childElementsCollection = Nothing

Dim viewStyleImpl As ViewStyleBase = Me.rsr.Layout.ViewStyleImpl
        Dim prevRowElement As RowUIElement = Nothing, prevGroupByRowElement As GroupByRowUIElement = Nothing, prevCardArea As CardAreaUIElement = Nothing
        Dim vr As VisibleRow = Nothing
Dim band As UltraGridBand
        Dim row As UltraGridRow = Nothing

        Dim rcRowConnector As Rectangle, rcRowElement As Rectangle
        Dim regionRect As Rectangle = Me.RectValue
Dim prevRowRect As New Rectangle( 0, 0, 0, 0 )
Dim rcParentRowRect As New Rectangle( 0, 0, 0, 0 )

' The sibling row connectors are created on demand, one per band level.
Dim siblingRowConnectors() As SiblingRowConnectorUIElement = Nothing
Dim lastSiblingRowConnector As SiblingRowConnectorUIElement = Nothing
Dim kLevel As Integer = 0, hl As Integer = 0, maxLevel As Integer = 0

' Sibling connectors are shown in multi-band display, or when band zero always shows
' expansion indicators. Controls that are not UltraGrid never show them.
Dim showRowConnectors As Boolean = viewStyleImpl.IsMultiBandDisplay
Dim rowsHaveBeenAdded As Boolean = False
Dim band1StExp As UltraGridBand

If Not showRowConnectors Then
band1StExp = Me.rsr.Layout.BandZero
If Not band1StExp Is Nothing AndAlso band1StExp.ExpansionIndicatorResolved = ShowExpansionIndicator.Always Then
	showRowConnectors = True
End If
End If

If TypeOf Me.ColScrollRegion.Layout.Grid Is UltraGrid Then
Else
showRowConnectors = False
End If

Dim showRowConnectorsInElements As Boolean = True
If showRowConnectorsInElements AndAlso showRowConnectors Then
' Entries are indexed by band HierarchicalLevel, one per allowed band depth.
siblingRowConnectors = New SiblingRowConnectorUIElement( Me.RowScrollRegion.Layout.MaxBandDepthEnforced - 1 ) {}

' The connector collection is only allocated when connectors are displayed.
'
newConnectors = New UIElementsCollection( Math.Max( 10, Me.rsr.VisibleRows.Count + 5 ) )
End If

' Indentation indicator support for the outlook group-by view style.
' We'll collect the first level rectangles into an array. We'll use it to position
' group-by row connector elements at the end.
'
Dim firstLevelRowRects() As Rectangle = Nothing
Dim firstLevelExpandStates() As Boolean = Nothing
Dim firstLevelRows() As VisibleRow = Nothing
Dim hasOutlookGroupBy As Boolean = False
If ViewStyleBand.OutlookGroupBy = Me.RowScrollRegion.Layout.ViewStyleBand Then
hasOutlookGroupBy = True
End If

' prevRowLevel ends as the deepest nesting level among the visible rows.
' topMostRowVisRow stays the first visible row unless a strictly deeper row exists. If
' the deepest row is at level 2, the arrays below get two entries, for levels 0 and 1.
Dim topMostRowVisRow As VisibleRow = _
If( Me.RowScrollRegion.VisibleRows.Count > 0, Me.RowScrollRegion.VisibleRows(0), Nothing )
Dim prevRowLevel As Integer = If( Not topMostRowVisRow Is Nothing, CalcVisibleRowLevel( topMostRowVisRow ), 0 )
Dim lLevel As Integer
Dim r As Integer = Me.rsr.VisibleRows.Count - 1

Do While r >= 0
lLevel = CalcVisibleRowLevel( Me.rsr.VisibleRows(r) )
If lLevel > prevRowLevel Then
	prevRowLevel = lLevel
	topMostRowVisRow = Me.rsr.VisibleRows(r)
End If
r -= 1
Loop
Dim prevFirstLevelRowRects() As Integer = Nothing

If prevRowLevel > 0 Then
firstLevelRowRects = New Rectangle( prevRowLevel - 1 ) {}
firstLevelExpandStates = New Boolean( prevRowLevel - 1 ) {}
firstLevelRows = New VisibleRow(prevRowLevel - 1) {}
prevFirstLevelRowRects = New Integer(prevRowLevel - 1) {}

Dim l As Integer
            Dim prevVisRow As VisibleRow
For l = 0 To prevFirstLevelRowRects.Length - 1
	prevFirstLevelRowRects(l) = 0
Next l

' Seeds the per-level state from the ancestors of that row, which may lie above
' the region. A group-by ancestor gets a 15-pixel-wide strip starting at the top
' inside the borders and marked open, so its indentation line runs in from the top
' edge. Any other ancestor gets an empty rect, which the loops skip.
prevVisRow = topMostRowVisRow.ParentVisibleRow
Do While Not prevVisRow Is Nothing
	lLevel = CalcVisibleRowLevel( prevVisRow )
	Dim rowRectInsideRgn As Rectangle = prevVisRow.GetDimensions( Me.ColScrollRegion, _
		VisibleRowDimensions.OutsideRow, DimOriginBase.OnScreen )

	firstLevelRows(lLevel) = prevVisRow
	If TypeOf prevVisRow.Row Is UltraGridGroupByRow Then
		firstLevelRowRects(lLevel) = Rectangle.Empty
		firstLevelRowRects(lLevel).X = rowRectInsideRgn.X
		firstLevelRowRects(lLevel).Width = 15
		firstLevelRowRects(lLevel).Y = RectInsideBorders.Top
		firstLevelExpandStates(lLevel) = True
	Else
		firstLevelRowRects(lLevel) = Rectangle.Empty
		firstLevelExpandStates(lLevel) = False
	End If

	prevVisRow = prevVisRow.ParentVisibleRow
Loop
End If

' Indentation connectors are drawn whenever any visible row is nested, whatever view
' style the check above found.
hasOutlookGroupBy = prevRowLevel > 0

Dim prevPrevVisibleRow As VisibleRow = Nothing
        Dim prevVisibleRow As VisibleRow = Nothing
Dim prevPrevNestLevel As Integer = -1, prevNestLevel As Integer = -1
Dim visibleRow As VisibleRow
Dim rowRect As Rectangle
For v = 0 To Me.rsr.VisibleRows.Count - 1
If v > 0 Then
	prevPrevVisibleRow = Me.rsr.VisibleRows( v - 1 )
End If

visibleRow = Me.rsr.VisibleRows( v )
rowRect = visibleRow.GetDimensions( Me.ColScrollRegion, _
	VisibleRowDimensions.OutsideRow, DimOriginBase.OnScreen )

If Not prevPrevVisibleRow Is Nothing Then
	prevPrevNestLevel = CalcVisibleRowLevel( prevPrevVisibleRow )
End If

If Not prevVisibleRow Is Nothing Then
	prevNestLevel = CalcVisibleRowLevel( prevVisibleRow )
End If

If hasOutlookGroupBy Then
	Dim currNestLevel As Integer = CalcVisibleRowLevel( visibleRow )

	' Draw the connectors that span from previous level to current level.
	'
	If Not prevPrevVisibleRow Is Nothing Then
		' When nesting drops, the connectors of the levels being left are closed.
		' A level is closed if it is at least the current level and below the
		' level of the row two places back. Setting its expand state to False
		' means each strip is emitted only once.
		For lLevel = currNestLevel To firstLevelRowRects.Length - 1
			If prevPrevNestLevel <= lLevel Then
				Exit For
			End If

			If Not firstLevelRowRects(lLevel).IsEmpty AndAlso firstLevelExpandStates(lLevel) Then
				Dim groupByRowConnector As GroupByRowConnectorUIElement = DirectCast( UIElement.ExtractExistingElement( oldElements, GetType( GroupByRowConnectorUIElement ), True ), GroupByRowConnectorUIElement )
				If Nothing Is groupByRowConnector Then
					groupByRowConnector = New GroupByRowConnectorUIElement( Me )
				End If

                            Dim groupByRow As UltraGridGroupByRow = TryCast(firstLevelRows(lLevel).Row, UltraGridGroupByRow)

                            groupByRowConnector.Initialize(groupByRow)

				' Extend the group-by row connector until the top of the current row, but not
				' beyond the top of a connector of a lower level that starts below it.
				'
				Dim rcNewGroupByRowConnector As Rectangle = firstLevelRowRects(lLevel)
				' A connector stops at the top of the current row. It stops sooner
				' at a summary footer recorded for a shallower level that starts
				' below the connector's top, so the line does not run through that
				' footer. Zero entries mean no footer was recorded for that level.
				Dim nConnectorBottom As Integer = rowRect.Top

				If Not prevFirstLevelRowRects Is Nothing Then
					For j As Integer = 0 To lLevel - 1
						If j >= prevFirstLevelRowRects.Length Then
							Exit For
						End If

						If prevFirstLevelRowRects(j) > rcNewGroupByRowConnector.Top AndAlso _
							prevFirstLevelRowRects(j) > 0 AndAlso _
							nConnectorBottom > prevFirstLevelRowRects(j) Then

							nConnectorBottom = prevFirstLevelRowRects(j)
						End If
					Next j
				End If

				rcNewGroupByRowConnector.Height = nConnectorBottom - rcNewGroupByRowConnector.Top
				groupByRowConnector.Rect = rcNewGroupByRowConnector

				Me.ChildElements.Add(groupByRowConnector)

				firstLevelExpandStates(lLevel) = False
			End If
		Next lLevel
	End If

	' Now save off the current first level row rect if the row is a group-by row.
	'
	If currNestLevel < firstLevelRowRects.Length Then
                    Dim groupByRow As UltraGridGroupByRow = TryCast(visibleRow.Row, UltraGridGroupByRow)

                    If Not groupByRow Is Nothing Then
                        Dim expand As Boolean = groupByRow.Expanded
			firstLevelExpandStates(currNestLevel) = expand
			' An expanded group-by row starts its level's strip at its own bottom
			' edge, so the line begins under the heading. A collapsed one sets Y
			' to -1 and is not marked open.
			firstLevelRowRects(currNestLevel).X = rowRect.X
			firstLevelRowRects(currNestLevel).Width = 15
			firstLevelRowRects(currNestLevel).Y = If( expand, rowRect.Bottom, -1 )
			firstLevelRows(currNestLevel) = visibleRow
                    End If
	End If

	' Now go thru the previous level row rects and extend all the connectors
	' to the bottom of this row.
	'
	Dim kk As Integer = 0
	' Every open shallower level is stretched to the bottom of this row. For
	' example, a strip starting at 120 and a row ending at 180 give a height of
	' 60.
	Do While kk < currNestLevel
		If Not firstLevelRowRects(kk).IsEmpty AndAlso firstLevelExpandStates(kk) Then
			firstLevelRowRects(kk).Height = rowRect.Bottom - firstLevelRowRects(kk).Top
		End If
		kk += 1
	Loop
End If

band = visibleRow.Row.Band
Dim vrLevel As Integer = CalcVisibleRowLevel( visibleRow )

Dim isGroupByRow As Boolean = TypeOf visibleRow.Row Is UltraGridGroupByRow

' This will add the UIElement back to the list of elements which will allow
' the list to manage incrementing the z-order of the UIElement appropriately.
If isGroupByRow Then
                prevGroupByRowElement = DirectCast(Me.AddRowHelper(oldElements, rowRect, visibleRow, False), GroupByRowUIElement)
            ElseIf visibleRow.Band.CardView Then
                prevCardArea = DirectCast(Me.AddRowHelper(oldElements, rowRect, visibleRow, False), CardAreaUIElement)
            Else
                ' The double top border is not skipped when the row shows band headers, the
                ' header and row-selector borders can merge, and the headers have height.
                Dim overlapTopBorder As Boolean = visibleRow.SkipDblTopBorderDisplay()

                ' When the row displays band headers whose borders can be merged with the borders
                ' of the headers and row selectors, the top border is not skipped.
                '
                If overlapTopBorder AndAlso visibleRow.HasHeader _
                    AndAlso visibleRow.Band.Layout.CanMergeAdjacentBorders(visibleRow.Band.BorderStyleHeaderResolved) _
                    AndAlso visibleRow.Band.Layout.CanMergeAdjacentBorders(visibleRow.Band.BorderStyleRowSelectorResolved) _
                    AndAlso visibleRow.Band.GetTotalHeaderHeight() > 0 Then

                    overlapTopBorder = False
                End If
                ' Hidden rows get no row element, but they still get their band headers and
                ' footers.
                If Not visibleRow.Row.HiddenResolved Then
                    prevRowElement = DirectCast(Me.AddRowHelper(oldElements, rowRect, visibleRow, overlapTopBorder), RowUIElement)
                End If
                If visibleRow.HasHeader Then
                    Me.AddBandHeaderHelper(oldElements, visibleRow.Band, visibleRow, 0, False)
                End If
            End If

' Render summary rows that are directly after the rows.
'
Me.AddSummaryFooterElement( oldElements, rowRect, visibleRow, prevFirstLevelRowRects )

rowsHaveBeenAdded = rowsHaveBeenAdded OrElse (Not prevRowElement Is Nothing OrElse Not prevGroupByRowElement Is Nothing OrElse Not prevCardArea Is Nothing)

If Not visibleRow.Band.CardView Then
	rcRowElement = rowRect

	' A single band without child bands and without expansion indicators
	' doesn't need any row connectors.
	'
	If row Is Nothing Then
		If showRowConnectors AndAlso band.ParentBand Is Nothing AndAlso Not band.HasChildBands() Then
			If band.ExpansionIndicatorResolved = ShowExpansionIndicator.Never OrElse band.ExpansionIndicatorResolved = ShowExpansionIndicator.Default Then
				showRowConnectors = False
			End If
		End If
	End If

	If showRowConnectors Then
		If showRowConnectorsInElements Then

			' Set row connector visibility flags
			'
			Dim drawNextRowConnector As Boolean = False, rowHasExpansionIndicator As Boolean = visibleRow.Row.HasExpansionIndicator

			hl = band.HierarchicalLevel

			Dim preRowAreaExtent As Integer = band.PreRowAreaExtent

			' This is the vertical middle of the row. For example, Top 100 and
			' Height 20 give 111.
			Dim rowBottomPlusHalfRow As Integer = rcRowElement.Top + 1 + rcRowElement.Height \ 2
			Dim prevSiblingIsGroupByRow As Boolean = Not visibleRow.Row.ParentRow Is Nothing AndAlso TypeOf visibleRow.Row.ParentRow Is UltraGridGroupByRow
			' The connector starts at the region's top when the line continues
			' from rows above, such as a previous sibling or a sibling in an
			' earlier band. It also starts there for the first row at a non-zero
			' level without fixed headers. Otherwise it starts at the row's
			' middle.
			If (Not prevSiblingIsGroupByRow OrElse visibleRow.Row.HasPrevSibling(False, True, IncludeRowTypes.TemplateAddRow)) AndAlso _
				( row Is Nothing AndAlso ( ( Not viewStyleImpl.HasFixedHeaders AndAlso hl > 0 ) OrElse _
					( visibleRow.Row.HasPrevSibling( False, True, IncludeRowTypes.TemplateAddRow ) OrElse _
					visibleRow.Row.HasSiblingInPrevSiblingBand(True, True) ) ) ) Then

				rcParentRowRect.Y = regionRect.Top
			Else
				rcParentRowRect.Y = rowBottomPlusHalfRow - 1
			End If

			rcParentRowRect.Height = rowBottomPlusHalfRow - rcParentRowRect.Top

			' This is a 5-pixel-wide strip whose middle pixel sits at half the
			' pre-row selector width from the row's left edge.
			rcParentRowRect.X = rcRowElement.Left + UltraGridBand.PRE_ROW_SELECTOR_WIDTH \ 2 - 2
			rcParentRowRect.Width = 5

			' Below the region's top, the strip moves down by half the expansion
			' indicator, rounded up, so it clears the indicator. A width of 9
			' moves it by 5.
			If rowHasExpansionIndicator AndAlso rcParentRowRect.Top > regionRect.Top Then
				rcParentRowRect.Offset( 0, (UltraGridBand.EXPANSION_INDICATOR_WIDTH + 1) \ 2 )
			End If

			' This is the first row placed, so no earlier row has drawn the trunk
			' lines of its ancestors. Each ancestor with a following sibling gets
			' its trunk added here. Without this, lines from rows scrolled above
			' the region would be missing.
			If row Is Nothing Then
				' This is the first row processed. Traverse the ancestor rows and add
				' the trunk connectors of the ancestors that have following siblings.
				' Otherwise the trunk lines would be missing.
				'
				Dim drawPrevRowConnector As Boolean = False

				vr = visibleRow.ParentVisibleRow
				Do While Not vr Is Nothing
					If Not TypeOf vr.Row Is UltraGridGroupByRow Then
						If vr.Row.HasNextSibling(False, True, IncludeRowTypes.TemplateAddRow) OrElse vr.Row.HasSiblingInNextSiblingBand(True, True) Then

							rcRowConnector = rcParentRowRect
							Dim ydelta As Integer = 0

							' Offset the connector by the difference between the origin of the
							' ancestor's band and the origin of the current band.
							'
							If visibleRow.Band.Layout.ViewStyleImpl.HasMultiRowTiers AndAlso visibleRow.Band.UseFixedHeadersResolved( Me.ColScrollRegion ) Then
								Dim rc1 As Integer = Me.ColScrollRegion.GetBandOrigin( vr.Band ) + vr.Band.GetFixedHeaders_OriginDelta( Me.ColScrollRegion )
								Dim rc2 As Integer = Me.ColScrollRegion.GetBandOrigin( visibleRow.Band ) + visibleRow.Band.GetFixedHeaders_OriginDelta( Me.ColScrollRegion )
								ydelta = rc1 - rc2
							Else
								ydelta = vr.Band.GetOrigin() - visibleRow.Band.GetOrigin()
							End If
							If TypeOf visibleRow.Row Is UltraGridGroupByRow Then
								ydelta -= visibleRow.Band.CalcGroupByRowIndent( DirectCast( visibleRow.Row, UltraGridGroupByRow ) )
							End If
							rcRowConnector.Offset( ydelta, 0 )

							If Not vr.Row.ParentRow Is Nothing Then
								Dim row1 As UltraGridRow = vr.Row.ParentRow
							End If

							If row Is Nothing AndAlso ((Not viewStyleImpl.HasFixedHeaders AndAlso hl > 0) OrElse _
								(vr.Row.HasPrevSibling(False, True, IncludeRowTypes.TemplateAddRow) OrElse vr.Row.HasSiblingInPrevSiblingBand(True, True))) Then

								rcRowConnector.Y = regionRect.Top
							Else
								rcRowConnector.Y = rowBottomPlusHalfRow - 1
							End If

							lastSiblingRowConnector = AddRowConnectorHelper( newConnectors, oldElements, rcRowConnector, vr.Band, _
								vr.Row, False )

							' Set the level corresponding to the band as the SiblingRowConnectorUIElement.
							'
							If Not lastSiblingRowConnector Is Nothing Then
								lastSiblingRowConnector.SetRowAboveTipEnabled( True )
								' The connector is stored under the ancestor's band
								' level so that later rows can extend it downward.
								siblingRowConnectors( vr.Band.HierarchicalLevel ) = lastSiblingRowConnector
							End If
						End If
					End If

					vr = vr.ParentVisibleRow
				Loop

				rcRowConnector = rcParentRowRect

				' The connector above the first row is skipped when the row is a
				' group-by row. It is also skipped when the previous visible
				' relative is a group-by row, because that row's own layout draws
				' it.
				If Not TypeOf row Is UltraGridGroupByRow AndAlso Not isGroupByRow Then
					If rowHasExpansionIndicator Then
						rcRowConnector.Height -= UltraGridBand.EXPANSION_INDICATOR_WIDTH \ 2
					End If

					If visibleRow.Row.ParentRow Is Nothing OrElse Not TypeOf visibleRow.Row.ParentRow Is UltraGridGroupByRow OrElse visibleRow.Row.Band.GetChildBandCount(True) > 0 Then
						If visibleRow.Row.HasPrevSibling(False, True, IncludeRowTypes.TemplateAddRow) _
							OrElse Not prevSiblingIsGroupByRow AndAlso visibleRow.Row.HasSiblingInPrevSiblingBand(True, True) Then

							' Don't add row connector that starts with a group-by row. This is done
							' by group-by row.
							'
							Dim nextVisRow As UltraGridRow = visibleRow.Row.GetPrevVisibleRelative(True, True, False)
							If Not nextVisRow Is Nothing AndAlso Not TypeOf nextVisRow Is UltraGridGroupByRow Then
								lastSiblingRowConnector = AddRowConnectorHelper(newConnectors, oldElements, rcRowConnector, nextVisRow.Band, nextVisRow, False)
								If Not lastSiblingRowConnector Is Nothing Then
									lastSiblingRowConnector.SetRowAboveTipEnabled(True)
								End If

								drawPrevRowConnector = True
							End If
						End If
					End If
				End If

				' Add the trunk if there are no multi-tier rows.
				'
				If Not viewStyleImpl.HasMultiRowTiers Then
					vr = visibleRow.ParentVisibleRow
					If Not vr Is Nothing AndAlso Not TypeOf vr.Row Is UltraGridGroupByRow AndAlso Not TypeOf visibleRow.Row Is UltraGridGroupByRow AndAlso Not drawPrevRowConnector Then
						lastSiblingRowConnector = Me.AddRowConnectorHelper( newConnectors, oldElements, _
							rcRowConnector, vr.Band, vr.Row, True )
						If Not lastSiblingRowConnector Is Nothing Then
							lastSiblingRowConnector.SetRowAboveTipEnabled( True )
						End If

						drawPrevRowConnector = True
					End If
				End If

				' Once a line above has been drawn, the working rect shrinks to a
				' 1-pixel rect at that line's bottom, pushed below the expansion
				' indicator if there is one. The next extension then starts there.
				If drawPrevRowConnector Then
					rcParentRowRect.Y = rcRowConnector.Bottom - 1
					If rowHasExpansionIndicator Then
						rcParentRowRect.Y += UltraGridBand.EXPANSION_INDICATOR_WIDTH
					End If
					rcParentRowRect.Height = 1
				End If

				If visibleRow.Row.HasNextSibling(False, True, IncludeRowTypes.TemplateAddRow) _
					OrElse visibleRow.Row.HasSiblingInNextSiblingBand(True, True) Then
					drawNextRowConnector = True
				End If

			ElseIf Not row.ParentCollection Is visibleRow.Row.ParentCollection Then
				If vrLevel < prevNestLevel OrElse Not viewStyleImpl.HasMultiRowTiers Then
					' We need to extend the previous level connector linked list pointed to by
					' the sibling connectors array.
					'
					If Not siblingRowConnectors(hl) Is Nothing Then
						rcRowConnector = siblingRowConnectors(hl).Rect
						rcRowConnector.Height = rcParentRowRect.Top - rcRowConnector.Top
						prevRowRect.Height = rcParentRowRect.Top - prevRowRect.Top

						' Adjust the height of the immediate parent connector so that it doesn't
						' overlap the expansion indicator of the row.
						'
						If rowHasExpansionIndicator Then
							rcRowConnector.Height -= UltraGridBand.EXPANSION_INDICATOR_WIDTH - 1
						End If

						siblingRowConnectors(hl).Rect = rcRowConnector
					End If

					' Make sure we reset the row connector of all the levels below this one.
					'
					For kLevel = hl To maxLevel
						siblingRowConnectors(kLevel) = Nothing
					Next kLevel

					' Only execute the code below if the visible row is not a group-by row. Otherwise
					' it will extend the row connector across the group-by row.
					'
					If Not visibleRow.Row.HiddenResolved AndAlso Not TypeOf visibleRow.Row Is UltraGridGroupByRow AndAlso Not viewStyleImpl.HasMultiRowTiers AndAlso Not TypeOf row Is UltraGridGroupByRow Then
						' For a plain row without tiers, the gap from the previous
						' row's bottom to this connector's top is filled, less the
						' indicator width, and kept at a height of at least 1.
						Dim sy As Integer = rcParentRowRect.Top
						rcParentRowRect.Y = prevRowRect.Bottom
						rcParentRowRect.Height = sy - prevRowRect.Bottom

						If rowHasExpansionIndicator Then
							rcParentRowRect.Height -= UltraGridBand.EXPANSION_INDICATOR_WIDTH
						End If

						' Minimum height is 1.
						rcParentRowRect.Height = Math.Max(1, rcParentRowRect.Height)

						If vrLevel > prevNestLevel Then
							vr = visibleRow.ParentVisibleRow

							If Not vr Is Nothing AndAlso Not TypeOf vr.Row Is UltraGridGroupByRow AndAlso Not TypeOf visibleRow.Row Is UltraGridGroupByRow Then
								rcRowConnector = rcParentRowRect
								Me.AddRowConnectorHelper(newConnectors, oldElements, _
														 rcRowConnector, _
														 vr.Band, _
														 vr.Row, True)

								rcParentRowRect.Y = rcRowConnector.Bottom

								If rowHasExpansionIndicator Then
									rcParentRowRect.Y += UltraGridBand.EXPANSION_INDICATOR_WIDTH
								End If

								rcParentRowRect.Height = 1
							End If
						End If

						drawNextRowConnector = True

					ElseIf visibleRow.Row.HasNextSibling( False, True, IncludeRowTypes.TemplateAddRow ) _
						OrElse visibleRow.Row.HasSiblingInNextSiblingBand( True, True ) Then

						drawNextRowConnector = True
					End If
				Else
					drawNextRowConnector = True
				End If

			ElseIf visibleRow.Row.HasPrevSibling( False, True, IncludeRowTypes.TemplateAddRow ) _
				OrElse visibleRow.Row.HasNextSibling( False, True, IncludeRowTypes.TemplateAddRow ) _
				OrElse visibleRow.Row.HasSiblingInNextSiblingBand( True, True ) _
				OrElse visibleRow.Row.HasSiblingInPrevSiblingBand( True, True ) Then
				drawNextRowConnector = True
			Else
				siblingRowConnectors(kLevel) = Nothing
			End If

			' Handle the drawing of the row connectors when setting up for the current row 
			'
			If drawNextRowConnector Then
				' The open connector at this level is extended to this row. It is
				' 1 pixel longer so that it meets the row's strip, or shorter by
				' the indicator width so that it stops above the indicator.
				If Not siblingRowConnectors(hl) Is Nothing Then
					rcRowConnector = siblingRowConnectors(hl).Rect

					' Adjust the height of the row connector and draw the connector.
					'
					rcRowConnector.Height = rcParentRowRect.Top - rcRowConnector.Top

					If rowHasExpansionIndicator Then
						rcRowConnector.Height -= UltraGridBand.EXPANSION_INDICATOR_WIDTH
					Else
						rcRowConnector.Height += 1
					End If

					siblingRowConnectors(hl).Rect = rcRowConnector
				End If

				' Don't add next row connector if there is a group-by row
				'
				If Not isGroupByRow Then
					' In group-by band make sure we don't add a row connector that starts with a group-by
					' row after the last data row because such a row connector is added by the 
					' group-by row's positioning code.
					'
					If visibleRow.Row.ParentRow Is Nothing OrElse Not TypeOf visibleRow.Row.ParentRow Is UltraGridGroupByRow OrElse visibleRow.Row.Band.GetChildBandCount(True) > 0 Then

						If visibleRow.Row.HasNextSibling(False, True, IncludeRowTypes.TemplateAddRow) _
							OrElse visibleRow.Row.HasSiblingInNextSiblingBand(True, True) Then

							' A strip whose bottom passes the region's bottom is
							' told to draw its lower tip. This is checked both
							' before and after the new connector replaces the
							' stored one.
							If Not siblingRowConnectors(hl) Is Nothing AndAlso rcParentRowRect.Bottom > regionRect.Bottom Then
								siblingRowConnectors(hl).SetRowBelowTipEnabled(True)
							End If

							siblingRowConnectors(hl) = Me.AddRowConnectorHelper(newConnectors, oldElements, rcParentRowRect, band, visibleRow.Row, False)

							' Let the connector know that it too should draw upto the last row.
							'
							If Not siblingRowConnectors(hl) Is Nothing AndAlso rcParentRowRect.Bottom > regionRect.Bottom Then
								siblingRowConnectors(hl).SetRowBelowTipEnabled(True)
							End If
						Else
							siblingRowConnectors(hl) = Nothing
						End If
					Else
						siblingRowConnectors(hl) = Nothing
					End If
				Else
					siblingRowConnectors(hl) = Nothing
				End If

				' Extend the row connectors of the ancestors that have following siblings.
				'
				vr = visibleRow.ParentVisibleRow
				Do While Not vr Is Nothing
					If Not TypeOf vr.Row Is UltraGridGroupByRow Then
						If vr.Row.HasNextSibling(False, True, IncludeRowTypes.TemplateAddRow) OrElse _
							vr.Row.HasSiblingInNextSiblingBand(True, True) Then

							kLevel = vr.Band.HierarchicalLevel
							If Not siblingRowConnectors(kLevel) Is Nothing Then
								rcRowConnector = siblingRowConnectors(kLevel).Rect

								' Extend the connector down to the current row.
								'
								rcRowConnector.Height = rcParentRowRect.Top - rcRowConnector.Top

								If rowHasExpansionIndicator AndAlso rcRowConnector.Height > UltraGridBand.EXPANSION_INDICATOR_WIDTH - 1 Then
									rcRowConnector.Height -= UltraGridBand.EXPANSION_INDICATOR_WIDTH - 1
								End If

								siblingRowConnectors(kLevel).Rect = rcRowConnector
							End If
						End If
					End If

					vr = vr.ParentVisibleRow
				Loop
			End If

			' Store off the current row and its corresponding nest level to be used by the next step.
			'
			row = visibleRow.Row
			maxLevel = hl

			prevRowRect = rcRowElement
			prevVisibleRow = visibleRow
		End If
	End If
End If
Next v

' Now add the last group-by row connectors of the indentation indicator.
'
Dim rc As Integer
' Strips still open after the last row run to the bottom inside the borders, again
' stopping at a recorded footer top of a shallower level.
If Not firstLevelRowRects Is Nothing Then
For rc = 0 To firstLevelRowRects.Length - 1
	If firstLevelRowRects(rc).IsEmpty OrElse Not firstLevelExpandStates(rc) Then
		Continue For
	End If

	Dim groupByRowConnector As GroupByRowConnectorUIElement = DirectCast(UIElement.ExtractExistingElement(oldElements, GetType( GroupByRowConnectorUIElement ), True ), GroupByRowConnectorUIElement )
	If Nothing Is groupByRowConnector Then
		groupByRowConnector = New GroupByRowConnectorUIElement(Me)
	End If
	groupByRowConnector.Initialize(TryCast(firstLevelRows(rc).Row, UltraGridGroupByRow))

	Dim rcNewGroupByRowConnector As Rectangle = firstLevelRowRects(rc)
	Dim nConnectorBottom As Integer = RectInsideBorders.Bottom

	If Not prevFirstLevelRowRects Is Nothing Then
		For j As Integer = 0 To rc - 1
			If j >= prevFirstLevelRowRects.Length Then
				Exit For
			End If

			If prevFirstLevelRowRects(j) > rcNewGroupByRowConnector.Top AndAlso prevFirstLevelRowRects(j) > 0 AndAlso nConnectorBottom > prevFirstLevelRowRects(j) Then
				nConnectorBottom = prevFirstLevelRowRects(j)
			End If
		Next j
	End If

	rcNewGroupByRowConnector.Height = nConnectorBottom - rcNewGroupByRowConnector.Top
	groupByRowConnector.Rect = rcNewGroupByRowConnector

	Me.ChildElements.Add( groupByRowConnector )
Next rc
End If

If showRowConnectors AndAlso Not row Is Nothing Then

If showRowConnectorsInElements Then

	' In the end we need to extend the sibling row connectors of the last row and
	' its ancestors to the bottom of the region.
	'
	Dim trow As UltraGridRow = row

                ' The last placed row and each of its ancestors with a following sibling
                ' stretch their lines to the region's bottom, because those siblings lie below
                ' the visible area.
                Do While Not trow Is Nothing
                    If Not TypeOf trow Is UltraGridGroupByRow Then
                        If trow.HasNextSibling(False, True, IncludeRowTypes.TemplateAddRow) _
                            OrElse trow.HasSiblingInNextSiblingBand(True, True) Then

                            kLevel = trow.Band.HierarchicalLevel
                            If Not siblingRowConnectors(kLevel) Is Nothing Then
                                rcRowConnector = siblingRowConnectors(kLevel).Rect
                                rcRowConnector.Height = regionRect.Bottom - rcRowConnector.Top

                                siblingRowConnectors(kLevel).Rect = rcRowConnector

                                ' Let the connector know that it too should draw upto the last row.
                                '
                                siblingRowConnectors(kLevel).SetRowBelowTipEnabled(True)
                            End If
                        End If
                    End If

                    trow = trow.ParentRow
                Loop
            End If

        End If

        ' Headers are added after the rows and indentation connectors, so they come later in
        ' the child list.
        Me.PositionFixedHeaders(oldElements, rowsHaveBeenAdded)

        ' Finally add all the new connector elements created.
        '
If Not newConnectors Is Nothing Then

' Sibling connectors are gathered apart and added last, after the headers.
For e As Integer = 0 To newConnectors.Count - 1
	Me.ChildElements.Add( newConnectors( e ) )
Next e
End If

' Dispose those elements that were not used.
'
        For Each oldElement As UIElement In oldElements
            If Not oldElement Is Nothing Then
                oldElement.Dispose()
            End If
        Next
    End Sub

''' <summary>
''' Helper function to add row connector elements.
''' </summary>
''' <param name="newConnectors">New connector element collection</param>
''' <param name="oldElements">Old unused elements</param>
''' <param name="rcRowConnector">rect of the connector</param>
''' <param name="parentBand">parent band of the connector</param>
''' <param name="parentRow">parent row of the connector</param>
''' <param name="firstChildConnector">indicates whether the passed in connector is a first child connector or the middle one</param>
    Private Function AddRowConnectorHelper(newConnectors As UIElementsCollection, oldElements As UIElementsCollection, rcRowConnector As Rectangle, _
        parentBand As UltraGridBand, parentRow As UltraGridRow, firstChildConnector As Boolean) As SiblingRowConnectorUIElement
        ' A connector outside this element gives Nothing, and every caller checks for that
        ' before using it.
        If Not rcRowConnector.IntersectsWith(Me.RectValue) Then
            Return Nothing
        End If

        Dim lm As SiblingRowConnectorUIElement = DirectCast(UIElement.ExtractExistingElement(oldElements, GetType(SiblingRowConnectorUIElement), True), SiblingRowConnectorUIElement)

        If lm Is Nothing Then
            lm = New SiblingRowConnectorUIElement(Me)
        End If

        lm.Initialize(parentBand, parentRow, firstChildConnector)
        lm.Rect = rcRowConnector

        newConnectors.Add(lm)
        Return lm
    End Function

    ''' <summary>
    ''' Helper function to position fixed headers.
    ''' </summary>
    ''' <param name="oldElements">Old unused elements</param>
    ''' <param name="rowsHaveBeenAdded">Indicates whether any row elements have been added.</param>
    Private Sub PositionFixedHeaders(oldElements As UIElementsCollection, rowsHaveBeenAdded As Boolean)
        Dim viewStyleImpl As ViewStyleBase = Me.rsr.Layout.ViewStyleImpl
        ' With no rows placed and no fixed headers, band 0's header is still shown. Its
        ' summary footer is requested as well.
        If Not viewStyleImpl.HasFixedHeaders AndAlso Not rowsHaveBeenAdded AndAlso Me.ColScrollRegion.Layout.Bands.Count > 0 Then
            Me.AddBandHeaderHelper(oldElements, Me.rsr.Layout.Bands(0), Nothing, 0, False, True)
        End If

        ' Added support for fixed headers.
        '
        Dim cnt As Integer = 0
        ' fixedBands is sized to the maximum band depth, and cnt receives how many entries
        ' GetFixedHeaderBands filled.
        Dim fixedBands(Me.RowScrollRegion.Layout.MaxBandDepthEnforced - 1) As UltraGridBand
        Dim rowHeight As Integer = viewStyleImpl.GetFixedHeaderHeight()
        Dim forceAlignLeft As Boolean = Not viewStyleImpl.IsMultiBandDisplay

        viewStyleImpl.GetFixedHeaderBands(Me.RowScrollRegion.VisibleRows, fixedBands, cnt)

        For b As Integer = 0 To cnt - 1
            Me.AddBandHeaderHelper(oldElements, fixedBands(b), Nothing, rowHeight, forceAlignLeft)
        Next
    End Sub

    ''' <summary>
    ''' Extracts and returns a reusable row UIElement or CardAreaUIElement from the given element collection.
    ''' </summary>
    ''' <param name="oldElements">Collection of elements that can be reused.</param>
    ''' <param name="rcElement">The rectangle into which the row element is to be positioned.</param>
    ''' <param name="visibleRow">The row to be displayed.</param>
    ''' <param name="overlapTopBorder">Indicates whether the row element overlaps its top border.</param>
    ''' <remarks>If compatible element is not found then creates new element.</remarks>
    Private Function AddRowHelper(oldElements As UIElementsCollection, rcElement As Rectangle, visibleRow As VisibleRow, overlapTopBorder As Boolean) As UIElement
        ' Don't add the element if it doesn't intersect with the visible portion of the region
        '
        If Not rcElement.IntersectsWith(Me.RectValue) Then
            Return Nothing
        End If

        Dim element As UIElement = Nothing
        Dim newElement As UIElement
        Dim row As UltraGridRow = visibleRow.Row

        If Not oldElements Is Nothing Then
            For i As Integer = 0 To oldElements.Count - 1
                If TypeOf row Is UltraGridGroupByRow Then
                    newElement = TryCast(oldElements(i), GroupByRowUIElement)
                ElseIf row.Band.CardView Then
                    newElement = TryCast(oldElements(i), CardAreaUIElement)
                Else
                    newElement = TryCast(oldElements(i), RowUIElement)
                End If

                If Not newElement Is Nothing AndAlso Not newElement.Disposed Then
                    If TypeOf row Is UltraGridGroupByRow Then
                        If CType(newElement, GroupByRowUIElement).GroupByRow IsNot row Then
                            Continue For
                        End If
                    ElseIf row.Band.CardView Then
                        If DirectCast(newElement, CardAreaUIElement).FirstVisibleRow Is Nothing Then
                            Continue For
                        ElseIf DirectCast(newElement, CardAreaUIElement).FirstVisibleRow.ParentCollection IsNot row.ParentCollection Then
                            Continue For
                        End If
                    Else
                        If DirectCast(newElement, RowUIElement).Row Is row Then
                            ' We need to reset overlapTopBorder.
                            ' 
                            DirectCast(newElement, RowUIElement).InitializeOverlapTopBorder(overlapTopBorder)
                        Else
                            Continue For
                        End If
                    End If

                    ' Remove the element from the list by setting the array slot to null
                    ' to prevent nesting.
                    '
                    element = newElement
                    oldElements(i) = Nothing
                    Exit For
                End If
            Next i
        End If

        If Not element Is Nothing Then

            ' An element was found that can be used.
            ' -----------------------------------------------------------------------------
            Dim currentRect As Rectangle = element.Rect
            Dim parentSize As Size

            If TypeOf row Is UltraGridGroupByRow Then
                parentSize = DirectCast(element, GroupByRowUIElement).OrigParentSize

            ElseIf row.Band.CardView Then
                parentSize = DirectCast(element, CardAreaUIElement).OrigParentSize
            Else
                parentSize = DirectCast(element, RowUIElement).OrigParentSize
            End If


            ' With the same left edge and the same size as before, the element is only shifted
            ' vertically. Any other change re-initializes it and sets its rect.
            If currentRect.Left = rcElement.Left AndAlso parentSize = rcElement.Size Then

                ' Only the vertical position changed, so just offset the element.
                '
                element.Offset(rcElement.Left - currentRect.Left, rcElement.Top - currentRect.Top, True)
            Else
                If TypeOf row Is UltraGridGroupByRow Then
                    DirectCast(element, GroupByRowUIElement).InitializeRow(TryCast(row, UltraGridGroupByRow))
                ElseIf row.Band.CardView Then
                    DirectCast(element, CardAreaUIElement).InitializeRow(row)
                Else
                    DirectCast(element, RowUIElement).InitializeRow(row)
                End If
                element.Rect = rcElement
            End If

            ' We need to recalculate the width of each card after cards that are
            ' bumped below are squeezed or expanded.
            '
            If visibleRow.IsCardArea Then
                Me.CardRowSizingHelper(TryCast(element, CardAreaUIElement))
            End If

            ' Move the element back to it's expected position
            '
            Me.ChildElements.Add(element)

            If visibleRow.IsCardArea Then
                Me.AddCardAreaBandHeaderHelper(oldElements, element, visibleRow)
            End If

            Return element
        End If

        '  Search in reverse order so we get the last cached row that was removed
        '  from the collection
        '
        For j As Integer = oldElements.Count - 1 To 0 Step -1
            If TypeOf row Is UltraGridGroupByRow Then
                newElement = TryCast(oldElements(j), GroupByRowUIElement)
            ElseIf row.Band.CardView Then
                newElement = TryCast(oldElements(j), CardAreaUIElement)
            Else
                newElement = TryCast(oldElements(j), RowUIElement)
            End If

            If Not newElement Is Nothing AndAlso Not newElement.Disposed Then
                ' We are reusing the same element and only initialize it with the new row below.
                '
                element = newElement

                ' We need to remove the element from the old list
                '
                oldElements(j) = Nothing
                Exit For
            End If
        Next j

        If TypeOf row Is UltraGridGroupByRow Then
            If element Is Nothing Then
                element = New GroupByRowUIElement(Me)
            End If

            DirectCast(element, GroupByRowUIElement).InitializeRow(TryCast(row, UltraGridGroupByRow))
        ElseIf row.Band.CardView Then

            If element Is Nothing Then
                element = New CardAreaUIElement(Me)
            End If

            DirectCast(element, CardAreaUIElement).InitializeRow(row)
        Else
            If element Is Nothing Then
                element = New RowUIElement(Me)
            End If

            DirectCast(element, RowUIElement).InitializeRow(row)
            DirectCast(element, RowUIElement).InitializeOverlapTopBorder(overlapTopBorder)
        End If

        ' Move the element back to it's expected position
        '
        element.Rect = rcElement

        ' We need to recalculate the width of each card after cards that are
        ' bumped below are squeezed or expanded.
        '
        If visibleRow.IsCardArea Then
            Me.CardRowSizingHelper(TryCast(element, CardAreaUIElement))
        End If

        Me.ChildElements.Add(element)

        If visibleRow.IsCardArea Then
            Me.AddCardAreaBandHeaderHelper(oldElements, element, visibleRow)
        End If

        Return element
    End Function

    ''' <summary>
    ''' Helper function to process card area band headers.
    ''' </summary>
    ''' <param name="oldElements">Unused elements collection</param>
    ''' <param name="cardAreaElement">current card area element</param>
    ''' <param name="visibleRow">visibleRow element</param>
    Private Sub AddCardAreaBandHeaderHelper(oldElements As UIElementsCollection, cardAreaElement As UIElement, visibleRow As VisibleRow)
        If Not visibleRow.IsCardArea OrElse Not visibleRow.HasHeader Then
            Return
        End If

        Dim headerRect As Rectangle = cardAreaElement.Rect
        headerRect.Y = visibleRow.GetTopInClient()
        headerRect.Height = visibleRow.Band.GetTotalHeaderHeight()

        Me.AddBandHeaderHelper(oldElements, visibleRow.Band, headerRect, False, visibleRow)
    End Sub

    ''' <summary>
    ''' Helper function to resize last card in the row and bump down cards as necessary.
    ''' </summary>
    ''' <param name="cardRowElement">Card area element.</param>
    Private Sub CardRowSizingHelper(cardRowElement As CardAreaUIElement)
        Dim rcCardArea As Rectangle

        ' Without group-by rows, the card area of the first band fills the rest of the region.
        '
        If cardRowElement.Rows.Band.Index = 0 Then
            If Not cardRowElement.Rows.Band.HasGroupBySortColumns OrElse Not cardRowElement.Rows.Band.Layout.ViewStyleImpl.SupportsGroupByRows Then
                rcCardArea = RectInsideBorders
                rcCardArea.Y = cardRowElement.Rect.Top
                rcCardArea.Height = RectInsideBorders.Bottom - rcCardArea.Top
                cardRowElement.Rect = rcCardArea
                Return
            End If
        End If

        ' Otherwise the width is the smaller of the space available and the width required,
        ' and a negative required width takes all the space. For example, Left 50 and Right
        ' 650 give 600, and a required width of 420 gives 420.
        Dim rectSpaceAvailable As Integer = RectInsideBorders.Right - cardRowElement.Rect.Left
        Dim requiredWidth As Integer = cardRowElement.CalculateRequiredCardAreaWidth(rectSpaceAvailable)
        Dim lastWidth As Integer = 0

        If requiredWidth < 0 Then
            lastWidth = rectSpaceAvailable
        Else
            lastWidth = Math.Min(rectSpaceAvailable, requiredWidth)
        End If

        Dim rowFillRect As New Rectangle(cardRowElement.Rect.X, cardRowElement.Rect.Y, lastWidth, cardRowElement.Rect.Height)
        cardRowElement.Rect = Rectangle.Intersect(RectInsideBorders, rowFillRect)
    End Sub

''' <summary>
''' Extract band header ui elements.
''' </summary>
''' <param name="oldElements">The collection of pre-existing UIElements that can be reused.</param>
''' <param name="band">The band whose header is positioned.</param>
''' <param name="vr">The visible row, or Nothing.</param>
''' <param name="fixedHeaderHeight">The height of the fixed header area.</param>
''' <param name="forceAlignLeft">Indicates whether the header is aligned to the left.</param>
    Private Sub AddBandHeaderHelper(oldElements As UIElementsCollection, band As UltraGridBand, vr As VisibleRow, _
        fixedHeaderHeight As Integer, forceAlignLeft As Boolean)
        Me.AddBandHeaderHelper(oldElements, band, vr, fixedHeaderHeight, forceAlignLeft, False)
    End Sub


''' <summary>
''' Extract band header ui elements.
''' </summary>
''' <param name="oldElements">The collection of pre-existing UIElements that can be reused.</param>
''' <param name="band">The band whose header is positioned.</param>
''' <param name="vr">The visible row, or Nothing.</param>
''' <param name="fixedHeaderHeight">The height of the fixed header area.</param>
''' <param name="forceAlignLeft">Indicates whether the header is aligned to the left.</param>
''' <param name="addSummaryFooter">Indicates whether a summary footer is added after the root band header.</param>
    Private Sub AddBandHeaderHelper(oldElements As UIElementsCollection, band As UltraGridBand, vr As VisibleRow, _
        fixedHeaderHeight As Integer, forceAlignLeft As Boolean, addSummaryFooter As Boolean)
        Dim bandLeft As Integer = Me.ColScrollRegion.GetBandOrigin(band)
        Dim bandWidth As Integer = Me.ColScrollRegion.GetBandExtent(band)

        Dim preRowAreaExtent As Integer = band.PreRowAreaExtent

        ' The header is stretched to start at 0. For example, origin 30 and extent 500 give
        ' left 0 and width 530. Over group-by rows, the pre-row area is dropped.
        If (forceAlignLeft) Then
            ' adjust the rectangle to span from 0 to width of band.
            bandWidth = bandWidth + bandLeft
            bandLeft = 0

            Dim isGroupByRows As Boolean = Me.ColScrollRegion.Layout.Rows.IsGroupByRows

            If isGroupByRows Then
                preRowAreaExtent = 0
            End If
        End If

        ' The horizontal scroll position is subtracted, so the header moves with the column
        ' region. Without a visible row, the header sits at this element's top.
        Dim rcHeader As New Rectangle( _
                                     bandLeft + preRowAreaExtent + Me.csr.Origin - Me.csr.Position + band.GetFixedHeaders_OriginDelta(Me.csr), _
                                     If(Not vr Is Nothing, vr.GetTop() + Me.rsr.Origin, Me.Rect.Top), _
                                     bandWidth - preRowAreaExtent - band.GetFixedHeaders_ExtentDelta(Me.csr) + band.GetFixedHeaders_BandHeader_SummaryFooter_RightDelta(Me.csr), _
                                     band.GetTotalHeaderHeight())

        ' Offset the band header if the fixedHeaderHeight was provided and is greater
        ' than the totalHeaderHeight of the band.
        '
        If fixedHeaderHeight > 0 AndAlso fixedHeaderHeight > rcHeader.Height Then
            rcHeader.Offset(0, fixedHeaderHeight - rcHeader.Height)
        End If

        ' Headers with no width or height are not added.
        If rcHeader.Width <= 0 OrElse rcHeader.Height <= 0 Then
            Return
        End If

        Me.AddBandHeaderHelper(oldElements, band, rcHeader, forceAlignLeft, vr)

        ' If we added the root level band header, then add the summary footer after it.
        '
        If addSummaryFooter _
            AndAlso Not band Is Nothing AndAlso band.ParentBand Is Nothing _
            AndAlso Not band.Layout Is Nothing _
            AndAlso Not band.Layout.Rows Is Nothing AndAlso band.Layout.Rows.Count = 0 _
            AndAlso vr Is Nothing Then

            Dim rows As RowsCollection = band.Layout.Rows

            If rows.HasSummaryValues Then
                Dim summaryFooterHeight As Integer = rows.SummaryValues.GetSummaryFooterHeight()

                If summaryFooterHeight > 0 Then
                    Dim summaryFooterRect As Rectangle = rcHeader
                    summaryFooterRect.Y = summaryFooterRect.Bottom
                    summaryFooterRect.Height = summaryFooterHeight

                    Dim summaryFooterElement As SummaryFooterUIElement = DirectCast( _
                        UIElement.ExtractExistingElement( oldElements, GetType( SummaryFooterUIElement ), True ), SummaryFooterUIElement )
                    If Nothing Is summaryFooterElement Then
                        summaryFooterElement = New SummaryFooterUIElement(Me, rows)
                    End If
                    summaryFooterElement.Initialize(rows)
                    summaryFooterElement.Rect = summaryFooterRect

                    Me.ChildElements.Add(summaryFooterElement)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Helper function for adding band header element.
    ''' </summary>
    ''' <param name="oldElements">The collection of pre-existing UIElements that can be reused.</param>
    ''' <param name="band">The band for which header element is to be positioned.</param>
    ''' <param name="headerRect">The rectangle of the header element.</param>
    ''' <param name="forceAlignLeft">Indicates whether the header is aligned to the left.</param>
    ''' <param name="visibleRow">The visible row.</param>
    Private Sub AddBandHeaderHelper(oldElements As UIElementsCollection, band As UltraGridBand, headerRect As Rectangle, _
        forceAlignLeft As Boolean, visibleRow As VisibleRow)
        ' Don't add the element if it doesn't intersect with the visible portion of the region
        '
        If Not headerRect.IntersectsWith(Me.RectValue) Then
            Return
        End If

        Dim bhe As BandHeadersUIElement = DirectCast(UIElement.ExtractExistingElement(oldElements, GetType(BandHeadersUIElement), True), BandHeadersUIElement)

        If bhe Is Nothing Then
            bhe = New BandHeadersUIElement(Me)
        End If

        ' Rows come from the visible row's collection. For band 0 with no visible row, the
        ' layout's root rows are used. A card area passes no row.
        Dim rows As RowsCollection = If(Not visibleRow Is Nothing, visibleRow.Row.ParentCollection, Nothing)
        If rows Is Nothing AndAlso band.Index = 0 Then
            rows = band.Layout.Rows
        End If
        bhe.InitializeBand(band, forceAlignLeft, rows, If(Not visibleRow Is Nothing AndAlso Not visibleRow.IsCardArea, visibleRow.Row, Nothing))

        bhe.Rect = headerRect

        Me.ChildElements.Add(bhe)
    End Sub

''' <summary>
''' This element paints no background of its own.
''' </summary>
Protected Overrides Sub DrawBackColor( ByRef drawParams As UIElementDrawParams )
End Sub

Protected Overrides Sub DrawImageBackground( ByRef drawParams As UIElementDrawParams )
End Sub

''' <summary>
''' Panning is offered only when the grid's active row region, which is not necessarily this
''' one, would show a scrollbar.
''' </summary>
Protected Overrides ReadOnly Property SupportsVerticalMousePanning As Boolean
Get
Dim g As UltraGridBase = TryCast( Me.Control, UltraGridBase )
If Not g Is Nothing AndAlso g.ActiveRowScrollRegion.WillScrollbarBeShown() Then
	Return True
End If

Return False
End Get
End Property

Protected Overrides ReadOnly Property SupportsHorizontalMousePanning As Boolean
Get
Dim g As UltraGridBase = TryCast(Me.Control, UltraGridBase)

If Not g Is Nothing AndAlso g.ActiveColScrollRegion.WillScrollbarBeShown() Then
	Return True
End If

Return False
End Get
End Property

''' <summary>
''' Pans under 200 scroll one line. Larger pans scroll one line per 100, so 350 scrolls 3
''' lines. Negative deltas scroll up.
''' </summary>
Protected Overrides Sub OnMousePanVertical( delta As Integer )
Dim absDelta As Integer = Math.Abs( delta )
Dim scrollCount As Integer = 1

If absDelta >= 200 Then
scrollCount = absDelta \ 100
End If

Dim scrollAction As RowScrollAction = RowScrollAction.LineDown

If delta < 0 Then
scrollAction = RowScrollAction.LineUp
End If

Dim i As Integer

For i = 1 To scrollCount
Me.rsr.Scroll( scrollAction )
Next i
End Sub

''' <summary>
''' Pans under 100 scroll one column step. Larger pans scroll one step per 50, so 250
''' scrolls 5. Negative deltas scroll left.
''' </summary>
Protected Overrides Sub OnMousePanHorizontal( delta As Integer )
Dim absDelta As Integer = Math.Abs( delta )
Dim scrollCount As Integer = 1

If absDelta >= 100 Then
scrollCount = absDelta \ 50
End If

Dim scrollAction As ColScrollAction = ColScrollAction.LineRight

If delta < 0 Then
scrollAction = ColScrollAction.LineLeft
End If

Dim i As Integer

For i = 1 To scrollCount
Me.csr.Scroll( scrollAction )
Next i
End Sub

    ''' <summary>
    ''' Returns true.
    ''' </summary>
    Public Overrides ReadOnly Property IsAccessibleElement As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Gets the object that provides Accessibility support (ex. for screen reading products)
    ''' </summary>
    ''' <remarks>
    ''' <p class="body">Creates and returns an accessible object instance that can be used to provide support for Accessibility to an <see cref="UltraGrid"/> instance.</p>
    ''' </remarks>
    ''' <seealso cref="RowColRegionIntersectionUIElement"/>
    ''' <seealso cref="RowColRegionIntersectionUIElement.RowColRegionAccessibleObject"/>
    ''' <seealso cref="IsAccessibleElement"/>
    ''' <seealso cref="UltraGrid.AccessibilityObject"/>
    ''' <seealso cref="UltraGrid.CreateAccessibilityInstance"/>
    Public Overrides ReadOnly Property AccessibilityInstance As AccessibleObject
        Get
            ' The object is created once and then kept. Without a grid it stays Nothing, and
            ' creation is tried again on the next access.
            If Me.accessibilityObject Is Nothing Then

                Dim grid As UltraGridBase = Me.RowScrollRegion.Layout.Grid

                If Not grid Is Nothing Then

                    Me.accessibilityObject = grid.CreateAccessibilityInstance(Me)
                End If
            End If

            Return Me.accessibilityObject
        End Get
    End Property

    Private accessibilityObject As AccessibleObject

    ''' <summary>
    ''' Represents the <see cref="RowColRegionIntersectionUIElement"/> in the user interface. This class is used by Accessibility client applications.
    ''' </summary>
    Public Class RowColRegionAccessibleObject
        Inherits UIElementAccessibleObject
        Private rowColElement As RowColRegionIntersectionUIElement

        Public Sub New(rowColElement As RowColRegionIntersectionUIElement)

            MyBase.New(rowColElement, AccessibleRole.Grouping, SR.GetString("AccessibleName_RowColRegion"))

            Me.rowColElement = rowColElement
        End Sub

        Public Overrides ReadOnly Property DefaultAction As String
            Get
                Return SR.GetString("DefaultAction_RowColRegion")
            End Get
        End Property

        ''' <summary>
        ''' Makes this element's row and column regions the grid's active pair. Nothing happens
        ''' while the element is disabled.
        ''' </summary>
        Public Overrides Sub DoDefaultAction()
            If rowColElement.Enabled Then

                Dim rsr As RowScrollRegion = rowColElement.RowScrollRegion
                Dim csr As ColScrollRegion = rowColElement.ColScrollRegion

                If Not rsr Is Nothing AndAlso Not csr Is Nothing Then

                    rsr.Layout.Grid.ActiveRowScrollRegion = rsr
                    csr.Layout.Grid.ActiveColScrollRegion = csr
                End If
            End If
        End Sub

        Public Overrides Function GetChild(index As Integer) As AccessibleObject
            Return Nothing
        End Function

        Public Overrides Function GetChildCount() As Integer
            Return 0
        End Function

        Public Overrides Function GetFocused() As AccessibleObject
            Return Nothing
        End Function

        Public Overrides Function GetSelected() As AccessibleObject
            Dim ultraGrid As UltraGridBase = Me.Grid

            If ultraGrid Is Nothing Then
                Return Nothing
            End If

            If ultraGrid.ActiveColScrollRegion IsNot rowColElement.ColScrollRegion OrElse ultraGrid.ActiveRowScrollRegion IsNot rowColElement.RowScrollRegion Then
                Return Nothing
            End If

            Return Me
        End Function

        ''' <summary>
        ''' x and y are screen coordinates, converted to client coordinates for
        ''' ElementFromPoint. Only the active intersection searches rows, then band headers,
        ''' then card labels, then the card scrollbar. A point outside the bounds gives Nothing.
        ''' </summary>
        Public Overrides Function HitTest(x As Integer, y As Integer) As AccessibleObject
            Dim ultraGrid As UltraGridBase = Me.Grid

            If ultraGrid Is Nothing Then
                Return MyBase.AccessibleObject
            End If

            Dim point As New Point(x, y)

            If Not Me.Bounds.Contains(point) Then
                Return Nothing
            End If

            Dim rowsRegion As RowScrollRegion = ultraGrid.DisplayLayout.ActiveRowScrollRegion
            Dim colsRegion As ColScrollRegion = ultraGrid.DisplayLayout.ActiveColScrollRegion

            If rowColElement.RowScrollRegion Is rowsRegion AndAlso rowColElement.ColScrollRegion Is colsRegion Then

                For Each visibleRow As VisibleRow In rowsRegion.VisibleRows

                    If visibleRow.Row.AccessibilityObject.Bounds.Contains(point) Then
                        Return visibleRow.Row.AccessibilityObject.HitTest(x, y)
                    End If
                Next

                Dim underlyingElement As UIElement = MyBase.UIElement.ElementFromPoint(ultraGrid.PointToClient(New Point(x, y)))

                If Not underlyingElement Is Nothing Then

                    Dim bandHeadersElement As BandHeadersUIElement = TryCast(underlyingElement.GetAncestor(GetType(BandHeadersUIElement)), BandHeadersUIElement)

                    If Not bandHeadersElement Is Nothing Then

                        Dim row As UltraGridRow = TryCast(bandHeadersElement.GetContext(GetType(UltraGridRow), False), UltraGridRow)

                        Dim colHeaders As AccessibleObject

                        If Not row Is Nothing Then
                            colHeaders = row.ColHeadersAccessibilityObject
                        Else
                            colHeaders = bandHeadersElement.Band.ColHeadersAccessibilityObject
                        End If

                        If Not colHeaders Is Nothing Then
                            If colHeaders.Bounds.Contains(point) Then

                                Return colHeaders.HitTest(x, y)
                            End If
                        End If

                    Else
                        Dim cardLabelArea As CardLabelAreaUIElement = TryCast(underlyingElement.GetAncestor(GetType(CardLabelAreaUIElement)), CardLabelAreaUIElement)

                        If Not cardLabelArea Is Nothing Then

                            Dim colHeaders As AccessibleObject

                            If Not cardLabelArea.CardAreaElement Is Nothing AndAlso Not cardLabelArea.CardAreaElement.Rows Is Nothing AndAlso Not cardLabelArea.CardAreaElement.Rows.ParentRow Is Nothing Then

                                Dim row As UltraGridRow = cardLabelArea.CardAreaElement.Rows.ParentRow

                                colHeaders = row.ChildBands(cardLabelArea.Band).CardLabelsAccessibilityObject

                            Else

                                Dim row As UltraGridRow = TryCast(cardLabelArea.GetContext(GetType(UltraGridRow), False), UltraGridRow)

                                If Not row Is Nothing Then
                                    colHeaders = row.ColHeadersAccessibilityObject
                                Else
                                    colHeaders = cardLabelArea.Band.ColHeadersAccessibilityObject
                                End If
                            End If

                            If Not colHeaders Is Nothing Then

                                If colHeaders.Bounds.Contains(point) Then

                                    Return colHeaders.HitTest(x, y)
                                End If
                            End If

                        Else

                            Dim cardAreaElement As CardAreaUIElement = TryCast(underlyingElement.GetAncestor(GetType(CardAreaUIElement)), CardAreaUIElement)

                            If Not cardAreaElement Is Nothing Then

                                Dim cardScrollbarAccessibilityObject As AccessibleObject = cardAreaElement.Band.CardScrollbarAccessibilityObject

                                If Not cardScrollbarAccessibilityObject Is Nothing Then

                                    If cardScrollbarAccessibilityObject.Bounds.Contains(point) Then

                                        Return cardScrollbarAccessibilityObject.HitTest(x, y)
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If

            Return MyBase.HitTest(x, y)
        End Function

        ''' <summary>
        ''' First child is the top template row, else the first root row, else band 0's card
        ''' scrollbar. Last child checks these in reverse order. Both give Nothing unless this
        ''' is the active intersection. Other directions go to the base.
        ''' </summary>
        Public Overrides Function Navigate(navdir As AccessibleNavigation) As AccessibleObject
            Dim dataArea As DataAreaUIElement = Me.DataAreaElement

            If dataArea Is Nothing Then
                Return Nothing
            End If

            Dim ultraGrid As UltraGridBase = Me.Grid

            If ultraGrid Is Nothing Then
                Return Nothing
            End If

            Dim rowsRegion As RowScrollRegion = rowColElement.RowScrollRegion
            Dim colRegion As ColScrollRegion = rowColElement.ColScrollRegion

            Select Case navdir

                Case AccessibleNavigation.FirstChild

                    If ultraGrid.ActiveColScrollRegion Is colRegion AndAlso ultraGrid.ActiveRowScrollRegion Is rowsRegion Then

                        If ultraGrid.Rows.TemplateRowLocationDefault = TemplateAddRowLocation.Top Then
                            Return ultraGrid.Rows.TemplateAddRow.AccessibilityObject
                        End If

                        If ultraGrid.Rows.Count > 0 Then
                            Return ultraGrid.Rows(0).AccessibilityObject
                        End If

                        If Not ultraGrid.DisplayLayout.Bands(0).CardScrollbarAccessibilityObject Is Nothing Then
                            Return ultraGrid.DisplayLayout.Bands(0).CardScrollbarAccessibilityObject
                        End If
                    End If

                    Return Nothing

                Case AccessibleNavigation.LastChild

                    If ultraGrid.ActiveColScrollRegion Is colRegion AndAlso ultraGrid.ActiveRowScrollRegion Is rowsRegion Then

                        If Not ultraGrid.DisplayLayout.Bands(0).CardScrollbarAccessibilityObject Is Nothing Then
                            Return ultraGrid.DisplayLayout.Bands(0).CardScrollbarAccessibilityObject
                        End If

                        If ultraGrid.Rows.TemplateRowLocationDefault = TemplateAddRowLocation.Bottom Then
                            Return ultraGrid.Rows.TemplateAddRow.AccessibilityObject
                        End If

                        If ultraGrid.Rows.Count > 0 Then
                            Return ultraGrid.Rows(ultraGrid.Rows.Count - 1).AccessibilityObject
                        End If
                    End If

                    Return Nothing
            End Select

            Return MyBase.Navigate(navdir)
        End Function

        ''' <summary>
        ''' Any focus or selection request activates this intersection.
        ''' </summary>
        Public Overrides Sub [Select](flags As AccessibleSelection)
            If ((flags And (AccessibleSelection.TakeFocus Or AccessibleSelection.TakeSelection Or AccessibleSelection.ExtendSelection Or AccessibleSelection.AddSelection)) <> 0) Then
                Me.DoDefaultAction()
            End If
        End Sub

        Public Overrides ReadOnly Property State As AccessibleStates
            Get
                If rowColElement.Enabled Then

                    Return AccessibleStates.Selectable
                End If

                Return AccessibleStates.Unavailable
            End Get
        End Property

        ''' <summary>
        ''' Returns the <see cref="UltraGrid"/> to which this object pertains
        ''' </summary>
        Public ReadOnly Property Grid As UltraGridBase
            Get
                Dim ultraGridUIElement As UltraGridUIElement = TryCast(rowColElement.GetAncestor(GetType(UltraGridUIElement)), UltraGridUIElement)

                If Not ultraGridUIElement Is Nothing Then
                    Return ultraGridUIElement.Grid
                End If

                Return Nothing
            End Get
        End Property

        Friend ReadOnly Property DataAreaElement As DataAreaUIElement
            Get
                Return TryCast(rowColElement.GetAncestor(GetType(DataAreaUIElement)), DataAreaUIElement)
            End Get
        End Property
    End Class
End Class
