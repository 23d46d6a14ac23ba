' Declares the shared state of the partial Tools class: an appearance object, three collections,
' an Events instance, a popup menu tool and a set of toolbar ButtonTool fields. The buttons are
' grouped for printing, the address book, customers, suppliers, the bank list, reconciliation,
' bank transactions and bank accounts. Every button, the popup and the Events object are declared
' WithEvents, so Handles clauses in this class subscribe to whatever instance each field holds.
' Only the popup, Events, appearance and collections are created at construction.
Imports BRAROZO.SME.Financials.Win.Events
Imports Brarozo.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Financials.Win.WinManager
Imports BRAROZO.SME.Codes.UI.Win.Common
Imports BRAROZO.SME.Codes.UI.Win.[Option]
Imports BRAROZO.SME.Contact

Partial Public Class Tools
#Region "Class Constructor/Destructor"
    ''' <summary>
    ''' Has no body of its own. The field initializers declared with New run before it, so once
    ''' construction finishes the collections, appearance, Events object and popup exist, while
    ''' every ButtonTool field is still Nothing.
    ''' </summary>
    Public Sub New()

    End Sub

    Public Sub Dispose()

    End Sub

#End Region

#Region "Declaration of Variables"
    ''' <summary>
    ''' Created once per Tools instance, so every use of MyAppearance inside the same object shares
    ''' the same settings.
    ''' </summary>
    Private MyAppearance As New Infragistics.Win.Appearance
    ''' <summary>
    ''' These Visual Basic Collections index from 1, not 0, and compare string keys without regard
    ''' to case. Adding an item under a key already present throws an ArgumentException.
    ''' </summary>
    Private m_SuperCollection As New Collection
    Private m_NewButtonColl As New Collection
    Private m_NewPopupColl As New Collection
    ''' <summary>
    ''' Because this field is WithEvents, any method declared with Handles m_Events and an event
    ''' name is subscribed automatically. Assigning a different Events instance moves those
    ''' subscriptions to the new object.
    ''' </summary>
    Private WithEvents m_Events As New BRAROZO.SME.Financials.Win.Events.Events
    ''' <summary>
    ''' The string passed to the constructor becomes the tool's key, which identifies it among a
    ''' toolbar manager's tools.
    ''' </summary>
    Private WithEvents NewSuperPopup As New Infragistics.Win.UltraWinToolbars.PopupMenuTool("NewSuperPopup")
#End Region

#Region "Toolbar Common Commands "
    ' File Common Commands
    Private WithEvents btPrint As Infragistics.Win.UltraWinToolbars.ButtonTool
    ' Address Book Common Commands
    Private WithEvents btNewAddress As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents btDeleteAddress As Infragistics.Win.UltraWinToolbars.ButtonTool
    'Customer Toolbar Variables
    Private WithEvents btNewCustomerForNewBtnForPopup As Infragistics.Win.UltraWinToolbars.ButtonTool
    ''' <summary>
    ''' Like every ButtonTool field in this region, it stays Nothing until a tool is assigned.
    ''' Assigning a tool wires its WithEvents handlers, and assigning Nothing unhooks them.
    ''' </summary>
    Private WithEvents btOpenExistingCustomer As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents btNewCustomerForNewBtn As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents btNewCustomer As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents btDeleteCustomer As Infragistics.Win.UltraWinToolbars.ButtonTool
    'Supplier Toolbar variables
    Private WithEvents btNewSupplierForNewBtnForPopup As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents btNewSupplierForNewBtn As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents btOpenExistingSupplier As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents btNewSupplier As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents btDeleteSupplier As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents btViewSupplierListReport As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents btPrintSupplierListReport As Infragistics.Win.UltraWinToolbars.ButtonTool
    ' Bank Toolbar Variables
    ' Bank list window toolbar buttons
    Private WithEvents btNewBankForNewBtnForPopup As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents btOpenExistingBank As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents btNewBankForNewBtn As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents btNewBank As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents btDeleteBank As Infragistics.Win.UltraWinToolbars.ButtonTool
    ' Reconcile window toolbar buttons
    Private WithEvents btReconcile As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents btReconcileSaveAndNew As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents btReconcileSaveAndClose As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents btReconcileCancel As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents btReconcilePrint As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents btReconcileAdjustment As Infragistics.Win.UltraWinToolbars.ButtonTool
    ' bank txn window toolbar buttons
    Private WithEvents btBankTransfer As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents btBankTransSaveAndNew As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents btBankTransSaveAndClose As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents btBankTransCancel As Infragistics.Win.UltraWinToolbars.ButtonTool
    ' bank account window toolbar buttons
    Private WithEvents btBankViewBankAccount As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents btBankSaveBankAccount As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents btBankSaveAndCloseBankAccount As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents btBankDeleteBankAccount As Infragistics.Win.UltraWinToolbars.ButtonTool
    ''' <summary>
    ''' Because of the WithEvents declaration, a Handles clause in this class can react to the tool
    ''' assigned here without any AddHandler call.
    ''' </summary>
    Private WithEvents btBankCloseListOfBankAccounts As Infragistics.Win.UltraWinToolbars.ButtonTool
#End Region

#Region " Event Handler Declaration For Toolbar Buttons "

#End Region

End Class
