Imports BRAROZO.SME
Imports BRAROZO.SME.Contact
Imports BRAROZO.SME.Period
Imports BRAROZO.SME.Period.YearEndReports
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Financials.Win.WinManager
Imports BRAROZO.SME.Financials.Win.Events
Imports BRAROZO.SME.Reports.UI.Win
Imports BRAROZO.SME.BackupRestore.UI.Win
Imports BRAROZO.Core.DataAccess


''' <summary>
''' Screen that runs a draft or final nominal year end for the year end period: the closing
''' adjustments entered on its tabs are posted first, then the engine's year end journals, and the
''' year end reports are offered afterwards.
''' </summary>
Public Class NominalYearEnd

    Private m_ConnectionString As String
    Private m_AppIfin As appEngine
    Private m_oForms As finWindowsManager
    Private m_YearEndPeriod As cPeriod
    ''' <summary>
    ''' One closing adjustments grid for each adjustment type, in the order of the tabs.
    ''' </summary>
    Private m_Adjustments As New ArrayList
    Private WithEvents m_Events As New Events()

    Public Property AppEngine() As appEngine
        Get
            Return (m_AppIfin)
        End Get
        Set(ByVal Value As appEngine)
            m_AppIfin = Value
        End Set
    End Property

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

    Public Sub New(ByVal appFinancials As appEngine)
        AppEngine = appFinancials
        ConnectString = appFinancials.ConnectionBroker
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    Private Sub NominalYearEnd_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim c As Control
        Me.HelpProvider1.HelpNamespace = Application.StartupPath + "\bkhelp.chm"
        For Each c In Me.Controls
            Me.HelpProvider1.SetHelpKeyword(c, "year_end.htm")
            Me.HelpProvider1.SetHelpNavigator(c, System.Windows.Forms.HelpNavigator.Topic)
        Next

        ' The year being closed runs from the first period of the year end period's year to the
        ' end of the year end period.
        m_YearEndPeriod = New cPeriod(ConnectString)
        m_YearEndPeriod.GetPeriod(m_YearEndPeriod.GetYearEndPeriodID())
        Dim yearPeriods As New cPeriodList
        yearPeriods.Populate(ConnectString, m_YearEndPeriod.PeriodYearID)
        If yearPeriods.Count > 0 Then
            lblYearStart.Text = "Year Start: " & yearPeriods(0).PeriodStartDate.ToShortDateString
        End If
        lblYearEnd.Text = "Year End: " & m_YearEndPeriod.PeriodEndDate.ToShortDateString

        AddAdjustmentTab(ClosingAdjNomYrEnd.AdjustType.ClosingStocks, "Closing Stock")
        AddAdjustmentTab(ClosingAdjNomYrEnd.AdjustType.ConsumableStocks, "Consumable Stock")
        AddAdjustmentTab(ClosingAdjNomYrEnd.AdjustType.WorkInProgress, "Work In Progress")
        AddAdjustmentTab(ClosingAdjNomYrEnd.AdjustType.AccruedExpenses, "Accrued Expenses")
        AddAdjustmentTab(ClosingAdjNomYrEnd.AdjustType.PrepaidExpenses, "Prepaid Expenses")
        AddAdjustmentTab(ClosingAdjNomYrEnd.AdjustType.DeferredIncome, "Deferred Income")

        ' Print stays disabled until a year end has completed on this screen.
        btnPrint.Enabled = False
    End Sub

    ''' <summary>
    ''' The engine and the type are set before the connection string, which binds the grid and adds
    ''' the default line.
    ''' </summary>
    Private Sub AddAdjustmentTab(ByVal AdjustmentType As ClosingAdjNomYrEnd.AdjustType, ByVal sCaption As String)
        Dim page As New TabPage(sCaption)
        Dim adj As New ClosingAdjNomYrEnd(AdjustmentType)

        adj.setAppEngine = m_AppIfin
        adj.WindowsManager = m_oForms
        adj.Dock = DockStyle.Fill
        page.Controls.Add(adj)
        tabAdjustments.TabPages.Add(page)
        adj.ConnectionString = ConnectString
        m_Adjustments.Add(adj)
    End Sub

    ''' <summary>
    ''' A draft run posts into a fresh copy of the nominal ledger. A final run needs a Yes to the
    ''' first prompt, and if the offered backup does not end with OK, the user must confirm again.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim oBackupShell As BackupShell
        Dim bOK As Boolean = True

        If optFinal.Checked Then
            If MsgBox("Are you sure you want to perform a final year end?", MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo, "Perform Final Year End") = MsgBoxResult.Yes Then
                If MsgBox("It is recommended that you back up your database before performing a final year end." + vbCrLf + _
                          "Would you like to perform a backup now?", MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo, "Perform Backup") = MsgBoxResult.Yes Then
                    oBackupShell = New BackupShell
                    oBackupShell.Backup1.AppEngine = m_AppIfin
                    oBackupShell.Backup1.pMDIParent = Me.ParentForm
                    oBackupShell.Backup1.WindowsManager = m_oForms
                    oBackupShell.Backup1.CloseAfterUse = True
                    oBackupShell.Backup1.BringBackToFocus = Me.ParentForm
                    oBackupShell.StartPosition = FormStartPosition.CenterParent
                    oBackupShell.ShowDialog(Me.ParentForm.MdiParent)
                    If oBackupShell.Backup1.DialogResult <> Windows.Forms.DialogResult.OK Then
                        If MsgBox("Backup was not successful, do you still wish to perform a year end?", MsgBoxStyle.YesNo, "Backup not completed") <> MsgBoxResult.Yes Then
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
            Me.Cursor = Cursors.WaitCursor
            PerformYearEnd(optDraft.Checked)
            Me.Cursor = Cursors.Default

            If optDraft.Checked Then
                MsgBox("Draft Year End Complete", MsgBoxStyle.OKOnly, "Draft Year End")
            Else
                MsgBox("Final Year End Complete", MsgBoxStyle.OKOnly, "Final Year End")
            End If
            btnPrint.Enabled = True
        Else
            MsgBox("Performing the final year end has been aborted", MsgBoxStyle.Exclamation, "Perform Year End")
        End If
    End Sub

    ''' <summary>
    ''' Posts the closing adjustments of every tab, then the engine's year end journals. After a
    ''' final run the adjustments are cleared so they cannot be posted twice.
    ''' </summary>
    Public Sub PerformYearEnd(ByVal bDraft As Boolean)
        Dim adj As ClosingAdjNomYrEnd

        If bDraft Then
            TableOperations.DropTable(ConnectString, "tblDraftLedger")
            m_AppIfin.CreateDraftNominalLedgerTable()
        End If

        For Each adj In m_Adjustments
            m_AppIfin.PostNominalYearEndAdjustments(adj.AdjJournalList, bDraft, TransactionType.Year_End_Adjustment)
        Next
        m_AppIfin.NominalYearEnd(bDraft)

        If Not bDraft Then
            For Each adj In m_Adjustments
                adj.ClearJournals()
            Next
        End If
        ' Tells other open views that nominal data has changed.
        m_Events.FireNominalListViewRefresh()
    End Sub

    ''' <summary>
    ''' The draft flag is read again at print time, so the reports follow the radio button as it
    ''' reads now.
    ''' </summary>
    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        Dim reportControl As ReportViewerControl
        Dim mode As ReportMode = ReportMode.Final
        Dim sCompany As String = m_AppIfin.CurrentCompany.Name

        If optDraft.Checked Then mode = ReportMode.Draft

        Dim plReport As New ManagementReport(ConnectString, sCompany, m_AppIfin.NominalFormat, mode)
        reportControl = New ReportViewerControl(plReport.Report)
        m_oForms.CreateForm(reportControl, "Generic", "Management Accounts Report", GenericForm.genTabs.Introduction, GenericForm.genTabs.AllTabs, "NO GUID", DuplicateFormTypes.None)

        Dim bsReport As New BalanceSheetReport(ConnectString, sCompany, mode, m_AppIfin.RunDate.ToShortDateString(), m_AppIfin.NominalFormat)
        reportControl = New ReportViewerControl(bsReport.Report)
        m_oForms.CreateForm(reportControl, "Generic", "Balance Sheet Report", GenericForm.genTabs.Introduction, GenericForm.genTabs.AllTabs, "NO GUID", DuplicateFormTypes.None)

        ' The capital accounts schedule is built only when NominalFormat is 2.
        If m_AppIfin.NominalFormat = NominalFormat.Partnership Then
            Dim caSchedule As New CapitalAccountsSchedule(ConnectString, sCompany, mode)
            reportControl = New ReportViewerControl(caSchedule.Report)
            m_oForms.CreateForm(reportControl, "Generic", "Capital Accounts Schedule", GenericForm.genTabs.Introduction, GenericForm.genTabs.AllTabs, "NO GUID", DuplicateFormTypes.None)
        End If
    End Sub
End Class
