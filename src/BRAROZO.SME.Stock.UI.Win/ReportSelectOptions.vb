Imports BRAROZO.SME.Stock
Imports BRAROZO.SME.Ledger
Imports BRAROZO.SME.UI.Win
Imports BRAROZO.SME.Financials.Win
Imports BRAROZO.SME.Codes
Imports BRAROZO.SME.Contact
Imports BRAROZO.SME.Financials
Imports BRAROZO.SME.Reports.UI.Win

''' <summary>
''' Options dialog for one stock report. RepType decides which tree nodes and option panes exist,
''' and OK passes the choices to a ReportViewer shown in a separate window.
''' </summary>
Public Class ReportSelectOptions
    Inherits System.Windows.Forms.Form

    Public Shared WithEvents m_Events As New BRAROZO.SME.Financials.Win.Events.Events

    Const KEY_BIN_NODE As String = "Select Bins"
    Const KEY_CAT_NODE As String = "Select Categories"
    Const KEY_DATE_NODE As String = "Select Date Range"
    Const KEY_GROUP_NODE As String = "Grouping"
    Const KEY_TURNOVER_NODE As String = "Turnover"

    Public Enum eReportType As Integer
        CodesList = 1
        CodesListPerBin = 2
        Valuation = 3
        Turnover = 4
        Pricelist = 5
        ReorderList = 6
        CodeTables = 7
    End Enum

    Dim reportType As eReportType
    Dim appBookkeeping As BRAROZO.SME.Financials.BusinessLogic.appEngine

    Dim connectionString As String
    'Tree Nods for the treeview

    Dim stockCategoryNode As New TreeNode(KEY_CAT_NODE)
    Dim stockBinNode As New TreeNode(KEY_BIN_NODE)
    Dim stockTablesNode As TreeNode
    Dim GroupByNode As New TreeNode(KEY_GROUP_NODE)
    Dim DateRangeNode As New TreeNode(KEY_DATE_NODE)
    Dim TurnoverNode As New TreeNode(KEY_TURNOVER_NODE)

    'The Different selector objects to display on the screen
    Dim stockCatSelector As StockCategorySearchAndSelect
    Dim binSearchSelect As BinSearchAndSelect

    Dim stockTablesSelector As StockTables
    Dim userMessage As MessagePanel
    Dim stockGroupBySelection As StockGroupBy
    Dim stockTurnoverSelect As StockTurnoverSelection
    Dim dateRangeSelect As DateSelector

    'Create the forms Manager object and Toolbar defaults
    Dim m_oForms As BRAROZO.SME.Financials.Win.WinManager.finWindowsManager
    Dim localToolbarCreated As Boolean

    'User defined Tools to insert into toolbars
    Private ToolsToInsert As New Collection
    Private NewPopupButtonsToInsert As New Collection

    ''' <summary>
    ''' Assign this before RepType, because the selectors built by the RepType setter read the
    ''' connection string and app engine when they are created.
    ''' </summary>
    Public Property setAppEngine() As BRAROZO.SME.Financials.BusinessLogic.appEngine
        Get
            Return appBookkeeping
        End Get
        Set(ByVal Value As BRAROZO.SME.Financials.BusinessLogic.appEngine)
            appBookkeeping = Value
            ' A Nothing engine is stored, but the previous connection string is left in place.
            If appBookkeeping Is Nothing Then Exit Property
            connectionString = appBookkeeping.ConnectionBroker
        End Set
    End Property

    ''' <summary>
    ''' The handler is attached to a shared event, so it keeps this form reachable until the
    ''' Disposed handler removes it.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnGenericFormActivateEvent, AddressOf Me.FormActivate

    End Sub

    ''' <summary>
    ''' Runs on every RepType assignment and appends nodes and panes each time, so the type is meant
    ''' to be set once, before the form loads.
    ''' </summary>
    Private Sub setupTreeNodes()

        ' The text "Include" is also the key AfterSelect matches to show the tables pane.
        stockTablesNode = New TreeNode("Include")

        Select Case (reportType)
            Case eReportType.Turnover
                'Now add the child nodes we need
                TreeView1.Nodes.AddRange(New TreeNode() {stockBinNode})
                TreeView1.Nodes.AddRange(New TreeNode() {stockCategoryNode})
                TreeView1.Nodes.AddRange(New TreeNode() {TurnoverNode, DateRangeNode, GroupByNode})


                'now add the controls we need to the options pane
                addTurnoverSelector()
                addDateSelector()
                addMessagePanel()
                addStockCatSelector()
                addBinSelector()
            Case eReportType.CodesList, eReportType.CodesListPerBin
                'Add bin and category nodes
                'Now add the child nodes we need
                TreeView1.Nodes.AddRange(New TreeNode() {stockBinNode})
                TreeView1.Nodes.AddRange(New TreeNode() {stockCategoryNode})
                TreeView1.Nodes.AddRange(New TreeNode() {GroupByNode})


                'Now add the controls we need to the options pane


                addStockCatSelector()
                addBinSelector()
                addMessagePanel()
            Case eReportType.CodeTables
                ' Add only one node with tables 

                TreeView1.Nodes.AddRange(New TreeNode() {stockTablesNode})

                'Add the stockTables Selector 
                AddIncludeSelector()
            Case Else
                'Add bin and category nodes
                'Now add the child nodes we need
                TreeView1.Nodes.AddRange(New TreeNode() {stockBinNode})
                TreeView1.Nodes.AddRange(New TreeNode() {stockCategoryNode})

                addStockCatSelector()
                addBinSelector()
                addMessagePanel()
        End Select

        'Add the group by selector for all the nodes the need it
        stockGroupBySelection = New StockGroupBy
        stockGroupBySelection.Dock = DockStyle.Fill
        ' All panes dock to fill pnlOptions and overlap, so only the one brought to front by the
        ' tree selection is visible. The group-by pane is always created, but for code tables it
        ' is never shown or read.
        If reportType <> eReportType.CodeTables Then pnlOptions.Controls.Add(stockGroupBySelection)
    End Sub

    Public Property RepType() As eReportType
        Get
            Return reportType
        End Get
        Set(ByVal Value As eReportType)
            'set the flag
            reportType = Value

            'now seup the nodes
            setupTreeNodes()
        End Set
    End Property


    Private Sub TreeView1_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect
        Dim nodeName As String = TreeView1.SelectedNode.Text

        ' The category and bin selectors are not null-checked. Every type except CodeTables
        ' creates them, and the CodeTables tree has no such nodes.
        If nodeName = KEY_CAT_NODE Then
            stockCatSelector.BringToFront()
        ElseIf nodeName = KEY_BIN_NODE Then
            binSearchSelect.BringToFront()
        ElseIf nodeName = KEY_GROUP_NODE Then
            If Not stockGroupBySelection Is Nothing Then stockGroupBySelection.BringToFront()
        ElseIf nodeName = KEY_DATE_NODE Then
            If Not dateRangeSelect Is Nothing Then dateRangeSelect.BringToFront()
        ElseIf nodeName = KEY_TURNOVER_NODE Then
            If Not stockTurnoverSelect Is Nothing Then stockTurnoverSelect.BringToFront()
        ElseIf nodeName = "Include" Then
            If Not stockTablesSelector Is Nothing Then stockTablesSelector.BringToFront()
        End If
    End Sub

    Public Property WindowsManager() As BRAROZO.SME.Financials.Win.WinManager.finWindowsManager
        Get
            Return m_oForms
        End Get
        Set(ByVal Value As BRAROZO.SME.Financials.Win.WinManager.finWindowsManager)
            m_oForms = Value
        End Set
    End Property


    ''' <summary>
    ''' Called for every form activated in the application, but it only acts when this form is the
    ''' active one. The first activation loads the stock toolbar and keeps its tool collections, and
    ''' later ones rebuild the toolbar from those kept collections.
    ''' </summary>
    Protected Sub FormActivate(ByVal ActiveForm As Form)

        'Declare the common functions class
        Dim cmnStockFuncs As New CommonStockFuncs(appBookkeeping)

        If ActiveForm Is Me Then
            'Call the create popup toolbar function - empty tools collection passed
            If localToolbarCreated Then
                cmnStockFuncs.CreateSpecificToolbar(ToolsToInsert, Nothing, NewPopupButtonsToInsert, CommonStockFuncs.stockToolbar, CommonStockFuncs.stockToolbarManager)
            Else
                'Call the load stock functions
                cmnStockFuncs.LoadStockToolbar(CommonStockFuncs.stockToolbar, CommonStockFuncs.stockToolbarManager, CommonStockFuncs.FormType.StockReports)

                'Add the collections of tools so far to the localised collections
                ToolsToInsert = cmnStockFuncs.collToolsToInsert
                NewPopupButtonsToInsert = cmnStockFuncs.collPopupButtonsToInsert

                'Set the toolbars created state to true
                localToolbarCreated = True
            End If
        End If

        cmnStockFuncs = Nothing
    End Sub

    Private Sub ReportSelectOptions_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed

        Dim ctrl As Control
        For Each ctrl In Controls
            ctrl.Dispose()
        Next
        ' Without this, the shared event would still call FormActivate on a disposed form.
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnGenericFormActivateEvent, AddressOf Me.FormActivate

    End Sub

    Private Sub addStockCatSelector()

        stockCatSelector = New StockCategorySearchAndSelect()
        stockCatSelector.connectString = connectionString
        stockCatSelector.Dock = DockStyle.Fill
        pnlOptions.Controls.Add(stockCatSelector)

    End Sub

    Private Sub addBinSelector()

        binSearchSelect = New BinSearchAndSelect()
        binSearchSelect.connectString = connectionString
        binSearchSelect.Dock = DockStyle.Fill
        pnlOptions.Controls.Add(binSearchSelect)


    End Sub

    Private Sub AddIncludeSelector()
        stockTablesSelector = New StockTables()
        pnlOptions.Controls.Add(stockTablesSelector)

    End Sub

    Private Sub addTurnoverSelector()
        stockTurnoverSelect = New StockTurnoverSelection()
        stockTurnoverSelect.Dock = DockStyle.Fill
        pnlOptions.Controls.Add(stockTurnoverSelect)

    End Sub


    Private Sub addDateSelector()
        dateRangeSelect = New DateSelector()
        dateRangeSelect.setAppEngine = appBookkeeping
        dateRangeSelect.Dock = DockStyle.Fill
        pnlOptions.Controls.Add(dateRangeSelect)

    End Sub

    Private Sub addMessagePanel()

        userMessage = New MessagePanel()
        userMessage.Dock = DockStyle.Fill
        pnlOptions.Controls.Add(userMessage)

    End Sub

    Private Sub ReportSelectOptions_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        HelpProvider1.HelpNamespace = Application.StartupPath & "\bkhelp.chm"
        Dim ctrl As Control
        ' Only the form's direct children, the three panels, are visited, so nested controls get
        ' no keyword of their own.
        For Each ctrl In Controls
            HelpProvider1.SetHelpKeyword(ctrl, "report_criteria.htm")
            HelpProvider1.SetHelpNavigator(ctrl, HelpNavigator.Find)
        Next

        ' The add order fixes the indexes: 0 is the stock image for normal nodes and 1 is the up
        ' image for the selected node.
        ImageList1.Images.Add(Financials.Win.Tools.Images.Image(Financials.Win.Tools.ImageName.Stock))
        ImageList1.Images.Add(Financials.Win.Tools.Images.Image(Financials.Win.Tools.ImageName.Up))


        TreeView1.ImageList = ImageList1
        TreeView1.ImageIndex = 0
        TreeView1.SelectedImageIndex = 1
        TreeView1.ShowPlusMinus = False
        TreeView1.ShowLines = False

        Select Case (reportType)
            Case eReportType.CodesList
                Text = "Stock Code List, Report Options"
            Case eReportType.CodesListPerBin
                Text = "Stock Code List, Report Options"
            Case eReportType.CodeTables
                Text = "Stock Code Tables, Report Options"
            Case eReportType.Pricelist
                Text = "Stock Price List, Report Options"
            Case eReportType.ReorderList
                Text = "Stock Reorder List, Report Options"
            Case eReportType.Turnover
                Text = "Stock Turnover, Report Options"
            Case eReportType.Valuation
                Text = "Stock Valuation, Report Options"

        End Select

        ' Selecting a node raises AfterSelect, which brings the matching pane to the front.
        ' TreeView is Nothing for a node that was never added, so RepType must be set before Load.
        If reportType = eReportType.CodeTables Then
            stockTablesNode.TreeView.SelectedNode = stockTablesNode
            stockTablesNode.TreeView.Focus()
        Else
            stockBinNode.TreeView.SelectedNode = stockBinNode
            stockBinNode.TreeView.Focus()
        End If

    End Sub

    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click

        'Create a report viewer object
        Dim nReportType As New ReportViewer
        'Collection for the report object to hold params
        Dim colParams As Collection
        ' Items are added without keys, so only their order identifies them: bins, categories,
        ' filter text, grouping, then the turnover or code-table values.
        colParams = New Collection
        Dim binColl As New Collection
        Dim catColl As New Collection
        Dim strDateDescription, startDate As String
        Dim strFilter As String

        'Now build the collection
        Dim reportViewer As New ReportViewer()

        'Create the bin and category collection
        If Me.reportType <> eReportType.CodeTables Then

            'Create the bin and category collection
            createBinCollection(binColl)
            ' The bin and category collections are added even when empty, so the later entries
            ' keep the same positions when nothing is picked.
            colParams.Add(binColl)
            createCatCollection(catColl)
            colParams.Add(catColl)

        End If

        'add the bin, category filterby 
        If catColl.Count > 0 And binColl.Count > 0 Then
            ' With no bins and no categories picked, strFilter stays Nothing and is still added
            ' below.
            strFilter = "Filtered By: Category and Bin"
        ElseIf catColl.Count > 0 Then
            strFilter = "Filter By: Category"
        ElseIf binColl.Count > 0 Then
            strFilter = "Filter By: Bin"
        End If


        ' Create the Order By Parameter
        If Me.reportType <> eReportType.CodeTables Then

            colParams.Add(strFilter)

            If Me.stockGroupBySelection.rbBin.Checked Then
                colParams.Add("Bin")
            ElseIf Me.stockGroupBySelection.rbCategory.Checked Then
                colParams.Add("Category")
            ElseIf Me.stockGroupBySelection.rbNoGrouping.Checked Then
                colParams.Add("None")
            End If
        End If

        'Now add the parameters for the different reports

        If Me.reportType = eReportType.Turnover Then

            'add the grouping option
            If Me.stockTurnoverSelect.rbQty.Checked Then
                colParams.Add(True)
            Else
                colParams.Add(False)
            End If
            'The report type  
            colParams.Add(Me.dateRangeSelect.reportTypeNumber)
            'The date range Description
            Me.dateRangeSelect.GetRangeDesc(strDateDescription, startDate)
            'add date description to collection
            colParams.Add(strDateDescription)

            'add the start date to the collection	
            colParams.Add(startDate)
            'add the end date to the collection
            If dateRangeSelect.rbAll.Checked = True Then
                ' "All" spans from this fixed early date to the application run date.
                colParams.Add("01/01/1900")
                colParams.Add(appBookkeeping.RunDate)
            ElseIf dateRangeSelect.rbCurrent.Checked = True Then
                ' The current period is sent as both ends of the range, as a period ID rather than
                ' a date.
                colParams.Add(appBookkeeping.CurrentStockPeriodID)
                colParams.Add(appBookkeeping.CurrentStockPeriodID)
            ElseIf dateRangeSelect.rbDateRange.Checked = True Then
                colParams.Add(dateRangeSelect.StartingDate)
                colParams.Add(dateRangeSelect.EndingDate)
            Else
                ' Any other choice sends period values instead of dates, so the meaning of the
                ' last pair depends on which option is checked.
                colParams.Add(dateRangeSelect.StartingPeriod)
                colParams.Add(dateRangeSelect.EndingPeriod)
            End If

        ElseIf reportType = eReportType.CodeTables Then
            colParams.Add(stockTablesSelector.Categories)
            colParams.Add(stockTablesSelector.Bins)
            colParams.Add(stockTablesSelector.Units)
        End If

        'Set the Select Case to create the report required
        Dim reportTitle As String

        ' nReportType does not follow the enum values. For example, Valuation (3) maps to 2,
        ' Turnover (4) maps to 3 and ReorderList (6) maps to 4.
        Select Case reportType
            Case eReportType.CodesList
                reportTitle = "Report Stock Codes List"
                reportViewer.nReportType = BRAROZO.SME.Reports.UI.Win.ReportViewer.eReportType.StockCodesList
            Case eReportType.CodesListPerBin
                reportTitle = "Report Stock Codes Per Bin"
                reportViewer.nReportType = BRAROZO.SME.Reports.UI.Win.ReportViewer.eReportType.StockCodesListPerBin
            Case eReportType.Turnover
                reportViewer.nReportType = BRAROZO.SME.Reports.UI.Win.ReportViewer.eReportType.StockTurnover
                reportTitle = "Report Stock Turnover"
            Case eReportType.Valuation
                reportTitle = "Report Stock Valuation"
                reportViewer.nReportType = BRAROZO.SME.Reports.UI.Win.ReportViewer.eReportType.StockValuation
            Case eReportType.Pricelist
                reportTitle = "Report Stock Price List"
                reportViewer.nReportType = BRAROZO.SME.Reports.UI.Win.ReportViewer.eReportType.StockPriceList
            Case eReportType.ReorderList
                reportTitle = "Report Stock Reorder Level"
                reportViewer.nReportType = BRAROZO.SME.Reports.UI.Win.ReportViewer.eReportType.StockReorderList
            Case eReportType.CodeTables
                reportTitle = "Report Stock Code Tables"
                reportViewer.nReportType = BRAROZO.SME.Reports.UI.Win.ReportViewer.eReportType.StockCodeTables
        End Select


        'check to see if the forms manager has been set
        If m_oForms Is Nothing Then
            ' When no windows manager has been supplied, one is built on the parent form.
            m_oForms = New BRAROZO.SME.Financials.Win.WinManager.finWindowsManager(Me.ParentForm)
        End If

        ''assign the Appengine to the report run by the criteria selection screen
        '' - cascades through eventually to the params class from which fields are retrieved.
        reportViewer.setAppEngine = appBookkeeping

        'assign the report parameter collection to the reportviewer object
        reportViewer.reportParameters = colParams
        'dock the rpt to fill
        reportViewer.Dock = DockStyle.Fill

        'Create the generic form window
        m_oForms.CreateForm(reportViewer, "Generic", reportTitle, BRAROZO.SME.Financials.Win.WinManager.GenericForm.genTabs.Introduction, BRAROZO.SME.Financials.Win.WinManager.GenericForm.genTabs.ShowAllTabs, "NO GUID", DuplicateFormTypes.dft_NoDuplicates)

        ' The dialog closes as soon as the report window has been created.
        Me.Close()

    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub createBinCollection(ByRef binColl As Collection)

        ' binColl stays empty unless "print selected" is chosen.
        If binSearchSelect.rbPrintSelected.Checked Then

            'loop through all the selected bins in the stock bin seletor and create a collection of the selected bins
            Dim binID As Integer
            Dim bin As cBin
            Dim row As Infragistics.Win.UltraWinGrid.UltraGridRow
            For Each row In binSearchSelect.BinList1.grdBinList.Rows
                ' The grid's Selected cell is read as text, and only "TRUE", ignoring case and
                ' surrounding spaces, counts as selected.
                If row.Cells.Item("Selected").Text.Trim.ToUpper = "TRUE" Then
                    ' row.Index indexes the bound cBinList directly, so this picks the right bin
                    ' only while the grid rows stay in list order.
                    bin = CType(binSearchSelect.BinList1.grdBinList.DataSource, cBinList).Item(row.Index)
                    binID = bin.BinID
                    binColl.Add(binID)
                End If
            Next

        End If

    End Sub

    Private Sub createCatCollection(ByRef catColl As Collection)

        ' catColl stays empty unless "print selected" is chosen on the category selector.
        If Me.stockCatSelector.rbPrintSelected.Checked Then

            'Loop through all the selected categories in the stock category seletor and create a collection of the selected categories
            Dim catCode As String
            Dim cat As cStockCategory
            Dim row As Infragistics.Win.UltraWinGrid.UltraGridRow
            For Each row In Me.stockCatSelector.CCategoryGrid1.grdCatList.Rows
                If row.Cells.Item("Selected").Text.Trim.ToUpper = "TRUE" Then
                    ' The same rule as for bins applies: row.Index must match the position in
                    ' cStockCatList.
                    cat = CType(Me.stockCatSelector.CCategoryGrid1.grdCatList.DataSource, cStockCatList).Item(row.Index)
                    catCode = cat.Code
                    catColl.Add(catCode)
                End If
            Next

        End If

    End Sub

End Class
