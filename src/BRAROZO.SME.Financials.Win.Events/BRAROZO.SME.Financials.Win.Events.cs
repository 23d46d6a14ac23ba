/*
 * Gives callers one place to trigger named notifications through a partial Events class with two
 * layers. The public Fire methods are thin entry points: each calls exactly one member on this
 * instance and passes its arguments straight through, and the object-returning ones return null.
 * The protected methods in the second region each raise one delegate, but first check that it is
 * not null, so raising one with nothing attached does nothing. Some Fire methods (opening
 * balances, new company created, change made) call those protected raisers directly, which links
 * the two layers.
 */
using System;
using BRAROZO;
using Microsoft.VisualBasic;
using System.Windows.Forms;
using BRAROZO.SME;
using System.ComponentModel;
using System.Runtime.CompilerServices;
namespace BRAROZO
{
namespace SME
{
namespace Financials
{
namespace Win
{
namespace Events
{
	public partial class Events
	{
		#region Functions

		/// <summary>
		/// The first of the Fire family. The inner braces are only a scoping block and change
		/// nothing. The object return is null on every path, so callers cannot learn from it
		/// whether anything happened.
		/// </summary>
		public object FireNominalOpenAccount()
		{

			{
				// Calls the target on this instance. Any exception it raises reaches the caller,
				// since there is no try block here.
				this.NominalOpenAccountEvent();
			}
			return null;
		}

		public object FireNominalNewAccount()
		{

			{
				this.NominalNewAccountEvent();
			}
			return null;
		}

		public object FireNominalSaveAccount()
		{

			{
				this.NominalSaveAccountEvent();
			}
			return null;
		}

		public object FireNominalDeleteAccount()
		{

			{
				this.NominalDeleteAccountEvent();
			}
			return null;
		}

		public object FireJournalSaveAndCloseEvent()
		{

			{
				this.JournalsSaveAndCloseEvent();
			}
			return null;
		}

		public object FireJournalSaveAndNewEvent()
		{

			{
				this.JournalsSaveAndNewEvent();
			}
			return null;
		}

		public object FireJournalsClearEvent()
		{

			{
				this.JournalsClearEvent();
			}
			return null;
		}

		public object FireNominalListViewRefresh()
		{

			{
				this.NominalListViewRefresh();
			}
			return null;
		}

		/// <summary>
		/// RuntimeHelpers.GetObjectValue hands on a copy when NomAcc is a boxed value type and the
		/// same reference otherwise. Whatever receives the account therefore cannot change the
		/// caller's boxed value in place.
		/// </summary>
		public object FireNomAccountSelectedChangeEvent(object NomAcc)
		{

			{
				this.NomAccountSelectedChangeEvent(RuntimeHelpers.GetObjectValue(NomAcc));
			}
			return null;
		}

		public object FireNominalSaveAndCloseAccount()
		{

			{
				this.NominalSaveAndCloseAccountEvent();
			}
			return null;
		}

		public object FireNominalSaveAndNewAccount()
		{

			{
				this.NominalSaveAndNewAccountEvent();
			}
			return null;
		}

		public object FireNominalListAccounts()
		{

			{
				this.NominalListAccountsEvent();
			}
			return null;
		}

		/// <summary>
		/// NomID is passed on unchanged. Nothing here checks its range, so zero or a negative ID
		/// reaches the target as given.
		/// </summary>
		public object FireNominalListRowChangeEvent(int NomID)
		{

			{
				this.NominalListRowChangeEvent(NomID);
			}
			return null;
		}

		public object FireNominalListViewShowAll()
		{

			{
				this.NominalListViewShowAllEvent();
			}
			return null;
		}

		public object FireNominalAbandonChangesEvent()
		{

			{
				this.NominalAbandonChangesEvent();
			}
			return null;
		}

		/// <summary>
		/// The goods-or-service invoice and the manual-or-purchase invoice each get their own
		/// save-and-new, save-and-close and abandon entry point. Each entry point calls a different
		/// target, so the two invoice kinds never share one.
		/// </summary>
		public object FireSaveAndNewGoodsOrServiceInvoice()
		{

			{
				this.SaveAndNewGoodsOrServiceInvoiceEvent();
			}
			return null;
		}

		public object FireSaveAndCloseGoodsOrServiceInvoice()
		{

			{
				this.SaveAndCloseGoodsOrServiceInvoiceEvent();
			}
			return null;
		}

		public object FireSaveAndNewManualOrPurchaseInvoice()
		{

			{
				this.SaveAndNewManualOrPurchaseInvoiceEvent();
			}
			return null;
		}

		public object FireSaveAndCloseManualOrPurchaseInvoice()
		{

			{
				this.SaveAndCloseManualOrPurchaseInvoiceEvent();
			}
			return null;
		}

		public object FireAbandonManualOrPurchaseInvoice()
		{

			{
				this.AbandonManualOrPurchaseInvoiceEvent();
			}
			return null;
		}

