Imports System.Drawing
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinGrid.Res
Imports Infragistics.Win.Layout

''' <summary>
''' Summary description for LayoutContainerCardCellArea.
''' </summary>
Friend Class LayoutContainerCardCellArea
	Implements ILayoutContainer

#Region "Data"

	Private rowCellAreaRect As Rectangle	' rectangle of row cell area
	Private containerRect As Rectangle		' area within row cell area
	Private clipRect As Rectangle

	Private band As UltraGridBand = Nothing

	Private containerElem As RowCellAreaUIElement = Nothing
	Private oldElements As UIElementsCollection = Nothing

	Private sameRow As Boolean = False

	Private cellSpacing As Integer = 0

	Private cellBordersMergable As Boolean = False
	Private isLayoutDesigner As Boolean = False

#End Region ' Data

#Region "Constructor/Initialize"

	''' <summary>
	''' Used only by CreateEmpty. Every field stays at its default until Initialize is called.
	''' </summary>
	Private Sub New()
	End Sub

	''' <summary>
	''' Used exclusively when we only need to measure the labels' extents.
	''' </summary>
	Friend Sub New(
		band As UltraGridBand,
		rowCellAreaRect As Rectangle)
		Me.Initialize(band, rowCellAreaRect)
	End Sub

	Friend Sub New(
		band As UltraGridBand,
		rowCellAreaRect As Rectangle,
		containerElem As RowCellAreaUIElement,
		oldElements As UIElementsCollection)
		Me.Initialize(band, rowCellAreaRect, containerElem, oldElements)
	End Sub

	''' <summary>
	''' Used exclusively when we only need to measure the labels' extents.
	''' </summary>
	Friend Sub Initialize(
		band As UltraGridBand,
		rowCellAreaRect As Rectangle)
		' In measuring mode there is no element. clipRect becomes Empty and PositionItem only
		' caches rects.
		Me.Initialize(band, rowCellAreaRect, Nothing, Nothing)
	End Sub

	Friend Sub Initialize(
		band As UltraGridBand,
		rowCellAreaRect As Rectangle,
		containerElem As RowCellAreaUIElement,
		oldElements As UIElementsCollection)
		Me.band = band
		Me.rowCellAreaRect = rowCellAreaRect

		Me.containerRect = rowCellAreaRect


		Me.containerElem = containerElem
		Me.oldElements = oldElements

		Me.sameRow = sameRow

		' initialize the clip rect based on the containerElem
		' ---------------------------------------------------
		'
		Me.clipRect = If(Me.containerElem IsNot Nothing,
			Me.containerElem.ClipRect,
			Rectangle.Empty)

		' Cell spacing is read once here. Changing it takes effect only on the next
		' Initialize.
		Me.cellSpacing = Me.band.CellSpacingResolved

		Me.cellBordersMergable = Me.band.Layout.CanMergeAdjacentBorders(Me.band.BorderStyleCellResolved)
		Me.isLayoutDesigner = If(containerElem IsNot Nothing, LayoutContainerHelper.IsRowLayoutDesignerElement(containerElem), False)
	End Sub

#End Region ' Constructor/Initialize

#Region "CreateEmpty"

	Friend Shared Function CreateEmpty() As LayoutContainerCardCellArea
		Return New LayoutContainerCardCellArea()
	End Function

#End Region ' CreateEmpty

#Region "AdjustForMergedBorders"

	Private Sub AdjustForMergedBorders(
		ByRef rect As Rectangle,
		item As ILayoutItem)
		' Cell spacing takes precedence over border merging; the two are never applied
		' together. For example, a spacing of 2 turns a 100x20 rect at (10,10) into 96x16 at
		' (12,12).
		If Me.cellSpacing > 0 Then
			' The shrink is applied only when there is an element, so rects cached in
			' measuring mode keep their full size.
			If Me.containerElem IsNot Nothing Then
				rect.Inflate(-Me.cellSpacing, -Me.cellSpacing)
			End If
		ElseIf Me.cellBordersMergable Then
			LayoutUtility.ItemMergeBorderHelper(
				rect,
				item,
				Me.containerRect)
		End If
	End Sub

