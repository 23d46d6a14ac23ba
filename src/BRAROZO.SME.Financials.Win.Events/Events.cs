/*
 * Keeps one subscriber list per application notification as a delegate field and exposes some of
 * them as public static events with hand-written add and remove accessors. Subscribing runs an
 * accessor that builds a new combined delegate from the field and the handler with
 * Delegate.Combine and stores it back; unsubscribing does the same with Delegate.Remove. A null
 * field means nobody is listening. Because every static accessor here is marked Synchronized, they
 * all take one shared lock on the Events type, so concurrent subscribe and unsubscribe calls are
 * serialized. ItemChanged is the exception: it is a public delegate field rather than an event.
 */
using System;

namespace BRAROZO.SME.Financials.Win.Events
{
	public partial class Events
	{

        /// <summary>
        /// Each notification keeps its combined handlers in a private field here; its delegate type
        /// is declared in Events.ApplicationEventsAndDelegates.cs or EventDelegates.cs, and its event's add and remove accessors
        /// store into the field. All fields below are static, so there is one subscriber list per
        /// notification for the whole application. The exceptions are the two instance fields marked
        /// further down.
        /// Raising code should copy a field like this into a local, test it for null, and invoke
        /// the local. The field is replaced, not mutated, on every add or remove, so the local
        /// stays a consistent list even if a handler unsubscribes during the call.
        /// </summary>
        private static OnSendLicenseValidityEventHandler OnSendLicenseValidityEvent;
        /// <summary>
        /// A handler stored in any of these static fields keeps its target object reachable for the
        /// life of the process. An object that subscribes must remove its handler before it is
        /// discarded, or it and everything it references stay in memory and keep receiving calls.
        /// </summary>
        private static OnCentralHasMovedEventHandler OnCentralHasMovedEvent;
        private static OnCancelFormCloseEventHandler OnCancelFormCloseEvent;
        private static OnCancelAppCloseEventHandler OnCancelAppCloseEvent;
        private static OnCreateRemoteJournalEntryEventHandler OnCreateRemoteJournalEntryEvent;
        private static OnCreateRemoteServiceInvoiceEventHandler OnCreateRemoteServiceInvoiceEvent;
        private static OnCreateRemoteTradingInvoiceEventHandler OnCreateRemoteTradingInvoiceEvent;
        private static OnCreateRemotePurchaseInvoiceEventHandler OnCreateRemotePurchaseInvoiceEvent;
        private static OnCreateRemoteManualInvoiceEventHandler OnCreateRemoteManualInvoiceEvent;
        private static OnRefreshContactScreenEventHandler OnRefreshContactScreenEvent;
        private static OnGoToGroupEventHandler OnGoToGroupEvent;
        private static OnRefreshContactsListViewEventHandler OnRefreshContactsListViewEvent;
        private static OnSaveAndNewContactEventHandler OnSaveAndNewContactEvent;
        private static OnCancelSaveEventHandler OnCancelSaveEvent;
        private static OnUpdateBankBalanceEventHandler OnUpdateBankBalanceEvent;
        private static OnBankAccountsChangedEventHandler OnBankAccountsChangedEvent;
        private static OnCloseBankAccountsListEventHandler OnCloseBankAccountsListEvent;
        private static OnSaveBankAccountEventHandler OnSaveBankAccountEvent;
        private static OnSaveAndCloseBankAccountEventHandler OnSaveAndCloseBankAccountEvent;
        private static OnViewBankAccountEventHandler OnViewBankAccountEvent;
        private static OnSaveContactEventHandler OnSaveContactEvent;

