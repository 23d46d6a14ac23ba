' Lists stock items in a grid, adds a computed current-level column, and relays grid actions to
' the rest of the application as shared events. Set setAppEngine before the control loads, because
' Load reads the database through the connection string taken from it. On load the list is fetched
' and bound, which raises InitializeLayout and then InitializeRow for each row; after that the
' columns are formatted and the right-click menu is built. The constructor subscribes to shared
' stock-change and form-activate events, and Disposed unsubscribes from them.
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win
Imports BRAROZO.SME.Stock
Imports BRAROZO.SME.Codes
Imports Infragistics.Win.UltraWinToolbars
Imports Brarozo.SME.Financials.BusinessLogic
Imports BRAROZO.SME.UI.Win
Imports System.ComponentModel
Imports BRAROZO.SME.Financials.Win.Events
Imports BRAROZO.SME.Financials.Win.WinManager
Imports BRAROZO.SME.Financials.Win.Tools

Partial Public Class StockList

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Stock changes made anywhere cause a full reload of this list. The handler is registered
        ' on a shared event, so it must be removed in StockList_Disposed, or the event would keep
        ' calling a disposed control.
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockItemChangeEvent, AddressOf StockListHandler
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnGenericFormActivateEvent, AddressOf FormActivate
    End Sub

