' A header button element that draws no background or focus and picks its border from state: inset
' soft while the grid's swap dropdown is open for its own header or while a press is being
' handled, raised soft while the cursor is over it, otherwise none. A mouse press passes the
' enclosing header element's rectangle to the header's OnClickSwapButton.
Imports System.Windows.Forms
Imports System.Drawing

#Region "SwapButtonUIElement Class"
''' <summary>
''' SwapButtonUIElement class.
''' </summary>
Public Class SwapButtonUIElement
	Inherits UIElement

#Region "Private Members"
	''' <summary>
	''' Refreshed on every BorderStyle read; keeps its last value when no UltraGrid can be found.
	''' </summary>
	Private droppedDown As Boolean = False
	Private inMouseDown As Boolean = False
#End Region ' Private Members


#Region "Constructor"
	Public Sub New(ByVal parent As UIElement)
		MyBase.New(parent)
	End Sub 'New
#End Region ' Constructor

#Region "Base Class Overrides"

	Public Overrides ReadOnly Property BorderStyle() As UIElementBorderStyle 
		Get
			Dim cellHeader As HeaderBase
			cellHeader = CType(Me.Parent.GetContext(GetType(HeaderBase)), HeaderBase)
			Dim grid As UltraGrid = Nothing
			If Not cellHeader Is Nothing Then
				grid = TryCast(cellHeader.Band.Layout.Grid, UltraGrid)
			End If
			If Not grid Is Nothing Then
				' The grid has one SwapDropDown shared by all headers, so it only counts as
				' dropped down when its owner is this header.
				droppedDown = CType(grid.SwapDropDown, IValueList).IsDroppedDown AndAlso grid.SwapDropDown.Owner Is cellHeader
			End If 
			Dim elementBorderStyle As UIElementBorderStyle = UIElementBorderStyle.None
			Dim drawBorders As Boolean = False
			' Hover is worked out from the live cursor position rather than tracked, which is why
			' the mouse enter and leave overrides invalidate to force a re-read.
			Dim pt As Point = Me.Control.PointToClient(System.Windows.Forms.Control.MousePosition)
			If Me.PointInElement(pt) Then drawBorders = True
			If Me.droppedDown OrElse Me.inMouseDown Then
				elementBorderStyle = UIElementBorderStyle.InsetSoft
			ElseIf drawBorders Then
				elementBorderStyle = UIElementBorderStyle.RaisedSoft
			End If
			Return elementBorderStyle
		End Get
	End Property

	Protected Overrides Sub DrawBackColor(ByRef drawParams As UIElementDrawParams )
		' don't draw a background. The parent takes care of it.
	End Sub

	Protected Overrides Sub DrawImageBackground(ByRef drawParams As UIElementDrawParams )
		' don't draw a background. The parent takes care of it.
	End Sub
	Protected Overrides Sub DrawFocus(ByRef drawParams As UIElementDrawParams) 
	End Sub
	Protected Overrides Sub OnMouseEnter() 
		MyBase.OnMouseEnter()
		Me.Invalidate()
	End Sub
	Protected Overrides Sub OnMouseLeave()
		MyBase.OnMouseLeave()
		Me.Invalidate()
	End Sub
	Protected Overrides Function OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs, _
		ByVal adjustableArea As Boolean, ByRef captureMouseForElement As UIElement) As Boolean

		' Holds the inset border for the repaint queued just below; the Finally block clears it
		' even if the header's click handler throws.
		Me.inMouseDown = True
		Try
			Me.Invalidate(True)
			If Me.Enabled Then	
				Dim header As HeaderBase 
				header = CType(Me.Parent.GetContext(GetType(HeaderBase)), HeaderBase)			
				If header Is Nothing Then
					Return True
				End If
				' get the height info
				Dim headerElement As UIElement = Me.GetAncestor(GetType(HeaderUIElement))
				Dim headerRect As Rectangle
				If Not headerElement Is Nothing Then
				   headerRect = headerElement.Rect
					header.OnClickSwapButton(headerRect)
				End If
			End If
			' Not reached when no header is found, so the early return leaves
			' captureMouseForElement as passed in.
			captureMouseForElement = Nothing
		Finally
			Me.inMouseDown = False
		End Try

		Return True
	End Function

#End Region ' Base Class Overrides

	Friend Shared ReadOnly SWAP_DROPDOWN_BUTTON_WIDTH As Integer = 9
End Class

#End Region ' SwapButtonUIElement Class
