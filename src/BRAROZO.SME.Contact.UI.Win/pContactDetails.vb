' Declares the fields and constructor of a Windows Forms user control that shows one contact's
' details, holding its child controls, toolbar collections and save-state flags. Option Strict Off
' lets members such as the Object-typed business object be called late-bound. The constructor
' builds the controls through InitializeComponent, creates an Events instance, then subscribes
' instance methods to shared events on the Events type. Those events cover saving, selection
' changes, category lists, balances, nominal codes, active-form changes, refreshes and closing.
' Because the events are shared, every live instance of this control receives each one that is
' raised.
Option Strict Off
Option Explicit On
Partial Public Class pContactDetails
	Inherits System.Windows.Forms.UserControl

    Public WithEvents lbECode As System.Windows.Forms.Label

    ''' <summary>
    ''' Assigning this WithEvents field in the constructor is what connects any Handles clauses on
    ''' m_Events; while it is Nothing they receive nothing.
    ''' </summary>
    Private WithEvents m_Events As BRAROZO.SME.Financials.Win.Events.Events
    Public WithEvents txtVatNo As System.Windows.Forms.TextBox
    Public WithEvents lbDefaultNominalCode As System.Windows.Forms.Label
    Public WithEvents ucmbContactCodes As Infragistics.Win.UltraWinGrid.UltraCombo
    Public WithEvents lbCategory2 As System.Windows.Forms.Label


    Private WithEvents m_ContactCodesTextBox As System.Windows.Forms.TextBox
    Private WithEvents DefaultNominalCodes As BRAROZO.SME.Ledger.UI.Win.NominalCodes
    Public WithEvents BankAccounts1 As BankAccounts
    Public WithEvents StockListDropDown1 As BRAROZO.SME.Stock.UI.Win.StockListDropDown
    Public WithEvents lbPSDisc As System.Windows.Forms.Label

    Public WithEvents ContactSummary As ContactBalanceSummary
    Public WithEvents ucmbCat1 As Infragistics.Win.UltraWinGrid.UltraCombo
    Public WithEvents Contact1 As Contact
    Public WithEvents ContactAddress1 As ContactAddress
    Public WithEvents Timer1 As System.Windows.Forms.Timer
    ''' <summary>
    ''' Two separate ErrorProviders let credit-limit and balance errors be shown and cleared
    ''' independently of each other.
    ''' </summary>
    Public WithEvents CreditLimitErrorProvider As System.Windows.Forms.ErrorProvider
    Public WithEvents BalanceErrorProvider As System.Windows.Forms.ErrorProvider
    Public WithEvents tabActivity As System.Windows.Forms.TabPage
    Public WithEvents ucmbCat2 As Infragistics.Win.UltraWinGrid.UltraCombo
    Public WithEvents CustSuppActivity1 As CustSuppActivity
    Public WithEvents ucmbEECCode As Infragistics.Win.UltraWinGrid.UltraCombo

    ''' <summary>
    ''' A class-level Dim declares a private field, the same as Private.
    ''' </summary>
    Dim m_ObjectType As BRAROZO.SME.ContactObjectType
    Private m_activeFormOnToolbarOperation As Financials.Win.WinManager.GenericForm
    ''' <summary>
    ''' Shared, so one flag is seen by every instance of the control rather than one per instance.
    ''' </summary>
    Private Shared m_InstanceIsAlreadyOpen As Boolean
    'used to check if we should close the form at end of processes.. or stay open
    Dim m_closeForm As Boolean
    Private m_StopProcesses As Boolean

    Dim m_CopyCustomer As cCustomer
    Dim m_CopySupplier As cSupplier
    Dim m_CopyBank As cBank
    Dim b_ChangesMade As Boolean

    Dim m_defaultMDIParent As System.Windows.Forms.Form
    Private m_AppEngine As Financials.BusinessLogic.appEngine
    Private m_sContactType As String
    Private m_ContactID As Integer

    ''' <summary>
    ''' Typed as Object, so calls on it bind at run time under Option Strict Off, and a missing
    ''' member fails only when that call is reached.
    ''' </summary>
    Private m_BObject As Object
    Private m_MDIParent As Form
    Private m_oForms As Financials.Win.WinManager.finWindowsManager
    ''' <summary>
    ''' Created by its initializer before the constructor body runs, so it is available from the
    ''' start.
    ''' </summary>
    Private m_Functions As New BRAROZO.SME.Functions.Functions


    Private m_NewContact As Boolean
    Private m_ExistingContact As Boolean


#Region "Class level variables"
    Private m_bSuppressEvents As Boolean
    Private m_bNewContactSelected As Boolean
    '-- Constants for category change operations
    Const CUSTCAT1 As String = "C1"
    Const CUSTCAT2 As String = "C2"
    Const SUPPCAT1 As String = "S1"
    Const SUPPCAT2 As String = "S2"
