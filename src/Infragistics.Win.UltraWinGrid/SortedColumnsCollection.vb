#Region ". Imports .."

Imports Infragistics.Shared
Imports Infragistics.Shared.Serialization
Imports Infragistics.Win
Imports System.Runtime.Serialization

#End Region ' Imports

#Region ". SortedColumnsCollection .."

''' <summary>
''' Ordered sort and group-by columns of one band. Group-by columns always form a leading run,
''' followed by the plain sorted columns. Public changes are built on a clone, offered to
''' BeforeSortChange listeners, then copied back. A clone (isClone) skips that event path, so
''' edits made to it from inside the sort process only change its own list.
''' </summary>
<Serializable()> _
Public Class SortedColumnsCollection

    Inherits Infragistics.Shared.KeyedSubObjectsCollectionBase
    Implements ISerializable

    ''' <summary>
    ''' Set while BeforeSortChange is being fired. Insert, Clear and SetSortedColumn throw while
    ''' it is set, so a handler cannot start a nested sort change.
    ''' </summary>
    Private firingBeforeSortChange As Boolean = False
    Private isClone As Boolean = False

Public Sub New(ByVal band As UltraGridBand) 

Me._band = band

    End Sub

' Get handle to the band this collection belongs to.
'
Public ReadOnly Property Band() As UltraGridBand 
Get 
Return Me._band
End Get
End Property
    Private _band As UltraGridBand

    ''' <summary>
    ''' Drops entries whose column is no longer in the band's Columns. After a removal the index
    ''' is stepped back so the entry that shifted into slot i is also checked. RemoveAt goes
    ''' through Remove, so on a non-clone collection each drop runs the full sort-change path.
    ''' </summary>
    Friend Sub VerifyColumns()
        Dim i As Integer = 0
        While i < Me.Count
            Dim index As Integer = _band.Columns.IndexOf(Me(i))
            If index < 0 Then
                Dim countBefore As Integer = Me.Count
                Me.RemoveAt(i)
                If Me.Count < countBefore Then
                    i -= 1
                End If
            End If
            i += 1
        End While
    End Sub

    ''' <summary>
    ''' True while a new sorted list is being applied and while scroll regions are being
    ''' re-positioned in OnSortChanged.
    ''' </summary>
    Friend inProcessingNewSortedColumns As Boolean = False

Friend ReadOnly Property SortVersion() As Integer
Get
Return _sortVersion
End Get
End Property
Private _sortVersion As Integer = 0

    ''' <summary>
    ''' True only between deserialization and InitBand. InitBand turns the stored IDs into
    ''' columns and then drops them.
    ''' </summary>
    Friend ReadOnly Property HasSerializedColumnIDs() As Boolean
        Get
            Return serializedColumnIDs IsNot Nothing AndAlso serializedColumnIDs.Length > 0
        End Get
    End Property
    Private serializedColumnIDs As SerializedColumnID() = Nothing

    Protected Overrides ReadOnly Property InitialCapacity() As Integer

        Get
            Return _initialCapacity
        End Get
    End Property
    Private _initialCapacity As Integer = 5


Default Public Overloads ReadOnly Property Item( ByVal index As Integer ) As UltraGridColumn
Get
Return CType(MyBase.GetItem(index), UltraGridColumn)
End Get
End Property

Default Public Overloads ReadOnly Property Item( ByVal key As String ) As UltraGridColumn
Get
Return CType(MyBase.GetItem(key), UltraGridColumn)
End Get
End Property

Friend Function AddSortedColHelper( ByVal column As UltraGridColumn ) As Integer

' SubObjectPropChanged event may be fired so attach to the event
'
AddHandler column.SubObjectPropChanged, AddressOf Me.SubObjectPropChangeHandler

Return Me.InternalAdd( column )

End Function


    ''' <summary>
    ''' While the stored IDs have not yet been resolved (Count is 0), they are written back as
    ''' they are. This keeps an unresolved collection from being saved as empty. Entry names are
    ''' slot positions, and "Count" holds only the non-null entries.
    ''' </summary>
    Private Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData

        Me.SerializeTag(info)

        If Me.HasSerializedColumnIDs AndAlso Me.Count = 0 Then

            Dim nonNullCount As Integer = 0

            Dim colID As SerializedColumnID
            For i As Integer = 0 To Me.serializedColumnIDs.Length - 1
                colID = Me.serializedColumnIDs(i)
                If colID IsNot Nothing Then
                    nonNullCount += 1
                End If
            Next

            Utils.SerializeProperty(info, "Count", nonNullCount)

            For i As Integer = 0 To Me.serializedColumnIDs.Length - 1
                colID = Me.serializedColumnIDs(i)
                If colID IsNot Nothing Then

                    Utils.SerializeProperty(info, i.ToString(), colID)

                End If
            Next

        Else

            Utils.SerializeProperty(info, "Count", Me.Count)

            For i As Integer = 0 To Me.Count - 1

                ' Unbound columns are stored relative to the bound count. For example, with 3
                ' bound columns an unbound column at Index 4 is saved as 1.
                ' ProcessSerializedColumnIDs adds the bound count back.
                Dim index As Integer = Me(i).Index
                ' Unbound columns are serialized with an index relative
                ' to the number of bound columns.
                If Not Me(i).IsBound Then
                    index -= Me.Band.Columns.BoundColumnsCount
                End If

                Dim colID As SerializedColumnID = _
                    New SerializedColumnID(index, Me(i).IsBound, Me(i).SortIndicator, Me(i).IsGroupByColumn, Me(i).Key)

                Utils.SerializeProperty(info, i.ToString(), colID)

            Next

        End If

    End Sub

    ''' <summary>
    ''' Entries are read in any order. Numeric names give the slot for a SerializedColumnID.
    ''' Entries whose slot falls outside the array sized by "Count" are ignored.
    ''' </summary>
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)

        Dim enumerator As SerializationInfoEnumerator = info.GetEnumerator()

        While enumerator.MoveNext
            Dim entry As SerializationEntry = enumerator.Current
            If entry.ObjectType Is GetType(SerializedColumnID) Then

                Dim index As Integer = Integer.Parse(entry.Name)
                Dim colID As SerializedColumnID = DirectCast(Utils.DeserializeProperty(entry, GetType(SerializedColumnID), Nothing), SerializedColumnID)

                If colID IsNot Nothing AndAlso _
                    index >= 0 AndAlso _
                    index < Me.serializedColumnIDs.Length Then

                    Me.serializedColumnIDs(index) = colID

                End If
            Else
                Select Case entry.Name

                    Case "Count"

                        Dim serializedCount As Integer = DirectCast(Utils.DeserializeProperty(entry, GetType(Integer), 0), Integer)

                        ' Raises the starting capacity so restoring the list does not have to
                        ' grow it.
                        Me._initialCapacity = Math.Max(Me._initialCapacity, serializedCount)

                        ' A count of 0 gives an empty array, so HasSerializedColumnIDs stays
                        ' False.
                        ReDim Me.serializedColumnIDs(serializedCount - 1)

                    Case "Tag"

                        Me.DeserializeTag(entry)

                End Select
            End If

        End While

    End Sub


