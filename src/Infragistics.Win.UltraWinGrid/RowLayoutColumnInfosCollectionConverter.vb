' Supplies the property-grid view of a RowLayoutColumnInfosCollection. The converter lists one
' property per column info, named by its index plus " - key" when the info has a key. Each
' property is a descriptor that returns that info object. Because items are read through the
' collection's indexer, listing them synchronizes the collection and creates any missing infos.
' Resetting calls the info's Reset, setting is ignored and serialization is never requested.
#Region "Imports"
Imports System
Imports System.Drawing
Imports System.ComponentModel
Imports System.ComponentModel.Design

Imports Infragistics.Win
Imports Infragistics.Shared
Imports System.Drawing.Design

Imports System.Runtime.InteropServices
Imports System.Text
#End Region

Public Class RowLayoutColumnInfosCollectionConverter
	Inherits TypeConverter

	Public Sub New()
		MyBase.New( )
	End Sub

	Public Overrides Function GetPropertiesSupported( ByVal context As ITypeDescriptorContext ) As Boolean
		Return True
	End Function 'GetPropertiesSupported

	''' <summary>
	''' Returns Nothing when value is not this collection type or is empty. Example: item 3 with key
	''' "Price" is named "3 - Price", and an item without a key is named just "3".
	''' </summary>
	Public Overrides Function GetProperties( ByVal context As ITypeDescriptorContext, ByVal value As Object, _
		ByVal attributes() As Attribute ) As PropertyDescriptorCollection

		Dim coll As PropertyDescriptorCollection = Nothing

		Dim ciColl As RowLayoutColumnInfosCollection = TryCast( value, RowLayoutColumnInfosCollection )

		If ciColl IsNot Nothing AndAlso ciColl.Count > 0 Then

			Dim pdc( ciColl.Count - 1 ) As PropertyDescriptor

			For i As Integer = 0 To pdc.Length - 1
				' The integer indexer synchronizes the collection and creates an info for any
				' empty slot.
				Dim ci As RowLayoutColumnInfo = ciColl( i )

				' Add the index and key of this item (if any) to the name of the item.
				' 
				Dim nameBuilder As New StringBuilder( 20 )
				nameBuilder.Append( i )

				Dim key As String = ci.Key

				If key IsNot Nothing AndAlso key.Length > 0 Then
					nameBuilder.Append( " - " )
					nameBuilder.Append( key )
				End If

				pdc( i ) = New RowLayoutColumnInfoPropertyDescriptor( ci, nameBuilder.ToString() )
			Next i

			coll = New PropertyDescriptorCollection( pdc )
		End If

		Return coll
	End Function 'GetProperties
End Class 'RowLayoutColumnInfosCollectionConverter

Public Class RowLayoutColumnInfoPropertyDescriptor
	Inherits PropertyDescriptor

	Private ci As RowLayoutColumnInfo = Nothing
       Private descriptorName As String = Nothing

	Public Sub New( ByVal ci As RowLayoutColumnInfo, ByVal name As String )
		' No attributes are attached; the name is the index and key label built by the converter.
		MyBase.New( name, Nothing )

		Me.ci = ci
		Me.descriptorName = name
	End Sub

       Public Overrides ReadOnly Property Category() As String
           Get
               Return GetType( RowLayoutColumnInfo ).Name
           End Get
       End Property

	''' <summary>
	''' Setting this changes only the stored string; the Name given to the base constructor stays as
	''' it was.
	''' </summary>
	Public Property ResourceName() As String
		Get
			Return Me.descriptorName
		End Get
		Set(ByVal Value As String)
			Me.descriptorName = Value
		End Set
	End Property

	Public ReadOnly Property ResourceValue() As Object
		Get
			Return Me.ci
		End Get
	End Property

	Public Overrides ReadOnly Property ComponentType() As Type
		Get
			Return GetType( RowLayoutColumnInfo )
		End Get
	End Property

	''' <summary>
	''' Reported as editable, but SetValue discards any value it receives.
	''' </summary>
	Public Overrides ReadOnly Property IsReadOnly() As Boolean
		Get
			Return False
		End Get
	End Property

	Public Overrides ReadOnly Property PropertyType() As Type
		Get
			Return GetType( RowLayoutColumnInfo )
		End Get
	End Property

	Public Overrides Function CanResetValue( ByVal component As Object ) As Boolean
		Return True
	End Function 'CanResetValue

	Public Overrides Function GetValue( ByVal component As Object ) As Object
		Return Me.ci
	End Function 'GetValue

	Public Overrides Sub ResetValue( ByVal component As Object )
		Me.ci.Reset( )
	End Sub 'ResetValue

	Public Overrides Sub SetValue( ByVal component As Object, ByVal value As Object )
		' do nothing
	End Sub 'SetValue

	''' <summary>
	''' Always False, so the descriptor never reports its value as changed from the default.
	''' </summary>
	Public Overrides Function ShouldSerializeValue( ByVal component As Object ) As Boolean
		Return False
	End Function 'ShouldSerializeValue

End Class 'RowLayoutColumnInfoPropertyDescriptor
