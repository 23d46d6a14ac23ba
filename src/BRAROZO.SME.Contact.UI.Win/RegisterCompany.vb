' A form that takes an old-format .ACC company data file, makes a dated backup copy beside it,
' moves the original into a chosen target folder and then calls Register on the moved file.
' Register checks the database format, the licence and the review mode, and on success raises
' MigrationFileSelected with the company details. If registration fails, the click handler deletes
' the moved file and copies the backup back to the original path. Load checks the registered
' company count against the licence limit and sets the default target folder. The read-only
' properties expose the values that Register stores in the private fields.
Imports System.IO
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports System.Xml.Serialization
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Environment
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.Core.DataAccess.DataMigration
Imports BRAROZO.SME.Licensing

Public Class RegisterCompany

    ''' <summary>
    ''' Raised only by Register on success. The sender argument is an ArrayList holding the cCompany
    ''' first and the company number second, so handlers must cast sender rather than expect the
    ''' form.
    ''' </summary>
    Public Event MigrationFileSelected As EventHandler

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private WithEvents oMigrateTool As migrateUI
    ''' <summary>
    ''' Set by the file browser, then replaced with the moved file's path before Register is called.
    ''' </summary>
    Public m_dbFile As String
    ''' <summary>
    ''' Target folder for the move. Load stores it without a trailing backslash, and the register
    ''' click appends one before file names are joined to it.
    ''' </summary>
    Dim m_NewLocation As String
    Private m_AppEngine As appEngine
    Private m_MDIParent As Form

    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click

        Dim odFile As New OpenFileDialog
        odFile.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        ' The dialog result is ignored; a cancelled dialog leaves FileName empty, which the check
        ' below relies on.
        odFile.ShowDialog()
        If odFile.FileName <> "" Then
            m_dbFile = odFile.FileName
            txtPathFilename.Text = m_dbFile
        End If

    End Sub

    Private Sub btnBrowseNewLoc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowseNewLoc.Click
        Dim folderBrowserDialog As New FolderBrowserDialog
        ' Starts the dialog at the folder already typed in the text box.
        folderBrowserDialog.SelectedPath = txtNewPathFilename.Text
        folderBrowserDialog.ShowNewFolderButton = True
        folderBrowserDialog.ShowDialog()
        ' A cancelled dialog keeps the SelectedPath set above, so the text box just gets its own
        ' trimmed value back.
        If folderBrowserDialog.SelectedPath.Trim <> "" Then
            m_NewLocation = folderBrowserDialog.SelectedPath.Trim
            txtNewPathFilename.Text = m_NewLocation
        End If
    End Sub

    ''' <summary>
    ''' Validates the chosen file, backs it up, moves it into the target folder with duplicate-name
    ''' prompting, registers it and rolls back on failure.
    ''' </summary>
    Private Sub btnRegisterCompany_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRegisterCompany.Click
        Dim backupLocation As String = String.Empty
        Dim sNewFileName As String
        ' A blank path makes the button do nothing, with no message.
        If txtPathFilename.Text <> "" Then
            If txtNewPathFilename.Text.Trim.Length > 0 Then
                m_NewLocation = txtNewPathFilename.Text.Trim
                ' Ensures a trailing backslash so a bare file name can be appended, e.g. "C:\Data"
                ' becomes "C:\Data\".
                If m_NewLocation.Substring(m_NewLocation.Length - 1) <> "\" Then
                    m_NewLocation += "\"
                End If
            Else
                ' An empty target folder falls back to Documents\<application company name>\.
                m_NewLocation = Environment.GetFolderPath(SpecialFolder.MyDocuments) & "\" & Application.CompanyName & "\"
            End If

            'Cannot allow user to upgrade a company again
            If Not txtPathFilename.Text.Trim.ToUpper.EndsWith("ACC") Then
                MessageBox.Show("Only files with the extension .ACC can be upgraded." & vbNewLine & _
                "Please select another file.", "Invalid File Type", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                ' Selects the whole path text and returns focus so the user can retype it.
                If Not System.IO.File.Exists(txtPathFilename.Text) Then
                    txtPathFilename.SelectionStart = 0
                    txtPathFilename.SelectionLength = Len(txtPathFilename.Text)
                    MsgBox("The path you have specified is invalid. Please re-check the path and filename to make sure it is valid", MsgBoxStyle.Exclamation, "Invalid Path Or Filename")
                    txtPathFilename.Focus()
                Else
                    ' Only a False result proceeds; otherwise the access-denied message is shown
                    ' and nothing is copied.
                    If VirtualisationTests.TestVirtualisation(Path.GetDirectoryName(txtPathFilename.Text)) = False Then
                        ' InStrRev gives the 1-based position of the last backslash, which as a
                        ' 0-based Insert index falls just after it, so the prefix lands at the
                        ' start of the file name: "C:\A\co.acc" becomes
                        ' "C:\A\Mig<day>-<month>-<year>co.acc".
                        Dim lastPointLocation As Integer = InStrRev(txtPathFilename.Text, "\")
                        sNewFileName = txtPathFilename.Text
                        sNewFileName = sNewFileName.Insert(lastPointLocation, "Mig" & System.DateTime.Now.Day.ToString & "-" & System.DateTime.Now.Month.ToString & "-" & System.DateTime.Now.Year.ToString)

                        ' A backup from earlier the same day has the same name and is removed,
                        ' because File.Copy without overwrite would throw on an existing target.
                        If File.Exists(sNewFileName) Then
                            File.Delete(sNewFileName)
                        End If

                        ' Kept so every failure path below, and the rollback after Register, can
                        ' find the backup.
                        backupLocation = sNewFileName 'Need to store this so that it can be deleted if move is unsuccessful
                        File.Copy(txtPathFilename.Text, sNewFileName)

                        Dim fileMoved As Boolean
                        ' The same index cut gives the bare file name, e.g. "co.acc" from
                        ' "C:\A\co.acc".
                        Dim filename1 As String = txtPathFilename.Text.Substring(lastPointLocation)
                        Dim newfilename As String
                        sNewFileName = m_NewLocation & filename1

                        fileMoved = False

                        ' Repeats until the move succeeds; each pass where the target exists
                        ' prompts for another name.
                        While Not fileMoved
                            If File.Exists(sNewFileName) Then
                                ' InputBox returns an empty string on Cancel, which leads to the
                                ' Return below, leaving the original unmoved and the backup in
                                ' place.
                                newfilename = InputBox("The file '" + filename1 + "' already exists in the location '" + m_NewLocation + "'." + vbNewLine + "Please modify the filename.", "Duplicate File", filename1)
                                If newfilename.Trim.Length > 0 Then
                                    ' A backslash is rejected and the loop asks again, since
                                    ' sNewFileName still points at the existing file.
                                    If InStr(newfilename, "\") <> 0 Then
                                        MessageBox.Show("The filename cannot contain '\'." + vbNewLine + "Please re-enter the new filename.", "Invalid Filename", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                    Else
                                        'Need to check that the filename has a .acc at the end of it
                                        If newfilename.Trim.Length < 4 Then
                                            ' Names shorter than four characters get the extension
                                            ' first so the four-character Substring below cannot
                                            ' fail, e.g. "ab" becomes "ab.ACC".
                                            newfilename += ".ACC"
                                        End If
                                        ' Adds ".ACC" when the name does not already end with it
                                        ' in any case, e.g. "co2" becomes "co2.ACC" while
                                        ' "co2.acc" is kept.
                                        If newfilename.Substring(newfilename.Length - 4).ToUpper <> ".ACC" Then
                                            newfilename += ".ACC"
                                        End If
                                        'Need to check that the directory structure actually exists
                                        If Not System.IO.Directory.Exists(m_NewLocation) Then
                                            System.IO.Directory.CreateDirectory(m_NewLocation)
                                        End If
                                        Try
                                            sNewFileName = m_NewLocation & newfilename
                                            ' If the new name also exists, nothing is moved,
                                            ' fileMoved stays False and the prompt repeats.
                                            If Not File.Exists(sNewFileName) Then
                                                File.Move(txtPathFilename.Text, sNewFileName)
                                                fileMoved = True
                                            End If
                                        Catch ex As IO.IOException
                                            Try
                                                If File.Exists(backupLocation) Then File.Delete(backupLocation)
                                            Catch
                                            End Try
                                            MsgBox("You cannot upgrade this data file, as it is being used by another process.", MsgBoxStyle.Exclamation, "Upgrade Company")
                                            Return
                                        Catch ex As Exception
                                            Try
                                                If File.Exists(backupLocation) Then File.Delete(backupLocation)
                                            Catch
                                            End Try
                                            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Upgrade Company")
                                        End Try
                                    End If
                                Else
                                    Return
                                End If
                            Else
                                ' The target folder is created on demand before the first move.
                                If Not Directory.Exists(m_NewLocation) Then
                                    Directory.CreateDirectory(m_NewLocation)
                                End If
                                Try
                                    ' This branch moves straight to the original file name in the
                                    ' target folder.
                                    File.Move(txtPathFilename.Text, sNewFileName)
                                    fileMoved = True
                                Catch ex As IO.IOException
                                    If File.Exists(backupLocation) Then File.Delete(backupLocation)
                                    MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Upgrade Company")
                                    Return
                                Catch ex As Exception
                                    If File.Exists(backupLocation) Then File.Delete(backupLocation)
                                    MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Upgrade Company")
                                    Return
                                End Try
                            End If
                        End While

                        ' From here m_dbFile refers to the moved file.
                        m_dbFile = sNewFileName
                        ' The form is asked to close before registration runs, and the rest of
                        ' this handler still runs afterwards.
                        Me.Close()
                        Dim success As Boolean
                        Me.Cursor = Cursors.WaitCursor
                        Try
                            success = False
                            Try
                                ' An exception from Register is shown and leaves success False, so
                                ' the rollback below still runs.
                                Register(m_dbFile, success)
                            Catch ex As Exception
                                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Upgrade Company")
                            End Try
                            If Not success Then
                                ' Rollback: the moved file is deleted and the backup is copied
                                ' back to the original path, which is empty after the move, and
                                ' the backup is then deleted.
                                If System.IO.File.Exists(sNewFileName) = True Then
                                    System.IO.File.Delete(sNewFileName)
                                End If
                                If System.IO.File.Exists(backupLocation) Then
                                    System.IO.File.Copy(backupLocation, txtPathFilename.Text)
                                    System.IO.File.Delete(backupLocation)
                                End If
                            Else
                            End If
                        Catch ex As Exception
                        Finally
                        End Try
                        ' Reached even when the rollback throws, because the outer Try swallows
                        ' every exception.
                        Me.Cursor = Cursors.Default
                    Else
                        Functions.Functions.VistaFileOpenAccessDeniedMessage(txtPathFilename.Text)
                    End If
                End If 'If the user can access the directory and the file exists
            End If 'If the selected file is an ACC
        End If 'If the file text is not blank
    End Sub

#Region " Public Properties "
    ''' <summary>
    ''' Filled during Register from the old database and read by the properties and the event
    ''' payload.
    ''' </summary>
    Private _companyInfo As cCompany
    Private _chartType As ChartType
    Private _nominalFormat As NominalFormat
    Private _VatRegistrationType As VatRegistration
    Private _registeringFile As String

    Private _nomPassword As String
    Private _clientSyncMode As Integer
    Private _companyNumber As Integer

    ''' <summary>
    ''' Holds the company read by the last Register call, or Nothing before one succeeds past the
    ''' format check.
    ''' </summary>
    Public ReadOnly Property CompanyInfo() As cCompany
        Get
            Return _companyInfo
        End Get
    End Property

    Public Property ChartType() As ChartType
        Get
            Return _chartType
        End Get
        Set(ByVal Value As ChartType)
            _chartType = Value
        End Set
    End Property

    Public Property NominalFormat() As NominalFormat
        Get
            Return _nominalFormat
        End Get
        Set(ByVal Value As NominalFormat)
            _nominalFormat = Value
        End Set
    End Property

    Public Property VatRegistrationType() As VatRegistration
        Get
            Return _VatRegistrationType
        End Get
        Set(ByVal Value As VatRegistration)
            _VatRegistrationType = Value
        End Set
    End Property

    ''' <summary>
    ''' Path last passed to Register, set before any validation, so it is set even when registration
    ''' fails.
    ''' </summary>
    Public ReadOnly Property FileToRegister() As String
        Get
            Return _registeringFile
        End Get
    End Property

    Public ReadOnly Property NominalPassword() As String
        Get
            Return _nomPassword
        End Get
    End Property

    Public ReadOnly Property CompanyNumber() As Integer
        Get
            Return _companyNumber
        End Get
    End Property

    ''' <summary>
    ''' Must be set before the form loads for its ConnectionBroker value to be copied in Load.
    ''' </summary>
    Public Property AppEngine() As appEngine
        Get
            Return m_AppEngine
        End Get
        Set(ByVal Value As appEngine)
            m_AppEngine = Value
        End Set
    End Property

    ''' <summary>
    ''' Must be set before the form loads, because Load assigns it as the MdiParent.
    ''' </summary>
    Public Property pMDIParent() As Form
        Get
            Return m_MDIParent
        End Get
        Set(ByVal Value As Form)
            m_MDIParent = Value
        End Set
    End Property
#End Region

#Region " Public Methods "

    ''' <summary>
    ''' Gates the form on the licence limit and sets the help file and default target folder.
    ''' </summary>
    Private Sub RegisterCompany_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.HelpProvider1.HelpNamespace = System.Windows.Forms.Application.StartupPath + "\bkhelp.chm"
        'Test number of companies against license limit
        Dim oLicense As New License
        oLicense.GetLicence(1)
        oLicense.Companies.Populate(oLicense.LicenceID)

        ' The comparison is strict: a Limit1 of 3 with 3 registered companies shows the limit
        ' message and closes the form.
        If oLicense.Limit1 > oLicense.Companies.Count Then
            Me.MdiParent = m_MDIParent

            If Not m_AppEngine Is Nothing Then
                m_ConnectionString = m_AppEngine.ConnectionBroker
            End If

            '-- Set Start Position
            Me.StartPosition = FormStartPosition.CenterScreen
            Me.cbLoadCompany.Checked = True

        Else
            MsgBox("Your licence only allows the creation of " & oLicense.Limit1.ToString & " companies" & ControlChars.Cr & _
                    "This number of companies have been registered already, Please contact Fabrikam Sales" & ControlChars.Cr & _
                    " on 01632 960 000 to extend the licence limit", MsgBoxStyle.Critical, "Licence limit reached")
            Me.Close()
        End If

        ' Runs on both branches, after Close on the limit branch. The default has no trailing
        ' backslash; the register click adds one.
        m_NewLocation = Environment.GetFolderPath(SpecialFolder.MyDocuments) & "\" & Application.CompanyName
        txtNewPathFilename.Text = m_NewLocation
    End Sub

    ''' <summary>
    ''' isSuccess is set False on every rejection and True only after the event handlers return.
    ''' </summary>
    Public Sub Register(ByVal sFileToRegister As String, ByRef isSuccess As Boolean)
        Dim fn As New Functions.Functions

        Dim dbType As Functions.Functions.DatabaseType
        Dim retval As ArrayList = New ArrayList

        ' Verify whether v1 Database is valid
        Dim sOldConnectionString As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & sFileToRegister
        _registeringFile = sFileToRegister

        ' Three outcomes are handled below: already new format, old format, or anything else,
        ' which is treated as invalid.
        dbType = fn.VerifyOldDatabase(sOldConnectionString)

        'Need to get the number of licensed companies 
        'To make sure that the database can be upgraded
        Dim oLicense As New License
        oLicense.GetLicence(1)

        Select Case dbType
            Case Functions.Functions.DatabaseType.NewDatabase
                MsgBox("This company is already in the new database format, use Open Existing Company from the file menu instead", MsgBoxStyle.Critical, "No Migration Needed")
                isSuccess = False

                Exit Sub

            Case Functions.Functions.DatabaseType.OldDatabase

                ' Gets the connection string and the private fields that the later checks and the
                ' event payload read.
                appEngine.GetV1Info(sOldConnectionString, _companyInfo, _chartType, _nominalFormat, _VatRegistrationType, _nomPassword, _clientSyncMode, _companyNumber)
                ' Migration is allowed for single user version
                ' only for a companys with the same name as defined in the licence
                If oLicense.Limit1 = 1 And dbType = Functions.Functions.DatabaseType.OldDatabase And _
                    _companyInfo.Name.ToUpper <> oLicense.CompanyName.ToUpper Then
                    ' The name comparison ignores case, so "abc" and "ABC" match.
                    MsgBox("This companies name (" & _companyInfo.Name & ")" & vbNewLine & _
                           "does not match the name on your licence (" & oLicense.CompanyName & ")" & vbNewLine & _
                           "please select the company datafile that matches your single user licence", MsgBoxStyle.Critical, "Company Name Different")
                    isSuccess = False
                    Exit Sub
                End If
                ' Fault 4777
                ' Inform user if company file is being Reviewed but do not upgrade
                If (_clientSyncMode <> SME.EditingMode.Normal) Then
                    ' Any sync mode other than Normal blocks migration.
                    MessageBox.Show("A company cannot be migrated if it is in Review Mode.", "Company Being Reviewed", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    isSuccess = False
                    Exit Sub
                End If


            ' Unrecognised files are rejected without reading any company data.
            Case Else
                MsgBox("This file cannot be identified as a valid Financials database." & vbNewLine & _
                    "Please try again with a valid Financials database.", MsgBoxStyle.Critical, "Invalid File")
                isSuccess = False
                Exit Sub
        End Select

        ' Deliver company data to application
        retval.Add(_companyInfo)
        ' Order matters to handlers: index 0 is the company info and index 1 the company number.
        retval.Add(_companyNumber)

        ' The ArrayList is passed as sender; an exception in a handler propagates to the caller,
        ' which leaves success False and rolls back.
        RaiseEvent MigrationFileSelected(retval, New EventArgs)
        isSuccess = True
    End Sub

#End Region

#Region " Control Procedures "

    Private Sub cbLoadCompany_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbLoadCompany.CheckedChanged
        ' Mirrors the checkbox, which Load checks by default.
        m_LoadCompany = Me.cbLoadCompany.Checked
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Closes without registering, leaving any selected file untouched.
        Me.Close()
    End Sub

#End Region

    Private m_LoadCompany As Boolean
    ''' <summary>
    ''' Copied from the app engine's ConnectionBroker in Load when an engine is set.
    ''' </summary>
    Private m_ConnectionString As String


    Private m_Events As New BRAROZO.SME.Financials.Win.Events.Events
End Class
