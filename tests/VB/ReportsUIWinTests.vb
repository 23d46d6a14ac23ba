Imports System.Windows.Forms
Imports BRAROZO.Core.DataAccess
Imports BRAROZO.SME
Imports BRAROZO.SME.Contact
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Reports.UI.Win

''' <summary>
''' 051 ReportViewer: the nominal ledger report (a compiled report class) opened on a company file
''' made by appEngine.NewCompany with the standard chart.
''' </summary>
Public Class ReportsUIWinTests

    Private Shared Function Find(Of T As Control)(ByVal parent As Control) As T
        For Each child As Control In parent.Controls
            If TypeOf child Is T Then Return CType(child, T)
            Dim found As T = Find(Of T)(child)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    <Fact>
    Public Sub NominalLedgerReportShowsTheChartsAccounts()
        Dim dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(dir)
        Dim file As String = Path.Combine(dir, "Books.mdb")
        Dim company As New cCompany
        company.Name = "Report Test Ltd"
        appEngine.NewCompany(company, file, "", "", True, ChartType.Standard, NominalFormat.Limited, Nothing)
        Dim connect As String = GLOBALS.DBProvider & file & ";"
        appEngine.ImportCharts(connect)
        Dim engine As New appEngine(connect, False)

        ' As 016's report options pass them for all accounts over all transactions.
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
            viewer.Dock = DockStyle.Fill
            form.Controls.Add(viewer)
            form.Show()

            Dim parameters As ListView = Find(Of ListView)(viewer)
            Dim shown As New Dictionary(Of String, String)
            For Each item As ListViewItem In parameters.Items
                shown(item.SubItems(1).Text) = item.SubItems(2).Text
            Next
            Assert.Equal("Report Test Ltd", shown("pfCompanyName"))
            Assert.Equal("Nominal Ledger Report", shown("pfReportTitle"))
            ' No range: no balance brought forward, whatever was asked.
            Assert.Equal("False", shown("pfShowBalance"))

            Dim grid As DataGridView = Find(Of DataGridView)(viewer)
            Dim codes As New List(Of String)
            For Each row As DataGridViewRow In grid.Rows
                codes.Add(CStr(row.Cells("AnalysisCode1").Value))
            Next
            Assert.Contains("6400", codes)
        End Using
    End Sub

End Class