''' <summary>
''' A clone only drops the entry; the applying code carries the removal over. Otherwise the
''' column goes through SetSortedColumn with None, and its current group-by state is passed
''' so group-by versions are bumped.
''' </summary>
Public Sub Remove( ByVal column As UltraGridColumn )
' SSP 9/1/05 BR05796
' If the SortedColumns collection is a clone, that is, the call came from PositionChanged 
' event of the column, then don't go through the logic of updating sorting, etc... The
' ApplyNewSortedColumns routine will be applying the clone including the columns that
' were removed from the SortedColumns collection.
'
If Me.isClone Then
Me.InternalRemove( column )
Return
End If

' SSP 9/8/05 BR05974
' The column might be group-by in which case we need to still call SetSortedColumn
Me.SetSortedColumn( column, SortIndicator.None, column.IsGroupByColumn, False, True )
End Sub

Public ReadOnly Property IsFixedSize() As Boolean
Get
Return False
End Get
End Property


Public Sub Insert( ByVal insertIndex As Integer, ByVal column As UltraGridColumn, ByVal groupBy As Boolean )
' The target may not lie past the group-by run. For example, with group-by columns at
' 0 and 1 the largest allowed insertIndex is 2.
If insertIndex > 1 + Me.LastGroupByColIndex Then
Throw New System.ArgumentOutOfRangeException(SR.GetString("LER_Exception_334"))
End If
If column Is Nothing Then
Throw New System.ArgumentNullException(SR.GetString("LE_ArgumentNullException_268"))
End If
If SortIndicator.Disabled = column.SortIndicator Then
Throw New System.InvalidOperationException(SR.GetString("LER_Exception_335"))
End If
If column.Band IsNot Me._band Then
Throw New System.ArgumentException(SR.GetString("LE_ArgumentException_262"))
End If
If groupBy AndAlso DefaultableBoolean.False = column.AllowGroupByResolved Then
Throw New System.InvalidOperationException(SR.GetString("LE_InvalidOperationException_263"))
End If
If Me.firingBeforeSortChange Then
Throw New ArgumentException(SR.GetString("LE_ArgumentException_264"))
End If
If column.SortIndicator = SortIndicator.Disabled Then
Return
End If

' SSP 9/1/05 BR05796
Dim newSortIndicator As SortIndicator = SortIndicator.Ascending
' A column with no direction is inserted ascending. Otherwise it keeps its current
' direction.
If SortIndicator.None <> column.SortIndicator Then
newSortIndicator = column.SortIndicator
End If

' SSP 9/1/05 BR05796
' Use Clone instead of BandInternal in SetSortedColumn calls here.
'
' ----------------------------------------------------------------------------------------
Dim newSortedColumns As SortedColumnsCollection = Me.Clone()
' The event arguments carry a clone of the column, so listeners see the proposed state
' without the real column being changed.
Dim clonedColumnForEvent As UltraGridColumn = column.Clone( PosChanged.None )

' SSP 9/1/05 BR05796
' We need to send the sort indicator of the column in the event arguments.
' 
column.TempSortIndicator = newSortIndicator

' SSP 9/1/05 BR05796
' Bump the GroupByHierarchy version if the column is group by and was originally in the 
' sorted columns collection. If it wasn't already in the sorted columns collection then 
' the call to SetSortedColumn will take care of bumping the group by version.
' 
If groupBy AndAlso newSortedColumns.GetColumnIndex( column ) >= 0 Then
Dim index As Integer = newSortedColumns.GetColumnIndex( column )
If index - 1 >= 0 Then
	Dim precedingColumn As UltraGridColumn = Me( index - 1 )

	precedingColumn.GroupByHierarchyVersion += 1

	If Not ( precedingColumn.ClonedFromColumn Is Nothing ) Then
		precedingColumn.ClonedFromColumn.GroupByHierarchyVersion += 1
	End If
Else
	Me.Band.GroupByHierarchyVersion += 1
End If
End If

Try
If newSortedColumns.GetColumnIndex( column ) >= 0 Then
	Dim index As Integer = newSortedColumns.GetColumnIndex( column )
	' Removing an entry ahead of the target shifts the target down by one. For
	' example, moving a column from 0 to 2 ends up at 1.
	If index < insertIndex Then
		insertIndex -= 1
	End If

	If index >= 0 Then
		newSortedColumns.Remove( index )
	End If
End If
Catch
End Try
' ----------------------------------------------------------------------------------------

Select Case newSortIndicator
Case SortIndicator.None, SortIndicator.Disabled

Case Else
	' SSP 9/1/05 BR05796
	Dim sortedCol As UltraGridColumn = clonedColumnForEvent

	If Not sortedCol Is Nothing Then
		sortedCol.InitSortIndicator(newSortIndicator)

		' SSP 9/1/05 BR05796
		' We need to send the sort indicator of the column in the event arguments.
		' 
		sortedCol.TempSortIndicator = newSortIndicator
		sortedCol.TempIsGroupByColumn = groupBy


		' Group-by columns go at the requested slot and bump the version of
		' whatever precedes them. Plain sorted columns always go at the end.
		If groupBy Then
			newSortedColumns.InternalInsert(insertIndex, sortedCol)

			' SSP 8/17/05
			' Whenever sort order changes bump the hierarchy version number for all the
			' group-by columns so the rows get resorted.
			' We used to bump the rows' SortedColHierarchy version in the rows' 
			' UpdateSortedColHierarchyVersion. Doing it in the immediate code
			' per column is more efficient.
			'
			If insertIndex - 1 >= 0 Then
				newSortedColumns(insertIndex - 1).GroupByHierarchyVersion += 1
			Else
				Me.Band.GroupByHierarchyVersion += 1
			End If
		Else
			newSortedColumns.InternalAdd(sortedCol)
		End If
	End If
End Select

Me.ProcessNewSortedColumnsHelper(newSortedColumns, True, groupBy)

End Sub


''' <summary>
''' Lookup order is by key, then by reference, then by the column this one was cloned from,
''' and then by matching Index within the same band. The last step lets clone columns find
''' originals and the reverse. Returns -1 when nothing matches.
''' </summary>
Friend Function GetColumnIndex( ByVal column As UltraGridColumn ) As Integer
Dim index As Integer = Me.IndexOf( column.Key )
If index < 0 Then
index = MyBase.IndexOf( column )
End If
If index < 0 AndAlso column.ClonedFromColumn IsNot Nothing Then
index = MyBase.IndexOf( column.ClonedFromColumn )
End If


