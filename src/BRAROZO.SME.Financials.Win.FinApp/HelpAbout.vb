Imports System.Diagnostics
Imports BRAROZO.SME

Public Class HelpAbout

    Private Sub HelpAbout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim lLicence As BRAROZO.SME.Licensing.License = New BRAROZO.SME.Licensing.License
        ' The expiry, limit, company count and organisation fields below are read only after this
        ' call.
        lLicence.GetLicence(1)

        ProdName.Text = System.Windows.Forms.Application.ProductName

        Version.Text = FormatProductVersion(System.Windows.Forms.Application.ProductVersion)

        Expiry.Text = lLicence.ExpiryDate.ToShortDateString()
        ' Shows the licensed limit then companies in use, e.g. "5 / 3".
        Limits.Text = lLicence.Limit1.ToString() + " / " + (lLicence.Companies.Count()).ToString()

        OrgName.Text = lLicence.CompanyName

        lLicence = Nothing

    End Sub

    Private Sub OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK.Click
        Me.Close()
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        ' Passes the link label's own text to Internet Explorer rather than the default browser.
        System.Diagnostics.Process.Start("IExplore.exe", Me.LinkLabel1.Text)
    End Sub

    'Return version of product as Major.Minor.Build followed by " Build " and the revision
    Private Function FormatProductVersion(ByVal ProductVersion As String) As String

        Dim lReturnValue As String = String.Empty
        lReturnValue = ProductVersion.Split(".".ToCharArray, 4)(0) + "." + ProductVersion.Split(".".ToCharArray, 4)(1) + "." + ProductVersion.Split(".".ToCharArray, 4)(2) + " Build " + ProductVersion.Split(".".ToCharArray, 4)(3)
        Return lReturnValue

    End Function

    Private Sub btnCopyright_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCopyright.Click
        ' Using disposes the form once the modal dialog returns, because ShowDialog does not
        ' dispose it on close.
        Using cw As Copyright = New Copyright
            cw.ShowDialog()
        End Using
    End Sub

End Class
