' Creates a company file and writes EditingMode.Imported into its counters. It then points the
' user settings at that file, with the previous company chosen on start. The main window is opened
' while a timer answers No to any prompt. The test reads three of the window's private fields by
' reflection: the status bar's ClientSync panel text, the enabled Client Sync import tool, and the
' disabled new customer tool.
Imports System.Reflection
Imports System.Windows.Forms
Imports BRAROZO.Core.DataAccess
Imports BRAROZO.SME
Imports BRAROZO.SME.Contact
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Functions

''' <summary>
''' The client synchronisation mode of the company the main window opens, as the export to the
''' accountant leaves it in refCounters: the status bar names it and the menus follow it.
''' </summary>
Partial Public Class FinAppTests

    <Fact>
    Public Sub ACompanyExportedToTheAccountantOpensBeingReviewed()
        Dim dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName()) & "/"
        Directory.CreateDirectory(dir)
        ' The trailing "/" added above is trimmed before "\Books.mdb" is appended, so only one
        ' separator is left between folder and file.
        Dim file As String = dir.TrimEnd("/"c) & "\Books.mdb"
        Dim company As New cCompany
        company.Name = "Reviewed Ltd"
        appEngine.NewCompany(company, file, "", "", True, ChartType.Standard, NominalFormat.Limited, Nothing)
        appEngine.ImportCharts(GLOBALS.DBProvider & file & ";")
        ' The mode the export wizard's completion saves with the counters.
        Dim counters As New BRAROZO.SME.Codes.cCounters(GLOBALS.DBProvider & file & ";")
        ' The counters are initialised before the mode is changed and saved.
        counters.Initialise()
        counters.CompanyMode = EditingMode.Imported
        counters.Save()

        Using New FreshSettings(dir)
            Dim c As New ConfigReaderWriter
            ' With SelectPreviousCompany set to "Y", the main window opens the file named by
            ' LastSelection instead of asking.
            c.WriteXMLData("UserPreferences", "SelectPreviousCompany", ConfigReaderWriter.ConfigFileType.User, "Y")
            c.WriteXMLData("LastCompanySelected", "LastSelection", ConfigReaderWriter.ConfigFileType.User, file)
            Dim answer As Windows.Forms.Timer = AnswerNo()
            Using main As New BRAROZO.SME.Financials.Win.FinApp.FinApp
                main.Show()
                Application.DoEvents()
                ' The timer is stopped after the first message pump, so only prompts raised while
                ' the window opened are answered.
                answer.Stop()
                ' Reads a non-public instance field of the main window by its name.
                Dim field As Func(Of String, Object) = Function(name) main.GetType().GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(main)
                Assert.Equal("Database Being Reviewed", CType(field("_UltraStatusBar1"), Infragistics.Win.UltraWinStatusBar.UltraStatusBar).Panels(BRAROZO.SME.Financials.Win.Events.StatusBarPanels.ClientSync.ToString).Text)
                Assert.True(CType(field("_ToolsMenuClientSyncImport"), Infragistics.Win.UltraWinToolbars.ButtonTool).SharedProps.Enabled)
                Assert.False(CType(field("_CustomerMenuNewCustomer"), Infragistics.Win.UltraWinToolbars.ButtonTool).SharedProps.Enabled)
            End Using
        End Using
    End Sub

End Class
