' Lays out the visible rows of one rows collection as cards arranged in columns, keeps track of
' which card is shown first, drives a horizontal scrollbar over those columns, and lets the user
' drag the bottom border to change the card area height. InitializeRow binds the element to a
' row's parent collection and band; Rows, Band and nearly every layout member depend on that
' binding. The first visible card is cached in firstVisibleRowValue and usually mirrored into
' Rows.FirstVisibleCard, and several property getters re-pick or shift it as a side effect.
' Fixed-height styles locate columns by arithmetic on TotalRowsInCardArea. Variable-height and
' compressed styles instead walk rows one at a time, subtracting CardHeight plus vertical spacing
' from HeightAvailableForCards to decide where each column breaks.
#Region " Namespace Imports "

Imports Infragistics.Shared
Imports Infragistics.Win

#End Region ' Namespace Imports

#Region " CardAreaUIElement Class "

Public Class CardAreaUIElement
	Inherits AdjustableUIElement
	''' <summary>
	''' Size of the parent's rectangle, captured at the end of every InitializeRow call and exposed
	''' through OrigParentSize.
	''' </summary>
	Private origParentSizeValue As Size

	' CardView scrollbar support
	Private scrollbarAccessibilityObjectValue As AccessibleObject

#Region " Constructors "

	''' <summary>
	''' Binds no rows. InitializeRow must be called before any member that reads Band or Rows.
	''' </summary>
	Friend Sub New(ByVal parent As UIElement)
		MyBase.New(parent, False, True)
	End Sub

	''' <summary>
	''' Binds the element to firstRow's parent collection straight away.
	''' </summary>
	Public Sub New(ByVal parent As UIElement, ByVal firstRow As UltraGridRow)
		Me.New(parent)

		Me.InitializeRow(firstRow)
	End Sub
#End Region ' Constructors

#Region " Properties "

#Region " Overriden Properties "

#Region " public "

	Public Overrides ReadOnly Property BorderStyle() As UIElementBorderStyle
		Get
			Return Me.Band.BorderStyleCardAreaResolved
		End Get
	End Property

	Public Overrides ReadOnly Property BorderSides() As System.Windows.Forms.Border3DSide
		Get
			Return System.Windows.Forms.Border3DSide.All
		End Get
	End Property

#End Region ' public 

#End Region ' Overriden Properties

#End Region ' Properties

#Region " Methods "

#Region " Overridden "