        /// <summary>
        /// The fields from here down to OnActionCancelledEvent back the public events declared at
        /// the end of this file. Their accessors read and write these fields directly, so a field
        /// and its event must keep the same delegate type.
        /// </summary>
        private static OnUpdateStatusBarImageEventHandler OnUpdateStatusBarImageEvent;
        private static OnUpdateStatusBarEventHandler OnUpdateStatusBarEvent;
        private static OnRefreshBackupDetailsEventHandler OnRefreshBackupDetailsEvent;
        private static OnNoWindowsAreOpenEventHandler OnNoWindowsAreOpenEvent;
        private static OnRefreshToolBarEventHandler OnRefreshToolBarEvent;
        private static OnNewActiveFormEventHandler OnNewActiveFormEvent;
        private static OnDisableApplicationEventHandler OnDisableApplicationEvent;
        private static OnRefreshApplicationEventHandler OnRefreshApplicationEvent;
        private static OnCloseOverviewEventHandler OnCloseOverviewEvent;
        private static OnEditCompanyEventHandler OnEditCompanyEvent;
        private static OnFilterFormsByCategoryEventHandler OnFilterFormsByCategoryEvent;
        private static OnShowOverviewsEventHandler OnShowOverviewsEvent;
        private static OnContinueEventHandler OnContinueEvent;
        private static OnActionCancelledEventHandler OnActionCancelledEvent;
        /// <summary>
        /// These names end in EventEvent: the field name is the notification name plus Event. C#
        /// resolves the field by this exact spelling, so a rename must cover the field, its
        /// accessor and every place that reads it in the same change, or the build fails.
        /// </summary>
        private static OnSaveAndCloseNominalRatesEventEventHandler OnSaveAndCloseNominalRatesEventEvent;
        private static OnSaveAndNewNominalRatesEventEventHandler OnSaveAndNewNominalRatesEventEvent;
        private static OnSaveNominalRatesEventEventHandler OnSaveNominalRatesEventEvent;
        private static OnNewPartnersEventEventHandler OnNewPartnersEventEvent;
        private static OnNewFixedAssetsEventEventHandler OnNewFixedAssetsEventEvent;
        private static OnAbandonNominalRatesEventEventHandler OnAbandonNominalRatesEventEvent;
        private static OnRefreshNominalRatesEventEventHandler OnRefreshNominalRatesEventEvent;
        private static OnOpenNominalRatesEventEventHandler OnOpenNominalRatesEventEvent;
        /// <summary>
        /// Unlike its neighbours, this field is not static. Handlers stored here belong to one Events
        /// instance and are not seen through a static member.
        /// </summary>
        private UpdateVATCodes OnUpdateVATCodesEventEvent;
        /// <summary>
        /// The fields are static again from here. OnAfterSaveCustomerEventEvent further down is the
        /// only other one without the static modifier.
        /// </summary>
        private static OnUpdateBinsEventEventHandler OnUpdateBinsEventEvent;
        private static OnUpdateUnitsEventEventHandler OnUpdateUnitsEventEvent;
        private static OnUpdateStockCatsEventEventHandler OnUpdateStockCatsEventEvent;
        private static OnNewInvoiceListReportEventHandler OnNewInvoiceListReportEvent;
        private static OnPrintInvoiceListReportEventHandler OnPrintInvoiceListReportEvent;
        private static OnViewInvoiceListReportEventHandler OnViewInvoiceListReportEvent;
        private static OnCloseInvoiceListReportEventHandler OnCloseInvoiceListReportEvent;
        private static OnCloseInvoiceListGridEventHandler OnCloseInvoiceListGridEvent;
        private static OnNewSupplierListReportEventHandler OnNewSupplierListReportEvent;
        private static OnPrintSupplierListReportEventHandler OnPrintSupplierListReportEvent;
        private static OnViewSupplierListReportEventHandler OnViewSupplierListReportEvent;
        private static OnCloseSupplierListReportEventHandler OnCloseSupplierListReportEvent;
        private static OnCloseSupplierListGridEventHandler OnCloseSupplierListGridEvent;
        private static OnNewCustomerListReportEventHandler OnNewCustomerListReportEvent;
        private static OnPrintCustomerListReportEventHandler OnPrintCustomerListReportEvent;
        private static OnViewCustomerListReportEventHandler OnViewCustomerListReportEvent;
        private static OnCloseCustomerListReportEventHandler OnCloseCustomerListReportEvent;
        private static OnCloseCustomerListGridEventHandler OnCloseCustomerListGridEvent;
        private static OnNewAuditTrailsReportEventHandler OnNewAuditTrailsReportEvent;
        private static OnPrintAuditTrailsReportEventHandler OnPrintAuditTrailsReportEvent;
        private static OnViewAuditTrailsReportEventHandler OnViewAuditTrailsReportEvent;
        private static OnCloseAuditTrailsReportEventHandler OnCloseAuditTrailsReportEvent;
        private static OnCloseAuditTrailsGridEventHandler OnCloseAuditTrailsGridEvent;
        private static OnCompanyRemovedFromLicenceEventHandler OnCompanyRemovedFromLicenceEvent;
        private static OnNewCompanyAddedToLicenceEventHandler OnNewCompanyAddedToLicenceEvent;
        private static OnReportSelectItemEventEventHandler OnReportSelectItemEventEvent;
        /// <summary>
        /// Like OnUpdateVATCodesEventEvent, this has no static modifier. Its delegate type,
        /// AfterSaveCustomerEvent, also has no EventHandler suffix. Code that reaches this list
        /// needs a particular Events object, and two Events objects keep separate lists.
        /// </summary>
        private AfterSaveCustomerEvent OnAfterSaveCustomerEventEvent;
        private static OnLoadToolBarEventEventHandler OnLoadToolBarEventEvent;
        private static OnCompanySelectionEventEventHandler OnCompanySelectionEventEvent;
        private static OnCompanySelectionChangedEventEventHandler OnCompanySelectionChangedEventEvent;
        private static OnAfterSaveContactEventEventHandler OnAfterSaveContactEventEvent;
        private static OnBeforeSaveContactEventEventHandler OnBeforeSaveContactEventEvent;
        private static OnSelectionChangedEventEventHandler OnSelectionChangedEventEvent;
        private static OnContactDetailsAlteredEventEventHandler OnContactDetailsAlteredEventEvent;
        private static OnSendContactIDEventEventHandler OnSendContactIDEventEvent;
        private static OnReportSupplierRemittanceEventEventHandler OnReportSupplierRemittanceEventEvent;
        private static OnSendNominalIDEventEventHandler OnSendNominalIDEventEvent;
        private static OnGenericFormActivateEventEventHandler OnGenericFormActivateEventEvent;
        private static OnGenericFormClosedEventEventHandler OnGenericFormClosedEventEvent;
        private static OnGenericFormClosingEventEventHandler OnGenericFormClosingEventEvent;
        private static OnPopulateWindowsControlEventEventHandler OnPopulateWindowsControlEventEvent;
        private static OnInitialiseWindowsControlEventEventHandler OnInitialiseWindowsControlEventEvent;
        private static OnKeyPressEventEventHandler OnKeyPressEventEvent;
        private static OnKeyUpEventEventHandler OnKeyUpEventEvent;
        private static OnFormHandleChangedEventEventHandler OnFormHandleChangedEventEvent;
        private static OnReportSupplierLedgerEventEventHandler OnReportSupplierLedgerEventEvent;
        private static OnRepopulateWindowsManagerEventEventHandler OnRepopulateWindowsManagerEventEvent;
        private static OnSendMDIlayoutEventEventHandler OnSendMDIlayoutEventEvent;
        private static OnUndockDockEventEventHandler OnUndockDockEventEvent;
        private static OnCategoryAreaChangedEventEventHandler OnCategoryAreaChangedEventEvent;
        private static OnCloseSavedFormEventEventHandler OnCloseSavedFormEventEvent;
        private static OnBRAROZOStartEventEventHandler OnBRAROZOStartEventEvent;
        private static OnChangeMadeEventEventHandler OnChangeMadeEventEvent;
        private static OnStockItemChangeEventEventHandler OnStockItemChangeEventEvent;
        private static OnStockItemPerBinChangeEventEventHandler OnStockItemPerBinChangeEventEvent;
        private static OnReportCustStatementEventEventHandler OnReportCustStatementEventEvent;
        private static OnStockItemSelectedEventEventHandler OnStockItemSelectedEventEvent;
        private static OnStockUnitSelectedEventEventHandler OnStockUnitSelectedEventEvent;
        private static OnStockBinSelectedEventEventHandler OnStockBinSelectedEventEvent;
        private static OnStockQtyDPChangeEventEventHandler OnStockQtyDPChangeEventEvent;
        private static OnStockPriceDPChangeEventEventHandler OnStockPriceDPChangeEventEvent;
        private static OnStockNewItemEventEventHandler OnStockNewItemEventEvent;
        private static OnStockSaveItemEventEventHandler OnStockSaveItemEventEvent;
        private static OnStockDeleteItemEventEventHandler OnStockDeleteItemEventEvent;
        private static OnStockOpenItemEventEventHandler OnStockOpenItemEventEvent;
        private static OnReportCustLedgerEventEventHandler OnReportCustLedgerEventEvent;
        private static OnStockGoodsReceivedEventEventHandler OnStockGoodsReceivedEventEvent;
        private static OnStockGoodsDispatchedEventEventHandler OnStockGoodsDispatchedEventEvent;
        private static OnStockViewCodeTablesEventEventHandler OnStockViewCodeTablesEventEvent;
        private static OnStockItemSelectedChangeEventEventHandler OnStockItemSelectedChangeEventEvent;
        private static OnStockSaveAndCloseEventEventHandler OnStockSaveAndCloseEventEvent;
        private static OnStockSaveAndNewEventEventHandler OnStockSaveAndNewEventEvent;
        private static OnStockDeleteRowEventEventHandler OnStockDeleteRowEventEvent;
        private static OnStockItemRefreshEventEventHandler OnStockItemRefreshEventEvent;
        private static OnStockLeadTimeChangeEventEventHandler OnStockLeadTimeChangeEventEvent;
        private static OnReportContactListDetailedEventEventHandler OnReportContactListDetailedEventEvent;
        private static OnStockReorderLevelChangeEventEventHandler OnStockReorderLevelChangeEventEvent;
        private static OnStockMinLevelChangeEventEventHandler OnStockMinLevelChangeEventEvent;
        private static OnStockMaxLevelChangeEventEventHandler OnStockMaxLevelChangeEventEvent;
        private static OnStockCodeTablesChangeEventEventHandler OnStockCodeTablesChangeEventEvent;
        private static OnStockTurnoverChangeEventEventHandler OnStockTurnoverChangeEventEvent;
        private static OnStockListRowChangeEventEventHandler OnStockListRowChangeEventEvent;
        private static OnStockAbandonChangesEventEventHandler OnStockAbandonChangesEventEvent;
        private static OnReportContactTurnoverEventHandler OnReportContactTurnoverEvent;
        private static OnNomTransGridUpdateEventEventHandler OnNomTransGridUpdateEventEvent;
        private static OnNomAccountSelectedEventEventHandler OnNomAccountSelectedEventEvent;
        private static OnJournalSaveAndCloseEventEventHandler OnJournalSaveAndCloseEventEvent;
        private static OnJournalSaveAndNewEventEventHandler OnJournalSaveAndNewEventEvent;
        private static OnJournalsClearEventEventHandler OnJournalsClearEventEvent;
        private static OnNominalOpenAccountEventEventHandler OnNominalOpenAccountEventEvent;
        private static OnNominalNewAccountEventEventHandler OnNominalNewAccountEventEvent;
        private static OnNominalSaveAccountEventEventHandler OnNominalSaveAccountEventEvent;
        private static OnNominalDeleteAccountEventEventHandler OnNominalDeleteAccountEventEvent;
        private static OnReportContactListEventEventHandler OnReportContactListEventEvent;
        private static OnNominalListViewRefreshEventHandler OnNominalListViewRefreshEvent;
        private static OnNomAccountSelectedChangeEventEventHandler OnNomAccountSelectedChangeEventEvent;
        private static OnNominalSaveAndCloseAccountEventEventHandler OnNominalSaveAndCloseAccountEventEvent;
        private static OnNominalSaveAndNewAccountEventEventHandler OnNominalSaveAndNewAccountEventEvent;
        private static OnNominalListAccountsEventEventHandler OnNominalListAccountsEventEvent;
        private static OnNominalListRowChangeEventEventHandler OnNominalListRowChangeEventEvent;
        private static OnNominalListViewShowAllEventEventHandler OnNominalListViewShowAllEventEvent;
        private static OnNominalAbandonChangesEventEventHandler OnNominalAbandonChangesEventEvent;
        private static OnVATCodeSelectedEventEventHandler OnVATCodeSelectedEventEvent;
        private static OnReportAgedDebtorsCreditorsEventEventHandler OnReportAgedDebtorsCreditorsEventEvent;
        private static OnVATCodeSelectedCashAccEventEventHandler OnVATCodeSelectedCashAccEventEvent;
        private static OnContactAccountSelectedEventHandler OnContactAccountSelectedEvent;
        private static OnBankAccountSelectedEventHandler OnBankAccountSelectedEvent;
        private static OnPSDiscSelectedEventEventHandler OnPSDiscSelectedEventEvent;
        private static OnECCodeSelectedEventEventHandler OnECCodeSelectedEventEvent;
        private static OnContactCategorySelectedEventEventHandler OnContactCategorySelectedEventEvent;
        private static OnInvoiceTypeSelectedEventEventHandler OnInvoiceTypeSelectedEventEvent;
        private static OnStockCategorySelectedEventEventHandler OnStockCategorySelectedEventEvent;
        private static OnReportContactHistoryEventEventHandler OnReportContactHistoryEventEvent;
        private static OnCreateContactEventEventHandler OnCreateContactEventEvent;
        private static OnCreateRemoteContactEventEventHandler OnCreateRemoteContactEventEvent;
        private static OnDeleteContactEventEventHandler OnDeleteContactEventEvent;
        private static OnViewContactEventEventHandler OnViewContactEventEvent;
        private static OnVATStatisticsReportEventEventHandler OnVATStatisticsReportEventEvent;
        private static OnSaveAndCloseContactEventEventHandler OnSaveAndCloseContactEventEvent;
        private static OnOpenCompanyEventEventHandler OnOpenCompanyEventEvent;
        private static OnNewCompanyEventEventHandler OnNewCompanyEventEvent;
        private static OnVAT101ReportEventEventHandler OnVAT101ReportEventEvent;
        private static OnReloadCompanyEventHandler OnReloadCompanyEvent;
        private static OnRegisterMigrateCompanyEventEventHandler OnRegisterMigrateCompanyEventEvent;
        private static OnRefreshCompanyListEventEventHandler OnRefreshCompanyListEventEvent;
        private static OnRefreshCompanyOverviewEventEventHandler OnRefreshCompanyOverviewEventEvent;
        private static OnRenameCompanyEventEventHandler OnRenameCompanyEventEvent;
        private static OnRenamedCompanyEventEventHandler OnRenamedCompanyEventEvent;
        private static OnDeleteCompanyEventEventHandler OnDeleteCompanyEventEvent;
        private static OnDeletedCompanyEventEventHandler OnDeletedCompanyEventEvent;
        private static OnGiveLicenceEventEventHandler OnGiveLicenceEventEvent;
        private static OnVAT100ReportEventEventHandler OnVAT100ReportEventEvent;
        private static OnGetLicenceEventEventHandler OnGetLicenceEventEvent;
        private static OnNewAddressEventEventHandler OnNewAddressEventEvent;
        private static OnDeleteAddressEventEventHandler OnDeleteAddressEventEvent;
        private static OnSetOpeningBalanceModeEventEventHandler OnSetOpeningBalanceModeEventEvent;
        private static OnSetClientSyncModeEventEventHandler OnSetClientSyncModeEventEvent;
        private static OnUpdateBalanceNowEventEventHandler OnUpdateBalanceNowEventEvent;
        private static OnSaveCompanyEventEventHandler OnSaveCompanyEventEvent;
        private static OnContactCategoriesEventEventHandler OnContactCategoriesEventEvent;
        private static OnDetailedVATReportEventEventHandler OnDetailedVATReportEventEvent;
        private static OnSaveContactCategoriesEventEventHandler OnSaveContactCategoriesEventEvent;
        private static OnSaveAndCloseContactCategoriesEventEventHandler OnSaveAndCloseContactCategoriesEventEvent;
        private static OnAbandonContactCategoryChangesEventEventHandler OnAbandonContactCategoryChangesEventEvent;
        private static OnRefeshContactCatListEventEventHandler OnRefeshContactCatListEventEvent;
        private static OnSaveAndCloseOpeningBalancesEventHandler OnSaveAndCloseOpeningBalancesEvent;
        private static OnReportPartnerShareProfitsEventEventHandler OnReportPartnerShareProfitsEventEvent;
        private static OnSaveAndNewOpeningBalancesEventHandler OnSaveAndNewOpeningBalancesEvent;
        private static OnAbandonOpeningBalancesEventHandler OnAbandonOpeningBalancesEvent;
        private static OnReportFixedAssetsEventEventHandler OnReportFixedAssetsEventEvent;
        private static OnNewCompanyCreatedEventHandler OnNewCompanyCreatedEvent;
        private static OnNewBankAccountEventEventHandler OnNewBankAccountEventEvent;
        private static OnDeleteBankAccountEventEventHandler OnDeleteBankAccountEventEvent;
        private static OnBankReconcileEventEventHandler OnBankReconcileEventEvent;
        private static OnBankRecSaveAndNewEventEventHandler OnBankRecSaveAndNewEventEvent;
        private static OnReportQuickFiguresEventEventHandler OnReportQuickFiguresEventEvent;
        private static OnBankRecSaveAndCloseEventEventHandler OnBankRecSaveAndCloseEventEvent;
        private static OnBankRecCancelEventEventHandler OnBankRecCancelEventEvent;
        private static OnBankRecPrintEventEventHandler OnBankRecPrintEventEvent;
        private static OnBankRecAdjustmentEventEventHandler OnBankRecAdjustmentEventEvent;
        private static OnBankRecRefreshListEventEventHandler OnBankRecRefreshListEventEvent;
        private static OnBankTransferEventEventHandler OnBankTransferEventEvent;
        private static OnBankTransSaveAndNewEventEventHandler OnBankTransSaveAndNewEventEvent;
        private static OnReportControlAccountsEventEventHandler OnReportControlAccountsEventEvent;
        private static OnBankTransSaveAndCloseEventEventHandler OnBankTransSaveAndCloseEventEvent;
        private static OnBankTransCancelEventEventHandler OnBankTransCancelEventEvent;
        private static OnSaveAndNewReceiptEventEventHandler OnSaveAndNewReceiptEventEvent;
        private static OnSaveAndCloseReceiptEventEventHandler OnSaveAndCloseReceiptEventEvent;
        private static OnReportNominalLedgerEventEventHandler OnReportNominalLedgerEventEvent;
        private static OnReceiptPostedEventEventHandler OnReceiptPostedEventEvent;
        private static OnPaymentPostedEventEventHandler OnPaymentPostedEventEvent;
        private static OnClearReceiptEventEventHandler OnClearReceiptEventEvent;
        private static OnReportNominalCodesListEventEventHandler OnReportNominalCodesListEventEvent;
        /// <summary>
        /// These three fields, and their delegate types, begin with a lower-case on. C# names are
        /// case-sensitive, so references must match this spelling exactly.
        /// </summary>
        private static onAutoAllocateReceiptEventEventHandler onAutoAllocateReceiptEventEvent;
        private static onWithdrawUnallocatedReceiptEventEventHandler onWithdrawUnallocatedReceiptEventEvent;
        private static OnReportNominalTrialBalanceAllEventEventHandler OnReportNominalTrialBalanceAllEventEvent;
        private static onEndPayslipReceiptEventEventHandler onEndPayslipReceiptEventEvent;
        private static OnSaveAndNewGoodsOrServiceInvoiceEventEventHandler OnSaveAndNewGoodsOrServiceInvoiceEventEvent;
        private static OnReportNominalTrialBalanceActiveEventEventHandler OnReportNominalTrialBalanceActiveEventEvent;
        private static OnSaveAndNewManualOrPurchaseInvoiceEventEventHandler OnSaveAndNewManualOrPurchaseInvoiceEventEvent;
        private static OnSaveAndCloseGoodsOrServiceInvoiceEventEventHandler OnSaveAndCloseGoodsOrServiceInvoiceEventEvent;
        private static OnReportStockAuditTrailsEventEventHandler OnReportStockAuditTrailsEventEvent;
        private static OnSaveAndCloseManualOrPurchaseInvoiceEventEventHandler OnSaveAndCloseManualOrPurchaseInvoiceEventEvent;
        private static OnReportStockCodeTablesEventEventHandler OnReportStockCodeTablesEventEvent;
        private static OnAbandonManualOrPurchaseInvoiceEventEventHandler OnAbandonManualOrPurchaseInvoiceEventEvent;
        private static OnAbandonGoodsOrServiceInvoiceEventEventHandler OnAbandonGoodsOrServiceInvoiceEventEvent;
        private static OnReportStockPriceListEventEventHandler OnReportStockPriceListEventEvent;
        private static OnOpenInvoiceInInvoiceListEventHandler OnOpenInvoiceInInvoiceListEvent;
        private static OnReportStockReorderListEventEventHandler OnReportStockReorderListEventEvent;
        private static OnCancelInvoiceInInvoiceListEventHandler OnCancelInvoiceInInvoiceListEvent;
        private static OnModifyInvoiceInInvoiceListEventHandler OnModifyInvoiceInInvoiceListEvent;
        private static OnReportStockTurnoverEventEventHandler OnReportStockTurnoverEventEvent;
        private static OnPrintInvoiceInInvoiceListEventHandler OnPrintInvoiceInInvoiceListEvent;
        private static OnPrintBatchInInvoiceListEventHandler OnPrintBatchInInvoiceListEvent;
        private static OnReportStockValuationEventEventHandler OnReportStockValuationEventEvent;
        private static OnExportToExcelToolClickEventEventHandler OnExportToExcelToolClickEventEvent;
        private static OnNewSalesInvoiceSavedEventHandler OnNewSalesInvoiceSavedEvent;
        private static OnReportStockCodesListPerBinEventEventHandler OnReportStockCodesListPerBinEventEvent;
        private static OnNewPurchaseInvoiceSavedEventHandler OnNewPurchaseInvoiceSavedEvent;
        private static OnReportStockCodesListEventEventHandler OnReportStockCodesListEventEvent;
        private static OnSaveInvoiceOptionsEventEventHandler OnSaveInvoiceOptionsEventEvent;
        private static OnCalculateInvoiceNetEventEventHandler OnCalculateInvoiceNetEventEvent;
        /// <summary>
        /// Unlike the events below, this is a plain public field. Code outside the class can invoke
        /// it directly or overwrite it with =, which drops every handler already attached. += and
        /// -= on it go through no accessor, so they do not take the type lock the events use.
        /// </summary>
        public static delItemChanged ItemChanged;
        /// <summary>
        /// The explicit accessors let code in this class read OnCloseOverviewEvent directly, while
        /// outside code can only add or remove handlers. For example, subscribing A then B makes
        /// the field null, then A, then the list [A, B]. Raising then calls A first and B second.
        /// </summary>
        public static event OnCloseOverviewEventHandler OnCloseOverview
        {
            // On a static member, MethodImplOptions.Synchronized locks the Events Type object for
            // the whole accessor. Every static add and remove in this class shares that one lock.
            // Any other code that locks typeof(Events) also competes for it.
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add
            {
                // Delegate.Combine returns the other argument when one is null, so the first
                // subscriber is stored as-is. Later ones produce a new multicast delegate. The
                // cast is needed because Combine returns the base Delegate type.
                OnCloseOverviewEvent = (OnCloseOverviewEventHandler)System.Delegate.Combine(OnCloseOverviewEvent, value);
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove
            {
                // Delegate.Remove takes out the last occurrence of value's invocation list. If
                // value is not found, the field is left unchanged and no exception is thrown. If
                // it was the only handler, the field returns to null.
                OnCloseOverviewEvent = (OnCloseOverviewEventHandler)System.Delegate.Remove(OnCloseOverviewEvent, value);
            }
        }

        /// <summary>
        /// Subscribing the same handler twice stores it twice. For example, A then A gives [A, A],
        /// so one raise runs A twice. A single -= A leaves [A], and a second -= is needed to empty
        /// the list.
        /// </summary>
        public static event OnEditCompanyEventHandler OnEditCompany
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add
            {
                // A null value leaves the field as it was, because Combine(field, null) returns
                // the field.
                OnEditCompanyEvent = (OnEditCompanyEventHandler)System.Delegate.Combine(OnEditCompanyEvent, value);
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove
            {
                // When value is itself a multicast delegate, Remove matches it only as a
                // contiguous run. For example, [A, B, C] minus [A, B] gives [C], but [A, B, C]
                // minus [A, C] is unchanged because A and C are not adjacent.
                OnEditCompanyEvent = (OnEditCompanyEventHandler)System.Delegate.Remove(OnEditCompanyEvent, value);
            }
        }

        /// <summary>
        /// When this is raised, handlers run in subscription order on the raising thread. If one
        /// handler throws, the handlers after it in the list are not called for that raise, and the
        /// exception goes to the code that raised it.
        /// </summary>
        public static event OnRefreshApplicationEventHandler OnRefreshApplication
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add
            {
                // The old delegate is never modified; a new one replaces it. Any copy already
                // taken by raising code therefore keeps the membership it had when it was read.
                OnRefreshApplicationEvent = (OnRefreshApplicationEventHandler)System.Delegate.Combine(OnRefreshApplicationEvent, value);
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove
            {
                // If a handler is removed while a raise is running, the copy being invoked still
                // contains it. The removed handler can therefore be called once more after its -=
                // returns.
                OnRefreshApplicationEvent = (OnRefreshApplicationEventHandler)System.Delegate.Remove(OnRefreshApplicationEvent, value);
            }
        }

        /// <summary>
        /// Because the list is static, every subscriber receives every raise of this notification.
        /// Nothing in these accessors limits a call to the form or company that triggered it, so
        /// any filtering has to happen inside the handlers.
        /// </summary>
        public static event OnFilterFormsByCategoryEventHandler OnFilterFormsByCategory
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add
            {
                // The lock covers both reading and writing OnFilterFormsByCategoryEvent here. Two
                // forms subscribing at the same moment therefore cannot both build their list from
                // the same old value and lose one handler.
                OnFilterFormsByCategoryEvent = (OnFilterFormsByCategoryEventHandler)System.Delegate.Combine(OnFilterFormsByCategoryEvent, value);
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove
            {
                OnFilterFormsByCategoryEvent = (OnFilterFormsByCategoryEventHandler)System.Delegate.Remove(OnFilterFormsByCategoryEvent, value);
            }
        }

        /// <summary>
        /// Delegate equality compares the target object as well as the method. If two open forms
        /// each subscribe their own instance method, the list holds two entries, and removing the
        /// first form's handler leaves the second one in place.
        /// </summary>
        public static event OnDisableApplicationEventHandler OnDisableApplication
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add
            {
                OnDisableApplicationEvent = (OnDisableApplicationEventHandler)System.Delegate.Combine(OnDisableApplicationEvent, value);
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove
            {
                OnDisableApplicationEvent = (OnDisableApplicationEventHandler)System.Delegate.Remove(OnDisableApplicationEvent, value);
            }
        }

        /// <summary>
        /// Neither accessor deals with threads. Handlers run on whatever thread invokes the field,
        /// so a handler that touches Windows Forms controls while the raise comes from a worker
        /// thread has to switch to the UI thread itself.
        /// </summary>
        public static event OnNewActiveFormEventHandler OnNewActiveForm
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add
            {
                // Only the assignment is guarded. Reading OnNewActiveFormEvent to raise it takes
                // no lock, and the accessors do not wait for raises in progress.
                OnNewActiveFormEvent = (OnNewActiveFormEventHandler)System.Delegate.Combine(OnNewActiveFormEvent, value);
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove
            {
                OnNewActiveFormEvent = (OnNewActiveFormEventHandler)System.Delegate.Remove(OnNewActiveFormEvent, value);
            }
        }

        /// <summary>
        /// Raising takes no lock, so a handler may add or remove handlers on this or any other
        /// event in this class while it runs. The change applies from the next raise, not to the
        /// current one.
        /// </summary>
        public static event OnShowOverviewsEventHandler OnShowOverviews
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add
            {
                // The lock is re-entrant. A handler that subscribes while it is itself inside
                // another Events accessor on the same thread does not deadlock.
                OnShowOverviewsEvent = (OnShowOverviewsEventHandler)System.Delegate.Combine(OnShowOverviewsEvent, value);
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove
            {
                OnShowOverviewsEvent = (OnShowOverviewsEventHandler)System.Delegate.Remove(OnShowOverviewsEvent, value);
            }
        }

        /// <summary>
        /// Two separately written lambda expressions compile to different methods and never compare
        /// equal. To remove a lambda handler later, keep the exact delegate instance in a variable
        /// and pass that to -=.
        /// </summary>
        public static event OnRefreshToolBarEventHandler OnRefreshToolBar
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add
            {
                OnRefreshToolBarEvent = (OnRefreshToolBarEventHandler)System.Delegate.Combine(OnRefreshToolBarEvent, value);
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove
            {
                // If -= receives a fresh lambda that equals nothing in the list, Remove returns
                // the field unchanged and the original handler stays subscribed.
                OnRefreshToolBarEvent = (OnRefreshToolBarEventHandler)System.Delegate.Remove(OnRefreshToolBarEvent, value);
            }
        }

        /// <summary>
        /// A method-group subscription such as += Handler creates a new delegate each time, but it
        /// equals any other delegate built from the same method and target. So -= Handler removes
        /// an earlier += Handler.
        /// </summary>
        public static event OnContinueEventHandler OnContinue
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add
            {
                OnContinueEvent = (OnContinueEventHandler)System.Delegate.Combine(OnContinueEvent, value);
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove
            {
                // Removing from an empty list is harmless: Delegate.Remove with a null source
                // returns null, so the field simply stays null.
                OnContinueEvent = (OnContinueEventHandler)System.Delegate.Remove(OnContinueEvent, value);
            }
        }

        /// <summary>
        /// A static method subscribed here has no target object, so it stays attached independently
        /// of any form's lifetime until it is removed explicitly.
        /// </summary>
        public static event OnNoWindowsAreOpenEventHandler OnNoWindowsAreOpen
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add
            {
                OnNoWindowsAreOpenEvent = (OnNoWindowsAreOpenEventHandler)System.Delegate.Combine(OnNoWindowsAreOpenEvent, value);
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove
            {
                OnNoWindowsAreOpenEvent = (OnNoWindowsAreOpenEventHandler)System.Delegate.Remove(OnNoWindowsAreOpenEvent, value);
            }
        }

        /// <summary>
        /// Each += needs a matching -=. For example, if a form subscribes every time it opens but
        /// never unsubscribes, opening it three times leaves three entries. The next raise then
        /// runs all three, two of them on forms already closed.
        /// </summary>
        public static event OnRefreshBackupDetailsEventHandler OnRefreshBackupDetails
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add
            {
                // Combine copies the existing invocation list into the new delegate, so each
                // subscribe costs time proportional to the current number of handlers.
                OnRefreshBackupDetailsEvent = (OnRefreshBackupDetailsEventHandler)System.Delegate.Combine(OnRefreshBackupDetailsEvent, value);
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove
            {
                OnRefreshBackupDetailsEvent = (OnRefreshBackupDetailsEventHandler)System.Delegate.Remove(OnRefreshBackupDetailsEvent, value);
            }
        }

        /// <summary>
        /// The public event exposes only add and remove. Code outside Events cannot invoke
        /// OnActionCancelledEvent or set it to null through this member.
        /// </summary>
        public static event OnActionCancelledEventHandler OnActionCancelled
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add
            {
                // The delegate type on both sides of Combine is OnActionCancelledEventHandler, so
                // the cast back always succeeds. A value of another delegate type is rejected at
                // compile time by the event's declared type.
                OnActionCancelledEvent = (OnActionCancelledEventHandler)System.Delegate.Combine(OnActionCancelledEvent, value);
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove
            {
                OnActionCancelledEvent = (OnActionCancelledEventHandler)System.Delegate.Remove(OnActionCancelledEvent, value);
            }
        }

        /// <summary>
        /// Like every accessor in this class, this one is static. Subscribers use
        /// Events.OnUpdateStatusBar without an instance, and all of them share the single list in
        /// OnUpdateStatusBarEvent.
        /// </summary>
        public static event OnUpdateStatusBarEventHandler OnUpdateStatusBar
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add
            {
                OnUpdateStatusBarEvent = (OnUpdateStatusBarEventHandler)System.Delegate.Combine(OnUpdateStatusBarEvent, value);
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove
            {
                // Removal finds the handler by equality, not by reference. Any delegate with the
                // same target and method removes the last matching entry.
                OnUpdateStatusBarEvent = (OnUpdateStatusBarEventHandler)System.Delegate.Remove(OnUpdateStatusBarEvent, value);
            }
        }

        /// <summary>
        /// The image and text status bar notifications have separate fields and lists. A handler
        /// subscribed to one does not receive raises of the other.
        /// </summary>
        public static event OnUpdateStatusBarImageEventHandler OnUpdateStatusBarImage
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add
            {
                OnUpdateStatusBarImageEvent = (OnUpdateStatusBarImageEventHandler)System.Delegate.Combine(OnUpdateStatusBarImageEvent, value);
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove
            {
                // After the last handler is removed this field is null again, so code that raises
                // it must handle the empty case every time, not only before the first
                // subscription.
                OnUpdateStatusBarImageEvent = (OnUpdateStatusBarImageEventHandler)System.Delegate.Remove(OnUpdateStatusBarImageEvent, value);
            }
        }
    }
}
