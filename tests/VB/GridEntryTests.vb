Imports System.Windows.Forms
Imports BRAROZO.SME.Contact
Imports BRAROZO.SME.Contact.UI.Win
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Financials.Win.FinApp
Imports BRAROZO.SME.Invoice.UI.Win
Imports BRAROZO.SME.Period.UI.Win
Imports Infragistics.Win.UltraWinGrid

''' <summary>
''' Entry in the grids and lists as a user makes it, each through the screen's own code: search
''' contacts, a year-end adjustment line, the VAT code table's rate limit, the invoice type combo,
''' the company defaults dialog saved and closed.
''' </summary>
Public Class GridEntryTests

    <Fact>
    Public Sub SearchContactsListsTheSavedContacts()
        Dim engine As appEngine = NewEngine("Search Ltd")
        Dim customer As New cCustomer(engine.ConnectionBroker)
        customer.Code = "ACME"
        customer.Name = "Acme Ltd"
        Assert.True(customer.Save() > 0)
        ' The list puts its tools on the main window's toolbar, as the program has made it by then.
        ToolbarMaster.m_ToolbarManager = New Infragistics.Win.UltraWinToolbars.UltraToolbarsManager
        ToolbarMaster.m_Toolbar = ToolbarMaster.m_ToolbarManager.Toolbars.AddToolbar("Toolbar")
        Dim search As New ContactSearch
        search.AppEngine = engine
        search.ListContacts1.AppEngine = engine
        search.ListContacts1.BusinessObject = New cContact
        Using form As Form = Show(search)
            Dim grid As UltraGrid = GridCompany.Grid(search, "grdContactList")
            Assert.Equal("ACME", grid.Rows(0).Cells("Code").Value)
        End Using
    End Sub

    <Fact>
    Public Sub YearEndAdjustmentLineWithItsNominalCodeTakesItsAmount()
        Dim engine As appEngine = NewEngine("Year End Ltd")
        Dim adjustment As New ClosingAdjNomYrEnd(ClosingAdjNomYrEnd.AdjustType.ClosingStocks)
        adjustment.setAppEngine = engine
        Using form As Form = Show(adjustment)
            adjustment.ConnectionString = engine.ConnectionBroker
            Dim grid As UltraGrid = GridCompany.Grid(adjustment, "grdClosingAdj")
            grid.Rows(0).Cells("NOMCODE").Value = "1000"
            grid.ActiveCell = grid.Rows(0).Cells("DEBITS")
            Assert.True(grid.PerformAction(UltraGridAction.EnterEditMode))
        End Using
    End Sub

    <Fact>
    Public Sub VatCodeTableRefusesARateOverAHundred()
        Dim engine As appEngine = NewEngine("VAT Table Ltd")
        Using table As New VATCodeTable
            table.setAppEngine = engine
            table.Show()
            Application.DoEvents()
            Dim grid As UltraGrid = GridCompany.Grid(table, "grdVATCodes")
            Dim row As UltraGridRow = Nothing
            For Each r As UltraGridRow In grid.Rows
                If CStr(r.Cells("Code").Value) = "1" Then row = r
            Next
            grid.ActiveCell = row.Cells("Rate")
            Assert.True(grid.PerformAction(UltraGridAction.EnterEditMode))
            CType(grid.Controls(0), DataGridView).EditingControl.Text = "150"
            grid.PerformAction(UltraGridAction.ExitEditMode)
            Assert.Equal(20.0, CDbl(row.Cells("Rate").Value))
        End Using
    End Sub

    <Fact>
    Public Sub InvoiceTypeComboOffersACreditNote()
        Dim combo As New InvoiceTypeCombo
        combo.manualInvoice = True
        Using form As Form = Show(combo)
            combo.cmbInvType.Text = "Credit Note"
            Assert.Equal("Credit Note", combo.cmbInvType.Value)
            Assert.Equal(1, combo.cmbInvType.SelectedRow.Index)
        End Using
    End Sub

    <Fact>
    Public Sub CompanyDefaultsSaveAndClose()
        Dim engine As appEngine = NewEngine("Defaults Ltd")
        Using dialog As New CompanyDefaults(engine.ConnectionBroker)
            dialog.setAppEngine = engine
            dialog.Show()
            Application.DoEvents()
            ' Closing a form validates every control on it under Mono, the invoice type combo on the unopened tab too.
            Assert.True(dialog.ValidateChildren())
            CType(dialog.Controls.Find("cmdSave", True).Single(), Button).PerformClick()
            Application.DoEvents()
            Assert.False(dialog.Visible)
        End Using
    End Sub

End Class