#Region " public "

	''' <summary>
	''' Fills the range only when the point allows an up/down drag; otherwise a default range is
	''' returned. maxDeltaUp lets the area shrink to one pixel, so a 200 pixel tall area gives -199.
	''' maxDeltaDown is the space left down to the bottom of the enclosing intersection element, or
	''' of the parent when there is none. The adjustment bar is a zero-height line across the
	''' parent's width at the current bottom edge.
	''' </summary>
	Public Overrides Sub GetAdjustmentRange(ByVal point As System.Drawing.Point, ByRef range As UIElementAdjustmentRangeParams)
		range = New UIElementAdjustmentRangeParams
		If Me.SupportsUpDownAdjustmentsFromPoint(point) Then
			range.maxDeltaUp = -(Me.Rect.Height - 1)
			Dim intersectionElement As RowColRegionIntersectionUIElement = TryCast(Me.GetAncestor(GetType(RowColRegionIntersectionUIElement)), RowColRegionIntersectionUIElement)
			If Not intersectionElement Is Nothing Then
				range.maxDeltaDown = intersectionElement.Rect.Bottom - Me.Rect.Bottom
			Else
				range.maxDeltaDown = Me.Parent.Rect.Bottom - Me.Rect.Bottom
			End If
			range.upDownAdjustmentBar.Width = Me.Parent.Rect.Width
			range.upDownAdjustmentBar.Height = 0
			range.upDownAdjustmentBar.Offset(Me.Parent.Rect.Left, Me.Rect.Bottom)
		End If
	End Sub

#End Region ' public

#Region " protected "

	''' <summary>
	''' Appearance is resolved by the band, using a context keyed to this element type.
	''' </summary>
	Protected Overrides Sub InitAppearance(ByRef appearance As AppearanceData, ByRef requestedProps As AppearancePropFlags)
		' Card view cell properties should be preserved during sort when cards are expanded.
		Dim context As ResolveAppearanceContext = New ResolveAppearanceContext(GetType(CardAreaUIElement), requestedProps)
		Me.Band.ResolveAppearance(appearance, context)
	End Sub

	''' <summary>
	''' Handlers are removed before the scrollbar is disposed, so no scroll events reach a disposed
	''' element. RemoveHandler matches only because ScrollHandler and the other handler properties
	''' return the same cached delegates that were added. The rows collection handler that
	''' InitializeRow added is unhooked here too.
	''' </summary>
	Protected Overrides Sub OnDispose()
		If Not Me.scrollBarInfoValue Is Nothing Then
			RemoveHandler Me.scrollBarInfoValue.Scroll, Me.ScrollHandler
			RemoveHandler Me.scrollBarInfoValue.ValueChanged, Me.ScrollValueChangedHandler
			CType(Me.scrollBarInfoValue, Infragistics.Shared.DisposableObject).Dispose()
			Me.scrollBarInfoValue = Nothing
		End If

		If Not Me.PrimaryContext Is Nothing Then
			RemoveHandler CType(Me.PrimaryContext, RowsCollection).SubObjectPropChanged, Me.SubObjectPropChangeHandler
		End If

		MyBase.OnDispose()
	End Sub


	''' <summary>
	''' Records the baseline for the drag. OnNewDeltaY measures each delta from
	''' heightAtStartOfResize. Any edit in progress is ended, because the cards are rearranged while
	''' resizing.
	''' </summary>
	Protected Overrides Sub OnElementAdjustmentStart(ByVal isUpDownAdjustment As Boolean, ByVal initialUpDownAdjustmentPointInBottomBorder As Boolean, ByVal isLeftRightAdjustment As Boolean, ByVal initialLeftRightAdjustmentPointInRightBorder As Boolean)
		Me.lastProcessedResizeDelta = 0
		Me.heightAtStartOfResize = Me.Rect.Height

		If Not Me.Band.Layout.ActiveCell Is Nothing Then
			Me.Band.Layout.ActiveCell.ExitEditMode()
		End If
	End Sub

	''' <summary>
	''' The new height is the starting height plus the drag delta. In variable-height mode, moves
	''' smaller than one label height since the last processed delta return early and do not apply
	''' the height either. For example, with a label height of 18 and a last delta of 0, a delta of
	''' 10 returns at once, while a delta of 20 invalidates, records 20 and then applies the height.
	''' </summary>
	Protected Overrides Sub OnNewDeltaY(ByVal newDeltaY As Integer)
		MyBase.OnNewDeltaY(newDeltaY)

		If Me.VariableHeight Then
			' In variable height mode, wait a label height before invalidating instead of
			' adjusting the cards on every delta change, to avoid reentrancy problems while
			' the new height has not yet been applied.
			' 
			If Math.Abs(Me.lastProcessedResizeDelta - newDeltaY) < Me.Band.CardLabelHeightDefault Then
				Return
			End If

			Me.InvalidateAfterCardAreaResize()

			Me.lastProcessedResizeDelta = newDeltaY
		End If

		Dim newCardAreaHeight As Integer = Me.heightAtStartOfResize + newDeltaY
		Dim oldCardAreaHeight As Integer = Me.Rows.CardAreaHeight

		' The stored height is read back before comparing, so the layout is invalidated only when
		' the collection actually took a different value.
		Me.Rows.CardAreaHeight = newCardAreaHeight

		If Me.Rows.CardAreaHeight <> oldCardAreaHeight Then
			Me.InvalidateAfterCardAreaResize()
		End If
	End Sub

	''' <summary>
	''' Band 0 with no group-by sort columns is never resizable. Variable-height style always is.
	''' Other styles need MaxCardAreaRows other than 1 and at least two visible rows.
	''' </summary>
	Protected Overrides ReadOnly Property SupportsUpDownAdjustmentsFromBottomBorder() As Boolean
		Get

			' Allow the card area to be resizeable, if there are more than one cards visible
			'
			If Me.Band.Index = 0 AndAlso Me.Band.HasGroupBySortColumns = False Then
				Return False
			End If

			If Me.VariableHeight Then
				Return True
			End If

			If Me.Band.CardSettings.MaxCardAreaRows = 1 Then
				Return False
			End If

			If Me.Rows.VisibleRowCount < 2 Then
				Return False
			End If

			Return True
		End Get
	End Property
#End Region ' protected

#End Region ' Overridden

#Region " internal "

	''' <summary>
	''' Nothing until InitializeRow has set PrimaryContext.
	''' </summary>
	Public ReadOnly Property Rows() As RowsCollection
		Get
			Return TryCast(Me.PrimaryContext, RowsCollection)
		End Get
	End Property

	Friend ReadOnly Property AutoFit() As Boolean
		Get
			Return Me.Band.CardSettings.AutoFit
		End Get
	End Property

	Friend ReadOnly Property Band() As UltraGridBand
		Get
			Return Me.bandValue
		End Get
	End Property

	Friend ReadOnly Property CardCaptionHeight() As Integer
		Get
			Return Me.Band.CardCaptionHeight
		End Get
	End Property

	Friend ReadOnly Property CardHeight() As Integer
		Get
			Return Me.Band.CardHeight
		End Get
	End Property

	Friend ReadOnly Property CardSpacing() As Integer
		Get
			Return Me.Band.CardSpacingResolved
		End Get
	End Property

	''' <summary>
	''' With AutoFit on, the width is shared evenly after subtracting the gaps between columns. For
	''' example, 620 pixels available, 3 columns and 10 pixels of spacing give 620 - 20 = 600, then
	''' 600 \ 3 = 200. Integer division drops any remainder.
	''' </summary>
	Friend ReadOnly Property CardWidth() As Integer
		Get
			If Me.AutoFit = False Then
				Return Me.Band.CardWidthResolved
			End If

			Dim width As Integer = Me.WidthAvailableForCards

			width -= (Me.TotalColsInCardArea - 1) * Me.Band.CardSpacingHorizontal

			Return width \ Me.TotalColsInCardArea
		End Get
	End Property

	''' <summary>
	''' A cached row that is still visible is returned at once. Otherwise FirstVisibleRowIndex is
	''' read for its side effect, which re-picks the row and stores it in firstVisibleRowValue
	''' before that field is returned.
	''' </summary>
	Friend ReadOnly Property FirstVisibleRow() As UltraGridRow
		Get
			If (Not Me.firstVisibleRowValue Is Nothing) AndAlso (Me.firstVisibleRowValue.VisibleIndex > -1) Then
				Return Me.firstVisibleRowValue
			End If

			Dim rowIndex As Integer = Me.FirstVisibleRowIndex

			If rowIndex < 0 Then
				Return Nothing
			End If

			Return Me.firstVisibleRowValue
		End Get
	End Property

	''' <summary>
	''' This getter changes state. When the cached row is missing or hidden, it picks a replacement.
	''' That is the collection's first visible row if nothing is cached, if the cached row's Index
	''' is negative, or if every visible row fits. Otherwise it is the next visible neighbour, then
	''' the previous one, then the first visible row. The choice is written to both the field and
	''' Rows.FirstVisibleCard. It returns -1 only when no visible row exists.
	''' </summary>
	Friend ReadOnly Property FirstVisibleRowIndex() As Integer
		Get
			If (Not Me.firstVisibleRowValue Is Nothing) AndAlso (Me.firstVisibleRowValue.VisibleIndex > -1) Then
				Return Me.firstVisibleRowValue.VisibleIndex
			End If
			Dim newFirstVisibleRow As UltraGridRow = Nothing

			If (Me.firstVisibleRowValue Is Nothing) Then
				newFirstVisibleRow = Me.Rows.GetFirstVisibleRow()
			ElseIf Me.firstVisibleRowValue.Index < 0 Then
				newFirstVisibleRow = Me.Rows.GetFirstVisibleRow()
			ElseIf Me.CanFitAllVisibleRows() Then
				newFirstVisibleRow = Me.Rows.GetFirstVisibleRow()
			Else
				newFirstVisibleRow = Me.Rows.GetRowAtVisibleIndexOffset(Me.firstVisibleRowValue, 1)

				If newFirstVisibleRow Is Nothing Then
					newFirstVisibleRow = Me.Rows.GetRowAtVisibleIndexOffset(Me.firstVisibleRowValue, -1)

					If newFirstVisibleRow Is Nothing Then
						newFirstVisibleRow = Me.Rows.GetFirstVisibleRow()
					End If
				End If
			End If

			If newFirstVisibleRow Is Nothing Then
				Return -1
			End If
			Me.firstVisibleRowValue = newFirstVisibleRow
			Me.Rows.FirstVisibleCard = newFirstVisibleRow
			Return newFirstVisibleRow.VisibleIndex
		End Get
	End Property

	''' <summary>
	''' True for every resolved style except VariableHeight and Compressed.
	''' </summary>
	Friend ReadOnly Property FixedHeight() As Boolean
		Get
			' Note that if Me.Band.CardSettings.StyleResolved = CardStyle.Compressed, then virtually all
			' cards have a variable height, except for rare cases where there is only one card visible.
			'
			Return ((Me.Band.CardSettings.StyleResolved <> CardStyle.VariableHeight) AndAlso Not (CardStyle.Compressed = Me.Band.CardSettings.StyleResolved))
		End Get
	End Property

	Friend ReadOnly Property Grid() As UltraGrid
		Get
			Return CType(Me.Control, UltraGrid)
		End Get
	End Property

	''' <summary>
	''' Depends on the current rectangle, so the value changes after a resize.
	''' </summary>
	Friend ReadOnly Property HeightAvailableForCards() As Integer
		Get
			Return Me.Band.GetHeightAvailableForCards(Me.Rect.Height)
		End Get
	End Property

	Friend ReadOnly Property LabelWidth() As Integer
		Get
			Return Me.Band.CardLabelWidthResolved
		End Get
	End Property

	Friend ReadOnly Property MergedLabels() As Boolean
		Get
			Return Me.Band.CardSettings.StyleResolved = CardStyle.MergedLabels
		End Get
	End Property

	Friend ReadOnly Property OrigParentSize() As Size
		Get
			Return origParentSizeValue
		End Get
	End Property

	' CardView scrollbar support
	Friend ReadOnly Property ScrollbarAccessibilityObject() As AccessibleObject
		Get
			If Me.scrollbarAccessibilityObjectValue Is Nothing Then
				If Me.Rows.ParentRow Is Nothing Then
					Me.scrollbarAccessibilityObjectValue = Me.ScrollBarInfo.CreateAccessibilityInstance( _
						CType(Me.Band.Layout.Grid, System.Windows.Forms.Control).AccessibilityObject)
				Else
					Me.scrollbarAccessibilityObjectValue = Me.ScrollBarInfo.CreateAccessibilityInstance(Me.Rows.ParentRow.AccessibilityObject)
				End If

			End If

			Return Me.scrollbarAccessibilityObjectValue

		End Get

	End Property

	''' <summary>
	''' Created on first use, as a horizontal scrollbar. The handlers are attached only here, once,
	''' and PriorityScrolling is copied from the layout only at creation.
	''' </summary>
	Friend ReadOnly Property ScrollBarInfo() As Infragistics.Win.UltraWinScrollBar.ScrollBarInfo
		Get
			If Me.scrollBarInfoValue Is Nothing Then
				Me.scrollBarInfoValue = New Infragistics.Win.UltraWinScrollBar.ScrollBarInfo(Me.Grid, System.Windows.Forms.Orientation.Horizontal, Me.Grid.DisplayLayout.Appearances)

				AddHandler Me.scrollBarInfoValue.Scroll, Me.ScrollHandler
				AddHandler Me.scrollBarInfoValue.ValueChanged, Me.ScrollValueChangedHandler

				Me.scrollBarInfoValue.PriorityScrolling = Me.Grid.DisplayLayout.PriorityScrolling
			End If

			Return Me.scrollBarInfoValue
		End Get
	End Property


	''' <summary>
	''' In fixed-height mode, the columns needed are the visible row count divided by rows per
	''' column, rounded up, then capped by what the band allows at this width. For example, 7 rows
	''' with 3 per column give 2 + 1 = 3, and a band allowing 4 leaves 3. Variable heights go
	''' through GetTotalColumnsNeededWithAdjustment, which may move firstVisibleRowValue backward.
	''' </summary>
	Friend ReadOnly Property TotalColsInCardArea() As Integer
		Get
			If (Me.FixedHeight) Then
				Dim maximumColumns As Integer = Me.Rows.VisibleRowCount \ Me.TotalRowsInCardArea

				If Me.Rows.VisibleRowCount Mod Me.TotalRowsInCardArea <> 0 Then
					maximumColumns += 1
				End If

				Dim colsAllowed As Integer = Me.Band.GetTotalColsInCardArea(Me.Rect.Width)

				Return Math.Min(colsAllowed, maximumColumns)
			End If

			Return Me.GetTotalColumnsNeededWithAdjustment(Me.FirstVisibleRow, Me.Band.GetTotalColsInCardArea(Me.Rect.Width))

		End Get
	End Property

	Friend ReadOnly Property TotalRowsInCardArea() As Integer
		Get
			Return Me.Rows.GetTotalActualRowsInCardArea(Me.Rect.Height)
		End Get
	End Property

	''' <summary>
	''' In fixed-height mode this is the rows left from the first visible index, capped by the grid
	''' capacity. For example, 10 visible rows, first index 6 and a 3 x 2 grid give min(4, 6) = 4.
	''' Variable heights count cards by packing columns.
	''' </summary>
	Friend ReadOnly Property TotalVisibleCards() As Integer
		Get
			If Me.FixedHeight Then
				Dim cardsAvailable As Integer = ((Me.Rows.VisibleRowCount - Me.FirstVisibleRowIndex))
				Return Math.Min(cardsAvailable, (Me.TotalRowsInCardArea * Me.TotalColsInCardArea))
			End If

			Return Me.NumberOfVariableHeightCardsDisplayableInColumns(Me.TotalColsInCardArea)
		End Get
	End Property

	Friend ReadOnly Property VariableHeight() As Boolean
		Get
			Return Me.Band.CardSettings.StyleResolved = CardStyle.VariableHeight
		End Get
	End Property

	Friend ReadOnly Property WidthAvailableForCards() As Integer
		Get
			Return Me.Band.GetWidthAvailableForCards(Me.Rect.Width)
		End Get
	End Property