' SSP 5/30/03 - Exporting Feature
' Exporter creates clone columns and adds them to the band clone. So when
' looking for the column in the current sorted columns collection, the
' column supplied may be a clone column even though the sorted columns
' collection has the original column in it. In this case compare the
' indices of the column in their collections.
'
If index < 0 Then
Dim colIndex As Integer = column.Index

If colIndex < 0 AndAlso Not column.ClonedFromColumn Is Nothing Then
	colIndex = column.ClonedFromColumn.Index
End If

If colIndex >= 0 Then
	For i As Integer = 0 To Me.Count - 1
		Dim col As UltraGridColumn = Me(i)

		If Not column.Band Is col.Band Then
			Continue For
		End If

		If col.Index = colIndex OrElse _
			( Not col.ClonedFromColumn Is Nothing AndAlso col.ClonedFromColumn.Index = colIndex ) Then

			index = i
			Exit For
		End If
	Next
End If
End If
' End of SSP 5/30/03 - Exporting Feature
' ------------------------------------------------------------------------------------


Return index
End Function


''' <summary>
''' IList-style insert. An index inside the group-by run makes the column a group-by column
''' and moves it there if it is already present. The existing entry is dropped directly,
''' so its group-by flag and sort indicator are kept.
''' </summary>
Public Sub Insert( ByVal index As Integer, ByVal value As Object )
If value Is Nothing Then
Throw New System.ArgumentException(SR.GetString("LE_ArgumentException_265"))
End If

Dim column As UltraGridColumn = TryCast( value, UltraGridColumn )

If Nothing Is column Then
' Assume that this collection should contain UltraGridColumns 
Throw New System.ArgumentException(SR.GetString("LER_Exception_323", value.GetType().Name))
End If

        ' AS - 9/19/01
        ' Add our own internal subobjectpropchanged event handler
        '
        ' AS 12/7/01
        ' SubObjectPropChanged event may be fired so attach to the event
        '
        AddHandler column.SubObjectPropChanged, AddressOf Me.SubObjectPropChangeHandler

If index <= Me.LastGroupByColIndex Then

' SSP 4/27/05 BR03682
' Set the column's IsGroupByColumn to true. It was false by default before.
'
column.SetGroupByColumnStatus( True )

Try
	Dim colIndex As Integer = Me.GetColumnIndex( column )
	If colIndex >= 0 Then
		Me.InternalRemove( Me( colIndex ) )
		If colIndex < index Then
			index -= 1
		End If
	End If
Catch
End Try

Me.InternalInsert( index, column )
Else
Me.InternalInsert( index, column )
End If

End Sub


' SSP 2/10/04 - Virtual Binding
' Also marked as virtual in the base.
'
Public Overrides ReadOnly Property IsReadOnly() As Boolean
Get
Return False
End Get
End Property


' 11/9/01 JM
Friend ReadOnly Property LastGroupByColIndex() As Integer
Get
Dim i As Integer = 0

While i < Me.Count
	If Not ( Me(i).IsGroupByColumn ) Then
		Return ( i - 1 )
	End If
	i += 1
End While

If i - 1 >= 0 AndAlso Me(i - 1).IsGroupByColumn Then
	Return i - 1
End If

Return -1

End Get
End Property


Friend ReadOnly Property LastGroupByColumn() As UltraGridColumn
        Get
Dim i As Integer = Me.LastGroupByColIndex
Return If( i >= 0, Me(i), Nothing )
End Get
End Property


    ' SSP 8/8/03 UWG2010 - Row Filtering
    ' Added ClearGroupByColumns method where we need to clear all the group by columns.
    ' 
    Friend Sub ClearGroupByColumns()
        ' The flag is cleared before removal, so Remove, which passes the column's
        ' IsGroupByColumn, treats it as a plain column. The index is stepped back to re-check
        ' the shifted entry.
        Dim i As Integer = 0
        While i < Me.Count

            Dim col As UltraGridColumn = Me(i)

            If col.IsGroupByColumn Then
                col.InternalSetIsGroupByColumn(False)

                Me.RemoveAt(i)
                i -= 1
            End If
            i += 1
        End While

        Me.Band.BumpGroupByHierarchyVersion()
    End Sub

    ''' <summary>
    ''' Returns the column's position after the change, or -1 if it did not end up in the list,
    ''' for example when a listener cancelled the change.
    ''' </summary>
    Public Overloads Function Add(ByVal column As UltraGridColumn, ByVal descending As Boolean, ByVal groupBy As Boolean) As Integer
        If column Is Nothing Then
            Throw New System.ArgumentNullException(SR.GetString("LE_ArgumentNullException_266"))
        End If
        If column.Band IsNot Me._band Then
            Throw New System.ArgumentException(SR.GetString("LE_ArgumentException_267"))
        End If

        Dim sortDirection As SortIndicator = If(descending, SortIndicator.Descending, SortIndicator.Ascending)

        ' SSP 9/26/05 BR06596
        ' If this is the cloned collection, then just set the column in the collection
        ' without going through the logic of processing the sorting event, etc... As this
        ' is as per requirement i.e. if user is setting the SortedColumns property and then
        ' modifying the assigned collection.
        '
        If Me.isClone Then
            column.TempSortIndicator = sortDirection
            column.TempIsGroupByColumn = groupBy

            If Me.Contains(column) Then
                Me.InternalRemove(column)
            End If

            If groupBy Then
                ' Use 'LastGroupByColIndex + 1' as insertion point
                Dim insertIndex As Integer = 1 + Me.LastGroupByColIndex
                Me.InternalInsert(insertIndex, column)
                Return insertIndex
            Else
                Return Me.InternalAdd(column)
            End If
        End If

        Me.SetSortedColumn(column, sortDirection, groupBy, False, True)

        If Me.Contains(column) Then
            Return Me.IndexOf(column)
        End If
        Return -1
    End Function

    Public Overloads Function Add(ByVal column As UltraGridColumn, ByVal descending As Boolean) As Integer
        Return Me.Add(column, descending, False)
    End Function

    ''' <summary>
    ''' The key is resolved through the band's Columns, not through this collection.
    ''' </summary>
    Public Overloads Function Add(ByVal key As String, ByVal descending As Boolean, ByVal groupBy As Boolean) As Integer
        Return Me.Add(Me._band.Columns(key), descending, groupBy)
    End Function

    Public Overloads Function Add(ByVal key As String, ByVal descending As Boolean) As Integer
        Return Me.Add(Me._band.Columns(key), descending)
    End Function


