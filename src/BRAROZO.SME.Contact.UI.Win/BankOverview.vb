Imports BRAROZO.SME.Financials.Win.Tools

''' <summary>
''' The banks overview: the customers overview under the banks header, image and help page.
''' </summary>
Public Class BankOverview
    Inherits CustomerOverview

    Private Sub BankOverview_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        OverviewHeader1.Text = "Banks"
        OverviewHeader1.Image = Images.Image(ImageName.Bank, ImageSize.Large)
        HelpProvider1.SetHelpKeyword(Me, "banks_overview.htm")
    End Sub

End Class