		public object FireAbandonGoodsOrServiceInvoice()
		{

			{
				this.AbandonGoodsOrServiceInvoiceEvent();
			}
			return null;
		}

		/// <summary>
		/// The method name and the target name differ (OpenOnInvoiceList versus
		/// OpenInvoiceToolClickEvent). Search by the target name when tracing a call from an
		/// invoice list.
		/// </summary>
		public object FireOpenOnInvoiceList()
		{

			{
				this.OpenInvoiceToolClickEvent();
			}
			return null;
		}

		public object FireCancelOnInvoiceList()
		{

			{
				this.CancelInvoiceToolclickEvent();
			}
			return null;
		}

		public object FireModifyOnInvoiceList()
		{

			{
				this.ModifyInvoiceToolclickEvent();
			}
			return null;
		}

		public object FirePrintInvoiceOnInvoiceList()
		{

			{
				this.PrintInvoiceToolclickEvent();
			}
			return null;
		}

        /// <summary>
        /// This is the batch counterpart of FirePrintInvoiceOnInvoiceList. It calls
        /// PrintInvoiceBatchToolclickEvent, not PrintInvoiceToolclickEvent.
        /// </summary>
        public object FirePrintBatchOnInvoiceList()
		{

			{
                this.PrintInvoiceBatchToolclickEvent();
			}
			return null;
		}

		/// <summary>
		/// Sales and purchase saves have separate entry points, so code that reacts to one kind of
		/// save is not reached by the other.
		/// </summary>
		public object FireNewSalesInvoiceSaved()
		{

			{
				this.NewSalesInvoiceSavedEvent();
			}
			return null;
		}

		public object FireNewPurchaseInvoiceSaved()
		{

			{
				this.NewPurchaseInvoiceSavedEvent();
			}
			return null;
		}

		public object FireExportToExcel()
		{

			{
				this.ExportToExcelEvent();
			}
			return null;
		}

		public object FireSaveInvoiceOptionsEvent()
		{

			{
				this.SaveInvoiceOptionsEvent();
			}
			return null;
		}

		public object FireCalculateInvoiceNetEvent()
		{

			{
				this.CalculateInvoiceNetEvent();
			}
			return null;
		}

		public object FireSaveAndNewReceipt()
		{

			{
				this.SaveAndNewReceiptEvent();
			}
			return null;
		}

		public object FireSaveAndCloseReceipt()
		{

			{
				this.SaveAndCloseReceiptEvent();
			}
			return null;
		}

		/// <summary>
		/// FireReceiptPostedEvent and FirePaymentPostedEvent call different targets, even though
		/// both follow the same shape.
		/// </summary>
		public object FireReceiptPostedEvent()
		{

			{
				this.ReceiptPostedEvent();
			}
			return null;
		}

		public object FirePaymentPostedEvent()
		{

			{
				this.PaymentPostedEvent();
			}
			return null;
		}

		public object FireClearReceipt()
		{

			{
				this.ClearReceiptEvent();
			}
			return null;
		}

		public object FireAutoAllocateReceiptEvent()
		{

			{
				this.AutoAllocateReceiptEvent();
			}
			return null;
		}

		/// <summary>
		/// The target is WithdrawUnallocatedReceiptEvent, which is spelled with a "d" that the
		/// method name lacks. Renaming either one must keep this call compiling.
		/// </summary>
		public object FireWithdrawUnallocateReceiptEvent()
		{

			{
				this.WithdrawUnallocatedReceiptEvent();
			}
			return null;
		}

		public object FireEndPayslipReceiptEvent()
		{

			{
				this.EndPayslipReceiptEvent();
			}
			return null;
		}

		/// <summary>
		/// These four methods return void instead of object. Each calls a protected raiser defined
		/// further down that null-checks its delegate, so firing one with no handler attached is a
		/// no-op.
		/// </summary>
		public void FireSaveAndCloseOpeningBalances()
		{
			this.SaveAndCloseOpeningBalances();
		}

		public void FireSaveAndNewOpeningBalances()
		{
			this.SaveAndNewOpeningBalances();
		}

		public void FireAbandonOpeningBalances()
		{
			this.AbandonOpeningBalances();
		}

		/// <summary>
		/// FireNewCompanyCreated goes to NewCompanyCreated, and FireNewCompanyEvent goes to
		/// NewCompanyEvent. These are two distinct paths, and they are not interchangeable.
		/// </summary>
		public void FireNewCompanyCreated()
		{
			this.NewCompanyCreated();
		}

		public object FireReportStockCodesList()
		{

			{
				this.ReportStockCodesList();
			}
			return null;
		}

		public object FireReportStockCodesListPerBin()
		{

			{
				this.ReportStockCodesListPerBin();
			}
			return null;
		}

		public object FireReportStockValuation()
		{

			{
				this.ReportStockValuation();
			}
			return null;
		}

		public object FireReportStockTurnover()
		{

			{
				this.ReportStockTurnover();
			}
			return null;
		}

