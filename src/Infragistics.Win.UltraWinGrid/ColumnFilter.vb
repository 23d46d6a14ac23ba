#Region "Namespaces"

Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports Infragistics.Shared
Imports Infragistics.Shared.Serialization

#End Region

#Region "ColumnFilter class"

''' <summary>
''' Defines filter criteria that may be applied to a specific column.
''' </summary>
<Serializable()>
Public Class ColumnFilter
	Inherits KeyedSubObjectBase
	Implements ISerializable


#Region "Member variables"

	Private logicalOperatorValue As FilterLogicalOperator
	Private columnValue As UltraGridColumn = Nothing
	Private filterConditionsValue As FilterConditionsCollection = Nothing

	Private serializedColumnId As SerializedColumnID = Nothing

#End Region '  Member variables

#Region "Constructors"

	Friend Sub New(ByVal column As UltraGridColumn)
		If column Is Nothing Then Throw New ArgumentNullException(SR.GetString("LE_ArgumentNullException_149"), SR.GetString("LE_ArgumentNullException_103"))

		Me.columnValue = column
		Me.logicalOperatorValue = FilterLogicalOperator.And
	End Sub

	''' <summary>
	''' Initializes a new instance of the <see cref="ColumnFilter"/> class
	''' </summary>
	''' <param name="column">The column to which this ColumnFilter belongs</param>
	''' <param name="logicalOperator">The logical operator that will be applied to the conditions in the FilterConditions collection.</param>
	''' <seealso cref="ColumnFilter.FilterConditions"/>
	Public Sub New(ByVal column As UltraGridColumn, ByVal logicalOperator As FilterLogicalOperator)
		Me.New(column)

		Me.logicalOperatorValue = logicalOperator
	End Sub

	''' <summary>
	''' Deserializing leaves columnValue as Nothing. The saved column id is kept so that
	''' CanInitializeFrom can match this filter to a real column in a band.
	''' </summary>
	Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
		' loop thru all the serialization entries in the SerializationInfo object
		' and deserialize them based on the their name that we set when we serialized
		' them.
		For Each entry As SerializationEntry In info

			Select Case entry.Name
				Case "Tag"
					Me.DeserializeTag(entry)
				Case "Key"
					Me.Key = CType(Utils.DeserializeProperty(entry, GetType(String), Me.Key), String)
				Case "LogicalOperator"
					Me.logicalOperatorValue = CType(Utils.DeserializeProperty(entry, GetType(FilterLogicalOperator), Me.logicalOperatorValue), FilterLogicalOperator)
				Case "Column"
					Me.serializedColumnId = CType(Utils.DeserializeProperty(entry, GetType(SerializedColumnID), Nothing), SerializedColumnID)
				Case "FilterConditions"
					Me.filterConditionsValue = CType(Utils.DeserializeProperty(entry, GetType(FilterConditionsCollection), Nothing), FilterConditionsCollection)
			End Select
		Next entry
	End Sub

#End Region '  Constructors

#Region "Properties"

	''' <summary>
	''' Returns the column to which this ColumnFilter belongs.
	''' </summary>
	Public ReadOnly Property Column() As UltraGridColumn
		Get
			Return Me.columnValue
		End Get
	End Property

	''' <summary>
	''' Returns the collection of <see cref="FilterCondition"/>s. The collection will be empty
	'''if there are no active filter conditions associated with this column.
	''' </summary>
	''' <remarks>
	''' Conditions can be added to this collection by calling <see cref="FilterConditionsCollection.Add"/> or <see cref="FilterConditionsCollection.AddRange"/>
	''' methods.
	''' </remarks>
	Public ReadOnly Property FilterConditions() As FilterConditionsCollection
		Get
			' The collection is created lazily. HasFilterConditions and the serialize and
			' reset methods read the field instead, so they do not create it.
			If Me.filterConditionsValue Is Nothing Then
				Me.filterConditionsValue = New FilterConditionsCollection(Me)

				' If the filter conditions collection is cleared out, then we need to 
				' post a sync message to refresh the element tree.
				'
				AddHandler Me.filterConditionsValue.SubObjectPropChanged, MyBase.SubObjectPropChangeHandler
			End If

			Return Me.filterConditionsValue
		End Get
	End Property

	''' <summary>
	''' Get or set how the filter conditions should be combined. By default, the LogicalOperator
	'''property is set to And.
	''' </summary>
	''' <remarks>
	''' <seealso cref="ColumnFilter.FilterConditions"/>
	''' <seealso cref="ColumnFilter.LogicalOperator"/>
	''' <seealso cref="FilterLogicalOperator"/>
	''' </remarks>
	Public Property LogicalOperator() As FilterLogicalOperator
		Get
			Return Me.logicalOperatorValue
		End Get
		Set(ByVal Value As FilterLogicalOperator)
			' Setting the current value again does nothing: it is not validated and raises no
			' notification.
			If Value <> Me.logicalOperatorValue Then
				If Not System.Enum.IsDefined(GetType(FilterLogicalOperator), Value) Then
					Throw New InvalidEnumArgumentException(SR.GetString("LE_ArgumentException_104"), CInt(Value), GetType(FilterLogicalOperator))
				End If

				Me.logicalOperatorValue = Value
				Me.NotifyPropChange(PropertyIds.LogicalOperator)
			End If
		End Set
	End Property

#End Region '  Properties

#Region "Methods"

#Region "Friend/Private Methods"

	Friend Sub InitializeFrom(ByVal source As ColumnFilter)
		' The tag is copied only when the source would save it, so a default tag on the source
		' does not overwrite this one.
		If source.ShouldSerializeTag() Then
			Me.tagValue = source.tagValue
		End If

		Me.FilterConditions.InitializeFrom(source.FilterConditions)

		' The field is set directly, bypassing the property's validation and change
		' notification.
		Me.logicalOperatorValue = source.logicalOperatorValue
	End Sub

	Friend Function CanInitializeFrom(ByVal sourceFilter As ColumnFilter) As Boolean
		Dim sourceColumn As UltraGridColumn = sourceFilter.columnValue

		' A saved id with a non-empty key is resolved against this band, so a deserialized
		' filter with no column can still match. Otherwise the source's own column is
		' compared.
		If sourceFilter.serializedColumnId IsNot Nothing _
		 AndAlso sourceFilter.serializedColumnId.Key.Length > 0 Then
			sourceColumn = Me.Column.Band.GetMatchingColumn(sourceFilter.serializedColumnId)
		End If

		' If the column is same, don't need to check the column keys since checking 
		' for reference equality is a lot more efficient. Keeping this here just in
		' case a standalone column filter that doesn't belong to a column exists.
		'
		If Me.Column Is sourceColumn Then
			Return True
		End If

		If sourceColumn IsNot Nothing AndAlso Me.Column IsNot Nothing AndAlso Me.Column.Key IsNot Nothing AndAlso Me.Column.Key.Equals(sourceColumn.Key) Then
			Return True
		End If

		Return False
	End Function

	Friend ReadOnly Property HasFilterConditions() As Boolean
		Get
			' False when the conditions collection was never created or is empty. That lets
			' DoesRowPassFilters accept the row without building the collection.
			Return Not (Me.filterConditionsValue Is Nothing) AndAlso Me.filterConditionsValue.Count > 0
		End Get
	End Property

	Friend Function DoesRowPassFilters(ByVal row As UltraGridRow) As Boolean
		' If no filter conditions, then the row passes the filter
		'
		If Not Me.HasFilterConditions Then
			Return True
		End If

		Dim filterColumn As UltraGridColumn = Me.Column

		If filterColumn Is Nothing Then
			Return True
		End If

		' A filter only judges rows of its own column's band. Rows from other bands pass.
		If filterColumn.Band IsNot row.Band Then
			Return True
		End If

		' And stops at the first failing condition and Or stops at the first passing one, so
		' later conditions are not evaluated.
		If FilterLogicalOperator.And = Me.LogicalOperator Then
			Dim retVal As Boolean = True

			For i As Integer = 0 To Me.FilterConditions.Count - 1
				Dim condition As FilterCondition = Me.FilterConditions(i)

				Dim itemMeetsCriteria As Boolean = condition.MeetsCriteria(row)

				retVal = If(retVal = False, False, itemMeetsCriteria)

				If retVal = False Then
					Exit For
				End If
			Next i

			Return retVal
		Else
			If FilterLogicalOperator.Or = Me.LogicalOperator Then
				Dim retVal As Boolean = False

				For i As Integer = 0 To Me.FilterConditions.Count - 1
					Dim condition As FilterCondition = Me.FilterConditions(i)

					Dim itemMeetsCriteria As Boolean = condition.MeetsCriteria(row)

					retVal = If(retVal = True, True, itemMeetsCriteria)

					If retVal = True Then
						Exit For
					End If
				Next i

				Return retVal
			End If
		End If

		' An operator that is neither And nor Or lets every row pass.
		Return True
	End Function

	Friend Sub ClearFilterConditions()
		If Not Me.filterConditionsValue Is Nothing Then
			Me.filterConditionsValue.Clear()
		End If
	End Sub

	Friend Function ShouldSerialize() As Boolean
		Return Me.ShouldSerializeLogicalOperator() OrElse Me.ShouldSerializeFilterConditions()
	End Function

	Friend Sub Reset()
		Me.ResetLogicalOperator()

		Me.ResetFilterConditions()
	End Sub

	Friend Function ShouldSerializeLogicalOperator() As Boolean
		' And is the default, so only Or or another operator is saved.
		Return FilterLogicalOperator.And <> Me.LogicalOperator
	End Function

	Friend Sub ResetLogicalOperator()
		Me.LogicalOperator = FilterLogicalOperator.And
	End Sub

	Friend Function ShouldSerializeFilterConditions() As Boolean
		Return Not Me.filterConditionsValue Is Nothing AndAlso Me.filterConditionsValue.Count > 0
	End Function

	Friend Sub ResetFilterConditions()
		If Not Me.filterConditionsValue Is Nothing Then
			Me.filterConditionsValue.Clear()
		End If
	End Sub

	Friend Function Clone() As ColumnFilter
		' The clone belongs to the same column and gets its conditions, operator and tag from
		' InitializeFrom.
		Dim clonedCF As New ColumnFilter(Me.Column)

		clonedCF.InitializeFrom(Me)

		Return clonedCF
	End Function

#End Region '  Friend/Private Methods

	''' <summary>
	''' Changes inside the conditions bubble up as a change to this filter.
	''' </summary>
	Protected Overrides Sub OnSubObjectPropChanged(ByVal propChange As PropChangeInfo)
		Me.NotifyPropChange(PropertyIds.ColumnFilter)
	End Sub

	Private Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
		' Serialize the tag
		' 
		Me.SerializeTag(info)

		' Serialize out the key
		Utils.SerializeProperty(info, "Key", Me.Key)

		' serialize the logical operator if it's not the default
		If Me.ShouldSerializeLogicalOperator() Then
			Utils.SerializeProperty(info, "LogicalOperator", Me.LogicalOperator)
		End If

		' A filter attached to a column writes that column's id as the band gives it now. A
		' detached, deserialized filter writes back the id it was read with, so saving again
		' does not lose the column.
		If Not Me.Column Is Nothing Then
			Dim id As SerializedColumnID = Me.Column.Band.GetSerializedColumnId(Me.Column)
			If Not id Is Nothing Then
				Utils.SerializeProperty(info, "Column", id)
			End If

		ElseIf Not Me.serializedColumnId Is Nothing Then
			Utils.SerializeProperty(info, "Column", Me.serializedColumnId)
		End If

		If Me.ShouldSerializeFilterConditions() Then
			Utils.SerializeProperty(info, "FilterConditions", Me.FilterConditions)
		End If
	End Sub
