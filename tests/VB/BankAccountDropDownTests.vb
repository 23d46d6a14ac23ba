' Saves a bank contact with an account on nominal 6400, or uses a company with no bank account,
' then hosts BankAccountDropDown on a form and checks the rows and columns of its one UltraCombo.
' The drop-down is given only its connection string, set before the form is shown, so whatever it
' lists comes from that database.
Imports System.Windows.Forms
Imports BRAROZO.Core.DataAccess
Imports BRAROZO.SME
Imports BRAROZO.SME.Contact
Imports BRAROZO.SME.Contact.UI.Win
Imports BRAROZO.SME.Financials.BusinessLogic
Imports Infragistics.Win.UltraWinGrid

''' <summary>
''' BRAROZO.SME.Contact.UI.Win BankAccountDropDown, the Bank list of Bank > Sales Receipts and the bank screens: a saved
''' bank's account is listed under its nominal code, and its typed code picks it.
''' </summary>
Public Class BankAccountDropDownTests

    <Fact>
    Public Sub BankListOffersTheSavedBanksAccount()
        Dim dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(dir)
        Dim file As String = Path.Combine(dir, "Books.mdb")
        Dim company As New cCompany
        company.Name = "Bank List Ltd"
        appEngine.NewCompany(company, file, "", "", True, ChartType.Standard, NominalFormat.Limited, Nothing)
        Dim connect As String = GLOBALS.DBProvider & file & ";"
        appEngine.ImportCharts(connect)
        Dim engine As New appEngine(connect, True)
        Dim bank As New cBank(connect)
        bank.Code = "HSBC"
        bank.Name = "High Street Bank"
        Dim account As New cBankAccount(connect)
        ' Save on the bank returns the ID that the account is linked to, so the bank has to be
        ' saved before the account.
        account.ContactID = bank.Save()
        account.NominalAccount = engine.GetNominalAccount("6400")
        account.Save()

        Using form As New Form
            Dim list As New BankAccountDropDown
            list.ConnectionString = connect
            form.Controls.Add(list)
            form.Show()
            Dim combo As UltraCombo = list.Controls.OfType(Of UltraCombo)().Single()
            Dim row As UltraGridRow = Assert.Single(combo.Rows.Cast(Of UltraGridRow)())
            ' The row's NAME is expected to be "Bank current account", not the bank contact's own
            ' Name.
            Assert.Equal("Bank current account", CStr(row.Cells("NAME").Value))
            ' Typing the nominal code must select the very row object that is already listed, not
            ' an equal copy of it.
            combo.Text = "6400"
            Assert.Same(row, combo.SelectedRow)
        End Using
    End Sub

    <Fact>
    Public Sub EmptyBankListOpensWithItsColumns()
        Dim engine As appEngine = ToolbarKeysTests.NewEngine()
        Using form As New Form
            Dim list As New BankAccountDropDown
            ' The engine's ConnectionBroker serves as the connection string for a company with no
            ' bank account saved.
            list.ConnectionString = engine.ConnectionBroker
            form.Controls.Add(list)
            form.Show()
            Dim combo As UltraCombo = list.Controls.OfType(Of UltraCombo)().Single()
            ' As the user opens the list before any bank account is saved.
            combo.ToggleDropdown()
            Assert.Equal(0, combo.Rows.Count)
            ' Even with no rows, band 0 must carry its NAME column, so code that reads that column
            ' on an empty list still finds it.
            Assert.True(combo.DisplayLayout.Bands(0).Columns.Exists("NAME"))
        End Using
    End Sub

End Class