		public object FireReportStockReorderList()
		{

			{
				this.ReportStockReorderList();
			}
			return null;
		}

		public object FireReportStockPriceList()
		{

			{
				this.ReportStockPriceList();
			}
			return null;
		}

		public object FireReportStockCodeTables()
		{

			{
				this.ReportStockCodeTables();
			}
			return null;
		}

		public object FireReportStockAuditTrails()
		{

			{
				this.ReportStockAuditTrails();
			}
			return null;
		}

		/// <summary>
		/// The Active and All trial balance requests call separate targets, and neither takes an
		/// argument. The choice between the two reports is made by which method the caller invokes.
		/// </summary>
		public object FireReportNominalTrialBalanceActive()
		{

			{
				this.ReportNominalTrialBalanceActive();
			}
			return null;
		}

		public object FireReportNominalTrialBalanceAll()
		{

			{
				this.ReportNominalTrialBalanceAll();
			}
			return null;
		}

		public object FireReportNominalCodesList()
		{

			{
				this.ReportNominalCodesList();
			}
			return null;
		}

		public object FireReportNominalLedger()
		{

			{
				this.ReportNominalLedger();
			}
			return null;
		}

		public object FireReportControlAccounts()
		{

			{
				this.ReportControlAccounts();
			}
			return null;
		}

		public object FireReportQuickFigures()
		{

			{
				this.ReportQuickFigures();
			}
			return null;
		}

		public object FireReportFixedAssets()
		{

			{
				this.ReportFixedAssets();
			}
			return null;
		}

		public object FireReportPartnerShareProfits()
		{

			{
				this.ReportPartnerShareProfits();
			}
			return null;
		}

		public object FireDetailedVATReport()
		{

			{
				this.DetailedVATReportEvent();
			}
			return null;
		}

		public object FireVAT100Report()
		{

			{
				this.VAT100ReportEvent();
			}
			return null;
		}

		public object FireVAT101Report()
		{

			{
				this.VAT101ReportEvent();
			}
			return null;
		}

		public object FireReportVATStatistics()
		{

			{
				this.VATStatisticsReportEvent();
			}
			return null;
		}

		/// <summary>
		/// The Customer flag is forwarded unchanged. The same bool pattern is used by the other
		/// contact reports below and by FireContactCategories. The target decides what true and
		/// false select.
		/// </summary>
		public object FireReportContactHistory(bool Customer)
		{

			{
				this.ReportContactHistoryEvent(Customer);
			}
			return null;
		}

		public object FireReportAgedDebtorsCreditors(bool Customer)
		{

			{
				this.ReportAgedDebtorsCreditorsEvent(Customer);
			}
			return null;
		}

		public object FireReportContactTurnover(bool Customer)
		{

			{
				this.ReportContactTurnoverEvent(Customer);
			}
			return null;
		}

		public object FireReportContactList(bool Customer)
		{

			{
				this.ReportContactListEvent(Customer);
			}
			return null;
		}

		public object FireReportContactListDetailed(bool Customer)
		{

			{
				this.ReportContactListDetailedEvent(Customer);
			}
			return null;
		}

		public object FireReportCustLedger()
		{

			{
				this.ReportCustLedgerEvent();
			}
			return null;
		}

		public object FireReportCustStatement()
		{

			{
				this.ReportCustStatementEvent();
			}
			return null;
		}

		public object FireReportSupplierLedger()
		{

			{
				this.ReportSupplierLedgerEvent();
			}
			return null;
		}

		public object FireReportSupplierRemittance()
		{

			{
				this.ReportSupplierRemittanceEvent();
			}
			return null;
		}

		/// <summary>
		/// itemType is forwarded exactly as given, without trimming or validation. A null or
		/// unexpected value reaches the target as is.
		/// </summary>
		public object FireReportSelectItemEvent(string itemType)
		{

			{
				this.ReportSelectItemEvent(itemType);
			}
			return null;
		}

		public object FireNewCompanyAddedToLicence()
		{

			{
				this.NewCompanyAddedToLicence();
			}
			return null;
		}

		public object FireCompanyRemovedFromLicence()
		{

			{
				this.CompanyRemovedFromLicence();
			}
			return null;
		}

		public object FireVATCodeSelectedEvent()
		{

			{
				this.VATCodeSelectedEvent();
			}
			return null;
		}

		/// <summary>
		/// The VAT code travels as an object through GetObjectValue, so a boxed value type arrives
		/// as a copy.
		/// </summary>
		public object FireVATCodeSelectedCashAccEvent(object VATCode)
		{

			{
				this.VATCodeSelectedCashAccEvent(RuntimeHelpers.GetObjectValue(VATCode));
			}
			return null;
		}

		/// <summary>
		/// The sender is forwarded as an object. Its type is not checked here.
		/// </summary>
		public object FireContactAccountSelectedEvent(object sender)
		{

			{
				this.ContactAccountSelectedEvent(RuntimeHelpers.GetObjectValue(sender));
			}
			return null;
		}

