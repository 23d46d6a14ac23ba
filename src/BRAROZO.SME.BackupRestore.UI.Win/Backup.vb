' Backs up the current company database to a .FBF file from a user control. The host sets
' AppEngine, WindowsManager and pMDIParent, and optionally CloseAfterUse and BringBackToFocus,
' before the control loads. Load reads the last selected database from the user config, points the
' embedded backups list at the same engine, and proposes a destination in a Backup folder beside
' the database. The Backup button fixes the extension, checks the folder and free space, confirms
' any overwrite, and calls PerformBackup. Company details come from GetCurrentCompany, which
' caches its result in m_LicencedCompany.
Imports System.IO
Imports BRAROZO.SME.Financials.Win.WinManager
Imports BRAROZO.SME.Licensing
Imports BRAROZO.SME.Contact
Imports BRAROZO.SME.Functions
Imports System.Windows.Forms
Imports System.Management
Public Class Backup
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Supplies the licence connection string, company guid and company name; Load skips all setup
    ''' while it is Nothing, and the Backup click reads it directly, so the host must set it first.
    ''' </summary>
    Private m_AppEngine As Financials.BusinessLogic.appEngine
    ''' <summary>
    ''' Company database connection string, copied from ConnectionBroker in the AppEngine setter and
    ''' passed to PerformBackup after the licence connection string.
    ''' </summary>
    Private m_ConnectionString As String
    Private m_MDIParent As Form
    Private m_oForms As finWindowsManager
    ''' <summary>
    ''' Filled by GetCurrentCompany during Load so the Backup click reuses it instead of querying
    ''' the companies again; holds an empty Company when no stamp matched.
    ''' </summary>
    Private m_LicencedCompany As Company
    ''' <summary>
    ''' When True, a successful backup closes ParentForm and reshows m_BringBackToFocus, so that
    ''' form must also be set.
    ''' </summary>
    Private m_CloseAfterUse As Boolean
    Private m_BringBackToFocus As System.Windows.Forms.Form
    ''' <summary>
    ''' Result for the host: Load sets Cancel, and only the two successful backup paths set OK.
    ''' </summary>
    Private m_DialogResult As System.Windows.Forms.DialogResult

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        m_CloseAfterUse = False

    End Sub

    Public Property AppEngine() As Financials.BusinessLogic.appEngine
        Get
            Return m_AppEngine
        End Get
        Set(ByVal Value As Financials.BusinessLogic.appEngine)
            m_AppEngine = Value
            ' Setting Nothing leaves the earlier connection string in place.
            If Not (m_AppEngine Is Nothing) Then
                m_ConnectionString = m_AppEngine.ConnectionBroker
            End If
        End Set
    End Property

    Public Property pMDIParent() As Form
        Get
            Return m_MDIParent
        End Get
        Set(ByVal Value As Form)
            m_MDIParent = Value
        End Set
    End Property

    Public Property WindowsManager() As finWindowsManager
        Get
            Return m_oForms
        End Get
        Set(ByVal Value As finWindowsManager)
            m_oForms = Value
        End Set
    End Property

    Public Property CloseAfterUse() As Boolean
        Get
            CloseAfterUse = m_CloseAfterUse
        End Get
        Set(ByVal Value As Boolean)
            m_CloseAfterUse = Value
        End Set
    End Property

    Public Property BringBackToFocus() As Form
        Get
            BringBackToFocus = m_BringBackToFocus
        End Get
        Set(ByVal Value As Form)
            m_BringBackToFocus = Value
        End Set
    End Property

    Public Property DialogResult() As Windows.Forms.DialogResult
        Get
            Return m_DialogResult
        End Get
        Set(ByVal Value As Windows.Forms.DialogResult)
            m_DialogResult = Value
        End Set
    End Property

#End Region


    ''' <summary>
    ''' Seeds a save dialog with the current destination; the dialog result is not checked, so a
    ''' cancelled dialog writes the seeded name back unchanged.
    ''' </summary>
    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click

        Dim dialog As New SaveFileDialog
        Dim backup As New BRAROZO.SME.BackupRestore.Backup
        Dim oFunctions As New BRAROZO.SME.Functions.Functions
        Dim currFilename As String
        dialog.CheckPathExists = True
        dialog.DefaultExt = ".FBF"
        currFilename = Me.txtDestination.Text
        dialog.ValidateNames = True
        Try
            dialog.FileName = currFilename
            dialog.Filter = "Bookkeeping Backup File (*.FBF)|*.FBF|All files (*.*)|*.*"
            dialog.ShowDialog()
            Me.txtDestination.Text = dialog.FileName
        Catch ex As System.ArgumentException
            MsgBox("The filename you have entered is not valid. Please enter a valid filename.", MsgBoxStyle.Exclamation, "Invalid Filename")
            txtDestination.Focus()
        End Try

    End Sub


    ''' <summary>
    ''' The order is: resolve the company, add the extension, reject bad characters, check the
    ''' folder, then check overwrite and free space before backing up.
    ''' </summary>
    Private Sub btnBackup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBackup.Click
        Dim backup As New BRAROZO.SME.BackupRestore.Backup
        Dim backupDets As New BackupDetails
        Dim currCompany As New Company
        If m_LicencedCompany Is Nothing Then
            currCompany = Me.GetCurrentCompany
        Else
            currCompany = m_LicencedCompany
        End If
        Dim justFilename As String
        ' Keeps only the part after the last backslash, e.g. "C:\Backups\Acme" gives "Acme".
        If txtDestination.Text.LastIndexOf("\") <> -1 Then
            justFilename = txtDestination.Text.Substring(txtDestination.Text.LastIndexOf("\") + 1)
        Else
            justFilename = txtDestination.Text
        End If
        ' Compares the last four characters case-insensitively, so "acme.fbf" is kept while "Acme"
        ' becomes "Acme.FBF"; names under four characters always get the suffix. Only the text box
        ' changes, not justFilename.
        If justFilename.Length >= 4 Then
            If StrComp(justFilename.Substring(justFilename.Length - 4), ".FBF", CompareMethod.Text) <> 0 Then
                txtDestination.Text &= ".FBF"
            End If
        Else
            txtDestination.Text &= ".FBF"
        End If
        ' The doubled quote is one literal quote inside the character list, so any of / \ : * ? "
        ' < > in the name stops the backup.
        If justFilename Like "*[/\:*?""<>]*" Then
            MsgBox("The filename you have entered is not valid. Please enter a valid filename.", MsgBoxStyle.Exclamation, "Invalid Filename")
            txtDestination.Focus()
            Exit Sub
        End If
        backupDets.CompanyID = currCompany.CompanyID
        backupDets.CompanyName = currCompany.CompanyName
        backupDets.CreationDate = System.DateTime.Now
        backupDets.DiskNumber = ""
        backupDets.Version = currCompany.Version
        backupDets.FilePath = txtDestination.Text
        Dim configRW As New ConfigReaderWriter
        Dim pathName As String
        Dim fileSize As Long
        Dim freeDiskSpace As String

        ' The folder checked is whatever ConfigReaderWriter.GetPath returns for the destination.
        pathName = configRW.GetPath(txtDestination.Text)

        If Directory.Exists(pathName) = False Then
            MsgBox("The path you have specified does not exist. Please enter path where you would like to backup your database.", MsgBoxStyle.Exclamation, "Invalid Path")
            txtDestination.Focus()
            txtDestination.SelectAll()
        Else
            ' The database file size is the space estimate, e.g. a 50 MB database needs more than
            ' 50 MB free on the destination drive.
            Dim objFileInfo As New System.IO.FileInfo(txtCurrentDatabase.Text)

            freeDiskSpace = GetFreeDiskSpace(txtDestination.Text)
            fileSize = objFileInfo.Length

            ' Overwriting goes ahead only on Yes; on No the destination is selected for editing
            ' and nothing is written.
            If File.Exists(Me.txtDestination.Text) Then
                If MsgBox("This backup file already exists. It is recommended that you use a different filename" & vbCrLf & "or copy the database to a different location." & vbCrLf & vbCrLf & "Do you want to continue and overwrite the existing backup?", MsgBoxStyle.YesNo Or MsgBoxStyle.Critical, "File Already Exists") = MsgBoxResult.Yes Then

                    ' Or evaluates both sides, which is safe here because "-1" converts to -1. A
                    ' "-1" means the free-space lookup failed and already warned the user to check
                    ' the space before continuing, so the backup goes ahead.
                    If freeDiskSpace = "-1" Or Convert.ToInt64(freeDiskSpace) > fileSize Then
                        backup.PerformBackup(m_AppEngine.Licence.ConnectionString, m_ConnectionString, txtDestination.Text, backupDets)
                        DialogResult() = Windows.Forms.DialogResult.OK

                        ' The parent form is closed before the earlier form is reshown and brought
                        ' forward.
                        If Me.m_CloseAfterUse Then
                            Me.ParentForm.Close()
                            Me.m_BringBackToFocus.Show()
                            Me.m_BringBackToFocus.Focus()
                            Me.m_BringBackToFocus.BringToFront()
                        End If

                    Else
                        MsgBox("The Destination does not have enough free disk space for your backup", MsgBoxStyle.Information, "BRAROZO Bookkeeping")
                    End If

                Else
                    txtDestination.Focus()
                    txtDestination.SelectAll()
                End If
            Else
                ' Unlike the overwrite path, this path also shows a completion message before
                ' closing.
                If (freeDiskSpace = "-1" Or Convert.ToInt64(freeDiskSpace) > fileSize) Then
                    backup.PerformBackup(m_AppEngine.Licence.ConnectionString, m_ConnectionString, txtDestination.Text, backupDets)
                    DialogResult() = Windows.Forms.DialogResult.OK

                    MsgBox("Backup complete.", MsgBoxStyle.Information, "BRAROZO Bookkeeping")
                    If Me.m_CloseAfterUse Then
                        Me.ParentForm.Close()
                        Me.m_BringBackToFocus.Show()
                        Me.m_BringBackToFocus.Focus()
                        Me.m_BringBackToFocus.BringToFront()
                    End If

                Else
                    MsgBox("The Destination does not have enough free disk space for your backup", MsgBoxStyle.Information, "BRAROZO Bookkeeping")
                End If

            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns the free byte count as text so that "-1" can signal failure to the caller.
    ''' </summary>
    Private Function GetFreeDiskSpace(ByVal FileName As String) As String
        Dim strFreeSpace As String
        Dim root As String
        Try

            ' The drive root of the path, e.g. "C:\Backups\Acme.FBF" gives "C:\" ("/" on Linux).
            ' Any failure is caught below and reported as "-1".
            root = System.IO.Path.GetPathRoot(FileName) 'get a drive letter

            ' The free space is a byte count, so it compares directly with the database file length
            ' in the caller.
            strFreeSpace = New DriveInfo(root).AvailableFreeSpace.ToString()

            Return strFreeSpace
        Catch ex As Exception
            MsgBox("Unable to find Free Memory on Disk" & vbCrLf & "Please check there is enough room before continuing", MsgBoxStyle.OkOnly, Application.ProductName)
            Return "-1"
        End Try

    End Function


    Private Sub txtDestination_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDestination.Enter
        Me.txtDestination.SelectAll()
    End Sub

    ''' <summary>
    ''' Sets up the control only when an engine is present; otherwise every field stays empty.
    ''' </summary>
    Private Sub Backup_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.HelpProvider1.HelpNamespace = Application.StartupPath & "\bkhelp.chm"
        Dim saveFile As String
        Dim oFunction As New BRAROZO.SME.Functions.Functions
        ' Cancel is the default, so closing without a backup reports Cancel to the host.
        DialogResult = System.Windows.Forms.DialogResult.Cancel
        If Not (m_AppEngine Is Nothing) Then
            Dim currCompany As Company = GetCurrentCompany()
            ' The list shares this control's engine, window manager and MDI parent, and restore is
            ' turned off because this screen only backs up.
            If Not (Me.BackupsListView1 Is Nothing) Then

                BackupsListView1.AppEngine = Me.m_AppEngine
                BackupsListView1.AllowRestore = False
                BackupsListView1.WindowsManager = Me.m_oForms
                BackupsListView1.pMDIParent = Me.m_MDIParent
                BackupsListView1.RefreshList()
            End If
            Dim databasePath As String
            Dim configRW As New ConfigReaderWriter
            Dim dbName As String
            ' Full path of the last company database the user selected, stored in the user config
            ' file.
            dbName = configRW.ReadXMLData("LastCompanySelected", "LastSelection", ConfigReaderWriter.ConfigFileType.User)
            Me.txtCurrentDatabase.Text = dbName

            Me.txtCompanyName.Text = Me.AppEngine.CurrentCompany.Name

            Me.txtDestination.Text = dbName.Substring(0, dbName.LastIndexOf("."))
            databasePath = BRAROZO.SME.Functions.Functions.GetPath(dbName)
            saveFile = oFunction.GetFilename(dbName)
            ' Drops the extension, e.g. "Acme.mdf" becomes "Acme".
            saveFile = saveFile.Substring(0, saveFile.LastIndexOf("."))
            ' Appended directly to the database folder, e.g. if GetPath returns "C:\Data\" the
            ' folder is "C:\Data\Backup"; it is created if missing so the default destination
            ' exists.
            databasePath &= "Backup"
            If Not (System.IO.Directory.Exists(databasePath)) Then
                System.IO.Directory.CreateDirectory(databasePath)
            End If
            ' Replaces the earlier value with the default target, e.g. "C:\Data\Backup\Acme.FBF".
            Me.txtDestination.Text = databasePath & "\" & saveFile & ".FBF"
        End If
    End Sub

    ''' <summary>
    ''' Loads every company under the licence and returns the first whose CompanyStamp equals the
    ''' engine's CompanyGuid. If none matches, it returns a new empty Company. Either way the result
    ''' is cached in m_LicencedCompany.
    ''' </summary>
    Private Function GetCurrentCompany() As Company
        Dim theCompany As New Company
        Dim iCompanies As New Companies
        Dim returnCompany As New Company

        iCompanies.ConnectionString = m_AppEngine.Licence.ConnectionString
        iCompanies.LicenceID = m_AppEngine.Licence.LicenceID
        iCompanies.GuidHash = m_AppEngine.CompanyGuid
        iCompanies.Populate(m_AppEngine.Licence.LicenceID)
        For Each theCompany In iCompanies
            If theCompany.CompanyStamp = m_AppEngine.CompanyGuid Then
                returnCompany = theCompany
                Exit For
            End If
        Next
        m_LicencedCompany = returnCompany
        Return returnCompany
    End Function


End Class
