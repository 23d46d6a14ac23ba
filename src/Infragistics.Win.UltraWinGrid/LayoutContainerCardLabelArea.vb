Imports System.Drawing
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinGrid.Res
Imports Infragistics.Win.Layout

''' <summary>
''' Summary description for LayoutContainerCardLabelArea.
''' </summary>
Friend Class LayoutContainerCardLabelArea
	Implements ILayoutContainer

#Region "Data"

	Private cardLabelAreaRect As Rectangle	' rectangle of card label area
	Private containerRect As Rectangle		' area within card label area
	Private clipRect As Rectangle

	Private band As UltraGridBand = Nothing

	Private containerElem As CardLabelAreaUIElement = Nothing
	Private oldElements As UIElementsCollection = Nothing

	Private headerBordersMergeable As Boolean = False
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
		cardLabelAreaRect As Rectangle)
		Me.Initialize(band, cardLabelAreaRect)
	End Sub

	Friend Sub New(
		band As UltraGridBand,
		cardLabelAreaRect As Rectangle,
		containerElem As CardLabelAreaUIElement,
		oldElements As UIElementsCollection)
		Me.Initialize(band, cardLabelAreaRect, containerElem, oldElements)
	End Sub

	''' <summary>
	''' Used exclusively when we only need to measure the labels' extents.
	''' </summary>
	Friend Sub Initialize(
		band As UltraGridBand,
		cardLabelAreaRect As Rectangle)
		' In measuring mode there is no element. clipRect becomes Empty and PositionItem only
		' caches rects.
		Me.Initialize(band, cardLabelAreaRect, Nothing, Nothing)
	End Sub

	Friend Sub Initialize(
		band As UltraGridBand,
		cardLabelAreaRect As Rectangle,
		containerElem As CardLabelAreaUIElement,
		oldElements As UIElementsCollection)
		Me.band = band
		' This area has no border, so the container rect is the whole label area.
		Me.cardLabelAreaRect = cardLabelAreaRect

		' no borders for this element
		Me.containerRect = cardLabelAreaRect

		Me.containerElem = containerElem
		Me.oldElements = oldElements

		' initialize the clip rect based on the containerElem
		' ---------------------------------------------------
		'
		Me.clipRect = If(Me.containerElem IsNot Nothing,
			Me.containerElem.ClipRect,
			Rectangle.Empty)

		Me.headerBordersMergeable = band.Layout.CanMergeAdjacentBorders(band.BorderStyleHeaderResolved)
		' Without an element this is always False.
		Me.isLayoutDesigner = If(containerElem IsNot Nothing, LayoutContainerHelper.IsRowLayoutDesignerElement(containerElem), False)
	End Sub

#End Region ' Constructor/Initialize

#Region "CreateEmpty"

	Friend Shared Function CreateEmpty() As LayoutContainerCardLabelArea
		Return New LayoutContainerCardLabelArea()
	End Function

#End Region ' CreateEmpty

#Region "AdjustForMergedBorders"

	Private Sub AdjustForMergedBorders(
		ByRef rect As Rectangle,
		item As ILayoutItem)
		' Borders are merged only when the resolved header border style allows it. Otherwise
		' the rect is used as given.
		If Me.headerBordersMergeable Then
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
		AdjustForMergedBorders(rect, item)
		' We should be able to position columnheaders or cards
		' here so check for that and process both.
		'
		If TypeOf item Is HeaderBase Then
			Dim header As ColumnHeader = DirectCast(item, ColumnHeader)

			' These were being cached for use by priorcardarea
			'
			If Me.containerElem Is Nothing Then
				' In measuring mode no element is created. The adjusted rect is stored on the
				' column for later use.
				header.Column.RowLayoutColumnInfo.CachedItemRectHeader = rect
			Else
				' UWG1237 No need to add elements that are not in the clip rect.
				'
				' ------------------------------------------------------------------------
				' BR25195
				' In Layout mode, the element's clip rect is messed up to include all the
				' rows. Therefore when a header was close to the bottom on the last row,
				' it was not being shown.
				' 
				If Not Me.isLayoutDesigner AndAlso Not Me.clipRect.IntersectsWith(rect) Then
					Return
				End If
				' ------------------------------------------------------------------------

				containerElem.AddLabelElementHelper(Me.oldElements, rect, header, False, False, False, True)
			End If
		Else
			' Any other item type stops at this assertion in debug builds and is otherwise
			' ignored.
			Debug.Assert(False)
		End If
	End Sub

#End Region ' PositionItem

#Region "GetBounds"

	''' <summary>
	''' This is the same as the card label area rect passed to Initialize.
	''' </summary>
	Private Function ILayoutContainer_GetBounds(containerContext As Object) As Rectangle Implements ILayoutContainer.GetBounds
		Return Me.containerRect
	End Function

#End Region ' GetBounds

#End Region ' ILayoutContainer.Methods
End Class
