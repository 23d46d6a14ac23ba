' Hosts two ManualInvoice editors in opening-balance mode: a sales-ledger editor on the customers
' tab and a purchase-ledger editor on the suppliers tab. The host must set AppEngine, Toolbar,
' ToolbarManager and WindowsManager before the control loads, because Load copies them into both
' editors. Save, save-and-new and abandon arrive as shared application events, which the
' constructor subscribes to and Disposed removes. After a save-and-close, RefreshContacts re-reads
' the contacts the editors point at and raises refresh events so that the contact screens show the
' new balances.
Imports System.Data.OleDb
Imports System.Resources
Imports System.Windows.Forms
Imports Infragistics.Win.UltraWinToolbars
Imports Infragistics.Win.UltraWinTabControl
Imports BRAROZO.SME.Invoice
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Contact

Public Class OpeningBals
    Inherits System.Windows.Forms.UserControl

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' The handlers are attached to shared events reached through the Events type name, so every
    ''' live instance receives every raise until its Disposed handler detaches them.
    ''' </summary>
    Public Sub New(ByVal ConnectionString As String)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnGenericFormActivateEvent, AddressOf Me.SetAsActiveWindow
        ' These three events drive the only save and close paths in this control; nothing here
        ' calls SaveAndClose, SaveAndNew or Abandon directly.
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnSaveAndCloseOpeningBalances, AddressOf SaveAndClose
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnSaveAndNewOpeningBalances, AddressOf SaveAndNew
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnAbandonOpeningBalances, AddressOf Abandon

    End Sub

