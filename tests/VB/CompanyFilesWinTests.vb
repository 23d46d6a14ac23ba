Imports System.Reflection
Imports System.Windows.Forms
Imports BRAROZO.Core.DataAccess
Imports BRAROZO.SME
Imports BRAROZO.SME.Contact
Imports BRAROZO.SME.Contact.UI.Win
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Functions
Imports BRAROZO.SME.Licensing

''' <summary>
''' The company and licence files as the company list, Options and the locate dialog handle them: bk.dat's
''' folder kept in Common.XML (written where License looks, and put back afterwards), company files named by
''' the / paths Mono's file dialogs return, and a company file opened from the Open dialog, leaving the register
''' entry of another file whose name ends the same, or going on to its file check when Common.XML has lost its entry;
''' the company list's details of a company without an address.
''' </summary>
Public Class CompanyFilesWinTests

    <Fact>
    Public Sub TheLicenceIsReadFromTheFolderTheLocateDialogStores()
        Dim dir As String = FolderWithLicenceFile()
        Using New CommonFile("")
            ' As LocateCentralDB (and Options > Move/Change Location) store the folder of the picked bk.dat.
            Call New ConfigReaderWriter().WriteXMLData("configuration", "CommonFilesLocation", ConfigReaderWriter.ConfigFileType.AllUsers, dir)
            Dim licence As New License
            licence.UpdateCentralDatabase()
            licence.GetLicence(1)
            Assert.Equal(dir, licence.CentralDBPath)
            Assert.Equal("BRAROZO Evaluation", licence.CompanyName)
        End Using
    End Sub

    <Fact>
    Public Sub ACompanyFilePickedInTheOpenDialogIsFoundByItsFolderAndName()
        ' RefreshApplication and the window title take the file from the connection string this way.
        Dim funcs As New BRAROZO.SME.Functions.Functions
        Dim connect As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=/home/user/BRAROZO/Renamed.ACC"
        Assert.Equal("/home/user/BRAROZO/", funcs.ExtractPathFromConnectionString(connect))
        Assert.Equal("Renamed.ACC", funcs.ExtractFilenameFromConnectionString(connect))
    End Sub

    <Fact>
    Public Sub TheSelectedCompanyShowsTheEndOfALongPath()
        Dim dir As String = Path.Combine(Path.GetTempPath(), "renamed company files", Path.GetRandomFileName())
        Directory.CreateDirectory(dir)
        Dim file As String = Path.Combine(dir, "Renamed.ACC")
        Dim company As New cCompany
        company.Name = "Renamed Ltd"
        appEngine.NewCompany(company, file, "", "", True, ChartType.Standard, NominalFormat.Limited, Nothing)
        Dim entry As New Company
        entry.CompanyName = "Renamed Ltd"
        entry.DataPath = file
        Using form As New Form
            Dim details As New SelectedCompanyDetails
            form.Controls.Add(details)
            form.Show()
            details.SelectionChanged(entry)
            Assert.Equal("~/" & Path.GetFileName(dir) & "/Renamed.ACC", details.Controls.Find("DataPath", True)(0).Text)
        End Using
    End Sub

    <Fact>
    Public Sub TheSelectedCompanyWithNoAddressShowsItsOwnTelephone()
        Using form As New Form
            Dim details As New SelectedCompanyDetails
            form.Controls.Add(details)
            form.Show()
            ' The company list shows one company with an address, then one without.
            For Each phone As String In {"0113 111", "0207 222"}
                Dim file As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName()) & ".ACC"
                Dim company As New cCompany With {.Name = "Phone Ltd", .Telephone = phone, .Fax = phone, .Email = phone & "@test"}
                If phone = "0113 111" Then company.Addresses.Add(New cAddress("") With {.Address1 = "1 High Street"})
                appEngine.NewCompany(company, file, "", "", True, ChartType.Standard, NominalFormat.Limited, Nothing)
                details.SelectionChanged(New Company With {.CompanyName = "Phone Ltd", .DataPath = file})
            Next
            For Each box As String In {"Telephone", "Fax"}
                Assert.Equal("0207 222", details.Controls.Find(box, True)(0).Text)
            Next
            Assert.Equal("0207 222@test", details.Controls.Find("Email", True)(0).Text)
        End Using
    End Sub

    ''' <summary>
    ''' Opening a file checks its version against Application.ProductVersion, which in the runner's own domain is the
    ''' runner's ("2.9.3+..."): the job runs in a domain of its own, as BackupRestoreTests does.
    ''' </summary>
    <Fact>
    Public Sub OpeningACompanyFileDeletedFromTheLicencePutsItBack()
        Dim found As Object() = InOwnDomain(AddressOf DeleteFromTheLicenceAndOpen, "deleted", "reopened")
        Assert.Equal("", CStr(found(0)))
        Assert.Equal("Reopened Ltd", CStr(found(1)))
    End Sub

    Private Shared Sub DeleteFromTheLicenceAndOpen()
        Dim dir As String = FolderWithLicenceFile()
        Using New CommonFile(dir)
            Dim engine As appEngine = RegisteredCompany(dir, "Reopened Ltd")
            ' A company in normal use, as the counters keep its mode.
            engine.CurrentCompany.CurrentMode = EditingMode.Normal
            engine.dispose()

            ' Company list > Delete Company.
            Dim licence As New License
            licence.GetLicence(1)
            licence.GiveLicense(licence.FindCompany(engine.CompanyGuid))
            licence.GetLicence(1)
            AppDomain.CurrentDomain.SetData("deleted", If(licence.FindCompany(engine.CompanyGuid) Is Nothing, "", "still registered"))

            ' File > Open An Existing Company, the file picked.
            Dim funcs As New CommonContactFuncs(Nothing, Nothing)
            funcs.OpenSpecifiedCompany("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & dir & "Books.ACC")
            funcs.Dispose()
            licence.GetLicence(1)
            Dim entry As Company = licence.FindCompany(engine.CompanyGuid)
            AppDomain.CurrentDomain.SetData("reopened", If(entry Is Nothing, "", entry.CompanyName))
        End Using
    End Sub

    ''' <summary>
    ''' Opening checks the file's version against Application.ProductVersion: a domain of its own, as above.
    ''' </summary>
    <Fact>
    Public Sub OpeningACompanyFileLeavesTheRegisterEntryOfAnotherWhoseFileNameEndsTheSame()
        Dim found As Object() = InOwnDomain(AddressOf OpenAFileNamedAsTheEndOfAnother, "shop", "register")
        Assert.Contains(CStr(found(0)).ToUpper(), CType(found(1), String()))
    End Sub

    Private Shared Sub OpenAFileNamedAsTheEndOfAnother()
        Dim dir As String = FolderWithLicenceFile()
        Dim otherDir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName()) & "/"
        Directory.CreateDirectory(otherDir)
        Using New CommonFile(dir)
            ' Other Ltd on Books.ACC, then Shop Ltd on MyBooks.ACC, each removed from the company list in turn
            ' (Delete Company): the register keeps their entries, marked deleted.
            For Each company As String() In {New String() {otherDir, "Other Ltd", "Books.ACC"}, New String() {dir, "Shop Ltd", "MyBooks.ACC"}}
                Dim engine As appEngine = RegisteredCompany(company(0), company(1), company(2))
                engine.CurrentCompany.CurrentMode = EditingMode.Normal
                engine.dispose()
                Dim licence As New License
                licence.GetLicence(1)
                licence.GiveLicense(licence.FindCompany(engine.CompanyGuid))
            Next

            ' File > Open An Existing Company, Other Ltd's Books.ACC picked.
            Using dialog As New OpenExistingCompany, answer As Timer = GridCompany.AnswerOK(New List(Of String))
                dialog.Show()
                dialog.Controls.Find("txtPathFilename", True)(0).Text = otherDir & "Books.ACC"
                CType(dialog.Controls.Find("btnOK", True)(0), Button).PerformClick()
            End Using
            AppDomain.CurrentDomain.SetData("shop", dir & "MyBooks.ACC")
            AppDomain.CurrentDomain.SetData("register", Catalogue.GetFileList(dir).Cast(Of String)().ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub OpeningAFileWhenTheCommonFileHasBecomeUnreadableGoesOnToTheFileCheck()
        Dim seen As New List(Of String)
        Dim file As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName()) & ".ACC"
        IO.File.WriteAllText(file, "not a company file")
        Dim dir As String = FolderWithLicenceFile()
        Using New CommonFile(dir)
            Call New License().UpdateCentralDatabase()
            ' File > Open An Existing Company; Common.XML loses its entry while the dialog is open; a file that is
            ' no company file picked.
            Using dialog As New OpenExistingCompany, answer As Timer = GridCompany.AnswerOK(seen)
                dialog.Show()
                IO.File.WriteAllText(New License().ConfigFilePath.Replace("\"c, "/"c), "<configuration/>")
                dialog.Controls.Find("txtPathFilename", True)(0).Text = file
                CType(dialog.Controls.Find("btnOK", True)(0), Button).PerformClick()
            End Using
        End Using
        Assert.Contains(seen, Function(m) m.Contains("cannot be identified as a valid"))
    End Sub

    ''' <summary>
    ''' The reload after the rename checks the file's version against Application.ProductVersion: a domain of
    ''' its own, as above. Message boxes are answered OK, and the save dialog is given the new name and saved.
    ''' </summary>
    <Fact>
    Public Sub RenameDatafileMovesTheOpenSessionToTheNewFile()
        Dim found As Object() = InOwnDomain(AddressOf RenameTheOpenCompany, "renamed", "session", "old file kept")
        Assert.EndsWith("Data Source=" & CStr(found(0)), CStr(found(1)))
        Assert.False(CBool(found(2)))
    End Sub

    Private Shared Sub RenameTheOpenCompany()
        Dim dir As String = FolderWithLicenceFile()
        Dim renamed As String = dir & "Renamed.ACC"
        Using New CommonFile(dir)
            Dim engine As appEngine = RegisteredCompany(dir, "Renamed Ltd")
            engine.Licence = New License
            engine.Licence.GetLicence(1)
            Dim answer As New Timer With {.Interval = 200}
            AddHandler answer.Tick, Sub()
                                        For Each f As Form In Application.OpenForms
                                            If f.Visible AndAlso f.GetType().Name = "MessageBoxForm" Then
                                                f.DialogResult = DialogResult.OK
                                                Exit For
                                            ElseIf f.Visible AndAlso f.Text = "Select the name and directory of the new datafile" Then
                                                Controls(f).OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = renamed
                                                Controls(f).OfType(Of Button)().First(Function(b) b.Text = "Save").PerformClick()
                                                Exit For
                                            End If
                                        Next
                                    End Sub
            Using form As New Form
                Dim list As New CompanyListView(form)
                list.AppEngine = engine
                list.License = engine.Licence
                form.Controls.Add(list)
                form.Show()
                ' The Filename column shows the file's name, for a company stored by a / path too.
                CType(list.Controls.Find("lvCompanyList", True)(0), ListView).Items.Cast(Of ListViewItem)().Single(Function(i) i.SubItems(1).Text = "Books.ACC").Selected = True
                answer.Start()
                ' The company list's right-click menu > Rename Datafile.
                list.RenameCompany()
                answer.Stop()
            End Using
            AppDomain.CurrentDomain.SetData("renamed", renamed)
            AppDomain.CurrentDomain.SetData("session", engine.ConnectionBroker)
            AppDomain.CurrentDomain.SetData("old file kept", File.Exists(dir & "Books.ACC"))
        End Using
    End Sub

    Private Shared Function Controls(ByVal parent As Control) As IEnumerable(Of Control)
        Return parent.Controls.Cast(Of Control)().SelectMany(Function(c) {c}.Concat(Controls(c)))
    End Function

    <Fact>
    Public Sub EditCompanyDetailsSavesAPhoneNumberWithoutTheLicenceQuestion()
        Dim dir As String = FolderWithLicenceFile()
        Using New CommonFile(dir)
            Dim engine As appEngine = RegisteredCompany(dir, "Details Ltd")
            Dim connect As String = engine.ConnectionBroker
            engine.Licence = New License
            engine.Licence.GetLicence(1)

            ' Message boxes are answered No and their captions kept.
            Dim seen As New List(Of String)
            Dim answer As New Timer With {.Interval = 200}
            AddHandler answer.Tick, Sub()
                                        For Each f As Form In Application.OpenForms
                                            If f.GetType().Name = "MessageBoxForm" AndAlso f.Visible Then
                                                seen.Add(f.Text)
                                                f.DialogResult = DialogResult.No
                                                Exit For
                                            End If
                                        Next
                                    End Sub
            Using form As New Form
                Dim details As New CompanyDetails
                details.AppEngine = engine
                details.BusinessObject = New cCompany(connect)
                details.BusinessObject.Refresh()
                form.Controls.Add(details)
                form.Show()
                answer.Start()
                details.Controls.Find("txtTelephone", True)(0).Text = "01632 960123"
                ' Save, as the Save tool raises it.
                GetType(CompanyDetails).GetMethod("SaveCompany", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(details, Nothing)
                answer.Stop()
            End Using
            Assert.Empty(seen)
            Dim saved As New cCompany(connect)
            saved.Refresh()
            Assert.Equal("01632 960123", saved.Telephone)
            Assert.Equal("Details Ltd", saved.Name)
        End Using
    End Sub

    ''' <summary>
    ''' A company file in dir (Books.ACC unless named) made and registered in the bk.dat Common.XML already points
    ''' to, with the session settings the wizard's last steps save.
    ''' </summary>
    Private Shared Function RegisteredCompany(ByVal dir As String, ByVal name As String, Optional ByVal fileName As String = "Books.ACC") As appEngine
        Call New License().UpdateCentralDatabase()
        Dim file As String = dir & fileName
        Dim company As New cCompany
        company.Name = name
        company = appEngine.NewCompany(company, file, "", "", True, ChartType.Standard, NominalFormat.Limited, Nothing)
        Dim connect As String = GLOBALS.DBProvider & file
        appEngine.ImportCharts(connect)
        Dim engine As New appEngine(connect, True)
        engine.RegisterCurrentCompany(True, company, ChartType.Standard)
        engine.SetAppEngineSettings(company, VatRegistration.StandVatAcc, False, "", "", 1, 0, Date.Now, "user", "network", 1, False)
        engine.SaveSettings(connect)
        Return engine
    End Function

    Private Shared Function FolderWithLicenceFile() As String
        Dim dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName()) & "/"
        Directory.CreateDirectory(dir)
        File.Create(dir & "bk.dat").Close()
        Return dir
    End Function

    ''' <summary>
    ''' Runs the job in a domain of its own and gives back the values it set under the names. The domain is not
    ''' unloaded: its Windows Forms installed the X error handler, which an unload would free before the next X error.
    ''' </summary>
    Friend Shared Function InOwnDomain(ByVal job As CrossAppDomainDelegate, ByVal ParamArray names() As String) As Object()
        Dim domain As AppDomain = AppDomain.CreateDomain("job", Nothing, New AppDomainSetup With {.ApplicationBase = Path.GetDirectoryName(GetType(CompanyFilesWinTests).Assembly.Location)})
        domain.DoCallBack(job)
        Return names.Select(Function(n) domain.GetData(n)).ToArray()
    End Function

    ''' <summary>
    ''' Common.XML with the given bk.dat folder, where License reads it; Dispose puts back what was there.
    ''' </summary>
    Private Class CommonFile
        Implements IDisposable

        Private ReadOnly file As String = New License().ConfigFilePath.Replace("\"c, "/"c)
        Private ReadOnly saved As String

        Public Sub New(ByVal dir As String)
            saved = If(IO.File.Exists(file), IO.File.ReadAllText(file), Nothing)
            Directory.CreateDirectory(Path.GetDirectoryName(file))
            IO.File.WriteAllText(file, "<configuration><CommonFilesLocation>" & dir & "</CommonFilesLocation></configuration>")
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            If saved Is Nothing Then IO.File.Delete(file) Else IO.File.WriteAllText(file, saved)
        End Sub
    End Class

End Class
