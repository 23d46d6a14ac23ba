namespace BRAROZO.SME.Financials.Win.Events
{
    public partial class Events
    {
        /// <summary>
        /// Every event in this class except the one below is static, so subscribing gives the
        /// static delegate a reference to the handler's target. That holds the target for the life
        /// of the process. A form that subscribes should unsubscribe when it closes, or it stays in
        /// memory and keeps receiving notifications after disposal.
        /// </summary>
        public static event OnSaveContactEventHandler OnSaveContact;
        public static event OnViewBankAccountEventHandler OnViewBankAccount;
        public static event OnSaveAndCloseBankAccountEventHandler OnSaveAndCloseBankAccount;
        public static event OnSaveBankAccountEventHandler OnSaveBankAccount;
        public static event OnCloseBankAccountsListEventHandler OnCloseBankAccountsList;
        public static event OnBankAccountsChangedEventHandler OnBankAccountsChanged;
        public static event OnUpdateBankBalanceEventHandler OnUpdateBankBalance;
        public static event OnCancelSaveEventHandler OnCancelSave;
        public static event OnSaveAndNewContactEventHandler OnSaveAndNewContact;
        public static event OnRefreshContactsListViewEventHandler OnRefreshContactsListView;
        public static event OnGoToGroupEventHandler OnGoToGroup;
        public static event OnSaveAndCloseNominalRatesEventEventHandler OnSaveAndCloseNominalRatesEvent;
        public static event OnSaveAndNewNominalRatesEventEventHandler OnSaveAndNewNominalRatesEvent;
        public static event OnRefreshContactScreenEventHandler OnRefreshContactScreen;
        public static event OnSaveNominalRatesEventEventHandler OnSaveNominalRatesEvent;
        public static event OnNewPartnersEventEventHandler OnNewPartnersEvent;
        public static event OnCreateRemoteManualInvoiceEventHandler OnCreateRemoteManualInvoice;
        public static event OnNewFixedAssetsEventEventHandler OnNewFixedAssetsEvent;
        public static event OnAbandonNominalRatesEventEventHandler OnAbandonNominalRatesEvent;
        public static event OnCreateRemotePurchaseInvoiceEventHandler OnCreateRemotePurchaseInvoice;
        public static event OnRefreshNominalRatesEventEventHandler OnRefreshNominalRatesEvent;
        public static event OnCreateRemoteTradingInvoiceEventHandler OnCreateRemoteTradingInvoice;
        public static event OnOpenNominalRatesEventEventHandler OnOpenNominalRatesEvent;
        /// <summary>
        /// Unlike its neighbours, this event is not static. Its handlers belong to one Events
        /// instance, and only code holding that same instance can subscribe or be notified.
        /// </summary>
        public event UpdateVATCodes OnUpdateVATCodesEvent;
        public static event OnCreateRemoteServiceInvoiceEventHandler OnCreateRemoteServiceInvoice;
        public static event OnUpdateBinsEventEventHandler OnUpdateBinsEvent;
        public static event OnUpdateUnitsEventEventHandler OnUpdateUnitsEvent;
        public static event OnCreateRemoteJournalEntryEventHandler OnCreateRemoteJournalEntry;
        public static event OnUpdateStockCatsEventEventHandler OnUpdateStockCatsEvent;
        public static event OnNewInvoiceListReportEventHandler OnNewInvoiceListReport;
        /// <summary>
        /// Handlers are invoked in the order they subscribed. If a later handler throws, the
        /// handlers after it are not called.
        /// </summary>
        public static event OnCancelAppCloseEventHandler OnCancelAppClose;
        public static event OnPrintInvoiceListReportEventHandler OnPrintInvoiceListReport;
        public static event OnViewInvoiceListReportEventHandler OnViewInvoiceListReport;
        public static event OnCancelFormCloseEventHandler OnCancelFormClose;
        public static event OnCloseInvoiceListReportEventHandler OnCloseInvoiceListReport;
        public static event OnCentralHasMovedEventHandler OnCentralHasMoved;
        public static event OnCloseInvoiceListGridEventHandler OnCloseInvoiceListGrid;
        public static event OnNewSupplierListReportEventHandler OnNewSupplierListReport;
        public static event OnSendLicenseValidityEventHandler OnSendLicenseValidity;
        public static event OnPrintSupplierListReportEventHandler OnPrintSupplierListReport;
        public static event OnViewSupplierListReportEventHandler OnViewSupplierListReport;
        public static event OnCloseSupplierListReportEventHandler OnCloseSupplierListReport;
        public static event OnCloseSupplierListGridEventHandler OnCloseSupplierListGrid;
        public static event OnNewCustomerListReportEventHandler OnNewCustomerListReport;
        public static event OnPrintCustomerListReportEventHandler OnPrintCustomerListReport;
        public static event OnViewCustomerListReportEventHandler OnViewCustomerListReport;
        public static event OnCloseCustomerListReportEventHandler OnCloseCustomerListReport;
        public static event OnCloseCustomerListGridEventHandler OnCloseCustomerListGrid;
        public static event OnNewAuditTrailsReportEventHandler OnNewAuditTrailsReport;
        public static event OnPrintAuditTrailsReportEventHandler OnPrintAuditTrailsReport;
        public static event OnViewAuditTrailsReportEventHandler OnViewAuditTrailsReport;
        public static event OnCloseAuditTrailsReportEventHandler OnCloseAuditTrailsReport;
        public static event OnCloseAuditTrailsGridEventHandler OnCloseAuditTrailsGrid;
        /// <summary>
        /// A subscriber on these licence events can be added more than once. Each duplicate
        /// subscription is invoked again, and each removal takes away only one.
        /// </summary>
        public static event OnCompanyRemovedFromLicenceEventHandler OnCompanyRemovedFromLicence;
        public static event OnNewCompanyAddedToLicenceEventHandler OnNewCompanyAddedToLicence;
        public static event OnReportSelectItemEventEventHandler OnReportSelectItemEvent;
        public static event OnReportSupplierRemittanceEventEventHandler OnReportSupplierRemittanceEvent;
        public static event OnReportSupplierLedgerEventEventHandler OnReportSupplierLedgerEvent;
        public static event OnReportCustStatementEventEventHandler OnReportCustStatementEvent;
        public static event OnReportCustLedgerEventEventHandler OnReportCustLedgerEvent;
        public static event OnReportContactListDetailedEventEventHandler OnReportContactListDetailedEvent;
        public static event OnReportContactTurnoverEventHandler OnReportContactTurnover;
        public static event OnReportContactListEventEventHandler OnReportContactListEvent;
    }
}
