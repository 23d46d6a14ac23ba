/*
 * Raises this class's events on behalf of the rest of the application: each protected method
 * checks whether its event field has any subscriber and, if so, invokes it, passing through any
 * argument without change. The methods are grouped by area (stock, invoices, receipts, nominal
 * ledger, reports, VAT, contacts, companies, banking, list grids and nominal rates), but none of
 * them depends on another, and no order of calls is required. The only state involved is the event
 * fields themselves, which are assigned when handlers subscribe. A handful of public Fire methods
 * let outside code trigger protected raisers; each returns null.
 */
using Microsoft.VisualBasic;
using System.Windows.Forms;
using BRAROZO.SME.Financials.Win;

namespace BRAROZO.SME.Financials.Win.Events
{
	public partial class Events
	{
		/// <summary>
		/// The selected stock item is passed as a plain object, so each handler has to cast it to
		/// the type it expects. A null item is still forwarded, because the guard below tests only
		/// whether the delegate exists, not the argument.
		/// </summary>
		protected void StockItemSelectedChangeEvent(object StockItem)
		{
			// An event field stays null until some handler subscribes, and invoking a null
			// delegate throws NullReferenceException. This guard therefore turns a raise with no
			// listeners into a silent no-op. Every raiser in this class repeats the same
			// check-then-invoke pattern.
			if (OnStockItemSelectedChangeEventEvent != null)
				OnStockItemSelectedChangeEventEvent(StockItem);
		}

		/// <summary>
		/// Save-and-close and save-and-new carry no payload. Handlers must read the record being
		/// edited from their own state rather than from the event.
		/// </summary>
		protected void StockSaveAndCloseEvent()
		{
			if (OnStockSaveAndCloseEventEvent != null)
				OnStockSaveAndCloseEventEvent();
		}

		protected void StockSaveAndNewEvent()
		{
			if (OnStockSaveAndNewEventEvent != null)
				OnStockSaveAndNewEventEvent();
		}

		protected void StockDeleteRowEvent()
		{
			if (OnStockDeleteRowEventEvent != null)
				OnStockDeleteRowEventEvent();
		}

		/// <summary>
		/// The stock ID is forwarded as given with no range check. Zero, negative or unknown IDs
		/// reach handlers unchanged, and it is up to them to reject those values.
		/// </summary>
		protected void StockItemRefreshEvent(int StockID)
		{
			if (OnStockItemRefreshEventEvent != null)
				OnStockItemRefreshEventEvent(StockID);
		}

		/// <summary>
		/// The lead-time, reorder, minimum, maximum, code-table and turnover change raisers that
		/// follow carry no arguments. They only signal that a value changed, so listeners must
		/// re-read the figures themselves.
		/// </summary>
		protected void StockLeadTimeChangeEvent()
		{
			if (OnStockLeadTimeChangeEventEvent != null)
				OnStockLeadTimeChangeEventEvent();
		}

		protected void StockReorderLevelChangeEvent()
		{
			if (OnStockReorderLevelChangeEventEvent != null)
				OnStockReorderLevelChangeEventEvent();
		}

		protected void StockMinLevelChangeEvent()
		{
			if (OnStockMinLevelChangeEventEvent != null)
				OnStockMinLevelChangeEventEvent();
		}

		protected void StockMaxLevelChangeEvent()
		{
			if (OnStockMaxLevelChangeEventEvent != null)
				OnStockMaxLevelChangeEventEvent();
		}

		protected void StockCodeTablesChangeEvent()
		{
			if (OnStockCodeTablesChangeEventEvent != null)
				OnStockCodeTablesChangeEventEvent();
		}

		protected void StockTurnoverChangeEvent()
		{
			if (OnStockTurnoverChangeEventEvent != null)
				OnStockTurnoverChangeEventEvent();
		}

		/// <summary>
		/// The list row change passes the stock ID of the newly focused row. Handlers run
		/// synchronously, so the raise returns only after every subscriber has finished.
		/// </summary>
		protected void StockListRowChangeEvent(int StockID)
		{
			if (OnStockListRowChangeEventEvent != null)
				OnStockListRowChangeEventEvent(StockID);
		}

		protected void StockAbandonChangesEvent()
		{
			if (OnStockAbandonChangesEventEvent != null)
				OnStockAbandonChangesEventEvent();
		}

		/// <summary>
		/// The invoice raisers below split into goods-or-service and manual-or-purchase variants.
		/// Each variant has its own event field, so a handler subscribed to one variant never sees
		/// the other.
		/// </summary>
		protected void SaveAndNewGoodsOrServiceInvoiceEvent()
		{
			if (OnSaveAndNewGoodsOrServiceInvoiceEventEvent != null)
				OnSaveAndNewGoodsOrServiceInvoiceEventEvent();
		}

		protected void SaveAndCloseGoodsOrServiceInvoiceEvent()
		{
			if (OnSaveAndCloseGoodsOrServiceInvoiceEventEvent != null)
				OnSaveAndCloseGoodsOrServiceInvoiceEventEvent();
		}