#End Region ' internal

#Region " private "

	' Returns true if the element is inside a row layout designer element.
	' 
	Private ReadOnly Property RowLayoutDesignerElement() As Boolean
		Get
			Dim dataAreaElem As DataAreaUIElement = CType(Me.GetAncestor(GetType(DataAreaUIElement)), DataAreaUIElement)
			Return Not dataAreaElem Is Nothing AndAlso dataAreaElem.RowLayoutDesignerElement
		End Get
	End Property

#End Region ' private

#End Region ' Properties

#Region " Methods "

#Region " Overridden "

#Region " internal "

	''' <summary>
	''' Columns that fit are counted after the merged label area and both margins are removed. They
	''' are capped by MaxCardAreaCols when it is positive, then reduced to the columns actually
	''' needed, with a minimum of 1. For example, 700 available, a 100 pixel label area, 10 pixel
	''' margins and 150 pixel cards give (700 - 100 - 20) \ 150 = 3. The loop then drops columns
	''' until the band's width fits. With one column left, the result can still exceed
	''' availableWidth.
	''' </summary>
	Friend Function CalculateRequiredCardAreaWidth(ByVal availableWidth As Integer) As Integer
		' If the card area width should auto-fit the width of the grid, then simply
		' return the available width.
		' 
		If Me.AutoFit Then
			Return availableWidth
		End If

		Dim availableCols As Integer = (availableWidth - Me.Band.CardMergedLabelAreaWidth - (2 * Me.Band.CardAreaMarginsResolved)) \ Me.Band.CardWidthResolved

		If (Me.Band.CardSettings.MaxCardAreaCols > 0) Then
			availableCols = Math.Min(Me.Band.CardSettings.MaxCardAreaCols, availableCols)
		End If

		Dim colsNeeded As Integer = Me.GetTotalColumnsNeededWithAdjustment(Me.FirstVisibleRow, availableCols)

		colsNeeded = Math.Max(colsNeeded, 1)

		Dim reqWidth As Integer = Me.Band.CalculateRequiredCardAreaWidth(colsNeeded)

		While ((reqWidth > availableWidth) AndAlso (colsNeeded > 1))
			colsNeeded -= 1
			reqWidth = Me.Band.CalculateRequiredCardAreaWidth(colsNeeded)
		End While

		Return reqWidth
	End Function

	''' <summary>
	''' Only the horizontal position matters, because Y is forced just inside the top edge. Outside
	''' the card area, the timer interval shortens the further away the mouse is, so scrolling
	''' speeds up. For example, 30 pixels off gives 200 ms and 120 pixels off gives 40 ms.
	''' </summary>
	Friend Function DoesDragNeedScroll(ByVal mouseLoc As Point, ByRef timerInterval As Integer) As Boolean
		Dim cardAreaRect As Rectangle = Me.RectInsideBorders

		' Correct the rect to take into account the width of a merged label area.
		'
		Dim mergedLabelAreaWidth As Integer = Me.Band.CardMergedLabelAreaWidth
		' The merged label area on the left is treated as outside, so dragging over the labels
		' also scrolls.
		If mergedLabelAreaWidth > 0 Then
			cardAreaRect.Width -= mergedLabelAreaWidth
			cardAreaRect.X += mergedLabelAreaWidth
		End If

		mouseLoc.Y = cardAreaRect.Top + 1

		If cardAreaRect.Contains(mouseLoc) Then
			Return False
		End If

		Dim pixelsOffGrid As Integer = 0

		' Compute the pixels away from the card area
		'
		If mouseLoc.X < cardAreaRect.Left Then
			pixelsOffGrid = cardAreaRect.Left - mouseLoc.X
		ElseIf cardAreaRect.Right < mouseLoc.X Then
			pixelsOffGrid = mouseLoc.X - cardAreaRect.Right
		End If

		If pixelsOffGrid > 100 Then
			timerInterval = 40
		ElseIf pixelsOffGrid > 80 Then
			timerInterval = 65
		ElseIf pixelsOffGrid > 60 Then
			timerInterval = 80
		ElseIf pixelsOffGrid > 50 Then
			timerInterval = 100
		ElseIf pixelsOffGrid > 40 Then
			timerInterval = 150
		ElseIf pixelsOffGrid > 20 Then
			timerInterval = 200
		ElseIf pixelsOffGrid > 10 Then
			timerInterval = 300
		ElseIf pixelsOffGrid > 6 Then
			timerInterval = 400
		Else
			timerInterval = 500
		End If

		Return True
	End Function

	''' <summary>
	''' Returns the first card of the column that is columnsToOffset columns away from the column
	''' starting at firstRowInReferenceColumn. In fixed-height mode this is a jump of columns times
	''' rows per column, clamped to the first or last visible row. For example, with 4 rows per
	''' column, -2 columns from visible index 5 reaches -3, so the first visible row is returned.
	''' Variable heights pack columns row by row in the direction of travel.
	''' </summary>
	Friend Function GetColumnRelativeToColumn(ByVal firstRowInReferenceColumn As UltraGridRow, ByVal columnsToOffset As Integer) As UltraGridRow
		' Make sure that the rows collection of referenceRow intersects the current rows collection.
		'
		If firstRowInReferenceColumn.ParentCollection IsNot Me.Rows Then
			Return Nothing
		End If

		If columnsToOffset = 0 Then
			Return firstRowInReferenceColumn
		End If

		If Me.FixedHeight Then
			Dim maxRowsInColumn As Integer = Me.TotalRowsInCardArea

			Dim resultRow As UltraGridRow
			resultRow = Me.Rows.GetRowAtVisibleIndexOffset(firstRowInReferenceColumn, columnsToOffset * maxRowsInColumn)

			If resultRow Is Nothing Then
				If columnsToOffset * maxRowsInColumn < 0 Then
					resultRow = Me.Rows.GetFirstVisibleRow()
				Else
					resultRow = Me.Rows.GetLastVisibleRow()
				End If
			End If

			Return resultRow
		End If

		Dim bScrollingDown As Boolean = columnsToOffset > 0

		Dim columnScrollTarget As UltraGridRow = Nothing
		If bScrollingDown Then
			columnScrollTarget = firstRowInReferenceColumn
		Else
			' Scrolling back starts from the row just before the reference column and packs
			' columns backward from there.
			columnScrollTarget = Me.Rows.GetRowAtVisibleIndexOffset(firstRowInReferenceColumn, -1)
		End If
		Dim columnsScrolled As Integer = Math.Abs(columnsToOffset)
		Dim lastColumnScrollTarget As UltraGridRow = Nothing

		' Moving forward, columnScrollTarget ends on the row after the last column walked, which
		' is the next column's first card. Moving backward, lastColumnScrollTarget keeps the last
		' row reached in each column. When moving forward past the end, nothing is recorded and
		' Nothing is returned.
		While (columnsScrolled > 0) AndAlso (columnScrollTarget IsNot Nothing)
			Dim rowNeedingCard As UltraGridRow = Nothing
			Dim rowStillFitsInColumn As Boolean = True
			Dim availableHeight As Integer = Me.HeightAvailableForCards
			Dim rowCount As Integer = 0
			While (rowStillFitsInColumn AndAlso (columnScrollTarget IsNot Nothing))

				' This is the packing rule. A card that does not fit ends the column, unless it is
				' the column's first card, so every column holds at least one card. A column also
				' closes once the remaining height drops below 1. For example, 300 pixels with 10
				' pixel spacing and 120 pixel cards leave 170, then 40, so the third card starts a
				' new column. The same rule is repeated in the other variable-height walkers, and
				' they must stay in step.
				If (columnScrollTarget.CardHeight > availableHeight) AndAlso (rowCount >= 1) Then
					rowStillFitsInColumn = False
					Exit While
				End If

				rowCount += 1

				availableHeight -= (columnScrollTarget.CardHeight + Me.Band.CardSpacingVertical)
				If availableHeight < 1 Then
					rowStillFitsInColumn = False
				End If

				If bScrollingDown = False Then
					rowNeedingCard = columnScrollTarget
				End If
				columnScrollTarget = Me.Rows.GetRowAtVisibleIndexOffset(columnScrollTarget, If(bScrollingDown, 1, -1))
			End While

			If rowNeedingCard IsNot Nothing Then
				lastColumnScrollTarget = rowNeedingCard
			End If

			columnsScrolled -= 1
		End While

		If bScrollingDown AndAlso columnScrollTarget IsNot Nothing Then
			Return columnScrollTarget
		End If

		Return lastColumnScrollTarget
	End Function

	''' <summary>
	''' In fixed-height mode, columns are aligned to visible index 0. For example, with 3 rows per
	''' column, visible index 7 has 7 Mod 3 = 1 card above it, so the row at index 6 is returned.
	''' Variable heights repack from the cached first visible card, which must not be Nothing. The
	''' direction is chosen by comparing Index values, not VisibleIndex.
	''' </summary>
	Friend Function GetFirstCardInColumnContainingRow(ByVal targetRow As UltraGridRow) As UltraGridRow
		If targetRow.ParentCollection IsNot Me.Rows Then
			Return Nothing
		End If

		If Me.FixedHeight Then
			Dim maxRowsInColumn As Integer = Me.TotalRowsInCardArea
			Dim cardRowsAboveTarget As Integer = targetRow.VisibleIndex Mod maxRowsInColumn

			' Go to the row that's in the first row of the column containing
			' the card row
			'
			Return Me.Rows.GetRowAtVisibleIndexOffset(targetRow, -1 * cardRowsAboveTarget)
		End If

		Dim bScrollingDown As Boolean = (targetRow.Index >= Me.firstVisibleRowValue.Index)

		Dim startRow As UltraGridRow = Nothing
		If bScrollingDown Then
			startRow = Me.firstVisibleRowValue
		Else
			startRow = Me.Rows.GetRowAtVisibleIndexOffset(Me.firstVisibleRowValue, -1)

			If startRow Is Nothing Then
				Return Nothing
			End If
		End If

		If startRow Is Nothing Then
			Return Nothing
		End If

		Dim row As UltraGridRow = startRow
		Dim found As Boolean = False
		' Moving forward, the first row placed in the current column is kept. Moving backward, the
		' kept row is replaced at every step, so the row returned when the target is found is
		' targetRow itself. If the target is never reached, Nothing is returned.
		While Not found AndAlso (Not row Is Nothing)

			Dim rowNeedingCard As UltraGridRow = Nothing
			Dim rowStillFitsInColumn As Boolean = True
			Dim availableHeight As Integer = Me.HeightAvailableForCards
			Dim rowCount As Integer = 0
			While Not found AndAlso rowStillFitsInColumn AndAlso (Not row Is Nothing)

				If (row.CardHeight > availableHeight) AndAlso (rowCount >= 1) Then
					rowStillFitsInColumn = False
					Exit While
				End If

				rowCount += 1

				availableHeight -= row.CardHeight + Me.Band.CardSpacingVertical
				If availableHeight < 1 Then
					rowStillFitsInColumn = False
				End If

				If bScrollingDown = True Then
					If rowNeedingCard Is Nothing Then
						rowNeedingCard = row
					End If
				Else
					rowNeedingCard = row
				End If

				If row Is targetRow Then
					found = True
					Exit While
				End If

				row = Me.Rows.GetRowAtVisibleIndexOffset(row, If(bScrollingDown, 1, -1))
			End While

			If found Then
				Return rowNeedingCard
			End If
		End While

		Return Nothing
	End Function

	''' <summary>
	''' When the point is inside a card, that card resolves the item. Otherwise the nearest card is
	''' the one with the smallest sum of horizontal and vertical gaps to its rectangle, with ties
	''' keeping the earlier child. For example, point (10, 50) and a rectangle with left 30, top 0
	''' and bottom 40 give 20 + 10 = 30. Cards whose rows are not selection-compatible with
	''' lastItem's row are skipped.
	''' </summary>
	Friend Function GetItemNearestPoint(ByVal point As Point, ByVal lastItem As ISelectableItem) As ISelectableItem
		Dim child As RowUIElement
		Dim nearestElem As RowUIElement = Nothing
		Dim nearestDistance As Integer = 0
		Dim cumDistance As Integer = 0

		Dim scrollRegion As RowScrollRegion

		For elemIdx As Integer = 0 To Me.ChildElements.Count - 1

			child = TryCast(Me.ChildElements(elemIdx), RowUIElement)

			If child IsNot Nothing AndAlso child.Row IsNot Nothing Then

				' Check to make sure that columns adjacent to freeze boundaries are compatible anchors before 
				' returning any row ui element.
				'
				Dim lastItemRow As UltraGridRow = Nothing

				If TypeOf lastItem Is UltraGridCell Then
					lastItemRow = CType(lastItem, UltraGridCell).Row
				Else
					lastItemRow = TryCast(lastItem, UltraGridRow)
				End If

				If Not lastItemRow Is Nothing AndAlso lastItemRow IsNot child.Row Then
					scrollRegion = CType(Me.GetContext(GetType(RowScrollRegion), True), RowScrollRegion)

					If Not scrollRegion Is Nothing Then
						If Not scrollRegion.AreRowsSelectionCompatible(lastItemRow, child.Row) Then
							Continue For
						End If
					End If
				End If

				Dim rect As Rectangle = child.Rect

				If rect.Contains(point) Then
					Return child.GetItemNearestPoint(point, lastItem)
				End If

				cumDistance = 0

				If point.X < rect.Left Then
					cumDistance += rect.Left - point.X
				ElseIf point.X > rect.Right Then
					cumDistance += point.X - rect.Right
				End If

				If point.Y < rect.Top Then
					cumDistance += rect.Top - point.Y
				ElseIf point.Y > rect.Bottom Then
					cumDistance += point.Y - rect.Bottom
				End If

				If nearestElem Is Nothing Then

					nearestElem = child
					nearestDistance = cumDistance

				ElseIf cumDistance < nearestDistance Then

					nearestElem = child
					nearestDistance = cumDistance

				End If
			End If
		Next

		If Not nearestElem Is Nothing Then
			Return nearestElem.GetItemNearestPoint(point, lastItem)
		End If

		Return Nothing
	End Function

	''' <summary>
	''' Relies on GetFirstCardInColumnContainingRow for the column start. In fixed-height mode the
	''' column ends rows-per-column minus one rows later, or at the last visible row when that runs
	''' past the end. For example, 10 rows with 4 per column and a column starting at index 8 give 8
	''' + 4 &gt; 10, so the last visible row is returned. Variable heights repack forward and return
	''' the last card placed.
	''' </summary>
	Friend Function GetLastCardInColumnContainingRow(ByVal targetRow As UltraGridRow) As UltraGridRow
		If targetRow.ParentCollection IsNot Me.Rows Then
			Return Nothing
		End If

		Dim firstCardInTargetColumn As UltraGridRow = Me.GetFirstCardInColumnContainingRow(targetRow)

		If Me.FixedHeight Then
			If firstCardInTargetColumn.VisibleIndex + Me.TotalRowsInCardArea > Me.Rows.VisibleRowCount Then
				Return Me.Rows.GetLastVisibleRow()
			End If
			Return Me.Rows.GetRowAtVisibleIndexOffset(firstCardInTargetColumn, Me.TotalRowsInCardArea - 1)
		End If

		Dim row As UltraGridRow = firstCardInTargetColumn
		Dim rowNeedingCard As UltraGridRow = Nothing
		Dim rowStillFitsInColumn As Boolean = True
		Dim availableHeight As Integer = Me.HeightAvailableForCards
		Dim rowCount As Integer = 0
		While rowStillFitsInColumn AndAlso (Not row Is Nothing)

			If (row.CardHeight > availableHeight) AndAlso (rowCount >= 1) Then
				rowStillFitsInColumn = False
				Exit While
			End If

			rowCount += 1

			availableHeight -= (row.CardHeight + Me.Band.CardSpacingVertical)
			If availableHeight < 1 Then
				rowStillFitsInColumn = False
			End If
			rowNeedingCard = row
			row = Me.Rows.GetRowAtVisibleIndexOffset(row, 1)
		End While


		Return rowNeedingCard
	End Function


	''' <summary>
	''' Above and Below return Nothing at the top or bottom of a column, so vertical moves stay
	''' within it. Next and Prev follow visible order across column boundaries.
	''' </summary>
	Friend Function GetRelatedVisibleCard(ByVal row As UltraGridRow, ByVal navType As NavigateType, ByVal includeNonActivateable As Boolean) As UltraGridRow
		Select Case (navType)
			Case NavigateType.Above
				If Me.GetFirstCardInColumnContainingRow(row) Is row Then
					Return Nothing
				End If
				Return Me.Rows.GetRowAtVisibleIndexOffset(row, -1)

			Case NavigateType.Below
				If Me.GetLastCardInColumnContainingRow(row) Is row Then
					Return Nothing
				End If
				Return Me.Rows.GetRowAtVisibleIndexOffset(row, 1)

			Case NavigateType.Bottommost
				Return Me.GetLastCardInColumnContainingRow(row)

			Case NavigateType.First
				Return Me.Rows.GetFirstVisibleRow()

			Case NavigateType.Last
				Return Me.Rows.GetLastVisibleRow()

			Case NavigateType.[Next]
				Return Me.Rows.GetRowAtVisibleIndexOffset(row, 1)

			Case NavigateType.Prev
				Return Me.Rows.GetRowAtVisibleIndexOffset(row, -1)

			Case NavigateType.Topmost
				Return Me.GetFirstCardInColumnContainingRow(row)
		End Select

		Return Nothing
	End Function

	''' <summary>
	''' In fixed-height mode, firstVisibleRow is ignored, and the column count is reduced until the
	''' capacity is no more than the rounded-up need. For example, 7 rows, 3 per column and a
	''' maximum of 5 step through 15 &gt; 9 and 12 &gt; 9 to 9 &lt;= 9, giving 3. Variable heights
	''' count the columns packed from firstVisibleRow until the rows or the columns run out.
	''' </summary>
	Friend Function GetTotalColumnsNeeded(ByVal firstVisibleRow As UltraGridRow, ByVal maxAvailableColumns As Integer) As Integer
		If Me.FixedHeight Then
			Dim colsNeeded As Integer = maxAvailableColumns
			While (colsNeeded * Me.TotalRowsInCardArea) > ((Me.Rows.VisibleRowCount + Me.TotalRowsInCardArea) - 1)
				colsNeeded -= 1
			End While

			Return colsNeeded
		End If

		Dim availableColumns As Integer = maxAvailableColumns
		Dim columnTarget As UltraGridRow = firstVisibleRow

		While (availableColumns > 0) AndAlso (columnTarget IsNot Nothing)

			Dim rowStillFitsInColumn As Boolean = True
			Dim availableHeight As Integer = Me.HeightAvailableForCards
			Dim rowCount As Integer = 0
			While rowStillFitsInColumn AndAlso (Not columnTarget Is Nothing)

				If (columnTarget.CardHeight > availableHeight) AndAlso (rowCount >= 1) Then
					rowStillFitsInColumn = False
					Exit While
				End If

				rowCount += 1


				availableHeight -= (columnTarget.CardHeight + Me.Band.CardSpacingVertical)
				If availableHeight < 1 Then
					rowStillFitsInColumn = False
				End If

				columnTarget = Me.Rows.GetRowAtVisibleIndexOffset(columnTarget, 1)
			End While

			availableColumns -= 1
		End While

		Return maxAvailableColumns - availableColumns
	End Function

	''' <summary>
	''' The question asks for one more column than allowed, so overflow can be detected. While every
	''' remaining row still fits, the candidate first row is moved back by one column in
	''' fixed-height mode, or one row otherwise, to fill empty space on the right. The last
	''' candidate that fit is written to firstVisibleRowValue only, not to Rows.FirstVisibleCard.
	''' Because of this, reading TotalColsInCardArea or CalculateRequiredCardAreaWidth can shift the
	''' first visible card.
	''' </summary>
	Friend Function GetTotalColumnsNeededWithAdjustment(ByVal firstVisibleRow As UltraGridRow, ByVal maxAvailableColumns As Integer) As Integer
		Dim columnCount As Integer = 0

		Dim originalFirstVisibleRow As UltraGridRow = Me.FirstVisibleRow
		Dim oldFirstVisibleRow As UltraGridRow = Me.FirstVisibleRow

		While (Not originalFirstVisibleRow Is Nothing) AndAlso (originalFirstVisibleRow.VisibleIndex >= 0) AndAlso (columnCount <= maxAvailableColumns)

			columnCount = Me.GetTotalColumnsNeeded(originalFirstVisibleRow, (maxAvailableColumns + 1))

			If columnCount <= maxAvailableColumns Then

				oldFirstVisibleRow = originalFirstVisibleRow
				Dim potentialNewFirstVisibleRowOffset As Integer

				If Me.FixedHeight Then
					potentialNewFirstVisibleRowOffset = -Me.TotalRowsInCardArea
				Else
					potentialNewFirstVisibleRowOffset = -1
				End If

				Dim originalFirstVisibleRowClone As UltraGridRow = Me.Rows.GetRowAtVisibleIndexOffset(originalFirstVisibleRow, potentialNewFirstVisibleRowOffset)

				If originalFirstVisibleRowClone Is originalFirstVisibleRow Then
					' there aren't any more rows above
					'
					originalFirstVisibleRow = Nothing
				Else
					originalFirstVisibleRow = originalFirstVisibleRowClone
				End If
			End If

		End While

		If Not Me.firstVisibleRowValue Is oldFirstVisibleRow Then
			Me.firstVisibleRowValue = oldFirstVisibleRow
		End If

		Return Math.Min(columnCount, maxAvailableColumns)
	End Function

