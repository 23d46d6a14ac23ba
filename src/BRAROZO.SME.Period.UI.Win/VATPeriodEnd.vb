' Provides the VAT period end screen, where the user picks a period end date and a draft or final
' run and the engine performs it. A final run needs confirmation and offers a modal backup first,
' while a draft runs straight away. After a run completes, the print button opens detailed, VAT
' 100 and VAT 101 reports for the same date and draft setting through the windows manager. The
' engine passed to the constructor is shared by every step and is stored before Initialize_Btns
' runs, since that reads its current company.
Imports BRAROZO.SME.Contact
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Financials.Win.WinManager
Imports BRAROZO.SME.Financials.Win.Events
Imports Infragistics.Win.UltraWinToolbars
Imports Infragistics.Win.UltraWinGrid
Imports BRAROZO.SME.Reports.UI.Win
Imports BRAROZO.SME.BackupRestore.UI.Win
Imports BRAROZO.Core.DataAccess


Public Class VATPeriodEnd

    Private m_ConnectionString As String
    ''' <summary>
    ''' Set from the constructor and read by every handler; the period end and all report data go
    ''' through it.
    ''' </summary>
    Private m_AppIfin As appEngine
    Private m_Toolbar As Infragistics.Win.UltraWinToolbars.UltraToolbar
    Private m_ToolbarManager As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager
    Private m_oForms As finWindowsManager


    ' The Financer to summarise.
    Public Property AppEngine() As appEngine
        Get
            Return (m_AppIfin)
        End Get
        Set(ByVal Value As appEngine)
            m_AppIfin = Value
        End Set
    End Property

    ''' <summary>
    ''' Used to open each report in its own window and handed to the backup control.
    ''' </summary>
    Public Property WindowsManager() As finWindowsManager
        Get
            Return (m_oForms)
        End Get
        Set(ByVal value As finWindowsManager)
            m_oForms = value
        End Set
    End Property

    ' The ConnectionString for the database.
    Public Property ConnectString() As String
        Get
            Return (m_ConnectionString)
        End Get
        Set(ByVal Value As String)
            m_ConnectionString = Value
        End Set
    End Property

    ' The acounting toolbar used to hold the Account schedule buttons
    Public Property Toolbar() As UltraToolbar
        Get
            Return (m_Toolbar)
        End Get

        Set(ByVal Value As UltraToolbar)
            m_Toolbar = Value
        End Set
    End Property

    ' The toolbar manager used to manage the toolbars on the form
    Public Property ToolbarManager() As UltraToolbarsManager
        Get
            Return (m_ToolbarManager)
        End Get

        Set(ByVal Value As UltraToolbarsManager)
            m_ToolbarManager = Value
        End Set
    End Property

    Public Sub New(ByVal appFinancials As appEngine)
        AppEngine = appFinancials
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        Initialize_Btns()
    End Sub

    ''' <summary>
    ''' The OK button stays enabled only while the current company is in Viewing mode; any other
    ''' mode disables it, so no period end can start from this screen.
    ''' </summary>
    Private Sub Initialize_Btns()
        If m_AppIfin.CurrentCompany.CurrentMode <> EditingMode.Viewing Then
            btnOK.Enabled = False
        End If
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim tblops As New TableOperations
        Dim msgresult As DialogResult
        Dim oBackupShell As BackupShell
        Dim bOK As Boolean
        ' Starts True so a draft run proceeds without prompts; only the final-run path can clear
        ' it, which is why the abort message below names the final period end.
        bOK = True
        If optFinal.Checked Then
            msgresult = MsgBox("Are you sure you want to perform a final VAT period end?", MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo, "Perform Final VAT Period End")
            If msgresult = Windows.Forms.DialogResult.Yes Then
                msgresult = MsgBox("It is recommended that you back up your database before performing a final VAT period end." + vbCrLf + _
                                    "Would you like to perform a backup now?", MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo, "Perform Backup")

                If msgresult = Windows.Forms.DialogResult.Yes Then

                    Dim uBackup As Backup
                    uBackup = New Backup
                    uBackup.AppEngine = m_AppIfin
                    uBackup.pMDIParent = Me.ParentForm
                    uBackup.WindowsManager = m_oForms


                    uBackup.CloseAfterUse = True
                    uBackup.BringBackToFocus = Me.ParentForm
                    ' The shell's own Backup1 control is the one configured and shown, modally
                    ' over the MDI parent, so the period end waits until the backup window closes.
                    oBackupShell = New BackupShell
                    oBackupShell.Backup1.AppEngine = m_AppIfin
                    oBackupShell.Backup1.pMDIParent = Me.ParentForm
                    oBackupShell.Backup1.WindowsManager = m_oForms
                    oBackupShell.Backup1.CloseAfterUse = True
                    oBackupShell.Backup1.BringBackToFocus = Me.ParentForm
                    oBackupShell.StartPosition = FormStartPosition.WindowsDefaultLocation
                    oBackupShell.ShowDialog(Me.ParentForm.MdiParent)
                    ' Any result other than OK counts as an unfinished backup, and the user must
                    ' answer Yes again to go on.
                    If oBackupShell.Backup1.DialogResult <> Windows.Forms.DialogResult.OK Then
                        If MsgBox("Backup was not successful, do you still wish to perform a period end?", MsgBoxStyle.YesNo, "Backup not completed") <> MsgBoxResult.Yes Then
                            bOK = False
                        End If
                    End If
                    oBackupShell.Dispose()
                End If
            Else
                bOK = False
            End If
        End If
        If bOK Then
            ' The draft table is dropped before every run, draft or final, so results from an
            ' earlier draft never mix with the new one.
            TableOperations.DropTable(m_AppIfin.ConnectionBroker(), "tblVATDraft")
            m_AppIfin.VATPeriodEnd(DateType.FromObject(dteVATPE.Value), optDraft.Checked)

            If optDraft.Checked Then
                MsgBox("Draft VAT Period End Complete", MsgBoxStyle.OKOnly, "Draft VAT Period End")
            Else
                MsgBox("Final VAT Period End Complete", MsgBoxStyle.OKOnly, "Final VAT Period End")
            End If
            ' Printing becomes possible only after a run in this session, because Load disables
            ' the button.
            btnPrint.Enabled = True
        Else
            MsgBox("Performing the final VAT period end has been aborted", MsgBoxStyle.Exclamation, "Perform VAT Period End")
        End If
    End Sub

    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        Dim rReport As ReportViewerControl
        Dim oVat100 As VAT100Report
        Dim oVat101 As VAT101Report
        Dim oDetVatrep As DetailedVATReport
        ' All three reports are built from the same period date, run date, company name, draft
        ' flag and connection, so they describe the same period end.
        oDetVatrep = New DetailedVATReport(DateType.FromObject(dteVATPE.Value), m_AppIfin.RunDate, m_AppIfin.CurrentCompany.Name, optDraft.Checked, m_AppIfin.ConnectionBroker)
        oVat100 = New VAT100Report(DateType.FromObject(dteVATPE.Value), m_AppIfin.RunDate, m_AppIfin.CurrentCompany.Name, optDraft.Checked, m_AppIfin.ConnectionBroker)
        oVat101 = New VAT101Report(DateType.FromObject(dteVATPE.Value), m_AppIfin.RunDate, m_AppIfin.CurrentCompany.Name, optDraft.Checked, m_AppIfin.ConnectionBroker)

        If oDetVatrep.HasData Then
            rReport = New ReportViewerControl(oDetVatrep.Report)
            m_oForms.CreateForm(rReport, "Generic", "Detailed VAT Report", GenericForm.genTabs.Introduction, GenericForm.genTabs.AllTabs, "NO GUID", BRAROZO.SME.DuplicateFormTypes.None)
        End If
        If oVat100.HasData Then
            rReport = New ReportViewerControl(oVat100.Report)
            m_oForms.CreateForm(rReport, "Generic", "VAT 100 Report", GenericForm.genTabs.Introduction, GenericForm.genTabs.AllTabs, "NO GUID", BRAROZO.SME.DuplicateFormTypes.None)
        End If
        If oVat101.HasData Then
            rReport = New ReportViewerControl(oVat101.Report)
            m_oForms.CreateForm(rReport, "Generic", "VAT 101 Report", GenericForm.genTabs.Introduction, GenericForm.genTabs.AllTabs, "NO GUID", BRAROZO.SME.DuplicateFormTypes.None)
        End If
        ' The notice appears only when none of the three reports has data; otherwise just the
        ' reports with data were opened above.
        If Not oVat101.HasData And Not oVat100.HasData And Not oDetVatrep.HasData Then
            MsgBox("No VAT Transactions to report.", MsgBoxStyle.OKOnly + MsgBoxStyle.Information)
        End If
    End Sub

    Private Sub VATPeriodEnd_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim c As Control
        Me.HelpProvider1.HelpNamespace = Application.StartupPath + "\bkhelp.chm"
        ' Only direct child controls are visited, so controls inside containers are not given the
        ' help keyword here.
        For Each c In Me.Controls
            Me.HelpProvider1.SetHelpKeyword(c, "vat_period_end.htm")
            Me.HelpProvider1.SetHelpNavigator(c, System.Windows.Forms.HelpNavigator.Topic)
        Next
        ' Defaults the period end date to the engine's run date.
        dteVATPE.Value = AppEngine.RunDate
        btnPrint.Enabled = False
    End Sub

    Private Sub dteVATPE_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles dteVATPE.Enter
        ' Selecting the whole value on entry lets typed input replace the date rather than insert
        ' into it.
        dteVATPE.SelectAll()
    End Sub
End Class
