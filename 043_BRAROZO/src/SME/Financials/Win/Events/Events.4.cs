using System;


using System.Collections;
using System.Windows.Forms;
using DataAccess = BRAROZO.Core.DataAccess;

using Businesslogic = BRAROZO.SME.Financials.Win.BusinessLogic;

namespace BRAROZO.SME.Financials.Win.Events
{
    public partial class Events
    {
        /// <summary>
        /// Each event field is null while it has no subscribers. Callers should copy the field to a
        /// local and test it for null before invoking, so a handler removed between the test and
        /// the call cannot cause a NullReferenceException.
        /// </summary>
        public delegate void OnSelectionChangedEventEventHandler(string moduleID);
        public static event OnSelectionChangedEventEventHandler OnSelectionChangedEvent;

        public delegate void OnContactDetailsAlteredEventEventHandler(string contactID);
        public static event OnContactDetailsAlteredEventEventHandler OnContactDetailsAlteredEvent;

        public static event Events.OnBankRecSaveAndNewEventEventHandler OnBankRecSaveAndNewEvent;

        public static event Events.OnSendContactIDEventEventHandler OnSendContactIDEvent;

        public static event Events.OnSendNominalIDEventEventHandler OnSendNominalIDEvent;

        public static event Events.OnBankReconcileEventEventHandler OnBankReconcileEvent;

        /// <summary>
        /// Handlers run synchronously, in subscription order, on the raising thread. An exception
        /// in one handler stops the later handlers and reaches the caller.
        /// </summary>
        public delegate void OnGenericFormActivateEventEventHandler(string moduleID, Businesslogic.COSTAPFinancial cost, Businesslogic.ContextMenu.eCompanyContext context);
        public static event OnGenericFormActivateEventEventHandler OnGenericFormActivateEvent;

        /// <summary>
        /// The close mode is passed through as given. Each handler decides how to react to each
        /// eCloseMode value.
        /// </summary>
        public delegate void OnGenericFormClosedEventEventHandler(string moduleID, eCloseMode closeMode);
        public static event OnGenericFormClosedEventEventHandler OnGenericFormClosedEvent;

        public delegate void OnDeleteBankAccountEventEventHandler();
        public static event OnDeleteBankAccountEventEventHandler OnDeleteBankAccountEvent;

        public delegate void OnGenericFormClosingEventEventHandler(string moduleID);
        public static event OnGenericFormClosingEventEventHandler OnGenericFormClosingEvent;

        /// <summary>
        /// The holder form is passed by reference, so every subscriber sees and can change the same
        /// instance.
        /// </summary>
        public delegate void OnNewBankAccountEventEventHandler(frmGenericHolder genericFormHolder, string moduleID, Businesslogic.COSTAPFinancial cost, Businesslogic.ContextMenu.eCompanyContext context);
        public static event OnNewBankAccountEventEventHandler OnNewBankAccountEvent;

        public delegate void OnInitialiseWindowsControlEventEventHandler();
        public static event OnInitialiseWindowsControlEventEventHandler OnInitialiseWindowsControlEvent;

        /// <summary>
        /// lastRun is a DateTime value, so it cannot be null. Handlers that need "no previous run"
        /// must agree on a sentinel value such as DateTime.MinValue.
        /// </summary>
        public delegate void OnNewCompanyCreatedEventHandler(DateTime lastRun);
        public static event OnNewCompanyCreatedEventHandler OnNewCompanyCreated;

        public static event Events.OnKeyPressEventEventHandler OnKeyPressEvent;

        public static event Events.OnKeyUpEventEventHandler OnKeyUpEvent;

        public delegate void OnFormHandleChangedEventEventHandler(string moduleID, Businesslogic.COSTAPFinancial cost);
        public static event OnFormHandleChangedEventEventHandler OnFormHandleChangedEvent;

        public delegate void OnAbandonOpeningBalancesEventHandler();
        public static event OnAbandonOpeningBalancesEventHandler OnAbandonOpeningBalances;

        public delegate void OnRepopulateWindowsManagerEventEventHandler();
        public static event OnRepopulateWindowsManagerEventEventHandler OnRepopulateWindowsManagerEvent;

        public delegate void OnSaveAndNewOpeningBalancesEventHandler();
        public static event OnSaveAndNewOpeningBalancesEventHandler OnSaveAndNewOpeningBalances;

        public delegate void OnSendMDIlayoutEventEventHandler(eTaskPaneMode mode);
        public static event OnSendMDIlayoutEventEventHandler OnSendMDIlayoutEvent;

