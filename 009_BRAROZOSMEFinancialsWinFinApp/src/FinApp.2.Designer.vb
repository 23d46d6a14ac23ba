Partial Public Class FinApp
    Inherits System.Windows.Forms.Form

    Private WithEvents ReportingMenuStockPriceList As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents ReportingMenuStockCodeTables As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents ReportingMenuStockAudit As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents ReportingMenuAudit As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents ReportingMenuVat As Infragistics.Win.UltraWinToolbars.PopupMenuTool
    Private WithEvents ReportingMenuVAT100 As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents ReportingMenuVAT101 As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents ReportingMenuVATDetailed As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents ReportingMenuVATStatistics As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents oWindowsList As Infragistics.Win.UltraWinToolbars.MdiWindowListTool
    Private WithEvents ToolsMenuUndockDock As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents ToolsMenuOptions As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents ToolsMenuEnterLic As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents ToolsMenuIntegration As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents ToolsMenuTAFIntegration As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents ToolsMenuPMWIntegration As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents ToolsMenuPeriodEnd As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents ToolsMenuYearEnd As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents ToolsMenuContactSearch As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents ToolsMenuEraseTransactions As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents ToolsMenuEnterOpeningBal As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents ToolsMenuClientSyncExport As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents ToolsMenuClientSyncImport As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents ToolsMenuClientSyncView As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents HelpMenuContents As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents HelpMenuSearch As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents HelpMenuAbout As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents btCustOption1 As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents btCustOption2 As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents btCustOption3 As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents btCustOption4 As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents btSuppOption1 As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents btSuppOption2 As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents btSuppOption3 As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents btSuppOption4 As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents btBankOption1 As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents btBankOption2 As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents btBankOption3 As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents btStockOption1 As Infragistics.Win.UltraWinToolbars.ButtonTool
End Class
