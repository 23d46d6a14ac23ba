' Drives drag-and-drop of column headers in the grid, both for reordering columns within a band or
' group and for dragging columns into, within or out of the group-by box. BeginDrag fixes the
' dragged headers in the inherited dragItems list and records the column scroll region under the
' mouse. During the drag, IsLocationValid, IsDropValid and GetDropLocation fill a shared
' DropLocationInfo, which Drop then acts on. Group-by box targets are resolved by walking the
' box's button and band-label child elements, producing an insert index into the band's
' SortedColumns. Ordinary moves build cloned ordered-column lists or OrderedDropColumns, fire
' BeforeColPosChanged and AfterColPosChanged around the change, and compare old and new positions
' so that a drop that changes nothing is rejected.
#Region "Imports"

Imports System
Imports System.ComponentModel

Imports Infragistics.Shared

Imports Infragistics.Win

Imports System.Windows.Forms
Imports System.Drawing
Imports System.Runtime.InteropServices
#End Region ' Imports

''' <summary>
''' DragStrategyCol class.
''' </summary>
Friend Class DragStrategyColumn
	Inherits DragStrategy

#Region "Private Member Variables"

	''' <summary>
	''' True when the drag started from a button in the group-by box rather than from a column
	''' header; only the four-argument constructor sets it, so it stays False otherwise and never
	''' changes after construction.
	''' </summary>
	Private m_isDraggingGroupByButton As Boolean = False

#End Region 'Private Member Variables

