' Declares the names and sizes used to identify images, with every value implied by member order
' or by an alias.
Imports System.Windows.Forms

''' <summary>
''' No member has an explicit value, so each takes its position from zero: Bank is 0 and Clear is
''' 50.
''' </summary>
Public Enum ImageName
    Bank
    Company
    Customer
    Stock
    Nominal
    RunDate
    Supplier
    ClientSync
    CompanyDetails
    Export
    Import
    Reconcile
    TransferToBrarozo
    AuditReports
    NominalReports
    PurchaseReports
    SalesReports
    StockReports
    VatReports
    BankAdjustment
    BankNew
    BankTransfer
    EnterNominal
    FixedAssets
    Partners
    MakePayment
    PeriodEnd
    ReceivePayment
    StockCodeTables
    StockDispatched
    StockReceived
    YearEnd
    Copy
    Cut
    Open
    Paste
    Print
    Save
    Undo
    Help
    Support
    Reports
    Vat
    Folder
    FolderOpen
    ArrowRight
    Delete
    Close
    SaveAndNew
    SaveAndClose
    Clear
    ' Named by the screens of the other parts
    AccountTransfer
    ''' <summary>
    ''' The numbering continues through the members above, so AccountTransfer is 51 and Audit is 52.
    ''' </summary>
    Audit
    BRAROZOAccts
    BRAROZOImport
    BRAROZOQuestionMark
    BankAccount
    BulletIcon
    BulletIconBlue
    Closed
    ContactLarge
    CustomMenuIcon
    CustomerPng
    CustomerQuestionMark
    Customers16x16
    ''' <summary>
    ''' Brackets are needed because Date is a Visual Basic keyword.
    ''' </summary>
    [Date]
    Document_New
    JournalEntry
    LaunchPage
    Mag
    NewCompanyBlueWizard
    NominalAccount
    NominalLedger
    PaymentMade
    PettyCash
    PrintInvoice
    ProjectAccountQuestionMark
    Purchases
    ReceiveMoney
    Sales
    SaveAs
    Stock2
    StockDispatch
    StockQuestionMark
    StockReceive
    StockTables
    SupplierQuestionMark
    Suppliers16x16
    Up
    Vat16x16
    WithdrawalWithChequeCreation
    WithdrawalWithChequeDeposit
    colleaguefilter
End Enum
Public Enum ImageSize
    Small
    Large
    ''' <summary>
    ''' Small16 and Large32 share the values 0 and 1 of Small and Large, so the enum has only two
    ''' distinct values.
    ''' </summary>
    Small16 = Small
    Large32 = Large
End Enum
