' Lists the sales or purchase invoices of one ledger, chosen at construction, in a grid, and acts
' on the selected row. The constructor subscribes to shared application events for open, modify,
' cancel, print, report, export and refresh, and Disposed removes the same handlers; some handlers
' first check that this list's form is the active one. Load and the refresh button fill
' m_InvoiceList, a late-bound list object, through SelectInvoices and bind it to the grid, where
' InitializeLayout and InitializeRow add and fill the unbound contact and type columns. Cancelling
' posts a reversing invoice, and printing builds Crystal Reports documents shown in forms created
' through the windows manager.
Imports BRAROZO.SME.Stock
Imports BRAROZO.SME.Contact
Imports stcon = BRAROZO.SME.Stock
Imports inv = BRAROZO.SME.Invoice
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Stock.UI.Win
Imports BRAROZO.SME.Codes
Imports BRAROZO.SME.Codes.UI.Win
Imports BRAROZO.SME.UI.Win.ExtendedControlsVB.VisualStyles
Imports BRAROZO.SME.Period
Imports BRAROZO.SME.Reports.UI.Win
Imports Infragistics.Win.UltraWinGrid.ExcelExport
Imports BRAROZO.SME.Financials.Win.Events
Imports BRAROZO.SME.Financials.Win.WinManager

Imports BRAROZO.SME.Reports.UI.Win.Tools
Imports BRAROZO.SME.UI.Win.ExtendedControlsVB

Imports CRReports = CrystalDecisions.CrystalReports.Engine
Imports System.IO
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine

Partial Public Class InvoiceList

    Private Enum InvTypes
        SalesManual = 0
        SalesService = 2
        SalesTrading = 1
        All = 3
    End Enum
    Private Enum InvSubTypes
        Normal = 0
        OnGoing = 1
        Recurring = 3
        Quotes = 3
        CreditNotes = 4
        All = 5
    End Enum
#Region " Constants "
    ''' <summary>
    ''' Chooses the ledger for the whole screen. It decides which list class is created, which
    ''' current period is used and which saved and posted events trigger a refresh.
    ''' </summary>
    Public Enum enumLedgerType
        Sales = 0
        Purchase = 1
    End Enum
#End Region
    'Column keys of the invoice grid
    Private Const KEY_ContactName As String = "CONTACTNAME"
    Private Const KEY_ContactCode As String = "CONTACTCODE"
    Private Const KEY_InvoiceDate As String = "TRANSDATE"
    Private Const KEY_BaseInvoiceNet As String = "BASEINVOICENET"
    Private Const KEY_BaseVATTotal As String = "BASEVATTOTAL"
    Private Const KEY_BaseInvoiceTotal As String = "BASEINVOICETOTAL"
    Private Const KEY_InvoiceRef As String = "REFERENCE"
    ''' <summary>
    ''' This key names an unbound string column that InitializeLayout adds and InitializeRow fills
    ''' with a description. The raw numeric type is read from the bound "Type" column.
    ''' </summary>
    Private Const KEY_InvoiceType As String = "INVOICETYPE"
    Private Const KEY_InvoiceSubType As String = "INVOICESUBTYPE"
    Private Const KEY_InvoiceID As String = "INVOICEID"
    Private Const KEY_BatchRef As String = "BATCHREF"
    Private Const KEY_BasePaid As String = "BASEPAID"

#Region " Variables "
    'Grid element and row under the mouse
    Private aUIElement As Infragistics.Win.UIElement
    ''' <summary>
    ''' Set on every mouse-up to the row under the pointer, or Nothing. DoubleClick reads it to make
    ''' sure the click landed on the active row.
    ''' </summary>
    Private row As Infragistics.Win.UltraWinGrid.UltraGridRow
    'Internal Array of Invoices used to populate the User Interface
    Private m_InvoiceList As Object

    'Connection Path
    Private m_ConnectionString As String
    'Toolbar Object reference
    Private m_Toolbar As Infragistics.Win.UltraWinToolbars.UltraToolbar
    ''' <summary>
    ''' Passed on to every invoice screen opened from this list, so they all share one toolbar.
    ''' </summary>
    Private m_ToolbarManager As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager
    Private m_LedgerType As enumLedgerType
    ''' <summary>
    ''' Set to True only while InvoiceList_Load fills and binds the list.
    ''' </summary>
    Private bLoading As Boolean
    ''' <summary>
    ''' Guards the one-time setup in InvoiceList_Load: the default date range, the DataSource
    ''' binding and the column configuration. cmdRefresh sets it to True as well.
    ''' </summary>
    Private bAlreadyLoaded As Boolean
    ''' <summary>
    ''' Created lazily by OpenInvoice and the report methods when no manager was assigned. Every
    ''' child form, such as invoice screens and report viewers, is created through it.
    ''' </summary>
    Private m_oForms As BRAROZO.SME.Financials.Win.WinManager.finWindowsManager
    Private m_MDIParent As Form
    ''' <summary>
    ''' Shared instance used only to raise the refresh notifications for the contact list and
    ''' contact screen after a cancellation.
    ''' </summary>
    Private Shared WithEvents m_Events As New BRAROZO.SME.Financials.Win.Events.Events
    ''' <summary>
    ''' False until the first activation of this list's form builds its toolbar. Later activations
    ''' rebuild it from the two cached collections below.
    ''' </summary>
    Private bLocalToolbarCreated As Boolean
    ''' <summary>
    ''' Copied from the shared CommonInvoiceFuncs collections on first activation. Without this
    ''' copy, a toolbar loaded later by another screen would replace the tools this list re-creates.
    ''' </summary>
    Private gToolsToInsertColl As New Collection
    Private gNewPopupButtonsColl As New Collection
#End Region

#Region " Properties "

    Public Property WindowsManager() As BRAROZO.SME.Financials.Win.WinManager.finWindowsManager
        Get
            WindowsManager = m_oForms
        End Get
        Set(ByVal Value As BRAROZO.SME.Financials.Win.WinManager.finWindowsManager)
            m_oForms = Value
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes the global g_AppIFin rather than a field of this control. Setting it
    ''' changes the engine for every other piece of code that uses g_AppIFin.
    ''' </summary>
    Public Property AppEngine() As BRAROZO.SME.Financials.BusinessLogic.appEngine
        Get
            AppEngine = g_AppIFin
        End Get
        Set(ByVal Value As BRAROZO.SME.Financials.BusinessLogic.appEngine)
            g_AppIFin = Value
        End Set
    End Property

    Public Property MDIParent() As Form
        Get
            MDIParent = m_MDIParent
        End Get
        Set(ByVal Value As Form)
            m_MDIParent = Value
        End Set
    End Property

    Public Property Ledger() As enumLedgerType
        Get
            Ledger = m_LedgerType
        End Get
        Set(ByVal Value As enumLedgerType)
            m_LedgerType = Value
        End Set
    End Property

    Public Property ConnectString() As String
        Get
            ConnectString = m_ConnectionString
        End Get
        Set(ByVal Value As String)
            m_ConnectionString = Value
        End Set
    End Property

    Public Property Toolbar() As Infragistics.Win.UltraWinToolbars.UltraToolbar
        Get
            Toolbar = m_Toolbar
        End Get
        Set(ByVal Value As Infragistics.Win.UltraWinToolbars.UltraToolbar)
            m_Toolbar = Value
        End Set
    End Property

    Public Property ToolbarManager() As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager
        Get
            ToolbarManager = m_ToolbarManager
        End Get
        Set(ByVal Value As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager)
            m_ToolbarManager = Value
        End Set
    End Property

#End Region

#Region " Constructors & Initialise "
    'Pass in ledger to construct the screen with
    Public Sub New(ByVal InvLedger As InvoiceList.enumLedgerType)
        ' The Windows Form Designer needs InitializeComponent. Ledger must be set before the
        ' handlers below are added, because it decides which saved and posted events are
        ' subscribed.
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        Me.Ledger = InvLedger

        'Generic form has been activated...so change the toolbar if necessary
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnGenericFormActivateEvent, New BRAROZO.SME.Financials.Win.Events.Events.OnGenericFormActivateEventEventHandler(AddressOf SetAsActiveWindow)
        ' These events are Shared, so every open invoice list receives them. Each AddHandler here
        ' has a matching RemoveHandler in InvoiceList_Disposed, and the two lists must be kept in
        ' step when handlers are added.
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnOpenInvoiceInInvoiceList, AddressOf DisplayInvoice
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnCancelInvoiceInInvoiceList, AddressOf CancelInvoice
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnModifyInvoiceInInvoiceList, AddressOf ModifyInvoice
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnPrintInvoiceInInvoiceList, AddressOf PrintInvoice
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnPrintBatchInInvoiceList, AddressOf PrintInvoiceBatch
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnViewInvoiceListReport, AddressOf PreviewInvoiceListReport
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnPrintInvoiceListReport, AddressOf PrintInvoiceListReport

        'When an invoice is saved then refresh the invoice list so the paid column is updated
        If Me.Ledger = Win.InvoiceList.enumLedgerType.Sales Then
            AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnNewSalesInvoiceSaved, AddressOf RefreshInvoiceList
        Else
            AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnNewPurchaseInvoiceSaved, AddressOf RefreshInvoiceList
        End If

        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnExportToExcelToolClickEvent, AddressOf ExportToExcel

        If Me.Ledger = Win.InvoiceList.enumLedgerType.Sales Then
            ' A posted receipt or payment changes the Paid column, so the list is reloaded for the
            ' current period. Sales lists listen only to receipts and purchase lists only to
            ' payments.
            AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnReceiptPostedEvent, AddressOf RefreshInvoiceList
        Else
            AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnPaymentPostedEvent, AddressOf RefreshInvoiceList
        End If


    End Sub

    Private Sub InvoiceList_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim EACtrl As Control
        Dim currPeriod As Integer

        ' Every control directly on this form gets the same help topic, chosen by ledger. Child
        ' controls nested inside containers are not visited by this loop.
        HelpProvider1.HelpNamespace = Application.StartupPath & "\bkhelp.chm"
        If Me.Ledger = Win.InvoiceList.enumLedgerType.Sales Then
            For Each EACtrl In Me.Controls
                HelpProvider1.SetHelpKeyword(EACtrl, "customer_sales_invoice_list.htm")
                HelpProvider1.SetHelpNavigator(EACtrl, HelpNavigator.Topic)
            Next
        Else
            For Each EACtrl In Me.Controls
                HelpProvider1.SetHelpKeyword(EACtrl, "purchase_invoice_list.htm")
                HelpProvider1.SetHelpNavigator(EACtrl, HelpNavigator.Topic)
            Next
        End If


        ' On the first load only, the date range selector is pointed at the engine and set to the
        ' current-period option, and the current period ID is read. When bAlreadyLoaded is True,
        ' currPeriod keeps its default of 0.
        If Not bAlreadyLoaded Then
            dateRangeChoices.setAppEngine = g_AppIFin
            dateRangeChoices.rbCurrent.Select()
            If Me.Ledger = Win.InvoiceList.enumLedgerType.Sales Then
                currPeriod = g_AppIFin.CurrentSalesPeriodID
            Else
                currPeriod = g_AppIFin.CurrentPurchasePeriodID
            End If

        End If

        bLoading = True

        If Me.Ledger = InvoiceList.enumLedgerType.Sales Then
            ' A new, empty list object replaces any previous one. SelectInvoices clears and
            ' populates whichever object m_InvoiceList holds.
            m_InvoiceList = New cSalesInvoiceList()

        Else
            m_InvoiceList = New cPurchaseInvoiceList()
        End If

        Me.PopulateInvTypeCombo()
        ' Loads the current period only. Zero start and end periods and Nothing dates are passed
        ' because the CurrentPeriod choice uses only currPeriod.
        SelectInvoices(Invoice.DateRangeChoice.CurrentPeriod, currPeriod, 0, 0, Nothing, Nothing)


        If Not bAlreadyLoaded Then
            'Set GridDatasource
            Me.grdInvoiceList.DataSource = m_InvoiceList
            Me.ConfigureInvoiceGrid()
            bAlreadyLoaded = True
        End If

        bLoading = False
    End Sub

