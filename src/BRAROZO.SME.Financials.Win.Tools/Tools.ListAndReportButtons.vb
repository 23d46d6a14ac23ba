' Holds the toolbar ButtonTool fields the Tools class uses for its list, report and editing
' buttons. Every field is declared WithEvents, so a Handles clause in any part of the partial
' class can bind to its events. Nothing here creates or assigns a ButtonTool.
Imports Infragistics.Win.UltraWinToolbars
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win
Imports System.Drawing
Imports System.Windows.Forms
Imports BRAROZO.SME.Financials.WinManager.BaseWinForms
Imports BRAROZO.SME.UIComponents
Partial Public Class Tools

#Region " Private Variables "
    ''' <summary>
    ''' Each field starts as Nothing. Assigning a new ButtonTool detaches Handles-bound handlers
    ''' from the old instance and attaches them to the new one.
    ''' </summary>
    Private WithEvents btAbandonManualOrPurchaseInvoice As ButtonTool
    Private WithEvents btOpenOnInvoiceList As ButtonTool
    Private WithEvents btCancelOnInvoiceList As ButtonTool
    Private WithEvents btModifyOnInvoiceList As ButtonTool
    Private WithEvents btPrintInvoiceOnInvoiceList As ButtonTool
    Private WithEvents btPrintBatchOnInvoiceList As ButtonTool
    Private WithEvents btExportToExcelOnInvoiceList As ButtonTool

    Private WithEvents btCalculateInvoiceNet As ButtonTool

    Private WithEvents btReportStockCodesList As ButtonTool
    Private WithEvents btReportStockCodesListPerBin As ButtonTool

    ''' <summary>
    ''' The audit-trail, customer-list and invoice-list groups share five buttons: close grid, close
    ''' report, view, print and export. The supplier group declares only three of them.
    ''' </summary>
    Private WithEvents btCloseAuditTrailsGrid As ButtonTool
    Private WithEvents btCloseAuditTrailsReport As ButtonTool
    Private WithEvents btViewAuditTrailsReport As ButtonTool
    Private WithEvents btPrintAuditTrailsReport As ButtonTool
    Private WithEvents btExportAuditTrailsToExcel As ButtonTool

    Private WithEvents btCloseCustomerListGrid As ButtonTool
    Private WithEvents btCloseCustomerListReport As ButtonTool
    Private WithEvents btViewCustomerListReport As ButtonTool
    Private WithEvents btPrintCustomerListReport As ButtonTool
    Private WithEvents btExportCustomerListToExcel As ButtonTool

    Private WithEvents btCloseSupplierListGrid As ButtonTool
    Private WithEvents btCloseSupplierListReport As ButtonTool
    Private WithEvents btExportSupplierListToExcel As ButtonTool

    Private WithEvents btCloseInvoiceListGrid As ButtonTool
    Private WithEvents btCloseInvoiceListReport As ButtonTool
    Private WithEvents btViewInvoiceListReport As ButtonTool
    Private WithEvents btPrintInvoiceListReport As ButtonTool
    Private WithEvents btExportInvoiceListToExcel As ButtonTool

    ''' <summary>
    ''' Two separate fields are kept for this report, so each ButtonTool instance has its own event
    ''' wiring.
    ''' </summary>
    Private WithEvents btNewAuditTrailsReportForNewBtn As ButtonTool
    Private WithEvents btNewAuditTrailsReportForNewBtnForPopup As ButtonTool

    Private WithEvents btFixedAssetsNew As ButtonTool

    Private WithEvents btPartnersNew As ButtonTool

    Private WithEvents btNominalRatesAbandon As ButtonTool
    Private WithEvents btNominalRatesSave As ButtonTool

#End Region

End Class