        public delegate void OnUndockDockEventEventHandler(string moduleID, Businesslogic.COSTAPFinancial cost, eFormLoadMethod loadType);
        public static event OnUndockDockEventEventHandler OnUndockDockEvent;

        /// <summary>
        /// ArrayList is untyped. Handlers cast its elements and get an InvalidCastException at run
        /// time if the raiser fills it with another type. The list is shared, not copied, so a
        /// handler that changes it changes it for the handlers that run after it.
        /// </summary>
        public delegate void OnPopulateWindowsControlEventEventHandler(ArrayList costapList, bool bRepopulateCategories);
        public static event OnPopulateWindowsControlEventEventHandler OnPopulateWindowsControlEvent;

        public delegate void OnSaveAndCloseOpeningBalancesEventHandler();
        public static event OnSaveAndCloseOpeningBalancesEventHandler OnSaveAndCloseOpeningBalances;

        public delegate void OnCategoryAreaChangedEventEventHandler();
        public static event OnCategoryAreaChangedEventEventHandler OnCategoryAreaChangedEvent;

        /// <summary>
        /// restartFlag and resetScreen are independent flags. Handlers must accept all four
        /// combinations.
        /// </summary>
        public delegate void OnRefeshContactCatListEventEventHandler(bool restartFlag, bool resetScreen);
        public static event OnRefeshContactCatListEventEventHandler OnRefeshContactCatListEvent;

        /// <summary>
        /// A delegate type may be declared after the event that uses it. Declaration order within
        /// the class has no effect.
        /// </summary>
        public static event Events.OnCloseSavedFormEventEventHandler OnCloseSavedFormEvent;
        public delegate void OnCloseSavedFormEventEventHandler(string action, bool hideCheck);

        public delegate void OnBRAROZOStartEventEventHandler(bool brarozoStart);
        public static event OnBRAROZOStartEventEventHandler OnBRAROZOStartEvent;

        public delegate void OnChangeMadeEventEventHandler();
        public static event OnChangeMadeEventEventHandler OnChangeMadeEvent;

        public static event Events.OnAbandonContactCategoryChangesEventEventHandler OnAbandonContactCategoryChangesEvent;
        public delegate void OnAbandonContactCategoryChangesEventEventHandler();

        public delegate void OnStockItemChangeEventEventHandler();
        public static event OnStockItemChangeEventEventHandler OnStockItemChangeEvent;

        public static event OnSaveAndCloseContactCategoriesEventEventHandler OnSaveAndCloseContactCategoriesEvent;
        public delegate void OnSaveAndCloseContactCategoriesEventEventHandler();

        public delegate void OnStockItemPerBinChangeEventEventHandler();
        public static event OnStockItemPerBinChangeEventEventHandler OnStockItemPerBinChangeEvent;

        public delegate void OnStockItemSelectedEventEventHandler();
        public static event OnStockItemSelectedEventEventHandler OnStockItemSelectedEvent;

        public delegate void OnSaveContactCategoriesEventEventHandler();
        public static event OnSaveContactCategoriesEventEventHandler OnSaveContactCategoriesEvent;

        public delegate void OnStockUnitSelectedEventEventHandler();
        public static event OnStockUnitSelectedEventEventHandler OnStockUnitSelectedEvent;

        public delegate void OnStockBinSelectedEventEventHandler();
        public static event OnStockBinSelectedEventEventHandler OnStockBinSelectedEvent;

        /// <summary>
        /// Both lists are passed as the same instances the raiser holds. A handler that keeps them
        /// must copy them if the raiser may reuse or clear them later.
        /// </summary>
        public delegate void OnContactCategoriesEventEventHandler(ArrayList contactCategoryList, ArrayList companyCatgeoryList);
        public static event OnContactCategoriesEventEventHandler OnContactCategoriesEvent;

        public delegate void OnStockQtyDPChangeEventEventHandler();
        public static event OnStockQtyDPChangeEventEventHandler OnStockQtyDPChangeEvent;

        public delegate void OnStockPriceDPChangeEventEventHandler();
        public static event OnStockPriceDPChangeEventEventHandler OnStockPriceDPChangeEvent;

        public delegate void OnSaveCompanyEventEventHandler();
        public static event OnSaveCompanyEventEventHandler OnSaveCompanyEvent;

        public delegate void OnStockNewItemEventEventHandler();
        public static event OnStockNewItemEventEventHandler OnStockNewItemEvent;

