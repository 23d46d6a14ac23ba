/*
 * Continues the static registration points of the Events class. Each event again has add and
 * remove accessors that only combine into, or remove from, a static delegate field named after the
 * event plus Event. Because the accessors do nothing else, duplicate, null and missing handlers
 * behave as delegate Combine and Remove dictate. One member differs: a field-like instance event.
 * For it the compiler supplies the backing field and accessors that swap the field with an atomic
 * compare-and-exchange, and only code inside Events can raise it. No call order is imposed beyond
 * attaching a handler before the raiser reads the field.
 */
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
        public static event OnReportAgedDebtorsCreditorsEventEventHandler OnReportAgedDebtorsCreditorsEvent { add { OnReportAgedDebtorsCreditorsEventEvent += value; } remove { OnReportAgedDebtorsCreditorsEventEvent -= value; } }

        /// <summary>
        /// Each report event has its own field. A handler attached to OnReportContactHistoryEvent
        /// is not told when another report event is raised, and a shared handler must be attached
        /// once per event.
        /// </summary>
        public static event OnReportContactHistoryEventEventHandler OnReportContactHistoryEvent { add { OnReportContactHistoryEventEvent += value; } remove { OnReportContactHistoryEventEvent -= value; } }

        public static event OnVATStatisticsReportEventEventHandler OnVATStatisticsReportEvent { add { OnVATStatisticsReportEventEvent += value; } remove { OnVATStatisticsReportEventEvent -= value; } }

        /// <summary>
        /// OnVAT101ReportEvent and OnVAT100ReportEvent are distinct events. A handler attached to
        /// one is not called when the other is raised.
        /// </summary>
        public static event OnVAT101ReportEventEventHandler OnVAT101ReportEvent { add { OnVAT101ReportEventEvent += value; } remove { OnVAT101ReportEventEvent -= value; } }

        public static event OnVAT100ReportEventEventHandler OnVAT100ReportEvent { add { OnVAT100ReportEventEvent += value; } remove { OnVAT100ReportEventEvent -= value; } }

        public static event OnDetailedVATReportEventEventHandler OnDetailedVATReportEvent { add { OnDetailedVATReportEventEvent += value; } remove { OnDetailedVATReportEventEvent -= value; } }

        /// <summary>
        /// A handler must be removed with a delegate equal to the one added, meaning the same
        /// method on the same target. A fresh lambda never matches an earlier one.
        /// </summary>
        public static event OnReportPartnerShareProfitsEventEventHandler OnReportPartnerShareProfitsEvent { add { OnReportPartnerShareProfitsEventEvent += value; } remove { OnReportPartnerShareProfitsEventEvent -= value; } }

        public static event OnReportFixedAssetsEventEventHandler OnReportFixedAssetsEvent { add { OnReportFixedAssetsEventEvent += value; } remove { OnReportFixedAssetsEventEvent -= value; } }

        public static event OnReportQuickFiguresEventEventHandler OnReportQuickFiguresEvent { add { OnReportQuickFiguresEventEvent += value; } remove { OnReportQuickFiguresEventEvent -= value; } }

        public static event OnReportControlAccountsEventEventHandler OnReportControlAccountsEvent { add { OnReportControlAccountsEventEvent += value; } remove { OnReportControlAccountsEventEvent -= value; } }

        public static event OnReportNominalLedgerEventEventHandler OnReportNominalLedgerEvent { add { OnReportNominalLedgerEventEvent += value; } remove { OnReportNominalLedgerEventEvent -= value; } }

        public static event OnReportNominalCodesListEventEventHandler OnReportNominalCodesListEvent { add { OnReportNominalCodesListEventEvent += value; } remove { OnReportNominalCodesListEventEvent -= value; } }

        /// <summary>
        /// The All and Active trial-balance events keep separate lists, so removing a handler from
        /// one leaves it attached to the other.
        /// </summary>
        public static event OnReportNominalTrialBalanceAllEventEventHandler OnReportNominalTrialBalanceAllEvent { add { OnReportNominalTrialBalanceAllEventEvent += value; } remove { OnReportNominalTrialBalanceAllEventEvent -= value; } }

        public static event OnReportNominalTrialBalanceActiveEventEventHandler OnReportNominalTrialBalanceActiveEvent { add { OnReportNominalTrialBalanceActiveEventEvent += value; } remove { OnReportNominalTrialBalanceActiveEventEvent -= value; } }

        // Stock Reports
        public static event OnReportStockAuditTrailsEventEventHandler OnReportStockAuditTrailsEvent { add { OnReportStockAuditTrailsEventEvent += value; } remove { OnReportStockAuditTrailsEventEvent -= value; } }

        /// <summary>
        /// Like the nominal reports, each stock report event stores into its own static field, and
        /// that field is shared across every Events instance.
        /// </summary>
        public static event OnReportStockCodeTablesEventEventHandler OnReportStockCodeTablesEvent { add { OnReportStockCodeTablesEventEvent += value; } remove { OnReportStockCodeTablesEventEvent -= value; } }

        public static event OnReportStockPriceListEventEventHandler OnReportStockPriceListEvent { add { OnReportStockPriceListEventEvent += value; } remove { OnReportStockPriceListEventEvent -= value; } }

        public static event OnReportStockReorderListEventEventHandler OnReportStockReorderListEvent { add { OnReportStockReorderListEventEvent += value; } remove { OnReportStockReorderListEventEvent -= value; } }

        public static event OnReportStockTurnoverEventEventHandler OnReportStockTurnoverEvent { add { OnReportStockTurnoverEventEvent += value; } remove { OnReportStockTurnoverEventEvent -= value; } }

        public static event OnReportStockValuationEventEventHandler OnReportStockValuationEvent { add { OnReportStockValuationEventEvent += value; } remove { OnReportStockValuationEventEvent -= value; } }

        /// <summary>
        /// OnReportStockCodesListPerBinEvent and OnReportStockCodesListEvent keep independent lists
        /// despite their shared prefix.
        /// </summary>
        public static event OnReportStockCodesListPerBinEventEventHandler OnReportStockCodesListPerBinEvent { add { OnReportStockCodesListPerBinEventEvent += value; } remove { OnReportStockCodesListPerBinEventEvent -= value; } }

        public static event OnReportStockCodesListEventEventHandler OnReportStockCodesListEvent { add { OnReportStockCodesListEventEvent += value; } remove { OnReportStockCodesListEventEvent -= value; } }
        //Invoice related events

        public static event OnCalculateInvoiceNetEventEventHandler OnCalculateInvoiceNetEvent { add { OnCalculateInvoiceNetEventEvent += value; } remove { OnCalculateInvoiceNetEventEvent -= value; } }

        /// <summary>
        /// OnCalculateInvoiceNetEvent and OnSaveInvoiceOptionsEvent follow the doubled pattern, so
        /// their fields end in EventEvent, unlike the invoice-saved events that follow.
        /// </summary>
        public static event OnSaveInvoiceOptionsEventEventHandler OnSaveInvoiceOptionsEvent { add { OnSaveInvoiceOptionsEventEvent += value; } remove { OnSaveInvoiceOptionsEventEvent -= value; } }

        /// <summary>
        /// The purchase and sales invoice saves are separate events. A screen that lists both kinds
        /// must subscribe to each one.
        /// </summary>
        public static event OnNewPurchaseInvoiceSavedEventHandler OnNewPurchaseInvoiceSaved { add { OnNewPurchaseInvoiceSavedEvent += value; } remove { OnNewPurchaseInvoiceSavedEvent -= value; } }

        /// <summary>
        /// This event and the InInvoiceList events below use the single-suffix field name. For
        /// example, OnNewSalesInvoiceSaved stores into OnNewSalesInvoiceSavedEvent, so searching
        /// for a doubled Event suffix will not find these fields.
        /// </summary>
        public static event OnNewSalesInvoiceSavedEventHandler OnNewSalesInvoiceSaved { add { OnNewSalesInvoiceSavedEvent += value; } remove { OnNewSalesInvoiceSavedEvent -= value; } }

        public static event OnExportToExcelToolClickEventEventHandler OnExportToExcelToolClickEvent { add { OnExportToExcelToolClickEventEvent += value; } remove { OnExportToExcelToolClickEventEvent -= value; } }

        /// <summary>
        /// Batch and single-invoice print requests arrive through different events, so a view that
        /// must handle both attaches twice.
        /// </summary>
        public static event OnPrintBatchInInvoiceListEventHandler OnPrintBatchInInvoiceList { add { OnPrintBatchInInvoiceListEvent += value; } remove { OnPrintBatchInInvoiceListEvent -= value; } }

        public static event OnPrintInvoiceInInvoiceListEventHandler OnPrintInvoiceInInvoiceList { add { OnPrintInvoiceInInvoiceListEvent += value; } remove { OnPrintInvoiceInInvoiceListEvent -= value; } }

        public static event OnModifyInvoiceInInvoiceListEventHandler OnModifyInvoiceInInvoiceList { add { OnModifyInvoiceInInvoiceListEvent += value; } remove { OnModifyInvoiceInInvoiceListEvent -= value; } }

        /// <summary>
        /// As with every accessor here, removing a handler that was never added to
        /// OnCancelInvoiceInInvoiceList throws nothing and leaves the field unchanged.
        /// </summary>
        public static event OnCancelInvoiceInInvoiceListEventHandler OnCancelInvoiceInInvoiceList { add { OnCancelInvoiceInInvoiceListEvent += value; } remove { OnCancelInvoiceInInvoiceListEvent -= value; } }

        public static event OnOpenInvoiceInInvoiceListEventHandler OnOpenInvoiceInInvoiceList { add { OnOpenInvoiceInInvoiceListEvent += value; } remove { OnOpenInvoiceInInvoiceListEvent -= value; } }

        public static event OnAbandonGoodsOrServiceInvoiceEventEventHandler OnAbandonGoodsOrServiceInvoiceEvent { add { OnAbandonGoodsOrServiceInvoiceEventEvent += value; } remove { OnAbandonGoodsOrServiceInvoiceEventEvent -= value; } }

        public static event OnAbandonManualOrPurchaseInvoiceEventEventHandler OnAbandonManualOrPurchaseInvoiceEvent { add { OnAbandonManualOrPurchaseInvoiceEventEvent += value; } remove { OnAbandonManualOrPurchaseInvoiceEventEvent -= value; } }

        /// <summary>
        /// The ManualOrPurchase and GoodsOrService save events come in separate close and new
        /// pairs, four lists in all. A handler meant for every invoice save must be attached to
        /// each of them.
        /// </summary>
        public static event OnSaveAndCloseManualOrPurchaseInvoiceEventEventHandler OnSaveAndCloseManualOrPurchaseInvoiceEvent { add { OnSaveAndCloseManualOrPurchaseInvoiceEventEvent += value; } remove { OnSaveAndCloseManualOrPurchaseInvoiceEventEvent -= value; } }

        public static event OnSaveAndCloseGoodsOrServiceInvoiceEventEventHandler OnSaveAndCloseGoodsOrServiceInvoiceEvent { add { OnSaveAndCloseGoodsOrServiceInvoiceEventEvent += value; } remove { OnSaveAndCloseGoodsOrServiceInvoiceEventEvent -= value; } }

        public static event OnSaveAndNewManualOrPurchaseInvoiceEventEventHandler OnSaveAndNewManualOrPurchaseInvoiceEvent { add { OnSaveAndNewManualOrPurchaseInvoiceEventEvent += value; } remove { OnSaveAndNewManualOrPurchaseInvoiceEventEvent -= value; } }

        public static event OnSaveAndNewGoodsOrServiceInvoiceEventEventHandler OnSaveAndNewGoodsOrServiceInvoiceEvent { add { OnSaveAndNewGoodsOrServiceInvoiceEventEvent += value; } remove { OnSaveAndNewGoodsOrServiceInvoiceEventEvent -= value; } }

        //Receipt & Payment
        public static event onEndPayslipReceiptEventEventHandler onEndPayslipReceiptEvent { add { onEndPayslipReceiptEventEvent += value; } remove { onEndPayslipReceiptEventEvent -= value; } }

        /// <summary>
        /// The receipt events are named with a lower-case prefix. Subscribers must use these exact
        /// names.
        /// </summary>
        public static event onWithdrawUnallocatedReceiptEventEventHandler onWithdrawUnallocatedReceiptEvent { add { onWithdrawUnallocatedReceiptEventEvent += value; } remove { onWithdrawUnallocatedReceiptEventEvent -= value; } }

        /// <summary>
        /// The backing field keeps the lower-case spelling too, so a raise must use
        /// onAutoAllocateReceiptEventEvent.
        /// </summary>
        public static event onAutoAllocateReceiptEventEventHandler onAutoAllocateReceiptEvent { add { onAutoAllocateReceiptEventEvent += value; } remove { onAutoAllocateReceiptEventEvent -= value; } }

        /// <summary>
        /// This event returns to the upper-case On prefix while its neighbours above use on.
        /// Because C# names are case-sensitive, an on-prefixed spelling does not refer to it.
        /// </summary>
        public static event OnClearReceiptEventEventHandler OnClearReceiptEvent { add { OnClearReceiptEventEvent += value; } remove { OnClearReceiptEventEvent -= value; } }

        public static event OnPaymentPostedEventEventHandler OnPaymentPostedEvent { add { OnPaymentPostedEventEvent += value; } remove { OnPaymentPostedEventEvent -= value; } }

        /// <summary>
        /// Posted payments and posted receipts come through different events, so a view that must
        /// react to both attaches to each.
        /// </summary>
        public static event OnReceiptPostedEventEventHandler OnReceiptPostedEvent { add { OnReceiptPostedEventEvent += value; } remove { OnReceiptPostedEventEvent -= value; } }

        public static event OnSaveAndCloseReceiptEventEventHandler OnSaveAndCloseReceiptEvent { add { OnSaveAndCloseReceiptEventEvent += value; } remove { OnSaveAndCloseReceiptEventEvent -= value; } }

        public static event OnSaveAndNewReceiptEventEventHandler OnSaveAndNewReceiptEvent { add { OnSaveAndNewReceiptEventEvent += value; } remove { OnSaveAndNewReceiptEventEvent -= value; } }

        //Bank Transactions
        public static event OnBankTransCancelEventEventHandler OnBankTransCancelEvent { add { OnBankTransCancelEventEvent += value; } remove { OnBankTransCancelEventEvent -= value; } }

        public static event OnBankTransSaveAndCloseEventEventHandler OnBankTransSaveAndCloseEvent { add { OnBankTransSaveAndCloseEventEvent += value; } remove { OnBankTransSaveAndCloseEventEvent -= value; } }

        /// <summary>
        /// If a handler was attached twice to a bank transaction event, one -= removes only the
        /// most recently added copy, and a second removal is needed.
        /// </summary>
        public static event OnBankTransSaveAndNewEventEventHandler OnBankTransSaveAndNewEvent { add { OnBankTransSaveAndNewEventEvent += value; } remove { OnBankTransSaveAndNewEventEvent -= value; } }

        /// <summary>
        /// Unlike its neighbours, this event is per instance. Only code holding the same Events
        /// object can subscribe to it or raise it, so a listener on one instance never sees saves
        /// raised through another.
        /// </summary>
        public event AfterSaveCustomerEvent OnAfterSaveCustomerEvent;

        public static event OnBankTransferEventEventHandler OnBankTransferEvent { add { OnBankTransferEventEvent += value; } remove { OnBankTransferEventEvent -= value; } }

        /// <summary>
        /// Passing null to either accessor changes nothing, since delegate combine and remove treat
        /// null as an empty list.
        /// </summary>
        public static event OnBankRecRefreshListEventEventHandler OnBankRecRefreshListEvent { add { OnBankRecRefreshListEventEvent += value; } remove { OnBankRecRefreshListEventEvent -= value; } }

        /// <summary>
        /// Each += here copies the current invocation list into a new delegate. A raiser that
        /// copied the field earlier still calls the old set of handlers.
        /// </summary>
        public static event OnLoadToolBarEventEventHandler OnLoadToolBarEvent { add { OnLoadToolBarEventEvent += value; } remove { OnLoadToolBarEventEvent -= value; } }

        public static event OnBankRecAdjustmentEventEventHandler OnBankRecAdjustmentEvent { add { OnBankRecAdjustmentEventEvent += value; } remove { OnBankRecAdjustmentEventEvent -= value; } }

        /// <summary>
        /// Company selection and selection-changed are separate events. A listener that needs the
        /// final choice should use the changed event rather than assume the two fire together.
        /// </summary>
        public static event OnCompanySelectionEventEventHandler OnCompanySelectionEvent { add { OnCompanySelectionEventEvent += value; } remove { OnCompanySelectionEventEvent -= value; } }

        /// <summary>
        /// Both company selection events are static, so a handler attached from any screen hears
        /// every raise in the process, whichever window caused it.
        /// </summary>
        public static event OnCompanySelectionChangedEventEventHandler OnCompanySelectionChangedEvent { add { OnCompanySelectionChangedEventEvent += value; } remove { OnCompanySelectionChangedEventEvent -= value; } }

        public static event OnBankRecPrintEventEventHandler OnBankRecPrintEvent { add { OnBankRecPrintEventEvent += value; } remove { OnBankRecPrintEventEvent -= value; } }

        /// <summary>
        /// This static contact event is separate from the instance OnAfterSaveCustomerEvent above,
        /// so attaching to one gives no notice of raises on the other.
        /// </summary>
        public static event OnAfterSaveContactEventEventHandler OnAfterSaveContactEvent { add { OnAfterSaveContactEventEvent += value; } remove { OnAfterSaveContactEventEvent -= value; } }

        public static event OnBankRecCancelEventEventHandler OnBankRecCancelEvent { add { OnBankRecCancelEventEvent += value; } remove { OnBankRecCancelEventEvent -= value; } }

        /// <summary>
        /// The before-save contact event pairs with the after-save event below. Its handlers run
        /// ahead of the save, and the after-save handlers only run once it has completed.
        /// </summary>
        public static event OnBeforeSaveContactEventEventHandler OnBeforeSaveContactEvent { add { OnBeforeSaveContactEventEvent += value; } remove { OnBeforeSaveContactEventEvent -= value; } }

        /// <summary>
        /// Like the others, this event cannot be invoked by name even inside Events because it has
        /// custom accessors. Raising it goes through OnBankRecSaveAndCloseEventEvent.
        /// </summary>
        public static event OnBankRecSaveAndCloseEventEventHandler OnBankRecSaveAndCloseEvent { add { OnBankRecSaveAndCloseEventEvent += value; } remove { OnBankRecSaveAndCloseEventEvent -= value; } }
    }
}
