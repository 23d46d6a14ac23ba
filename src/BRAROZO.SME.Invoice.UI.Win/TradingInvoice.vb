Imports System.Drawing
Imports System.Data.SqlClient
Imports System.Collections
Imports System.Collections.ObjectModel

Imports System.Windows.Forms
Imports System.Math

Imports BRAROZO.SME
Imports BRAROZO.SME.Codes
Imports BRAROZO.SME.Financials.Win.Events
Imports BRAROZO.SME.Stock
Imports BRAROZO.SME.Contact
Imports BRAROZO.SME.UI.Win
Imports BRAROZO.SME.Invoice
Imports BRAROZO.SME.Ledger
Imports BRAROZO.SME.Ledger.UI.Win
Imports Brarozo.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Financials.Win.WinManager
Imports BRAROZO.SME.Reports.UI.Win
Imports BRAROZO.SME.Period

Partial Public Class TradingInvoice
    Inherits System.Windows.Forms.UserControl


    Private m_ErrorOccurred As Boolean

    Private m_InvTypeIndex As Integer

    '*** events ****
    Public Shared WithEvents m_Events As BRAROZO.SME.Financials.Win.Events.Events = New BRAROZO.SME.Financials.Win.Events.Events

    ' Key names for Infragistics columns

    Private Const KEY_STOCKCODE As String = "STOCKCODE"
    ''' <summary>
    ''' Cells are looked up by these key strings, so each value must match the key of the
    ''' corresponding grid column. Changing a value here without changing the column key breaks
    ''' that lookup.
    ''' </summary>
    Private Const KEY_STOCKDESC As String = "STOCKDESC"
    Private Const KEY_QUANTITY As String = "QUANTITY"
    Private Const KEY_UNIT As String = "UNITS"
    Private Const KEY_PRICE As String = "PRICE"
    Private Const KEY_NOMCODE As String = "NOMCODE"
    Private Const KEY_VATCODE As String = "VAT_CODE"
    Private Const KEY_AMOUNT As String = "BASENET"
    Private Const KEY_UNITCODE As String = "UNITCODE"
    Private Const KEY_BINDESC As String = "BINDESC"
    Private Const KEY_DPQTY As String = "DPQTY"
    Private Const KEY_DPPRICE As String = "DPPRICE"
    Private Const KEY_VALUE_INDCODE As String = "IndicatorCode"
    Private Const KEY_DISPLAY_INDCODE As String = "DISPLAYINDCODE"

    ' Format used for all amount (i.e. monetary) textboxes, to get the display
    ' correct.
    Private Const AMOUNT_FORMAT As String = "#,###.####;#,###.####-"

    Private m_itemSelected As Stock.cStock = New Stock.cStock
    Private m_Toolbar As Infragistics.Win.UltraWinToolbars.UltraToolbar
    Private m_ToolbarManager As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager
    ''' <summary>
    ''' Declared As Object, so member calls on the invoice are late bound and resolved only at
    ''' run time. A misspelled member compiles but fails when the call runs.
    ''' </summary>
    Private m_Invoice As Object              ' The current invoice object.
    ''' <summary>
    ''' Held separately from m_Invoice so the invoice as loaded can be kept alongside the one
    ''' being edited.
    ''' </summary>
    Private m_OriginalInvoice As Object
    Private m_ConnectionString As String     ' Connection string to use for this invoice.
    Private m_Customer As contact.cCustomer
    Private m_InvFormat As eInvoiceFormat            ' Format to use for invoice printout.
    Private m_bEditable As Boolean
    Private m_oFuncs As Functions.Functions = New Functions.Functions
    Private VATList As New cVatCodeList
    ''' <summary>
    ''' ArrayList stores its items as Object, so each one must be cast back to its type when
    ''' read.
    ''' </summary>
    Private VATAnalysisArray As New ArrayList   ' List of VAT analysis items held in collection
    ''' <summary>
    ''' Untyped like VATAnalysisArray, so items must be cast when read.
    ''' </summary>
    Private VATSummary As New ArrayList
    ''' <summary>
    ''' Id of the invoice being edited, if any. A new invoice has no id yet.
    ''' </summary>
    Private m_InvoiceID As Integer           ' Id of invoice being edited, if any.
    Private m_oForms As BRAROZO.SME.Financials.Win.WinManager.finWindowsManager
    Private m_nBatchNo As Integer
    Private m_bInitialised As Boolean
    Private m_Mode As eMode
    Private m_bCancelUpdate As Boolean

    Private NomCodeDropDown1 As NomCodeDropDown
    Private VATCodeDropDown1 As VATCodeDropDown
    Private IndCodeDropDown1 As IndCodeDropDown

    Private m_bChangesMade As Boolean
    Private m_Funcs As Functions.Functions = New Functions.Functions
    Private m_nInvoiceNo As Integer

    ''' <summary>
    ''' Flag to indicate if the user has just clicked on the grid or tabbed onto it in this session.
    ''' </summary>
    ''' <remarks></remarks>
    Private m_bGridGotFocus As Boolean

    Private m_DefaultNomAcc As cNominalAccount

    ''' <summary>
    ''' List of valid vat codes held
    ''' </summary>
    ''' <remarks></remarks>
    Private vatCodes As New ArrayList

    ''' <summary>
    ''' Dim at class level declares a Private field.
    ''' </summary>
    Dim DataError As Boolean

    ''' <summary>
    ''' This boolean is used to stop padding message boxes
    ''' appearing to say the same thing
    ''' </summary>
    ''' <remarks></remarks>
    Private bErrorReported As Boolean

    ''' <summary>
    ''' This flag is used to trap against an annoying m_Events.OnNC... being
    ''' raised twice when the nom code selector is used.
    ''' </summary>
    ''' <remarks></remarks>
    Private m_DisableNomCodeSelectedEvent As Boolean

    ''' <summary>
    ''' Flag to avoid duplicating toolbars.
    ''' </summary>
    ''' <remarks></remarks>
    Private bLocalToolbarCreated As Boolean

    ''' <summary>
    ''' Holds the tools that have to be removed from the main toolbar
    ''' </summary>
    ''' <remarks></remarks>
    Private gToolsToInsertColl As New Collection

    ''' <summary>
    ''' Holds the new buttons to be introduced to the popup menu
    ''' </summary>
    ''' <remarks></remarks>
    Private gNewPopupButtonsColl As New Collection

    Private m_bIsInvoiceUpdatable As Boolean

    ''' <summary>
    ''' The events below are Shared, so every instance that has subscribed receives each one
    ''' that is raised, not just the instance that raised it. Each handler is bound to this
    ''' instance when the control is constructed.
    ''' </summary>
    Public Sub New(ByVal ConnectionString As String)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' This must come after InitializeComponent, which creates ContactAccounts1. Before
        ' that call the field is Nothing and setting these properties would throw.
        ContactAccounts1.ContactType = BRAROZO.SME.Contact.UI.Win.ContactAccounts.enumContactType.Customers
        ' The contact control is given the same connection string as the invoice, so customer
        ' lookups read the same database.
        ContactAccounts1.ConnectionString = ConnectionString

        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockItemSelectedEvent, AddressOf StockItemSelectedHandler
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnSaveAndNewGoodsOrServiceInvoiceEvent, AddressOf SaveAndNewInvoiceEventHandler
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnSaveAndCloseGoodsOrServiceInvoiceEvent, AddressOf SaveAndCloseInvoiceEventHandler
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnAbandonGoodsOrServiceInvoiceEvent, AddressOf ClearInvoiceEventHandler
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnGenericFormActivateEvent, AddressOf SetAsActiveWindow
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnInvoiceTypeSelectedEvent, AddressOf invTypeChanged
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnContactAccountSelected, AddressOf SelectContactAccount
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnPSDiscSelectedEvent, AddressOf PSDiscChanged
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockBinSelectedEvent, AddressOf StockBinSelectedHandler
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnNomAccountSelectedEvent, AddressOf NomAccountSelectedHandler
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnVATCodeSelectedEvent, AddressOf VATCodeSelectedHandler
        ' Unlike the Shared handlers above, this one is attached to an instance event of the
        ' child control, so it only fires for selections made in this invoice.
        AddHandler ContactAccounts1.ContactSelected, AddressOf ContactAccounts1_OnContactSelected
    End Sub

#Region "Windows Form Designer generated code "

    ''' <summary>
    ''' Managed components are released only when disposing is True. On the finalizer path
    ''' (disposing False) other managed objects may already have been collected, so they must
    ''' not be touched.
    ''' </summary>
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base class is called last, after this control's own components have been
        ' released.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents grdInvoice As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents NomDropDown As Infragistics.Win.UltraWinGrid.UltraDropDown
    Friend WithEvents VATDropDown As Infragistics.Win.UltraWinGrid.UltraDropDown
    Friend WithEvents grdVATSummary As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents StockListDropDown1 As stock.UI.win.StockListDropDown
    Friend WithEvents BinDropDown1 As stock.UI.win.BinDropDown
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents PsDiscCombo1 As Codes.UI.Win.PSDiscCombo
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents txtInvoiceNo As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtRef As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtNarrative As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents dtEdInvDate As Infragistics.Win.UltraWinEditors.UltraDateTimeEditor
    Friend WithEvents grpDelAddress As System.Windows.Forms.GroupBox
    Friend WithEvents AddressSelector2 As Contact.UI.Win.AddressSelector
    Friend WithEvents InvoiceTypeCombo As BRAROZO.SME.Invoice.UI.Win.InvoiceTypeCombo

    Friend WithEvents ContactAccounts1 As BRAROZO.SME.Contact.UI.Win.ContactAccounts
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents txtInvAddress As System.Windows.Forms.TextBox
    Friend WithEvents txtDelAddress As System.Windows.Forms.TextBox
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents txtTotal As System.Windows.Forms.TextBox
    Friend WithEvents txtVAT As System.Windows.Forms.TextBox
    Friend WithEvents txtNet As System.Windows.Forms.TextBox
#End Region

End Class
