Imports Infragistics.Shared
Imports System.Runtime.Serialization
Imports System.ComponentModel
Imports System.Text
Imports System.Security.Permissions

''' <summary>
''' A collection of RowLayout objects.
''' </summary>
<Serializable()>
<TypeConverter(GetType(RowLayoutsCollectionConverter))>
Public Class RowLayoutsCollection
	Inherits KeyedSubObjectsCollectionBase
	Implements ISerializable

	''' <summary>
	''' constructor
	''' </summary>
	''' <param name="band"></param>
	Friend Sub New(band As UltraGridBand)
		' Every collection built this way needs an owning band.
		If band Is Nothing Then
			Throw New ArgumentNullException("band")
		End If

		Me._band = band
	End Sub

	' Serialization support.
	'
	Protected Sub New(info As SerializationInfo, context As StreamingContext)
		' The band is not restored by deserialization, so Band is Nothing afterwards and the
		' runtime check in AddRange does not apply.
		Me.Clear()

		For Each entry As SerializationEntry In info
			' Layouts are picked by entry type and added in stream order. Besides them, only
			' the "Tag" entry is read back, and any other entry is ignored.
			If entry.ObjectType Is GetType(RowLayout) Then
				Dim rl As RowLayout = DirectCast(Infragistics.Shared.Serialization.Utils.DeserializeProperty(entry, GetType(RowLayout), Nothing), RowLayout)
				If rl IsNot Nothing Then
					' A layout that fails to deserialize to an object is dropped.
					Me.InternalAdd(rl)
				End If
			Else
				Select Case entry.Name
					Case "Tag"
						Me.DeserializeTag(entry)
				End Select
			End If
		Next
	End Sub

	Private _band As UltraGridBand = Nothing

	Friend ReadOnly Property Band As UltraGridBand
		Get
			Return Me._band
		End Get
	End Property

	''' <summary>
	''' source must be a different collection, because the Clear call would otherwise empty it
	''' before anything is copied.
	''' </summary>
	Friend Sub InitializeFrom(source As RowLayoutsCollection)
		Me.Clear()

		For i As Integer = 0 To source.Count - 1
			' Each layout is rebuilt under the same key and has its settings copied, so the
			' two collections never share RowLayout instances.
			Dim rl As RowLayout = Me.Add(source(i).Key)
			rl.InitializeFrom(source(i))
		Next
	End Sub

	''' <summary>
	''' Returns the RowLayout object from the collection matching the specifed key.
	''' </summary>
	Default Public ReadOnly Property Item(key As String) As RowLayout
		Get
			Return DirectCast(Me.GetItem(key), RowLayout)
		End Get
	End Property

	''' <summary>
	''' Returns the RowLayout object from the collection matching the specifed index.
	''' </summary>
	Default Public ReadOnly Property Item(index As Integer) As RowLayout
		Get
			Return DirectCast(Me.GetItem(index), RowLayout)
		End Get
	End Property

	''' <summary>
	''' Creates a new RowLayout Exposed Internally
	''' </summary>
	''' <returns>RowLayout</returns>
	Public Function Add(key As String) As RowLayout
		' The key is checked before the layout is created and added.
		Me.ValidateKey(key)
		Dim h As RowLayout = New RowLayout(Me, key)
		Me.InternalAdd(h)

		Return h
	End Function

	''' <summary>
	''' Creates a new RowLayout
	''' </summary>
	''' <returns>RowLayout</returns>
	Public Function Add() As RowLayout
		Return Me.Add("")
	End Function

	''' <summary>
	''' Removes a RowLayout
	''' </summary>
	''' <param name="item">which RowLayout to remove</param>
	Public Sub Remove(item As RowLayout)
		Me.InternalRemove(item)
	End Sub

	''' <summary>
	''' Removes a RowLayout
	''' </summary>
	''' <param name="index">index of which RowLayout to remove</param>
	Public Sub RemoveAt(index As Integer)
		Me.InternalRemoveAt(index)

	End Sub

	''' <summary>
	''' Clears the collection.
	''' </summary>
	Public Sub Clear()
		Me.InternalClear()
	End Sub

	''' <summary>
	''' Adds an array of row layouts to the collection.
	''' </summary>
	<EditorBrowsable(EditorBrowsableState.Never)>
	Public Sub AddRange(rowLayouts As RowLayout())
		' Outside design mode and grid initialization this throws. If the band, layout or grid
		' is missing, the check is skipped.
		If Me.Band IsNot Nothing AndAlso
			Me.Band.Layout IsNot Nothing AndAlso
			Me.Band.Layout.Grid IsNot Nothing AndAlso
			Not Me.Band.Layout.Grid.DesignMode AndAlso
			Not Me.Band.Layout.Grid.Initializing Then
			Throw New InvalidOperationException("AddRange is not supported during runtime.")
		End If

		' A Nothing array adds nothing, and Nothing elements are skipped.
		For i As Integer = 0 To If(rowLayouts IsNot Nothing, rowLayouts.Length, 0) - 1
			If rowLayouts(i) IsNot Nothing Then
				' Items are added as given, without going through ValidateKey or being copied.
				Me.InternalAdd(rowLayouts(i))
			End If
		Next
	End Sub

	''' <summary>
	''' Returns the initial capacity of the array used for internal storage.
	''' </summary>
	Protected Overrides ReadOnly Property InitialCapacity As Integer
		Get
			Return 5
		End Get
	End Property

	''' <summary>
	''' Returns true if this collection is read-only.
	''' </summary>
	Public Overrides ReadOnly Property IsReadOnly As Boolean
		<DebuggerHidden()>
		Get
			' The collection reports read-only even though Add, Remove, RemoveAt, Clear and
			' AddRange still change its contents.
			Return True
		End Get
	End Property

	''' <summary>
	''' Notifies the owner of a RowLayout property change.
	''' </summary>
	''' <param name="propChange"></param>
	Protected Overrides Sub OnSubObjectPropChanged(propChange As PropChangeInfo)
		' A change inside any contained layout is passed on as a change to the RowLayouts
		' property.
		Me.NotifyPropChange(PropertyIds.RowLayouts, propChange)
	End Sub

	''' <summary>
	''' Called during Dispose to allow objects to release resources.
	''' </summary>
	Protected Overrides Sub OnDispose()
		' The layouts are cleared before the base class releases its own resources.
		Me.Clear()
		MyBase.OnDispose()
	End Sub