		public object FireBankAccountSelectedEvent()
		{

			{
				this.BankAccountSelectedEvent();
			}
			return null;
		}

		public object FirePSDiscSelectedEvent()
		{

			{
				this.PSDiscSelectedEvent();
			}
			return null;
		}

		public object FireECCodeSelectedEvent()
		{

			{
				this.ECCodeSelectedEvent();
			}
			return null;
		}

		public object FireContactCategorySelectedEvent()
		{

			{
				this.ContactCategorySelectedEvent();
			}
			return null;
		}

		public object FireInvoiceTypeSelectedEvent()
		{

			{
				this.InvoiceTypeSelectedEvent();
			}
			return null;
		}

		public object FireStockCategorySelectedEvent()
		{

			{
				this.StockCategorySelectedEvent();
			}
			return null;
		}

		public object FireUpdateStockCats()
		{

			{
				this.UpdateStockCatsEvent();
			}
			return null;
		}

		public object FireUpdateUnits()
		{

			{
				this.UpdateUnitsEvent();
			}
			return null;
		}

		/// <summary>
		/// The method name is singular (FireUpdateBin), but the target is the plural
		/// UpdateBinsEvent.
		/// </summary>
		public object FireUpdateBin()
		{

			{
				this.UpdateBinsEvent();
			}
			return null;
		}

		public object FireUpdateVATCodes()
		{

			{
				this.UpdateVATCodesEvent();
			}
			return null;
		}

		/// <summary>
		/// Assets is passed straight to OpenNominalRates. That target name has no Event suffix,
		/// unlike most of the others.
		/// </summary>
		public object FireOpenNomianlRates(bool Assets)
		{

			{
				this.OpenNominalRates(Assets);
			}
			return null;
		}

		public object FireRefreshNominalRates()
		{

			{
				this.RefreshNominalRatesEvent();
			}
			return null;
		}

		public object FireAbandonNominalRates()
		{

			{
				this.AbandonNominalRatesEvent();
			}
			return null;
		}

		public object FireNewFixedAssets()
		{

			{
				this.NewFixedAssetsEvent();
			}
			return null;
		}

		public object FireNewPartners()
		{

			{
				this.NewPartnersEvent();
			}
			return null;
		}

		public object FireSaveNominalRates()
		{

			{
				this.SaveNominalRatesEvent();
			}
			return null;
		}

		public object FireSaveAndNewNominalRates()
		{

			{
				this.SaveAndNewNominalRatesEvent();
			}
			return null;
		}

		public object FireSaveAndCloseNominalRates()
		{

			{
				this.SaveAndCloseNominalRatesEvent();
			}
			return null;
		}

		/// <summary>
		/// The contact object goes through GetObjectValue before CreateContactEvent receives it.
		/// </summary>
		public object FireCreateContactEvent(object pBObject)
		{

			{
				this.CreateContactEvent(RuntimeHelpers.GetObjectValue(pBObject));
			}
			return null;
		}

        /// <summary>
        /// This mirrors FireCreateContactEvent but calls CreateRemoteContactEvent. It is a separate
        /// path with the same argument handling.
        /// </summary>
        public object FireCreateRemoteContactEvent(object pBObject)
		{

			{
                this.CreateRemoteContactEvent(RuntimeHelpers.GetObjectValue(pBObject));
			}
			return null;
		}

		public object FireDeleteContactEvent()
		{

			{
				this.DeleteContactEvent();
			}
			return null;
		}

		public object FireViewContactEvent()
		{

			{
				this.ViewContactEvent();
			}
			return null;
		}

		public object FireSaveAndCloseContactEvent()
		{

			{
				this.SaveAndCloseContactEvent();
			}
			return null;
		}

		public object FireOpenCompanyEvent()
		{

			{
				this.OpenCompanyEvent();
			}
			return null;
		}

		public object FireNewCompanyEvent()
		{

			{
				this.NewCompanyEvent();
			}
			return null;
		}

		/// <summary>
		/// Both arguments are strings and are forwarded in the order dataPath, then companyGuid.
		/// Swapping them at a call site would still compile.
		/// </summary>
		public object FireReloadCompanyEvent(string dataPath, string companyGuid)
		{

			{
				this.ReloadCompanyEvent(dataPath, companyGuid);
			}
			return null;
		}

		public object FireRegisterMigrateCompanyEvent()
		{

			{
				this.RegisterMigrateCompanyEvent();
			}
			return null;
		}

		/// <summary>
		/// The engine object is forwarded as an object through GetObjectValue. Nothing here
		/// inspects it.
		/// </summary>
		public object FireRefreshCompanyOverviewEvent(object AppEngine)
		{

			{
				this.RefreshCompanyOverviewEvent(RuntimeHelpers.GetObjectValue(AppEngine));
			}
			return null;
		}

		public object FireRefreshCompanyListEvent()
		{

			{
				this.RefreshCompanyListEvent();
			}
			return null;
		}

