/*
 * Declares a block of static events for company, stock, nominal, journal, contact and lookup
 * notifications, plus instance Fire methods that raise notifications through the shared Events
 * class. Each static event's add and remove accessors only combine the handler into, or remove it
 * from, a backing delegate. Subscribing and raising are therefore split: a form attaches to an
 * event, and other code calls the matching Fire method. Each Fire method passes its arguments
 * straight to a raise method of this class and returns null. Because the events are static, one
 * subscription list is shared by every Events instance.
 */
using System;
using System.Windows.Forms;

namespace BRAROZO.SME.Financials.Win.Events
{
	public partial class Events
	{
		#region Events...
		/// <summary>
		/// The accessors add no logic of their own. A handler added twice is called twice, and
		/// removing one that was never added does nothing. A handler on a static event keeps its
		/// target object reachable until it is removed, so a form that subscribes should
		/// unsubscribe when it closes.
		/// </summary>
		public static event OnDeleteCompanyEventEventHandler OnDeleteCompanyEvent { add { OnDeleteCompanyEventEvent += value; } remove { OnDeleteCompanyEventEvent -= value; } }
        public static event OnStockMaxLevelChangeEventEventHandler OnStockMaxLevelChangeEvent { add { OnStockMaxLevelChangeEventEvent += value; } remove { OnStockMaxLevelChangeEventEvent -= value; } }
        public static event OnStockCodeTablesChangeEventEventHandler OnStockCodeTablesChangeEvent { add { OnStockCodeTablesChangeEventEvent += value; } remove { OnStockCodeTablesChangeEventEvent -= value; } }
        public static event OnStockTurnoverChangeEventEventHandler OnStockTurnoverChangeEvent { add { OnStockTurnoverChangeEventEvent += value; } remove { OnStockTurnoverChangeEventEvent -= value; } }
        public static event OnStockListRowChangeEventEventHandler OnStockListRowChangeEvent { add { OnStockListRowChangeEventEvent += value; } remove { OnStockListRowChangeEventEvent -= value; } }
        public static event OnStockAbandonChangesEventEventHandler OnStockAbandonChangesEvent { add { OnStockAbandonChangesEventEvent += value; } remove { OnStockAbandonChangesEventEvent -= value; } }
        public static event OnRenamedCompanyEventEventHandler OnRenamedCompanyEvent { add { OnRenamedCompanyEventEvent += value; } remove { OnRenamedCompanyEventEvent -= value; } }
        public static event OnRenameCompanyEventEventHandler OnRenameCompanyEvent { add { OnRenameCompanyEventEvent += value; } remove { OnRenameCompanyEventEvent -= value; } }
        public static event OnNomTransGridUpdateEventEventHandler OnNomTransGridUpdateEvent { add { OnNomTransGridUpdateEventEvent += value; } remove { OnNomTransGridUpdateEventEvent -= value; } }
        public static event OnNomAccountSelectedEventEventHandler OnNomAccountSelectedEvent { add { OnNomAccountSelectedEventEvent += value; } remove { OnNomAccountSelectedEventEvent -= value; } }
        public static event OnRefreshCompanyOverviewEventEventHandler OnRefreshCompanyOverviewEvent { add { OnRefreshCompanyOverviewEventEvent += value; } remove { OnRefreshCompanyOverviewEventEvent -= value; } }
        public static event OnJournalSaveAndCloseEventEventHandler OnJournalSaveAndCloseEvent { add { OnJournalSaveAndCloseEventEvent += value; } remove { OnJournalSaveAndCloseEventEvent -= value; } }
        public static event OnRefreshCompanyListEventEventHandler OnRefreshCompanyListEvent { add { OnRefreshCompanyListEventEvent += value; } remove { OnRefreshCompanyListEventEvent -= value; } }
        public static event OnJournalSaveAndNewEventEventHandler OnJournalSaveAndNewEvent { add { OnJournalSaveAndNewEventEvent += value; } remove { OnJournalSaveAndNewEventEvent -= value; } }
        public static event OnJournalsClearEventEventHandler OnJournalsClearEvent { add { OnJournalsClearEventEvent += value; } remove { OnJournalsClearEventEvent -= value; } }
        public static event OnNominalOpenAccountEventEventHandler OnNominalOpenAccountEvent { add { OnNominalOpenAccountEventEvent += value; } remove { OnNominalOpenAccountEventEvent -= value; } }
        public static event OnRegisterMigrateCompanyEventEventHandler OnRegisterMigrateCompanyEvent { add { OnRegisterMigrateCompanyEventEvent += value; } remove { OnRegisterMigrateCompanyEventEvent -= value; } }
        public static event OnNominalNewAccountEventEventHandler OnNominalNewAccountEvent { add { OnNominalNewAccountEventEvent += value; } remove { OnNominalNewAccountEventEvent -= value; } }
        /// <summary>
        /// The backing delegate here is OnReloadCompanyEvent, without the doubled Event suffix the
        /// neighbouring events use, so search for that exact name when tracing who raises it.
        /// </summary>
        public static event OnReloadCompanyEventHandler OnReloadCompany { add { OnReloadCompanyEvent += value; } remove { OnReloadCompanyEvent -= value; } }
        public static event OnNominalSaveAccountEventEventHandler OnNominalSaveAccountEvent { add { OnNominalSaveAccountEventEvent += value; } remove { OnNominalSaveAccountEventEvent -= value; } }
        public static event OnNominalDeleteAccountEventEventHandler OnNominalDeleteAccountEvent { add { OnNominalDeleteAccountEventEvent += value; } remove { OnNominalDeleteAccountEventEvent -= value; } }
        public static event OnNewCompanyEventEventHandler OnNewCompanyEvent { add { OnNewCompanyEventEvent += value; } remove { OnNewCompanyEventEvent -= value; } }
        /// <summary>
        /// Same naming pattern as OnReloadCompany: the backing delegate is
        /// OnNominalListViewRefreshEvent.
        /// </summary>
        public static event OnNominalListViewRefreshEventHandler OnNominalListViewRefresh { add { OnNominalListViewRefreshEvent += value; } remove { OnNominalListViewRefreshEvent -= value; } }
        public static event OnOpenCompanyEventEventHandler OnOpenCompanyEvent { add { OnOpenCompanyEventEvent += value; } remove { OnOpenCompanyEventEvent -= value; } }
        public static event OnNomAccountSelectedChangeEventEventHandler OnNomAccountSelectedChangeEvent { add { OnNomAccountSelectedChangeEventEvent += value; } remove { OnNomAccountSelectedChangeEventEvent -= value; } }
        public static event OnNominalSaveAndCloseAccountEventEventHandler OnNominalSaveAndCloseAccountEvent { add { OnNominalSaveAndCloseAccountEventEvent += value; } remove { OnNominalSaveAndCloseAccountEventEvent -= value; } }
        public static event OnNominalSaveAndNewAccountEventEventHandler OnNominalSaveAndNewAccountEvent { add { OnNominalSaveAndNewAccountEventEvent += value; } remove { OnNominalSaveAndNewAccountEventEvent -= value; } }
        public static event OnSaveAndCloseContactEventEventHandler OnSaveAndCloseContactEvent { add { OnSaveAndCloseContactEventEvent += value; } remove { OnSaveAndCloseContactEventEvent -= value; } }
        public static event OnNominalListAccountsEventEventHandler OnNominalListAccountsEvent { add { OnNominalListAccountsEventEvent += value; } remove { OnNominalListAccountsEventEvent -= value; } }
        public static event OnViewContactEventEventHandler OnViewContactEvent { add { OnViewContactEventEvent += value; } remove { OnViewContactEventEvent -= value; } }
        public static event OnNominalListRowChangeEventEventHandler OnNominalListRowChangeEvent { add { OnNominalListRowChangeEventEvent += value; } remove { OnNominalListRowChangeEventEvent -= value; } }
        public static event OnNominalListViewShowAllEventEventHandler OnNominalListViewShowAllEvent { add { OnNominalListViewShowAllEventEvent += value; } remove { OnNominalListViewShowAllEventEvent -= value; } }
        public static event OnDeleteContactEventEventHandler OnDeleteContactEvent { add { OnDeleteContactEventEvent += value; } remove { OnDeleteContactEventEvent -= value; } }
        public static event OnNominalAbandonChangesEventEventHandler OnNominalAbandonChangesEvent { add { OnNominalAbandonChangesEventEvent += value; } remove { OnNominalAbandonChangesEventEvent -= value; } }
        public static event OnVATCodeSelectedEventEventHandler OnVATCodeSelectedEvent { add { OnVATCodeSelectedEventEvent += value; } remove { OnVATCodeSelectedEventEvent -= value; } }
        public static event OnCreateRemoteContactEventEventHandler OnCreateRemoteContactEvent { add { OnCreateRemoteContactEventEvent += value; } remove { OnCreateRemoteContactEventEvent -= value; } }
        public static event OnVATCodeSelectedCashAccEventEventHandler OnVATCodeSelectedCashAccEvent { add { OnVATCodeSelectedCashAccEventEvent += value; } remove { OnVATCodeSelectedCashAccEventEvent -= value; } }
        /// <summary>
        /// The backing delegate is OnContactAccountSelectedEvent, with a single Event suffix.
        /// </summary>
        public static event OnContactAccountSelectedEventHandler OnContactAccountSelected { add { OnContactAccountSelectedEvent += value; } remove { OnContactAccountSelectedEvent -= value; } }
        public static event OnCreateContactEventEventHandler OnCreateContactEvent { add { OnCreateContactEventEvent += value; } remove { OnCreateContactEventEvent -= value; } }
        /// <summary>
        /// The backing delegate is OnBankAccountSelectedEvent, with a single Event suffix.
        /// </summary>
        public static event OnBankAccountSelectedEventHandler OnBankAccountSelected { add { OnBankAccountSelectedEvent += value; } remove { OnBankAccountSelectedEvent -= value; } }
        public static event OnPSDiscSelectedEventEventHandler OnPSDiscSelectedEvent { add { OnPSDiscSelectedEventEvent += value; } remove { OnPSDiscSelectedEventEvent -= value; } }
        public static event OnStockCategorySelectedEventEventHandler OnStockCategorySelectedEvent { add { OnStockCategorySelectedEventEvent += value; } remove { OnStockCategorySelectedEventEvent -= value; } }
        public static event OnECCodeSelectedEventEventHandler OnECCodeSelectedEvent { add { OnECCodeSelectedEventEvent += value; } remove { OnECCodeSelectedEventEvent -= value; } } 
        public static event OnInvoiceTypeSelectedEventEventHandler OnInvoiceTypeSelectedEvent { add { OnInvoiceTypeSelectedEventEvent += value; } remove { OnInvoiceTypeSelectedEventEvent -= value; } }
        public static event OnContactCategorySelectedEventEventHandler OnContactCategorySelectedEvent { add { OnContactCategorySelectedEventEvent += value; } remove { OnContactCategorySelectedEventEvent -= value; } }

