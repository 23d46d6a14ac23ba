' Hosts a manual invoice entry control that works for either the sales or the purchase ledger. The
' constructor sets the ledger first. It then points the embedded contact picker at customers or
' suppliers and at the given connection, and marks the invoice type combo as manual. Finally it
' subscribes this instance to shared application events for save, abandon, window activation,
' contact, nominal account, VAT code and invoice type selection, and net recalculation. Fields
' hold the working and original invoice, the selected account, batch totals and state flags,
' beside the designer-created header, grid and total controls.
Imports System.ComponentModel
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win
Imports Brarozo.SME.Financials.BusinessLogic
Imports BRAROZO.SME.UI.Win.ExtendedControlsVB
Imports BRAROZO.SME.Financials.Win.Events
Imports BRAROZO.SME.UI.Win
Imports Infragistics.Win.Misc
Imports BRAROZO.SME
Imports BRAROZO.SME.Contact.UI.Win
Imports BRAROZO.SME.Invoice
Imports BRAROZO.SME.Functions
Imports Infragistics.Win.UltraWinEditors

Partial Public Class ManualInvoice
    Inherits System.Windows.Forms.UserControl

#Region "Properties"

    ''' <summary>
    ''' Declared WithEvents so that Handles clauses in this class can bind to this instance's
    ''' events. The Shared events are different: they are wired with AddHandler in the constructor.
    ''' </summary>
    Private WithEvents m_Events As New BRAROZO.SME.Financials.Win.Events.Events()

#End Region

