#Region "Using"

Imports System
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms.VisualStyles


#End Region ' Using

#If Not Infragistics_NoPublicSerialization Then


''' <summary>
''' The summary button in a column header. It shows a raised border on hover and passes clicks
''' to the header.
''' </summary>
Public Class RowSummariesButtonUIElement
    Inherits UIElement

    Friend Shared ROW_SUMMARIES_BUTTON_WIDTH As Integer = 13

    Public Sub New(ByVal parent As UIElement)
        MyBase.New(parent)
    End Sub

    Private ReadOnly Property Header() As HeaderBase
        Get

            ' Look for the HeaderBase context.
            Return CType(Me.GetContext(GetType(HeaderBase), True), HeaderBase)

        End Get
    End Property

    Public Overrides ReadOnly Property BorderStyle() As Infragistics.Win.UIElementBorderStyle
        Get
            Dim header As HeaderBase = Me.Header
            Dim grid As UltraGrid = Nothing

            If header IsNot Nothing Then
                grid = TryCast(header.Band.Layout.Grid, UltraGrid)
            End If

            ' At design time, or when the control is not an UltraGrid, no border is drawn.
            If grid Is Nothing OrElse grid.DesignMode Then
                Return Infragistics.Win.UIElementBorderStyle.None
            End If

            Dim isPushedDown As Boolean = False
            Dim isMouseInElement As Boolean = False
            Dim elementBorderStyle As Infragistics.Win.UIElementBorderStyle = Infragistics.Win.UIElementBorderStyle.None

            ' get the mouse position
            Dim mousePoint As Point = Me.Control.PointToClient(System.Windows.Forms.Control.MousePosition)

            ' The border is worked out at paint time from the current mouse position. This is
            ' why mouse enter and leave invalidate the element.
            If Me.PointInElement(mousePoint) Then
                isMouseInElement = True
            End If


            If isPushedDown Then

                elementBorderStyle = Infragistics.Win.UIElementBorderStyle.InsetSoft

            Else

                If isMouseInElement Then
                    elementBorderStyle = Infragistics.Win.UIElementBorderStyle.RaisedSoft
                End If

            End If

            Return elementBorderStyle
        End Get
    End Property

    ' Draw the summary button image from the layout, centered in the element.
    Protected Overrides Sub DrawForeground(ByRef drawParams As UIElementDrawParams)
        Dim header As HeaderBase = Me.Header

        If header Is Nothing Then
            Return
        End If

        Dim layout As UltraGridLayout = header.Band.Layout
        If layout Is Nothing Then
            Return
        End If

        ' Get the appropriate button image from the layout.
        Dim buttonImage As Image = layout.SummaryButtonImage
        If buttonImage Is Nothing Then
            Return
        End If

        ' Deflate the rect of the element by the border thickness.
        Dim rect As Rectangle = Me.Rect
        ' The rect is always deflated by the RaisedSoft thickness, whatever border is shown,
        ' so the image does not move on hover.
        Dim borderThickness As Integer = layout.GetBorderThickness(UIElementBorderStyle.RaisedSoft)
        rect.Inflate(-borderThickness, -borderThickness)

        Dim imageWidth As Integer = buttonImage.Width
        Dim imageHeight As Integer = buttonImage.Height

        ' If the image's width or height doesn't fit inside the resulting
        ' rect then scale it down (the height or the width of the image
        ' drawn on the screen will not be exactly the same as the width
        ' or the height of the buttonImage if the image is scaled down).
        If imageWidth > rect.Width OrElse imageHeight > rect.Height Then
            ' For example, a 9x9 rect and a 16x12 image give a factor of min(0.5625, 0.75) =
            ' 0.5625. Fix truncates the result to 9x6.
            Dim scaleFactor As Double = Math.Min(CDbl(rect.Width) / CDbl(imageWidth), _
                                 CDbl(rect.Height) / CDbl(imageHeight))

            imageWidth = CInt(Fix(scaleFactor * imageWidth))
            imageHeight = CInt(Fix(scaleFactor * imageHeight))
        End If

        ' Construct the rect that the buttonImage will be drawn in,
        ' centered in the button element.
        Dim integratedButtonImageRect As New Rectangle(rect.X + (rect.Width - imageWidth) \ 2, rect.Y + (rect.Height - imageHeight) \ 2, imageWidth, imageHeight)

        ' Only the built-in image is recolored: black becomes the header's fore color, and
        ' pure white becomes transparent.
        Dim isBuildInImage As Boolean = buttonImage Is layout.SummaryButtonImageFromResource

        If isBuildInImage Then

            Dim appData As AppearanceData = Nothing
            Dim apvalues As AppearancePropFlags = AppearancePropFlags.BackColor Or AppearancePropFlags.ForeColor Or AppearancePropFlags.BackColorDisabled Or AppearancePropFlags.ForeColorDisabled

            header.ResolveAppearance(appData, apvalues)

            ' Any color the header appearance leaves unset falls back to a system color.
            If Not appData.HasPropertyBeenSet(AppearancePropFlags.BackColor) Then
                appData.BackColor = SystemColors.Control
            End If

            If Not appData.HasPropertyBeenSet(AppearancePropFlags.ForeColor) Then
                appData.ForeColor = SystemColors.WindowText
            End If

            If Not appData.HasPropertyBeenSet(AppearancePropFlags.BackColorDisabled) Then
                appData.BackColorDisabled = SystemColors.Control
            End If

            If Not appData.HasPropertyBeenSet(AppearancePropFlags.ForeColorDisabled) Then
                appData.ForeColorDisabled = SystemColors.WindowText
            End If

            Dim headerBase As ColumnHeader = TryCast(header, ColumnHeader)

            Dim iatt As New System.Drawing.Imaging.ImageAttributes()
            Dim fontColor As Color = appData.ForeColor

            ' White is the transparent color key, so use a color just off white.
            If 255 = fontColor.R AndAlso 255 = fontColor.G AndAlso 255 = fontColor.B Then
                ' The alpha value is kept; only red moves off white.
                appData.ForeColor = Color.FromArgb(fontColor.A, 254, 255, 255)
            End If

            Dim colorMap() As System.Drawing.Imaging.ColorMap
            Dim remapTable(0) As System.Drawing.Imaging.ColorMap
            remapTable(0) = New System.Drawing.Imaging.ColorMap()
            colorMap = remapTable

            colorMap(0).OldColor = Color.FromArgb(0, 0, 0)
            colorMap(0).NewColor = appData.ForeColor

            ' Low and high keys are equal, so only pure white becomes transparent.
            iatt.SetColorKey( _
            Color.FromArgb(255, 255, 255), _
            Color.FromArgb(255, 255, 255))


            iatt.SetRemapTable(colorMap)

            drawParams.DrawImage(buttonImage, integratedButtonImageRect, _
                New Rectangle(0, 0, buttonImage.Width, buttonImage.Height), _
                iatt)
            ' Dispose of the ImageAttributes so that its GDI+ handle is released.
            If Not iatt Is Nothing Then
                iatt.Dispose()
            End If
            iatt = Nothing
        Else
            drawParams.DrawImage(buttonImage, integratedButtonImageRect, _
                New Rectangle(0, 0, buttonImage.Width, buttonImage.Height), _
                CType(Nothing, System.Drawing.Imaging.ImageAttributes))
        End If
    End Sub

    ' Do not draw the backcolor and let the parent element draw its backcolor.
    ' Do not draw focus either.
    Protected Overrides Sub DrawBackColor(ByRef drawParams As UIElementDrawParams)
        ' Let the parent element render this.
    End Sub

    Protected Overrides Sub DrawImageBackground(ByRef drawParams As UIElementDrawParams)
    End Sub

    Protected Overrides Sub DrawFocus(ByRef drawParams As UIElementDrawParams)

    End Sub

    ''' <summary>
    ''' The element is repainted so the hover border appears or disappears.
    ''' </summary>
    Protected Overrides Sub OnMouseEnter()

        MyBase.OnMouseEnter()

        Me.Invalidate()
    End Sub

    Protected Overrides Sub OnMouseLeave()

        MyBase.OnMouseLeave()

        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' If leaving edit mode returns True, the click is used up without notifying the header. A
    ''' disabled button also uses up the click and repaints. The mouse is never captured.
    ''' </summary>
    Protected Overrides Function OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs, ByVal adjustableArea As Boolean, ByRef captureMouseForElement As Infragistics.Win.UIElement) As Boolean
        Dim header As HeaderBase = Me.Header

        If header Is Nothing Then
            Return False
        End If

        ' Exit the edit mode for the active cell if there is one.
        If header.Band.Layout.ActiveCell IsNot Nothing AndAlso Me.Header.Band.Layout.ActiveCell.IsInEditMode Then
            If header.Band.Layout.ActiveCell.ExitEditMode() Then
                Return True
            End If
        End If

        If Me.Enabled Then

            Dim headerElemUI As HeaderUIElement = CType(Me.GetAncestor(GetType(HeaderUIElement)), HeaderUIElement)

            If Not headerElemUI Is Nothing Then

                Dim rect As Rectangle = headerElemUI.Rect

                ' Notify the header of the click
                header.OnClickSummaryRowsButton(headerElemUI)
            End If
        End If

        captureMouseForElement = Nothing

        Me.Invalidate()

        Return True
    End Function

End Class ' RowSummariesButtonUIElement

#End If 'Not Infragistics_NoPublicSerialization