		#endregion
	
		/// <summary>
		/// Shows a modal OK-only message box through the Visual Basic Interaction helper, which
		/// blocks the calling thread until the user dismisses it. It then forwards the customer to
		/// AfterSaveCustomerEvent. The result is always false whatever the handlers do, so callers
		/// cannot use it to learn whether anything was handled.
		/// </summary>
		public bool delfuncItemChanged(object p_customer)
		{
			Microsoft.VisualBasic.Interaction.MsgBox(@"the item has changed somehow - this is tied to  the delegate", Microsoft.VisualBasic.MsgBoxStyle.OkOnly, null);

			// Runs only after the box closes, so save handlers fire once the user has clicked OK,
			// never before.
			AfterSaveCustomerEvent(p_customer);
			return false;
		}
		
		/// <summary>
		/// Invokes OnAfterSaveCustomerEvent only when at least one handler is attached. With none
		/// attached the call does nothing instead of throwing a NullReferenceException.
		/// </summary>
		protected void AfterSaveCustomerEvent(object p_customer)
		{
			if (!(OnAfterSaveCustomerEvent == null))
				OnAfterSaveCustomerEvent(p_customer);
		}
				
				
		/// <summary>
		/// The connection string is passed on exactly as received, including null or empty. Like
		/// every Fire method in this class, this one returns null, so callers should ignore the
		/// object result.
		/// </summary>
		public object FireCompanySelection(string psConnectString)
		{
			CompanySelectionEvent(psConnectString);
            return null;
		}   
		
