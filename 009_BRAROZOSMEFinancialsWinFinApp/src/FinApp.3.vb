Imports Microsoft.VisualBasic.ControlChars
Imports BRAROZO.SME.Financials.Win.WinManager
Imports BRAROZO.SME.Licensing
Imports System.Data.SqlClient
Imports Infragistics.Win.UltraWinToolbars
Imports Infragistics.Shared
Imports Infragistics.Win
Imports BRAROZO.SME.Codes
Imports BRAROZO.SME.Financials.Win.Events
Imports BRAROZO.SME.Licences.UI.Win
Imports BRAROZO.SME.Functions
Imports BRAROZO.SME.Codes.UI.Win
Imports BRAROZO.SME.Reports.UI.Win

Partial Public Class FinApp
    Inherits System.Windows.Forms.Form

#Region "Member Variables - Customers Menu"

    ''' <summary>
    ''' WithEvents lets methods attach through Handles clauses. Assigning a new ButtonTool to a
    ''' field moves those handlers to it, and while the field is Nothing none of them run.
    ''' Renaming a field breaks every Handles clause that names it.
    ''' </summary>
    Private WithEvents CustomerMenuRaiseTradingInv As ButtonTool
    Private WithEvents CustomerMenuRaiseServiceInv As ButtonTool
    Private WithEvents CustomerMenuPrintInv As ButtonTool
    Private WithEvents CustomerMenuReceivePayment As ButtonTool

#End Region

#Region "Member Variables - Suppliers Menu"

    Private WithEvents SupplierMenuListSuppliers As ButtonTool
    Private WithEvents SupplierMenuNewSupplier As ButtonTool
    Private WithEvents SupplierMenuRaisePurchInv As ButtonTool
    Private WithEvents SupplierMenuPrintInv As ButtonTool
    Private WithEvents SupplierMenuMakePayment As ButtonTool
    Private WithEvents SupplierMenuListInvoices As ButtonTool

#End Region

#Region "Member Variables - Stock Menu"

    Private WithEvents StockMenuListStock As ButtonTool
    Private WithEvents StockMenuNewStock As ButtonTool
    Private WithEvents StockMenuReceiveGoods As ButtonTool
    Private WithEvents StockMenuDispatchGoods As ButtonTool
    Private WithEvents StockMenuStockTables As ButtonTool

#End Region

#Region "Member Variables - Bank Menu"

    Private WithEvents BankMenuNewBank As ButtonTool
    ''' <summary>
    ''' This field is separate from CustomerMenuReceivePayment, so a handler wired to one does
    ''' not fire for the other unless its Handles clause lists both.
    ''' </summary>
    Private WithEvents BankMenuReceivePayment As ButtonTool
    Private WithEvents BankMenuMakePayment As ButtonTool
    Private WithEvents BankMenuBankReceipt As ButtonTool
    Private WithEvents BankMenuBankPayment As ButtonTool
    Private WithEvents BankMenuListBankAccounts As ButtonTool
    Private WithEvents BankMenuBankAccountActivity As ButtonTool
    Private WithEvents BankMenuTransferMoney As ButtonTool
    Private WithEvents BankMenuReconcile As ButtonTool

#End Region

#Region "Member Variables - Nominal Menu"

    Private WithEvents NominalMenuListNomAccounts As ButtonTool
    Private WithEvents NominalMenuNewNomAccounts As ButtonTool
    Private WithEvents NominalMenuEnterNomTrans As ButtonTool

    ''' <summary>
    ''' This is a PopupMenuTool, not a ButtonTool, so only events that PopupMenuTool raises can
    ''' be handled through this field.
    ''' </summary>
    Private WithEvents NominalMenuFixedAssets As PopupMenuTool
    Private WithEvents NominalMenuViewFixedAsset As ButtonTool
    Private WithEvents NominalMenuNewFixedAsset As ButtonTool

    Private WithEvents NominalMenuFixedAssetDepreciation As ButtonTool
    Private WithEvents NominalMenuPartners As PopupMenuTool
    Private WithEvents NominalMenuViewPartners As ButtonTool
    Private WithEvents NominalMenuNewPartners As ButtonTool

#End Region

#Region "Member Variables - Period End Menu"

    Private WithEvents PeriodMenuPeriodEnd As ButtonTool
    Private WithEvents PeriodMenuVATPeriodEnd As ButtonTool

#End Region

End Class
