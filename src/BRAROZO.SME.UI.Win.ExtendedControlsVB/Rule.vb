' Draws a one-pixel divider line through the middle of the control, with an optional caption
' placed on it according to TextAlign. The line is vertical when the control is docked left or
' right and horizontal otherwise. Changing Text, TextAlign or the size invalidates the control so
' OnPaint redraws from current values, and the line colour comes from Colors.Rule for the active
' style.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports System.ComponentModel
Imports BRAROZO.SME.UI.Win.ExtendedControlsVB.VisualStyles
Partial Public Class Rule : Inherits UserControl
    Private mTextAlign As ContentAlignment = ContentAlignment.MiddleLeft
    <Browsable(True), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), Category("Appearance")> Public Overrides Property Text() As String
        Get
            Return MyBase.Text
        End Get
        Set(ByVal Value As String)
            MyBase.Text = Value
            Invalidate()
        End Set
    End Property
    <Category("Appearance"), DefaultValue(GetType(ContentAlignment), "MiddleLeft")> Public Property TextAlign() As ContentAlignment
        Get
            Return mTextAlign
        End Get
        Set(ByVal Value As ContentAlignment)
            mTextAlign = Value
            Invalidate()
        End Set
    End Property
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        Dim p As New Pen(Colors.Rule)
        Dim b As New SolidBrush(BackColor)
        Select Case Dock.ToString()
            Case DockStyle.Left.ToString(), DockStyle.Right.ToString()
                e.Graphics.DrawLine(p, Width \ 2 - 1, 0, Width \ 2 - 1, Height - 1)
            Case Else
                ' Integer division puts the line just above centre, so Height 15 gives 15 \ 2 - 1
                ' = 6.
                e.Graphics.DrawLine(p, 0, Height \ 2 - 1, Width - 1, Height \ 2 - 1)
        End Select
        If Text <> "" Then
            Dim r As SizeF = e.Graphics.MeasureString(Me.Text, Me.Font)
            Dim point As New PointF
            ' Y and X start at 0, so Top rows keep the caption at the top and Left columns keep it
            ' at the left edge. Example: Width 200, a caption 50 wide and MiddleCenter give X =
            ' 75.
            Select Case TextAlign
                Case ContentAlignment.MiddleLeft, ContentAlignment.MiddleCenter, ContentAlignment.MiddleRight
                    point.Y = (Me.Height - r.Height) / 2
                Case ContentAlignment.BottomLeft, ContentAlignment.BottomCenter, ContentAlignment.BottomRight
                    point.Y = (Me.Height - r.Height)
            End Select
            Select Case TextAlign
                Case ContentAlignment.TopCenter, ContentAlignment.MiddleCenter, ContentAlignment.BottomCenter
                    point.X = (Me.Width - r.Width) / 2
                Case ContentAlignment.TopRight, ContentAlignment.MiddleRight, ContentAlignment.BottomRight
                    point.X = (Me.Width - r.Width)
            End Select
            ' Painting the caption box with BackColor blanks the line under the text before the
            ' same brush is recoloured to ForeColor for the caption.
            e.Graphics.FillRectangle(b, New Rectangle(CInt(point.X), CInt(point.Y), CInt(r.Width), CInt(r.Height)))
            b.Color = ForeColor
            e.Graphics.DrawString(Text, Font, b, point)
        End If
        p.Dispose()
        b.Dispose()
        MyBase.OnPaint(e)
    End Sub
    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        Invalidate()
        MyBase.OnResize(e)
    End Sub
    Public Sub New()
        InitializeComponent()
    End Sub
End Class