		/// <summary>
		/// The company object is forwarded untyped, so whatever the caller passes reaches
		/// CompanySelectionChangedEvent unchanged.
		/// </summary>
		public object FireCompanySelectionChanged(object pCompany)
		{
			CompanySelectionChangedEvent(pCompany);
            return null;
		}
		
		/// <summary>
		/// Raises the after-save notification through AfterSaveContact; the contact object itself
		/// is not touched here.
		/// </summary>
		public object FireSaveContact(object p_contact)
		{
			AfterSaveContact(p_contact);
            return null;
		}
		
		/// <summary>
		/// p_contact is passed by ref down to BeforeSaveContact. If that call replaces the object,
		/// the caller's own variable points to the replacement after this returns, so saving code
		/// should read its variable again after the call.
		/// </summary>
		public object FireBeforeSaveContact(ref object p_contact)
		{
			BeforeSaveContact(ref p_contact);
            return null;
		}
		
		public object FireContactSelectionChanged(object p_contact)
		{
			ContactSelectionChanged(p_contact);
            return null;
		}
		
		/// <summary>
		/// Passes which detail changed together with its new text, in the same order they arrive.
		/// </summary>
		public object FireContactDetailsAltered(ContactDetail DETAIL, string sNewDetail)
		{
			ContactDetailsAlteredEvent(DETAIL, sNewDetail);
            return null;
		}
        
