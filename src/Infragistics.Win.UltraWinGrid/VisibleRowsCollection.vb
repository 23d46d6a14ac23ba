#Region "Namespace Imports"

Imports System.ComponentModel
Imports Infragistics.Shared

#End Region ' Namespace Imports

''' <summary>
''' The collection class that holds instances of VisibleRow
''' </summary>
''' <seealso cref="VisibleRow"/>
''' <seealso cref="RowScrollRegion.VisibleRows"/>
Public Class VisibleRowsCollection
    Inherits SubObjectsCollectionBase

#Region "Private Members"

    ''' <summary>
    ''' Set once by the constructor and never changed in this class; every row built by
    ''' VisibleRowFromCache is tied to this region.
    ''' </summary>
    Private m_rowScrollRegion As RowScrollRegion = Nothing

    ' Keep track of when visible rows need reinitialization.
    ' Whenever scrolling happens in row scroll region, the rows
    ' become dirty.
    '
    Private m_dirty As Boolean = True

    ' This variable is used to indicate that the read-only logic is relaxed
    ' so that an internal collection copy can be performed.
    Private internalCopyInProgress As Boolean = False

#End Region ' Private Members

#Region "Constructor"

    ''' <summary>
    ''' The constructor for the VisibleRowsCollection class
    ''' </summary>
    ''' <param name="rowScrollRegion">The RowScrollRegion object that this collection will be associated with</param>
    Public Sub New(ByVal rowScrollRegion As RowScrollRegion)
        Me.m_rowScrollRegion = rowScrollRegion
    End Sub

#End Region ' Constructor

#Region "RowScrollRegion"

    ''' <summary>
    ''' Reference to the associated RowScrollRegion object
    ''' </summary>
    Public ReadOnly Property RowScrollRegion() As RowScrollRegion
        Get
            Return Me.m_rowScrollRegion
        End Get
    End Property

#End Region ' RowScrollRegion

#Region "IsReadOnly"

    ''' <summary>
    ''' Returns a value indicating whether this collection is read only. Overridden.
    ''' </summary>
    Public Overrides ReadOnly Property IsReadOnly() As Boolean
        Get
            ' This collection will only be read-only if we are not in the
            ' middle of making an internal copy.
            If Me.internalCopyInProgress Then
                Return False
            Else
                Return True
            End If
        End Get
    End Property

#End Region ' IsReadOnly

#Region "CopyFrom"

    ' Allows a clone of this collection to be made, which can
    ' ignore the ReadOnly setting.
    Friend Sub CopyFrom(ByVal source As VisibleRowsCollection)
        ' IsReadOnly reports False only while this flag is set, so the assignment to All below
        ' runs against a collection that counts as writable. Clearing the flag right after
        ' restores read-only.
        Me.internalCopyInProgress = True

        Me.All = source.All

        Me.internalCopyInProgress = False
    End Sub

#End Region ' CopyFrom

#Region "Indexer"

    ''' <summary>
    ''' Indexer
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal index As Integer) As VisibleRow
        Get
            Return CType(Me.GetItem(index), VisibleRow)
        End Get
    End Property

#End Region ' Indexer

#Region "InitialCapacity"

    ''' <summary>
    ''' Property: The number of slots that are initially allocated for the collection. Once the number of items exceeds this value, the slots are automatically increased by the same amount.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Protected Overrides ReadOnly Property InitialCapacity() As Integer
        Get
            ' PERF
            ' Increasing it from 10 to 30
            '
            Return 30
        End Get
    End Property

#End Region ' InitialCapacity

#Region "Dirty"

    ''' <summary>
    ''' Sets or gets a value indicating whether visible rows need to be reinitalized.
    ''' </summary>
    Public Property Dirty() As Boolean
        Get
            Return Me.m_dirty
        End Get
        Set(ByVal value As Boolean)
            Me.m_dirty = value
        End Set
    End Property

#End Region ' Dirty

#Region "LastRow"

    Friend ReadOnly Property LastRow() As VisibleRow
        Get
            ' An empty collection yields Nothing rather than indexing at -1, so callers must
            ' check for Nothing.
            If Me.Count > 0 Then
                Return Me(Me.Count - 1)
            End If

            Return Nothing
        End Get
    End Property