#Region "Serialization Code"

	''' <summary>
	''' Used for serialization. Don't use.
	''' </summary>
	''' <param name="info"></param>
	''' <param name="context"></param>
	Private Sub ISerializable_GetObjectData(info As SerializationInfo, context As StreamingContext) Implements ISerializable.GetObjectData
		' The tag is written first, then each layout under its index as the entry name. The
		' reader finds layouts by type, so these names are never read back.
		Me.SerializeTag(info)

		For i As Integer = 0 To Me.List.Count - 1
			Dim rl As RowLayout = TryCast(Me.List(i), RowLayout)
			If rl IsNot Nothing Then
				Infragistics.Shared.Serialization.Utils.SerializeProperty(info, i.ToString(), rl)
			End If
		Next
	End Sub

#End Region ' Serialization Code
End Class

#Region "RowLayoutsCollectionConverter"

''' <summary>
''' Summary description for RowLayoutsCollectionConverter.
''' </summary>
Public Class RowLayoutsCollectionConverter
	Inherits TypeConverter

	''' <summary>
	''' Returns a value indicated that the GetProperties method is supported.
	''' </summary>
	''' <param name="context"></param>
	''' <returns></returns>
	Public Overrides Function GetPropertiesSupported(context As ITypeDescriptorContext) As Boolean
		Return True
	End Function

	''' <summary>
	''' Returns the property collection.
	''' </summary>
	''' <param name="context"></param>
	''' <param name="value"></param>
	''' <param name="attributes"></param>
	''' <returns></returns>
	<SecurityPermission(SecurityAction.Assert, UnmanagedCode:=True)>
	Public Overrides Function GetProperties(context As ITypeDescriptorContext, value As Object, attributes As Attribute()) As PropertyDescriptorCollection
		Dim properties As PropertyDescriptorCollection = Nothing

		Dim c As RowLayoutsCollection = TryCast(value, RowLayoutsCollection)

		' Nothing is returned when value is not a RowLayoutsCollection or when the collection
		' is empty.
		If c IsNot Nothing AndAlso 0 < c.Count Then
			Dim propertyDescriptors As PropertyDescriptor() = New PropertyDescriptor(c.Count - 1) {}
			For i As Integer = 0 To propertyDescriptors.Length - 1
				Dim rl As RowLayout = c(i)
				Dim sb As StringBuilder = New StringBuilder(20)
				' Each property is named by its index, followed by " - " and the key when the
				' key is not empty, for example "2 - Details".
				sb.Append(i.ToString())

				Dim key As String = rl.Key
				If key IsNot Nothing AndAlso key.Length > 0 Then
					sb.Append(" - ")
					sb.Append(key)
				End If

				propertyDescriptors(i) = New RowLayoutPropertyDescriptor(rl, sb.ToString())
			Next

			properties = New PropertyDescriptorCollection(propertyDescriptors)
		End If

		Return properties
	End Function
