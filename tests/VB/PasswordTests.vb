' Builds a company file in a fresh temporary folder, sets its nominal and database passwords
' through the options dialog's two ChangePassword tabs, then checks the nominal password entry
' against what was stored. The steps must run in order: create the company, save its settings,
' reopen the engine with a licence, drive the dialog, then open the entry control. Named finds
' designer controls by type and name at any depth. Change fills the two password boxes and nothing
' else, so the refusal is seen only on Apply or when the user leaves the box.
Imports System.Windows.Forms
Imports BRAROZO.Core.DataAccess
Imports BRAROZO.SME
Imports BRAROZO.SME.Contact
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Ledger.UI.Win

''' <summary>
''' Tools > Options > Passwords: the nominal and database passwords set on the two tabs as the
''' options dialog types them, and the password entry the company list shows on the next start.
''' </summary>
Partial Public Class FinAppTests

    ''' <summary>
    ''' Depth-first search: a child is tested before its own children, so the first match in control
    ''' order wins, and Nothing comes back when none matches. A control with the right name but the
    ''' wrong type is passed over, and its children are still searched.
    ''' </summary>
    Private Shared Function Named(Of T As Control)(ByVal parent As Control, ByVal name As String) As T
        For Each child As Control In parent.Controls
            If TypeOf child Is T AndAlso child.Name = name Then Return CType(child, T)
            Dim found As T = Named(Of T)(child, name)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    Private Shared Sub Change(ByVal tab As ChangePassword, ByVal password As String, ByVal confirm As String)
        Named(Of TextBox)(tab, "txtNewPassword").Text = password
        Named(Of TextBox)(tab, "txtConfirmPassword").Text = confirm
    End Sub

    <Fact>
    Public Sub OptionsSetBothPasswordsAndTheNextStartRefusesAWrongOne()
        ' The trailing separator lets file names be joined by plain concatenation, as in dir &
        ' "Books.mdb".
        Dim dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName()) & "/"
        Directory.CreateDirectory(dir)
        Using New FreshSettings(dir)
            ' Close releases the handle at once, so the empty bk.dat stays on disk with no stream
            ' left open on it.
            IO.File.Create(dir & "bk.dat").Close()
            Call New BRAROZO.SME.Licensing.License().UpdateCentralDatabase()
            Dim file As String = dir & "Books.mdb"
            Dim company As New cCompany
            company.Name = "Password Ltd"
            ' The company returned by NewCompany replaces the one passed in and is the one
            ' registered below.
            company = appEngine.NewCompany(company, file, "", "", True, ChartType.Standard, NominalFormat.Limited, Nothing)
            Dim connect As String = GLOBALS.DBProvider & file
            appEngine.ImportCharts(connect)
            Dim engine As New appEngine(connect, True)
            engine.RegisterCurrentCompany(True, company, ChartType.Standard)
            engine.SetAppEngineSettings(company, VatRegistration.Standard, False, "", "", 0, 0, DateTime.Now, "user", "network", ChartType.Standard, False)
            ' Settings are saved before the engine is made again, so that the new engine reads
            ' them from the file.
            engine.SaveSettings(connect)
            ' The company opened, with the licence the main window gives its engine.
            engine = New appEngine(connect, True)
            engine.Licence = New BRAROZO.SME.Licensing.License
            engine.Licence.GetLicence(1)

            Dim answer As Windows.Forms.Timer = AnswerNo()
            Using options As New BRAROZO.SME.Financials.Win.FinApp.dlgOptions
                options.Licence = engine.Licence
                options.setAppEngine = engine
                options.Show()
                ' The tab under "Nominal Password" and the one under "Database Password".
                Dim nominal As ChangePassword = Named(Of ChangePassword)(options, "ChangePassword1")
                Dim database As ChangePassword = Named(Of ChangePassword)(options, "ChangePassword2")
                Change(nominal, "nom1", "nom1")
                ' Only the database pair differs. After Apply, the nominal password is stored
                ' while the database password stays empty, so one tab's refusal does not stop the
                ' other from saving.
                Change(database, "db1", "db2")
                Named(Of Button)(options, "btnApply").PerformClick()
                Assert.False(database.Successful)
                Assert.Equal("nom1", engine.GetNominalPassword(connect))
                Assert.Equal("", engine.GetDatabasePassword(connect))
                ' The same dialog, with the pair now matching, stores db1 on a second Apply.
                Change(database, "db1", "db1")
                Named(Of Button)(options, "btnApply").PerformClick()
                Assert.Equal("db1", engine.GetDatabasePassword(connect))
            End Using

            Using form As New Form
                ' The entry control checks against the connection string of the company just
                ' changed. The wrong text is refused, and the same control then accepts "nom1".
                Dim entry As New NominalPasswords With {.AppEngine = engine, .ConnectionStringToCheck = connect, .PasswordType = PasswordType.NOMINAL}
                form.Controls.Add(entry)
                form.Show()
                Named(Of TextBox)(entry, "txtPassword").Text = "wrong"
                Named(Of Button)(entry, "btnOK").PerformClick()
                Assert.False(entry.Successful)
                Named(Of TextBox)(entry, "txtPassword").Text = "nom1"
                Named(Of Button)(entry, "btnOK").PerformClick()
                Assert.True(entry.Successful)
            End Using
            answer.Stop()
        End Using
    End Sub

End Class
