using System;

namespace BRAROZO.SME.Financials.Win.Events
{
	public partial class Events
	{

        /// <summary>
        /// Each notification is a pair: a public delegate type taking (sender, typed args) and a
        /// private static field holding the combined handlers. All fields below are static, so
        /// there is one subscriber list per notification for the whole application. The exceptions
        /// are the two instance fields marked further down.
        /// </summary>
        public delegate void OnSendLicenseValidityEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnSendLicenseValidityEventArgs e);
        /// <summary>
        /// Raising code should copy a field like this into a local, test it for null, and invoke
        /// the local. The field is replaced, not mutated, on every add or remove, so the local
        /// stays a consistent list even if a handler unsubscribes during the call.
        /// </summary>
        private static OnSendLicenseValidityEventHandler OnSendLicenseValidityEvent;
        public delegate void OnCentralHasMovedEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnCentralHasMovedEventArgs e);
        private static OnCentralHasMovedEventHandler OnCentralHasMovedEvent;
        public delegate void OnCancelFormCloseEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnCancelFormCloseEventArgs e);
        private static OnCancelFormCloseEventHandler OnCancelFormCloseEvent;
        public delegate void OnCancelAppCloseEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnCancelAppCloseEventArgs e);
        private static OnCancelAppCloseEventHandler OnCancelAppCloseEvent;
        public delegate void OnCreateRemoteJournalEntryEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnCreateRemoteJournalEntryEventArgs e);
        private static OnCreateRemoteJournalEntryEventHandler OnCreateRemoteJournalEntryEvent;
        public delegate void OnCreateRemoteServiceInvoiceEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnCreateRemoteServiceInvoiceEventArgs e);
        private static OnCreateRemoteServiceInvoiceEventHandler OnCreateRemoteServiceInvoiceEvent;
        public delegate void OnCreateRemoteTradingInvoiceEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnCreateRemoteTradingInvoiceEventArgs e);
        private static OnCreateRemoteTradingInvoiceEventHandler OnCreateRemoteTradingInvoiceEvent;
        public delegate void OnCreateRemotePurchaseInvoiceEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnCreateRemotePurchaseInvoiceEventArgs e);
        private static OnCreateRemotePurchaseInvoiceEventHandler OnCreateRemotePurchaseInvoiceEvent;
        public delegate void OnCreateRemoteManualInvoiceEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnCreateRemoteManualInvoiceEventArgs e);
        private static OnCreateRemoteManualInvoiceEventHandler OnCreateRemoteManualInvoiceEvent;
        public delegate void OnRefreshContactScreenEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnRefreshContactScreenEventArgs e);
        private static OnRefreshContactScreenEventHandler OnRefreshContactScreenEvent;
        public delegate void OnGoToGroupEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnGoToGroupEventArgs e);
        private static OnGoToGroupEventHandler OnGoToGroupEvent;
        public delegate void OnRefreshContactsListViewEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnRefreshContactsListViewEventArgs e);
        private static OnRefreshContactsListViewEventHandler OnRefreshContactsListViewEvent;
        public delegate void OnSaveAndNewContactEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnSaveAndNewContactEventArgs e);
        private static OnSaveAndNewContactEventHandler OnSaveAndNewContactEvent;
        public delegate void OnCancelSaveEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnCancelSaveEventArgs e);
        private static OnCancelSaveEventHandler OnCancelSaveEvent;
        public delegate void OnUpdateBankBalanceEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnUpdateBankBalanceEventArgs e);
        private static OnUpdateBankBalanceEventHandler OnUpdateBankBalanceEvent;
        public delegate void OnBankAccountsChangedEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnBankAccountsChangedEventArgs e);
        private static OnBankAccountsChangedEventHandler OnBankAccountsChangedEvent;
        public delegate void OnCloseBankAccountsListEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnCloseBankAccountsListEventArgs e);
        private static OnCloseBankAccountsListEventHandler OnCloseBankAccountsListEvent;
        public delegate void OnSaveBankAccountEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnSaveBankAccountEventArgs e);
        private static OnSaveBankAccountEventHandler OnSaveBankAccountEvent;
        public delegate void OnSaveAndCloseBankAccountEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnSaveAndCloseBankAccountEventArgs e);
        private static OnSaveAndCloseBankAccountEventHandler OnSaveAndCloseBankAccountEvent;
        public delegate void OnViewBankAccountEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnViewBankAccountEventArgs e);
        private static OnViewBankAccountEventHandler OnViewBankAccountEvent;
        public delegate void OnSaveContactEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnSaveContactEventArgs e);
        private static OnSaveContactEventHandler OnSaveContactEvent;

        public delegate void OnUpdateStatusBarImageEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnUpdateStatusBarImageEventArgs e);
        private static OnUpdateStatusBarImageEventHandler OnUpdateStatusBarImageEvent;
        public delegate void OnUpdateStatusBarEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnUpdateStatusBarEventArgs e);
        private static OnUpdateStatusBarEventHandler OnUpdateStatusBarEvent;
        public delegate void OnRefreshBackupDetailsEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnRefreshBackupDetailsEventArgs e);
        private static OnRefreshBackupDetailsEventHandler OnRefreshBackupDetailsEvent;
        public delegate void OnNoWindowsAreOpenEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnNoWindowsAreOpenEventArgs e);
        private static OnNoWindowsAreOpenEventHandler OnNoWindowsAreOpenEvent;
        public delegate void OnRefreshToolBarEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnRefreshToolBarEventArgs e);
        private static OnRefreshToolBarEventHandler OnRefreshToolBarEvent;
        public delegate void OnNewActiveFormEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnNewActiveFormEventArgs e);
        private static OnNewActiveFormEventHandler OnNewActiveFormEvent;
        public delegate void OnDisableApplicationEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnDisableApplicationEventArgs e);
        private static OnDisableApplicationEventHandler OnDisableApplicationEvent;
        public delegate void OnRefreshApplicationEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnRefreshApplicationEventArgs e);
        private static OnRefreshApplicationEventHandler OnRefreshApplicationEvent;
        public delegate void OnCloseOverviewEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnCloseOverviewEventArgs e);
        private static OnCloseOverviewEventHandler OnCloseOverviewEvent;
        public delegate void OnEditCompanyEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnEditCompanyEventArgs e);
        private static OnEditCompanyEventHandler OnEditCompanyEvent;
        public delegate void OnFilterFormsByCategoryEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnFilterFormsByCategoryEventArgs e);
        private static OnFilterFormsByCategoryEventHandler OnFilterFormsByCategoryEvent;
        public delegate void OnShowOverviewsEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnShowOverviewsEventArgs e);
        private static OnShowOverviewsEventHandler OnShowOverviewsEvent;
        public delegate void OnContinueEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnContinueEventArgs e);
        private static OnContinueEventHandler OnContinueEvent;
        public delegate void OnActionCancelledEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnActionCancelledEventArgs e);
        private static OnActionCancelledEventHandler OnActionCancelledEvent;
        public delegate void OnSaveAndCloseNominalRatesEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnSaveAndCloseNominalRatesEventEventArgs e);
        private static OnSaveAndCloseNominalRatesEventEventHandler OnSaveAndCloseNominalRatesEventEvent;
        public delegate void OnSaveAndNewNominalRatesEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnSaveAndNewNominalRatesEventEventArgs e);
        private static OnSaveAndNewNominalRatesEventEventHandler OnSaveAndNewNominalRatesEventEvent;
        public delegate void OnSaveNominalRatesEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnSaveNominalRatesEventEventArgs e);
        private static OnSaveNominalRatesEventEventHandler OnSaveNominalRatesEventEvent;
        public delegate void OnNewPartnersEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnNewPartnersEventEventArgs e);
        private static OnNewPartnersEventEventHandler OnNewPartnersEventEvent;
        public delegate void OnNewFixedAssetsEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnNewFixedAssetsEventEventArgs e);
        private static OnNewFixedAssetsEventEventHandler OnNewFixedAssetsEventEvent;
        public delegate void OnAbandonNominalRatesEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnAbandonNominalRatesEventEventArgs e);
        private static OnAbandonNominalRatesEventEventHandler OnAbandonNominalRatesEventEvent;
        public delegate void OnRefreshNominalRatesEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnRefreshNominalRatesEventEventArgs e);
        private static OnRefreshNominalRatesEventEventHandler OnRefreshNominalRatesEventEvent;
        public delegate void OnOpenNominalRatesEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnOpenNominalRatesEventEventArgs e);
        private static OnOpenNominalRatesEventEventHandler OnOpenNominalRatesEventEvent;
        /// <summary>
        /// Unlike its neighbours, this field is not static and has no delegate type declared beside
        /// it. Handlers stored here belong to one Events instance and are not seen through a static
        /// member.
        /// </summary>
        private UpdateVATCodes OnUpdateVATCodesEventEvent;
        public delegate void OnUpdateBinsEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnUpdateBinsEventEventArgs e);
        private static OnUpdateBinsEventEventHandler OnUpdateBinsEventEvent;
        public delegate void OnUpdateUnitsEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnUpdateUnitsEventEventArgs e);
        private static OnUpdateUnitsEventEventHandler OnUpdateUnitsEventEvent;
        public delegate void OnUpdateStockCatsEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnUpdateStockCatsEventEventArgs e);
        private static OnUpdateStockCatsEventEventHandler OnUpdateStockCatsEventEvent;
        public delegate void OnNewInvoiceListReportEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnNewInvoiceListReportEventArgs e);
        private static OnNewInvoiceListReportEventHandler OnNewInvoiceListReportEvent;
        public delegate void OnPrintInvoiceListReportEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnPrintInvoiceListReportEventArgs e);
        private static OnPrintInvoiceListReportEventHandler OnPrintInvoiceListReportEvent;
        public delegate void OnViewInvoiceListReportEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnViewInvoiceListReportEventArgs e);
        private static OnViewInvoiceListReportEventHandler OnViewInvoiceListReportEvent;
        public delegate void OnCloseInvoiceListReportEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnCloseInvoiceListReportEventArgs e);
        private static OnCloseInvoiceListReportEventHandler OnCloseInvoiceListReportEvent;
        public delegate void OnCloseInvoiceListGridEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnCloseInvoiceListGridEventArgs e);
        private static OnCloseInvoiceListGridEventHandler OnCloseInvoiceListGridEvent;
        public delegate void OnNewSupplierListReportEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnNewSupplierListReportEventArgs e);
        private static OnNewSupplierListReportEventHandler OnNewSupplierListReportEvent;
        public delegate void OnPrintSupplierListReportEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnPrintSupplierListReportEventArgs e);
        private static OnPrintSupplierListReportEventHandler OnPrintSupplierListReportEvent;
        public delegate void OnViewSupplierListReportEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnViewSupplierListReportEventArgs e);
        private static OnViewSupplierListReportEventHandler OnViewSupplierListReportEvent;
        public delegate void OnCloseSupplierListReportEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnCloseSupplierListReportEventArgs e);
        private static OnCloseSupplierListReportEventHandler OnCloseSupplierListReportEvent;
        public delegate void OnCloseSupplierListGridEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnCloseSupplierListGridEventArgs e);
        private static OnCloseSupplierListGridEventHandler OnCloseSupplierListGridEvent;
        public delegate void OnNewCustomerListReportEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnNewCustomerListReportEventArgs e);
        private static OnNewCustomerListReportEventHandler OnNewCustomerListReportEvent;
        public delegate void OnPrintCustomerListReportEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnPrintCustomerListReportEventArgs e);
        private static OnPrintCustomerListReportEventHandler OnPrintCustomerListReportEvent;
        public delegate void OnViewCustomerListReportEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnViewCustomerListReportEventArgs e);
        private static OnViewCustomerListReportEventHandler OnViewCustomerListReportEvent;
        public delegate void OnCloseCustomerListReportEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnCloseCustomerListReportEventArgs e);
        private static OnCloseCustomerListReportEventHandler OnCloseCustomerListReportEvent;
        public delegate void OnCloseCustomerListGridEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnCloseCustomerListGridEventArgs e);
        private static OnCloseCustomerListGridEventHandler OnCloseCustomerListGridEvent;
        public delegate void OnNewAuditTrailsReportEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnNewAuditTrailsReportEventArgs e);
        private static OnNewAuditTrailsReportEventHandler OnNewAuditTrailsReportEvent;
        public delegate void OnPrintAuditTrailsReportEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnPrintAuditTrailsReportEventArgs e);
        private static OnPrintAuditTrailsReportEventHandler OnPrintAuditTrailsReportEvent;
        public delegate void OnViewAuditTrailsReportEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnViewAuditTrailsReportEventArgs e);
        private static OnViewAuditTrailsReportEventHandler OnViewAuditTrailsReportEvent;
        public delegate void OnCloseAuditTrailsReportEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnCloseAuditTrailsReportEventArgs e);
        private static OnCloseAuditTrailsReportEventHandler OnCloseAuditTrailsReportEvent;
        public delegate void OnCloseAuditTrailsGridEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnCloseAuditTrailsGridEventArgs e);
        private static OnCloseAuditTrailsGridEventHandler OnCloseAuditTrailsGridEvent;
        public delegate void OnCompanyRemovedFromLicenceEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnCompanyRemovedFromLicenceEventArgs e);
        private static OnCompanyRemovedFromLicenceEventHandler OnCompanyRemovedFromLicenceEvent;
        public delegate void OnNewCompanyAddedToLicenceEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnNewCompanyAddedToLicenceEventArgs e);
        private static OnNewCompanyAddedToLicenceEventHandler OnNewCompanyAddedToLicenceEvent;
        public delegate void OnReportSelectItemEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnReportSelectItemEventEventArgs e);
        private static OnReportSelectItemEventEventHandler OnReportSelectItemEventEvent;
        /// <summary>
        /// This is also an instance field, not a static one. Its subscriber list is separate for
        /// every Events object, while the other notifications share one list process-wide.
        /// </summary>
        private AfterSaveCustomerEvent OnAfterSaveCustomerEventEvent;
        public delegate void OnLoadToolBarEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnLoadToolBarEventEventArgs e);
        private static OnLoadToolBarEventEventHandler OnLoadToolBarEventEvent;
        public delegate void OnCompanySelectionEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnCompanySelectionEventEventArgs e);
        private static OnCompanySelectionEventEventHandler OnCompanySelectionEventEvent;
        public delegate void OnCompanySelectionChangedEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnCompanySelectionChangedEventEventArgs e);
        private static OnCompanySelectionChangedEventEventHandler OnCompanySelectionChangedEventEvent;
        public delegate void OnAfterSaveContactEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnAfterSaveContactEventEventArgs e);
        private static OnAfterSaveContactEventEventHandler OnAfterSaveContactEventEvent;
        public delegate void OnBeforeSaveContactEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnBeforeSaveContactEventEventArgs e);
        private static OnBeforeSaveContactEventEventHandler OnBeforeSaveContactEventEvent;
        public delegate void OnSelectionChangedEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnSelectionChangedEventEventArgs e);
        private static OnSelectionChangedEventEventHandler OnSelectionChangedEventEvent;
        public delegate void OnContactDetailsAlteredEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnContactDetailsAlteredEventEventArgs e);
        private static OnContactDetailsAlteredEventEventHandler OnContactDetailsAlteredEventEvent;
        public delegate void OnSendContactIDEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnSendContactIDEventEventArgs e);
        private static OnSendContactIDEventEventHandler OnSendContactIDEventEvent;
        public delegate void OnReportSupplierRemittanceEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnReportSupplierRemittanceEventEventArgs e);
        private static OnReportSupplierRemittanceEventEventHandler OnReportSupplierRemittanceEventEvent;
        public delegate void OnSendNominalIDEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnSendNominalIDEventEventArgs e);
        private static OnSendNominalIDEventEventHandler OnSendNominalIDEventEvent;
        public delegate void OnGenericFormActivateEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnGenericFormActivateEventEventArgs e);
        private static OnGenericFormActivateEventEventHandler OnGenericFormActivateEventEvent;
        public delegate void OnGenericFormClosedEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnGenericFormClosedEventEventArgs e);
        private static OnGenericFormClosedEventEventHandler OnGenericFormClosedEventEvent;
        public delegate void OnGenericFormClosingEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnGenericFormClosingEventEventArgs e);
        private static OnGenericFormClosingEventEventHandler OnGenericFormClosingEventEvent;
        public delegate void OnPopulateWindowsControlEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnPopulateWindowsControlEventEventArgs e);
        private static OnPopulateWindowsControlEventEventHandler OnPopulateWindowsControlEventEvent;
        public delegate void OnInitialiseWindowsControlEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnInitialiseWindowsControlEventEventArgs e);
        private static OnInitialiseWindowsControlEventEventHandler OnInitialiseWindowsControlEventEvent;
        public delegate void OnKeyPressEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnKeyPressEventEventArgs e);
        private static OnKeyPressEventEventHandler OnKeyPressEventEvent;
        public delegate void OnKeyUpEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnKeyUpEventEventArgs e);
        private static OnKeyUpEventEventHandler OnKeyUpEventEvent;
        public delegate void OnFormHandleChangedEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnFormHandleChangedEventEventArgs e);
        private static OnFormHandleChangedEventEventHandler OnFormHandleChangedEventEvent;
        public delegate void OnReportSupplierLedgerEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnReportSupplierLedgerEventEventArgs e);
        private static OnReportSupplierLedgerEventEventHandler OnReportSupplierLedgerEventEvent;
        public delegate void OnRepopulateWindowsManagerEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnRepopulateWindowsManagerEventEventArgs e);
        private static OnRepopulateWindowsManagerEventEventHandler OnRepopulateWindowsManagerEventEvent;
        public delegate void OnSendMDIlayoutEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnSendMDIlayoutEventEventArgs e);
        private static OnSendMDIlayoutEventEventHandler OnSendMDIlayoutEventEvent;
        public delegate void OnUndockDockEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnUndockDockEventEventArgs e);
        private static OnUndockDockEventEventHandler OnUndockDockEventEvent;
        public delegate void OnCategoryAreaChangedEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnCategoryAreaChangedEventEventArgs e);
        private static OnCategoryAreaChangedEventEventHandler OnCategoryAreaChangedEventEvent;
        public delegate void OnCloseSavedFormEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnCloseSavedFormEventEventArgs e);
        private static OnCloseSavedFormEventEventHandler OnCloseSavedFormEventEvent;
        public delegate void OnBRAROZOStartEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnBRAROZOStartEventEventArgs e);
        private static OnBRAROZOStartEventEventHandler OnBRAROZOStartEventEvent;
        public delegate void OnChangeMadeEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnChangeMadeEventEventArgs e);
        private static OnChangeMadeEventEventHandler OnChangeMadeEventEvent;
        public delegate void OnStockItemChangeEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnStockItemChangeEventEventArgs e);
        private static OnStockItemChangeEventEventHandler OnStockItemChangeEventEvent;
        public delegate void OnStockItemPerBinChangeEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnStockItemPerBinChangeEventEventArgs e);
        private static OnStockItemPerBinChangeEventEventHandler OnStockItemPerBinChangeEventEvent;
        public delegate void OnReportCustStatementEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnReportCustStatementEventEventArgs e);
        private static OnReportCustStatementEventEventHandler OnReportCustStatementEventEvent;
        public delegate void OnStockItemSelectedEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnStockItemSelectedEventEventArgs e);
        private static OnStockItemSelectedEventEventHandler OnStockItemSelectedEventEvent;
        public delegate void OnStockUnitSelectedEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnStockUnitSelectedEventEventArgs e);
        private static OnStockUnitSelectedEventEventHandler OnStockUnitSelectedEventEvent;
        public delegate void OnStockBinSelectedEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnStockBinSelectedEventEventArgs e);
        private static OnStockBinSelectedEventEventHandler OnStockBinSelectedEventEvent;
        public delegate void OnStockQtyDPChangeEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnStockQtyDPChangeEventEventArgs e);
        private static OnStockQtyDPChangeEventEventHandler OnStockQtyDPChangeEventEvent;
        public delegate void OnStockPriceDPChangeEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnStockPriceDPChangeEventEventArgs e);
        private static OnStockPriceDPChangeEventEventHandler OnStockPriceDPChangeEventEvent;
        public delegate void OnStockNewItemEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnStockNewItemEventEventArgs e);
        private static OnStockNewItemEventEventHandler OnStockNewItemEventEvent;
        public delegate void OnStockSaveItemEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnStockSaveItemEventEventArgs e);
        private static OnStockSaveItemEventEventHandler OnStockSaveItemEventEvent;
        public delegate void OnStockDeleteItemEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnStockDeleteItemEventEventArgs e);
        private static OnStockDeleteItemEventEventHandler OnStockDeleteItemEventEvent;
        public delegate void OnStockOpenItemEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnStockOpenItemEventEventArgs e);
        private static OnStockOpenItemEventEventHandler OnStockOpenItemEventEvent;
        public delegate void OnReportCustLedgerEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnReportCustLedgerEventEventArgs e);
        private static OnReportCustLedgerEventEventHandler OnReportCustLedgerEventEvent;
        public delegate void OnStockGoodsReceivedEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnStockGoodsReceivedEventEventArgs e);
        private static OnStockGoodsReceivedEventEventHandler OnStockGoodsReceivedEventEvent;
        public delegate void OnStockGoodsDispatchedEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnStockGoodsDispatchedEventEventArgs e);
        private static OnStockGoodsDispatchedEventEventHandler OnStockGoodsDispatchedEventEvent;
        public delegate void OnStockViewCodeTablesEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnStockViewCodeTablesEventEventArgs e);
        private static OnStockViewCodeTablesEventEventHandler OnStockViewCodeTablesEventEvent;
        public delegate void OnStockItemSelectedChangeEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnStockItemSelectedChangeEventEventArgs e);
        private static OnStockItemSelectedChangeEventEventHandler OnStockItemSelectedChangeEventEvent;
        public delegate void OnStockSaveAndCloseEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnStockSaveAndCloseEventEventArgs e);
        private static OnStockSaveAndCloseEventEventHandler OnStockSaveAndCloseEventEvent;
        public delegate void OnStockSaveAndNewEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnStockSaveAndNewEventEventArgs e);
        private static OnStockSaveAndNewEventEventHandler OnStockSaveAndNewEventEvent;
        public delegate void OnStockDeleteRowEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnStockDeleteRowEventEventArgs e);
        private static OnStockDeleteRowEventEventHandler OnStockDeleteRowEventEvent;
        public delegate void OnStockItemRefreshEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnStockItemRefreshEventEventArgs e);
        private static OnStockItemRefreshEventEventHandler OnStockItemRefreshEventEvent;
        public delegate void OnStockLeadTimeChangeEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnStockLeadTimeChangeEventEventArgs e);
        private static OnStockLeadTimeChangeEventEventHandler OnStockLeadTimeChangeEventEvent;
        public delegate void OnReportContactListDetailedEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnReportContactListDetailedEventEventArgs e);
        private static OnReportContactListDetailedEventEventHandler OnReportContactListDetailedEventEvent;
        public delegate void OnStockReorderLevelChangeEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnStockReorderLevelChangeEventEventArgs e);
        private static OnStockReorderLevelChangeEventEventHandler OnStockReorderLevelChangeEventEvent;
        public delegate void OnStockMinLevelChangeEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnStockMinLevelChangeEventEventArgs e);
        private static OnStockMinLevelChangeEventEventHandler OnStockMinLevelChangeEventEvent;
        public delegate void OnStockMaxLevelChangeEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnStockMaxLevelChangeEventEventArgs e);
        private static OnStockMaxLevelChangeEventEventHandler OnStockMaxLevelChangeEventEvent;
        public delegate void OnStockCodeTablesChangeEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnStockCodeTablesChangeEventEventArgs e);
        private static OnStockCodeTablesChangeEventEventHandler OnStockCodeTablesChangeEventEvent;
        public delegate void OnStockTurnoverChangeEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnStockTurnoverChangeEventEventArgs e);
        private static OnStockTurnoverChangeEventEventHandler OnStockTurnoverChangeEventEvent;
        public delegate void OnStockListRowChangeEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnStockListRowChangeEventEventArgs e);
        private static OnStockListRowChangeEventEventHandler OnStockListRowChangeEventEvent;
        public delegate void OnStockAbandonChangesEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnStockAbandonChangesEventEventArgs e);
        private static OnStockAbandonChangesEventEventHandler OnStockAbandonChangesEventEvent;
        public delegate void OnReportContactTurnoverEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnReportContactTurnoverEventArgs e);
        private static OnReportContactTurnoverEventHandler OnReportContactTurnoverEvent;
        public delegate void OnNomTransGridUpdateEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnNomTransGridUpdateEventEventArgs e);
        private static OnNomTransGridUpdateEventEventHandler OnNomTransGridUpdateEventEvent;
        public delegate void OnNomAccountSelectedEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnNomAccountSelectedEventEventArgs e);
        private static OnNomAccountSelectedEventEventHandler OnNomAccountSelectedEventEvent;
        public delegate void OnJournalSaveAndCloseEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnJournalSaveAndCloseEventEventArgs e);
        private static OnJournalSaveAndCloseEventEventHandler OnJournalSaveAndCloseEventEvent;
        public delegate void OnJournalSaveAndNewEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnJournalSaveAndNewEventEventArgs e);
        private static OnJournalSaveAndNewEventEventHandler OnJournalSaveAndNewEventEvent;
        public delegate void OnJournalsClearEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnJournalsClearEventEventArgs e);
        private static OnJournalsClearEventEventHandler OnJournalsClearEventEvent;
        public delegate void OnNominalOpenAccountEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnNominalOpenAccountEventEventArgs e);
        private static OnNominalOpenAccountEventEventHandler OnNominalOpenAccountEventEvent;
        public delegate void OnNominalNewAccountEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnNominalNewAccountEventEventArgs e);
        private static OnNominalNewAccountEventEventHandler OnNominalNewAccountEventEvent;
        public delegate void OnNominalSaveAccountEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnNominalSaveAccountEventEventArgs e);
        private static OnNominalSaveAccountEventEventHandler OnNominalSaveAccountEventEvent;
        public delegate void OnNominalDeleteAccountEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnNominalDeleteAccountEventEventArgs e);
        private static OnNominalDeleteAccountEventEventHandler OnNominalDeleteAccountEventEvent;
        public delegate void OnReportContactListEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnReportContactListEventEventArgs e);
        private static OnReportContactListEventEventHandler OnReportContactListEventEvent;
        public delegate void OnNominalListViewRefreshEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnNominalListViewRefreshEventArgs e);
        private static OnNominalListViewRefreshEventHandler OnNominalListViewRefreshEvent;
        public delegate void OnNomAccountSelectedChangeEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnNomAccountSelectedChangeEventEventArgs e);
        private static OnNomAccountSelectedChangeEventEventHandler OnNomAccountSelectedChangeEventEvent;
        public delegate void OnNominalSaveAndCloseAccountEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnNominalSaveAndCloseAccountEventEventArgs e);
        private static OnNominalSaveAndCloseAccountEventEventHandler OnNominalSaveAndCloseAccountEventEvent;
        public delegate void OnNominalSaveAndNewAccountEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnNominalSaveAndNewAccountEventEventArgs e);
        private static OnNominalSaveAndNewAccountEventEventHandler OnNominalSaveAndNewAccountEventEvent;
        public delegate void OnNominalListAccountsEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnNominalListAccountsEventEventArgs e);
        private static OnNominalListAccountsEventEventHandler OnNominalListAccountsEventEvent;
        public delegate void OnNominalListRowChangeEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnNominalListRowChangeEventEventArgs e);
        private static OnNominalListRowChangeEventEventHandler OnNominalListRowChangeEventEvent;
        public delegate void OnNominalListViewShowAllEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnNominalListViewShowAllEventEventArgs e);
        private static OnNominalListViewShowAllEventEventHandler OnNominalListViewShowAllEventEvent;
        public delegate void OnNominalAbandonChangesEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnNominalAbandonChangesEventEventArgs e);
        private static OnNominalAbandonChangesEventEventHandler OnNominalAbandonChangesEventEvent;
        public delegate void OnVATCodeSelectedEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnVATCodeSelectedEventEventArgs e);
        private static OnVATCodeSelectedEventEventHandler OnVATCodeSelectedEventEvent;
        public delegate void OnReportAgedDebtorsCreditorsEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnReportAgedDebtorsCreditorsEventEventArgs e);
        private static OnReportAgedDebtorsCreditorsEventEventHandler OnReportAgedDebtorsCreditorsEventEvent;
        public delegate void OnVATCodeSelectedCashAccEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnVATCodeSelectedCashAccEventEventArgs e);
        private static OnVATCodeSelectedCashAccEventEventHandler OnVATCodeSelectedCashAccEventEvent;
        public delegate void OnContactAccountSelectedEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnContactAccountSelectedEventArgs e);
        private static OnContactAccountSelectedEventHandler OnContactAccountSelectedEvent;
        public delegate void OnBankAccountSelectedEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnBankAccountSelectedEventArgs e);
        private static OnBankAccountSelectedEventHandler OnBankAccountSelectedEvent;
        public delegate void OnPSDiscSelectedEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnPSDiscSelectedEventEventArgs e);
        private static OnPSDiscSelectedEventEventHandler OnPSDiscSelectedEventEvent;
        public delegate void OnECCodeSelectedEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnECCodeSelectedEventEventArgs e);
        private static OnECCodeSelectedEventEventHandler OnECCodeSelectedEventEvent;
        public delegate void OnContactCategorySelectedEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnContactCategorySelectedEventEventArgs e);
        private static OnContactCategorySelectedEventEventHandler OnContactCategorySelectedEventEvent;
        public delegate void OnInvoiceTypeSelectedEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnInvoiceTypeSelectedEventEventArgs e);
        private static OnInvoiceTypeSelectedEventEventHandler OnInvoiceTypeSelectedEventEvent;
        public delegate void OnStockCategorySelectedEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnStockCategorySelectedEventEventArgs e);
        private static OnStockCategorySelectedEventEventHandler OnStockCategorySelectedEventEvent;
        public delegate void OnReportContactHistoryEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnReportContactHistoryEventEventArgs e);
        private static OnReportContactHistoryEventEventHandler OnReportContactHistoryEventEvent;
        public delegate void OnCreateContactEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnCreateContactEventEventArgs e);
        private static OnCreateContactEventEventHandler OnCreateContactEventEvent;
        public delegate void OnCreateRemoteContactEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnCreateRemoteContactEventEventArgs e);
        private static OnCreateRemoteContactEventEventHandler OnCreateRemoteContactEventEvent;
        public delegate void OnDeleteContactEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnDeleteContactEventEventArgs e);
        private static OnDeleteContactEventEventHandler OnDeleteContactEventEvent;
        public delegate void OnViewContactEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnViewContactEventEventArgs e);
        private static OnViewContactEventEventHandler OnViewContactEventEvent;
        public delegate void OnVATStatisticsReportEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnVATStatisticsReportEventEventArgs e);
        private static OnVATStatisticsReportEventEventHandler OnVATStatisticsReportEventEvent;
        public delegate void OnSaveAndCloseContactEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnSaveAndCloseContactEventEventArgs e);
        private static OnSaveAndCloseContactEventEventHandler OnSaveAndCloseContactEventEvent;
        public delegate void OnOpenCompanyEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnOpenCompanyEventEventArgs e);
        private static OnOpenCompanyEventEventHandler OnOpenCompanyEventEvent;
        public delegate void OnNewCompanyEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnNewCompanyEventEventArgs e);
        private static OnNewCompanyEventEventHandler OnNewCompanyEventEvent;
        public delegate void OnVAT101ReportEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnVAT101ReportEventEventArgs e);
        private static OnVAT101ReportEventEventHandler OnVAT101ReportEventEvent;
        public delegate void OnReloadCompanyEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnReloadCompanyEventArgs e);
        private static OnReloadCompanyEventHandler OnReloadCompanyEvent;
        public delegate void OnRegisterMigrateCompanyEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnRegisterMigrateCompanyEventEventArgs e);
        private static OnRegisterMigrateCompanyEventEventHandler OnRegisterMigrateCompanyEventEvent;
        public delegate void OnRefreshCompanyListEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnRefreshCompanyListEventEventArgs e);
        private static OnRefreshCompanyListEventEventHandler OnRefreshCompanyListEventEvent;
        public delegate void OnRefreshCompanyOverviewEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnRefreshCompanyOverviewEventEventArgs e);
        private static OnRefreshCompanyOverviewEventEventHandler OnRefreshCompanyOverviewEventEvent;
        public delegate void OnRenameCompanyEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnRenameCompanyEventEventArgs e);
        private static OnRenameCompanyEventEventHandler OnRenameCompanyEventEvent;
        public delegate void OnRenamedCompanyEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnRenamedCompanyEventEventArgs e);
        private static OnRenamedCompanyEventEventHandler OnRenamedCompanyEventEvent;
        public delegate void OnDeleteCompanyEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnDeleteCompanyEventEventArgs e);
        private static OnDeleteCompanyEventEventHandler OnDeleteCompanyEventEvent;
        public delegate void OnDeletedCompanyEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnDeletedCompanyEventEventArgs e);
        private static OnDeletedCompanyEventEventHandler OnDeletedCompanyEventEvent;
        public delegate void OnGiveLicenceEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnGiveLicenceEventEventArgs e);
        private static OnGiveLicenceEventEventHandler OnGiveLicenceEventEvent;
        public delegate void OnVAT100ReportEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnVAT100ReportEventEventArgs e);
        private static OnVAT100ReportEventEventHandler OnVAT100ReportEventEvent;
        public delegate void OnGetLicenceEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnGetLicenceEventEventArgs e);
        private static OnGetLicenceEventEventHandler OnGetLicenceEventEvent;
        public delegate void OnNewAddressEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnNewAddressEventEventArgs e);
        private static OnNewAddressEventEventHandler OnNewAddressEventEvent;
        public delegate void OnDeleteAddressEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnDeleteAddressEventEventArgs e);
        private static OnDeleteAddressEventEventHandler OnDeleteAddressEventEvent;
        public delegate void OnSetOpeningBalanceModeEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnSetOpeningBalanceModeEventEventArgs e);
        private static OnSetOpeningBalanceModeEventEventHandler OnSetOpeningBalanceModeEventEvent;
        public delegate void OnSetClientSyncModeEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnSetClientSyncModeEventEventArgs e);
        private static OnSetClientSyncModeEventEventHandler OnSetClientSyncModeEventEvent;
        public delegate void OnUpdateBalanceNowEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnUpdateBalanceNowEventEventArgs e);
        private static OnUpdateBalanceNowEventEventHandler OnUpdateBalanceNowEventEvent;
        public delegate void OnSaveCompanyEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnSaveCompanyEventEventArgs e);
        private static OnSaveCompanyEventEventHandler OnSaveCompanyEventEvent;
        public delegate void OnContactCategoriesEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnContactCategoriesEventEventArgs e);
        private static OnContactCategoriesEventEventHandler OnContactCategoriesEventEvent;
        public delegate void OnDetailedVATReportEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnDetailedVATReportEventEventArgs e);
        private static OnDetailedVATReportEventEventHandler OnDetailedVATReportEventEvent;
        public delegate void OnSaveContactCategoriesEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnSaveContactCategoriesEventEventArgs e);
        private static OnSaveContactCategoriesEventEventHandler OnSaveContactCategoriesEventEvent;
        public delegate void OnSaveAndCloseContactCategoriesEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnSaveAndCloseContactCategoriesEventEventArgs e);
        private static OnSaveAndCloseContactCategoriesEventEventHandler OnSaveAndCloseContactCategoriesEventEvent;
        public delegate void OnAbandonContactCategoryChangesEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnAbandonContactCategoryChangesEventEventArgs e);
        private static OnAbandonContactCategoryChangesEventEventHandler OnAbandonContactCategoryChangesEventEvent;
        public delegate void OnRefeshContactCatListEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnRefeshContactCatListEventEventArgs e);
        private static OnRefeshContactCatListEventEventHandler OnRefeshContactCatListEventEvent;
        public delegate void OnSaveAndCloseOpeningBalancesEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnSaveAndCloseOpeningBalancesEventArgs e);
        private static OnSaveAndCloseOpeningBalancesEventHandler OnSaveAndCloseOpeningBalancesEvent;
        public delegate void OnReportPartnerShareProfitsEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnReportPartnerShareProfitsEventEventArgs e);
        private static OnReportPartnerShareProfitsEventEventHandler OnReportPartnerShareProfitsEventEvent;
        public delegate void OnSaveAndNewOpeningBalancesEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnSaveAndNewOpeningBalancesEventArgs e);
        private static OnSaveAndNewOpeningBalancesEventHandler OnSaveAndNewOpeningBalancesEvent;
        public delegate void OnAbandonOpeningBalancesEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnAbandonOpeningBalancesEventArgs e);
        private static OnAbandonOpeningBalancesEventHandler OnAbandonOpeningBalancesEvent;
        public delegate void OnReportFixedAssetsEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnReportFixedAssetsEventEventArgs e);
        private static OnReportFixedAssetsEventEventHandler OnReportFixedAssetsEventEvent;
        public delegate void OnNewCompanyCreatedEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnNewCompanyCreatedEventArgs e);
        private static OnNewCompanyCreatedEventHandler OnNewCompanyCreatedEvent;
        public delegate void OnNewBankAccountEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnNewBankAccountEventEventArgs e);
        private static OnNewBankAccountEventEventHandler OnNewBankAccountEventEvent;
        public delegate void OnDeleteBankAccountEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnDeleteBankAccountEventEventArgs e);
        private static OnDeleteBankAccountEventEventHandler OnDeleteBankAccountEventEvent;
        public delegate void OnBankReconcileEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnBankReconcileEventEventArgs e);
        private static OnBankReconcileEventEventHandler OnBankReconcileEventEvent;
        public delegate void OnBankRecSaveAndNewEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnBankRecSaveAndNewEventEventArgs e);
        private static OnBankRecSaveAndNewEventEventHandler OnBankRecSaveAndNewEventEvent;
        public delegate void OnReportQuickFiguresEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnReportQuickFiguresEventEventArgs e);
        private static OnReportQuickFiguresEventEventHandler OnReportQuickFiguresEventEvent;
        public delegate void OnBankRecSaveAndCloseEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnBankRecSaveAndCloseEventEventArgs e);
        private static OnBankRecSaveAndCloseEventEventHandler OnBankRecSaveAndCloseEventEvent;
        public delegate void OnBankRecCancelEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnBankRecCancelEventEventArgs e);
        private static OnBankRecCancelEventEventHandler OnBankRecCancelEventEvent;
        public delegate void OnBankRecPrintEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnBankRecPrintEventEventArgs e);
        private static OnBankRecPrintEventEventHandler OnBankRecPrintEventEvent;
        public delegate void OnBankRecAdjustmentEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnBankRecAdjustmentEventEventArgs e);
        private static OnBankRecAdjustmentEventEventHandler OnBankRecAdjustmentEventEvent;
        public delegate void OnBankRecRefreshListEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnBankRecRefreshListEventEventArgs e);
        private static OnBankRecRefreshListEventEventHandler OnBankRecRefreshListEventEvent;
        public delegate void OnBankTransferEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnBankTransferEventEventArgs e);
        private static OnBankTransferEventEventHandler OnBankTransferEventEvent;
        public delegate void OnBankTransSaveAndNewEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnBankTransSaveAndNewEventEventArgs e);
        private static OnBankTransSaveAndNewEventEventHandler OnBankTransSaveAndNewEventEvent;
        public delegate void OnReportControlAccountsEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnReportControlAccountsEventEventArgs e);
        private static OnReportControlAccountsEventEventHandler OnReportControlAccountsEventEvent;
        public delegate void OnBankTransSaveAndCloseEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnBankTransSaveAndCloseEventEventArgs e);
        private static OnBankTransSaveAndCloseEventEventHandler OnBankTransSaveAndCloseEventEvent;
        public delegate void OnBankTransCancelEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnBankTransCancelEventEventArgs e);
        private static OnBankTransCancelEventEventHandler OnBankTransCancelEventEvent;
        public delegate void OnSaveAndNewReceiptEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnSaveAndNewReceiptEventEventArgs e);
        private static OnSaveAndNewReceiptEventEventHandler OnSaveAndNewReceiptEventEvent;
        public delegate void OnSaveAndCloseReceiptEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnSaveAndCloseReceiptEventEventArgs e);
        private static OnSaveAndCloseReceiptEventEventHandler OnSaveAndCloseReceiptEventEvent;
        public delegate void OnReportNominalLedgerEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnReportNominalLedgerEventEventArgs e);
        private static OnReportNominalLedgerEventEventHandler OnReportNominalLedgerEventEvent;
        public delegate void OnReceiptPostedEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnReceiptPostedEventEventArgs e);
        private static OnReceiptPostedEventEventHandler OnReceiptPostedEventEvent;
        public delegate void OnPaymentPostedEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnPaymentPostedEventEventArgs e);
        private static OnPaymentPostedEventEventHandler OnPaymentPostedEventEvent;
        public delegate void OnClearReceiptEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnClearReceiptEventEventArgs e);
        private static OnClearReceiptEventEventHandler OnClearReceiptEventEvent;
        public delegate void OnReportNominalCodesListEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnReportNominalCodesListEventEventArgs e);
        private static OnReportNominalCodesListEventEventHandler OnReportNominalCodesListEventEvent;
        /// <summary>
        /// The delegate names starting with a lower-case "on" are ordinary delegate types like the
        /// others. Their args types still use the "On" prefix, so search for both spellings when
        /// tracing a notification.
        /// </summary>
        public delegate void onAutoAllocateReceiptEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnAutoAllocateReceiptEventEventArgs e);
        private static onAutoAllocateReceiptEventEventHandler onAutoAllocateReceiptEventEvent;
        public delegate void onWithdrawUnallocatedReceiptEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnWithdrawUnallocatedReceiptEventEventArgs e);
        private static onWithdrawUnallocatedReceiptEventEventHandler onWithdrawUnallocatedReceiptEventEvent;
        public delegate void OnReportNominalTrialBalanceAllEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnReportNominalTrialBalanceAllEventEventArgs e);
        private static OnReportNominalTrialBalanceAllEventEventHandler OnReportNominalTrialBalanceAllEventEvent;
        public delegate void onEndPayslipReceiptEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnEndPayslipReceiptEventEventArgs e);
        private static onEndPayslipReceiptEventEventHandler onEndPayslipReceiptEventEvent;
        public delegate void OnSaveAndNewGoodsOrServiceInvoiceEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnSaveAndNewGoodsOrServiceInvoiceEventEventArgs e);
        private static OnSaveAndNewGoodsOrServiceInvoiceEventEventHandler OnSaveAndNewGoodsOrServiceInvoiceEventEvent;
        public delegate void OnReportNominalTrialBalanceActiveEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnReportNominalTrialBalanceActiveEventEventArgs e);
        private static OnReportNominalTrialBalanceActiveEventEventHandler OnReportNominalTrialBalanceActiveEventEvent;
        public delegate void OnSaveAndNewManualOrPurchaseInvoiceEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnSaveAndNewManualOrPurchaseInvoiceEventEventArgs e);
        private static OnSaveAndNewManualOrPurchaseInvoiceEventEventHandler OnSaveAndNewManualOrPurchaseInvoiceEventEvent;
        public delegate void OnSaveAndCloseGoodsOrServiceInvoiceEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnSaveAndCloseGoodsOrServiceInvoiceEventEventArgs e);
        private static OnSaveAndCloseGoodsOrServiceInvoiceEventEventHandler OnSaveAndCloseGoodsOrServiceInvoiceEventEvent;
        public delegate void OnReportStockAuditTrailsEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnReportStockAuditTrailsEventEventArgs e);
        private static OnReportStockAuditTrailsEventEventHandler OnReportStockAuditTrailsEventEvent;
        public delegate void OnSaveAndCloseManualOrPurchaseInvoiceEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnSaveAndCloseManualOrPurchaseInvoiceEventEventArgs e);
        private static OnSaveAndCloseManualOrPurchaseInvoiceEventEventHandler OnSaveAndCloseManualOrPurchaseInvoiceEventEvent;
        public delegate void OnReportStockCodeTablesEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnReportStockCodeTablesEventEventArgs e);
        private static OnReportStockCodeTablesEventEventHandler OnReportStockCodeTablesEventEvent;
        public delegate void OnAbandonManualOrPurchaseInvoiceEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnAbandonManualOrPurchaseInvoiceEventEventArgs e);
        private static OnAbandonManualOrPurchaseInvoiceEventEventHandler OnAbandonManualOrPurchaseInvoiceEventEvent;
        public delegate void OnAbandonGoodsOrServiceInvoiceEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnAbandonGoodsOrServiceInvoiceEventEventArgs e);
        private static OnAbandonGoodsOrServiceInvoiceEventEventHandler OnAbandonGoodsOrServiceInvoiceEventEvent;
        public delegate void OnReportStockPriceListEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnReportStockPriceListEventEventArgs e);
        private static OnReportStockPriceListEventEventHandler OnReportStockPriceListEventEvent;
        public delegate void OnOpenInvoiceInInvoiceListEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnOpenInvoiceInInvoiceListEventArgs e);
        private static OnOpenInvoiceInInvoiceListEventHandler OnOpenInvoiceInInvoiceListEvent;
        public delegate void OnReportStockReorderListEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnReportStockReorderListEventEventArgs e);
        private static OnReportStockReorderListEventEventHandler OnReportStockReorderListEventEvent;
        public delegate void OnCancelInvoiceInInvoiceListEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnCancelInvoiceInInvoiceListEventArgs e);
        private static OnCancelInvoiceInInvoiceListEventHandler OnCancelInvoiceInInvoiceListEvent;
        public delegate void OnModifyInvoiceInInvoiceListEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnModifyInvoiceInInvoiceListEventArgs e);
        private static OnModifyInvoiceInInvoiceListEventHandler OnModifyInvoiceInInvoiceListEvent;
        public delegate void OnReportStockTurnoverEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnReportStockTurnoverEventEventArgs e);
        private static OnReportStockTurnoverEventEventHandler OnReportStockTurnoverEventEvent;
        public delegate void OnPrintInvoiceInInvoiceListEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnPrintInvoiceInInvoiceListEventArgs e);
        private static OnPrintInvoiceInInvoiceListEventHandler OnPrintInvoiceInInvoiceListEvent;
        public delegate void OnPrintBatchInInvoiceListEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnPrintBatchInInvoiceListEventArgs e);
        private static OnPrintBatchInInvoiceListEventHandler OnPrintBatchInInvoiceListEvent;
        public delegate void OnReportStockValuationEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnReportStockValuationEventEventArgs e);
        private static OnReportStockValuationEventEventHandler OnReportStockValuationEventEvent;
        public delegate void OnExportToExcelToolClickEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnExportToExcelToolClickEventEventArgs e);
        private static OnExportToExcelToolClickEventEventHandler OnExportToExcelToolClickEventEvent;
        public delegate void OnNewSalesInvoiceSavedEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnNewSalesInvoiceSavedEventArgs e);
        private static OnNewSalesInvoiceSavedEventHandler OnNewSalesInvoiceSavedEvent;
        public delegate void OnReportStockCodesListPerBinEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnReportStockCodesListPerBinEventEventArgs e);
        private static OnReportStockCodesListPerBinEventEventHandler OnReportStockCodesListPerBinEventEvent;
        public delegate void OnNewPurchaseInvoiceSavedEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnNewPurchaseInvoiceSavedEventArgs e);
        private static OnNewPurchaseInvoiceSavedEventHandler OnNewPurchaseInvoiceSavedEvent;
        public delegate void OnReportStockCodesListEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnReportStockCodesListEventEventArgs e);
        private static OnReportStockCodesListEventEventHandler OnReportStockCodesListEventEvent;
        public delegate void OnSaveInvoiceOptionsEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnSaveInvoiceOptionsEventEventArgs e);
        private static OnSaveInvoiceOptionsEventEventHandler OnSaveInvoiceOptionsEventEvent;
        public delegate void OnCalculateInvoiceNetEventEventHandler(object sender, BRAROZO.SME.Financials.Win.Events.OnCalculateInvoiceNetEventEventArgs e);
        private static OnCalculateInvoiceNetEventEventHandler OnCalculateInvoiceNetEventEvent;
        /// <summary>
        /// ItemChanged is a public static field, not an event. Outside code can invoke it directly,
        /// and assigning with = replaces every existing subscriber. Use += and -= to keep other
        /// handlers, and copy it to a local before a null check and invoke, because another thread
        /// may clear it in between.
        /// </summary>
        public static delItemChanged ItemChanged;
        /// <summary>
        /// The accessors store handlers in a static field, so subscribers are shared across the
        /// whole process rather than per instance. A form that subscribes stays reachable through
        /// this field until it removes its handler. That keeps the closed window and its controls
        /// in memory, and the handler still runs.
        /// </summary>
        public static event OnCloseOverviewEventHandler OnCloseOverview
        {
            // The Synchronized attribute on a static accessor locks on the Events type object
            // itself, so every add and remove in this class takes the same lock. Concurrent
            // subscriptions from different threads cannot lose each other's handlers. Any other
            // code that locks typeof(Events) will contend with them.
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add
            {
                // Delegate.Combine returns a new invocation list and leaves the old one unchanged.
                // A caller holding the previous value keeps invoking the old set of handlers.
                // Combining with a null value returns the current list unchanged.
                OnCloseOverviewEvent = (OnCloseOverviewEventHandler)System.Delegate.Combine(OnCloseOverviewEvent, value);
            }
            // Remove must take the same lock as add. Otherwise an add and a remove running
            // together could each build a new list from the same old value, and one change would
            // be lost.
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove
            {
                // Delegate.Remove drops only the last matching occurrence. If a handler was added
                // twice it stays subscribed once and still fires. Removing a handler that was
                // never added leaves the list unchanged and does not throw. Removing the last
                // handler sets the field to null, so raising code must check for null.
                OnCloseOverviewEvent = (OnCloseOverviewEventHandler)System.Delegate.Remove(OnCloseOverviewEvent, value);
            }
        }

        /// <summary>
        /// This accessor pair follows the same pattern as OnCloseOverview. The static lock guards
        /// against concurrent changes, Combine and Remove build new lists, and removing one
        /// duplicate leaves the other subscribed.
        /// </summary>
        public static event OnEditCompanyEventHandler OnEditCompany
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add
            {
                OnEditCompanyEvent = (OnEditCompanyEventHandler)System.Delegate.Combine(OnEditCompanyEvent, value);
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove
            {
                OnEditCompanyEvent = (OnEditCompanyEventHandler)System.Delegate.Remove(OnEditCompanyEvent, value);
            }
        }

        /// <summary>
        /// This notification reaches every subscriber in the process. A handler that throws stops
        /// the remaining handlers in the list from running when the delegate is invoked directly.
        /// </summary>
        public static event OnRefreshApplicationEventHandler OnRefreshApplication
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add
            {
                OnRefreshApplicationEvent = (OnRefreshApplicationEventHandler)System.Delegate.Combine(OnRefreshApplicationEvent, value);
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove
            {
                OnRefreshApplicationEvent = (OnRefreshApplicationEventHandler)System.Delegate.Remove(OnRefreshApplicationEvent, value);
            }
        }

        /// <summary>
        /// Handlers run in the order they were added. Any logic that depends on one window
        /// filtering before another relies on subscription order.
        /// </summary>
        public static event OnFilterFormsByCategoryEventHandler OnFilterFormsByCategory
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add
            {
                OnFilterFormsByCategoryEvent = (OnFilterFormsByCategoryEventHandler)System.Delegate.Combine(OnFilterFormsByCategoryEvent, value);
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove
            {
                OnFilterFormsByCategoryEvent = (OnFilterFormsByCategoryEventHandler)System.Delegate.Remove(OnFilterFormsByCategoryEvent, value);
            }
        }

        /// <summary>
        /// The add and remove accessors share the type-wide lock with every other event here. A
        /// long-running handler does not hold that lock, because invocation happens outside these
        /// accessors.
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
        /// Windows that subscribe here when opened must unsubscribe on close. Otherwise the static
        /// list keeps calling handlers on disposed forms.
        /// </summary>
        public static event OnNewActiveFormEventHandler OnNewActiveForm
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add
            {
                OnNewActiveFormEvent = (OnNewActiveFormEventHandler)System.Delegate.Combine(OnNewActiveFormEvent, value);
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove
            {
                OnNewActiveFormEvent = (OnNewActiveFormEventHandler)System.Delegate.Remove(OnNewActiveFormEvent, value);
            }
        }

        /// <summary>
        /// Same accessor pattern: a duplicate += causes the handler to run twice per raise.
        /// </summary>
        public static event OnShowOverviewsEventHandler OnShowOverviews
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add
            {
                OnShowOverviewsEvent = (OnShowOverviewsEventHandler)System.Delegate.Combine(OnShowOverviewsEvent, value);
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove
            {
                OnShowOverviewsEvent = (OnShowOverviewsEventHandler)System.Delegate.Remove(OnShowOverviewsEvent, value);
            }
        }

        /// <summary>
        /// Toolbar subscribers receive every raise in the process, and only one static list exists.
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
                OnRefreshToolBarEvent = (OnRefreshToolBarEventHandler)System.Delegate.Remove(OnRefreshToolBarEvent, value);
            }
        }

        /// <summary>
        /// Removing a handler from within its own invocation does not affect the raise in progress.
        /// The invocation list being run was captured before the change.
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
                OnContinueEvent = (OnContinueEventHandler)System.Delegate.Remove(OnContinueEvent, value);
            }
        }

        /// <summary>
        /// Same static, synchronised accessor pattern as the events above.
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
        /// Same pattern; a null value passed to add or remove leaves the list as it was.
        /// </summary>
        public static event OnRefreshBackupDetailsEventHandler OnRefreshBackupDetails
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add
            {
                OnRefreshBackupDetailsEvent = (OnRefreshBackupDetailsEventHandler)System.Delegate.Combine(OnRefreshBackupDetailsEvent, value);
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove
            {
                OnRefreshBackupDetailsEvent = (OnRefreshBackupDetailsEventHandler)System.Delegate.Remove(OnRefreshBackupDetailsEvent, value);
            }
        }

        /// <summary>
        /// Same pattern; the subscription list is shared by every window that cancels an action.
        /// </summary>
        public static event OnActionCancelledEventHandler OnActionCancelled
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add
            {
                OnActionCancelledEvent = (OnActionCancelledEventHandler)System.Delegate.Combine(OnActionCancelledEvent, value);
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove
            {
                OnActionCancelledEvent = (OnActionCancelledEventHandler)System.Delegate.Remove(OnActionCancelledEvent, value);
            }
        }

        /// <summary>
        /// Handlers added from a background thread are still invoked on whichever thread raises the
        /// event. Status bar controls should be updated only on their UI thread.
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
                OnUpdateStatusBarEvent = (OnUpdateStatusBarEventHandler)System.Delegate.Remove(OnUpdateStatusBarEvent, value);
            }
        }

        /// <summary>
        /// Same pattern as OnUpdateStatusBar. These two have separate lists, so subscribing to one
        /// does not deliver the other.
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
                OnUpdateStatusBarImageEvent = (OnUpdateStatusBarImageEventHandler)System.Delegate.Remove(OnUpdateStatusBarImageEvent, value);
            }
        }
    }
}
