Partial Public Class FinApp
    Inherits System.Windows.Forms.Form

#Region "Toolbars and Docks"
    Private WithEvents ReportingMenuNominalCodesList As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents ReportingMenuSalesTurnover As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents ReportingMenuPurchaseTurnover As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents ReportingMenuSalesDayBook As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents ReportingMenuPurchaseDayBook As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents ReportingMenuPaymentsDayBook As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents ReportingMenuReceiptsDayBook As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents ReportingMenuStockList As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents ReportingMenuStockValuation As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents ReportingMenuStockReOrderList As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents ReportingMenuStockTurnover As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents ReportingMenuNominalLedgers As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents ReportingMenuSuppLedgers As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents ReportingMenuCustLedgers As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents ReportingMenuStatement As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents ReportingMenuRemittance As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents ReportingMenuNominalTrialBalance As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents ReportingMenuNominalControlAccBalance As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents ReportingMenuNominalQuickFigures As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents ReportingMenuNominalFixedAssets As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents ReportingMenuAgedDebtors As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents ReportingMenuAgedCreditors As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents ReportingMenuCustHistory As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents ReportingMenuSuppHistory As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents ReportingMenuCustList As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents ReportingMenuSuppList As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents ReportingMenuCustListDetailed As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents ReportingMenuSuppListDetailed As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents ReportingMenuSales As Infragistics.Win.UltraWinToolbars.PopupMenuTool
    Private WithEvents ReportingMenuStock As Infragistics.Win.UltraWinToolbars.PopupMenuTool
    Private WithEvents ReportingMenuNominal As Infragistics.Win.UltraWinToolbars.PopupMenuTool
    Private WithEvents ReportingMenuPurchase As Infragistics.Win.UltraWinToolbars.PopupMenuTool
    Private WithEvents PeriodMenuYearEnd As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents VATMenuVATPeriodEnd As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents VATMenuVATStats As Infragistics.Win.UltraWinToolbars.ButtonTool
#End Region

End Class