		protected void SaveAndNewManualOrPurchaseInvoiceEvent()
		{
			if (OnSaveAndNewManualOrPurchaseInvoiceEventEvent != null)
				OnSaveAndNewManualOrPurchaseInvoiceEventEvent();
		}

		protected void SaveAndCloseManualOrPurchaseInvoiceEvent()
		{
			if (OnSaveAndCloseManualOrPurchaseInvoiceEventEvent != null)
				OnSaveAndCloseManualOrPurchaseInvoiceEventEvent();
		}

		/// <summary>
		/// The abandon raisers signal that pending invoice edits should be dropped. Because the
		/// raise is parameterless, whatever is discarded is decided entirely by the handlers.
		/// </summary>
		protected void AbandonManualOrPurchaseInvoiceEvent()
		{
			if (OnAbandonManualOrPurchaseInvoiceEventEvent != null)
				OnAbandonManualOrPurchaseInvoiceEventEvent();
		}

		protected void AbandonGoodsOrServiceInvoiceEvent()
		{
			if (OnAbandonGoodsOrServiceInvoiceEventEvent != null)
				OnAbandonGoodsOrServiceInvoiceEventEvent();
		}

		/// <summary>
		/// The method name and the event field it raises differ: this method fires
		/// OnOpenInvoiceInInvoiceListEvent. Subscribers attach to the field name, so renaming the
		/// method does not affect who receives the event. The same holds for the cancel, modify,
		/// print and batch-print raisers further down.
		/// </summary>
		protected void OpenInvoiceToolClickEvent()
		{
			if (OnOpenInvoiceInInvoiceListEvent != null)
				OnOpenInvoiceInInvoiceListEvent();
		}

		/// <summary>
		/// Sales and purchase invoice saves each have their own notification event. A listener that
		/// needs to react to both kinds of save must subscribe to both fields.
		/// </summary>
		protected void NewSalesInvoiceSavedEvent()
		{
			if (OnNewSalesInvoiceSavedEvent != null)
				OnNewSalesInvoiceSavedEvent();
		}

		protected void NewPurchaseInvoiceSavedEvent()
		{
			if (OnNewPurchaseInvoiceSavedEvent != null)
				OnNewPurchaseInvoiceSavedEvent();
		}

		protected void CancelInvoiceToolclickEvent()
		{
			if (OnCancelInvoiceInInvoiceListEvent != null)
				OnCancelInvoiceInInvoiceListEvent();
		}

		protected void ModifyInvoiceToolclickEvent()
		{
			if (OnModifyInvoiceInInvoiceListEvent != null)
				OnModifyInvoiceInInvoiceListEvent();
		}

		protected void PrintInvoiceToolclickEvent()
		{
			if (OnPrintInvoiceInInvoiceListEvent != null)
				OnPrintInvoiceInInvoiceListEvent();
		}

		protected void PrintInvoiceBatchToolclickEvent()
		{
			if (OnPrintBatchInInvoiceListEvent != null)
				OnPrintBatchInInvoiceListEvent();
		}

		/// <summary>
		/// The export raiser has no argument, so the handler must find out on its own which grid or
		/// list is currently being exported.
		/// </summary>
		protected void ExportToExcelEvent()
		{
			if (OnExportToExcelToolClickEventEvent != null)
				OnExportToExcelToolClickEventEvent();
		}

		protected void SaveInvoiceOptionsEvent()
		{
			if (OnSaveInvoiceOptionsEventEvent != null)
				OnSaveInvoiceOptionsEventEvent();
		}

		protected void CalculateInvoiceNetEvent()
		{
			if (OnCalculateInvoiceNetEventEvent != null)
				OnCalculateInvoiceNetEventEvent();
		}

		/// <summary>
		/// The receipt and payment raisers follow the same parameterless pattern, so handlers must
		/// read the receipt or payment being processed from their own state.
		/// </summary>
		protected void SaveAndCloseReceiptEvent()
		{
			if (OnSaveAndCloseReceiptEventEvent != null)
				OnSaveAndCloseReceiptEventEvent();
		}

		protected void ReceiptPostedEvent()
		{
			if (OnReceiptPostedEventEvent != null)
				OnReceiptPostedEventEvent();
		}

		protected void PaymentPostedEvent()
		{
			if (OnPaymentPostedEventEvent != null)
				OnPaymentPostedEventEvent();
		}

		protected void SaveAndNewReceiptEvent()
		{
			if (OnSaveAndNewReceiptEventEvent != null)
				OnSaveAndNewReceiptEventEvent();
		}

		protected void ClearReceiptEvent()
		{
			if (OnClearReceiptEventEvent != null)
				OnClearReceiptEventEvent();
		}

