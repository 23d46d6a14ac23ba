' Holds references to Infragistics toolbar ButtonTool objects for receipt, opening-balance,
' company, contact, category and stock actions within the partial Tools class. Each field is
' declared WithEvents, so any Handles clause in the class binds to whichever tool the field
' currently references: assigning a new tool moves the handlers to it, and a field left Nothing
' raises no events.
Imports Infragistics.Win.UltraWinToolbars

Partial Public Class Tools

#Region "Tool Bar Buttons"

#Region "Receipt"
    Private WithEvents btSaveAndNewReceipt As ButtonTool
    Private WithEvents btSaveAndCloseReceipt As ButtonTool
    Private WithEvents btClearReceipt As ButtonTool
    Private WithEvents autoAllocateReceipt As ButtonTool
    Private WithEvents withdrawUnallocatedReceipt As ButtonTool
    Private WithEvents endPayslipReceipt As ButtonTool

#End Region

#Region "Opening Balances"
    Private WithEvents btSaveAndNewOpeningBalances As ButtonTool
    Private WithEvents btSaveAndCloseOpeningBalances As ButtonTool
    Private WithEvents btAbandonOpeningBalances As ButtonTool
#End Region

#Region "Bank Book"
    ''' <summary>
    ''' The popup and non-popup new-company fields hold separate ButtonTool references, so a handler
    ''' bound to one does not fire for the other.
    ''' </summary>
    Private WithEvents btNewCompanyForNewBtnForPopup As ButtonTool
    Private WithEvents btNewCompanyForNewBtn As ButtonTool
    Private WithEvents btOpenCompany As ButtonTool
    Private WithEvents btNewCompany As ButtonTool
    Private WithEvents btSaveCloseContact As ButtonTool
    Private WithEvents btSaveNewContact As ButtonTool
    Private WithEvents btSaveContact As ButtonTool

#End Region

#Region "Customer Categories"
    Private WithEvents btCustomerCategories As ButtonTool
    Private WithEvents btSaveCustomerCategories As ButtonTool
    Private WithEvents btSaveAndCloseCustomerCategories As ButtonTool
    Private WithEvents btAbandonCustomerCategoryChanges As ButtonTool
#End Region

#Region "Supplier Categories"
    Private WithEvents btSupplierCategories As ButtonTool
    Private WithEvents btSaveSupplierCategories As ButtonTool
    Private WithEvents btSaveAndCloseSupplierCategories As ButtonTool
    Private WithEvents btAbandonSupplierCategoryChanges As ButtonTool
#End Region

#Region "Company"
    ''' <summary>
    ''' These company tools are Private, so only code within the Tools class, across all its partial
    ''' files, can read or reassign them.
    ''' </summary>
    Private WithEvents btMigrateCompany As ButtonTool
    Private WithEvents btRegisterCompany As ButtonTool
    Private WithEvents btRenameCompany As ButtonTool
    Private WithEvents btDeleteCompany As ButtonTool
    Private WithEvents btSaveCompany As ButtonTool
#End Region

#Region "Stock Items"
    ''' <summary>
    ''' As with the company pair, the two new-stock fields hold separate references and their
    ''' handlers are bound separately.
    ''' </summary>
    Private WithEvents btNewStockForNewBtnForPopup As ButtonTool
    Private WithEvents btNewStockForNewBtn As ButtonTool
    Private WithEvents btSaveStock As ButtonTool
    Private WithEvents btSaveAndNewStock As ButtonTool
    Private WithEvents btSaveAndCloseStock As ButtonTool
    Private WithEvents btDeleteStock As ButtonTool
#End Region

#End Region

End Class
