' Shows the company's stock items in the lvwStockRecs list and acts as the hub for stock screens,
' opening detail, goods-in/out, code-table and report windows in response to application-wide
' events. The constructor attaches handlers to shared events on the Events class, and Disposed
' removes the same set. Load fills the list from the database, builds the toolbar and right-click
' menu, and applies an initial sort. setAppEngine must be assigned before Load, because it
' supplies the connection string and the engine passed to every screen. Screens are hosted through
' a finWindowsManager that each handler creates on first use if none was supplied.
Imports BRAROZO.SME.Financials.Win.WinManager
Imports BRAROZO.SME.Stock.BusinessLogic
Imports BRAROZO.SME.Codes.BusinessLogic
Imports System.Windows.Forms
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinToolbars
Imports BRAROZO.SME.Financials.Win.Tools
Imports BRAROZO.SME.Financials.Win.Events
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Reports.UI.Win
Imports BRAROZO.SME.Codes.UI.Win
Imports System.Text

Public Class StockListView

    ' Define Reference to Events Class, to allow event handling.
    Public Shared WithEvents m_Events As New BRAROZO.SME.Financials.Win.Events.Events()

    Dim appBookkeeping As appEngine
    ''' <summary>
    ''' This is filled only by the setAppEngine setter. Every Populate, PopulateByItem and cStock
    ''' constructor in this class reads it.
    ''' </summary>
    Dim connectionString As String
    ''' <summary>
    ''' ChangeStockItem replaces this whole object with a freshly populated list rather than editing
    ''' it.
    ''' </summary>
    Dim StockList As New cStockList
    Dim StockLevelList As New cStockLevelList
    ''' <summary>
    ''' The key "StockContext" must match the key passed to ShowPopup on a right mouse-up.
    ''' </summary>
    Dim mnuPopup As New PopupMenuTool("StockContext")
    Dim toolsColl As Collection
    ''' <summary>
    ''' It is created lazily from ParentForm in most handlers, and from ParentForm.ParentForm in
    ''' DeleteStockItem and PerformSingleClick, unless it was supplied through WindowsManager.
    ''' </summary>
    Private m_oForms As finWindowsManager
    Dim m_Funcs As New BRAROZO.SME.Functions.Functions
    ''' <summary>
    ''' SortList keeps at most one of these two flags True; the True one records which column was
    ''' last sorted ascending.
    ''' </summary>
    Dim sortCodeAscending As Boolean
    Dim sortDescAscending As Boolean

    Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' These handlers hang off shared events, so they outlive the control unless Disposed
        ' removes each one; otherwise the shared events would keep this instance reachable and
        ' keep calling it.
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockNewItemEvent, AddressOf Me.NewStockItem
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockOpenItemEvent, AddressOf Me.OpenStockItem
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockItemChangeEvent, AddressOf Me.ChangeStockItem
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockDeleteItemEvent, AddressOf Me.DeleteStockItem
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockGoodsReceivedEvent, AddressOf Me.GoodsReceived
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockGoodsDispatchedEvent, AddressOf Me.GoodsDispatched
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockViewCodeTablesEvent, AddressOf Me.ViewStockCodeTables

        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnReportStockCodesListEvent, AddressOf Me.ReportStockCodesList
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnReportStockCodesListPerBinEvent, AddressOf Me.ReportStockCodesListPerBin
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnReportStockValuationEvent, AddressOf Me.ReportStockValuation
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnReportStockTurnoverEvent, AddressOf Me.ReportStockTurnover
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnReportStockReorderListEvent, AddressOf Me.ReportStockReorderList
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnReportStockPriceListEvent, AddressOf Me.ReportStockPriceList
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnReportStockCodeTablesEvent, AddressOf Me.ReportStockCodeTables
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnReportStockAuditTrailsEvent, AddressOf Me.ReportStockAuditTrails

        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnGenericFormActivateEvent, AddressOf Me.selectActiveStockItem
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockListRowChangeEvent, AddressOf Me.SelectRow

    End Sub

    Property WindowsManager() As finWindowsManager
        Get
            Return m_oForms
        End Get
        Set(ByVal Value As finWindowsManager)
            m_oForms = Value
        End Set
    End Property

    'Mutator used to set the appEngine object for this instance.
    Public Property setAppEngine() As appEngine
        Get
            Return appBookkeeping
        End Get
        Set(ByVal Value As appEngine)
            appBookkeeping = Value
            ' The connection string is read once, when the engine is assigned; later lists and
            ' cStock objects use this copy.
            connectionString = appBookkeeping.ConnectionBroker
        End Set
    End Property

    ''' <summary>
    ''' createContextMenu overwrites this collection during Load, so a collection assigned before
    ''' Load is replaced.
    ''' </summary>
    Public Property setToolsColl() As Collection
        Get
            Return toolsColl
        End Get
        Set(ByVal Value As Collection)
            toolsColl = Value
        End Set
    End Property

    Private Sub StockListView_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' This needs connectionString, so setAppEngine must already have been assigned when the
        ' control loads.
        StockList.Populate(connectionString)

        lvwStockRecs.ItemList = StockList

        lvwStockRecs.Columns(0).Width = 80
        lvwStockRecs.Columns(1).Width = 300

        createContextMenu()
        ' Clearing the flag makes the following SortList(0) take its ascending branch, so the list
        ' opens sorted ascending by code.
        sortCodeAscending = False
        SortList(0)
    End Sub

    ''' <summary>
    ''' The popup tool is registered with the toolbar manager before any buttons. Each button from
    ''' CreateStockButtons is then added both to the manager and to the popup, so the same tools
    ''' appear in the toolbar and in the right-click menu.
    ''' </summary>
    Private Sub createContextMenu()
        Dim button As Infragistics.Win.UltraWinToolbars.ButtonTool
        Dim objTools As Financials.Win.Tools.Tools


        ' Create a toolbar instance from the Toolbar  Manager Tools, 
        ' and add into the collection of tools, to be added to the context menu.
        'Create the context menu and add the main tool to the manager.
        stockToolbarManager.Tools.Add(mnuPopup)

        'Get the tools to be added.
        objTools = New Financials.Win.Tools.Tools(appBookkeeping)
        toolsColl = objTools.CreateStockButtons(True, False)

        For Each button In toolsColl
            'add this tool to both the context menu and the toolbar itself.
            stockToolbarManager.Tools.Add(button)
            mnuPopup.Tools.Add(button)
        Next
    End Sub

    ''' <summary>
    ''' This removes exactly the handlers attached in the constructor.
    ''' </summary>
    Private Sub StockListView_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        lvwStockRecs.Dispose()

        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockNewItemEvent, AddressOf Me.NewStockItem
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockOpenItemEvent, AddressOf Me.OpenStockItem
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockItemChangeEvent, AddressOf Me.ChangeStockItem
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockDeleteItemEvent, AddressOf Me.DeleteStockItem
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockGoodsReceivedEvent, AddressOf Me.GoodsReceived
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockGoodsDispatchedEvent, AddressOf Me.GoodsDispatched
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockViewCodeTablesEvent, AddressOf Me.ViewStockCodeTables

        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnReportStockCodesListEvent, AddressOf Me.ReportStockCodesList
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnReportStockCodesListPerBinEvent, AddressOf Me.ReportStockCodesListPerBin
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnReportStockValuationEvent, AddressOf Me.ReportStockValuation
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnReportStockTurnoverEvent, AddressOf Me.ReportStockTurnover
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnReportStockReorderListEvent, AddressOf Me.ReportStockReorderList
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnReportStockPriceListEvent, AddressOf Me.ReportStockPriceList
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnReportStockCodeTablesEvent, AddressOf Me.ReportStockCodeTables
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnReportStockAuditTrailsEvent, AddressOf Me.ReportStockAuditTrails

        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnGenericFormActivateEvent, AddressOf Me.selectActiveStockItem
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockListRowChangeEvent, AddressOf Me.SelectRow
    End Sub

    Private Sub lvwStockRecs_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwStockRecs.DoubleClick
        If Not m_Funcs Is Nothing Then
            ' This stops the timer that a left mouse-up configured, so the double-click open is
            ' the only action taken.
            m_Funcs.StopTimer()
        End If

        ' The event reaches this class's OpenStockItem, and any other subscriber, through the
        ' shared handler rather than a direct call.
        m_Events.FireStockOpenItemEvent()
    End Sub

    Private Sub lvwStockRecs_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvwStockRecs.MouseUp
        Select Case e.Button
            Case MouseButtons.Left
                If Not m_Funcs Is Nothing Then
                    ' Each left mouse-up re-arms the timer on m_Funcs with this control.
                    m_Funcs.ConfigureTimer(Me)
                End If
            Case MouseButtons.Right
                stockToolbarManager.ShowPopup("StockContext")
        End Select
    End Sub

    ''' <summary>
    ''' The sort is on the clicked column, so each click on the same header reverses its
    ''' order.
    ''' </summary>
    Private Sub lvwStockRecs_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvwStockRecs.ColumnClick
        SortList(e.Column)
    End Sub

    ''' <summary>
    ''' Column 0 toggles on sortCodeAscending, and every other column shares sortDescAscending. Each
    ''' branch clears the other flag. Example: after Load the code column is ascending. A click on
    ''' column 0 turns it descending. A click on column 1 then sorts ascending, because its flag was
    ''' False, and clears the code flag. A further click on column 0 sorts ascending again.
    ''' </summary>
    Private Sub SortList(ByVal Column As Integer)
        Dim itemComparer As BRAROZO.SME.Functions.ListViewItemComparer

        itemComparer = New BRAROZO.SME.Functions.ListViewItemComparer(Column)

        If Column = 0 Then
            If sortCodeAscending = True Then
                itemComparer.sortAscending = False
                sortCodeAscending = False
                sortDescAscending = False
            Else
                itemComparer.sortAscending = True
                sortCodeAscending = True
                sortDescAscending = False
            End If
        Else
            If sortDescAscending = True Then
                itemComparer.sortAscending = False
                sortDescAscending = False
                sortCodeAscending = False
            Else
                itemComparer.sortAscending = True
                sortDescAscending = True
                sortCodeAscending = False
            End If
        End If

        ' Assigning a new comparer and calling Sort reorders the rows at once. The comparer stays
        ' installed for later sorting.
        lvwStockRecs.ListViewItemSorter = itemComparer
        lvwStockRecs.Sort()
    End Sub

    ''' <summary>
    ''' Adding is refused while the current company is in ClientSyncAdd mode. Otherwise a new
    ''' details screen opens with a blank cStock and an empty level list.
    ''' </summary>
    Protected Sub NewStockItem()
        If appBookkeeping.CurrentCompany.CurrentMode <> BRAROZO.SME.EditingMode.ClientSyncAdd Then

            Dim objStockDetails As StockDetailsNew
            Dim objStock As New cStock(connectionString)
            Dim objStockLevelList As New cStockLevelList


            objStockDetails = New StockDetailsNew

            If m_oForms Is Nothing Then
                m_oForms = New finWindowsManager(Me.ParentForm)
            End If
            objStockDetails.WindowsManager = m_oForms

            'Set the stock level list for this screen, and set the formDirty property to False Initially.
            objStockDetails.setAppEngine = Me.appBookkeeping
            objStockDetails.Dock = System.Windows.Forms.DockStyle.Fill
            objStockDetails.setStockBO = objStock
            objStockDetails.setStockLevelBO = objStockLevelList

            ' The key "NO GUID" leaves this screen unkeyed by any StockID, so OpenForm and
            ' GetFormByGuid lookups by ID do not find it.
            m_oForms.CreateForm(objStockDetails, "Stock", "Add New Stock Item", GenericForm.genTabs.Introduction, GenericForm.genTabs.ShowAllTabs, "NO GUID", BRAROZO.SME.DuplicateFormTypes.None)

        Else
            MsgBox("You cannot create new stock items while in this Client Synchronisation mode", MsgBoxStyle.OKOnly + MsgBoxStyle.Exclamation, "Operation Not Allowed")
        End If
    End Sub

    Protected Sub OpenStockItem()

        ' The control's name is written to the console on every open request.
        Console.WriteLine(Me.Name)

        'Proceed if there is at least one item.
        If lvwStockRecs.Items.Count > 0 Then

            'Make sure at least one item is selected.
            If lvwStockRecs.SelectedItems.Count > 0 Then
                Dim objLastSelectedListViewItem As ListViewItem
                Dim objStockDetails As StockDetailsExisting
                Dim objStock As New cStock(connectionString)
                Dim objStockLevelList As New cStockLevelList

                objLastSelectedListViewItem = New System.Windows.Forms.ListViewItem

                objStockDetails = New StockDetailsExisting

                If m_oForms Is Nothing Then
                    m_oForms = New finWindowsManager(Me.ParentForm)
                End If
                objStockDetails.WindowsManager = m_oForms

                objStockDetails.setAppEngine = Me.appBookkeeping
                objStockDetails.Dock = System.Windows.Forms.DockStyle.Fill

                ' This replaces the blank cStock created above with the Tag object of the last
                ' selected row. Its StockID then drives the level lookup and the form key.
                objStock = GetSelectedItem(False)
                objStockLevelList.PopulateByItem(connectionString, objStock.StockID)

                objStockDetails.setStockBO = objStock
                objStockDetails.setStockLevelBO = objStockLevelList

                'add the form to the windows manager and the main form.
                If Not m_oForms.OpenForm(CStr(objStock.StockID), "", BRAROZO.SME.DuplicateFormTypes.None) Then
                    m_oForms.CreateForm(objStockDetails, "Stock", "Stock Item: " & objStock.Code, GenericForm.genTabs.Introduction, GenericForm.genTabs.ShowAllTabs, CStr(objStock.StockID), BRAROZO.SME.DuplicateFormTypes.None)
                End If

                'Refresh the Codes listview
                lvwStockRecs.Update()
            Else
                System.Windows.Forms.MessageBox.Show("A Stock Item has not been selected to open.", "Open Stock Item", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning)
            End If
        Else
            System.Windows.Forms.MessageBox.Show("There are no Stock Items to open.", "Open Stock Item", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning)
        End If
    End Sub

    Protected Sub ChangeStockItem()
        ' The rows are cleared first so the reloaded list does not sit alongside the old rows. The
        ' whole list is then re-read from the database, not just the changed row.
        lvwStockRecs.Items.Clear()
        StockList = Nothing
        StockList = New cStockList

        StockList.Populate(connectionString)

        lvwStockRecs.ItemList = StockList
        lvwStockRecs.Refresh()
    End Sub

    ''' <summary>
    ''' Deletion runs in two passes. The first pass collects the codes of all selected items and
    ''' checks every stock level of each. Only if no level anywhere is non-zero, and the user
    ''' confirms, does the second pass delete anything.
    ''' </summary>
    Protected Sub DeleteStockItem()
        Dim i As Integer
        Dim dblStockLevel As Double
        Dim objStockForm As GenericForm
        Dim lviDeleteItem As ListViewItem
        Dim objStockItem As cStock
        Dim objStockLevel As cStockLevel
        Dim objStockList As cStockLevelList
        Dim sbCodes As StringBuilder
        Dim sbNonZeroLevelCodes As StringBuilder
        Dim nStockID As Integer
        Dim bNonZeroLevelExists As Boolean

        'Only proceed if we have focus
        If lvwStockRecs.Focus Then

            ' Only proceed if there is at least one item.
            If lvwStockRecs.Items.Count > 0 Then

                ' Make sure at least one item is selected.
                If lvwStockRecs.SelectedItems.Count > 0 Then

                    objStockItem = New cStock(connectionString)
                    objStockList = New cStockLevelList
                    objStockLevel = New cStockLevel(connectionString)
                    lviDeleteItem = New ListViewItem
                    objStockForm = New GenericForm
                    sbCodes = New StringBuilder
                    sbNonZeroLevelCodes = New StringBuilder
                    bNonZeroLevelExists = False

                    ' Get the Selected ListView Item.
                    For i = 1 To lvwStockRecs.SelectedItems.Count
                        ' SelectedItems is zero-based, hence the i - 1 inside a loop that runs
                        ' from 1.
                        lviDeleteItem = lvwStockRecs.SelectedItems(i - 1)
                        ' Every row's Tag is expected to hold its cStock. The cast fails for any
                        ' other Tag.
                        objStockItem = CType(lviDeleteItem.Tag, cStock)
                        nStockID = objStockItem.StockID

                        If sbCodes.Length > 0 Then
                            sbCodes.Append("," & objStockItem.Code)
                        Else
                            sbCodes.Append(objStockItem.Code)
                        End If

                        objStockList.PopulateByItem(connectionString, nStockID)

                        For Each objStockLevel In objStockList
                            dblStockLevel = objStockLevel.CurrentLevel

                            ' Example: if items A and B are selected and one of B's levels has a
                            ' CurrentLevel of 5, that level's Code is added to the list, the
                            ' warning is shown, and neither A nor B is deleted.
                            If dblStockLevel <> 0 Then
                                bNonZeroLevelExists = True
                                If sbNonZeroLevelCodes.Length > 0 Then
                                    sbNonZeroLevelCodes.Append("," & objStockLevel.Code)
                                Else
                                    sbNonZeroLevelCodes.Append(objStockLevel.Code)
                                End If

                            End If

                        Next
                    Next

                    If bNonZeroLevelExists Then
                        System.Windows.Forms.MessageBox.Show("You can not delete stock item(s) that have a non-zero current stock level!" & ControlChars.NewLine & "The stock item(s) " & sbNonZeroLevelCodes.ToString & " have non-zero current stock level." & ControlChars.NewLine & "You must use the stock transactions screen to bring the current level to zero.", "Delete Stock Item(s)", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning)

                    Else
                        ' Proceed ONLY if the user confirms the Delete.
                        If System.Windows.Forms.MessageBox.Show("Are you sure you wish to delete the stock items(s): " & sbCodes.ToString & "?", "Confirm Delete", System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question) = DialogResult.Yes Then

                            ' Ok. Vanquish all stock details!

                            ' Remove associated Stock Levels.
                            For Each objStockLevel In objStockList
                                objStockLevel.Refresh()
                                objStockLevel.Delete()
                            Next

                            ' Delete the Stock Code itself.
                            For i = 1 To lvwStockRecs.SelectedItems.Count
                                lviDeleteItem = lvwStockRecs.SelectedItems(i - 1)
                                objStockItem = CType(lviDeleteItem.Tag, cStock)
                                ' Each selected row's cStock deletes itself. The rows themselves
                                ' are left for the list reload that the change event triggers.
                                objStockItem.Delete()
                            Next

                            ' Now let's tidy up the GUI!

                            ' Check whether the StockDetails window exists.
                            If m_oForms Is Nothing Then
                                m_oForms = New finWindowsManager(Me.ParentForm.ParentForm)
                            End If
                            ' nStockID still holds the StockID of the last row visited in the
                            ' first loop. Only the form keyed by that ID is looked up and closed.
                            objStockForm = m_oForms.GetFormByGuid(CStr(nStockID), BRAROZO.SME.DuplicateFormTypes.None)

                            ' If Open, then close the Window.
                            If Not objStockForm Is Nothing Then
                                objStockForm.Close()
                            End If

                            ' Fire the change list event in case anything in that List's events needs to act upon it.
                            m_Events.FireStockItemChangeEvent()

                        End If
                    End If

                Else
                    System.Windows.Forms.MessageBox.Show("A Stock Item has not been selected to delete.", "Delete Stock Item", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning)
                End If
            Else
                System.Windows.Forms.MessageBox.Show("There are no Stock Items to delete.", "Delete Stock Item", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning)
            End If
        End If

    End Sub

    Protected Sub GoodsReceived()
        Dim objStockTrans As StockMovements


        objStockTrans = New StockMovements

        If m_oForms Is Nothing Then
            m_oForms = New finWindowsManager(Me.ParentForm)
        End If

        objStockTrans.setAppEngine = Me.appBookkeeping
        ' Goods-in and goods-out share the StockMovements screen. Only this form type ("IN" here,
        ' "OUT" in GoodsDispatched) and the window title differ.
        objStockTrans.setFormType = "IN"
        objStockTrans.WindowsManager = m_oForms
        objStockTrans.Dock = System.Windows.Forms.DockStyle.Fill

        m_oForms.CreateForm(objStockTrans, "Stock", "Receive Goods", GenericForm.genTabs.Introduction, GenericForm.genTabs.ShowAllTabs, "NO GUID", BRAROZO.SME.DuplicateFormTypes.None)
    End Sub

    Protected Sub GoodsDispatched()
        Dim objStockTrans As StockMovements


        objStockTrans = New StockMovements

        If m_oForms Is Nothing Then
            m_oForms = New finWindowsManager(Me.ParentForm)
        End If

        objStockTrans.setAppEngine = Me.appBookkeeping
        objStockTrans.setFormType = "OUT"
        objStockTrans.WindowsManager = m_oForms
        objStockTrans.Dock = System.Windows.Forms.DockStyle.Fill

        m_oForms.CreateForm(objStockTrans, "Stock", "Dispatch Goods", GenericForm.genTabs.Introduction, GenericForm.genTabs.ShowAllTabs, "NO GUID", BRAROZO.SME.DuplicateFormTypes.None)
    End Sub

    Protected Sub ViewStockCodeTables()
        Dim objStockCodes As StockCodes

        objStockCodes = New StockCodes()

        If m_oForms Is Nothing Then
            m_oForms = New finWindowsManager(Me.ParentForm)
        End If

        objStockCodes.WindowsManager = m_oForms
        objStockCodes.Dock = System.Windows.Forms.DockStyle.Fill

        objStockCodes.setAppEngine = Me.appBookkeeping

        ' The fixed key "Code Tables" ties this screen to a constant string rather than a StockID.
        m_oForms.CreateForm(objStockCodes, "Stock", "View Stock Codes", GenericForm.genTabs.Introduction, GenericForm.genTabs.ShowAllTabs, "Code Tables", BRAROZO.SME.DuplicateFormTypes.None)

    End Sub

    Protected Sub ReportStockCodesList()
        ' Every report handler except the audit trail opens the modal options dialog with its own
        ' report type.
        LaunchReportOptions(ReportSelectOptions.eReportType.CodesList)

    End Sub

    Protected Sub ReportStockCodesListPerBin()
        LaunchReportOptions(ReportSelectOptions.eReportType.CodesListPerBin)

    End Sub

    Protected Sub ReportStockValuation()
        LaunchReportOptions(ReportSelectOptions.eReportType.Valuation)

    End Sub

    Protected Sub ReportStockTurnover()
        LaunchReportOptions(ReportSelectOptions.eReportType.Turnover)

    End Sub

    Protected Sub ReportStockReorderList()
        LaunchReportOptions(ReportSelectOptions.eReportType.ReorderList)

    End Sub

    Protected Sub ReportStockPriceList()
        LaunchReportOptions(ReportSelectOptions.eReportType.Pricelist)
    End Sub

    Protected Sub ReportStockCodeTables()
        LaunchReportOptions(ReportSelectOptions.eReportType.CodeTables)

    End Sub

    Protected Sub ReportStockAuditTrails()
        ' The audit trail skips the options dialog and opens a report viewer directly in a hosted
        ' window.
        LaunchReport(ReportViewer.eReportType.StockAuditTrails, "Report Stock Audit Trails")

    End Sub

    ''' <summary>
    ''' This runs whenever any generic form is activated. It moves the list selection to the stock
    ''' item that the form shows, if there is one.
    ''' </summary>
    Protected Sub selectActiveStockItem(ByVal activeForm As System.Windows.Forms.Form)
        Dim genForm As GenericForm
        Dim stockID As Integer

        genForm = CType(activeForm, GenericForm)

        'Clear the user selection of the listview so that when we 
        'straight-click them they don't launch multiple item forms.
        lvwStockRecs.SelectedItems.Clear()

        Try
            ' Only forms whose GUID converts to an Integer select a row. Example: a GUID of "42"
            ' selects the row for StockID 42, while "NO GUID" or "Code Tables" throws and is
            ' silently caught.
            stockID = CType(genForm.GUID, Integer)
            'call the rowChange subroutine with the correct objStock value.
            SelectRow(stockID)
        Catch e As Exception
            'The open form is not associated with a stock item. do nothing.
        End Try

    End Sub

    'This subroutine will execute when the stock event for changing a row is fired.
    Protected Sub SelectRow(ByVal StockID As Integer)
        Dim intCount As Integer
        Dim blnItemFound As Boolean
        Dim lviSelect As New ListViewItem
        Dim objStockItem As New cStock(connectionString)

        intCount = 0
        Do Until blnItemFound = True Or intCount = lvwStockRecs.Items.Count

            lviSelect = lvwStockRecs.Items(intCount)
            objStockItem = CType(lviSelect.Tag, cStock)
            If objStockItem.StockID = StockID Then
                lviSelect.Selected = True
                blnItemFound = True

            End If

            intCount += 1
        Loop

    End Sub

    ''' <summary>
    ''' This needs at least one selected row. GetSelectedItem returns Nothing when none is selected,
    ''' and its StockID would then be read from Nothing. Three outcomes are possible: an open form
    ''' for the item is brought to the front; an active stock item form is retargeted; or a new form
    ''' is opened.
    ''' </summary>
    Public Sub PerformSingleClick()
        Dim objForm As GenericForm

        'If the forms manager has not yet been created then create it.  We need it to create any forms/screens
        If m_oForms Is Nothing Then
            m_oForms = New finWindowsManager(Me.ParentForm.ParentForm)
        End If

        objForm = m_oForms.GetFormByGuid(CStr(GetSelectedItem(False).StockID), BRAROZO.SME.DuplicateFormTypes.None)

        If Not objForm Is Nothing Then 'if the form exists then bring it to the front
            objForm.Activate()
        Else
            If Not m_oForms.ActiveGenericForm Is Nothing Then
                ' Mid takes the first 11 characters of the active form's Name, upper-cased, so the
                ' check is case-insensitive. "STOCK ITEM:" is exactly 11 characters long.
                If Mid(m_oForms.ActiveGenericForm.Name.ToUpper, 1, 11) = "STOCK ITEM:" Then
                    ' Passing True makes GetSelectedItem retitle the active form to "Stock Item: "
                    ' plus the selected code before the event carries the item to listeners.
                    m_Events.FireStockItemSelectedChangeEvent(GetSelectedItem(True))
                Else
                    StopTimerOpenForm()
                End If
            Else
                StopTimerOpenForm()
            End If
        End If
    End Sub

    ''' <summary>
    ''' This stops the timer the way the double-click path does, then goes through the normal open
    ''' path with its selection checks.
    ''' </summary>
    Private Sub StopTimerOpenForm()
        If Not m_Funcs Is Nothing Then
            m_Funcs.StopTimer()
        End If

        OpenStockItem()
    End Sub

    Private Sub LaunchReportOptions(ByVal reportType As ReportSelectOptions.eReportType)

        Dim objReportOptions As ReportSelectOptions

        objReportOptions = New ReportSelectOptions

        If m_oForms Is Nothing Then
            m_oForms = New finWindowsManager(Me.ParentForm)
        End If

        objReportOptions.setAppEngine = Me.appBookkeeping
        objReportOptions.RepType = reportType
        objReportOptions.WindowsManager = m_oForms

        ' ShowDialog is modal, so this handler does not return until the options dialog is closed.
        objReportOptions.ShowDialog()

    End Sub

    Private Sub LaunchReport(ByVal reportType As BRAROZO.SME.Reports.UI.Win.ReportViewer.eReportType, ByVal formName As String)
        Dim objReportViewer As BRAROZO.SME.Reports.UI.Win.ReportViewer

        objReportViewer = New BRAROZO.SME.Reports.UI.Win.ReportViewer

        If m_oForms Is Nothing Then
            m_oForms = New finWindowsManager(Me.ParentForm)
        End If

        objReportViewer.nReportType = reportType
        objReportViewer.setAppEngine = Me.appBookkeeping
        objReportViewer.Dock = System.Windows.Forms.DockStyle.Fill

        ' Report viewers are hosted under the "Generic" category with the given title, and are
        ' unkeyed ("NO GUID") like new stock screens.
        m_oForms.CreateForm(objReportViewer, "Generic", formName, GenericForm.genTabs.Introduction, GenericForm.genTabs.ShowAllTabs, "NO GUID", BRAROZO.SME.DuplicateFormTypes.None)

    End Sub


    ''' <summary>
    ''' The function walks every selected row and keeps overwriting its result, so it returns the
    ''' last selected row's cStock. Example: with rows A then B selected, it returns B, and with
    ''' SingleClick the active form's title ends as "Stock Item: B". With nothing selected the
    ''' result is never assigned and the function returns Nothing.
    ''' </summary>
    Private Function GetSelectedItem(ByVal SingleClick As Boolean) As cStock
        Dim intCount As Integer
        Dim objStock As New cStock(connectionString)
        Dim objLastSelectedListViewItem As New ListViewItem

        ' Get the Last Selected ListView Item as we will shortly deal with this...
        For intCount = 1 To lvwStockRecs.SelectedItems.Count
            objLastSelectedListViewItem = lvwStockRecs.SelectedItems(intCount - 1)
            objStock = CType(objLastSelectedListViewItem.Tag, cStock)
            If SingleClick Then
                ' This needs m_oForms and its ActiveGenericForm to be set. PerformSingleClick
                ' checks both before it passes True.
                m_oForms.ActiveGenericForm.Text = "Stock Item: " & objStock.Code
            End If
            GetSelectedItem = objStock

        Next intCount

    End Function

End Class
