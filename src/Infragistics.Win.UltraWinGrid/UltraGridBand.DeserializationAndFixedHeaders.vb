Imports System.Runtime.Serialization
Imports Infragistics.Win
Imports Infragistics.Shared
Imports Infragistics.Shared.Serialization

Partial Public Class UltraGridBand
	Inherits KeyedSubObjectBase
	Implements ISelectionStrategyProvider, ISerializable

#Region "Serialization/Deserialization"

#Region "Instance Constructor"

	''' <summary>
	''' The PropertyCategories taken from the context filter only the Groups and SortedCols
	''' entries. Every other entry is always read, and entries with unknown or null names are
	''' skipped.
	''' </summary>
	Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
		Dim propCats As PropertyCategories
		If TypeOf context.Context Is PropertyCategories Then
			propCats = CType(context.Context, PropertyCategories)
		Else
			' -1 has every bit set, so each And test below is nonzero. With no categories in
			' the context, both groups and sorted columns are loaded.
			propCats = CType(-1, PropertyCategories)
		End If

		' Initialize all members to their default values.
		' -----------------------------------------------
		Me.Reset()
		' Reset runs first so that any entry missing from the stream keeps its default. The
		' layout link is cleared here and set later by InitLayout.
		Me._layout = Nothing
		Me._parentBand = Nothing
		Me._parentColumn = Nothing

		Dim entry As SerializationEntry
		Dim e As SerializationInfoEnumerator = info.GetEnumerator()
		While e.MoveNext()
			entry = e.Current
			Dim propName As String = entry.Name
			If propName IsNot Nothing Then
				Select Case propName
					Case "AddButtonCaption"
						Me._addButtonCaption = CStr(Utils.DeserializeProperty(entry, GetType(System.String), Me._addButtonCaption))
						Continue While
					Case "AddButtonToolTipText"
						Me._addButtonToolTipText = CStr(Utils.DeserializeProperty(entry, GetType(System.String), Me._addButtonToolTipText))
						Continue While
					Case "AutoPreviewField"
						Me._autoPreviewField = CStr(Utils.DeserializeProperty(entry, GetType(System.String), Me._autoPreviewField))
						Continue While
					Case "AutoPreviewEnabled"
						Me._autoPreviewEnabled = CBool(Utils.DeserializeProperty(entry, GetType(System.Boolean), Me._autoPreviewEnabled))
						Continue While
					Case "AutoPreviewIndentation"
						Me._autoPreviewIndentation = CInt(Utils.DeserializeProperty(entry, GetType(System.Int32), Me._autoPreviewIndentation))
						Continue While
					Case "AutoPreviewMaxLines"
						Me._autoPreviewMaxLines = CInt(Utils.DeserializeProperty(entry, GetType(System.Int32), Me._autoPreviewMaxLines))
						Continue While
					Case "CardView"
						Me._cardView = CBool(Utils.DeserializeProperty(entry, GetType(Boolean), Me._cardView))
						Continue While
					Case "ColHeaderLines"
						Me._colHeaderLines = CInt(Utils.DeserializeProperty(entry, GetType(System.Int32), Me._colHeaderLines))
						Continue While
					Case "ColHeadersVisible"
						Me._colHeadersVisible = CBool(Utils.DeserializeProperty(entry, GetType(System.Boolean), Me._colHeadersVisible))
						Continue While
					Case "Expandable"
						Me._expandable = CBool(Utils.DeserializeProperty(entry, GetType(System.Boolean), Me._expandable))
						Continue While
					Case "Indentation"
						Me._indentation = CInt(Utils.DeserializeProperty(entry, GetType(System.Int32), Me._indentation))
						Continue While
					Case "GroupHeaderLines"
						' GroupHeaderLines and Key go through their properties rather than
						' fields, so their setters run during deserialization.
						Me.GroupHeaderLines = CInt(Utils.DeserializeProperty(entry, GetType(System.Int32), Me.GroupHeaderLines))
						Continue While
					Case "GroupHeadersVisible"
						Me._groupHeadersVisible = CBool(Utils.DeserializeProperty(entry, GetType(System.Boolean), Me._groupHeadersVisible))
						Continue While
					Case "HeaderVisible"
						Me._headerVisible = CBool(Utils.DeserializeProperty(entry, GetType(System.Boolean), Me._headerVisible))
						Continue While
					Case "Key"
						Me.Key = CStr(Utils.DeserializeProperty(entry, GetType(System.String), Me.Key))
						Continue While
					Case "Tag"
						MyBase.DeserializeTag(entry)
						Continue While
					Case "LevelCount"
						Me._levelCount = CInt(Utils.DeserializeProperty(entry, GetType(System.Int32), Me._levelCount))
						Continue While
					Case "ScrollTipField"
						Me._scrollTipField = CStr(Utils.DeserializeProperty(entry, GetType(System.String), Me._scrollTipField))
						Continue While
					Case "Override"
						' Object-valued entries pass Nothing as the default, not the current
						' field.
						Me.overrideObj = CType(Utils.DeserializeProperty(entry, GetType(Infragistics.Win.UltraWinGrid.UltraGridOverride), Nothing), Infragistics.Win.UltraWinGrid.UltraGridOverride)
						Continue While
					Case "CardSettings"
						Me._cardSettings = CType(Utils.DeserializeProperty(entry, GetType(Infragistics.Win.UltraWinGrid.UltraGridCardSettings), Nothing), Infragistics.Win.UltraWinGrid.UltraGridCardSettings)
						Continue While
					Case "ParentIndex"
						Me.parentIndex = CInt(Utils.DeserializeProperty(entry, GetType(System.Int32), Me.parentIndex))
						Continue While
					Case "Columns"
						Me._columns = CType(Utils.DeserializeProperty(entry, GetType(Infragistics.Win.UltraWinGrid.ColumnsCollection), Nothing), Infragistics.Win.UltraWinGrid.ColumnsCollection)
						Continue While
					Case "Groups"
						' Without the Groups category the entry is consumed but ignored, and
						' _groups keeps its value from Reset.
						If (propCats And PropertyCategories.Groups) <> 0 Then
							Me._groups = CType(Utils.DeserializeProperty(entry, GetType(Infragistics.Win.UltraWinGrid.GroupsCollection), Nothing), Infragistics.Win.UltraWinGrid.GroupsCollection)
						End If
						Continue While
					Case "SortedCols"
						If (propCats And PropertyCategories.SortedColumns) <> 0 Then
							Me._sortedColumns = CType(Utils.DeserializeProperty(entry, GetType(Infragistics.Win.UltraWinGrid.SortedColumnsCollection), Nothing), Infragistics.Win.UltraWinGrid.SortedColumnsCollection)
						End If
						Continue While
					Case "Header"
						Me._header = CType(Utils.DeserializeProperty(entry, GetType(Infragistics.Win.UltraWinGrid.BandHeader), Nothing), Infragistics.Win.UltraWinGrid.BandHeader)
						Continue While
					Case "Hidden"
						Me._hidden = CBool(Utils.DeserializeProperty(entry, GetType(System.Boolean), Me._hidden))
						Continue While
					Case "SummaryFooterCaption"
						Me._summaryFooterCaption = CStr(Utils.DeserializeProperty(entry, GetType(System.String), Me._summaryFooterCaption))
						Continue While
					Case "Summaries"
						Me._summaries = CType(Utils.DeserializeProperty(entry, GetType(Infragistics.Win.UltraWinGrid.SummarySettingsCollection), Nothing), Infragistics.Win.UltraWinGrid.SummarySettingsCollection)
						Continue While
					Case "ColumnFilters"
						Me._columnFilters = CType(Utils.DeserializeProperty(entry, GetType(Infragistics.Win.UltraWinGrid.ColumnFiltersCollection), Nothing), Infragistics.Win.UltraWinGrid.ColumnFiltersCollection)
						Continue While
					Case "UseRowLayout"
						' Unlike the other booleans, this passes False as the default instead
						' of the current field.
						Me._useRowLayout = CBool(Utils.DeserializeProperty(entry, GetType(System.Boolean), False))
						Continue While
					Case "RowLayouts"
						Me._rowLayouts = CType(Utils.DeserializeProperty(entry, GetType(Infragistics.Win.UltraWinGrid.RowLayoutsCollection), Nothing), Infragistics.Win.UltraWinGrid.RowLayoutsCollection)
						Continue While
					Case "RowLayoutLabelPosition"
						Me._rowLayoutLabelPosition = CType(Utils.DeserializeProperty(entry, GetType(Infragistics.Win.LabelPosition), Me._rowLayoutLabelPosition), Infragistics.Win.LabelPosition)
						Continue While
					Case "RowLayoutLabelStyle"
						Me._rowLayoutLabelStyle = CType(Utils.DeserializeProperty(entry, GetType(Infragistics.Win.UltraWinGrid.RowLayoutLabelStyle), Me._rowLayoutLabelStyle), Infragistics.Win.UltraWinGrid.RowLayoutLabelStyle)
						Continue While
				End Select
			End If
		End While
	End Sub

#End Region ' Instance Constructor

	''' <summary>
	''' Rebuilds the sorted column collection from each column's SortIndex. The indexes must
	''' form exactly 0 to n-1 with no repeats. Any other pattern leaves the sorted column
	''' collection untouched and does not fill it partly.
	''' </summary>
	Private Sub InitSortedColumnsOnDeserialization()

		Dim numSorted As Integer = 0
		Dim maxIndex As Integer = 0

		If Me._columns IsNot Nothing Then
			For Each column As UltraGridColumn In Me._columns
				If column.SortIndex >= 0 Then
					numSorted += 1
					maxIndex = Math.Max(maxIndex, column.SortIndex)
				End If
			Next column
		End If

		' If no columns have their sorted index set then just bail. There is
		' nothing for us to do here.
		' 
		If numSorted < 1 Then
			Return
		End If

		' If there are holes in the sort index sequence, some columns share
		' the same SortIndex. It's not possible to know which of them is
		' right, so leave the sorted column collection uninitialized.
		' 
		If maxIndex <> numSorted - 1 Then
			Return
		End If

		' Now that we know what the index values look like, create an array
		' and drop the columns into their proper index.
		' 
		Dim columnArray As UltraGridColumn() = New UltraGridColumn(numSorted - 1) {}

		For Each column As UltraGridColumn In Me._columns
			If column.SortIndex >= 0 Then
				' If the slot is already filled, invalid indexes were given to us.
				'
				If columnArray(column.SortIndex) IsNot Nothing Then
					Return
				End If

				columnArray(column.SortIndex) = column
			End If
		Next column

		' Lastly push the array of columns into the sorted columns collection.
		' 
		If Me._sortedColumns Is Nothing Then
			Me._sortedColumns = New SortedColumnsCollection(Me)
		End If

		Me._sortedColumns.InitDuringDeserialization(columnArray)
	End Sub