		public object FireRenameCompanyEvent()
		{

			{
				this.RenameCompanyEvent();
			}
			return null;
		}

		/// <summary>
		/// RenameCompanyEvent takes no argument, while RenamedCompanyEvent carries the company
		/// object. The delete pair below follows the same split.
		/// </summary>
		public object FireRenamedCompanyEvent(object pCompany)
		{

			{
				this.RenamedCompanyEvent(RuntimeHelpers.GetObjectValue(pCompany));
			}
			return null;
		}

		public object FireDeleteCompanyEvent()
		{

			{
				this.DeleteCompanyEvent();
			}
			return null;
		}

		public object FireDeletedCompanyEvent(object pCompany)
		{

			{
				this.DeletedCompanyEvent(RuntimeHelpers.GetObjectValue(pCompany));
			}
			return null;
		}

		public object FireGiveLicenceEvent()
		{

			{
				this.GiveLicenceEvent();
			}
			return null;
		}

		public object FireGetLicenceEvent()
		{

			{
				this.GetLicenceEvent();
			}
			return null;
		}

		public object FireNewAddressEvent()
		{

			{
				this.NewAddressEvent();
			}
			return null;
		}

		public object FireDeleteAddressEvent()
		{

			{
				this.DeleteAddressEvent();
			}
			return null;
		}

		public object FireContactCategories(bool Customer)
		{

			{
				this.ContactCategoriesEvent(Customer);
			}
			return null;
		}

		public object FireSaveContactCategories()
		{

			{
				this.SaveContactCategoriesEvent();
			}
			return null;
		}

		public object FireSaveAndCloseContactCategories()
		{

			{
				this.SaveAndCloseContactCategoriesEvent();
			}
			return null;
		}

		public object FireAbandonContactCategoryChanges()
		{

			{
				this.AbandonContactCategoryChangesEvent();
			}
			return null;
		}

		public object FireRefreshContactCatList()
		{

			{
				this.RefreshContactCatListEvent();
			}
			return null;
		}

		public object FireSetOpeningBalanceMode(bool bValue)
		{

			{
				this.SetOpeningBalanceModeEvent(bValue);
			}
			return null;
		}

		/// <summary>
		/// The EditingMode value is forwarded without any check that it is a defined member of the
		/// enum.
		/// </summary>
		public object FireSetClientSyncMode(EditingMode Mode)
		{

			{
				this.SetClientSyncModeEvent(Mode);
			}
			return null;
		}

		public object FireUpdateBalanceNow()
		{

			{
				this.UpdateBalanceNowEvent();
			}
			return null;
		}

		/// <summary>
		/// ChangeMadeEvent is the protected raiser shown below. Calling this with no handler
		/// attached therefore does nothing.
		/// </summary>
		public object FireChangeMadeEvent()
		{

			{
				this.ChangeMadeEvent();
			}
			return null;
		}

		public object FireSaveCompanyEvent()
		{

			{
				this.SaveCompanyEvent();
			}
			return null;
		}

		/// <summary>
		/// This method has no Fire prefix. It checks and raises OnLoadToolBarEventEvent itself, so
		/// nothing happens when no handler is attached. showButton is optional, and Category is
		/// passed first.
		/// </summary>
		public object LoadToolBarEvent(string Category, string showButton = "")
		{

			{
				if (OnLoadToolBarEventEvent != null)
				{
					OnLoadToolBarEventEvent(Category, showButton);
				}
			}
			return null;
		}

		public object FireNewBankAccountEvent()
		{

			{
				this.NewBankAccountEvent();
			}
			return null;
		}

		public object FireDeleteBankAccountEvent()
		{

			{
				this.DeleteBankAccountEvent();
			}
			return null;
		}

		public object FireBankReconcileEvent()
		{

			{
				this.BankReconcileEvent();
			}
			return null;
		}

		public object FireBankRecSaveAndCloseEvent()
		{

			{
				this.BankRecSaveAndCloseEvent();
			}
			return null;
		}

		public object FireBankRecSaveAndNewEvent()
		{

			{
				this.BankRecSaveAndNewEvent();
			}
			return null;
		}

		public object FireBankRecCancelEvent()
		{

			{
				this.BankRecCancelEvent();
			}
			return null;
		}

		public object FireBankRecPrintEvent()
		{

			{
				this.BankRecPrintEvent();
			}
			return null;
		}

		public object FireBankRecAdjustmentEvent()
		{

			{
				this.BankRecAdjustmentEvent();
			}
			return null;
		}

		public object FireBankRecRefreshList()
		{

			{
				this.BankRecRefreshListEvent();
			}
			return null;
		}

		public object FireBankTransferEvent()
		{

			{
				this.BankTransferEvent();
			}
			return null;
		}

		public object FireBankTransSaveAndCloseEvent()
		{

			{
				this.BankTransSaveAndCloseEvent();
			}
			return null;
		}

		public object FireBankTransSaveAndNewEvent()
		{