#End Region

    Private bLocalToolbarCreated As Boolean
    ''' <summary>
    ''' VB Collection objects created with each instance; their indexes start at 1.
    ''' </summary>
    Private gToolsToInsertColl As New Collection
    Private gNewPopupButtonsColl As New Collection


#Region " Windows Form Designer generated code "




    Sub New()

        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Created after InitializeComponent, so the child controls already exist when handlers on
        ' m_Events are attached.
        m_Events = New BRAROZO.SME.Financials.Win.Events.Events
        'Make sure all events have been unwired
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnAfterSaveContactEvent, AddressOf SaveContact
        ' Removal matches a delegate only when both its target instance and its method are the
        ' same. Each RemoveHandler here therefore drops only a subscription this instance already
        ' holds, and the AddHandler that follows leaves exactly one per event.
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnBeforeSaveContactEvent, AddressOf BeforeSaveContact
        RemoveHandler Financials.Win.Events.Events.OnSelectionChangedEvent, AddressOf ContactSelectionChanged
        RemoveHandler Financials.Win.Events.Events.OnSaveAndCloseContactEvent, AddressOf SaveAndCloseContact
        RemoveHandler Financials.Win.Events.Events.OnSaveAndNewContact, AddressOf SaveAndNewContact
        RemoveHandler Financials.Win.Events.Events.OnSaveContact, AddressOf SaveContactOnly
        RemoveHandler Financials.Win.Events.Events.OnRefeshContactCatListEvent, AddressOf LoadCategoryCombos
        RemoveHandler Financials.Win.Events.Events.OnUpdateBankBalance, AddressOf BankBalanceUpdated
        RemoveHandler Financials.Win.Events.Events.OnSendNominalIDEvent, AddressOf HaveNewNominalID
        RemoveHandler Financials.Win.Events.Events.OnCancelSave, AddressOf CancelSave
        RemoveHandler Financials.Win.Events.Events.OnNewActiveForm, AddressOf FormActivated
        RemoveHandler Financials.Win.Events.Events.OnUpdateBalanceNowEvent, AddressOf UpdateBalanceNow ' update the balancenow amount
        RemoveHandler Financials.Win.Events.Events.OnRefreshContactScreen, AddressOf RefreshContact
        RemoveHandler Financials.Win.Events.Events.OnCloseSavedFormEvent, AddressOf CloseSavedForm 'To close form after saving

        'Include handlers
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnAfterSaveContactEvent, AddressOf SaveContact
        ' These delegates keep a reference to this instance inside shared events. The instance
        ' stays reachable and keeps receiving those events until a matching RemoveHandler runs.
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnBeforeSaveContactEvent, AddressOf BeforeSaveContact
        AddHandler Financials.Win.Events.Events.OnSelectionChangedEvent, AddressOf ContactSelectionChanged
        AddHandler Financials.Win.Events.Events.OnSaveAndCloseContactEvent, AddressOf SaveAndCloseContact
        AddHandler Financials.Win.Events.Events.OnSaveAndNewContact, AddressOf SaveAndNewContact
        AddHandler Financials.Win.Events.Events.OnSaveContact, AddressOf SaveContactOnly
        AddHandler Financials.Win.Events.Events.OnRefeshContactCatListEvent, AddressOf LoadCategoryCombos
        AddHandler Financials.Win.Events.Events.OnUpdateBankBalance, AddressOf BankBalanceUpdated
        AddHandler Financials.Win.Events.Events.OnSendNominalIDEvent, AddressOf HaveNewNominalID
        AddHandler Financials.Win.Events.Events.OnCancelSave, AddressOf CancelSave
        AddHandler Financials.Win.Events.Events.OnNewActiveForm, AddressOf FormActivated
        AddHandler Financials.Win.Events.Events.OnUpdateBalanceNowEvent, AddressOf UpdateBalanceNow ' update the balancenow amount
        AddHandler Financials.Win.Events.Events.OnRefreshContactScreen, AddressOf RefreshContact
        AddHandler Financials.Win.Events.Events.OnCloseSavedFormEvent, AddressOf CloseSavedForm 'To close form after saving

    End Sub

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Only a dispose called from code frees the designer container. components stays Nothing
        ' when the designer added no component to it, hence the check. The base call runs in both
        ' cases.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

#End Region
    Private m_ConnectionString As String
    Private m_OverrideChangesMade As Boolean
    ''' <summary>
    ''' Public and starts False; code outside the control can read or set it.
    ''' </summary>
    Public ErrorSaving As Boolean

End Class
