' Runs period end on the ledgers the user ticks (sales, purchase, nominal, stock) and opens draft
' year-end reports, all on one user control. On load a read-only grid is bound to the periods of
' the year returned by GetMaxPeriodYearID, and a combo is filled from a separate period list. The
' Next button is enabled only while some grid period still has a ledger not ended and the company
' is in browse mode. Next confirms with the user and offers a modal backup. It then ends each
' ticked ledger through the engine, reloads the same period list, fires a nominal list refresh and
' re-checks the button. Print Reports rebuilds the draft ledger table and opens the reports
' through the windows manager. That manager must be assigned before any backup, fixed-asset or
' report action.
Imports system.collections
Imports system.text
Imports System.Data.OleDb
Imports infragistics.win.ultrawingrid
Imports BRAROZO.SME
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Financials.Win.Events
Imports BRAROZO.SME.Financials.Win.WinManager
Imports BRAROZO.SME.Ledger.UI.Win
Imports BRAROZO.SME.Period
Imports BRAROZO.SME.Period.YearEndReports
Imports BRAROZO.SME.Reports.UI.Win
Imports BRAROZO.SME.Functions
Imports BRAROZO.SME.BackupRestore.UI.Win
Imports BRAROZO.SME.UI.Win.ExtendedControlsVB
Imports BRAROZO.Core.DataAccess
Imports VB = Microsoft.VisualBasic
Imports ComCtl = Microsoft.Win32

Partial Public Class PeriodEnd
    Inherits System.Windows.Forms.UserControl

#Region " Variables "

    ''' <summary>
    ''' Counts confirmed period-end runs; btnNext_Click increments it once per run.
    ''' </summary>
    Dim m_nStep As Integer
    Dim m_nMaxStep As Integer = 1
    Dim m_ConnectionString As String
    Dim m_AppIfin As APPEngine
    Dim m_Toolbar As Infragistics.Win.UltraWinToolbars.UltraToolbar
    Dim m_ToolbarManager As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager
    Dim m_PeriodToEnd As cPeriod
    ''' <summary>
    ''' Bound as the grid's DataSource in PeriodEnd_Load. After a period end it is cleared and
    ''' refilled rather than replaced, so the grid stays bound to the same instance.
    ''' CheckAllPeriodsComplete scans it to decide whether Next is enabled.
    ''' </summary>
    Dim m_PeriodList As New cPeriodList()
    Dim m_CurrentPeriodID As Integer
    ''' <summary>
    ''' Supplied by the host through WindowsManager. The backup dialog, the fixed assets form and
    ''' the report forms all use it.
    ''' </summary>
    Dim m_oForms As finWindowsManager

    ' Key variables for period grid
    Const KEY_PeriodNo As String = "PERIODNO"
    ''' <summary>
    ''' Column keys are upper-cased before they are compared with these constants in
    ''' SetupComboStyles and ConfigurePeriodGrid, so the constants must stay upper case.
    ''' </summary>
    Const KEY_EndDate As String = "PERIODENDDATE"
    Const KEY_StartDate As String = "PERIODSTARTDATE"
    Const KEY_Sales As String = "SALESPERIODEND"
    Const KEY_Purchase As String = "PURCHASEPERIODEND"
    Const KEY_Nominal As String = "NOMINALPERIODEND"
    Const KEY_Stock As String = "STOCKPERIODEND"


#End Region

#Region " New "
    ''' <summary>
    ''' InitializeComponent must run before Initialize_Btns, because that method touches btnNext.
    ''' The engine must already have a CurrentCompany, since Initialize_Btns reads its mode.
    ''' </summary>
    Public Sub New(ByVal AppIfin As APPEngine)
        MyBase.New()

        ' Call the Windows Form Designer generated code.
        InitializeComponent()

        ' Initialise variables
        m_AppIfin = AppIfin
        ' The connection string is taken from the engine once, here; assigning AppEngine later
        ' does not change ConnectString.
        ConnectString = AppIfin.ConnectionBroker
        Initialize_Btns()
    End Sub
#End Region

