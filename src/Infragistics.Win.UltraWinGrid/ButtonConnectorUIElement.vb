''' <summary>
''' Draws the line that connects buttons, using border style and color from the nearest
''' SpecialBoxBase found through the parent's context. Only the left and bottom borders are drawn
''' and no back color is painted, so the element shows as an L-shaped line.
''' </summary>
Public Class ButtonConnectorUIElement
    Inherits UIElement

#Region "Constructor"

    Public Sub New(ByVal parent As UIElement)
        MyBase.New(parent)
    End Sub

#End Region  ' Constructor

#Region "SpecialBox"

    ''' <summary>
    ''' Looked up through the parent on every access rather than cached.
    ''' </summary>
    Friend ReadOnly Property SpecialBox() As SpecialBoxBase
        Get
            ' use the GetContext method
            Return CType(MyBase.Parent.GetContext(GetType(SpecialBoxBase), True), SpecialBoxBase)
        End Get
    End Property

#End Region  ' SpecialBox

#Region "BorderSides"

    Public Overrides ReadOnly Property BorderSides() As Border3DSide
        Get
            Return System.Windows.Forms.Border3DSide.Left Or System.Windows.Forms.Border3DSide.Bottom
        End Get
    End Property

#End Region  ' BorderSides

#Region "BorderStyle"

    Public Overrides ReadOnly Property BorderStyle() As UIElementBorderStyle
        Get
            ' return a style that is not Default
            If SpecialBox.ButtonConnectorStyle = UIElementBorderStyle.Default Then
                ' A Default style is replaced with Solid so a concrete border style is always
                ' returned.
                Return UIElementBorderStyle.Solid
            Else
                Return SpecialBox.ButtonConnectorStyle
            End If
        End Get
    End Property

#End Region  ' BorderStyle

#Region "DrawBackColor"

    ''' <summary>
    ''' Left empty so only the borders show over what lies beneath.
    ''' </summary>
    Protected Overrides Sub DrawBackColor(ByRef drawParams As UIElementDrawParams)
        ' don't draw a back color
    End Sub

#End Region  ' DrawBackColor

#Region "InitAppearance"

    ''' <summary>
    ''' Only BorderColor is set; other requested properties are left as passed in.
    ''' </summary>
    Protected Overrides Sub InitAppearance(ByRef appearance As AppearanceData, ByRef requestedProps As AppearancePropFlags)
        ' set the bordercolor to the SpecialBox.ButtonConnectorColor
        appearance.BorderColor = SpecialBox.ButtonConnectorColor
    End Sub

#End Region  ' InitAppearance

End Class
