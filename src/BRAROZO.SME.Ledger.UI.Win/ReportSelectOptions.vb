' Collects the criteria for either a nominal trial balance or a nominal ledger report, then opens
' the report in a viewer. A tree view lists one node per option group, and choosing a node brings
' its matching selector control to the front of a shared panel. Setting the app engine builds the
' nodes and selectors, and it reads the TrialBalance flag to do so, so that flag has to be set
' first. On OK, the chosen options go into an ordered Collection that is passed to a ReportViewer,
' which a windows manager then hosts. The second class is a Crystal report wrapper that exposes
' its sections and parameter fields by fixed index.
Imports Infragistics.Win.UltraWinEditors

Imports BRAROZO.SME.Financials.Win.Tools
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Codes

Public Class ReportSelectOptions
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each node's display text also acts as its key, because TreeView1_AfterSelect matches the
    ''' selected node by comparing its Text with these constants. Renaming a caption here therefore
    ''' renames the key as well.
    ''' </summary>
    Private Const KEY_NOM_ACC_NODE As String = "Select Nominal Accounts"
    Private Const KEY_DATE_NODE As String = "Select Date Range"
    Private Const KEY_NARR_NODE As String = "Print Narratives"
    Private Const KEY_REP_TYPE_NODE As String = "Report Type"

    ''' <summary>
    ''' Assigned through setAppEngine, and then handed on to the date selector, the nominal selector
    ''' and the report viewer.
    ''' </summary>
    Private appBookkeeping As appEngine
    Private connectionString As String

    'UI components
    Private NominalNode As New TreeNode(KEY_NOM_ACC_NODE)
    Private DateRangeNode As New TreeNode(KEY_DATE_NODE)
    Private NarrativeNode As New TreeNode(KEY_NARR_NODE)
    Private ReportTypeNode As New TreeNode(KEY_REP_TYPE_NODE)

    Private NominalSelector As LedgerSearchAndSelect
    Private NarrativesSelector As PrintNarratives
    Private ReportTypeSelector As ReportType
    Private dateRangeSelect As BRAROZO.SME.Reports.UI.Win.DateSelector

    Private m_oForms As BRAROZO.SME.Financials.Win.WinManager.finWindowsManager
    ''' <summary>
    ''' Chooses between the trial balance layout (date range only) and the nominal ledger layout
    ''' (four option groups). setupTreeNodes reads it when the engine is assigned, so it must be set
    ''' before setAppEngine.
    ''' </summary>
    Private bTrialBalance As Boolean

    Public Property WindowsManager() As BRAROZO.SME.Financials.Win.WinManager.finWindowsManager
        Get
            Return Me.m_oForms
        End Get
        Set(ByVal Value As BRAROZO.SME.Financials.Win.WinManager.finWindowsManager)
            Me.m_oForms = Value
        End Set
    End Property

    ''' <summary>
    ''' Assigning a non-Nothing engine also stores its connection broker and builds the tree nodes
    ''' and selectors. This makes it the call that fills the form, and it has to follow
    ''' TrialBalance.
    ''' </summary>
    Public Property setAppEngine() As appEngine
        Get
            Return Me.appBookkeeping
        End Get
        Set(ByVal Value As appEngine)
            Me.appBookkeeping = Value

            If Not appBookkeeping Is Nothing Then
                Me.connectionString = appBookkeeping.ConnectionBroker
                Me.setupTreeNodes()

            End If
        End Set
    End Property

    Public Property TrialBalance() As Boolean
        Get
            Return Me.bTrialBalance
        End Get
        Set(ByVal Value As Boolean)
            Me.bTrialBalance = Value
        End Set
    End Property

    ''' <summary>
    ''' The date selector is created in both layouts, and cmdOk_Click always reads it. The other
    ''' three selectors exist only in the non-trial-balance layout, and cmdOk_Click reads them only
    ''' in that case.
    ''' </summary>
    Private Sub setupTreeNodes()
        If bTrialBalance = True Then
            Me.TreeView1.Nodes.AddRange(New TreeNode() {Me.DateRangeNode})
            Me.addDateSelector()
        Else
            Me.TreeView1.Nodes.AddRange(New TreeNode() {Me.DateRangeNode, Me.NominalNode, Me.NarrativeNode, Me.ReportTypeNode})
            Me.addDateSelector()
            Me.addNominalSelector()
            Me.addNarrativeSelector()
            Me.addReportTypeSelector()
            ' The brought-forward option is shown only for the ledger report, whose arguments end
            ' with this checkbox's state.
            Me.dateRangeSelect.ShowBalanceBroughtForward = True
        End If

    End Sub

    ''' <summary>
    ''' Every selector is docked Fill in pnlOptions, so BringToFront is what decides which option
    ''' page is visible. A node whose text matches none of the keys leaves the current page as it
    ''' is.
    ''' </summary>
    Private Sub TreeView1_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect
        If Me.TreeView1.SelectedNode.Text = KEY_NOM_ACC_NODE Then
            If Not Me.NominalSelector Is Nothing Then
                Me.NominalSelector.BringToFront()
            End If
        ElseIf Me.TreeView1.SelectedNode.Text = KEY_DATE_NODE Then
            If Not Me.dateRangeSelect Is Nothing Then
                Me.dateRangeSelect.BringToFront()
            End If
        ElseIf Me.TreeView1.SelectedNode.Text = KEY_NARR_NODE Then
            If Not Me.NarrativesSelector Is Nothing Then
                Me.NarrativesSelector.BringToFront()
            End If
        ElseIf Me.TreeView1.SelectedNode.Text = KEY_REP_TYPE_NODE Then
            If Not Me.ReportTypeSelector Is Nothing Then
                Me.ReportTypeSelector.BringToFront()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Disposes each child control of the form when the form itself is disposed.
    ''' </summary>
    Private Sub ReportSelectOptions_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        For Each ctl As Control In Me.Controls
            ctl.Dispose()
            ctl = Nothing
        Next
    End Sub

    Private Sub addNominalSelector()
        Me.NominalSelector = New LedgerSearchAndSelect
        Me.NominalSelector.setAppEngine = Me.appBookkeeping
        Me.NominalSelector.Dock = DockStyle.Fill
        Me.pnlOptions.Controls.Add(Me.NominalSelector)
        ' Starts with all accounts chosen, so createNominalCollection adds nothing until the user
        ' switches to printing selected accounts.
        Me.NominalSelector.NominalLedger1.rbAll.Checked = True
    End Sub

    Private Sub addNarrativeSelector()
        Me.NarrativesSelector = New PrintNarratives
        Me.NarrativesSelector.Dock = DockStyle.Fill
        Me.pnlOptions.Controls.Add(Me.NarrativesSelector)
    End Sub

    Private Sub addDateSelector()
        Me.dateRangeSelect = New BRAROZO.SME.Reports.UI.Win.DateSelector
        Me.dateRangeSelect.setAppEngine = Me.appBookkeeping
        Me.dateRangeSelect.Dock = DockStyle.Fill
        Me.pnlOptions.Controls.Add(Me.dateRangeSelect)
    End Sub

    Private Sub addReportTypeSelector()
        Me.ReportTypeSelector = New ReportType
        Me.ReportTypeSelector.Dock = DockStyle.Fill
        Me.pnlOptions.Controls.Add(Me.ReportTypeSelector)
    End Sub

    Private Sub ReportSelectOptions_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The help file is looked for in the application's startup folder, and each top-level
        ' control gets the same report criteria topic.
        Me.HelpProvider1.HelpNamespace = Application.StartupPath & "\bkhelp.chm"

        Dim ctl As Control
        For Each ctl In Me.Controls
            Me.HelpProvider1.SetHelpKeyword(ctl, "report_criteria.htm")
            Me.HelpProvider1.SetHelpNavigator(ctl, HelpNavigator.Topic)
        Next

        ' The order of adding sets the image indices: BulletIcon becomes 0, used for unselected
        ' nodes, and BulletIconBlue becomes 1, used for the selected node.
        Me.ImageList1.Images.Add(Images.Image(ImageName.BulletIcon))
        Me.ImageList1.Images.Add(Images.Image(ImageName.BulletIconBlue))

        Me.TreeView1.ImageList = Me.ImageList1

        Me.TreeView1.ImageIndex = 0
        Me.TreeView1.SelectedImageIndex = 1

        Me.TreeView1.ShowPlusMinus = False
        Me.TreeView1.ShowLines = False
        Me.Text = "Trial Balance, Report Options"
        Me.DateRangeNode.TreeView.Focus()

    End Sub

    ''' <summary>
    ''' Builds reportParameters as a positional list, so the order of the Add calls is what the
    ''' viewer sees. Ledger: accounts, narratives flag, report type number, date description, date
    ''' range, "Date" or "Period", start, end, detailed flag, brought-forward state. Trial balance:
    ''' the same list without the first two and last two items.
    ''' </summary>
    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click

        Dim oReport As New BRAROZO.SME.Reports.UI.Win.ReportViewer
        Dim reportArguments As New Collection
        Dim selectedAccounts As New Collection

        Dim reportViewer As New BRAROZO.SME.Reports.UI.Win.ReportViewer

        'Build report parameters:
        'List of nominals
        If Not Me.bTrialBalance Then
            ' When "all" is chosen the collection is added empty. It still takes the first
            ' position, so the positions after it stay the same.
            Me.createNominalCollection(selectedAccounts)
            reportArguments.Add(selectedAccounts)

            'Narratives
            If Me.NarrativesSelector.rbDoNotPrint.Checked Then
                reportArguments.Add(False)
            Else
                reportArguments.Add(True)
            End If
        End If

        'Dates
        reportArguments.Add(Me.dateRangeSelect.reportTypeNumber)

        Dim dateDesc, dateRange As String
        Me.dateRangeSelect.GetRangeDesc(dateDesc, dateRange)

        reportArguments.Add(dateDesc)
        reportArguments.Add(dateRange)

        ' Covers every date from a fixed early start date up to the engine's RunDate, passed as a
        ' "Date" range.
        If Me.dateRangeSelect.rbAll.Checked Then        'All dates from system start to present time
            reportArguments.Add("Date")
            reportArguments.Add("01/01/1900")
            reportArguments.Add(Me.appBookkeeping.RunDate)

        ElseIf Me.dateRangeSelect.rbCurrent.Checked Then
            Dim currentPeriod As Integer
            currentPeriod = Me.appBookkeeping.CurrentNominalPeriodID

            reportArguments.Add("Period")

            ' A current period ID of 0 falls back to the highest period ID from GetMaxPeriodID.
            ' For example, a maximum of 12 gives "Period", 12, 12.
            If currentPeriod = 0 Then
                Dim peEndDates As New BRAROZO.SME.Period.CalculatePeriodEndDates
                currentPeriod = peEndDates.GetMaxPeriodID(Me.appBookkeeping.ConnectionBroker)
            End If

            'Current Period as First Period and Last Period
            reportArguments.Add(currentPeriod)
            ' The same period is added twice, as both first and last period, so the range spans
            ' exactly one period.
            reportArguments.Add(currentPeriod)

        ElseIf Me.dateRangeSelect.rbDateRange.Checked Then

            reportArguments.Add("Date")
            reportArguments.Add(Me.dateRangeSelect.StartingDate)
            reportArguments.Add(Me.dateRangeSelect.EndingDate)
        Else        'Period Range

            ' Any choice other than all, current or date range is treated as a period range.
            reportArguments.Add("Period")
            reportArguments.Add(Me.dateRangeSelect.StartingPeriod)
            reportArguments.Add(Me.dateRangeSelect.EndingPeriod)

        End If

        'Reporttype - used for detail, summary, brought forward etc...
        Dim sTitle As String
        ' The report is picked by nReportType alone.
        If bTrialBalance Then
            ' For the trial balance no detail or brought-forward items are added, so its argument
            ' list ends with the date range end.
            reportViewer.nReportType = BRAROZO.SME.Reports.UI.Win.ReportViewer.eReportType.TrialBalanceActive
            sTitle = "Report: Nominal Trial Balance"
        Else
            ' Adds True for a detailed report and False otherwise. It sits after the end of the
            ' date range.
            If Me.ReportTypeSelector.rbDetailed.Checked Then
                reportArguments.Add(True)
            Else
                reportArguments.Add(False)
            End If
            ' Adds the CheckState value itself, not a Boolean, so the viewer receives Checked,
            ' Unchecked or Indeterminate.
            reportArguments.Add(Me.dateRangeSelect.chkShowBalanceBroughtForward.CheckState)


            reportViewer.nReportType = BRAROZO.SME.Reports.UI.Win.ReportViewer.eReportType.Nominal_Ledger
            sTitle = "Report: Nominal Ledger"
        End If

        ' When no windows manager was supplied, one is created from this form's ParentForm before
        ' the viewer is hosted.
        If Me.m_oForms Is Nothing Then
            Me.m_oForms = New BRAROZO.SME.Financials.Win.WinManager.finWindowsManager(Me.ParentForm)
        End If
        ' set some variables for the report control and add it to form
        reportViewer.setAppEngine = Me.appBookkeeping
        ' The viewer receives the engine and the argument list before CreateForm places it, with
        ' the report already chosen through nReportType.
        reportViewer.reportParameters = reportArguments

        reportViewer.Dock = DockStyle.Fill

        ' Hosts the viewer in a generic form with the chosen title and passes
        ' DuplicateFormTypes.AllowDuplicates.
        m_oForms.CreateForm(reportViewer, "Generic", sTitle, BRAROZO.SME.Financials.Win.WinManager.GenericForm.genTabs.Introduction, BRAROZO.SME.Financials.Win.WinManager.GenericForm.genTabs.AllTabs, "NO GUID", BRAROZO.SME.DuplicateFormTypes.AllowDuplicates)

        ' The options form closes once the report has been handed to the windows manager.
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Adds the AccountID of every ticked row to accountIDs, which the caller passes in. Nothing
    ''' is added unless "print selected" is chosen.
    ''' </summary>
    Private Sub createNominalCollection(ByRef accountIDs As Collection)
        Dim nominalID As Integer
        ' Only the print-selected option leads to the grid being walked.
        If Me.NominalSelector.NominalLedger1.rbPrintSelected.Checked Then
            Dim row As Infragistics.Win.UltraWinGrid.UltraGridRow
            For Each row In Me.NominalSelector.NominalLedger1.grdNominal.Rows
                ' A row counts as chosen when the value in its "Selected" cell equals True.
                If row.Cells.Item("Selected").Value = True Then
                    ' Row.ListIndex is the position in the cLedger data source, whatever the
                    ' sort order of the grid rows.
                    nominalID = CType(Me.NominalSelector.NominalLedger1.grdNominal.DataSource, cLedger).Item(row.ListIndex).NominalAccount.AccountID
                    ' IDs are added in the order the grid rows are enumerated, so a sorted grid
                    ' changes their order but not which IDs are added.
                    accountIDs.Add(nominalID)
                End If
            Next
        End If
    End Sub

    Private Sub cmdOk_ContextMenuChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOk.ContextMenuChanged

    End Sub