        /// <summary>
        /// The id is a plain int with no range check, so zero or a negative value is forwarded as
        /// it is.
        /// </summary>
        public object FireSendContactID(int pContactID)
        {
            SendContactIDEvent(pContactID);
            return null;
        }

        /// <summary>
        /// The raise method here is SendNominalID, with no Event suffix, unlike its neighbours. The
        /// id goes through unchecked.
        /// </summary>
        public object FireSendNominalID(int pNominalID)
        {
            SendNominalID(pNominalID);
            return null;
        }
        /// <summary>
        /// Forwards the closed form itself, so handlers receive the actual Form instance and not a
        /// copy.
        /// </summary>
        public object FireGenericFormClosed(System.Windows.Forms.Form GForm)
        {
            GenericFormClosedEvent(GForm);
            return null;
        }

        public object FireGenericFormActivate(System.Windows.Forms.Form GForm)
        {
            GenericFormActivateEvent(GForm);
            return null;
        }

        /// <summary>
        /// CancelEventArgs is a reference type, so a handler that sets e.Cancel to true changes the
        /// caller's object. The caller must check e.Cancel after this call returns to honour it.
        /// </summary>
        public object FireGenericFormClosing(object sender, System.ComponentModel.CancelEventArgs e)
        {

            GenericFormClosingEvent(sender, e);
            return null;
        }