Public Sub Remove( ByVal index As Integer )
Me.Remove( Me(index) )
End Sub


Public Sub Remove( ByVal key As String )
Me.Remove( Me(key) )
End Sub


Public Sub RemoveAt( ByVal index As Integer )
Me.Remove( Me(index) )
End Sub

''' <summary>
''' Resolves the stored IDs against the band's columns and then drops them, so later saves
''' use the live list. Handlers are attached to every entry, including restored ones.
''' </summary>
Friend Sub InitBand( ByVal owningBand As UltraGridBand ) 

Me._band = owningBand
Me.ProcessSerializedColumnIDs( Me.serializedColumnIDs )
Me.serializedColumnIDs = Nothing

For x As Integer = 0 To Me.Count - 1
Me(x).InitBand( Me._band, False )
AddHandler Me(x).SubObjectPropChanged, AddressOf Me.SubObjectPropChangeHandler
Next x

End Sub


''' <summary>
''' Each ID is matched by key first and then by stored position. IDs that match nothing are
''' skipped without error. Matches are appended after any existing entries.
''' </summary>
Private Sub ProcessSerializedColumnIDs( ByVal colids As SerializedColumnID() )
If Nothing Is colids AndAlso Not Nothing Is Me._band Then Return

Dim column As UltraGridColumn = Nothing

For i As Integer = 0 To colids.Length - 1
column = Nothing

Try
	If colids(i).Key.Length > 0 Then
		column = Me._band.Columns( colids(i).Key )
	End If
Catch
End Try

If column Is Nothing Then
	Dim index As Integer = colids(i).RelativeIndex

	If Not colids(i).Bound Then
		index += Me.Band.Columns.BoundColumnsCount
	End If

	Try
		column = Me._band.Columns( index )
	Catch
	End Try
End If

If Not Nothing Is column Then
	column.InternalSetIsGroupByColumn( colids(i).IsGroupByColumn )
	column.InitSortIndicator( colids(i).SortIndicator )
	Me.InternalAdd( column )
End If
Next i

' Group-by columns may have been restored, so the rows must regroup.
Me.Band.BumpGroupByHierarchyVersion()

End Sub


''' <summary>
''' Replaces the contents without touching column flags and without firing events. Null
''' slots are skipped.
''' </summary>
Friend Sub InitDuringDeserialization( ByVal sortedColumns() As UltraGridColumn )
MyBase.InternalClear()

For i As Integer = 0 To sortedColumns.Length - 1
If Not Nothing Is sortedColumns(i) Then
	Me.InternalAdd( sortedColumns(i) )
End If
Next i
End Sub