End Class

''' <summary>
''' Wraps a Crystal report that is loaded from an embedded report file. It gives typed access to the
''' report's sections and parameter fields by position within ReportDefinition and DataDefinition.
''' </summary>
Public Class QuickFiguresReport
    Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' The getter always returns the same resource name and the setter ignores its value, so this
    ''' report always loads the same .rpt file.
    ''' </summary>
    Public Overrides Property ResourceName() As String
        Get
            Return "QuickFiguresReport.rpt"
        End Get
        Set(ByVal value As String)
            ' Do nothing
        End Set
    End Property

    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Section1() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            ' Each SectionN property returns a fixed index into ReportDefinition.Sections.
            ' Reordering the sections in the report file changes what these properties return.
            Return Me.ReportDefinition.Sections(0)
        End Get
    End Property

    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Section2() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(1)
        End Get
    End Property

    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Section3() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(2)
        End Get
    End Property

    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Section9() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            ' The number in a property's name does not match its index: Section9 is index 3 and
            ' Section6 is index 4.
            Return Me.ReportDefinition.Sections(3)
        End Get
    End Property

    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Section6() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(4)
        End Get
    End Property

    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Section10() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(5)
        End Get
    End Property

    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Section11() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(6)
        End Get
    End Property

    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Section12() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(7)
        End Get
    End Property

    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Section13() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(8)
        End Get
    End Property

    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Section14() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(9)
        End Get
    End Property

    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Section15() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(10)
        End Get
    End Property

    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Section4() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            ' Section4 and Section5 map to the last two indices, 11 and 12, after Section10 to
            ' Section15.
            Return Me.ReportDefinition.Sections(11)
        End Get
    End Property

    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Section5() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(12)
        End Get
    End Property

    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Parameter_pfCompanyName() As CrystalDecisions.Shared.IParameterField
        Get
            ' Parameter fields are also fetched by position (company name 0, print date 1, asset
            ' or liability 2), so these depend on the parameter order in the report.
            Return Me.DataDefinition.ParameterFields(0)
        End Get
    End Property

    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Parameter_pfPrintDate() As CrystalDecisions.Shared.IParameterField
        Get
            Return Me.DataDefinition.ParameterFields(1)
        End Get
    End Property

    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Parameter_pfAssetOrLiability() As CrystalDecisions.Shared.IParameterField
        Get
            Return Me.DataDefinition.ParameterFields(2)
        End Get
    End Property

End Class
