/*
 * Declares part of a static publish-subscribe hub that lets parts of the program notify each
 * other. Every event here has its own add and remove pair. Each pair only combines the handler
 * into, or removes it from, a static delegate field of its own, so every event keeps a separate
 * invocation list. Nothing is raised here. An event with custom accessors can only be fired by
 * invoking its backing field. Because the subscriptions are static, any code can attach a handler
 * without an Events instance, and the only ordering rule is to attach before the raise.
 */
using System;

using System.Collections;
using System.Windows.Forms;

namespace BRAROZO.SME.Financials.Win.Events
{
    public partial class Events
    {
        /// <summary>
        /// Each event field is null while it has no subscribers. Callers should copy the field to a
        /// local and test it for null before invoking, so a handler removed between the test and
        /// the call cannot cause a NullReferenceException.
        /// </summary>
        public static event OnSelectionChangedEventEventHandler OnSelectionChangedEvent { add { OnSelectionChangedEventEvent += value; } remove { OnSelectionChangedEventEvent -= value; } }

        /// <summary>
        /// The backing field is the event name with Event appended, so this pair touches only
        /// OnContactDetailsAlteredEventEvent. Attaching a handler here does not attach it to any
        /// other event in the class.
        /// </summary>
        public static event OnContactDetailsAlteredEventEventHandler OnContactDetailsAlteredEvent { add { OnContactDetailsAlteredEventEvent += value; } remove { OnContactDetailsAlteredEventEvent -= value; } }

        /// <summary>
        /// Inside this class the Events. qualifier resolves to the class itself, so the delegate
        /// type is nested in Events. The accessors work exactly like the unqualified ones around
        /// them.
        /// </summary>
        public static event Events.OnBankRecSaveAndNewEventEventHandler OnBankRecSaveAndNewEvent { add { OnBankRecSaveAndNewEventEvent += value; } remove { OnBankRecSaveAndNewEventEvent -= value; } }

        public static event Events.OnSendContactIDEventEventHandler OnSendContactIDEvent { add { OnSendContactIDEventEvent += value; } remove { OnSendContactIDEventEvent -= value; } }

        public static event Events.OnSendNominalIDEventEventHandler OnSendNominalIDEvent { add { OnSendNominalIDEventEvent += value; } remove { OnSendNominalIDEventEvent -= value; } }

        /// <summary>
        /// Because the accessors are static, every Events instance, and code with no instance at
        /// all, shares one list per event. Subscribers are not separated per screen or per object.
        /// </summary>
        public static event Events.OnBankReconcileEventEventHandler OnBankReconcileEvent { add { OnBankReconcileEventEvent += value; } remove { OnBankReconcileEventEvent -= value; } }

        /// <summary>
        /// Handlers run synchronously, in subscription order, on the raising thread. An exception
        /// in one handler stops the later handlers and reaches the caller.
        /// </summary>
        public static event OnGenericFormActivateEventEventHandler OnGenericFormActivateEvent { add { OnGenericFormActivateEventEvent += value; } remove { OnGenericFormActivateEventEvent -= value; } }

        /// <summary>
        /// OnGenericFormClosedEvent and OnGenericFormClosingEvent keep separate lists. A handler
        /// that must react to both has to be attached to each, and removing it from one leaves it
        /// on the other.
        /// </summary>
        public static event OnGenericFormClosedEventEventHandler OnGenericFormClosedEvent { add { OnGenericFormClosedEventEvent += value; } remove { OnGenericFormClosedEventEvent -= value; } }

        public static event OnDeleteBankAccountEventEventHandler OnDeleteBankAccountEvent { add { OnDeleteBankAccountEventEvent += value; } remove { OnDeleteBankAccountEventEvent -= value; } }

        public static event OnGenericFormClosingEventEventHandler OnGenericFormClosingEvent { add { OnGenericFormClosingEventEvent += value; } remove { OnGenericFormClosingEventEvent -= value; } }

        public static event OnNewBankAccountEventEventHandler OnNewBankAccountEvent { add { OnNewBankAccountEventEvent += value; } remove { OnNewBankAccountEventEvent -= value; } }

        public static event OnInitialiseWindowsControlEventEventHandler OnInitialiseWindowsControlEvent { add { OnInitialiseWindowsControlEventEvent += value; } remove { OnInitialiseWindowsControlEventEvent -= value; } }