#Region " Properties "
    Public Property AppEngine() As APPEngine
        Get
            Return m_AppIfin
        End Get
        Set(ByVal Value As APPEngine)
            m_AppIfin = Value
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
    Public Property ConnectString() As String
        Get
            Return m_ConnectionString
        End Get
        Set(ByVal Value As String)
            m_ConnectionString = Value
        End Set
    End Property
    Public Property Toolbar() As Infragistics.Win.UltraWinToolbars.UltraToolbar
        Get
            Return m_Toolbar
        End Get
        Set(ByVal Value As Infragistics.Win.UltraWinToolbars.UltraToolbar)
            m_Toolbar = Value
        End Set
    End Property
    Public Property ToolbarManager() As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager
        Get
            Return m_ToolbarManager
        End Get
        Set(ByVal Value As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager)
            m_ToolbarManager = Value
        End Set
    End Property
#End Region


#Region " Initialisation "

    ''' <summary>
    ''' Can only disable Next, never enable it. Any non-browse mode wins over whatever
    ''' CheckAllPeriodsComplete decided, which is why that method calls this last.
    ''' </summary>
    Private Sub Initialize_Btns()
        If m_AppIfin.CurrentCompany.CurrentMode <> editingMode.BrowseMode Then
            btnNext.Enabled = False
        End If
    End Sub
#End Region