#End Region '  Methods

End Class

#End Region '  ColumnFilter class

#Region "ColumnFiltersCollection class"

'''<summary>
'''A collection of <b>ColumnFilter</b> objects that describes active column filtering 
'''for a band or the grid's dataview.
'''</summary>
<Serializable()> _
Public Class ColumnFiltersCollection
	Inherits KeyedSubObjectsCollectionBase
	Implements ISerializable


#Region "Member variables"

	Protected ReadOnly Overrides Property InitialCapacity() As Integer
		Get
			' Capacity starts at the column count, since the list ends up holding one slot per
			' column.
			If Not (Me.Band Is Nothing) AndAlso Not (Me.Band.Columns Is Nothing) Then
				Return Me.Band.Columns.Count
			End If

			Return 10
		End Get
	End Property

	Private columnsCollectionVersion As Integer = -1
	Private bandValue As UltraGridBand = Nothing
	Private inSynchronizeWithColumnsColection As Boolean = False

#End Region '  Member variables

#Region "Constructors"

	Friend Sub New(ByVal band As UltraGridBand)
		If Nothing Is band Then
			Throw New ArgumentNullException(SR.GetString("LE_ArgumentNullException_104"), SR.GetString("LE_ArgumentNullException_319"))
		End If

		Me.bandValue = band
	End Sub

	Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
		Dim entry As SerializationEntry

		For Each entry In info
			' Entries are recognised by type, not by name. Only the Tag entry is read by name.
			If entry.ObjectType Is GetType(ColumnFilter) Then
				Dim filter As ColumnFilter = _
					 CType(Utils.DeserializeProperty(entry, GetType(ColumnFilter), Nothing), ColumnFilter)

				If Not filter Is Nothing Then
					Me.InternalAdd(filter)
				End If
			Else
				Select Case entry.Name
					Case "Tag"
						MyBase.DeserializeTag(entry)
				End Select
			End If
		Next entry
	End Sub

