' Scroll bar element bound to one row scroll region. initialize stores that region, makes it the
' element's primary context and resets the bar from the given scroll info.
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinScrollBar
Imports System.Windows.Forms
Imports Infragistics.Win.UltraWinGrid.Res

''' <summary>
''' The UI element for ScrollBar objects.
''' </summary>
Public Class RowScrollbarUIElement
	Inherits ScrollBarUIElement

	Private _rowScrollRegion As RowScrollRegion

	Friend Sub New(parent As UIElement, scrollInfo As ScrollBarInfo)
		MyBase.New(parent, scrollInfo)

	End Sub

	''' <summary>
	''' RowScrollRegion stays Nothing until this is called after construction.
	''' </summary>
	Friend Sub initialize(rowScrollRegion As RowScrollRegion, scrollInfo As ScrollBarInfo)
		Me._rowScrollRegion = rowScrollRegion
		Me.PrimaryContext = rowScrollRegion
		Me.Reset(scrollInfo)
	End Sub


	''' <summary>
	''' Returns the Row Scroll Region
	''' </summary>
	Public ReadOnly Property RowScrollRegion As RowScrollRegion
		<DebuggerHidden()>
		Get
			Return Me._rowScrollRegion
		End Get
	End Property


End Class