#Region " Navigation "

    ''' <summary>
    ''' Order: confirm, optionally back up, end each ticked ledger, reload the period list, refresh
    ''' the grid and nominal views, then untick all boxes and re-evaluate Next. With nothing ticked
    ''' it only warns and re-evaluates.
    ''' </summary>
    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        Dim IsYearEnd As Boolean

        Dim p As New cPeriod(ConnectString)
        Dim CheckDialogResult As System.Windows.Forms.DialogResult
        ' Starts as OK (MsgBoxResult.OK and DialogResult.OK share the same value). Skipping the
        ' backup or a successful backup goes on to the period end; only a failed backup followed
        ' by Cancel stops it.
        CheckDialogResult = MsgBoxResult.OK

        If chkNominal.Checked = True Or chkSales.Checked = True Or chkStock.Checked = True Or chkPurchase.Checked = True Then
            ' DefaultButton2 makes No the default, so pressing Enter does not start a period end.
            If MsgBox("Are you sure you want to perform a period end?", MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2 + MsgBoxStyle.Critical, "Perform Period End") = MsgBoxResult.Yes Then
                Dim bPerformBackup As MsgBoxResult = _
                    MsgBox("It is recommended that you back up your database before performing" & _
                    " the period end." & vbCrLf & "Would you like to perform a backup now?", MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "Perform Backup")
                If bPerformBackup = MsgBoxResult.Yes Then
                    Dim oBackup As New Backup
                    oBackup.AppEngine = m_AppIfin
                    oBackup.pMDIParent = Me.ParentForm
                    oBackup.WindowsManager = m_oForms
                    oBackup.CloseAfterUse = True
                    oBackup.BringBackToFocus = ParentForm

                    ' The backup runs in a modal BackupShell owned by the parent form's MDI
                    ' parent. Its embedded Backup1 gets the same engine and windows manager as
                    ' this control.
                    Dim f As New BackupShell
                    f.Backup1.AppEngine = m_AppIfin
                    f.Backup1.pMDIParent = Me.ParentForm
                    f.Backup1.WindowsManager = m_oForms
                    f.Backup1.CloseAfterUse = True
                    f.Backup1.BringBackToFocus = ParentForm
                    f.StartPosition = FormStartPosition.CenterParent
                    f.ShowDialog(Me.ParentForm.MdiParent)

                    ' The outcome is read from Backup1's own DialogResult, not from ShowDialog's
                    ' return value. Any result other than OK, including closing the dialog, leads
                    ' to the prompt.
                    If f.Backup1.DialogResult <> System.Windows.Forms.DialogResult.OK Then
                        '  Ask user if period end can still be done
                        CheckDialogResult = MsgBox("Backup was not successful, do you still wish to perform a period end?", _
                                                    MsgBoxStyle.OKCancel, "Backup not completed")
                    End If
                    ' Disposed only after Backup1.DialogResult has been read.
                    f.Dispose()
                End If
                If CheckDialogResult = MsgBoxResult.OK Then
                    Me.Cursor = Cursors.WaitCursor
                    m_nStep = m_nStep + 1
                    m_PeriodToEnd = New cPeriod(ConnectString)
                    ' Fetched once, before any ledger is ended, so every ledger is compared with
                    ' the same year-end ID. Example: year-end ID 12, sales current 12, nominal
                    ' current 11: sales gets IsYearEnd True and its period ID reset to 0, while
                    ' nominal ends normally.
                    Dim nYearEndPeriodID As Integer = p.GetYearEndPeriodID()

                    If chkSales.Checked = True Then
                        IsYearEnd = (nYearEndPeriodID = m_AppIfin.CurrentSalesPeriodID)
                        m_AppIfin.SalesPeriodEnd(IsYearEnd)
                        If IsYearEnd = True Then
                            ' After a year-end period end, the ledger's current period ID is set
                            ' to 0; the other three ledgers below do the same.
                            m_AppIfin.CurrentSalesPeriodID = 0
                        End If
                    End If
                    If chkPurchase.Checked = True Then
                        IsYearEnd = (nYearEndPeriodID = m_AppIfin.CurrentPurchasePeriodID)
                        m_AppIfin.PurchasePeriodEnd(IsYearEnd)
                        If IsYearEnd = True Then
                            m_AppIfin.CurrentPurchasePeriodID = 0
                        End If
                    End If
                    If chkNominal.Checked = True Then
                        IsYearEnd = (nYearEndPeriodID = m_AppIfin.CurrentNominalPeriodID)
                        m_AppIfin.NominalPeriodEnd(IsYearEnd)
                        If IsYearEnd = True Then
                            m_AppIfin.CurrentNominalPeriodID = 0
                        End If

                    End If
                    If chkStock.Checked = True Then
                        IsYearEnd = (nYearEndPeriodID = m_AppIfin.CurrentStockPeriodID)
                        m_AppIfin.StockPeriodEnd(IsYearEnd)
                        If IsYearEnd = True Then
                            m_AppIfin.CurrentStockPeriodID = 0
                        End If

                    End If
                    'Populate period list and provide the maximum year ID
                    m_PeriodList.Clear()
                    Dim calculatePeriodEndDates As New CalculatePeriodEndDates()
                    ' Refilled for the year returned by GetMaxPeriodYearID, then RefreshDisplay
                    ' repaints the bound rows with the new ledger flags.
                    m_PeriodList.Populate(ConnectString, calculatePeriodEndDates.GetMaxPeriodYearID(ConnectString))
                    grdPeriods.Rows.Refresh(Infragistics.Win.UltraWinGrid.RefreshRow.RefreshDisplay)
                    ' Raised through the shared Events object so nominal list views outside this
                    ' control refresh after the run.
                    m_Events.FireNominalListViewRefresh()

                    MsgBox("Period End Complete.", MsgBoxStyle.OKOnly + MsgBoxStyle.Information, "Period End")
                    Me.Cursor = Cursors.Default

                    ' Unticking chkNominal also raises its CheckedChanged, which disables
                    ' btnFixedAssets.
                    chkNominal.Checked = False
                    chkPurchase.Checked = False
                    chkSales.Checked = False
                    chkStock.Checked = False
                    CheckAllPeriodsComplete()
                End If
            End If
        Else
            ' Even with nothing ticked, the completeness check runs again so Next reflects the
            ' current period list.
            MsgBox("You must select Ledger(s) to perform Period End on.", MsgBoxStyle.OKOnly + MsgBoxStyle.Exclamation, "Period End")
            Me.Cursor = Cursors.WaitCursor
            CheckAllPeriodsComplete()
            Me.Cursor = Cursors.Default
        End If
    End Sub

    Private Function GetPeriodFrequency() As PeriodEndType
    End Function

#End Region

#Region " Period End "
    Private Sub PeriodEnd_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim ctl As Control

        ' The help file is expected in the application startup folder. Only direct child controls
        ' get the topic, because Me.Controls is not searched recursively.
        HelpProvider1.HelpNamespace = Application.StartupPath() & "\bkhelp.chm"
        For Each ctl In Me.Controls
            HelpProvider1.SetHelpKeyword(ctl, "period_end.htm")
            HelpProvider1.SetHelpNavigator(ctl, System.Windows.Forms.HelpNavigator.Topic)
        Next

        Dim p As New cPeriod(ConnectString)

        lblPEInst.Text = "Please select ledger(s) to run period end on."

        Dim c As New CalculatePeriodEndDates()
        ' The grid shows only the periods of that year ID. The combo gets its own list from the
        ' Populate overload that takes just the connection string.
        m_PeriodList.Populate(ConnectString, c.GetMaxPeriodYearID(ConnectString))
        grdPeriods.DataSource = m_PeriodList

        ' Runs after DataSource is set, because the grid columns exist only once the list is
        ' bound.
        ConfigurePeriodGrid()

        CheckAllPeriodsComplete()

        PopulatePeriodCombo()

    End Sub

    ''' <summary>
    ''' Selecting Rows(0) needs at least one period. That selection is what lets
    ''' btnPrintReports_Click read SelectedRow when a specific period is chosen.
    ''' </summary>
    Private Sub PopulatePeriodCombo()
        Dim periodList As New cPeriodList
        periodList.Populate(ConnectString)
        cmbPeriods.DataSource = periodList

        SetupComboStyles(cmbPeriods)

        cmbPeriods.Rows(0).Selected = True

    End Sub
    ''' <summary>
    ''' The combo stores PeriodID and shows PeriodNo. Only PeriodNo, start date and end date stay
    ''' visible; every other column, including ENDPERIOD, is hidden.
    ''' </summary>
    Private Sub SetupComboStyles(ByVal combo As UltraCombo)
        Dim i As Integer
        Dim key As String
        combo.ValueMember = "PeriodID"
        combo.DisplayMember = "PeriodNo"

        With combo.DisplayLayout.Bands(0)
            For i = 0 To .Columns.Count - 1
                key = .Columns(i).Key
                ' Upper-casing makes the match with the KEY_ constants independent of how the
                ' bound property names are cased.
                key = UCase(key)
                Select Case key
                    Case KEY_PeriodNo
                        .Columns(i).Width = 60
                        .Columns(i).Header.VisiblePosition = 0
                    Case KEY_StartDate
                        .Columns(i).Width = 100
                        .Columns(i).Header.VisiblePosition = 1
                        .Columns(i).Header.Caption = "Start of Period"
                    Case KEY_EndDate
                        .Columns(i).Width = 100
                        .Columns(i).Header.VisiblePosition = 3
                        .Columns(i).Header.Caption = "End of Period"
                    Case "ENDPERIOD"
                        .Columns(i).Hidden = True
                    Case Else
                        .Columns(i).Hidden = True
                End Select
            Next
        End With
    End Sub
    ''' <summary>
    ''' Next is enabled if any grid period has any of its four ledger flags False. Example: one
    ''' period with only StockPeriodEnd False enables it. An empty list counts as complete and
    ''' disables it. Initialize_Btns is applied last and can still disable it.
    ''' </summary>
    Private Sub CheckAllPeriodsComplete()
        Dim p As cPeriod
        Dim allPeriodsComplete As Boolean = True

        For Each p In m_PeriodList
            If p.SalesPeriodEnd = False Or _
               p.PurchasePeriodEnd = False Or _
               p.NominalPeriodEnd = False Or _
               p.StockPeriodEnd = False Then
                allPeriodsComplete = False
            End If
        Next

        If allPeriodsComplete = True Then
            btnNext.Enabled = False
        Else
            btnNext.Enabled = True
        End If

        Initialize_Btns()
    End Sub
    ''' <summary>
    ''' Only the seven known columns are shown; every other column of the bound period objects is
    ''' hidden.
    ''' </summary>
    Private Sub ConfigurePeriodGrid()
        Dim i As Integer

        With grdPeriods.DisplayLayout.Bands(0)
            For i = 0 To .Columns.Count - 1
                Dim key As String = .Columns(i).Key.ToUpper()

                ' Display only the ledger period end columns selected.
                ' Don't display the year end period.
                Select Case key
                    Case KEY_PeriodNo, KEY_EndDate, KEY_StartDate, KEY_Sales, KEY_Purchase, KEY_Nominal, KEY_Stock
                        .Columns(i).Hidden = False
                    Case Else
                        .Columns(i).Hidden = True
                End Select
            Next
        End With


    End Sub

    ''' <summary>
    ''' Fires when the data source is bound, so captions, order and read-only state are set before
    ''' ConfigurePeriodGrid runs. It looks columns up by key, so the bound objects must expose all
    ''' seven.
    ''' </summary>
    Private Sub grdPeriods_InitializeLayout(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles grdPeriods.InitializeLayout
        With e.Layout.Bands(0)
            .Columns(KEY_PeriodNo).Header.Caption = "Period No"
            .Columns(KEY_StartDate).Header.Caption = "Start Date"
            .Columns(KEY_EndDate).Header.Caption = "End Date"
            .Columns(KEY_Sales).Header.Caption = "Sales"
            .Columns(KEY_Purchase).Header.Caption = "Purchase"
            .Columns(KEY_Nominal).Header.Caption = "Nominal"
            .Columns(KEY_Stock).Header.Caption = "Stock"

            Dim i As Integer

            For i = 0 To .Columns.Count - 1
                ' Every column is set to NoEdit, so the grid only displays period-end state and
                ' cannot change it.
                .Columns(i).CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit
            Next

            .Columns(KEY_PeriodNo).Header.VisiblePosition = 0
            .Columns(KEY_StartDate).Header.VisiblePosition = 1
            .Columns(KEY_EndDate).Header.VisiblePosition = 2
            .Columns(KEY_Sales).Header.VisiblePosition = 3
            .Columns(KEY_Purchase).Header.VisiblePosition = 4
            .Columns(KEY_Nominal).Header.VisiblePosition = 5
            .Columns(KEY_Stock).Header.VisiblePosition = 6

        End With


        ' sender is Object, so these calls are resolved at run time and depend on late binding
        ' being allowed.
        sender.DisplayLayout.Override.CellAppearance.BorderColor = System.Drawing.SystemColors.ControlLight
        sender.DisplayLayout.Override.RowAppearance.BorderColor = System.Drawing.SystemColors.ControlLight

        ' A click selects the whole row instead of entering a cell.
        e.Layout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect
        e.Layout.AutoFitColumns = True
    End Sub

    Private Sub grdPeriods_InitializeRow(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeRowEventArgs) Handles grdPeriods.InitializeRow

    End Sub

#End Region


    ''' <summary>
    ''' Declared WithEvents and used by btnNext_Click to raise the nominal list refresh.
    ''' </summary>
    Private WithEvents m_Events As New Events()
    ''' <summary>
    ''' Opens NominalRates in fixed-asset depreciation mode for the group and subgroup letters
    ''' returned by the Functions helpers. The button is enabled only while chkNominal is ticked.
    ''' </summary>
    Private Sub btnFixedAssets_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFixedAssets.Click
        ''Assuming all is set and dandy (i.e. button will be disabled if NOT fixed assets checkbox not selected.... PERHAPS)
        Dim oNominalRates As New NominalRates()

        oNominalRates.nomGroup = BRAROZO.SME.Functions.Functions.GetNominalGroupLetter(NominalGroupIndex.Fixed_Assets)
        oNominalRates.nomSubGroup = BRAROZO.SME.Functions.Functions.GetNominalSubGroupLetter(19)
        oNominalRates.setAppEngine = m_AppIfin
        oNominalRates.WindowsManager = m_oForms
        oNominalRates.setFormType = NominalRates.formUse.Fixed_Asset_Depreciation

        m_oForms.CreateForm(oNominalRates, "Generic", "Fixed Assets", GenericForm.genTabs.Introduction, GenericForm.genTabs.AllTabs, "NO GUID", DuplicateFormTypes.None)
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Keeps btnFixedAssets in step with chkNominal; sender is read late-bound as the checkbox.
    ''' </summary>
    Private Sub chkNominal_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkNominal.CheckedChanged
        If sender.checked = True Then
            btnFixedAssets.Enabled = True
        Else
            btnFixedAssets.Enabled = False
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ParentForm.Close()
    End Sub

    ''' <summary>
    ''' The draft ledger table is dropped and recreated on every click, so the draft reports read
    ''' freshly built data.
    ''' </summary>
    Private Sub btnPrintReports_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrintReports.Click

        TableOperations.DropTable(Me.ConnectString, "tblDraftLedger")
        m_AppIfin.CreateDraftNominalLedgerTable()

        Dim bsReport As Object
        Dim caSchedule As YearEndReports.CapitalAccountsSchedule
        Dim plReport As Object
        ' Period choice: current period uses CurrentNominalPeriodID, current year passes -1, and
        ' otherwise the PeriodId of the selected combo row is used. Example: with "current year"
        ' chosen, every report is built with period -1.
        Dim nPeriod As Integer = -1
        Dim nPeriodEndYearID As Object = -1


        If optCurrPeriod.Checked = True Then
            nPeriod = m_AppIfin.CurrentNominalPeriodID
        ElseIf optCurrYear.Checked = True Then
            nPeriod = -1
        Else
            ' The selected combo row's bound object is cast back to cPeriod; a row is selected
            ' from load onward by PeriodEnd_Load.
            Dim p As cPeriod = CType(cmbPeriods.Rows.GetItem(cmbPeriods.SelectedRow.Index).ListObject, cPeriod)
            nPeriod = p.PeriodId
        End If

        plReport = New ManagementReport(ConnectString, m_AppIfin.CurrentCompany.Name, m_AppIfin.NominalFormat, ReportMode.Draft, nPeriod)
        bsReport = New BalanceSheetReport(ConnectString, m_AppIfin.CurrentCompany.Name, ReportMode.Draft, m_AppIfin.RunDate.ToShortDateString(), m_AppIfin.NominalFormat, nPeriod)
        ' The capital accounts schedule is built only for the partnership nominal format, and is
        ' shown under the same condition below.
        If m_AppIfin.NominalFormat = NominalFormat.Partnership Then
            caSchedule = New YearEndReports.CapitalAccountsSchedule(ConnectString, m_AppIfin.CurrentCompany.Name, ReportMode.Draft, nPeriod)
        End If

        Dim reportControl As ReportViewerControl
        If plReport IsNot Nothing Then
            ' plReport and bsReport are typed Object, so .Report is resolved at run time.
            reportControl = New ReportViewerControl(plReport.Report)
            m_oForms.CreateForm(reportControl, "Generic", "Management Accounts Report", GenericForm.genTabs.Introduction, GenericForm.genTabs.AllTabs, "NO GUID", DuplicateFormTypes.None)
        End If

        If bsReport IsNot Nothing Then
            reportControl = New ReportViewerControl(bsReport.Report)
            m_oForms.CreateForm(reportControl, "Generic", "Balance Sheet Report", GenericForm.genTabs.Introduction, GenericForm.genTabs.AllTabs, "NO GUID", DuplicateFormTypes.None)
        End If

        If m_AppIfin.NominalFormat = NominalFormat.Partnership Then
            If caSchedule IsNot Nothing Then
                reportControl = New ReportViewerControl(caSchedule.Report)
                m_oForms.CreateForm(reportControl, "Generic", "Capital Accounts Schedule", GenericForm.genTabs.Introduction, GenericForm.genTabs.AllTabs, "NO GUID", DuplicateFormTypes.None)
            End If
        End If
    End Sub

    ''' <summary>
    ''' MyBase.OnLoad raises Load, so PeriodEnd_Load binds and configures the grid before the shared
    ''' grid style is applied.
    ''' </summary>
    Protected Overrides Overloads Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)
        VisualStyles.Colors.SetGridStyle(grdPeriods)
    End Sub

    ''' <summary>
    ''' The period combo is usable only when "select period" is chosen; both the current-year and
    ''' current-period options disable it.
    ''' </summary>
    Private Sub optCurrYear_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optCurrYear.CheckedChanged
        Me.cmbPeriods.Enabled = False
    End Sub

    Private Sub optCurrPeriod_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optCurrPeriod.CheckedChanged
        Me.cmbPeriods.Enabled = False
    End Sub

    ''' <summary>
    ''' Enables the combo so its selected row supplies the report period.
    ''' </summary>
    Private Sub optSelectPeriod_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optSelectPeriod.CheckedChanged
        cmbPeriods.Enabled = True
    End Sub
End Class