		/// <summary>
		/// The auto-allocate, withdraw-unallocated and end-payslip fields start with a lowercase
		/// "on", unlike most fields here. Code that subscribes must use that exact spelling.
		/// </summary>
		protected void AutoAllocateReceiptEvent()
		{
			if (onAutoAllocateReceiptEventEvent != null)
				onAutoAllocateReceiptEventEvent();
		}

		protected void WithdrawUnallocatedReceiptEvent()
		{
			if (onWithdrawUnallocatedReceiptEventEvent != null)
				onWithdrawUnallocatedReceiptEventEvent();
		}

		protected void EndPayslipReceiptEvent()
		{
			if (onEndPayslipReceiptEventEvent != null)
				onEndPayslipReceiptEventEvent();
		}

		/// <summary>
		/// The nominal-account raisers below signal selection, grid updates and account open, new,
		/// save and delete. The raisers do not carry the account itself; except for the
		/// selected-change raiser further down, handlers find it through their own references.
		/// </summary>
		protected void NomAccountSelectedEvent()
		{
			if (OnNomAccountSelectedEventEvent != null)
				OnNomAccountSelectedEventEvent();
		}

		protected void NomTransGridUpdateEvent()
		{
			if (OnNomTransGridUpdateEventEvent != null)
				OnNomTransGridUpdateEventEvent();
		}

		protected void NominalOpenAccountEvent()
		{
			if (OnNominalOpenAccountEventEvent != null)
				OnNominalOpenAccountEventEvent();
		}

		protected void NominalNewAccountEvent()
		{
			if (OnNominalNewAccountEventEvent != null)
				OnNominalNewAccountEventEvent();
		}

		protected void NominalSaveAccountEvent()
		{
			if (OnNominalSaveAccountEventEvent != null)
				OnNominalSaveAccountEventEvent();
		}

		protected void NominalDeleteAccountEvent()
		{
			if (OnNominalDeleteAccountEventEvent != null)
				OnNominalDeleteAccountEventEvent();
		}

		protected void JournalsSaveAndCloseEvent()
		{
			if (OnJournalSaveAndCloseEventEvent != null)
				OnJournalSaveAndCloseEventEvent();
		}

		protected void JournalsSaveAndNewEvent()
		{
			if (OnJournalSaveAndNewEventEvent != null)
				OnJournalSaveAndNewEventEvent();
		}

		protected void JournalsClearEvent()
		{
			if (OnJournalsClearEventEvent != null)
				OnJournalsClearEventEvent();
		}

		protected void NominalListViewRefresh()
		{
			if (OnNominalListViewRefreshEvent != null)
				OnNominalListViewRefreshEvent();
		}

		/// <summary>
		/// The nominal account is passed as an untyped object. Any null or mismatched object goes
		/// straight to the handlers, which are responsible for casting and checking it.
		/// </summary>
		protected void NomAccountSelectedChangeEvent(object NomAcc)
		{
			if (OnNomAccountSelectedChangeEventEvent != null)
				OnNomAccountSelectedChangeEventEvent(NomAcc);
		}

		protected void NominalSaveAndCloseAccountEvent()
		{
			if (OnNominalSaveAndCloseAccountEventEvent != null)
				OnNominalSaveAndCloseAccountEventEvent();
		}

		protected void NominalSaveAndNewAccountEvent()
		{
			if (OnNominalSaveAndNewAccountEventEvent != null)
				OnNominalSaveAndNewAccountEventEvent();
		}

		protected void NominalListAccountsEvent()
		{
			if (OnNominalListAccountsEventEvent != null)
				OnNominalListAccountsEventEvent();
		}

		/// <summary>
		/// The nominal row ID is forwarded unchanged, with the same absence of validation as the
		/// stock list row change.
		/// </summary>
		protected void NominalListRowChangeEvent(int NomID)
		{
			if (OnNominalListRowChangeEventEvent != null)
				OnNominalListRowChangeEventEvent(NomID);
		}

		protected void NominalListViewShowAllEvent()
		{
			if (OnNominalListViewShowAllEventEvent != null)
				OnNominalListViewShowAllEventEvent();
		}

		protected void NominalAbandonChangesEvent()
		{
			if (OnNominalAbandonChangesEventEvent != null)
				OnNominalAbandonChangesEventEvent();
		}

		/// <summary>
		/// Most report raisers take no arguments and lack the Event suffix in their method names.
		/// Each one fires a separate field, so a report viewer has to subscribe to every report it
		/// is meant to open.
		/// </summary>
		protected void ReportStockCodesList()
		{
			if (OnReportStockCodesListEventEvent != null)
				OnReportStockCodesListEventEvent();
		}

		protected void ReportStockCodesListPerBin()
		{
			if (OnReportStockCodesListPerBinEventEvent != null)
				OnReportStockCodesListPerBinEventEvent();
		}

		protected void ReportStockValuation()
		{
			if (OnReportStockValuationEventEvent != null)
				OnReportStockValuationEventEvent();
		}

		protected void ReportStockTurnover()
		{
			if (OnReportStockTurnoverEventEvent != null)
				OnReportStockTurnoverEventEvent();
		}