''' <summary>
''' Resets the group-by and sort flags before emptying the list. On a clone, only entries
''' that have an original column get reset.
''' </summary>
Friend Overloads Sub InternalClear()
Dim column As UltraGridColumn
Dim i As Integer

For i = 0 To Me.Count - 1
column = Me(i)

If Not column Is Nothing Then
	' SSP 11/12/03 Add Row Feature
	' If we are cloning moving no need to modify the original data in the original
	' band. Also clear the SortIndicator only if it was set on the original column. 
	' For group by column, we don't want to be changing the sort indicator. For non 
	' band 0 columns, initially the sort indictor will be none in both the clone and
	' the original, so we don't want to change the sort indicator of the original.
	'
	If Not Me.isClone OrElse ( Not column.ClonedFromColumn Is Nothing ) Then
		column.InternalSetIsGroupByColumn( False )

		' SSP 8/12/03 - Optimizations
		' Use InternalSetSortIndicator instead of just setting the internal field
		' because InternalSetSortIndicator also clears the cached hierarchical index
		' if necessary.
		'
		column.InternalSetSortIndicator( SortIndicator.None )
	End If
End If

Next i

MyBase.InternalClear()
End Sub

Public Overloads Sub Clear()
' SSP 9/1/05 BR05796
' If the SortedColumns collection is a clone, that is, the call came from PositionChanged 
' event of the column, then don't go through the logic of updating sorting, etc... The
' ApplyNewSortedColumns routine will be applying the clone including the columns that
' were removed from the SortedColumns collection.
'
If Me.isClone Then
Me.InternalClear( )
Return
End If

' ---------------------------------------------------------------------------------------
If Me.firingBeforeSortChange Then
Throw New ArgumentException(SR.GetString("LE_ArgumentException_264"))
End If

' SSP 8/17/05
' Calling this.Band.BumpGroupByHierarchyVersion below eventually causes the rows
' to get resorted and the sorted column hierarchy versions get updated in each of
' the rows. The extra call to BumpGroupByHierarchyVersion is unnecessary when the
' first column is not a group-by column, so it is skipped in that case.
' 
Dim shouldBumpGroupByVersion As Boolean = _
Me.Count > 0 AndAlso Me(0).IsGroupByColumn

' The clone is cleared and then applied. The group-by bump sits in Finally, so it also
' happens when applying throws.
Try

Dim newSortedColumns As SortedColumnsCollection = Me.Clone()
newSortedColumns.Clear()

Me.ProcessNewSortedColumnsHelper(newSortedColumns, True, False)
Finally
If shouldBumpGroupByVersion Then
	Me.Band.BumpGroupByHierarchyVersion()
End If
End Try
End Sub


