' Models the child bands under one grid row. Each UltraGridChildBand pairs a band with the
' ChildBandsCollection of a parent row. It builds its rows collection, card accessibility objects
' and scrollable row count manager on first use, and works out its group-by column from the band's
' sorted columns. ChildBandsCollection holds the child bands of one row. It finds the first or
' last row across them, optionally counting template add rows and skipping card-view bands, and
' flattens their accessible children into a single index range. ChildBandEnumerator gives a typed
' view over that collection.
Imports System.ComponentModel
Imports Infragistics.Win
Imports Infragistics.Shared
Imports Infragistics.Shared.Serialization

#Region "Grid Specific Hierarchy Objects"

' Utility class used for implementing a grid-specific hierarchy object
'
Public Class UltraGridChildBand
	Inherits KeyedSubObjectBase
	Implements IScrollableRowCountManagerOwner

	''' <summary>
	''' Both arguments are required: the collection supplies ParentRow and Index, and the band
	''' supplies Key, Layout and the card and group-by settings.
	''' </summary>
	Friend Sub New(ByVal parentCollection As ChildBandsCollection, ByVal band As UltraGridBand)
		If parentCollection Is Nothing Then Throw New ArgumentNullException(SR.GetString("LE_ArgumentNullException_43"))
		If band Is Nothing Then Throw New ArgumentNullException(SR.GetString("LE_ArgumentNullException_44"))

		Me.parentCollection = parentCollection
		Me.bandValue = band
	End Sub

	Public ReadOnly Property Band() As UltraGridBand
		Get
			Return Me.bandValue
		End Get
	End Property

	Public ReadOnly Property ParentRow() As UltraGridRow
		Get
			Return Me.parentCollection.ParentRow
		End Get
	End Property

	''' <summary>
	''' The index is not stored; it is asked of the owning collection on each read.
	''' </summary>
	Public ReadOnly Property Index() As Integer
		Get
			' Returned from parent collection.
			Return Me.parentCollection.IndexOf(Me)
		End Get
	End Property

	''' <summary>
	''' The flat index order is the card labels object (if any), then the rows, then the card
	''' scrollbar object (if any). For example, with labels, 3 rows and a scrollbar, index 0 gives
	''' the labels, 1 to 3 give rows 0 to 2, 4 gives the scrollbar, and 5 gives Nothing. This
	''' matches the count of 5 from GetAccessibleChildCount.
	''' </summary>
	Friend Function GetAccessibleChild(ByVal childIndex As Integer) As AccessibleObject
		If Not Me.ParentRow.IsExpanded Then Return Nothing

		If Not Me.CardLabelsAccessibilityObject Is Nothing Then
			If childIndex = 0 Then Return Me.CardLabelsAccessibilityObject
			' Shift past the labels slot so the rows start at zero.
			childIndex -= 1
		End If

		If childIndex >= 0 AndAlso childIndex < Me.Rows.Count Then Return Me.Rows(childIndex).AccessibilityObject
		' Rebase the index so the scrollbar slot lands on zero.
		childIndex -= Me.Rows.Count

		Dim ao As AccessibleObject = Me.CardScrollbarAccessibilityObject
		If Not ao Is Nothing Then
			If childIndex = 0 Then Return ao
			childIndex -= 1
		End If

		Return Nothing
	End Function

	''' <summary>
	''' Counts the same slots, in the same conditions, that GetAccessibleChild hands out; a
	''' collapsed parent row has no accessible children.
	''' </summary>
	Friend Function GetAccessibleChildCount() As Integer
		If Not Me.ParentRow.IsExpanded Then Return 0

		Dim count As Integer = Me.Rows.Count
		If Not Me.CardLabelsAccessibilityObject Is Nothing Then
			count += 1
		End If
		If Not Me.CardScrollbarAccessibilityObject Is Nothing Then
			count += 1
		End If
		Return count
	End Function

	''' <summary>
	''' The object exists only for a non-hidden card-view band whose labels are shown in the card
	''' area. It is created once and cached, but it is returned only while these conditions still
	''' hold.
	''' </summary>
	Friend ReadOnly Property CardLabelsAccessibilityObject() As AccessibleObject
		Get
			If Me.bandValue.HiddenResolved Then Return Nothing

			If Not Me.bandValue.CardView OrElse CardAreaLabelStyle.VisibleInCardArea <> Me.bandValue.CardSettings.StyleResolved Then
				Return Nothing
			End If

			If Me.cardLabelsAccessibilityObjectValue Is Nothing Then
				Me.cardLabelsAccessibilityObjectValue = Me.bandValue.Layout.Grid.CreateAccessibilityInstance(New HeadersCollection.HeadersAccessibleObject(Me))
			End If

			Return Me.cardLabelsAccessibilityObjectValue
		End Get
	End Property

	''' <summary>
	''' The object is not cached. Each read searches the element for the active row and column
	''' scroll regions for the card area showing this band under this parent row. It yields Nothing
	''' when no such element is displayed.
	''' </summary>
	Friend ReadOnly Property CardScrollbarAccessibilityObject() As AccessibleObject
		Get
			If Not Me.ParentRow.IsExpanded OrElse Not Me.bandValue.CardView Then
				Return Nothing
			Else
				Dim intersectionElement As RowColRegionIntersectionUIElement = TryCast(Me.bandValue.Layout.UIElement.GetDescendant(GetType(RowColRegionIntersectionUIElement), Me.bandValue.Layout.ActiveRowScrollRegion, Me.bandValue.Layout.ActiveColScrollRegion), RowColRegionIntersectionUIElement)

				If Not intersectionElement Is Nothing Then
					Dim cardAreaElement As CardAreaUIElement
					For Each childElement As UIElement In intersectionElement.ChildElements
						cardAreaElement = TryCast(childElement, CardAreaUIElement)
						If Not cardAreaElement Is Nothing AndAlso cardAreaElement.Band Is Me.Band AndAlso cardAreaElement.Rows.ParentRow Is Me.ParentRow Then

							Return cardAreaElement.ScrollbarAccessibilityObject
						End If
					Next childElement
				End If
				Return Nothing
			End If
		End Get
	End Property

	''' <summary>
	''' For example, if the band's sorted columns are A, B and C and the parent is a group-by row on
	''' B (sort index 1), the result is C. A group-by row on C has no next column, so the result is
	''' Nothing. When the parent row belongs to another band, the rows here are the top grouping
	''' level, so the result is A.
	''' </summary>
	Friend ReadOnly Property GroupByColumn() As UltraGridColumn
		Get
			' Returns the column that the rows of this child band are 
			' grouped by.
			'
			If Not Me.IsGroupByChildBand Then Return Nothing

			If Me.Band.HasGroupBySortColumns Then
				If Me.ParentRow.Band IsNot Me.Band Then
					' The parent row is not part of the sort hierarchy of the band 
					' of this childband, so the first sorted column should be grouped
					' anyways.
					'
					Return Me.Band.SortedColumns(0)
				ElseIf TypeOf Me.ParentRow Is UltraGridGroupByRow Then
					Dim groupbyRow As UltraGridGroupByRow = DirectCast(Me.ParentRow, UltraGridGroupByRow)
					Dim sortIndex As Integer = groupbyRow.Band.SortedColumns.IndexOf(groupbyRow.Column)
					If sortIndex >= 0 Then
						Dim column As UltraGridColumn = Nothing
						' Grab the very next valid sort column.
						'
						If 1 + sortIndex < groupbyRow.Band.SortedColumns.Count Then
							column = groupbyRow.Band.SortedColumns(1 + sortIndex)
						End If
						Return column
					End If
				End If
			End If

			Return Nothing
		End Get
	End Property

	''' <summary>
	''' Follows the same path as GroupByColumn, but on the group-by-row branch it also requires that
	''' the next sorted column is itself a group-by column.
	''' </summary>
	Friend ReadOnly Property IsGroupByChildBand() As Boolean
		Get
			If Me.Band.HasGroupBySortColumns Then
				If Me.ParentRow.Band IsNot Me.Band Then
					' The parent row is not part of the sort hierarchy of the band 
					' of this childband.
					'
					Return Me.Band.HasGroupBySortColumns
				ElseIf TypeOf Me.ParentRow Is UltraGridGroupByRow Then
					Dim groupbyRow As UltraGridGroupByRow = DirectCast(Me.ParentRow, UltraGridGroupByRow)
					Dim sortIndex As Integer = groupbyRow.Band.SortedColumns.IndexOf(groupbyRow.Column)
					If sortIndex >= 0 Then
						Dim column As UltraGridColumn = Nothing
						' Grab the very next valid sort column.
						'
						If 1 + sortIndex < groupbyRow.Band.SortedColumns.Count Then
							column = groupbyRow.Band.SortedColumns(1 + sortIndex)
						End If
						If Not column Is Nothing AndAlso column.IsGroupByColumn Then Return True
					End If
				End If
			End If

			Return False
		End Get
	End Property

	''' <summary>
	''' The collection is created on first access and dirtied, so its rows are loaded when it is
	''' next used. Callers that must not force this check HaveRowsBeenInitialized first.
	''' </summary>
	Public ReadOnly Property Rows() As RowsCollection
		Get
			' Get the collection.
			'
			If Me.rowsValue Is Nothing Then
				Me.rowsValue = New RowsCollection(Me.Band, Me.ParentRow)
				Me.rowsValue.DirtyRows()
			End If

			Return Me.rowsValue
		End Get
	End Property

	Friend ReadOnly Property HaveRowsBeenInitialized() As Boolean
		Get
			' Becomes False again after OnDispose clears the field.
			Return Not System.Object.ReferenceEquals(Nothing, Me.rowsValue)
		End Get
	End Property

	Friend ReadOnly Property TopLevelRows() As RowsCollection
		Get
			Return Me.Rows.TopLevelRowsCollection
		End Get
	End Property

	#Region "IScrollableRowCountManagerOwner Implementation"

	''' <summary>
	''' Child rows count as scrollable only in a multi-band view style and only when the band is not
	''' hidden.
	''' </summary>
	Private ReadOnly Property IScrollableRowCountManagerOwner_CanScrollChildRows() As Boolean Implements IScrollableRowCountManagerOwner.CanScrollChildRows
		Get
			Return Me.Band.Layout.ViewStyleImpl.IsMultiBandDisplay AndAlso Not Me.bandValue.HiddenResolved
		End Get
	End Property

	Private ReadOnly Property IScrollableRowCountManagerOwner_Layout() As UltraGridLayout Implements IScrollableRowCountManagerOwner.Layout
		Get
			Return Me.bandValue.Layout
		End Get
	End Property

	Private ReadOnly Property IScrollableRowCountManagerOwner_ScrollableRowCountManager() As ScrollableRowCountManager Implements IScrollableRowCountManagerOwner.ScrollableRowCountManager
		Get
			If Me.scrollableRowCountManagerValue Is Nothing Then
				' The manager is chained under the parent row's manager, so the parent row must
				' implement IScrollableRowCountManagerOwner or the DirectCast throws. Registering
				' the child managers reads Rows, which creates the rows collection.
				Me.scrollableRowCountManagerValue = New ScrollableRowCountManager(DirectCast(Me.ParentRow, IScrollableRowCountManagerOwner).ScrollableRowCountManager, Me, True)
				Me.scrollableRowCountManagerValue.SetChildScrollableRowCountManagers(Me.Rows)
			End If

			Return Me.scrollableRowCountManagerValue
		End Get
	End Property

	Private Sub IScrollableRowCountManagerOwner_OnRowCountDirtied() Implements IScrollableRowCountManagerOwner.OnRowCountDirtied
		' Any change to the row count bumps the layout-wide version, so cached scroll counts are
		' rebuilt.
		Me.Band.Layout.BumpScrollableRowCountVersion()
	End Sub

	#End Region ' IScrollableRowCountManagerOwner Implementation

	''' <summary>
	''' The key always mirrors the band's key and cannot be assigned.
	''' </summary>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public Overrides Property Key() As String
		Get
			Return Me.bandValue.Key
		End Get

		Set(ByVal Value As String)
			Throw New NotSupportedException(SR.GetString("LER_NotSupportedException_345"))
		End Set
	End Property


	#Region "IDisposable"

	Protected Overrides Sub OnDispose()
		' Dispose of the rows collection.
		'
		If Not Me.rowsValue Is Nothing Then
			Me.rowsValue.Dispose()
		End If
		' Clearing the field makes HaveRowsBeenInitialized report False, and a later Rows read
		' builds a new collection.
		Me.rowsValue = Nothing
		MyBase.OnDispose()
	End Sub

	#End Region

	#Region "Private/Internal/Friend Members and Methods"
	Private bandValue As UltraGridBand
	Private parentCollection As ChildBandsCollection
	Private rowsValue As RowsCollection = Nothing
	Private cardLabelsAccessibilityObjectValue As AccessibleObject

	#Region "ScrollableRowCountManager"
	Private scrollableRowCountManagerValue As ScrollableRowCountManager = Nothing
	#End Region ' ScrollableRowCountManager

	#End Region