#Region "Variable Declaration"

    ''' <summary>
    ''' The setter also caches ConnectionBroker as the connection string used by every database call
    ''' here, so set this before Load runs.
    ''' </summary>
    Public Property setAppEngine() As appEngine
        Get
            Return appBookkeeping
        End Get
        Set(ByVal Value As appEngine)
            appBookkeeping = Value
            connectionString = appBookkeeping.ConnectionBroker
        End Set
    End Property

    ''' <summary>
    ''' Shared, so every StockList instance raises its row-change, open and delete notifications
    ''' through this one object.
    ''' </summary>
    Public Shared WithEvents m_Events As New BRAROZO.SME.Financials.Win.Events.Events()
    Public Property WindowsManager() As finWindowsManager
        Get
            Return m_oForms
        End Get
        Set(ByVal Value As finWindowsManager)
            m_oForms = Value
        End Set
    End Property

    Private appBookkeeping As appEngine
    Private connectionString As String
    Private stockItemList As New cStockList
    Private StockLevelList As New cStockLevelList
    Private m_oForms As finWindowsManager
    ''' <summary>
    ''' The "StockContext" key is the name grdStockRecs_MouseUp passes to ShowPopup.
    ''' </summary>
    Private mnuPopup As PopupMenuTool = New PopupMenuTool("StockContext")
    Private toolsColl As Collection

    ''' <summary>
    ''' Setting this before Load makes createContextMenu use these tools instead of building the
    ''' default stock buttons.
    ''' </summary>
    Public Property setToolsColl() As Collection
        Get
            Return toolsColl
        End Get
        Set(ByVal Value As Collection)
            toolsColl = Value
        End Set
    End Property

#End Region

    Private Sub StockList_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim ctl As Control

        ' The help file is expected in the application's startup folder.
        HelpProvider1.HelpNamespace = Application.StartupPath + "\" + "bkhelp.chm"

        ' This loop reaches only the control's direct children, not controls nested inside them.
        For Each ctl In Me.Controls
            HelpProvider1.SetHelpKeyword(ctl, "stock_items_list_and_search.htm")
            HelpProvider1.SetHelpNavigator(ctl, HelpNavigator.Topic)
        Next

        ' The order matters: binding in setupGridStyles raises InitializeLayout, which adds the
        ' Current Level column that setupGridColumns then formats.
        setupGridStyles()
        setupGridColumns()
        createContextMenu()
    End Sub

    Private Sub setupGridStyles()
        ' The layout holds an appearance only after an earlier call added "GridStyle1". On a
        ' reload, the appearance is cleared and a new cStockList is populated instead of the list
        ' already bound.
        If grdStockRecs.DisplayLayout.Appearances.Count > 0 Then
            grdStockRecs.DisplayLayout.Appearances.Clear()
            stockItemList = Nothing
            stockItemList = New cStockList
        End If

        ' Populate the stock list from the database
        stockItemList.Populate(connectionString)

        ' Suspending painting and row synchronization lets the style changes and the rebind apply
        ' as one update.
        grdStockRecs.BeginUpdate()
        grdStockRecs.SuspendRowSynchronization()
        grdStockRecs.DisplayLayout.Appearances.Add("GridStyle1")
        grdStockRecs.DisplayLayout.Override.RowSelectors = DefaultableBoolean.False
        grdStockRecs.DisplayLayout.Override.CellAppearance.BorderColor = SystemColors.ControlLight
        grdStockRecs.DisplayLayout.Override.RowAppearance.BorderColor = SystemColors.ControlLight

        grdStockRecs.DisplayLayout.Appearance.BackColor = SystemColors.Window
        grdStockRecs.DataSource = stockItemList
        grdStockRecs.ResumeRowSynchronization()
        grdStockRecs.EndUpdate()
    End Sub

    Private Sub grdStockRecs_InitializeRow(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeRowEventArgs) Handles grdStockRecs.InitializeRow
        Dim stockLevel As cStockLevel = New cStockLevel()
        Dim i As Integer
        Dim dblCurLvl As Double

        ' This runs once per grid row and queries the levels for that row's stock item. ListIndex
        ' points into the bound cStockList, so the lookup still works after the grid is sorted.
        ' The shared StockLevelList field is refilled each time.
        StockLevelList.PopulateByItem(connectionString, CType(CType(grdStockRecs.DataSource, cStockList).Item(e.Row.ListIndex), cStock).StockID)

        ' If an item has levels 5 and 2.5, the cell shows 7.5. With no levels, the total stays at
        ' its default of 0.
        If StockLevelList.Count > 0 Then
            ' Loop through all of the levels for this stock item and add
            ' each current level to the total
            For i = 0 To StockLevelList.Count - 1
                stockLevel = CType(StockLevelList.Item(i), cStockLevel)
                dblCurLvl = dblCurLvl + stockLevel.CurrentLevel
            Next
        End If

        ' Assign the current level to the Current Level column
        e.Row.Cells("Current Level").Value = dblCurLvl
    End Sub

    Private Sub grdStockRecs_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles grdStockRecs.InitializeLayout
        Dim layout As UltraGridLayout = e.Layout
        Dim band As Infragistics.Win.UltraWinGrid.UltraGridBand

        layout.Override.HeaderClickAction = HeaderClickAction.SortSingle
        layout.Override.CellAppearance.BorderColor = Color.White
        layout.Override.RowAppearance.BorderColor = Color.White
        layout.Override.CellClickAction = CellClickAction.RowSelect

        layout.Bands(0).HeaderVisible = False

        band = Me.grdStockRecs.DisplayLayout.Bands(0)

        ' The layout can initialize again on every rebind. Removing the column first keeps exactly
        ' one unbound Current Level column.
        If band.Columns.Exists("Current Level") = True Then
            band.Columns.Remove("Current Level")
        End If

        band.Columns.Insert(band.Columns.Count, "Current Level")

        band.Columns("Current Level").DataType = GetType(Decimal)
        band.Columns("Current Level").Header.VisiblePosition = 3

        band = Nothing
        layout = Nothing

        grdStockRecs.DisplayLayout.AutoFitColumns = True
    End Sub

    Private Sub setupGridColumns()

        Dim band As Infragistics.Win.UltraWinGrid.UltraGridBand = grdStockRecs.DisplayLayout.Bands(0)

        Dim count As Integer = band.Columns.Count
        Dim i As Integer
        Dim columnName As String


        ' Columns are matched by their upper-cased header caption. The unbound "Current Level"
        ' column therefore matches "CURRENT LEVEL", and any column not named here is hidden.
        For i = 0 To count - 1
            columnName = UCase(band.Columns(i).Header.Caption)

            If columnName = "CODE" Then
                band.Columns(i).Width = 200
                band.Columns(i).Header.VisiblePosition = 0
                band.Columns(i).CellActivation = Activation.NoEdit
            ElseIf columnName = "DESCRIPTION" Then
                band.Columns(i).Width = 300
                band.Columns(i).Header.VisiblePosition = 1
                band.Columns(i).CellActivation = Activation.NoEdit
            ElseIf columnName = "SALEPRICE" Then
                band.Columns(i).Width = 100
                ' The caption is renamed only after it has been matched as "SALEPRICE".
                band.Columns(i).Header.Caption = "Sale Price"
                band.Columns(i).Format = "#0.00"
                band.Columns(i).CellAppearance.TextHAlign = HAlign.Right
                band.Columns(i).Header.VisiblePosition = 2
                band.Columns(i).CellActivation = Activation.NoEdit
            ElseIf columnName = "CURRENT LEVEL" Then
                band.Columns(i).Format = "#0.00"
                band.Columns(i).CellAppearance.TextHAlign = HAlign.Right
                band.Columns(i).Width = 100
                band.Columns(i).Header.VisiblePosition = 2
                band.Columns(i).CellActivation = Activation.NoEdit
            Else
                ' Hide all utility columns
                band.Columns(i).Hidden = True
            End If
        Next i

        band = Nothing
    End Sub

    Private Sub grdStockRecs_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdStockRecs.DoubleClick
        ' With no active row there is no item to open.
        If Me.grdStockRecs.ActiveRow Is Nothing Then Exit Sub
        ' The row-change event fires first, so listeners know which stock ID the open event that
        ' follows refers to.
        selectItemListView()
        m_Events.FireStockOpenItemEvent()
    End Sub

    Public Sub refreshStockList()
        ' Clearing the data source first makes setupGridStyles rebind from scratch, which raises
        ' InitializeLayout and InitializeRow again.
        Me.grdStockRecs.DataSource = Nothing
        setupGridStyles()
        setupGridColumns()
    End Sub

    Private Sub grdStockRecs_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles grdStockRecs.MouseUp
        ' Code that allows the right click to select the target row at
        ' the point of the mouseclick event
        ' Get the element at the point of the click
        Dim element As UIElement = grdStockRecs.DisplayLayout.UIElement.ElementFromPoint(New Point(e.X, e.Y))

        If Not element Is Nothing Then
            ' Use the GetContext method to get the row if the element is a 
            ' row element or a child of a row element, and make it active
            grdStockRecs.ActiveRow = CType(element.GetContext(GetType(UltraGridRow)), UltraGridRow)
        End If


        If e.Button = MouseButtons.Right Then
            stockToolbarManager.ShowPopup("StockContext")
        End If
    End Sub

    Private Sub grdStockRecs_AfterRowActivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdStockRecs.AfterRowActivate
        selectItemListView()
    End Sub

    Private Sub selectItemListView()
        Try
            ' The ID comes from the bound list at the row's ListIndex rather than from a cell, so
            ' it is correct whatever the sort order.
            Dim stockID As Integer = CType(CType(Me.grdStockRecs.DataSource, cStockList).Item(Me.grdStockRecs.ActiveRow.ListIndex), cStock).StockID

            m_Events.FireStockListRowChangeEvent(stockID)
        Catch ex As Exception
            ' Any failure, such as having no active row, is written to the console and no event is
            ' raised.
            Console.WriteLine(ex.Message)
        End Try
    End Sub


    Private Sub grdStockRecs_BeforeRowsDeleted(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.BeforeRowsDeletedEventArgs) Handles grdStockRecs.BeforeRowsDeleted
        ' NB we should not permit them to do this with our grid - so fail the
        ' deletion.
        e.DisplayPromptMsg = False
        ' The grid never deletes rows itself. Deletion is left to whichever listener handles the
        ' delete event, with no prompt from the grid.
        e.Cancel = True

        ' Fire the DeleteItem event.
        m_Events.FireStockDeleteItemEvent()

    End Sub

    'Added to detect whether a panel is open for a New Stock Item, or for an Existing one...
    Private Sub stockForm(ByVal formType As String)

        Dim i As Integer
        ' A new windows manager is built from the parent form here; the WindowsManager property is
        ' not used.
        Dim m_oForms As New finWindowsManager(Me.ParentForm)
        Dim myStockObj As cStock = New cStock(connectionString)
        Dim myStockLevelList As cStockLevelList = New cStockLevelList

        ' The "NEW" comparison ignores case. The new-item panel gets a fresh cStock and an empty
        ' level list, and is opened with the identifier "NO GUID".
        If UCase(formType) = "NEW" Then
            Dim newStock As New StockDetailsNew
            newStock.setAppEngine = appBookkeeping
            newStock.setStockBO = myStockObj
            newStock.setStockLevelBO = myStockLevelList
            newStock.Dock = DockStyle.Fill
            m_oForms.CreateForm(newStock, "Stock", "Add New Stock Item", _
                GenericForm.genTabs.Introduction, _
                GenericForm.genTabs.ShowAllTabs, "NO GUID", DuplicateFormTypes.None)
            Exit Sub
        Else
            ' The selected row is matched to list items by its Code cell. A panel opens for each
            ' item whose code matches.
            For i = 0 To stockItemList.Count - 1
                If stockItemList(i).Code = grdStockRecs.ActiveRow.Cells("Code").Value Then
                    ' OK we have found our selected stock item in the stock list, now to create
                    ' an instance of the existing stock form, and pass the ID of the stock item
                    ' we want populated into that form...
                    myStockObj = CType(stockItemList.Item(i), cStock)
                    Dim newStock As New StockDetailsExisting
                    newStock.setStockBO = myStockObj
                    StockLevelList.PopulateByItem(connectionString, stockItemList(i).StockID)
                    'Pass the stocklevels into the form and the application engine...
                    newStock.setStockLevelBO = StockLevelList
                    newStock.setAppEngine = appBookkeeping
                    newStock.Dock = DockStyle.Fill
                    m_oForms.CreateForm(newStock, "Stock", _
                                "Stock Item: " & myStockObj.Code, _
                                GenericForm.genTabs.Introduction, _
                                GenericForm.genTabs.ShowAllTabs, myStockObj.StockID, DuplicateFormTypes.None)
                End If
            Next
        End If
    End Sub

#Region "Events"
    'Changed to reload the stock list, otherwise new codes are not listed in the search dropdown...
    Protected Sub StockListHandler()
        refreshStockList()
    End Sub

    ''' <summary>
    ''' Toolbar work happens only when the form being activated is the one hosting this control.
    ''' </summary>
    Protected Sub FormActivate(ByVal ActiveForm As System.Windows.Forms.Form)
        Dim stockFuncs As CommonStockFuncs = New CommonStockFuncs(appBookkeeping)

        If ActiveForm Is Me.ParentForm Then
            If localToolbarCreated = True Then
                ' On later activations, the stock toolbar is rebuilt from the tool collections
                ' captured on the first activation.
                stockFuncs.CreateSpecificToolbar(ToolsToInsert, Nothing, NewPopupButtonsToInsert, CommonStockFuncs.stockToolbar, CommonStockFuncs.stockToolbarManager)
            Else
                ' On the first activation the full stock list toolbar is loaded. Its tool
                ' collections are kept so later activations can rebuild it.
                stockFuncs.LoadStockToolbar(CommonStockFuncs.stockToolbar, CommonStockFuncs.stockToolbarManager, CommonStockFuncs.FormType.StockList)

                'Here, I populate the two collections with the two new collection objects 
                ToolsToInsert = stockFuncs.collToolsToInsert
                NewPopupButtonsToInsert = stockFuncs.collPopupButtonsToInsert

                localToolbarCreated = True
            End If
        End If
        stockFuncs = Nothing
    End Sub

    Private localToolbarCreated As Boolean
    Dim ToolsToInsert As New Collection
    Dim NewPopupButtonsToInsert As New Collection