			{
				this.BankTransSaveAndNewEvent();
			}
			return null;
		}

		public object FireBankTransCancelEvent()
		{

			{
				this.BankTransCancelEvent();
			}
			return null;
		}

		public object FireCloseAuditTrailsGrid()
		{

			{
				this.CloseAuditTrailsGridEvent();
			}
			return null;
		}

		public object FireCloseAuditTrailsReport()
		{

			{
				this.CloseAuditTrailsReportEvent();
			}
			return null;
		}

		public object FireViewAuditTrailsReport()
		{

			{
				this.ViewAuditTrailsReportEvent();
			}
			return null;
		}

		public object FirePrintAuditTrailsReport()
		{

			{
				this.PrintAuditTrailsReportEvent();
			}
			return null;
		}

		public object FireNewAuditTrailsReport()
		{

			{
				this.NewAuditTrailsReportEvent();
			}
			return null;
		}

		public object FireCloseCustomerListGrid()
		{

			{
				this.CloseCustomerListGridEvent();
			}
			return null;
		}

		public object FireCloseCustomerListReport()
		{

			{
				this.CloseCustomerListReportEvent();
			}
			return null;
		}

		public object FireViewCustomerListReport()
		{

			{
				this.ViewCustomerListReportEvent();
			}
			return null;
		}

		public object FirePrintCustomerListReport()
		{

			{
				this.PrintCustomerListReportEvent();
			}
			return null;
		}

		public object FireNewCustomerListReport()
		{

			{
				this.NewCustomerListReportEvent();
			}
			return null;
		}

		public object FireCloseSupplierListGrid()
		{

			{
				this.CloseSupplierListGridEvent();
			}
			return null;
		}

		public object FireCloseSupplierListReport()
		{

			{
				this.CloseSupplierListReportEvent();
			}
			return null;
		}

		public object FireViewSupplierListReport()
		{

			{
				this.ViewSupplierListReportEvent();
			}
			return null;
		}

		public object FirePrintSupplierListReport()
		{

			{
				this.PrintSupplierListReportEvent();
			}
			return null;
		}

		public object FireNewSupplierListReport()
		{

			{
				this.NewSupplierListReportEvent();
			}
			return null;
		}

		public object FireCloseInvoiceListGrid()
		{

			{
				this.CloseInvoiceListGridEvent();
			}
			return null;
		}

		public object FireCloseInvoiceListReport()
		{

			{
				this.CloseInvoiceListReportEvent();
			}
			return null;
		}

		public object FireViewInvoiceListReport()
		{

			{
				this.ViewInvoiceListReportEvent();
			}
			return null;
		}

		public object FirePrintInvoiceListReport()
		{

			{
				this.PrintInvoiceListReportEvent();
			}
			return null;
		}

		public object FireNewInvoiceListReport()
		{

			{
				this.NewInvoiceListReportEvent();
			}
			return null;
		}
		#endregion
		#region "Communications with COM Obj (Co.)"
		/// <summary>
		/// Each protected raiser in this region follows the same pattern: test the delegate for
		/// null, then invoke it with the arguments. Only this class and derived classes can call
		/// them.
		/// </summary>
		protected void CompanySelectionEvent(string psConnectString)
		{
			{
				if (OnCompanySelectionEventEvent != null)
				{
					OnCompanySelectionEventEvent(psConnectString);
				}
			}

		}

		/// <summary>
		/// The company object passes through GetObjectValue, so a boxed value type reaches handlers
		/// as a copy.
		/// </summary>
		protected void CompanySelectionChangedEvent(object pCompany)
		{
			{
				if (OnCompanySelectionChangedEventEvent != null)
				{
					OnCompanySelectionChangedEventEvent(RuntimeHelpers.GetObjectValue(pCompany));
				}
			}

		}

		protected void AfterSaveContact(object p_contact)
		{
			{
				if (OnAfterSaveContactEventEvent != null)
				{
					OnAfterSaveContactEventEvent(RuntimeHelpers.GetObjectValue(p_contact));
				}
			}
		}

		/// <summary>
		/// p_contact is passed by ref through to the handler, so a handler can replace the contact
		/// object that the caller then continues with.
		/// </summary>
		protected void BeforeSaveContact(ref object p_contact)
		{
			{
				if (OnBeforeSaveContactEventEvent != null)
				{
					OnBeforeSaveContactEventEvent(ref p_contact);
				}
			}

		}

		protected void ContactSelectionChanged(object p_contact)
		{
			{
				if (OnSelectionChangedEventEvent != null)
				{
					OnSelectionChangedEventEvent(RuntimeHelpers.GetObjectValue(p_contact));
				}
			}

		}

		/// <summary>
		/// The detail kind and the new text are passed together. Nothing here checks that the text
		/// suits the detail kind.
		/// </summary>
		protected void ContactDetailsAlteredEvent(ContactDetail DETAIL, string sNewDetail)
		{
			{
				if (OnContactDetailsAlteredEventEvent != null)
				{
					OnContactDetailsAlteredEventEvent(DETAIL, sNewDetail);
				}
			}

		}