End Class

''' <summary>
''' Holds the child bands of one parent row. It is read-only to outside code and filled only through
''' InternalAdd.
''' </summary>
Public Class ChildBandsCollection
	Inherits KeyedSubObjectsCollectionBase

	Friend Sub New(ByVal parentRow As UltraGridRow)
		If parentRow Is Nothing Then Throw New ArgumentNullException(SR.GetString("LE_ArgumentNullException_45"))

		Me.parentRowValue = parentRow
	End Sub

	#Region "Introduced Public Members/Properties"

	Public Overrides ReadOnly Property IsReadOnly() As Boolean
		Get
			Return True
		End Get
	End Property

	Public ReadOnly Property ParentRow() As UltraGridRow
		Get
			Return Me.parentRowValue
		End Get
	End Property

	Default Public ReadOnly Property Item(ByVal index As Integer) As UltraGridChildBand
		Get
			Return CType(MyBase.GetItem(index), UltraGridChildBand)
		End Get
	End Property

	Default Public ReadOnly Property Item(ByVal key As String) As UltraGridChildBand
		Get
			Return CType(MyBase.GetItem(key), UltraGridChildBand)
		End Get
	End Property

	''' <summary>
	''' Matches by reference with a linear scan and returns Nothing when no child band uses the
	''' given band.
	''' </summary>
	Default Public ReadOnly Property Item(ByVal band As UltraGridBand) As UltraGridChildBand
		Get
			For i As Integer = 0 To Me.Count - 1
				If Me(i).Band Is band Then Return Me(i)
			Next i

			Return Nothing
		End Get
	End Property

	''' <summary>
	''' Reading Rows here creates the rows collection of each child band it reaches. A visible
	''' template add row counts only when rowTypes is exactly TemplateAddRow.
	''' </summary>
	Friend Function HasChildRowsInternal(ByVal rowTypes As IncludeRowTypes) As Boolean
		For Each childBand As UltraGridChildBand In Me
			If childBand.Rows.Count > 0 Then
				Return True
			End If

			If IncludeRowTypes.TemplateAddRow = rowTypes AndAlso childBand.Rows.IsTemplateAddRowVisible Then
				Return True
			End If
		Next childBand

		Return False
	End Function

	Public ReadOnly Property HasChildRows() As Boolean
		Get
			' Only data rows count here, so a band showing just a template add row reports no
			' child rows.
			Return HasChildRowsInternal(IncludeRowTypes.DataRowsOnly)
		End Get
	End Property

	Friend Sub Refresh(ByVal action As RefreshRow, ByVal refreshDescendantRows As Boolean)
		For Each childBand As UltraGridChildBand In Me
			' Skipping uninitialized bands keeps a refresh from creating rows collections that
			' nobody has asked for.
			If childBand.HaveRowsBeenInitialized Then
				childBand.Rows.Refresh(action, refreshDescendantRows)
			End If
		Next childBand
	End Sub

	Public ReadOnly Property FirstRow() As UltraGridRow
		Get
			Return GetFirstRow(False, IncludeRowTypes.DataRowsOnly)
		End Get
	End Property

	Public ReadOnly Property LastRow() As UltraGridRow
		Get
			Return Me.GetLastRow(False, IncludeRowTypes.DataRowsOnly)
		End Get
	End Property

	''' <summary>
	''' Child bands are walked in order. A template add row at the top wins, then the first data
	''' row, then a template add row at the bottom; otherwise the walk moves to the next band. For
	''' example, if band 0 is empty with its template row at the bottom, it is returned under
	''' TemplateAddRow. Under DataRowsOnly the location is None, so the walk goes on to band 1.
	''' </summary>
	Friend Function GetFirstRow(ByVal excludeCardBands As Boolean, ByVal rowTypes As IncludeRowTypes) As UltraGridRow
		For i As Integer = 0 To Me.Count - 1
			If Not excludeCardBands OrElse Not Me(i).Band.CardView Then
				Dim rows As RowsCollection = Me(i).Rows
				' The template location is resolved only when template rows are requested;
				' otherwise None turns off both template branches.
				Dim templateRowLocation As TemplateAddRowLocation = If(IncludeRowTypes.TemplateAddRow = rowTypes, rows.TemplateRowLocationResolved, TemplateAddRowLocation.None)

				If TemplateAddRowLocation.Top = templateRowLocation Then
					Return rows.TemplateAddRow
				End If

				If rows.Count > 0 Then
					Return rows(0)
				ElseIf TemplateAddRowLocation.Bottom = templateRowLocation Then
					Return rows.TemplateAddRow
				End If
			End If
		Next i

		Return Nothing
	End Function

	''' <summary>
	''' The search starts one past the given band and returns the first later band that passes the
	''' card-view filter.
	''' </summary>
	Friend Function GetNextChildBand(ByVal band As UltraGridChildBand, ByVal excludeCardBands As Boolean) As UltraGridChildBand
		Dim index As Integer = Me.IndexOf(band) + 1
		If index >= 0 AndAlso index < Me.Count Then
			While index < Me.Count
				If Not excludeCardBands OrElse Not Me(index).Band.CardView Then
					Return Me(index)
				End If

				index += 1
			End While
		End If

		Return Nothing
	End Function

	''' <summary>
	''' Mirror of GetNextChildBand, walking back from the band before the given one.
	''' </summary>
	Friend Function GetPreviousChildBand(ByVal band As UltraGridChildBand, ByVal excludeCardBands As Boolean) As UltraGridChildBand
		' Get the actual index.
		'
		Dim index As Integer = Me.IndexOf(band) - 1
		If index >= 0 Then
			While index >= 0
				If Not excludeCardBands OrElse Not Me(index).Band.CardView Then
					Return Me(index)
				End If

				index -= 1
			End While
		End If

		Return Nothing
	End Function

	''' <summary>
	''' The mirror of GetFirstRow, walking from the last child band. A bottom template row wins,
	''' then the last data row, then a top template row.
	''' </summary>
	Friend Function GetLastRow(ByVal excludeCardBands As Boolean, ByVal rowTypes As IncludeRowTypes) As UltraGridRow
		For i As Integer = Me.Count - 1 To 0 Step -1
			If Not excludeCardBands OrElse Not Me(i).Band.CardView Then
				Dim rows As RowsCollection = Me(i).Rows
				Dim templateRowLocation As TemplateAddRowLocation = If(IncludeRowTypes.TemplateAddRow = rowTypes, rows.TemplateRowLocationResolved, TemplateAddRowLocation.None)

				If TemplateAddRowLocation.Bottom = templateRowLocation Then
					Return rows.TemplateAddRow
				End If

				If rows.Count > 0 Then
					Return rows(rows.Count - 1)
				ElseIf TemplateAddRowLocation.Top = templateRowLocation Then
					Return rows.TemplateAddRow
				End If
			End If
		Next i

		Return Nothing
	End Function

	#End Region

	#Region "Overridden Protected Members/Properties"

	Protected Overrides ReadOnly Property InitialCapacity() As Integer
		Get
			Return 1
		End Get
	End Property

	''' <summary>
	''' Reading passes through to the base collection; assigning the whole set is rejected.
	''' </summary>
	Public Overrides Property All() As Object()
		Get
			Return MyBase.All
		End Get

		Set(ByVal Value As Object())
			Throw New NotSupportedException
		End Set
	End Property

	#End Region

	#Region "Internal Members"

	''' <summary>
	''' Narrows the base add to UltraGridChildBand items, the only way entries enter this read-only
	''' collection.
	''' </summary>
	Friend Shadows Function InternalAdd(ByVal ChildBand As UltraGridChildBand) As Integer
		Return MyBase.InternalAdd(ChildBand)
	End Function

	Friend Shadows Sub InternalClear()
		MyBase.InternalClear()
	End Sub

	#End Region 'Internal Members

	#Region "Public Members/Properties"

	#Region "Enumerator Property"

	Public ReadOnly Property Enumerator() As ChildBandEnumerator
		Get
			Return New ChildBandEnumerator(Me)
		End Get
	End Property

	#End Region 'Enumerator Property

	Public Overrides ReadOnly Property AllowDuplicateKeys() As Boolean
		Get
			Return True
		End Get
	End Property

	#End Region 'Public Members/Properties

	#Region "IDisposable"

	''' <summary>
	''' Disposes each child band, which disposes its rows, before the base collection itself is
	''' disposed.
	''' </summary>
	Protected Overrides Sub OnDispose()
		Dim i As Integer
		For i = 0 To Me.List.Count - 1
			Dim childBand As UltraGridChildBand = TryCast(Me.List(i), UltraGridChildBand)

			If Not childBand Is Nothing Then
				childBand.Dispose()
			End If
		Next i

		MyBase.OnDispose()
	End Sub

	#End Region

	#Region "Private/Internal/Friend Members and Methods"

	''' <summary>
	''' Flattens the children of all child bands into one range. For example, with counts of 3 and
	''' 2, index 4 becomes 4 - 3 = 1 in the second band. Out-of-range indexes give Nothing.
	''' </summary>
	Friend Function GetAccessibleChild(ByVal index As Integer) As AccessibleObject
		For Each band As UltraGridChildBand In Me
			Dim childCount As Integer = band.GetAccessibleChildCount()

			If index >= 0 AndAlso index < childCount Then Return band.GetAccessibleChild(index)

			index -= childCount
		Next band

		Return Nothing
	End Function

	Friend Function GetAccessibleChildCount() As Integer
		Dim total As Integer = 0
		For Each band As UltraGridChildBand In Me
			total += band.GetAccessibleChildCount()
		Next band

		Return total
	End Function

	Private parentRowValue As UltraGridRow

	#End Region
End Class

''' <summary>
''' Typed enumerator over a ChildBandsCollection; Current casts the untyped base item to
''' UltraGridChildBand.
''' </summary>
Public Class ChildBandEnumerator
	Inherits DisposableObjectEnumeratorBase

	Public Sub New(ByVal ChildBands As ChildBandsCollection)
		MyBase.New(ChildBands)
	End Sub

	Public Shadows ReadOnly Property Current() As UltraGridChildBand
		Get
			Return CType(DirectCast(Me, IEnumerator).Current, UltraGridChildBand)
		End Get
	End Property
End Class

#End Region ' Grid Specific Hierarchy Objects
