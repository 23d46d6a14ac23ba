/*
 * Declares the application's Windows Forms event signatures as namespace-level delegate types,
 * grouped in regions by screen or feature, so that any form can publish or subscribe to one
 * without referencing the other form's class. Most are parameterless void callbacks, which tell a
 * handler only that something happened; the handler must read any state it needs from elsewhere.
 * The rest pass an integer id, a bool flag, a key event, a string, a loosely typed object or a ref
 * value. Nothing here holds state or requires a call order; those rules belong to the code that
 * declares events of these types and raises them.
 */
using System;
using System.Windows.Forms;

namespace BRAROZO.SME.Financials.Win.Events
{
    #region Misc Events
    /// <summary>
    /// Carries no amount, so a subscriber must recompute or reload the balance itself. Any event
    /// field of this or another type here stays null until something subscribes, so the raiser must
    /// null-check before invoking.
    /// </summary>
    public delegate void UpdateBalanceNow();
    /// <summary>
    /// The single bool is the only input a handler gets; how true and false map to docking is
    /// decided by the handler, not by this signature.
    /// </summary>
    public delegate void UndockDockWindows(bool Dock);
    public delegate void InvoiceTypeSelected();
    /// <summary>
    /// The parameter is named KeyCode but carries the whole KeyEventArgs, so a handler can read the
    /// modifiers too and set Handled to stop further WinForms processing of the key.
    /// </summary>
    public delegate void KeyPressEvent(KeyEventArgs KeyCode);
    public delegate void KeyUpEvent();
    public delegate void SaveInvoiceOptions();
    /// <summary>
    /// The only signature here with a return value; if several handlers are attached, invoking the
    /// multicast delegate returns just the last handler's result. Both the argument and the result
    /// are object, so callers must cast and check types at run time.
    /// </summary>
    public delegate object delItemChanged(object p_Customer);
    /// <summary>
    /// Passes the selection as object, so a handler must cast it and deal with null when nothing is
    /// selected.
    /// </summary>
    public delegate void SelectionChangedEvent(object p_Contact);
    /// <summary>
    /// Passes only the integer key, so each receiver must look up the contact record itself.
    /// </summary>
    public delegate void SendContactIDEvent(int pContactID);
    /// <summary>
    /// The ref parameter lets a handler replace the caller's MdiLayout value; with several
    /// handlers, each sees the value left by the previous one, and the caller reads the last.
    /// </summary>
    public delegate void SendMDIlayoutEvent(ref MdiLayout MDILayout);
    /// <summary>
    /// Like SendContactIDEvent but for nominal accounts: a receiver gets an id and must do its own
    /// lookup.
    /// </summary>
    public delegate void SendNominalID(int pNominalID);
    /// <summary>
    /// Signals a mode switch without passing the mode, so receivers keep their own flag for it.
    /// </summary>
    public delegate void SetOpeningBalanceMode();
    #endregion

    #region WindowsManagerEvents

    /// <summary>
    /// A parameterless signal; a subscriber rebuilds its window list from whatever source it
    /// already holds.
    /// </summary>
    public delegate void RepopulateWindowsManagerEvent();

    #endregion

    #region CustomerForm
    /// <summary>
    /// The trailing Format comments in this and later regions pair each delegate with a handler
    /// name and a sequence number within its region.
    /// </summary>
    public delegate void NewCompany();           // Format: wMainForm_NewCompany            // 1
    public delegate void OpenCompany();          // Format: wMainForm_OpenCompany           // 2    
    public delegate void RegisterMigrateCompany(); // Format: wMainForm_RegisterMigrateCompany// 4 
    public delegate void NewCompanyAddedToLicence(); //Format:wManageLicence_NewCompanyAddedToLicence //6
    public delegate void NewCompanyCreated();	//	Format:	wMainForm_NewCompanyCreated	//7
    #endregion

    #region WindowsForm

