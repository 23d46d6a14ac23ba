' Opens NominalListView on a fresh company with the standard chart. It checks that the list shows
' account 6400 and that the codes appear in current-culture string order. The screen's ListView is
' found by type rather than by name.
Imports System.Windows.Forms
Imports BRAROZO.Core.DataAccess
Imports BRAROZO.SME
Imports BRAROZO.SME.Contact
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Ledger.UI.Win

''' <summary>
''' BRAROZO.SME.Ledger.UI.Win NominalListView: the nominal list opened on a company file made by appEngine.NewCompany
''' with the standard chart.
''' </summary>
Public Class LedgerUIWinTests

    ''' <summary>
    ''' Depth-first search of the children, returning the first control of type T. The parent itself
    ''' is not tested, and Nothing comes back when no control matches.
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
    Public Sub NominalListShowsTheChartSortedByCode()
        Dim dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(dir)
        Dim file As String = Path.Combine(dir, "Books.mdb")
        Dim company As New cCompany
        company.Name = "Ledger Test Ltd"
        appEngine.NewCompany(company, file, "", "", True, ChartType.Standard, NominalFormat.Limited, Nothing)
        Dim connect As String = GLOBALS.DBProvider & file & ";"
        appEngine.ImportCharts(connect)
        Dim engine As New appEngine(connect, False)

        Using form As New Form
            Dim view As New NominalListView
            view.setAppEngine = engine
            view.Dock = DockStyle.Fill
            form.Controls.Add(view)
            form.Show()

            Dim list As ListView = Find(Of ListView)(view)
            Dim codes As New List(Of String)
            ' Each item's Text, its first column, is taken as the account code.
            For Each item As ListViewItem In list.Items
                codes.Add(item.Text)
            Next
            Assert.Contains("6400", codes)
            Dim sorted As New List(Of String)(codes)
            ' A sorted copy is compared with the shown order, and they are equal only if the list
            ' is already in order. Codes compare as strings, so "4000" comes before "6400", and a
            ' code such as "10000" would also come before "6400".
            sorted.Sort(StringComparer.CurrentCulture)
            Assert.Equal(sorted, codes)
        End Using
    End Sub

End Class
