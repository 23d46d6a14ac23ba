' Lets the user pick a backup file, checks that it is a current-format datafile, and restores it
' through the backup library. The browse button fills the path text box only after a confirmation
' prompt, whose wording depends on whether an application engine has been supplied. The restore
' button reads the path back from the text box and checks that the folder and the file exist. It
' then opens the file as a Jet OLE DB source to classify it, and only the new-format case is
' handed to Restore.RestoreFile with the stored engine. Loading the form points every top-level
' control at one help topic.
Imports BRAROZO.SME.BackupRestore
Imports BRAROZO.SME.Functions
Imports BRAROZO.SME.Financials.Win.Tools
Imports BRAROZO.SME.Financials.Win.WinManager
Imports BRAROZO.SME.Financials.Win.Events
Imports BRAROZO.CORE.DataAccess
Imports BRAROZO.SME.Contact
Imports BRAROZO.SME.Licensing
Imports BRAROZO.SME.Financials.BusinessLogic


Public Class RestoreAfterDisaster

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private WithEvents m_Events As BRAROZO.SME.Financials.Win.Events.Events = New BRAROZO.SME.Financials.Win.Events.Events


    ''' <summary>
    ''' Taken from the text box when Restore is clicked, not when Browse is, so a path typed by hand
    ''' is restored just like a browsed one.
    ''' </summary>
    Private m_FileToRestore As String

    ''' <summary>
    ''' Stays Nothing unless SetApplicationEngine is called first. It selects the browse prompt text
    ''' and is passed unchanged to RestoreFile.
    ''' </summary>
    Private m_AppEngine As BRAROZO.SME.Financials.BusinessLogic.appEngine


    ''' <summary>
    ''' Only stores the reference. The function declares no return type and returns nothing useful.
    ''' </summary>
    Public Function SetApplicationEngine(ByRef appE As BRAROZO.SME.Financials.BusinessLogic.appEngine)
        m_AppEngine = appE
    End Function


    Private m_ConnectionString As String
    Private m_MDIParent As System.Windows.Forms.Form
    Public Property pMDIParent() As System.Windows.Forms.Form
        Get
            Return m_MDIParent
        End Get
        Set(ByVal Value As System.Windows.Forms.Form)
            m_MDIParent = Value
        End Set
    End Property

    Dim m_oForms As BRAROZO.SME.Financials.Win.WinManager.finWindowsManager
    Public Property WindowsManager() As BRAROZO.SME.Financials.Win.WinManager.finWindowsManager
        Get
            Return m_oForms
        End Get
        Set(ByVal pvData As BRAROZO.SME.Financials.Win.WinManager.finWindowsManager)
            m_oForms = pvData
        End Set
    End Property

    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        Dim fileLocation As String
        Dim dlgResult As DialogResult
        Dim msgResult As MsgBoxResult

        Dim openFD As OpenFileDialog = New OpenFileDialog
        Dim oBackup As BRAROZO.SME.BackupRestore.Backup = New BRAROZO.SME.BackupRestore.Backup
        Dim rbFunctions As New BRAROZO.SME.Functions.Functions
        With openFD
            .CheckPathExists = True
            .DefaultExt = ".FBF"
            ' Presets the file name box to the bare extension, so the dialog opens filtered on
            ' backup files.
            fileLocation = "." & "fbf"
            .FileName = fileLocation
            .CheckFileExists = True
            .Filter = "Financials Backup File (*.fbf)|*.fbf|All files (*.*)|*.*"
            dlgResult = .ShowDialog()
        End With

        ' The path reaches the text box only when the dialog returns OK and the user then answers
        ' Yes. Any other answer leaves the previous text in place.
        If dlgResult = DialogResult.OK Then
            ' With an engine set, the prompt warns that the current company will be closed.
            If m_AppEngine IsNot Nothing Then
                msgResult = MsgBox("By restoring this file, you will be closing down the current company." & Chr(13) & Chr(10) & _
                 "Do you wish to continue?", MsgBoxStyle.YesNo, "Recover Damaged/Deleted Database")
            Else
                msgResult = MsgBox("Preparing to restore database." & Chr(13) & Chr(10) & _
                  "Do you wish to continue?", MsgBoxStyle.YesNo, "Recover Damaged/Deleted Database")
            End If

            If msgResult = MsgBoxResult.Yes Then
                Me.txtPathFilename.Text = openFD.FileName
            End If
        End If
        ' The dialog is disposed on every path, including cancel and a No answer.
        openFD.Dispose()
    End Sub

    Private Sub btnRestore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRestore.Click
        Dim config As New ConfigReaderWriter
        Dim cR As BRAROZO.SME.BackupRestore.Restore = New BRAROZO.SME.BackupRestore.Restore
        Dim oBackup As BRAROZO.SME.BackupRestore.Backup = New BRAROZO.SME.BackupRestore.Backup
        Dim rbFunctions As New BRAROZO.SME.Functions.Functions
        Dim psFunctions As New BRAROZO.SME.Functions.Functions
        Dim oLic As New BRAROZO.SME.Licensing.License
        Dim ConnectionString As String
        Dim oContact As New BRAROZO.SME.Contact.cCompany
        Dim oCompany As New BRAROZO.SME.Licensing.Company
        Dim path As String
        Dim resultType As BRAROZO.SME.Functions.Functions.DatabaseType
        Dim isNewDatabase As Boolean
        Dim oConfig As New ConfigReaderWriter
        m_FileToRestore = txtPathFilename.Text
        ' The folder is checked before the file. A missing folder then gets its own message rather
        ' than the generic missing-file one.
        path = config.GetPath(m_FileToRestore)
        If IO.Directory.Exists(path) = False Then
            MsgBox("The path you have specified does not exist. Please enter path where you would like restore your backup from.", MsgBoxStyle.ApplicationModal + MsgBoxStyle.Exclamation, "Invalid Path")
            txtPathFilename.Focus()
            txtPathFilename.SelectAll()
            Exit Sub
        End If
        ' Checks the text box directly, which holds the same value as m_FileToRestore at this
        ' point.
        If System.IO.File.Exists(txtPathFilename.Text) = False Then
            MsgBox("The file you have specified does not exist. Please try again.", MsgBoxStyle.ApplicationModal + MsgBoxStyle.Exclamation, "Invalid Filename")
            txtPathFilename.Focus()
            txtPathFilename.SelectAll()
            Exit Sub
        End If

        ' The backup file itself is opened as a Jet database. The version check therefore reads
        ' the backup, not the live company data.
        ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & txtPathFilename.Text

        ' There are three outcomes. NewDatabase allows the restore, OldDatabase asks for an
        ' upgrade first, and anything else is rejected as unidentifiable.
        resultType = psFunctions.VerifyOldDatabase(ConnectionString)
        isNewDatabase = False
        Select Case resultType
            Case BRAROZO.SME.Functions.Functions.DatabaseType.NewDatabase
                isNewDatabase = True
            Case BRAROZO.SME.Functions.Functions.DatabaseType.OldDatabase
                MsgBox("The file you are trying to restore is a Financials datafile." & _
                       Chr(13) & Chr(10) & "You will need to upgrade the datafile first in " & _
                       "order to continue.", MsgBoxStyle.ApplicationModal + MsgBoxStyle.Information, "Old Datafile Selected")
                txtPathFilename.Focus()
                txtPathFilename.SelectAll()
                isNewDatabase = False
            Case Else
                MsgBox("This file cannot be identified as a valid Bookkeeping datafile." & _
                       Chr(13) & Chr(10) & "Please try again with a valid Bookkeeping datafile.", MsgBoxStyle.ApplicationModal + MsgBoxStyle.Critical, "Invalid File")
                isNewDatabase = False
        End Select
        ' Only the NewDatabase case gets here with True, because the other branches have already
        ' told the user why nothing happens.
        If isNewDatabase Then
            Try
                BRAROZO.SME.BackupRestore.Restore.RestoreFile(m_FileToRestore, m_AppEngine)
                MessageBox.Show("File """ & m_FileToRestore & """ successfully restored.", "Restore Completed", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Catch exceptUpgrade As BRAROZO.SME.Financials.CustomExceptions.UpgradeException
                MessageBox.Show(exceptUpgrade.UserFriendlyErrorMessage, "Restore Error", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Catch exceptFileAccess As System.IO.FileNotFoundException
                MessageBox.Show(exceptFileAccess.Message, "Restore Error", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            End Try
        End If
    End Sub
    Private Sub RestoreAfterDisaster_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Expects the help file in the application's startup folder.
        HelpProvider1.HelpNamespace = Application.StartupPath & "\bkhelp.chm"
        ' Only direct children of the form get the keyword. Controls nested inside panels or group
        ' boxes are not visited.
        For Each ctrl As Control In Me.Controls
            HelpProvider1.SetHelpKeyword(ctrl, "restore_damaged_database.htm")
            HelpProvider1.SetHelpNavigator(ctrl, HelpNavigator.Topic)
        Next
    End Sub
    ''' <summary>
    ''' Records dbFile as the last company selected in the General config file. The function returns
    ''' no value.
    ''' </summary>
    Function WriteConfigVals(ByVal dbFile As String)
        Dim conf As New ConfigReaderWriter
        conf.WriteXMLData("LastCompanySelected", "LastSelection", ConfigReaderWriter.ConfigFileType.General, dbFile)
    End Function
End Class
