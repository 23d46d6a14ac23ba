Imports System.Windows.Forms
Imports BRAROZO.Core.DataAccess
Imports BRAROZO.SME
Imports BRAROZO.SME.Contact
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Functions
Imports BRAROZO.SME.Licensing

''' <summary>
''' BRAROZO.SME.BackupRestore.UI.Win Backup screen: on a company made by appEngine.NewCompany and registered in bk.dat (set up
''' as EngineTests does), the Backup button writes the .FBF file the screen proposes; Restore After Disaster's checks
''' of the path it is given.
''' </summary>
Public Class BackupRestoreUIWinTests

    <Fact>
    Public Sub BackupScreenWritesTheBackupFile()
        Dim dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName()) & "/"
        Directory.CreateDirectory(dir)
        File.Create(dir & "bk.dat").Close()
        Dim licence As New License
        Dim config As String = licence.ConfigFilePath.Replace("\"c, "/"c)
        Dim saved As String = If(File.Exists(config), File.ReadAllText(config), Nothing)
        Dim hadFolder As Boolean = Directory.Exists(Path.GetDirectoryName(config))
        Directory.CreateDirectory(Path.GetDirectoryName(config))
        File.WriteAllText(config, "<configuration><CommonFilesLocation>" & dir & "</CommonFilesLocation></configuration>")
        Dim preferences As String = New ConfigReaderWriter().GetXMLFilename(ConfigReaderWriter.ConfigFileType.User).Replace("\"c, "/"c)
        Dim savedPreferences As String = If(IO.File.Exists(preferences), IO.File.ReadAllText(preferences), Nothing)
        Dim hadPreferencesFolder As Boolean = Directory.Exists(Path.GetDirectoryName(preferences))
        Try
            licence.UpdateCentralDatabase()
            Dim file As String = dir & "Books.mdb"
            Dim company As New cCompany
            company.Name = "Backup Screen Ltd"
            company = appEngine.NewCompany(company, file, "", "", True, ChartType.Standard, NominalFormat.Limited, Nothing)
            Dim connect As String = GLOBALS.DBProvider & file
            appEngine.ImportCharts(connect)
            Dim engine As New appEngine(connect, True)
            engine.RegisterCurrentCompany(True, company, ChartType.Standard)
            ' As FinApp does on opening a company: the licence read, the file remembered (the screen
            ' takes the path apart at backslashes, as the open dialog gives it on Windows).
            engine.Licence = New License
            engine.Licence.GetLicence(1)
            Directory.CreateDirectory(Path.GetDirectoryName(preferences))
            IO.File.WriteAllText(preferences, "<configuration><LastCompanySelected><LastSelection>" & file.Replace("/"c, "\"c) & "</LastSelection></LastCompanySelected></configuration>")

            Using form As New Form
                Dim screen As New BRAROZO.SME.BackupRestore.UI.Win.Backup
                screen.AppEngine = engine
                form.Controls.Add(screen)
                form.Show()
                Dim destination As TextBox = CType(screen.Controls.Find("txtDestination", True)(0), TextBox)
                Assert.Equal((dir & "Backup/Books.FBF").Replace("/"c, "\"c), destination.Text)

                ' "Backup complete." is a message box: closed as soon as it shows.
                Dim closer As New Timer With {.Interval = 200}
                AddHandler closer.Tick, Sub()
                                            For Each open As Form In Application.OpenForms
                                                If open IsNot form Then open.Close() : Exit For
                                            Next
                                        End Sub
                closer.Start()
                CType(screen.Controls.Find("btnBackup", True)(0), Button).PerformClick()
                closer.Stop()

                Assert.True(IO.File.Exists(dir & "Backup/Books.FBF"))
                Assert.Equal(DialogResult.OK, screen.DialogResult)

                ' A later backup whose file has gone since is listed with no size, not with the size of the row before it.
                destination.Text = (dir & "Backup/Gone.FBF").Replace("/"c, "\"c)
                closer.Start()
                CType(screen.Controls.Find("btnBackup", True)(0), Button).PerformClick()
                closer.Stop()
                IO.File.Delete(dir & "Backup/Gone.FBF")
                Dim list As BRAROZO.SME.BackupRestore.UI.Win.BackupsListView = CType(screen.Controls.Find("BackupsListView1", True)(0), BRAROZO.SME.BackupRestore.UI.Win.BackupsListView)
                list.RefreshList()
                Dim rows As ListView = CType(list.Controls.Find("lvPrevBackups", True)(0), ListView)
                Assert.Equal(2, rows.Items.Count)
                Assert.NotEqual("0", rows.Items(0).SubItems(4).Text)
                Assert.Equal("0", rows.Items(1).SubItems(4).Text)

                ' A destination whose free space cannot be looked up (a relative path, as a network share on Windows) is
                ' backed up once the warning to check the space is answered.
                Dim cwd As String = Environment.CurrentDirectory
                Environment.CurrentDirectory = dir
                destination.Text = "..\" & Path.GetFileName(dir.TrimEnd("/"c)) & "\Backup\Share.FBF"
                closer.Start()
                CType(screen.Controls.Find("btnBackup", True)(0), Button).PerformClick()
                closer.Stop()
                Environment.CurrentDirectory = cwd
                Assert.True(IO.File.Exists(dir & "Backup/Share.FBF"))
            End Using
        Finally
            If savedPreferences Is Nothing Then IO.File.Delete(preferences) Else IO.File.WriteAllText(preferences, savedPreferences)
            If Not hadPreferencesFolder Then Directory.Delete(Path.GetDirectoryName(preferences))
            If saved Is Nothing Then IO.File.Delete(config) Else IO.File.WriteAllText(config, saved)
            If Not hadFolder Then Directory.Delete(Path.GetDirectoryName(config))
        End Try
    End Sub

    ''' <summary>
    ''' Backup > Restore After Disaster with the / path Browse fills in under Mono: the folder check finds the folder,
    ''' and the screen goes on to judge the file itself (an empty file is no company file).
    ''' </summary>
    <Fact>
    Public Sub RestoreAfterDisasterFindsTheFolderOfASlashPath()
        Dim dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName()) & "/"
        Directory.CreateDirectory(dir)
        File.WriteAllText(dir & "Books.FBF", "")
        Dim seen As New List(Of String)
        Dim answer As New Timer With {.Interval = 200}
        AddHandler answer.Tick, Sub()
                                    For Each f As Form In Application.OpenForms
                                        If f.GetType().Name = "MessageBoxForm" AndAlso f.Visible Then
                                            seen.Add(f.Text)
                                            f.DialogResult = DialogResult.OK
                                            Exit For
                                        End If
                                    Next
                                End Sub
        Using screen As New BRAROZO.SME.BackupRestore.UI.Win.RestoreAfterDisaster
            screen.Show()
            screen.Controls.Find("txtPathFilename", True)(0).Text = dir & "Books.FBF"
            answer.Start()
            CType(screen.Controls.Find("btnRestore", True)(0), Button).PerformClick()
            answer.Stop()
        End Using
        Assert.Equal({"Invalid File"}, seen)
    End Sub

End Class