        /// <summary>
        /// Microsoft.VisualBasic.Collection is one-based, so code indexing Categories starts at 1.
        /// sortedForms is a System.Array whose lower bound depends on how it was created.
        /// </summary>
        public object FirePopulateWindowsControl(Microsoft.VisualBasic.Collection Categories, Array sortedForms)
        {
            PopulateWindowsControlEvent(Categories, sortedForms);
            return null;
        }

        /// <summary>
        /// Forwards the MDI parent form so the windows control can be set up against it.
        /// </summary>
        public object FireInitialiseWindowsControlEvent(System.Windows.Forms.Form p_MDIParent)
        {
            InitialiseWindowsControlEvent(p_MDIParent);
            return null;
        }

        /// <summary>
        /// KeyEventArgs is a reference type, so Handled or SuppressKeyPress set by a handler is
        /// visible to the caller once this returns.
        /// </summary>
        public object FireKeyPressEvent(System.Windows.Forms.KeyEventArgs KeyCode)
        {
            KeyPressEvent(KeyCode);
            return null;
        }

        /// <summary>
        /// Carries no key data, unlike FireKeyPressEvent, only the fact that a key was released.
        /// </summary>
        public object FireKeyUpEvent()
        {
            KeyUpEvent();
            return null;
        }

        /// <summary>
        /// Both handles travel as strings, old first and new second, so the argument order matters
        /// to handlers.
        /// </summary>
        public object FireFormHandleChangedEvent(string oldHandle, string newHandle)
        {
            FormHandleChangedEvent(oldHandle, newHandle);
            return null;
        }

        public object FireRepopulateWindowsManagerEvent()
        {
            RepopulateWindowsManagerEvent();
            return null;
        }

