' Part of the grid band class that orders its column and group headers and walks across them: it
' finds the first, last, next, previous, above or below visible column, and moves a column to a
' new visible position. It also maps columns to and from synchronized positions across bands for
' synchronized column sizing, and keeps row height version counters. It manages the lazily created
' sorted columns collection and writes the band's state for ISerializable. Most lookups walk
' OrderedHeaders or the row layout header lists. They consider only unhidden headers in the
' matching exclusive column scroll region, and a group header hands the search to its own columns.
' GetSyncPosition and GetColAtSyncPosition are inverses over the same running total of per-header
' position counts.
#Region "Using directives"
Imports System.ComponentModel
Imports Infragistics.Shared

#End Region

Partial Public Class UltraGridBand
	Inherits Infragistics.Shared.KeyedSubObjectBase
	Implements ISelectionStrategyProvider, System.Runtime.Serialization.ISerializable


#Region "Private Vars"

	''' <summary>
	''' Read-and-reset flag read through IsRowHeightDirty.
	''' </summary>
	Private _isRowHeightDirty As Boolean
	''' <summary>
	''' Counter raised on every bump; MajorRowHeightVersion is copied from it.
	''' </summary>
	Private _synchronizedRowHeightVersion As Int32
	''' <summary>
	''' Matches the synchronized version right after a major bump, so the two are equal until the
	''' synchronized counter moves on by itself.
	''' </summary>
	Private _majorRowHeightVersion As Int32

#End Region


#Region "MajorRowHeightVersion"

	' The synchronized row height version is bumped on every row height change,
	' the major row height version only when a change to the band affects the
	' row heights.
	'
	Friend ReadOnly Property SynchronizedRowHeightVersion() As Int32
		Get
			Return Me._synchronizedRowHeightVersion
		End Get
	End Property

	Friend ReadOnly Property MajorRowHeightVersion() As Int32
		Get
			Return Me._majorRowHeightVersion
		End Get
	End Property


	''' <summary>
	''' Raises the synchronized counter and copies it into the major one, so both are equal
	''' afterward; for example 5 and 3 become 6 and 6. The layout's grand verify version is then
	''' bumped too, so the change also shows at the layout level.
	''' </summary>
	Friend Sub BumpMajorRowHeightVersion()
		Me._synchronizedRowHeightVersion += 1
		Me._majorRowHeightVersion = Me._synchronizedRowHeightVersion

		Me.Layout.BumpGrandVerifyVersion()
	End Sub


	''' <summary>
	''' Reading the property clears the flag, so two reads in a row after it was set return True and
	''' then False; callers must act on the first True they see.
	''' </summary>
	Friend ReadOnly Property IsRowHeightDirty() As Boolean
		Get
			If Me._isRowHeightDirty Then
				Me._isRowHeightDirty = False
				Return True
			End If

			Return False
		End Get
	End Property
#End Region

	''' <summary>
	''' Returns the column keyed by ScrollTipField when that key is set and finds a column;
	''' otherwise it returns the first non-hidden column in Columns collection order, not in visible
	''' order. Returns Nothing when there are no columns or every column is hidden.
	''' </summary>
	Friend ReadOnly Property ScrollTipCol() As UltraGridColumn
		Get
			' return early if there are no columns
			'
			If Me._columns Is Nothing OrElse _
				Me._columns.Count < 1 Then
				Return Nothing
			End If

			' first try to get the column by the key
			'
			Dim sortCol As UltraGridColumn = If(Me.ScrollTipField IsNot Nothing AndAlso Me.ScrollTipField.Length > 0, Me.Columns(Me.ScrollTipField), Nothing)

			' if it wasn't found find the first visible col
			'
			If sortCol Is Nothing Then

				Dim i As Int32
				For i = 0 To Columns.Count - 1

					Dim col As UltraGridColumn = Me.Columns(i)

					' return the first visible column
					'
					If col.Hidden = False Then
						sortCol = col
						Exit For
					End If
				Next i
			End If

			' return the sort col
			'
			Return sortCol
		End Get
	End Property