        /// <summary>
        /// Here the field name breaks the doubled pattern: the event OnNewCompanyCreated stores
        /// into OnNewCompanyCreatedEvent, which is a delegate field and not an event. The
        /// opening-balance events below use the same single-suffix naming.
        /// </summary>
        public static event OnNewCompanyCreatedEventHandler OnNewCompanyCreated { add { OnNewCompanyCreatedEvent += value; } remove { OnNewCompanyCreatedEvent -= value; } }

        /// <summary>
        /// Removal matches by delegate equality, meaning the same method on the same target object.
        /// A handler written as a lambda can only be removed if that delegate, or one equal to it,
        /// is kept and passed to remove. A second copy of the same lambda text compiles to a
        /// different method and removes nothing.
        /// </summary>
        public static event Events.OnKeyPressEventEventHandler OnKeyPressEvent { add { OnKeyPressEventEvent += value; } remove { OnKeyPressEventEvent -= value; } }

        public static event Events.OnKeyUpEventEventHandler OnKeyUpEvent { add { OnKeyUpEventEvent += value; } remove { OnKeyUpEventEvent -= value; } }

        public static event OnFormHandleChangedEventEventHandler OnFormHandleChangedEvent { add { OnFormHandleChangedEventEvent += value; } remove { OnFormHandleChangedEventEvent -= value; } }

        /// <summary>
        /// Removing a handler that was never added, or removing from an empty list, leaves the
        /// field as it was and throws nothing, because delegate subtraction simply finds no match.
        /// </summary>
        public static event OnAbandonOpeningBalancesEventHandler OnAbandonOpeningBalances { add { OnAbandonOpeningBalancesEvent += value; } remove { OnAbandonOpeningBalancesEvent -= value; } }

        public static event OnRepopulateWindowsManagerEventEventHandler OnRepopulateWindowsManagerEvent { add { OnRepopulateWindowsManagerEventEvent += value; } remove { OnRepopulateWindowsManagerEventEvent -= value; } }

        public static event OnSaveAndNewOpeningBalancesEventHandler OnSaveAndNewOpeningBalances { add { OnSaveAndNewOpeningBalancesEvent += value; } remove { OnSaveAndNewOpeningBalancesEvent -= value; } }

        public static event OnSendMDIlayoutEventEventHandler OnSendMDIlayoutEvent { add { OnSendMDIlayoutEventEvent += value; } remove { OnSendMDIlayoutEventEvent -= value; } }

        /// <summary>
        /// Adding null is harmless: combining a delegate with null returns the other operand, so
        /// the list does not change and no null entry is invoked later.
        /// </summary>
        public static event OnUndockDockEventEventHandler OnUndockDockEvent { add { OnUndockDockEventEvent += value; } remove { OnUndockDockEventEvent -= value; } }

        public static event OnPopulateWindowsControlEventEventHandler OnPopulateWindowsControlEvent { add { OnPopulateWindowsControlEventEvent += value; } remove { OnPopulateWindowsControlEventEvent -= value; } }

        public static event OnSaveAndCloseOpeningBalancesEventHandler OnSaveAndCloseOpeningBalances { add { OnSaveAndCloseOpeningBalancesEvent += value; } remove { OnSaveAndCloseOpeningBalancesEvent -= value; } }

        public static event OnCategoryAreaChangedEventEventHandler OnCategoryAreaChangedEvent { add { OnCategoryAreaChangedEventEvent += value; } remove { OnCategoryAreaChangedEventEvent -= value; } }

        public static event OnRefeshContactCatListEventEventHandler OnRefeshContactCatListEvent { add { OnRefeshContactCatListEventEvent += value; } remove { OnRefeshContactCatListEventEvent -= value; } }

        public static event Events.OnCloseSavedFormEventEventHandler OnCloseSavedFormEvent { add { OnCloseSavedFormEventEvent += value; } remove { OnCloseSavedFormEventEvent -= value; } }

        public static event OnBRAROZOStartEventEventHandler OnBRAROZOStartEvent { add { OnBRAROZOStartEventEvent += value; } remove { OnBRAROZOStartEventEvent -= value; } }

        /// <summary>
        /// Each += or -= builds a new immutable delegate and stores it in the field. A raiser that
        /// has already copied the field keeps the old list. So a handler added during a raise is
        /// not called until the next raise, and a handler removed during a raise may still run
        /// once.
        /// </summary>
        public static event OnChangeMadeEventEventHandler OnChangeMadeEvent { add { OnChangeMadeEventEvent += value; } remove { OnChangeMadeEventEvent -= value; } }

