' Lets the user permanently delete every transaction in the database, and offers a backup first.
' The host must set AppEngine, which also supplies the connection string, plus WindowsManager and
' ExplorerBarGroups before the buttons are used. On a confirmed erase, PrepareForDestruction
' closes the generic windows and the overview forms held in the explorer bar groups. Only then are
' the transactions erased, the hosting form closed and an application refresh raised through the
' shared events object.
Imports System.Windows.Forms
Imports System.Drawing

Public Class EraseDatabase
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Set only by the AppEngine setter; it stays Nothing until a non-null engine is assigned.
    ''' </summary>
    Private m_connectionString As String
    ''' <summary>
    ''' The post-erase refresh notification goes out through this object's FireRefreshApplication.
    ''' </summary>
    Private WithEvents m_Events As BRAROZO.SME.Financials.Win.Events.Events = New BRAROZO.SME.Financials.Win.Events.Events
    Private m_AppEngine As BRAROZO.SME.Financials.BusinessLogic.appEngine
    Private m_oForms As BRAROZO.SME.Financials.Win.WinManager.finWindowsManager
    ''' <summary>
    ''' Groups whose Tag may hold an open Overview form; PrepareForDestruction closes and clears
    ''' these.
    ''' </summary>
    Private m_Groups As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroupsCollection
    Public Event RefreshApplication()
#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region

    Public Property AppEngine() As BRAROZO.SME.Financials.BusinessLogic.appEngine
        Get
            Return m_AppEngine
        End Get
        Set(ByVal Value As BRAROZO.SME.Financials.BusinessLogic.appEngine)
            m_AppEngine = Value
            ' Assigning Nothing leaves the previously derived connection string in place.
            If Not m_AppEngine Is Nothing Then
                m_connectionString = m_AppEngine.ConnectionBroker
            End If
        End Set
    End Property
    Public Property WindowsManager() As BRAROZO.SME.Financials.Win.WinManager.finWindowsManager
        Get
            Return m_oForms
        End Get
        Set(ByVal Value As BRAROZO.SME.Financials.Win.WinManager.finWindowsManager)
            m_oForms = Value
        End Set
    End Property
    Public Property ExplorerBarGroups() As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroupsCollection
        Get
            Return m_Groups
        End Get
        Set(ByVal Value As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroupsCollection)
            m_Groups = Value
        End Set
    End Property

    Private Sub btnEraseDatabase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEraseDatabase.Click

        '1.  Warn and confirm the user wishes to perform this operation.
        '2.  Close all open forms.
        Dim oEraseTran As BRAROZO.Core.DataAccess.EraseTransactions = New BRAROZO.Core.DataAccess.EraseTransactions
        Dim msgresult As MsgBoxResult
        msgresult = MsgBox("Are you sure you want to delete all transactions from your database?" _
        & ControlChars.NewLine + "If you select 'Yes', all transactions will be permanently deleted.", MsgBoxStyle.Critical + MsgBoxStyle.YesNo, "Delete All Transactions?")
        ' Only a Yes answer continues; No returns with nothing closed or erased.
        If msgresult = vbYes Then
            ' Open windows are closed before the erase, so no generic or overview form is still
            ' open when the transactions are removed.
            Call PrepareForDestruction()
            oEraseTran.EraseDatabaseTransactions(m_connectionString)
            ' ParentForm is Nothing when the control is not hosted in a form, so the close is
            ' skipped.
            If Not Me.ParentForm Is Nothing Then
                Me.ParentForm.Close()
            End If
            m_Events.FireRefreshApplication(False)
        End If

    End Sub

    Private Sub EraseDatabase_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim MyControl As Control
        ' The help file is looked up in the application's startup folder.
        HelpProvider1.HelpNamespace = Application.StartupPath & "\bkhelp.chm"
        ' Me.Controls gives only direct children, so nested controls get no help keyword here.
        For Each MyControl In Me.Controls
            HelpProvider1.SetHelpKeyword(MyControl, "erase_database_transactions.htm")
            HelpProvider1.SetHelpNavigator(MyControl, HelpNavigator.Topic)
        Next
        If m_AppEngine Is Nothing Then Exit Sub

    End Sub

    Private Sub PrepareForDestruction()
        Dim Ov As BRAROZO.SME.Financials.Win.WinManager.Overview = New BRAROZO.SME.Financials.Win.WinManager.Overview
        Dim group As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup
        'close all generic forms
        If Not m_oForms Is Nothing Then
            m_oForms.CloseAllGenericForms()
        End If
        'close all overview forms
        If Not m_Groups Is Nothing Then
            For Each group In m_Groups
                ' Groups with no Tag are skipped. Clearing the Tag afterwards means a later call
                ' will not try to close the same form again.
                If Not group.Tag Is Nothing Then
                    Ov = CType(group.Tag, BRAROZO.SME.Financials.Win.WinManager.Overview)
                    Ov.Close()
                    group.Tag = Nothing
                End If
            Next
        End If
    End Sub

    Private Sub btnBackupDB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBackupDB.Click
        Dim f As BRAROZO.SME.BackupRestore.UI.Win.Backup = _
            New BRAROZO.SME.BackupRestore.UI.Win.Backup
        f.AppEngine = m_AppEngine
        f.pMDIParent = Me.ParentForm
        f.WindowsManager = m_oForms
        f.CloseAfterUse = True
        f.BringBackToFocus = Me.ParentForm
        ' Requires ParentForm and m_oForms to be set. The line below dereferences the windows
        ' manager without a null check.
        Me.ParentForm.Hide()
        m_oForms.CreateForm(f, "Generic", "Backup Database", BRAROZO.SME.Financials.Win.WinManager.GenericForm.genTabs.Introduction, BRAROZO.SME.Financials.Win.WinManager.GenericForm.genTabs.ShowAllTabs, "NO GUID", DuplicateFormTypes.AllowDuplicates)
    End Sub
End Class
