Imports System.Reflection
Imports BRAROZO.SME.Functions

''' <summary>
''' BRAROZO.SME.Financials.Win.FinApp FinApp: what a start reads of the user's settings, the help the Help menu opens, Options > Check Now and
''' Help > About's library list, on fresh settings (FinAppTests.FreshSettings), which puts the settings files and the
''' shared events' subscriptions back after.
''' </summary>
Public Class FinAppStartTests

    <Fact>
    Public Sub TheUpdateTickInOptionsIsWhatTheNextStartReads()
        Dim dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName()) & "/"
        Directory.CreateDirectory(dir)
        Using New FinAppTests.FreshSettings(dir)
            Dim config As New ConfigReaderWriter
            Using main As New BRAROZO.SME.Financials.Win.FinApp.FinApp
                Dim enabled As PropertyInfo = GetType(BRAROZO.SME.Financials.Win.FinApp.FinApp).GetProperty("IsAutoUpdateEnabled", BindingFlags.Instance Or BindingFlags.NonPublic)
                ' Options > User Preferences, "check for a newer version at startup", as OK writes it.
                config.WriteXMLData("UserPreferences", "AutoUpdate", ConfigReaderWriter.ConfigFileType.User, config.ConvertFromBoolean(False))
                Assert.False(CBool(enabled.GetValue(main)))
                config.WriteXMLData("UserPreferences", "AutoUpdate", ConfigReaderWriter.ConfigFileType.User, config.ConvertFromBoolean(True))
                Assert.True(CBool(enabled.GetValue(main)))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub TheCentralUpgradeTickInOptionsIsWhatTheNextStartReads()
        Dim dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName()) & "/"
        Directory.CreateDirectory(dir)
        Using New FinAppTests.FreshSettings(dir)
            Dim config As New ConfigReaderWriter
            Dim upgrade As PropertyInfo = GetType(BRAROZO.SME.Financials.Win.FinApp.FinApp).GetProperty("UpgradeDatabase", BindingFlags.Static Or BindingFlags.NonPublic)
            ' Options > "Run upgrade of central database", as OK writes it.
            config.WriteXMLData("UserPreferences", "UpgradeCentralDB", ConfigReaderWriter.ConfigFileType.User, config.ConvertFromBoolean(False))
            Assert.False(CBool(upgrade.GetValue(Nothing)))
            config.WriteXMLData("UserPreferences", "UpgradeCentralDB", ConfigReaderWriter.ConfigFileType.User, config.ConvertFromBoolean(True))
            Assert.True(CBool(upgrade.GetValue(Nothing)))
        End Using
    End Sub

    <Fact>
    Public Sub HelpContentsOpensTheHelpFileInTheViewer()
        Dim dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName()) & "/"
        Directory.CreateDirectory(dir)
        ' A viewer that notes what it was asked to open.
        File.WriteAllText(dir & "viewer", "#!/bin/sh" & vbLf & "echo ""$@"" > " & dir & "opened" & vbLf)
        Process.Start("chmod", "+x " & dir & "viewer").WaitForExit()
        Dim oldViewer As String = Environment.GetEnvironmentVariable("MONO_HELP_VIEWER")
        Environment.SetEnvironmentVariable("MONO_HELP_VIEWER", dir & "viewer")
        Try
            Using settings As New FinAppTests.FreshSettings(dir), main As New BRAROZO.SME.Financials.Win.FinApp.FinApp
                Dim contents As Object = GetType(BRAROZO.SME.Financials.Win.FinApp.FinApp).GetField("_HelpMenuContents", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(main)
                contents.GetType().GetMethod("PerformClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(contents, Nothing)
                Dim waited As Integer = 0
                While Not File.Exists(dir & "opened") AndAlso waited < 10000
                    Threading.Thread.Sleep(100)
                    waited += 100
                End While
                Assert.Equal(Windows.Forms.Application.StartupPath & "/bkhelp.chm", File.ReadAllText(dir & "opened").Trim())
            End Using
        Finally
            Environment.SetEnvironmentVariable("MONO_HELP_VIEWER", oldViewer)
        End Try
    End Sub

    ''' <summary>
    ''' Options > Check Now reads the feed's address from FinancialsSettings.xml, where the start reads it (as start.sh
    ''' installs it, on this machine); a server there without the feed answers 404, which gets the missing-feed message.
    ''' Check Now compares Application.ProductVersion, in the runner's own domain the runner's: a domain of its own, as
    ''' CompanyFilesWinTests does.
    ''' </summary>
    <Fact>
    Public Sub CheckNowTellsOfAMissingFeedAtTheAddressTheStartReads()
        Assert.Equal(BRAROZO.Torlator.AutoUpdate.AutoUpdater.RSSMISSINGMESSAGE, CStr(CompanyFilesWinTests.InOwnDomain(AddressOf CheckNowAgainstAServerWithoutTheFeed, "told")(0)))
    End Sub

    Private Shared Sub CheckNowAgainstAServerWithoutTheFeed()
        Dim dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName()) & "/"
        Directory.CreateDirectory(dir)
        Dim probe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        probe.Start()
        Dim address As String = "http://127.0.0.1:" & CType(probe.LocalEndpoint, Net.IPEndPoint).Port & "/"
        probe.Stop()
        Using settings As New FinAppTests.FreshSettings(dir), server As New Net.HttpListener
            Dim config As New ConfigReaderWriter
            IO.File.WriteAllText(config.GetXMLFilename(ConfigReaderWriter.ConfigFileType.Application).Replace("\"c, "/"c),
                "<FinancialsSettings><UserPreferences><AutoUpdateRSSUrl>" & address & "rssbk.xml</AutoUpdateRSSUrl></UserPreferences></FinancialsSettings>")
            server.Prefixes.Add(address)
            server.Start()
            Dim serve As New Threading.Thread(Sub()
                                                  Try
                                                      Dim request As Net.HttpListenerContext = server.GetContext()
                                                      request.Response.StatusCode = 404
                                                      request.Response.Close()
                                                  Catch ex As Net.HttpListenerException
                                                      ' Closed with no request: the check did not ask this server.
                                                  End Try
                                              End Sub) With {.IsBackground = True}
            serve.Start()
            Dim told As String = Nothing
            Dim answer As New Windows.Forms.Timer With {.Interval = 200}
            AddHandler answer.Tick, Sub()
                                        For Each f As Windows.Forms.Form In Windows.Forms.Application.OpenForms
                                            If f.GetType().Name = "MessageBoxForm" AndAlso f.Visible Then
                                                told = CStr(f.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f))
                                                f.Close()
                                                Exit For
                                            End If
                                        Next
                                    End Sub
            answer.Start()
            Using options As New BRAROZO.SME.Financials.Win.FinApp.dlgOptions
                options.GetType().GetMethod("btnUpdateNow_Click", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(options, New Object() {Nothing, EventArgs.Empty})
            End Using
            answer.Stop()
            AppDomain.CurrentDomain.SetData("told", told)
        End Using
    End Sub

    ''' <summary>
    ''' Help > About's assembly grid names each library in the program's folder by its file name.
    ''' </summary>
    <Fact>
    Public Sub HelpAboutListsTheLibrariesByFileName()
        Using form As New Windows.Forms.Form
            Dim listing As New BRAROZO.SME.Financials.Win.FinApp.AssemblyListing
            form.Controls.Add(listing)
            form.Show()
            Dim grid As Infragistics.Win.UltraWinGrid.UltraGrid = CType(listing.Controls.Find("UltraGrid1", True)(0), Infragistics.Win.UltraWinGrid.UltraGrid)
            Assert.Contains("BRAROZO.SME.Functions.dll", CType(grid.DataSource, Data.DataTable).Rows.Cast(Of Data.DataRow)().Select(Function(r) CStr(r("Filename"))))
        End Using
    End Sub

End Class