    /// <summary>
    /// Microsoft.VisualBasic.Collection is 1-based, unlike the 0-based System.Array passed
    /// alongside it, so handlers must not index the two in step without adjusting. Array is
    /// untyped, so each element must be cast.
    /// </summary>
    public delegate void PopulateWindowsControlEvent( Microsoft.VisualBasic.Collection Categories, Array sortedForms );
    /// <summary>
    /// Passes the MDI parent Form so a handler can attach to or enumerate that parent's child
    /// windows.
    /// </summary>
    public delegate void InitialiseWindowsControlEvent( Form p_MDIPArent );

    #endregion

    #region Address
    public delegate void NewAddress();		// Format: wAddressManager_NewAddress      // 1
    #endregion

    #region Contact
    public delegate void SaveAndCloseContact();	//	Format:	wContactForm_SaveAndCloseContact	//	1
    public delegate void SaveContactCategories();       //	Format:	wContactCat_SaveContactCategories	//	2	
    public delegate void SaveAndCloseContactCategories();	//	Format:	wContactCat_SaveAndCloseContactCategories	//	3
    public delegate void RefreshContactCatList();	//	Format:	wContactCat_RefreshContactCatList	//	4
	#endregion
    #region BankAccount
    public delegate void NewBankAccount();		// Format: wAddressManager_NewBankAccount  // 1
    #endregion

    #region NominalAccountManager
    /// <summary>
    /// The seven NomimalXxx delegates share one empty signature; only the delegate type tells
    /// subscribers which toolbar or menu action was requested.
    /// </summary>
    public delegate void NomimalNewAccount();   // Format:     wNominalAccountManager_NewBankAccount  // 1
    public delegate void NomimalDeleteAccount(); // Format:     wNominalAccountManager_DeleteBankAccount  // 2
    public delegate void NomimalOpenAccount(); // Format:     wNominalAccountManager_OpenBankAccount  // 3
    public delegate void NomimalListAccounts(); // Format:     wNominalAccountManager_ListBankAccounts  // 4
    public delegate void NomimalSaveAccount();// Format:     wNominalAccountManager_SaveBankAccount  // 5
    public delegate void NomimalSaveAndCloseAccount(); // Format:     wNominalAccountManager_SaveAndCloseBankAccount  // 6
    public delegate void NomimalSaveAndNewAccount();// Format:     wNominalAccountManager_SaveAndNewBankAccount  // 7
    /// <summary>
    /// Has no numbered Format comment, unlike its neighbours, and carries no data, unlike
    /// NomAccountSelectedChange below.
    /// </summary>
    public delegate void NomAccountSelected();
    /// <summary>
    /// The nominal account comes as object, so receivers must cast it to the concrete account type.
    /// </summary>
    public delegate void NomAccountSelectedChange(object NomAcc); // Format:     wNominalAccountManager_NomAccountSelected  // 8

    #endregion

    #region NominalRates
    
    public delegate void NominalAbandonChanges();   // Format:  wNominalRates_NominalAbandonChanges   // 1
    /// <summary>
    /// Sends the newly selected row's nominal id as a plain int.
    /// </summary>
    public delegate void NominalListRowChange(int NomID); // Format:  wNominalRates_NominalListRowChange   // 2
    public delegate void NominalListViewRefresh();// Format:  wNominalRates_NominalListViewRefresh   // 3
    public delegate void NominalListViewShowAll();// Format:  wNominalRates_NominalListViewShowAll   // 4
    /// <summary>
    /// The bool is the only thing the opener receives; what it selects is decided by the handler.
    /// </summary>
    public delegate void OpenNominalRates(bool Assets);// Format:  wNominalRates_OpenNominalRates   // 5
    public delegate void SaveAndCloseNominalRates();// Format:  wNominalRates_SaveAndCloseNominalRates   // 6
    public delegate void SaveAndNewNominalRates();// Format:  wNominalRates_SaveAndNewNominalRates   // 7
    public delegate void SaveNominalRates();// Format:  wNominalRates_SaveNominalRates   // 8
    public delegate void RefreshNominalRates();// Format:  wNominalRates_RefreshNominalRates   // 9
    #endregion