#End Region

#Region " Screen Utility Routines "

    Private Sub SetAsActiveWindow(ByVal ActiveForm As Form)
        ' Handles the shared OnGenericFormActivateEvent and acts only when the activated form is
        ' the one hosting this control. The ledger enum is cast to eInvoiceLedger, which relies on
        ' both enums using the same numbers.
        Dim FormToolbar As New CommonInvoiceFuncs(g_AppIFin, Me.ParentForm)

        If ActiveForm Is Me.ParentForm Then
            If bLocalToolbarCreated = False Then
                ' The first activation loads the standard invoice-list toolbar and captures the
                ' tool and popup collections it produced. Later activations skip the full load and
                ' rebuild only from those captured collections.
                FormToolbar.LoadInvoiceListToolbar(Me.Toolbar, Me.ToolbarManager, CType(Me.Ledger, eInvoiceLedger), True)
                gToolsToInsertColl = CommonInvoiceFuncs.gToolsToInsertColl
                gNewPopupButtonsColl = CommonInvoiceFuncs.gNewPopupButtonsColl
                bLocalToolbarCreated = True
            Else
                FormToolbar.CreateSpecificToolbar(gToolsToInsertColl, Nothing, gNewPopupButtonsColl, Me.Toolbar, Me.ToolbarManager)
            End If
        End If
    End Sub

    Private Sub ApplyFilters(ByVal sCode As String)
    End Sub

    Private Sub SetGroupBy()
        ' Switches the grid to Outlook group-by style, so users can drag headers to group rows.
        ' PrintInvoices and ExportToExcel both check for this grouping.
        Me.grdInvoiceList.DisplayLayout.ViewStyleBand = Infragistics.Win.UltraWinGrid.ViewStyleBand.OutlookGroupBy
    End Sub

    Private Sub PopulateInvTypeCombo()
    End Sub

    Private Sub PopulateInvSubTypeCombo()
    End Sub

    ''' <summary>
    ''' Replaces each invoice's Contact with the full record from the engine's master list, looked
    ''' up by ContactID. Purchase manual and opening-balance purchase invoices use the supplier
    ''' list; every other type uses the customer list.
    ''' </summary>
    Private Sub PopulateContactDetails()
        Dim index As Integer
        Dim oInvoice As Object

        For index = 0 To m_InvoiceList.Count - 1
            oInvoice = m_InvoiceList(index)

            If oInvoice.Type = BRAROZO.SME.InvoiceType.PurchaseManual Or oInvoice.Type = BRAROZO.SME.InvoiceType.OpeningBalancePurchase Then
                ' When a master list is empty, the invoice keeps the contact it was loaded with.
                ' Otherwise a lookup by ContactID would be made against a list with no entries.
                If g_AppIFin.SupplierMasterList.Count > 0 Then
                    oInvoice.Contact = g_AppIFin.SupplierMasterList.Items(oInvoice.Contact.ContactID)
                End If
            Else
                If g_AppIFin.CustomerMasterList.Count > 0 Then
                    oInvoice.Contact = g_AppIFin.CustomerMasterList.Items(oInvoice.Contact.ContactID)
                End If
            End If
            ' Writes the invoice back into its slot. This matters if the late-bound indexer hands
            ' out a value rather than the object stored in the list.
            m_InvoiceList(index) = oInvoice
        Next

    End Sub

    Private Sub ConfigureInvoiceGrid()
        Dim index As Integer


        'Sets Auto Fit Mode on all rows basically
        Me.grdInvoiceList.DisplayLayout.AutoFitColumns = True


        With Me.grdInvoiceList.DisplayLayout.Bands(0)
            For index = 0 To .Columns.Count - 1
                'General layout information and formatting

                'Show only the listed columns
                Select Case .Columns(index).Key.ToUpper()
                    ' The keys are upper case, and column keys are compared after ToUpper. This
                    ' lets a bound property such as "BatchRef" match "BATCHREF" whatever its case.
                    Case KEY_ContactName, KEY_ContactCode, KEY_InvoiceDate, KEY_BaseInvoiceTotal, KEY_BaseInvoiceNet, _
                        KEY_BaseVATTotal, KEY_InvoiceRef, KEY_InvoiceType, KEY_InvoiceID, KEY_InvoiceSubType, KEY_BatchRef, KEY_BasePaid
                        .Columns(index).Hidden = False
                    Case Else
                        .Columns(index).Hidden = True
                End Select
                .Columns(index).CellActivation = Infragistics.Win.UltraWinGrid.Activation.Disabled

            Next

            ' Columns(key) looks up by key, so each of these keys must exist in band 0. Otherwise
            ' the lookup fails and the rest of the configuration is skipped.
            .Columns(KEY_ContactCode).Header.Caption = "Code"
            .Columns(KEY_ContactName).Header.Caption = "Name"
            .Columns(KEY_InvoiceDate).Header.Caption = "Date"
            .Columns(KEY_InvoiceRef).Header.Caption = "Reference"
            .Columns(KEY_BatchRef).Header.Caption = "Batch"
            .Columns(KEY_InvoiceType).Header.Caption = "Type"
            .Columns(KEY_BaseInvoiceNet).Header.Caption = "Net"
            .Columns(KEY_BaseVATTotal).Header.Caption = "VAT"
            .Columns(KEY_BaseInvoiceTotal).Header.Caption = "Gross"
            .Columns(KEY_BasePaid).Header.Caption = "Paid"

            'Set header cells to left alignment
            .Columns(KEY_ContactCode).Header.Appearance.TextHAlign = Infragistics.Win.HAlign.Left
            .Columns(KEY_ContactName).Header.Appearance.TextHAlign = Infragistics.Win.HAlign.Left
            .Columns(KEY_InvoiceDate).Header.Appearance.TextHAlign = Infragistics.Win.HAlign.Left
            .Columns(KEY_InvoiceRef).Header.Appearance.TextHAlign = Infragistics.Win.HAlign.Left
            .Columns(KEY_BatchRef).Header.Appearance.TextHAlign = Infragistics.Win.HAlign.Left
            .Columns(KEY_InvoiceType).Header.Appearance.TextHAlign = Infragistics.Win.HAlign.Left
            .Columns(KEY_BaseInvoiceNet).Header.Appearance.TextHAlign = Infragistics.Win.HAlign.Right
            .Columns(KEY_BaseVATTotal).Header.Appearance.TextHAlign = Infragistics.Win.HAlign.Right
            .Columns(KEY_BaseInvoiceTotal).Header.Appearance.TextHAlign = Infragistics.Win.HAlign.Right
            .Columns(KEY_BasePaid).Header.Appearance.TextHAlign = Infragistics.Win.HAlign.Right


            .Columns(KEY_BaseInvoiceNet).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
            .Columns(KEY_BaseVATTotal).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
            .Columns(KEY_BaseInvoiceTotal).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
            .Columns(KEY_BasePaid).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right

            ' All four money columns use the shared INV_VALUE_FORMAT string, so they display in
            ' the same format.
            .Columns(KEY_BaseInvoiceNet).Format = INV_VALUE_FORMAT
            .Columns(KEY_BaseVATTotal).Format = INV_VALUE_FORMAT
            .Columns(KEY_BaseInvoiceTotal).Format = INV_VALUE_FORMAT
            .Columns(KEY_BasePaid).Format = INV_VALUE_FORMAT


            ' Sets a fixed left-to-right order from 0 to 9. Sub type and ID stay visible but get
            ' no position here, so they follow the positioned columns.
            .Columns(KEY_ContactCode).Header.VisiblePosition = 0
            .Columns(KEY_ContactName).Header.VisiblePosition = 1
            .Columns(KEY_InvoiceDate).Header.VisiblePosition = 2
            .Columns(KEY_InvoiceRef).Header.VisiblePosition = 3
            .Columns(KEY_BatchRef).Header.VisiblePosition = 4
            .Columns(KEY_InvoiceType).Header.VisiblePosition = 5
            .Columns(KEY_BaseInvoiceNet).Header.VisiblePosition = 6
            .Columns(KEY_BaseVATTotal).Header.VisiblePosition = 7
            .Columns(KEY_BaseInvoiceTotal).Header.VisiblePosition = 8
            .Columns(KEY_BasePaid).Header.VisiblePosition = 9

            ' Widths are starting values only, because AutoFitColumns is turned on above and
            ' resizes the columns to fit the grid.
            .Columns(KEY_ContactCode).Width = 70
            .Columns(KEY_ContactName).Width = 200
            .Columns(KEY_InvoiceDate).Width = 80
            .Columns(KEY_InvoiceRef).Width = 120
            .Columns(KEY_BatchRef).Width = 70
            .Columns(KEY_InvoiceType).Width = 80
            .Columns(KEY_BaseInvoiceNet).Width = 110
            .Columns(KEY_BaseVATTotal).Width = 110
            .Columns(KEY_BaseInvoiceTotal).Width = 110
            .Columns(KEY_BasePaid).Width = 110


        End With
        Me.grdInvoiceList.DisplayLayout.Override.CellAppearance.BorderColor = SystemColors.ControlLight
        Me.grdInvoiceList.DisplayLayout.Override.RowAppearance.BorderColor = SystemColors.Window
        ' Group-by style is applied last, after the columns are configured, so users can group by
        ' any of the visible columns.
        Me.SetGroupBy()
    End Sub
#End Region

#Region " Row Interactivity Routines "
    Private Sub grdInvoiceList_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles grdInvoiceList.MouseUp
        ' Hit-tests the point where the mouse was released and climbs to the grid row that
        ' contains that element. Headers or empty space give Nothing, and a later double-click
        ' then does nothing.
        aUIElement = grdInvoiceList.DisplayLayout.UIElement.ElementFromPoint(New Point(e.X, e.Y))
        If aUIElement Is Nothing Then
            row = Nothing
        Else
            row = CType(aUIElement.GetContext(GetType(Infragistics.Win.UltraWinGrid.UltraGridRow)), Infragistics.Win.UltraWinGrid.UltraGridRow)
        End If
    End Sub

    Private Sub grdInvoiceList_AfterRowActivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdInvoiceList.AfterRowActivate

    End Sub

    Private Sub grdInvoiceList_BeforeRowDeactivate(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles grdInvoiceList.BeforeRowDeactivate


    End Sub

    Private Sub grdInvoiceList_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles grdInvoiceList.InitializeLayout
        Dim grid As Infragistics.Win.UltraWinGrid.UltraGrid
        ' This event fires each time a data source is bound, both on first load and on every
        ' cmdRefresh. Existing columns with these keys are removed first so each column is added
        ' exactly once, whether it came from the bound data or an earlier pass.
        grid = CType(sender, Infragistics.Win.UltraWinGrid.UltraGrid)
        With e.Layout
            With grid.DisplayLayout.Bands(0)
                If .Columns.Exists(Me.KEY_ContactCode) Then
                    .Columns.Remove(Me.KEY_ContactCode)
                End If
                If .Columns.Exists(Me.KEY_ContactName) Then
                    .Columns.Remove(Me.KEY_ContactName)
                End If
                If .Columns.Exists(Me.KEY_InvoiceType) Then
                    .Columns.Remove(Me.KEY_InvoiceType)
                End If

                ' These three are unbound string columns. Their values are written per row in
                ' grdInvoiceList_InitializeRow, and they are not read back from the invoice
                ' objects.
                .Columns.Add(Me.KEY_ContactCode)
                .Columns(Me.KEY_ContactCode).DataType = Type.GetType("System.String")
                .Columns.Add(Me.KEY_ContactName)
                .Columns(Me.KEY_ContactName).DataType = Type.GetType("System.String")
                .Columns.Add(Me.KEY_InvoiceType)
                .Columns(Me.KEY_InvoiceType).DataType = Type.GetType("System.String")

                .Columns(Me.KEY_ContactCode).Header.VisiblePosition = 0

            End With
            ' Clicking selects the whole row instead of a cell, which fits the disabled cells set
            ' in ConfigureInvoiceGrid.
            .Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect


            'Allow users to filter
            e.Layout.Override.RowFilterMode = Infragistics.Win.UltraWinGrid.RowFilterMode.AllRowsInBand
            ' Each column header gets a filter drop-down that applies to every row in the band,
            ' including rows inside groups.
            e.Layout.Override.AllowRowFiltering = Infragistics.Win.DefaultableBoolean.True

            'Prevent users from deleting rows
            e.Layout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False
        End With


    End Sub

    ''' <summary>
    ''' Fills the unbound code, name and type cells for each row as it is created. The invoice is
    ''' found through the row's ListIndex in the bound list object, which is cast to the list class
    ''' for the current ledger.
    ''' </summary>
    Private Sub grdInvoiceList_InitializeRow(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeRowEventArgs) Handles grdInvoiceList.InitializeRow
        Dim grid As Infragistics.Win.UltraWinGrid.UltraGrid
        grid = CType(sender, Infragistics.Win.UltraWinGrid.UltraGrid)
        Dim oInvoice As Object
        Dim oContact As Object
        Dim sRef As String

        If Me.Ledger = Win.InvoiceList.enumLedgerType.Sales Then

            ' Group-by rows have ListIndex -1 and no invoice behind them. For those rows sRef
            ' stays Nothing, so the code and name cells are set to Nothing.
            If e.Row.ListIndex <> -1 Then
                oInvoice = CType(CType(grid.DataSource, cSalesInvoiceList)(e.Row.ListIndex), cSalesInvoice)
                If Not oInvoice Is Nothing Then
                    oContact = oInvoice.Contact
                    If Not oContact Is Nothing Then
                        sRef = oContact.Code
                    End If
                End If
            End If
            e.Row.Cells(Me.KEY_ContactCode).Value = sRef
            If Not oContact Is Nothing Then
                ' sRef still holds the code at this point. When there is a contact it is replaced
                ' by the name; when there is none, both cells get the same value.
                sRef = oContact.Name
            End If
            e.Row.Cells(Me.KEY_ContactName).Value = sRef
            Dim strType As String
            Dim strSubType As String
            ' Both descriptions come from the bound numeric Type and SubType columns. A sub type
            ' description S and a type description T give "(S)T"; an empty sub type description
            ' gives just T.
            strType = BRAROZO.SME.Functions.Functions.GetInvoiceTypeDesc(CType(e.Row.Cells("Type").Value, Integer))
            strSubType = BRAROZO.SME.Functions.Functions.GetInvoiceSubTypeDesc(CType(e.Row.Cells("SubType").Value, Integer))
            If strSubType <> "" Then
                sRef = "(" & strSubType & ")" & strType
            Else
                sRef = strType
            End If
            e.Row.Cells(Me.KEY_InvoiceType).Value = sRef
        Else
            ' The purchase branch does exactly what the sales branch does, except that the data
            ' source is cast to the purchase list and invoice classes.
            If e.Row.ListIndex <> -1 Then
                oInvoice = CType(CType(grid.DataSource, cPurchaseInvoiceList)(e.Row.ListIndex), cPurchaseInvoice)
                If Not oInvoice Is Nothing Then
                    oContact = oInvoice.Contact
                    If Not oContact Is Nothing Then
                        sRef = oContact.Code
                    End If
                End If
            End If
            e.Row.Cells(Me.KEY_ContactCode).Value = sRef
            If Not oContact Is Nothing Then
                sRef = oContact.Name
            End If
            e.Row.Cells(Me.KEY_ContactName).Value = sRef
            Dim strType As String
            Dim strSubType As String
            strType = BRAROZO.SME.Functions.Functions.GetInvoiceTypeDesc(CType(e.Row.Cells("Type").Value, Integer))
            strSubType = BRAROZO.SME.Functions.Functions.GetInvoiceSubTypeDesc(CType(e.Row.Cells("SubType").Value, Integer))
            If strSubType <> "" Then
                sRef = "(" & strSubType & ")" & strType
            Else
                sRef = strType
            End If
            e.Row.Cells(Me.KEY_InvoiceType).Value = sRef
        End If
    End Sub