#End Region

    Private Sub createContextMenu()

        ' Tools are added only while the manager is empty, so calling this again does not
        ' duplicate menu entries.
        If stockToolbarManager.Tools.Count = 0 Then

            stockToolbarManager.Tools.Add(mnuPopup)

            Dim tool As Infragistics.Win.UltraWinToolbars.ButtonTool

            If toolsColl Is Nothing Then
                Dim stockTools As New BRAROZO.SME.Financials.Win.Tools.Tools(appBookkeeping)
                toolsColl = stockTools.CreateStockButtons(True, True)
            End If

            ' Each tool is registered with the toolbar manager and also placed on the popup that
            ' grdStockRecs_MouseUp shows.
            For Each tool In toolsColl
                stockToolbarManager.Tools.Add(tool)
                mnuPopup.Tools.Add(tool)
            Next
        End If

    End Sub

    Private Sub StockList_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        ' Detaching from the shared events lets the disposed control be released and stops reload
        ' and toolbar calls on it.
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockItemChangeEvent, AddressOf StockListHandler
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnGenericFormActivateEvent, AddressOf FormActivate
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        ' The base call raises Load, so the shared grid style is applied after StockList_Load has
        ' bound and formatted the grid.
        MyBase.OnLoad(e)
        BRAROZO.SME.UI.Win.ExtendedControlsVB.VisualStyles.Colors.SetGridStyle(Me.grdStockRecs)
    End Sub
End Class
