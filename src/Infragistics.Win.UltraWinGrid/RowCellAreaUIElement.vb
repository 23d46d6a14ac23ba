#Region " Imports "

Imports System.Windows.Forms
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports Infragistics.Win
Imports Infragistics.Win.Layout
Imports System.Drawing.Design
Imports System.Drawing.Printing
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports Infragistics.Shared

#End Region ' Imports

#Region " Class RowCellAreaUIElement "

''' <summary>
''' This element houses the cells of a row (or multiple rows in the case of
''' expanded row summary). it will be responsible for arranging the cells 
''' appropriately.
''' </summary>
Public Class RowCellAreaUIElement
	Inherits AdjustableUIElement

#Region "Private Members"
	''' <summary>
	''' This is compared by reference with the current row on each pass, to decide whether old
	''' cell elements can be reused in place.
	''' </summary>
	Private previousRow As UltraGridRow = Nothing

	' In order to reduce flickering when activerow changes, cache the
	' bool value of WasActiveRow to see if we really need to flag dirty
	'
	Private wasActiveRow As Boolean = False
	Private wasSelectedRow As Boolean = False

	' Flags set when the cards are positioned in the first card area row
	' or in the last card area column.
	' 
	Private inFirstCardAreaRowValue As Boolean = False
	Private inLastCardAreaColValue As Boolean = False

	Private borderStyleValue As UIElementBorderStyle = UIElementBorderStyle.None
	Friend cellBorderStyle As UIElementBorderStyle = UIElementBorderStyle.None
	Friend cellSpacingResolved As Integer = 0

	' Cached value of the band's UseFixedHeaders.
	'
	Friend usingFixedHeaders As Boolean = False

	' Initial capacity of the child elements array.
	'
	Private childElementArrayCapacityValue As Integer = 5


#End Region		' Private Members

#Region "Constructor"
	Friend Sub New(ByVal parentUIElement As UIElement)
		MyBase.New(parentUIElement, False, True)
	End Sub

#End Region		' Constructor

#Region "Base class overrides"

#Region "Row"
	''' <summary>
	''' Returns the row associated with the element.
	''' </summary>
	Public ReadOnly Property Row() As UltraGridRow
		Get
			' In case of card view, the card area ui element is directly parented
			' to the header area ui element since it doesn't paint anything except
			' the left/top border. So if the parent is not the row element, get
			' the row from the context.
			'
			Dim rowElement As RowUIElement = TryCast(Me.parentElement, RowUIElement)

			If Not rowElement Is Nothing Then
				Return rowElement.Row
			Else
				' For cards, the row comes from the parent's context instead of a
				' RowUIElement.
				Return CType(Me.Parent.GetContext(GetType(UltraGridRow)), UltraGridRow)
			End If
		End Get
	End Property

#End Region		' Row

#Region "ClipChildren"
	' The cells should be clipped when scrolling on the screen, instead
	' of getting drawn over by the element on the left.
	'
	''' <summary>
	''' This determines whether when drawing, the clip region is set to
	''' the elements rectangle minus the borders.
	''' When true, the painting region of the child element is limited to 
	''' the element's rectangle exclusive of its borders.
	''' </summary>
	Protected Overrides ReadOnly Property ClipChildren() As Boolean
		Get
			If Me.usingFixedHeaders Then
				Return True
			End If

			Return MyBase.ClipChildren
		End Get
	End Property

	''' <summary>
	''' This determines the clip region when drawing child elements.
	''' The value is given by the element's ClipRect less the border width
	''' taken from the BorderTbl.  Only valid when the ClipChildren property
	''' is True.
	''' </summary>
	Protected Overrides ReadOnly Property ClipRectChildren() As System.Drawing.Rectangle
		Get
			If Me.usingFixedHeaders Then
				Dim r As Rectangle = Me.Rect

				' Unlike the base clip region, borders are not subtracted. Only the left pixel
				' is kept when borders merge.
				If Me.Row.Band.Layout.CanMergeAdjacentBorders(Me.BorderStyle) Then
					' Add 1 to the left so that the left row border is not
					' overwritten from the child cells. 
					'
					r.X += 1
				End If

				Return r
			End If

			Return MyBase.ClipRectChildren
		End Get
	End Property

#End Region		' ClipChildren

#Region "Click"
	''' <summary>
	''' Called when the element is clicked.
	''' </summary>
	Protected Overrides Sub OnClick()
		Dim grid As UltraGrid = TryCast(Me.Row.Layout.Grid, UltraGrid)
		' When the layout's grid is not an UltraGrid, the row is activated without checking
		' focus.
		If Not grid Is Nothing AndAlso Not grid.HasFocus Then
			'
			' Don't set the active row if the grid doesn't have the focus.
			'
			Return
		End If

		Me.Row.Band.Layout.Grid.ActiveRow = Me.Row
	End Sub
#End Region		' Click

#End Region		' Base class overrides

#Region "PositionLayoutElements"

	Private Sub PositionLayoutElements(ByVal dirtyCellElems As Boolean)
		Dim gridRow As UltraGridRow = Me.Row
		Dim band As UltraGridBand = gridRow.Band

		' ChildElements must be read before childElementsCollection is reset. The old elements
		' are handed to the layout context for reuse, and the next access to ChildElements
		' builds a new, empty collection.
		Dim oldElements As UIElementsCollection = Me.ChildElements

		' Set the child elements collection to null so it gets 
		' created fresh.
		Me.childElementsCollection = Nothing

		Dim cellAreaRect As Rectangle = Me.Rect
		Dim autoPreviewElem As RowAutoPreviewUIElement = Nothing
		Dim autoPreviewHeight As Integer = (If(gridRow.AutoPreviewEnabled, gridRow.AutoPreviewHeight, 0))
		If (autoPreviewHeight > 0) Then

			' Don't display the auto preview element when the element is
			' displayed in the row layout designer.
			' 
			Dim dataAreaElem As DataAreaUIElement = CType(Me.Parent.GetAncestor(GetType(DataAreaUIElement)), DataAreaUIElement)
			If dataAreaElem Is Nothing OrElse Not dataAreaElem.RowLayoutDesignerElement Then
				' For example, with Rect Y=100, height 60 and a preview height of 20, the
				' preview gets Y=140, height 20 and the cell area height becomes 40. With
				' mergeable borders the cell area gets 41, overlapping the preview's top
				' border.
				Dim rectAutoPreview As Rectangle = New Rectangle(cellAreaRect.X, cellAreaRect.Bottom - autoPreviewHeight, cellAreaRect.Width, autoPreviewHeight)
				cellAreaRect.Height -= autoPreviewHeight

				' Adjust the rect for row border overlap padding.
				'
				If band.Layout.CanMergeAdjacentBorders(Me.BorderStyle) Then
					cellAreaRect.Height += 1
				End If

				' It there is already an autopreview ui element on the row cell area, reuse it
				'
				autoPreviewElem = CType(UIElement.ExtractExistingElement(oldElements, GetType(RowAutoPreviewUIElement), True), RowAutoPreviewUIElement)

				If autoPreviewElem Is Nothing Then
					autoPreviewElem = New RowAutoPreviewUIElement(Me, rectAutoPreview)
				End If

				autoPreviewElem.Rect = rectAutoPreview
			End If
		End If

		Dim origin As Integer = band.RowSelectorExtent
		If origin > 0 Then

			' The cell area is extended left over the row selector. When row borders merge, it
			' is extended one pixel less, so the selector and the first cell share a border.
			' For example, an extent of 20 moves X left by 19 and widens the area by 19.
			If band.Layout.CanMergeAdjacentBorders(band.BorderStyleRowResolved) Then origin -= 1

			cellAreaRect.X -= origin
			cellAreaRect.Width += origin
		End If

		' When using fixed headers, offset the cell area by the origin delta
		' of the fixed headers in the col scroll region.
		'
		If (Me.usingFixedHeaders) Then

			Dim csr As ColScrollRegion = DirectCast(Me.GetContext(GetType(ColScrollRegion), True), ColScrollRegion)

			If Not (csr Is Nothing) Then
				' The area is widened by the fixed headers' origin delta, so layout positions
				' line up with where the scrolled headers are drawn.
				Dim delta As Integer = band.GetFixedHeaders_OriginDelta(csr)
				cellAreaRect.X -= delta
				cellAreaRect.Width += delta

			End If
		End If

		Dim ctx As LayoutContainerCellArea = band.GetCachedLayoutContainerCellArea()

		' The reference comparison tells the layout whether the old elements still belong to
		' this row.
		ctx.Initialize(band, cellAreaRect, Me, oldElements, _
			Object.ReferenceEquals(Me.previousRow, gridRow), dirtyCellElems)

		' Use the cell area layout manager as the row context.
		'
		band.RowLayoutManager.LayoutContainer(ctx, Nothing)

		' The preview element is appended only after LayoutContainer has filled the new
		' collection. Adding it earlier would put it into the collection that is then rebuilt.
		If Not autoPreviewElem Is Nothing Then
			Me.ChildElements.Add(autoPreviewElem)
		End If
	End Sub

#End Region	' PositionLayoutElements

#Region "AddFixedCellSeparatorUIElement"
	Private Sub AddFixedCellSeparatorUIElement(ByVal oldElems As UIElementsCollection, ByVal fixedHeadersAreaRight As Integer)
		Dim sepElem As FixedCellSeparatorUIElement = CType(UIElement.ExtractExistingElement(oldElems, GetType(FixedCellSeparatorUIElement), True), FixedCellSeparatorUIElement)

		If sepElem Is Nothing Then
			sepElem = New FixedCellSeparatorUIElement(Me)
		End If

		sepElem.Initialize(Me.Row.Band)

		' The separator is one pixel wide and spans the full element height, ending on the
		' last pixel of the fixed area.
		sepElem.Rect = New Rectangle(fixedHeadersAreaRight - 1, Me.Rect.Y, 1, Me.Rect.Height)

		Me.ChildElements.Add(sepElem)
	End Sub
#End Region	' AddFixedCellSeparatorUIElement

#Region "ChildElementArrayCapacity"
	''' <summary>
	''' Returns the initial capacity of the child elements collection.
	''' </summary>
	Protected Overrides ReadOnly Property ChildElementArrayCapacity() As Integer
		Get
			Return Me.childElementArrayCapacityValue
		End Get
	End Property
#End Region	' ChildElementArrayCapacity

#Region "PositionChildElements"
	''' <summary>
	''' Called to force a spin through the child elements collection
	''' to position the child elements.
	''' </summary>
	''' <remarks>
	''' <p class="body">Setting the Rect for an element will automatically cause this
	''' method to be invoked. This method will generally only be invoked automatically
	''' by <b>Infragistics.Win.UIElement.Rect</b> implementation. This method 
	''' is used to position child elements after <b>Infragistics.Win.UIElement.Rect</b> implementation 
	''' has been performed.</p>
	''' </remarks>
	''' <seealso cref="UIElement.Rect"/>
	''' 
	Protected Overrides Sub PositionChildElements()

		' If we have no row then we are in an odd state, so just bail.
		'
		Dim gridRow As UltraGridRow = Me.Row

		' Also if we don't have a band then don't do anything. This can happen.
		'
		If gridRow Is Nothing OrElse gridRow.Band Is Nothing Then Return

		Dim band As UltraGridBand = gridRow.Band

		' Cards get no border of their own, and template add rows use their own resolved
		' border style.
		Me.borderStyleValue = CType((If(gridRow.IsCard, UIElementBorderStyle.None, _
			(If(Not gridRow.IsTemplateAddRow, band.BorderStyleRowResolved, band.BorderStyleTemplateAddRowResolved)))), UIElementBorderStyle)
		Me.cellBorderStyle = band.BorderStyleCellResolved
		Me.cellSpacingResolved = band.CellSpacingResolved

		' Grab the usingFixedHeaders variable from the band and cache it.
		'
		Me.usingFixedHeaders = band.UseFixedHeaders


		If band.UseRowLayoutResolved Then
			' This flag is passed in when positioning the cell elements
			' in the PositionLayoutElements method so it knows whether to
			' reposition the cell elements or not. We don't want to do that
			' unless something has changed.
			'
			Dim wasActiveRowFlag As Boolean = gridRow.IsActiveRow
			Dim wasSelectedRowFlag As Boolean = gridRow.Selected

			If Not gridRow.IsCard Then
				' Cell elements are repositioned only when the row, its active state or its
				' selected state differs from the last pass.
				Me.PositionLayoutElements((Not Object.ReferenceEquals(Me.previousRow, gridRow)) OrElse (Me.wasActiveRow <> wasActiveRowFlag) OrElse _
					Me.wasSelectedRow <> wasSelectedRowFlag)
			Else
				Me.PositionChildElementsForCard()
			End If

			' These are updated only after positioning, because the comparison above needs the
			' values from the previous pass.
			Me.previousRow = gridRow

			' In order to reduce flickering when activerow changes, cache the
			' bool value of WasActiveRow to see if we really need to flag dirty
			'
			Me.wasActiveRow = wasActiveRowFlag
			Me.wasSelectedRow = wasSelectedRowFlag

			Return
		End If

		' This path expects a RowColRegionIntersectionUIElement ancestor. Without a column
		' scroll region on it, nothing is positioned.
		Dim colRegionIntersection As RowColRegionIntersectionUIElement = CType(Me.GetAncestor(GetType(RowColRegionIntersectionUIElement)), RowColRegionIntersectionUIElement)
		Dim resolvedColScrollRegion As ColScrollRegion = colRegionIntersection.ColScrollRegion


		' If we don't have the col scroll region, then we are not 
		' being drawn in the normal scrolling area, so just bail.
		'
		If resolvedColScrollRegion Is Nothing Then Return

		If gridRow.IsCard Then
			Me.PositionChildElementsForCard()
			Return
		End If

		' Make a local reference to the childElementsCollection here for
		' speed optimization.
		' reallocate the ChildElements array at the correct size
		Dim oldElements As UIElementsCollection = Me.ChildElements
		' The capacity is updated after the collection is reset, so that the new collection is
		' created with the old element count, capped at 100.
		Me.childElementsCollection = Nothing

		' Use the number of child elements in the collection. We 
		' don't wanna create larger array than the number of child elements 
		' in the collection.
		'
		Me.childElementArrayCapacityValue = DirectCast(oldElements, System.Collections.ArrayList).Count

		' Don't allow for more than 100
		If (Me.childElementArrayCapacityValue > 100) Then Me.childElementArrayCapacityValue = 100

		Dim lastElementRect As New Rectangle(0, 0, 0, 0)
		Dim passedVisibleCols As Boolean = False

		Dim origin As Integer = band.RowSelectorExtent

		' sameRow must be computed before previousRow is overwritten on the next line.
		Dim sameRow As Boolean = Object.ReferenceEquals(Me.previousRow, gridRow)
		Me.previousRow = gridRow

		' Cache the IsActiveRow flag because we access it below and we
		' don't want to keep calling the property.
		'
		Dim activeRow As Boolean = gridRow.IsActiveRow
		Dim activeRowStatusChanged As Boolean = Me.wasActiveRow <> activeRow

		' If the selected row style has an appearance, then we should consider the row dirty even it is the same
		' due to change in selection.
		If Not activeRowStatusChanged Then
			If ((Not band Is Nothing AndAlso band.HasOverride AndAlso band.Override.HasSelectedRowAppearance) OrElse _
				(Not band Is Nothing AndAlso Not band.Layout Is Nothing AndAlso band.Layout.HasOverride AndAlso band.Layout.Override.HasSelectedRowAppearance)) Then

				activeRowStatusChanged = Me.wasSelectedRow <> gridRow.Selected

			End If
		End If

		' Set the wasActiveRow flag here.
		'
		Me.wasActiveRow = activeRow
		Me.wasSelectedRow = gridRow.Selected

		' Cache the clip rect and cell borders state
		'
		Dim elementClipRect As Rectangle = Me.ClipRect

		' compressCellBorders - True when cell spacing is zero and the cell
		' border style can be merged.
		'
		Dim compressCellBorders As Boolean = (Me.cellSpacingResolved = 0 AndAlso gridRow.Layout.CanMergeAdjacentBorders(Me.cellBorderStyle))

		' If cell border styles can be merged, the cells overlap the borders
		' of the row so that the borders don't get painted twice.
		'
		Dim isRowBorder As Boolean = Me.borderStyleValue = UIElementBorderStyle.None AndAlso _
			 Me.cellSpacingResolved < 1 AndAlso gridRow.Layout.CanMergeAdjacentBorders(Me.cellBorderStyle)
		Dim lastItem As CellUIElement = Nothing


		Dim rowCellArea As Rectangle = Me.Rect

		Dim visibleHeadersCollection As VisibleHeadersCollection = resolvedColScrollRegion.VisibleHeaders

		' fixedHeadersAreaRight keeps track of the right most edge of the
		' area containing the fixed headers. It basically will be the origin of
		' all the visible scrollable headers.
		'
		Dim fixedHeadersAreaRight As Integer = 0

		' Keep track of whether we have added the separator or not.
		'
		Dim addedFixedHeadersSeparator As Boolean = False


		' This band's headers are expected to be contiguous in the visible headers. After the
		' first header of this band, a header of another band ends the loop.
		For i As Integer = 0 To visibleHeadersCollection.Count - 1


			Dim visibleHeader As VisibleHeader = visibleHeadersCollection(i)

			If Not visibleHeader.Header Is Nothing Then

				' Check for the header being in the correct band.
				'
				If Not visibleHeader.Header.Band Is band Then

					' If we already passed visible columns for this band, then
					' there are no more we can do since the rest of cols will be
					' from the next band.
					'
					If passedVisibleCols Then Exit For

					Continue For
				End If

				passedVisibleCols = True

				lastElementRect.Y = rowCellArea.Top
				lastElementRect.Height = rowCellArea.Height

				' Get the origin of the header from the visible header.
				'
				lastElementRect.X = visibleHeader.Header.GetOnScreenOrigin(resolvedColScrollRegion, False)
				' The header's row selector extent is excluded from the cell width.
				lastElementRect.Width = visibleHeader.Header.Extent - visibleHeader.Header.RowSelectorExtent

				' We need to offset the rect appropriately if there is an autopreview element
				' on the bottom of the cell area.
				'
				If gridRow.AutoPreviewEnabled Then
					' The cell height stops above the auto preview strip at the bottom.
					lastElementRect.Height -= gridRow.AutoPreviewHeight
				End If

				' If header is a group then divide the rectangle accordingly and draw the 
				' cells of the individual columns of the group.
				'
				If visibleHeader.Header.IsGroup Then
					Dim groupColumns As GroupColumnsCollection = visibleHeader.Header.Group.Columns

					Debug.Assert(Not groupColumns Is Nothing, "Null group in RowCellAreaUIElement.PositionChildElements !")
					If groupColumns Is Nothing Then Continue For

					For groupColumnIndex As Integer = 0 To groupColumns.Count - 1
						Dim groupColumn As UltraGridColumn = groupColumns(groupColumnIndex)

						' Use the LayoutContainerHelper to determine if the cell is hidden
						' in the row.
						' 
						If LayoutContainerHelper.IsCellHidden(gridRow, groupColumn) Then

							' A hidden column marks the preceding cell at the same level, so
							' that cell knows its neighbour is missing. The flag is cleared
							' again in AddElementHelper when a cell is placed.
							If Not childElementsCollection Is Nothing AndAlso childElementsCollection.Count > 0 Then
								lastItem = TryCast(childElementsCollection(childElementsCollection.Count - 1), CellUIElement)
								If Not lastItem Is Nothing AndAlso lastItem.Column.Level = groupColumn.Level Then
									lastItem.nextCellHidden = True
								End If
							End If

							Continue For
						End If

						' We need to make a copy of the rect
						Dim groupCellRect As Rectangle = lastElementRect
						' The group's rect is narrowed to start at the column's offset within
						' the group. For example, a group at X=200 and a column with
						' RelativeOrigin 60 gives X=260, with the width reduced by 60.
						groupCellRect.X += groupColumn.RelativeOrigin
						groupCellRect.Width -= groupColumn.RelativeOrigin

						' Move the origin of the cell by the row selector extent if
						' the group is the first item but the cell is not.
						' 
						If visibleHeader.Header.FirstItem AndAlso Not groupColumn.FirstItem Then
							groupCellRect.X -= origin
						End If


						' The last column in a level stretches to the group's right edge, so
						' the level always fills the group's full width.
						If groupColumn.LastItemInLevel Then
							groupCellRect.Width = lastElementRect.Right - groupCellRect.Left
						Else
							groupCellRect.Width = groupColumn.GetActualWidth()
						End If

						' Adjust the location to account for the cell borders that would otherwise
						' be overlapping. We're not concerned with the first cell at level 0 because the 
						' band/cellarea should have already adjusted for the clipped border.
						'
						If compressCellBorders Then

							' Each cell moves one pixel left to share the border of its
							' neighbour, except the first column of the first group's level.
							If Not visibleHeader.Header.FirstItem OrElse Not groupColumn.FirstItemInLevel Then
								groupCellRect.X -= 1
								groupCellRect.Width += 1
							End If
						End If

						Dim fixedHeader As Boolean = False

						' If the cell is not fixed and its right is less than or equal to the fixed
						' headers area right, then skip adding the cell since it would be hidden
						' behind the fixed headers area.
						'
						If Me.usingFixedHeaders Then
							fixedHeader = band.IsHeaderFixed(resolvedColScrollRegion, groupColumn.Header)

							' A scrollable cell that ends at or before the fixed area's right
							' edge is completely hidden, so it is skipped.
							If Not fixedHeader AndAlso groupCellRect.Right <= fixedHeadersAreaRight Then
								Continue For
							End If
						End If

						' Add the group element to the childElements collection
						'
						Dim retElem As UIElement = Me.AddElementHelper(oldElements, _
							GetType(CellUIElement), _
							groupCellRect, _
							elementClipRect, _
							gridRow, _
							groupColumn, _
							sameRow, _
							activeRowStatusChanged, _
							isRowBorder, _
							False)

						lastItem = TryCast(retElem, CellUIElement)

						If Me.usingFixedHeaders AndAlso Not lastItem Is Nothing Then

							' The separator is added once, when the first non-fixed cell is
							' placed. Its position is the right edge of the fixed area
							' accumulated up to that point.
							If Not fixedHeader AndAlso Not addedFixedHeadersSeparator Then
								Me.AddFixedCellSeparatorUIElement(oldElements, fixedHeadersAreaRight)

								addedFixedHeadersSeparator = True
							End If

							Dim tmpClipRect As Rectangle = Rectangle.Empty

							' If cell element rect is not completely outside the fixed headers area
							' then make sure to clip the cell element so that the part inside the
							' fixed headers area isn't displayed.
							'
							If groupCellRect.Left < fixedHeadersAreaRight AndAlso Not fixedHeader Then
								tmpClipRect = groupCellRect
								' For example, a cell at X=50 with width 100 (right 150) and a
								' fixed area right of 80 gets the clip X=80, width 70. Only
								' the part to the right of the fixed area is shown.
								tmpClipRect.Width = tmpClipRect.Right - fixedHeadersAreaRight
								tmpClipRect.X = fixedHeadersAreaRight

								If tmpClipRect.Width <= 0 Then
									Continue For
								End If
							End If

							If fixedHeader Then
								' Only fixed cells push the fixed area's right edge outward.
								' Later scrollable cells are culled or clipped against this
								' value.
								fixedHeadersAreaRight = Math.Max(fixedHeadersAreaRight, lastItem.Rect.Right)
							End If

							' Rectangle.Empty is passed for fixed cells and for cells that
							' start at or after the fixed area's right edge.
							lastItem.InternalSetClipSelfRegion(tmpClipRect)

						End If
					Next
				Else
					' Use the LayoutContainerHelper method IsCellHidden to determine if a 
					' cell is hidden.
					' 
					If LayoutContainerHelper.IsCellHidden(gridRow, visibleHeader.Header.Column) Then

						If Not childElementsCollection Is Nothing AndAlso childElementsCollection.Count > 0 Then
							lastItem = TryCast(childElementsCollection(childElementsCollection.Count - 1), CellUIElement)
							If Not lastItem Is Nothing Then
								lastItem.nextCellHidden = True
							End If
						End If

						Continue For
					End If

					' Adjust the location to account for the cell borders that would otherwise
					' be overlapping. We're not compressing the borders if it's the first column
					' because the band/cellarea should have already adjusted for the clipped border.
					'
					If compressCellBorders Then
						' When the grid is not an UltraGrid, even the first column is shifted.
						If Not TypeOf (gridRow.Layout.Grid) Is UltraGrid OrElse Not visibleHeader.Header.FirstItem Then
							lastElementRect.X -= 1
							lastElementRect.Width += 1
						End If
					End If

					Dim tmpFixedHeader As Boolean = False

					' If the cell is not fixed and its right is less than or equal to the fixed
					' headers area right, then skip adding the cell since it would be hidden
					' behind the fixed headers area.
					'
					If Me.usingFixedHeaders Then
						tmpFixedHeader = band.IsHeaderFixed(resolvedColScrollRegion, visibleHeader.Header)

						If Not tmpFixedHeader AndAlso lastElementRect.Right <= fixedHeadersAreaRight Then
							Continue For
						End If
					End If

					' Add the element to the childElements collection
					'
					Dim retElem As UIElement = Me.AddElementHelper(oldElements, _
						GetType(CellUIElement), _
						lastElementRect, _
						elementClipRect, _
						gridRow, _
						visibleHeader.Header.Column, _
						sameRow, _
						activeRowStatusChanged, _
						isRowBorder, _
						False)

					lastItem = TryCast(retElem, CellUIElement)

					If Me.usingFixedHeaders AndAlso Not lastItem Is Nothing Then

						If Not tmpFixedHeader AndAlso Not addedFixedHeadersSeparator Then
							Me.AddFixedCellSeparatorUIElement(oldElements, fixedHeadersAreaRight)

							addedFixedHeadersSeparator = True
						End If

						Dim tmpClipRect As Rectangle = Rectangle.Empty

						' If cell element rect is not completely outside the fixed headers area
						' then make sure to clip the cell element so that the part inside the
						' fixed headers area isn't displayed.
						'
						If lastElementRect.Left < fixedHeadersAreaRight AndAlso Not tmpFixedHeader Then
							tmpClipRect = lastElementRect
							tmpClipRect.Width = tmpClipRect.Right - fixedHeadersAreaRight
							tmpClipRect.X = fixedHeadersAreaRight

							If tmpClipRect.Width <= 0 Then
								Continue For
							End If
						End If

						If tmpFixedHeader Then
							fixedHeadersAreaRight = Math.Max(fixedHeadersAreaRight, lastItem.Rect.Right)
						End If

						lastItem.InternalSetClipSelfRegion(tmpClipRect)

					End If
				End If
			End If
		Next

		' If nothing is scrollable, but the scrollable area has a positive
		' origin, then add the separator between the fixed and the scrollable
		' area.
		'
		If Me.usingFixedHeaders AndAlso Not addedFixedHeadersSeparator AndAlso fixedHeadersAreaRight > 0 Then
			Me.AddFixedCellSeparatorUIElement(oldElements, fixedHeadersAreaRight)

			addedFixedHeadersSeparator = True
		End If

		If gridRow.AutoPreviewEnabled Then
			Dim autoPreviewRect As Rectangle = Me.rectValue
			If autoPreviewRect.Height > 0 AndAlso gridRow.AutoPreviewHeight > 0 Then
				' The preview is raised one pixel so it shares the cells' bottom border. For
				' example, with bottom 160 and preview height 20, it gets Y=139 and height 21.
				' With merged borders it gets Y=138 and height 22.
				Dim autoPreviewRectY As Integer = autoPreviewRect.Bottom - gridRow.AutoPreviewHeight - 1
				autoPreviewRect.Height = gridRow.AutoPreviewHeight + 1
				autoPreviewRect.Y = autoPreviewRectY

				' Make sure the autopreview appears on the overlap between the
				' bottom border of the cell elements and row elements when the
				' borders can be merged.
				'
				If gridRow.Layout.CanMergeAdjacentBorders(Me.BorderStyle) Then
					autoPreviewRect.Y -= 1
					autoPreviewRect.Height += 1
				End If

				Me.AddElementHelper(oldElements, GetType(RowAutoPreviewUIElement), autoPreviewRect, elementClipRect, gridRow, Nothing, sameRow, activeRowStatusChanged, isRowBorder, False)
			End If
		End If
	End Sub

	''' <summary>
	''' Helper method to add a child element.
	''' </summary>
	''' <param name="oldList">Current UIElement Array.</param>
	''' <param name="type">Type to add.</param>
	''' <param name="rcElement">Rect of the element to be added.</param>
	''' <param name="rcClip">Clip Rect of the element to be added.</param>
	''' <param name="gridRow">The Row reference.</param>
	''' <param name="column">Column reference.</param>
	''' <param name="sameRow">The row is the same as last pass.</param>
	''' <param name="activeRowStatusChanged">The row active status has changed since last pass.</param>
	''' <param name="mergeableCellBordersBetweenRows">Indicates whether the cell borders overlap the row borders.</param>
	''' <param name="rowLayoutMode">Indicates when we are in RowLayout Mode, so that no sizing occurs.</param>
	''' <returns>A reference to the element.</returns>
	Friend Function AddElementHelper( _
		ByVal oldList As UIElementsCollection, _
		ByVal type As System.Type, _
		ByVal rcElement As Rectangle, _
		ByVal rcClip As Rectangle, _
		ByVal gridRow As UltraGridRow, _
		ByVal column As UltraGridColumn, _
		ByRef sameRow As Boolean, _
		ByVal activeRowStatusChanged As Boolean, _
		ByVal mergeableCellBordersBetweenRows As Boolean, _
		ByVal rowLayoutMode As Boolean) As UIElement

		' In RowLayout mode, elements are added even if they don't intersect
		' the clip rect.
		If Not rowLayoutMode Then
			' Outside row layout mode, elements that don't intersect the clip rect are not
			' created at all, and Nothing is returned. Callers must handle a Nothing result.
			If Not rcElement.IntersectsWith(rcClip) Then
				Return Nothing
			End If
		End If

		Dim aNewElement As UIElement = Nothing

		Dim cellElement As CellUIElement

		If GetType(CellUIElement) Is type Then
			If column Is Nothing Then
				Return Nothing
			End If

			If Not rowLayoutMode Then
				column.AdjustForRowBorders(rcElement)
				column.AdjustForCellLevel(rcElement, gridRow)

				' Adjust for the cell spacing.
				column.AdjustForCellSpacing(rcElement)

				If mergeableCellBordersBetweenRows Then
					' If row spacing is zero then we are using merged borders, so move
					' the level 0 cells to overlap the previous row.
					'
					If column.Level = 0 AndAlso gridRow.RowSpacingBeforeResolved < 1 AndAlso gridRow.RowSpacingAfterResolved < 1 Then
						rcElement.Y -= 1
						rcElement.Height += 1
					End If

					' Adjust rect so that the borders of the first cell and the row
					' selector overlap.
					'
					If column.FirstItemInLevel AndAlso column.Band.RowSelectorExtent > 0 Then
						' Only the very first cell (no group, or the first group) shares its
						' left border with the row selector.
						If column.Group Is Nothing OrElse column.Group.FirstItem Then
							rcElement.X -= 1
							rcElement.Width += 1
						End If
					End If
				End If
			End If

			' When using fixed headers, move the cell that starts right after the
			' left border of the cell area to overlap that border.
			'
			' --------------------------------------------------------------------------------
			If Me.usingFixedHeaders Then
				' Only a cell that starts exactly one pixel inside the cell area's left edge
				' is moved onto that border.
				If Me.Rect.X + 1 = rcElement.X Then
					' In row layout mode, don't modify the x and width if the column
					' has item insets, for which case the rect has already been set by
					' the row layout manager.
					' 
					If Not rowLayoutMode OrElse RowLayoutColumnInfo.GetItemInsetsHelper(column).Left = 0 Then
						rcElement.X -= 1
						rcElement.Width += 1
					End If
				End If
			End If
			' --------------------------------------------------------------------------------

			' Get the element to add.
			'
			aNewElement = Me.GetCellElement(oldList, rcElement, gridRow, column, sameRow, activeRowStatusChanged)

			Dim cell As UltraGridCell = gridRow.GetCellIfAllocated(column)

			' Make sure the element gets enabled if the cell gets enabled.
			'
			aNewElement.Enabled = Activation.Disabled <> If(cell IsNot Nothing, _
				cell.ActivationResolved, _
				If(gridRow IsNot Nothing, _
					gridRow.GetResolvedCellActivation(column), _
					Activation.Disabled))


			cellElement = TryCast(aNewElement, CellUIElement)

			' The cell is now visible, so reset its next cell hidden flag so it
			' doesn't erroneously paint a border over another column.
			If Not cellElement Is Nothing Then
				cellElement.nextCellHidden = False
			End If

		ElseIf GetType(RowAutoPreviewUIElement) Is type Then
			If gridRow Is Nothing Then
				Return Nothing
			End If

			' Make sure the element width and height are at least 1.
			'
			rcElement.Width = Math.Max(rcElement.Right, rcElement.Left + 1) - rcElement.X
			rcElement.Height = Math.Max(rcElement.Bottom, rcElement.Top + 1) - rcElement.Y

			If aNewElement Is Nothing Then
				aNewElement = New RowAutoPreviewUIElement(Me, rcElement)
			Else
				aNewElement.Rect = rcElement
			End If
		End If

		If Not aNewElement Is Nothing Then
			Me.ChildElements.Add(aNewElement)
		End If

		Return aNewElement
	End Function

	''' <summary>
	''' Helper method to obtain a CellUIElement from the old element list, or create a new element.
	''' </summary>
	''' <param name="oldList">The list of oldElements.</param>
	''' <param name="rcElement">The desired rect for the element.</param>
	''' <param name="gridRow">The row reference.</param>
	''' <param name="column">The column reference.</param>
	''' <param name="sameRow">Flag to reflect when the current row is the same as the last pass.</param>
	''' <param name="activeRowStatusChanged">Flag to reflect the active status of the row compared to last pass.</param>
	''' <returns>A reference to a CellUIElement.</returns>
	''' 
	Private Function GetCellElement(ByVal oldList As UIElementsCollection, ByVal rcElement As Rectangle, ByVal gridRow As UltraGridRow, ByVal column As UltraGridColumn, ByRef sameRow As Boolean, ByVal activeRowStatusChanged As Boolean) As CellUIElement
		Dim lastCellElement As CellUIElement = Nothing

		If sameRow Then
			' If the same row then we want to return the cell 
			' element that goes with this column if it's in the
			' old list. If we find it then remove it from the 
			' list so we won't find it in the next loop. This also
			' saves time when we go to delete the unused elements 
			' later because only unmatched elements will remain.
			'
			Dim count As Integer = DirectCast(oldList, System.Collections.ArrayList).Count

			If oldList Is Nothing OrElse count < 1 Then
				sameRow = False
			Else
				For i As Integer = 0 To count - 1
					Dim aCellElement As CellUIElement = TryCast(oldList(i), CellUIElement)
					If Not aCellElement Is Nothing AndAlso aCellElement.Column Is column Then
						' Only use this element if it is attached to the same row
						' since we may not always be called in the order we want to be.
						'
						If Not aCellElement.Row Is gridRow Then
							' Set this flag to false so the code below gets executed.
							'
							sameRow = False
							Exit For
						End If

						lastCellElement = aCellElement
						' The slot is set to Nothing instead of being removed, so the indexes
						' of the other old elements stay valid. Whatever is still non-null in
						' the old list when the pass ends was not reused.
						oldList(i) = Nothing
						Exit For
					End If
				Next
			End If
		End If

		' If we found the old element then just return it 
		'
		If Not lastCellElement Is Nothing Then
			' Only set the rect if something that affects the cell's contents
			' changed. Otherwise just offset the element.
			'
			If activeRowStatusChanged OrElse lastCellElement.Rect.Size <> rcElement.Size OrElse lastCellElement.VerifiedCellChildElementsCacheVersion <> gridRow.Band.Layout.CellChildElementsCacheVersion + column.CellChildElementsCacheVersion Then
				lastCellElement.Rect = rcElement
			Else
				Dim cellRect As Rectangle = lastCellElement.Rect
				lastCellElement.Offset(rcElement.Left - cellRect.Left, rcElement.Top - cellRect.Top, True)
			End If
		Else
			' If sameRow is true then we are reusing a row element so
			' take the last cell element in the old list.
			'
			If sameRow Then
				' No element in the old list matches this column, so any old cell element is
				' taken, scanning from the end. InitializeCell below rebinds it to the new
				' column.
				For i As Integer = DirectCast(oldList, System.Collections.ArrayList).Count - 1 To 0 Step -1
					Dim aCellElement As CellUIElement = TryCast(oldList(i), CellUIElement)
					If Not aCellElement Is Nothing Then
						lastCellElement = aCellElement
						oldList(i) = Nothing
						Exit For
					End If
				Next
			Else
				' Otherwise looks for a cell element with the
				' same column. If the loop terminates without
				' finding one then use the last cell element
				' that we found.
				'
				Dim indexToReuse As Integer = -1
				Dim start As Integer = 0
				Dim [end] As Integer = DirectCast(oldList, System.Collections.ArrayList).Count

				For i As Integer = start To [end] - 1
					Dim aCellElement As CellUIElement = TryCast(oldList(i), CellUIElement)
					If Not aCellElement Is Nothing Then
						indexToReuse = i

						' If the column matches then it is the one
						' that we are trying to locate so we are done.
						'
						If aCellElement.Column Is column Then
							lastCellElement = aCellElement
							oldList(i) = Nothing
							Exit For
						End If

					End If
				Next

				If lastCellElement Is Nothing AndAlso indexToReuse >= 0 Then
					lastCellElement = TryCast(oldList(indexToReuse), CellUIElement)
					oldList(indexToReuse) = Nothing
				End If
			End If

			If lastCellElement Is Nothing Then
				lastCellElement = New CellUIElement(Me)
			End If

			' InitializeCell runs before Rect is set, so that positioning works with the new
			' column.
			lastCellElement.InitializeCell(column)
			lastCellElement.Rect = rcElement
		End If

		Return lastCellElement
	End Function
#End Region		' PositionChildElements

#Region "PositionChildElementsForCard"
	Private Sub PositionChildElementsForCard()
		Dim gridRow As UltraGridRow = Me.Row
		Dim band As UltraGridBand = gridRow.Band

		If band.UseRowLayoutResolved Then
			Dim oldElements As UIElementsCollection = Me.childElementsCollection

			' Set the child elements collection to null so it gets 
			' created fresh.
			'
			Me.childElementsCollection = Nothing

			Dim ctx As LayoutContainerCardCellArea = band.GetCachedLayoutContainerCardCellArea()
			ctx.Initialize(band, Me.Rect, Me, oldElements)

			' Use the cell area layout manager as the row context.
			'
			band.RowLayoutManager.LayoutContainer(ctx, Nothing)

			Return
		End If

		' Get the column scroll region.
		'
		Dim colRegionIntersection As RowColRegionIntersectionUIElement = CType(Me.GetAncestor(GetType(RowColRegionIntersectionUIElement)), RowColRegionIntersectionUIElement)
		Dim csr As ColScrollRegion = colRegionIntersection.ColScrollRegion

		' Make a local reference to the childElementsCollection here for
		' speed optimization.
		' reallocate the ChildElements array at the correct size
		Dim elements As UIElementsCollection = Me.ChildElements

		Me.childElementsCollection = Nothing

		' If the cell spacing is 0 then we want to overlap 
		' cell borders. We will have to account for the region borders
		' in that case when drawing the bottom cell border.
		'
		Dim compressCellBorders As Boolean = _
			(band.CellSpacingResolved = 0) AndAlso _
			(gridRow.Layout.CanMergeAdjacentBorders(band.BorderStyleCellResolved))

		Dim compressCardAreaBorders As Boolean
		' If row borders can't merge, merged-label cards with horizontal card spacing never
		' compress. Other cards compress when there is no cell spacing and cell borders merge.
		' If row borders can merge, the row border style decides instead.
		If Not gridRow.Layout.CanMergeAdjacentBorders(band.BorderStyleRowResolved) Then
			If (gridRow.Band.CardSpacingHorizontal <> 0) AndAlso (gridRow.Band.CardSettings.StyleResolved = CardStyle.MergedLabels) Then
				compressCardAreaBorders = False
			Else
				compressCardAreaBorders = (band.CellSpacingResolved = 0) AndAlso _
					(gridRow.Layout.CanMergeAdjacentBorders(band.BorderStyleCellResolved))
			End If
		Else
			compressCardAreaBorders = (band.CellSpacingResolved = 0) AndAlso _
				(gridRow.Layout.CanMergeAdjacentBorders(band.BorderStyleRowResolved))
		End If

		Dim compressCardAreaCloseBorders As Boolean = _
			(band.CellSpacingResolved = 0) AndAlso _
			(gridRow.Layout.CanMergeAdjacentBorders(band.BorderStyleRowResolved))

		' Get the last displayable card label.
		'
		Dim lastBandCaptionViz As HeaderBase = band.GetLastDisplayableCardLabel(Me.Row)

		Dim isFirstItem As Boolean = True

		Dim cellsTotalHeight As Integer = 0
		Dim header As HeaderBase = Nothing
		Dim column As UltraGridColumn = Nothing

		' Use the ordered headers collection so the card cell is not added for
		' hidden columns.
		'
		For headerIndex As Integer = 0 To band.OrderedHeaders.Count - 1
			header = band.OrderedHeaders(headerIndex)

			If header Is Nothing OrElse header.Hidden Then
				Continue For
			End If

			If header.IsGroup Then
				' Cycle thru the columns for an expanded group.
				'
				Dim groupColumns As GroupColumnsCollection = header.Group.Columns

				Debug.Assert(Not groupColumns Is Nothing, "Null Columns property in RowCellAreaUIElement.PositionChildElementsForCard !")
				If groupColumns Is Nothing Then Continue For

				For loopGroupColumnsIndex As Integer = 0 To groupColumns.Count - 1
					column = groupColumns(loopGroupColumnsIndex)

					' Also call ShouldCellValueBeDisplayedInCard to determine if the cell
					' should be displayed in the card or not.
					'
					If column.Header.Hidden _
						OrElse Not column.ShouldCellValueBeDisplayedInCard(Me.Row) _
						Then
						Continue For
					End If

					' Get rect inside borders.
					Dim rcCardCell As Rectangle = Me.RectInsideBorders

					' Adjust the y coordinate to start after
					' the previous cell.
					'
					rcCardCell.Y = Me.Rect.Top + cellsTotalHeight
					rcCardCell.Height = column.CardCellHeight
					cellsTotalHeight += rcCardCell.Height

					Me.AddCardCellHelper(elements, _
						rcCardCell, _
						gridRow, _
						band, _
						column, _
						compressCellBorders, _
						compressCardAreaBorders, _
						compressCardAreaCloseBorders, _
						isFirstItem, column.Header.Equals(lastBandCaptionViz), _
						False)

					' The flag is cleared even when AddCardCellHelper skipped the cell for not
					' intersecting the element.
					isFirstItem = False
				Next
			Else
				' Also call ShouldCellValueBeDisplayedInCard to determine if the cell
				' should be displayed in the card or not.
				'
				If Not header.Column.ShouldCellValueBeDisplayedInCard(Me.Row) Then
					Continue For
				End If

				' Get rect inside borders.
				Dim rcCardCell As Rectangle = Me.RectInsideBorders

				' Adjust the y coordinate to start after
				' the previous cell.
				'
				rcCardCell.Y = Me.Rect.Top + cellsTotalHeight
				rcCardCell.Height = header.Column.CardCellHeight
				cellsTotalHeight += rcCardCell.Height

				Me.AddCardCellHelper(elements, _
					rcCardCell, _
					gridRow, _
					band, _
					header.Column, _
					compressCellBorders, _
					compressCardAreaBorders, _
					compressCardAreaCloseBorders, _
					isFirstItem, header.Equals(lastBandCaptionViz), _
					False)

				isFirstItem = False
			End If
		Next
	End Sub

	''' <summary>
	''' Helper method to add a cell at the specified coordinates
	''' </summary>
	''' <param name="oldElements">Current UIElement Array.</param>
	''' <param name="rcElement">Rect of the element to be added.</param>
	''' <param name="gridRow">The row reference.</param>
	''' <param name="band">The band reference.</param>
	''' <param name="column">The column reference.</param>
	''' <param name="overlapTopCellBorder">Indicates whether the CellUIElement should overlap the top row border.</param>
	''' <param name="overlapLeftRightCellBorder">Indicates whether the CellUIElement should overlap the outtermost left and right borders.</param>
	''' <param name="overlapBottomCellBorder">Indicates whether the CellUIElement should overlap the bottom row border.</param>
	''' <param name="isFirstItem">Indicates whether this is the first cell of a row.</param>
	''' <param name="isLastItem">Indicates whether this is the last cell of the row.</param>
	''' <param name="rowLayoutMode">Indicates whether the pass is during RowLayout Design Mode.</param>
	''' 
	Friend Sub AddCardCellHelper( _
		ByVal oldElements As UIElementsCollection, _
		ByVal rcElement As Rectangle, _
		ByVal gridRow As UltraGridRow, _
		ByVal band As UltraGridBand, _
		ByVal column As UltraGridColumn, _
		ByVal overlapTopCellBorder As Boolean, _
		ByVal overlapLeftRightCellBorder As Boolean, _
		ByVal overlapBottomCellBorder As Boolean, _
		ByVal isFirstItem As Boolean, _
		ByVal isLastItem As Boolean, _
		ByVal rowLayoutMode As Boolean)

		' Unlike AddElementHelper, cells outside the element's rect are skipped in row layout
		' mode as well.
		If Not rcElement.IntersectsWith(rectValue) Then
			Return
		End If

		If Not rowLayoutMode Then
			column.AdjustForCellSpacing(rcElement)

			Me.AdjustElementRectForBorderOverlap(rcElement, _
				gridRow, _
				band, _
				overlapTopCellBorder, _
				overlapLeftRightCellBorder, _
				overlapBottomCellBorder, _
				isFirstItem, _
				isLastItem)
		End If

		' Any old cell element is reused, whatever its column. InitializeCell rebinds it.
		Dim cellElem As CellUIElement = CType(UIElement.ExtractExistingElement(oldElements, GetType(CellUIElement), True), CellUIElement)
		If cellElem Is Nothing Then
			cellElem = New CellUIElement(Me)
		End If

		cellElem.InitializeCell(column)
		cellElem.Rect = rcElement

		Dim cell As UltraGridCell = gridRow.GetCellIfAllocated(column)

		' Make sure the element gets enabled if the cell gets enabled.
		'
		cellElem.Enabled = Activation.Disabled <> If(cell IsNot Nothing, _
			cell.ActivationResolved, _
			If(gridRow IsNot Nothing, _
				gridRow.GetResolvedCellActivation(column), _
				Activation.Disabled))

		Me.ChildElements.Add(cellElem)
	End Sub

	''' <summary>
	''' Adjusts the rect of a card cell element so that its borders
	''' overlap the borders of the neighbouring elements.
	''' </summary>
	''' <param name="rcElement">The rect of the cell element to adjust.</param>
	''' <param name="gridRow">The row reference.</param>
	''' <param name="band">The band reference.</param>
	''' <param name="overlapTopCellBorder">Indicates whether the cell should overlap the top border.</param>
	''' <param name="overlapLeftRightCellBorder">Indicates whether the cell should overlap the left and right borders.</param>
	''' <param name="overlapBottomCellBorder">Indicates whether the cell should overlap the bottom border.</param>
	''' <param name="isFirstItem">Indicates whether this is the first cell of the card.</param>
	''' <param name="isLastItem">Indicates whether this is the last cell of the card.</param>
	Private Sub AdjustElementRectForBorderOverlap( _
		ByRef rcElement As Rectangle, _
		ByVal gridRow As UltraGridRow, _
		ByVal band As UltraGridBand, _
		ByVal overlapTopCellBorder As Boolean, _
		ByVal overlapLeftRightCellBorder As Boolean, _
		ByVal overlapBottomCellBorder As Boolean, _
		ByVal isFirstItem As Boolean, _
		ByVal isLastItem As Boolean)

		Dim rowBorderClipped As Boolean = band.Layout.CanMergeAdjacentBorders(band.BorderStyleRowResolved)
		Dim cardAreaBorderClipped As Boolean = band.Layout.CanMergeAdjacentBorders(band.BorderStyleCardAreaResolved)
		Dim headerBorderClipped As Boolean = band.Layout.CanMergeAdjacentBorders(band.BorderStyleHeaderResolved)

		Dim showCaption As Boolean = band.CardSettings.ShowCaption
		Dim mergedLabels As Boolean = band.CardSettings.StyleResolved = CardStyle.MergedLabels

		' We need to offset the cell by 1 for the first row in the expanded card area.
		' We should not do this if the first row of cells is the row of headers because
		' the header border element already accounts for that.
		'
		Dim firstCardAreaRow As Boolean = Me.InFirstCardAreaRow

		Dim overlapBottomBorder As Boolean = False

		If (overlapTopCellBorder) Then
			' Every cell after the first moves up one pixel to share the border of the cell
			' above. The first cell moves only in the cases that fall through to the final
			' Else below.
			If Not isFirstItem Then
				rcElement.Y -= 1
				rcElement.Height += 1
			ElseIf Not showCaption Then
				If firstCardAreaRow AndAlso Not rowBorderClipped AndAlso Not cardAreaBorderClipped AndAlso (Not headerBorderClipped OrElse Not band.HeaderVisible) Then
					' Do nothing and don't adjust.
					'
					overlapBottomBorder = overlapBottomBorder
				ElseIf firstCardAreaRow AndAlso band.HeaderVisible AndAlso headerBorderClipped AndAlso Not rowBorderClipped AndAlso Not cardAreaBorderClipped AndAlso band.CardSpacingVertical <> 0 Then
					' Do nothing and don't adjust.
					'
					overlapBottomBorder = overlapBottomBorder
				ElseIf Not showCaption AndAlso Not rowBorderClipped AndAlso band.CardSpacingVertical <> 0 Then
					' Do nothing and don't adjust.
					'
					overlapBottomBorder = overlapBottomBorder
				Else
					' We have clipped off the first cell's top into the one before it.
					'
					rcElement.Y -= 1
					rcElement.Height += 1
				End If
			Else
				overlapBottomBorder = overlapBottomBorder
			End If
		End If

		If (overlapLeftRightCellBorder) Then

			' The cell moves one pixel left only for merged labels or when header borders are
			' clipped.
			If (Not mergedLabels AndAlso Not headerBorderClipped) Then
				overlapBottomBorder = overlapBottomBorder
			Else
				' The rect needs to be adjusted by one to account for the
				' left border.
				'
				rcElement.X -= 1
				rcElement.Width += 1
			End If

			If (Me.InLastCardAreaCol) Then

				' Since we don't draw the right-most border of the 
				' last cell unless the cell's border overlap, then
				' make sure we draw it always when the cell's border
				' overlap the last column. We do this by widening the
				' width by 1 in such cases.
				'
				If (rowBorderClipped OrElse (cardAreaBorderClipped AndAlso band.CardSpacingHorizontal = 0)) Then
					' The last card column is widened by one pixel, so its right border
					' overlaps the card area border when row borders merge, or when card area
					' borders merge and there is no horizontal card spacing.
					rcElement.Width += 1
				Else
					overlapBottomBorder = overlapBottomBorder
				End If
			Else
				If (rowBorderClipped) Then
					rcElement.Width += 1
				Else
					If (Not mergedLabels AndAlso Not cardAreaBorderClipped) Then
						If (headerBorderClipped AndAlso band.CardSpacingHorizontal = 0) Then
							' If the cell and header area borders are both getting clipped,
							' then make sure we draw the right border.
							'
							rcElement.Width += 1
						End If
					End If
				End If
			End If
		End If

		If (overlapBottomCellBorder) Then
			If (isLastItem) Then
				' Only the last cell grows by one pixel to overlap the bottom border.
				rcElement.Height += 1
			End If
		End If
	End Sub

#End Region 	' PositionChildElementsForCard

#Region "AppearanceOverride"
	''' <summary>
	''' Accumulates the information for this particular element in the
	''' appropriate members of the structure.
	''' </summary>
	''' <param name="appearance">The appearance structure to be filled in.</param>
	''' <param name="requestedProps">The properties needed from the appearance.</param>
	''' <remarks>
	''' <p class="body">The appearance is resolved by the row associated with
	''' the element.</p>
	''' </remarks>
	Protected Overrides Sub InitAppearance(ByRef appearance As AppearanceData, ByRef requestedProps As AppearancePropFlags)
		Me.Row.ResolveAppearance(appearance, requestedProps)
	End Sub
#End Region		' AppearanceOverride

#Region "BorderStyle"

	''' <summary>
	''' Indicates the border style for this UI element
	''' </summary>
	Public Overrides ReadOnly Property BorderStyle() As UIElementBorderStyle
		Get
			Return Me.borderStyleValue
		End Get
	End Property

#End Region		' BorderStyle

#Region "DrawsFocusRect"
	' This property gets looked at in the RowElement's PositionChildElements
	' to see if we should be calculating a focus rect or not.
	Protected Overrides ReadOnly Property DrawsFocusRect() As Boolean
		Get
			Dim gridRow As UltraGridRow = Me.Row

			' Focus is drawn only for the active row without an active cell, and only in the
			' grid's active row and column scroll regions.
			If Not (gridRow.IsActiveRow) Then
				Return False
			End If

			' If the row is active and we have an active cell then
			' we don't want to draw the focus for the row.
			'
			If Not gridRow.Band.Layout.ActiveCell Is Nothing Then
				Return False
			End If

			' Don't display focus rect if the active row scroll region and active
			' col scroll region of the grid are not the same as the regions current
			' row-cell area element is in. GetContext looks for the closest ancestor
			' element with the requested context going from self up thru the parent
			' elements and returns that context object.
			'
			Dim rsr As RowScrollRegion = TryCast(Me.GetContext(GetType(RowScrollRegion)), RowScrollRegion)
			Dim csr As ColScrollRegion = TryCast(Me.GetContext(GetType(ColScrollRegion)), ColScrollRegion)

			Return rsr Is gridRow.Layout.Grid.ActiveRowScrollRegion _
				AndAlso csr Is gridRow.Layout.Grid.ActiveColScrollRegion
		End Get
	End Property

#End Region		' DrawsFocusRect

#Region "BorderSides"

	''' <summary>
	''' Returns the current BorderStyle. This is abstract for this UI element.
	''' </summary>
	Public Overrides ReadOnly Property BorderSides() As System.Windows.Forms.Border3DSide
		Get
			' The Middle side is also returned so the cell area's background image
			' fills in the entire image background rectangle.
			'
			Return (System.Windows.Forms.Border3DSide.Top Or _
				System.Windows.Forms.Border3DSide.Left Or _
				System.Windows.Forms.Border3DSide.Right Or _
				System.Windows.Forms.Border3DSide.Bottom Or _
				System.Windows.Forms.Border3DSide.Middle)

		End Get
	End Property

#End Region		' BorderSides

#Region "DrawBackColor"
	' If we are dealing with a card then the card draws the background
	' color instead of this element.
	'
	Protected Overrides Sub DrawBackColor(ByRef drawParams As UIElementDrawParams)

		' If we are dealing with a card then let the card draw
		' the background color.
		'
		Dim gridRow As UltraGridRow = Me.Row
		' For cards, the card itself paints the background, so this element paints nothing.
		If gridRow.IsCard Then
			Return
		End If

		MyBase.DrawBackColor(drawParams)
	End Sub
#End Region		' DrawBackColor

#Region "DrawImageBackground"
	' If we are dealing with a card then the card draws the background
	' picture instead of this element.
	'
	Protected Overrides Sub DrawImageBackground(ByRef drawParams As UIElementDrawParams)
		Dim gridRow As UltraGridRow = Me.Row

		' If we are dealing with a card then let the card draw
		' the background picture
		'
		If gridRow.IsCard Then
			Return
		End If

		MyBase.DrawImageBackground(drawParams)
	End Sub
#End Region		' DrawImageBackground

#Region "IAdjustableUIElement Members"

#Region "Adjustable Property"

	''' <summary>
	''' Returns true if the object supports interactive resizing/adjustment.
	''' </summary>
	Public Overrides ReadOnly Property Adjustable() As Boolean
		Get
			' If the row is fixed, then it cannot be resized. Return false
			' so that sizing cursors don't get displayed.
			' The row cannot be resized either if SizingArea = RowSelectorsOnly.
			Return Not Me.Row.IsFixedHeight AndAlso Not Me.Row.Band.RowSizingAreaResolved = RowSizingArea.RowSelectorsOnly
		End Get
	End Property
#End Region		' Adjustable Property

#Region "GetAdjustableCursor"

	''' <summary>
	''' Returns the cursor that should be displayed when the mouse is over the adjustment area.
	''' </summary>
	''' <param name="point">The point where the cursor would be displayed</param>
	''' <returns>A cursor object or null.</returns>
	Public Overrides Function GetAdjustableCursor(ByVal point As Point) As Cursor
		' If we can adjust up or down then return the SizeNS cursor.
		'
		If Me.SupportsUpDownAdjustments Then
			' If the row height can be auto sized then return the auto size cursor.
			'
			If Me.SupportsAutoSizing Then
				' The layout's RowAutoSizeCursor is used when it is set. Otherwise SizeNS is
				' shown.
				Dim autoSizeCursor As Cursor = Me.Row.Band.Layout.RowAutoSizeCursor
				If Not autoSizeCursor Is Nothing Then
					Return autoSizeCursor
				End If
			End If

			Return Cursors.SizeNS
		End If

		Return Nothing
	End Function
#End Region		' GetAdjustableCursor

#Region "GetAdjustmentRange"

	''' <summary>
	''' Returns range of movement(in pixels) along the x and y axis permitted
	''' in the move operation.
	''' </summary>
	''' <param name="point">The origin of the mouse when the mover was clicked.</param>
	''' <param name="range">Constraints and extent information for the mover.</param>
	Public Overrides Sub GetAdjustmentRange(ByVal point As Point, ByRef range As UIElementAdjustmentRangeParams)
		MyBase.GetAdjustmentRange(point, range)

		If Not Me.SupportsUpDownAdjustments Then
			Return
		End If

		Dim gridRow As UltraGridRow = Me.Row
		Dim band As UltraGridBand = Me.Row.Band

		If Not gridRow Is Nothing AndAlso Not band Is Nothing Then

			' if the band's rowsizing is fixed, return
			'
			If band.IsRowSizingFixed Then
				Return
			End If

			Dim cellAreaRect As Rectangle = Me.GetAncestor(GetType(DataAreaUIElement)).Rect
			Dim regionRect As Rectangle = Me.GetAncestor(GetType(RowColRegionIntersectionUIElement)).Rect
			Dim minHeight As Integer = gridRow.MinRowHeight

			If Me.Rect.Height > minHeight Then
				' The amount the row can be sized up vertically is the minimum
				' of pixels between visible region bottom and our top and the
				' distance between our height and the minimum height.
				'
				range.maxDeltaUp = -System.Math.Min(regionRect.Bottom - Me.Rect.Top, Me.Rect.Height - minHeight)
			Else
				range.maxDeltaUp = 0
			End If

			' Subtract 1 from the region's bottom because when sizing down
			' we move the bottom of the element. Since the extra pixel between 
			' two elements is also shared by the two elements, we need to cover
			' it to make sure sizing the element down occurs only to the region's 
			' bottom not past it.
			'
			range.maxDeltaDown = System.Math.Max(0, regionRect.Bottom - Me.Rect.Bottom - 1)

			' The adjustment bar spans the whole data area width, not just this row.
			range.upDownAdjustmentBar.X = cellAreaRect.Left
			range.upDownAdjustmentBar.Width = cellAreaRect.Width
		End If
	End Sub

#End Region		' GetAdjustmentRange

#Region "ApplyAdjustment"

	''' <summary>
	''' Applys an adjustment to the object based on the specified delta. The 
	''' actions taken to apply the adjustment are entirely dependent on the
	''' object being adjustied.
	''' </summary>
	''' <param name="delta">The delta.</param>
	Public Overrides Sub ApplyAdjustment(ByVal delta As Point)
		Dim gridRow As UltraGridRow = Me.Row

		If delta.Y <> 0 Then

			' For example, a base height of 20 dragged by -5 requests a height of 15.
			Dim newRowHeight As Integer = gridRow.BaseHeight + delta.Y

			' If the active cell is being edited, end that edit operation since
			' the row's height is changing.
			If Me.Row.Layout.ActiveCell IsNot Nothing AndAlso Me.Row.Layout.ActiveCell.IsInEditMode Then
				' Editing ends before the resize, because the row height is about to change.
				Me.Row.Layout.ActiveCell.ExitEditMode()
			End If

			' Signal the drag completed so that the height gets set on the row object.
			'
			gridRow.Band.ResizeRow(gridRow, newRowHeight, True)

			' Scroll the row into view so that it doesn't disappear if the user resized
			' the row height and then let go the mouse button.
			'
			Dim regionElem As RowScrollRegion = CType(Me.Parent.GetContext(GetType(RowScrollRegion), True), RowScrollRegion)

			If Not regionElem Is Nothing Then
				' Scrolling keeps the resized row in view once the mouse is released.
				regionElem.ScrollRowIntoView(gridRow)
			End If
		End If
	End Sub

#End Region		' ApplyAdjustment

#End Region		' IAdjustableUIElement Members

#Region "Row Layout Functionality"

#Region "RowLayout Mode Related Methods"

#Region "InFirstCardAreaRow, InLastCardAreaCol"

	Friend Property InFirstCardAreaRow() As Boolean
		Get
			Return Me.inFirstCardAreaRowValue
		End Get
		Set(ByVal value As Boolean)
			Me.inFirstCardAreaRowValue = value
		End Set
	End Property

	Friend Property InLastCardAreaCol() As Boolean
		Get
			Return Me.inLastCardAreaColValue
		End Get
		Set(ByVal value As Boolean)
			Me.inLastCardAreaColValue = value
		End Set
	End Property

#End Region	' InFirstCardAreaRow, InLastCardAreaCol

#Region "GetLayoutContainerSize"

	''' <summary>
	''' Used to calcualte the layout size of card cells.
	''' </summary>
	''' <returns></returns>
	''' 
	Friend Function GetLayoutContainerSize() As Size
		Debug.Assert(Not Me.Row Is Nothing AndAlso Not Me.Row.Band Is Nothing AndAlso Me.Row.Band.UseRowLayoutResolved)

		Dim layoutRect As Rectangle = Me.Rect
		Dim band As UltraGridBand = (If(Not Me.Row Is Nothing, Me.Row.Band, Nothing))

		If Not band Is Nothing AndAlso _
			band.AutoPreviewEnabled Then

			Dim autoPreviewElement As RowAutoPreviewUIElement = CType(Me.GetDescendant(GetType(RowAutoPreviewUIElement)), RowAutoPreviewUIElement)

			If Not autoPreviewElement Is Nothing Then
				' The layout height stops at the top of the preview element, if one exists.
				layoutRect.Height = autoPreviewElement.Rect.Y - layoutRect.Y
			End If
		End If

		If Me.usingFixedHeaders Then

			Dim csr As ColScrollRegion = DirectCast(Me.GetContext(GetType(ColScrollRegion), True), ColScrollRegion)

			If Not (csr Is Nothing) AndAlso Not band Is Nothing Then
				' The same fixed-header widening as in PositionLayoutElements, so the measured
				' size matches the area that is laid out.
				Dim delta As Integer = band.GetFixedHeaders_OriginDelta(csr)
				layoutRect.X -= delta
				layoutRect.Width += delta
			End If
		End If

		Return layoutRect.Size
	End Function
#End Region 'GetLayoutContainerSize

#End Region	' RowLayout Mode Related Methods

#End Region 'Row Layout Functionality 

#Region "Sizing"
	Private ReadOnly Property SupportsAutoSizing() As Boolean
		Get
			' Auto-sizing needs the row to be adjustable and RowSizing to be Free or AutoFree.
			Return (Not Me.Row Is Nothing AndAlso Me.Adjustable AndAlso (RowSizing.Free = Me.Row.Band.RowSizingResolved OrElse RowSizing.AutoFree = Me.Row.Band.RowSizingResolved))
		End Get
	End Property


	Protected Overrides Sub OnDoubleClick(ByVal adjustableArea As Boolean)
		' A double-click in the adjustment area auto-sizes the row. Any other double-click
		' goes to the base class.
		If (adjustableArea AndAlso Me.SupportsAutoSizing) Then
			Me.Row.PerformAutoSize()
		Else
			MyBase.OnDoubleClick(adjustableArea)
		End If
	End Sub
#End Region
End Class

#End Region