''' <summary>
''' Core change routine. It edits a clone, offers it to BeforeSortChange when fireEvents is
''' set, and applies it unless cancelled. None or Disabled removes the column, and any other
''' indicator places it in the group-by run or at the end.
''' </summary>
Friend Sub SetSortedColumn( _
ByVal column As UltraGridColumn, _
ByVal indicator As SortIndicator, _
ByVal groupBy As Boolean, _
ByVal clearExistingNonGroupByColumns As Boolean, _
ByVal fireEvents As Boolean )

If column Is Nothing Then
Throw New System.ArgumentNullException(SR.GetString("LE_ArgumentNullException_268"))
End If

If column.Band IsNot Me._band Then
Throw New System.ArgumentException(SR.GetString("LE_ArgumentException_262"))
End If

' SSP 10/25/02
' A user is able to call these methods from within the BeforeSortChange event
' which is fired within the previous call to ProcessNewSortedColumnsDelegate
' or SortedColumnsCollection.SetSortedColumn. This will result in two nested
' calls to BeforeSortChange event. Note that this issue is not about recursively
' firing of the event even if it were to call a different method (other than this
' one) as the recursive firing of the event should be handled in one place.
' In other words even if the user were to call some other method that causes
' the same event to fire, that should also be prohibited, however that is 
' not in the scope of this issue.
'
If Me.firingBeforeSortChange Then
Throw New ArgumentException(SR.GetString("LE_ArgumentException_264"))
End If

Dim newSortedColumns As SortedColumnsCollection = Me.Clone()

' SSP 9/13/02
' The column passed in may already be a clone of a column in this collection.
'
Dim clonedColumnForEvent As UltraGridColumn = column.Clone( PosChanged.None )

' SSP 11/12/03 Add Row Feature
' Set the TempSortIndicator on the original column so if the SortIndicator
' is None, we can use the abscence of the column or presence of the column
' with SortIndicator of None in the clone to determine whether to 
' clear the column from sorted columns or enable the column for re-sorting.
'
column.TempSortIndicator = indicator

' SSP 11/12/03 Add Row Feature
' Bump the GroupByHierarchy version if the column is group by and was originally
' in the sorted columns collection. If it wasn't already then the call to 
' SetSortedColumn will take care of bumping the group by version. Also remove the
' column from the cloned newSortedColumns collection because the call to SetSortedColumn
' below will add the column in it's proper location.
'
If groupBy OrElse column.IsGroupByColumn Then
If newSortedColumns.GetColumnIndex( column ) >= 0 Then
	Dim index As Integer = newSortedColumns.GetColumnIndex( column )

	If index - 1 >= 0 Then
		Dim precedingColumn As UltraGridColumn = Me( index - 1 )

		precedingColumn.GroupByHierarchyVersion += 1

		If Not ( precedingColumn.ClonedFromColumn Is Nothing ) Then
			precedingColumn.ClonedFromColumn.GroupByHierarchyVersion += 1
		End If
	Else
		Me.Band.GroupByHierarchyVersion += 1
	End If

	newSortedColumns.Remove( index )
End If
End If

' With clearExistingNonGroupByColumns, every plain sorted column after the group-by
' run is dropped from the clone. With no group-by run, the whole clone is emptied.
If clearExistingNonGroupByColumns Then
If Me.LastGroupByColIndex >= 0 Then
	Dim i As Integer = 1 + Me.LastGroupByColIndex
	While i < newSortedColumns.Count
		newSortedColumns.RemoveAt(i)
	End While

	For o As Integer = newSortedColumns.Count - 1 To i + 1 Step -1
		newSortedColumns.RemoveAt(o)
	Next
Else
	newSortedColumns.Clear()
End If
Else
' Otherwise only this column is taken out, so it is not listed twice.
Try
	Dim colIndex As Integer = newSortedColumns.GetColumnIndex( column )
	If colIndex >= 0 Then
		newSortedColumns.Remove( colIndex )
	End If
Catch
End Try

End If

Select Case indicator

Case SortIndicator.None, SortIndicator.Disabled

Case Else

	' SSP 9/13/02
	' Use the cloned column for eventargs instead of the column in the
	' band's column collection.
	Dim sortedCol As UltraGridColumn = clonedColumnForEvent

	If Nothing Is sortedCol Then Exit Select

	sortedCol.InitSortIndicator( indicator )

	' SSP 11/12/03 Add Row Feature
	' SSP 4/14/04 UWG2562
	' Don't comment out the following code that initializes the clone column's
	' TempSortIndicator and TempIsGroupByColumn.
	'
	sortedCol.TempSortIndicator = indicator
	' ApplyNewSortedColumns reads these Temp values, not the clone's real flags,
	' to set the original column.
	sortedCol.TempIsGroupByColumn = groupBy

	If groupBy Then
		' SSP 10/25/02
		' Don't remove and add it again when the group by is already in the newSortedColumns.
		' 
		If newSortedColumns.Contains( sortedCol ) Then
			newSortedColumns.Remove( sortedCol )
		End If

		' SSP 4/14/04
		' Get the LastGroupByColIndex of the newSortedColumns clone instead of this
		' collection. The sorted columns collection returned from the GetClone call
		' above could in fact have modifided the ordering of the column in this
		' collection and thus LastGroupByColIndex can change. We are doing the same
		' thing with the call to newSortedColumns.GetColumnIndex( column ) above
		' when removing the column from newSortedColumns which returns based 
		' on the indices of the newSortedColumns, newSortedColumns.Remove.
		' 
		Dim lastGroupByIndex As Integer = newSortedColumns.LastGroupByColIndex

		' SSP 8/17/05
		' Whenever sort order changes bump the hierarchy version number for all the
		' group-by columns so the rows get resorted.
		' We used to bump the rows' SortedColHierarchy version in the rows' 
		' UpdateSortedColHierarchyVersion. Doing it in the immediate code
		' per column is more efficient.
		'
		If lastGroupByIndex >= 0 Then
			newSortedColumns(lastGroupByIndex).GroupByHierarchyVersion += 1
		Else
			Me.Band.GroupByHierarchyVersion += 1
		End If

		' SSP 4/14/04
		' Get the LastGroupByColIndex of the newSortedColumns clone instead of this
		' collection. The sorted columns collection returned from the GetClone call
		' above could in fact have modifided the ordering of the column in this
		' collection and thus LastGroupByColIndex can change.
		' 
		newSortedColumns.InternalInsert( 1 + lastGroupByIndex, sortedCol )
	Else
		' SSP 10/25/02
		' See comment above.
		' 
		If newSortedColumns.Contains( sortedCol ) Then
			newSortedColumns.Remove( sortedCol )
		End If

		newSortedColumns.InternalAdd( sortedCol )
	End If

End Select


' SSP 9/22/04 BR22393
' PositionChanged event in InternalRemove also needs to be delegated to the grid
' so the user can cancel moving the column if he decides to. Therefore added
' ProcessNewSortedColumnsHelper method instead of calling ProcessNewSortedColumns directly.
'
If Me.ProcessNewSortedColumnsHelper( newSortedColumns, fireEvents, groupBy ) Then
' This flag gets set to true if the user cancels the event which tells us
' not to update the column itself.
' 
Else
' A None or Disabled column is not in the new list, so its indicator is set here.
' Applying only resets it to None, so Disabled is recorded only by this step.
If indicator = SortIndicator.None OrElse indicator = SortIndicator.Disabled Then
	column.InitSortIndicator( indicator )
	column.TempSortIndicator = indicator
End If
End If

End Sub


''' <summary>
''' No events fire when the grid has no event manager or during InitializeLayout. Returns
''' True when BeforeSortChange was cancelled, and in that case this collection is left as it
''' was.
''' </summary>
Private Function ProcessNewSortedColumnsHelper( ByVal newSortedColumns As SortedColumnsCollection, ByVal fireEvents As Boolean, ByVal groupBy As Boolean ) As Boolean

Me.inProcessingNewSortedColumns = True

Dim cancel As Boolean = False

Try

Dim gridBase As UltraGrid = TryCast( Me._band.Layout.Grid, UltraGrid )
        	Dim em As GridEventManager = If(Not gridBase Is Nothing, gridBase.EventManager, Nothing)

If Nothing Is em Then
	fireEvents = False
End If

' SSP 4/5/07 
' We shouldn't be firing the event during initialize layout. Instead the 
' regular property setting code should be used for initializing sort columns.
' 
If fireEvents Then
	fireEvents = Not em.InProgress( GridEventIds.InitializeLayout )
End If