#End Region ' internal

#Region " private "

	Private Function CanFitAllVisibleRows() As Boolean
		Return Me.CanFitAllVisibleRows(Me.Rows)
	End Function

	''' <summary>
	''' Uses the target collection's own band to get grid capacity at this element's current size.
	''' It returns False for Nothing.
	''' </summary>
	Private Function CanFitAllVisibleRows(ByVal targetRows As RowsCollection) As Boolean
		If (targetRows Is Nothing) Then
			Return False
		End If

		Dim rowsBand As UltraGridBand = targetRows.Band

		Dim totalCols As Integer = rowsBand.GetTotalColsInCardArea(Me.Rect.Width)
		Dim totalRows As Integer = rowsBand.GetTotalRowsInCardArea(Me.Rect.Height)

		If (totalCols * totalRows >= targetRows.VisibleRowCount) Then
			Return True
		End If

		Return False
	End Function

#End Region ' private

#End Region

	''' <summary>
	''' Switching to a different collection unhooks the old one and clears the context, so the block
	''' below rebinds. The property-change handler is added only when the context was empty, so each
	''' binding hooks once. A row is needed, because its ParentCollection and Band are read. The
	''' parent size is captured last.
	''' </summary>
	Protected Friend Sub InitializeRow(ByVal row As UltraGridRow)

		If Not Me.PrimaryContext Is Nothing Then

			Dim currentRows As RowsCollection = CType(Me.PrimaryContext, RowsCollection)

			If currentRows IsNot row.ParentCollection Then

				RemoveHandler currentRows.SubObjectPropChanged, Me.SubObjectPropChangeHandler
				Me.PrimaryContext = Nothing

			End If
		End If

		Dim firstVisibleCard As UltraGridRow = If(Not (row) Is Nothing, row.ParentCollection.InternalFirstVisibleCard, Nothing)
		' A stored first card that has become hidden is reset to the first visible row, but only
		' when every row fits. The stored value is then cached either way.
		If Not (firstVisibleCard) Is Nothing AndAlso firstVisibleCard.VisibleIndex < 0 Then

			If Me.CanFitAllVisibleRows(row.ParentCollection) Then

				row.ParentCollection.FirstVisibleCard = row.ParentCollection.GetFirstVisibleRow()

			End If

			Me.firstVisibleRowValue = row.ParentCollection.FirstVisibleCard

		ElseIf Not row Is Nothing Then

			If Me.CanFitAllVisibleRows(row.ParentCollection) Then

				If Me.CanFitAllVisibleRows(row.ParentCollection) Then

					row.ParentCollection.FirstVisibleCard = row.ParentCollection.GetFirstVisibleRow()

				End If

				Me.firstVisibleRowValue = row.ParentCollection.FirstVisibleCard

			End If
		End If

		If Me.PrimaryContext Is Nothing Then

			Me.PrimaryContext = row.ParentCollection
			Me.firstVisibleRowValue = row.ParentCollection.FirstVisibleCard

			Me.bandValue = row.Band

			AddHandler row.ParentCollection.SubObjectPropChanged, Me.SubObjectPropChangeHandler

		ElseIf Not row Is Nothing AndAlso Not row.ParentCollection Is Nothing Then

			Me.firstVisibleRowValue = row.ParentCollection.FirstVisibleCard

		End If

		Me.origParentSizeValue = Me.Parent.Rect.Size

	End Sub 'InitializeRow

	''' <summary>
	''' Copies the collection's first visible card into the cache and dirties the child elements
	''' only when it differs, so cards are laid out again just when the starting card moved.
	''' </summary>
	Friend Sub RefreshFirstVisibleCard()
		If Me.Rows Is Nothing Then
			Return
		End If

		Dim visibleCard As UltraGridRow = Me.Rows.FirstVisibleCard

		If visibleCard IsNot Me.firstVisibleRowValue Then
			Me.firstVisibleRowValue = visibleCard
			Me.DirtyChildElements()
		End If
	End Sub

	''' <summary>
	''' There are three branches: compressed style, fixed height, and variable height. Each sets the
	''' range, the thumb position and Enabled from the current first visible card. Nothing is done
	''' inside a row layout designer.
	''' </summary>
	Friend Sub ResetScrollBarMetricsAndValue()
		If Me.RowLayoutDesignerElement Then
			Return
		End If

		If CardStyle.Compressed = Me.Band.CardSettings.StyleResolved Then

			' Skipped while currentlyScrolling is True. CalculateRequiredCardAreaWidth is not
			' involved; the scroll range comes from the rows collection, which also returns the
			' thumb position through newValue.
			If Not (Me.currentlyScrolling) Then

				Dim cardsTotal As Integer = Me.TotalVisibleCards
				Dim totalRows As Integer = Me.Rows.VisibleRowCount
				Dim newValue As Integer = 0

				Dim potentialMax As Integer = Me.Rows.CalculateCardAreaScrollRange(Me.HeightAvailableForCards, Me.FirstVisibleRowIndex, newValue)

				Me.ScrollBarInfo.Minimum = 0
				Me.ScrollBarInfo.SmallChange = 1
				Me.ScrollBarInfo.LargeChange = Math.Max(1, Me.TotalColsInCardArea)
				Me.ScrollBarInfo.Maximum = Math.Max(Me.ScrollBarInfo.Minimum, Math.Min(potentialMax, (totalRows - 1)))

				Dim lastCardVisible As Boolean = False
				Dim firstCardVisible As Boolean = False
				Dim firstRowIndex As Integer = If(Me.FirstVisibleRow Is Nothing, -1, Me.FirstVisibleRow.VisibleIndex)

				If firstRowIndex < 0 Then
					lastCardVisible = True
					firstCardVisible = True
				Else

					If firstRowIndex = 0 Then
						firstCardVisible = True
					End If

					If (firstRowIndex + cardsTotal) >= totalRows Then
						lastCardVisible = True
					End If
				End If

				' When the first and the last card are both visible there is nothing to scroll. At
				' the start the thumb is at 0, at the end it is at the last full page, and in
				' between it uses newValue clamped to Minimum + 1 through Maximum.
				If lastCardVisible Then
					If firstCardVisible Then
						Me.ScrollBarInfo.Enabled = False
						Return
					End If
				End If

				Me.ScrollBarInfo.Enabled = True

				If firstCardVisible Then
					Me.ScrollBarInfo.Value = 0

					Return

				ElseIf lastCardVisible Then

					Me.ScrollBarInfo.Value = ((Me.ScrollBarInfo.Maximum - Me.ScrollBarInfo.LargeChange) + 1)
					Return
				Else
					If newValue <= Me.ScrollBarInfo.Minimum Then
						newValue = 1 + Me.ScrollBarInfo.Minimum
					End If

					If newValue > Me.ScrollBarInfo.Maximum Then
						newValue = Me.ScrollBarInfo.Maximum
					End If

					Me.ScrollBarInfo.Value = newValue
				End If
			End If

			Return

		End If

		Me.ScrollBarInfo.SmallChange = 1
		Me.ScrollBarInfo.LargeChange = Math.Max(1, Me.TotalColsInCardArea)
		Me.ScrollBarInfo.Minimum = 0

		If Me.Rows.VisibleRowCount < 1 OrElse Me.FirstVisibleRowIndex < 0 Then
			Me.ScrollBarInfo.Maximum = 0
			Me.ScrollBarInfo.Value = 0
			Me.ScrollBarInfo.Enabled = False
			Return
		End If

		If Me.FixedHeight Then
			' The maximum is the number of columns minus one. For example, 10 rows with 4 per
			' column give (10 + 3) \ 4 - 1 = 2, so the values are 0 to 2.
			Me.ScrollBarInfo.Maximum = ((Me.Rows.VisibleRowCount + Me.TotalRowsInCardArea) - 1) \ Me.TotalRowsInCardArea - 1

			Dim rowToSet As Integer = Me.FirstVisibleRowIndex

			' Walks the first visible row back one column at a time until its column is no further
			' right than the last page start. For example, with Maximum 2 and LargeChange 2 the
			' limit is 1, so row 8 (column 2) moves to row 4 (column 1). Only the cached field is
			' updated here.
			While (rowToSet > 0) AndAlso (rowToSet \ Me.TotalRowsInCardArea > (Me.ScrollBarInfo.Maximum + 1 - Me.ScrollBarInfo.LargeChange))
				rowToSet = Math.Max(0, rowToSet - Me.TotalRowsInCardArea)
				Me.firstVisibleRowValue = Me.Rows.GetRowAtVisibleIndex(rowToSet)
			End While

			Dim denominator As Integer = Me.TotalRowsInCardArea
			Me.ScrollBarInfo.Value = rowToSet \ denominator

			' Always guarantee that the first visible row is not displayed at index 0, if it's greater than 0.
			If rowToSet > 0 AndAlso Me.ScrollBarInfo.Value <= Me.ScrollBarInfo.Minimum Then
				Dim newValue As Integer = 1 + Me.ScrollBarInfo.Minimum
				' Maximum is raised, if needed, so that value 1 stays legal.
				Me.ScrollBarInfo.Maximum = Math.Max(1 + newValue, Me.ScrollBarInfo.Maximum)
				Me.ScrollBarInfo.Value = newValue
			End If

			If rowToSet > 0 Then

				Me.ScrollBarInfo.Enabled = True
				Return
			End If

			' Disabled when every column fits within one page.
			If (Me.ScrollBarInfo.Minimum = ((Me.ScrollBarInfo.Maximum + 1) - Me.ScrollBarInfo.LargeChange)) Then
				Me.ScrollBarInfo.Enabled = False
			Else
				Me.ScrollBarInfo.Enabled = True
			End If

			Return
		End If

		' totalCols holds the number of visible cards. The bar is disabled only when the first row
		' is at index 0 and every visible row is displayed.
		Dim totalCols As Integer = Me.TotalVisibleCards

		If (Me.FirstVisibleRowIndex = 0) AndAlso (totalCols = Me.Rows.VisibleRowCount) Then
			Me.ScrollBarInfo.Enabled = False
			Return
		End If

		Me.ScrollBarInfo.Enabled = True

		' normalizer is the average number of cards per column, at least 1. For example, 6 cards
		' over 3 columns give 2, and 11 rows then give a Maximum of (11 + 1) \ 2 - 1 = 5.
		Dim normalizer As Integer = Math.Max(1, (Me.TotalVisibleCards \ Me.TotalColsInCardArea))

		Me.ScrollBarInfo.Maximum = ((Me.Rows.VisibleRowCount + normalizer) - 1) \ normalizer - 1

		Dim lastRowIsVisible As Boolean = False
		If (Me.FirstVisibleRow.VisibleIndex + Me.TotalVisibleCards) >= Me.Rows.VisibleRowCount Then
			lastRowIsVisible = True
		End If

		If lastRowIsVisible Then
			Me.ScrollBarInfo.Value = ((Me.ScrollBarInfo.Maximum - Me.ScrollBarInfo.LargeChange) + 1)
		Else
			Me.ScrollBarInfo.Value = (Me.FirstVisibleRowIndex \ normalizer)
		End If

		' If there are rows above the first scroll position, increase the maximum
		' value of the scrollbar so that it moves properly as a person scrolls. Otherwise, the max
		' value of the scrollbar will equal zero, which is the current value, and the scrollbar will 
		' not behave properly while scrolling.
		' 
		If (Not Me.FirstVisibleRow Is Nothing) AndAlso (Me.FirstVisibleRow.VisibleIndex > 0) AndAlso (Me.ScrollBarInfo.Value <= Me.ScrollBarInfo.Minimum) Then

			Dim newValue As Integer = 1 + Me.ScrollBarInfo.Minimum

			Me.ScrollBarInfo.Maximum = Math.Max(1 + newValue, Me.ScrollBarInfo.Maximum)

			Me.ScrollBarInfo.Value = newValue
		End If
	End Sub

	''' <summary>
	''' Does nothing when the row belongs to another collection, or when its card element has a
	''' non-empty clip rectangle. Otherwise the target column's first card becomes the first visible
	''' card. When the target lies to the right and more than one card is displayed, it moves back
	''' TotalColsInCardArea - 1 columns, so the target column ends up rightmost. For example, with 3
	''' columns it moves back 2.
	''' </summary>
	Friend Sub ScrollCardIntoView(ByVal rowToScroll As UltraGridRow, ByVal exitEditMode As Boolean)

		Dim cardToScrollTo As UltraGridRow = Me.firstVisibleRowValue

		' Make sure that we don't use an orphaned row
		If rowToScroll.ParentCollection IsNot Me.Rows Then
			Return
		End If


		Dim row As RowUIElement = Nothing
		Dim cardsDisplayed As Integer = 0

		For i As Integer = 0 To Me.ChildElements.Count - 1

			If TypeOf Me.ChildElements(i) Is RowUIElement Then

				row = TryCast(Me.ChildElements(i), RowUIElement)

				If row.Row Is rowToScroll Then

					If Not row.ClipRect.IsEmpty Then
						' The row is at least partially visible, so do not scroll.
						'
						Return
					End If

				End If

				cardsDisplayed += 1
			End If
		Next

		If exitEditMode AndAlso (Not Me.Band.Layout.ActiveCell Is Nothing) Then
			Me.Band.Layout.ActiveCell.ExitEditMode()
		End If

		Dim scrollTarget As UltraGridRow = Me.GetFirstCardInColumnContainingRow(rowToScroll)

		If scrollTarget Is Nothing Then
			Return
		End If

		' Direction is judged by Index against the cached first visible card.
		If cardsDisplayed > 1 AndAlso cardToScrollTo.Index < scrollTarget.Index Then

			Dim newScrollTarget As UltraGridRow

			newScrollTarget = Me.GetColumnRelativeToColumn(scrollTarget, (-1 * (Me.TotalColsInCardArea - 1)))

			If Not newScrollTarget Is Nothing Then
				scrollTarget = newScrollTarget
			End If
		End If

		Me.Rows.FirstVisibleCard = scrollTarget
		Me.RefreshFirstVisibleCard()
	End Sub

	''' <summary>
	''' Returns True whenever a target row is found, even if it equals the current first card. Only
	''' then are both references updated and the cards rebuilt.
	''' </summary>
	Friend Function ScrollCardArea(ByVal columnsToScroll As Integer) As Boolean
		Dim newFirstVisibleRow As UltraGridRow = Me.GetColumnRelativeToColumn(Me.firstVisibleRowValue, columnsToScroll)

		If Not newFirstVisibleRow Is Nothing Then
			Me.Rows.FirstVisibleCard = newFirstVisibleRow
			Me.firstVisibleRowValue = newFirstVisibleRow
			Me.DirtyChildElements()

			Return True
		End If

		Return False
	End Function

	''' <summary>
	''' Makes the row scroll region rebuild its visible rows and dirties the data area, so sibling
	''' elements re-layout for the new height. Does nothing outside an intersection element.
	''' </summary>
	Private Sub InvalidateAfterCardAreaResize()
		Dim intersectUIElement As RowColRegionIntersectionUIElement = TryCast(Me.GetAncestor(GetType(RowColRegionIntersectionUIElement)), RowColRegionIntersectionUIElement)

		If Not intersectUIElement Is Nothing Then
			intersectUIElement.RowScrollRegion.SetDestroyVisibleRows()
			Dim dataArea As DataAreaUIElement = TryCast(Me.GetAncestor(GetType(DataAreaUIElement)), DataAreaUIElement)
			If Not dataArea Is Nothing Then
				dataArea.DirtyChildElements()
			End If
		End If
	End Sub

	''' <summary>
	''' Fills columns left to right starting at the first visible index. The row index carries over
	''' between columns and is not reset. Old row elements are reused through
	''' ExtractExistingElement. A card that would cross the bottom of rectCards ends the column,
	''' unless the column is still empty, and the last card is clipped to the bottom.
	''' </summary>
	Private Sub PositionElementsVariableHeight(ByVal rectCards As Rectangle, ByVal oldElements As UIElementsCollection)
		Dim firstRowIndex As Integer = Me.FirstVisibleRowIndex
		Dim totalCardAreaHeight As Integer = 0
		Dim cardBoundsWithSpacing As Integer = 0
		Dim totalRows As Integer = Me.Rows.VisibleRowCount
		Dim row As UltraGridRow = Nothing
		Dim mergedBordersAbove As Integer = 0

		For cols As Integer = 0 To Me.TotalColsInCardArea - 1

			cardBoundsWithSpacing = 0
			totalCardAreaHeight = 0
			mergedBordersAbove = 0

			While (firstRowIndex < totalRows)
				row = Me.Rows.GetRowAtVisibleIndex(firstRowIndex)
				' Do not allow more than one row element to display within a column when 
				' the row height is greater than the card area height.
				If (rectCards.Top + cardBoundsWithSpacing + row.CardHeight) > rectCards.Bottom AndAlso totalCardAreaHeight >= 1 Then
					Exit While
				End If

				Dim rwElem As RowUIElement = CType(UIElement.ExtractExistingElement(oldElements, GetType(RowUIElement), True), RowUIElement)

				If rwElem Is Nothing Then
					rwElem = New RowUIElement(Me)
				End If

				rwElem.InitializeRow(row)
				rwElem.InFirstCardAreaCol = (cols = 0)
				rwElem.InFirstCardAreaRow = (totalCardAreaHeight = 0)
				rwElem.InLastCardAreaCol = (cols = (Me.TotalColsInCardArea - 1))

				Dim thisRowRect As Rectangle = rectCards

				thisRowRect.X += (cols * (Me.CardWidth + Me.Band.CardSpacingHorizontal))
				thisRowRect.Width = Me.CardWidth
				thisRowRect.Y += cardBoundsWithSpacing
				thisRowRect.Height = row.CardHeight
				' Make sure that the last row's bounds don't extend beyond the card area's bounds.
				'
				If thisRowRect.Bottom > rectCards.Bottom Then
					thisRowRect.Height = rectCards.Bottom - thisRowRect.Y
				End If

				' When borders can merge and horizontal spacing is 0, each card is widened one
				' pixel to the left so neighbouring borders overlap into one line.
				If ((cols = 0) AndAlso (Me.Band.Layout.CanMergeAdjacentBorders(Me.Band.BorderStyleCardAreaResolved) AndAlso ( _
				  Me.Band.Layout.CanMergeAdjacentBorders(Me.Band.BorderStyleRowResolved) AndAlso (Me.Band.CardSpacingHorizontal = 0)))) OrElse _
				  ((cols <> 0) AndAlso (Me.Band.Layout.CanMergeAdjacentBorders(Me.Band.BorderStyleRowResolved) AndAlso (Me.Band.CardSpacingHorizontal = 0))) Then
					thisRowRect.X -= 1
					thisRowRect.Width += 1
				End If

				' Counts the top borders merged so far in this column. For example, three cards
				' with merging give upward shifts of 1, 2 and 3 pixels.
				If ((totalCardAreaHeight = 0) AndAlso (Me.Band.Layout.CanMergeAdjacentBorders(Me.Band.BorderStyleCardAreaResolved) AndAlso ( _
				  Me.Band.Layout.CanMergeAdjacentBorders(Me.Band.BorderStyleRowResolved) AndAlso (Me.Band.CardSpacingVertical = 0)))) OrElse _
				  ((totalCardAreaHeight = 0) AndAlso Me.Band.HeaderVisible AndAlso (Me.Band.Layout.CanMergeAdjacentBorders(Me.Band.BorderStyleHeaderResolved) AndAlso _
				  (Me.Band.Layout.CanMergeAdjacentBorders(Me.Band.BorderStyleRowResolved) AndAlso (Me.Band.CardSpacingVertical = 0)))) OrElse _
				  ((totalCardAreaHeight <> 0) AndAlso (Me.Band.Layout.CanMergeAdjacentBorders(Me.Band.BorderStyleRowResolved) AndAlso (Me.Band.CardSpacingVertical = 0))) Then

					mergedBordersAbove += 1
				End If

				' The card area always gets the height of the right side border.
				'
				If (cols = (Me.TotalColsInCardArea - 1)) AndAlso (Me.Band.Layout.CanMergeAdjacentBorders(Me.Band.BorderStyleCardAreaResolved) AndAlso (Me.Band.Layout.CanMergeAdjacentBorders(Me.Band.BorderStyleRowResolved) AndAlso (Me.Band.CardSpacingHorizontal = 0))) Then
					thisRowRect.Width += 1
				End If

				' Offset the rect bounds by the number of merged borders, so that when you have a tall card,
				' the bottom borders of other cards in that row do not stick below the tallest card's
				' bottom border.
				'
				thisRowRect.Y -= mergedBordersAbove

				rwElem.Rect = thisRowRect
				Me.ChildElements.Add(rwElem)

				firstRowIndex += 1

				' Let all cards expand regardless of if they contain more content than the
				' cardarea height, unless the cardarea is too full with cards that are taller than expected
				'
				totalCardAreaHeight += 1
				' The clipped height is used, so the next card starts right under what was
				' actually drawn.
				cardBoundsWithSpacing += (thisRowRect.Height + Me.Band.CardSpacingVertical)
			End While

		Next
	End Sub

	''' <summary>
	''' Counts the cards packed from the cached first visible card into the given number of columns,
	''' using the same rule as GetTotalColumnsNeeded.
	''' </summary>
	Private Function NumberOfVariableHeightCardsDisplayableInColumns(ByVal availableColumns As Integer) As Integer
		Dim newCardsDisplayed As Integer = 0

		Dim originalFirstVisibleRow As UltraGridRow = Me.firstVisibleRowValue

		While availableColumns > 0 AndAlso (Not originalFirstVisibleRow Is Nothing)

			Dim rowStillFitsInColumn As Boolean = True
			Dim availableHeight As Integer = Me.HeightAvailableForCards
			Dim rowCount As Integer = 0
			While rowStillFitsInColumn AndAlso (Not originalFirstVisibleRow Is Nothing)

				If (originalFirstVisibleRow.CardHeight > availableHeight) AndAlso (rowCount >= 1) Then
					rowStillFitsInColumn = False
					Exit While
				End If

				rowCount += 1
				newCardsDisplayed += 1

				availableHeight -= (originalFirstVisibleRow.CardHeight + Me.Band.CardSpacingVertical)
				If availableHeight < 1 Then
					rowStillFitsInColumn = False
				End If
				originalFirstVisibleRow = Me.Rows.GetRowAtVisibleIndexOffset(originalFirstVisibleRow, 1)

			End While

			availableColumns -= 1

		End While

		Return newCardsDisplayed
	End Function

