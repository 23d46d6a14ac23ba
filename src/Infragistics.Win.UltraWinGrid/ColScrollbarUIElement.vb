' A scrollbar UI element bound to one ColScrollRegion: the constructor passes the parent and
' scroll info to the base element, and initialize must then be called to record the region, make
' it the primary context and reset the bar.
Imports System.ComponentModel
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinScrollBar


''' <summary>
''' Class that represents a grid element
''' </summary>
Public Class ColScrollbarUIElement
	Inherits Infragistics.Win.UltraWinScrollBar.ScrollBarUIElement
	Friend Sub New(ByVal parent As UIElement, ByVal scrollInfo As Infragistics.Win.UltraWinScrollBar.ScrollBarInfo)
		MyBase.New(parent, scrollInfo)
	End Sub

	Friend Sub initialize(ByVal scrollRegion As ColScrollRegion, ByVal scrollInfo As Infragistics.Win.UltraWinScrollBar.ScrollBarInfo)
		Me.colScrollRegionValue = scrollRegion
		Me.PrimaryContext = scrollRegion

		Me.Reset(scrollInfo)
	End Sub

	''' <summary>
	''' Hides the base member of this name; it returns the region stored by initialize, and Nothing
	''' until initialize has run.
	''' </summary>
	Shadows Public ReadOnly Property ColScrollRegion() As ColScrollRegion
		Get
			Return Me.colScrollRegionValue
		End Get
	End Property

	Private colScrollRegionValue As ColScrollRegion
End Class
