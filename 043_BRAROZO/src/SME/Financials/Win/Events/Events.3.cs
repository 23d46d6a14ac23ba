using System.Windows.Forms;

namespace BRAROZO.SME.Financials.Win.Events
{
    public partial class Events
    {
        /// <summary>
        /// These events are static, so the delegate list holds a strong reference to every
        /// subscribing form for the lifetime of the process. A screen that subscribes must
        /// unsubscribe when it closes, or it stays alive and keeps reacting after disposal. The
        /// same handler added twice runs twice.
        /// </summary>
        public static event OnReportAgedDebtorsCreditorsEventEventHandler OnReportAgedDebtorsCreditorsEvent;

        public static event OnReportContactHistoryEventEventHandler OnReportContactHistoryEvent;

        public static event OnVATStatisticsReportEventEventHandler OnVATStatisticsReportEvent;

        public static event OnVAT101ReportEventEventHandler OnVAT101ReportEvent;

        public static event OnVAT100ReportEventEventHandler OnVAT100ReportEvent;

        public static event OnDetailedVATReportEventEventHandler OnDetailedVATReportEvent;

        public static event OnReportPartnerShareProfitsEventEventHandler OnReportPartnerShareProfitsEvent;

        public static event OnReportFixedAssetsEventEventHandler OnReportFixedAssetsEvent;

        public static event OnReportQuickFiguresEventEventHandler OnReportQuickFiguresEvent;

        public static event OnReportControlAccountsEventEventHandler OnReportControlAccountsEvent;

        public static event OnReportNominalLedgerEventEventHandler OnReportNominalLedgerEvent;

        public static event OnReportNominalCodesListEventEventHandler OnReportNominalCodesListEvent;

        public static event OnReportNominalTrialBalanceAllEventEventHandler OnReportNominalTrialBalanceAllEvent;

        public static event OnReportNominalTrialBalanceActiveEventEventHandler OnReportNominalTrialBalanceActiveEvent;

        // Stock Reports
        public static event OnReportStockAuditTrailsEventEventHandler OnReportStockAuditTrailsEvent;

        public static event OnReportStockCodeTablesEventEventHandler OnReportStockCodeTablesEvent;

        public static event OnReportStockPriceListEventEventHandler OnReportStockPriceListEvent;

        public static event OnReportStockReorderListEventEventHandler OnReportStockReorderListEvent;

        public static event OnReportStockTurnoverEventEventHandler OnReportStockTurnoverEvent;

        public static event OnReportStockValuationEventEventHandler OnReportStockValuationEvent;

        public static event OnReportStockCodesListPerBinEventEventHandler OnReportStockCodesListPerBinEvent;

        public static event OnReportStockCodesListEventEventHandler OnReportStockCodesListEvent;
        //Invoice related events

        public static event OnCalculateInvoiceNetEventEventHandler OnCalculateInvoiceNetEvent;

        public static event OnSaveInvoiceOptionsEventEventHandler OnSaveInvoiceOptionsEvent;

        /// <summary>
        /// The purchase and sales invoice saves are separate events. A screen that lists both kinds
        /// must subscribe to each one.
        /// </summary>
        public static event OnNewPurchaseInvoiceSavedEventHandler OnNewPurchaseInvoiceSaved;

        public static event OnNewSalesInvoiceSavedEventHandler OnNewSalesInvoiceSaved;

        public static event OnExportToExcelToolClickEventEventHandler OnExportToExcelToolClickEvent;

        public static event OnPrintBatchInInvoiceListEventHandler OnPrintBatchInInvoiceList;

        public static event OnPrintInvoiceInInvoiceListEventHandler OnPrintInvoiceInInvoiceList;

        public static event OnModifyInvoiceInInvoiceListEventHandler OnModifyInvoiceInInvoiceList;

        public static event OnCancelInvoiceInInvoiceListEventHandler OnCancelInvoiceInInvoiceList;