#End Region ' LastRow

    ' Added CachedVisibleRows queue for the purpose of recycling visible
    ' rows.
    '
#Region "CachedVisibleRows"

    Private m_cachedVisibleRows As Queue = Nothing
    Protected ReadOnly Property CachedVisibleRows() As Queue
        Get
            If Me.m_cachedVisibleRows Is Nothing Then
                ' Created on first access with room for 30 rows, the same as InitialCapacity.
                Me.m_cachedVisibleRows = New Queue(30)
            End If

            Return Me.m_cachedVisibleRows
        End Get
    End Property

#End Region ' CachedVisibleRows

#Region "VisibleRowFromCache"

    Friend ReadOnly Property VisibleRowFromCache() As VisibleRow
        Get
            ' A cached row is handed out only when more than two are queued, so this property
            ' never takes the queue below two. With two or fewer rows queued, or before the
            ' queue exists, a new row bound to this collection's scroll region is built
            ' instead.
            If Me.m_cachedVisibleRows IsNot Nothing AndAlso Me.m_cachedVisibleRows.Count > 2 Then
                Return CType(Me.m_cachedVisibleRows.Dequeue(), VisibleRow)
            End If

            Return New VisibleRow(Me.m_rowScrollRegion)
        End Get
    End Property

#End Region ' VisibleRowFromCache

#Region "InternalInsert"

    Friend Function InternalAdd(ByVal visibleRow As VisibleRow) As Integer
        Return Me.List.Add(visibleRow)
    End Function

    ' The index may have changed because of visible row caching.
    Friend Overloads Sub InternalInsert(ByVal index As Integer, ByVal visibleRow As VisibleRow)
        MyBase.InternalInsert(index, visibleRow)
    End Sub

    ' Takes a parameter of type VisibleRow instead of an index because
    ' the index may change due to recaching. The VisibleRowsCollection will
    ' figure out the current index to use.
    '
    Friend Overloads Sub InternalInsert(ByVal visibleRow As VisibleRow, ByVal insertBeforeVisibleRow As VisibleRow)
        ' -1 means no position. A Nothing target, or one not in this collection (IndexOf gives
        ' -1), appends the row at the end instead of inserting it.
        Dim index As Integer = -1

        If insertBeforeVisibleRow IsNot Nothing Then
            ' The position is looked up at call time, so it already reflects shifts caused by
            ' earlier inserts or removals.
            index = Me.IndexOf(insertBeforeVisibleRow)
        End If

        If index >= 0 Then
            Me.InternalInsert(index, visibleRow)
        Else
            Me.InternalAdd(visibleRow)
        End If
    End Sub

#End Region ' InternalInsert

    ' Helper method to cache the VisibleRow and unsubscribe it from
    ' row notifications.
    '