    #region NomTransactionsGrid
    /// <summary>
    /// A parameterless refresh signal for the nominal transactions grid.
    /// </summary>
    public delegate void NomTransGridUpdate();	// Format - wNominalTransactionsGrid_NomTransGridUpdate	//	1
    #endregion

    #region OpeningBalances
    /// <summary>
    /// This region's Format comments are numbered 1 and 3.
    /// </summary>
    public delegate void SaveAndNewOpeningBalances();	//	Format:	wOpeningBalances_SaveAndNewOpeningBalances	//	1
    public delegate void SaveAndCloseOpeningBalances();	//	Format:	wOpeningBalances_SaveAndCloseOpeningBalances	//	3
    #endregion

    #region StockCategories
    /// <summary>
    /// The eight StockXxx delegates in this region are empty signals, one per category field, so a
    /// subscriber knows which field changed but must read the new value from the form.
    /// </summary>
    public delegate void StockCategorySelected();	//	Format:	wCategories_StockCategorySelected	//	1
    public delegate void StockPriceDPChange();	//	Format:	wCategories_StockPriceDPChange	//	2
    public delegate void StockQtyDPChange();	//	Format:	wCategories_StockQtyDPChange	//	3
    public delegate void StockMinLevelChange();	//	Format:	wCategories_StockMinLevelChange	//	4
    public delegate void StockMaxLevelChange();	//	Format:	wCategories_StockMaxLevelChange	//	5
    public delegate void StockReorderLevelChange();	//	Format:	wCategories_StockReorderLevelChange	//	6
    public delegate void StockTurnoverChange();	//	Format:	wCategories_StockTurnoverChange	//	7
    public delegate void StockLeadTimeChange();	//	Format:	wCategories_StockLeadTimeChange	//	8
    #endregion

    #region StockCodeTables
    /// <summary>
    /// One signal covers all stock code tables; receivers cannot tell which table changed.
    /// </summary>
    public delegate void StockCodeTablesChange();	//	Format:	wCodeTables_StockTablesChange	//	1
    #endregion

    #region StockItemPerBin
    public delegate void StockBinSelected();	//	Format:	wItemPerBin_StockBinSelected	//	1
    public delegate void StockUnitSelected();	//	Format:	wItemPerBin_StockUnitSelected	//	2
    /// <summary>
    /// The four UpdateXxx delegates request reloads of units, bins, stock categories and VAT codes;
    /// each carries no filter.
    /// </summary>
    public delegate void UpdateUnits();	//	Format:	wItemPerBin_UpdateUnits	//	3
    public delegate void UpdateBins();	//	Format:	wItemPerBin_UpdateBins	//	4
    public delegate void UpdateStockCats(); //	Format:	wItemPerBin_UpdateStockCats	//	5
    public delegate void UpdateVATCodes();	//	Format:	wItemPerBin_UpdateVATCodes	//	6
    public delegate void StockItemPerBinChange();	//	Format:	wItemPerBin_StockItemPerBinChange	//	7
    #endregion

    #region StockItems
    public delegate void StockAbandonChanges();	//	Format:	wStockList_StockAbandonChanges	//	1
    public delegate void StockDeleteItem();	//	Format:	wStockList_StockDeleteItem	//	2
    public delegate void StockNewItem();	//	Format:	wStockList_StockNewItem	//	3
    public delegate void StockOpenItem();	//	Format:	wStockList_StockOpenItem	//	4
    public delegate void StockSaveAndClose();	//	Format:	wStockList_StockSaveAndClose	//	5
    public delegate void StockSaveAndNew(); //	Format:	wStockList_StockSaveAndNew	//	6
    public delegate void StockSaveItem();	//	Format:	wStockList_StockSaveItem	//	7
    /// <summary>
    /// Sends the selected stock item as object; receivers cast it and should allow for null.
    /// </summary>
    public delegate void StockItemSelectedChange(object StockItem); //	Format:	wStockList_StockItemSelected	//	8
    #endregion

