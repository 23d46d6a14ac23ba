Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports Infragistics.Shared
Imports Infragistics.Win

''' <summary>
''' FixedHeaderIndicatorUIElement class
''' </summary>
Public Class FixedHeaderIndicatorUIElement
    Inherits ButtonUIElementBase

    ' JJD 10/20/05
    ' BR07224 
    ' Made the following internal because the VS2005 designer code is now trying to
    ' access it.
    Friend Shared FIXED_HEADER_INDICATOR_BUTTON_WIDTH As Integer = 11

    ''' <summary>
    ''' FixedHeaderIndicatorUIElement constructor
    ''' </summary>
    ''' <param name="parent">The parent UIElement</param>
    Public Sub New(ByVal parent As UIElement)
        MyBase.New(parent)
    End Sub

    ' SSP 2/16/06 BR09647
    ' Added Header propety. It returns the HeaderBase object by walking up the chain to 
    ' locate the HeaderUIElement.
    '
    Private ReadOnly Property Header() As HeaderBase
        Get
            ' Walks up the element chain. Returns Nothing when the element is not below a
            ' header.
            Return DirectCast(Me.GetContext(GetType(HeaderBase), True), HeaderBase)
        End Get
    End Property

    ''' <summary>
    ''' Overrides the ButtonStyle method
    ''' </summary>
    Public Overrides ReadOnly Property ButtonStyle() As UIElementButtonStyle
        Get
            Return UIElementButtonStyle.OfficeXPToolbarButton
        End Get
    End Property

    ''' <summary>
    ''' Draw the foreground
    ''' </summary>
    ''' <param name="drawParams">Draw parameters</param>
    Protected Overrides Sub DrawForeground(ByRef drawParams As UIElementDrawParams)
        Dim currentHeader As HeaderBase = Me.Header

        If currentHeader Is Nothing Then
            Return
        End If

        Dim layout As UltraGridLayout = currentHeader.Band.Layout

        If layout Is Nothing Then
            Return
        End If

        ' The intersection element supplies the column scroll region. Without it nothing is
        ' drawn.
        Dim intersectionElem As RowColRegionIntersectionUIElement = DirectCast(Me.Parent.GetAncestor(GetType(RowColRegionIntersectionUIElement)), RowColRegionIntersectionUIElement)

        If intersectionElem Is Nothing Then
            Return
        End If

        Dim r As Rectangle = Me.Rect

        Dim scrollbarThickness As Integer = layout.GetBorderThickness(UIElementBorderStyle.RaisedSoft)

        ' adjust the rect using the border thickness
        '
        r.Inflate(-scrollbarThickness, -scrollbarThickness)

        ' Fixing is tracked per column scroll region, so the same header can show on in one
        ' region and off in another.
        Dim buttonPressed As Boolean = currentHeader.Band.IsHeaderFixed(intersectionElem.ColScrollRegion, currentHeader)

        Dim buttonImage As Image = Nothing
        Dim appearanceOverride As Boolean = False

        If buttonPressed Then
            buttonImage = layout.FixedHeaderOnImage
            ' Recolouring only applies to images the layout would not serialize. An image that
            ' is serialized is drawn unchanged.
            appearanceOverride = Not layout.ShouldSerializeFixedHeaderOnImage()
        Else
            buttonImage = layout.FixedHeaderOffImage
            appearanceOverride = Not layout.ShouldSerializeFixedHeaderOffImage()
        End If

        If buttonImage Is Nothing Then
            Return
        End If

        If appearanceOverride Then
            Dim attr As ImageAttributes = New ImageAttributes()
            Dim resolvedAppearance As AppearanceData = New AppearanceData()

            ' If forecolor has not been set, resolve to control forecolor
            '
            currentHeader.ResolveAppearance(resolvedAppearance, AppearancePropFlags.ForeColor)

            If Not resolvedAppearance.HasPropertyBeenSet(AppearancePropFlags.ForeColor) Then
                resolvedAppearance.ForeColor = SystemColors.WindowText
            End If
            Dim fc As Color = resolvedAppearance.ForeColor

            ' White is the colour key set below. A white foreground is nudged to FE,FF,FF so
            ' the glyph stays visible.
            If &HFF = fc.R AndAlso
                &HFF = fc.G AndAlso
                &HFF = fc.B Then
                resolvedAppearance.ForeColor = Color.FromArgb(fc.A, &HFE, &HFF, &HFF)
            End If

            ' Two entries, indexes 0 and 1: black and medium grey.
            Dim colorMaps(1) As ColorMap
            colorMaps(0) = New ColorMap()
            colorMaps(1) = New ColorMap()

            colorMaps(0).OldColor = Color.FromArgb(&H0, &H0, &H0) ' black
            colorMaps(0).NewColor = resolvedAppearance.ForeColor
            colorMaps(1).OldColor = Color.FromArgb(&H40, &H40, &H40) ' medium gray
            colorMaps(1).NewColor = UltraGridLayout.GetColorShade(resolvedAppearance.ForeColor, 64)

            attr.SetRemapTable(colorMaps)

            ' Remap and colour key go on the same attributes and take effect together in one
            ' DrawImage call.
            attr.SetColorKey(Color.FromArgb(&HFF, &HFF, &HFF), Color.FromArgb(&HFF, &HFF, &HFF)) ' white

            drawParams.DrawImage(buttonImage,
                r,
                True,
                attr,
                True)

            If attr IsNot Nothing Then
                attr.Dispose()
            End If

            attr = Nothing
        Else
            drawParams.DrawImage(buttonImage,
                r,
                True,
                Nothing,
                True)
        End If
    End Sub

    ''' <summary>
    ''' Draws the theme. If it returns false then base class bodies 
    ''' form drawing the theme.
    ''' </summary>
    ''' <param name="drawParams">Draw parameters</param>
    ''' <returns></returns>
    Protected Overrides Function DrawTheme(ByRef drawParams As UIElementDrawParams) As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Draws the back color
    ''' </summary>
    ''' <param name="drawParams">Draw parameters</param>
    Protected Overrides Sub DrawBackColor(ByRef drawParams As UIElementDrawParams)
        ' we don't want to draw the button's background since it is
        ' already highlighted by the parent
    End Sub

    ''' <summary>
    ''' Draws the image background
    ''' </summary>
    ''' <param name="drawParams">Draw parameters</param>
    Protected Overrides Sub DrawImageBackground(ByRef drawParams As UIElementDrawParams)
        ' we don't want to draw the button's background since it is
        ' already highlighted by the parent
    End Sub

    ''' <summary>
    ''' Draws the focus
    ''' </summary>
    ''' <param name="drawParams">Draw parameters</param>
    Protected Overrides Sub DrawFocus(ByRef drawParams As UIElementDrawParams)
        ' We don't want to draw a focus rect
    End Sub

    ''' <summary>
    ''' Overridden. Called when the button is clicked.
    ''' </summary>
    ''' <returns></returns>
    Protected Overrides Function ButtonClick() As Boolean
        ' A disabled button does not handle the click.
        If Not Me.Enabled Then
            Return False
        End If

        Dim currentHeader As HeaderBase = Me.Header
        Dim csr As ColScrollRegion = DirectCast(Me.GetContext(GetType(ColScrollRegion)), ColScrollRegion)

        If currentHeader IsNot Nothing AndAlso csr IsNot Nothing Then
            ' SSP 9/27/06 BR14392 BR14116
            ' Exit the cell edit mode before processing the click.
            ' 
            If currentHeader.Band.Layout.ActiveCell IsNot Nothing AndAlso currentHeader.Band.Layout.ActiveCell.IsInEditMode Then
                ' When ExitEditMode returns True the click ends here and the header is not
                ' fixed or unfixed.
                If currentHeader.Band.Layout.ActiveCell.ExitEditMode() Then
                    Return True
                End If
            End If

            currentHeader.OnFixedHeaderIndicatorClicked(csr)
        End If

        ' Reported as handled even when the header or region is missing.
        Return True
    End Function
End Class
