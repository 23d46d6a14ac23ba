Imports System.Reflection
Imports System.Windows.Forms
Imports BRAROZO.Core.DataAccess
Imports BRAROZO.SME
Imports BRAROZO.SME.Contact
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Financials.Win.Events
Imports BRAROZO.SME.Functions
Imports Infragistics.Win.UltraWinStatusBar

Partial Public Class FinAppTests

    ''' <summary>
    ''' The status bar has the four panels FinApp adds; text sent under the other panel names shows in
    ''' the panel each stands for: messages in the general panel, the company mode in the mode panel.
    ''' </summary>
    <Fact>
    Public Sub StatusBarShowsTextSentUnderEveryPanelName()
        Dim dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName()) & "/"
        Directory.CreateDirectory(dir)
        Dim file As String = dir.TrimEnd("/"c) & "\Books.mdb"
        Dim company As New cCompany
        company.Name = "Status Bar Ltd"
        appEngine.NewCompany(company, file, "", "", True, ChartType.Standard, NominalFormat.Limited, Nothing)
        appEngine.ImportCharts(GLOBALS.DBProvider & file & ";")

        Using New FreshSettings(dir)
            Dim c As New ConfigReaderWriter
            c.WriteXMLData("UserPreferences", "SelectPreviousCompany", ConfigReaderWriter.ConfigFileType.User, "Y")
            c.WriteXMLData("LastCompanySelected", "LastSelection", ConfigReaderWriter.ConfigFileType.User, file)
            Dim answer As Windows.Forms.Timer = AnswerNo()
            Using main As New BRAROZO.SME.Financials.Win.FinApp.FinApp
                main.Show()
                Application.DoEvents()
                answer.Stop()
                Call New Events().FireUpdateStatusBar("Opening Company...please wait.", StatusBarPanels.Panel1)
                main.UpdateStatusBar("Being Reviewed", StatusBarPanels.FormMode)
                Dim bar As UltraStatusBar = CType(main.GetType().GetField("_UltraStatusBar1", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(main), UltraStatusBar)
                Assert.Equal("Opening Company...please wait.", bar.Panels(StatusBarPanels.DateTalk.ToString).Text)
                Assert.Equal("Being Reviewed", bar.Panels(StatusBarPanels.ClientSync.ToString).Text)
            End Using
        End Using
    End Sub

End Class