    #region StockItemsGrid
    public delegate void StockItemChange();    // Format:  wStockItemsGrid_StockItemChange   // 1
    public delegate void StockItemSelected();   // Format:  wStockItemsGrid_StockItemSelected   // 2
    public delegate void StockViewCodeTables();	//	Format:	wStockItemsGrid_StockViewCodeTables	//	3
    public delegate void StockDeleteRow();	// Format: wStockList_StockDeleteRow	// 4
    /// <summary>
    /// Passes the selected row's stock id by value.
    /// </summary>
    public delegate void StockListRowChange(int StockID); // Format:  wStockList_StockListRowChange   // 5
    /// <summary>
    /// Shares StockListRowChange's int signature but is a separate type, so a handler of one cannot
    /// subscribe to the other without an adapter.
    /// </summary>
    public delegate void StockItemRefresh(int StockID); //Format:  wStockList_StockItemRefresh	// 6
    /// <summary>
    /// The Format numbers here repeat 5 and 6 from the two lines above.
    /// </summary>
    public delegate void StockGoodsReceived(); // Format: wStockList_StockGoodsReceived // 5
    public delegate void StockGoodsDispatched(); // Format: wStockList_StockGoodsDispatched // 6 
    #endregion 

    #region PartnerManager
    public delegate void NewPartners();		// Format: wPartnerManager_NewPartners     // 1
    #endregion

    #region Fixed Asset Manager
    /// <summary>
    /// The Format comment names the partner manager prefix although the region is Fixed Asset
    /// Manager.
    /// </summary>
    public delegate void NewFixedAssets();      // Format: wPartnerManager_NewFixedAssets  // 1
    #endregion

    #region Report

    #region Account Manager - Contact
    
    public delegate void ViewContact();	//	Format:	wContactsManager_ViewContact	//	1
    /// <summary>
    /// Each contact report below takes one bool named Customer, so a single delegate type serves
    /// two variants of the report.
    /// </summary>
    public delegate void ReportAgedDebtorsCreditors(bool Customer);	//	Format:	wContactsManager_AgedDebtorsCreditors	//	2
    public delegate void ReportContactHistory(bool Customer);	//	Format:	wContactsManager_ContactHistory	//	3
    public delegate void ReportContactList(bool Customer);	//	Format:	wContactsManager_ContactList	//	4
    public delegate void ReportContactListDetailed(bool Customer);	//	Format:	wContactsManager_ContactListDetailed	//	5
    public delegate void ReportContactTurnover(bool Customer);	//	Format:	wContactsManager_CountactTurnover	//	6
    
    #endregion

    #region Report - Nominal

    public delegate void ReportControlAccounts();	//	Format:	wReport_ControlAccounts	//	1
    public delegate void ReportFixedAssets();	//	Format:	wReport_FixedAssets	//	2
    public delegate void ReportNominalCodesList();	//	Format:	wReport_NominalCodesList	//	3
    public delegate void ReportNominalLedger();	//	Format:	wReport_NominalLedger	//	4
    public delegate void ReportNominalTrialBalanceActive();	//	Format:	wReport_NominalTrialBalanceActive	//	5
    public delegate void ReportNominalTrialBalanceAll();	//	Format:	wReport_NominalTrialBalanceAll	//	6
    public delegate void ReportPartnerShareProfits();	//	Format:	wReport_PartnerShareProfits	//	7
    public delegate void ReportQuickFigures();	//	Format:	wReport_QuickFigures	//	8
    /// <summary>
    /// The item type arrives as a free-form string; nothing in the signature restricts its values.
    /// </summary>
    public delegate void ReportSelectItem(String itemType); // Format:	wReport_ReportSelectItem	//	9
    #endregion	
	#region Report - Stock
    /// <summary>
    /// Each stock report request is parameterless, so the report handler chooses its own data
    /// range.
    /// </summary>
    public delegate void ReportStockAuditTails();	//	Format:	wReport_StockAuditTails	//	1
    public delegate void ReportStockCodeTables();	//	Format:	wReport_StockCodeTables	//	2
    public delegate void ReportStockCodesList();	//	Format:	wReport_StockCodesList	//	3
    public delegate void ReportStockCodesListPerBin();	//	Format:	wReport_StockCodesListPerBin	//	4
    public delegate void ReportStockPriceList();	//	Format:	wReport_StockPriceList	//	5
    public delegate void ReportStockReorderList();	//	Format:	wReport_StockReorderList	//	6
    public delegate void ReportStockTurnover();	//	Format:	wReport_StockTurnover	//	7
    public delegate void ReportStockValuation();	//	Format:	wReport_StockValuation	//	8
    #endregion
    #region Report - Customer
    