		protected void ReportStockReorderList()
		{
			if (OnReportStockReorderListEventEvent != null)
				OnReportStockReorderListEventEvent();
		}

		protected void ReportStockPriceList()
		{
			if (OnReportStockPriceListEventEvent != null)
				OnReportStockPriceListEventEvent();
		}

		protected void ReportStockCodeTables()
		{
			if (OnReportStockCodeTablesEventEvent != null)
				OnReportStockCodeTablesEventEvent();
		}

		protected void ReportStockAuditTrails()
		{
			if (OnReportStockAuditTrailsEventEvent != null)
				OnReportStockAuditTrailsEventEvent();
		}

		protected void ReportNominalTrialBalanceActive()
		{
			if (OnReportNominalTrialBalanceActiveEventEvent != null)
				OnReportNominalTrialBalanceActiveEventEvent();
		}

		protected void ReportNominalTrialBalanceAll()
		{
			if (OnReportNominalTrialBalanceAllEventEvent != null)
				OnReportNominalTrialBalanceAllEventEvent();
		}

		protected void ReportNominalCodesList()
		{
			if (OnReportNominalCodesListEventEvent != null)
				OnReportNominalCodesListEventEvent();
		}

		protected void ReportNominalLedger()
		{
			if (OnReportNominalLedgerEventEvent != null)
				OnReportNominalLedgerEventEvent();
		}

		protected void ReportControlAccounts()
		{
			if (OnReportControlAccountsEventEvent != null)
				OnReportControlAccountsEventEvent();
		}

		protected void ReportQuickFigures()
		{
			if (OnReportQuickFiguresEventEvent != null)
				OnReportQuickFiguresEventEvent();
		}

		protected void ReportFixedAssets()
		{
			if (OnReportFixedAssetsEventEvent != null)
				OnReportFixedAssetsEventEvent();
		}

		protected void ReportPartnerShareProfits()
		{
			if (OnReportPartnerShareProfitsEventEvent != null)
				OnReportPartnerShareProfitsEventEvent();
		}

		/// <summary>
		/// The VAT report raisers are parameterless. Any period or filter selection has to come
		/// from the handler's own state.
		/// </summary>
		protected void DetailedVATReportEvent()
		{
			if (OnDetailedVATReportEventEvent != null)
				OnDetailedVATReportEventEvent();
		}

		protected void VAT100ReportEvent()
		{
			if (OnVAT100ReportEventEvent != null)
				OnVAT100ReportEventEvent();
		}

		protected void VAT101ReportEvent()
		{
			if (OnVAT101ReportEventEvent != null)
				OnVAT101ReportEventEvent();
		}

		protected void VATStatisticsReportEvent()
		{
			if (OnVATStatisticsReportEventEvent != null)
				OnVATStatisticsReportEventEvent();
		}

		/// <summary>
		/// The contact report raisers share one Customer flag instead of having separate customer
		/// and supplier events. The boolean is forwarded as given, and how true or false is
		/// interpreted is decided entirely by the subscriber.
		/// </summary>
		protected void ReportContactHistoryEvent(bool Customer)
		{
			if (OnReportContactHistoryEventEvent != null)
				OnReportContactHistoryEventEvent(Customer);
		}

		protected void ReportAgedDebtorsCreditorsEvent(bool Customer)
		{
			if (OnReportAgedDebtorsCreditorsEventEvent != null)
				OnReportAgedDebtorsCreditorsEventEvent(Customer);
		}

		/// <summary>
		/// This field omits the trailing "Event" that its neighbours repeat. Subscribers must match
		/// the name exactly as it is spelled.
		/// </summary>
		protected void ReportContactTurnoverEvent(bool Customer)
		{
			if (OnReportContactTurnoverEvent != null)
				OnReportContactTurnoverEvent(Customer);
		}

		protected void ReportContactListEvent(bool Customer)
		{
			if (OnReportContactListEventEvent != null)
				OnReportContactListEventEvent(Customer);
		}

		protected void ReportContactListDetailedEvent(bool Customer)
		{
			if (OnReportContactListDetailedEventEvent != null)
				OnReportContactListDetailedEventEvent(Customer);
		}

		/// <summary>
		/// The customer and supplier ledger, statement and remittance raisers have no contact
		/// argument, so the handler must determine which account is meant.
		/// </summary>
		protected void ReportCustLedgerEvent()
		{
			if (OnReportCustLedgerEventEvent != null)
				OnReportCustLedgerEventEvent();
		}

		protected void ReportCustStatementEvent()
		{
			if (OnReportCustStatementEventEvent != null)
				OnReportCustStatementEventEvent();
		}

		protected void ReportSupplierLedgerEvent()
		{
			if (OnReportSupplierLedgerEventEvent != null)
				OnReportSupplierLedgerEventEvent();
		}

		protected void ReportSupplierRemittanceEvent()
		{
			if (OnReportSupplierRemittanceEventEvent != null)
				OnReportSupplierRemittanceEventEvent();
		}