        public static event Events.OnAbandonContactCategoryChangesEventEventHandler OnAbandonContactCategoryChangesEvent { add { OnAbandonContactCategoryChangesEventEvent += value; } remove { OnAbandonContactCategoryChangesEventEvent -= value; } }

        public static event OnStockItemChangeEventEventHandler OnStockItemChangeEvent { add { OnStockItemChangeEventEvent += value; } remove { OnStockItemChangeEventEvent -= value; } }

        public static event OnSaveAndCloseContactCategoriesEventEventHandler OnSaveAndCloseContactCategoriesEvent { add { OnSaveAndCloseContactCategoriesEventEvent += value; } remove { OnSaveAndCloseContactCategoriesEventEvent -= value; } }

        public static event OnStockItemPerBinChangeEventEventHandler OnStockItemPerBinChangeEvent { add { OnStockItemPerBinChangeEventEvent += value; } remove { OnStockItemPerBinChangeEventEvent -= value; } }

        /// <summary>
        /// OnStockItemSelectedEvent and OnStockItemSelectedChangeEvent further down are different
        /// events with different lists and delegate types. Attaching to one does not attach to the
        /// other.
        /// </summary>
        public static event OnStockItemSelectedEventEventHandler OnStockItemSelectedEvent { add { OnStockItemSelectedEventEvent += value; } remove { OnStockItemSelectedEventEvent -= value; } }

        public static event OnSaveContactCategoriesEventEventHandler OnSaveContactCategoriesEvent { add { OnSaveContactCategoriesEventEvent += value; } remove { OnSaveContactCategoriesEventEvent -= value; } }

        public static event OnStockUnitSelectedEventEventHandler OnStockUnitSelectedEvent { add { OnStockUnitSelectedEventEvent += value; } remove { OnStockUnitSelectedEventEvent -= value; } }

        public static event OnStockBinSelectedEventEventHandler OnStockBinSelectedEvent { add { OnStockBinSelectedEventEvent += value; } remove { OnStockBinSelectedEventEvent -= value; } }

        public static event OnContactCategoriesEventEventHandler OnContactCategoriesEvent { add { OnContactCategoriesEventEvent += value; } remove { OnContactCategoriesEventEvent -= value; } }

        public static event OnStockQtyDPChangeEventEventHandler OnStockQtyDPChangeEvent { add { OnStockQtyDPChangeEventEvent += value; } remove { OnStockQtyDPChangeEventEvent -= value; } }

        public static event OnStockPriceDPChangeEventEventHandler OnStockPriceDPChangeEvent { add { OnStockPriceDPChangeEventEvent += value; } remove { OnStockPriceDPChangeEventEvent -= value; } }

        public static event OnSaveCompanyEventEventHandler OnSaveCompanyEvent { add { OnSaveCompanyEventEvent += value; } remove { OnSaveCompanyEventEvent -= value; } }

        /// <summary>
        /// If the same handler was added twice, one removal takes out only its last occurrence and
        /// leaves the other in place. Two removals are needed to detach it fully.
        /// </summary>
        public static event OnStockNewItemEventEventHandler OnStockNewItemEvent { add { OnStockNewItemEventEvent += value; } remove { OnStockNewItemEventEvent -= value; } }

        public static event OnStockSaveItemEventEventHandler OnStockSaveItemEvent { add { OnStockSaveItemEventEvent += value; } remove { OnStockSaveItemEventEvent -= value; } }

        public static event OnUpdateBalanceNowEventEventHandler OnUpdateBalanceNowEvent { add { OnUpdateBalanceNowEventEvent += value; } remove { OnUpdateBalanceNowEventEvent -= value; } }

        public static event OnStockDeleteItemEventEventHandler OnStockDeleteItemEvent { add { OnStockDeleteItemEventEvent += value; } remove { OnStockDeleteItemEventEvent -= value; } }

        public static event OnSetClientSyncModeEventEventHandler OnSetClientSyncModeEvent { add { OnSetClientSyncModeEventEvent += value; } remove { OnSetClientSyncModeEventEvent -= value; } }