        /// <summary>
        /// MdiLayout is an enum passed by ref, so a value set by SendMDILayoutEvent comes back in
        /// the caller's variable. The Fire name spells MDIlayout with a lower-case l, while the
        /// raise method uses MDILayout.
        /// </summary>
        public object FireSendMDIlayoutEvent(ref MdiLayout MDILayout)
        {
            SendMDILayoutEvent(ref MDILayout);
            return null;
        }
        /// <summary>
        /// The flag is forwarded as given; this method attaches no meaning to true or false.
        /// </summary>
        public object FireUndockDockEvent(bool Dock)
        {
            UndockDockEvent(Dock);
            return null;
        }
        /// <summary>
        /// The raise method is CategoryAreaChangedEvent, spelled differently from this Fire
        /// method's name, which matters when searching for callers.
        /// </summary>
        public object FireCategoryAreaChanegdEvent(String Category)
        {
            CategoryAreaChangedEvent(Category);
            return null;
        }
        /// <summary>
        /// Parameterless, so handlers learn only that a saved form should close, not which one.
        /// </summary>
        public object FireCloseSavedFormEvent()
        {
            CloseSavedFormEvent();
            return null;
        }
        public object FireBRAROZOStartEvent()
        {
            BRAROZOStartEvent();
            return null;
        }
        /// <summary>
        /// Like most stock Fire methods below, this one carries no data, only the fact that the
        /// step happened. Only the StockID and StockItem variants pass anything along.
        /// </summary>
        public object FireStockItemChangeEvent()
        {
            StockItemChangeEvent();
            return null;
        }
        public object FireStockItemPerBinChangeEvent()
        {
            StockItemPerBinChangeEvent();
            return null;
        }
        public object FireStockItemSelectedEvent()
        {
            StockItemSelectedEvent();
            return null;
        }
        public object FireStockUnitSelectedEvent()
        {
            StockUnitSelectedEvent();
            return null;
        }
        public object FireStockBinSelectedEvent()
        {
            StockBinSelectedEvent();
            return null;
        }
        public object FireStockQtyDPChangeEvent()
        {
            StockQtyDPChangeEvent();
            return null;
        }
        public object FireStockPriceDPChangeEvent()
        {
            StockPriceDPChangeEvent();
            return null;
        }
        public object FireStockNewItemEvent()
        {
            StockNewItemEvent();
            return null;
        }
        public object FireStockSaveItemEvent()
        {
            StockSaveItemEvent();
            return null;
        }
        public object FireStockDeleteItemEvent()
        {
            StockDeleteItemEvent();
            return null;
        }
        public object FireStockOpenItemEvent()
        {
            StockOpenItemEvent();
            return null;
        }
        /// <summary>
        /// The raise method is StockGoodsReceivedEvent, with plural Goods, while this Fire name
        /// uses the singular.
        /// </summary>
        public object FireStockGoodReceivedEvent()
        {
            StockGoodsReceivedEvent();
            return null;
        }
        public object FireStockGoodsDispatchedEvent()
        {
            StockGoodsDispatchedEvent();
            return null;
        }
        public object FireStockViewCodeTablesEvent()
        {
            StockViewCodeTablesEvent();
            return null;
        }
        /// <summary>
        /// The stock item arrives typed as Object and is forwarded untouched, so handlers must cast
        /// it themselves.
        /// </summary>
        public object FireStockItemSelectedChangeEvent(Object StockItem)
        {
            StockItemSelectedChangeEvent(StockItem);
            return null;
        }
        public object FireStockSaveAndCloseEvent()
        {
            StockSaveAndCloseEvent();
            return null;
        }
        public object FireStockSaveAndNewEvent()
        {
            StockSaveAndNewEvent();
            return null;
        }
        /// <summary>
        /// Calls StockDeleteRowEvent; this Fire name lacks the Event suffix used by its neighbours.
        /// </summary>
        public object FireStockDeleteRow()
        {
            StockDeleteRowEvent();
            return null;
        }
        /// <summary>
        /// StockID is a plain int with no range check, so zero or a negative id reaches
        /// StockItemRefreshEvent as it is.
        /// </summary>
        public object FireStockItemRefreshEvent(int StockID)
        {
            StockItemRefreshEvent(StockID);
            return null;
        }
        public object FireStockLeadTimeChangeEvent()
        {
            StockLeadTimeChangeEvent();
            return null;
        }
        public object FireStockReorderLevelChangeEvent()
        {
            StockReorderLevelChangeEvent();
            return null;
        }
        public object FireStockMinLevelChangeEvent()
        {
            StockMinLevelChangeEvent();
            return null;
        }
        /// <summary>
        /// Parameterless like the lead time, reorder and min level variants above, so the new
        /// maximum level is not carried with the notification.
        /// </summary>
        public object FireStockMaxLevelChangeEvent()
        {
            StockMaxLevelChangeEvent();
            return null;
        }
       
        public object FireStockCodeTablesChangeEvent()
        {
            StockCodeTablesChangeEvent();
            return null;
        }
        public object FireStockTurnoverChangeEvent()
        {
            StockTurnoverChangeEvent();
            return null;
        }
        /// <summary>
        /// The row's StockID is forwarded unchecked, just as in FireStockItemRefreshEvent.
        /// </summary>
        public object FireStockListRowChangeEvent(int StockID)
        {
            StockListRowChangeEvent(StockID);
            return null;
        }
        /// <summary>
        /// Signals that pending stock edits were dropped. No item id is passed, so handlers cannot
        /// tell which item was affected from this call alone.
        /// </summary>
        public object FireStockAbandonChangesEvent()
        {
            StockAbandonChangesEvent();
            return null;
        }
       
        /// <summary>
        /// Parameterless, so handlers must reload the nominal transaction grid from their own
        /// state.
        /// </summary>
        public object FireNomTransGridUpdateEvent()
        {
            NomTransGridUpdateEvent();
            return null;
        }
        /// <summary>
        /// Unlike the OnNomAccountSelectedEvent accessor above, this raise path passes no account,
        /// only the fact of a selection.
        /// </summary>
        public object FireNomAccountSelectedEvent()
        {
            NomAccountSelectedEvent();
            return null;
        }
	}
}
