/*
 * Declares the contact, bank account, nominal rates, remote-creation, stock lookup, list-report,
 * licence and report events of the Events class as custom accessors. Each accessor forwards add
 * and remove to a delegate field named after the event with Event appended. Every accessor here
 * but one is static, and a static accessor can only reach static members, so each of those fields
 * is static and keeps one subscription list for the whole process. Nothing in this file raises an
 * event or holds other state: control passes only from a subscriber's += or -= into the matching
 * field.
 */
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
        public static event OnSaveContactEventHandler OnSaveContact { add { OnSaveContactEvent += value; } remove { OnSaveContactEvent -= value; } }
        /// <summary>
        /// The backing field name is the event name plus Event, so OnViewBankAccount writes
        /// OnViewBankAccountEvent while OnOpenNominalRatesEvent writes
        /// OnOpenNominalRatesEventEvent. Renaming either side of an add and remove pair means
        /// renaming the other as well, or the accessor stops compiling.
        /// </summary>
        public static event OnViewBankAccountEventHandler OnViewBankAccount { add { OnViewBankAccountEvent += value; } remove { OnViewBankAccountEvent -= value; } }
        public static event OnSaveAndCloseBankAccountEventHandler OnSaveAndCloseBankAccount { add { OnSaveAndCloseBankAccountEvent += value; } remove { OnSaveAndCloseBankAccountEvent -= value; } }
        public static event OnSaveBankAccountEventHandler OnSaveBankAccount { add { OnSaveBankAccountEvent += value; } remove { OnSaveBankAccountEvent -= value; } }
        public static event OnCloseBankAccountsListEventHandler OnCloseBankAccountsList { add { OnCloseBankAccountsListEvent += value; } remove { OnCloseBankAccountsListEvent -= value; } }
        /// <summary>
        /// Adding with += goes through Delegate.Combine, which appends the handler to the end of
        /// the field's invocation list. If the field was null it simply becomes the new handler,
        /// and adding a null value leaves the field unchanged.
        /// </summary>
        public static event OnBankAccountsChangedEventHandler OnBankAccountsChanged { add { OnBankAccountsChangedEvent += value; } remove { OnBankAccountsChangedEvent -= value; } }
        public static event OnUpdateBankBalanceEventHandler OnUpdateBankBalance { add { OnUpdateBankBalanceEvent += value; } remove { OnUpdateBankBalanceEvent -= value; } }
        /// <summary>
        /// Removing with -= goes through Delegate.Remove, which takes out the last matching entry.
        /// Removing a handler that was never added changes nothing and does not throw.
        /// </summary>
        public static event OnCancelSaveEventHandler OnCancelSave { add { OnCancelSaveEvent += value; } remove { OnCancelSaveEvent -= value; } }
        /// <summary>
        /// When the last handler is removed the field goes back to null. Whatever invokes it must
        /// test for null first, as AfterSaveCustomerEvent does for its own field.
        /// </summary>
        public static event OnSaveAndNewContactEventHandler OnSaveAndNewContact { add { OnSaveAndNewContactEvent += value; } remove { OnSaveAndNewContactEvent -= value; } }
        public static event OnRefreshContactsListViewEventHandler OnRefreshContactsListView { add { OnRefreshContactsListViewEvent += value; } remove { OnRefreshContactsListViewEvent -= value; } }
        /// <summary>
        /// Each accessor touches only its own field, so subscribing to one event brings no
        /// notification from a neighbour, even when both share one handler method. A form that
        /// wants both must subscribe to each.
        /// </summary>
        public static event OnGoToGroupEventHandler OnGoToGroup { add { OnGoToGroupEvent += value; } remove { OnGoToGroupEvent -= value; } }
        /// <summary>
        /// Six events in this block carry the NominalRates name: save and close, save and new,
        /// save, abandon, refresh and open. Each has its own field, so each notification reaches
        /// only the handlers attached to that one event.
        /// </summary>
        public static event OnSaveAndCloseNominalRatesEventEventHandler OnSaveAndCloseNominalRatesEvent { add { OnSaveAndCloseNominalRatesEventEvent += value; } remove { OnSaveAndCloseNominalRatesEventEvent -= value; } }
        public static event OnSaveAndNewNominalRatesEventEventHandler OnSaveAndNewNominalRatesEvent { add { OnSaveAndNewNominalRatesEventEvent += value; } remove { OnSaveAndNewNominalRatesEventEvent -= value; } }
        public static event OnRefreshContactScreenEventHandler OnRefreshContactScreen { add { OnRefreshContactScreenEvent += value; } remove { OnRefreshContactScreenEvent -= value; } }
        public static event OnSaveNominalRatesEventEventHandler OnSaveNominalRatesEvent { add { OnSaveNominalRatesEventEvent += value; } remove { OnSaveNominalRatesEventEvent -= value; } }
        public static event OnNewPartnersEventEventHandler OnNewPartnersEvent { add { OnNewPartnersEventEvent += value; } remove { OnNewPartnersEventEvent -= value; } }
        /// <summary>
        /// Five CreateRemote events are spread through this block, for manual, purchase, trading
        /// and service invoices and for journal entries. They are five independent lists, so a
        /// listener for all of them needs five subscriptions.
        /// </summary>
        public static event OnCreateRemoteManualInvoiceEventHandler OnCreateRemoteManualInvoice { add { OnCreateRemoteManualInvoiceEvent += value; } remove { OnCreateRemoteManualInvoiceEvent -= value; } }
        public static event OnNewFixedAssetsEventEventHandler OnNewFixedAssetsEvent { add { OnNewFixedAssetsEventEvent += value; } remove { OnNewFixedAssetsEventEvent -= value; } }
        public static event OnAbandonNominalRatesEventEventHandler OnAbandonNominalRatesEvent { add { OnAbandonNominalRatesEventEvent += value; } remove { OnAbandonNominalRatesEventEvent -= value; } }
        public static event OnCreateRemotePurchaseInvoiceEventHandler OnCreateRemotePurchaseInvoice { add { OnCreateRemotePurchaseInvoiceEvent += value; } remove { OnCreateRemotePurchaseInvoiceEvent -= value; } }
        public static event OnRefreshNominalRatesEventEventHandler OnRefreshNominalRatesEvent { add { OnRefreshNominalRatesEventEvent += value; } remove { OnRefreshNominalRatesEventEvent -= value; } }
        public static event OnCreateRemoteTradingInvoiceEventHandler OnCreateRemoteTradingInvoice { add { OnCreateRemoteTradingInvoiceEvent += value; } remove { OnCreateRemoteTradingInvoiceEvent -= value; } }
        public static event OnOpenNominalRatesEventEventHandler OnOpenNominalRatesEvent { add { OnOpenNominalRatesEventEvent += value; } remove { OnOpenNominalRatesEventEvent -= value; } }
        /// <summary>
        /// Unlike its neighbours, this event is not static. Its handlers belong to one Events
        /// instance, and only code holding that same instance can subscribe or be notified.
        /// </summary>
        public event UpdateVATCodes OnUpdateVATCodesEvent { add { OnUpdateVATCodesEventEvent += value; } remove { OnUpdateVATCodesEventEvent -= value; } }
        /// <summary>
        /// Being static, this event is subscribed through the type name, as
        /// Events.OnCreateRemoteServiceInvoice, with no instance needed. The VAT codes event just
        /// above can only be reached through an Events reference.
        /// </summary>
        public static event OnCreateRemoteServiceInvoiceEventHandler OnCreateRemoteServiceInvoice { add { OnCreateRemoteServiceInvoiceEvent += value; } remove { OnCreateRemoteServiceInvoiceEvent -= value; } }
        /// <summary>
        /// Bins, units and stock categories (OnUpdateStockCatsEvent below) each have a separate
        /// update event. Refreshing one lookup list notifies only that event's subscribers.
        /// </summary>
        public static event OnUpdateBinsEventEventHandler OnUpdateBinsEvent { add { OnUpdateBinsEventEvent += value; } remove { OnUpdateBinsEventEvent -= value; } }
        public static event OnUpdateUnitsEventEventHandler OnUpdateUnitsEvent { add { OnUpdateUnitsEventEvent += value; } remove { OnUpdateUnitsEventEvent -= value; } }
        public static event OnCreateRemoteJournalEntryEventHandler OnCreateRemoteJournalEntry { add { OnCreateRemoteJournalEntryEvent += value; } remove { OnCreateRemoteJournalEntryEvent -= value; } }
        public static event OnUpdateStockCatsEventEventHandler OnUpdateStockCatsEvent { add { OnUpdateStockCatsEventEvent += value; } remove { OnUpdateStockCatsEventEvent -= value; } }
        /// <summary>
        /// Invoice, supplier, customer and audit-trail list reports each come as a set of five
        /// events: New, Print, View and Close for the report, and Close for the grid. Closing the
        /// report and closing the grid therefore reach different subscribers.
        /// </summary>
        public static event OnNewInvoiceListReportEventHandler OnNewInvoiceListReport { add { OnNewInvoiceListReportEvent += value; } remove { OnNewInvoiceListReportEvent -= value; } }
        /// <summary>
        /// Handlers are invoked in the order they subscribed. If a later handler throws, the
        /// handlers after it are not called.
        /// </summary>
        public static event OnCancelAppCloseEventHandler OnCancelAppClose { add { OnCancelAppCloseEvent += value; } remove { OnCancelAppCloseEvent -= value; } }
        /// <summary>
        /// The invoice list set is broken up by the cancel and central events declared among it.
        /// Declaration order has no bearing on handler order or on which event a subscriber
        /// receives, because each accessor stands alone.
        /// </summary>
        public static event OnPrintInvoiceListReportEventHandler OnPrintInvoiceListReport { add { OnPrintInvoiceListReportEvent += value; } remove { OnPrintInvoiceListReportEvent -= value; } }
        public static event OnViewInvoiceListReportEventHandler OnViewInvoiceListReport { add { OnViewInvoiceListReportEvent += value; } remove { OnViewInvoiceListReportEvent -= value; } }
        public static event OnCancelFormCloseEventHandler OnCancelFormClose { add { OnCancelFormCloseEvent += value; } remove { OnCancelFormCloseEvent -= value; } }
        public static event OnCloseInvoiceListReportEventHandler OnCloseInvoiceListReport { add { OnCloseInvoiceListReportEvent += value; } remove { OnCloseInvoiceListReportEvent -= value; } }
        public static event OnCentralHasMovedEventHandler OnCentralHasMoved { add { OnCentralHasMovedEvent += value; } remove { OnCentralHasMovedEvent -= value; } }
        public static event OnCloseInvoiceListGridEventHandler OnCloseInvoiceListGrid { add { OnCloseInvoiceListGridEvent += value; } remove { OnCloseInvoiceListGridEvent -= value; } }
        /// <summary>
        /// The supplier set mirrors the invoice set one for one, with its own five fields. A
        /// handler attached to the invoice events sees nothing when a supplier report event is
        /// raised.
        /// </summary>
        public static event OnNewSupplierListReportEventHandler OnNewSupplierListReport { add { OnNewSupplierListReportEvent += value; } remove { OnNewSupplierListReportEvent -= value; } }
        public static event OnSendLicenseValidityEventHandler OnSendLicenseValidity { add { OnSendLicenseValidityEvent += value; } remove { OnSendLicenseValidityEvent -= value; } }
        public static event OnPrintSupplierListReportEventHandler OnPrintSupplierListReport { add { OnPrintSupplierListReportEvent += value; } remove { OnPrintSupplierListReportEvent -= value; } }
        public static event OnViewSupplierListReportEventHandler OnViewSupplierListReport { add { OnViewSupplierListReportEvent += value; } remove { OnViewSupplierListReportEvent -= value; } }
        public static event OnCloseSupplierListReportEventHandler OnCloseSupplierListReport { add { OnCloseSupplierListReportEvent += value; } remove { OnCloseSupplierListReportEvent -= value; } }
        public static event OnCloseSupplierListGridEventHandler OnCloseSupplierListGrid { add { OnCloseSupplierListGridEvent += value; } remove { OnCloseSupplierListGridEvent -= value; } }
        /// <summary>
        /// The customer set follows the same five-event pattern. Subscribing to
        /// OnNewCustomerListReport does not subscribe to Print, View or the two Close events.
        /// </summary>
        public static event OnNewCustomerListReportEventHandler OnNewCustomerListReport { add { OnNewCustomerListReportEvent += value; } remove { OnNewCustomerListReportEvent -= value; } }
        public static event OnPrintCustomerListReportEventHandler OnPrintCustomerListReport { add { OnPrintCustomerListReportEvent += value; } remove { OnPrintCustomerListReportEvent -= value; } }
        public static event OnViewCustomerListReportEventHandler OnViewCustomerListReport { add { OnViewCustomerListReportEvent += value; } remove { OnViewCustomerListReportEvent -= value; } }
        public static event OnCloseCustomerListReportEventHandler OnCloseCustomerListReport { add { OnCloseCustomerListReportEvent += value; } remove { OnCloseCustomerListReportEvent -= value; } }
        public static event OnCloseCustomerListGridEventHandler OnCloseCustomerListGrid { add { OnCloseCustomerListGridEvent += value; } remove { OnCloseCustomerListGridEvent -= value; } }
        /// <summary>
        /// The audit trails set is the last of the four five-event report groups, again with its
        /// own fields.
        /// </summary>
        public static event OnNewAuditTrailsReportEventHandler OnNewAuditTrailsReport { add { OnNewAuditTrailsReportEvent += value; } remove { OnNewAuditTrailsReportEvent -= value; } }
        public static event OnPrintAuditTrailsReportEventHandler OnPrintAuditTrailsReport { add { OnPrintAuditTrailsReportEvent += value; } remove { OnPrintAuditTrailsReportEvent -= value; } }
        public static event OnViewAuditTrailsReportEventHandler OnViewAuditTrailsReport { add { OnViewAuditTrailsReportEvent += value; } remove { OnViewAuditTrailsReportEvent -= value; } }
        public static event OnCloseAuditTrailsReportEventHandler OnCloseAuditTrailsReport { add { OnCloseAuditTrailsReportEvent += value; } remove { OnCloseAuditTrailsReportEvent -= value; } }
        public static event OnCloseAuditTrailsGridEventHandler OnCloseAuditTrailsGrid { add { OnCloseAuditTrailsGridEvent += value; } remove { OnCloseAuditTrailsGridEvent -= value; } }
        /// <summary>
        /// A subscriber on these licence events can be added more than once. Each duplicate
        /// subscription is invoked again, and each removal takes away only one.
        /// </summary>
        public static event OnCompanyRemovedFromLicenceEventHandler OnCompanyRemovedFromLicence { add { OnCompanyRemovedFromLicenceEvent += value; } remove { OnCompanyRemovedFromLicenceEvent -= value; } }
        /// <summary>
        /// Additions and removals use separate fields. A listener that must react to both has to
        /// subscribe to each of the two events.
        /// </summary>
        public static event OnNewCompanyAddedToLicenceEventHandler OnNewCompanyAddedToLicence { add { OnNewCompanyAddedToLicenceEvent += value; } remove { OnNewCompanyAddedToLicenceEvent -= value; } }
        /// <summary>
        /// The report events carry handler types named after them. A handler must match that
        /// delegate's signature, and C# will not implicitly convert a delegate instance of another
        /// type even when the signatures look alike.
        /// </summary>
        public static event OnReportSelectItemEventEventHandler OnReportSelectItemEvent { add { OnReportSelectItemEventEvent += value; } remove { OnReportSelectItemEventEvent -= value; } }
        public static event OnReportSupplierRemittanceEventEventHandler OnReportSupplierRemittanceEvent { add { OnReportSupplierRemittanceEventEvent += value; } remove { OnReportSupplierRemittanceEventEvent -= value; } }
        public static event OnReportSupplierLedgerEventEventHandler OnReportSupplierLedgerEvent { add { OnReportSupplierLedgerEventEvent += value; } remove { OnReportSupplierLedgerEventEvent -= value; } }
        public static event OnReportCustStatementEventEventHandler OnReportCustStatementEvent { add { OnReportCustStatementEventEvent += value; } remove { OnReportCustStatementEventEvent -= value; } }
        public static event OnReportCustLedgerEventEventHandler OnReportCustLedgerEvent { add { OnReportCustLedgerEventEvent += value; } remove { OnReportCustLedgerEventEvent -= value; } }
        public static event OnReportContactListDetailedEventEventHandler OnReportContactListDetailedEvent { add { OnReportContactListDetailedEventEvent += value; } remove { OnReportContactListDetailedEventEvent -= value; } }
        /// <summary>
        /// This one drops the Event suffix from its event name, so its field is
        /// OnReportContactTurnoverEvent, while its neighbours end in EventEvent. Subscribers must
        /// use the exact event name as declared.
        /// </summary>
        public static event OnReportContactTurnoverEventHandler OnReportContactTurnover { add { OnReportContactTurnoverEvent += value; } remove { OnReportContactTurnoverEvent -= value; } }
        /// <summary>
        /// The accessor body is the only code between a subscriber and the field. Logging or a
        /// breakpoint placed in add or remove here therefore observes every subscription to this
        /// event.
        /// </summary>
        public static event OnReportContactListEventEventHandler OnReportContactListEvent { add { OnReportContactListEventEvent += value; } remove { OnReportContactListEventEvent -= value; } }
    }
}