#Region "Variables"

    Private IndCodeDropDown1 As BRAROZO.SME.Ledger.UI.Win.IndCodeDropDown
    Private NomCodeDropDown1 As BRAROZO.SME.Ledger.UI.Win.NomCodeDropDown

    Private VATCodeDropDown1 As BRAROZO.SME.Ledger.UI.Win.VATCodeDropDown

    ''' <summary>
    ''' Each key is spelled once here, so every lookup of it uses the same text.
    ''' </summary>
    Private Const KEY_NOMCODE As String = "NOMCODE"
    Private Const KEY_NOMDESC As String = "NOMDESC"
    Private Const KEY_VATCODE As String = "VAT_CODE"
    Private Const KEY_BASENET As String = "BASENET"
    Private Const KEY_BASEVAT As String = "BASEVAT"
    Private Const KEY_BASEGROSS As String = "BASEGROSS"

    Private Const KEY_VALUE_INDCODE As String = "IndicatorCode"
    Private Const KEY_DISPLAY_INDCODE As String = "DISPLAYINDCODE"

    Private m_Funcs As New BRAROZO.SME.Functions.Functions()
    ''' <summary>
    ''' Dim at class level declares a Private field. m_OpeningBalance is not the same field as
    ''' m_bOpeningBalances, so setting one leaves the other unchanged.
    ''' </summary>
    Dim m_ErrorOccurred As Boolean
    Dim m_OpeningBalance As Boolean

#Region "Toolbar Variables"
    Private m_Toolbar As UltraWinToolbars.UltraToolbar
    Private m_ToolbarManager As UltraWinToolbars.UltraToolbarsManager

    Private bLocalToolbarCreated As Boolean
    Private gToolsToInsertColl As New Collection
    Private gNewPopupButtonsColl As New Collection
#End Region
    ''' <summary>
    ''' Held as Object, so the compiler checks no members on the invoice or its original. Member
    ''' access is resolved at run time, and a missing member fails only when it is reached.
    ''' </summary>
    Private m_Invoice As Object
    Private m_OriginalInvoice As Object
    ''' <summary>
    ''' Unlike the two invoice objects, the original subtype is kept strongly typed.
    ''' </summary>
    Private m_OriginalInvoiceSubType As BRAROZO.SME.InvoiceSubType

    Private m_oForms As Financials.Win.WinManager.finWindowsManager


    Private m_ConnectionString As String

    Private m_InvLedger As Integer

    Private m_Account As Object

    Private m_sContactCode As String
    Private m_InvoiceID As Integer
    Private m_Editable As Boolean

    Private m_bInitialised As Boolean
    Private m_nBatchNo As Integer

    Private m_Mode As eMode

    Private m_bOpeningBalances As Boolean

    Private m_bChangesMade As Boolean

    ''' <summary>
    ''' These two separate Doubles start at 0 when the control is created.
    ''' </summary>
    Private m_dblBatchVAT As Double
    Private m_dblBatchNet As Double

    Private m_bGridGotFocus As Boolean
    Private m_bTabKeyHandled As Boolean

    Private m_LastContactCode As String

    Private m_DisableNomCodeSelectedEvent As Boolean
    Private m_DisableVATCodeSelectedEvent As Boolean

    Private m_bDataError As Boolean

    Private m_bIsInvoiceUpdatable As Boolean

#End Region

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' The ledger passed in decides which contact list the picker shows, so it has to be known
    ''' before any event handler can run.
    ''' </summary>
    Public Sub New(ByVal ConnectionString As String, ByVal InvLedger As eInvoiceLedger)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' The ledger is set before the branch below because that branch reads InvoiceLedger back.
        Me.InvoiceLedger = InvLedger

        'Set contact type from Ledger
        If Me.InvoiceLedger = eInvoiceLedger.invoiceSales Then
            ' Only invoiceSales selects customers. Every other ledger value falls to the Else
            ' branch and gets suppliers.
            ContactAccounts1.ContactType = Contact.UI.Win.ContactAccounts.enumContactType.Customers
        Else
            ContactAccounts1.ContactType = Contact.UI.Win.ContactAccounts.enumContactType.Suppliers
        End If


        ' The picker gets its connection here, after the contact type is set.
        ContactAccounts1.ConnectionString = ConnectionString

        Me.InvoiceTypeCombo.manualInvoice = True

        'Add any initialization after the InitializeComponent() call
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnSaveAndNewManualOrPurchaseInvoiceEvent, AddressOf SaveAndNewEventHandler
        ' These events are Shared, so when one is raised the handler runs on every constructed
        ' ManualInvoice, not only on the one that is visible. Subscribing here also means the
        ' handlers can fire before the control is shown.
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnSaveAndCloseManualOrPurchaseInvoiceEvent, AddressOf SaveAndCloseEventHandler
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnAbandonManualOrPurchaseInvoiceEvent, AddressOf ClearInvoiceEventHandler
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnGenericFormActivateEvent, AddressOf SetAsActiveWindow
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnContactAccountSelected, AddressOf SelectContactAccount
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnNomAccountSelectedEvent, AddressOf NomAccountSelectedHandler
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnVATCodeSelectedEvent, AddressOf VATCodeSelectedHandler
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnInvoiceTypeSelectedEvent, AddressOf invTypeChanged
        ' Net recalculation is triggered from outside through this shared event, not only by edits
        ' inside this control.
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnCalculateInvoiceNetEvent, AddressOf CalculateInvoiceNet

    End Sub

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Contained components are released only on an explicit Dispose call. During finalization
        ' other managed objects may already be gone, so they are left alone then.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base class is always disposed, whatever the value of disposing.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents txtAddress As System.Windows.Forms.TextBox
    Public WithEvents txtVATTotal As BRAROZO.SME.Controls.Extended.MoneyBox
    Friend WithEvents VatDropDown As Infragistics.Win.UltraWinGrid.UltraDropDown
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents grdInvoice As Infragistics.Win.UltraWinGrid.UltraGrid
    Public WithEvents txtNetTotal As BRAROZO.SME.Controls.Extended.MoneyBox
    Friend WithEvents hScrlAddresses As System.Windows.Forms.HScrollBar
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents InvoiceTypeCombo As BRAROZO.SME.Invoice.UI.Win.InvoiceTypeCombo
    Friend WithEvents txtRef As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents dtpInvDate As Infragistics.Win.UltraWinEditors.UltraDateTimeEditor
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ContactAccounts1 As BRAROZO.SME.Contact.UI.Win.ContactAccounts
    Public WithEvents txtBatchGross As BRAROZO.SME.Controls.Extended.MoneyBox
    Friend WithEvents txtNarrative As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Public WithEvents txtBatchNet As BRAROZO.SME.Controls.Extended.MoneyBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Public WithEvents txtBatchVAT As BRAROZO.SME.Controls.Extended.MoneyBox
    Friend WithEvents chkIsPurchaseService As System.Windows.Forms.CheckBox
    Public WithEvents txtInvTotal As BRAROZO.SME.Controls.Extended.MoneyBox
    Friend WithEvents Label4 As System.Windows.Forms.Label

#End Region

End Class
