' Declares the toolbar button fields for the Tools partial class, grouped into stock and journal,
' nominal account and invoice commands, and these fields belong to the same Tools instance as the
' class's other parts. Each field is declared WithEvents, so assigning a ButtonTool to it makes
' Visual Basic attach any Handles-clause handlers for that field to the new instance and detach
' them from the previous one. No field is initialised here, so each stays Nothing and raises no
' events until a ButtonTool is assigned.
Imports Infragistics.Win.UltraWinTree
Imports BRAROZO.SME.Financials.Win.Controls
Imports Infragistics.Win.UltraWinToolBars
Imports Infragistics.Win.UltraWinDock
Imports BRAROZO.SME.Financials.Win.Managers
Imports BRAROZO.SME.Financials.Win.Events
Imports BRAROZO.SME.Codes.Win.Managers
Imports BRAROZO.SME.Codes.Win.Controls
Imports BRAROZO.SME.Common.Win.Events
Imports BRAROZO.SME.Financials.Win.Tag
Imports BRAROZO.SME.Financials.Win.Windows
Imports BRAROZO.SME.Codes.Win.Tag
Imports BRAROZO.SME.Codes.Win
Imports BRAROZO.SME.Contact.Win.Managers
Imports BRAROZO.Law.WebMailService
Imports BRAROZO.SME.Contact.Win.Controls
Imports BRAROZO.SME.Contact.Win.Util
Imports BRAROZO.SME.Financials.Win.WinUtil
Imports BRAROZO.SME.Financials.Win.Util.SortUtil
Imports BRAROZO.Law.SystemManagement.BusinessLogic

Partial Public Class Tools

    ''' <summary>
    ''' Stock commands open this first block. The journal save-and-close, save-and-new, clear and
    ''' new buttons are declared alongside them, even though their names do not mention stock.
    ''' </summary>
    Private WithEvents btDeleteStockRow As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents btNewStock As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents btOpenStock As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents btGoodsReceived As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents btGoodsDispatched As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents btStockCodeTables As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents btStockCancel As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents btSaveAndCloseJournals As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents btSaveAndNewJournals As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents btClearJournals As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents btNewJournalsForNewBtnForPopup As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents btNewJournalsForNewBtn As Infragistics.Win.UltraWinToolbars.ButtonTool

    ''' <summary>
    ''' Nominal account buttons come with their own cancel, save-and-new and save-and-close fields,
    ''' declared separately from the journal and invoice versions.
    ''' </summary>
    Private WithEvents btOpenNominalAcc As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents btDeleteNominalAcc As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents btSaveNominalAcc As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents btNewNominalAcc As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents btNewNominalAccForNewBtnForPopup As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents btNewNominalAccForNewBtn As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents btSaveAndNewNominalAcc As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents btSaveAndCloseNominalAcc As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents btListNominalAccounts As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents btNominalCancel As Infragistics.Win.UltraWinToolbars.ButtonTool

    ''' <summary>
    ''' Goods and service invoices share one save-and-new field and one save-and-close field, and
    ''' manual and purchase invoices share another pair. Each of the four invoice kinds still has
    ''' its own ForNewBtn and ForNewBtnForPopup new buttons.
    ''' </summary>
    Private WithEvents btSaveAndNewGoodsOrServiceInvoice As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents btSaveAndNewManualOrPurchaseInvoice As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents btSaveAndCloseGoodsOrServiceInvoice As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents btSaveAndCloseManualOrPurchaseInvoice As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents btNewGoodsInvoiceForNewBtnForPopup As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents btNewGoodsInvoiceForNewBtn As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents btNewServiceInvoiceForNewBtnForPopup As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents btNewServiceInvoiceForNewBtn As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents btNewManualInvoiceForNewBtnForPopup As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents btNewManualInvoiceForNewBtn As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents btNewPurchaseInvoiceForNewBtnForPopup As Infragistics.Win.UltraWinToolbars.ButtonTool
    Private WithEvents btNewPurchaseInvoiceForNewBtn As Infragistics.Win.UltraWinToolbars.ButtonTool


    ''' <summary>
    ''' Only one abandon button is declared, named for goods or service invoices. No manual or
    ''' purchase counterpart appears among these fields.
    ''' </summary>
    Private WithEvents btAbandonGoodsOrServiceInvoice As Infragistics.Win.UltraWinToolbars.ButtonTool
End Class
