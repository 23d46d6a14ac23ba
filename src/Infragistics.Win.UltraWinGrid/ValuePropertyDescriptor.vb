Imports System.ComponentModel
Imports System.Drawing.Design
Imports Infragistics.Win.UltraWinGrid.Res

''' <summary>
''' Type descriptor for the data list value property.
''' </summary>
Friend Class ValuePropertyDescriptor
	Inherits PropertyDescriptor

	Private _type As Type = Nothing
	Private band As UltraGridBand = Nothing

	''' <summary>
	''' The same type is reported as both PropertyType and ComponentType.
	''' </summary>
	Friend Sub New(type As Type, band As UltraGridBand, name As String)
		MyBase.New(name, Nothing)
		Me._type = type
		Me.band = band
	End Sub

	''' <summary>
	''' The access attribute for a data list item is read-only and
	''' description that says modifying these items is the same as modifying the property source.
	''' </summary>
	Public Overrides ReadOnly Property IsReadOnly As Boolean
		Get
			' the specified item is read-only if the band is read-only
			Return Me.band.IsReadOnly
		End Get
	End Property

	''' <summary>
	''' Returns the property type.
	''' </summary>
	Public Overrides ReadOnly Property PropertyType As Type
		Get
			Return Me._type
		End Get
	End Property

	''' <summary>
	''' Returns the component type.
	''' </summary>
	Public Overrides ReadOnly Property ComponentType As Type
		Get
			Return Me._type
		End Get
	End Property

	''' <summary>
	''' Called by a grid to determine if the ResetValue will change the value of the data list item.
	''' </summary>
	''' <param name="component">item</param>
	''' <returns>false</returns>
	Public Overrides Function CanResetValue(component As Object) As Boolean
		' the data list items don't have a reset concept
		Return False
	End Function

	''' <summary>
	''' Called by a grid to obtain the value of a data list item.
	''' </summary>
	''' <param name="component">item</param>
	''' <returns>value</returns>
	Public Overrides Function GetValue(component As Object) As Object
		' the data list item is the list value
		Return component
	End Function

	''' <summary>
	''' Called by a grid to reset the value of the data list item to the default value.
	''' Does nothing.
	''' </summary>
	''' <param name="component">item</param>
	Public Overrides Sub ResetValue(component As Object)
		' the data list items don't have a reset concept
		Return
	End Sub

	''' <summary>
	''' Called by a grid to set the value of a data list item.
	''' </summary>
	''' <param name="rowObject">item</param>
	''' <param name="value">value</param>
	Public Overrides Sub SetValue(rowObject As Object, value As Object)
		' connect to the appropriate data type
		' -----------------------------------
		' type cast the item into a grid row
		Dim row As UltraGridRow = DirectCast(rowObject, UltraGridRow)

		' set the data list value for this item
		row.ParentCollection.Data_List(row.ListIndex) = value

		' The row's verified version is lowered only after the list write. rowObject must be
		' an UltraGridRow, or the DirectCast above throws InvalidCastException.
		row.InternalDecrementVerifiedVersion()
	End Sub

	''' <summary>
	''' Returns true indicating that the value should be serialized.
	''' </summary>
	''' <param name="component">item</param>
	''' <returns>true</returns>
	Public Overrides Function ShouldSerializeValue(component As Object) As Boolean
		' the data list value should always be serialized
		Return True
	End Function
End Class
