Imports System.Reflection
Imports System.Windows.Forms
Imports BRAROZO.Core.DataAccess
Imports BRAROZO.SME
Imports BRAROZO.SME.Contact
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Functions
Imports BRAROZO.SME.Licensing

''' <summary>
''' 009 FinApp: the main window started on fresh settings (Common.XML and FinancialsSettings.xml under
''' &lt;CommonAppData&gt;/&lt;Application.CompanyName&gt;/, as the start command writes them) with the last company
''' set to a file made by appEngine.NewCompany: it opens that company and builds its main menu.
''' </summary>
Public Class FinAppTests

    <Fact>
    Public Sub MainWindowOpensTheLastCompanyWithItsMenus()
        Dim dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName()) & "/"
        Directory.CreateDirectory(dir)
        ' The program keeps company files by Windows-style paths (MONO_IOMAP maps them).
        Dim file As String = dir.TrimEnd("/"c) & "\Books.mdb"
        Dim company As New cCompany
        company.Name = "Main Window Ltd"
        appEngine.NewCompany(company, file, "", "", True, ChartType.Standard, NominalFormat.Limited, Nothing)
        appEngine.ImportCharts(GLOBALS.DBProvider & file & ";")

        Dim c As New ConfigReaderWriter
        Dim common As String = New License().ConfigFilePath.Replace("\"c, "/"c)
        Dim settings As String = c.GetXMLFilename(ConfigReaderWriter.ConfigFileType.Application).Replace("\"c, "/"c)
        Dim user As String = c.GetXMLFilename(ConfigReaderWriter.ConfigFileType.User).Replace("\"c, "/"c)
        Dim saved As New Dictionary(Of String, String)
        For Each f As String In New String() {common, settings, user}
            saved(f) = If(IO.File.Exists(f), IO.File.ReadAllText(f), Nothing)
            Directory.CreateDirectory(Path.GetDirectoryName(f))
        Next
        Try
            IO.File.WriteAllText(common, "<configuration><CommonFilesLocation>" & dir & "</CommonFilesLocation></configuration>")
            IO.File.WriteAllText(settings, "<FinancialsSettings><LicenseDateMarker></LicenseDateMarker><GracePeriodDate></GracePeriodDate><LockLicenseDate>N</LockLicenseDate>" &
                "<UserPreferences><UpgradeCentralDB>N</UpgradeCentralDB><AutoUpdate>N</AutoUpdate><LoggingEnabled>N</LoggingEnabled></UserPreferences></FinancialsSettings>")
            If IO.File.Exists(user) Then IO.File.Delete(user)
            c.CreateFinancialsXML(user, False, "")
            c.WriteXMLData("UserPreferences", "SelectPreviousCompany", ConfigReaderWriter.ConfigFileType.User, "Y")
            c.WriteXMLData("LastCompanySelected", "LastSelection", ConfigReaderWriter.ConfigFileType.User, file)
            ' The installer's empty licence file: the constructor makes bk.dat of it.
            IO.File.WriteAllText(dir & "bktemp.dat", "")

            ' Load asks its questions in message boxes (the evaluation licence, no registered company):
            ' each is answered No, as a user who goes on with the evaluation would.
            Dim answer As New Timer With {.Interval = 200}
            AddHandler answer.Tick, Sub()
                                        For Each f As Form In Application.OpenForms
                                            If f.GetType().Name = "MessageBoxForm" AndAlso f.Visible Then
                                                f.DialogResult = DialogResult.No
                                                Exit For
                                            End If
                                        Next
                                    End Sub
            answer.Start()
            OneWindowsManager.StartAfresh()
            Using main As New BRAROZO.SME.Financials.Win.FinApp.FinApp
                main.Show()
                Application.DoEvents()
                answer.Stop()
                Assert.Contains("Main Window Ltd", main.Text)
                Dim bar As Infragistics.Win.UltraWinToolbars.UltraToolbar = CType(main.GetType().GetField("_MainMenuBar", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(main), Infragistics.Win.UltraWinToolbars.UltraToolbar)
                Assert.True(bar.Tools.Exists("FileMenuTool"))
                Assert.True(bar.Tools.Exists("CustomerMenuTool"))
            End Using
        Finally
            For Each f As String In saved.Keys
                If saved(f) Is Nothing Then
                    If IO.File.Exists(f) Then IO.File.Delete(f)
                Else
                    IO.File.WriteAllText(f, saved(f))
                End If
            Next
        End Try
    End Sub

End Class