End Class

#End Region ' RowLayoutsCollectionConverter

#Region "RowLayoutPropertyDescriptor"

''' <summary>
''' Summary description for RowLayoutPropertyDescriptor.
''' </summary>
Public Class RowLayoutPropertyDescriptor
	Inherits PropertyDescriptor

	Private _rowLayout As RowLayout = Nothing
	Private _name As String = Nothing

	''' <summary>
	''' Creates an instance of type RowLayoutPropertyDescriptor.
	''' </summary>
	''' <param name="rowLayout"></param>
	''' <param name="name"></param>
	Public Sub New(rowLayout As RowLayout, name As String)
		' The name given to the base constructor is fixed here. ResourceName changes only the
		' stored copy.
		MyBase.New(name, Nothing)
		Me._rowLayout = rowLayout
		Me._name = name
	End Sub

	''' <summary>
	''' Category node in the prop grid.
	''' </summary>
	Public Overrides ReadOnly Property Category As String
		Get
			Return GetType(RowLayout).Name
		End Get
	End Property

	''' <summary>
	''' Returns or sets the resource name.
	''' </summary>
	Public Property ResourceName As String
		Get
			Return Me._name
		End Get
		Set(value As String)
			' Changing this does not change the Name that the base class reports.
			Me._name = value
		End Set
	End Property

	''' <summary>
	''' Returns the RowLayout object.
	''' </summary>
	Public ReadOnly Property ResourceValue As Object
		Get
			Return Me._rowLayout
		End Get
	End Property

	''' <summary>
	''' Returns the component type.
	''' </summary>
	Public Overrides ReadOnly Property ComponentType As Type
		Get
			Return GetType(RowLayout)
		End Get
	End Property

	''' <summary>
	''' Returns whether the resource is readonly.
	''' </summary>
	Public Overrides ReadOnly Property IsReadOnly As Boolean
		Get
			' The descriptor reports writable, but SetValue below ignores the value.
			Return False
		End Get
	End Property

	''' <summary>
	''' Returns the property type of the resource.
	''' </summary>
	Public Overrides ReadOnly Property PropertyType As Type
		Get
			Return GetType(RowLayout)
		End Get
	End Property

	''' <summary>
	''' Returns whether the value can be reset.
	''' </summary>
	''' <param name="component"></param>
	''' <returns></returns>
	Public Overrides Function CanResetValue(component As Object) As Boolean
		Return True
	End Function

	''' <summary>
	''' Returns the value associated with a resource.
	''' </summary>
	''' <param name="component"></param>
	''' <returns></returns>
	Public Overrides Function GetValue(component As Object) As Object
		Return Me._rowLayout
	End Function

	''' <summary>
	''' Resets the value.
	''' </summary>
	''' <param name="component"></param>
	Public Overrides Sub ResetValue(component As Object)
		' The component argument is ignored, and the wrapped layout itself is reset.
		Me._rowLayout.Reset()
	End Sub

	''' <summary>
	''' Sets the value associated with a resource, does nothing.
	''' </summary>
	''' <param name="component"></param>
	''' <param name="value"></param>
	Public Overrides Sub SetValue(component As Object, value As Object)
	End Sub

	''' <summary>
	''' Returns whether the value should be serialized.
	''' </summary>
	''' <param name="component"></param>
	''' <returns></returns>
	Public Overrides Function ShouldSerializeValue(component As Object) As Boolean
		' Layouts are never serialized through this descriptor.
		Return False
	End Function
End Class

#End Region ' RowLayoutPropertyDescriptor