		/// <summary>
		/// The item type string is forwarded without any check. A null or empty value reaches
		/// handlers as it stands.
		/// </summary>
		protected void ReportSelectItemEvent(string itemType)
		{
			if (OnReportSelectItemEventEvent != null)
				OnReportSelectItemEventEvent(itemType);
		}

		/// <summary>
		/// Licence additions and removals are announced without identifying the company. Listeners
		/// are expected to reload whatever licence state they show.
		/// </summary>
		protected void NewCompanyAddedToLicence()
		{
			if (OnNewCompanyAddedToLicenceEvent != null)
				OnNewCompanyAddedToLicenceEvent();
		}

		protected void CompanyRemovedFromLicence()
		{
			if (OnCompanyRemovedFromLicenceEvent != null)
				OnCompanyRemovedFromLicenceEvent();
		}

		protected void VATCodeSelectedEvent()
		{
			if (OnVATCodeSelectedEventEvent != null)
				OnVATCodeSelectedEventEvent();
		}

		/// <summary>
		/// The cash-account variant passes the chosen VAT code as an object. The plain
		/// VATCodeSelectedEvent above passes nothing.
		/// </summary>
		protected void VATCodeSelectedCashAccEvent(object VATCode)
		{
			if (OnVATCodeSelectedCashAccEventEvent != null)
				OnVATCodeSelectedCashAccEventEvent(VATCode);
		}

		/// <summary>
		/// The parameter named sender is forwarded as the only argument. Handlers receive it in
		/// place of any separate selection payload.
		/// </summary>
		protected void ContactAccountSelectedEvent(object sender)
		{
			if (OnContactAccountSelectedEvent != null)
				OnContactAccountSelectedEvent(sender);
		}

		protected void BankAccountSelectedEvent()
		{
			if (OnBankAccountSelectedEvent != null)
				OnBankAccountSelectedEvent();
		}

		protected void PSDiscSelectedEvent()
		{
			if (OnPSDiscSelectedEventEvent != null)
				OnPSDiscSelectedEventEvent();
		}

		protected void ECCodeSelectedEvent()
		{
			if (OnECCodeSelectedEventEvent != null)
				OnECCodeSelectedEventEvent();
		}

		protected void ContactCategorySelectedEvent()
		{
			if (OnContactCategorySelectedEventEvent != null)
				OnContactCategorySelectedEventEvent();
		}

		protected void InvoiceTypeSelectedEvent()
		{
			if (OnInvoiceTypeSelectedEventEvent != null)
				OnInvoiceTypeSelectedEventEvent();
		}

		protected void StockCategorySelectedEvent()
		{
			if (OnStockCategorySelectedEventEvent != null)
				OnStockCategorySelectedEventEvent();
		}

		/// <summary>
		/// The contact object is passed untyped to both the local and remote creation events. Each
		/// event has its own field, so the two paths notify separate sets of subscribers.
		/// </summary>
		protected void CreateContactEvent(object pBObject)
		{
			if (OnCreateContactEventEvent != null)
				OnCreateContactEventEvent(pBObject);
		}

		protected void CreateRemoteContactEvent(object pBObject)
		{
			if (OnCreateRemoteContactEventEvent != null)
				OnCreateRemoteContactEventEvent(pBObject);
		}

		protected void DeleteContactEvent()
		{
			if (OnDeleteContactEventEvent != null)
				OnDeleteContactEventEvent();
		}

		protected void ViewContactEvent()
		{
			if (OnViewContactEventEvent != null)
				OnViewContactEventEvent();
		}

		protected void SaveAndCloseContactEvent()
		{
			if (OnSaveAndCloseContactEventEvent != null)
				OnSaveAndCloseContactEventEvent();
		}

		protected void OpenCompanyEvent()
		{
			if (OnOpenCompanyEventEvent != null)
				OnOpenCompanyEventEvent();
		}

		protected void NewCompanyEvent()
		{
			if (OnNewCompanyEventEvent != null)
				OnNewCompanyEventEvent();
		}

		/// <summary>
		/// Both arguments are strings and are forwarded in the order dataPath, then companyGuid.
		/// The compiler cannot catch the two being swapped at a call site, so callers must keep
		/// that order.
		/// </summary>
		protected void ReloadCompanyEvent(string dataPath, string companyGuid)
		{
			if (OnReloadCompanyEvent != null)
				OnReloadCompanyEvent(dataPath, companyGuid);
		}

		protected void RegisterMigrateCompanyEvent()
		{
			if (OnRegisterMigrateCompanyEventEvent != null)
				OnRegisterMigrateCompanyEventEvent();
		}

		protected void RefreshCompanyListEvent()
		{
			if (OnRefreshCompanyListEventEvent != null)
				OnRefreshCompanyListEventEvent();
		}

