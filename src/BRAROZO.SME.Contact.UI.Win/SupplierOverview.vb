''' <summary>
''' The suppliers overview: the customers overview under the suppliers header and help page.
''' </summary>
Public Class SupplierOverview
    Inherits CustomerOverview

    Private Sub SupplierOverview_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        OverviewHeader1.Text = "Suppliers"
        HelpProvider1.SetHelpKeyword(Me, "suppliers_overview.htm")
    End Sub

End Class