#End Region ' AdjustForMergedBorders

#Region "ILayoutContainer.Methods"

#Region "PositionItem"

	Private Sub ILayoutContainer_PositionItem(
		item As ILayoutItem,
		rect As Rectangle,
		containerContext As Object) Implements ILayoutContainer.PositionItem
		Me.AdjustForMergedBorders(rect, item)

		' We should be able to position columnheaders or cards
		' here so check for that and process both.
		'
		If TypeOf item Is UltraGridColumn Then
			Dim column As UltraGridColumn = DirectCast(item, UltraGridColumn)

			' These were being cached for use by priorrowcellarea
			'
			If Me.containerElem Is Nothing Then
				' In measuring mode no element is created. The adjusted rect is stored on the
				' column.
				column.RowLayoutColumnInfo.CachedItemRectCell = rect
			Else
				' UWG1237 No need to add elements that are not in the clip rect.
				'
				' --------------------------------------------------------------------------
				' UWG2627
				' If in the layout designer don't do the clip rect check.
				' 
				If Not Me.isLayoutDesigner AndAlso Not Me.clipRect.IntersectsWith(rect) Then
					Return
				End If
				' --------------------------------------------------------------------------

				Dim row As UltraGridRow = containerElem.Row

				Dim cellHidden As Boolean = LayoutContainerHelper.IsCellHidden(row, column)

				' A hidden cell gets no element, and its rect is left empty.
				If Not cellHidden Then
					' UWG162
					' Added parameters for row selector and group by rows support.
					'
					containerElem.AddCardCellHelper(Me.oldElements, rect, containerElem.Row, Me.band, column, False, False, False, False, False, True)
				End If
			End If
			' UWG2303
			' Draw the card cell headers if the card label area element is not
			' visible.
			'
		ElseIf TypeOf item Is ColumnHeader Then
			Dim header As ColumnHeader = DirectCast(item, ColumnHeader)

			If Me.containerElem Is Nothing Then
				header.Column.RowLayoutColumnInfo.CachedItemRectHeader = rect
			Else
				' UWG1237 No need to add elements that are not in the clip rect.
				'
				' --------------------------------------------------------------------------
				' UWG2627
				' If in the layout designer don't do the clip rect check.
				' 
				If Not Me.isLayoutDesigner AndAlso Not Me.clipRect.IntersectsWith(rect) Then
					Return
				End If
				' --------------------------------------------------------------------------

				Dim row As UltraGridRow = containerElem.Row

				Dim cellHidden As Boolean = LayoutContainerHelper.IsCellHidden(row, header.Column)

				' A label is left out whenever the cell of its column is hidden in this row.
				If Not cellHidden Then
					' A label element from the previous layout pass is reused when one is
					' available, and a new one is created otherwise.
					Dim elemLabel As CardLabelUIElement = DirectCast(LayoutContainerHelper.ExtractUIElement(Me.oldElements, GetType(CardLabelUIElement)), CardLabelUIElement)

					If elemLabel Is Nothing Then
						elemLabel = New CardLabelUIElement(Me.containerElem)
					End If

					elemLabel.InitializeHeader(header)
					elemLabel.Rect = rect
					Me.containerElem.ChildElements.Add(elemLabel)
				End If
			End If
		End If
	End Sub

#End Region ' PositionItem

#Region "GetBounds"

	''' <summary>
	''' This is the same as the row cell area rect passed to Initialize.
	''' </summary>
	Private Function ILayoutContainer_GetBounds(containerContext As Object) As Rectangle Implements ILayoutContainer.GetBounds
		Return Me.containerRect
	End Function

#End Region ' GetBounds

#End Region ' ILayoutContainer.Methods
End Class