If fireEvents Then

	' Blocks nested sort changes from inside the handler. See the checks in
	' Insert, Clear and SetSortedColumn.
	Me.firingBeforeSortChange = True

	Dim e As New BeforeSortChangeEventArgs( Me._band, newSortedColumns )

	Try
		em.Grid.FireEvent( GridEventIds.BeforeSortChange, e )
	Finally
		Me.firingBeforeSortChange = False
	End Try

	If e.Cancel Then
		cancel = True
	End If
End If


If Not cancel Then

	Me.ApplyNewSortedColumns( newSortedColumns, groupBy )

	' Cleared before AfterSortChange, so its handlers see the change as finished.
	' Finally clears it again on any exit.
	Me.inProcessingNewSortedColumns = False

	If fireEvents Then

		Dim e As New BandEventArgs( Me._band )
		em.Grid.FireEvent( GridEventIds.AfterSortChange, e )

	End If
End If

Finally
Me.inProcessingNewSortedColumns = False
End Try

Return cancel

End Function


''' <summary>
''' Replaces the contents with the new list. Clone entries are mapped back to the columns
''' they were cloned from, and each one's Temp flags become its real group-by flag and
''' indicator.
''' </summary>
Friend Sub ApplyNewSortedColumns( _
ByVal newSortedColumns As SortedColumnsCollection, _
ByVal groupBy As Boolean )
' Resets the flags on the current columns first, so a column missing from the new list
' ends up neither sorted nor group-by.
Me.InternalClear()

' SSP 9/1/05 BR05796
' 
If newSortedColumns.Count > 0 Then
For i As Integer = 0 To newSortedColumns.Count - 1

	If newSortedColumns(i) Is Nothing Then Continue For

	Dim column As UltraGridColumn = newSortedColumns(i).ClonedFromColumn
	If column Is Nothing Then
		column = newSortedColumns(i)
	End If

	MyBase.List.Add( column )

	' Cloning of a column may reset these flags which represent something completely else
	' than the column properties. These flags specify how the clone will behave when re-sorting.
	' Make sure that these properties show the right values after the clone is applied.
	'
	column.InternalSetIsGroupByColumn( newSortedColumns(i).TempIsGroupByColumn )
	column.InternalSetSortIndicator( newSortedColumns(i).TempSortIndicator )

	' SSP 8/17/05
	' Whenever sort order changes bump the hierarchy version number for all the
	' group-by columns so the rows get resorted.
	' We used to bump the rows' SortedColHierarchy version in the rows' 
	' UpdateSortedColHierarchyVersion. Doing it in the immediate code
	' per column is more efficient.
	'
	column.GroupByHierarchyVersion = Math.Max( column.GroupByHierarchyVersion, newSortedColumns(i).GroupByHierarchyVersion )
Next i

newSortedColumns.Clear()
End If

' Only a plain sort change bumps the sort version. A group-by change relies on the
' group-by versions bumped earlier.
If Not groupBy Then
Me.BumpSortVersion()
Me.OnSortChanged()
Else
Me.OnSortChanged()
End If
End Sub


Friend Sub OnSortChanged( )
Me.OnSortChanged( Nothing )
End Sub 

''' <summary>
''' Re-positions every row scroll region after a sort. Errors are swallowed, and nothing
''' runs during InitializeLayout. firstRow, when given, is the preferred top row. Otherwise
''' the first visible row of the layout is used.
''' </summary>
Friend Sub OnSortChanged( ByVal firstRow As UltraGridRow )
If Me.Band Is Nothing Then Return
If Me.Band.Layout Is Nothing Then Return

Dim scrollRegions As RowScrollRegionsCollection = Me.Band.Layout.RowScrollRegions

If Nothing Is scrollRegions OrElse scrollRegions.Count <= 0 Then Return

Dim saveVersioning As Boolean = Me.inProcessingNewSortedColumns

Try

Try
	If Not Me.Band.Layout.Grid Is Nothing AndAlso Not Me.Band.Layout.Grid.InInitializeLayout Then
		' loop over all the scrolling regions
		Dim i As Integer

		' firsts(i) records whether all rows of region i fit when starting from
		' the top. Regions with no first row are marked False and keep their
		' position.
		Dim firsts(scrollRegions.Count - 1) As Boolean

		For i = 0 To scrollRegions.Count - 1
			Dim region As RowScrollRegion = scrollRegions(i)

			If Nothing Is region.InternalFirstRow Then
				firsts(i) = False
				Continue For
			End If

			Me.inProcessingNewSortedColumns = True

			' first see if all the rows are visible
			firsts(i) = region.IsFirstRowVisible() AndAlso _
				region.IsLastRowVisible()

			' Tries scrolling to the top and regenerating. If the rows still do
			' not all fit, the old first row is put back, so the user's scroll
			' position is not lost.
			If Not firsts(i) Then

				' save the first row
				Dim oldFirstRow As UltraGridRow = region.FirstRow

				' try setting the new first row to be the first visible row
				If Not firstRow Is Nothing Then
					region.FirstRow = firstRow
				Else
					region.FirstRow = Me.Band.Layout.Rows.GetFirstVisibleRow()
				End If

				' JJD 11/14/01
				' Reset the ExtraRowsVisibleAfterFirst variable
				region.SetDestroyVisibleRows( True )

				region.RegenerateVisibleRows()
				firsts(i) = region.IsFirstRowVisible() AndAlso _
					region.IsLastRowVisible()

				' if the there are still not all the rows visible then
				' restore the old first row
				If Not firsts(i) Then
					region.FirstRow = oldFirstRow
				End If
			End If
		Next i

		' The top row is set a second time only after every region has been marked
		' for rebuilding, so it is based on recalculated metrics.
		For i = 0 To scrollRegions.Count - 1
			Dim region As RowScrollRegion = scrollRegions(i)
			Dim firstVisible As Boolean = firsts(i)
			region.SetDestroyVisibleRows( True, firstVisible )

			If firstVisible Then
				Me.inProcessingNewSortedColumns = False

				' if we successfully set the first row above try
				' setting it again after recalculating everything.
				'
				region.FirstRow = If( Not firstRow Is Nothing, firstRow, Me.Band.Layout.Rows.GetFirstVisibleRow() )
			End If
		Next i
	End If

	Me.Band.Layout.ColScrollRegions.DirtyMetrics()
