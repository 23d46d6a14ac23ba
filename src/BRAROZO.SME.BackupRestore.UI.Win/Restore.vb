' A Windows Forms user control for restoring a financials backup, either by picking one from an
' embedded backups list or by browsing to a .fbf file on disk. The host supplies the app engine,
' MDI parent and windows manager through properties, and Load passes them on to the list, so they
' must be set before the control loads. For a file chosen by path, the control reads the company
' GUID stored in that file and compares it with the current company's. It asks for confirmation
' either way before calling the shared restore routine.
Imports System.IO.File
Imports System.IO
Imports System.Text
Imports BRAROZO.Core.DataAccess
Imports BRAROZO.SME.Functions
Imports System.Data.OleDb
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Financials.CustomExceptions
Imports BRAROZO.SME.BackupRestore
Imports BRAROZO.SME.Financials.Win.WinManager

Public Class Restore
    Inherits System.Windows.Forms.UserControl

    Private m_FileToRestore As String
    Private m_AppEngine As appEngine
    ''' <summary>
    ''' Filled only by the AppEngine setter; the browse dialog uses it to build its default
    ''' filename.
    ''' </summary>
    Private m_ConnectionString As String

    Private m_MDIParent As Form
    Private m_oForms As finWindowsManager

    Public Property AppEngine() As appEngine
        Get
            Return Me.m_AppEngine
        End Get
        Set(ByVal Value As appEngine)
            Me.m_AppEngine = Value
            ' Assigning Nothing keeps the previously cached connection string.
            If Not (Me.m_AppEngine Is Nothing) Then
                Me.m_ConnectionString = Me.m_AppEngine.ConnectionBroker
            End If
        End Set
    End Property

    Public Property pMDIParent() As Form
        Get
            Return Me.m_MDIParent
        End Get
        Set(ByVal Value As Form)
            Me.m_MDIParent = Value
        End Set
    End Property

    Public Property WindowsManager() As finWindowsManager
        Get
            Return Me.m_oForms
        End Get
        Set(ByVal Value As finWindowsManager)
            Me.m_oForms = Value
        End Set
    End Property

    Private Sub Restore_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.HelpProvider1.HelpNamespace = Application.StartupPath & "\bkhelp.chm"
        ' Stays disabled until the list raises SelectionMade with True.
        Me.btnRestoreSelection.Enabled = False

        ' Copies the values held by the properties at load time; setting a property later does not
        ' reach the list.
        If Not Me.BackupsListView1 Is Nothing Then
            Me.BackupsListView1.AppEngine = m_AppEngine
            BackupsListView1.AllowRestore = True
            BackupsListView1.WindowsManager = m_oForms
            BackupsListView1.pMDIParent = m_MDIParent
            BackupsListView1.RefreshList()
        End If

        ' Holds only a folder, so a restore attempt fails the file-exists check until a file is
        ' chosen.
        txtLocation.Text = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)

        ' Manual path controls start disabled and follow the cbNotInList checkbox from here on.
        EnableSearch(False)

    End Sub

    Private Sub cbNotInList_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbNotInList.CheckedChanged
        EnableSearch(Me.cbNotInList.Checked)
    End Sub

    ''' <summary>
    ''' Declared as a Function but returns no value; it just switches the three manual-restore
    ''' controls together.
    ''' </summary>
    Private Function EnableSearch(ByVal bEnable As Boolean)
        txtLocation.Enabled = bEnable
        btnBrowse.Enabled = bEnable
        btnRestore.Enabled = bEnable
    End Function

    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        Dim dgBrowse As New OpenFileDialog
        Dim result As DialogResult
        Dim oBackup As New BRAROZO.SME.BackupRestore.Backup
        Dim defaultFilename As String

        With dgBrowse
            .CheckPathExists = True
            .DefaultExt = ".FBF"
            ' Example: an extracted name of "Acme.mdf" loses its last four characters to become
            ' "Acme", then "Acme.fbf"; this assumes a four-character extension such as .mdf.
            defaultFilename = oBackup.ExtractFilename(Me.m_ConnectionString)
            'drop the mdf extension
            defaultFilename = defaultFilename.Remove(defaultFilename.Length - 4, 4)
            'add the fbf bit, as the above is legacy mdf bit and in the fbf list of files the mdf file does not exist 
            defaultFilename = defaultFilename & ".fbf"
            .FileName = defaultFilename
            .CheckFileExists = True
            .Filter = "Financials Backup File (*.fbf)|*.fbf|All files (*.*)|*.*"
            result = .ShowDialog()
            If result = DialogResult.OK Then
                Me.txtLocation.Text = .FileName
            End If
        End With


    End Sub

    ''' <summary>
    ''' Opens the backup file itself as a Jet database through OLE DB, runs the stored query
    ''' qrySelectSessionData and returns the CompanyGUID of its first row, or Nothing when no reader
    ''' or no row comes back.
    ''' </summary>
    Private Function VerifyCurrentClient(ByVal sfilename As String)

        Dim result As String

        Dim sConnect As String
        Dim Command As OleDbCommand

        Dim rs As OleDbDataReader

        Command = New OleDbCommand

        sConnect = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source="
        sConnect &= sfilename & ""
        Command.CommandType = CommandType.StoredProcedure
        Command.CommandText = "qrySelectSessionData"

        rs = dataLayer.ExecuteOLEReader(sConnect, Command)

        If Not rs Is Nothing Then
            If rs.HasRows Then
                If rs.Read Then
                    result = rs.Item("CompanyGUID").ToString
                End If
            End If
        End If

        ' The reader is closed whether or not a row was read.
        If Not rs Is Nothing Then
            If Not rs.IsClosed Then
                rs.Close()
            End If
        End If

        Return result
    End Function

    Private Sub btnRestore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRestore.Click
        Dim config As New ConfigReaderWriter
        Dim bRestore As Boolean = False

        ' The folder is checked before the file, so a missing folder and a missing file get
        ' different messages.
        Dim path As String = config.GetPath(Me.txtLocation.Text)

        If Not Directory.Exists(path) Then
            MsgBox("The path you have specified does not exist. Please enter path where you would like restore your backup from.", MsgBoxStyle.Exclamation, _
            "Invalid Path")
            Me.txtLocation.Focus()
            Me.txtLocation.SelectAll()
            Exit Sub
        End If
        If Not Exists(Me.txtLocation.Text) Then
            MsgBox("The file you have specified does not exist. Please try again.", MsgBoxStyle.Exclamation, _
            "Invalid Filename")
            Me.txtLocation.Focus()
            Me.txtLocation.SelectAll()
            Exit Sub
        End If

        m_FileToRestore = Me.txtLocation.Text

        ' A file whose GUID differs from the current company's, or that has none, falls through to
        ' the new-company prompt instead of the plain confirmation.
        If VerifyCurrentClient(m_FileToRestore) = m_AppEngine.CompanyGuid Then
            If MessageBox.Show("Restore datafile '" & m_FileToRestore & "'?", "Restore Datafile", _
                    MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                bRestore = True
            Else
                bRestore = False
            End If

        Else
            Dim sMessage As New StringBuilder
            sMessage.Append("This file does not appear to belong to current company.")
            sMessage.Append(ControlChars.NewLine)
            sMessage.Append("Would you like to try restore it as a new company?")
            sMessage.Append(ControlChars.NewLine)
            sMessage.Append("This will probably use an extra license for the company.")
            ' No is the default button, so pressing Enter here cancels the restore.
            If MessageBox.Show(sMessage.ToString, "Incorrect File", _
               MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                bRestore = True
            Else
                bRestore = False
            End If
        End If

        If bRestore Then
            Try
                ' The Global qualifier is needed because this control is also named Restore;
                ' without it the call would resolve against this class.
                Global.BRAROZO.SME.BackupRestore.Restore.RestoreFile(m_FileToRestore, Me.m_AppEngine)
                MessageBox.Show("File """ & m_FileToRestore & """ successfully restored.", "Restore Completed", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Catch ex As UpgradeException
                MessageBox.Show(ex.UserFriendlyErrorMessage, "Restore Error", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Catch ex As FileNotFoundException
                MessageBox.Show(ex.Message, "Restore Error", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            End Try
        End If

    End Sub

    Private Sub btnRestoreSelection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRestoreSelection.Click

        If Not Me.BackupsListView1 Is Nothing Then
            ' The list performs the restore of its own selected backup.
            Me.BackupsListView1.RestoreFile()
        End If

    End Sub

    ''' <summary>
    ''' The button's enabled state follows the flag raised by the list on each selection change.
    ''' </summary>
    Private Sub BackupSelected(ByVal selectionMade As Boolean) Handles BackupsListView1.SelectionMade

        If selectionMade Then
            Me.btnRestoreSelection.Enabled = True
        Else
            Me.btnRestoreSelection.Enabled = False
        End If

    End Sub

End Class
