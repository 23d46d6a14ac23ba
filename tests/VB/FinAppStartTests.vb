Imports System.Reflection
Imports BRAROZO.SME.Functions

''' <summary>
''' 009 FinApp: what a start reads of the user's settings, and the help the Help menu opens, on fresh settings
''' (FinAppTests.FreshSettings), which puts the settings files and the shared events' subscriptions back after.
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

End Class
