Imports System.Runtime.Serialization
Imports System.Globalization
Imports System.ComponentModel
Imports System.Security.Permissions
Imports Infragistics.Win
Imports Infragistics.Shared

' <summary>
' Class that represents a column heading.
' </summary>
<Serializable()> _
Public NotInheritable Class ColumnHeader
	Inherits HeaderBase
	Implements ISerializable

	' a reference to the column that this is a header for
	Private headerColumn As UltraGridColumn = Nothing

	#Region "Constructor"
	' <summary>
	' Constructor. Initializes a new ColumnHeader.
	' </summary>
	Friend Sub New(ByVal column As UltraGridColumn)
		Me.headerColumn = column
		' -1 means no stored position. VisiblePosition falls back to it when the column cannot
		' give one.
		Me.visiblePos = -1

		' if we have a non-null column, then attach the prop change notifications
		'
		If Nothing IsNot Me.headerColumn Then
			' Lets column changes reach OnSubObjectPropChanged and be re-raised as Header
			' changes.
			AddHandler DirectCast(Me.headerColumn, SubObjectBase).SubObjectPropChanged, Me.SubObjectPropChangeHandler
		End If
	End Sub

	Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
		' The same -1 default as the column constructor, set before the base reads the
		' serialized data.
		Me.visiblePos = -1

		MyBase.DeserializeHelper(info, context)
	End Sub
	#End Region 'Constructor

	#Region "OnSubObjectPropChanged"

	' If the property change info is from the column, then fire this header's
	' own PropertyChange notification.
	'
	Protected Overrides Sub OnSubObjectPropChanged(ByVal propChange As PropChangeInfo)
		If propChange.Source Is Me.headerColumn Then
			' avoid infinitely repeating property change notifications
			'
			If TypeOf propChange.PropId Is PropertyIds AndAlso CType(propChange.PropId, PropertyIds) = PropertyIds.Header Then
				Return
			End If

			' Column changes are raised again as a Header change wrapping the original.
			MyBase.NotifyPropChange(PropertyIds.Header, propChange)
			Return
		End If

		' Changes from other sub-objects go to the base handling.
		MyBase.OnSubObjectPropChanged(propChange)
	End Sub 'OnSubObjectPropChanged

	#End Region 'OnSubObjectPropChanged

	#Region "DefaultHeaderCaption"

	Friend Overrides ReadOnly Property DefaultHeaderCaption() As String
		Get
			Return If(Me.headerColumn Is Nothing, String.Empty, Me.headerColumn.Key)
		End Get
	End Property

	#End Region 'DefaultHeaderCaption

	#Region "Band"
	' <summary>
	' Returns the Band that contains this column.
	' </summary>
	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public Overrides ReadOnly Property Band() As UltraGridBand
		Get
			Return If(Me.headerColumn Is Nothing, Nothing, Me.headerColumn.Band)
		End Get
	End Property
	#End Region 'Band

	#Region "Draggable"
	Protected Friend Overrides ReadOnly Property Draggable() As Boolean
		Get
			' Return false if band or column is null.
			'
			If Nothing Is Me.Band OrElse Nothing Is Me.Column Then
				Debug.Assert(False)
				Return False
			End If

			' Return true if AllowColMovingResolved is not set to NotAllowed.
			' 
			If AllowColMoving.NotAllowed <> Me.Band.AllowColMovingResolved Then
				Return True
			End If

			' If design mode is being hosted, then always return true.
			' 
			If Nothing Is Me.Band.Layout OrElse Nothing Is Me.Band.Layout.Grid Then
				' Without a layout or grid, design mode cannot be checked, so dragging is
				' refused.
				Return False
			End If
			If Me.Band.Layout.Grid.DesignMode Then
				Return True
			End If

			' Only allow dragging if the header can be dropped in the group-by box.
			'
			Dim element As UIElement = Me.Column.Layout.UIElement

			If Nothing IsNot element Then
				element = element.GetDescendant(GetType(GroupByBoxUIElement))
			End If

			If Nothing IsNot element AndAlso DefaultableBoolean.True = Me.Column.AllowGroupByResolved Then
				Return True
			End If

			Return False
		End Get
	End Property
	#End Region 'Draggable

	#Region "InitColumn"
	' <summary>
	' Give the column to which this ColumnHeader belongs.
	' </summary>
	Friend Sub InitColumn(ByVal column As UltraGridColumn)
		' This only stores the column and resets appearance. It does not attach the property
		' change handler the constructor attaches.
		Me.headerColumn = column
		Me.InitAppearanceHolder()
	End Sub
	#End Region 'InitColumn

	#Region "PivotOnRowScrollRegion"

	Friend Overrides ReadOnly Property PivotOnRowScrollRegion() As Boolean
		Get
			Return False
		End Get
	End Property

	#End Region 'PivotOnRowScrollRegion

	#Region "PivotOnColScrollRegion"

	''' <summary>
	''' The selection pivot for column headers is kept on the column scroll region, which
	''' CalcSelectionRange reads.
	''' </summary>
	Friend Overrides ReadOnly Property PivotOnColScrollRegion() As Boolean
		Get
			Return True
		End Get
	End Property

	#End Region 'PivotOnColScrollRegion

	#Region "Group"
	' <summary>
	' Returns the group to which the column belongs.
	' </summary>
	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public Overrides ReadOnly Property Group() As UltraGridGroup
		Get
			If Me.headerColumn IsNot Nothing Then
				Return Me.headerColumn.Group
			End If

			Return Nothing
		End Get
	End Property
	#End Region 'Group

	#Region "Extent"
	Friend Overrides ReadOnly Property Extent() As Integer
		Get
			' Return 0 if column is null.
			'
			If Nothing Is Me.headerColumn Then
				Return 0
			Else
				' Row layout sizes headers from the cached layout rect. Otherwise the column
				' extent plus any row selector width is used.
				If Nothing IsNot Me.Column AndAlso Nothing IsNot Me.Column.Band AndAlso Me.Column.Band.UseRowLayoutResolved Then
					Return Me.Column.RowLayoutColumnInfo.CachedHeaderRect.Width
				Else
					' The Extent (and getting the column width) should include the 
					' rowselector extent of the band.
					'
					Return Me.headerColumn.Extent + Me.RowSelectorExtent
				End If
			End If
		End Get
	End Property
	#End Region 'Extent

	#Region "RowSelectorExtent"
	Friend Overrides ReadOnly Property RowSelectorExtent() As Integer
		Get
			' Only the first header, and within groups only one in the first group, carries
			' the band's row selector width, so it is counted once per row.
			If Me.FirstItem AndAlso _
				((Nothing Is Me.headerColumn.Group) OrElse (Me.headerColumn.Group.FirstItem)) Then
				Return Me.Band.RowSelectorExtent
			Else
				Return 0
			End If
		End Get
	End Property
	#End Region 'RowSelectorExtent

	Friend Overrides Function GetActualWidth(ByVal ignoreDraggingWidth As Boolean) As Integer
		Return Me.Column.GetActualWidth(ignoreDraggingWidth)
	End Function

	#Region "Height"
	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public Overrides ReadOnly Property Height() As Integer
		Get
			If Me.Band.UseRowLayoutResolved Then
				Return Me.Band.GetColumnHeaderHeight(True, True, True)
			End If

			Dim totalColumnHeaderExtent As Integer = Me.Band.GetColumnHeaderHeightIgnoreHidden()
			Dim colDisplayLevels As Integer = Me.Band.ActualColDisplayLevels

			' Handle the header height properly for filter row extent when the col display
			' levels is greater than one.
			' 
			' ------------------------------------------------------------------------------
			If colDisplayLevels > 1 Then
				' Each level gets an equal integer share, and the last level takes the
				' remainder. For example, 100 pixels over 3 levels gives 33 to levels 0 and 1
				' and 100 - 66 = 34 to level 2, so the levels always add up to the full header
				' height.
				Dim levelHeight As Integer = totalColumnHeaderExtent \ colDisplayLevels
				If Me.Column.Level >= colDisplayLevels - 1 Then
					totalColumnHeaderExtent -= levelHeight * (colDisplayLevels - 1)
				Else
					totalColumnHeaderExtent = levelHeight
				End If
			End If
			' ------------------------------------------------------------------------------

			Return totalColumnHeaderExtent
		End Get
	End Property
	#End Region 'Height

	#Region "GetFirstVisibleCol"
	Friend Overrides Function GetFirstVisibleCol(ByVal includeNonActivateable As Boolean) As UltraGridColumn
		' If the column is disabled, then don't return the column if includeNonActivateable is false.
		'
		If Not Me.headerColumn.Hidden Then
			If Not includeNonActivateable AndAlso Me.IsDisabled Then
				Return Nothing
			End If
			Return Me.headerColumn
		End If

		Return Nothing
	End Function
	#End Region 'GetFirstVisibleCol

	#Region "GetNextVisibleCol"

	Friend Overrides Function GetNextVisibleCol(ByVal column As UltraGridColumn, ByVal includeNonActivateable As Boolean) As UltraGridColumn
		' A column header covers a single column, so it has no next or previous column.
		Return Nothing
	End Function

	#End Region 'GetNextVisibleCol

	#Region "GetPrevVisibleCol"

	Friend Overrides Function GetPrevVisibleCol(ByVal column As UltraGridColumn, ByVal includeNonActivateable As Boolean) As UltraGridColumn
		Return Nothing
	End Function

	#End Region 'GetPrevVisibleCol

	#Region "GetLastVisibleCol"

	Friend Overrides Function GetLastVisibleCol(ByVal includeNonActivateable As Boolean) As UltraGridColumn
		' With one column, first and last are the same.
		Return Me.GetFirstVisibleCol(includeNonActivateable)
	End Function

	#End Region 'GetLastVisibleCol

	#Region "GetVisibleColAbove"
	Friend Overrides Function GetVisibleColAbove(ByVal column As UltraGridColumn, _
		ByVal topMost As Boolean, ByVal includeNonActivateable As Boolean) As UltraGridColumn

		' Only the topmost or bottommost request returns this column, because one header has
		' no levels above or below.
		If topMost AndAlso Not Me.Hidden Then
			Return Me.GetFirstVisibleCol(includeNonActivateable)
		End If

		Return Nothing
	End Function
	#End Region 'GetVisibleColAbove

	#Region "GetVisibleColBelow"
	Friend Overrides Function GetVisibleColBelow(ByVal column As UltraGridColumn, _
		ByVal bottomMost As Boolean, ByVal includeNonActivateable As Boolean) As UltraGridColumn

		If bottomMost AndAlso Not Me.Hidden Then
			Return Me.GetFirstVisibleCol(includeNonActivateable)
		End If

		Return Nothing
	End Function
	#End Region 'GetVisibleColBelow

	#Region "Hidden"
	Friend Overrides ReadOnly Property Hidden() As Boolean
		Get
			Return Me.headerColumn.Hidden
		End Get
	End Property
	#End Region 'Hidden

	#Region "AdjustForCellLevel"
	''' <summary>
	''' Moves the rectangle down to the top of this column's level, then clips its height to
	''' that level's height, never past the original bottom.
	''' </summary>
	Friend Overrides Sub AdjustForCellLevel(ByRef rect As Rectangle, ByVal row As UltraGridRow)
		Dim originalBottom As Integer = rect.Bottom

		Dim colLevel As Integer = Me.headerColumn.GetDisplayLevel()

		Dim offset As Integer = row.GetLevelOffset(colLevel, True)

		rect.Y += offset
		rect.Height -= offset

		' For example, with a rect at Y=0 and Height=60, a level offset of 20 and a level
		' height of 25, the rect becomes Y=20 and Height=min(60, 45)-20=25.
		offset = System.Math.Min(originalBottom, rect.Top + row.GetLevelHeight(colLevel))

		rect.Height = offset - rect.Top
	End Sub
	#End Region 'AdjustForCellLevel

	#Region "AllowSizing"
	Friend Overrides ReadOnly Property AllowSizing() As Boolean
		Get
			' Disabled headers cannot be sized even in design mode, because this check comes
			' before the design mode override.
			If Not Me.Enabled Then
				Return False
			End If

			Dim colSizing As AllowColSizing = Me.Band.AllowColSizingResolved

			' Design mode ignores AllowColSizing and LockedWidth.
			If Me.Band.Layout.Grid.DesignMode Then
				Return True
			End If

			' Check for the LockedWidth of the column as well.
			'
			Return colSizing <> AllowColSizing.None AndAlso Not Me.headerColumn.LockedWidth
		End Get
	End Property
	#End Region 'AllowSizing

	#Region "AllowRowSummaries"
	Friend Overrides ReadOnly Property AllowRowSummaries() As Boolean
		Get
			Return Me.Column.AllowRowSummariesResolved
		End Get
	End Property
	#End Region 'AllowRowSummaries

	#Region "AllowRowFiltering"

	Friend Overrides ReadOnly Property AllowRowFiltering() As Boolean
		Get
			Dim grid As UltraGrid = TryCast(Me.Band.Layout.Grid, UltraGrid)
			' Filtering needs an UltraGrid host for its filter dropdown.
			If Nothing Is grid Then
				Return False
			End If

			Return DefaultableBoolean.True = Me.Column.AllowRowFilteringResolved
		End Get
	End Property

	Friend Function AreFiltersActive(ByVal rows As RowsCollection) As Boolean
		Dim filterMode As RowFilterMode = Me.Band.RowFilterModeResolved
		Dim filterColumn As UltraGridColumn = Me.Column

		If Nothing Is filterColumn OrElse Nothing Is Me.Band Then
			Debug.Assert(False)
			Return False
		End If

		' Rows from another band never report an active filter.
		If Nothing IsNot rows AndAlso rows.Band IsNot Me.Band Then
			Debug.Assert(False)
			Return False
		End If

		' Only if we are sure there is no filter will we report no active filters.
		' Otherwise the first filter dropdown may not know that there is a filter that was set
		' on a sibling row from a prior SiblingRowsOnly column filter.
		'
		Dim filter As ColumnFilter = Nothing
		' Band-level filters are used when no rows are given or the mode is AllRowsInBand.
		' Otherwise the sibling rows' own filters are used. A filter with no conditions counts
		' as inactive.
		If Nothing Is rows OrElse RowFilterMode.AllRowsInBand = filterMode Then
			If Me.Band.HasColumnFilters AndAlso Me.Band.ColumnFilters.HasColumnFilter(filterColumn) Then
				filter = Me.Band.ColumnFilters(filterColumn)
			End If
		Else
			If rows.HasColumnFilters AndAlso rows.ColumnFilters.HasColumnFilter(filterColumn) Then
				filter = rows.ColumnFilters(filterColumn)
			End If
		End If
		Return Nothing IsNot filter AndAlso filter.HasFilterConditions
	End Function

	Friend Overrides Sub OnClickFilterDropDown(ByVal headerElem As HeaderUIElement, ByVal shiftKeyDown As Boolean)
		If Nothing Is headerElem Then
			Return
		End If

		' Return if in design mode.
		'
		Dim grid As UltraGrid = TryCast(Me.Band.Layout.Grid, UltraGrid)
		If Nothing Is Me.Band OrElse Nothing Is grid OrElse grid.DesignMode Then
			Return
		End If

		Dim cf As ColumnFiltersCollection = Nothing
		Dim rows As RowsCollection = Nothing

		' AllRowsInBand filters the whole band. SiblingRowsOnly needs the rows collection
		' under this header, taken from the element context or a row in it.
		If RowFilterMode.AllRowsInBand = Me.Band.RowFilterModeResolved Then
			cf = Me.Band.ColumnFilters
		ElseIf RowFilterMode.SiblingRowsOnly = Me.Band.RowFilterModeResolved Then
			' First try to obtain the row's parent collection from the header element's
			' context. Call GetContext with the exit context parameter as true meaning
			' walk up the parent chain to find a matching context.
			'
			rows = TryCast(headerElem.GetContext(GetType(RowsCollection), True), RowsCollection)

			' Look up a row in the header element's context.
			' There are cases when we are at a new row or template add-row and such.
			'
			If Nothing Is rows Then
				Dim row As UltraGridRow = TryCast(headerElem.GetContext(GetType(UltraGridRow), True), UltraGridRow)
				If Nothing IsNot row Then
					rows = row.ParentCollection
				End If
			End If

			' For band 0 the layout's root rows are the only sibling set, so they serve when
			' no context is found.
			If Nothing Is rows AndAlso Nothing IsNot Me.Band AndAlso 0 = Me.Band.Index Then
				rows = Me.Band.Layout.Rows
			End If

			' Without a rows collection in sibling mode no dropdown is shown.
			If Nothing Is rows Then
				Return
			End If

			cf = rows.ColumnFilters
		Else
			Debug.Assert(False, "Unhandled RowFilterMode value encountered: " & Me.Band.RowFilterModeResolved.ToString())
			Return
		End If

		Dim filterDropDown As ValueList = grid.FilterDropDown

		' Activate the dropdown with the appropriate prop change notifications and 
		' arguments. Pass the row filter drop down owner instance as the owner of 
		' the dropdown. It will provide things like appearance and pop up dialogs
		' in the row filter operator case and such.
		'
		DirectCast(filterDropDown, IValueList).Activate(New RowFilterDropDownOwner(Me, cf, rows))

		' Set the cursor to wait cursor as this call can take a long time to load the value list.
		' Especially when the sortstyle is set to ascending or descending.
		' 
		Cursor.Current = Cursors.WaitCursor

		' The cursor is reset in Finally, including when the event cancels after the list has
		' been loaded.
		Try
			' Pass the flag that indicates whether shift key was pressed while
			' clicking filter button.
			'
			Me.Band.LoadFilterValueList(filterDropDown, headerElem, shiftKeyDown)

			Dim args As New BeforeRowFilterDropDownEventArgs(Me.headerColumn, rows, filterDropDown)
			grid.FireEvent(GridEventIds.BeforeRowFilterDropDown, args)
			' On cancel the list is already loaded and activated but is not dropped down.
			If args.Cancel Then
				Return
			End If

			' Get the screen coordinates for the specified filter header element and drop down
			' the value list.
			'
			Dim headerElemRect As Rectangle = Me.Band.Layout.Grid.RectangleToScreen(headerElem.Rect)

			' Passing the rectangle works better because instead of just passing the
			' location we want to show the dropdown in under the column filter header.
			'
			DirectCast(filterDropDown, IValueList).DropDown(headerElemRect, -1, Nothing)
		Finally
			' Set the cursor back to the default cursor.
			Cursor.Current = Cursors.Default
		End Try
	End Sub

	Friend Overrides Sub OnClickSummaryRowsButton(ByVal headerElement As HeaderUIElement)
		Dim grid As UltraGrid = TryCast(Me.Band.Layout.Grid, UltraGrid)
		If Nothing Is grid OrElse grid.DesignMode Then
			Return
		End If

		Dim args As New BeforeSummaryDialogEventArgs(Me.Column)
		grid.FireEvent(GridEventIds.BeforeSummaryDialog, args)
		If args.Cancel Then
			Return
		End If

		' Show the summary rows dialog such that it appears under the summary rows button.
		'
		Dim dialogLoc As Point = headerElement.Rect.Location
		' Add some offset so the dialog is located a bit lower such that it does
		' not obscure the summary rows button.
		'
		dialogLoc.Offset(0, 5 + headerElement.Rect.Height)

		grid.RowSummariesDialog.Location = grid.PointToScreen(dialogLoc)
		Dim result As Boolean = grid.RowSummariesDialog.Show(Me.headerColumn)

		' The result of Show is passed on to AfterSummaryDialog.
		grid.FireEvent(GridEventIds.AfterSummaryDialog, New AfterSummaryDialogEventArgs(Me.Column, result))
	End Sub

	#End Region 'AllowRowFiltering

	#Region "Synchronize"
	Friend Overrides Sub Synchronize()
		Me.Column.Synchronize()
	End Sub
	#End Region 'Synchronize

	#Region "OverallOrigin"
	Friend Overrides ReadOnly Property OverallOrigin() As Integer
		Get
			If Nothing Is Me.headerColumn.Group Then
				Return MyBase.OverallOrigin
			Else
				' Column might also be sorted and hidden in which case its visible position
				' will be -1.
				' 
				If Me.Hidden Then
					Return 0
				End If

				' A grouped column's origin is relative to its group, so the group header's
				' overall origin is added.
				Return Me.Origin + Me.headerColumn.Group.Header.OverallOrigin
			End If
		End Get
	End Property
	#End Region 'OverallOrigin

	#Region "GetResizeRange"
	Friend Overrides Sub GetResizeRange(ByRef minWidth As Integer, ByRef maxWidth As Integer)
		Me.Column.GetResizeRange(minWidth, maxWidth)

		' Column.Extent doesn't account for the row selector extent. However 
		' the header extent accounts for it if it's the first column header. So
		' adjust the min width by the difference of column's extent and header's
		' extent.
		' 
		If Me.Column.Extent <> Me.Extent Then
			minWidth += Me.Extent - Me.Column.Extent
		End If
	End Sub
	#End Region 'GetResizeRange

	#Region "InitSynchronization"
	Friend Overrides Sub InitSynchronization()
		Me.Column.synchronizedWidth = 0
		Me.Column.isSynchronized = False
	End Sub
	#End Region 'InitSynchronization

	#Region "GetRelativeColSyncPosition"
	''' <summary>
	''' Matches GetColAtRelativeSyncPosition: a visible header answers at position ColSpan - 1,
	''' the last slot of its span. For example, ColSpan 3 gives 3 total positions and relative
	''' position 2. Another column or a hidden one gives -1.
	''' </summary>
	Friend Overrides Function GetRelativeColSyncPosition(ByVal column As UltraGridColumn) As Integer
		If Not Object.ReferenceEquals(column, Me.Column) Then
			Return -1
		End If

		If Not Me.Column.Hidden Then
			Return Me.Column.ColSpan - 1
		End If

		Return -1
	End Function
	#End Region 'GetRelativeColSyncPosition

	#Region "GetTotalColSyncPositions"
	Friend Overrides Function GetTotalColSyncPositions( _
		ByVal exclusiveRegion As ColScrollRegion) As Integer
		' Counts positions only for a visible column in the requested exclusive region, so
		' fixed and scrolling headers are totalled separately.
		If Not Me.Column.Hidden AndAlso _
			Object.ReferenceEquals(exclusiveRegion, Me.ExclusiveColScrollRegion) Then
			Return Me.Column.ColSpan
		End If

		Return 0
	End Function
	#End Region 'GetTotalColSyncPositions

	#Region "InternalSetWidth"
	Friend Overrides Sub InternalSetWidth(ByVal newWidth As Integer, _
										  ByVal autofit As Boolean)

		' This is the reverse of Extent: the first header's width includes the row selector,
		' so it is removed before sizing the column. For example, 120 with a 20-pixel selector
		' sets the column to 100.
		If Me.FirstItem Then
			newWidth -= Me.RowSelectorExtent
		End If

		If autofit Then
			Me.Column.SetWidth(newWidth, False, Not autofit, True, True, True)
		Else
			Me.Column.SetWidth(newWidth, True, Not autofit, True, True, True)
		End If
	End Sub
	#End Region 'InternalSetWidth

	#Region "AllowSwapping"

	Friend Overrides ReadOnly Property AllowSwapping() As Boolean
		Get
			Return Me.Column.AllowSwapping
		End Get
	End Property

	#End Region 'AllowSwapping

	#Region "IsValidDropArea"

	Friend Overrides Function IsValidDropArea( _
		ByVal dropLocationInfo As DropLocationInfo, _
		ByVal point As Point) As Boolean

		' Don't allow dropping on a header in a fixed region while dragging
		' from non-fixed region
		' ----------------------------------------------------------------------------
		Dim scrollRegions As ColScrollRegionsCollection = Me.Column.Layout.GetColScrollRegions(False)
		' The scroll region checks come first and can reject a drop whatever AllowColMoving
		' says.
		If Not scrollRegions Is Nothing Then
			Dim sourceRegion As ColScrollRegion = Me.ExclusiveColScrollRegionResolved
			' A point outside every column scroll region is never a valid drop.
			Dim destRegion As ColScrollRegion = scrollRegions.GetRegionFromOrigin(point.X)
			If destRegion Is Nothing Then
				Return False
			End If

			If Not sourceRegion Is Nothing Then
				' If source is in a scroll region and the destination is in a different
				' scroll region then disallow the move.
				'
				If Not destRegion.IsExclusive OrElse destRegion.SafeOrigin <> sourceRegion.SafeOrigin Then
					Return False
				End If
			ElseIf destRegion.IsExclusive Then
				' If the source is not in any scroll region, then cannot
				' move into a scroll region unless the band is in card view
				' or the columns are auto-fitted.
				'
				If Not Me.Band.CardView AndAlso Not Me.Band.Layout.AutoFitColumns Then
					Return False
				End If
			End If
		End If
		' ----------------------------------------------------------------------------

		Dim colMoving As AllowColMoving = Me.Band.AllowColMovingResolved
		Dim canDrop As Boolean = False

		If dropLocationInfo.IsDropTargetColumn Then
			Dim targetColHdr As ColumnHeader = dropLocationInfo.ColumnHeader

			If Nothing IsNot targetColHdr Then
				Dim targetGroup As UltraGridGroup = targetColHdr.Group

				' In design mode, when AllowColMoving is NotAllowed, still allow
				' moving the columns.
				'
				Dim designMode As Boolean = False
				If Nothing IsNot Me.Column.Layout.Grid Then
					designMode = Me.Column.Layout.Grid.DesignMode AndAlso colMoving = AllowColMoving.NotAllowed
				End If

				If colMoving = AllowColMoving.WithinGroup OrElse designMode Then
					' When the target column has a group, the within-group rule decides the
					' result on its own.
					If Nothing IsNot targetGroup Then
						If targetGroup Is Me.Group Then
							canDrop = True
						Else
							canDrop = False
						End If

						Return canDrop
					End If
				End If

				If colMoving = AllowColMoving.WithinBand OrElse (colMoving = AllowColMoving.WithinGroup AndAlso targetGroup Is Nothing) OrElse designMode Then
					Dim sourceBand As UltraGridBand = dropLocationInfo.GridItem.Band
					Dim ownerBand As UltraGridBand = Me.Band
					canDrop = sourceBand Is ownerBand

					' When the FixedHeaderIndicator is None then only allow moving a scrolling
					' column over a scrolling column, a fixed column over a fixed column
					' and no moving across scroll regions together.
					'
					If FixedHeaderIndicator.None = Me.FixedHeaderIndicatorResolved Then
						' With no fixed header indicator, the result depends only on fixed and
						' scrolling states matching.
						canDrop = Nothing IsNot targetColHdr AndAlso Me.FixedResolved = targetColHdr.FixedResolved
					End If
				End If
			End If
		ElseIf dropLocationInfo.IsDropTargetGroup OrElse dropLocationInfo.IsDropTargetEmptyLevel Then
			Dim targetGroup As UltraGridGroup = dropLocationInfo.GroupHeader.Group

			' A group from another band is never a drop target.
			If targetGroup IsNot Nothing AndAlso targetGroup.Band IsNot Me.Band Then
				Return False
			End If

			If colMoving = AllowColMoving.WithinGroup AndAlso Nothing IsNot targetGroup Then
				canDrop = targetGroup Is Me.Group
			ElseIf colMoving = AllowColMoving.WithinBand Then
				canDrop = True

				' When the FixedHeaderIndicator is None then only allow moving a scrolling
				' column over a scrolling column, a fixed column over a fixed column
				' and no moving across scroll regions together.
				'
				If FixedHeaderIndicator.None = Me.FixedHeaderIndicatorResolved Then
					canDrop = Nothing IsNot targetGroup AndAlso Nothing IsNot targetGroup.Header AndAlso Me.FixedResolved = targetGroup.Header.FixedResolved
				End If
			End If
		End If

		Return canDrop
	End Function

	#End Region 'IsValidDropArea

	#Region "CreateSwapList"
	Friend Overrides Sub CreateSwapList(ByVal swapDropDown As ValueList)
		Me.Column.CreateSwapList(swapDropDown)
	End Sub
	#End Region 'CreateSwapList

	#Region "Swap"
	Friend Overrides Sub Swap(ByVal swapItem As HeaderBase)
		Me.Column.Swap(swapItem.Column)
	End Sub
	#End Region 'Swap

	#Region "StartDragNoSelection"
	Friend Function StartDragNoSelection() As Boolean
		Return StartDragNoSelection(False)
	End Function

	Friend Function StartDragNoSelection(ByVal isGroupByButton As Boolean) As Boolean
		Dim grid As UltraGrid = TryCast(Me.Column.Layout.Grid, UltraGrid)
		Dim ownerBand As UltraGridBand = Me.Band

		' if the column is disabled, don't allow drag
		If Nothing Is grid OrElse Me.IsDisabled Then
			Return False
		End If

		Dim dragStrategy As New DragStrategyColumn(ownerBand, grid, Nothing, isGroupByButton)

		' call begin drag and ask if we are to continue
		If dragStrategy.BeginDrag(Me) Then
			Dim effect As DragEffect = grid.DragEffect

			' Check for null dragEffect
			If effect IsNot Nothing Then
				effect.Setup(dragStrategy, DragType.Bitmap)
				effect.Display()

				Return True
			End If
		End If
		Return False
	End Function
	#End Region 'StartDragNoSelection

	#Region "StartDrag"
	Friend Function StartDrag() As Boolean
		Dim grid As UltraGrid = TryCast(Me.Column.Layout.Grid, UltraGrid)
		Dim ownerBand As UltraGridBand = Me.Band

		' if the column is disabled, don't allow drag
		If Nothing Is grid OrElse Me.IsDisabled Then
			Return False
		End If

		' get the selected object
		Dim selection As Selected = grid.Selected

		If selection Is Nothing Then
			Return False
		End If

		' This path drags the current selection, so at least one selected column is required.
		' StartDragNoSelection drags this header alone.
		If (selection.Columns Is Nothing OrElse selection.Columns.Count = 0) Then
			Return False
		End If

		Dim dragStrategy As New DragStrategyColumn(ownerBand, grid, selection)

		' call begin drag and ask if we are to continue
		If dragStrategy.BeginDrag(Me) Then
			Dim effect As DragEffect = grid.DragEffect

			' Check for null dragEffect
			If effect IsNot Nothing Then
				effect.Setup(dragStrategy, DragType.Bitmap)
				effect.Display()

				Return True
			End If
		End If
		Return False
	End Function
	#End Region 'StartDrag

	#Region "SetOrigin"
	Friend Overrides Sub SetOrigin(ByVal origin As Integer)
		MyBase.SetOrigin(origin)

		' Keeps the column's RelativeOrigin in step. Accessible navigation reads it.
		Me.Column.RelativeOrigin = origin
	End Sub
	#End Region 'SetOrigin

	#Region "AddColsToSyncColsList"

	' Overrode base's AddColsToSyncColsList method so that captions of columns
	' are synchronized when the SyncWithCurrencyMgr property is used.
	Friend Overrides Sub AddColsToSyncColsList(ByVal pSynchedBandAbove As SynchedBandAbove)

		If Nothing Is pSynchedBandAbove OrElse Me.Hidden Then
			Return
		End If

		' Get the sync position of this header's column.
		'
		Dim syncPos As Integer = Me.Band.GetSyncPosition(Me.headerColumn)

		' Loop tru the band and it's ancestors trying to get the column that is the 
		' closest to the this header's column. Stop when we have found one.
		'
		Dim syncCol As UltraGridColumn = Nothing
		Dim syncedBand As SynchedBandAbove = pSynchedBandAbove
		' Walks up the chain of synced bands and stops at the first one that has a column at
		' the same sync position, level and exclusive region. Without a match the column is
		' not linked.
		Do While syncedBand IsNot Nothing AndAlso syncCol Is Nothing

			' Note that we should only pass the exclusive scrolling region here.
			' Column headers in fixed headers should not sync up with headers in
			' the scrollable region.
			'
			syncCol = syncedBand.Band.GetColAtSyncPosition(syncPos, Me.Column.Level, Me.ExclusiveColScrollRegion)

			syncedBand = syncedBand.synchedBandAbove
		Loop

		' Insert the column to the column from linked list.
		'
		If Not syncCol Is Nothing Then
			Me.Column.InsertAfterLinkedList(syncCol)
		End If
	End Sub

	#End Region 'AddColsToSyncColsList

	#Region "GetColAtRelativeSyncPosition"
	Friend Overrides Function GetColAtRelativeSyncPosition( _
		ByVal nRelativeSyncPosition As Integer, _
		ByVal nLevel As Integer, _
		ByVal nTotalSyncPositions As Integer, _
		ByVal exclusiveRegion As ColScrollRegion) As UltraGridColumn

		' All four must match, including level and exclusive region, so fixed headers never
		' sync with scrolling ones.
		If Me.headerColumn.Hidden OrElse _
			Me.headerColumn.ColSpan - 1 <> nRelativeSyncPosition OrElse _
			Me.headerColumn.Level <> nLevel OrElse _
			Me.headerColumn.Header.ExclusiveColScrollRegion IsNot exclusiveRegion Then

			Return Nothing
		End If

		Return Me.headerColumn
	End Function
	#End Region 'GetColAtRelativeSyncPosition

	#Region "ActivationResolved"
	Friend Overrides ReadOnly Property ActivationResolved() As Activation
		Get
			Return Me.headerColumn.ActivationResolved
		End Get
	End Property
	#End Region 'ActivationResolved

	#Region "SortIndicator"
	Friend Overrides ReadOnly Property SortIndicator() As SortIndicator
		Get
			Return Me.headerColumn.SortIndicator
		End Get
	End Property
	#End Region 'SortIndicator

	#Region "SelectChangeType"
	Friend Overrides ReadOnly Property SelectChangeType() As SelectChange
		Get
			Return SelectChange.Col
		End Get
	End Property
	#End Region 'SelectChangeType

	#Region "Clone"
	' This is used to generate the snapshot for the designer surface preview.
	'
	Friend Function Clone() As ColumnHeader
		' A shallow copy: it shares the same column and attaches no property change handler.
		Return DirectCast(Me.MemberwiseClone(), ColumnHeader)
	End Function
	#End Region 'Clone

	#Region "GetObjectData"

	Private Sub ISerializable_GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
		MyBase.GetObjectData(info, context)
	End Sub

	#End Region 'GetObjectData

	#Region "Selection/SelectionStrategyDefault"
	' --------------------------------------------------------------------------------------------------------
	Friend Overrides ReadOnly Property SelectionStrategyDefault() As ISelectionStrategy
		Get
			Return DirectCast(Me.Band, ISelectionStrategyProvider).SelectionStrategyColumn
		End Get
	End Property

	Friend Overrides Sub AddToCollection(ByVal selected As Selected)
		If selected Is Nothing Then
			Throw New ArgumentNullException(Infragistics.Shared.SR.GetString("LE_ArgumentNullException_112"))
		End If

		selected.Columns.InternalAdd(Me)
	End Sub

	Friend Overrides Sub RemoveFromCollection(ByVal selected As Selected)
		selected.Columns.Remove(Me)
	End Sub

	Friend Overrides Sub SetInitialSelection(ByVal currentSelection As Selected, ByVal initialSelection As Selected)
		' Nothing is copied when the current selection has no columns collection.
		If Not currentSelection.Columns Is Nothing Then
			Dim current As ColumnHeader
			Dim enumr As ColumnHeaderEnumerator = currentSelection.Columns.GetEnumerator()

			Do While enumr.MoveNext()
				current = enumr.Current
				initialSelection.Columns.InternalAdd(current)
			Loop
		End If
	End Sub

	' Visible position of the column header within the band.
	' 
	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public ReadOnly Property VisiblePositionWithinBand() As Integer
		Get
			Dim ownerBand As UltraGridBand = Me.Band

			Dim position As Integer = -1
			' When grouped, the position is the index within the group plus the column counts
			' of every group before it in display order. For example, groups of 3 and 2
			' columns followed by this column at index 1 gives 6. A grouped display with no
			' group for this column gives -1.
			If ownerBand.GroupsDisplayed Then
				Dim columnGroup As UltraGridGroup = Me.Column.Group
				If Not columnGroup Is Nothing Then
					position = columnGroup.Columns.IndexOf(Me.Column)

					Dim i As Integer
					For i = 0 To ownerBand.OrderedGroupHeaders.Count - 1
						If ownerBand.OrderedGroupHeaders(i).Group Is Me.Column.Group Then
							Exit For
						End If

						position += ownerBand.OrderedGroupHeaders(i).Group.Columns.Count
					Next i
				End If
			Else
				position = ownerBand.OrderedColumnHeaders.IndexOf(Me.Column.Header)
			End If

			Return position
		End Get
	End Property

	Friend Overrides Sub CalcSelectionRange(ByRef newSelection As Selected, ByVal clearExistingSelection As Boolean, ByVal [select] As Boolean, ByVal initialSelection As Selected)
		' Instead of just using start and end columns, we have to examine each 
		' column in the current layout and determine if it's visibly contained
		' in the bounds and select or unselect depending.
		' 
		Dim ownerBand As UltraGridBand = Me.Band
		Dim activeRegion As ColScrollRegion = ownerBand.Layout.Grid.ActiveColScrollRegion
		Dim pivotItem As GridItemBase = activeRegion.GetPivotItem()
		Dim oColumnHeaderPivotItem As ColumnHeader = TryCast(pivotItem, ColumnHeader)

		' if the pivot item is a group header, then check to see whether the
		' group header belongs to a different group, in which case, 
		' we have to change the pivot to the first/last column of the group.
		If TypeOf pivotItem Is GroupHeader Then
			Dim pivotGroup As UltraGridGroup = DirectCast(pivotItem, GroupHeader).Group

			If pivotGroup IsNot Me.Column.Group Then
				Dim pivotColumn As UltraGridColumn

				' When the pivot is a group header of another group, the pivot becomes the
				' nearest edge of that group. If the pivot group lies further right, that is
				' its last selectable column, otherwise its first, so the range covers the
				' whole pivot group.
				If pivotGroup.Header.VisiblePosition > Me.Column.Group.Header.VisiblePosition Then
					pivotColumn = pivotGroup.Columns.LastSelectableColumn
				Else
					pivotColumn = pivotGroup.Columns.FirstSelectableColumn
				End If

				If pivotColumn IsNot Nothing Then
					oColumnHeaderPivotItem = pivotColumn.Header
				End If
			Else
				' A group header pivot in this header's own group starts the range at that
				' group's first selectable column.
				Dim pivotColumn As UltraGridColumn = pivotGroup.Columns.FirstSelectableColumn

				If pivotColumn IsNot Nothing Then
					oColumnHeaderPivotItem = pivotColumn.Header
				End If
			End If
		End If

		' if the pivot item is not a column header something wrong.
		' get out.
		If oColumnHeaderPivotItem Is Nothing Then
			Return
		End If

		If ownerBand.UseRowLayoutResolved Then
			If Not clearExistingSelection Then
				' add the currently selected rows
				Dim grid As UltraGrid = TryCast(ownerBand.Layout.Grid, UltraGrid)
				' grid.Selected is read only if it was already allocated, so computing a range
				' does not create the selection object.
				Dim selection As Selected = If(Nothing IsNot grid AndAlso grid.HasSelectedBeenAllocated, grid.Selected, Nothing)

				If selection IsNot Nothing Then
					Dim row As UltraGridRow
					Dim rowEnumerator As RowEnumerator = selection.Rows.GetEnumerator()
					Do While rowEnumerator.MoveNext()
						row = rowEnumerator.Current
						newSelection.Rows.InternalAdd(row)
					Loop

					Dim enumr As CellEnumerator = selection.Cells.GetEnumerator()
					Do While enumr.MoveNext()
						Dim cell As UltraGridCell = enumr.Current

						' all cells are selected, no matter where they are (in a 
						' fixed and/or visible area)
						newSelection.Cells.InternalAdd(cell)
					Loop
				End If

				' existing colheaders are readded to collection as they are already
				' in newSelection columns. if nothing has been newly selected, newSelection
				' columns and initialSelection columns are the same
				Dim currentColumn As ColumnHeader

				Dim headers As ColumnHeaderEnumerator = initialSelection.Columns.GetEnumerator()
				Do While headers.MoveNext()
					currentColumn = headers.Current
					newSelection.Columns.InternalAdd(currentColumn)
				Loop
			End If

			' if the pivot is this header, don't do the stuff below which checks
			' whether the column intersects with the pivot item column. In case of row
			' layout, we just need to select the column header that the mouse was clicked
			' on
			If oColumnHeaderPivotItem Is Me Then
				If Not newSelection.Columns.Contains(Me) Then
					newSelection.Columns.InternalAdd(Me)
				End If

				Return
			End If

			Dim headerBand As UltraGridBand = Me.Band
			Dim colHdrPivot As ColumnHeader = oColumnHeaderPivotItem
			Dim columnHdr As ColumnHeader = Me

			Dim colLst As HeadersCollection = headerBand.LayoutOrderedVisibleColumnHeaders
			If colLst IsNot Nothing AndAlso colLst.Contains(colHdrPivot) AndAlso colLst.Contains(columnHdr) Then
				' The selection is the smallest rectangle holding both the pivot and this
				' header. Every enabled visible header whose item rect, shrunk by one pixel on
				' each side, meets that rectangle is added, so a header that overlaps it by
				' only a border pixel is left out.
				Dim union As Rectangle = Rectangle.Union(colHdrPivot.Column.RowLayoutColumnInfo.CachedHeaderRect, columnHdr.Column.RowLayoutColumnInfo.CachedHeaderRect)

				Dim cIdx As Integer
				For cIdx = 0 To colLst.Count - 1
					Dim colHdr As ColumnHeader = DirectCast(colLst(cIdx), ColumnHeader)

					Dim col As UltraGridColumn = colHdr.Column
					Dim itemRect As Rectangle = col.RowLayoutColumnInfo.CachedItemRectHeader
					itemRect.Inflate(-1, -1)

					If Not colHdr.IsDisabled AndAlso union.IntersectsWith(itemRect) Then
						If Not newSelection.Columns.Contains(colHdr) Then
							newSelection.Columns.InternalAdd(colHdr)
						End If
					End If
				Next cIdx
			End If
		Else
			' If the column is in the exclusive scrollable region or one of the 
			' fixed regions then only add those that are visible.
			'
			Dim oHeaderColl As HeadersCollection = MyBase.GetHeadersForSelection([select], oColumnHeaderPivotItem)

			Dim i As Integer
			For i = 0 To oHeaderColl.Count - 1
				newSelection.Columns.InternalAdd(DirectCast(oHeaderColl(i), ColumnHeader))
			Next i
			' explicity set this to null to encourage GC
			'
			oHeaderColl = Nothing

			If Not clearExistingSelection Then
				' existing colheaders are readded to collection as they are already
				' in newSelection columns. if nothing has been newly selected, newSelection
				' columns and initialSelection columns are the same
				Dim currentColumn As ColumnHeader

				' determine the origin of the start-of-block and the end-of-block
				' to determine how to add existing cols

				' get first column's visible pos
				' 
				Dim firstColumnVisiblePosition As Integer = Me.Column.InternalGetVisiblePosition()

				' get last column's visible pos
				Dim lastColumnVisiblePosition As Integer = oColumnHeaderPivotItem.VisiblePosition

				Dim currentPosition As Integer

				Dim headers As ColumnHeaderEnumerator = initialSelection.Columns.GetEnumerator()
				Do While headers.MoveNext()
					currentColumn = headers.Current

					currentPosition = currentColumn.VisiblePosition

					' case 1: we clicked left of last anchor col
					If firstColumnVisiblePosition > lastColumnVisiblePosition Then
						If currentPosition < lastColumnVisiblePosition OrElse currentPosition > firstColumnVisiblePosition Then
							newSelection.Columns.InternalAdd(currentColumn)
						End If
					Else
						' case 2: we clicked right of last anchor col
						If currentPosition < firstColumnVisiblePosition OrElse currentPosition > lastColumnVisiblePosition Then
							newSelection.Columns.InternalAdd(currentColumn)
						End If
					End If
				Loop
				' also add selected rows, as shift selection is strictly implemented in 
				' terms of select ALL (unlike ctrl selection)
				'
				Dim layoutGrid As UltraGrid = TryCast(Me.Band.Layout.Grid, UltraGrid)
				If Nothing IsNot layoutGrid Then
					Dim row As UltraGridRow
					Dim rowEnumerator As RowEnumerator = layoutGrid.Selected.Rows.GetEnumerator()
					Do While rowEnumerator.MoveNext()
						row = rowEnumerator.Current
						newSelection.Rows.InternalAdd(row)
					Loop

					Dim enumr As CellEnumerator = layoutGrid.Selected.Cells.GetEnumerator()
					Do While enumr.MoveNext()
						Dim cell As UltraGridCell = enumr.Current

						' all cells are selected, no matter where they are (in a 
						' fixed and/or visible area)
						newSelection.Cells.InternalAdd(cell)
					Loop
				End If
			End If
		End If
	End Sub

	Friend Overrides Sub InternalSelect(ByVal value As Boolean)
		' No notification is raised when the state does not change.
		If Me.selectedValue = value Then
			Return
		End If

		Me.selectedValue = value

		' Set the selected flag of the group header
		If Not Me.Column.Group Is Nothing AndAlso Not Me.Column.Group.Header Is Nothing Then
			' Deselecting any column clears the group header's flag. Selecting sets it only
			' once every column in the group is selected.
			If Not value Then
				Me.Column.Group.Header.SetSelectedFlag(value)
			Else
				Dim allSelected As Boolean = True

				Dim i As Integer
				For i = 0 To Me.Column.Group.Columns.Count - 1
					If Not Me.Column.Group.Columns(i).Header.Selected Then
						allSelected = False
						Exit For
					End If
				Next i

				If allSelected Then
					Me.Column.Group.Header.SetSelectedFlag(value)
				End If
			End If
		End If

		' assign the actual notification to the header as it is the headers
		' appearance that later resolves the selected property
		'
		DirectCast(Me.Column, SubObjectBase).NotifyPropChange(PropertyIds.Selected, Nothing)

		' Cell elements cache their children, so the version is bumped to make the cells
		' redraw with the new selection state.
		Me.Column.BumpCellChildElementsCacheVersion()
	End Sub

	' implemented in accessors as all real headers are either 
	' grouped or ungrouped columns
	'
	Friend Overrides Function GetColumn() As UltraGridColumn
		Return Me.headerColumn
	End Function

	Friend Overrides ReadOnly Property DefaultVisiblePosition() As Integer
		Get
			' The default order is the column's index in its band. Without a column or band it
			' is -1.
			If Me.headerColumn Is Nothing OrElse Me.headerColumn.Band Is Nothing Then
				Return -1
			End If
			Return Me.headerColumn.Index
		End Get
	End Property

	Public Overrides Property VisiblePosition() As Integer
		Get
			' The column's internal position is used when the column has a band and that
			' position is not negative. Otherwise the stored visiblePos is used.
			If Not Me.headerColumn Is Nothing AndAlso Not Me.headerColumn.Band Is Nothing Then
				Dim serializedVisiblePos As Integer = Me.SerializedVisiblePosition

				' use the column's internal visible position if it is available
				Dim sortPostion As Integer = Me.headerColumn.InternalGetVisiblePosition()

				If sortPostion >= 0 Then
					Return sortPostion
				End If
			End If
			Return Me.visiblePos
		End Get
		Set(ByVal value As Integer)
			' Without a band the value is only stored. Otherwise the column places itself and
			' the base gets the resulting position, which may differ from value.
			If Me.headerColumn Is Nothing OrElse Me.headerColumn.Band Is Nothing Then
				Me.visiblePos = value
			Else
				Me.headerColumn.InternalSetVisiblePosition(value)
				MyBase.VisiblePosition = Me.headerColumn.InternalGetVisiblePosition()
			End If
		End Set
	End Property

	Protected Overrides Function ShouldSerializeVisiblePosition() As Boolean
		' Determine whether to serialize the header's visible position or not.
		If Not Me.headerColumn Is Nothing Then
			' We should not serialize visible positions of column headers whose columns
			' are grouped as it's taken care of in the group headers.
			If Not Me.headerColumn.Group Is Nothing OrElse Me.headerColumn.GroupId <> 0 Then
				Return False
			End If
		End If

		Dim defaultOrderPos As Integer = Me.DefaultVisiblePosition
		' With no default position (no column or band), a value is written only if a
		' serialized position exists. Otherwise it is written only when it differs from the
		' column index.
		If defaultOrderPos < 0 Then
			Return (Me.SerializedVisiblePosition >= 0)
		End If
		Return (Me.VisiblePosition <> defaultOrderPos)
	End Function

	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public Overrides ReadOnly Property SizeResolved() As System.Drawing.Size
		Get
			Dim ownerBand As UltraGridBand = Me.Band
			If ownerBand Is Nothing Then
				Return System.Drawing.Size.Empty
			End If
			If ownerBand.UseRowLayoutResolved Then
				Return Me.Column.RowLayoutColumnInfo.CachedItemRectHeader.Size
			Else
				Return New System.Drawing.Size(Me.Column.Width, Me.Height)
			End If
		End Get
	End Property 'SizeResolved
	#End Region 'Selection/SelectionStrategyDefault

	#Region "RowFilterDropDownOwner helper class"

	' ------------------------------------------------------------------------------------
	Friend Class RowFilterDropDownOwner
		Implements IValueListOwner

		''' <summary>
		''' Owner for the grid's shared filter dropdown. The header and filter collection are
		''' required. Rows is Nothing in AllRowsInBand mode.
		''' </summary>
		Private ownerHeader As ColumnHeader = Nothing
		Private columnFilters As ColumnFiltersCollection = Nothing
		Private rows As RowsCollection = Nothing

		Friend Sub New( _
			ByVal columnHeader As ColumnHeader, _
			ByVal columnFilters As ColumnFiltersCollection, _
			ByVal rows As RowsCollection)

			If Nothing Is columnHeader Then
				Throw New ArgumentNullException(Infragistics.Shared.SR.GetString("LE_ArgumentNullException_108"), Infragistics.Shared.SR.GetString("LE_ArgumentNullException_321"))
			End If

			If Nothing Is columnFilters Then
				Throw New ArgumentNullException(Infragistics.Shared.SR.GetString("LE_ArgumentNullException_110"), Infragistics.Shared.SR.GetString("LE_ArgumentNullException_322"))
			End If

			Me.columnFilters = columnFilters
			Me.ownerHeader = columnHeader
			Me.rows = rows
		End Sub

		#Region "ColumnHeader"

		Friend ReadOnly Property ColumnHeader() As Win.UltraWinGrid.ColumnHeader
			Get
				Return Me.ownerHeader
			End Get
		End Property

		#End Region 'ColumnHeader

		#Region "IValueListOwner Implementation"

		Private ReadOnly Property Control() As Control Implements IValueListOwner.Control
			Get
				Return Me.ColumnHeader.Band.Layout.Grid
			End Get
		End Property

		Private ReadOnly Property EditControl() As Control Implements IValueListOwner.EditControl
			Get
				Return Nothing
			End Get
		End Property

		Private ReadOnly Property ImageList() As ImageList Implements IValueListOwner.ImageList
			Get
				Return Me.ColumnHeader.Band.Layout.Grid.ImageList
			End Get
		End Property

		Private ReadOnly Property ValueLists() As ValueListsCollection Implements IValueListOwner.ValueLists
			Get
				Return Nothing
			End Get
		End Property

		Private Sub OnListGotFocus() Implements IValueListOwner.OnListGotFocus
		End Sub

		Private Sub ResolveValueListAppearance(ByRef appData As AppearanceData, ByVal requestedProps As AppearancePropFlags) Implements IValueListOwner.ResolveValueListAppearance
			' Strip the flags that should not be passed down when resolving the
			' value list appearance.
			'
			requestedProps = requestedProps And Not CType(&H1100L, AppearancePropFlags)

			Dim context As New ResolveAppearanceContext(GetType(UltraGridLayout), requestedProps)
			Me.ColumnHeader.Band.Layout.ResolveColors(appData, context, SystemColors.Window, SystemColors.WindowFrame, SystemColors.WindowText, False)
			Me.ColumnHeader.Band.Layout.ResolveAppearance(appData, context)
		End Sub

		Private ReadOnly Property SizeOfImages() As Size Implements IValueListOwner.SizeOfImages
			Get
				Return New Size(0, 0)
			End Get
		End Property

		Private ReadOnly Property IsDropDownList() As Boolean Implements IValueListOwner.IsDropDownList
			Get
				Return True
			End Get
		End Property

		Private Sub OnCloseUp() Implements IValueListOwner.OnCloseUp

			Dim grid As UltraGrid = TryCast(DirectCast(Me, IValueListOwner).Control, UltraGrid)

			' Give focus to grid.
			'
			If Not grid Is Nothing Then
				' Failures while focusing are ignored so the header is still repainted.
				Try
					If DisposableObject.HasSamePublicKey(grid.GetType()) Then
						Dim permission As New UIPermission(UIPermissionWindow.AllWindows)
						permission.Assert()
					End If
					grid.Focus()
				Catch
				End Try
			End If

			' Repaint the header.
			If Not Me.ColumnHeader Is Nothing Then
				Me.ColumnHeader.InvalidateItem()
			End If
		End Sub

		Private Sub OnSelectedItemChanged() Implements IValueListOwner.OnSelectedItemChanged
		End Sub

		Private Sub OnSelectionChangeCommitted() Implements IValueListOwner.OnSelectionChangeCommitted

			Dim grid As UltraGrid = TryCast(DirectCast(Me, IValueListOwner).Control, UltraGrid)

			If grid Is Nothing Then
				Return
			End If

			' We should be using the SelectedItemIndex here. If the list is dropped down,
			' the SelectedItemIndex represents the highlighted item (not necessarily the "selected" item)
			' The SelectIndex shouldn't change until the highlighted item is "selected". 
			Dim listIndex As Integer = DirectCast(grid.FilterDropDown, IValueList).SelectedItemIndex

			' An index out of range, including -1 for no selection, changes nothing.
			If listIndex < 0 OrElse listIndex >= grid.FilterDropDown.ValueListItems.Count Then
				Return
			End If

			Dim item As ValueListItem = grid.FilterDropDown.ValueListItems(listIndex)

			If Not Me.columnFilters Is Nothing Then
				Dim itemText As String = item.DisplayText
				If itemText Is Nothing Then
					' A null display text is treated as empty for the text comparisons.
					itemText = ""
				End If

				Dim currFilter As ColumnFilter = Me.columnFilters(Me.ColumnHeader.Column)
				Dim newFilter As ColumnFilter = currFilter

				' The filter is changed on a clone so the live filter is untouched until
				' BeforeRowFilterChanged is not cancelled. It is copied back below.
				newFilter = newFilter.Clone()

				Dim invokeAfterFilterChangedEvent As Boolean = True

				' Items whose value is a FilterCondition or ColumnFilter are checked first.
				' Then the display text is compared with the special texts, ignoring case
				' under the current culture, and anything else filters on equality with the
				' item's value. An ordinary value whose display text matches a special text is
				' treated as that special item.
				If TypeOf item.DataValue Is FilterCondition Then
					newFilter.ClearFilterConditions()

					newFilter.FilterConditions.Add(DirectCast(item.DataValue, FilterCondition))
				ElseIf TypeOf item.DataValue Is ColumnFilter Then
					newFilter.InitializeFrom(DirectCast(item.DataValue, ColumnFilter))
				ElseIf String.Compare(itemText, UltraGridBand.FilterAllText, True, CultureInfo.CurrentCulture) = 0 Then
					newFilter.ClearFilterConditions()
				ElseIf String.Compare(itemText, UltraGridBand.FilterBlanks, True, CultureInfo.CurrentCulture) = 0 Then
					newFilter.ClearFilterConditions()

					' A blank is DBNull, Nothing or the empty string, so these are joined with
					' Or.
					newFilter.FilterConditions.Add(FilterComparisionOperator.Equals, DBNull.Value)
					newFilter.FilterConditions.Add(FilterComparisionOperator.Equals, Nothing)
					newFilter.FilterConditions.Add(FilterComparisionOperator.Equals, "")
					newFilter.LogicalOperator = FilterLogicalOperator.Or
				ElseIf String.Compare(itemText, UltraGridBand.FilterNonBlanks, True, CultureInfo.CurrentCulture) = 0 Then
					newFilter.ClearFilterConditions()

					' A non-blank must differ from all three blank forms, so these are joined
					' with And.
					newFilter.FilterConditions.Add(FilterComparisionOperator.NotEquals, DBNull.Value)
					newFilter.FilterConditions.Add(FilterComparisionOperator.NotEquals, Nothing)
					newFilter.FilterConditions.Add(FilterComparisionOperator.NotEquals, "")
					newFilter.LogicalOperator = FilterLogicalOperator.And
				ElseIf String.Compare(itemText, UltraGridBand.FilterCustomText, True, CultureInfo.CurrentCulture) = 0 Then
					Dim dlg As CustomRowFiltersDialog = Nothing

					Try
						dlg = New CustomRowFiltersDialog(grid)
						dlg.InitializeDialog(Me.ColumnHeader.Column, newFilter, Me.rows)

						Dim args As New BeforeCustomRowFilterDialogEventArgs( _
							Me.ColumnHeader.Column, _
							If(Me.rows IsNot Nothing AndAlso RowFilterMode.AllRowsInBand <> Me.rows.Band.RowFilterModeResolved, Me.rows.TopLevelRowsCollection, Nothing), _
							dlg)
						grid.FireEvent(GridEventIds.BeforeCustomRowFilterDialog, args)
						If args.Cancel Then
							' If the dialog is cancelled in the event, no filter change events
							' fire and the filter stays as it was.
							invokeAfterFilterChangedEvent = False
						Else
							' If a handler already showed the dialog, it is not shown a second
							' time.
							If Not dlg.Visible Then
								' The dialog modifies newFilter directly.
								dlg.InternalShowDialog()
							End If
						End If
					Finally
						' The dialog is disposed whether it was shown, cancelled or threw.
						If Not dlg Is Nothing Then
							dlg.Dispose()
						End If

						dlg = Nothing
					End Try
				Else
					newFilter.ClearFilterConditions()

					newFilter.FilterConditions.Add(FilterComparisionOperator.Equals, item.DataValue)
				End If

				If invokeAfterFilterChangedEvent Then
					Dim e As New BeforeRowFilterChangedEventArgs(newFilter)
					If Not grid Is Nothing Then
						grid.FireEvent(GridEventIds.BeforeRowFilterChanged, e)
					End If

					' Check to see if row filters changed event has been cancelled.
					'
					If e.Cancel Then
						Return
					End If

					currFilter.InitializeFrom(newFilter)

					' Fire AfterRowFilterChanged event.
					'
					If grid IsNot Nothing AndAlso Me.columnFilters IsNot Nothing Then
						grid.FireEvent(GridEventIds.AfterRowFilterChanged, New AfterRowFilterChangedEventArgs(Me.ColumnHeader.Column))
					End If
				End If
			End If

			If Not grid Is Nothing Then
				Dim dropDownList As IValueList = grid.FilterDropDown
				' If the list has already closed, the close-up work of focus and repaint runs
				' here.
				If Not dropDownList Is Nothing AndAlso Not dropDownList.IsDroppedDown Then
					DirectCast(Me, IValueListOwner).OnCloseUp()
				End If
			End If

			If Not Me.ColumnHeader Is Nothing Then
				Me.ColumnHeader.InvalidateItem()
			End If

			' Regenerate the visible rows so the filtered rows are displayed.
			'
			Dim activeRowScrollRegion As RowScrollRegion = Me.ColumnHeader.Column.Layout.ActiveRowScrollRegion
			If Not activeRowScrollRegion Is Nothing AndAlso Me.ColumnHeader.Column.Layout.Rows.VisibleRowCount > 0 Then
				Dim row As UltraGridRow = activeRowScrollRegion.FirstRow ' remember the first row since the first row changes
				activeRowScrollRegion.SetDestroyVisibleRows()
				activeRowScrollRegion.RegenerateVisibleRows()
				' If filtering left the last row in view but not the first, the region scrolls
				' to the top and regenerates. If the last row then falls out of view, the
				' remembered first row is restored.
				If activeRowScrollRegion.IsLastRowVisible() AndAlso Not activeRowScrollRegion.IsFirstRowVisible() Then
					activeRowScrollRegion.FirstRow = Me.ColumnHeader.Column.Layout.Rows.GetFirstVisibleRow()
					activeRowScrollRegion.SetDestroyVisibleRows()
					activeRowScrollRegion.RegenerateVisibleRows(False)
					If Not activeRowScrollRegion.IsLastRowVisible() Then
						activeRowScrollRegion.FirstRow = row
						activeRowScrollRegion.SetDestroyVisibleRows()
					End If
				End If
			End If
		End Sub

		#End Region 'IValueListOwner Implementation
	End Class

	#End Region 'RowFilterDropDownOwner helper class
	' ------------------------------------------------------------------------------------


	Public Class ColumnHeaderAccessibleObject
		Inherits HeaderBase.HeaderAccessibleObjectBase

		Public Sub New(ByVal columnHeader As ColumnHeader, _
			ByVal parent As HeadersCollection.HeadersAccessibleObject)
			MyBase.New(columnHeader, parent)
		End Sub

		''' <summary>
		''' Sorting is offered only for a visible, enabled header whose sort indicator is not
		''' disabled and when a header click sorts.
		''' </summary>
		Private ReadOnly Property IsSortingAllowed() As Boolean
			Get
				If Me.Column.Header.Hidden OrElse _
					Me.Column.Header.IsDisabled OrElse _
					Me.Column.Header.SortIndicator = Win.UltraWinGrid.SortIndicator.Disabled Then

					Return False
				End If

				Return (Me.Column.Band.HeaderClickActionResolved = HeaderClickAction.SortSingle OrElse _
					Me.Column.Band.HeaderClickActionResolved = HeaderClickAction.SortMulti)
			End Get
		End Property

		Public Overrides ReadOnly Property DefaultAction() As String
			Get
				If Me.IsSortingAllowed Then
					Return Infragistics.Shared.SR.GetString("DefaultAction_SortColumn")
				Else
					' With no default action, screen readers are not offered a sort.
					Return Nothing
				End If
			End Get
		End Property

		Public Overloads Overrides Sub DoDefaultAction()
			If Me.IsSortingAllowed Then
				Me.Column.ClickSortIndicator()
				Me.GetMarshallingControl().Invalidate()
			End If
		End Sub

		Public Overloads Overrides Function GetChild(ByVal index As Integer) As AccessibleObject
			Return Nothing
		End Function

		Public Overloads Overrides Function GetChildCount() As Integer
			Return 0
		End Function

		Public Overrides Function GetFocused() As AccessibleObject
			Return Nothing
		End Function

		Public Overrides Function GetSelected() As AccessibleObject
			Return Nothing
		End Function


		Public Overloads Overrides Function Navigate(ByVal navdir As AccessibleNavigation) As AccessibleObject
			' Headers have no children.
			'
			Select Case navdir
				Case AccessibleNavigation.FirstChild, _
					AccessibleNavigation.LastChild
					Return Nothing
			End Select

			Dim nt As NavigateType = NavigateType.Topmost

			Select Case navdir
				Case AccessibleNavigation.Next
					' check to see if we are the last sibling in the parent collection
					' and, if so, return null
					'
					Dim index As Integer = Me.ParentInternal.Headers.IndexOf(Me.Header)

					' Next and Previous follow the order of the parent's Headers. A header not
					' found there has no siblings.
					If index < 0 OrElse index + 1 >= Me.ParentInternal.Headers.Count Then
						Return Nothing
					End If

					Return Me.ParentInternal.GetAccessibleObjectFor( _
						DirectCast(Me.ParentInternal.Headers(index + 1), HeaderBase))
				Case AccessibleNavigation.Previous
					' check to see if we are the first sibling in the parent collection
					' and, if so, return null
					'
					Dim index As Integer = Me.ParentInternal.Headers.IndexOf(Me.Header)

					If index <= 0 Then
						Return Nothing
					End If

					Return Me.ParentInternal.GetAccessibleObjectFor(DirectCast(Me.ParentInternal.Headers(index - 1), HeaderBase))
				Case AccessibleNavigation.Up, _
					AccessibleNavigation.Down
					' Find the header above or below that overlaps this header
					' the most in the horizontal direction.
					'
					Dim adjacentHeader As HeaderBase = Nothing

					If Me.Header.Band.GroupsDisplayed AndAlso Not Me.Column.Group Is Nothing Then
						Dim columnGroup As UltraGridGroup = Me.Column.Group

						Dim maxOverlap As Integer = 0
						Dim parentLeft As Integer = Me.Column.RelativeOrigin
						Dim parentRight As Integer = parentLeft + Me.Column.Group.OverallWidth

						Dim i As Integer
						For i = 0 To columnGroup.Columns.Count - 1

							Dim temp As UltraGridColumn = columnGroup.Columns(i)

							' this code is only searching for cols above or below
							'
							If (AccessibleNavigation.Up = navdir AndAlso _
								temp.Level < Me.Column.Level) OrElse _
								(AccessibleNavigation.Down = navdir AndAlso _
								temp.Level > Me.Column.Level) Then

								Dim siblingLeft As Integer = temp.RelativeOrigin
								Dim siblingRight As Integer = siblingLeft + temp.Group.OverallWidth
								Dim overlap As Integer = _
									System.Math.Min(siblingRight, parentRight) - System.Math.Max(siblingLeft, parentLeft)

								' The column on a lower level for Up, or a higher level for
								' Down, with the largest positive overlap wins. Ties keep the
								' first found.
								If overlap > maxOverlap Then
									maxOverlap = overlap
									adjacentHeader = temp.Header
								End If
							End If
						Next i

						If Not adjacentHeader Is Nothing Then
							Return Me.ParentInternal.GetAccessibleObjectFor(adjacentHeader)
						End If

						' Going up from the top of a group leads to the group header when it
						' is visible.
						If AccessibleNavigation.Up = navdir AndAlso _
							Not Me.Column.Group.Header.Hidden Then

							Return Me.ParentInternal.GetAccessibleObjectFor(Me.Column.Group.Header)
						End If

						Return Nothing
					End If

					If Me.Column.Band.UseRowLayoutResolved Then
						' ------------------------------------------------------------------------
						Dim headers As HeadersCollection = Me.Column.Band.LayoutOrderedVisibleColumnHeadersVertical
						Dim index As Integer = If(Nothing IsNot headers, headers.IndexOf(Me.Column.Header), -1)

						If AccessibleNavigation.Up = navdir AndAlso index > 0 Then
							adjacentHeader = headers(index - 1)
						End If

						If AccessibleNavigation.Down = navdir AndAlso index >= 0 AndAlso index + 1 < headers.Count Then
							adjacentHeader = headers(index + 1)
						End If

						If Nothing IsNot adjacentHeader Then
							' check to see if they overlap on the x-axis
							Dim ourColInfo As RowLayoutColumnInfo = Me.Column.RowLayoutColumnInfo
							Dim adjInfo As RowLayoutColumnInfo = adjacentHeader.Column.RowLayoutColumnInfo

							' The neighbor is kept only when the x spans overlap. For example,
							' origin 2 span 2 (2 to 4) and origin 3 span 3 (3 to 6) give
							' min(4, 6) - max(2, 3) = 1, which is greater than 0.
							Dim overlapsInXAxis As Boolean = (System.Math.Min(ourColInfo.OriginXResolved + ourColInfo.SpanXResolved, adjInfo.OriginXResolved + adjInfo.SpanXResolved) - System.Math.Max(ourColInfo.OriginXResolved, adjInfo.OriginXResolved) > 0)

							' if they don't overlap then reset the header
							If Not overlapsInXAxis Then
								adjacentHeader = Nothing
							End If
						End If
						' ------------------------------------------------------------------------
					End If

					' With no header above, Up falls back to the band header when it is
					' visible.
					If adjacentHeader Is Nothing AndAlso AccessibleNavigation.Up = navdir AndAlso _
						Not Me.Column.Band.Header.Hidden Then

						adjacentHeader = Me.Column.Band.Header
					End If

					If adjacentHeader Is Nothing Then
						Return Nothing
					End If

					Return Me.ParentInternal.GetAccessibleObjectFor(adjacentHeader)
				Case AccessibleNavigation.Right
					' At the end of a level inside a group, Right moves to the first visible
					' column at the same level in the next visible group, and Nothing if there
					' is none.
					If Me.Header.Band.GroupsDisplayed AndAlso Not Me.Column.Group Is Nothing AndAlso Me.Column.LastItemInLevel Then
						Dim nextGroup As UltraGridGroup = Me.Column.Group.GetRelatedVisibleGroup(VisibleRelation.Next)

						If Not nextGroup Is Nothing Then
							Dim i As Integer
							For i = 0 To nextGroup.Columns.Count - 1
								Dim groupColumn As UltraGridColumn = nextGroup.Columns(i)

								If Not groupColumn.Header.Hidden AndAlso _
									groupColumn.Level = Me.Column.Level Then
									Return Me.ParentInternal.GetAccessibleObjectFor(groupColumn.Header)
								End If
							Next i
						End If

						Return Nothing
					End If

					nt = NavigateType.Next
				Case AccessibleNavigation.Left
					' At the start of a level, Left moves to the last visible item at the same
					' level in the previous visible group.
					If Me.Header.Band.GroupsDisplayed AndAlso Not Me.Column.Group Is Nothing AndAlso Me.Column.FirstItemInLevel Then
						Dim previousGroup As UltraGridGroup = Me.Column.Group.GetRelatedVisibleGroup(VisibleRelation.Previous)

						If Not previousGroup Is Nothing Then
							Dim i As Integer
							For i = 0 To previousGroup.Columns.Count - 1
								Dim groupColumn As UltraGridColumn = previousGroup.Columns(i)

								' If the preceding column is hidden, return the
								' first visible column before it starting with one
								' that is at the same level. That is why the
								' LastItemInLevel condition is checked below.
								'
								If Not groupColumn.Header.Hidden AndAlso groupColumn.LastItemInLevel AndAlso groupColumn.Level = Me.Column.Level Then
									Return Me.ParentInternal.GetAccessibleObjectFor(groupColumn.Header)
								End If
							Next i
						End If

						Return Nothing
					End If

					nt = NavigateType.Prev
			End Select

			Dim ao As AccessibleObject = Nothing

			If nt <> NavigateType.Topmost Then

				' remember the next visible col.
				Dim nextCol As UltraGridColumn = Me.Column.Band.GetRelatedVisibleCol(Me.Column, nt, True)

				' if we aren't going to move, just return nothing.
				If nextCol Is Me.Column Then
					Return Nothing
				End If

				ao = Me.ParentInternal.GetAccessibleObjectFor(nextCol.Header)

				' The side check is skipped when either bounds are empty.
				If Not ao Is Nothing AndAlso Not Me.Bounds.IsEmpty AndAlso Not ao.Bounds.IsEmpty Then

					' If the resulting accessible object right edge is to the right of this
					' object's left edge, then return null.
					'
					If navdir = AccessibleNavigation.Left AndAlso ao.Bounds.Right > Me.Bounds.Left Then
						ao = Nothing
					End If

					' If the resulting accessible object left edge is to the left of this
					' object's right edge, then return null.
					'
					If navdir = AccessibleNavigation.Right AndAlso ao IsNot Nothing AndAlso ao.Bounds.Left < Me.Bounds.Right Then
						ao = Nothing
					End If
				End If
			End If

			Return ao
		End Function

		Public Overrides ReadOnly Property Role() As AccessibleRole
			Get
				Return AccessibleRole.ColumnHeader
			End Get
		End Property

		Public ReadOnly Property Column() As UltraGridColumn
			Get
				Return DirectCast(Me.Header, ColumnHeader).Column
			End Get
		End Property
	End Class 'ColumnHeaderAccessibleObject
End Class 'ColumnHeader
