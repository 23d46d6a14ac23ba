Imports System.Windows.Forms

''' <summary>
''' Members are numbered from 0 in declaration order, so inserting or reordering one changes every
''' later value.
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
End Enum
''' <summary>
''' Small is 0, so an unset ImageSize defaults to Small.
''' </summary>
Public Enum ImageSize
    Small
    Large
End Enum