#Region " Protected "

	' Since the scrollbar is a child of the card area element we must
	' add handlers to it rather than to the grid element.
	' 
	Protected Sub OnScroll(ByVal sender As Object, ByVal args As System.Windows.Forms.ScrollEventArgs)
		' Any edit in progress is ended before the cards move.
		If Not Me.Band.Layout.ActiveCell Is Nothing Then
			Me.Band.Layout.ActiveCell.ExitEditMode()
		End If


		Try

			' For every event type except EndScroll, the gap between the new value and the current
			' scrollbar value is turned into a column offset. Both first-card references are
			' updated. AfterCardsScroll fires only when the collection's first card actually
			' changed. An exception ends the handler before the children are dirtied.
			If args.Type <> System.Windows.Forms.ScrollEventType.EndScroll Then
				Dim scrollable As UltraGridRow = Me.GetColumnRelativeToColumn(Me.firstVisibleRowValue, (args.NewValue - Me.ScrollBarInfo.Value))

				If Not (scrollable) Is Nothing Then

					Dim prevFirstVisibleRow As UltraGridRow = Me.Rows.FirstVisibleCard
					Me.Rows.FirstVisibleCard = scrollable
					Me.firstVisibleRowValue = scrollable

					If prevFirstVisibleRow IsNot Me.Rows.FirstVisibleCard Then
						Dim ultraGrid As UltraGrid = TryCast(Me.Rows.Band.Layout.Grid, UltraGrid)
						ultraGrid.FireEvent(GridEventIds.AfterCardsScroll, New AfterCardsScrollEventArgs(Me.Rows))
					End If
				End If
			End If
		Catch
			Return
		End Try

		Me.DirtyChildElements()
	End Sub

	Protected Sub OnScrollValueChanged(ByVal sender As Object, ByVal args As EventArgs)
		Return
	End Sub

	''' <summary>
	''' Any property change reported by the bound rows collection marks the cards for rebuilding.
	''' </summary>
	Protected Overridable Sub OnSubObjectPropChanged(ByVal propChangeInfo As PropChangeInfo)
		Me.DirtyChildElements()
		Return
	End Sub

#End Region ' Protected

#End Region ' Methods

#Region " Fields "

	' CardView scrollbar support
	Friend scrollBarInfoValue As Infragistics.Win.UltraWinScrollBar.ScrollBarInfo = Nothing

	''' <summary>
	''' Drag delta at which variable-height mode last invalidated the layout during a resize.
	''' </summary>
	Private lastProcessedResizeDelta As Integer = 0

	''' <summary>
	''' Card area height when the current drag began; OnNewDeltaY adds each delta to it.
	''' </summary>
	Private heightAtStartOfResize As Integer = 0

	''' <summary>
	''' Cached first visible card. It is usually equal to Rows.FirstVisibleCard, but
	''' GetTotalColumnsNeededWithAdjustment and ResetScrollBarMetricsAndValue update only this
	''' field.
	''' </summary>
	Private firstVisibleRowValue As UltraGridRow = Nothing

	''' <summary>
	''' Set when InitializeRow binds a collection.
	''' </summary>
	Private bandValue As UltraGridBand = Nothing

	''' <summary>
	''' When True, the compressed-style branch of ResetScrollBarMetricsAndValue does nothing.
	''' </summary>
	Private currentlyScrolling As Boolean = False

	''' <summary>
	''' Delegates are cached so that RemoveHandler gets the same instance that AddHandler
	''' registered.
	''' </summary>
	Private scrollHandlerValue As System.Windows.Forms.ScrollEventHandler = Nothing
	Private scrollValueChangedHandlerValue As EventHandler = Nothing
	Private subObjectPropChangeHandlerValue As Infragistics.Shared.SubObjectPropChangeEventHandler = Nothing

