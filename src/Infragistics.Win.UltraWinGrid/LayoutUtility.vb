Imports System.Drawing
Imports Infragistics.Win.Layout

' <summary>
' Layout utility class.
' </summary>
Friend Class LayoutUtility

#Region "Private variables"

#Region "NearesetColumnHeaderCallback"

	''' <summary>
	''' Collects the column header whose element rectangle is closest to the point, optionally
	''' limited to one band.
	''' </summary>
	Private Class NearesetColumnHeaderCallback
		Implements IUIElementCallback

		Friend nearestColumnHeader As ColumnHeader = Nothing

		Private band As UltraGridBand = Nothing

		' <summary>
		' Stores the min distance between a column header ui element and the point 
		' given in the constructor.
		' </summary>
		Private minDistance As Integer = 0

		Private point As Point = Point.Empty

		Friend Sub New(ByVal band As UltraGridBand, ByVal point As Point)
			Me.point = point
			Me.band = band
		End Sub

		Private Function ProcessElement(ByVal element As UIElement) As Boolean Implements LayoutUtility.IUIElementCallback.ProcessElement
			Dim headerElem As HeaderUIElement = TryCast( element, HeaderUIElement )

			If headerElem IsNot Nothing AndAlso TypeOf headerElem.Header Is ColumnHeader Then

				' A Nothing band accepts headers of any band.
				If Me.band IsNot Nothing AndAlso Me.band IsNot headerElem.Header.Band Then
					Return True
				End If

				Dim distance As Integer = DistanceSquared( headerElem.Rect, _
					Me.point )

				' The Nothing check lets the first header in, because minDistance starts at 0.
				' With "<=", a later element wins ties.
				If distance <= minDistance OrElse nearestColumnHeader Is Nothing Then
					nearestColumnHeader = DirectCast( headerElem.Header, ColumnHeader )
					minDistance = distance
				End If
			End If

			Return True
		End Function
	End Class

#End Region ' NearesetColumnHeaderCallback