Catch
End Try

Finally
' Restores the value saved on entry instead of forcing False, because this also
' runs while a new list is being applied.
Me.inProcessingNewSortedColumns = saveVersioning
End Try
End Sub


''' <summary>
''' Readers compare SortVersion to know the rows must be resorted. The fixed-header and
''' cached row-layout versions are bumped together with it.
''' </summary>
Friend Sub BumpSortVersion()
Me._sortVersion += 1

If Not Me.Band Is Nothing Then
Me.Band.BumpFixedHeadersVerifyVersion()
End If

' SSP 11/7/05
' Bump the CachedSortVersion on the rows so the row sort comparer is rejitted for them.
' 
If Not Me.Band Is Nothing Then
Me.Band.DirtyRowLayoutCachedInfo()
End If
End Sub


' JJD 12/03/01
' Added a public method to re-sort the rows for the band
'
Public Sub RefreshSort(ByVal regroupBy As Boolean)
If regroupBy AndAlso Not Me._band Is Nothing Then
' SSP 8/17/05
' Whenever sort order changes bump the hierarchy version number for all the
' group-by columns so the rows get resorted.
' We used to bump the rows' SortedColHierarchy version in the rows' 
' UpdateSortedColHierarchyVersion. Doing it in the immediate code
' per column is more efficient.
'
Me.Band.BumpGroupByHierarchyVersion()
End If

Me.BumpSortVersion()

Me.OnSortChanged()
End Sub


''' <summary>
''' The result has isClone set, so Add, Remove and Clear on it skip events. Returns Nothing
''' if cloning any column throws.
''' </summary>
Friend Function Clone() As SortedColumnsCollection
Dim result As New SortedColumnsCollection( Me._band )

If Nothing Is result Then Return Nothing

Dim column As Object

' Set a flag on the clone indicating that it is a clone
' of the sorted columns and not the original. This flag is used
' to determine whether to do something or not.
'
result.isClone = True

Try

For i As Integer = 0 To Me.Count - 1
	' cloning also resets IsGroupByCol and SortIndicator but that's ok
	column = Me(i).Clone()

	result.List.Add( column )

	' Cloning of a column may reset these flags which represent something completely else
	' than the column properties. These flags specify how the clone will behave when re-sorting.
	' Make sure that these properties show the right values after the clone is applied.
	'
	Me(i).TempSortIndicator = Me(i).SortIndicator
	CType( column, UltraGridColumn ).TempSortIndicator = Me(i).SortIndicator

	Me(i).TempIsGroupByColumn = Me(i).IsGroupByColumn
	CType( column, UltraGridColumn ).TempIsGroupByColumn = Me(i).IsGroupByColumn
Next
Catch
result = Nothing
End Try

Return result
End Function

Friend Sub InitializeFrom( ByVal source As SortedColumnsCollection, ByVal categories As PropertyCategories )

' return immediately if PropertyCategories.SortedColumns hasn't been specified
'
If ( PropertyCategories.SortedColumns And categories ) <> PropertyCategories.SortedColumns Then
Return
End If

If source.ShouldSerializeTag() Then
Me.tagValue = source.Tag
End If

' Group-by columns are noted before Clear resets their flags and are re-flagged
' afterwards.
Dim grpByCols As New System.Collections.ArrayList( Math.Min( 5, source.Count ) )

' get group-by columns so we can flag them again after clearing
Dim i As Integer
For i = 0 To source.Count - 1
If source(i).IsGroupByColumn Then
	grpByCols.Add( source(i) )
End If
Next i

' clear the collection because Clear unsets the IsGroupByColumn flags
Me.Clear()

' re-flag the group-by columns
For i = 0 To grpByCols.Count - 1
CType( grpByCols( i ), UltraGridColumn ).InternalSetIsGroupByColumn( True )
Next

' Stored IDs from the source take priority over its live columns.
If Not Nothing Is source.serializedColumnIDs Then

Me.ProcessSerializedColumnIDs( source.serializedColumnIDs )

Else

If source.Count < 1 Then Return

Dim sortColumns As ColumnsCollection = Me._band.Columns
If Nothing Is sortColumns Then Return

' Each source column is matched to this band's columns through CanInitializeFrom.
' Events are not fired.
For x As Integer = 0 To source.Count - 1
	For y As Integer = 0 To sortColumns.Count - 1
		If sortColumns(y).CanInitializeFrom(source(x)) Then
			Me.SetSortedColumn(sortColumns(y), source(x).SortIndicator, source(x).IsGroupByColumn, False, False)
		End If
	Next y
Next x

End If

End Sub

End Class

#End Region ' of SortedColumnsCollection

#Region ". SortedColumnEnumerator .."

''' <summary>
''' Enumerator over a SortedColumnsCollection. Current is typed as UltraGridColumn.
''' </summary>
Public Class SortedColumnEnumerator
Inherits Infragistics.Shared.DisposableObjectEnumeratorBase

Public Sub New( ByVal sortedColumns As SortedColumnsCollection )
MyBase.New( sortedColumns )
End Sub

Public Shadows ReadOnly Property Current() As UltraGridColumn
Get
Return CType(CType(Me, IEnumerator).Current, UltraGridColumn)
End Get
End Property

End Class

#End Region ' of SortedColumnEnumerator