#End Region ' Serialization/Deserialization

	''' <summary>
	''' On the EndInit path, only columns and groups are bound to the band. The sorted columns
	''' are then rebuilt from the columns' SortIndex values. Override, header and card settings
	''' are bound only on the other path.
	''' </summary>
	Friend Overloads Sub InitLayout(ByVal layout As UltraGridLayout, ByVal calledFromEndInit As Boolean)
		Me._layout = layout

		If Me._columns IsNot Nothing Then
			Me._columns.InitBand(Me, calledFromEndInit)
		End If

		If Me._groups IsNot Nothing Then
			Me._groups.InitBand(Me, calledFromEndInit)
		End If

		If calledFromEndInit Then
			Me.InitSortedColumnsOnDeserialization()
		Else
			If Me._sortedColumns IsNot Nothing Then
				Me._sortedColumns.InitBand(Me)
			End If

			If Me.overrideObj IsNot Nothing Then
				Me.overrideObj.InitLayout(Me._layout)
			End If

			If Not (Me._header Is Nothing) Then
				Me._header.InitBand(Me)
			End If

			If Not (Me._cardSettings Is Nothing) Then
				Me._cardSettings.InitBand(Me)
			End If
		End If

	End Sub


	' Configures a band based on another band object.
	Friend Overloads Sub InitializeFrom(ByVal source As UltraGridBand, ByVal propCat As PropertyCategories)
		' Because the method returns here without Bands, the Bands bit is set in every later
		' test. The Summaries and ColumnFilters blocks therefore always run. The SortedColumns
		' and Groups blocks still need their own bits.
		If (propCat And PropertyCategories.Bands) = 0 Then
			Return
		End If

		' Don't set the Key for the display, print or export layouts.
		'
		If Me._layout Is Nothing OrElse _
			(Not Me._layout.IsDisplayLayout AndAlso _
			Not Me._layout.IsPrintLayout AndAlso _
			Not Me._layout.IsExportLayout) Then

			' The key is copied only when there is no layout, or when the layout is none of
			' display, print or export.
			Me.Key = source.Key
		End If

		Me.AddButtonCaption = source.AddButtonCaption
		Me.AddButtonToolTipText = source.AddButtonToolTipText

		Me.AutoPreviewMaxLines = source._autoPreviewMaxLines
		Me.AutoPreviewEnabled = source._autoPreviewEnabled
		Me._autoPreviewField = source.AutoPreviewField

		' ScrollTipField
		Me.ScrollTipField = source.ScrollTipField

		Me._summaryFooterCaption = source._summaryFooterCaption

		' Only copy the tag if it would have been serialized.
		'
		If source.ShouldSerializeTag() Then
			Me.tagValue = source.Tag
		End If

		Me.LevelCount = source.LevelCount

		Me._cardView = source._cardView
		Me._colHeaderLines = source._colHeaderLines
		Me._groupHeaderLines = source._groupHeaderLines
		Me._indentation = source._indentation

		' Go through the property so the header font and height caches get cleared.
		' 
		Me.HeaderVisible = source._headerVisible

		Me._groupHeadersVisible = source._groupHeadersVisible
		Me._colHeadersVisible = source._colHeadersVisible
		Me._expandable = source._expandable
		Me._autoPreviewIndentation = source._autoPreviewIndentation

		Me._rowLayoutLabelPosition = source._rowLayoutLabelPosition
		Me._rowLayoutLabelStyle = source._rowLayoutLabelStyle

		' If the source has no row layouts, existing ones are cleared so the destination
		' matches the source.
		Me._useRowLayout = source._useRowLayout
		If source._rowLayouts IsNot Nothing AndAlso source._rowLayouts.Count > 0 Then
			Me.RowLayouts.InitializeFrom(source._rowLayouts)
		Else
			If Not Me._rowLayouts Is Nothing Then
				Me._rowLayouts.Clear()
			End If
		End If

		If source.HasOverride Then
			' accessing this property will force its creation
			'
			Dim o As UltraGridOverride = Me.Override
			o.InitializeFrom(source.Override, propCat)
		Else
			' Even without a source override, the destination override is created by the
			' property access and then reset.
			Me.Override.Reset()
		End If

		If source.HasCardSettings Then
			' accessing this property will force its creation
			'
			Dim cs As UltraGridCardSettings = Me.CardSettings
			cs.InitializeFrom(source.CardSettings, propCat)
		Else
			Me.CardSettings.Reset()
		End If

		' Columns are copied before the sorted column, ordered column and group steps below,
		' which work on this band's columns.
		Me.Columns.InitializeFrom(source.Columns, propCat)

		If (propCat And (PropertyCategories.Bands Or PropertyCategories.SortedColumns)) = (PropertyCategories.Bands Or PropertyCategories.SortedColumns) Then
			' Sorted columns are also copied when the source collection holds only serialized
			' column IDs.
			If Not source._sortedColumns Is Nothing AndAlso source.HasSortedColumns Then
				Me.SortedColumns.InitializeFrom(source.SortedColumns, propCat)
			ElseIf (Not source._sortedColumns Is Nothing) AndAlso _
				(source._sortedColumns.HasSerializedColumnIDs = True) Then
				Me.SortedColumns.InitializeFrom(source.SortedColumns, propCat)
			Else
				If Not Me._sortedColumns Is Nothing Then
					Me._sortedColumns.Clear()
				End If
			End If

			' If the sorting columns change, then we need to dirty the synchronized 
			' columns list also.
			'
			Me.Layout.SynchronizedColListsDirty = True

			' Column scroll region metrics are dirtied as well.
			Me.Layout.ColScrollRegions.DirtyMetrics()
		End If

		If ((propCat And PropertyCategories.Bands) <> 0) AndAlso Not Me.GroupsDisplayed Then
			If source.OrderedColumnHeaders.Count < 1 Then
				Me.InitializeOrderedColumns()
			Else
				' This is followed by an unconditional InitializeOrderedColumns further down.
				Me.orderedColumnsDirty = True
			End If
		End If

		If (propCat And (PropertyCategories.Bands Or PropertyCategories.Groups)) = (PropertyCategories.Bands Or PropertyCategories.Groups) Then
			If source.HasGroups Then
				If Not Me.Groups Is Nothing Then
					Me.Groups.InitializeFrom(source.Groups, propCat)
				End If
			ElseIf Me.HasGroups Then
				' If we don't have any groups in the source but we do in the
				' destination then clear them.
				Me.Groups.Clear()
			End If

			Me.orderedGroups = Nothing
		End If

		' Initialize the band header properties as well because header properties
		' may get serialized along with the band.
		'
		Me.Header.InitializeFrom(source.Header, propCat)

		Me.InitializeOrderedColumns()

		Me.InitializeOrderedGroups()

		Me.Hidden = source._hidden

		If (propCat And (PropertyCategories.Bands Or PropertyCategories.Summaries)) <> 0 Then
			' Neither collection is touched through its property when both sides are Nothing.
			If (Not Me._summaries Is Nothing) OrElse (Not source._summaries Is Nothing) Then
				Me.Summaries.InitializeFrom(source.Summaries, propCat)
			End If
		End If

		If (propCat And (PropertyCategories.Bands Or PropertyCategories.ColumnFilters)) <> 0 Then
			If (Not Me._columnFilters Is Nothing) OrElse (Not source._columnFilters Is Nothing) Then
				Me.ColumnFilters.InitializeFrom(source.ColumnFilters, propCat)
			End If
		End If

		' Clear the font based caches when fonts change.
		'
		Me.ClearCachedHeaderFontHeights()
		Me.ClearCachedHeightValues()

		Me.DirtyRowLayoutCachedInfo()

		' Bumping the version makes the next VerifyFixedHeadersVersion rebuild the cached
		' fixed header list.
		Me.BumpFixedHeadersVerifyVersion()
	End Sub


	''' <summary>
	''' The final index can differ from newPos, because fixed headers are then forced ahead of
	''' non-fixed ones. changed is True whenever newPos differed from the old position.
	''' </summary>
	Friend Overloads Sub SetVisiblePosition(ByVal group As UltraGridGroup, ByVal newPos As Integer, ByRef changed As Boolean)
		changed = False ' Keep track of whether any items moved

		Dim oldPos As Integer = Me.GetVisiblePosition(group)

		If newPos = oldPos Then
			Return
		End If

		If (newPos >= 0) Then
			Dim count As Integer = Me.OrderedGroupHeaders.Count
			If newPos >= count Then
				newPos = count - 1
			End If
		Else
			newPos = 0
		End If

		Me.orderedGroups.InternalRemove(group.Header)
		Me.orderedGroups.InternalInsert(newPos, group.Header)

		' Reordering must come before renumbering. Renumbering first would record positions
		' that the reshuffle then breaks.
		Me.EnsureFixedHeadersBeforeNonFixed()
		Me.SetVisiblePositionsToActual()

		changed = True
	End Sub

	''' <summary>
	''' Keys are compared case-insensitively. Two bands with no parent band always match,
	''' whatever their keys.
	''' </summary>
	Friend Overloads Function CanInitializeFrom(ByVal Source As UltraGridBand) As Boolean
		Dim comp As New System.Collections.CaseInsensitiveComparer
		If comp.Compare(Key, Source.Key) = 0 Then
			Return True
		End If

		' If neither band has a parent band then allow cloning between them
		If Source.ParentBand Is Nothing AndAlso Me._parentBand Is Nothing Then
			Return True
		End If

		Return False
	End Function

	''' <summary>
	''' Returns -1 for a group from another band or one missing from the ordered list.
	''' </summary>
	Friend Function GetVisiblePosition(ByVal group As UltraGridGroup) As Integer
		If group.Band IsNot Me Then
			Return -1
		End If

		' Always look in the ordered groups collection.
		Dim ordergroupCount As Integer

		ordergroupCount = Me.OrderedGroupHeaders.Count

		Dim i As Integer = 0
		Dim iResults As Integer = -1

		While i < ordergroupCount
			If Me.orderedGroups(i) Is group.Header Then
				iResults = i
				Exit While
			End If
			i = i + 1
		End While

		Return iResults
	End Function


	''' <summary>
	''' Example: with 5 bound columns, an unbound column at Index 7 gets relative index 2. A
	''' column from another band is handed to its own band, and a null column yields Nothing.
	''' </summary>
	Friend Overloads Function GetSerializedColumnId(ByVal column As UltraGridColumn) As SerializedColumnID
		If column Is Nothing Then
			Return Nothing
		End If

		If Me Is column.Band Then
			' compute the relative index of this column. If is
			' a bound column then its index IS its relative index, but
			' if it is unbound then we must subtract the number
			' of bound columns from its index to determine its
			' relative index
			'
			Dim relativeIndex As Integer = column.Index

			If False = column.IsBound Then
				relativeIndex -= Me.Columns.BoundColumnsCount
			End If

			Return New SerializedColumnID(relativeIndex, _
				column.IsBound, _
				column.SortIndicator, _
				column.IsGroupByColumn, column.Key)
		Else
			Return column.Band.GetSerializedColumnId(column)
		End If
	End Function


	''' <summary>
	''' Matching tries the key first and then the relative index. The index fallback matches by
	''' position only, so it returns whatever column now sits there. Lookup exceptions are
	''' swallowed, and Nothing comes back when neither match succeeds.
	''' </summary>
	Friend Overloads Function GetMatchingColumn(ByVal serializedColumnId As SerializedColumnID) As UltraGridColumn
		Dim column As UltraGridColumn = Nothing

		Try
			If serializedColumnId.Key IsNot Nothing AndAlso serializedColumnId.Key.Length > 0 AndAlso Me.Columns.Exists(serializedColumnId.Key) Then
				column = Me.Columns(serializedColumnId.Key)
			End If
		Catch
		End Try

		' The column could not be found by key, fall back on
		' index matching
		'
		If column Is Nothing Then
			Dim index As Integer = serializedColumnId.RelativeIndex

			' If it is NOT a bound column, add the
			' bound column count to the specified
			' relative index giving us the column
			' index in the unbound column collection
			'
			If Not serializedColumnId.Bound Then
				' Reverses GetSerializedColumnId: unbound relative index 2 with 5 bound
				' columns becomes index 7.
				index += Me.Columns.BoundColumnsCount
			End If

			Try
				column = Me.Columns(index)
			Catch
			End Try
		End If

		Return column
	End Function


	Friend ReadOnly Property ColumnAutoSizeModeResolved() As ColumnAutoSizeMode
		Get
			' The band override wins only when its ShouldSerialize reports a value. Otherwise
			' the layout default applies.
			If Me.HasOverride AndAlso Me.Override.ShouldSerializeColumnAutoSizeMode() Then
				Return Me.Override.ColumnAutoSizeMode
			End If

			Return Me.Layout.ColumnAutoSizeModeDefault
		End Get
	End Property

#Region "UnfixAllHeaders Method"

	' Unfixes all the group and column headers of this band.
	'
	Public Sub UnfixAllHeaders()
		Dim i As Integer

		' Fields are read directly, and a collection that is Nothing is skipped.
		Dim groupList As GroupsCollection = Me._groups

		If Not (groupList Is Nothing) Then
			i = 0
			While i < groupList.Count
				' Use the property to set the value instead of setting the variable directly
				' 
				groupList(i).Header.Fixed = False
				i += 1
			End While
		End If

		Dim columnList As ColumnsCollection = Me._columns

		If Not (columnList Is Nothing) Then
			i = 0
			While i < columnList.Count
				' Use the property to set the value instead of setting the variable directly
				'
				columnList(i).Header.Fixed = False
				i += 1
			End While
		End If
	End Sub

#End Region ' UnfixAllHeaders Method

#Region "Fixed Headers Related"

	Friend Sub BumpFixedHeadersVerifyVersion()
		Me.BumpFixedHeadersVerifyVersion(False)
	End Sub

	''' <summary>
	''' Ordered lists are dirtied only when asked and fixed headers are in use. With no layout,
	''' only the counter changes.
	''' </summary>
	Friend Sub BumpFixedHeadersVerifyVersion(ByVal dirtyOrderedHeaders As Boolean)
		Me._fixedHeadersVerifyVersion += 1

		If dirtyOrderedHeaders AndAlso Me.UseFixedHeaders Then
			Me.orderedGroupsDirty = True
			Me.orderedColumnsDirty = True
		End If

		If Not Me.Layout Is Nothing Then
			Me.Layout.BumpGrandVerifyVersion()

			' Dirty the grid element so the whole thing is repainted.
			'
			Me.Layout.DirtyGridElement(True)

			If Not Me.Layout.ColScrollRegions Is Nothing Then
				Me.Layout.ColScrollRegions.DirtyMetrics()
			End If

			Me.Layout.SynchronizedColListsDirty = True
		End If
	End Sub

	''' <summary>
	''' The cache holds the leading run of visible fixed headers in order. Scanning stops at the
	''' first visible non-fixed header. For example, visible headers F, F, N, F cache only the
	''' first two. This relies on EnsureFixedHeadersBeforeNonFixed having grouped fixed headers
	''' first.
	''' </summary>
	Friend Sub VerifyFixedHeadersVersion()
		' The Nothing test makes the first call build the cache even when both version
		' counters still match.
		If Me.verifiedFixedHeadersVersion = Me.FixedHeadersVerifyVersion AndAlso Not Me.fixedHeadersCached Is Nothing Then
			Return
		End If

		Me.verifiedFixedHeadersVersion = Me.FixedHeadersVerifyVersion

		Dim headers As HeadersCollection = Me.OrderedHeaders
		Dim tmpList As New ArrayList(headers.Count)

		For i As Integer = 0 To headers.Count - 1
			Dim hdr As HeaderBase = headers(i)

			' The band.OrderedHeaders property does not exclude hidden headers, so
			' we need to pre-filter them here
			'
			If hdr.Hidden Then
				Continue For
			End If

			If Not hdr.FixedResolved Then
				Exit For
			Else
				tmpList.Add(hdr)
			End If
		Next i

		Me.fixedHeadersCached = CType(tmpList.ToArray(GetType(HeaderBase)), HeaderBase())
	End Sub

	''' <summary>
	''' Copies the Fixed state of the dropped clone headers onto the matching headers in the
	''' ordered list. A header matches by the same column or group, by the same header object,
	''' or by the column or group it was cloned from. For each header, the first clone that
	''' matches wins.
	''' </summary>
	Friend Sub OnHeadersDropped(ByVal cloneHeaders() As HeaderBase)
		If Not Me.UseFixedHeaders Then
			Return
		End If

		Dim i As Integer, j As Integer

		Dim headersOrdered As HeadersCollection = Me.OrderedHeaders
		Dim fixHeaders As New ArrayList()
		Dim unfixHeaders As New ArrayList()

		For i = 0 To headersOrdered.Count - 1
			Dim fix As Boolean = False
			Dim isCorrespondingHeader As Boolean = False

			For j = 0 To cloneHeaders.Length - 1
				Dim cloneColumn As UltraGridColumn = cloneHeaders(j).Column

				If Not cloneColumn Is Nothing Then
					If cloneColumn Is headersOrdered(i).Column OrElse cloneColumn.Header Is headersOrdered(i) OrElse cloneColumn.ClonedFromColumn Is headersOrdered(i).Column Then
						isCorrespondingHeader = True
						fix = cloneHeaders(j).Fixed
						Exit For
					End If
				End If

				Dim cloneGroup As UltraGridGroup = cloneHeaders(j).Group

				If Not cloneGroup Is Nothing Then
					If cloneGroup Is headersOrdered(i).Group OrElse cloneGroup.Header Is headersOrdered(i) OrElse cloneGroup.GetClonedFromGroup() Is headersOrdered(i).Group Then
						isCorrespondingHeader = True
						fix = cloneHeaders(j).Fixed
						Exit For
					End If
				End If
			Next j

			If isCorrespondingHeader Then
				If fix AndAlso Not headersOrdered(i).Fixed Then
					fixHeaders.Add(headersOrdered(i))
				ElseIf Not fix AndAlso headersOrdered(i).Fixed Then
					unfixHeaders.Add(headersOrdered(i))
				End If
			End If
		Next i

		' Changes are applied only after the scan finishes, so the scan compares against the
		' Fixed values as they were on entry.
		For i = 0 To fixHeaders.Count - 1
			CType(fixHeaders(i), HeaderBase).Fixed = True
		Next i

		For i = 0 To unfixHeaders.Count - 1
			CType(unfixHeaders(i), HeaderBase).Fixed = False
		Next i

		' Reordering and renumbering work on the same collection instance that was scanned
		' above.
		Me.EnsureFixedHeadersBeforeNonFixed(headersOrdered)
		Me.SetVisiblePositionsToActual(headersOrdered)
	End Sub

	Friend Sub EnsureFixedHeadersBeforeNonFixed()
		If Not Me.UseFixedHeaders Then
			Return
		End If

		Dim headers As HeadersCollection = Me.OrderedHeaders
		If Not headers Is Nothing Then
			Me.EnsureFixedHeadersBeforeNonFixed(headers)
		End If
	End Sub

	''' <summary>
	''' This is a stable partition: fixed headers move ahead and the relative order inside each
	''' group is kept. For example, N1, F1, N2, F2 becomes F1, F2, N1, N2. Hidden headers are
	''' included, unlike in VerifyFixedHeadersVersion. Nothing is written when the order is
	''' already correct.
	''' </summary>
	Friend Sub EnsureFixedHeadersBeforeNonFixed(ByVal headers As HeadersCollection)
		If headers Is Nothing Then
			Return
		End If

		Dim i As Integer

		Dim dirty As Boolean = False
		Dim hasNonFixed As Boolean = False

		' Check if there are any fixed headers following non-fixed headers. If so, then
		' we need to reshuffle the headers.
		'
		For i = 0 To headers.Count - 1
			Dim hdr As HeaderBase = headers(i)

			If Not hdr.FixedResolved Then
				hasNonFixed = True
			Else
				If hasNonFixed Then
					dirty = True
					Exit For
				End If
			End If
		Next i

		If dirty Then
			Dim fixedHeaders As New ArrayList(headers.Count)
			Dim nonFixedHeaders As New ArrayList(headers.Count)

			' Create a list of fixed headers and non-fixed headers.
			'
			For i = 0 To headers.Count - 1
				Dim hdr As HeaderBase = headers(i)

				If hdr.FixedResolved Then
					fixedHeaders.Add(hdr)
				Else
					nonFixedHeaders.Add(hdr)
				End If
			Next i

			Dim c As Integer = 0

			For i = 0 To fixedHeaders.Count - 1
				' Headers are written back into the same collection, so callers that hold it
				' see the new order.
				headers(c) = CType(fixedHeaders(i), HeaderBase)
				c = c + 1
			Next i

			For i = 0 To nonFixedHeaders.Count - 1
				headers(c) = CType(nonFixedHeaders(i), HeaderBase)
				c = c + 1
			Next i
		End If
	End Sub

	Friend Sub SetVisiblePositionsToActual()
		Me.SetVisiblePositionsToActual(Me.OrderedHeaders)
	End Sub

	''' <summary>
	''' Each header's visible position becomes its index, giving 0 to n-1 with no gaps.
	''' </summary>
	Friend Sub SetVisiblePositionsToActual(ByVal headers As HeadersCollection)
		If Not headers Is Nothing Then
			For i As Integer = 0 To headers.Count - 1
				headers(i).InternalSetVisiblePosValue(i)
			Next i
		End If
	End Sub

	Friend ReadOnly Property FixedHeadersVerifyVersion() As Integer
		Get
			Return Me._fixedHeadersVerifyVersion
		End Get
	End Property

	Friend ReadOnly Property UseFixedHeaders() As Boolean
		Get
			' This is False with no layout or in card view.
			Return Not (Me._layout Is Nothing) AndAlso Me._layout.UseFixedHeaders AndAlso Not Me.CardView
		End Get
	End Property

	Friend Function AreFixedHeadersAllowed(ByVal csr As ColScrollRegion) As Boolean
		' UseFixedHeadersResolved short-circuits first, so _layout is never Nothing when
		' IsDisplayLayout is read.
		Return Me.UseFixedHeadersResolved(csr) AndAlso Not Me.UseRowLayoutResolved AndAlso Me._layout.IsDisplayLayout
	End Function


	Friend Sub AddSwapDropdownFixUnfixItem(ByVal swapDropDown As Infragistics.Win.ValueList, ByVal header As Infragistics.Win.UltraWinGrid.HeaderBase)
		Dim csr As ColScrollRegion = If(Me.Layout Is Nothing, Nothing, Me.Layout.ActiveColScrollRegion)

		' Fix and unfix are offered as mutually exclusive items. Unfix-all is added only when
		' the region has fixed headers. Each item needs a non-empty resource string.
		If Not swapDropDown Is Nothing AndAlso Not csr Is Nothing AndAlso Me.AreFixedHeadersAllowed(csr) _
				AndAlso Infragistics.Win.UltraWinGrid.FixedHeaderIndicator.InSwapDropDown = header.FixedHeaderIndicatorResolved Then
			Dim caption As String = Nothing

			If Not Me.IsHeaderFixed(csr, header) Then
				caption = Infragistics.Shared.SR.GetString("FixedHeaders_FixHeaderSwapItem")

				If Not caption Is Nothing AndAlso caption.Length > 0 Then
					swapDropDown.ValueListItems.Add(SWAP_DROPDOWN_ITEM_FIX_HEADER, caption)
				End If
			Else
				caption = Infragistics.Shared.SR.GetString("FixedHeaders_UnfixHeaderSwapItem")

				If Not caption Is Nothing AndAlso caption.Length > 0 Then
					swapDropDown.ValueListItems.Add(SWAP_DROPDOWN_ITEM_UNFIX_HEADER, caption)
				End If
			End If

			If Me.HasFixedHeaders(csr) Then
				caption = Infragistics.Shared.SR.GetString("FixedHeaders_UnfixAllHeadersSwapItem")

				If Not caption Is Nothing AndAlso caption.Length > 0 Then
					swapDropDown.ValueListItems.Add(SWAP_DROPDOWN_ITEM_UNFIX_ALL_HEADERS, caption)
				End If
			End If
		End If
	End Sub


	' Returns true if the band has any fixed headers in the specified col scroll region.
	'
	Friend Function HasFixedHeaders(ByVal csr As ColScrollRegion) As Boolean
		Dim fh As Infragistics.Win.UltraWinGrid.HeaderBase() = Me.GetFixedHeaders(csr)
		Return Not fh Is Nothing AndAlso fh.Length > 0
	End Function

	' Checks if fixed headers are actually being used in the specified col scroll region.
	'
	Friend Function UseFixedHeadersResolved(ByVal csr As ColScrollRegion) As Boolean
		' A region with exclusive items turns fixed headers off for that region.
		Return Me.UseFixedHeaders AndAlso Not csr Is Nothing AndAlso Not csr.HasExclusiveItems
	End Function

	' Each band has to factor in the fixed header info separately because of the 
	' possibility of headers having different widths in different bands.
	'
	Friend Function GetFixedHeaders_ExtentDelta(ByVal csr As ColScrollRegion) As Integer
		' The result is min(scroll position, RowCellArea extent minus fixed headers extent).
		' With extent 1000 and fixed extent 200, position 300 gives 300 and position 900 gives
		' 800. UseFixedHeadersResolved being true guarantees _layout is not Nothing here.
		If Not Me.UseFixedHeadersResolved(csr) OrElse Not Me._layout.IsDisplayLayout Then
			Return 0
		End If

		If Me.Layout.ViewStyleImpl.HasMultiRowTiers Then

			If Me.ParentBand Is Nothing Then
				Return System.Math.Min(csr.Position, Me.GetExtent(BandOrigin.RowCellArea) - Me.GetFixedHeadersExtent(csr))

			Else
				Dim band As UltraGridBand = Me.ParentBand

				Dim newOrigin As Integer = csr.Position
				Dim newExtent As Integer
				Dim parentBandMargin As Integer
				' In multi-row tier view styles, a child band starts from the origin computed
				' against its parent rather than the raw scroll position.
				Me.GetBandOriginExtent_HorizontalViewStyle(band, csr, newOrigin, newExtent, parentBandMargin)

				Return System.Math.Min(newOrigin, Me.GetExtent(BandOrigin.RowCellArea) - Me.GetFixedHeadersExtent(csr))
			End If
		End If

		Return System.Math.Min(csr.Position, Me.GetExtent(BandOrigin.RowCellArea) - Me.GetFixedHeadersExtent(csr))
	End Function

	' Returns the amount by which the band header, column headers and summary footer
	' need to be adjusted in the specified col scroll region when the band has no
	' fixed headers of its own.
	'
	Friend Function GetFixedHeaders_BandHeader_SummaryFooter_RightDelta(ByVal csr As ColScrollRegion) As Integer
		' Applies only to bands with no fixed headers of their own. With an extent delta of
		' 800 and a working origin of 900, this returns -100. A zero or positive delta returns
		' 0.
		If Not csr Is Nothing AndAlso Me.UseFixedHeadersResolved(csr) AndAlso Not Me.HasFixedHeaders(csr) AndAlso Me._layout.IsDisplayLayout Then
			Dim workingOriginDelta As Integer = csr.Position

			If Not Me.ParentBand Is Nothing AndAlso Me.Layout.ViewStyleImpl.HasMultiRowTiers Then
				Dim newOrigin As Integer = csr.Position
				Dim newExtent As Integer
				Dim parentBandMargin As Integer
				Me.GetBandOriginExtent_HorizontalViewStyle(Me.ParentBand, csr, newOrigin, newExtent, parentBandMargin)

				workingOriginDelta = newOrigin
			End If

			Dim delta As Integer = Me.GetFixedHeaders_ExtentDelta(csr) - workingOriginDelta

			' Only return a negative delta.
			' 
			If delta < 0 Then
				Return delta
			End If
		End If
		Return 0
	End Function

	' Each band has to factor in the fixed header info separately because of the 
	' possibility of headers having different widths in different bands.
	'
	Friend Function GetFixedHeaders_OriginDelta(ByVal csr As ColScrollRegion) As Integer
		' Gives the scroll position, or the parent-relative origin for child bands in
		' multi-row tier view styles. It is 0 when fixed headers are not in use or the layout
		' is not the display layout.
		If Not Me.UseFixedHeadersResolved(csr) OrElse Not Me._layout.IsDisplayLayout Then
			Return 0
		End If

		If Me.Layout.ViewStyleImpl.HasMultiRowTiers Then

			If Me.ParentBand Is Nothing Then
				Return csr.Position

			Else
				Dim band As UltraGridBand = Me.ParentBand

				Dim newOrigin As Integer = csr.Position
				Dim newExtent As Integer
				Dim parentBandMargin As Integer
				Me.GetBandOriginExtent_HorizontalViewStyle(band, csr, newOrigin, newExtent, parentBandMargin)
				Return newOrigin
			End If
		End If

		Return csr.Position
	End Function

#End Region ' Fixed Headers Related

End Class