#End Region

#Region " Invoice List Utility Functions "

    ''' <summary>
    ''' Handles the shared cancel event. For an unpaid invoice in an open period, it either deletes
    ''' the invoice (ongoing, quote or recurring) or marks it cancelled and posts a reversing
    ''' invoice into the same batch.
    ''' </summary>
    Private Sub CancelInvoice()
        Dim CancelledInvoice As Object
        Dim nCurrentPeriod As Integer
        Dim MsgBtnPressed As MsgBoxResult
        Dim sBatchRef As String
        Dim selectedInvoice As Object
        Dim lInvoiceNo As Integer
        Dim nBatchNo As Object
        Dim nLastID As Integer

        If Not m_InvoiceList Is Nothing Then
            If m_InvoiceList.count > 0 AndAlso Not Me.grdInvoiceList.ActiveRow Is Nothing Then

                ' Every check below reads the invoice again through the active row's ListIndex.
                ' The active row must therefore be a data row, not a group-by header.
                If m_InvoiceList.Item(Me.grdInvoiceList.ActiveRow.ListIndex).Status = BRAROZO.SME.InvoiceStatus.InvoiceCancelled Then
                    MsgBox("This invoice has already been cancelled.", MsgBoxStyle.Exclamation, "Cancel Invoice")
                    Exit Sub
                End If

                Dim bSalesInvoice As Boolean
                Dim bClosedPeriod As Boolean
                ' An invoice counts as sales when its type is trading, service, manual sales or
                ' opening-balance sales. This chooses which current period ID it is compared with.
                bSalesInvoice = m_InvoiceList.Item(Me.grdInvoiceList.ActiveRow.ListIndex).Type = BRAROZO.SME.InvoiceType.SalesTrading
                bSalesInvoice = bSalesInvoice Or m_InvoiceList.Item(Me.grdInvoiceList.ActiveRow.ListIndex).Type = BRAROZO.SME.InvoiceType.SalesService
                bSalesInvoice = bSalesInvoice Or m_InvoiceList.Item(Me.grdInvoiceList.ActiveRow.ListIndex).Type = BRAROZO.SME.InvoiceType.SalesManual
                bSalesInvoice = bSalesInvoice Or m_InvoiceList.Item(Me.grdInvoiceList.ActiveRow.ListIndex).Type = BRAROZO.SME.InvoiceType.OpeningBalanceSales

                If bSalesInvoice Then
                    nCurrentPeriod = g_AppIFin.CurrentSalesPeriodID
                Else
                    nCurrentPeriod = g_AppIFin.CurrentPurchasePeriodID
                End If
                'Only invoices from the current sales/purchase periods can be cancelled
                bClosedPeriod = m_InvoiceList.Item(Me.grdInvoiceList.ActiveRow.ListIndex).PeriodID <> 0
                ' A period ID of 0 never counts as closed. For example, PeriodID 5 with current
                ' period 7 is closed, while PeriodID 7 or 0 is open.
                bClosedPeriod = bClosedPeriod And m_InvoiceList.Item(Me.grdInvoiceList.ActiveRow.ListIndex).PeriodID < nCurrentPeriod
                If bClosedPeriod Then
                    MessageBox.Show("An invoice from a closed period cannot be cancelled.", "Closed Period", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If

                MsgBtnPressed = MsgBox("Are you sure you wish to cancel this invoice?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Cancel Invoice")

                If MsgBtnPressed = vbYes Then

                    ' Only invoices with nothing paid (BasePaid = 0) can be cancelled. A paid
                    ' invoice falls through to the Else branch, which reports either an earlier
                    ' cancellation or the allocated payment.
                    If m_InvoiceList.Item(Me.grdInvoiceList.ActiveRow.ListIndex).BasePaid = 0 Then
                        If m_InvoiceList.Item(Me.grdInvoiceList.ActiveRow.ListIndex).Type = BRAROZO.SME.InvoiceType.SalesTrading Then
                            ' Creates an empty invoice object of the class that matches the list
                            ' row's type. It is filled from the database later through Refresh,
                            ' after InvoiceID is set.
                            CancelledInvoice = New cTradingInvoice(Me.ConnectString)
                        ElseIf m_InvoiceList.Item(Me.grdInvoiceList.ActiveRow.ListIndex).Type = BRAROZO.SME.InvoiceType.SalesService Then
                            CancelledInvoice = New cServiceInvoice(Me.ConnectString)
                        ElseIf m_InvoiceList.Item(Me.grdInvoiceList.ActiveRow.ListIndex).Type = BRAROZO.SME.InvoiceType.SalesManual Then
                            CancelledInvoice = New cSalesInvoice(Me.ConnectString)
                        ElseIf m_InvoiceList.Item(Me.grdInvoiceList.ActiveRow.ListIndex).Type = BRAROZO.SME.InvoiceType.PurchaseManual Then
                            CancelledInvoice = New cPurchaseInvoice(Me.ConnectString)
                        ElseIf m_InvoiceList.Item(Me.grdInvoiceList.ActiveRow.ListIndex).Type = BRAROZO.SME.InvoiceType.OpeningBalancePurchase Then
                            CancelledInvoice = New cPurchaseInvoice(Me.ConnectString)
                        ElseIf m_InvoiceList.Item(Me.grdInvoiceList.ActiveRow.ListIndex).Type = BRAROZO.SME.InvoiceType.OpeningBalanceSales Then
                            CancelledInvoice = New cSalesInvoice(Me.ConnectString)
                        End If

                        If m_InvoiceList.Count > 0 Then


                            ' The list row is kept as selectedInvoice for its sub type and for
                            ' deletion; CancelledInvoice is the copy that is reloaded and
                            ' reposted.
                            selectedInvoice = m_InvoiceList.Item(Me.grdInvoiceList.ActiveRow.ListIndex)
                            If Not selectedInvoice Is Nothing Then
                                lInvoiceNo = selectedInvoice.InvoiceID
                            End If

                        End If

                        ' Ongoing, quote and recurring invoices have never been posted to the
                        ' ledger. They are deleted and removed from the list, and the grid is
                        ' reloaded from the list, so no reversal is posted for them.
                        If selectedInvoice.SubType = BRAROZO.SME.InvoiceSubType.Ongoing Or selectedInvoice.SubType = BRAROZO.SME.InvoiceSubType.Quote Or selectedInvoice.SubType = BRAROZO.SME.InvoiceSubType.Recurring Then
                            selectedInvoice.Delete()
                            m_InvoiceList.RemoveAt(Me.grdInvoiceList.ActiveRow.ListIndex)
                            Me.grdInvoiceList.Rows.Refresh(Infragistics.Win.UltraWinGrid.RefreshRow.ReloadData)
                        Else


                            ' The batch reference is looked up by ID before anything changes. It
                            ' is used below so the reversal is posted into the batch the original
                            ' invoice belonged to.
                            CancelledInvoice.InvoiceID = lInvoiceNo

                            sBatchRef = g_AppIFin.GetInvoiceBatchRef(CancelledInvoice.InvoiceID)

                            'Recalc the contact totals from the posted invoice record
                            CancelledInvoice.Refresh()

                            'store amount paid to reverse total paid in contact ledger
                            CancelledInvoice.BasePaid = CancelledInvoice.BaseInvoiceTotal 'sets this value to id used to set off paid invoice amount
                            ' The original record is saved under its own ID as cancelled, with
                            ' BasePaid set to its full total. For example, a total of 120 is saved
                            ' with BasePaid 120 before the reversal is built.
                            CancelledInvoice.Status = BRAROZO.SME.InvoiceStatus.InvoiceCancelled
                            'posting a cancel invoice
                            CancelledInvoice.Save()


                            'Reverse the totals of the invoice back off the ledger
                            If CancelledInvoice.SubType = BRAROZO.SME.InvoiceSubType.Credit Then
                                ReverseInvoiceTotals(CancelledInvoice)
                            End If

                            'Now reverse the invoice effects and post the reversal

                            CancelledInvoice.InvoiceID = 0 'Set any id to zero in order for new invoice to be added
                            ' Continuing the example, the reversal carries BasePaid -120, and the
                            ' sub type is flipped so that a normal invoice becomes a credit and a
                            ' credit becomes normal. An InvoiceID of 0 makes the post add a new
                            ' record rather than overwrite the cancelled one.
                            CancelledInvoice.BasePaid = -1 * CancelledInvoice.BasePaid
                            If CancelledInvoice.SubType = BRAROZO.SME.InvoiceSubType.Credit Then
                                CancelledInvoice.SubType = BRAROZO.SME.InvoiceSubType.Normal
                            Else
                                CancelledInvoice.SubType = BRAROZO.SME.InvoiceSubType.Credit 'reverse the invoice for re postage
                            End If

                            nBatchNo = GetBatchNoFromRef(sBatchRef)

                            ' The posting method is chosen by the list row's type, which is read
                            ' after Save. The list has not been reloaded yet, so ListIndex still
                            ' points at the same invoice. Opening-balance types have no branch
                            ' here, so nLastID stays 0.
                            If m_InvoiceList.Item(Me.grdInvoiceList.ActiveRow.ListIndex).Type = BRAROZO.SME.InvoiceType.SalesTrading Then
                                'works on invoice obj
                                nLastID = g_AppIFin.PostTradingInvoice(CancelledInvoice, nBatchNo)
                            ElseIf m_InvoiceList.Item(Me.grdInvoiceList.ActiveRow.ListIndex).Type = BRAROZO.SME.InvoiceType.SalesService Then
                                'works on invoice obj
                                nLastID = g_AppIFin.PostServiceInvoice(CancelledInvoice, nBatchNo)
                            ElseIf m_InvoiceList.Item(Me.grdInvoiceList.ActiveRow.ListIndex).Type = BRAROZO.SME.InvoiceType.SalesManual Then
                                nLastID = g_AppIFin.PostManualSalesInvoice(CancelledInvoice, nBatchNo, False)
                            ElseIf m_InvoiceList.Item(Me.grdInvoiceList.ActiveRow.ListIndex).Type = BRAROZO.SME.InvoiceType.PurchaseManual Then
                                nLastID = g_AppIFin.PostPurchaseInvoice(CancelledInvoice, nBatchNo, False)
                            End If

                            ' Any post result other than -1 shows the failure message. A result of
                            ' -1 reloads the current period and confirms the cancellation. The
                            ' contacts are refreshed in both cases.
                            If nLastID <> -1 Then
                                MsgBox("Unable to cancel the invoice.", MsgBoxStyle.Exclamation, "Invoice Cancellation")
                            Else
                                RefreshInvoiceList()
                                MsgBox("Invoice cancelled.", MsgBoxStyle.Exclamation, "Invoice Cancellation")
                            End If

                            RefreshContacts(CancelledInvoice)
                        End If

                    Else
                        If m_InvoiceList.Item(Me.grdInvoiceList.ActiveRow.ListIndex).Status = BRAROZO.SME.InvoiceStatus.InvoiceCancelled Then
                            MsgBox("This invoice has already been cancelled.", MsgBoxStyle.Exclamation, "Invoice Cancellation")
                        Else

                            MsgBox("Cannot cancel an invoice once a payment has been allocated.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Invoice Cancellation")
                        End If
                    End If
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Runs only when a windows manager exists. When the explorer's current category matches the
    ''' invoice contact's kind (customer, supplier or bank), it refreshes the contact, stores it
    ''' back in the engine's master list at the same index, and raises the contact list and contact
    ''' screen refresh events.
    ''' </summary>
    Private Function RefreshContacts(ByVal Invoice) As Object

        Dim oCustomer As BRAROZO.SME.Contact.cCustomer
        Dim oSupplier As BRAROZO.SME.Contact.cSupplier
        Dim oBank As BRAROZO.SME.Contact.cBank
        Dim nItem As Integer


        If Not m_oForms Is Nothing Then
            Dim Groups As New ExplorerGroups
            Dim oCMaster As New Contact.cCustomer(m_ConnectionString)
            Dim oSMaster As New Contact.cSupplier(m_ConnectionString)
            Dim oBMaster As New Contact.cBank(m_ConnectionString)

            Dim oCSub As New Contact.cCustomer(m_ConnectionString)
            Dim oSSub As New Contact.cSupplier(m_ConnectionString)
            Dim oBSub As New Contact.cBank(m_ConnectionString)


            ' A contact counts as a customer if IsCustomer says so or its runtime type is exactly
            ' cCustomer. The supplier and bank checks below follow the same pattern, and more than
            ' one branch can run for the same contact.
            If Invoice.Contact.IsCustomer() Or (Invoice.Contact.GetType() Is oCMaster.GetType()) Then
                If finWindowsManager.m_CurrentCategory = Groups.Customers Then
                    oCustomer = New Contact.cCustomer(Me.ConnectString)
                    ' The master list is looked up by contact Code to find the index, and the
                    ' refreshed invoice contact is then written into that slot.
                    nItem = g_AppIFin.CustomerMasterList.IndexOf(g_AppIFin.CustomerMasterList.Item(Invoice.Contact.Code))
                    oCustomer = g_AppIFin.CustomerMasterList.Item(nItem)
                    oCustomer = Invoice.Contact
                    oCustomer.Refresh()
                    g_AppIFin.CustomerMasterList.Item(nItem) = oCustomer
                    m_Events.FireRefreshContactsListView(Invoice.Contact)
                    m_Events.FireRefreshContactScreen(Invoice.Contact)

                End If
            End If


            If Invoice.Contact.IsSupplier() Or (Invoice.Contact.GetType() Is oSMaster.GetType()) Then
                If finWindowsManager.m_CurrentCategory = Groups.Suppliers Then
                    oSupplier = New Contact.cSupplier(ConnectString)
                    nItem = g_AppIFin.SupplierMasterList.IndexOf(g_AppIFin.SupplierMasterList.Item(Invoice.Contact.Code))
                    oSupplier = g_AppIFin.SupplierMasterList.Item(nItem)
                    oSupplier = Invoice.Contact
                    oSupplier.Refresh()
                    g_AppIFin.SupplierMasterList.Item(nItem) = oSupplier
                    m_Events.FireRefreshContactsListView(Invoice.Contact)
                    m_Events.FireRefreshContactScreen(Invoice.Contact)

                End If
            End If


            If Invoice.Contact.IsBank() Or (Invoice.Contact.GetType() Is oBMaster.GetType()) Then

                If finWindowsManager.m_CurrentCategory = Groups.Banks Then
                    oBank = New Contact.cBank(Me.ConnectString)
                    nItem = g_AppIFin.BankMasterList.IndexOf(g_AppIFin.BankMasterList.Item(Invoice.Contact.Code))
                    oBank = g_AppIFin.BankMasterList.Item(nItem)
                    oBank = Invoice.Contact
                    oBank.Refresh()
                    g_AppIFin.BankMasterList.Item(nItem) = oBank

                    m_Events.FireRefreshContactsListView(Invoice.Contact)
                    m_Events.FireRefreshContactScreen(Invoice.Contact)

                End If
            End If
        End If


    End Function

    ''' <summary>
    ''' Acts only when this control is the active control of its parent form, because every open
    ''' list receives the shared modify event. Cancelled or paid invoices and invoices from a closed
    ''' period are refused before the invoice screen opens.
    ''' </summary>
    Private Sub ModifyInvoice()
        Dim nPeriodId As Integer


        If Not m_InvoiceList Is Nothing Then
            If Me.ParentForm.ActiveControl Is Me Then

                If Not Me.grdInvoiceList.ActiveRow Is Nothing Then

                    If m_InvoiceList.Item(Me.grdInvoiceList.ActiveRow.ListIndex).Status = BRAROZO.SME.InvoiceStatus.InvoiceCancelled Then
                        MsgBox("This invoice has been cancelled. You cannot modify an invoice which has been cancelled.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Invoice Modify")
                        Exit Sub
                    End If

                    If (m_InvoiceList).Item(Me.grdInvoiceList.ActiveRow.ListIndex).BasePaid = 0 Then
                        Dim bSalesInvoice As Boolean
                        Dim bClosedPeriod As Boolean
                        bSalesInvoice = m_InvoiceList.Item(Me.grdInvoiceList.ActiveRow.ListIndex).Type = BRAROZO.SME.InvoiceType.SalesTrading
                        bSalesInvoice = bSalesInvoice Or m_InvoiceList.Item(Me.grdInvoiceList.ActiveRow.ListIndex).Type = BRAROZO.SME.InvoiceType.SalesService
                        bSalesInvoice = bSalesInvoice Or m_InvoiceList.Item(Me.grdInvoiceList.ActiveRow.ListIndex).Type = BRAROZO.SME.InvoiceType.SalesManual
                        bSalesInvoice = bSalesInvoice Or m_InvoiceList.Item(Me.grdInvoiceList.ActiveRow.ListIndex).Type = BRAROZO.SME.InvoiceType.OpeningBalanceSales

                        If bSalesInvoice Then
                            nPeriodId = g_AppIFin.CurrentSalesPeriodID
                        Else
                            nPeriodId = g_AppIFin.CurrentPurchasePeriodID
                        End If

                        'Only invoices from the current sales/purchase periods can be modified
                        bClosedPeriod = m_InvoiceList.Item(Me.grdInvoiceList.ActiveRow.ListIndex).PeriodID < nPeriodId
                        If bClosedPeriod Then
                            MessageBox.Show("An invoice from a closed period cannot be modified.", "Closed Period", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Exit Sub
                        End If


                        ' Normal, ongoing, credit, quote and recurring sub types open in modify
                        ' mode, and any other sub type opens read-only.
                        If m_InvoiceList.Item(Me.grdInvoiceList.ActiveRow.ListIndex).SubType = BRAROZO.SME.InvoiceSubType.Normal Then
                            OpenInvoice(eMode.Mode_Modify)
                        ElseIf m_InvoiceList.Item(Me.grdInvoiceList.ActiveRow.ListIndex).SubType = BRAROZO.SME.InvoiceSubType.Ongoing Then
                            OpenInvoice(eMode.Mode_Modify)
                        ElseIf m_InvoiceList.Item(Me.grdInvoiceList.ActiveRow.ListIndex).SubType = BRAROZO.SME.InvoiceSubType.Credit Then
                            OpenInvoice(eMode.Mode_Modify)
                        ElseIf m_InvoiceList.Item(Me.grdInvoiceList.ActiveRow.ListIndex).SubType = BRAROZO.SME.InvoiceSubType.Quote Then
                            OpenInvoice(eMode.Mode_Modify)
                        ElseIf m_InvoiceList.Item(Me.grdInvoiceList.ActiveRow.ListIndex).SubType = BRAROZO.SME.InvoiceSubType.Recurring Then
                            OpenInvoice(eMode.Mode_Modify)
                        Else
                            OpenInvoice(eMode.Mode_Display)
                        End If
                    Else
                        MsgBox("Cannot modify an invoice once a payment has been allocated.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Invoice Modify")

                    End If
                End If
            End If
        End If
    End Sub
    Private Sub DisplayInvoice()
        OpenInvoice(Win.eMode.Mode_Display)
    End Sub

    ''' <summary>
    ''' Opens the invoice on the active row in a new generic form through the windows manager. The
    ''' screen class and format are chosen by invoice type, and the screen is editable only in
    ''' modify mode.
    ''' </summary>
    Private Sub OpenInvoice(ByVal Mode As Win.eMode)
        Dim NewInvoiceScreen As Object
        Dim strGuid As String
        Dim sView As Object
        Dim bEditable As Boolean

        If m_oForms Is Nothing Then
            ' A missing manager is built from the grandparent form (the parent of the hosting
            ' form). The report methods use MDIParent for this instead.
            m_oForms = New BRAROZO.SME.Financials.Win.WinManager.finWindowsManager(Me.ParentForm.ParentForm)
        End If


        sView = Me.grdInvoiceList


        If Not m_InvoiceList Is Nothing Then
            If m_InvoiceList.Count > 0 Then
                If Mode = Win.eMode.Mode_Modify Then
                    bEditable = True
                End If

                ' With no active row, the first child row becomes active, so opening always
                ' targets a row. If that row is a group-by header (ListIndex -1), nothing is
                ' opened.
                If Me.grdInvoiceList.ActiveRow Is Nothing Then
                    Me.grdInvoiceList.ActiveRow = sView.GetRow(Infragistics.Win.UltraWinGrid.ChildRow.First)
                End If
                If Not Me.grdInvoiceList.ActiveRow.ListIndex = -1 Then
                    If m_InvoiceList.Item(Me.grdInvoiceList.ActiveRow.ListIndex).Type = BRAROZO.SME.InvoiceType.SalesTrading Then

                        NewInvoiceScreen = New TradingInvoice(g_AppIFin.ConnectionBroker)
                        NewInvoiceScreen.WindowsManager = m_oForms
                        NewInvoiceScreen.ConnectString = g_AppIFin.ConnectionBroker
                        NewInvoiceScreen.AppEngine = g_AppIFin
                        NewInvoiceScreen.InvoiceFormat = eInvoiceFormat.invoiceTrading
                        NewInvoiceScreen.Toolbar = Me.Toolbar
                        NewInvoiceScreen.ToolbarManager = Me.ToolbarManager
                        NewInvoiceScreen.Editable = bEditable
                        NewInvoiceScreen.Mode = Mode
                        If Not sView.ActiveRow.ListIndex Is Nothing Then
                            NewInvoiceScreen.InvoiceID = m_InvoiceList.Item(sView.ActiveRow.listIndex).InvoiceID
                        End If
                        ' The form key is a label followed by the invoice ID, for example "Trading
                        ' Invoice: 42". It is passed with NoDuplicates, together with the ID-based
                        ' key, when the form is created.
                        strGuid = "Trading Invoice: " & NewInvoiceScreen.InvoiceID
                        m_oForms.CreateForm(NewInvoiceScreen, "Generic", strGuid, GenericForm.genTabs.Introduction, GenericForm.genTabs.ShowAllTabs, "NO GUID", BRAROZO.SME.DuplicateFormTypes.NoDuplicates)

                    ElseIf m_InvoiceList.Item(Me.grdInvoiceList.ActiveRow.ListIndex).Type = BRAROZO.SME.InvoiceType.SalesService Then
                        'create the object
                        NewInvoiceScreen = New TradingInvoice(g_AppIFin.ConnectionBroker)
                        NewInvoiceScreen.WindowsManager = m_oForms
                        NewInvoiceScreen.ConnectString = g_AppIFin.ConnectionBroker
                        NewInvoiceScreen.AppEngine = g_AppIFin
                        NewInvoiceScreen.InvoiceFormat = eInvoiceFormat.invoiceService
                        NewInvoiceScreen.Toolbar = Me.Toolbar
                        NewInvoiceScreen.ToolbarManager = Me.ToolbarManager
                        NewInvoiceScreen.Editable = bEditable
                        NewInvoiceScreen.Mode = Mode
                        If Not sView.ActiveRow.ListIndex Is Nothing Then
                            NewInvoiceScreen.InvoiceID = m_InvoiceList.Item(sView.ActiveRow.ListIndex).InvoiceID
                        End If

                        strGuid = "Service Invoice: " & NewInvoiceScreen.InvoiceID

                        m_oForms.CreateForm(NewInvoiceScreen, "Generic", strGuid, GenericForm.genTabs.Introduction, GenericForm.genTabs.ShowAllTabs, "NO GUID", BRAROZO.SME.DuplicateFormTypes.NoDuplicates)

                    ElseIf m_InvoiceList.Item(Me.grdInvoiceList.ActiveRow.ListIndex).Type = BRAROZO.SME.InvoiceType.SalesManual Then
                        'create the object
                        NewInvoiceScreen = New BRAROZO.SME.Invoice.UI.Win.ManualInvoice(Me.ConnectString, eInvoiceLedger.invoiceSales)
                        NewInvoiceScreen.ConnectString = g_AppIFin.ConnectionBroker
                        NewInvoiceScreen.AppEngine = g_AppIFin
                        NewInvoiceScreen.Toolbar = Me.Toolbar
                        NewInvoiceScreen.ToolbarManager = Me.ToolbarManager
                        NewInvoiceScreen.Editable = bEditable
                        NewInvoiceScreen.InvoiceLedger = eInvoiceLedger.invoiceSales
                        NewInvoiceScreen.Mode = Mode
                        NewInvoiceScreen.WindowsManager = m_oForms
                        If Not sView.ActiveRow.ListIndex Is Nothing Then
                            NewInvoiceScreen.InvoiceID = m_InvoiceList.Item(sView.ActiveRow.ListIndex).InvoiceID
                        End If

                        strGuid = "Manual Invoice: " & NewInvoiceScreen.InvoiceID

                        m_oForms.CreateForm(NewInvoiceScreen, "Generic", strGuid, GenericForm.genTabs.Introduction, GenericForm.genTabs.ShowAllTabs, "NO GUID", BRAROZO.SME.DuplicateFormTypes.NoDuplicates)

                    ElseIf m_InvoiceList.Item(Me.grdInvoiceList.ActiveRow.ListIndex).Type = BRAROZO.SME.InvoiceType.PurchaseManual Then
                        NewInvoiceScreen = New BRAROZO.SME.Invoice.UI.Win.ManualInvoice(Me.ConnectString, eInvoiceLedger.invoicePurchase)
                        NewInvoiceScreen.ConnectString = g_AppIFin.ConnectionBroker
                        NewInvoiceScreen.AppEngine = g_AppIFin
                        NewInvoiceScreen.Toolbar = Me.Toolbar
                        NewInvoiceScreen.ToolbarManager = Me.ToolbarManager
                        NewInvoiceScreen.Editable = bEditable
                        NewInvoiceScreen.InvoiceLedger = eInvoiceLedger.invoicePurchase
                        NewInvoiceScreen.Mode = Mode
                        NewInvoiceScreen.WindowsManager = m_oForms
                        If Not sView.ActiveRow.ListIndex Is Nothing Then
                            NewInvoiceScreen.InvoiceID = m_InvoiceList.Item(sView.ActiveRow.ListIndex).InvoiceID
                        End If

                        strGuid = "Purchase Invoice: " & NewInvoiceScreen.InvoiceID

                        m_oForms.CreateForm(NewInvoiceScreen, "Generic", strGuid, GenericForm.genTabs.Introduction, GenericForm.genTabs.ShowAllTabs, "NO GUID", BRAROZO.SME.DuplicateFormTypes.NoDuplicates)
                    Else
                        If m_InvoiceList.Item(Me.grdInvoiceList.ActiveRow.ListIndex).Type = BRAROZO.SME.InvoiceType.OpeningBalanceSales Then
                            ' Opening-balance invoices can only be displayed. A modify request is
                            ' refused with a message, and a display request opens a screen with
                            ' Editable forced to False.
                            If Mode = Win.eMode.Mode_Modify Then
                                MessageBox.Show("An Opening Balance Invoice cannot be modified.", "Opening Balance", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Exit Sub
                            End If
                            NewInvoiceScreen = New BRAROZO.SME.Invoice.UI.Win.ManualInvoice(Me.ConnectString, eInvoiceLedger.invoiceSales)
                            NewInvoiceScreen.ConnectString = g_AppIFin.ConnectionBroker
                            NewInvoiceScreen.AppEngine = g_AppIFin
                            NewInvoiceScreen.Toolbar = Me.Toolbar
                            NewInvoiceScreen.ToolbarManager = Me.ToolbarManager
                            NewInvoiceScreen.Editable = False
                            NewInvoiceScreen.InvoiceLedger = eInvoiceLedger.invoiceSales
                            NewInvoiceScreen.Mode = Mode
                            NewInvoiceScreen.WindowsManager = m_oForms
                            If Not sView.ActiveRow.ListIndex Is Nothing Then
                                NewInvoiceScreen.InvoiceID = m_InvoiceList.Item(sView.ActiveRow.ListIndex).InvoiceID
                            End If

                            strGuid = "Manual Invoice: " & NewInvoiceScreen.InvoiceID
                            m_oForms.CreateForm(NewInvoiceScreen, "Generic", strGuid, GenericForm.genTabs.Introduction, GenericForm.genTabs.ShowAllTabs, "NO GUID", BRAROZO.SME.DuplicateFormTypes.NoDuplicates)

                        Else
                            If m_InvoiceList.Item(Me.grdInvoiceList.ActiveRow.ListIndex).Type = BRAROZO.SME.InvoiceType.OpeningBalancePurchase Then
                                If Mode = Win.eMode.Mode_Modify Then
                                    MessageBox.Show("An Opening Balance Invoice cannot be modified.", "Opening Balance", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    Exit Sub
                                End If
                                NewInvoiceScreen = New BRAROZO.SME.Invoice.UI.Win.ManualInvoice(Me.ConnectString, eInvoiceLedger.invoicePurchase)
                                NewInvoiceScreen.ConnectString = g_AppIFin.ConnectionBroker
                                NewInvoiceScreen.AppEngine = g_AppIFin
                                NewInvoiceScreen.Toolbar = Me.Toolbar
                                NewInvoiceScreen.ToolbarManager = Me.ToolbarManager
                                NewInvoiceScreen.Editable = False
                                NewInvoiceScreen.InvoiceLedger = eInvoiceLedger.invoicePurchase
                                NewInvoiceScreen.Mode = Mode
                                If Not sView.ActiveRow.ListIndex Is Nothing Then
                                    NewInvoiceScreen.InvoiceID = m_InvoiceList.Item(sView.ActiveRow.ListIndex).InvoiceID
                                End If

                                strGuid = "Purchase Invoice: " & NewInvoiceScreen.InvoiceID

                                m_oForms.CreateForm(NewInvoiceScreen, "Generic", strGuid, GenericForm.genTabs.Introduction, GenericForm.genTabs.ShowAllTabs, "NO GUID", BRAROZO.SME.DuplicateFormTypes.NoDuplicates)
                            End If
                        End If
                    End If
                End If
            End If
        End If

    End Sub

    Private Sub grdInvoiceList_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdInvoiceList.DoubleClick
        ' Opens only if the last mouse-up hit the row that is now active, so double-clicks on
        ' headers or empty space are ignored. Clearing row afterwards means the next double-click
        ' needs a new mouse-up over a row.
        If row Is Nothing Then Exit Sub
        If row.IsActiveRow Then
            OpenInvoice(Win.eMode.Mode_Display)
            Me.row = Nothing
        End If
    End Sub

    Private Sub cmbInvType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' Reloads the list object with every invoice, using no date range, then attaches full contact
    ''' records and reloads the grid. The dated overload below filters by period or date.
    ''' </summary>
    Private Sub SelectInvoices()
        m_InvoiceList.Clear()
        If Me.Ledger = InvoiceList.enumLedgerType.Sales Then
            m_InvoiceList.Populate(g_AppIFin.ConnectionBroker)
        Else
            m_InvoiceList.Populate(g_AppIFin.ConnectionBroker)
        End If


        Me.PopulateContactDetails()

        Me.grdInvoiceList.Rows.Refresh(Infragistics.Win.UltraWinGrid.RefreshRow.ReloadData)
        Me.grdInvoiceList.Rows.ExpandAll(True)

    End Sub

    Private Sub cmbInvSubType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub


    ''' <summary>
    ''' Removes every shared-event handler added in the constructor, including the ledger-specific
    ''' ones. Because the events are Shared, a handler left attached would keep reaching this
    ''' control after it is disposed.
    ''' </summary>
    Private Sub InvoiceList_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        'Generic form has been activated...so change the toolbar if necessary
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnGenericFormActivateEvent, AddressOf SetAsActiveWindow
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnOpenInvoiceInInvoiceList, AddressOf DisplayInvoice
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnCancelInvoiceInInvoiceList, AddressOf CancelInvoice
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnModifyInvoiceInInvoiceList, AddressOf ModifyInvoice
        'When a invoice is saved then refresh the invoice list so the paid column is updated
        If Me.Ledger = Win.InvoiceList.enumLedgerType.Sales Then
            RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnNewSalesInvoiceSaved, AddressOf RefreshInvoiceList
        Else
            RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnNewPurchaseInvoiceSaved, AddressOf RefreshInvoiceList
        End If
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnExportToExcelToolClickEvent, AddressOf ExportToExcel

        If Me.Ledger = Win.InvoiceList.enumLedgerType.Sales Then
            RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnReceiptPostedEvent, AddressOf RefreshInvoiceList
        Else
            RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnPaymentPostedEvent, AddressOf RefreshInvoiceList
        End If
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnPrintInvoiceInInvoiceList, AddressOf PrintInvoice
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnPrintBatchInInvoiceList, AddressOf PrintInvoiceBatch
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnViewInvoiceListReport, AddressOf PreviewInvoiceListReport
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnPrintInvoiceListReport, AddressOf PrintInvoiceListReport

    End Sub

    ''' <summary>
    ''' Clears the current list object, repopulates it for the given range, replaces contacts from
    ''' the master lists, then reloads the grid and expands all group rows. The range choice decides
    ''' which of the period and date arguments Populate uses.
    ''' </summary>
    Private Sub SelectInvoices(ByVal selectedChoice As DateRangeChoice, ByVal currentPeriodNumber As Integer, _
    ByVal startPeriodNumber As Integer, ByVal endPeriodNumber As Integer, ByVal startDate As DateTime, ByVal endDate As DateTime)
        m_InvoiceList.Clear()

        If Me.Ledger = InvoiceList.enumLedgerType.Sales Then
            m_InvoiceList.Populate(g_AppIFin.ConnectionBroker, selectedChoice, currentPeriodNumber, startPeriodNumber, endPeriodNumber, startDate, endDate)
        Else
            m_InvoiceList.Populate(g_AppIFin.ConnectionBroker, selectedChoice, currentPeriodNumber, startPeriodNumber, endPeriodNumber, startDate, endDate)
        End If

        Me.PopulateContactDetails()

        Me.grdInvoiceList.Rows.Refresh(Infragistics.Win.UltraWinGrid.RefreshRow.ReloadData)
        Me.grdInvoiceList.Rows.ExpandAll(True)

    End Sub

    ''' <summary>
    ''' Handles the saved, receipt and payment events, and is called after a cancellation. It always
    ''' reloads the current period for this ledger, whatever range the user last chose.
    ''' </summary>
    Private Sub RefreshInvoiceList()
        Dim currPeriod As Integer

        If Me.Ledger = Win.InvoiceList.enumLedgerType.Sales Then
            currPeriod = g_AppIFin.CurrentSalesPeriodID
        Else
            currPeriod = g_AppIFin.CurrentPurchasePeriodID
        End If

        SelectInvoices(Invoice.DateRangeChoice.CurrentPeriod, currPeriod, 0, 0, Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Returns True as soon as any band-0 column is a group-by column, and False when none is.
    ''' </summary>
    Private Function IsInvoiceListGrouped() As Boolean
        Dim index As Integer
        Dim bGrouped As Boolean
        For index = 0 To Me.grdInvoiceList.DisplayLayout.Bands(0).Columns.Count - 1
            If Me.grdInvoiceList.DisplayLayout.Bands(0).Columns(index).IsGroupByColumn = True Then
                'If the user decides to not reset the grouping
                ' the export to Excel feature cannot be executed
                bGrouped = True
                Exit For
            End If
        Next
        Return bGrouped
    End Function

#End Region

#Region "Export to Excel "
    ''' <summary>
    ''' The export event is shared, so only the list whose parent is the active generic form
    ''' exports. A grouped grid is not exported: the user is instead offered to clear the grouping,
    ''' with No as the default button, and must then export again.
    ''' </summary>
    Private Sub ExportToExcel()
        If Not Me.ParentForm Is Nothing Then
            If Not m_oForms Is Nothing Then
                If Me.ParentForm Is m_oForms.ActiveGenericForm Then
                    Dim bReset As MsgBoxResult
                    If Not IsInvoiceListGrouped() Then
                        Try
                            Dim dlg As FileDialog = New SaveFileDialog
                            dlg.CheckPathExists = True
                            dlg.Filter = "Excel (*.xls)|*.xls"
                            dlg.FilterIndex = 1
                            dlg.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
                            dlg.ShowDialog()
                            ' Cancelling the save dialog leaves FileName empty, so nothing is
                            ' written. Any exception from the dialog or the export is shown with
                            ' its message instead of being raised.
                            If Not dlg.FileName = "" Then
                                Me.ExcelExport.Export(Me.grdInvoiceList, dlg.FileName)
                            End If
                        Catch ex As Exception
                            MsgBox("Unable to export the invoice list." & vbCr & vbCr & ex.Message, MsgBoxStyle.Exclamation, "Export Invoice List")
                        End Try
                    Else
                        bReset = MsgBox("Invoice list cannot be exported while rows are grouped." & vbCr & vbCr & "Would you like the row groupings to be reset?", MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, "Export Invoice List")
                        If bReset = MsgBoxResult.Yes Then
                            Me.grdInvoiceList.DisplayLayout.Bands(0).ClearGroupByColumns()
                        End If
                    End If
                End If
            End If
        End If
    End Sub

#End Region

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub grdInvoiceList_BeforeRowFilterDropDown(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.BeforeRowFilterDropDownEventArgs) Handles grdInvoiceList.BeforeRowFilterDropDown
        ' Removes the item at position 1 of every filter drop-down before it opens.
        e.ValueList.ValueListItems.Remove(1)
    End Sub

    Private Sub grdInvoiceList_AfterRowFilterChanged(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.AfterRowFilterChangedEventArgs) Handles grdInvoiceList.AfterRowFilterChanged
    End Sub

    Private Sub grdInvoiceList_BeforeCustomRowFilterDialog(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.BeforeCustomRowFilterDialogEventArgs) Handles grdInvoiceList.BeforeCustomRowFilterDialog
        Dim dlg As Infragistics.Win.UltraWinGrid.CustomRowFiltersDialog
        dlg = e.CustomRowFiltersDialog
    End Sub

    Private Sub Button1_Click_1(ByVal sender As Object, ByVal e As System.EventArgs)
        PrintInvoices(False)
    End Sub

    ''' <summary>
    ''' Checks the active row's sub type first and shows the resource message for ongoing, quote or
    ''' recurring invoices. Otherwise the batch containing the active row is printed.
    ''' </summary>
    Private Sub PrintInvoiceBatch()
        If Not CanInvoiceBeBatchPrinted() Then
            MessageBox.Show(Resource.MsgInvoiceCannotBeBatchPrint, "Print Invoice", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            PrintInvoices(True)
        End If
    End Sub

    Private Sub PrintInvoice()
        PrintInvoices(False)
    End Sub

#Region "PRINT INVOICE(S)"
    ''' <summary>
    ''' Works out what to print from the active row: a batch reference, an invoice ID, and the
    ''' invoice type. Only sales service and sales trading invoices produce a Crystal report, which
    ''' is shown in a new viewer form.
    ''' </summary>
    Private Sub PrintInvoices(ByVal bPrintBatch As Boolean)
        Dim aGroupedRow As Infragistics.Win.UltraWinGrid.UltraGridGroupByRow
        Dim ColumnValue As String
        Dim nInvoiceType As BRAROZO.SME.InvoiceType
        Dim nInvoiceID As Integer
        Dim oReportDocument As CRReports.ReportDocument
        Dim CRViewer As BRAROZO.SME.Reports.UI.Win.ReportViewerControl
        Dim compAddressID As String
        Dim nAddressID As Integer
        Dim objSubtype As Object
        Dim oInvoiceReport As InvoiceReports.InvoiceReport

        If Not Me.grdInvoiceList.ActiveRow Is Nothing Then


            ' When grouped by batch, a group-by row gives the batch value as ColumnValue and takes
            ' the type from its first child row. A header row without batch grouping only gets a
            ' prompt, and ColumnValue and nInvoiceID stay empty.
            If Me.grdInvoiceList.ActiveRow.ListIndex = -1 Then 'If this is -1 then a header row has been selected.
                If Me.grdInvoiceList.DisplayLayout.Bands(0).Columns(KEY_BatchRef).IsGroupByColumn Then
                    If Me.grdInvoiceList.ActiveRow.GetType() Is GetType(Infragistics.Win.UltraWinGrid.UltraGridGroupByRow) Then
                        aGroupedRow = Me.grdInvoiceList.ActiveRow
                        ColumnValue = aGroupedRow.Value
                        nInvoiceType = m_InvoiceList(aGroupedRow.Rows(0).ListIndex).Type
                    Else
                        If bPrintBatch Then
                            ColumnValue = m_InvoiceList(Me.grdInvoiceList.ActiveRow.ListIndex).BatchRef
                        Else
                            nInvoiceID = m_InvoiceList(Me.grdInvoiceList.ActiveRow.ListIndex).InvoiceID
                        End If
                    End If
                Else
                    MsgBox("Select an Invoice or Invoice Batch to print", MsgBoxStyle.Information, "Print Invoice")
                End If

            Else
                'Get column value if we are batch printing
                If bPrintBatch Then
                    ColumnValue = m_InvoiceList(Me.grdInvoiceList.ActiveRow.ListIndex).BatchRef
                Else
                    nInvoiceID = m_InvoiceList(Me.grdInvoiceList.ActiveRow.ListIndex).InvoiceID
                End If
                nInvoiceType = m_InvoiceList(Me.grdInvoiceList.ActiveRow.ListIndex).Type
            End If

            If nInvoiceType = BRAROZO.SME.InvoiceType.SalesService Or nInvoiceType = BRAROZO.SME.InvoiceType.SalesTrading Then
                oReportDocument = New CRReports.ReportDocument

                compAddressID = g_AppIFin.CurrentCompany.addressId
                ' An address ID that is Nothing, blank or "0" becomes 0. Any other value is
                ' converted to an integer, so a non-numeric ID would fail here.
                If compAddressID Is Nothing OrElse compAddressID.Trim.Length = 0 OrElse compAddressID = "0" Then
                    nAddressID = 0
                Else
                    nAddressID = compAddressID
                End If
                ' One report object covers both cases. A single invoice passes its ID with an
                ' empty batch value, and a batch passes its reference with ID 0. The logo,
                ' pre-printed setting, margins and address position come from the engine.
                oInvoiceReport = New InvoiceReports.InvoiceReport(Me.ConnectString, oReportDocument, nInvoiceID, ColumnValue, nInvoiceType, g_AppIFin.CompanyLogoInv, True, Not g_AppIFin.PrePrintedInvoices, nAddressID, g_AppIFin.InvoiceMarginLeft, g_AppIFin.InvoiceMarginTop, g_AppIFin.AddressPositionInvoice)

                ' The sub type is read from the active row's list index, or from the first
                ' child row of a batch group row.
                If Not aGroupedRow Is Nothing Then
                    objSubtype = m_InvoiceList(aGroupedRow.Rows(0).ListIndex).SubType
                Else
                    objSubtype = m_InvoiceList(Me.grdInvoiceList.ActiveRow.ListIndex).SubType
                End If
                ' The pfDocument parameter sets the document title. Credit sub types print as
                ' "Credit Note", quotes as "Quotation", and everything else as "Invoice".
                If objSubtype = BRAROZO.SME.InvoiceSubType.Credit Then
                    oReportDocument.SetParameterValue("pfDocument", "Credit Note")
                ElseIf objSubtype = BRAROZO.SME.InvoiceSubType.Quote Then
                    oReportDocument.SetParameterValue("pfDocument", "Quotation")
                Else
                    oReportDocument.SetParameterValue("pfDocument", "Invoice")
                End If
                oReportDocument.SetParameterValue("pfFooter", g_AppIFin.InvoiceFooter.Trim)

                CRViewer = New ReportViewerControl(oReportDocument)

                ' The viewer's form key uses nInvoiceID. For a batch print the ID is 0, so the key
                ' is "Invoice:0".
                m_oForms.CreateForm(CRViewer, "Generic", "Invoice:" & nInvoiceID.ToString, GenericForm.genTabs.Introduction, GenericForm.genTabs.ShowAllTabs, "NO GUID", BRAROZO.SME.DuplicateFormTypes.NoDuplicates)

            Else
                ' The message appears only when an invoice or batch was actually chosen. A header
                ' row without batch grouping has already shown its own prompt above.
                If ColumnValue <> "" Or nInvoiceID <> 0 Then
                    MsgBox("Only Sales Service & Sales Trading Invoices may be printed", MsgBoxStyle.Information, "Print Invoice")
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Returns True when there is no active row, when it is a group-by row, or when its sub
    ''' type is anything other than ongoing, quote or recurring.
    ''' </summary>
    Private Function CanInvoiceBeBatchPrinted() As Boolean
        'Allow Batch Print only if the Invoice is not on-going, quote or recurring
        Dim bCanBePrinted As Boolean = True
        ' Group-by rows (ListIndex -1) and an empty selection pass this check. PrintInvoices
        ' decides later what, if anything, they print.
        If Not Me.grdInvoiceList.ActiveRow Is Nothing AndAlso Me.grdInvoiceList.ActiveRow.ListIndex <> -1 Then
            Select Case m_InvoiceList(Me.grdInvoiceList.ActiveRow.ListIndex).SubType
                Case BRAROZO.SME.InvoiceSubType.Ongoing
                    bCanBePrinted = False
                Case BRAROZO.SME.InvoiceSubType.Quote
                    bCanBePrinted = False
                Case BRAROZO.SME.InvoiceSubType.Recurring
                    bCanBePrinted = False
            End Select
        End If
        Return bCanBePrinted
    End Function
#End Region

    Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        PrintInvoices(True)
    End Sub
    Private Sub grdInvoiceList_AfterSortChange(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.BandEventArgs) Handles grdInvoiceList.AfterSortChange
        ' Sorting regroups rows, so every group is expanded again, as SelectInvoices does after a
        ' load.
        Me.grdInvoiceList.Rows.ExpandAll(True)
    End Sub

    ''' <summary>
    ''' Does nothing when no engine is set. Otherwise it opens the detailed invoice-list report in a
    ''' viewer form whose data set is built from the grid by GetDataSet.
    ''' </summary>
    Private Sub PreviewInvoiceListReport()
        If Not Me.AppEngine Is Nothing Then
            Dim rptViewer As Reports.UI.Win.ReportViewer
            rptViewer = New Reports.UI.Win.ReportViewer

            If m_oForms Is Nothing Then
                ' A missing manager is built from MDIParent, so that property must be set before
                ' this handler runs on a list that has no manager yet.
                m_oForms = New BRAROZO.SME.Financials.Win.WinManager.finWindowsManager(m_MDIParent)
            End If

            rptViewer.nReportType = ReportViewer.eReportType.InvoiceListDetailed
            rptViewer.setAppEngine = Me.AppEngine

            rptViewer.Dock = DockStyle.Fill
            rptViewer.WindowsManager = m_oForms

            rptViewer.ReportDataSet = GetDataSet(Me.grdInvoiceList)


            m_oForms.CreateForm(rptViewer, "Generic", "Invoice List Report", GenericForm.genTabs.Introduction, GenericForm.genTabs.ShowAllTabs, "NO GUID", BRAROZO.SME.DuplicateFormTypes.NoDuplicates)
        End If

    End Sub

    Friend WithEvents CrystalReportViewer As New CrystalDecisions.Windows.Forms.CrystalReportViewer
    ''' <summary>
    ''' Builds the same detailed invoice-list report as the preview, but sends it straight to the
    ''' printer instead of opening a form.
    ''' </summary>
    Private Sub PrintInvoiceListReport()
        Dim oReportDocument As CRReports.ReportDocument
        Dim rptViewer As ReportViewer

        oReportDocument = New CRReports.ReportDocument
        rptViewer = New ReportViewer
        If m_oForms Is Nothing Then
            m_oForms = New BRAROZO.SME.Financials.Win.WinManager.finWindowsManager(Me.MDIParent)
        End If

        rptViewer.nReportType = ReportViewer.eReportType.InvoiceListDetailed
        rptViewer.setAppEngine = Me.AppEngine

        rptViewer.Dock = DockStyle.Fill
        rptViewer.WindowsManager = m_oForms

        rptViewer.ReportDataSet = GetDataSet(Me.grdInvoiceList)
        rptViewer.oReport = oReportDocument
        Try
            If rptViewer.OpenReport() = True Then
                rptViewer.ReportConnect()
                ' The report is attached to the viewer only for the time it takes to print. The
                ' Finally block detaches it, then closes and disposes the document, even when
                ' opening or printing fails.
                Me.CrystalReportViewer.ReportSource = oReportDocument
                ' One copy, collated, with start and end page 0, which Crystal treats as all pages.
                ' This runs only when the report opened.
                oReportDocument.PrintToPrinter(1, True, 0, 0)
            End If
        Finally
            Me.CrystalReportViewer.ReportSource = Nothing
            oReportDocument.Close()
            oReportDocument.Dispose()
        End Try

    End Sub

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)

        ' MyBase.OnLoad raises Load, so InvoiceList_Load has already bound and configured the grid
        ' when the visual style is applied here.
        MyBase.OnLoad(e)

        VisualStyles.Colors.SetGridStyle(Me.grdInvoiceList)

    End Sub

    Private Sub cmdRefresh_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdRefresh.Click
        Dim nPeriod As Integer
        Dim Range As Invoice.DateRangeChoice
        Dim nStartPeriod As Integer
        Dim nEndPeriod As Integer
        Dim dDateStart As Date
        Dim dDateEnd As Date

        ' Builds the range from whichever option is checked. For example, the period-range option
        ' with periods 3 to 5 passes PeriodRange, 3 and 5, and leaves the current period at 0 and
        ' both dates at their defaults.
        If Me.dateRangeChoices.rbCurrent.Checked Then
            If Me.Ledger = Win.InvoiceList.enumLedgerType.Sales Then
                nPeriod = g_AppIFin.CurrentSalesPeriodID
            Else
                nPeriod = g_AppIFin.CurrentPurchasePeriodID

            End If
            Range = Invoice.DateRangeChoice.CurrentPeriod
        ElseIf Me.dateRangeChoices.rbPeriodRange.Checked Then
            nStartPeriod = Me.dateRangeChoices.StartingPeriod
            nEndPeriod = Me.dateRangeChoices.EndingPeriod
            Range = Invoice.DateRangeChoice.PeriodRange
        ElseIf Me.dateRangeChoices.rbDateRange.Checked Then
            dDateStart = Me.dateRangeChoices.StartingDate
            dDateEnd = Me.dateRangeChoices.EndingDate
            Range = Invoice.DateRangeChoice.DateRange
        Else
            ' With no option checked, All is passed together with all-default values.
            Range = Invoice.DateRangeChoice.All
        End If

        If Me.Ledger = Win.InvoiceList.enumLedgerType.Sales Then
            ' A new list object is created and bound again on every refresh. Rebinding raises
            ' InitializeLayout, which re-adds the unbound columns, and ConfigureInvoiceGrid then
            ' re-applies the layout.
            m_InvoiceList = New cSalesInvoiceList()
        Else
            m_InvoiceList = New cPurchaseInvoiceList()
        End If
        Me.PopulateInvTypeCombo()
        SelectInvoices(Range, nPeriod, nStartPeriod, nEndPeriod, dDateStart, dDateEnd)
        Me.grdInvoiceList.DataSource = m_InvoiceList
        Me.ConfigureInvoiceGrid()
        bAlreadyLoaded = True
    End Sub
End Class
