Imports System

Imports System.Drawing
Imports System.Windows.Forms

Imports Infragistics.Win

Public Class SiblingRowConnectorUIElement
	Inherits Infragistics.Win.UIElement

	''' <summary>
	''' Initialize must still be called before drawing, since InitAppearance and DrawForeground
	''' read parentBand.
	''' </summary>
	Friend Sub New(ByVal parent As Infragistics.Win.UIElement)
		MyBase.New(parent)
	End Sub

	Public Sub New(ByVal parent As Infragistics.Win.UIElement, ByVal parentBand As UltraGridBand, ByVal parentRow As UltraGridRow, ByVal firstChildConnector As Boolean)
		MyBase.New(parent)

		' Initialize the element.
		'
		Me.Initialize(parentBand, parentRow, firstChildConnector)

	End Sub

	''' <summary>
	''' Clears the cached row below and both tip flags, so a reused element starts fresh. Tip
	''' flags must be set again afterwards through SetRowAboveTipEnabled and
	''' SetRowBelowTipEnabled.
	''' </summary>
	Friend Sub Initialize(ByVal parentBand As UltraGridBand, ByVal parentRow As UltraGridRow, ByVal firstChildConnector As Boolean)

		' Save reference to the parent band.
		'
		Me.parentBand = parentBand

		' Save reference to the parent row.
		'
		Me.parentRow = parentRow

		' Set the flag for whether this is the connector for
		' the first child row.
		'
		Me.firstChildConnector = firstChildConnector

		' Reset other member variables.
		'
		Me.rowBelow = Nothing
		Me.currentTooltipRow = Nothing
		Me.rowAboveTipEnabled = False
		Me.rowBelowTipEnabled = False
	End Sub

	Friend Sub SetRowAboveTipEnabled(ByVal newValue As Boolean)
		Me.rowAboveTipEnabled = newValue
	End Sub

	Friend Sub SetRowBelowTipEnabled(ByVal newValue As Boolean)
		Me.rowBelowTipEnabled = newValue
	End Sub

	Protected Overrides Sub InitAppearance(ByRef appearance As Infragistics.Win.AppearanceData, ByRef requestedProps As Infragistics.Win.AppearancePropFlags)

		' Set the border color.
		'
		appearance.BorderColor = Me.parentBand.Layout.RowConnectorColor
		' Use the same colour for the 3D base so inset and raised styles draw in the connector
		' colour.
		appearance.BorderColor3DBase = appearance.BorderColor
	End Sub

	''' <summary>
	''' Left empty so only the connector line is painted, with no back colour.
	''' </summary>
	Protected Overrides Sub DrawBackColor(ByRef drawParams As Infragistics.Win.UIElementDrawParams)
	End Sub

	''' <summary>
	''' Left empty so no background image is painted under the line.
	''' </summary>
	Protected Overrides Sub DrawImageBackground(ByRef drawParams As Infragistics.Win.UIElementDrawParams)
	End Sub


	Protected Overrides Sub DrawForeground(ByRef drawParams As Infragistics.Win.UIElementDrawParams)

		' Nothing to draw if the invalid area doesn't touch this element.
		'
		If Not drawParams.InvalidRect.IntersectsWith(Me.rectValue) Then
			Return
		End If

		' Get the inherited rectangle.
		'
		Dim rectInflated As Rectangle = Me.rectValue

		' Position the line in the middle of the row.
		'
		rectInflated.X = (Me.Rect.Left + Me.Rect.Right) \ 2
		rectInflated.Width = 1

		' Add a pixel at the bottom.
		'
		rectInflated.Height += 1

		' The default border sides depend on on the setting of the row connector
		' border style.
		'
		Dim borderSides As Border3DSide = Border3DSide.Left

		Select Case Me.parentBand.Layout.RowConnectorBorderStyle
			Case UIElementBorderStyle.InsetSoft

				' Move draw location over a pixel.
				'
				rectInflated.Width += 1

				borderSides = borderSides Or Border3DSide.Right

			Case UIElementBorderStyle.RaisedSoft

				' Move draw location back a pixel.
				'
				rectInflated.X -= 1
				rectInflated.Width += 1

				borderSides = borderSides Or Border3DSide.Right

		End Select

		' For dotted/dashed lines offset the line by the pen origin of the
		' row scroll region so the pattern stays continuous while scrolling.
		'
		Select Case Me.parentBand.Layout.RowConnectorBorderStyle
			Case UIElementBorderStyle.Dotted, UIElementBorderStyle.Dashed

				' Shifting Y down by the pen origin and shrinking Height by the same amount
				' keeps the bottom edge fixed. For example, a PenOrigin of -3 gives Y + 3 and
				' Height - 3.
				Dim penOrigin As Integer = Math.Abs(DirectCast(Me.Parent.GetContext(GetType(RowScrollRegion)), RowScrollRegion).PenOrigin)

				rectInflated.Y += penOrigin
				rectInflated.Height -= penOrigin

		End Select

		drawParams.DrawBorders( _
			Me.parentBand.Layout.RowConnectorBorderStyle, _
			borderSides, _
			drawParams.AppearanceData.BorderColor, _
			rectInflated, _
			drawParams.InvalidRect)

	End Sub

	''' <summary>
	''' Needed for OnMouseHover to be called.
	''' </summary>
	Protected Overrides ReadOnly Property WantsMouseHoverNotification() As Boolean
		Get
			Return True
		End Get
	End Property

	Protected Overrides Sub OnMouseHover()

		Dim ugLayout As UltraGridLayout = CType(Me.Parent.GetContext(GetType(UltraGridLayout), True), UltraGridLayout)
		Dim grid As UltraGrid = TryCast(ugLayout.Grid, UltraGrid)
		If grid Is Nothing Then
			Return
		End If

		Dim point As Point = grid.PointToClient(Control.MousePosition)
		Dim row As UltraGridRow = Me.GetTooltipRow()
		If (Not row Is Nothing) AndAlso ugLayout.Grid.IsHandleCreated Then
			Dim toolTip As Infragistics.Win.ToolTip = grid.TooltipTool
			If (Not toolTip Is Nothing) Then
				' Convert the point to screen coordinates before passing it 
				' to toolTip.Show.
				'
				Dim screenPt As Point = point
				screenPt = ugLayout.Grid.PointToScreen(screenPt)

				' Set the y coordinate 20 pixels below the cursor so cursor doesn't
				' get on top of the tooltip because we want the grid to receive 
				' mouse move events after the tooltip has been up but we don't
				' want the grid to get the mouse moves when cursor is over a scroll
				' tip since we want to keep showing the scroll tip.
				' Grid's OnMouseMove is hooked up to dismiss the scroll tip.
				' 
				screenPt.Y += 20

				Dim scrollTipPosition As Integer = 0
				Dim tipText As String = row.GetScrollTip(scrollTipPosition)

				toolTip.SetMargin(3, 3, 0, 0)
				toolTip.ToolTipText = tipText

				Dim screenBounds As Rectangle = Me.Rect
				' Widen the hover bounds by 6 pixels on each side only horizontally, so a
				' 1-pixel-wide connector gives a 13-pixel band. This is converted to screen
				' coordinates for the tooltip.
				screenBounds.Inflate(6, 0)
				screenBounds = ugLayout.Grid.RectangleToScreen(screenBounds)

				toolTip.Show(screenPt, 0, True, True, True, screenBounds, True, False)

				' Save the tooltip's row.
				'
				Me.currentTooltipRow = row

			End If
		End If
	End Sub

	Public Overrides ReadOnly Property Cursor() As Cursor
		Get
			' Remember the cursor handed out so OnKeyToggled can tell whether toggling the
			' Control key changes it.
			lastLineCursor = LineCursor
			If lastLineCursor IsNot Nothing Then
				Return lastLineCursor
			End If
			Return MyBase.Cursor
		End Get
	End Property

	Private ReadOnly Property LineCursor() As Cursor
		Get
			If Not Me.Disposed Then
				Dim row As UltraGridRow = GetTooltipRow()
				If Not row Is Nothing Then
					' The parent row is above the connector and gets the up cursor. Any other
					' row is the row below and gets the down cursor.
					If row Is parentRow Then
						Return row.Layout.LineUpCursor
					End If
					Return row.Layout.LineDownCursor
				End If
			End If
			Return Nothing
		End Get
	End Property

	Friend Sub OnKeyToggled()
		' Only acts after the Cursor property has handed out a line cursor. It also returns
		' when the cursor would not change, such as when the Control key flips but the tooltip
		' row stays the same.
		If Me.lastLineCursor Is Nothing Then
			Return
		End If

		Dim tmp As Cursor = Me.LineCursor
		If tmp Is Nothing OrElse Me.lastLineCursor Is tmp Then
			Return
		End If

		Dim objectPermission As New System.Security.Permissions.UIPermission(System.Security.Permissions.UIPermissionWindow.AllWindows)

		Try
			' If the assert or the position change throws, the exception is swallowed so the
			' tooltip is still refreshed by the OnMouseHover call below.
			objectPermission.Assert()

		Catch
		End Try

		Try
			' Reassigning the cursor position to its own value makes Windows post a mouse
			' move, so the grid reads the Cursor property again and picks up the other line
			' cursor.
			System.Windows.Forms.Cursor.Position = System.Windows.Forms.Cursor.Position

		Catch
		End Try

		Me.OnMouseHover()
	End Sub

	''' <summary>
	''' Precedence: Control held with the row-above tip gives the parent row. With the row-below
	''' tip off, it gives the parent row or nothing. Otherwise it gives the cached or looked-up
	''' row below. A band whose row-connector tip style resolves to Hide yields nothing.
	''' </summary>
	Friend Function GetTooltipRow() As UltraGridRow

		'  Make sure the parentRow is not null.
		'  
		If Me.parentRow Is Nothing Then
			Return Nothing
		End If

		' The row above has a scroll tip enabled and the sibling row is hidden.
		' If hidden then the row above does not show the scroll tip, instead a sibling
		' row connector is drawn from the row above down to the bottom of the last
		' child even though no child row is shown, so whenever the cursor is hovered
		' over the sibling row connector that is drawn in the place of sibling child
		' rows, we should be showing the row above's scroll tip and nothing else, so
		' implemented that.
		'
		If Not Me.parentRow Is Nothing AndAlso ( _
			(System.Windows.Forms.Control.ModifierKeys And Keys.Control) <> 0 AndAlso _
			Me.rowAboveTipEnabled AndAlso _
			TipStyle.Hide <> Me.parentRow.Band.TipStyleRowConnectorResolved) Then

			Return Me.parentRow
		End If


		' If this row connector element doesn't want the scroll tip at the bottom
		' then don't show it.
		' Also if ShowSiblingRowScrollTipRowBelow is false, then simply show the
		' the parent row.
		'
		If Not Me.rowBelowTipEnabled Then

			' Return the parent row if the row above tip is enabled.
			' 
			If Me.rowAboveTipEnabled AndAlso TipStyle.Hide <> Me.parentRow.Band.TipStyleRowConnectorResolved Then
				Return Me.parentRow
			End If
			Return Nothing
		End If

		' rowBelow is cached after the first successful lookup and cleared only by Initialize,
		' so later visibility changes are not seen until then.
		If Not (Me.rowBelow Is Nothing) Then

			If TipStyle.Hide = Me.rowBelow.Band.TipStyleRowConnectorResolved Then
				Return Nothing
			Else
				Return Me.rowBelow
			End If

		End If


		Dim row2 As UltraGridRow = Nothing

		If Me.firstChildConnector Then
			row2 = Me.parentRow.GetChild(ChildRow.First, Nothing)

			If row2 Is Nothing Then
				Return Nothing
			ElseIf row2.HiddenResolved Then
				row2 = row2.GetNextVisibleRelative(True, True, False)
			End If

		Else
			row2 = Me.parentRow.GetNextVisibleRelative(True, True, False)
		End If

		' When no row is found, rowBelow stays Nothing and the next call searches again.
		If Not row2 Is Nothing Then
			rowBelow = row2
		End If

		If Not (rowBelow Is Nothing) Then
			If TipStyle.Hide = rowBelow.Band.TipStyleRowConnectorResolved Then
				Return Nothing
			Else
				Return rowBelow
			End If
		End If

		Return Nothing
	End Function

	Protected Overrides Sub OnMouseLeave()
		Dim ugLayout As UltraGridLayout = CType(Me.Parent.GetContext(GetType(UltraGridLayout), True), UltraGridLayout)
		' Hide the tooltip.
		'
		Dim grid As UltraGrid = TryCast(ugLayout.Grid, UltraGrid)


		' Use the HasTooltipTool property so we don't lazy initialize the tooltip.
		' Grid's TooltipTool property initializes the tooltip.
		'
		If (Not grid Is Nothing) AndAlso grid.HasTooltipTool Then
			grid.TooltipTool.Hide()
		End If

		MyBase.OnMouseLeave()
	End Sub

	Protected Overrides Sub OnDoubleClick(ByVal adjustableArea As Boolean)

		' Hide the tooltip.
		'
		Dim ugLayout As UltraGridLayout = CType(Me.Parent.GetContext(GetType(UltraGridLayout), True), UltraGridLayout)

		Dim grid As UltraGrid = TryCast(ugLayout.Grid, UltraGrid)

		If (Not grid Is Nothing) AndAlso grid.HasTooltipTool Then
			grid.TooltipTool.Hide()
		End If

		If ugLayout IsNot Nothing AndAlso ugLayout.Grid IsNot Nothing Then
			Dim row As UltraGridRow = Me.GetTooltipRow()

			If Not row Is Nothing Then

				' Setting ActiveRow to the row that is already active would not move it, so it
				' is scrolled into view instead.
				If row Is ugLayout.ActiveRow Then
					' The row is already active, so just scroll it into view.
					'
					ugLayout.ActiveRowScrollRegion.ScrollRowIntoView(row)

				Else
					ugLayout.Grid.ActiveRow = row
				End If
			End If
		End If

	End Sub




	Private currentTooltipRow As UltraGridRow = Nothing

	' Cache a flag that determines whether the scrolltip should also
	' be displayed when the pointer is hovering over the row above
	' this connector.
	'
	Private rowAboveTipEnabled As Boolean = False

	' Cache a flag that determines whether the scrolltip should be
	' displayed when the pointer is hovering over the row below
	' this connector.
	'
	Private rowBelowTipEnabled As Boolean = False

	' Cache a reference to the parent row.
	'
	Private parentRow As UltraGridRow

	' Cache a reference to the band.
	'
	Private parentBand As UltraGridBand


	' Whether this is the connector for the first child row.
	'
	Private firstChildConnector As Boolean

	' Cache a reference to the row below this connector (the first
	' visible row).
	'
	Private rowBelow As UltraGridRow

	Private lastLineCursor As Cursor = Nothing


End Class

' Use a serializable class which contains the information necessary
' to resolve the column.
'
<System.Serializable(), System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
Public Class SerializedColumnID
	Implements System.Runtime.Serialization.ISerializable

	Friend Sub New(ByVal relativeIndex As Integer, ByVal bound As Boolean, ByVal sortIndicator As SortIndicator, ByVal isGroupByColumn As Boolean, ByVal key As String)
		Me._relativeIndex = relativeIndex
		Me._bound = bound
		Me._sortIndicator = sortIndicator
		Me._isGroupByColumn = isGroupByColumn
		Me._key = key
	End Sub

	Friend ReadOnly Property RelativeIndex() As Integer
		Get
			Return Me._relativeIndex
		End Get
	End Property

	Friend ReadOnly Property Bound() As Boolean
		Get
			Return Me._bound
		End Get
	End Property

	Friend ReadOnly Property SortIndicator() As SortIndicator
		Get
			Return Me._sortIndicator
		End Get
	End Property

	Friend ReadOnly Property IsGroupByColumn() As Boolean
		Get
			Return Me._isGroupByColumn
		End Get
	End Property

	Friend ReadOnly Property Key() As String
		Get
			Return Me._key
		End Get
	End Property

#Region "ISerializable Members"

	''' <summary>
	''' The names written here must match the cases in the deserialization constructor.
	''' </summary>
	Private Sub System_Runtime_Serialization_ISerializable_GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData

		Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "Key", Me._key)
		Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "RelativeIndex", Me._relativeIndex)
		Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "Bound", Me._bound)
		Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "SortIndicator", Me._sortIndicator)
		Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "IsGroupByColumn", Me._isGroupByColumn)

	End Sub

	''' <summary>
	''' Entries are matched by name, so their order does not matter. Unknown names are ignored.
	''' A missing entry leaves its field at the default, so Key is Nothing and RelativeIndex is
	''' 0.
	''' </summary>
	Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, _
						  ByVal context As System.Runtime.Serialization.StreamingContext)

		Dim enumerator As System.Runtime.Serialization.SerializationInfoEnumerator = info.GetEnumerator()
		Do While enumerator.MoveNext()
			Dim entry As System.Runtime.Serialization.SerializationEntry = enumerator.Current

			Select Case entry.Name

				Case "Key"
					Me._key = DirectCast(Infragistics.Shared.Serialization.Utils.DeserializeProperty(entry, GetType(System.String), Me._key), String)
				Case "RelativeIndex"
					Me._relativeIndex = DirectCast(Infragistics.Shared.Serialization.Utils.DeserializeProperty(entry, GetType(System.Int32), Me._relativeIndex), Integer)
				Case "Bound"
					Me._bound = DirectCast(Infragistics.Shared.Serialization.Utils.DeserializeProperty(entry, GetType(System.Boolean), Me._bound), Boolean)
				Case "SortIndicator"
					Me._sortIndicator = DirectCast(Infragistics.Shared.Serialization.Utils.DeserializeProperty(entry, GetType(SortIndicator), Me._sortIndicator), SortIndicator)
				Case "IsGroupByColumn"
					Me._isGroupByColumn = DirectCast(Infragistics.Shared.Serialization.Utils.DeserializeProperty(entry, GetType(System.Boolean), Me._isGroupByColumn), Boolean)

			End Select
		Loop
	End Sub

#End Region

	Private _relativeIndex As Integer
	Private _bound As Boolean
	Private _sortIndicator As SortIndicator
	Private _isGroupByColumn As Boolean
	Private _key As String
End Class