#Region "NearesetCellCallback"

	''' <summary>
	''' Collects the cell closest to the point among rows that can be selected.
	''' </summary>
	Private Class NearesetCellCallback
		Implements IUIElementCallback

		Friend nearestCell As UltraGridCell = Nothing

		Private band As UltraGridBand = Nothing

		' <summary>
		' Stores the min distance between a cell ui element and the point 
		' given in the constructor.
		' </summary>
		Private minDistance As Integer = 0

		Private point As Point = Point.Empty

		Friend Sub New(ByVal band As UltraGridBand, ByVal point As Point)
			Me.point = point
			Me.band = band
		End Sub

		Private Function ProcessElement(ByVal element As UIElement) As Boolean Implements LayoutUtility.IUIElementCallback.ProcessElement
			Dim cellElem As CellUIElement = TryCast( element, CellUIElement )

			If cellElem IsNot Nothing AndAlso Not cellElem.Row Is Nothing Then

				If Not Me.band Is Nothing Then
					If Not Me.band Is cellElem.Row.Band Then
						Return True
					End If
				End If

				If cellElem.Row.CanSelectRow Then
					' A cell is considered only if its element or its parent contains the
					' point. The parent test is skipped when there is no parent.
					If Not cellElem.Contains( Me.point ) AndAlso Not cellElem.Parent Is Nothing AndAlso Not cellElem.Parent.Contains( Me.point ) Then
						Return True
					End If

					Dim distance As Integer = DistanceSquared( cellElem.Rect, _
						Me.point )

					If distance <= minDistance OrElse Me.nearestCell Is Nothing Then
						Me.nearestCell = cellElem.Cell
						Me.minDistance = distance
					End If
				End If
			End If

			Return True
		End Function
	End Class

#End Region ' NearesetCellCallback

#End Region ' Private variables

#Region "Methods"

#Region "DistanceSquared"

       ' <summary>
       ' Returns a distance squared value indicating how close a given point is to 
       ' a rectangle.
       ' </summary>
       ' <param name="rect"></param>
       ' <param name="p"></param>
       ' <returns></returns>
       Private Shared Function DistanceSquared(ByVal rect As Rectangle, ByVal p As Point) As Integer
		rect.Offset( -p.X, -p.Y )
		If 0 > rect.X AndAlso 0 < rect.Right Then
			If 0 > rect.Y AndAlso 0 < rect.Bottom Then
				Return 0
			Else
				Return Math.Min( rect.Y * rect.Y, rect.Bottom * rect.Bottom )
			End If
		Else
			If 0 > rect.Y AndAlso 0 < rect.Bottom Then
				Return Math.Min( rect.X * rect.X, rect.Right * rect.Right )
			Else
				Return Math.Min( rect.X * rect.X + rect.Y * rect.Y, _
					Math.Min( rect.Right * rect.Right + rect.Y * rect.Y, _
					Math.Min( rect.X * rect.X + rect.Bottom * rect.Bottom, _
					rect.Right * rect.Right + rect.Bottom * rect.Bottom ) ) )
			End If
		End If
	End Function

#End Region ' DistanceSquared

#Region "TraverseDescendants, NearesetColumnHeader, NearesetCell"

       ' <summary>
       ' Traverses all the descendant elements. Callbacks to the callback object for 
       ' each descendant element.
       ' </summary>
       ' <param name="parentElement">Parent element.</param>
       ' <param name="callback">Callback object.</param>
       ' <returns>True if traversed all the descentants, false it the traversal was aborted because the callback returned false to stop traversal.</returns>
       Private Shared Function TraverseDescendants(ByVal parentElement As UIElement, ByVal callback As IUIElementCallback) As Boolean
		For i As Integer = 0 To parentElement.ChildElements.Count - 1
			Dim elem As UIElement = parentElement.ChildElements( i )

               If elem IsNot Nothing Then
                   If Not callback.ProcessElement(elem) Then
                       Return False
                   End If

                   ' If we didn't abort the traversal from within the above call then
                   ' traverse the descendant element.
                   ' 
                   If Not LayoutUtility.TraverseDescendants(elem, callback) Then
					Return False
                   End If
               End If
		Next i

		Return True
	End Function

	Friend Shared Function FindNearesetColumnHeader( _
		ByVal parentElem As UIElement, _
		ByVal band As UltraGridBand, _
		ByVal p As Point _
		) As ColumnHeader

		Dim callback As New NearesetColumnHeaderCallback( band, p )
		TraverseDescendants( parentElem, callback )

		Return callback.nearestColumnHeader
	End Function

	Friend Shared Function FindNearesetCell( _
		ByVal parentElem As UIElement, _
		ByVal band As UltraGridBand, _
		ByVal p As Point _
		) As UltraGridCell

		Dim callback As New NearesetCellCallback( band, p )
		TraverseDescendants( parentElem, callback )

		Return callback.nearestCell
	End Function

#End Region ' TraverseDescendants, NearesetColumnHeader, NearesetCell

#Region "ItemMergeBorderHelper"

	Friend Shared Sub ItemMergeBorderHelper( _
		ByRef rect As Rectangle, _
		ByVal item As ILayoutItem, _
		ByVal containerRect As Rectangle _
		)
		' When an item has no left or top inset and does not sit on the container edge, it
		' grows by 1 pixel toward that side. Its border then overlaps the neighbour's.
		' Example: X=50, Width=20 becomes X=49, Width=21.
		Dim itemInsets As Insets = RowLayoutColumnInfo.GetItemInsetsHelper( item )

           If itemInsets.Left = 0 AndAlso rect.X > containerRect.X Then
			rect.X -= 1
			rect.Width += 1
		End If

           If itemInsets.Top = 0 AndAlso rect.Y > containerRect.Y Then
			rect.Y -= 1
			rect.Height += 1
		End If
       End Sub

#End Region ' ItemMergeBorderHelper

#End Region ' Methods

#Region "IUIElementCallback interface"

	Private Interface IUIElementCallback
		Function ProcessElement(ByVal element As UIElement) As Boolean
	End Interface

#End Region ' IUIElementCallback interface

End Class 'LayoutUtility