#End Region ' Fields

#Region " Properties "

#Region " Protected "

	''' <summary>
	''' Builds the delegate on first use, and every later call returns that same instance.
	''' </summary>
	Protected ReadOnly Property ScrollHandler() As System.Windows.Forms.ScrollEventHandler
		Get
			If Me.scrollHandlerValue Is Nothing Then
				Me.scrollHandlerValue = New System.Windows.Forms.ScrollEventHandler(AddressOf Me.OnScroll)
			End If

			Return Me.scrollHandlerValue
		End Get
	End Property

	Protected ReadOnly Property ScrollValueChangedHandler() As EventHandler
		Get
			If Me.scrollValueChangedHandlerValue Is Nothing Then
				Me.scrollValueChangedHandlerValue = New EventHandler(AddressOf Me.OnScrollValueChanged)
			End If

			Return Me.scrollValueChangedHandlerValue
		End Get
	End Property

	Protected ReadOnly Property SubObjectPropChangeHandler() As Infragistics.Shared.SubObjectPropChangeEventHandler
		Get
			If Me.subObjectPropChangeHandlerValue Is Nothing Then
				Me.subObjectPropChangeHandlerValue = New Infragistics.Shared.SubObjectPropChangeEventHandler(AddressOf Me.OnSubObjectPropChanged)
			End If

			Return Me.subObjectPropChangeHandlerValue
		End Get
	End Property

#End Region ' Protected

#End Region ' Properties

End Class 'CardAreaUIElement

#End Region ' CardAreaUIElement Class