		/// <summary>
		/// The engine object is passed through untyped, so the overview handler must cast it before
		/// use.
		/// </summary>
		protected void RefreshCompanyOverviewEvent(object AppEngine)
		{
			if (OnRefreshCompanyOverviewEventEvent != null)
				OnRefreshCompanyOverviewEventEvent(AppEngine);
		}

		protected void RenameCompanyEvent()
		{
			if (OnRenameCompanyEventEvent != null)
				OnRenameCompanyEventEvent();
		}

		/// <summary>
		/// The rename and delete raisers come in pairs. The parameterless request form,
		/// RenameCompanyEvent or DeleteCompanyEvent, is separate from the past-tense form, which
		/// carries the affected company object to its listeners.
		/// </summary>
		protected void RenamedCompanyEvent(object pCompany)
		{
			if (OnRenamedCompanyEventEvent != null)
				OnRenamedCompanyEventEvent(pCompany);
		}

		protected void DeleteCompanyEvent()
		{
			if (OnDeleteCompanyEventEvent != null)
				OnDeleteCompanyEventEvent();
		}

		protected void DeletedCompanyEvent(object pCompany)
		{
			if (OnDeletedCompanyEventEvent != null)
				OnDeletedCompanyEventEvent(pCompany);
		}

		protected void GiveLicenceEvent()
		{
			if (OnGiveLicenceEventEvent != null)
				OnGiveLicenceEventEvent();
		}

		protected void GetLicenceEvent()
		{
			if (OnGetLicenceEventEvent != null)
				OnGetLicenceEventEvent();
		}

		protected void NewAddressEvent()
		{
			if (OnNewAddressEventEvent != null)
				OnNewAddressEventEvent();
		}

		protected void DeleteAddressEvent()
		{
			if (OnDeleteAddressEventEvent != null)
				OnDeleteAddressEventEvent();
		}

		/// <summary>
		/// The Customer flag is forwarded unchanged to the category handlers, in the same way as in
		/// the contact report raisers.
		/// </summary>
		protected void ContactCategoriesEvent(bool Customer)
		{
			if (OnContactCategoriesEventEvent != null)
				OnContactCategoriesEventEvent(Customer);
		}

		protected void SaveContactCategoriesEvent()
		{
			if (OnSaveContactCategoriesEventEvent != null)
				OnSaveContactCategoriesEventEvent();
		}

		protected void SaveAndCloseContactCategoriesEvent()
		{
			if (OnSaveAndCloseContactCategoriesEventEvent != null)
				OnSaveAndCloseContactCategoriesEventEvent();
		}

		protected void AbandonContactCategoryChangesEvent()
		{
			if (OnAbandonContactCategoryChangesEventEvent != null)
				OnAbandonContactCategoryChangesEventEvent();
		}

		/// <summary>
		/// The method is spelled "Refresh" but the field it fires is spelled "Refesh". Subscribers
		/// must use the field's spelling or they will never be called.
		/// </summary>
		protected void RefreshContactCatListEvent()
		{
			if (OnRefeshContactCatListEventEvent != null)
				OnRefeshContactCatListEventEvent();
		}

		/// <summary>
		/// The opening-balance flag is forwarded as given, so the handlers decide what switching
		/// the mode on or off means.
		/// </summary>
		protected void SetOpeningBalanceModeEvent(bool bValue)
		{
			if (OnSetOpeningBalanceModeEventEvent != null)
				OnSetOpeningBalanceModeEventEvent(bValue);
		}

		/// <summary>
		/// The editing mode value is passed straight to subscribers, with no filtering of which
		/// modes are allowed.
		/// </summary>
		protected void SetClientSyncModeEvent(EditingMode Mode)
		{
			if (OnSetClientSyncModeEventEvent != null)
				OnSetClientSyncModeEventEvent(Mode);
		}

		protected void UpdateBalanceNowEvent()
		{
			if (OnUpdateBalanceNowEventEvent != null)
				OnUpdateBalanceNowEventEvent();
		}

		protected void SaveCompanyEvent()
		{
			if (OnSaveCompanyEventEvent != null)
				OnSaveCompanyEventEvent();
		}

		/// <summary>
		/// The bank account raisers below cover account creation and deletion, reconciliation and
		/// transfers. The reconciliation and transfer forms each have save-and-close, save-and-new
		/// and cancel signals, all of them without arguments.
		/// </summary>
		protected void NewBankAccountEvent()
		{
			if (OnNewBankAccountEventEvent != null)
				OnNewBankAccountEventEvent();
		}

		protected void DeleteBankAccountEvent()
		{
			if (OnDeleteBankAccountEventEvent != null)
				OnDeleteBankAccountEventEvent();
		}

		protected void BankReconcileEvent()
		{
			if (OnBankReconcileEventEvent != null)
				OnBankReconcileEventEvent();
		}

		protected void BankRecSaveAndCloseEvent()
		{
			if (OnBankRecSaveAndCloseEventEvent != null)
				OnBankRecSaveAndCloseEventEvent();
		}

