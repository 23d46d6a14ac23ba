' Renders an OverviewHeader titled "Customers" into a 300 by 30 bitmap on a shown form, then
' checks the pixels twice: near the top right they must match the style's gradient start colour,
' and the left part must hold white pixels from the title.
Imports System.Drawing
Imports System.Windows.Forms
Imports BRAROZO.SME.UI.Win.ExtendedControlsVB
Imports BRAROZO.SME.UI.Win.ExtendedControlsVB.VisualStyles

''' <summary>
''' BRAROZO.SME.UI.Win.ExtendedControlsVB OverviewHeader: the title bar of the overview screens, drawn on the current style's
''' overview gradient with its title in white.
''' </summary>
Public Class ExtendedControlsVBTests

    <Fact>
    Public Sub OverviewHeaderDrawsItsTitleInWhiteOnTheStyleGradient()
        Using form As New Form, header As New OverviewHeader, shown As New Bitmap(300, 30)
            header.Text = "Customers"
            header.Size = shown.Size
            form.Controls.Add(header)
            form.Show()
            ' The header is sized to the bitmap first, so drawing fills the whole 300 by 30 image.
            header.DrawToBitmap(shown, New Rectangle(Point.Empty, shown.Size))

            Dim top As Color = shown.GetPixel(250, 0)
            Dim start As Color = Colors.OverviewGradientStart
            ' Channel distances are summed, so a pixel off by 4 in each of red, green and blue
            ' sums to 12 and still passes.
            Assert.InRange(Math.Abs(CInt(top.B) - start.B) + Math.Abs(CInt(top.G) - start.G) + Math.Abs(CInt(top.R) - start.R), 0, 12)
            Dim white As Integer = 0
            ' Only columns 0 to 100 are scanned, across all 30 rows; more than 20 exactly white
            ' pixels there count as a drawn title.
            For x As Integer = 0 To 100
                For y As Integer = 0 To 29
                    If shown.GetPixel(x, y).ToArgb() = Color.White.ToArgb() Then white += 1
                Next
            Next
            Assert.True(white > 20, "the title is drawn in white")
        End Using
    End Sub

End Class
