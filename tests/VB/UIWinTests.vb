Imports System.Windows.Forms
Imports BRAROZO.Core.DataAccess
Imports BRAROZO.SME
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.UI.Win

''' <summary>
''' BRAROZO.SME.UI.Win ChartsList: the chart choice of the new-company wizard, on an engine over a company file
''' made by dataLayer.CreateNewDatabase.
''' </summary>
Public Class UIWinTests

    <Fact>
    Public Sub ChartsListShowsTheChartsAndReportsTheChosenOne()
        Dim bin As String = Path.GetDirectoryName(GetType(UIWinTests).Assembly.Location)
        Dim dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(dir)
        Dim file As String = Path.Combine(dir, "Books.mdb")
        dataLayer.CreateNewDatabase(file, "", Path.Combine(bin, "financials_schema.xsd"),
            Path.Combine(bin, "financials_data.xml"), Path.Combine(bin, "financials_query.xml"))

        Using form As New Form
            Dim charts As New ChartsList
            charts.AppEngine = New appEngine(GLOBALS.DBProvider & file & ";", False)
            Dim chosen As Integer = -1
            AddHandler charts.SelectionChanged, Sub(pChartType As ChartType) chosen = pChartType
            form.Controls.Add(charts)
            form.Show()

            Assert.Equal(6, charts.lbChartTypes.Items.Count)
            Assert.Equal("Standard Chart", charts.lbChartTypes.Items(1))
            ' The list position is the chart type handed to the wizard.
            charts.lbChartTypes.SelectedIndex = 3
            Assert.Equal(3, chosen)
            Assert.Equal(3, CInt(charts.SelectedChartType))
        End Using
    End Sub

End Class