        public static event OnStockOpenItemEventEventHandler OnStockOpenItemEvent { add { OnStockOpenItemEventEvent += value; } remove { OnStockOpenItemEventEvent -= value; } }

        public static event OnStockGoodsReceivedEventEventHandler OnStockGoodsReceivedEvent { add { OnStockGoodsReceivedEventEvent += value; } remove { OnStockGoodsReceivedEventEvent -= value; } }

        public static event OnStockGoodsDispatchedEventEventHandler OnStockGoodsDispatchedEvent { add { OnStockGoodsDispatchedEventEvent += value; } remove { OnStockGoodsDispatchedEventEvent -= value; } }

        public static event OnSetOpeningBalanceModeEventEventHandler OnSetOpeningBalanceModeEvent { add { OnSetOpeningBalanceModeEventEvent += value; } remove { OnSetOpeningBalanceModeEventEvent -= value; } }

        public static event OnStockViewCodeTablesEventEventHandler OnStockViewCodeTablesEvent { add { OnStockViewCodeTablesEventEvent += value; } remove { OnStockViewCodeTablesEventEvent -= value; } }

        public static event OnDeleteAddressEventEventHandler OnDeleteAddressEvent { add { OnDeleteAddressEventEvent += value; } remove { OnDeleteAddressEventEvent -= value; } }

        public static event OnStockItemSelectedChangeEventEventHandler OnStockItemSelectedChangeEvent { add { OnStockItemSelectedChangeEventEvent += value; } remove { OnStockItemSelectedChangeEventEvent -= value; } }

        public static event OnStockSaveAndCloseEventEventHandler OnStockSaveAndCloseEvent { add { OnStockSaveAndCloseEventEvent += value; } remove { OnStockSaveAndCloseEventEvent -= value; } }

        public static event OnNewAddressEventEventHandler OnNewAddressEvent { add { OnNewAddressEventEvent += value; } remove { OnNewAddressEventEvent -= value; } }

        public static event OnStockSaveAndNewEventEventHandler OnStockSaveAndNewEvent { add { OnStockSaveAndNewEventEvent += value; } remove { OnStockSaveAndNewEventEvent -= value; } }

        public static event OnStockDeleteRowEventEventHandler OnStockDeleteRowEvent { add { OnStockDeleteRowEventEvent += value; } remove { OnStockDeleteRowEventEvent -= value; } }

        /// <summary>
        /// OnGetLicenceEvent and OnGiveLicenceEvent are separate events despite their
        /// near-identical names, and each needs its own subscription.
        /// </summary>
        public static event OnGetLicenceEventEventHandler OnGetLicenceEvent { add { OnGetLicenceEventEvent += value; } remove { OnGetLicenceEventEvent -= value; } }

        public static event OnStockItemRefreshEventEventHandler OnStockItemRefreshEvent { add { OnStockItemRefreshEventEvent += value; } remove { OnStockItemRefreshEventEvent -= value; } }

        public static event OnStockLeadTimeChangeEventEventHandler OnStockLeadTimeChangeEvent { add { OnStockLeadTimeChangeEventEvent += value; } remove { OnStockLeadTimeChangeEventEvent -= value; } }

        /// <summary>
        /// Each += copies the whole current invocation list into a new delegate. With n handlers
        /// already attached, adding one more costs n steps.
        /// </summary>
        public static event OnGiveLicenceEventEventHandler OnGiveLicenceEvent { add { OnGiveLicenceEventEvent += value; } remove { OnGiveLicenceEventEvent -= value; } }

        public static event OnStockReorderLevelChangeEventEventHandler OnStockReorderLevelChangeEvent { add { OnStockReorderLevelChangeEventEvent += value; } remove { OnStockReorderLevelChangeEventEvent -= value; } }

        public static event OnDeletedCompanyEventEventHandler OnDeletedCompanyEvent { add { OnDeletedCompanyEventEvent += value; } remove { OnDeletedCompanyEventEvent -= value; } }

        /// <summary>
        /// Outside Events these members allow only += and -=. With custom accessors, even code
        /// inside Events cannot invoke an event by name, so any raise must read and invoke the
        /// backing field, such as OnStockMinLevelChangeEventEvent.
        /// </summary>
        public static event OnStockMinLevelChangeEventEventHandler OnStockMinLevelChangeEvent { add { OnStockMinLevelChangeEventEvent += value; } remove { OnStockMinLevelChangeEventEvent -= value; } }
    }
}