#End Region

    ' ========================================================================
    ' ========================================================================
    ' PROPERTIES
    ' ========================================================================
    ' ========================================================================

    ' ------------------------------------------------------------------------
    ' Purpose:  Sets app engine
    ' ------------------------------------------------------------------------

    Public WriteOnly Property AppEngine() As BRAROZO.SME.Financials.BusinessLogic.appEngine
        Set(ByVal Value As BRAROZO.SME.Financials.BusinessLogic.appEngine)
            ' The engine goes into g_AppIFin rather than an instance field; Load and
            ' SetAsActiveWindow read it from there, so this must be set before the control loads.
            g_AppIFin = Value
        End Set
    End Property

    ' ------------------------------------------------------------------------
    ' Purpose:  Gets or Sets windows manager object
    ' ------------------------------------------------------------------------

    Public Property WindowsManager() As BRAROZO.SME.Financials.Win.WinManager.finWindowsManager
        Get
            Return m_oForms
        End Get
        Set(ByVal Value As BRAROZO.SME.Financials.Win.WinManager.finWindowsManager)
            m_oForms = Value
        End Set
    End Property

    ' ------------------------------------------------------------------------
    ' Purpose:  Gets or Sets mode
    ' ------------------------------------------------------------------------

    Public Property Mode() As eMode
        Get
            Return m_Mode
        End Get
        Set(ByVal Value As eMode)
            m_Mode = Value
        End Set
    End Property

    ' ------------------------------------------------------------------------
    ' Purpose:  Gets or sets connection string
    ' ------------------------------------------------------------------------

    Public Property ConnectString() As String
        Get
            Return m_ConnectionString
        End Get
        Set(ByVal Value As String)
            m_ConnectionString = Value
        End Set
    End Property

    ' ------------------------------------------------------------------------
    ' Purpose:  Gets or sets toolbar object
    ' ------------------------------------------------------------------------

    Public Property Toolbar() As Infragistics.Win.UltraWinToolbars.UltraToolbar
        Get
            Return m_Toolbar
        End Get
        Set(ByVal Value As Infragistics.Win.UltraWinToolbars.UltraToolbar)
            m_Toolbar = Value
        End Set
    End Property

    ' ------------------------------------------------------------------------
    ' Purpose:  Gets or sets invoiceID
    ' ------------------------------------------------------------------------

    Public Property InvoiceID() As Integer
        Get
            Return m_InvoiceID
        End Get
        Set(ByVal Value As Integer)
            m_InvoiceID = Value
        End Set
    End Property

    ' ------------------------------------------------------------------------
    ' Purpose:  Gets or sets toolbars manager object
    ' ------------------------------------------------------------------------

    Public Property ToolbarManager() As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager
        Get
            Return m_ToolbarManager
        End Get
        Set(ByVal Value As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager)
            m_ToolbarManager = Value
        End Set
    End Property

    ' ========================================================================
    ' ========================================================================
    ' EVENT HANDLERS
    ' ========================================================================
    ' ========================================================================

    Private Sub OpeningBals_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim aControl As Control

        ' The help file is looked up beside the executable, and Me.Controls lists only direct
        ' children, so nested controls such as the editors added below get no keyword from this
        ' loop.
        Me.HelpProvider1.HelpNamespace = Application.StartupPath & "\bkhelp.chm"
        For Each aControl In Me.Controls
            ' Register this control with the help provider
            Me.HelpProvider1.SetHelpKeyword(aControl, "tools_enter_opening_balances_main.htm")
            Me.HelpProvider1.SetHelpNavigator(aControl, HelpNavigator.Topic)
        Next

        ' The editor is built with the ConnectString property, but its own ConnectString is then
        ' replaced by g_AppIFin.ConnectionBroker two lines down.
        m_SalesBals = New ManualInvoice(ConnectString, eInvoiceLedger.invoiceSales)
        m_SalesBals.OpeningBalance = True
        m_SalesBals.InvoiceLedger = eInvoiceLedger.invoiceSales
        m_SalesBals.ConnectString = g_AppIFin.ConnectionBroker
        m_SalesBals.AppEngine = g_AppIFin
        m_SalesBals.Dock = DockStyle.Fill
        m_SalesBals.Toolbar = Me.Toolbar()
        m_SalesBals.ToolbarManager = Me.ToolbarManager()
        m_SalesBals.WindowsManager = m_oForms
        ' The editor is inset by 3 pixels on every side: a 600 by 400 tab page gives a 594 by 394
        ' editor at (3, 3).
        m_SalesBals.Width = ultTabPageCustomers.Width - 6
        m_SalesBals.Left = 3
        m_SalesBals.Height = ultTabPageCustomers.Height - 6
        m_SalesBals.Top = 3
        ' In WinForms, Dock and Anchor are exclusive and the later setting wins, so the anchored
        ' 3-pixel inset applies rather than the Fill set above. The flags occupy distinct bits, so
        ' adding them gives the same value as Or.
        m_SalesBals.Anchor = AnchorStyles.Bottom + AnchorStyles.Left + AnchorStyles.Right + AnchorStyles.Top
        ' The parent is set last, so the editor is fully configured and sized before it joins the
        ' tab page.
        m_SalesBals.Parent = ultTabPageCustomers

        ' Mirrors the sales setup for the purchase ledger on the suppliers tab.
        m_PurchaseBals = New ManualInvoice(ConnectString, eInvoiceLedger.invoicePurchase)
        m_PurchaseBals.OpeningBalance = True
        m_PurchaseBals.InvoiceLedger = eInvoiceLedger.invoicePurchase
        m_PurchaseBals.ConnectString = g_AppIFin.ConnectionBroker
        m_PurchaseBals.AppEngine = g_AppIFin
        m_PurchaseBals.Dock = DockStyle.Fill
        m_PurchaseBals.Toolbar = Me.Toolbar()
        m_PurchaseBals.ToolbarManager = Me.ToolbarManager()
        m_PurchaseBals.WindowsManager = m_oForms
        m_PurchaseBals.Width = ultTabPageSuppliers.Width - 6
        m_PurchaseBals.Left = 3
        m_PurchaseBals.Height = ultTabPageSuppliers.Height - 6
        m_PurchaseBals.Top = 3
        m_PurchaseBals.Anchor = AnchorStyles.Bottom + AnchorStyles.Left + AnchorStyles.Right + AnchorStyles.Top
        m_PurchaseBals.Parent = ultTabPageSuppliers

    End Sub

    ''' <summary>
    ''' The activation event fires for every form, so the code acts only when the activated form is
    ''' the one hosting this control. The first activation builds the opening-balance toolbar and
    ''' keeps references to the collections that CommonInvoiceFuncs exposed at that moment. Later
    ''' activations rebuild the toolbar from those kept collections instead of loading it again.
    ''' </summary>
    Private Sub SetAsActiveWindow(ByVal ActiveForm As Form)
        ' This helper is created on every activation, including activations of unrelated forms.
        Dim oInvoicing As CommonInvoiceFuncs = New CommonInvoiceFuncs(g_AppIFin, Me.ParentForm)

        If ActiveForm Is Me.ParentForm Then
            If bLocalToolbarCreated = False Then
                oInvoicing.LoadOpeningBalanceToolbar(Me.Toolbar, Me.ToolbarManager)
                gToolsToInsertColl = CommonInvoiceFuncs.gToolsToInsertColl
                gNewPopupButtonsColl = CommonInvoiceFuncs.gNewPopupButtonsColl
                bLocalToolbarCreated = True
            Else
                oInvoicing.CreateSpecificToolbar(gToolsToInsertColl, Nothing, gNewPopupButtonsColl, Me.Toolbar, Me.ToolbarManager)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Detaching here stops the shared events from calling into a disposed instance, where
    ''' ParentForm and the editors would no longer be usable.
    ''' </summary>
    Private Sub OpeningBals_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnGenericFormActivateEvent, AddressOf Me.SetAsActiveWindow
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnSaveAndCloseOpeningBalances, AddressOf SaveAndClose
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnSaveAndNewOpeningBalances, AddressOf SaveAndNew
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnAbandonOpeningBalances, AddressOf Abandon
    End Sub