#Region "CacheVisibleRowForRecycling"

    ''' <summary>
    ''' The row itself is always unhooked, whether or not it is still in this collection.
    ''' </summary>
    Protected Sub CacheVisibleRowForRecycling(ByVal visibleRow As VisibleRow)
        visibleRow.UnhookFromRowNotifications()

        ' Also unsubscribe from all the parent rows. New row layout code introduced
        ' a behavior where, if you collapse band 0 row, it destroys and creates the
        ' cached visible rows which causes the band 1 rows to be recycled. When they
        ' are recycled, we may unsubscribe them form the parent row. Similary when
        ' they are collapsed, we unsubscribe them from parent visible rows. This is
        ' so that if they are recycled we will be subscribed to the parent visible
        ' rows. However what it causes is a Remove notification which we handle by
        ' removing the visible row from the VisibleRows collection even though the
        ' visible row is getting merely recycled and is not really getting removed.
        ' Then the parent visible row is restored and the collection does not get
        ' restored to the original state. Prior to the new row layout code, there
        ' used to be only one or two levels. And the root visible rows were not
        ' getting cached so none of the bottom level notifications from the parent
        ' row came into action. Invalidating parent visible rows instead of removing
        ' them on Remove notification is not good because there is nothing to mark
        ' the invalidated parent visible rows as invalid for repopulation.
        ' Hence the only remaining option is to unsubscribe from the root level visible
        ' row too.
        '
        Dim parentVisibleRow As VisibleRow = visibleRow.ParentVisibleRow
        While parentVisibleRow IsNot Nothing
            ' Ancestors still in this collection keep their notifications and only ancestors
            ' outside it are unhooked. The walk stops at the first row whose ParentVisibleRow
            ' is Nothing.
            If Not Me.Contains(parentVisibleRow) Then
                parentVisibleRow.UnhookFromRowNotifications()
            End If
            parentVisibleRow = parentVisibleRow.ParentVisibleRow
        End While
    End Sub

#End Region ' CacheVisibleRowForRecycling

#Region "InternalRemove"

    Friend Sub InternalRemove(ByVal visibleRow As VisibleRow)
        ' Made this a two-step process, with a helper method.
        '
        Me.CacheVisibleRowForRecycling(visibleRow)

        ' Removal comes after unhooking, so the ancestor membership tests in the helper run
        ' against the list before this row leaves it.
        Me.List.Remove(visibleRow)
    End Sub

#End Region ' InternalRemove

#Region "InternalClear"

    Friend Sub InternalClear()
        ' This is a two-step process because the Cleanup of the VisibleRow
        ' only takes care of the rows that are currently in the collection.
        ' Any placeholder rows in the recycle list will cause exceptions
        ' if they are not unhooked.
        ' We want to cache all, and then clear the list.
        Dim visibleRow As VisibleRow
        Dim enume As VisibleRowsCollection.VisibleRowEnumerator = Me.GetEnumerator()
        ' Every row goes through the helper while the list is still full. Ancestors that are
        ' members are skipped in each parent walk and unhooked on their own turn in this loop.
        ' The list must be cleared only after the loop, because the enumerator walks the
        ' current contents and the parent walk tests membership against them.
        While enume.MoveNext()
            visibleRow = enume.Current
            Me.CacheVisibleRowForRecycling(visibleRow)
        End While

        Me.List.Clear()
    End Sub

#End Region ' InternalClear

#Region "GetEnumerator"

    ''' <summary>
    ''' Returns an enumerator object used for iterating through the collection
    ''' </summary>
    ''' <returns>The VisibleRowEnumerator enumerator object</returns>
    Public Function GetEnumerator() As VisibleRowEnumerator
        Return New VisibleRowEnumerator(Me)
    End Function

#End Region ' GetEnumerator

#Region "VisibleRowEnumerator Class"

    ''' <summary>
    ''' Enumerator designed specifically for iterating through a VisibleRowsCollection object
    ''' </summary>
    Public Class VisibleRowEnumerator
        Inherits DisposableObjectEnumeratorBase

        ''' <summary>
        ''' The constructor for the VisibleRowEnumerator class
        ''' </summary>
        ''' <param name="visibleRows">The VisibleRowsCollection to be enumerated</param>
        Public Sub New(ByVal visibleRows As VisibleRowsCollection)
            ' InternalClear uses this enumerator to visit every row before the list is
            ' emptied.
            MyBase.New(visibleRows)
        End Sub

        ''' <summary>
        ''' Gets the current VisibleRow instance
        ''' </summary>
        Public ReadOnly Property Current() As VisibleRow
            Get
                ' The base enumerator yields Object. The cast throws if an item is not a
                ' VisibleRow.
                Return CType(CType(Me, IEnumerator).Current, VisibleRow)
            End Get
        End Property
    End Class

#End Region ' VisibleRowEnumerator Class

#Region "CopyTo"

    ''' <summary>
    ''' Copies all of the items in the VisibleRowsCollection to an array starting with the specified index
    ''' </summary>
    ''' <param name="array">The array of VisibleRows to copy the collection to</param>
    ''' <param name="index">The starting index in the target array</param>
    Public Overloads Sub CopyTo(ByVal array As VisibleRow(), ByVal index As Integer)
        MyBase.CopyTo(array, index)
    End Sub

#End Region ' CopyTo
End Class
