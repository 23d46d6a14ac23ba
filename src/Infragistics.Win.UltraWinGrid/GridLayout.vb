' Keeps a keyed, editable list of UltraGridLayout objects and provides an enumerator typed to it.
' Adding through AddLayoutHelper, or inserting through IList.Insert, subscribes the collection to
' the layout's SubObjectPropChanged. Remove, RemoveAt and Clear unsubscribe around the internal
' removal, so the handler tracks membership. Serialization writes a "Count" entry, one entry per
' layout named by its index, and the tag. The deserializing constructor re-adds every entry whose
' type is UltraGridLayout, raises the initial capacity from "Count", and restores the tag.
#Region " Imports "

Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports Infragistics.Shared
Imports Infragistics.Shared.Serialization
Imports Infragistics.Win

#End Region ' Imports

#Region " Class LayoutsCollection "

<Serializable(), ListBindable(False)> _
Public Class LayoutsCollection
    Inherits KeyedSubObjectsCollectionBase
    Implements IList, ICollection, IEnumerable, ICloneable, ISerializable

#Region "Constructors"

    Public Sub New()
    End Sub 'New

    ''' <summary>
    ''' The capacity is read back only through InitialCapacity; the parameterless constructor keeps
    ''' the field's default of 5.
    ''' </summary>
    Friend Sub New(ByVal initialCapacity As Integer)
        MyBase.New()
        Me._initialCapacity = initialCapacity
    End Sub 'New

#End Region ' Constructors

