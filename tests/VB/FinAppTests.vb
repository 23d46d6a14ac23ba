Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms
Imports BRAROZO.Core.DataAccess
Imports BRAROZO.SME
Imports BRAROZO.SME.Contact
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Functions
Imports BRAROZO.SME.Licensing

''' <summary>
''' BRAROZO.SME.Financials.Win.FinApp FinApp started on fresh settings (Common.XML and FinancialsSettings.xml under
''' &lt;CommonAppData&gt;/&lt;Application.CompanyName&gt;/, as the start command writes them, an installer's empty
''' licence file and a new user Financials.xml). Load asks its questions in message boxes (the evaluation
''' licence, no registered company): each is answered No, as a user who goes on with the evaluation would.
''' </summary>
Public Class FinAppTests

    <Fact>
    Public Sub MainWindowOpensTheLastCompanyWithItsMenus()
        OnLastCompany("Main Window Ltd",
            Sub(main, connect)
                Assert.Contains("Main Window Ltd", main.Text)
                Dim bar As Infragistics.Win.UltraWinToolbars.UltraToolbar = CType(main.GetType().GetField("_MainMenuBar", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(main), Infragistics.Win.UltraWinToolbars.UltraToolbar)
                Assert.True(bar.Tools.Exists("FileMenuTool"))
                Assert.True(bar.Tools.Exists("CustomerMenuTool"))
            End Sub)
    End Sub

    ''' <summary>
    ''' Run Date opened on a later day for a company whose run date is its last run date, as Save leaves them, has
    ''' the last run date option chosen.
    ''' </summary>
    <Fact>
    Public Sub RunDateChoosesTheLastRunDateItWasSavedWith()
        Dim engine As appEngine = GridCompany.NewEngine("Run Date Ltd")
        engine.RunDate = #1/15/2026#
        engine.LastRunDate = #1/15/2026#
        Using dialog As New BRAROZO.SME.Financials.Win.FinApp.RunDate
            dialog.setAppEngine = engine
            dialog.Show()
            Assert.True(CType(dialog.Controls.Find("rbLastRunDate", True)(0), RadioButton).Checked)
        End Using
    End Sub

    ''' <summary>
    ''' With no company the main window runs in Application.Run on its own thread, as Main runs it.
    ''' </summary>
    <Fact>
    Public Sub WithNoCompanyTheCompanyListShowsAndFileExitEndsTheRun()
        Dim dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName()) & "/"
        Directory.CreateDirectory(dir)
        Dim sharedEvents As New Dictionary(Of FieldInfo, Object)
        Using New FreshSettings(dir)
            ' The screens the run makes stay subscribed to the shared events; as the run's process would end,
            ' the subscriptions are put back as they were before it.
            For Each fi As FieldInfo In GetType(BRAROZO.SME.Financials.Win.Events.Events).GetFields(BindingFlags.Static Or BindingFlags.NonPublic Or BindingFlags.Public)
                If GetType([Delegate]).IsAssignableFrom(fi.FieldType) Then sharedEvents(fi) = fi.GetValue(Nothing)
            Next
            Try
                Dim listShown As Boolean = False
                Dim run As New Thread(Sub()
                                          Dim answer As Windows.Forms.Timer = AnswerNo()
                                          Dim main As New BRAROZO.SME.Financials.Win.FinApp.FinApp
                                          AddHandler main.Shown, Sub()
                                                                     Dim bar As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBar = CType(main.GetType().GetField("_UltraExplorerBar1", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(main), Infragistics.Win.UltraWinExplorerBar.UltraExplorerBar)
                                                                     listShown = bar.SelectedGroup.Container.Visible
                                                                     ' File > Exit, as a click on the menu item raises it.
                                                                     Dim exitTool As Object = main.GetType().GetField("_FileMenuExitApp", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(main)
                                                                     exitTool.GetType().GetMethod("PerformClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(exitTool, Nothing)
                                                                 End Sub
                                          Application.Run(main)
                                          answer.Stop()
                                      End Sub)
                run.SetApartmentState(ApartmentState.STA)
                run.IsBackground = True
                run.Start()
                Assert.True(run.Join(60000), "Application.Run did not return after File > Exit")
                Assert.True(listShown)
            Finally
                For Each fi As FieldInfo In sharedEvents.Keys
                    fi.SetValue(Nothing, sharedEvents(fi))
                Next
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' FinApp started on fresh settings with a new company file as the last company (the company's connection string
    ''' is handed to the job with the main window).
    ''' </summary>
    Private Shared Sub OnLastCompany(ByVal name As String, ByVal job As Action(Of BRAROZO.SME.Financials.Win.FinApp.FinApp, String))
        Dim dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName()) & "/"
        Directory.CreateDirectory(dir)
        ' The program keeps company files by Windows-style paths (MONO_IOMAP maps them).
        Dim file As String = dir.TrimEnd("/"c) & "\Books.mdb"
        Dim company As New cCompany
        company.Name = name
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
                job(main, GLOBALS.DBProvider & file & ";")
            End Using
        End Using
    End Sub

    Private Shared Function AnswerNo() As Windows.Forms.Timer
        Dim answer As New Windows.Forms.Timer With {.Interval = 200}
        AddHandler answer.Tick, Sub()
                                    For Each f As Form In Application.OpenForms
                                        If f.GetType().Name = "MessageBoxForm" AndAlso f.Visible Then
                                            f.DialogResult = DialogResult.No
                                            Exit For
                                        End If
                                    Next
                                End Sub
        answer.Start()
        Return answer
    End Function

    ''' <summary>
    ''' Writes the settings a run reads, with the common files (bk.dat, made from the installer's empty
    ''' bktemp.dat) in the given folder; Dispose puts the files and the shared events' subscriptions back as they were.
    ''' </summary>
    Friend Class FreshSettings
        Implements IDisposable

        Private ReadOnly saved As New Dictionary(Of String, String)
        Private ReadOnly subscribed As Dictionary(Of FieldInfo, Object) = OneWindowsManager.SharedEvents()

        Public Sub New(ByVal dir As String)
            Dim c As New ConfigReaderWriter
            Dim common As String = New License().ConfigFilePath.Replace("\"c, "/"c)
            Dim settings As String = c.GetXMLFilename(ConfigReaderWriter.ConfigFileType.Application).Replace("\"c, "/"c)
            Dim user As String = c.GetXMLFilename(ConfigReaderWriter.ConfigFileType.User).Replace("\"c, "/"c)
            For Each f As String In New String() {common, settings, user}
                saved(f) = If(IO.File.Exists(f), IO.File.ReadAllText(f), Nothing)
                Directory.CreateDirectory(Path.GetDirectoryName(f))
            Next
            IO.File.WriteAllText(common, "<configuration><CommonFilesLocation>" & dir & "</CommonFilesLocation></configuration>")
            IO.File.WriteAllText(settings, "<FinancialsSettings><LicenseDateMarker></LicenseDateMarker><GracePeriodDate></GracePeriodDate><LockLicenseDate>N</LockLicenseDate>" &
                "<UserPreferences><UpgradeCentralDB>N</UpgradeCentralDB><AutoUpdate>N</AutoUpdate><LoggingEnabled>N</LoggingEnabled></UserPreferences></FinancialsSettings>")
            If IO.File.Exists(user) Then IO.File.Delete(user)
            c.CreateFinancialsXML(user, False, "")
            IO.File.WriteAllText(dir & "bktemp.dat", "")
            OneWindowsManager.StartAfresh()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            OneWindowsManager.StartAfresh()
            OneWindowsManager.PutBack(subscribed)
            For Each f As String In saved.Keys
                If saved(f) Is Nothing Then
                    If IO.File.Exists(f) Then IO.File.Delete(f)
                Else
                    IO.File.WriteAllText(f, saved(f))
                End If
            Next
        End Sub
    End Class

End Class