#End Region '  Constructors

#Region "Properties"

	'''<summary>
	'''Returns all the columns in a <b>Band</b>.
	'''</summary>
	'''<remarks>
	''' <p class="body">Unlike most collections returned as All by the <b>CollectionBase</b> class, 
	''' the return value will always include an element for every column in the band, even those 
	''' for which a filter has not been defined. This ensures that filters can be added by using 
	''' the Item property to index into the collection.</p>
	'''</remarks>
	Public Overrides Property All() As Object()
		Get
			SynchronizeWithColumnsColection()

			' Every column gets an element. Reading this creates a filter for every column
			' that has none.
			Dim items(Me.Count - 1) As Object

			Dim i As Integer

			For i = 0 To Me.Count - 1
				items(i) = Me.GetItem(i)
			Next i

			Return items
		End Get
		Set(ByVal value As Object())
			' Can't set items of this collection
			'
			Throw New NotSupportedException()
		End Set
	End Property

	Public Overrides ReadOnly Property IsReadOnly() As Boolean
		Get
			' Entries follow the band's columns, so they cannot be added or removed through
			' the collection.
			Return True
		End Get
	End Property

	Private ReadOnly Property Band() As UltraGridBand
		Get
			Return Me.bandValue
		End Get
	End Property

#End Region '  Properties

#Region "Methods"

#Region "Private/Internal Methods"

	Private Sub InternalClearHelper()
		Dim i As Integer
		For i = 0 To Me.List.Count - 1
			Dim filter As ColumnFilter = TryCast(Me.List.Item(i), ColumnFilter)

			If filter IsNot Nothing Then
				' Handlers are removed before clearing so that removed filters no longer raise
				' change notifications for this collection.
				RemoveHandler filter.SubObjectPropChanged, MyBase.SubObjectPropChangeHandler
			End If

		Next i

		MyBase.InternalClear()
	End Sub

	Private Sub InternalRemoveHelper(ByVal index As Integer)
		Dim filter As ColumnFilter = TryCast(Me.List.Item(index), ColumnFilter)

		If filter IsNot Nothing Then
			' If the list at that index contains an element, we have to unhook from the handler.
			' 
			RemoveHandler filter.SubObjectPropChanged, MyBase.SubObjectPropChangeHandler
		End If

		MyBase.InternalRemove(index)
	End Sub

	Private Sub SynchronizeWithColumnsColection()
		' Prevent reentrancy
		If Me.inSynchronizeWithColumnsColection Then
			Return
		End If

		Me.inSynchronizeWithColumnsColection = True

		Try
			Dim columns As ColumnsCollection = Me.Band.Columns

			Dim columnsCount As Integer = columns.Count

			' Nothing to do only when both the count and the band's columns version are
			' unchanged. A reorder keeps the count the same, so the version check is needed as
			' well.
			If columnsCount = Me.List.Count AndAlso _
				columnsCollectionVersion = Me.Band.ColumnsVersion Then

				Return
			End If

			If columnsCount = 0 Then
				Me.InternalClearHelper()

				Return
			End If

			' first set the capacity to the current count to avoid performance penalty
			'
			Me.List.Capacity = Me.List.Count

			Dim i As Integer
			Dim columnIndex As Integer

			' insert nulls for any columnFilters for which we don't have a columnFilter yet
			' and remove any extra columnFilters
			'
			i = 0
			' Keeps the rule that list slot i holds the filter for column i or Nothing. A
			' filter whose column index is below its slot is treated as a duplicate, and i is
			' stepped back so the shifted slots are checked again. One whose index is above
			' its slot gets Nothing inserted ahead of it until they match; a filter for column
			' 2 found in slot 0 gets two Nothings and ends up in slot 2.
			Do While i < Me.List.Count
				If Not (Me.List.Item(i) Is Nothing) Then
					columnIndex = CType(Me.List.Item(i), ColumnFilter).Column.Index

					' If the filter's column has been removed, remove the 
					' filter from the collection.
					'
					If columnIndex < 0 Then
						Me.InternalRemoveHelper(i)
						i -= 1
					ElseIf columnIndex < i Then
						' If there's a duplicate column filter, then remove it.
						'
						Me.InternalRemoveHelper(i - 1)

						i -= 2
					ElseIf columnIndex > i Then
						Me.List.Insert(i, Nothing)
					End If
				End If
				i += 1
			Loop

			If columnsCount < Me.List.Count Then
				' Handlers are removed before RemoveRange because the base remove helpers are
				' not used here.
				For i = Me.List.Count - 1 To columnsCount Step -1
					Dim cf As ColumnFilter = TryCast(Me.List.Item(i), ColumnFilter)
					If cf IsNot Nothing Then
						RemoveHandler cf.SubObjectPropChanged, MyBase.SubObjectPropChangeHandler
					End If
				Next i

				Me.List.RemoveRange(columnsCount, _
					Me.List.Count - columnsCount)
			Else
				' Missing trailing columns get Nothing placeholders. Filters are created
				' later, on first access, through GetItem.
				While columnsCount > Me.List.Count
					Me.List.Add(Nothing)
				End While
			End If

			' The version is saved only after a full pass. An early return through the
			' empty-columns branch leaves it unchanged, so the next access checks again.
			Me.columnsCollectionVersion = Me.Band.ColumnsVersion
		Finally
			Me.inSynchronizeWithColumnsColection = False
		End Try
	End Sub

	''' <summary>
	''' Keys resolve through the band's columns, so a key's index here is the column's index,
	''' which the sync keeps equal to the slot.
	''' </summary>
	Public Overrides Function IndexOf(ByVal key As String) As Integer
		If Not (Me.Band Is Nothing) Then Return Me.Band.Columns.IndexOf(key)

		Return MyBase.IndexOf(key)
	End Function

	Protected Overrides Function GetItem(ByVal key As String) As IKeyedSubObject

		' We need to synchronize with the columns collection, because otherwise indexing
		' into the collection by key won't work correctly.
		'
		Me.SynchronizeWithColumnsColection()

		Dim idx As Integer = Me.IndexOf(key)

		' An unknown column key throws an exception instead of returning Nothing.
		If idx < 0 Then
			Throw New ArgumentException(SR.GetString("LE_ArgumentException_106"), SR.GetString("LE_ArgumentException_320"))
		End If

		Return CType(Me.GetItem(idx), IKeyedSubObject)
	End Function

	Public Overrides Function GetItem(ByVal index As Integer) As Object

		' We need to synchronize with the columns collection, because otherwise indexing
		' into the collection won't work correctly.
		'
		Me.SynchronizeWithColumnsColection()

		Dim filter As ColumnFilter = CType(Me.List.Item(index), ColumnFilter)

		' Indexing creates and hooks a filter on first access, so reading Item, All or
		' Count-driven loops adds a filter object for every column touched. HasColumnFilter
		' reads the list directly and creates nothing.
		If filter Is Nothing Then
			filter = New ColumnFilter(Me.Band.Columns(index))

			AddHandler filter.SubObjectPropChanged, MyBase.SubObjectPropChangeHandler

			Me.List.Item(index) = filter
		End If

		Return filter
	End Function

	Public Overrides ReadOnly Property Count() As Integer
		Get
			' We need to synchronize with the columns collection
			'
			Me.SynchronizeWithColumnsColection()

			Return MyBase.Count
		End Get
	End Property

	'''<summary>
	'''Returns the nth <see cref="ColumnFilter"/> in the collection 
	''' when passed an index (where n is index+1).
	'''</summary>
	Default Public ReadOnly Property Item(ByVal index As Integer) As ColumnFilter
		Get
			' We need to synchronize with the columns collection, because otherwise indexing
			' into the collection won't work correctly.
			'
			Me.SynchronizeWithColumnsColection()

			Return CType(Me.GetItem(index), ColumnFilter)
		End Get
	End Property

	'''<summary>
	'''Returns the <see cref="ColumnFilter"/> with the specified Column.Key.
	'''</summary>
	Default Public ReadOnly Property Item(ByVal columnKey As String) As ColumnFilter
		Get
			' We need to synchronize with the columns collection, because otherwise indexing
			' into the collection won't work correctly.
			'
			Me.SynchronizeWithColumnsColection()

			Return CType(Me.GetItem(columnKey), ColumnFilter)
		End Get
	End Property

	'''<summary>
	'''Returns the <see cref="ColumnFilter"/> for the <see cref="UltraGridColumn"/> object.
	'''</summary>
	Default Public ReadOnly Property Item(ByVal column As UltraGridColumn) As ColumnFilter
		Get
			' We need to synchronize with the columns collection, because otherwise indexing
			' into the collection won't work correctly.
			'
			Me.SynchronizeWithColumnsColection()

			Return CType(Me.GetItem(column.Index), ColumnFilter)
		End Get
	End Property

	Friend Function HasColumnFilter(ByVal index As Integer) As Boolean
		' We need to synchronize with the columns collection, because otherwise indexing
		' into the collection won't work correctly.
		'
		Me.SynchronizeWithColumnsColection()

		Return Me.List.Item(index) IsNot Nothing
	End Function

	Friend Function HasColumnFilter(ByVal columnKey As String) As Boolean
		' We need to synchronize with the columns collection, because otherwise indexing
		' into the collection won't work correctly.
		'
		Me.SynchronizeWithColumnsColection()

		Dim index As Integer = Me.IndexOf(columnKey)

		If index < 0 Then Return False

		Return Me.List.Item(index) IsNot Nothing
	End Function

	Friend Function HasColumnFilter(ByVal column As UltraGridColumn) As Boolean
		' Looking the column up in the band returns False for a column from another band, not
		' a filter at the same index.
		Dim index As Integer = Me.Band.Columns.IndexOf(CType(column, IKeyedSubObject))

		If index < 0 Then Return False

		Return Me.HasColumnFilter(index)
	End Function

	'''<summary>
	'''Clears all filters
	'''</summary>
	'''<remarks>
	'''<p class="body">The ClearAllFilters method clears all filters.</p>
	'''</remarks>
	Public Sub ClearAllFilters()
		Dim i As Integer
		' Only conditions are cleared. The filter objects, their handlers and their operators
		' stay in place.
		For i = 0 To Me.List.Count - 1

			Dim filter As ColumnFilter = TryCast(Me.List.Item(i), ColumnFilter)

			If filter IsNot Nothing Then
				' CF will get removed with the column however it is 
				' possible to have CF's for columns that do not yet have
				' an instance.
				'
				filter.ClearFilterConditions()
			End If
		Next i
	End Sub

	Protected Overrides Sub OnSubObjectPropChanged(ByVal propChange As PropChangeInfo)
		Me.NotifyPropChange(PropertyIds.ColumnFilters)
	End Sub

	Friend Function DoesRowPassFilters(ByVal row As UltraGridRow) As Boolean
		Return Me.DoesRowPassFilters(row, Nothing)
	End Function

	Friend Function DoesRowPassFilters(ByVal row As UltraGridRow, ByVal ignoreFiltersForColumn As UltraGridColumn) As Boolean
		Dim gridBand As UltraGridBand = Me.Band

		If gridBand Is Nothing Then
			Return True
		End If

		If row.Band IsNot gridBand Then
			Return True
		End If

		' We need to synchronize with the columns collection, because otherwise indexing
		' into the collection wont work correctly.
		'
		Me.SynchronizeWithColumnsColection()

		Dim i As Integer

		For i = 0 To Me.Count - 1 ' Notice that this collection's Count property already does sync with the columns collection so this is fine.
			' HasColumnFilter guards Item here so that checking a row does not create filters
			' for columns that have none.
			If Me.HasColumnFilter(i) Then

				Dim filter As ColumnFilter = Me.Item(i)

				' The column passed as ignoreFiltersForColumn is skipped, so a row is judged
				' by every other column's filter. Any failing filter rejects the row.
				If (filter.Column IsNot ignoreFiltersForColumn) AndAlso Not filter.DoesRowPassFilters(row) Then
					Return False

				End If
			End If

		Next i

		Return True
	End Function

#End Region '  Private/Internal Methods

	Friend ReadOnly Property IsAnyColumnFilterActive() As Boolean
		Get
			For i As Integer = 0 To Me.List.Count - 1

				Dim filter As ColumnFilter = CType(Me.List.Item(i), ColumnFilter)

				If Not (filter Is Nothing) AndAlso filter.HasFilterConditions Then
					Return True
				End If
			Next i

			Return False
		End Get
	End Property

	Private Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
		' Serialize the tag
		' 
		Me.SerializeTag(info)

		If Me.List.Count > 0 Then
			Dim i As Integer
			For i = 0 To Me.List.Count - 1
				Dim filter As ColumnFilter = TryCast(Me.List.Item(i), ColumnFilter)

				If filter IsNot Nothing Then
					' Each entry is named by its list slot, but the deserializing constructor
					' ignores the name and adds every ColumnFilter entry in order.
					Utils.SerializeProperty(info, i.ToString(), filter)
				End If
			Next i
		End If
	End Sub

	Friend Sub InitializeFrom(ByVal source As ColumnFiltersCollection, ByVal categories As PropertyCategories)
		' Returns without copying unless categories shares a bit with the mask 4100.
		If 0 = (4100 And CInt(categories)) Then
			Return
		End If

		If source.ShouldSerializeTag() Then
			Me.tagValue = source.tagValue
		End If

		' Filters are cleared first, so a local column with no matching source filter ends
		' with no conditions. ClearAllFilters leaves LogicalOperator as it is, so a column
		' with no match keeps its current operator.
		Me.ClearAllFilters()

		Dim i As Integer

		For i = 0 To Me.Count - 1
			Dim localCF As ColumnFilter = Me.Item(i)

			Dim j As Integer

			For j = 0 To source.List.Count - 1
				Dim sourceCF As ColumnFilter = TryCast(source.List.Item(j), ColumnFilter)

				If sourceCF IsNot Nothing AndAlso localCF.CanInitializeFrom(sourceCF) Then
					localCF.InitializeFrom(sourceCF)
					' The first matching source filter wins. Any later duplicates for the same
					' column are ignored.
					Exit For
				End If
			Next j
		Next i
	End Sub

	Friend Function InternalShouldSerialize() As Boolean
		If Me.List.Count > 0 Then
			' Me.Item creates a filter for every column that has none, so this check fills
			' every slot.
			For i As Integer = 0 To Me.Count - 1
				Dim filter As ColumnFilter = Me.Item(i)

				If filter.ShouldSerialize() Then
					Return True
				End If
			Next
		End If

		Return False
	End Function


#End Region '  Methods

End Class

#End Region '  ColumnFiltersCollection
