#Region "Imports"
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

Imports Infragistics.Shared
#End Region

#Region "UltraGridColumn Class"
'===================================================================================================
'	class UltraGridColumn
'===================================================================================================
Partial Public Class UltraGridColumn
	Inherits Infragistics.Shared.KeyedSubObjectBase

	' The band the column belongs to.
	'

	Friend _hasWidthSet As Boolean

	' Min and max width to which the column can be resized.
	'
	Private _minWidth As Integer
	Private _maxWidth As Integer

	' Width of the column while it is being dragged with the mouse.
	'

	Private _relativeOrigin As Integer

	' The group that the column (header) belongs to.
	'

	' The header associated with the column.
	'

	' Links to the other columns whose widths are synchronized with this one.
	'

	Private groupId As Integer

	Private rowLayoutColumnInfo As RowLayoutColumnInfo

	#Region "GetActualWidth"

	Friend Function GetActualWidth() As Integer
		Return Me.GetActualWidth(False)
	End Function

	Friend Function GetActualWidth(ByVal bIgnoreDraggingWidth As Boolean) As Integer
		' Hidden columns report 0 even during a drag.
		If Me.Hidden Then Return 0

		' While the column is being dragged, use the width during the drag.
		'
		If Me.widthDuringDrag > 0 AndAlso Not bIgnoreDraggingWidth Then Return Me.widthDuringDrag

		Return Me.Width
	End Function

	#End Region ' GetActualWidth

	#Region "OverallWidth"

	Friend ReadOnly Property OverallWidth() As Integer
		Get
			Dim overall As Integer = Me.GetActualWidth(False)

			' The first item's width includes the row selector extent.
			If Me.FirstItem Then overall += Me._band.RowSelectorExtent

			' Hidden or zero-width columns return 0 before the group stretch applies.
			If overall < 1 Then Return 0

			' The last item in a level of a multi-level group takes up the rest of the group's width.
			'
			If Me._group IsNot Nothing AndAlso Me.LastItemInLevel AndAlso Me._band.LevelCount > 1 Then
				' Example: a group overall width of 300 with RelativeOrigin 120 gives 180.
				overall = Me._group.OverallWidth - Me.RelativeOrigin
			End If

			Return overall
		End Get
	End Property 'OverallWidth

	#End Region ' OverallWidth

	#Region "LevelAdjusted"

	Friend Sub InternalAdjustLevel(ByVal nLevel As Short)
		Me.Level = nLevel
	End Sub

	#End Region

	#Region "CanInitializeFrom"

	' This method determines if the specified column matches this one when
	' initializing from another column.
	'
	Friend Function CanInitializeFrom(ByVal source As UltraGridColumn) As Boolean
		If Nothing Is source Then Return False

		' Unbound columns without keys are matched by their relative position.
		'
		If Not Me.IsBound AndAlso ( Me.Key Is Nothing OrElse 0 = Me.Key.Length ) Then
			Return ( ( source.Key Is Nothing OrElse 0 = source.Key.Length ) AndAlso source.UnboundRelativePosition = Me.UnboundRelativePosition )
		End If

		If 0 = String.Compare( Me.Key, source.Key, True, System.Globalization.CultureInfo.CurrentCulture ) Then Return True

		Return False
	End Function

	#End Region ' CanInitializeFrom

	#Region "Clone"

	Friend Function Clone( posChanged As PosChanged ) As UltraGridColumn
		' A clone cannot itself be cloned. Clones carry position and width data that the live
		' column does not.
		If Not Me._cloneData Is Nothing Then
			Throw New System.InvalidOperationException(SR.GetString("LE_InvalidOperationException_89"))
		End If

		' MemberwiseClone is shallow, so every reference field is shared until it is replaced
		' below.
		Dim clonedCol As UltraGridColumn = DirectCast( Me.MemberwiseClone(), UltraGridColumn )

		clonedCol.editorOwnerInfo = Nothing

		' The header is cloned and rebound so the clone's header points at the clone and not
		' at this column.
		clonedCol._header = Me.Header.Clone()
		clonedCol._header.InitColumn( clonedCol )

		' Create a new ColumnCloneData object. This object stores data which the column
		' clone uses to implement functionality in the column's properties.
		'
		clonedCol._cloneData = New ColumnCloneData()
		' The clone records the pending change and this column's current width, position,
		' group and level. Event handlers work with these values.
		clonedCol.CloneData.posChanged = posChanged
		clonedCol.CloneData.clonedFromCol = Me
		clonedCol.CloneData.width = Me.Width
		clonedCol.CloneData.visiblePosition = Me.Header.VisiblePosition
		clonedCol.CloneData.group = Me.Group
		clonedCol.CloneData.level = Me.Level

		Return clonedCol
	End Function

	#End Region

	#Region "IsColumnStyle..."

	' Helper method to check if the column style for the given row is EditButton.
	'
	Friend Function IsColumnStyleEditButton( ByVal row As UltraGridRow ) As Boolean
		Return ColumnStyle.EditButton = Me.GetStyleResolved( row )
	End Function

	' Helper method to check if the column style for the given row is Button.
	'
	Friend Function IsColumnStyleButton( ByVal row As UltraGridRow ) As Boolean
		Return ColumnStyle.Button = Me.GetStyleResolved( row )
	End Function

	#End Region ' IsColumnStyle...

	#Region "IsCellMultiLine"

	Friend ReadOnly Property IsCellMultiLine() As Boolean
		Get
			If Me.cellMultiLine <> DefaultableBoolean.Default Then
				Return Me.cellMultiLine = DefaultableBoolean.True
			End If

			Return Me._band.CellMultiLineResolved = DefaultableBoolean.True
		End Get
	End Property 'IsCellMultiLine

	#End Region ' IsCellMultiLine

	#Region "CalculateHeaderRect"

	Friend Sub CalculateHeaderRect(ByRef headerRect As Rectangle, ByRef fixedHeaderRect As Rectangle)
		headerRect.X = 0
		headerRect.Y = 0
		headerRect.Height = Me.Band.GetColumnHeaderHeight()

		Dim band As UltraGridBand = Me.Band
		Dim thisWidth As Integer = 0

		If Not (Me.Group Is Nothing) AndAlso Me.LastItemInLevel Then
			Dim tempRect As Rectangle = New Rectangle(0, 0, 0, 0)
			Me.Group.CalculateHeaderRect(tempRect, fixedHeaderRect)
			' Pass along the width to be used (instead of relying
			' on the value returned by CalculateHeaderRect).
			thisWidth = tempRect.Width - Me.RelativeOrigin
			headerRect.Width = thisWidth
		Else
			headerRect.Width = Me.OverallWidth
		End If

		Dim bandLevelCount As Short = CType( Me.Band.LevelCount, Short )

		' Each column header takes a portion of the header's vertical extent.
		'
		If bandLevelCount > 1 AndAlso band.GroupsDisplayed AndAlso band.ColHeadersVisibleResolved Then
			Dim levelNum As Integer = Me.Level
			' The header height is split evenly across levels and the last level takes the
			' remainder. Y is 0 here, so Bottom equals Height. Example: height 61 with 3
			' levels gives 20 per level, and level 2 starts at 40 with a height of 21.
			Dim tempHeight As Integer = headerRect.Bottom \ bandLevelCount

			headerRect.Y = tempHeight * levelNum
			headerRect.Height -= tempHeight * levelNum
			If levelNum < bandLevelCount - 1 Then
				headerRect.Height = tempHeight
			End If
		End If

		Me.AlignHeaderInFixedHeaderArea( headerRect, fixedHeaderRect )
	End Sub

	#End Region ' CalculateHeaderRect

	#Region "AlignHeaderInFixedHeaderArea"

	' This method will adjust the header rect so it's in the fixed header area at the bottom.
	'
	Private Sub AlignHeaderInFixedHeaderArea( ByRef headerRect As Rectangle, ByRef fixedHeaders As Rectangle )
		' If fixedHeaders.Height is greater than the total header height, then it means
		' we have rows that are fixed-to-top. Move the header to the bottom of the row.
		Dim totalHeaderHeight As Integer = Me.Band.GetTotalHeaderHeight(  )
		If fixedHeaders.Height > totalHeaderHeight Then
			headerRect.Offset( 0, fixedHeaders.Height - totalHeaderHeight )
		End If
	End Sub

	#End Region ' AlignHeaderInFixedHeaderArea

	#Region "Activation Changes"

	Friend ReadOnly Property ActivationResolved() As Activation
		Get
			Dim act As Activation

			If DirectCast(Me.Band.Layout.Grid, System.Windows.Forms.Control).Enabled OrElse Me.Band.Layout.Grid.DesignMode Then
				If DefaultableBoolean.True = Me.Band.AllowUpdateResolved Then
					act = Activation.AllowEdit
				Else
					act = Activation.ActivateOnly
				End If
			Else
				act = Activation.NoEdit
			End If

			' The activation property can restrict it further.
			Return CType(Math.Max(CType(Me.CellActivation, Integer), CType(act, Integer)), Activation)
		End Get
	End Property 'ActivationResolved

	#End Region ' Activation Changes

	#Region "Column Width Related Code"

	#Region "IsWidthFixed"

	Friend Function IsWidthFixed( byMouse As Boolean, duringGroupResize As Boolean, fixedColumn As UltraGridColumn ) As Boolean
		Dim band As UltraGridBand = Me.Band
		' In design mode no column width is fixed.
		If Not ( Me.Band.Layout.Grid Is Nothing ) AndAlso Me.Band.Layout.Grid.DesignMode Then
			Return False
		End If

		If Me.Hidden Then Return True

		' If this is a fixed column.
		If Me Is fixedColumn Then Return True

		' AllowColSizing and LockedWidth restrict only mouse resizing. Programmatic widths
		' ignore them.
		If byMouse AndAlso ( AllowColSizing.None = band.AllowColSizingResolved ) Then Return True

		If byMouse Then
			If Me.LockedWidth Then Return True
		End If

		Return False
	End Function ' IsWidthFixed

	#End Region ' IsWidthFixed

	#Region "GetColumnWidthRange"

	Friend Sub GetColumnWidthRange( byMouse As Boolean, adjustGroupWidthAlso As Boolean, ByRef minWidth As Integer, ByRef maxWidth As Integer )
		If Me.IsWidthFixed( byMouse, False, Nothing ) Then
			maxWidth = Me.GetActualWidth()
			minWidth = maxWidth
			Return
		End If

		If Not ( Me.Group Is Nothing ) Then
			Me.Group.GetColumnWidthRange( byMouse, adjustGroupWidthAlso, Me, minWidth, maxWidth )
		Else
			minWidth = Me.MinWidthActual
			maxWidth = Me.MaxWidthActual
		End If
	End Sub ' GetColumnWidthRange

	#End Region ' GetColumnWidthRange

	#Region "SynchColsOnWidthChange"

	Friend Sub SynchColsOnWidthChange( deltaWidth As Integer, includeSameBandColumns As Boolean )
		If deltaWidth <> 0 Then
			Dim col As UltraGridColumn = Me.GetSynchronizedCol( NavigateType.First )

			While Not col Is Nothing
				If Not ( Me Is col ) Then
					' Columns in this column's own band are skipped unless
					' includeSameBandColumns is set.
					If includeSameBandColumns OrElse ( Me.Band IsNot col.Band ) Then
						' The delta is applied and then clamped to the minimum only. Example:
						' width 50, delta -40 and minimum 20 gives 20. No maximum is applied
						' here.
						col._width = col._width + deltaWidth

						col._width = Math.Max( col._width, col.MinWidthActual )

						' Set the hasWidthSet flag since we are setting the width property.
						'
						col._hasWidthSet = True

						If col.synchronizedWidth <> 0 Then
							col.synchronizedWidth = col._width
						End If
					End If
				End If

				col = col.GetSynchronizedCol(NavigateType.Next)
			End While
		End If
	End Sub ' SynchColsOnWidthChange

	#End Region ' SynchColsOnWidthChange

	#Region "Origin"

	Friend ReadOnly Property Origin() As Integer
		Get
			Dim g As Integer = 0
			' The row selector extent is removed so the origin is where the column's own area
			' starts.
			If Me.Header.FirstItem Then g = Me.Header.Band.RowSelectorExtent

			Return Me._header.Origin - g
		End Get
	End Property 'Origin

	#End Region ' Origin

	#Region "Synchronize"

	Friend Sub Synchronize()
		' isSynchronized is set at the start of AdjustOriginDuringColSynch. A column reached
		' again in the same pass returns here, so each column synchronizes at most once until
		' the flag is cleared.
		If isSynchronized OrElse Me.Hidden Then Return

		Me.AdjustOriginDuringColSynch()

		If Me.NextLinkedListItem Is Nothing AndAlso Me.PrevLinkedListItem Is Nothing Then Return

		Dim rightMostCurr As Integer = 0
		Dim rightMostMin As Integer = 0
		Dim leftMostMax As Integer = 0

		Me.GetSynchedColsRightCoordRange( rightMostCurr, rightMostMin, leftMostMax )

		Dim firstColInSyncList As UltraGridColumn = Me.GetSynchronizedCol( NavigateType.First )

		' All linked columns are brought to one common right edge. Start from the rightmost
		' current edge, pull it back to leftMostMax if any max exists, then push it out to
		' rightMostMin, so minimums win over maximums. Example: curr 250, max 240, min 200
		' gives 240, and a column ending at 190 is widened by 50.
		Dim targetLeftCoord As Integer = rightMostCurr
		If 0 < leftMostMax Then targetLeftCoord = Math.Min( targetLeftCoord, leftMostMax )

		targetLeftCoord = Math.Max( targetLeftCoord, rightMostMin )
		Dim col As UltraGridColumn = firstColInSyncList

		While Not col Is Nothing
			Dim currRight As Integer = col.Header.OverallOrigin + col.Extent
			col.AdjustWidthDuringColSynch( targetLeftCoord - currRight )
			col = col.GetSynchronizedCol( NavigateType.Next )
		End While
	End Sub ' Synchronize

	#End Region ' Synchronize

	#Region "AdjustOriginDuringColSynch"

	Friend Sub AdjustOriginDuringColSynch()
		isSynchronized = True

		Dim headers As HeadersCollection = Me.Band.OrderedHeaders

		If Not ( headers Is Nothing ) Then
			Dim i As Integer
			' Synchronizes every visible header ordered before this column, or before its
			' group, so this column's origin reflects their adjusted widths.
			For i = 0 To headers.Count - 1
				Dim headerBase As HeaderBase = headers(i)

				If Not headerBase.Hidden Then
					If headerBase.IsGroup Then
						If headerBase Is Me.Group.Header Then Exit For
					Else
						If headerBase Is Me.Header Then Exit For
					End If

					headerBase.Synchronize()
				End If
			Next
		End If
		' Only ungrouped columns outside an exclusive scroll region get their origin moved by
		' the band's accumulated adjustment.
		If Not Me.Group Is Nothing Then Return

		If Me.Header.ExclusiveColScrollRegion Is Nothing Then
			Me._header.SetOrigin( Me._relativeOrigin + Me.Band.OriginAdjustmentDuringColSynch )
		End If
	End Sub ' AdjustOriginDuringColSynch

	#End Region ' AdjustOriginDuringColSynch

	#Region "GetResizeRange"

	' function used to calculate the min and max resize positions
	Friend Sub GetResizeRange(ByRef minWidth As Integer, ByRef maxWidth As Integer)
		minWidth = MinWidthActual
		maxWidth = MaxWidthActual

		If Me.NextLinkedListItem Is Nothing AndAlso Me.PrevLinkedListItem Is Nothing Then Return
		Dim rightMostCurr As Integer = 0
		Dim rightMostMin As Integer = 0
		Dim leftMostMax As Integer = 0

		Me.GetSynchedColsRightCoordRange( rightMostCurr, rightMostMin, leftMostMax )

		' Get the width of this header from the Header object rather than calculating it.
		'
		Dim widthOfThisHeader As Integer = Me.Header.OverallExtent
		Dim thisRightCoord As Integer = Me.Header.OverallOrigin + widthOfThisHeader

		' The first ungrouped header's extent includes the pre-row area, which is not column
		' width. thisRightCoord above deliberately keeps the full extent.
		If Me.FirstItem AndAlso ( Nothing Is Me.Group ) Then
			widthOfThisHeader -= Me.Band.PreRowAreaExtent
		End If

		' The minimum width is the one that puts this right edge on rightMostMin. Example:
		' origin 100 with header extent 80 gives a right edge of 180. With rightMostMin 200
		' the minimum is 80 - (180 - 200) = 100. A leftMostMax of 240 gives a maximum of 80 +
		' 240 - 180 = 140.
		minWidth = widthOfThisHeader - ( thisRightCoord - rightMostMin )
		If 0 < leftMostMax Then
			maxWidth = widthOfThisHeader + leftMostMax - thisRightCoord
			' The maximum is never below the current width, even when another column's max
			' edge lies left of this one.
			maxWidth = Math.Max( widthOfThisHeader, maxWidth )
		End If
	End Sub ' GetResizeRange

	#End Region ' GetResizeRange

	#Region "GetSynchedColsRightCoordRange"

	' function used to find the rightmost, leftmostMax and rightmostMin of all columns that are linked
	' into a list. All values are right coordinates. Note: leftMostMax may be 0 if no MaxWidth is set
	'
	Private Sub GetSynchedColsRightCoordRange(ByRef rightMostCurr As Integer, ByRef rightMostMin As Integer, ByRef leftMostMax As Integer)
		' Gathers right-edge limits across the whole linked list, in this band's header
		' coordinates. rightMostCurr is the farthest current right edge and rightMostMin the
		' farthest right edge any column's minimum width forces. leftMostMax is the nearest
		' right edge any maximum width or locked width allows, or 0 when none applies.
		' Example: this column has origin 100, extent 80, MinWidth 20 and no max, and another
		' has origin 90, extent 100, MaxWidth 150. That gives rightMostCurr 190, rightMostMin
		' 120 and leftMostMax 240.
		Dim firstColInSyncList As UltraGridColumn = Me.GetSynchronizedCol( NavigateType.First )

		Dim myPosInSyncList As Integer = Me.Band.GetSyncPosition( Me )
		Dim bGotMaxWidth As Boolean
		Dim thisLeftCoord As Integer = Me.Header.OverallOrigin
		rightMostCurr = thisLeftCoord + Me.Extent
		' A locked width pins this column's right edge both ways, except in design mode.
		If Me.LockedWidth AndAlso Not Me.Layout.Grid.DesignMode Then
			rightMostMin = rightMostCurr	' don't let locked columns
			leftMostMax = rightMostCurr	' stretch to take up more space
			bGotMaxWidth = True
		Else
			rightMostMin = thisLeftCoord + Me.MinWidthActual
			leftMostMax = thisLeftCoord + Me.MaxWidthActual
			bGotMaxWidth = Not ( 0 = Me.MaxWidthActual )
		End If

		Dim col As UltraGridColumn = firstColInSyncList

		While Not col Is Nothing
			If Not ( Me Is col ) Then
				' Each other column's origin is brought up to date before its OverallOrigin is
				' read, because the coordinates are only comparable after preceding headers
				' are synchronized.
				col.AdjustOriginDuringColSynch()

				thisLeftCoord = col.Header.OverallOrigin

				Dim colMin As Integer = thisLeftCoord + col.MinWidthActual
				Dim colCurr As Integer = thisLeftCoord + col.Extent

				If col.LockedWidth Then
					colMin = colCurr	' don't let locked columns stretch
					If bGotMaxWidth Then
						leftMostMax = Math.Min( leftMostMax, colCurr )
					Else
						leftMostMax = colCurr
						bGotMaxWidth = True
					End If
				Else	' LockedWidth = False
					If Not 0 = col.MaxWidthActual Then
						Dim colMax As Integer = thisLeftCoord + col.MaxWidthActual
						If bGotMaxWidth Then
							leftMostMax = Math.Min( leftMostMax, colMax )
						Else
							leftMostMax = colMax
							bGotMaxWidth = True
						End If
					End If
				End If

				rightMostMin = Math.Max( rightMostMin, colMin )
				rightMostCurr = Math.Max( rightMostCurr, colCurr )
			End If

			col = col.GetSynchronizedCol( NavigateType.Next )
		End While

		' 0 is used here because a real right coordinate for a max would be larger than 0.
		' Callers treat 0 as "no max".
		If Not bGotMaxWidth Then leftMostMax = 0	' set value to 'unresolvable'
	End Sub ' GetSynchedColsRightCoordRange

	#End Region ' GetSynchedColsRightCoordRange

	#Region "RemoveFromSynchronizedColList"

	Friend Sub InsertAfterLinkedList( ByVal existing As UltraGridColumn )
		' Unlinking first keeps a column in only one linked list.
		RemoveFromLinkedList(  )
		prevLinkedColumn = existing
		nextLinkedColumn = existing.nextLinkedColumn
		existing.nextLinkedColumn = Me

		If Not (nextLinkedColumn Is Nothing) Then
			nextLinkedColumn.prevLinkedColumn = Me
		End If
	End Sub ' InsertAfterLinkedList

	Friend Sub RemoveFromSynchronizedColList()
		RemoveFromLinkedList()
		' A zero synchronizedWidth marks the column as no longer synchronized.
		synchronizedWidth = 0
	End Sub ' RemoveFromSynchronizedColList

	#End Region ' RemoveFromSynchronizedColList

	#Region "RemoveFromLinkedList"

	Private Sub RemoveFromLinkedList()
		If Not ( nextLinkedColumn Is Nothing ) Then nextLinkedColumn.prevLinkedColumn = prevLinkedColumn
		If Not ( prevLinkedColumn Is Nothing ) Then prevLinkedColumn.nextLinkedColumn = nextLinkedColumn

		nextLinkedColumn = Nothing
		prevLinkedColumn = Nothing
	End Sub ' RemoveFromLinkedList

	#End Region ' RemoveFromLinkedList

	#Region "NextLinkedListItem"

	Friend ReadOnly Property NextLinkedListItem() As UltraGridColumn
		Get
			Return nextLinkedColumn
		End Get
	End Property 'NextLinkedListItem

	#End Region ' NextLinkedListItem

	#Region "PrevLinkedListItem"

	Friend ReadOnly Property PrevLinkedListItem() As UltraGridColumn
		Get
			Return prevLinkedColumn
		End Get
	End Property 'PrevLinkedListItem

	#End Region ' PrevLinkedListItem

	#Region "AdjustWidthDuringColSynch"

	Friend Sub AdjustWidthDuringColSynch( adjustment As Integer )
		If 0 <> adjustment Then
			' synchronizedWidth changes only for a non-zero adjustment. Grouped columns stop
			' after this. Others pass the adjustment on to the band, or to their exclusive
			' column scroll region.
			synchronizedWidth = Me.GetActualWidth() + adjustment
		End If
		If Not Nothing Is Me.Group Then
			Return
		End If

		If Me.Header.ExclusiveColScrollRegion Is Nothing Then
			Me.Band.AdjustWidthDuringColSynch( adjustment )
		Else
			Me.Header.ExclusiveColScrollRegion.AdjustWidthDuringColSynch(Me.Header, adjustment)
		End If

	End Sub ' AdjustWidthDuringColSynch

	#End Region ' AdjustWidthDuringColSynch

	#Region "MaxWidthActual"

	Friend ReadOnly Property MaxWidthActual() As Integer
		Get
			Return Me.MaxWidth
		End Get
	End Property 'MaxWidthActual

	#End Region ' MaxWidthActual

	#Region "MinWidthActual"

	Friend ReadOnly Property MinWidthActual() As Integer
		Get
			' An explicit positive MinWidth always wins over the style-based minimum.
			If Me.MinWidth > 0 Then
				Return Me.MinWidth
			End If

			Dim minColWidth As Integer

			Select Case Me.GetStyleResolved( Nothing )
				Case ColumnStyle.EditButton, ColumnStyle.CheckBox, ColumnStyle.TriStateCheckBox, _
					ColumnStyle.DropDown, ColumnStyle.DropDownList, ColumnStyle.DropDownValidate, _
					ColumnStyle.DropDownCalendar

					' These styles reserve at least the system vertical scroll bar width for
					' their button or check area.
					minColWidth = SystemInformation.VerticalScrollBarWidth
				Case Else
					minColWidth = UltraGridColumn.MinColWidthSetting
			End Select

			' Cell spacing is added on both sides, and negative spacing counts as 0. Example:
			' a scroll bar width of 17 with spacing 2 gives 21.
			minColWidth += 2 * Math.Max( 0, Me.Band.CellSpacingResolved )

			Return Math.Max( Me.MinWidth, minColWidth )
		End Get

	End Property 'MinWidthActual

	#End Region ' MinWidthActual

	#End Region ' Column Width Related Code

	#Region "GetRelatedVisibleColumn"

	Public Function GetRelatedVisibleColumn(relation As VisibleRelation) As UltraGridColumn
		If Nothing Is Me._band Then
			Return Nothing
		End If

		Return Me._band.GetRelatedVisibleCol(Me, UltraGridBand.MapToNavigateType(relation), True)

	End Function

	#End Region ' GetRelatedVisibleColumn

	#Region "GetSynchronizedCol"

	Friend Function GetSynchronizedCol() As UltraGridColumn
		Return Me.GetSynchronizedCol(NavigateType.Next)
	End Function

	Friend Function GetSynchronizedCol( ByVal navType As NavigateType) As UltraGridColumn
		' First we have to make sure that we are either in display, print or export layouts.
		If ( Not Me.Layout.IsDisplayLayout ) AndAlso ( Not Me.Layout.IsPrintLayout ) AndAlso ( Not Me.Layout.IsExportLayout ) Then Return Nothing

		Me.Layout.ValidateSynchronizedColLists()

		Dim col As UltraGridColumn = Nothing

		Select Case navType
			Case NavigateType.Topmost, NavigateType.First  ' first linear item
				col = Me.PrevLinkedListItem
				If Not ( col Is Nothing ) Then
					' First and Last recurse once per list link to reach the end of the list.
					col = col.GetSynchronizedCol(navType)
				Else
					col = Me
				End If
				Exit Select
			Case NavigateType.Bottommost, NavigateType.Last 'last linear item
				col = Me.NextLinkedListItem
				If Not ( col Is Nothing ) Then
					col = col.GetSynchronizedCol(navType)
				Else
					col = Me
				End If
				Exit Select
			Case NavigateType.Below, NavigateType.Next ' next linear item
				col = Me.NextLinkedListItem
				Exit Select
			Case NavigateType.Above, NavigateType.Prev ' previous linear item
				col = Me.PrevLinkedListItem
				Exit Select
		End Select
		Return col
	End Function 'GetSynchronizedCol

	#End Region ' GetSynchronizedCol

	#Region "SetWidth"

	Friend Sub SetWidth( ByVal newWidth As Integer, ByVal byMouse As Boolean, ByVal fireEvents As Boolean, ByVal adjustAllColsInGroup As Boolean, ByVal adjustGroupWidthAlso As Boolean, ByVal syncOtherColumns As Boolean)
		Me.SetWidth(newWidth, byMouse, fireEvents, _
			adjustAllColsInGroup, adjustGroupWidthAlso, syncOtherColumns, False)
	End Sub

	Friend Sub SetWidth( ByVal newWidth As Integer, ByVal byMouse As Boolean, ByVal fireEvents As Boolean, ByVal adjustAllColsInGroup As Boolean, ByVal adjustGroupWidthAlso As Boolean, ByVal syncOtherColumns As Boolean, ByVal enforceColumnMinWidthMaxWidth As Boolean)
		Dim minWidth As Integer = 0
		Dim maxWidth As Integer = 0

		' When enforceColumnMinWidthMaxWidth is true, the column's min and max width
		' are enforced rather than the group's.
		' 
		If enforceColumnMinWidthMaxWidth Then
			minWidth = Me.MinWidthActual
			maxWidth = Me.MaxWidthActual
		Else
			Me.GetColumnWidthRange( byMouse, adjustGroupWidthAlso, minWidth, maxWidth )
		End If

		' The minimum is applied first. The maximum is applied only when it exceeds the
		' minimum, so MaxWidth 0 means no upper limit, and a max at or below the min is
		' ignored. Example: min 30, max 0 and a request of 10 gives 30.
		newWidth = Math.Max( newWidth, minWidth )
		If maxWidth > minWidth Then
			newWidth = Math.Min( newWidth, maxWidth )
		End If

		' Compared against Width, not GetActualWidth, so a drag width does not stop the
		' change.
		If newWidth = Me.Width Then Return

		Dim prevWidth As Integer = Me.GetActualWidth()

		Dim layout As UltraGridLayout = Me.Band.Layout
		Dim grid As UltraGridBase = layout.Grid

		If fireEvents AndAlso Not ( grid Is Nothing ) Then
			' See if the beforePosChanged event should be fired.
			Dim headers As ColumnHeader() = New ColumnHeader(0) {}

			Dim newCol As UltraGridColumn = Nothing

			If headers Is Nothing Then
				Throw New System.OutOfMemoryException(SR.GetString("LE_Exception_90"))
			Else
				' Handlers of BeforeColPosChanged receive a clone whose CloneData.width holds
				' the proposed width. They may change it, and the value is read back from the
				' clone after the event.
				newCol = Me.Clone( PosChanged.Sized )

				If newCol Is Nothing Then
					Throw New System.OutOfMemoryException(SR.GetString("LE_Exception_91"))
				End If

				If newCol.CloneData Is Nothing Then
					Throw New System.OutOfMemoryException(SR.GetString("LE_Exception_92"))
				End If

				newCol.CloneData.width = newWidth
				headers( 0 ) = newCol.Header
			End If

			' Marks the header as inside BeforeColPosChanged for exactly the duration of the
			' event.
			Me.Header.SetInBeforePosChanged( True )
			Dim e As BeforeColPosChangedEventArgs = New BeforeColPosChangedEventArgs( PosChanged.Sized, headers )
			grid.FireBeforeColPosChanged( e )
			Dim cancel As Boolean = e.Cancel
			Me.Header.SetInBeforePosChanged( False )

			If cancel Then Return

			' Get the new width from the clone.
			'
			Me._width = newCol.CloneData.width
			Me._hasWidthSet = True

			If syncOtherColumns Then
				If Not ( Me.NextLinkedListItem Is Nothing ) OrElse Not ( Me.PrevLinkedListItem Is Nothing ) Then
					' Synchronized columns in the same band follow along when events are
					' fired. The non-event path below passes False and adjusts only columns in
					' other bands.
					Me.SynchColsOnWidthChange( Me._width - prevWidth, True )
					' A zero synchronizedWidth means the column is not taking part in
					' synchronization, so it stays zero.
					If 0 <> Me.synchronizedWidth Then Me.synchronizedWidth = Me._width
				Else
					If Not ( Me.Group Is Nothing ) Then
						If adjustAllColsInGroup Then Me.Group.AdjustAllColumnWidths(True, False, False, False, False, Me)
					End If
				End If
			End If

			' Notify prop change
			MyBase.NotifyPropChange(PropertyIds.Width)

			headers( 0 ) = Me.Header
			grid.FireAfterColPosChanged( New AfterColPosChangedEventArgs( PosChanged.Sized, headers) )
		Else
			Me._width = newWidth
			Me._hasWidthSet = True
			If 0 <> Me.synchronizedWidth Then Me.synchronizedWidth = Me._width

			If syncOtherColumns AndAlso ( Not ( Me.NextLinkedListItem Is Nothing ) OrElse Not ( Me.PrevLinkedListItem Is Nothing ) ) Then
				Me.SynchColsOnWidthChange( Me._width - prevWidth, False )
			Else
				If Not ( Me.Group Is Nothing ) Then
					If adjustAllColsInGroup Then Me.Group.AdjustAllColumnWidths(True, False, False, False, False, Me)
				End If
			End If

			' Notify prop change
			MyBase.NotifyPropChange(PropertyIds.Width)
		End If
	End Sub ' SetWidth

	#End Region ' SetWidth

	#Region "HasWidthSet"

	<Browsable (False)> _
	Friend Property HasWidthSet() As Boolean
		Get
			Return Me._hasWidthSet
		End Get
		Set
			Me._hasWidthSet = value
		End Set
	End Property 'HasWidthSet

	#End Region ' HasWidthSet

	#Region "PositionInfo"

	Friend ReadOnly Property PositionInfo() As PositionInfo
		Get
			Dim posInfo As PositionInfo = New PositionInfo()
			posInfo.Level = CType( Me.Level, Short )
			posInfo.Group = Me.Group
			posInfo.VisiblePos = CType( Me.InternalGetVisiblePosition(), Short )
			Return posInfo
		End Get
	End Property 'PositionInfo

	#End Region ' PositionInfo

	#Region "SetPositionInfo"

	Friend Function SetPositionInfo( ByVal posInfo As PositionInfo ) As Boolean
		If Me.CloneData Is Nothing Then Return False

		Me.CloneData.visiblePosition = posInfo.VisiblePos
		Me.CloneData.level			 = posInfo.Level
		Me._cloneData.group = posInfo.Group
		Return True
	End Function 'SetPositionInfo

	#End Region ' SetPositionInfo

	#Region "SetGroup"

	Friend Sub SetGroup( ByVal group As UltraGridGroup, ByVal visiblePosition As Integer, ByVal level As Integer )
		Dim genErrors As Boolean = False

		' A column can only join a group of its own band.
		If Not (group Is Nothing) AndAlso group.Band IsNot Me.Band Then
			Throw New System.Exception(SR.GetString("LE_Exception_93"))
		End If

		' An out-of-range level is clamped to the band's last level rather than rejected.
		If level < 0 OrElse Me.Band.LevelCount <= level Then
			If genErrors Then Throw New System.Exception(SR.GetString("LE_Exception_94"))
			level = Me.Band.LevelCount - 1
		End If

		' This check comes after the clamp, so asking for the same group leaves the level
		' unchanged.
		If Me.Group Is group Then Return

		' The internal add and remove methods of the group's columns collection are used
		' instead of the public ones.
		'
		Dim collection As GroupColumnsCollection = If(Not group Is Nothing, group.Columns, Me.Group.Columns)
		If Not group Is Nothing Then
			' The column is added to the new group before it is removed from the old one.
			collection.InternalAdd( Me, visiblePosition, level )

			If Not Me._group Is Nothing Then
				Me._group.Columns.InternalRemove( Me )
			End If

			Me._group = group
		Else
			collection.InternalRemove( Me )
			Me._level = 0
			Me._group = Nothing
		End If
		Me._level = level
		MyBase.NotifyPropChange( PropertyIds.Group )
	End Sub

	#End Region ' SetGroup

	#Region "InitSortIndicator"

	Friend Sub InitSortIndicator( sortIndicator As SortIndicator )
		Me._sortIndicator = sortIndicator
	End Sub 'InitSortIndicator

	#End Region ' InitSortIndicator

	#Region "InitBand"

	Friend Sub InitBand( band As UltraGridBand, calledFromEndInit As Boolean )
		Me._band = band

		' The EndInit path resolves the group from the stored internal id. Other calls rebind
		' the cell appearance to the layout's appearances and rebind the header.
		If Not calledFromEndInit Then
			' If there is a cell appearance holder then set it's collection to grid level.
			'
			If Not Me._band Is Nothing AndAlso Not Me.cellAppearanceHolder Is Nothing Then
				Me.cellAppearanceHolder.Collection = Me._band.Layout.Appearances
			End If

			If Not Me._header Is Nothing Then Me._header.InitColumn(Me)
		Else
			If Not Me._band Is Nothing AndAlso 0 <> Me.groupId Then
				Me._group = Me._band.Groups.GetGroupFromInternalID( Me.groupId )
			End If
		End If

		Dim rcinfo As RowLayoutColumnInfo = Me.rowLayoutColumnInfo
		If Not rcinfo Is Nothing Then
			rcinfo.InitColumn( Me )
		End If
	End Sub 'InitBand

	#End Region ' InitBand

	#Region "InternalSetVisiblePosition"

	Friend Sub InternalSetVisiblePosition( newVisPos As Integer )

		Dim posChangedDontCare As Boolean
		InternalSetVisiblePosition( newVisPos, posChangedDontCare )
	End Sub

	' Variation of InternalSetVisiblePosition that reports whether the visible position changed.
	'
	Friend Sub InternalSetVisiblePosition( newVisPos As Integer, ByRef posChanged As Boolean )
		' Clones keep their position in CloneData and cannot change the live position.
		If Not Me._cloneData Is Nothing Then
			Throw New System.NotSupportedException(SR.GetString("LE_NotSupportedException_95"))
		End If

		posChanged = False
		If Not Me.Group Is Nothing Then
			Dim columns As GroupColumnsCollection = Me.Group.Columns
			If columns Is Nothing Then
				Throw New OutOfMemoryException()
			End If
			' Positions inside a group are stored as Short.
			columns.SetVisiblePosition( Me, CType(newVisPos, Short), posChanged )
		Else
			Me.Band.SetVisiblePosition( Me, newVisPos, posChanged )
		End If

		If posChanged Then
			MyBase.NotifyPropChange( PropertyIds.VisiblePosition )
		End If
	End Sub ' InternalSetVisiblePosition

	#End Region ' InternalSetVisiblePosition

	#Region "InternalSetLevel"

	Friend Sub InternalSetLevel( ByVal level As Integer, ByVal notify As Boolean )
		If Me._level = level Then Return

		If Not notify Then
			' If not called from outside the grid, then simply set the member
			' level.
			'
			Me._level = level
		Else
			Dim group As UltraGridGroup = Me.Group
			If Not group Is Nothing Then
				Dim columns As GroupColumnsCollection = group.Columns
				If Not columns Is Nothing Then
					columns.SetLevel( Me, CType( level, Short ), True )

					Me._level = level
				End If
			End If
		End If

		MyBase.NotifyPropChange(PropertyIds.Level)

	End Sub ' InternalSetLevel

	#End Region ' InternalSetLevel

	#Region "InternalSetGroup"

	Friend Sub InternalSetGroup(group As UltraGridGroup)
		Me._group = group
	End Sub

	#End Region ' InternalSetGroup

	#Region "InternalSwapPosition"

	Friend Sub InternalSwapPosition( swapColumn As UltraGridColumn, thisColInfo As PositionInfo, swapColInfo As PositionInfo )
		' Moving between groups is done through SetGroup, placing each column at the other's
		' group, position and level.
		If thisColInfo.Group IsNot swapColInfo.Group Then
			swapColumn.SetGroup( thisColInfo.Group, thisColInfo.VisiblePos, thisColInfo.Level )
			Me.SetGroup( swapColInfo.Group, swapColInfo.VisiblePos, swapColInfo.Level )
		Else
			If (Not thisColInfo.Group Is Nothing) OrElse ( Not swapColInfo.Group Is Nothing ) Then
				' Within the same group the group collection performs the swap.
				Dim columns As GroupColumnsCollection = Me.Group.Columns

				If Not (columns Is Nothing) Then columns.Swap( Me, swapColumn )
			Else
				' band level stuff ...
				' In case of a failure in the lower level routines we can just exit
				Try
					Me.InternalSetVisiblePosition( swapColInfo.VisiblePos )
					Me.InternalSetLevel( swapColInfo.Level, True )
				Catch
				End Try
				Try
					swapColumn.InternalSetVisiblePosition( thisColInfo.VisiblePos )
					swapColumn.InternalSetLevel( thisColInfo.Level, True )
				Catch
				End Try
			End If

			' Note: We don't need the NotifyPropChanges since they are taken care of at the group 
			' or band level.
		End If
	End Sub

	#End Region ' InternalSwapPosition

	#Region "InternalGetVisiblePosition"
	Friend Function InternalGetVisiblePosition() As Integer
		' If the column is a clone, then always return the clone data.
		'
		If Not Me._cloneData Is Nothing Then
			Return Me._cloneData.visiblePosition
		End If

		If Not Me._group Is Nothing Then
			Dim columns As GroupColumnsCollection = Me._group.Columns
			If columns Is Nothing Then
				Throw New OutOfMemoryException()
			End If

			' The value starts at -1 and stays -1 unless the group collection sets it.
			Dim visPos As Integer = -1
			columns.GetVisiblePosition( Me, visPos )
			Return visPos
		Else
			Return Me.Band.GetVisiblePosition( Me )
		End If
	End Function
	#End Region ' InternalGetVisiblePosition

	#Region "Swap"

	Friend Sub Swap( ByVal swapColumn As UltraGridColumn )
		Dim grid As UltraGrid = TryCast(Me.Band.Layout.Grid, UltraGrid )
		' Swapping is only supported on an UltraGrid. Other grid types throw.
		If grid Is Nothing Then Throw New System.NotSupportedException(SR.GetString("LE_NotSupportedException_96"))

		' Only swap if swapColumn is not null
		If Not (swapColumn Is Nothing) AndAlso Not (grid Is Nothing) Then
			' we need to fire the Before/Afters
			Dim headers As ArrayList = New ArrayList( 2 )
			If headers Is Nothing Then Return

			Dim newCol As UltraGridColumn = Me.Clone( PosChanged.Swapped )
			Dim newSwapCol As UltraGridColumn = swapColumn.Clone( PosChanged.Swapped )

			If newCol Is Nothing OrElse newSwapCol Is Nothing OrElse newCol.CloneData Is Nothing OrElse newSwapCol.CloneData Is Nothing Then Return

			Dim swappingFixStatuses As Boolean = False
			Dim scr1 As ColScrollRegion = If( Not Me.Band Is Nothing AndAlso Not Me.Band.Layout Is Nothing, Me.Band.Layout.ActiveColScrollRegion, Nothing )

			Dim fixed1 As Boolean = False
			Dim fixed2 As Boolean = False

			Dim visPos1 As Integer = Me.Header.VisiblePosition
			Dim visPos2 As Integer = swapColumn.Header.VisiblePosition

			' Fixed status is exchanged only when the active column scroll region allows fixed
			' headers and the band has no groups.
			If Not scr1 Is Nothing AndAlso Me.Band.AreFixedHeadersAllowed( scr1 ) AndAlso Not Me.Band.HasGroups Then

				fixed1 = newCol.Header.FixedResolved
				fixed2 = newSwapCol.Header.FixedResolved

				If fixed1 <> fixed2 Then
					' Set the fixed status of the newCol and the newSwapCol.
					newCol.Header.InternalSetFixed( fixed2 )
					newSwapCol.Header.InternalSetFixed( fixed1 )

					swappingFixStatuses = True
				End If
			End If

			Dim thisInfo As PositionInfo = Me.PositionInfo
			Dim swapInfo As PositionInfo = swapColumn.PositionInfo

			' The clones carry the post-swap positions, so BeforeColPosChanged handlers see
			' the result while the live columns stay untouched until the event is not
			' cancelled.
			newCol.SetPositionInfo( swapInfo )
			newSwapCol.SetPositionInfo( thisInfo )
			headers.Insert( 0, newCol )
			' Inserting at index 0 twice leaves swapColumn first and this column second.
			headers.Insert( 0, newSwapCol )

			Me.Header.SetInBeforePosChanged( True )
			swapColumn.Header.SetInBeforePosChanged( True )
			Dim e As BeforeColPosChangedEventArgs = New BeforeColPosChangedEventArgs( PosChanged.Swapped, DragStrategy.ToColumnHeaderArray(headers.ToArray()) )
			grid.FireBeforeColPosChanged( e )

			' reset the status and return if the return from the event is true
			Me.Header.SetInBeforePosChanged( False )
			swapColumn.Header.SetInBeforePosChanged( False )


			If e.Cancel Then Return


			If swappingFixStatuses Then
				' First Synch the column headers to the new values.
				Me.Header.InternalSetFixed( fixed2 )
				swapColumn.Header.InternalSetFixed( fixed1 )

				Me.Header.InternalSetVisiblePosValue( visPos2 )
				swapColumn.Header.InternalSetVisiblePosValue( visPos1 )

				Me.Band.BumpFixedHeadersVerifyVersion( True )

				swapColumn.Header.NotifyFixedChanged()
				Me.Header.NotifyFixedChanged()
			Else
				' InternalSwapPosition will take care of notifying property changes.
				Me.InternalSwapPosition( swapColumn, thisInfo, swapInfo )
			End If

			' Clear out the array first.
			' 
			headers.Clear()
			headers.Insert( 0, Me )
			headers.Insert( 0, swapColumn )

			grid.FireAfterColPosChanged( New AfterColPosChangedEventArgs( PosChanged.Swapped, DragStrategy.ToColumnHeaderArray( headers.ToArray() ) ) )
			headers.Clear()
		End If

	End Sub ' Swap

	#End Region ' Swap

	#Region "AllowSwapping"

	Friend ReadOnly Property AllowSwapping() As Boolean
		Get
			Dim allowSwap As AllowColSwapping = Me.Band.AllowColSwappingResolved
			Return Not ( Infragistics.Win.UltraWinGrid.AllowColSwapping.NotAllowed = allowSwap )
		End Get
	End Property 'AllowSwapping

	#End Region ' AllowSwapping

	#Region "AllowRowFiltering"

	''' <summary>
	''' Determines if the column can be used to filter rows of data
	''' </summary>
	<Infragistics.Shared.LocalizedDescription("LDR_Column_AllowRowFiltering")> _
	Public Property AllowRowFiltering() As Infragistics.Win.DefaultableBoolean
		Get
			Return Me._allowRowFiltering
		End Get
		Set( ByVal Value As Infragistics.Win.DefaultableBoolean )
			If ( Me._allowRowFiltering <> value ) Then
				If Not System.Enum.IsDefined(GetType(DefaultableBoolean), value) Then
					Throw New InvalidEnumArgumentException( SR.GetString("LE_ArgumentException_104"), CInt( value ), GetType(DefaultableBoolean))
				End If

				Me._allowRowFiltering = value
				MyBase.NotifyPropChange( PropertyIds.AllowRowFiltering, Nothing )
			End If
		End Set
	End Property

	Protected Function ShouldSerializeAllowRowFiltering() As Boolean
		Return DefaultableBoolean.Default <> Me._allowRowFiltering
	End Function

	<System.ComponentModel.EditorBrowsable(EditorBrowsableState.Never)> _
	Public Sub ResetAllowRowFiltering()
		Me.AllowRowFiltering = Infragistics.Win.DefaultableBoolean.Default
	End Sub

	''' <summary>
	''' Exposes a resolved value of AllowRowFiltering. The AllowRowFiltering property on the column will be first honored. If the property was set, then it's value returned. If not, then value from band is returned.
	''' </summary>
	Friend ReadOnly Property AllowRowFilteringResolved() As Infragistics.Win.DefaultableBoolean
		Get
			' A non-Default column setting takes precedence over the band.
			If Me.ShouldSerializeAllowRowFiltering() Then
				Return Me.AllowRowFiltering
			End If

			Return Me.Band.AllowRowFilteringResolved
		End Get
	End Property

	#End Region ' AllowRowFiltering

	#Region "AllowRowSummaries Property"

	''' <summary>
	''' Determines whether summaries can be calculated and a SummaryRow displayed for a specific column.
	''' </summary>
	<Infragistics.Shared.LocalizedDescription("LDR_Column_AllowRowSummaries")> _
	Public Property AllowRowSummaries() As AllowRowSummaries
		Get
			Return Me._allowRowSummaries
		End Get

		Set( ByVal Value As AllowRowSummaries )
			If Me.AllowRowSummaries <> Value Then
				If Not System.Enum.IsDefined(GetType(Infragistics.Win.UltraWinGrid.AllowRowSummaries), Value) Then
					Throw New InvalidEnumArgumentException(SR.GetString("LE_ArgumentException_314"), CInt(Value), GetType(Infragistics.Win.UltraWinGrid.AllowRowSummaries))
				End If

				Me._allowRowSummaries = Value
				MyBase.NotifyPropChange(PropertyIds.AllowRowSummaries, Nothing)
			End If
		End Set
	End Property

	Friend ReadOnly Property SingleSummariesOnly() As Boolean
		Get
			Dim setting As AllowRowSummaries = Me.AllowRowSummaries

			If setting = Infragistics.Win.UltraWinGrid.AllowRowSummaries.Default Then
				setting = Me.Band.AllowRowSummariesResolved
			End If

			Return Infragistics.Win.UltraWinGrid.AllowRowSummaries.SingleSummary = setting OrElse Infragistics.Win.UltraWinGrid.AllowRowSummaries.SingleSummaryBasedOnDataType = setting
		End Get
	End Property

	' Helper property to determine if the column is numeric.
	'
	Friend ReadOnly Property IsColumnNumeric() As Boolean
		Get
			Dim columnDataType As System.Type = Me.DataType
			' Only exact type matches count, so Nullable(Of Integer) and other types are not
			' numeric here.
			Return GetType(Int32) Is columnDataType OrElse GetType(UInt32) Is columnDataType OrElse GetType(Int16) Is columnDataType OrElse GetType(UInt16) Is columnDataType OrElse GetType(Int64) Is columnDataType OrElse GetType(UInt64) Is columnDataType OrElse GetType(Single) Is columnDataType OrElse GetType(Double) Is columnDataType OrElse GetType(Decimal) Is columnDataType OrElse GetType(Byte) Is columnDataType OrElse GetType(SByte) Is columnDataType
		End Get
	End Property

	Friend ReadOnly Property AllowRowSummariesResolved() As Boolean
		Get

			Dim value As AllowRowSummaries = Me.AllowRowSummaries

			If value = Infragistics.Win.UltraWinGrid.AllowRowSummaries.Default Then
				value = Me.Band.AllowRowSummariesResolved
			End If


			Select Case value
				Case Infragistics.Win.UltraWinGrid.AllowRowSummaries.True
					Return True
				Case Infragistics.Win.UltraWinGrid.AllowRowSummaries.False
					Return False
				' BasedOnDataType and SingleSummaryBasedOnDataType allow summaries only on
				' numeric columns.
				Case Infragistics.Win.UltraWinGrid.AllowRowSummaries.BasedOnDataType
					Return Me.IsColumnNumeric
				Case Infragistics.Win.UltraWinGrid.AllowRowSummaries.SingleSummary
					Return True
				Case Infragistics.Win.UltraWinGrid.AllowRowSummaries.SingleSummaryBasedOnDataType
					Return Me.IsColumnNumeric
				Case Else
					Return False
			End Select
		End Get
	End Property

	#End Region ' AllowRowSummaries Property

	#Region "ShouldSerialize...( )"

	Protected Function ShouldSerializeAllowRowSummaries() As Boolean
		Return Infragistics.Win.UltraWinGrid.AllowRowSummaries.Default <> Me._allowRowSummaries
	End Function

	#End Region

	#Region "Reset..."

	<System.ComponentModel.EditorBrowsable(EditorBrowsableState.Never)> _
	Public Sub ResetAllowRowSummaries()
		Me.AllowRowSummaries = Infragistics.Win.UltraWinGrid.AllowRowSummaries.Default
	End Sub

	#End Region

	Friend ReadOnly Property AllowGroupByResolved() As Infragistics.Win.DefaultableBoolean
		Get
			If DefaultableBoolean.Default = Me.AllowGroupBy Then
				Return Me.Band.AllowGroupByResolved
			Else
				' A band setting of False overrides the column. Otherwise the column's own
				' value is used.
				Return If( DefaultableBoolean.False = Me.Band.AllowGroupByResolved, DefaultableBoolean.False, Me.AllowGroupBy )
			End If
		End Get
	End Property

End Class 'UltraGridColumn

#End Region ' UltraGridColumn Class
