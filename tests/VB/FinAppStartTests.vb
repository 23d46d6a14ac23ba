Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms
Imports BRAROZO.SME.Functions
Imports BRAROZO.SME.Licensing

''' <summary>
''' 009 FinApp as a new user starts it: fresh settings, an installer's empty licence file, no company.
''' The main window runs in Application.Run on its own thread, as Main runs it.
''' </summary>
Public Class FinAppStartTests

    <Fact>
    Public Sub WithNoCompanyTheCompanyListShowsAndFileExitEndsTheRun()
        Dim dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName()) & "/"
        Directory.CreateDirectory(dir)
        Dim c As New ConfigReaderWriter
        Dim common As String = New License().ConfigFilePath.Replace("\"c, "/"c)
        Dim settings As String = c.GetXMLFilename(ConfigReaderWriter.ConfigFileType.Application).Replace("\"c, "/"c)
        Dim user As String = c.GetXMLFilename(ConfigReaderWriter.ConfigFileType.User).Replace("\"c, "/"c)
        Dim saved As New Dictionary(Of String, String)
        For Each f As String In New String() {common, settings, user}
            saved(f) = If(IO.File.Exists(f), IO.File.ReadAllText(f), Nothing)
            Directory.CreateDirectory(Path.GetDirectoryName(f))
        Next
        Dim sharedEvents As New Dictionary(Of FieldInfo, Object)
        Try
            IO.File.WriteAllText(common, "<configuration><CommonFilesLocation>" & dir & "</CommonFilesLocation></configuration>")
            IO.File.WriteAllText(settings, "<FinancialsSettings><LicenseDateMarker></LicenseDateMarker><GracePeriodDate></GracePeriodDate><LockLicenseDate>N</LockLicenseDate>" &
                "<UserPreferences><UpgradeCentralDB>N</UpgradeCentralDB><AutoUpdate>N</AutoUpdate><LoggingEnabled>N</LoggingEnabled></UserPreferences></FinancialsSettings>")
            If IO.File.Exists(user) Then IO.File.Delete(user)
            c.CreateFinancialsXML(user, False, "")
            IO.File.WriteAllText(dir & "bktemp.dat", "")
            OneWindowsManager.StartAfresh()
            ' The screens the run makes stay subscribed to the shared events; as the run's process would end,
            ' the subscriptions are put back as they were before it.
            For Each fi As FieldInfo In GetType(BRAROZO.SME.Financials.Win.Events.Events).GetFields(BindingFlags.Static Or BindingFlags.NonPublic Or BindingFlags.Public)
                If GetType([Delegate]).IsAssignableFrom(fi.FieldType) Then sharedEvents(fi) = fi.GetValue(Nothing)
            Next

            Dim listShown As Boolean = False
            Dim run As New Thread(Sub()
                                      ' The evaluation licence and "no companies registered" questions are answered No.
                                      Dim answer As New Windows.Forms.Timer With {.Interval = 200}
                                      AddHandler answer.Tick, Sub()
                                                                  For Each f As Form In Application.OpenForms
                                                                      If f.GetType().Name = "MessageBoxForm" AndAlso f.Visible Then f.DialogResult = DialogResult.No : Exit For
                                                                  Next
                                                              End Sub
                                      answer.Start()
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
            OneWindowsManager.StartAfresh()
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
