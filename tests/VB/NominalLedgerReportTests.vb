' Builds a new company file on the standard chart with monthly periods from 31/01/2026, and posts
' two bank payments through the engine. It then checks the same balance in two places: the ledger
' account selector's grid and the nominal ledger report's grid. Each screen is hosted on its own
' shown form, and its grid is reached with Find by type.
Imports System.Windows.Forms
Imports BRAROZO.Core.DataAccess
Imports BRAROZO.SME
Imports BRAROZO.SME.Contact
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Ledger
Imports BRAROZO.SME.Ledger.UI.Win
Imports BRAROZO.SME.Period
Imports BRAROZO.SME.Reports.UI.Win
Imports Infragistics.Win.UltraWinGrid

''' <summary>
''' Nominal ledger report after a bank payment: its options' account selector (BRAROZO.SME.Ledger.UI.Win) lists each
''' account once with its balance, and the report (BRAROZO.SME.Reports.UI.Win) carries each account's balance.
''' </summary>
Public Class NominalLedgerReportTests

    ''' <summary>
    ''' Depth-first search: each child is tested before its own children are searched, and the first
    ''' control of type T is returned, or Nothing if there is none. Where a screen holds several
    ''' such controls, the first in control order wins.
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
    Public Sub SelectorAndReportShowEachAccountOnceWithItsBalance()
        Dim dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(dir)
        Dim file As String = Path.Combine(dir, "Books.mdb")
        Dim company As New cCompany
        company.Name = "Report Balance Ltd"
        appEngine.NewCompany(company, file, "", "", True, ChartType.Standard, NominalFormat.Limited, Nothing)
        ' The connection string is the provider prefix followed by the new file's path and a
        ' semicolon. Charts and periods are set up on it before the engine is made.
        Dim connect As String = GLOBALS.DBProvider & file & ";"
        appEngine.ImportCharts(connect)
        Dim periods As New CalculatePeriodEndDates
        periods.Calculate(connect, PeriodEndType.Monthly, New Date(2026, 1, 31), True, False)
        Dim engine As New appEngine(connect, True)

        ' Two payments out of the bank: 6400 is credited 120 and 60.
        For Each gross As Double In New Double() {120, 60}
            Dim payments As New cJournalList
            Dim payment As New cJournalItem(connect)
            payment.TransDate = New Date(2026, 1, 15)
            payment.NominalAccount = engine.GetNominalAccount("7500")
            payment.VATCode = engine.GetVatCode(0)
            payment.BaseAmount = gross
            payments.Add(payment)
            ' Each payment is posted on its own, so 6400 gets two lines. With VAT code 0, the
            ' whole gross goes to 7500: 120 + 60 = 180.
            Assert.Equal(-1, engine.PostBankTransaction(False, payments, engine.GetNominalAccount("6400").AccountID, engine.LookupCodes.Counters.BankCount, False))
        Next

        Using form As New Form
            Dim selector As New LedgerSearchAndSelect
            selector.setAppEngine = engine
            form.Controls.Add(selector)
            form.Show()
            Dim balances As New List(Of String)
            For Each row As UltraGridRow In Find(Of UltraGrid)(selector).Rows
                If CStr(row.Cells("Code").Value) = "6400" Then balances.Add(CStr(row.Cells("Balance").Value))
            Next
            ' Assert.Single fails if 6400 is listed more than once. Its credit balance of 180
            ' shows in brackets as (180.00).
            Assert.Equal("(180.00)", Assert.Single(balances))
        End Using

        ' As BRAROZO.SME.Ledger.UI.Win's report options pass them for all accounts over all transactions.
        Dim arguments As New Collection
        arguments.Add(New Collection)
        arguments.Add(False)
        arguments.Add(DateSelector.OPT_BUTTONS.BUTTON_ALL_TRANS)
        arguments.Add("All Transactions")
        arguments.Add("")
        arguments.Add("Date")
        arguments.Add("01/01/1900")
        arguments.Add(engine.RunDate)
        arguments.Add(True)
        arguments.Add(True)
        Using form As New Form
            Dim viewer As New ReportViewer
            viewer.nReportType = ReportViewer.eReportType.Nominal_Ledger
            viewer.setAppEngine = engine
            viewer.reportParameters = arguments
            form.Controls.Add(viewer)
            form.Show()
            Dim report As New Dictionary(Of String, Double)
            For Each row As DataGridViewRow In Find(Of DataGridView)(viewer).Rows
                ' Rows are keyed by AnalysisCode1, so a repeated code would overwrite an earlier
                ' row rather than fail. Balances are compared to two decimal places: 6400 at +180
                ' and 7500 at -180.
                report(CStr(row.Cells("AnalysisCode1").Value)) = CDbl(row.Cells("Balance").Value)
            Next
            Assert.Equal(180.0, report("6400"), 2)
            Assert.Equal(-180.0, report("7500"), 2)
        End Using
    End Sub

End Class