		protected void SendContactIDEvent(int pContactID)
		{
			{
				if (OnSendContactIDEventEvent != null)
				{
					OnSendContactIDEventEvent(pContactID);
				}
			}
		}

		protected void SendNominalID(int pNominalID)
		{
			{
				if (OnSendNominalIDEventEvent != null)
				{
					OnSendNominalIDEventEvent(pNominalID);
				}
			}

		}

		/// <summary>
		/// The Form itself is handed to handlers, so they can act on the closed form directly.
		/// </summary>
		protected void GenericFormClosedEvent(Form GForm)
		{
			{
				if (OnGenericFormClosedEventEvent != null)
				{
					OnGenericFormClosedEventEvent(GForm);
				}
			}

		}

		/// <summary>
		/// Handlers get the same CancelEventArgs instance as the caller. If a handler sets Cancel,
		/// the caller sees the change after this returns. The sender goes through GetObjectValue
		/// first.
		/// </summary>
		protected void GenericFormClosingEvent(object sender, CancelEventArgs e)
		{
			{
				if (OnGenericFormClosingEventEvent != null)
				{
					OnGenericFormClosingEventEvent(RuntimeHelpers.GetObjectValue(sender), e);
				}
			}

		}

		protected void GenericFormActivateEvent(Form GForm)
		{
			{
				if (OnGenericFormActivateEventEvent != null)
				{
					OnGenericFormActivateEventEvent(GForm);
				}
			}

		}

		/// <summary>
		/// Categories is a Microsoft.VisualBasic.Collection, and sortedForms is a plain Array. Both
		/// are reference types, so handlers work on the caller's instances.
		/// </summary>
		protected void PopulateWindowsControlEvent(Collection Categories, Array sortedForms)
		{
			{
				if (OnPopulateWindowsControlEventEvent != null)
				{
					OnPopulateWindowsControlEventEvent(Categories, sortedForms);
				}
			}

		}

		/// <summary>
		/// The MDI parent form is passed so that handlers can attach to it.
		/// </summary>
		protected void InitialiseWindowsControlEvent(Form p_MDIParent)
		{
			{
				if (OnInitialiseWindowsControlEventEvent != null)
				{
					OnInitialiseWindowsControlEventEvent(p_MDIParent);
				}
			}

		}

		/// <summary>
		/// KeyPressEvent takes KeyEventArgs despite its name. A handler that sets Handled or
		/// SuppressKeyPress changes the caller's instance.
		/// </summary>
		protected void KeyPressEvent(KeyEventArgs KeyCode)
		{
			{
				if (OnKeyPressEventEvent != null)
				{
					OnKeyPressEventEvent(KeyCode);
				}
			}

		}

		/// <summary>
		/// Key-up carries no key data, so handlers must track which key was involved themselves.
		/// </summary>
		protected void KeyUpEvent()
		{
			{
				if (OnKeyUpEventEvent != null)
				{
					OnKeyUpEventEvent();
				}
			}
		}
		/// <summary>
		/// The handles travel as strings, with the old one first and the new one second.
		/// </summary>
		protected void FormHandleChangedEvent(string oldHandle, string newHandle)
		{
			{
				if (OnFormHandleChangedEventEvent != null)
				{
					OnFormHandleChangedEventEvent(oldHandle, newHandle);
				}
			}

		}

		protected void RepopulateWindowsManagerEvent()
		{
			{
				if (OnRepopulateWindowsManagerEventEvent != null)
				{
					OnRepopulateWindowsManagerEventEvent();
				}
			}

		}

		/// <summary>
		/// MDILayout is passed by ref, so a handler can change the layout value that the caller
		/// reads afterwards.
		/// </summary>
		protected void SendMDILayoutEvent(ref MdiLayout MDILayout)
		{
			{
				if (OnSendMDIlayoutEventEvent != null)
				{
					OnSendMDIlayoutEventEvent(ref MDILayout);
				}
			}

		}

		/// <summary>
		/// A single flag selects between the dock and undock directions. Handlers receive only that
		/// bool.
		/// </summary>
		protected void UndockDockEvent(bool Dock)
		{
			{
				if (OnUndockDockEventEvent != null)
				{
					OnUndockDockEventEvent(Dock);
				}
			}

		}

		protected void CategoryAreaChangedEvent(string Category)
		{
			{
				if (OnCategoryAreaChangedEventEvent != null)
				{
					OnCategoryAreaChangedEventEvent(Category);
				}
			}

		}

		protected void CloseSavedFormEvent()
		{
			{
				if (OnCloseSavedFormEventEvent != null)
				{
					OnCloseSavedFormEventEvent();
				}
			}

		}