#Region "Misc Properties"

	''' <summary>
	''' Computes a column's synchronized position by adding up GetTotalColSyncPositions for each
	''' earlier unhidden header in the column's exclusive scroll region, then adding the column's
	''' position relative to its own header. For example, earlier headers with 2 and 1 positions and
	''' a relative position of 0 give 3. Returns -1 for a column of another band, when the matching
	''' header reports a negative relative position, or when no header matches.
	''' </summary>
	Friend Function GetSyncPosition(ByVal column As UltraGridColumn) As Int32

		If column.Band IsNot Me Then
			Return -1
		End If

		Dim syncPosition As Int32 = 0

		Dim group As UltraGridGroup = column.Group

		Dim exclusiveColScrollRegion As Infragistics.Win.UltraWinGrid.ColScrollRegion = column.Header.ExclusiveColScrollRegion

		' Use OrderedHeaders collection as the banded header appearance order should also
		' be used here.
		'
		Dim ordered As HeadersCollection = Me.OrderedHeaders

		Dim i As Int32
		For i = 0 To ordered.Count - 1

			Dim hdr As HeaderBase = ordered(i)

			If hdr.Hidden = False AndAlso hdr.ExclusiveColScrollRegion Is exclusiveColScrollRegion Then

				' A grouped column is matched through its group's header, not its own column
				' header.
				If hdr.IsGroup Then
					If group Is hdr.Group Then
						Dim relativeSyncPos As Int32 = hdr.GetRelativeColSyncPosition(column)

						If relativeSyncPos >= 0 Then
							Return syncPosition + relativeSyncPos
						End If

						Return -1

					End If
				ElseIf (column.Header Is hdr) Then
					Dim relativeSyncPos As Int32 = hdr.GetRelativeColSyncPosition(column)

					If relativeSyncPos >= 0 Then
						Return syncPosition + relativeSyncPos
					End If

					Return -1
				End If

				syncPosition += hdr.GetTotalColSyncPositions(exclusiveColScrollRegion)
			End If
		Next i

		' shouldn't get here
		'
		Return -1
	End Function

	''' <summary>
	''' Exposes the running total built up by AdjustWidthDuringColSynch.
	''' </summary>
	Friend ReadOnly Property OriginAdjustmentDuringColSynch() As Int32
		Get
			Return Me.synchronizationAdjustment
		End Get
	End Property

	''' <summary>
	''' Adjustments add up; nothing here resets the total.
	''' </summary>
	Friend Sub AdjustWidthDuringColSynch(ByVal adjustment As Int32)
		Me.synchronizationAdjustment += adjustment
	End Sub

	''' <summary>
	''' Only Disabled or ActivateOnly can come back from here, whatever the band's other settings
	''' are.
	''' </summary>
	Friend ReadOnly Property ActivationResolved() As Activation

		Get
			' return disabled if this band's header is missing or disabled
			'
			If Me._header Is Nothing OrElse Me._header.Enabled = False Then
				Return Activation.Disabled
			End If

			' band headers are always just 'activateonly'
			Return Activation.ActivateOnly
		End Get
	End Property

#Region "IsRowSizingFixed"
	' Indicates whether the resolved row sizing is either fixed or autofixed.
	' 
	Friend ReadOnly Property IsRowSizingFixed() As Boolean
		Get
			Dim sizing As RowSizing = Me.RowSizingResolved

			Return sizing = RowSizing.Fixed OrElse _
				sizing = RowSizing.AutoFixed
		End Get
	End Property
#End Region

	''' <summary>
	''' Returns the column header's index in the ordered column headers, or -1 if it is not there.
	''' Throws ArgumentException when the column belongs to another band.
	''' </summary>
	Friend Function GetVisiblePosition(ByVal column As UltraGridColumn) As Int32

		If column.Band IsNot Me Then
			Throw New ArgumentException(Infragistics.Shared.SR.GetString("LE_ArgumentException_14"))
		End If

		For i As Integer = 0 To Me.OrderedColumnHeaders.Count - 1
			If Me.orderedColumns(i) Is column.Header Then
				Return i
			End If
		Next

		Return -1
	End Function

	''' <summary>
	''' Moves the column's header within the ordered column headers and sets changed to True once
	''' the move is done. A position outside 0 to count - 1 is clamped to the last slot; for
	''' example, with 5 headers a newPos of 9 becomes 4. The early return compares the unclamped
	''' value, so an out-of-range position still goes through the remove and insert even when the
	''' column is already last.
	''' </summary>
	Friend Sub SetVisiblePosition(ByVal column As UltraGridColumn, _
									ByVal newPos As Int32, _
									ByRef changed As Boolean)


		changed = False

		Dim index As Int32 = Me.GetVisiblePosition(column)

		' Nothing to do if the column is already at the new position.
		If newPos = index Then
			Return
		End If

		Dim ordColCnt As Int32 = Me.OrderedColumnHeaders.Count

		' An out of range position moves the column to the end.
		If newPos < 0 OrElse newPos >= ordColCnt Then
			newPos = ordColCnt - 1
		End If
		' The header is removed first, so inserting at count - 1 of the original count appends it
		' at the end of the shortened list.
		orderedColumns.InternalRemove(column.Header)

		Try

			orderedColumns.InternalInsert(newPos, column.Header)

		Catch e As Exception
			' Any failure from the insert is rethrown as a plain Exception that carries the
			' original message.
			Throw New Exception(Infragistics.Shared.SR.GetString("LER_Exception_325", e.Message))
		End Try


		' Make sure any fixed headers stay in front of the non-fixed ones.
		Me.EnsureFixedHeadersBeforeNonFixed()

		' Since the actual visible position changed we need to reposition the columns
		' to set the expected visible position
		'
		Me.SetVisiblePositionsToActual()

		changed = True
	End Sub

	''' <summary>
	''' Uses the row layout's visible header order when row layout is on, otherwise OrderedHeaders.
	''' With no scroll region, every unhidden header is considered. With a region that has no
	''' exclusive items, only headers with no exclusive region match. A group header gives its own
	''' first visible column, and a disabled column header is skipped unless includeNonActivateable
	''' is set, so the search goes on to the next header.
	''' </summary>
	Public Function GetFirstVisibleCol(ByVal csr As ColScrollRegion, ByVal includeNonActivateable As Boolean) As UltraGridColumn

		' Row layouts use the layout ordered visible headers.
		'
		Dim headers As HeadersCollection = If(Me.UseRowLayoutResolved, Me.LayoutOrderedVisibleColumnHeaders, Me.OrderedHeaders)

		If headers Is Nothing Then
			Return Nothing
		End If

		Dim col As UltraGridColumn = Nothing

		Dim exclusiveColScrollRegion As ColScrollRegion = If((csr IsNot Nothing AndAlso csr.HasExclusiveItems), csr.ExclusiveColScrollRegion, Nothing)

		Dim i As Int32
		For i = 0 To headers.Count - 1

			Dim hdr As HeaderBase = headers(i)

			If hdr.Hidden = False AndAlso (csr Is Nothing OrElse _
				hdr.ExclusiveColScrollRegion Is exclusiveColScrollRegion) Then
				If hdr.IsGroup Then
					col = hdr.GetFirstVisibleCol(includeNonActivateable)
				ElseIf includeNonActivateable OrElse hdr.IsDisabled = False Then
					col = hdr.Column
				Else
					col = Nothing
				End If

				If Not col Is Nothing Then
					Exit For
				End If
			End If
		Next i

		Return col
	End Function

	''' <summary>
	''' Anything other than First, Last or Previous, not only Next, maps to NavigateType.Next.
	''' </summary>
	Friend Shared Function MapToNavigateType(ByVal relation As VisibleRelation) As NavigateType
		Select Case relation
			Case VisibleRelation.First
				Return NavigateType.First
			Case VisibleRelation.Last
				Return NavigateType.Last
			Case VisibleRelation.Previous
				Return NavigateType.Prev
			Case Else ' VisibleRelation.Next
				Return NavigateType.Next
		End Select
	End Function


	' GetRelatedVisibleCol returns a visible column related to the argument column.
	' The navType specifies how to relate the returned column to the argument column.
	'
	Friend Function GetRelatedVisibleCol(ByVal column As UltraGridColumn, _
		ByVal navType As NavigateType, _
		ByVal includeNonActivateable As Boolean) As UltraGridColumn

		Dim headers As HeadersCollection = If(Me.UseRowLayoutResolved, Me.LayoutOrderedVisibleColumnHeaders, Me.OrderedHeaders)

		If headers Is Nothing Then
			Return Nothing
		End If

		Dim ordered As HeadersCollection = headers

		' the column's group
		Dim colGroup As UltraGridGroup = If(column Is Nothing, Nothing, column.Group)

		' the return column
		Dim returnCol As UltraGridColumn = Nothing

		Dim matchExclusiveColScrollRegion As ColScrollRegion = If(column Is Nothing, Nothing, column.Header.ExclusiveColScrollRegion)

		Dim colFound As Boolean = False

		' Above, Below, Topmost and Bottommost are vertical moves and need the argument column;
		' the other types are handled by the horizontal header walk below.
		Dim aboveOrBelow As Boolean = NavigateType.Above = navType OrElse NavigateType.Below = navType OrElse NavigateType.Topmost = navType OrElse NavigateType.Bottommost = navType

		If aboveOrBelow Then

			' we need a col in order to navigate above or below it
			If column Is Nothing Then
				Throw New ArgumentNullException(Infragistics.Shared.SR.GetString("LE_ArgumentNullException_149"), Infragistics.Shared.SR.GetString("LE_ArgumentNullException_304"))
			End If

			' if the column has a group, let the group header find the column
			If colGroup IsNot Nothing Then
				Return colGroup.Header.GetRelatedVisibleCol(column, navType, includeNonActivateable)
			End If

			' In row layout, vertical moves use the vertically ordered header list. Above and
			' Below step one index and return Nothing at either end. Topmost and Bottommost step
			' from the column's own index while the OriginYResolved comparison with the argument
			' column holds.
			If Me.UseRowLayoutResolved Then
				ordered = Me.LayoutOrderedVisibleColumnHeadersVertical

				If Nothing Is ordered OrElse 0 >= ordered.Count Then
					Return Nothing
				End If

				Dim pos As Int32 = ordered.IndexOf(column.Header)

				If pos < 0 Then
					Return Nothing
				End If

				Select Case navType
					Case NavigateType.Above
						If pos <= 0 Then
							Return Nothing
						End If

						Return ordered(pos - 1).Column
					Case NavigateType.Below
						If 1 + pos >= ordered.Count Then
							Return Nothing
						End If

						Return ordered(1 + pos).Column
					Case NavigateType.Topmost
						Do While pos > 0 AndAlso ordered(pos).Column.RowLayoutColumnInfo.OriginYResolved < column.RowLayoutColumnInfo.OriginYResolved
							pos -= 1
						Loop

						Return ordered(pos).Column
					Case NavigateType.Bottommost
						Do While pos < ordered.Count AndAlso ordered(pos).Column.RowLayoutColumnInfo.OriginYResolved > column.RowLayoutColumnInfo.OriginYResolved
							pos += 1
						Loop

						Return ordered(pos).Column
				End Select
			End If

			' Outside row layout, an ungrouped column's own header answers vertical moves.
			Return column.Header.GetRelatedVisibleCol(column, navType, includeNonActivateable)
		End If

		' Horizontal walk over unhidden headers in the argument column's exclusive region; with no
		' column, only headers without an exclusive region are considered.
		Dim i As Int32
		For i = 0 To ordered.Count - 1

			Dim hdr As HeaderBase = ordered(i)

			If hdr.Hidden = False AndAlso hdr.ExclusiveColScrollRegion Is matchExclusiveColScrollRegion Then

				' First returns the first header that yields a visible column. Next sets colFound
				' at the argument's header, tries the next column within that header, and
				' otherwise takes the first column of a later header.
				If NavigateType.First = navType Then
					' if we are doing first, then get the first
					' visible col in the band regardless of the argument
					'
					returnCol = hdr.GetFirstVisibleCol(includeNonActivateable)

					If returnCol IsNot Nothing Then
						Exit For
					End If
				ElseIf NavigateType.Next = navType AndAlso colFound Then
					' the argument column was found in an earlier header
					'
					returnCol = hdr.GetFirstVisibleCol(includeNonActivateable)

					If returnCol IsNot Nothing Then
						Exit For
					End If
				End If

				' if the current header is the argument header
				'
				If (colGroup IsNot Nothing AndAlso colGroup Is hdr.Group) OrElse column Is hdr.Column Then
					colFound = True

					If NavigateType.Next = navType Then
						returnCol = hdr.GetNextVisibleCol(column, includeNonActivateable)

						If returnCol IsNot Nothing Then
							Exit For
						End If
					ElseIf NavigateType.Prev = navType Then
						' For Prev, returnCol still holds the last column of the earlier headers,
						' so it is kept when the argument is already first within its header. For
						' example, headers A[a1, a2] and B[b1] give a2 as the column before b1.
						Dim prevCol As UltraGridColumn = hdr.GetPrevVisibleCol(column, includeNonActivateable)

						If prevCol IsNot Nothing Then
							returnCol = prevCol
						End If

						Exit For
					End If
				End If

				' remember the last visible col
				'
				If NavigateType.Last = navType OrElse NavigateType.Prev = navType Then
					Dim lastCol As UltraGridColumn = hdr.GetLastVisibleCol(includeNonActivateable)

					If lastCol IsNot Nothing Then
						returnCol = lastCol
					End If
				End If
			End If
		Next i

		Return returnCol
	End Function


	''' <summary>
	''' Mirror of GetFirstVisibleCol: walks the same header list backward and applies the same
	''' region, group and disabled rules.
	''' </summary>
	Friend Function GetLastVisibleCol(ByVal csr As ColScrollRegion, ByVal includeNonActivateable As Boolean) As UltraGridColumn

		Dim headers As HeadersCollection = If(Me.UseRowLayoutResolved, Me.LayoutOrderedVisibleColumnHeaders, Me.OrderedHeaders)
		If headers Is Nothing Then
			Return Nothing
		End If

		Dim col As UltraGridColumn = Nothing

		Dim exclusiveColScrollRegion As ColScrollRegion = If((csr IsNot Nothing AndAlso csr.HasExclusiveItems), csr.ExclusiveColScrollRegion, Nothing)

		Dim i As Int32
		For i = headers.Count - 1 To 0 Step -1

			Dim hdr As HeaderBase = headers(i)

			If hdr.Hidden = False AndAlso (csr Is Nothing OrElse _
				hdr.ExclusiveColScrollRegion Is exclusiveColScrollRegion) Then
				If hdr.IsGroup Then
					col = hdr.GetLastVisibleCol(includeNonActivateable)
				ElseIf includeNonActivateable OrElse hdr.IsDisabled = False Then
					col = hdr.Column
				Else
					col = Nothing
				End If

				If Not col Is Nothing Then
					Exit For
				End If
			End If
		Next i

		Return col

	End Function


	''' <summary>
	''' Walks OrderedHeaders from the end, and each group's columns from the end, and returns the
	''' first unhidden header whose cell is shown in the card for the row. For a group, that is the
	''' column's header, not the group header. Returns Nothing if no cell qualifies.
	''' </summary>
	Friend Function GetLastDisplayableCardLabel(ByVal row As UltraGridRow) As HeaderBase

		Dim thisHeader As HeaderBase = Nothing
		Dim col As UltraGridColumn = Nothing

		For i As Int32 = OrderedHeaders.Count - 1 To 0 Step -1

			thisHeader = OrderedHeaders(i)

			' skip null and hidden headers
			'
			If thisHeader IsNot Nothing AndAlso thisHeader.Hidden = False Then

				If thisHeader.IsGroup Then

					Dim columns As GroupColumnsCollection = thisHeader.Group.Columns

					If columns IsNot Nothing Then

						For j As Int32 = columns.Count - 1 To 0 Step -1

							col = columns(j)

							If col.Header.Hidden = False AndAlso col.ShouldCellValueBeDisplayedInCard(row) = True Then
								Return col.Header
							End If

						Next

					End If

				ElseIf thisHeader.Column.ShouldCellValueBeDisplayedInCard(row) = True Then
					Return thisHeader

				End If

			End If

		Next 'i

		Return Nothing
	End Function ' GetLastDisplayableCardLabel

	''' <summary>
	''' A binding list takes precedence and is read-only when it disallows edits. With neither a
	''' binding list nor a list, the band counts as read-only.
	''' </summary>
	Friend ReadOnly Property IsReadOnly() As Boolean
		Get
			If Me.BindingList IsNot Nothing Then
				Return Not Me.BindingList.AllowEdit
			ElseIf Me.List Is Nothing Then
				Return True
			Else
				Return Me.List.IsReadOnly
			End If
		End Get
	End Property

	''' <summary>
	''' Adds this band's columns to the synchronized list chain and then passes the chain to the
	''' next visible band, which recurses in the same way. Card view and auto-fit columns stop the
	''' chain at this band. Columns are added only when column sizing is Synchronized and groups are
	''' not displayed.
	''' </summary>
	Friend Sub BuildSynchronizedColLists(ByVal pSynchedBandAbove As SynchedBandAbove)
		If Me.CardView OrElse Me._layout.AutoFitColumns Then
			Return
		End If

		Dim vs As ViewStyleBase = Me._layout.ViewStyleImpl

		Dim synchedColSizing As Boolean = Me.AllowColSizingResolved = Infragistics.Win.UltraWinGrid.AllowColSizing.Synchronized AndAlso Me.GroupsDisplayed = False

		Dim isSynchronized As Boolean = synchedColSizing

		Dim i As Int32

		If Not Me.OrderedHeaders Is Nothing AndAlso synchedColSizing Then

			For i = 0 To Me.OrderedHeaders.Count - 1
				Dim hdr As HeaderBase = Me.OrderedHeaders(i)

				If Not hdr.Hidden Then
					hdr.AddColsToSyncColsList(pSynchedBandAbove)
				End If

			Next i
		End If


		' Builds the band visiting order. With multi-row tiers, an insertion sort orders bands by
		' hierarchical level and then index; for example, bands 0 (level 0), 1 (level 1) and 2
		' (level 0) give 0, 2, 1. Otherwise layout order is kept.
		Dim bandsAtThisHierLevel As New ArrayList(Me.Layout.Bands.Count)

		For i = 0 To Me.Layout.Bands.Count - 1

			If vs.HasMultiRowTiers Then

				' Keep the bands ordered by their hierarchical level and, within
				' a level, by their index.
				' 
				Dim thisBandLevel As Int32 = Me.Layout.Bands(i).HierarchicalLevel

				Dim idx As Int32 = 0

				For idx = 0 To bandsAtThisHierLevel.Count - 1

					Dim compareBand As UltraGridBand = DirectCast(bandsAtThisHierLevel(idx), UltraGridBand)

					If compareBand.HierarchicalLevel > thisBandLevel OrElse _
						compareBand.HierarchicalLevel = thisBandLevel AndAlso compareBand.Index > i Then
						Exit For
					End If
				Next idx

				bandsAtThisHierLevel.Insert(idx, Me.Layout.Bands(i))
			Else
				bandsAtThisHierLevel.Add(Me.Layout.Bands(i))
			End If
		Next i


		' Only the first visible band after this one in that order is handed the chain, and the
		' method returns right after, so each call extends the chain by one band.
		If vs.IsMultiBandDisplay AndAlso Not Me.Layout.Bands Is Nothing Then

			Dim thisOneFound As Boolean = False

			' Wraps this band over the incoming chain so that later bands line up under this
			' band's positions when it is synchronized.
			Dim localSynchedBandAbove As New SynchedBandAbove(Me, pSynchedBandAbove)

			For bandIndex As Int32 = 0 To bandsAtThisHierLevel.Count - 1

				Dim band As UltraGridBand = DirectCast(bandsAtThisHierLevel(bandIndex), UltraGridBand)

				If band.HiddenResolved = False Then

					' once we found this band, the next visible band in the list
					' builds its synchronized column lists.
					'
					If thisOneFound = False Then
						thisOneFound = (Me Is band)
					Else
						If vs.HasMultiRowTiers Then

							' Only a sibling band continues from this band's positions.
							' 
							If band.ParentBand Is Me.ParentBand Then
								band.BuildSynchronizedColLists(If(isSynchronized, localSynchedBandAbove, pSynchedBandAbove))
								Return
							End If

							band.BuildSynchronizedColLists(Nothing)
							Return
						Else

							band.BuildSynchronizedColLists(If(isSynchronized, localSynchedBandAbove, pSynchedBandAbove))
							Return
						End If
					End If
				End If
			Next bandIndex
		End If
	End Sub


	''' <summary>
	''' Inverse of GetSyncPosition. It adds up each matching header's position count until the total
	''' passes nSyncPosition, then asks that header for the column at the remaining offset. For
	''' example, counts 2, 1 and 3 with position 4 give offset 1 in the third header. Headers with a
	''' zero count are passed over, and a position past the total returns Nothing.
	''' </summary>
	Friend Function GetColAtSyncPosition(ByVal nSyncPosition As Int32, ByVal nLevel As Int32, ByVal exclusiveRegion As ColScrollRegion) As UltraGridColumn

		Dim retCol As UltraGridColumn = Nothing

		Dim runningPos As Int32 = 0
		Dim posRange As Int32 = 0

		' Use OrderedHeaders collection as the banded header appearance order should also
		' be used here.
		'
		Dim ordered As HeadersCollection = Me.OrderedHeaders

		Dim i As Int32
		For i = 0 To ordered.Count - 1

			Dim hdr As HeaderBase = ordered(i)

			If hdr.Hidden = False AndAlso hdr.ExclusiveColScrollRegion Is exclusiveRegion Then

				posRange = hdr.GetTotalColSyncPositions(exclusiveRegion)

				' if this ranges includes the requested nPosition
				' then return the column that matches that position
				'
				If posRange > 0 AndAlso posRange + runningPos > nSyncPosition Then
					Return hdr.GetColAtRelativeSyncPosition(nSyncPosition - runningPos, nLevel, posRange, exclusiveRegion)
				End If

				' keep track of the range that we have checked so far
				'
				runningPos += posRange

			End If
		Next i

		Return retCol
	End Function

	''' <summary>
	''' Takes the group-by flag from the column itself; the overload below lets the caller choose
	''' it.
	''' </summary>
	Friend Sub SetSortedColumn(ByVal column As UltraGridColumn, ByVal sortIndicator As SortIndicator, ByVal clearExisting As Boolean)
		Me.SortedColumns.SetSortedColumn(column, sortIndicator, column.IsGroupByColumn, clearExisting, True)
	End Sub



	''' <summary>
	''' True only in the OutlookGroupBy band view style, and it checks only the first sorted column;
	''' it never creates the collection.
	''' </summary>
	Friend ReadOnly Property HasGroupBySortColumns() As Boolean
		Get
			If ViewStyleBand.OutlookGroupBy <> Me.Layout.ViewStyleBand Then
				Return False
			End If

			If _sortedColumns Is Nothing OrElse _sortedColumns.Count <= 0 Then
				Return False
			End If

			Return _sortedColumns(0).IsGroupByColumn
		End Get
	End Property


	Friend Sub SetSortedColumn(ByVal column As UltraGridColumn, ByVal sortIndicator As SortIndicator, ByVal isGroupBy As Boolean, ByVal clearExisting As Boolean)
		Me.SortedColumns.SetSortedColumn(column, sortIndicator, isGroupBy, clearExisting, True)
	End Sub

	''' <summary>
	''' Rebuilds the ordered column headers from the given list. It adds each entry's column's own
	''' Header, not the entry object itself, then raises a VisiblePosition change for each column.
	''' </summary>
	Friend Sub SetOrderedCols(ByVal newOrderedColHeaders As ArrayList, ByVal movedHeaderClones() As HeaderBase)

		Me.OrderedColumnHeaders.InternalClear()


		Dim i As Int32
		Dim count As Int32 = newOrderedColHeaders.Count
		For i = 0 To count - 1
			orderedColumns.InternalAdd(CType(newOrderedColHeaders(i), ColumnHeader).Column.Header)
		Next i

		For i = 0 To OrderedColumnHeaders.Count - 1
			Dim col As UltraGridColumn = OrderedColumnHeaders(i).Column
			col.NotifyPropChange(PropertyIds.VisiblePosition)
		Next

		' Make sure any fixed headers are in front of the first non-fixed one.
		'
		If Me.UseFixedHeaders AndAlso movedHeaderClones IsNot Nothing Then
			Me.OnHeadersDropped(movedHeaderClones)
		Else
			' Since the actual visible position changed we need to reposition the columns
			' to set the expected visible position
			'
			Me.SetVisiblePositionsToActual()
		End If


	End Sub


	''' <summary>
	''' Group counterpart of SetOrderedCols, with the same fixed-header branching; it returns True
	''' in every case.
	''' </summary>
	Friend Function SetOrderedGroups(ByVal newOrderedGroupsHeaders As ArrayList, ByVal movedHeaderClones() As HeaderBase) As Boolean

		Me.OrderedGroupHeaders.InternalClear()


		Dim i As Int32
		Dim count As Int32 = newOrderedGroupsHeaders.Count
		For i = 0 To count - 1
			orderedGroups.InternalAdd(CType(newOrderedGroupsHeaders(i), GroupHeader).Group.Header)
		Next i


		For i = 0 To Me.OrderedGroupHeaders.Count - 1
			Dim hdr As HeaderBase = OrderedGroupHeaders(i)
			hdr.NotifyPropChange(PropertyIds.VisiblePosition)
		Next

		' Make sure any fixed headers are in front of the first non-fixed one.
		'
		If Me.UseFixedHeaders AndAlso movedHeaderClones IsNot Nothing Then
			Me.OnHeadersDropped(movedHeaderClones)
		Else
			' Since the actual visible position changed we need to reposition the columns
			' to set the expected visible position
			'
			Me.SetVisiblePositionsToActual()
		End If

		Return True

	End Function

#Region "SortedColumns"


	' The sorted columns collection is always recreated if it doesn't exist.
	'
	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public ReadOnly Property SortedColumns() As SortedColumnsCollection
		Get
			' Created on first access, so callers that must not create it use HasSortedColumns,
			' IsSortedColumnsCollectionCreated or InternalSortedColumns instead.
			If _sortedColumns Is Nothing Then
				_sortedColumns = New SortedColumnsCollection(Me)
			End If

			Return _sortedColumns
		End Get
	End Property

	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public ReadOnly Property HasSortedColumns() As Boolean
		Get
			Return (_sortedColumns IsNot Nothing) AndAlso (_sortedColumns.Count > 0)
		End Get
	End Property

	''' <summary>
	''' Empties the existing collection but keeps the instance; does nothing if it was never
	''' created.
	''' </summary>
	Public Sub ResetSortedColumns()
		If _sortedColumns IsNot Nothing Then
			_sortedColumns.InternalClear()
		End If
	End Sub
#End Region

	Friend ReadOnly Property IsSortedColumnsCollectionCreated() As Boolean
		Get
			Return Not (Nothing Is _sortedColumns)
		End Get
	End Property


	''' <summary>
	''' Can return Nothing, unlike SortedColumns.
	''' </summary>
	Friend ReadOnly Property InternalSortedColumns() As SortedColumnsCollection
		Get
			Return _sortedColumns
		End Get
	End Property

