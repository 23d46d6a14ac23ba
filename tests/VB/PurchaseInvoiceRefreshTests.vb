Imports BRAROZO.SME.Contact
Imports BRAROZO.SME.Financials.Win.Events

''' <summary>
''' BRAROZO.SME.Invoice.UI.Win ManualInvoice: a saved purchase invoice hands the open supplier screen the supplier as
''' stored, so that saving the supplier afterwards keeps its EC code and nominal.
''' </summary>
Partial Public Class PurchaseInvoiceTests

    <Fact>
    Public Sub TheSupplierScreenIsRefreshedWithTheStoredSupplier()
        Dim refreshed As Object = Nothing
        Dim seen As New Events.OnRefreshContactScreenEventHandler(Sub(contact) refreshed = contact)
        AddHandler Events.OnRefreshContactScreen, seen
        Try
            Enter("Purchase Refresh Ltd", Sub(screen, grid) InvoiceGridTests.Type(grid, grid.Rows(0).Cells("BASENET"), "40"))
        Finally
            RemoveHandler Events.OnRefreshContactScreen, seen
        End Try
        Dim supplier As cSupplier = CType(refreshed, cSupplier)
        Assert.Equal("Paper Co", supplier.Name)
        Assert.Equal("GB", supplier.EECCode.Code)
    End Sub

End Class
