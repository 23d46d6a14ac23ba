' Supplies theme-aware colours for the custom controls and a fixed look for UltraGrid. Each colour
' property indexes a four-entry array with CurrentStyle, whose values None, Blue, Olive and Silver
' map to positions 0 to 3, so every array's order must match the enum order. CurrentStyle is
' evaluated on every property read, so callers such as OverviewHeader pick up a theme change on
' their next repaint. SetGridStyle does not depend on the style and applies hard-coded appearances
' and embedded filter images to a grid.
Imports System.Drawing
Imports Microsoft.Win32
Imports Infra = Infragistics.Win
Imports Infragistics.Win.UltraWinGrid
Imports System.Reflection

Namespace VisualStyles

    ''' <summary>
    ''' Declaration order fixes the integer value used as an array index, so inserting or reordering
    ''' members would shift every colour lookup.
    ''' </summary>
    Public Enum Style
        None
        Blue
        Olive
        Silver
    End Enum
    Public Class Colors

        ''' <summary>
        ''' Manifest resource names read by SetGridStyle. They must match resources embedded in this
        ''' assembly exactly.
        ''' </summary>
        Const FILTER_IMAGE As String = "BRAROZO.SME.UI.Win.ExtendedControlsVB.FilterAlpha.png"
        Const FILTERED_IMAGE As String = "BRAROZO.SME.UI.Win.ExtendedControlsVB.FilteredAlpha.png"

        ''' <summary>
        ''' Every array holds one colour per Style in enum order: index 0 is the unthemed fallback,
        ''' then 1 Blue, 2 Olive and 3 Silver.
        ''' </summary>
        Private Shared m_overviewGradientStart As Color() = New Color() {Color.FromArgb(128, 128, 128), Color.FromArgb(89, 135, 214), Color.FromArgb(175, 192, 130), Color.FromArgb(168, 167, 191)}
        Private Shared m_overviewGradientEnd As Color() = New Color() {Color.FromArgb(128, 128, 128), Color.FromArgb(4, 57, 148), Color.FromArgb(99, 112, 69), Color.FromArgb(113, 112, 145)}
        Private Shared m_groupGradientStart As Color() = New Color() {Color.FromArgb(243, 242, 240), Color.FromArgb(218, 234, 253), Color.FromArgb(237, 242, 212), Color.FromArgb(240, 240, 248)}
        Private Shared m_groupGradientEnd As Color() = New Color() {Color.FromArgb(212, 208, 200), Color.FromArgb(123, 164, 224), Color.FromArgb(181, 196, 143), Color.FromArgb(147, 145, 176)}
        Private Shared m_backColor As Color() = New Color() {Color.FromArgb(220, 216, 210), Color.FromArgb(221, 236, 254), Color.FromArgb(242, 241, 228), Color.FromArgb(243, 243, 247)}
        Private Shared m_border As Color() = New Color() {Color.FromKnownColor(KnownColor.ControlDark), Color.FromArgb(127, 157, 185), Color.FromArgb(96, 128, 88), Color.FromArgb(124, 124, 148)}
        Private Shared m_tabPage As Color() = New Color() {Color.FromKnownColor(KnownColor.Control), Color.FromArgb(252, 252, 254), Color.FromArgb(252, 252, 254), Color.FromArgb(252, 252, 254)}
        Private Shared m_rule As Color() = New Color() {Color.FromKnownColor(KnownColor.ControlDark), Color.FromKnownColor(KnownColor.ActiveBorder), Color.FromKnownColor(KnownColor.ActiveBorder), Color.FromKnownColor(KnownColor.ActiveBorder)}
        Private Shared m_groupBackColor As Color() = New Color() {Color.FromArgb(249, 248, 247), Color.FromArgb(196, 218, 250), Color.FromArgb(230, 234, 208), Color.FromArgb(227, 227, 236)}
        Private Shared m_groupForeColor As Color() = New Color() {Color.FromKnownColor(KnownColor.ControlText), Color.FromArgb(0, 45, 134), Color.FromArgb(90, 107, 70), Color.FromArgb(92, 91, 121)}
        Private Shared m_textBackColorDisabled As Color() = New Color() {Color.FromArgb(220, 216, 210), Color.FromArgb(196, 219, 249), Color.FromArgb(242, 241, 228), Color.FromArgb(243, 243, 247)}
        Public Shared ReadOnly Property BackColor() As Color
            Get
                ' Example: with the Olive style active, CurrentStyle yields 2 and this returns
                ' m_backColor(2), which is RGB 242, 241, 228.
                Return m_backColor(CurrentStyle)
            End Get
        End Property

        Public Shared ReadOnly Property GroupBackColor() As Color
            Get
                Return m_groupBackColor(CurrentStyle)
            End Get
        End Property


        Public Shared ReadOnly Property Border() As Color
            Get
                Return m_border(CurrentStyle)
            End Get
        End Property

        Public Shared ReadOnly Property TabPage() As Color
            Get
                Return m_tabPage(CurrentStyle)
            End Get
        End Property

        Public Shared ReadOnly Property Rule() As Color
            Get
                Return m_rule(CurrentStyle)
            End Get
        End Property

        Public Shared ReadOnly Property OverviewGradientStart() As Color
            Get
                Return m_overviewGradientStart(CurrentStyle)
            End Get
        End Property
        Public Shared ReadOnly Property OverviewGradientEnd() As Color
            Get
                Return m_overviewGradientEnd(CurrentStyle)
            End Get
        End Property

        Public Shared ReadOnly Property GroupGradientStart() As Color
            Get
                Return m_groupGradientStart(CurrentStyle)
            End Get
        End Property
        Public Shared ReadOnly Property GroupGradientEnd() As Color
            Get
                Return m_groupGradientEnd(CurrentStyle)
            End Get
        End Property

        Public Shared ReadOnly Property GroupForeColor() As Color
            Get
                Return m_groupForeColor(CurrentStyle)
            End Get
        End Property

        Public Shared ReadOnly Property TextBackColorDisabled() As Color
            Get
                Return m_textBackColorDisabled(CurrentStyle)
            End Get
        End Property
        ''' <summary>
        ''' In DEBUG builds the registry block is compiled out and None is always returned, so debug
        ''' runs use the index-0 colours. Otherwise it reads the current user's ThemeManager key.
        ''' Only when ThemeActive is "1" does ColorName map NormalColor to Blue, HomeStead to Olive
        ''' and Metallic to Silver; any other name, an empty name or an inactive theme falls through
        ''' to None.
        ''' </summary>
        Public Shared Function CurrentStyle() As Style

#If Not DEBUG Then
            ' The Using block disposes the key on every path, including the early Returns inside
            ' it.
            Using key As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\ThemeManager")
            'will be nothing if the computer is using a backup theme

            If (Not key Is Nothing) AndAlso (key.GetValue("ThemeActive").ToString() = "1") Then
                Dim color As String = key.GetValue("ColorName").ToString()
                If color <> "" Then
                    Select Case color

                        Case "NormalColor"
                            Return Style.Blue
                        Case "HomeStead"
                            Return Style.Olive
                        Case "Metallic"
                            Return Style.Silver
                    End Select
                End If
            End If
            End Using
#End If
            'no theme loaded
            Return Style.None


        End Function
        ''' <summary>
        ''' Applies the grid look directly to the passed grid's DisplayLayout and reads no Style, so
        ''' the result is the same under every theme. Theme support is switched off and the layout
        ''' border removed before the appearances are set.
        ''' </summary>
        Public Shared Sub SetGridStyle(ByVal grid As UltraGrid)

            grid.SupportThemes = False
            Dim layout As UltraGridLayout = grid.DisplayLayout
            layout.BorderStyle = Infra.UIElementBorderStyle.None
            ' Two new images are created from the embedded resources on each call and handed to
            ' the layout.
            layout.FilterDropDownButtonImage = System.Drawing.Image.FromStream(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(FILTER_IMAGE))
            layout.FilterDropDownButtonImageActive = System.Drawing.Image.FromStream(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(FILTERED_IMAGE))


            ' One appearance variable is reused, and each assignment points it at a different
            ' layout appearance object before its colours are set.
            Dim appearance As Infra.AppearanceBase
            appearance = grid.DisplayLayout.Appearance
            appearance.BackColor = Color.Transparent
            appearance.BackColor2 = Color.Transparent
            appearance.BorderColor = Color.FromKnownColor(KnownColor.ControlDark)

            appearance = ((grid.DisplayLayout.GroupByBox)).Appearance
            appearance.BackColorAlpha = Infra.Alpha.Opaque

            ' Headers, alternate rows and normal rows each get a vertical gradient from a light
            ' start colour to a second colour.
            appearance = grid.DisplayLayout.Override.HeaderAppearance
            appearance.BackColor = Color.FromKnownColor(KnownColor.Control)
            appearance.BackColor2 = Color.White
            appearance.BackGradientStyle = Infra.GradientStyle.Vertical
            appearance = grid.DisplayLayout.Override.RowAlternateAppearance
            appearance.BackColor = Color.White
            appearance.BackColor2 = Color.FromArgb(240, 240, 246)
            appearance.BackGradientStyle = Infra.GradientStyle.Vertical
            appearance = grid.DisplayLayout.Override.RowAppearance
            appearance.BackColor = Color.White
            appearance.BackColor2 = Color.FromArgb(224, 231, 244)
            appearance.BackGradientStyle = Infra.GradientStyle.Vertical

        End Sub
    End Class

    ''' <summary>
    ''' The window message a control receives when the system colours change.
    ''' </summary>
    Public Module WindowMessages
        Public Const WM_SYSCOLORCHANGE As Integer = &H15
    End Module
End Namespace