		protected void BankRecSaveAndNewEvent()
		{
			if (OnBankRecSaveAndNewEventEvent != null)
				OnBankRecSaveAndNewEventEvent();
		}

		protected void BankRecCancelEvent()
		{
			if (OnBankRecCancelEventEvent != null)
				OnBankRecCancelEventEvent();
		}

		protected void BankRecPrintEvent()
		{
			if (OnBankRecPrintEventEvent != null)
				OnBankRecPrintEventEvent();
		}

		protected void BankRecAdjustmentEvent()
		{
			if (OnBankRecAdjustmentEventEvent != null)
				OnBankRecAdjustmentEventEvent();
		}

		protected void BankRecRefreshListEvent()
		{
			if (OnBankRecRefreshListEventEvent != null)
				OnBankRecRefreshListEventEvent();
		}

		protected void BankTransferEvent()
		{
			if (OnBankTransferEventEvent != null)
				OnBankTransferEventEvent();
		}

		protected void BankTransSaveAndCloseEvent()
		{
			if (OnBankTransSaveAndCloseEventEvent != null)
				OnBankTransSaveAndCloseEventEvent();
		}

		protected void BankTransSaveAndNewEvent()
		{
			if (OnBankTransSaveAndNewEventEvent != null)
				OnBankTransSaveAndNewEventEvent();
		}

		protected void BankTransCancelEvent()
		{
			if (OnBankTransCancelEventEvent != null)
				OnBankTransCancelEventEvent();
		}

		/// <summary>
		/// Each list area (audit trails, customers, suppliers, invoices) has the same five raisers:
		/// close grid, close report, view report, print report and new report. Each raiser uses its
		/// own field, so a screen only reacts to the list it subscribed to.
		/// </summary>
		protected void CloseAuditTrailsGridEvent()
		{
			if (OnCloseAuditTrailsGridEvent != null)
				OnCloseAuditTrailsGridEvent();
		}

		protected void CloseAuditTrailsReportEvent()
		{
			if (OnCloseAuditTrailsReportEvent != null)
				OnCloseAuditTrailsReportEvent();
		}

		protected void ViewAuditTrailsReportEvent()
		{
			if (OnViewAuditTrailsReportEvent != null)
				OnViewAuditTrailsReportEvent();
		}

		protected void PrintAuditTrailsReportEvent()
		{
			if (OnPrintAuditTrailsReportEvent != null)
				OnPrintAuditTrailsReportEvent();
		}

		protected void NewAuditTrailsReportEvent()
		{
			if (OnNewAuditTrailsReportEvent != null)
				OnNewAuditTrailsReportEvent();
		}

		protected void CloseCustomerListGridEvent()
		{
			if (OnCloseCustomerListGridEvent != null)
				OnCloseCustomerListGridEvent();
		}

		protected void CloseCustomerListReportEvent()
		{
			if (OnCloseCustomerListReportEvent != null)
				OnCloseCustomerListReportEvent();
		}

		protected void ViewCustomerListReportEvent()
		{
			if (OnViewCustomerListReportEvent != null)
				OnViewCustomerListReportEvent();
		}

		protected void PrintCustomerListReportEvent()
		{
			if (OnPrintCustomerListReportEvent != null)
				OnPrintCustomerListReportEvent();
		}

		protected void NewCustomerListReportEvent()
		{
			if (OnNewCustomerListReportEvent != null)
				OnNewCustomerListReportEvent();
		}

		protected void CloseSupplierListGridEvent()
		{
			if (OnCloseSupplierListGridEvent != null)
				OnCloseSupplierListGridEvent();
		}

		protected void CloseSupplierListReportEvent()
		{
			if (OnCloseSupplierListReportEvent != null)
				OnCloseSupplierListReportEvent();
		}

		protected void ViewSupplierListReportEvent()
		{
			if (OnViewSupplierListReportEvent != null)
				OnViewSupplierListReportEvent();
		}

		protected void PrintSupplierListReportEvent()
		{
			if (OnPrintSupplierListReportEvent != null)
				OnPrintSupplierListReportEvent();
		}

		protected void NewSupplierListReportEvent()
		{
			if (OnNewSupplierListReportEvent != null)
				OnNewSupplierListReportEvent();
		}

		protected void CloseInvoiceListGridEvent()
		{
			if (OnCloseInvoiceListGridEvent != null)
				OnCloseInvoiceListGridEvent();
		}

		protected void CloseInvoiceListReportEvent()
		{
			if (OnCloseInvoiceListReportEvent != null)
				OnCloseInvoiceListReportEvent();
		}

		protected void ViewInvoiceListReportEvent()
		{
			if (OnViewInvoiceListReportEvent != null)
				OnViewInvoiceListReportEvent();
		}

		protected void PrintInvoiceListReportEvent()
		{
			if (OnPrintInvoiceListReportEvent != null)
				OnPrintInvoiceListReportEvent();
		}

