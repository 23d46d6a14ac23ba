' Draws a panel with a thin rectangular frame and an optional caption laid across its top edge.
' Setting Text or TextAlign, or resizing, invalidates the control so OnPaint redraws the frame and
' caption from the current size and properties.
Imports System.Drawing
Imports System.Windows.Forms
Imports System.ComponentModel
Imports BRAROZO.SME.UI.Win.ExtendedControlsVB.VisualStyles
Partial Public Class GroupBox : Inherits Panel
    ''' <summary>
    ''' Only the horizontal part of the alignment is used: Top, Middle and Bottom variants all put
    ''' the caption at y = 0.
    ''' </summary>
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
        Dim p As New Pen(Color.FromArgb(127, 157, 185))
        Dim b As New SolidBrush(BackColor)
        ' The frame starts at y = 6, so a caption drawn at y = 0 straddles its top line. The pen
        ' colour is fixed here rather than taken from Colors.
        e.Graphics.DrawRectangle(p, New Rectangle(2, 6, (Width - 5), (Height - 8)))
        If Text <> "" Then
            Dim r As SizeF = e.Graphics.MeasureString(Me.Text, Me.Font)
            Dim x As Integer = 6
            Select Case mTextAlign
                Case ContentAlignment.TopCenter, ContentAlignment.MiddleCenter, ContentAlignment.BottomCenter
                    x = CInt((Width - r.Width) / 2)
                Case ContentAlignment.TopRight, ContentAlignment.MiddleRight, ContentAlignment.BottomRight
                    x = CInt(Width - r.Width - 6)
            End Select
            ' Painting the caption box with BackColor erases the frame line behind the text before
            ' the brush is recoloured for the caption. Example: Width 200 and a caption 60 wide
            ' give x = 70 when centred and x = 134 when right-aligned.
            e.Graphics.FillRectangle(b, New Rectangle(x, 0, CInt(r.Width), CInt(r.Height)))
            b.Color = ForeColor
            e.Graphics.DrawString(Text, Font, b, x, 0)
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
    End Sub
End Class
