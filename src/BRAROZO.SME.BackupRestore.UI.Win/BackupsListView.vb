' A Windows Forms user control that lists the stored backup records of the current company and
' lets the user restore one of them. The host must set AppEngine before the control loads, because
' RefreshList does nothing without it. RefreshList runs on Load and whenever the shared
' OnRefreshBackupDetails event fires. It finds the licence company whose stamp matches the
' engine's company GUID, loads that company's backup records and fills one row per record.
' RestoreFile, reached by double-click or by the host, rebuilds a full path from two columns and
' passes it to the restore routine once AllowRestore permits it.
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Financials.CustomExceptions
Imports System.IO
Imports BRAROZO.SME.Financials.Win.WinManager
Imports BRAROZO.SME.Financials.Win.Events


Public Class BackupsListView
    Inherits System.Windows.Forms.UserControl
    ''' <summary>
    ''' Raised on each click in the list, with True when at least one row is selected and False
    ''' otherwise.
    ''' </summary>
    Public Event SelectionMade(ByVal selectionMade As Boolean)

    ''' <summary>
    ''' Set by RestoreFile as the path column text followed by the file name column text.
    ''' </summary>
    Private m_FileToRestore As String
    Private m_AppEngine As appEngine
    Private m_ConnectionString As String
    Private m_MDIParent As Form
    Private m_oForms As finWindowsManager
    Private m_Events As New Events

    ''' <summary>
    ''' False by default, so RestoreFile refuses to restore until the host sets AllowRestore.
    ''' </summary>
    Private m_AllowRestore As Boolean

    ''' <summary>
    ''' Subscribes RefreshBackupDetails to the shared OnRefreshBackupDetails event, so other screens
    ''' can make every such control reload its list.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnRefreshBackupDetails, AddressOf RefreshBackupDetails
    End Sub


    Public Property AppEngine() As appEngine
        Get
            Return m_AppEngine
        End Get
        Set(ByVal Value As appEngine)
            m_AppEngine = Value

            ' Assigning Nothing keeps the previously captured connection string.
            If Not m_AppEngine Is Nothing Then m_ConnectionString = m_AppEngine.ConnectionBroker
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

    Public Property AllowRestore() As Boolean
        Get
            Return m_AllowRestore
        End Get
        Set(ByVal Value As Boolean)
            m_AllowRestore = Value
        End Set
    End Property

    Private Sub BackupsListView_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        RefreshList()
    End Sub

    Public Function RefreshList()
        ' Without an engine the list is left exactly as it was.
        If m_AppEngine Is Nothing Then Exit Function
        Dim lvItem As New ListViewItem
        Dim blnDBFileExists, blnDBFileMovedOverwritten As Boolean
        Dim strDBPath, strFileName As String
        Dim intCompanyID As Integer
        Dim BackupDetailsList As New BRAROZO.SME.Licensing.BackupDetailsList
        Dim BackupDetail As BRAROZO.SME.Licensing.BackupDetails
        Dim Company As New BRAROZO.SME.Licensing.Company
        Dim Companies As New BRAROZO.SME.Licensing.Companies
        Dim licenceCompany As New BRAROZO.SME.Licensing.Company
        Dim lvSubItem As New ListViewItem.ListViewSubItem
        Dim lngFileSize As Integer
        Dim lngDBID As Integer
        Dim blnFileMoved As Boolean
        Dim connectionString As String
        Dim strFilePath As String

        'Clear ListView
        If lvPrevBackups.Items.Count > 0 Then lvPrevBackups.Items.Clear()

        If lvPrevBackups.Items.Count > 0 Then lvPrevBackups.Items.Clear()

        connectionString = m_AppEngine.Licence.ConnectionString

        Companies.ConnectionString = connectionString
        Companies.LicenceID = m_AppEngine.Licence.LicenceID
        Companies.GuidHash = m_AppEngine.CompanyGuid
        ' Only the first company whose CompanyStamp equals the engine's GUID is used; if none
        ' matches, licenceCompany stays the freshly created Company object.
        Companies.Populate(m_AppEngine.Licence.LicenceID)
        For Each Company In Companies
            If Company.CompanyStamp = m_AppEngine.CompanyGuid Then
                licenceCompany = Company
                Exit For
            End If
        Next

        intCompanyID = licenceCompany.CompanyID
        BackupDetailsList.Populate(connectionString, intCompanyID)
        ' Serves only as the inner loop variable below; its starting value is never read.
        Dim selectedComBackupDetail As BRAROZO.SME.Licensing.BackupDetails = BackupDetail

        ' Each backup record becomes one row; the flags are reset at the start of each pass so
        ' nothing carries over from the previous record.
        For Each BackupDetail In BackupDetailsList

            blnDBFileExists = True
            blnFileMoved = False
            lngDBID = 0
            lngFileSize = 0
            blnDBFileMovedOverwritten = False
            blnFileMoved = False
            If File.Exists(BackupDetail.FilePath) Then
                Dim File As New FileInfo(BackupDetail.FilePath)
                lngFileSize = File.Length

                strFilePath = BackupDetail.FilePath
                ' lngDBID ends as the BackupID of the last record with the same path. For example,
                ' records with IDs 5 and 9 that both point to C:\B\x.bak give 9 for both, so row 5
                ' is flagged and row 9 is not.
                For Each selectedComBackupDetail In BackupDetailsList
                    If strFilePath = selectedComBackupDetail.FilePath Then
                        lngDBID = selectedComBackupDetail.BackupID
                    End If
                Next
                If BackupDetail.BackupID <> lngDBID Then
                    blnFileMoved = True
                End If
            Else
                ' A missing file keeps a size of 0 and is marked "Moved" below.
                blnDBFileExists = False
            End If

            ' The row text is the creation date, and Tag keeps the whole record for later use.
            lvItem = lvPrevBackups.Items.Add(BackupDetail.CreationDate)
            lvItem.Tag = BackupDetail

            'company
            lvSubItem = New ListViewItem.ListViewSubItem
            lvSubItem.Text = BackupDetail.CompanyName
            lvItem.SubItems.Add(lvSubItem)
            lvSubItem = Nothing

            'find path
            strDBPath = BackupDetail.FilePath.Substring(0, BackupDetail.FilePath.LastIndexOf("\") + 1)

            'find filename
            If BackupDetail.FilePath.LastIndexOf("\") <> -1 Then
                strFileName = BackupDetail.FilePath.Substring(BackupDetail.FilePath.LastIndexOf("\") + 1)
            Else
                strFileName = BackupDetail.FilePath
            End If

            'Add path
            lvSubItem = New ListViewItem.ListViewSubItem
            lvSubItem.Text = strDBPath
            lvItem.SubItems.Add(lvSubItem)
            lvSubItem = Nothing

            'Add filename
            lvSubItem = New ListViewItem.ListViewSubItem
            lvSubItem.Text = strFileName
            lvItem.SubItems.Add(lvSubItem)
            lvSubItem = Nothing

            'add size
            lvSubItem = New ListViewItem.ListViewSubItem
            ' Bytes divided by 1024 as a Double, so 1536 bytes shows as "1.5".
            lvSubItem.Text = lngFileSize / 1024
            lvItem.SubItems.Add(lvSubItem)
            lvSubItem = Nothing

            ' The sixth column is added only for flagged rows, and those rows are drawn in red.
            If Not blnDBFileExists Or blnFileMoved Then
                lvSubItem = New ListViewItem.ListViewSubItem
                ' A missing file reads "Moved"; an existing file shared with a later record reads
                ' "Overwritten".
                lvSubItem.Text = IIf(blnDBFileExists = False, "Moved", "Overwritten")
                lvItem.SubItems.Add(lvSubItem)
                lvItem.ForeColor = Color.Red
                lvSubItem = Nothing
            End If
        Next
    End Function

    Private Sub lvPrevBackups_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvPrevBackups.DoubleClick
        RestoreFile()
    End Sub

    Public Function RestoreFile()
        If m_AllowRestore Then
            If lvPrevBackups.SelectedItems.Count > 0 Then
                Dim lvItem As ListViewItem = lvPrevBackups.SelectedItems(0)
                Dim subItem As ListViewItem.ListViewSubItem

                ' Column 2 holds the directory with its trailing backslash and column 3 the file
                ' name, so joining them gives the original FilePath.
                subItem = lvItem.SubItems(2)
                m_FileToRestore = subItem.Text

                subItem = lvItem.SubItems(3)
                m_FileToRestore = m_FileToRestore & subItem.Text

                If MessageBox.Show("Restore datafile '" & m_FileToRestore & "'?", "Restore Datafile", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    'Do restore on this file
                    Dim restoreObject As Restore = Nothing
                    Dim backupObject As Backup = Nothing

                    If m_AppEngine Is Nothing Then
                        MsgBox("Restore operation failed. Please restart Bookkeeping and try again.", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Restore Failed!")
                    Else
                        Try
                            ' Only UpgradeException and FileNotFoundException are reported here;
                            ' any other exception passes to the caller.
                            BRAROZO.SME.BackupRestore.Restore.RestoreFile(m_FileToRestore, m_AppEngine)
                            MessageBox.Show("File """ & m_FileToRestore & """ successfully restored.", "Restore Completed", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                        Catch ex As UpgradeException
                            MessageBox.Show(ex.UserFriendlyErrorMessage, "Restore Error", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                        Catch ex As FileNotFoundException
                            MessageBox.Show(ex.Message, "Restore Error", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                        End Try
                    End If

                End If
            End If
        Else
            MsgBox("Restorations are not allowed from the backup screen", MsgBoxStyle.Critical, "Not allowed")
        End If
        ' The hosting form closes when its title is "Restore Database", whether the restore ran,
        ' was declined, was refused or had no selection.
        If Not Me.ParentForm Is Nothing Then
            If Me.ParentForm.Text = "Restore Database" Then Me.ParentForm.Close()
        End If
    End Function

    ''' <summary>
    ''' Handler for the shared refresh event; it simply reloads the list.
    ''' </summary>
    Public Sub RefreshBackupDetails()
        RefreshList()
    End Sub

    Private Sub lvPrevBackups_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvPrevBackups.Resize
        Dim lngControlWidth As Integer = lvPrevBackups.Width
        ' The six shares add up to 100 percent. A width of 1000 gives columns of 120, 150, 380,
        ' 100, 100 and 150 pixels.
        lvPrevBackups.Columns(0).Width = lngControlWidth * 12 / 100
        lvPrevBackups.Columns(1).Width = lngControlWidth * 15 / 100
        lvPrevBackups.Columns(2).Width = lngControlWidth * 38 / 100
        lvPrevBackups.Columns(3).Width = lngControlWidth * 10 / 100
        lvPrevBackups.Columns(4).Width = lngControlWidth * 10 / 100
        lvPrevBackups.Columns(5).Width = lngControlWidth * 15 / 100
    End Sub

    Private Sub lvPrevBackups_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvPrevBackups.Click
        ' The selection state is reported after the click has been processed, so a click on empty
        ' space can report False.
        If lvPrevBackups.SelectedItems.Count > 0 Then
            RaiseEvent SelectionMade(True)
        Else
            RaiseEvent SelectionMade(False)
        End If

    End Sub
End Class