		protected void NewInvoiceListReportEvent()
		{
			if (OnNewInvoiceListReportEvent != null)
				OnNewInvoiceListReportEvent();
		}

		/// <summary>
		/// These update raisers announce that a lookup table has changed. Listeners are expected to
		/// re-read the data themselves, because no changed rows are passed along.
		/// </summary>
		protected void UpdateStockCatsEvent()
		{
			if (OnUpdateStockCatsEventEvent != null)
				OnUpdateStockCatsEventEvent();
		}

		protected void UpdateUnitsEvent()
		{
			if (OnUpdateUnitsEventEvent != null)
				OnUpdateUnitsEventEvent();
		}

		protected void UpdateBinsEvent()
		{
			if (OnUpdateBinsEventEvent != null)
				OnUpdateBinsEventEvent();
		}

		protected void UpdateVATCodesEvent()
		{
			if (OnUpdateVATCodesEventEvent != null)
				OnUpdateVATCodesEventEvent();
		}

		/// <summary>
		/// The Assets flag is forwarded unchanged, and the handler decides which rates screen to
		/// open based on it.
		/// </summary>
		protected void OpenNominalRates(bool Assets)
		{
			if (OnOpenNominalRatesEventEvent != null)
				OnOpenNominalRatesEventEvent(Assets);
		}

		protected void RefreshNominalRatesEvent()
		{
			if (OnRefreshNominalRatesEventEvent != null)
				OnRefreshNominalRatesEventEvent();
		}

		protected void AbandonNominalRatesEvent()
		{
			if (OnAbandonNominalRatesEventEvent != null)
				OnAbandonNominalRatesEventEvent();
		}

		protected void NewFixedAssetsEvent()
		{
			if (OnNewFixedAssetsEventEvent != null)
				OnNewFixedAssetsEventEvent();
		}

		protected void NewPartnersEvent()
		{
			if (OnNewPartnersEventEvent != null)
				OnNewPartnersEventEvent();
		}

		/// <summary>
		/// Save, save-and-new and save-and-close for nominal rates are separate events. A handler
		/// that must run on every save therefore has to subscribe to all three fields.
		/// </summary>
		protected void SaveNominalRatesEvent()
		{
			if (OnSaveNominalRatesEventEvent != null)
				OnSaveNominalRatesEventEvent();
		}

		protected void SaveAndNewNominalRatesEvent()
		{
			if (OnSaveAndNewNominalRatesEventEvent != null)
				OnSaveAndNewNominalRatesEventEvent();
		}

		protected void SaveAndCloseNominalRatesEvent()
		{
			if (OnSaveAndCloseNominalRatesEventEvent != null)
				OnSaveAndCloseNominalRatesEventEvent();
		}

		/// <summary>
		/// These public Fire wrappers expose protected raisers to code outside the class hierarchy.
		/// Each returns object but always yields null, so callers gain nothing from the return
		/// value.
		/// </summary>
		public object FireActionCancelled()
		{
			// Handlers run synchronously in subscription order. If one of them throws, the later
			// handlers are skipped and the exception propagates out of this method to the caller.
			this.ActionCancelledEvent();
			// Null is returned in every case, whether or not any handler was subscribed.
			return null;
		}

		protected void ActionCancelledEvent()
		{
			if (OnActionCancelledEvent != null)
				OnActionCancelledEvent();
		}

		/// <summary>
		/// The password-confirmation flag passes through ContinueEvent to subscribers without
		/// change.
		/// </summary>
		public object FireContinue(bool bNoNeedToConfirmPassword)
		{
			this.ContinueEvent(bNoNeedToConfirmPassword);
			return null;
		}

		protected void ContinueEvent(bool bNoNeedToConfirmPassword)
		{
			if (OnContinueEvent != null)
				OnContinueEvent(bNoNeedToConfirmPassword);
		}

		/// <summary>
		/// The show flag is forwarded unchanged, so the handlers decide whether true shows or hides
		/// the overviews.
		/// </summary>
		public object FireShowOverviews(bool bShow)
		{
			this.ShowOverviewsEvent(bShow);
			return null;
		}

		protected void ShowOverviewsEvent(bool bShow)
		{
			if (OnShowOverviewsEvent != null)
				OnShowOverviewsEvent(bShow);
		}

		/// <summary>
		/// The filter flag reaches the handlers unchanged, and they apply or clear the category
		/// filter according to its value.
		/// </summary>
		public object FireFilterFormsByCategory(bool bFilter)
		{
			this.FilterFormsByCategoryEvent(bFilter);
			return null;
		}

		protected void FilterFormsByCategoryEvent(bool bFilter)
		{
			if (OnFilterFormsByCategoryEvent != null)
				OnFilterFormsByCategoryEvent(bFilter);
		}

		/// <summary>
		/// This wrapper delegates to EditCompanyEvent and, like the other Fire wrappers, returns
		/// null.
		/// </summary>
		public object FireEditCompany()
		{
			this.EditCompanyEvent();
			return null;
		}

	}

}