#Region "Local Declarations"

    ''' <summary>
    ''' This instance is used only to raise the refresh and balance-update events.
    ''' </summary>
    Private WithEvents m_Events As New BRAROZO.SME.Financials.Win.Events.Events()
    Private m_oForms As BRAROZO.SME.Financials.Win.WinManager.finWindowsManager
    Private m_Toolbar As Infragistics.Win.UltraWinToolbars.UltraToolbar
    Private m_ToolbarManager As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager
    Private m_Invoice As Object
    Private m_OriginalInvoice As Object
    Private m_ConnectionString As String
    Private m_InvLedger As Integer
    Private m_Account As Object
    Private m_sContactCode As String
    Private m_InvoiceID As Integer
    Private m_Editable As Boolean
    Private m_bInitialised As Boolean
    Private m_nBatchNo As Integer
    Private m_Mode As eMode
    ''' <summary>
    ''' Both editors stay Nothing until Load runs, which is why RefreshContacts checks them before
    ''' use.
    ''' </summary>
    Private m_SalesBals As ManualInvoice
    Private m_PurchaseBals As ManualInvoice
    ''' <summary>
    ''' Per instance; filled from CommonInvoiceFuncs on the first toolbar load.
    ''' </summary>
    Private gToolsToInsertColl As New Collection
    Private gNewPopupButtonsColl As New Collection
    ''' <summary>
    ''' False until this instance has built its toolbar once, which decides between a full load and
    ''' a rebuild in SetAsActiveWindow.
    ''' </summary>
    Private bLocalToolbarCreated As Boolean

#End Region

#Region "Public Methods"

#End Region

#Region "Public Events"

#End Region

