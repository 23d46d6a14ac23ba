Imports System.Runtime.Serialization
Imports Infragistics.Shared

''' <summary>
''' A collection FilterCondition objects.
''' </summary>
''' <seealso cref="FilterCondition"/>
<Serializable()>
Public Class FilterConditionsCollection
    Inherits SubObjectsCollectionBase
    Implements ISerializable

    ''' <summary>
    ''' Owning column filter. The collection's Column is read through it.
    ''' </summary>
    Private _columnFilter As ColumnFilter = Nothing

    Friend Sub New(ByVal columnFilter As ColumnFilter)
        MyBase.New()
        If columnFilter Is Nothing Then
            Throw New ArgumentNullException(Infragistics.Shared.SR.GetString("LE_ArgumentNullException_130"), Infragistics.Shared.SR.GetString("LE_ArgumentNullException_329"))
        End If

        Me._columnFilter = columnFilter
    End Sub

    ' SSP 9/9/03 Optimizations - UWG2531
    '
    ''' <summary>
    ''' Deserialization ctor.
    ''' </summary>
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        ' Entries of type FilterCondition or a subclass become items, whatever their name. The
        ' item conditions get no Initialize call and no change handler here. _columnFilter
        ' stays Nothing, and Column reads through it.
        MyBase.New()
        For Each entry As SerializationEntry In info
            If GetType(FilterCondition) Is entry.ObjectType OrElse entry.ObjectType.IsSubclassOf(GetType(FilterCondition)) Then
                Dim cond As FilterCondition = DirectCast(Infragistics.Shared.Serialization.Utils.DeserializeProperty(entry, GetType(FilterCondition), Nothing), FilterCondition)

                If cond IsNot Nothing Then
                    Me.InternalAdd(cond)
                End If
            Else
                Select Case entry.Name
                    Case "Tag"
                        Me.DeserializeTag(entry)
                End Select
            End If
        Next
    End Sub

    Friend ReadOnly Property ColumnFilter() As ColumnFilter
        Get
            Return Me._columnFilter
        End Get
    End Property

    ''' <summary>
    ''' Needs a non-Nothing ColumnFilter. The deserialization constructor leaves it unset.
    ''' </summary>
    Friend ReadOnly Property Column() As UltraGridColumn
        Get
            Return Me.ColumnFilter.Column
        End Get
    End Property

    ''' <summary>
    ''' Returns the initial capacity. Overidden to return 2.
    ''' </summary>
    Protected Overrides ReadOnly Property InitialCapacity() As Integer
        Get
            Return 2
        End Get
    End Property

    ''' <summary>
    ''' Overidden. Returns true since properties are readonly but methods like Clear(), Add(..) and Remove(..) are allowed
    ''' </summary>
    Public Overrides ReadOnly Property IsReadOnly() As Boolean
        Get
            ' True even though Add, Remove and Clear work. Only the item properties are meant
            ' as read-only.
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Called when a sub object on this collection has a property change.
    ''' </summary>
    ''' <param name="propChange">String containing information about the change that occurred.</param>
    Protected Overrides Sub OnSubObjectPropChanged(ByVal propChange As PropChangeInfo)
        ' Any change inside a condition is raised as a change of the whole FilterConditions
        ' collection.
        Me.NotifyPropChange(PropertyIds.FilterConditions)
    End Sub

    ''' <summary>
    ''' Populates with SerializationInfo with the data needed to serialize this FilterConditionsCollection.
    ''' </summary>
    ''' <param name="info">The SerializationInfo to be populated with data.</param>
    ''' <param name="context">The destination (see StreamingContext) for the serialization; can be null.</param>
    Private Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        Me.SerializeTag(info)

        For i As Integer = 0 To Me.Count - 1
            ' Items are keyed "0", "1", ... by index. The deserialization constructor finds
            ' them by type, not by name.
            Infragistics.Shared.Serialization.Utils.SerializeProperty(info, i.ToString(), Me(i))
        Next
    End Sub

    Friend Sub InitializeFrom(ByVal source As FilterConditionsCollection)
        If source.ShouldSerializeTag() Then
            Me.tagValue = source.tagValue
        End If

        ' Clones are added, so the two collections never share condition objects or their
        ' caches.
        Me.Clear()
        For i As Integer = 0 To source.Count - 1
            Me.Add(DirectCast(source(i).Clone(), FilterCondition))
        Next
    End Sub

    ''' <summary>
    ''' Adds a <see cref="FilterCondition"/> to the collection.
    ''' </summary>
    ''' <param name="filterCondition">The <see cref="FilterCondition"/> to add</param>
    Public Sub Add(ByVal filterCondition As FilterCondition)
        ' Must run before adding: it binds the condition to this collection and drops any
        ' column it held on its own.
        filterCondition.Initialize(Me, Nothing)

        Me.InternalAdd(filterCondition)

        ' Hook into the SubObjectPropChange event of the new item
        Me.FilterConditionAdded(filterCondition)
    End Sub

    ''' <summary>
    ''' Adds a <see cref="FilterCondition"/> to the collection based on the FilterComparisionOperator and compareValue provided.
    ''' </summary>
    ''' <param name="comparisionOperator">The type of comparision operation to be performed.</param>
    ''' <param name="compareValue">The value to compare the column values to when evaluating the filter condition.</param>
    Public Function Add(ByVal comparisionOperator As FilterComparisionOperator, ByVal compareValue As Object) As FilterCondition
        Dim filterCondition As FilterCondition

        filterCondition = New FilterCondition(Me, comparisionOperator, compareValue)

        Me.InternalAdd(filterCondition)

        Me.FilterConditionAdded(filterCondition)

        Return filterCondition
    End Function

    ''' <summary>
    ''' Every item added through Add is hooked here. Clear and Remove unhook it again.
    ''' </summary>
    Private Sub FilterConditionAdded(ByVal filterCondition As FilterCondition)
        ' Hook into the SubObjectPropChange event of the new item
        '
        AddHandler filterCondition.SubObjectPropChanged, Me.SubObjectPropChangeHandler

        Me.NotifyPropChange(PropertyIds.Add)
    End Sub

    ''' <summary>
    ''' Clears the FilterConditions collection.
    ''' </summary>
    Public Sub Clear()
        ' An empty collection returns early and raises no Clear notification.
        If 0 >= Me.Count Then
            Return
        End If

        ' Unhook before InternalClear so removed conditions no longer raise changes on this
        ' collection.
        For i As Integer = 0 To Me.Count - 1
            Dim aSort As FilterCondition = Me(i)

            RemoveHandler aSort.SubObjectPropChanged, Me.SubObjectPropChangeHandler
        Next

        Me.InternalClear()

        Me.NotifyPropChange(PropertyIds.Clear)
    End Sub

    ''' <summary>
    ''' Removes the FilterCondition object at the given index.
    ''' </summary>
    ''' <param name="index">The numeric index of the FilterCondition to be removed.</param>
    Public Sub RemoveAt(ByVal index As Integer)
        Me.Remove(Me(index))
    End Sub

    ''' <summary>
    ''' Removes the specified FilterCondition from the collection.
    ''' </summary>
    ''' <param name="filterCondition">The FilterCondition object to be removed from the collection.</param>
    Public Sub Remove(ByVal filterCondition As FilterCondition)
        ' Only items actually present are unhooked. InternalRemove and the Remove notification
        ' run in either case.
        If Me.Contains(filterCondition) Then
            RemoveHandler filterCondition.SubObjectPropChanged, Me.SubObjectPropChangeHandler
        End If

        Me.InternalRemove(filterCondition)

        Me.NotifyPropChange(PropertyIds.Remove)
    End Sub

    ''' <summary>
    ''' Indexer. Returns the FilterCondition at the specified index.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal index As Integer) As FilterCondition
        Get
            Return DirectCast(Me.GetItem(index), FilterCondition)
        End Get
    End Property

    ''' <summary>
    ''' Copies values into the specified array starting at the index. The array is assumed to be sufficiently large.
    ''' </summary>
    ''' <param name="array">The array to copy into.</param>
    ''' <param name="index">The index to start at.</param>
    Public Overloads Sub CopyTo(ByVal array As FilterCondition(), ByVal index As Integer)
        MyBase.CopyTo(array, index)
    End Sub
End Class
