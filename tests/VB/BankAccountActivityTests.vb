' Builds a fresh company database in a temporary folder with the standard chart, puts a bank
' posting or a bank account into it through the engine, then hosts a ledger screen on a plain form
' and reads back what its grid or text box shows. Each test calls NewCompany, then ImportCharts,
' then makes a new appEngine on the same connection string, in that order, before it saves
' anything. Find walks the control tree so a test can reach a screen's inner grid or combo without
' knowing its name.
Imports System.Windows.Forms
Imports BRAROZO.Core.DataAccess
Imports BRAROZO.SME
Imports BRAROZO.SME.Contact
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Ledger
Imports BRAROZO.SME.Ledger.UI.Win
Imports BRAROZO.SME.Period
Imports Infragistics.Win.UltraWinGrid

''' <summary>
''' BRAROZO.SME.Ledger.UI.Win NominalActivity, as Bank > View Bank Account Activity opens it for the bank's nominal
''' account: a bank payment of the current period shows, under its period.
''' </summary>
Public Class BankAccountActivityTests

    ''' <summary>
    ''' Searches depth first, checking each child before its own children and moving to the next
    ''' sibling only when that branch has no match, so the first match in control order wins;
    ''' returns Nothing when no control of type T lies below parent.
    ''' </summary>
    Private Shared Function Find(Of T As Control)(ByVal parent As Control) As T
        For Each child As Control In parent.Controls
            If TypeOf child Is T Then Return CType(child, T)
            Dim found As T = Find(Of T)(child)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    <Fact>
    Public Sub ActivityListsTheBanksPaymentOfTheCurrentPeriod()
        Dim dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(dir)
        Dim file As String = Path.Combine(dir, "Books.mdb")
        Dim company As New cCompany
        company.Name = "Activity Test Ltd"
        appEngine.NewCompany(company, file, "", "", True, ChartType.Standard, NominalFormat.Limited, Nothing)
        Dim connect As String = GLOBALS.DBProvider & file & ";"
        appEngine.ImportCharts(connect)
        Dim periods As New CalculatePeriodEndDates
        ' Monthly periods ending 31 January 2026 are set up so that the payment dated 15 January
        ' falls in period 1, which the grid labels "1: 01/01/2026".
        periods.Calculate(connect, PeriodEndType.Monthly, New Date(2026, 1, 31), True, False)
        Dim engine As New appEngine(connect, True)

        Dim payments As New cJournalList
        Dim payment As New cJournalItem(connect)
        payment.TransDate = New Date(2026, 1, 15)
        payment.NominalAccount = engine.GetNominalAccount("7500")
        payment.VATCode = engine.GetVatCode(1)
        ' The grid's balance is expected to be 120.00 Cr, the BaseAmount, with the 20 of VAT not
        ' added to it.
        payment.BaseAmount = 120
        payment.BaseVATAmount = 20
        payments.Add(payment)
        ' Pays from bank nominal 6400 against 7500, and the test stops here unless the posting
        ' returns -1.
        Assert.Equal(-1, engine.PostBankTransaction(False, payments, engine.GetNominalAccount("6400").AccountID, engine.LookupCodes.Counters.BankCount, False))

        Using form As New Form
            Dim activity As New NominalActivity
            activity.setAppEngine = engine
            activity.setNomAcc = engine.GetNominalAccount("6400")
            activity.Dock = DockStyle.Fill
            form.Controls.Add(activity)
            form.Show()

            Dim shown As New List(Of UltraGridRow)
            ' Only rows that the grid's filter leaves visible count, so exactly one row must
            ' remain for the current period.
            For Each row As UltraGridRow In Find(Of UltraGrid)(activity).Rows
                If Not row.IsFilteredOut Then shown.Add(row)
            Next
            Assert.StartsWith("1: 01/01/2026", Assert.Single(shown).Cells("Period").Text)
            ' The running balance the screen works out as it sorts the rows by date.
            Assert.Equal("120.00 Cr", shown(0).Cells("Balance").Text)
        End Using
    End Sub

    <Fact>
    Public Sub TransferShowsTheSourceBanksBalanceInPounds()
        Dim dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(dir)
        Dim file As String = Path.Combine(dir, "Books.mdb")
        Dim company As New cCompany
        company.Name = "Transfer Test Ltd"
        appEngine.NewCompany(company, file, "", "", True, ChartType.Standard, NominalFormat.Limited, Nothing)
        Dim connect As String = GLOBALS.DBProvider & file & ";"
        appEngine.ImportCharts(connect)
        Dim engine As New appEngine(connect, True)
        Dim bank As New cBank(connect)
        bank.Code = "HSBC"
        bank.Name = "High Street Bank"
        Dim account As New cBankAccount(connect)
        account.ContactID = bank.Save()
        account.NominalAccount = engine.GetNominalAccount("6400")
        ' The balance the transfer screen is expected to show for this account, formatted to two
        ' decimal places with a trailing space.
        account.CurrentBalance = 97.5
        account.Save()
        engine.RunDate = Date.Today

        Using form As New Form
            Dim transfer As New BRAROZO.SME.Contact.UI.Win.BankTransfer
            transfer.setAppEngine = engine
            transfer.Dock = DockStyle.Fill
            form.Controls.Add(transfer)
            form.Show()
            ' The bank picked from the From list.
            Dim source As UltraCombo = Find(Of UltraCombo)(transfer.Controls.Find("cmbBankAccSource", True).Single())
            ' Opening and then closing the list after setting the row acts as the user picking a
            ' bank from the From list, before the balance text is read.
            source.SelectedRow = source.Rows(0)
            source.ToggleDropdown()
            source.ToggleDropdown()
            Assert.Equal("97.50 ", transfer.txtBalSource.Text)
        End Using
    End Sub

End Class