#Region "Local Methods"


    ''' <summary>
    ''' Closes the hosting form without saving either editor.
    ''' </summary>
    Private Sub Abandon()
        Me.ParentForm.Close()
    End Sub

    ''' <summary>
    ''' Tab index 0 saves the sales editor and index 1 the purchase editor. Any other index leaves
    ''' lngRetVal at 0, so the form stays open. A nonzero return is treated as success.
    ''' </summary>
    Private Sub SaveAndClose()
        Dim lngRetVal As Integer
        If Me.ultraTabOpeningBals.ActiveTab.Index = 0 Then
            lngRetVal = m_SalesBals.SaveOpeningBalances()
        ElseIf Me.ultraTabOpeningBals.ActiveTab.Index = 1 Then
            lngRetVal = m_PurchaseBals.SaveOpeningBalances()
        End If
        If lngRetVal <> 0 Then
            ' Validation is switched off so that validating events cannot cancel the close after a
            ' successful save.
            Me.ParentForm.CausesValidation = False
            Me.ParentForm.Close()
        End If
        ' This runs on every call, whether or not the save succeeded and after the form has been
        ' closed.
        RefreshContacts()
    End Sub

    ''' <summary>
    ''' Handles customers and then suppliers in the same way, whichever tab was saved. If the
    ''' explorer's current category matches, it raises a list-view refresh with a contact object
    ''' built only from the connection string. It then loads the contact whose ID the editor's
    ''' ContactAccounts1 holds and raises a contact-screen refresh with the first match. If the ID
    ''' matches no contact, the count is 0 and no screen event is raised.
    ''' </summary>
    Private Function RefreshContacts()
        Dim oCustomer As cCustomer, oCustomerList As cCustomerList
        Dim oExplorerGroups As ExplorerGroups
        Dim oListCustomer As cCustomer
        oExplorerGroups = New ExplorerGroups
        oCustomer = New cCustomer(Me.ConnectString)

        ' if on contact entry screen then fire events to refresh both treeview and listview
        If Not m_oForms Is Nothing Then
            If m_oForms.m_CurrentCategory = oExplorerGroups.Customers Then
                m_Events.FireRefreshContactsListView(oCustomer)
            End If
        End If

        oCustomer = New cCustomer(ConnectString)
        oCustomerList = New cCustomerList

        ' Now update the contact screen
        If Not m_SalesBals Is Nothing Then
            If Not m_SalesBals.ContactAccounts1 Is Nothing Then
                oCustomerList.Populate(ConnectString, m_SalesBals.ContactAccounts1.ContactID)
                If oCustomerList.Count > 0 Then
                    oListCustomer = oCustomerList.Item(0)
                    ' HasChanged is cleared so that the freshly loaded record does not appear
                    ' edited to whoever receives the refresh.
                    oListCustomer.HasChanged = False
                    ' update the contact screen with invoice details
                    If Not oListCustomer Is Nothing Then
                        m_Events.FireRefreshContactScreen(oListCustomer)
                    End If
                End If
            End If
        End If

        Dim oSupplier As cSupplier = New cSupplier(ConnectString)

        ' if on contact entry screen then fire events to refresh both treeview and listview
        If Not m_oForms Is Nothing Then
            If m_oForms.m_CurrentCategory = oExplorerGroups.Suppliers Then
                m_Events.FireRefreshContactsListView(oSupplier)
            End If
        End If

        oSupplier = New cSupplier(ConnectString)
        Dim oSupplierList As cSupplierList = New cSupplierList

        ' Now update the contact screen
        If Not m_PurchaseBals Is Nothing Then
            If Not m_PurchaseBals.ContactAccounts1 Is Nothing Then
                oSupplierList.Populate(ConnectString, _
                                            m_PurchaseBals.ContactAccounts1.ContactID)
                If oSupplierList.Count > 0 Then
                    ' The supplier variable is reused: it now holds the loaded record instead of
                    ' the one built just above.
                    oSupplier = oSupplierList.Item(0)
                    oSupplier.HasChanged = False
                    ' update the contact screen with invoice details
                    If Not oSupplier Is Nothing Then
                        m_Events.FireRefreshContactScreen(oSupplier)
                    End If
                End If
            End If
        End If

    End Function

    ''' <summary>
    ''' On success the active editor is cleared so that the next opening balance can be entered on
    ''' the same tab, and the form stays open. Only the sales branch raises the balance update, and
    ''' it does so whether or not the save succeeded. This path does not call RefreshContacts.
    ''' </summary>
    Private Sub SaveAndNew()
        Dim lngRetVal As Integer
        If Me.ultraTabOpeningBals.ActiveTab.Index = 0 Then
            lngRetVal = m_SalesBals.SaveOpeningBalances()
            If lngRetVal <> 0 Then
                m_SalesBals.ClearInvoice()
            End If
            m_Events.FireUpdateBalanceNow()
        ElseIf Me.ultraTabOpeningBals.ActiveTab.Index = 1 Then
            lngRetVal = m_PurchaseBals.SaveOpeningBalances()
            If lngRetVal <> 0 Then
                m_PurchaseBals.ClearInvoice()
            End If
        End If
    End Sub

#End Region

End Class
