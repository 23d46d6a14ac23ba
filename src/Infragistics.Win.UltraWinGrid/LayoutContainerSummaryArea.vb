' Lays out summary values and column headers inside a fixed summary line element by acting as its
' layout container. The layout engine asks GetBounds for the area to fill, then calls PositionItem
' once per item with that item's computed rectangle. Initialize derives the rows collection, band
' and rectangles from the container element, and widens the area for fixed headers and footer
' borders. PositionItem first stretches each rectangle over merged or outer borders, then drops
' items that fall outside the clip rect. For the rest it reuses old UI elements or creates new
' ones and adds them as children. Initialize must run before layout, because CreateEmpty leaves
' every field unset.
Imports System.Drawing
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinGrid.Res
Imports Infragistics.Win.Layout

''' <summary>
''' Summary description for LayoutContainerSummaryArea.
''' </summary>
Friend Class LayoutContainerSummaryArea
	Implements ILayoutContainer

#Region "Data"

	Private summaryAreaRect As Rectangle	' rectangle of summary area
	Private containerRect As Rectangle		' area within summary area, a bit smaller sometimes due to border
	Private clipRect As Rectangle

	Private band As UltraGridBand = Nothing

	Private rows As RowsCollection = Nothing

	Private containerElem As FixedSummaryLineUIElement = Nothing
	Private oldElements As UIElementsCollection = Nothing

	Private summaryBordersMergeable As Boolean = False

#End Region ' Data

#Region "Constructor"

	Private Sub New()
	End Sub

	Friend Sub New(
		containerElem As FixedSummaryLineUIElement,
		oldElements As UIElementsCollection)
		Me.Initialize(containerElem, oldElements)
	End Sub

	Friend Sub Initialize(
		containerElem As FixedSummaryLineUIElement,
		oldElements As UIElementsCollection)
		Me.containerElem = containerElem

		' set up members we need to access during layout
		'
		Me.rows = DirectCast(Me.containerElem.GetContext(
			GetType(RowsCollection)), RowsCollection)
		Me.band = Me.rows.Band
		Me.summaryAreaRect = Me.containerElem.Rect

		If Me.band.UseFixedHeaders Then
			' get the sibling region (row or col)
			'
			Dim csr As ColScrollRegion = DirectCast(Me.containerElem.GetContext(
				GetType(ColScrollRegion), True), ColScrollRegion)

			If csr IsNot Nothing Then
				' With fixed headers the area shifts left by the region's origin delta and grows
				' by the same amount, so its right edge stays put; for example, X 100 and width
				' 200 with delta 30 become X 70 and width 230.
				Dim delta As Integer = Me.band.GetFixedHeaders_OriginDelta(csr)
				Me.summaryAreaRect.X -= delta
				Me.summaryAreaRect.Width += delta
			End If
		End If

		' GetBounds hands this rectangle to the layout engine, so items are laid out inside it
		' rather than in the full summary area.
		Me.containerRect = LayoutContainerHelper.GetContainerRectHelper(
			Me.band,
			Me.summaryAreaRect,
			Me.containerElem.BorderStyle,
			Me.band.BorderStyleSummaryValueResolved)

		Dim summaryFooterElement As SummaryFooterUIElement = DirectCast(Me.containerElem.GetAncestor(GetType(SummaryFooterUIElement)), SummaryFooterUIElement)

		' Inflate the rect for additional borders (i.e. left, top, right, bottom).
		' This is needed to ensure that the elements in the child containers have
		' enough room when the borders are partially merged or are not merged.
		'
		If summaryFooterElement IsNot Nothing AndAlso
			Not Me.band.Layout.CanMergeAdjacentBorders(summaryFooterElement.BorderStyle) Then
			' When the footer's borders don't merge, both sides widen by one border thickness and
			' the height is unchanged; a thickness of 1 adds 2 to the width.
			Dim additionalBorderThickness As Integer = Me.band.Layout.GetBorderThickness(summaryFooterElement.BorderStyle)
			Me.containerRect.Inflate(additionalBorderThickness, 0)
		End If

		Me.oldElements = oldElements

		' initialize the clip rect based on the containerElem
		' ---------------------------------------------------
		'
		Me.clipRect = If(Me.containerElem IsNot Nothing,
			Me.containerElem.ClipRect,
			Rectangle.Empty)

		Me.summaryBordersMergeable = Me.band.Layout.CanMergeAdjacentBorders(Me.band.BorderStyleSummaryValueResolved)
	End Sub

#End Region ' Constructor

#Region "CreateEmpty"

	Friend Shared Function CreateEmpty() As LayoutContainerSummaryArea
		Return New LayoutContainerSummaryArea()
	End Function

#End Region ' CreateEmpty

#Region "AdjustForMergedBorders"

	''' <summary>
	''' Moves items that are off the container's left or top edge up or left by one pixel so shared
	''' borders overlap. Items touching containerRect's left or right edge are stretched to
	''' summaryAreaRect's edge; for example, with containerRect.Left 102 and summaryAreaRect.Left
	''' 100, a rect at X 102 and width 50 becomes X 100 and width 52.
	''' </summary>
	Private Sub AdjustForMergedBorders(
		ByRef rect As Rectangle,
		item As ILayoutItem)
		If Me.summaryBordersMergeable Then
			If rect.X > Me.containerRect.X Then
				rect.X -= 1
				rect.Width += 1
			End If

			If rect.Y > Me.containerRect.Y Then
				rect.Y -= 1
				rect.Height += 1
			End If
		End If

		If rect.Left = Me.containerRect.Left Then
			rect.X = Me.summaryAreaRect.Left
			rect.Width += Me.containerRect.Left - Me.summaryAreaRect.Left
		End If

		If rect.Right = Me.containerRect.Right Then
			rect.Width = Me.summaryAreaRect.Right - rect.X
		End If
	End Sub

#End Region ' AdjustForMergedBorders

#Region "ILayoutContainer.Methods"

#Region "PositionItem"

	Private Sub ILayoutContainer_PositionItem(
		item As ILayoutItem,
		rect As Rectangle,
		containerContext As Object) Implements ILayoutContainer.PositionItem
		' rect is a local copy, changed here by reference before clipping and placement.
		Me.AdjustForMergedBorders(rect, item)

		' UWG1237 No need to add elements that are not in the clip rect.
		'
		If Not Me.clipRect.IntersectsWith(rect) Then
			Return
		End If

		' BR10949
		' Handle columnheaders, rather than just SummaryLayoutItems
		If TypeOf item Is SummaryLayoutItem Then
			Dim sli As SummaryLayoutItem = DirectCast(item, SummaryLayoutItem)

			Dim summaries As SummarySettings() = sli.Summaries

			' A zero height total is skipped, which also keeps the per-line division below from
			' dividing by zero.
			If summaries IsNot Nothing AndAlso
				summaries.Length > 0 AndAlso
				0 < UltraGridBand.ArrSum(sli.SummaryHeights) Then
				Dim newY As Integer = rect.Y
				' Height is shared out in proportion to SummaryHeights, carrying dropped fractions
				' forward. For example, height 50 with heights 1, 1 and 1 gives 16.667 per line:
				' the first value gets 16, the second 17 because the remainder passes 1, and the
				' last takes what is left, 17.
				Dim pixelsPerLine As Single = CSng(rect.Height) /
					CSng(UltraGridBand.ArrSum(sli.SummaryHeights))
				Dim remainder As Single = 0

				For i As Integer = 0 To summaries.Length - 1
					Dim value As SummaryValue = Me.rows.SummaryValues.GetSummaryValueFor(summaries(i))

					' A summary with no value here gets no element and uses up no height.
					If value IsNot Nothing Then
						Dim elem As SummaryValueUIElement = Me.containerElem.InternalGetSummaryValueUIElement(Me.oldElements, value)

						Dim elemHeight As Integer
						Dim isLast As Boolean = i = summaries.Length - 1
						If isLast Then
							elemHeight = rect.Bottom - newY
						Else
							elemHeight = CInt(Fix(pixelsPerLine)) * sli.SummaryHeights(i)
							remainder += (pixelsPerLine * sli.SummaryHeights(i)) - elemHeight
							If remainder > 1 Then
								remainder -= 1
								elemHeight += 1
							End If
						End If

						elem.Rect = New Rectangle(
							rect.X,
							newY,
							rect.Width,
							elemHeight + If(Me.summaryBordersMergeable AndAlso Not isLast, 1, 0))
						Me.containerElem.ChildElements.Add(elem)

						newY += elemHeight
					End If
				Next
			End If
		ElseIf TypeOf item Is ColumnHeader Then
			Dim header As ColumnHeader = DirectCast(item, ColumnHeader)

			Dim elem As HeaderUIElement = DirectCast(LayoutContainerHelper.ExtractUIElement(oldElements, GetType(HeaderUIElement)), HeaderUIElement)

			If elem Is Nothing Then
				elem = New HeaderUIElement(Me.containerElem)
			End If

			elem.InitializeHeader(header)
			elem.Rect = rect
			Me.containerElem.ChildElements.Add(elem)
		End If
	End Sub

#End Region ' PositionItem

#Region "GetBounds"

	Private Function ILayoutContainer_GetBounds(containerContext As Object) As Rectangle Implements ILayoutContainer.GetBounds
		Return Me.containerRect
	End Function

#End Region ' GetBounds

#End Region ' ILayoutContainer.Methods
End Class