		protected void BRAROZOStartEvent()
		{
			{
				if (OnBRAROZOStartEventEvent != null)
				{
					OnBRAROZOStartEventEvent();
				}
			}

		}
		/// <summary>
		/// This raiser is reached from the public FireChangeMadeEvent.
		/// </summary>
		protected void ChangeMadeEvent()
		{
			{
				if (OnChangeMadeEventEvent != null)
				{
					OnChangeMadeEventEvent();
				}
			}
		}
		/// <summary>
		/// This raiser is reached from FireSaveAndCloseOpeningBalances. The two methods that follow
		/// serve the save-and-new and abandon entry points in the same way.
		/// </summary>
		protected void SaveAndCloseOpeningBalances()
		{
			{
				if (OnSaveAndCloseOpeningBalancesEvent != null)
				{
					OnSaveAndCloseOpeningBalancesEvent();
				}
			}

		}

		protected void SaveAndNewOpeningBalances()
		{
			{
				if (OnSaveAndNewOpeningBalancesEvent != null)
				{
					OnSaveAndNewOpeningBalancesEvent();
				}
			}

		}

		protected void AbandonOpeningBalances()
		{
			{
				if (OnAbandonOpeningBalancesEvent != null)
				{
					OnAbandonOpeningBalancesEvent();
				}
			}
		}
		/// <summary>
		/// This raiser is reached from FireNewCompanyCreated.
		/// </summary>
		protected void NewCompanyCreated()
		{
			{
				if (OnNewCompanyCreatedEvent != null)
				{
					OnNewCompanyCreatedEvent();
				}
			}
		}


		/// <summary>
		/// The stock raisers take no arguments, so a handler learns only that the notification
		/// happened. It must read any item, unit or bin state from elsewhere.
		/// </summary>
		protected void StockItemChangeEvent()
		{
			{
				if (OnStockItemChangeEventEvent != null)
				{
					OnStockItemChangeEventEvent();
				}
			}

		}

		protected void StockItemPerBinChangeEvent()
		{
			{
				if (OnStockItemPerBinChangeEventEvent != null)
				{
					OnStockItemPerBinChangeEventEvent();
				}
			}

		}

		/// <summary>
		/// Selection of an item, a unit and a bin each raise their own delegate, so a handler
		/// attached to one hears none of the others.
		/// </summary>
		protected void StockItemSelectedEvent()
		{
			{
				if (OnStockItemSelectedEventEvent != null)
				{
					OnStockItemSelectedEventEvent();
				}
			}

		}

		protected void StockUnitSelectedEvent()
		{
			{
				if (OnStockUnitSelectedEventEvent != null)
				{
					OnStockUnitSelectedEventEvent();
				}
			}

		}

		protected void StockBinSelectedEvent()
		{
			{
				if (OnStockBinSelectedEventEvent != null)
				{
					OnStockBinSelectedEventEvent();
				}
			}

		}

		protected void StockQtyDPChangeEvent()
		{
			{
				if (OnStockQtyDPChangeEventEvent != null)
				{
					OnStockQtyDPChangeEventEvent();
				}
			}

		}

		protected void StockPriceDPChangeEvent()
		{
			{
				if (OnStockPriceDPChangeEventEvent != null)
				{
					OnStockPriceDPChangeEventEvent();
				}
			}

		}

		/// <summary>
		/// The new, save, delete and open item notifications are separate delegates, each
		/// null-checked before it is invoked.
		/// </summary>
		protected void StockNewItemEvent()
		{
			{
				if (OnStockNewItemEventEvent != null)
				{
					OnStockNewItemEventEvent();
				}
			}

		}

		protected void StockSaveItemEvent()
		{
			{
				if (OnStockSaveItemEventEvent != null)
				{
					OnStockSaveItemEventEvent();
				}
			}

		}

		protected void StockDeleteItemEvent()
		{
			{
				if (OnStockDeleteItemEventEvent != null)
				{
					OnStockDeleteItemEventEvent();
				}
			}

		}

		protected void StockOpenItemEvent()
		{
			{
				if (OnStockOpenItemEventEvent != null)
				{
					OnStockOpenItemEventEvent();
				}
			}

		}

		/// <summary>
		/// Goods received and goods dispatched are raised through separate delegates, so each
		/// direction of stock movement notifies only its own handlers.
		/// </summary>
		protected void StockGoodsReceivedEvent()
		{
			{
				if (OnStockGoodsReceivedEventEvent != null)
				{
					OnStockGoodsReceivedEventEvent();
				}
			}

		}

		protected void StockGoodsDispatchedEvent()
		{
			{
				if (OnStockGoodsDispatchedEventEvent != null)
				{
					OnStockGoodsDispatchedEventEvent();
				}
			}

		}

		/// <summary>
		/// This is the last raiser and follows the same null-check-then-invoke pattern with no
		/// arguments.
		/// </summary>
		protected void StockViewCodeTablesEvent()
		{
			{
				if (OnStockViewCodeTablesEventEvent != null)
				{
					OnStockViewCodeTablesEventEvent();
				}
			}
		}
		#endregion
	}

}
}
}
}
}
