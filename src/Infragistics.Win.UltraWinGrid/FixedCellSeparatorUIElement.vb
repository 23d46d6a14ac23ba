Imports System.Drawing.Drawing2D
Imports Infragistics.Shared
Imports Infragistics.Win

''' <summary>
''' This UI Element provides a separator line between the fixed cells in the grid and the unfixed cells
''' </summary>
Public Class FixedCellSeparatorUIElement
    Inherits UIElement

    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <param name="parent"></param>
    Public Sub New(ByVal parent As UIElement)
        MyBase.New(parent)
    End Sub

    ''' <summary>
    ''' GetContext finds the band through the primary context in InitAppearance.
    ''' </summary>
    Friend Sub Initialize(ByVal band As UltraGridBand)
        ' we need to get the band in InitAppearance and DrawForeground so
        ' save it as the primary context for this element
        '
        Me.PrimaryContext = band
    End Sub

    Protected Overrides Sub InitAppearance(ByRef appearance As AppearanceData, ByRef requestedProps As AppearancePropFlags)
        ' Set the color to the color specified unless the user isn't specifying
        ' the backcolor in the appearance
        If 0 <> (CLng(AppearancePropFlags.BackColor) And CLng(requestedProps)) Then
            ' get the band which was set as this element's primary context
            Dim band As UltraGridBand = DirectCast(Me.GetContext(GetType(UltraGridBand), True), UltraGridBand)

            ' Xor clears the BackColor bit, which is known to be set here, so the caller
            ' treats back colour as resolved.
            requestedProps = requestedProps Xor AppearancePropFlags.BackColor

            ' Gray is used when no band is found in the context chain.
            appearance.BackColor = If(band IsNot Nothing, band.FixedCellSeparatorColorResolved, Color.Gray)
        End If
    End Sub

    Public Overrides ReadOnly Property BorderStyle() As UIElementBorderStyle
        Get
            ' Never draws a border.
            Return UIElementBorderStyle.None
        End Get
    End Property
End Class