        public static event OnStockSaveItemEventEventHandler OnStockSaveItemEvent;
        /// <summary>
        /// allPricebandsChanged lets a handler tell a save that touched every price band apart from
        /// a partial save, without reloading the item.
        /// </summary>
        public delegate void OnStockSaveItemEventEventHandler(int stockItemID, bool allPricebandsChanged);

        public delegate void OnUpdateBalanceNowEventEventHandler();

        public static event OnUpdateBalanceNowEventEventHandler OnUpdateBalanceNowEvent;

        public static event OnStockDeleteItemEventEventHandler OnStockDeleteItemEvent;
        public delegate void OnStockDeleteItemEventEventHandler();

        /// <summary>
        /// isMaster is the only sync-mode input. Handlers switch behaviour on it alone.
        /// </summary>
        public delegate void OnSetClientSyncModeEventEventHandler(bool isMaster);
        public static event OnSetClientSyncModeEventEventHandler OnSetClientSyncModeEvent;

        public static event OnStockOpenItemEventEventHandler OnStockOpenItemEvent;
        public delegate void OnStockOpenItemEventEventHandler();

        public delegate void OnStockGoodsReceivedEventEventHandler();

        public static event OnStockGoodsReceivedEventEventHandler OnStockGoodsReceivedEvent;

        public static event OnStockGoodsDispatchedEventEventHandler OnStockGoodsDispatchedEvent;

        public delegate void OnStockGoodsDispatchedEventEventHandler();

        public delegate void OnSetOpeningBalanceModeEventEventHandler();
        public static event OnSetOpeningBalanceModeEventEventHandler OnSetOpeningBalanceModeEvent;

        public delegate void OnStockViewCodeTablesEventEventHandler();
        public static event OnStockViewCodeTablesEventEventHandler OnStockViewCodeTablesEvent;

        public static event OnDeleteAddressEventEventHandler OnDeleteAddressEvent;
        public delegate void OnDeleteAddressEventEventHandler();

        public static event OnStockItemSelectedChangeEventEventHandler OnStockItemSelectedChangeEvent;

        public delegate void OnStockItemSelectedChangeEventEventHandler();

        public static event OnStockSaveAndCloseEventEventHandler OnStockSaveAndCloseEvent;

        public delegate void OnStockSaveAndCloseEventEventHandler();

        public static event OnNewAddressEventEventHandler OnNewAddressEvent;
        public delegate void OnNewAddressEventEventHandler();

        public static event OnStockSaveAndNewEventEventHandler OnStockSaveAndNewEvent;

        public delegate void OnStockSaveAndNewEventEventHandler();

        public static event OnStockDeleteRowEventEventHandler OnStockDeleteRowEvent;
        /// <summary>
        /// row is passed unchecked. Handlers must range-check it against their own grid before
        /// indexing, since -1 or a stale index can arrive.
        /// </summary>
        public delegate void OnStockDeleteRowEventEventHandler(int row);

        public static event OnGetLicenceEventEventHandler OnGetLicenceEvent;

        public delegate void OnGetLicenceEventEventHandler();

        public static event OnStockItemRefreshEventEventHandler OnStockItemRefreshEvent;
        public delegate void OnStockItemRefreshEventEventHandler();

        public static event OnStockLeadTimeChangeEventEventHandler OnStockLeadTimeChangeEvent;

        public delegate void OnStockLeadTimeChangeEventEventHandler();

        public static event OnGiveLicenceEventEventHandler OnGiveLicenceEvent;

        /// <summary>
        /// The licences array is shared with the raiser and may be empty or null. Handlers must
        /// check before indexing.
        /// </summary>
        public delegate void OnGiveLicenceEventEventHandler(string[] licenses, string device);

        public delegate void OnStockReorderLevelChangeEventEventHandler();
        public static event OnStockReorderLevelChangeEventEventHandler OnStockReorderLevelChangeEvent;

        /// <summary>
        /// The data-access object refers to the company that was just deleted. Handlers should use
        /// it only to release or clear their own state, not to read company records.
        /// </summary>
        public delegate void OnDeletedCompanyEventEventHandler(DataAccess.iDataAccess data);
        public static event OnDeletedCompanyEventEventHandler OnDeletedCompanyEvent;

        public static event OnStockMinLevelChangeEventEventHandler OnStockMinLevelChangeEvent;
        public delegate void OnStockMinLevelChangeEventEventHandler();
    }
}