    public delegate void ReportCustLedger();	//	Format:	wReport_CustLedger	//	1
    public delegate void ReportCustStatement();	//	Format:	wReport_CustStatement	//	2
    public delegate void ReportSupplierLedger();	//	Format:	wReport_SupplierLedger	//	3
    public delegate void ReportSupplierRemittance();	//	Format:	wReport_SupplierRemittance	//	4
    #endregion
    #region Report - Audit Trails

    /// <summary>
    /// The View, Print and New triplets in the following regions share one empty signature per
    /// action.
    /// </summary>
    public delegate void ViewAuditTrailsReport();	//	Format:	wReport_ViewAuditTrailsReport	//	1
    public delegate void PrintAuditTrailsReport();	//	Format:	wReport_PrintAuditTrailsReport	//	2
    public delegate void NewAuditTrailsReport();	//	Format:	wReport_NewAuditTrailsReport	//	3

    #endregion
    #region Report-Sales
    public delegate void ViewCustomerListReport();//	Format:	wReport_ViewCustomerListReport	//	1
    public delegate void PrintCustomerListReport();//	Format:	wReport_PrintCustomerListReport	//	2
    public delegate void NewCustomerListReport();//	Format:	wReport_NewCustomerListReport	//	3
    #endregion
    #region Report-Invoice
    public delegate void ViewInvoiceListReport();//	Format:	wReport_ViewInvoiceListReport	//	1
    public delegate void PrintInvoiceListReport();//	Format:	wReport_PrintInvoiceListReport	//	2
    public delegate void NewInvoiceListReport();//	Format:	wReport_NewInvoiceListReport	//	3

    #endregion
    #region Report-Supplier
    public delegate void ViewSupplierListReport();//	Format:	wReport_ViewSupplierListReport	//	1
    public delegate void PrintSupplierListReport();//	Format:	wReport_PrintSupplierListReport	//	2
    public delegate void NewSupplierListReport();//	Format:	wReport_NewSupplierListReport	//	3
    #endregion
    #region Report-VAT
    /// <summary>
    /// The three VAT report delegates carry no Format comment and no parameters.
    /// </summary>
    public delegate void VAT100Report();
    public delegate void VAT101Report();
    public delegate void VATStatisticsReport();

    #endregion

    #region ReloadCompany
    /// <summary>
    /// Both arguments are plain strings; the company id is not typed as Guid, so a handler that
    /// needs a Guid must parse it and handle bad input.
    /// </summary>
    public delegate void ReloadCompany( string dataPath, string companyGuid );
    #endregion

    #endregion

    /// <summary>
    /// Declared outside the report regions; carries nothing about which form was saved.
    /// </summary>
    public delegate void closeSavedForm();

    #region PSD
    /// <summary>
    /// A parameterless selection signal.
    /// </summary>
    public delegate void PSDiscSelected();
    #endregion

    #region VATCode
    public delegate void VATCodeSelected();
    /// <summary>
    /// Like VATCodeSelected but passes the chosen code as object for the receiver to cast.
    /// </summary>
    public delegate void VATCodeSelectedCashAcc(object VATCode);
    #endregion

    #region Contact
    /// <summary>
    /// Switches sync mode without an argument, so the receiver holds the mode state.
    /// </summary>
    public delegate void SetClientSyncMode();
    #endregion
}