#Region "Implementation"

    ' Adds a layout to the collection and hooks its property
    ' change notifications.
    '
    Friend Function AddLayoutHelper(ByVal layout As UltraGridLayout) As Integer
        ' Returns the index from the base add; the PropertyIds.Add notification follows the store,
        ' so listeners see the new member already in the list.
        AddHandler layout.SubObjectPropChanged, AddressOf Me.SubObjectPropChangeHandler
        Dim retValue As Integer = MyBase.InternalAdd(layout)
        Me.NotifyPropChange(PropertyIds.Add)

        Return retValue
    End Function

    ''' <summary>
    ''' Tells each member layout, in index order, that deserialization has finished.
    ''' </summary>
    Friend Sub OnDeserializationComplete()
        For i As Integer = 0 To Me.Count - 1
            Me.Item(i).OnDeserializationComplete()
        Next i
    End Sub

    Private Function ICloneable_Clone() As Object Implements ICloneable.Clone

        Dim newLayouts As New LayoutsCollection

        For i As Integer = 0 To Me.Count - 1

            Dim layout As New UltraGridLayout()

            ' Each entry of the clone is a new layout filled from the source with
            ' PropertyCategories.All, so the new collection holds new layout instances rather than
            ' the originals.
            layout.InitializeFrom(Me.Item(i), PropertyCategories.All)

            newLayouts.AddLayoutHelper(layout)
        Next i

        Return newLayouts
    End Function

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Protected Overrides ReadOnly Property InitialCapacity() As Integer
        Get

            Return Me._initialCapacity
        End Get
    End Property

    Public Overrides ReadOnly Property IsReadOnly() As Boolean
        Get
            Return False
        End Get
    End Property

    Private Property IList_Item(ByVal index As Integer) As Object Implements IList.Item
        Get
            Return Me.GetItem(index)
        End Get
        Set(ByVal Value As Object)
            ' Writes through the IList indexer are refused; membership changes only through the
            ' add, insert and remove members.
            Throw New System.NotSupportedException(SR.GetString("LE_NotSupportedException_186"))
        End Set
    End Property

    Public Default ReadOnly Property Item(ByVal index As Integer) As UltraGridLayout

        Get
            Return CType(Me.GetItem(index), UltraGridLayout)
        End Get
    End Property

    Public Default ReadOnly Property Item(ByVal key As String) As UltraGridLayout

        Get
            Return CType(Me.GetItem(key), UltraGridLayout)
        End Get
    End Property

    ''' <summary>
    ''' Creates an unkeyed layout with the parameterless constructor and appends it, hooking its
    ''' change events.
    ''' </summary>
    Public Function Add() As UltraGridLayout

        Dim layout As New UltraGridLayout()

        Me.AddLayoutHelper(layout)

        Return layout
    End Function 'Add

    Public ReadOnly Property IsFixedSize() As Boolean Implements IList.IsFixedSize

        Get
            Return False
        End Get

    End Property 'IsFixedSize

    Private Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData

        ' Example: with three layouts the entries are "Count" = 3, then "0", "1" and "2" holding
        ' the layouts, then the tag.
        Utils.SerializeProperty(info, "Count", Me.Count)

        For i As Integer = 0 To Me.Count - 1
            Dim layout As UltraGridLayout = New UltraGridLayout
            layout = Me.Item(i)
            Utils.SerializeProperty(info, i.ToString(), layout)
        Next i

        ' Serialize the tag property. 
        '
        MyBase.SerializeTag(info)

    End Sub

    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)

        Dim enumerator As SerializationInfoEnumerator = info.GetEnumerator()

        While (enumerator.MoveNext())
            Dim entry As SerializationEntry = enumerator.Current

            ' Layout entries are recognized by their type, not their name, so they are re-added in
            ' the order the enumerator yields them; a null result is skipped.
            If CObj(entry.ObjectType) Is GetType(UltraGridLayout) Then

                Dim serializedProperty As UltraGridLayout
                serializedProperty = CType(Utils.DeserializeProperty(entry, GetType(UltraGridLayout), Nothing), UltraGridLayout)

                ' Call our internal add method to avoid excessive versioning
                If Not serializedProperty Is Nothing Then
                    Me.AddLayoutHelper(serializedProperty)
                End If

                Continue While
            End If

            Select Case entry.Name
                Case "Count"
                    ' "Count" can only raise the capacity: a stored 3 against the default 5 keeps
                    ' 5, while a stored 8 gives 8.
                    Me._initialCapacity = Math.Max(Me._initialCapacity, CType(Utils.DeserializeProperty(entry, GetType(Int32), Me._initialCapacity), Int32))
                    Continue While

                Case "Tag"
                    ' Deserialize the tag property. 
                    '
                    MyBase.DeserializeTag(entry)
                    Continue While

            End Select
        End While
    End Sub

    Public Sub Add(ByVal layout As UltraGridLayout)

        ' Layouts flagged IsDisplayLayout are refused; a null passes this check and is then
        ' rejected by IList.Add with an ArgumentException.
        If Not layout Is Nothing AndAlso layout.IsDisplayLayout Then
            Throw New NotSupportedException(SR.GetString("LE_NotSupportedException_187"))
        End If

        CType(Me, IList).Add(CType(layout, Object))
    End Sub

    Private Function IList_Add(ByVal value As Object) As Integer Implements IList.Add

        If value Is Nothing Then
            Throw New ArgumentException(SR.GetString("LE_ArgumentException_188"))
        End If

        Dim layout As UltraGridLayout = TryCast(value, UltraGridLayout)

        If layout Is Nothing Then
            Throw New ArgumentException(SR.GetString("LER_Exception_320", value.GetType().Name))
        End If

        Return Me.AddLayoutHelper(layout)
    End Function 'Add

    Private Sub IList_Insert(ByVal index As Integer, ByVal value As Object) Implements IList.Insert

        If value Is Nothing Then
            Throw New ArgumentException(SR.GetString("LE_ArgumentException_188"))
        End If

        Dim layout As UltraGridLayout = TryCast(value, UltraGridLayout)

        If layout Is Nothing Then
            Throw New ArgumentException(SR.GetString("LER_Exception_320", value.GetType().Name))
        End If

        ' Insert hooks the event itself because it bypasses AddLayoutHelper, which also means no
        ' PropertyIds.Add notification is sent for inserted layouts.
        AddHandler layout.SubObjectPropChanged, AddressOf Me.SubObjectPropChangeHandler

        ' Call the internal insert
        '
        Me.InternalInsert(index, layout)
    End Sub 'Insert

    Public Sub Insert(ByVal index As Integer, ByVal layout As UltraGridLayout)
        CType(Me, IList).Insert(index, CType(layout, Object))
    End Sub 'Insert

    Public Sub Remove(ByVal layout As UltraGridLayout)
        Me.Remove(CType(layout, Object))
    End Sub 'Remove

    Public Sub Remove(ByVal value As Object) Implements IList.Remove

        ' Null or non-layout values throw ArgumentException instead of being ignored.
        If value Is Nothing Then
            Throw New ArgumentException(SR.GetString("LE_ArgumentException_189"))
        End If

        Dim layout As UltraGridLayout = TryCast(value, UltraGridLayout)

        If layout Is Nothing Then
            Throw New ArgumentException(SR.GetString("LER_Exception_321", value.GetType().Name))
        End If

        ' remove it from the collection
        '
        RemoveHandler layout.SubObjectPropChanged, AddressOf Me.SubObjectPropChangeHandler
        Me.InternalRemove(layout)

    End Sub 'Remove

    Public Sub RemoveAt(ByVal index As Integer) Implements IList.RemoveAt

        ' Valid indexes run from 0 to Count-1; with two layouts, index 2 or -1 throws
        ' ArgumentException.
        If index >= Me.Count OrElse index < 0 Then
            Throw New ArgumentException(SR.GetString("LE_ArgumentException_116"))
        End If

        ' The layout is fetched first because the index no longer refers to it after removal; its
        ' handler is removed once it is out of the list.
        Dim layout As UltraGridLayout = Me.Item(index)

        Me.InternalRemoveAt(index)

        If Not (layout Is Nothing) Then
            RemoveHandler layout.SubObjectPropChanged, AddressOf Me.SubObjectPropChangeHandler
        End If

    End Sub 'RemoveAt

    Public Function Add(ByVal key As String) As UltraGridLayout
        ' The duplicate-key check runs before construction, so a rejected key leaves no new layout
        ' behind.
        Me.ValidateKeyDoesNotExist(key)

        Dim layout As New UltraGridLayout(key)

        ' Call our internal add method to avoid excessive versioning
        Me.AddLayoutHelper(layout)

        Return layout
    End Function

    Public Sub Clear() Implements IList.Clear
        Dim i As Integer
        ' Handlers are removed from every member before InternalClear empties the list, since the
        ' members can no longer be reached by index afterwards.
        For i = 0 To Me.Count - 1 ' index from 0 to value-1
            RemoveHandler Me.Item(i).SubObjectPropChanged, AddressOf Me.SubObjectPropChangeHandler
        Next

        Me.InternalClear()
    End Sub 'Clear

    ''' <summary>
    ''' Shadows the base enumerator so For Each yields UltraGridLayout directly.
    ''' </summary>
    Public Shadows Function GetEnumerator() As LayoutEnumerator
        Return New LayoutEnumerator(Me)
    End Function 'GetEnumerator

    Private Function IList_Contains(ByVal value As Object) As Boolean Implements IList.Contains
        Return MyBase.Contains(value)
    End Function 'Contains


#End Region ' Implementation

#Region "Data"

    ''' <summary>
    ''' Capacity used when no other value is given; the deserializing constructor may raise it from
    ''' the stored count.
    ''' </summary>
    Private _initialCapacity As Integer = 5

#End Region ' Data

End Class 'LayoutsCollection
#End Region ' Class LayoutsCollection

#Region " Class LayoutEnumerator "

Public Class LayoutEnumerator
    Inherits Infragistics.Shared.DisposableObjectEnumeratorBase

    Public Sub New(ByVal layouts As LayoutsCollection)
        MyBase.New(layouts)
    End Sub 'New

    ''' <summary>
    ''' Casts the base enumerator's current object, so a non-layout item would throw
    ''' InvalidCastException.
    ''' </summary>
    Public Shadows ReadOnly Property Current() As UltraGridLayout

        Get
            Return CType(CType(Me, IEnumerator).Current, UltraGridLayout)
        End Get

    End Property 'Current

End Class 'LayoutEnumerator
#End Region ' Class LayoutEnumerator