#End Region

#Region "ISerializable Implementation"

	''' <summary>
	''' Writes each property only when its ShouldSerialize check passes. Key and the tag are always
	''' written.
	''' </summary>
	Private Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData

		Debug.Assert(TypeOf (context.Context) Is PropertyCategories OrElse Nothing Is context.Context, "Context should be a PropertyCategories instance!")
		' A context that is not a PropertyCategories becomes -1, with all bits set, so the
		' category tests on groups and sorted columns below pass.
		Dim categories As PropertyCategories = If(TypeOf (context.Context) Is PropertyCategories, CType(context.Context, PropertyCategories), CType(-1, PropertyCategories))



		If Me.ShouldSerializeAddButtonCaption Then
			Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "AddButtonCaption", Me._addButtonCaption)
		End If

		If Me.ShouldSerializeAddButtonToolTipText Then
			Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "AddButtonToolTipText", Me._addButtonToolTipText)
		End If

		If Me.ShouldSerializeAutoPreviewField Then
			Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "AutoPreviewField", Me._autoPreviewField)
		End If

		' Serialize the autopreviewenabled property
		'
		If Me.ShouldSerializeAutoPreviewEnabled Then
			Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "AutoPreviewEnabled", Me._autoPreviewEnabled)
		End If

		' Serialize the autopreviewmaxlines property
		'
		If Me.ShouldSerializeAutoPreviewMaxLines Then
			Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "AutoPreviewMaxLines", Me._autoPreviewMaxLines)
		End If


		If Me.ShouldSerializeCardView Then
			Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "CardView", Me._cardView)
		End If

		' Serialize the colheaderlines property
		'
		If Me.ShouldSerializeColHeaderLines Then
			Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "ColHeaderLines", Me._colHeaderLines)
		End If

		' Serialize the colHeadersVisible property
		If Me.ShouldSerializeColHeadersVisible Then
			Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "ColHeadersVisible", Me._colHeadersVisible)
		End If


		If Me.ShouldSerializeExpandable Then
			Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "Expandable", Me._expandable)
		End If

		' Serialize the indentation property

		If Me.ShouldSerializeIndentation Then
			Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "Indentation", Me._indentation)
		End If

		If Me.ShouldSerializeGroupHeaderLines Then
			Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "GroupHeaderLines", Me.GroupHeaderLines)
		End If

		If Me.ShouldSerializeGroupHeadersVisible Then
			Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "GroupHeadersVisible", Me._groupHeadersVisible)
		End If

		If Me.ShouldSerializeHeaderVisible Then
			Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "HeaderVisible", Me._headerVisible)
		End If

		' Serialize the key property
		'
		Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "Key", Me.Key)

		MyBase.SerializeTag(info)

		If Me.ShouldSerializeLevelCount Then
			Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "LevelCount", Me._levelCount)
		End If

		If Me.ShouldSerializeScrollTipField Then
			Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "ScrollTipField", Me._scrollTipField)
		End If

		If Me.ShouldSerializeOverride Then
			Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "Override", Me.Override)
		End If

		If Me.ShouldSerializeCardSettings Then
			Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "CardSettings", Me._cardSettings)
		End If

		' Serialize the autopreviewindentation property
		'
		If Me.ShouldSerializeAutoPreviewIndentation Then
			Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "AutoPreviewIndentation", Me._autoPreviewIndentation)
		End If

		' Serialize the parent band's index, or the stored parent index if there is no parent band.
		If Not Me._parentBand Is Nothing Then
			Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "ParentIndex", Me._parentBand.Index)
		ElseIf Me._parentIndex <> -1 Then
			Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "ParentIndex", Me._parentIndex)
		End If


		If Me.ShouldSerializeColumns Then
			Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "Columns", Me._columns)
		End If
		If (categories And PropertyCategories.Groups) = PropertyCategories.Groups AndAlso Me.ShouldSerializeGroups Then
			Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "Groups", Me._groups)
		End If


		' Stored under the name SortedCols, so any reader must use that name rather than the
		' property name.
		If (categories And PropertyCategories.SortedColumns) = PropertyCategories.SortedColumns AndAlso Me.ShouldSerializeSortedColumns Then
			Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "SortedCols", Me._sortedColumns)
		End If

		If Me.Header.ShouldSerialize Then
			Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "Header", Me.Header)
		End If

		If Me.ShouldSerializeHidden Then
			Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "Hidden", Me.Hidden)
		End If

		If Me.ShouldSerializeSummaryFooterCaption Then
			Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "SummaryFooterCaption", Me._summaryFooterCaption)
		End If


		If Me.ShouldSerializeSummaries Then
			Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "Summaries", Me.Summaries)
		End If


		If Me.ShouldSerializeColumnFilters Then
			Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "ColumnFilters", Me.ColumnFilters)
		End If


		' Serialize the row layout options.
		If Me.ShouldSerializeRowLayoutLabelPosition Then
			Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "RowLayoutLabelPosition", Me.RowLayoutLabelPosition)
		End If

		If Me.ShouldSerializeRowLayoutLabelStyle Then
			Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "RowLayoutLabelStyle", Me.RowLayoutLabelStyle)
		End If

		If Me.ShouldSerializeUseRowLayout Then
			Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "UseRowLayout", Me._useRowLayout)
		End If

		' Serialize row layouts.
		If Me.ShouldSerializeRowLayouts Then
			Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "RowLayouts", Me._rowLayouts)
		End If
	End Sub


#End Region

End Class 'UltraGridBand
