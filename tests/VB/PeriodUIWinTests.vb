' Each test makes its own company file through NewEngine, hosts a period or year end screen on a
' plain Form, and checks the screen's grid and labels or the company's ledger tables. Find reaches
' controls by type and name at any depth. Count reads a single number with SQL over a separate
' OleDb connection, so the checks see what the screen has written to the file. The first period
' ends on 31 Jan 2026, and the assertions on dates depend on it.
Imports System.Windows.Forms
Imports BRAROZO.Core.DataAccess
Imports BRAROZO.SME
Imports BRAROZO.SME.Contact
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Period
Imports BRAROZO.SME.Period.UI.Win
Imports Infragistics.Win.UltraWinGrid

''' <summary>
''' BRAROZO.SME.Period.UI.Win PeriodEnd and NominalYearEnd: the period and year end screens opened on a company file made
''' by appEngine.NewCompany with the standard chart.
''' </summary>
Public Class PeriodUIWinTests

    ''' <summary>
    ''' Searches depth-first and returns the first control that matches both type and name, or
    ''' Nothing. A name on a control of another type does not end the search.
    ''' </summary>
    Private Shared Function Find(Of T As Control)(ByVal parent As Control, ByVal name As String) As T
        For Each child As Control In parent.Controls
            If TypeOf child Is T AndAlso child.Name = name Then Return CType(child, T)
            Dim found As T = Find(Of T)(child, name)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Steps in order: NewCompany creates the file, ImportCharts loads the standard chart, and
    ''' Calculate makes the periods. The engine is then opened over the finished file. Each call
    ''' uses a new random folder, so tests share no data.
    ''' </summary>
    Private Shared Function NewEngine(ByVal name As String, Optional ByVal format As NominalFormat = NominalFormat.Limited) As appEngine
        Dim dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(dir)
        Dim file As String = Path.Combine(dir, "Books.mdb")
        Dim company As New cCompany
        company.Name = name
        appEngine.NewCompany(company, file, "", "", True, ChartType.Standard, format, Nothing)
        ' This connection string ends in a semicolon and is also passed to Count.
        Dim connect As String = GLOBALS.DBProvider & file & ";"
        appEngine.ImportCharts(connect)
        ' A year of monthly periods, as the company wizard makes them.
        Call New CalculatePeriodEndDates().Calculate(connect, PeriodEndType.Monthly, #1/31/2026#, True, False)
        Return New appEngine(connect, True)
    End Function

    <Fact>
    Public Sub PeriodEndShowsTheCurrentPeriodOpen()
        Dim engine As appEngine = NewEngine("Period Test Ltd")
        Dim current As New cPeriod(engine.ConnectionBroker)
        ' On a new company, the current nominal period is the first one, which ends 31 Jan 2026.
        current.GetPeriod(current.GetCurrentPeriodID(PeriodEndLedger.Nominal))
        Assert.Equal(#1/31/2026#, current.PeriodEndDate)

        Using form As New Form
            Dim screen As New PeriodEnd(engine)
            screen.Dock = DockStyle.Fill
            form.Controls.Add(screen)
            form.Show()

            Dim grid As UltraGrid = Find(Of UltraGrid)(screen, "grdPeriods")
            Dim row As UltraGridRow = Nothing
            ' Every row is scanned and the last row with that period number is kept. A row left as
            ' Nothing fails the NotNull check.
            For i As Integer = 0 To grid.Rows.Count - 1
                If CInt(grid.Rows(i).Cells("PeriodNo").Value) = current.PeriodNo Then row = grid.Rows(i)
            Next
            Assert.NotNull(row)
            Assert.Equal(current.PeriodEndDate, CDate(row.Cells("PeriodEndDate").Value))
            ' False means the nominal ledger of the current period is still open.
            Assert.False(CBool(row.Cells("NominalPeriodEnd").Value))
        End Using
    End Sub

    ''' <summary>
    ''' Opens a fresh connection for each query and returns the first column of the first row as an
    ''' Integer. The connection closes when the Using block ends.
    ''' </summary>
    Private Shared Function Count(ByVal connect As String, ByVal sql As String) As Integer
        Using conn As New System.Data.OleDb.OleDbConnection(connect)
            conn.Open()
            Return CInt(New System.Data.OleDb.OleDbCommand(sql, conn).ExecuteScalar())
        End Using
    End Function

    <Fact>
    Public Sub YearEndShowsTheYearAndADraftRunPostsToTheDraftLedgerOnly()
        Dim engine As appEngine = NewEngine("Draft Year End Ltd")

        Using form As New Form
            Dim screen As New NominalYearEnd(engine)
            form.Controls.Add(screen)
            form.Show()

            ' Both sides use the same short date format, so the check holds under any culture.
            Assert.Equal("Year Start: " & #1/1/2026#.ToShortDateString, Find(Of Label)(screen, "lblYearStart").Text)
            Assert.Equal("Year End: " & #12/31/2026#.ToShortDateString, Find(Of Label)(screen, "lblYearEnd").Text)

            ' A closing stock line of 100 on the first tab, as the grid stores it.
            Dim stock As ClosingAdjNomYrEnd = Find(Of ClosingAdjNomYrEnd)(screen, "ClosingAdjNomYrEnd")
            Dim account As BRAROZO.SME.Codes.cNominalAccount = CType(engine.LookupCodes.NominalCodes(0), BRAROZO.SME.Codes.cNominalAccount)
            stock.AdjJournalList(0).NominalAccount = account
            ' An amount of -100 on the first nominal account. PerformYearEnd(True) runs a draft,
            ' so exactly one matching row is expected in tblDraftLedger and none in
            ' tblNominalLedger.
            stock.AdjJournalList(0).BaseAmount = -100
            screen.PerformYearEnd(True)

            Dim connect As String = engine.ConnectionBroker
            Assert.Equal(1, Count(connect, "SELECT COUNT(*) FROM tblDraftLedger WHERE BaseAmount = -100 AND NominalID = " & account.AccountID))
            Assert.Equal(0, Count(connect, "SELECT COUNT(*) FROM tblNominalLedger"))
        End Using
    End Sub

End Class