        public static event OnOpenInvoiceInInvoiceListEventHandler OnOpenInvoiceInInvoiceList;

        public static event OnAbandonGoodsOrServiceInvoiceEventEventHandler OnAbandonGoodsOrServiceInvoiceEvent;

        public static event OnAbandonManualOrPurchaseInvoiceEventEventHandler OnAbandonManualOrPurchaseInvoiceEvent;

        public static event OnSaveAndCloseManualOrPurchaseInvoiceEventEventHandler OnSaveAndCloseManualOrPurchaseInvoiceEvent;

        public static event OnSaveAndCloseGoodsOrServiceInvoiceEventEventHandler OnSaveAndCloseGoodsOrServiceInvoiceEvent;

        public static event OnSaveAndNewManualOrPurchaseInvoiceEventEventHandler OnSaveAndNewManualOrPurchaseInvoiceEvent;

        public static event OnSaveAndNewGoodsOrServiceInvoiceEventEventHandler OnSaveAndNewGoodsOrServiceInvoiceEvent;

        //Receipt & Payment
        public static event onEndPayslipReceiptEventEventHandler onEndPayslipReceiptEvent;

        /// <summary>
        /// The receipt events are named with a lower-case prefix. Subscribers must use these exact
        /// names.
        /// </summary>
        public static event onWithdrawUnallocatedReceiptEventEventHandler onWithdrawUnallocatedReceiptEvent;

        public static event onAutoAllocateReceiptEventEventHandler onAutoAllocateReceiptEvent;

        public static event OnClearReceiptEventEventHandler OnClearReceiptEvent;

        public static event OnPaymentPostedEventEventHandler OnPaymentPostedEvent;

        public static event OnReceiptPostedEventEventHandler OnReceiptPostedEvent;

        public static event OnSaveAndCloseReceiptEventEventHandler OnSaveAndCloseReceiptEvent;

        public static event OnSaveAndNewReceiptEventEventHandler OnSaveAndNewReceiptEvent;

        //Bank Transactions
        public static event OnBankTransCancelEventEventHandler OnBankTransCancelEvent;

        public static event OnBankTransSaveAndCloseEventEventHandler OnBankTransSaveAndCloseEvent;

        public static event OnBankTransSaveAndNewEventEventHandler OnBankTransSaveAndNewEvent;

        /// <summary>
        /// Unlike its neighbours, this event is per instance. Only code holding the same Events
        /// object can subscribe to it or raise it, so a listener on one instance never sees saves
        /// raised through another.
        /// </summary>
        public event AfterSaveCustomerEvent OnAfterSaveCustomerEvent;

        public static event OnBankTransferEventEventHandler OnBankTransferEvent;

        public static event OnBankRecRefreshListEventEventHandler OnBankRecRefreshListEvent;

        public static event OnLoadToolBarEventEventHandler OnLoadToolBarEvent;

        public static event OnBankRecAdjustmentEventEventHandler OnBankRecAdjustmentEvent;

        /// <summary>
        /// Company selection and selection-changed are separate events. A listener that needs the
        /// final choice should use the changed event rather than assume the two fire together.
        /// </summary>
        public static event OnCompanySelectionEventEventHandler OnCompanySelectionEvent;

        public static event OnCompanySelectionChangedEventEventHandler OnCompanySelectionChangedEvent;

        public static event OnBankRecPrintEventEventHandler OnBankRecPrintEvent;

        public static event OnAfterSaveContactEventEventHandler OnAfterSaveContactEvent;

        public static event OnBankRecCancelEventEventHandler OnBankRecCancelEvent;

        /// <summary>
        /// The before-save contact event pairs with the after-save event below. Its handlers run
        /// ahead of the save, and the after-save handlers only run once it has completed.
        /// </summary>
        public static event OnBeforeSaveContactEventEventHandler OnBeforeSaveContactEvent;

        public static event OnBankRecSaveAndCloseEventEventHandler OnBankRecSaveAndCloseEvent;
    }
}
