Imports Infragistics.Shared

''' <summary>
''' Returned by UltraGridRowsCollection.GetEnumerator property.
''' </summary>
Public Class RowEnumerator
	Inherits DisposableObjectEnumeratorBase

	''' <summary>
	''' Creates an instance of RowEnumerator
	''' </summary>
	''' <param name="rows">RowsCollection</param>
	Public Sub New(rows As RowsCollection)
		' Both constructors hand the collection to the base enumerator. The only difference is
		' the static type they accept.
		MyBase.New(DirectCast(rows, DisposableObjectCollectionBase))
	End Sub

	''' <summary>
	''' Creates an instance of RowEnumerator
	''' </summary>
	''' <param name="rows"></param>
	Public Sub New(rows As SelectedRowsCollection)
		MyBase.New(DirectCast(rows, DisposableObjectCollectionBase))
	End Sub

	''' <summary>
	''' Returns the current row
	''' </summary>
	Public ReadOnly Property Current As UltraGridRow
		<DebuggerHidden()>
		Get
			' This typed Current assumes every item in the enumerated collection is an
			' UltraGridRow, or the DirectCast throws.
			Return DirectCast(DirectCast(Me, System.Collections.IEnumerator).Current, UltraGridRow)
		End Get
	End Property

End Class