#Region "Constructors"

	''' <summary>
	''' Used when the drag may start from a group-by box button; the flag changes how dragItems is
	''' built and how locations and drops are judged.
	''' </summary>
	Friend Sub New(ByVal band As UltraGridBand, ByVal grid As UltraGrid, ByVal selected As Selected, ByVal isDraggingGroupByButton As Boolean)
		MyBase.New(band, grid, selected)

		Me.m_isDraggingGroupByButton = isDraggingGroupByButton
	End Sub

	''' <summary>
	''' Plain header drag; IsDraggingGroupByButton remains False.
	''' </summary>
	Friend Sub New(ByVal band As UltraGridBand, ByVal grid As UltraGrid, ByVal selected As Selected)
		MyBase.New(band, grid, selected)
	End Sub

#End Region ' Constructors

#Region "Properties"

	Friend ReadOnly Property IsDraggingGroupByButton() As Boolean
		Get
			Return m_isDraggingGroupByButton
		End Get
	End Property

#End Region ' Properties

#Region "Internal methods"

	''' <summary>
	''' Returns whether a drag may start from the header, filling dragItems as a side effect.
	''' AllowColMovingResolved is applied first: NotAllowed rejects outside design mode, WithinGroup
	''' accepts only a selection lying in one group, and any other value accepts the selection as
	''' is.
	''' </summary>
	Friend Overrides Function BeginDrag(ByVal header As HeaderBase) As Boolean
		Dim retVal As Boolean = True
		Dim col As ColumnHeader

		Dim allowMoving As AllowColMoving = band.AllowColMovingResolved

		If AllowColMoving.NotAllowed = allowMoving AndAlso Not band.Layout.Grid.DesignMode Then
			retVal = False
		ElseIf AllowColMoving.WithinGroup = allowMoving Then

			Me.CreateDragItemsList(header)

			' If the selected headers span groups the WithinGroup rule fails, and the list is
			' emptied so no stale items remain for the drag.
			If Not Me.AreAllColsInSameGroup(Me.dragItems) Then
				retVal = False
				Me.dragItems.Clear()
			End If
		Else
			Me.CreateDragItemsList(header)
		End If

		' Group-by rules run after the moving rules and can override them: a column that allows
		' grouping can still be dragged toward the group-by box even when moving was refused.
		If TypeOf header Is ColumnHeader Then
			col = CType(header, ColumnHeader)

			' A group-by button whose column does not resolve AllowGroupBy to True cannot be
			' dragged at all.
			If Me.IsDraggingGroupByButton AndAlso DefaultableBoolean.True <> col.Column.AllowGroupByResolved Then
				Return False
			End If

			If DefaultableBoolean.True = col.Column.AllowGroupByResolved Then
				' Dragging a group-by button, or having at most one selected column, rebuilds
				' dragItems and forces acceptance; with several selected columns the earlier
				' result stands.
				If Me.IsDraggingGroupByButton OrElse Me.grid.Selected.Columns.Count <= 1 Then
					Me.CreateDragItemsList(header)
					retVal = True
				End If
			End If
		End If

		'we don't allow dragging columns from different csrs to each other because
		'we need to fix the ordered cols and dont have a way to do that yet.
		Dim mouseLoc As Point = Me.grid.PointToClient(Cursor.Position)
		' Records the scroll region under the cursor's client X in the inherited csr field;
		' sameCSR is reset to True for the new drag and is checked later by DropHelper.
		Dim rgns As ColScrollRegionsCollection = Me.grid.DisplayLayout.GetColScrollRegions(False)

		Me.csr = rgns.GetRegionFromOrigin(mouseLoc.X)
		Me.sameCSR = True

		Return retVal
	End Function

#Region "GroupByHelpers"

	''' <summary>
	''' Buttons and band labels are both candidates; the leftmost by Rect.Left and the rightmost by
	''' Rect.Right win. Returns True only when both outputs are set, and the outputs keep whatever
	''' was found even when it returns False.
	''' </summary>
	Private Function GetFirstLastButtonWithBand( _
		ByVal band As UltraGridBand, _
		ByVal groupByBoxElem As GroupByBoxUIElement, _
		ByRef firstElem As UIElement, _
		ByRef lastElem As UIElement) As Boolean

		' Given a band, find the first and last GroupByButtons in the groupByBoxElem
		' whose HeaderBase.Band equals band.
		'
		' If it can't find the elements, then try the band's parent band. Repeat recursively until 
		' either the elements are found, or there are no more parent bands to try.
		'
		Dim firstButton As UIElement = GetButtonWithBandHelper( _
			GetType(GroupByButtonUIElement), _
			band, _
			groupByBoxElem, _
			False)		' False ==> get the first button.

		Dim lastButton As UIElement = GetButtonWithBandHelper( _
			GetType(GroupByButtonUIElement), _
			band, _
			groupByBoxElem, _
			True)		' True ==> get the last one

		Dim firstLabel As UIElement = GetButtonWithBandHelper( _
			GetType(GroupByBandLabelUIElement), _
			band, _
			groupByBoxElem, _
			False)

		Dim lastLabel As UIElement = GetButtonWithBandHelper( _
			GetType(GroupByBandLabelUIElement), _
			band, _
			groupByBoxElem, _
			True)

		Dim first As UIElement = Nothing
		Dim last As UIElement = Nothing


		' If either the button or label is null, just use the other one.
		'
		If (Not firstButton Is Nothing) AndAlso (Not firstLabel Is Nothing) Then
			' Example: a button at Left 120 and a label at Left 80 make the label the first
			' element; ties go to the label because the comparison is strict.
			first = IIf((firstButton.Rect.Left < firstLabel.Rect.Left), firstButton, firstLabel)
		ElseIf (Not firstButton Is Nothing) Then
			first = firstButton
		Else
			first = firstLabel
		End If

		If (Not lastButton Is Nothing) AndAlso (Not lastLabel Is Nothing) Then
			' Ties on Rect.Right likewise go to the label.
			last = IIf(lastButton.Rect.Right > lastLabel.Rect.Right, lastButton, lastLabel)
		ElseIf (Not lastButton Is Nothing) Then
			last = lastButton
		Else
			last = lastLabel
		End If

		' If neither the first nor the last element can be found, try the parent band
		' if it exists.
		'
		firstElem = first
		lastElem = last

		' Both searches scan the same children with the same match, so first and last are either
		' both found or both missing; recursion only happens in the missing case and stops at a
		' band with no parent.
		If firstElem Is Nothing AndAlso lastElem Is Nothing AndAlso Not band.ParentBand Is Nothing Then
			Return Me.GetFirstLastButtonWithBand(band.ParentBand, groupByBoxElem, firstElem, lastElem)
		End If

		Return Not firstElem Is Nothing AndAlso Not lastElem Is Nothing
	End Function

	''' <summary>
	''' Scans the box's children forward from index 0, or backward from the last index, and returns
	''' the first match or Nothing. The type test is an exact GetType comparison, so subclasses of
	''' buttonType are not matched; labels match on their Band and buttons on their Header's Band,
	''' both by reference.
	''' </summary>
	Private Function GetButtonWithBandHelper( _
		ByVal buttonType As Type, _
		ByVal band As UltraGridBand, _
		ByVal groupByBoxElem As GroupByBoxUIElement, _
		ByVal last As Boolean) As UIElement

		' This returns the first (last = false) or last (last = true)
		' GroupByButtonUIElement in the groupByBoxElem whose
		' HeaderBase.Band = band.
		'
		Dim idxStart As Integer = IIf(Not last, 0, groupByBoxElem.ChildElements.Count - 1)
		Dim idxEnd As Integer = IIf(Not last, groupByBoxElem.ChildElements.Count - 1, 0)

		Dim stepValue As Integer = IIf(Not last, 1, -1)

		Dim i As Integer = idxStart
		' The condition keeps i between the two ends whichever direction stepValue runs.
		Do While i <= Math.Max(idxStart, idxEnd) AndAlso i >= Math.Min(idxStart, idxEnd)
			Dim element As UIElement = groupByBoxElem.ChildElements(i)

			If element.GetType() Is buttonType Then

				If TypeOf element Is GroupByBandLabelUIElement Then
					If band Is CType(element, GroupByBandLabelUIElement).Band Then
						Return element
					End If

				ElseIf TypeOf element Is GroupByButtonUIElement AndAlso _
					band Is CType(element, GroupByButtonUIElement).Header.Band Then
					Return element
				End If
			End If

			i += stepValue
		Loop

		Return Nothing
	End Function

	''' <summary>
	''' Resolves which group-by box element the point is over when dragColumnHeader is dragged,
	''' returning the target object (a ColumnHeader for a button, an UltraGridBand for a band
	''' label), its bounds, and Before or After. On False, item is Nothing and bounds and
	''' dropLocation keep the values they came in with.
	''' </summary>
	Friend Function GetGridItemInGroupByBoxHelper( _
		ByVal dragColumnHeader As ColumnHeader, _
		ByVal point As Point, _
		ByRef bounds As Rectangle, _
		<Out()> ByRef item As Object, _
		ByRef dropLocation As DropLocation) As Boolean

		item = Nothing

		' Hit-testing starts from the layout's main element; ElementFromPoint followed by
		' GetAncestor confirms that the point lies inside a GroupByBoxUIElement.
		Dim element As UIElement = Me.grid.DisplayLayout.GetUIElement(True)
		If element Is Nothing Then
			Return False
		End If

		element = element.ElementFromPoint(point)

		If element Is Nothing Then
			Return False
		End If

		element = element.GetAncestor(GetType(GroupByBoxUIElement))

		If element Is Nothing Then
			Return False
		End If

		Dim groupByBox As GroupByBoxUIElement = CType(element, GroupByBoxUIElement)

		Dim i As Integer
		Dim tempElem As UIElement
		' First pass, left to right: the first same-band button or label whose right edge is at or
		' past point.X wins, so a point left of the band's elements also resolves to its first
		' element.
		For i = 0 To groupByBox.ChildElements.Count - 1
			tempElem = groupByBox.ChildElements(i)

			If TypeOf tempElem Is GroupByButtonUIElement Then
				Dim buttonElement As GroupByButtonUIElement = CType(tempElem, GroupByButtonUIElement)

				If dragColumnHeader.Band Is buttonElement.Header.Band Then
					If point.X <= buttonElement.Rect.Right Then
						bounds = buttonElement.Rect
						item = buttonElement.Header
						' The halves of the button decide the side: with Left 100 and Width 60 the
						' split is at 130, so X 120 gives Before and X 140 gives After.
						If (point.X < buttonElement.Rect.Left + buttonElement.Rect.Width \ 2) Then
							dropLocation = Infragistics.Win.UltraWinGrid.DropLocation.Before
						Else
							dropLocation = Infragistics.Win.UltraWinGrid.DropLocation.After
						End If

						Return True
					End If
				End If
			ElseIf TypeOf tempElem Is GroupByBandLabelUIElement Then
				Dim bandLabelElement As GroupByBandLabelUIElement = CType(tempElem, GroupByBandLabelUIElement)

				If dragColumnHeader.Band Is bandLabelElement.Band Then
					If point.X <= bandLabelElement.Rect.Right Then
						bounds = bandLabelElement.Rect
						item = bandLabelElement.Band
						' A band label only takes drops in front of it.
						dropLocation = Infragistics.Win.UltraWinGrid.DropLocation.Before
						Return True
					End If
				End If
			End If
		Next i

		Dim gridItem As UIElement = Nothing
		Dim xFirstChildButton As UIElement = Nothing
		Dim xLastChildButton As UIElement = Nothing

		' The second pass runs when the point is right of every element of the dragged column's
		' band, or when that band has none, in which case the nearest ancestor band's elements are
		' used.
		GetFirstLastButtonWithBand(dragColumnHeader.Band, _
			groupByBox, _
			xFirstChildButton, _
			xLastChildButton)

		If Not xFirstChildButton Is Nothing AndAlso Not xLastChildButton Is Nothing Then
			Dim firstBand As UltraGridBand = Nothing

			Dim tempElem2 As UIElement = xFirstChildButton
			If TypeOf tempElem2 Is GroupByBandLabelUIElement Then
				firstBand = CType(tempElem2, GroupByBandLabelUIElement).Band
			ElseIf TypeOf tempElem2 Is GroupByButtonUIElement Then
				firstBand = CType(tempElem2, GroupByButtonUIElement).Header.Band
			End If

			' firstBand equal to the dragged band means the band has its own elements. Only points
			' left of the first or right of the last are resolved, so a point between them leaves
			' gridItem Nothing and the method returns False.
			If firstBand Is dragColumnHeader.Band Then
				'we are dragging over the parent band label or
				'over one of the buttons of this band
				If point.X <= xFirstChildButton.Rect.Left Then
					gridItem = xFirstChildButton
				ElseIf point.X >= xLastChildButton.Rect.Right Then
					gridItem = xLastChildButton
				End If

				If TypeOf gridItem Is GroupByBandLabelUIElement Then
					item = CType(gridItem, GroupByBandLabelUIElement).Band
					dropLocation = Infragistics.Win.UltraWinGrid.DropLocation.Before
				ElseIf TypeOf gridItem Is GroupByButtonUIElement Then
					item = CType(gridItem, GroupByButtonUIElement).Header

					dropLocation = CType(IIf(point.X < gridItem.Rect.X + gridItem.Rect.Width \ 2, Infragistics.Win.UltraWinGrid.DropLocation.Before, Infragistics.Win.UltraWinGrid.DropLocation.After), DropLocation)
				End If
			ElseIf dragColumnHeader.Band.IsDescendantOfBand(firstBand) Then
				gridItem = xLastChildButton

				If TypeOf gridItem Is GroupByBandLabelUIElement Then
					item = CType(gridItem, GroupByBandLabelUIElement).Band
					dropLocation = Infragistics.Win.UltraWinGrid.DropLocation.After
				ElseIf TypeOf gridItem Is GroupByButtonUIElement Then
					item = CType(gridItem, GroupByButtonUIElement).Header
					dropLocation = Infragistics.Win.UltraWinGrid.DropLocation.After
				End If
			Else
				gridItem = xFirstChildButton

				If TypeOf gridItem Is GroupByBandLabelUIElement Then
					item = CType(gridItem, GroupByBandLabelUIElement).Band
					dropLocation = Infragistics.Win.UltraWinGrid.DropLocation.Before
				ElseIf TypeOf gridItem Is GroupByButtonUIElement Then
					item = CType(gridItem, GroupByButtonUIElement).Header
					dropLocation = Infragistics.Win.UltraWinGrid.DropLocation.Before
				End If
			End If
		End If

		If gridItem Is Nothing Then
			Return False
		End If

		bounds = gridItem.Rect

		Return Not gridItem Is Nothing

	End Function

	''' <summary>
	''' For a single dragged column header, group-by box targets take priority; a point inside the
	''' box that yields no target returns Nothing, so the base hit-test never picks grid items lying
	''' behind the box.
	''' </summary>
	Protected Overrides Function GetGridItem( _
		ByVal point As Point, _
		ByRef bounds As Rectangle) As Object

		If Me.dragItems IsNot Nothing AndAlso Me.dragItems.Count = 1 AndAlso _
			TypeOf (Me.dragItems(0)) Is ColumnHeader Then

			Dim item As Object = Nothing
			Dim dropLocation As DropLocation = Infragistics.Win.UltraWinGrid.DropLocation.After

			' if we are dragging over the groupbybox then check for groupbybox element items
			If Me.GetGridItemInGroupByBoxHelper(CType(Me.dragItems(0), ColumnHeader), point, bounds, item, dropLocation) Then
				Return item
			Else
				Dim groupByBoxElem As UIElement = Me.GetGroupByBoxUIElement()
				If Not groupByBoxElem Is Nothing AndAlso groupByBoxElem.Rect.Contains(point) Then
					Return Nothing
				End If
			End If
		End If

		Return MyBase.GetGridItem(point, bounds)
	End Function

	''' <summary>
	''' Decides whether a single dragged column may be dropped at point in the group-by box. It
	''' fills dropLocationInfo with the target button (GridItem) or band label (GroupByBand), the
	''' side, and GroupBySortedColsInsertIndex, the position in the band's SortedColumns that Drop
	''' inserts at. Points outside the box return False.
	''' </summary>
	Private Function IsGroupByBoxLocationValid( _
		ByVal point As Point, _
		ByVal dropLocationInfo As DropLocationInfo, _
		ByRef itemBounds As Rectangle) As Boolean

		If Me.dragItems Is Nothing OrElse Me.dragItems.Count <> 1 OrElse _
			Not TypeOf Me.dragItems(0) Is ColumnHeader Then
			Return False
		End If

		Dim columnHeader As ColumnHeader = CType(Me.dragItems(0), ColumnHeader)

		' A column that does not resolve AllowGroupBy to True can never be dropped in the box.
		If (DefaultableBoolean.True <> columnHeader.Column.AllowGroupByResolved) Then
			Return False
		End If

		Dim band As UltraGridBand

		If Me.band.Layout.HasGroupByBox Then
			Dim mainElement As UIElement = Me.band.Layout.GetUIElement(False)
			' GetDescendant, given the layout's GroupByBox as context, finds this layout's box
			' element.
			Dim groupByBoxElement As UIElement = mainElement.GetDescendant(GetType(GroupByBoxUIElement), Me.band.Layout.GroupByBox)

			If (groupByBoxElement Is Nothing) OrElse Not groupByBoxElement.Rect.Contains(point) Then
				Return False
			End If

			band = columnHeader.Band

			Dim gridItem As Object = Nothing
			Dim groupByLocation As DropLocation = DropLocation.After

			' First get what gridItem this drop location is currently over.
			If Me.GetGridItemInGroupByBoxHelper(columnHeader, point, itemBounds, gridItem, groupByLocation) Then
				dropLocationInfo.DropLocation = groupByLocation
			End If

			Dim hb As UltraGridBand = TryCast(gridItem, UltraGridBand)
			Dim hb2 As ColumnHeader = TryCast(gridItem, ColumnHeader)

			Dim uiElement As UIElement = Nothing

			' With no direct target, the loop walks up from the column's band looking for a button
			' of that band or a label of its parent band, then falls back to the first button or
			' first label in the box.
			If hb Is Nothing AndAlso hb2 Is Nothing Then
				Do While Not band Is Nothing
					'Look if this band has a button in the groupByBox
					uiElement = groupByBoxElement.GetDescendant(GetType(GroupByButtonUIElement), band)

					If uiElement Is Nothing Then
						If Not band.ParentBand Is Nothing Then
							'Look if the parent band has a label in the groupByBox
							uiElement = groupByBoxElement.GetDescendant(GetType(GroupByBandLabelUIElement), band.ParentBand)
						End If
					End If

					If Not uiElement Is Nothing Then
						Exit Do
					End If
					band = band.ParentBand
				Loop

				If uiElement Is Nothing Then
					'get the first button ie the first band
					uiElement = groupByBoxElement.GetDescendant(GetType(GroupByButtonUIElement))
				End If

				If uiElement Is Nothing Then
					'get the first band label i.e the first band
					uiElement = groupByBoxElement.GetDescendant(GetType(GroupByBandLabelUIElement))
				End If

				If Not uiElement Is Nothing Then
					itemBounds = uiElement.Rect

					'These statements are to prevent any weird behaviour during drop
					'The variables otherwise could have values from the above call
					'GetGridItemInGroupByBoxHelper
					dropLocationInfo.GridItem = Nothing
					dropLocationInfo.GroupByBand = Nothing
					dropLocationInfo.DropLocation = DropLocation.After

					' Against a fallback button, the side is Before when the button's band is a
					' strict descendant of the dragged column's band, and After otherwise. Against
					' a label, it is Before when the label's band is the column's band or a
					' descendant of it.
					If (TypeOf uiElement Is GroupByButtonUIElement) Then
						hb2 = CType(CType(uiElement, GroupByButtonUIElement).Header, ColumnHeader)

						If hb2.Band IsNot columnHeader.Band AndAlso _
							 hb2.Band.IsDescendantOfBand(columnHeader.Band) Then
							dropLocationInfo.DropLocation = DropLocation.Before
						Else
							dropLocationInfo.DropLocation = DropLocation.After
						End If
					Else
						hb = CType(uiElement, GroupByBandLabelUIElement).Band

						If hb Is columnHeader.Band OrElse hb.IsDescendantOfBand(columnHeader.Band) Then
							dropLocationInfo.DropLocation = DropLocation.Before
						Else
							dropLocationInfo.DropLocation = DropLocation.After
						End If
					End If
				End If
			End If

			' Dropping a header onto its own button is refused.
			If Not hb2 Is Nothing Then
				If columnHeader Is hb2 Then
					Return False
				End If

				If columnHeader.Band Is hb2.Band Then
					' In the same band, the insert index is the target's SortedColumns index plus
					' one for After. Example: with sorted columns A, B, C and A at 0, dropping A
					' before B gives target 1 = source + 1, which would leave A in place, so it is
					' refused; dropping after B gives 2 and is accepted.
					Dim sourceIdx As Integer = columnHeader.Band.SortedColumns.GetColumnIndex(columnHeader.Column)
					Dim targetIdx As Integer = columnHeader.Band.SortedColumns.GetColumnIndex(hb2.Column) + _
						CInt(IIf(dropLocationInfo.DropLocation = DropLocation.Before, 0, 1))

					' A targetIdx equal to sourceIdx only counts as no change when the column is
					' already grouped.
					If targetIdx = sourceIdx AndAlso columnHeader.Column.IsGroupByColumn Then
						Return False
					End If

					If sourceIdx >= 0 AndAlso sourceIdx < targetIdx _
						AndAlso sourceIdx = targetIdx - 1 Then
						Return False
					End If

					dropLocationInfo.GroupBySortedColsInsertIndex = targetIdx
					dropLocationInfo.GridItem = hb2
					dropLocationInfo.GroupByBand = Nothing
					Return True
				Else
					' A button from a different band puts the column at the front of its own
					' band's SortedColumns.
					dropLocationInfo.GroupBySortedColsInsertIndex = 0
					dropLocationInfo.GridItem = hb2
					dropLocationInfo.GroupByBand = Nothing
					Return True
				End If
			End If

			If Not hb Is Nothing Then
				If hb Is columnHeader.Band AndAlso CType(dropLocationInfo.DropLocation, DropLocation) = DropLocation.Before Then
					' Before the column's own band label, the column is inserted right after the
					' band's last group-by column; for example, LastGroupByColIndex 1 gives
					' targetIdx 2.
					Dim targetIdx As Integer = 1 + hb.SortedColumns.LastGroupByColIndex
					Dim sourceIdx As Integer = columnHeader.Band.SortedColumns.GetColumnIndex(columnHeader.Column)

					If targetIdx = sourceIdx AndAlso columnHeader.Column.IsGroupByColumn Then
						Return False
					End If

					' Unlike in the button case, the adjacent-position refusal here applies only
					' to columns that are already grouped.
					If sourceIdx >= 0 AndAlso sourceIdx < targetIdx _
						AndAlso sourceIdx = targetIdx - 1 AndAlso columnHeader.Column.IsGroupByColumn Then
						Return False
					End If

					dropLocationInfo.GroupBySortedColsInsertIndex = targetIdx
					dropLocationInfo.GridItem = Nothing
					dropLocationInfo.GroupByBand = hb
					Return True
				ElseIf DropLocation.After = dropLocationInfo.DropLocation AndAlso _
					columnHeader.Band.IsDescendantOfBand(hb) Then

					If ((hb.SortedColumns.GetColumnIndex(columnHeader.Column) = 0) AndAlso columnHeader.Column.IsGroupByColumn) Then
						Return False
					End If

					dropLocationInfo.GroupBySortedColsInsertIndex = 0
					dropLocationInfo.GridItem = Nothing
					dropLocationInfo.GroupByBand = hb

					Return True
				ElseIf CType(dropLocationInfo.DropLocation, DropLocation) = DropLocation.Before Then

					If ((hb.SortedColumns.GetColumnIndex(columnHeader.Column) = 0) AndAlso columnHeader.Column.IsGroupByColumn) Then
						Return False
					End If

					dropLocationInfo.GroupBySortedColsInsertIndex = 0
					dropLocationInfo.GridItem = Nothing
					dropLocationInfo.GroupByBand = hb

					Return True
				End If
			End If

			' Any other spot inside the box is still valid: the whole box becomes the feedback
			' rectangle, no item or band is set, the side is Before, and
			' GroupBySortedColsInsertIndex keeps the value it already had.
			itemBounds = groupByBoxElement.Rect

			dropLocationInfo.GridItem = Nothing
			dropLocationInfo.GroupByBand = Nothing
			dropLocationInfo.DropLocation = DropLocation.Before
			Return True
		End If

		Return False
	End Function

	''' <summary>
	''' Adds one check to IsGroupByBoxLocationValid: the target item must not be the dragged header.
	''' itemBounds is passed ByVal, so any bounds computed during the check are discarded.
	''' </summary>
	Private Function IsGroupByBoxDropValid( _
		ByVal mouseLoc As Point, _
		ByVal dropLocationInfo As DropLocationInfo, _
		ByVal itemBounds As Rectangle) As Boolean

		' Only allow drops on the groupbybox element for
		' certain conditions
		If Not Me.IsGroupByBoxLocationValid(mouseLoc, dropLocationInfo, itemBounds) Then
			Return False
		End If

		If dropLocationInfo.GridItem Is Me.dragItems(0) Then
			Return False
		End If

		Return True
	End Function

#End Region ' GroupByHelpers

	''' <summary>
	''' Returns the first GroupByBoxUIElement below the layout's main element, or Nothing when no
	''' box element exists.
	''' </summary>
	Friend Function GetGroupByBoxUIElement() As GroupByBoxUIElement

		Dim mainElement As UIElement = Me.grid.DisplayLayout.GetUIElement(False)

		mainElement = mainElement.GetDescendant(GetType(GroupByBoxUIElement))

		Return TryCast(mainElement, GroupByBoxUIElement)

	End Function

	''' <summary>
	''' The checks run in a fixed order: the group-by box rules, then a refusal for any other point
	''' inside the box, then the base rules, then two relaxations for group-by buttons.
	''' </summary>
	Friend Overrides Function IsLocationValid( _
		ByVal point As Point, _
		ByVal dropLocationInfo As DropLocationInfo, _
		ByRef itemBounds As Rectangle) As Boolean

		' Add check for groupbox drop location
		If Me.IsGroupByBoxLocationValid(point, dropLocationInfo, itemBounds) Then
			Return True
		End If

		Dim element As GroupByBoxUIElement = GetGroupByBoxUIElement()

		If Not element Is Nothing AndAlso element.Rect.Contains(point) Then
			Return False
		End If

		'	Call the base class method to test for valid locations

		If MyBase.IsLocationValid(point, dropLocationInfo, itemBounds) Then
			Return True
		End If

		' A group-by button over a grid item of its own band is accepted even where the base rules
		' refused it.
		If Me.IsDraggingGroupByButton AndAlso Me.dragItems.Count = 1 AndAlso TypeOf (Me.dragItems(0)) Is ColumnHeader Then
			Dim col As ColumnHeader = TryCast(Me.dragItems(0), ColumnHeader)

			If Not col Is Nothing AndAlso Not dropLocationInfo.GridItem Is Nothing _
			  AndAlso dropLocationInfo.GridItem.Band Is col.Band Then
				Return True
			End If
		End If

		' A group-by button anywhere else is also accepted, with no item and empty bounds; Drop
		' can then treat the drop as removing the column from grouping.
		If Me.IsDraggingGroupByButton AndAlso Me.dragItems.Count = 1 AndAlso TypeOf Me.dragItems(0) Is ColumnHeader Then
			dropLocationInfo.GridItem = Nothing
			itemBounds = Rectangle.Empty

			Return True
		End If

		Return False
	End Function

	''' <summary>
	''' Returns True early for group-by box drops, for group-by button drags and for selections
	''' spanning groups. Otherwise val stays False unless the position comparison finds that some
	''' dragged column would actually move.
	''' </summary>
	Friend Overrides Function IsDropValid( _
		ByVal mouseLoc As Point, _
		ByVal dropLocationInfo As DropLocationInfo, _
		ByVal itemBounds As Rectangle) As Boolean

		' Check for groupbybox drop location
		If Me.IsGroupByBoxDropValid(mouseLoc, dropLocationInfo, itemBounds) Then
			Return True
		End If

		' This version is called to test if the location and drop
		' location are over a valid drop target. Here we also
		' check for cases where the drop would result in no change
		' in position. If this is the case then we return false so
		' that no drop feedback is displayed.
		'
		Dim element As GroupByBoxUIElement = GetGroupByBoxUIElement()

		If Not element Is Nothing AndAlso element.Rect.Contains(mouseLoc) Then
			Return False
		End If

		If Me.IsDraggingGroupByButton AndAlso Me.dragItems.Count = 1 AndAlso TypeOf (Me.dragItems(0)) Is ColumnHeader Then
			Return True
		End If

		' Selections that span groups are accepted without any position comparison.
		If Not Me.AreAllColsInSameGroup(Me.dragItems) Then
			Return True
		End If

		Dim val As Boolean = False

		' We need to allow them to drag within the same GroupByBox
		If Me.IsDraggingGroupByButton AndAlso Me.dragItems.Count = 1 Then
			Dim col As ColumnHeader = TryCast(Me.dragItems(0), ColumnHeader)

			If Not col Is Nothing AndAlso Not dropLocationInfo.GridItem Is Nothing AndAlso dropLocationInfo.GridItem.Band Is col.Band Then
				Return True
			End If
		End If

		' For a column target, the drop side is recomputed from the point, then the new layout is
		' built and compared with the current one. A True comparison means nothing would move,
		' which leaves val False.
		If dropLocationInfo.IsDropTargetColumn Then
			Dim columnHeader As ColumnHeader = TryCast(dropLocationInfo.GridItem, ColumnHeader)

			If columnHeader Is Nothing Then
				Return False
			End If

			Me.GetDropLocation(dropLocationInfo, mouseLoc, itemBounds)


			Dim continueChecking As Boolean = False

			' A target column inside a group uses OrderedDropColumns for group positions;
			' otherwise the band-level list from CreateNewOrderedCols is used, which returns
			' Nothing for grouped targets.
			If Not columnHeader.Column.Group Is Nothing Then
				Dim orderedColData As OrderedDropColumns = New OrderedDropColumns( _
						dropLocationInfo, Me.dragItems)

				If orderedColData Is Nothing OrElse Not orderedColData.Valid Then
					If Not orderedColData Is Nothing Then
						orderedColData.Dispose()
						orderedColData = Nothing
					End If

					' If the ordered col was invalid, we should return false here. If it
					' was not valid the next check would just fail.
					'
					Return False
				End If

				continueChecking = Me.CompareGroupColVisiblePositions( _
								orderedColData, _
								Me.dragItems)

				orderedColData.Dispose()
				orderedColData = Nothing
			Else
				Dim newDropPos As Integer = 0
				Dim orderedCols As ArrayList = Me.CreateNewOrderedCols( _
						dropLocationInfo.ColumnHeader, _
						dropLocationInfo.DropLocation, _
						newDropPos)

				If orderedCols Is Nothing Then
					Return False
				End If

				continueChecking = Me.CompareVisiblePositions( _
					orderedCols, _
					dragItems)
				Me.CleanUp(orderedCols)
			End If

			If Not continueChecking Then
				val = True
			End If
		ElseIf dropLocationInfo.IsDropTargetGroup OrElse dropLocationInfo.IsDropTargetEmptyLevel Then
			Dim group As GroupHeader = dropLocationInfo.GroupHeader

			If group Is Nothing Then
				Return False
			End If

			If Not Me.AreAllColsInSameBand(Me.dragItems, group.Band) Then
				Return False
			End If

			Me.GetDropLocation(dropLocationInfo, mouseLoc, itemBounds)

			Dim comparePositions As Boolean = False

			Dim ordColClone As OrderedDropColumns = New OrderedDropColumns(dropLocationInfo, Me.dragItems)

			If ordColClone Is Nothing OrElse Not ordColClone.Valid Then
				If Not ordColClone Is Nothing Then
					ordColClone.Dispose()
					ordColClone = Nothing
				End If

				Return False
			End If

			comparePositions = Me.CompareGroupColVisiblePositions(ordColClone, Me.dragItems)

			ordColClone.Dispose()
			ordColClone = Nothing

			If Not comparePositions Then
				val = True
			End If
		End If

		Return val
	End Function

	''' <summary>
	''' Performs the column move. It builds the new order, clones the dragged columns with their new
	''' positions, lets BeforeColPosChanged cancel, applies the order, then fires
	''' AfterColPosChanged. Returns False when the drag crossed scroll regions, the new order cannot
	''' be built, or the event is cancelled; otherwise it returns True, including for targets that
	''' are not a column, group or empty level, where nothing is changed.
	''' </summary>
	Private Function DropHelper( _
		ByVal point As Point, _
		ByVal dropLocationInfo As DropLocationInfo, _
		ByVal itemBounds As Rectangle) As Boolean

		' we don't allow dragging columns from different csrs to each other because
		' we need to fix the ordered cols and dont have a way to do that yet.
		If Not Me.sameCSR Then
			Return False
		End If

		Dim dropColumnHeader As ColumnHeader = Nothing
		Dim dropGroupHeader As GroupHeader = Nothing

		If dropLocationInfo.IsDropTargetColumn Then
			' if dropped on the header of a group use the group as the group moved to
			' if dropped on the header of a column in a group, not on the group header itself
			' ignore.
			dropColumnHeader = dropLocationInfo.ColumnHeader
			If Not dropColumnHeader Is Nothing Then
				dropGroupHeader = If(dropColumnHeader.Group IsNot Nothing, dropColumnHeader.Group.Header, Nothing)
			End If
		Else
			' if dropped on a group, use the group, and the group moved to
			' if dropped on empty space at the band level, use the group moved to as null, this
			' will move this column from inside a group to the band level
			dropGroupHeader = dropLocationInfo.GroupHeader
		End If

		' if valid drop on a missing group, or a column, and not over the band itself, then
		If dropLocationInfo.IsDropTargetColumn OrElse _
			dropLocationInfo.IsDropTargetGroup OrElse _
			dropLocationInfo.IsDropTargetEmptyLevel Then

			Me.GetDropLocation(dropLocationInfo, point, itemBounds)

			Dim ordColsClone As OrderedDropColumns = Nothing
			Dim movedCols As SelectedColsCollection = Nothing
			Dim orderedColHeadersClone As ArrayList = Nothing

			' A grouped target goes through OrderedDropColumns and Group.SetOrderedCols; an
			' ungrouped one goes through the band's ordered-columns clone and band.SetOrderedCols.
			If Not dropGroupHeader Is Nothing Then
				ordColsClone = New OrderedDropColumns(dropLocationInfo, Me.dragItems)

				If ordColsClone Is Nothing OrElse Not ordColsClone.Valid Then
					If Not ordColsClone Is Nothing Then
						ordColsClone.Dispose()
						ordColsClone = Nothing
					End If

					Return False
				End If

				movedCols = Me.CreateMovedColsClone(ordColsClone, dropColumnHeader)

				If movedCols Is Nothing Then
					ordColsClone.Dispose()
					ordColsClone = Nothing
					Return False
				End If
			Else
				Dim newDropPos As Integer = 0
				orderedColHeadersClone = Me.CreateNewOrderedCols( _
					dropLocationInfo.ColumnHeader, _
					dropLocationInfo.DropLocation, _
					newDropPos)

				If orderedColHeadersClone Is Nothing Then
					Return False
				End If

				movedCols = Me.CreateMovedColsClone(orderedColHeadersClone, dropColumnHeader)

				If movedCols Is Nothing Then
					Me.CleanUp(orderedColHeadersClone)
					Return False
				End If
			End If

			Dim argsBefore As BeforeColPosChangedEventArgs = _
				New BeforeColPosChangedEventArgs(PosChanged.Moved, _
				DragStrategy.ToColumnHeaderArray(movedCols.All))

			Me.grid.FireBeforeColPosChanged(argsBefore)
			' CreateMovedColsClone sets the in-before-position-changed flag; it is cleared right
			' after the event, so it is only in force while the BeforeColPosChanged handlers run.
			Me.SetInBeforePosChanged(False)


			' On cancel the temporary lists are cleared and the OrderedDropColumns is disposed,
			' and nothing is applied.
			If argsBefore.Cancel Then
				Me.CleanUp(orderedColHeadersClone, movedCols)

				If Not ordColsClone Is Nothing Then
					ordColsClone.Dispose()
					ordColsClone = Nothing
				End If

				Return False
			End If

			If Not dropGroupHeader Is Nothing Then
				dropGroupHeader.Group.SetOrderedCols(ordColsClone)
			Else
				Me.band.SetOrderedCols( _
					orderedColHeadersClone, _
					DragStrategy.ToHeaderArray(movedCols))
			End If

			' The After event reports the moved clones' headers, copied into a fresh
			' SelectedColsCollection; only ColumnHeader entries are copied.
			Dim newSelectedCols As SelectedColsCollection = New SelectedColsCollection()

			Dim i As Integer
			Dim ch As ColumnHeader

			Try
				For i = 0 To movedCols.Count - 1
					ch = TryCast((movedCols.GetItem(i)), ColumnHeader)

					If Not ch Is Nothing Then
						newSelectedCols.InternalAdd(ch)
					End If
				Next i
			Catch
				newSelectedCols = Nothing
			End Try

			Dim argsAfter As AfterColPosChangedEventArgs = _
				New AfterColPosChangedEventArgs(PosChanged.Moved, _
				DragStrategy.ToColumnHeaderArray(If(newSelectedCols.All IsNot Nothing, newSelectedCols.All, movedCols.All)))


			Me.grid.FireAfterColPosChanged(argsAfter)

			' Temporary collections are released only after the After event has fired.
			Me.CleanUp(orderedColHeadersClone, movedCols)

			If Not ordColsClone Is Nothing Then
				ordColsClone.Dispose()
				ordColsClone = Nothing
			End If

			If Not newSelectedCols Is Nothing Then
				newSelectedCols.Dispose()
				newSelectedCols = Nothing
			End If
		End If

		Return True
	End Function

	''' <summary>
	''' Completes a drop by trying, in order: a group-by button released outside the layout
	''' element's rect ungroups its column; a valid group-by box target inserts the column into its
	''' band's SortedColumns; otherwise DropHelper moves the columns. Returns True when any of these
	''' handled the drop.
	''' </summary>
	Friend Overrides Function Drop( _
		ByVal point As Point, _
		ByVal dropLocationInfo As DropLocationInfo, _
		ByVal itemBounds As Rectangle) As Boolean

		Dim col As ColumnHeader = Nothing

		If Me.IsDraggingGroupByButton AndAlso Me.dragItems.Count = 1 AndAlso TypeOf (Me.dragItems(0)) Is ColumnHeader Then
			Dim oElem As UIElement = Me.grid.DisplayLayout.UIElement

			If Not oElem.Rect.Contains(point) Then

				col = TryCast(Me.dragItems(0), ColumnHeader)

				col.Column.SetGroupByColumnStatus(False)

				Return True

			End If
		End If

		If Me.IsGroupByBoxDropValid(point, dropLocationInfo, itemBounds) AndAlso _
			(dropLocationInfo.GridItem IsNot Me.dragItems(0)) Then

			Dim columnHeader As ColumnHeader = TryCast(Me.dragItems(0), ColumnHeader)

			If columnHeader IsNot Nothing Then
				Dim ultraColumn As UltraGridColumn = columnHeader.Column
				' A negative insert index is replaced by the band's LastGroupByColIndex, never
				' below 0.
				Dim idx As Integer = dropLocationInfo.GroupBySortedColsInsertIndex

				If idx < 0 Then
					idx = Math.Max(0, ultraColumn.Band.SortedColumns.LastGroupByColIndex)
				End If

				ultraColumn.Band.SortedColumns.Insert(idx, ultraColumn, True)

				Return True
			End If
		End If

		col = TryCast(Me.dragItems(0), ColumnHeader)

		Dim dropOK As Boolean = False

		' Exceptions during the move are swallowed, so a failed move falls through to the ungroup
		' check below.
		Try
			' Don't drop the moving groups if the col is not moveable.
			If AllowColMoving.NotAllowed <> col.Band.AllowColMovingResolved Then
				dropOK = Me.DropHelper(point, dropLocationInfo, itemBounds)
			End If
		Catch
		End Try

		' When moving is not allowed, the drop is still reported as handled; a dragged group-by
		' button is ungrouped in that case and after a successful move.
		If AllowColMoving.NotAllowed = col.Band.AllowColMovingResolved OrElse _
			dropOK Then
			If Me.IsDraggingGroupByButton AndAlso Not col Is Nothing Then
				col.Column.SetGroupByColumnStatus(False)
			End If
			Return True
		End If


		' A group-by button dropped anywhere outside the group-by box, after the move failed,
		' ungroups its column.
		If Me.IsDraggingGroupByButton AndAlso Me.dragItems.Count = 1 AndAlso TypeOf (Me.dragItems(0)) Is ColumnHeader Then
			Dim oElem As UIElement = Me.grid.DisplayLayout.UIElement
			oElem = oElem.GetDescendant(GetType(GroupByBoxUIElement))

			If oElem Is Nothing OrElse Not oElem.Contains(point) Then
				col.Column.SetGroupByColumnStatus(False)
				Return True
			End If
		End If

		Return False
	End Function

	''' <summary>
	''' Fills dragItems. A group-by button drag carries just its header; otherwise it holds the
	''' band's selected column headers in OrderedHeaders order, each group contributing its selected
	''' columns rather than the group header itself. Always returns True.
	''' </summary>
	Friend Overrides Function CreateDragItemsList( _
		ByVal headerItem As HeaderBase) As Boolean

		Me.dragItems.Clear()

		If Me.IsDraggingGroupByButton Then
			Me.dragItems.Add(headerItem)
		Else
			Dim headersCollection As HeadersCollection = Me.band.OrderedHeaders

			Dim i As Integer
			Dim j As Integer

			If Not headersCollection Is Nothing Then
				For i = 0 To headersCollection.Count - 1
					Dim header As HeaderBase = headersCollection.Item(i)

					If header.IsGroup Then
						Dim group As GroupHeader = TryCast(header, GroupHeader)

						Dim groupColumns As GroupColumnsCollection = group.Group.Columns

						If Not groupColumns Is Nothing Then
							For j = 0 To groupColumns.Count - 1
								If groupColumns(j).Header.Selected Then
									Me.dragItems.Add(groupColumns(j).Header)
								End If
							Next j
						End If

					Else
						If header.Selected Then
							Me.dragItems.Add(header)
						End If
					End If
				Next i
			End If

			' use the header under the cursor
			If Me.dragItems.Count = 0 Then
				Me.dragItems.Add(headerItem)
			End If
		End If

		Return True
	End Function

	''' <summary>
	''' Rejects column or group targets in a band other than the dragged headers' band, then defers
	''' to GetExtendedDropLocation for the level under the point.
	''' </summary>
	Friend Overrides Function IsExtendedLocationValid( _
		ByVal point As Point, _
		ByVal dropLocationInfo As DropLocationInfo, _
		ByRef itemBounds As Rectangle) As Boolean

		' Continue to test for extended levels if on a col or group only
		If dropLocationInfo.IsDropTargetColumn Then
			If Not dropLocationInfo.ColumnHeader Is Nothing Then

				Dim band As UltraGridBand = dropLocationInfo.ColumnHeader.Band

				If Not Me.AreAllColsInSameBand(Me.dragItems, band) Then
					Return False
				End If
			End If
		ElseIf dropLocationInfo.IsDropTargetGroup OrElse dropLocationInfo.IsDropTargetEmptyLevel Then

			' We can only drop on groups of the same band
			If Not dropLocationInfo.GroupHeader Is Nothing Then

				Dim band As UltraGridBand = dropLocationInfo.GroupHeader.Band

				If Not Me.AreAllColsInSameBand(Me.dragItems, band) Then
					Return False
				End If
			End If
		End If

		Return Me.GetExtendedDropLocation(point, dropLocationInfo, itemBounds)
	End Function

	''' <summary>
	''' Only column and group grid items can be drag targets.
	''' </summary>
	Protected Overrides Function IsGridItemValid(ByVal gridItem As GridItemBase) As Boolean

		If Not gridItem Is Nothing Then
			If SelectChange.Col = gridItem.SelectChangeType OrElse _
				SelectChange.Group = gridItem.SelectChangeType Then
				Return True
			End If
		End If

		Return False
	End Function

	''' <summary>
	''' Sets dropLocationInfo.DropLocation from the point. Inside the group-by box it returns
	''' without changes, keeping the side chosen by IsGroupByBoxLocationValid.
	''' </summary>
	Friend Overrides Sub GetDropLocation( _
		ByVal dropLocationInfo As DropLocationInfo, _
		ByVal point As Point, _
		ByVal itemBounds As Rectangle)
		' If dragging over the GroupByBox then make it a special case
		If Me.band.Layout.HasGroupByBox Then
			Dim mainElement As UIElement = Me.band.Layout.GetUIElement(False)
			Dim groupByBoxElement As UIElement = mainElement.GetDescendant(GetType(GroupByBoxUIElement), _
				Me.band.Layout.GroupByBox)

			If Not groupByBoxElement Is Nothing Then
				If groupByBoxElement.Rect.Contains(point) Then
					Return
				End If
			End If
		End If

		Dim gridItemObj As GridItemBase = dropLocationInfo.GridItem

		' For now, if the target item is a group, set the drop location before the
		' group so that the dropped columns end up inside the group instead of outside.
		'
		If Not gridItemObj Is Nothing AndAlso SelectChange.Group = gridItemObj.SelectChangeType Then
			dropLocationInfo.DropLocation = DropLocation.Before

			Dim groupHeader As HeaderBase = dropLocationInfo.GroupHeader

			If Not groupHeader Is Nothing Then

				Dim activeScrollRegion As ColScrollRegion = groupHeader.Band.Layout.ActiveColScrollRegion

				' A group that is scrolled under the fixed headers in the active column scroll
				' region takes After instead of Before.
				If groupHeader.Band.IsHeaderScrolledUnderFixedHeaders(activeScrollRegion, groupHeader) Then
					dropLocationInfo.DropLocation = DropLocation.After
					Return
				End If
			End If
		Else

			' Changed vertical coordinate to go before/after if the target is within a card label, 
			' since there's no left/right going on there 
			If dropLocationInfo.IsDropTargetCardLabel Then
				' Example: bounds with Top 40 and Height 20 give yMiddle 50, so Y 45 is Before and
				' Y 50 is After.
				Dim yMiddle As Integer = itemBounds.Top + (itemBounds.Height \ 2)

				' If dropped within the top half of the card label, get the BEFORE location
				If point.Y < yMiddle Then
					dropLocationInfo.DropLocation = DropLocation.Before
					Return
				End If

				' Otherwise, get the AFTER location
				dropLocationInfo.DropLocation = DropLocation.After
				Return
			End If

			' The horizontal halves decide the side: Left 100 and Width 80 split at 140, and an X
			' exactly at the middle counts as After.
			Dim xMiddle As Integer = itemBounds.Left + (itemBounds.Width \ 2)

			If point.X < xMiddle Then
				dropLocationInfo.DropLocation = DropLocation.Before
			Else
				dropLocationInfo.DropLocation = DropLocation.After
			End If

			If dropLocationInfo.IsDropTargetColumn OrElse _
					   dropLocationInfo.IsDropTargetGroup Then

				Dim headerBase As HeaderBase = Nothing

				If Not dropLocationInfo.IsDropTargetColumn Then
					headerBase = dropLocationInfo.GroupHeader
				Else
					headerBase = dropLocationInfo.ColumnHeader
				End If

				If Not headerBase Is Nothing Then

					Dim activeScrollRegion As ColScrollRegion = headerBase.Band.Layout.ActiveColScrollRegion

					' The same fixed-header rule as for groups overrides the half test.
					If headerBase.Band.IsHeaderScrolledUnderFixedHeaders(activeScrollRegion, headerBase) Then
						dropLocationInfo.DropLocation = DropLocation.After
					End If
				End If

			End If
		End If
	End Sub

	''' <summary>
	''' Builds the band's ordered column headers as they would be after the drop. The dragged
	''' headers are removed from a clone, then inserted together, in dragItems order, before or
	''' after the target. Returns Nothing for a target inside a group or when the target is not
	''' found; newDropPos gets the insert index, or -1.
	''' </summary>
	Friend Function CreateNewOrderedCols(ByVal dropColumnHeader As ColumnHeader, _
		ByVal dropLocation As DropLocation, <Out()> ByRef newDropPos As Integer) As ArrayList

		newDropPos = -1

		If Not dropColumnHeader.Group Is Nothing Then
			Return Nothing
		End If

		Dim i As Integer

		Dim orderedColHeadersClone As ArrayList = Me.band.OrderedColsClone
		Dim dropItemPos As Integer = -1

		If Not orderedColHeadersClone Is Nothing Then

			For i = 0 To Me.dragItems.Count - 1
				Try
					' Remove errors are ignored, so a header missing from the clone does not stop
					' the loop.
					orderedColHeadersClone.Remove(Me.dragItems(i))
				Catch
				End Try
			Next i

			dropItemPos = Me.GetNewVisiblePos(dropColumnHeader, orderedColHeadersClone)

			' When the target is not found, the removed headers are appended back and the clone is
			' cleared before giving up.
			If -1 = dropItemPos Then
				For i = 0 To Me.dragItems.Count - 1
					orderedColHeadersClone.Add(dragItems(i))
				Next i

				Me.CleanUp(orderedColHeadersClone)
				Return Nothing
			End If

			' Example: with the clone A, C, D after B is removed, and a position of 2 for D, After
			' gives 3 and B is appended at the end; Before gives 2 and B goes between C and D.
			If Infragistics.Win.UltraWinGrid.DropLocation.After = dropLocation Then
				dropItemPos = dropItemPos + 1
			End If

			Dim index As Integer = dropItemPos

			For i = 0 To Me.dragItems.Count - 1
				orderedColHeadersClone.Insert(index, Me.dragItems(i))
				index = index + 1
			Next i

		End If

		newDropPos = dropItemPos

		Return orderedColHeadersClone
	End Function

	''' <summary>
	''' Clones each dragged column for the move: the clone's VisiblePos comes from its place in the
	''' new ordered list, and Level and Group come from the drop target's PositionInfo. Each clone's
	''' header takes the target's resolved fixed state. It sets the in-before-position-changed flag,
	''' which DropHelper clears after BeforeColPosChanged.
	''' </summary>
	Friend Function CreateMovedColsClone(ByVal orderedColHeadersClone As ArrayList, _
		ByVal dropColumnHeader As ColumnHeader) As SelectedColsCollection

		If orderedColHeadersClone Is Nothing Then
			Return Nothing
		End If

		Dim dropColumnPosInfo As PositionInfo = New PositionInfo()

		dropColumnPosInfo = dropColumnHeader.Column.PositionInfo

		' Create new SelectedColsCollection of cloned cols
		Dim movedCols As SelectedColsCollection = New SelectedColsCollection()

		If Not movedCols Is Nothing Then
			Me.SetInBeforePosChanged(True)

			Dim i As Integer
			For i = 0 To Me.dragItems.Count - 1

				Dim columnHeader As ColumnHeader = TryCast(Me.dragItems(i), ColumnHeader)

				If Not columnHeader Is Nothing Then

					Dim positionInfo As PositionInfo = New PositionInfo()

					positionInfo = columnHeader.Column.PositionInfo

					positionInfo.VisiblePos = CShort(Me.GetNewVisiblePos( _
						columnHeader, orderedColHeadersClone))

					positionInfo.Level = dropColumnPosInfo.Level
					positionInfo.Group = dropColumnPosInfo.Group

					' Create a clone of each item to be inserted in the collection.
					Dim clonedCol As UltraGridColumn = columnHeader.Column.Clone(PosChanged.Moved)

					If Not clonedCol Is Nothing Then
						clonedCol.SetPositionInfo(positionInfo)
						movedCols.InternalAdd(clonedCol.Header)

						' inherit the fixed value
						If Not dropColumnHeader Is Nothing AndAlso Not clonedCol.Header Is Nothing Then
							If dropColumnHeader.FixedResolved Then
								clonedCol.Header.InternalSetFixed(True)
							Else
								clonedCol.Header.InternalSetFixed(False)

							End If
						End If
					End If
				End If
			Next i
		End If

		Return movedCols
	End Function

	''' <summary>
	''' Same cloning as the list overload, but each position comes from
	''' orderedDropCols.GetPositionInfo for that header.
	''' </summary>
	Friend Function CreateMovedColsClone(ByVal orderedDropCols As OrderedDropColumns, _
		ByVal dropColumn As ColumnHeader) As SelectedColsCollection

		If orderedDropCols Is Nothing Then
			Return Nothing
		End If

		Dim movedCols As SelectedColsCollection = New SelectedColsCollection()

		Me.SetInBeforePosChanged(True)

		Dim i As Integer

		For i = 0 To Me.dragItems.Count - 1
			Dim columnHeader As ColumnHeader = TryCast(Me.dragItems(i), ColumnHeader)

			If Not columnHeader Is Nothing Then

				Dim positionInfo As PositionInfo = _
					orderedDropCols.GetPositionInfo(columnHeader)

				Dim clonedCol As UltraGridColumn = columnHeader.Column.Clone(PosChanged.Moved)

				If Not clonedCol Is Nothing Then

					clonedCol.SetPositionInfo(positionInfo)
					movedCols.InternalAdd(clonedCol.Header)

					' inherit the fixed value
					If Not dropColumn Is Nothing AndAlso Not clonedCol.Header Is Nothing Then
						If dropColumn.FixedResolved Then
							clonedCol.Header.InternalSetFixed(True)
						Else
							clonedCol.Header.InternalSetFixed(False)
						End If
					End If
				End If
			End If
		Next i

		Return movedCols
	End Function

	''' <summary>
	''' Returns the header's index within its run of same-level entries. Example: levels 0, 0, 1, 1,
	''' 1 with the header at list index 3 give 1, since the count restarts at 0 on the level change
	''' at index 2. Returns -1 when the header is absent or an entry up to it is not a ColumnHeader.
	''' </summary>
	Friend Function GetNewVisiblePosInGroup(ByVal columnHeader As ColumnHeader, _
		ByVal orderedColumnHeaders As ArrayList) As Integer

		If columnHeader Is Nothing OrElse orderedColumnHeaders Is Nothing Then
			Return -1
		End If

		Dim newVisiblePos As Integer = -1
		Dim currentLevel As Integer
		Dim previousLevel As Integer = -1
		Dim previousVisiblePos As Integer = 0

		Dim idx As Integer
		For idx = 0 To orderedColumnHeaders.Count - 1
			Dim tempColumnHeader As ColumnHeader = TryCast(orderedColumnHeaders(idx), ColumnHeader)

			If tempColumnHeader Is Nothing Then
				Return -1
			End If

			currentLevel = tempColumnHeader.Column.Level

			If previousLevel < 0 Then
				previousLevel = currentLevel
			Else
				If previousLevel <> currentLevel Then
					previousLevel = currentLevel
					previousVisiblePos = 0
				Else
					previousVisiblePos = previousVisiblePos + 1
				End If
			End If

			If tempColumnHeader Is columnHeader Then
				newVisiblePos = previousVisiblePos
				Exit For
			End If
		Next idx

		Return newVisiblePos
	End Function

	''' <summary>
	''' Returns True only when every header in existingPosHeadersList would keep its Group, Level
	''' and VisiblePos under newPos, which means the drop changes nothing. An empty list gives True;
	''' a non-ColumnHeader entry or missing position info gives False.
	''' </summary>
	Friend Function CompareGroupColVisiblePositions(ByVal newPos As OrderedDropColumns, _
		ByVal existingPosHeadersList As ArrayList) As Boolean

		If newPos Is Nothing OrElse existingPosHeadersList Is Nothing Then
			Return False
		End If

		' we cannot exit with true until we have checked every column
		' to be certain there is no change
		' We are checking to see if the computed new position is the same as
		' the existing column's position
		Dim i As Integer

		For i = 0 To existingPosHeadersList.Count - 1
			Dim columnHeader As ColumnHeader = TryCast(existingPosHeadersList(i), ColumnHeader)

			If columnHeader Is Nothing Then
				Return False
			End If


			Dim newPosInfo As PositionInfo = New PositionInfo()

			newPosInfo = newPos.GetPositionInfo(columnHeader)

			Dim existingCol As UltraGridColumn = columnHeader.Column

			Dim existingColPosInfo As PositionInfo = existingCol.PositionInfo

			newPosInfo = newPos.GetPositionInfo(columnHeader)

			If newPosInfo Is Nothing OrElse newPosInfo.Group IsNot existingColPosInfo.Group _
				OrElse newPosInfo.Level <> existingColPosInfo.Level OrElse _
				newPosInfo.VisiblePos <> existingColPosInfo.VisiblePos Then
				Return False
			End If
		Next i

		Return True
	End Function

	Friend Overloads Sub CleanUp(ByVal orderedColHeadersClone As ArrayList)
		Me.CleanUp(orderedColHeadersClone, CType(Nothing, SelectedColsCollection))
	End Sub

	Friend Overloads Sub CleanUp(ByVal orderedColHeadersClone As ArrayList, ByVal movedCols As SelectedColsCollection)
		Me.CleanUp(orderedColHeadersClone, movedCols, CType(Nothing, ArrayList))
	End Sub

	''' <summary>
	''' Clears the given ArrayLists when they are not Nothing.
	''' </summary>
	Friend Overloads Sub CleanUp(ByVal orderedColHeadersClone As ArrayList, ByVal movedCols As SelectedColsCollection, ByVal headerList As ArrayList)

		If Not orderedColHeadersClone Is Nothing Then
			orderedColHeadersClone.Clear()
		End If

		If Not headerList Is Nothing Then
			headerList.Clear()
		End If

	End Sub

	''' <summary>
	''' Returns True when the headers share one group, each compared with the first non-Nothing
	''' group seen. An empty list gives True; Nothing or a non-HeaderBase entry gives False.
	''' </summary>
	Friend Function AreAllColsInSameGroup(ByVal colHeaderList As ArrayList) As Boolean
		If colHeaderList Is Nothing Then
			Return False
		End If

		Dim retVal As Boolean = True

		Dim group As UltraGridGroup = Nothing

		Dim idx As Integer
		For idx = 0 To colHeaderList.Count - 1
			Dim header As HeaderBase = TryCast(colHeaderList(idx), HeaderBase)

			If header Is Nothing Then
				retVal = False
				Exit For
			End If

			If group Is Nothing Then
				group = header.Group
			Else
				If group IsNot header.Group Then
					retVal = False
					Exit For
				End If
			End If
		Next idx

		Return retVal
	End Function

	''' <summary>
	''' Returns True when every entry's Band is the given band by reference; an empty list gives
	''' True.
	''' </summary>
	Friend Function AreAllColsInSameBand(ByVal colHeaderList As ArrayList, ByVal band As UltraGridBand) As Boolean
		If colHeaderList Is Nothing Then
			Return False
		End If

		Dim retVal As Boolean = True

		Dim idx As Integer
		For idx = 0 To colHeaderList.Count - 1
			Dim col As ColumnHeader = TryCast(colHeaderList(idx), ColumnHeader)

			If col.Band IsNot band Then
				retVal = False
				Exit For
			End If
		Next idx

		Return retVal
	End Function

	''' <summary>
	''' Works out which level of a group the point is over, but only when the element under the
	''' point is exactly a BandHeadersUIElement. The first child whose horizontal span strictly
	''' contains point.X and whose context is a group header is taken. The level is the vertical
	''' distance below that group's bottom divided by the height of one level.
	''' </summary>
	Friend Function GetExtendedDropLocation(ByVal point As Point, ByVal dropLocationInfo As DropLocationInfo, ByRef itemBounds As Rectangle) As Boolean
		' Function returns True if it is determined whether a drop is valid
		' or not based on the extended levels. Otherwise, it returns false.

		Dim returnValue As Boolean = False

		Dim layout As UltraGridLayout = Me.grid.DisplayLayout

		If Not layout Is Nothing Then
			Dim item As UIElement = layout.GetUIElement(False)

			If Not item Is Nothing Then

				Dim itemUnderMouse As UIElement = item.ElementFromPoint(point)

				If Not itemUnderMouse Is Nothing _
					AndAlso itemUnderMouse.GetType() Is GetType(BandHeadersUIElement) Then
					Dim childElements As UIElementsCollection = itemUnderMouse.ChildElements

					If Not childElements Is Nothing Then

						Dim prevInnerMostBounds As Rectangle = Rectangle.Empty

						Dim index As Integer
						For index = 0 To childElements.Count - 1
							Dim childElement As UIElement = childElements(index)
							Dim childBounds As Rectangle = childElement.Rect

							' check for col or group only
							' continue checking for a group if not on a col or group
							If point.X > childBounds.Left AndAlso point.X < childBounds.Right Then

								Dim hdrBase As HeaderBase = _
									TryCast(childElement.GetContext(GetType(ColumnHeader)), HeaderBase)

								If hdrBase Is Nothing Then
									hdrBase = _
										TryCast(childElement.GetContext(GetType(GroupHeader)), HeaderBase)
								End If

								If Not hdrBase Is Nothing _
									AndAlso hdrBase.IsGroup Then
									dropLocationInfo.GroupHeader = TryCast(hdrBase, GroupHeader)
									prevInnerMostBounds = childBounds

									Exit For
								End If
							End If
						Next index

						' Example: a column header height of 60 and LevelCount 3 give a level
						' height of 20; with the group's bottom at 100 and Y 145, (145 - 100) \ 20
						' = 2, and itemBounds becomes Y 140, Height 20 under the group.
						Dim zeroBasedIdx As Integer = (point.Y - prevInnerMostBounds.Bottom) \ (Me.band.GetColumnHeaderHeight() \ Me.band.LevelCount)

						' set the level
						dropLocationInfo.Level = zeroBasedIdx

						Dim levelHeight As Integer = Me.band.GetColumnHeaderHeight() \ Me.band.LevelCount
						itemBounds.Y = prevInnerMostBounds.Bottom + zeroBasedIdx * levelHeight
						itemBounds.Height = levelHeight
						itemBounds.X = prevInnerMostBounds.Left
						itemBounds.Width = prevInnerMostBounds.Width
					End If
				End If
			End If
		End If

		' True only when a level is set and a group header is known; either may have been set
		' before this call.
		If -1 <> dropLocationInfo.Level AndAlso Not dropLocationInfo.GroupHeader Is Nothing Then
			returnValue = True
		End If

		Return returnValue
	End Function

#End Region ' Internal methods

End Class
