' Paints a header strip filled with a vertical gradient, with the caption and an optional image
' drawn on top. The gradient colours come from the theme-dependent Colors class. HeaderStyle picks
' one of two looks, and every setter and resize invalidates the control so OnPaint rebuilds its
' brushes and font from current values. When the theme changes, WndProc resets BackColor from
' Colors and repaints, so the next paint reads the new style's gradients.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports BRAROZO.SME.UI.Win.ExtendedControlsVB.VisualStyles
''' <summary>
''' Overview gives white 12-point bold Arial on the overview gradient, while Group gives black bold
''' text in the control's own font on the group gradient.
''' </summary>
Public Enum HeaderStyle
    Overview
    Group
End Enum
Partial Public Class OverviewHeader
    Inherits UserControl

    Private mImage As Image
    Private m_HeaderStyle As HeaderStyle = HeaderStyle.Overview

    <Browsable(True), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), Category("Appearance")> _
    Public Overrides Property Text() As String
        Get
            Return MyBase.Text
        End Get
        Set(ByVal Value As String)
            MyBase.Text = Value
            Invalidate()
        End Set
    End Property


    Public Property Image() As Image
        Get
            Return mImage
        End Get
        Set(ByVal Value As Image)
            mImage = Value
            Invalidate()
        End Set
    End Property

    <DefaultValue(GetType(HeaderStyle), "Overview")> Public Property HeaderStyle() As HeaderStyle
        Get
            Return Me.m_HeaderStyle
        End Get
        Set(ByVal Value As HeaderStyle)
            Me.m_HeaderStyle = Value
            Invalidate()
        End Set
    End Property


    Public Sub New()
        MyBase.New()

        InitializeComponent()

        Me.SetStyle(CType(0, ControlStyles), True)

    End Sub 'New
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        Dim r As RectangleF = New RectangleF(0, 0, Width, Height)
        Dim b As SolidBrush
        Dim f As Font
        Dim gb As Drawing2D.LinearGradientBrush
        Dim location As Point
        Select Case Me.HeaderStyle
            Case HeaderStyle.Overview
                gb = New Drawing2D.LinearGradientBrush(r, Colors.OverviewGradientStart, Colors.OverviewGradientEnd, Drawing2D.LinearGradientMode.Vertical)
                b = New SolidBrush(Color.White)
                f = New Font("Arial", 12, FontStyle.Bold, GraphicsUnit.Point)
                location = New Point(7, 2)
            Case HeaderStyle.Group
                gb = New Drawing2D.LinearGradientBrush(r, Colors.GroupGradientStart, Colors.GroupGradientEnd, Drawing2D.LinearGradientMode.Vertical)
                b = New SolidBrush(Color.Black)
                ' Copying Me.Font into a new bold font lets it be disposed below without touching
                ' the control's own Font.
                f = New Font(Me.Font, FontStyle.Bold)
                location = New Point(3, 4)
        End Select
        e.Graphics.FillRectangle(gb, r)
        e.Graphics.DrawString(MyBase.Text, f, b, location.X, location.Y)
        If Not mImage Is Nothing Then
            ' The image is drawn at its natural size with its left edge 32 pixels from the right
            ' edge, so anything wider than 32 pixels runs past the control and is cut off.
            e.Graphics.DrawImage(mImage, Me.Width - 32, 5, mImage.Width, mImage.Height)
        End If
        b.Dispose()
        gb.Dispose()
        f.Dispose()
    End Sub

    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        MyBase.OnResize(e)
        Invalidate()
    End Sub

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        MyBase.WndProc(m)
        'checking if Windows sent a WM_THEMECHANGED event
        If (m.Msg.Equals(794)) Then
            ' Base handling runs first, then BackColor is refreshed from the style that is now
            ' active.
            BackColor = Colors.BackColor
            Invalidate()
        End If
    End Sub
End Class
