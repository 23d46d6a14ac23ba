/*
 * Lets any part of the WinForms application broadcast notifications to whichever handlers
 * subscribed, without referencing them directly. It also declares the delegate types those
 * notifications use. Each public Fire method forwards its arguments unchanged to a protected
 * raiser, and always returns null. The raiser checks that the matching On…Event member is non-null
 * and, if so, invokes it. A multicast invocation runs every subscribed handler in order on the
 * caller's thread. An exception from a handler stops the remaining handlers and surfaces at the
 * Fire call. The same Events instance must be shared by publishers and subscribers, because the
 * On…Event members are instance members.
 */
using System;
using System.Windows.Forms;
using System.ComponentModel;
using System.Runtime.CompilerServices;
using Microsoft.VisualBasic;

namespace BRAROZO.SME.Financials.Win.Events
{
    public partial class Events
    {
        /// <summary>
        /// Protected, so only Events itself or a subclass can raise the edit-company notification;
        /// no public Fire method here calls it, and it passes no arguments.
        /// </summary>
        protected void EditCompanyEvent()
        {
            // With no subscribers the member is null, and invoking it would throw a
            // NullReferenceException, so the check turns "nobody listening" into a silent no-op.
            // Every raiser below repeats this guard.
            if (OnEditCompanyEvent != null)
            {
                OnEditCompanyEvent();
            }
        }

        /// <summary>
        /// Public entry point that hands the form reference through unchanged and then returns
        /// null. The object return type carries no information, so callers can ignore it. A null
        /// form is not rejected and reaches handlers as null.
        /// </summary>
        public object FireCloseOverview(System.Windows.Forms.Form oOverview)
        {
            // The handlers finish before the return, so when FireCloseOverview returns, every
            // subscriber has already reacted to the form being closed.
            CloseOverviewEvent(oOverview);
            return null;
        }
        /// <summary>
        /// Invokes OnCloseOverviewEvent with the same form instance the Fire caller supplied;
        /// handlers that close or dispose it affect the caller's reference too.
        /// </summary>
        protected void CloseOverviewEvent(System.Windows.Forms.Form oOverview)
        {
            if (OnCloseOverviewEvent != null)
            {
                OnCloseOverviewEvent(oOverview);
            }
        }
        /// <summary>
        /// Passes bCloseDownCompany straight through, so true or false reaches every handler
        /// exactly as given. What each value triggers is decided by the subscribers, not here.
        /// </summary>
        public object FireRefreshApplication(bool bCloseDownCompany)
        {
            RefreshApplicationEvent(bCloseDownCompany);
            return null;
        }
        /// <summary>
        /// Nested delegate declarations can sit anywhere in the class body; placing these two
        /// between methods changes nothing about how they are used, and they are referenced as
        /// Events.ActionCancelled and Events.BankAccountsChanged.
        /// </summary>
        public delegate void ActionCancelled();
        public delegate void BankAccountsChanged();

        /// <summary>
        /// Raiser for the application refresh; it is also the only path by which
        /// FireRefreshApplication reaches OnRefreshApplicationEvent.
        /// </summary>
        protected void RefreshApplicationEvent(bool bCloseDownCompany)
        {
            if (OnRefreshApplicationEvent != null)
            {
                OnRefreshApplicationEvent(bCloseDownCompany);
            }
        }

        /// <summary>
        /// Forwards the disable flag without interpreting it, so calling it twice with true
        /// delivers two identical notifications rather than being collapsed into one.
        /// </summary>
        public object FireDisableApplication(bool disableApplication)
        {
            DisableApplicationEvent(disableApplication);
            return null;
        }
        /// <summary>
        /// Nothing here remembers the last disable state; a handler subscribed later does not learn
        /// the current value until the next Fire call.
        /// </summary>
        protected void DisableApplicationEvent(bool disableApplication)
        {
            if (OnDisableApplicationEvent != null)
            {
                OnDisableApplicationEvent(disableApplication);
            }
        }
        /// <summary>
        /// Announces which form became active; the form is passed by reference, so handlers see and
        /// can change the live form.
        /// </summary>
        public object FireNewActiveForm(System.Windows.Forms.Form gForm)
        {
            NewActiveFormEvent(gForm);
            return null;
        }
        /// <summary>
        /// The Form parameter named gForm is handed on as is, including null.
        /// </summary>
        protected void NewActiveFormEvent(System.Windows.Forms.Form gForm)
        {
            if (OnNewActiveFormEvent != null)
            {
                OnNewActiveFormEvent(gForm);
            }
        }
        /// <summary>
        /// The @ prefix lets the parameter be called group, which is a contextual keyword in query
        /// expressions; with or without @, it is the same identifier.
        /// </summary>
        public object FireRefreshToolBar(string @group)
        {
            // Here group is written without @ but refers to the same parameter, because group is
            // only a keyword inside a query expression.
            RefreshToolBarEvent(group);
            return null;
        }
        protected void RefreshToolBarEvent(string @group)
        {
            if (OnRefreshToolBarEvent != null)
            {
                OnRefreshToolBarEvent(@group);
            }
        }
        /// <summary>
        /// Parameterless notification; handlers receive no information about which window closed
        /// last, only that the condition was signalled.
        /// </summary>
        public object FireNoWindowsAreOpen()
        {
            NoWindowsAreOpenEvent();
            return null;
        }
        protected void NoWindowsAreOpenEvent()
        {
            if (OnNoWindowsAreOpenEvent != null)
            {
                OnNoWindowsAreOpenEvent();
            }
        }
        /// <summary>
        /// Forwards a parameterless request; any backup details are read by the handlers
        /// themselves, since nothing is passed.
        /// </summary>
        public object FireRefreshBackupDetails()
        {
            RefreshBackupDetailsEvent();
            return null;
        }
        protected void RefreshBackupDetailsEvent()
        {
            if (OnRefreshBackupDetailsEvent != null)
            {
                OnRefreshBackupDetailsEvent();
            }
        }
        /// <summary>
        /// Sends text and a target panel to the status bar handlers. Neither is checked, so a null
        /// or empty sTextToAdd arrives exactly as given, and so does any StatusBarPanels value,
        /// including one cast from an undefined integer.
        /// </summary>
        public object FireUpdateStatusBar(string sTextToAdd, BRAROZO.SME.Financials.Win.Events.StatusBarPanels sbPanel)
        {
            UpdateStatusBarEvent(sTextToAdd, sbPanel);
            return null;
        }
        /// <summary>
        /// The panel argument travels unchanged, so choosing which panel to update is entirely up
        /// to each subscriber.
        /// </summary>
        protected void UpdateStatusBarEvent(string sTextToAdd, BRAROZO.SME.Financials.Win.Events.StatusBarPanels sbPanel)
        {
            if (OnUpdateStatusBarEvent != null)
            {
                OnUpdateStatusBarEvent(sTextToAdd, sbPanel);
            }
        }
        /// <summary>
        /// The image is passed by reference and is not copied or disposed here; whoever creates it
        /// and whichever handler keeps it must agree on who disposes it.
        /// </summary>
        public object FireUpdateStatusBarImage(System.Drawing.Image sbImage, string sTextToAdd, BRAROZO.SME.Financials.Win.Events.StatusBarPanels sbPanel)
        {
            UpdateStatusBarImageEvent(sbImage, sTextToAdd, sbPanel);
            return null;
        }
        /// <summary>
        /// Argument order is image, text, panel; it must match OnUpdateStatusBarImageEventHandler,
        /// whose parameters have the same types in the same order.
        /// </summary>
        protected void UpdateStatusBarImageEvent(System.Drawing.Image sbImage, string sTextToAdd, BRAROZO.SME.Financials.Win.Events.StatusBarPanels sbPanel)
        {
            if (OnUpdateStatusBarImageEvent != null)
            {
                OnUpdateStatusBarImageEvent(sbImage, sTextToAdd, sbPanel);
            }
        }
        /// <summary>
        /// Parameterless save request for a contact; which contact gets saved is known only to the
        /// subscribers.
        /// </summary>
        public object FireSaveContact()
        {
            SaveContactEvent();
            return null;
        }
        protected void SaveContactEvent()
        {
            if (OnSaveContactEvent != null)
            {
                OnSaveContactEvent();
            }
        }
        /// <summary>
        /// Unlike most Fire methods, this one's name already ends in Event, but it works the same
        /// way: forward, then return null.
        /// </summary>
        public object FireViewBankAccountEvent()
        {
            ViewBankAccountEvent();
            return null;
        }
        protected void ViewBankAccountEvent()
        {
            if (OnViewBankAccountEvent != null)
            {
                OnViewBankAccountEvent();
            }
        }
        /// <summary>
        /// Separate from FireSaveBankAccountEvent so subscribers can tell a save-and-close request
        /// from a plain save by which event fires.
        /// </summary>
        public object FireSaveAndCloseBankAccountEvent()
        {
            SaveAndCloseBankAccountEvent();
            return null;
        }
        protected void SaveAndCloseBankAccountEvent()
        {
            if (OnSaveAndCloseBankAccountEvent != null)
            {
                OnSaveAndCloseBankAccountEvent();
            }
        }
        /// <summary>
        /// AssignedSet is passed through unchanged to OnSaveBankAccountEvent; its meaning is
        /// defined by the subscribers.
        /// </summary>
        public object FireSaveBankAccountEvent(bool AssignedSet)
        {
            SaveBankAccountEvent(AssignedSet);
            return null;
        }
        protected void SaveBankAccountEvent(bool AssignedSet)
        {
            if (OnSaveBankAccountEvent != null)
            {
                OnSaveBankAccountEvent(AssignedSet);
            }
        }
        /// <summary>
        /// Parameterless notification aimed at the bank accounts list; each call raises it again,
        /// even if no list is open.
        /// </summary>
        public object FireCloseBankAccountsListEvent()
        {
            CloseBankAccountsListEvent();
            return null;
        }
        protected void CloseBankAccountsListEvent()
        {
            if (OnCloseBankAccountsListEvent != null)
            {
                OnCloseBankAccountsListEvent();
            }
        }
        /// <summary>
        /// Tells subscribers that the bank account set changed, without saying which account or
        /// how.
        /// </summary>
        public object FireBankAccountsChangedEvent()
        {
            BankAccountsChangedEvent();
            return null;
        }
        protected void BankAccountsChangedEvent()
        {
            if (OnBankAccountsChangedEvent != null)
            {
                OnBankAccountsChangedEvent();
            }
        }
        /// <summary>
        /// The amount is a double passed on unchecked, so NaN, infinity, negatives and zero all
        /// reach handlers. Binary floating point cannot hold many decimal amounts exactly: 0.1 +
        /// 0.2 arrives as 0.30000000000000004.
        /// </summary>
        public object FireUpdateBankBalance(double dAmount)
        {
            UpdateBankBalanceEvent(dAmount);
            return null;
        }
        protected void UpdateBankBalanceEvent(double dAmount)
        {
            if (OnUpdateBankBalanceEvent != null)
            {
                OnUpdateBankBalanceEvent(dAmount);
            }
        }
        /// <summary>
        /// Parameterless cancel-save signal; it does not itself undo anything, only notifies
        /// subscribers.
        /// </summary>
        public object FireCancelSave()
        {
            CancelSaveEvent();
            return null;
        }
        protected void CancelSaveEvent()
        {
            if (OnCancelSaveEvent != null)
            {
                OnCancelSaveEvent();
            }
        }
        /// <summary>
        /// A separate notification from FireSaveContact, so subscribers can tell "save and start a
        /// new contact" apart from a plain save.
        /// </summary>
        public object FireSaveAndNewContact()
        {
            SaveAndNewContactEvent();
            return null;
        }
        protected void SaveAndNewContactEvent()
        {
            if (OnSaveAndNewContactEvent != null)
            {
                OnSaveAndNewContactEvent();
            }
        }
        /// <summary>
        /// GetObjectValue returns reference-type objects unchanged, but gives a boxed value type a
        /// new boxed copy. A contact that is a boxed struct therefore reaches handlers as a copy,
        /// and their changes don't reach the caller's box.
        /// </summary>
        public object FireRefreshContactsListView(object m_contact)
        {
            // Because the raiser calls GetObjectValue again, a boxed value type is copied twice on
            // the way to OnRefreshContactsListViewEvent; reference types stay the same instance
            // throughout.
            RefreshContactsListViewEvent(RuntimeHelpers.GetObjectValue(m_contact));
            return null;
        }
        /// <summary>
        /// Also reachable directly from Events or a subclass, in which case only this single
        /// GetObjectValue copy applies.
        /// </summary>
        protected void RefreshContactsListViewEvent(object m_contact)
        {
            if (OnRefreshContactsListViewEvent != null)
            {
                OnRefreshContactsListViewEvent(RuntimeHelpers.GetObjectValue(m_contact));
            }
        }
        /// <summary>
        /// The group name string is forwarded as is; nothing here checks that such a group exists
        /// or that the string is non-empty.
        /// </summary>
        public object FireGoToGroup(string sGroup)
        {
            GoToGroupEvent(sGroup);
            return null;
        }
        protected void GoToGroupEvent(string sGroup)
        {
            if (OnGoToGroupEvent != null)
            {
                OnGoToGroupEvent(sGroup);
            }
        }
        /// <summary>
        /// Same GetObjectValue handling as FireRefreshContactsListView: reference types pass
        /// through, boxed value types are copied at each step.
        /// </summary>
        public object FireRefreshContactScreen(object oContact)
        {
            RefreshContactScreenEvent(RuntimeHelpers.GetObjectValue(oContact));
            return null;
        }
        protected void RefreshContactScreenEvent(object oContact)
        {
            if (OnRefreshContactScreenEvent != null)
            {
                OnRefreshContactScreenEvent(RuntimeHelpers.GetObjectValue(oContact));
            }
        }
        public object FireCreateRemoteManualInvoice()
        {
            CreateRemoteManualInvoiceEvent();
            return null;
        }
        protected void CreateRemoteManualInvoiceEvent()
        {
            if (OnCreateRemoteManualInvoiceEvent != null)
            {
                OnCreateRemoteManualInvoiceEvent();
            }
        }
        public object FireCreateRemotePurchaseInvoice()
        {
            CreateRemotePurchaseInvoiceEvent();
            return null;
        }
        protected void CreateRemotePurchaseInvoiceEvent()
        {
            if (OnCreateRemotePurchaseInvoiceEvent != null)
            {
                OnCreateRemotePurchaseInvoiceEvent();
            }
        }
        public object FireCreateRemoteTradingInvoice()
        {
            CreateRemoteTradingInvoiceEvent();
            return null;
        }
        protected void CreateRemoteTradingInvoiceEvent()
        {
            if (OnCreateRemoteTradingInvoiceEvent != null)
            {
                OnCreateRemoteTradingInvoiceEvent();
            }
        }
        public object FireCreateRemoteServiceInvoice()
        {
            CreateRemoteServiceInvoiceEvent();
            return null;
        }
        protected void CreateRemoteServiceInvoiceEvent()
        {
            if (OnCreateRemoteServiceInvoiceEvent != null)
            {
                OnCreateRemoteServiceInvoiceEvent();
            }
        }
        public object FireCreateRemoteJournalEntry()
        {
            CreateRemoteJournalEntryEvent();
            return null;
        }
        protected void CreateRemoteJournalEntryEvent()
        {
            if (OnCreateRemoteJournalEntryEvent != null)
            {
                OnCreateRemoteJournalEntryEvent();
            }
        }
        /// <summary>
        /// Raising this only notifies subscribers; it cannot itself stop the application from
        /// closing, since nothing is returned to the caller but null.
        /// </summary>
        public object FireCancelAppClose()
        {
            CancelAppCloseEvent();
            return null;
        }
        protected void CancelAppCloseEvent()
        {
            if (OnCancelAppCloseEvent != null)
            {
                OnCancelAppCloseEvent();
            }
        }
        /// <summary>
        /// Same shape as FireCancelAppClose but a distinct event, so subscribers of one are not
        /// called for the other.
        /// </summary>
        public object FireCancelFormClose()
        {
            CancelFormCloseEvent();
            return null;
        }
        protected void CancelFormCloseEvent()
        {
            if (OnCancelFormCloseEvent != null)
            {
                OnCancelFormCloseEvent();
            }
        }
        /// <summary>
        /// Both arguments are strings, so a swapped call compiles and silently hands the new
        /// location to handlers as the old one. The order must stay OldLocation, then NewLocation,
        /// all the way through.
        /// </summary>
        public object FireCentralHasMoved(string OldLocation, string NewLocation)
        {
            CentralHasMovedEvent(OldLocation, NewLocation);
            return null;
        }
        /// <summary>
        /// Passes OldLocation and NewLocation to OnCentralHasMovedEvent in that same order.
        /// </summary>
        protected void CentralHasMovedEvent(string OldLocation, string NewLocation)
        {
            if (OnCentralHasMovedEvent != null)
            {
                OnCentralHasMovedEvent(OldLocation, NewLocation);
            }
        }
        /// <summary>
        /// The validity flag is forwarded only; nothing here stores it, so a subscriber added
        /// afterwards won't know the last value sent.
        /// </summary>
        public object FireSendLicenseValidity(bool validity)
        {
            SendLicenseValidityEvent(validity);
            return null;
        }
        protected void SendLicenseValidityEvent(bool validity)
        {
            if (OnSendLicenseValidityEvent != null)
            {
                OnSendLicenseValidityEvent(validity);
            }
        }
        /// <summary>
        /// Delegates are distinct types even when their signatures match. CancelAppClose and
        /// OnCancelAppCloseEventHandler both take no arguments, but a variable of one cannot be
        /// assigned to the other without wrapping, for example new
        /// OnCancelAppCloseEventHandler(x.Invoke).
        /// </summary>
        public delegate void CancelAppClose();
        public delegate void CancelFormClose();
        public delegate void CancelSave();
        /// <summary>
        /// Parameter names don't affect delegate compatibility, so this type and
        /// OnCentralHasMovedEventHandler, whose names differ only in letter case, accept the same
        /// methods.
        /// </summary>
        public delegate void CentralHasMoved(string OldLocation, string NewLocation);
        public delegate void CloseBankAccountsList();
        public delegate void CloseOverview(System.Windows.Forms.Form oOverview);
        public delegate void Continue(bool bNoNeedToConfirmPassword);
        public delegate void CreateRemoteJournalEntry();
        public delegate void CreateRemoteManualInvoice();
        public delegate void CreateRemotePurchaseInvoice();
        public delegate void CreateRemoteServiceInvoice();
        public delegate void CreateRemoteTradingInvoice();
        public delegate void DisableApplication(bool disableApplication);
        public delegate void EditCompany();
        public delegate void FilterFormsByCategory(bool bFilter);
        public delegate void GoToGroup(string sGroup);
        public delegate void NewActiveForm(System.Windows.Forms.Form gForm);
        public delegate void NoWindowsAreOpen();
        /// <summary>
        /// The On…EventHandler delegates from here through OnViewSupplierListReportEventHandler are
        /// the handler signatures that subscribing methods must match exactly, including any ref
        /// modifiers.
        /// </summary>
        public delegate void OnAbandonContactCategoryChangesEventEventHandler();
        public delegate void OnAbandonGoodsOrServiceInvoiceEventEventHandler();
        public delegate void OnAbandonManualOrPurchaseInvoiceEventEventHandler();
        public delegate void OnAbandonNominalRatesEventEventHandler();
        public delegate void OnAbandonOpeningBalancesEventHandler();
        public delegate void OnActionCancelledEventHandler();
        /// <summary>
        /// Receives the contact as object, so handlers must cast it to the concrete type and deal
        /// with a possible null themselves.
        /// </summary>
        public delegate void OnAfterSaveContactEventEventHandler(object p_Contact);
        public delegate void OnBankAccountSelectedEventHandler();
        public delegate void OnBankAccountsChangedEventHandler();
        public delegate void OnBankRecAdjustmentEventEventHandler();
        public delegate void OnBankRecCancelEventEventHandler();
        public delegate void OnBankRecPrintEventEventHandler();
        public delegate void OnBankRecRefreshListEventEventHandler();
        public delegate void OnBankRecSaveAndCloseEventEventHandler();
        public delegate void OnBankRecSaveAndNewEventEventHandler();
        public delegate void OnBankReconcileEventEventHandler();
        public delegate void OnBankTransCancelEventEventHandler();
        public delegate void OnBankTransSaveAndCloseEventEventHandler();
        public delegate void OnBankTransSaveAndNewEventEventHandler();
        public delegate void OnBankTransferEventEventHandler();
        /// <summary>
        /// Because p_Contact is passed by ref, a handler can replace the caller's object reference,
        /// not just change the object; with several handlers, each sees the reference left by the
        /// one before.
        /// </summary>
        public delegate void OnBeforeSaveContactEventEventHandler(ref object p_Contact);
        public delegate void OnCalculateInvoiceNetEventEventHandler();
        public delegate void OnCancelAppCloseEventHandler();
        public delegate void OnCancelFormCloseEventHandler();
        public delegate void OnCancelInvoiceInInvoiceListEventHandler();
        public delegate void OnCancelSaveEventHandler();
        public delegate void OnCategoryAreaChangedEventEventHandler(string Category);
        public delegate void OnCentralHasMovedEventHandler(string Oldlocation, string Newlocation);
        public delegate void OnChangeMadeEventEventHandler();
        public delegate void OnClearReceiptEventEventHandler();
        public delegate void OnCloseAuditTrailsGridEventHandler();
        public delegate void OnCloseAuditTrailsReportEventHandler();
        public delegate void OnCloseBankAccountsListEventHandler();
        public delegate void OnCloseCustomerListGridEventHandler();
        public delegate void OnCloseCustomerListReportEventHandler();
        public delegate void OnCloseInvoiceListGridEventHandler();
        public delegate void OnCloseInvoiceListReportEventHandler();
        public delegate void OnCloseOverviewEventHandler(System.Windows.Forms.Form oOverview);
        public delegate void OnCloseSavedFormEventEventHandler();
        public delegate void OnCloseSupplierListGridEventHandler();
        public delegate void OnCloseSupplierListReportEventHandler();
        public delegate void OnCompanyRemovedFromLicenceEventHandler();
        public delegate void OnCompanySelectionChangedEventEventHandler(object pCompany);
        public delegate void OnCompanySelectionEventEventHandler(string psConnectString);
        public delegate void OnContactAccountSelectedEventHandler(object sender);
        public delegate void OnContactCategoriesEventEventHandler(bool Customer);
        public delegate void OnContactCategorySelectedEventEventHandler();
        /// <summary>
        /// Takes the ContactDetail member declared below plus the new text, so one handler can
        /// react to address, phone, fax or email edits by switching on DETAIL.
        /// </summary>
        public delegate void OnContactDetailsAlteredEventEventHandler(ContactDetail DETAIL, string sNewDetail);
        public delegate void OnContinueEventHandler(bool bNoNeedToConfirmPassword);
        public delegate void OnCreateContactEventEventHandler(object pBObject);
        public delegate void OnCreateRemoteContactEventEventHandler(object pBObject);
        public delegate void OnCreateRemoteJournalEntryEventHandler();
        public delegate void OnCreateRemoteManualInvoiceEventHandler();
        public delegate void OnCreateRemotePurchaseInvoiceEventHandler();
        public delegate void OnCreateRemoteServiceInvoiceEventHandler();
        public delegate void OnCreateRemoteTradingInvoiceEventHandler();
        public delegate void OnDeleteAddressEventEventHandler();
        public delegate void OnDeleteBankAccountEventEventHandler();
        public delegate void OnDeleteCompanyEventEventHandler();
        public delegate void OnDeleteContactEventEventHandler();
        public delegate void OnDeletedCompanyEventEventHandler(object pCompany);
        public delegate void OnDetailedVATReportEventEventHandler();
        public delegate void OnDisableApplicationEventHandler(bool disableApplication);
        public delegate void OnECCodeSelectedEventEventHandler();
        public delegate void OnEditCompanyEventHandler();
        public delegate void OnExportToExcelToolClickEventEventHandler();
        public delegate void OnFilterFormsByCategoryEventHandler(bool bFilter);
        public delegate void OnFormHandleChangedEventEventHandler(string oldHandle, string newHandle);
        public delegate void OnGenericFormActivateEventEventHandler(System.Windows.Forms.Form GForm);
        public delegate void OnGenericFormClosedEventEventHandler(System.Windows.Forms.Form GForm);
        /// <summary>
        /// CancelEventArgs carries a Cancel flag a handler can set to true; it only has an effect
        /// if the code that raises this event reads the flag back after invoking the handlers.
        /// </summary>
        public delegate void OnGenericFormClosingEventEventHandler(object sender, System.ComponentModel.CancelEventArgs e);
        public delegate void OnGetLicenceEventEventHandler();
        public delegate void OnGiveLicenceEventEventHandler();
        public delegate void OnGoToGroupEventHandler(string sGroup);
        public delegate void OnBRAROZOStartEventEventHandler();
        public delegate void OnInitialiseWindowsControlEventEventHandler(System.Windows.Forms.Form p_MDIParent);
        public delegate void OnInvoiceTypeSelectedEventEventHandler();
        public delegate void OnJournalSaveAndCloseEventEventHandler();
        public delegate void OnJournalSaveAndNewEventEventHandler();
        public delegate void OnJournalsClearEventEventHandler();
        /// <summary>
        /// Despite its name, KeyCode is a whole KeyEventArgs, so handlers also get the modifier
        /// keys and the Handled and SuppressKeyPress flags.
        /// </summary>
        public delegate void OnKeyPressEventEventHandler(System.Windows.Forms.KeyEventArgs KeyCode);
        public delegate void OnKeyUpEventEventHandler();
        public delegate void OnLoadToolBarEventEventHandler(string Category, string showButton);
        public delegate void OnModifyInvoiceInInvoiceListEventHandler();
        public delegate void OnNewActiveFormEventHandler(System.Windows.Forms.Form gForm);
        public delegate void OnNewAddressEventEventHandler();
        public delegate void OnNewAuditTrailsReportEventHandler();
        public delegate void OnNewBankAccountEventEventHandler();
        public delegate void OnNewCompanyAddedToLicenceEventHandler();
        public delegate void OnNewCompanyCreatedEventHandler();
        public delegate void OnNewCompanyEventEventHandler();
        public delegate void OnNewCustomerListReportEventHandler();
        public delegate void OnNewFixedAssetsEventEventHandler();
        public delegate void OnNewInvoiceListReportEventHandler();
        public delegate void OnNewPartnersEventEventHandler();
        public delegate void OnNewPurchaseInvoiceSavedEventHandler();
        public delegate void OnNewSalesInvoiceSavedEventHandler();
        public delegate void OnNewSupplierListReportEventHandler();
        public delegate void OnNoWindowsAreOpenEventHandler();
        public delegate void OnNomAccountSelectedChangeEventEventHandler(object NomAcc);
        public delegate void OnNomAccountSelectedEventEventHandler();
        public delegate void OnNomTransGridUpdateEventEventHandler();
        public delegate void OnNominalAbandonChangesEventEventHandler();
        public delegate void OnNominalDeleteAccountEventEventHandler();
        public delegate void OnNominalListAccountsEventEventHandler();
        public delegate void OnNominalListRowChangeEventEventHandler(int NomID);
        public delegate void OnNominalListViewRefreshEventHandler();
        public delegate void OnNominalListViewShowAllEventEventHandler();
        public delegate void OnNominalNewAccountEventEventHandler();
        public delegate void OnNominalOpenAccountEventEventHandler();
        public delegate void OnNominalSaveAccountEventEventHandler();
        public delegate void OnNominalSaveAndCloseAccountEventEventHandler();
        public delegate void OnNominalSaveAndNewAccountEventEventHandler();
        public delegate void OnOpenCompanyEventEventHandler();
        public delegate void OnOpenInvoiceInInvoiceListEventHandler();
        public delegate void OnOpenNominalRatesEventEventHandler(bool Assets);
        public delegate void OnPSDiscSelectedEventEventHandler();
        public delegate void OnPaymentPostedEventEventHandler();
        /// <summary>
        /// Collection is the Visual Basic 1-based collection, so its first item is at index 1, not
        /// 0. sortedForms is an untyped System.Array, so its elements must be cast.
        /// </summary>
        public delegate void OnPopulateWindowsControlEventEventHandler(Microsoft.VisualBasic.Collection Categories, System.Array sortedForms);
        public delegate void OnPrintAuditTrailsReportEventHandler();
        public delegate void OnPrintBatchInInvoiceListEventHandler();
        public delegate void OnPrintCustomerListReportEventHandler();
        public delegate void OnPrintInvoiceInInvoiceListEventHandler();
        public delegate void OnPrintInvoiceListReportEventHandler();
        public delegate void OnPrintSupplierListReportEventHandler();
        public delegate void OnReceiptPostedEventEventHandler();
        public delegate void OnRefeshContactCatListEventEventHandler();
        /// <summary>
        /// The parameter is spelled bCloseDownCOmpany here and bCloseDownCompany elsewhere; the
        /// spelling difference has no effect on which methods match.
        /// </summary>
        public delegate void OnRefreshApplicationEventHandler(bool bCloseDownCOmpany);
        public delegate void OnRefreshBackupDetailsEventHandler();
        public delegate void OnRefreshCompanyListEventEventHandler();
        public delegate void OnRefreshCompanyOverviewEventEventHandler(object AppEngine);
        public delegate void OnRefreshContactScreenEventHandler(object oContact);
        public delegate void OnRefreshContactsListViewEventHandler(object m_contact);
        public delegate void OnRefreshNominalRatesEventEventHandler();
        public delegate void OnRefreshToolBarEventHandler(string group);
        public delegate void OnRegisterMigrateCompanyEventEventHandler();
        public delegate void OnReloadCompanyEventHandler(string dataPath, string companyGuid);
        public delegate void OnRenameCompanyEventEventHandler();
        public delegate void OnRenamedCompanyEventEventHandler(object pCompany);
        public delegate void OnRepopulateWindowsManagerEventEventHandler();
        public delegate void OnReportAgedDebtorsCreditorsEventEventHandler(bool Customer);
        public delegate void OnReportContactHistoryEventEventHandler(bool Customer);
        public delegate void OnReportContactListDetailedEventEventHandler(bool Customer);
        public delegate void OnReportContactListEventEventHandler(bool Customer);
        public delegate void OnReportContactTurnoverEventHandler(bool Customer);
        public delegate void OnReportControlAccountsEventEventHandler();
        public delegate void OnReportCustLedgerEventEventHandler();
        public delegate void OnReportCustStatementEventEventHandler();
        public delegate void OnReportFixedAssetsEventEventHandler();
        public delegate void OnReportNominalCodesListEventEventHandler();
        public delegate void OnReportNominalLedgerEventEventHandler();
        public delegate void OnReportNominalTrialBalanceActiveEventEventHandler();
        public delegate void OnReportNominalTrialBalanceAllEventEventHandler();
        public delegate void OnReportPartnerShareProfitsEventEventHandler();
        public delegate void OnReportQuickFiguresEventEventHandler();
        public delegate void OnReportSelectItemEventEventHandler(string itemType);
        public delegate void OnReportStockAuditTrailsEventEventHandler();
        public delegate void OnReportStockCodeTablesEventEventHandler();
        public delegate void OnReportStockCodesListEventEventHandler();
        public delegate void OnReportStockCodesListPerBinEventEventHandler();
        public delegate void OnReportStockPriceListEventEventHandler();
        public delegate void OnReportStockReorderListEventEventHandler();
        public delegate void OnReportStockTurnoverEventEventHandler();
        public delegate void OnReportStockValuationEventEventHandler();
        public delegate void OnReportSupplierLedgerEventEventHandler();
        public delegate void OnReportSupplierRemittanceEventEventHandler();
        public delegate void OnSaveAndCloseBankAccountEventHandler();
        public delegate void OnSaveAndCloseContactCategoriesEventEventHandler();
        public delegate void OnSaveAndCloseContactEventEventHandler();
        public delegate void OnSaveAndCloseGoodsOrServiceInvoiceEventEventHandler();
        public delegate void OnSaveAndCloseManualOrPurchaseInvoiceEventEventHandler();
        public delegate void OnSaveAndCloseNominalRatesEventEventHandler();
        public delegate void OnSaveAndCloseOpeningBalancesEventHandler();
        public delegate void OnSaveAndCloseReceiptEventEventHandler();
        public delegate void OnSaveAndNewContactEventHandler();
        public delegate void OnSaveAndNewGoodsOrServiceInvoiceEventEventHandler();
        public delegate void OnSaveAndNewManualOrPurchaseInvoiceEventEventHandler();
        public delegate void OnSaveAndNewNominalRatesEventEventHandler();
        public delegate void OnSaveAndNewOpeningBalancesEventHandler();
        public delegate void OnSaveAndNewReceiptEventEventHandler();
        public delegate void OnSaveBankAccountEventHandler(bool AssignedSet);
        public delegate void OnSaveCompanyEventEventHandler();
        public delegate void OnSaveContactCategoriesEventEventHandler();
        public delegate void OnSaveContactEventHandler();
        public delegate void OnSaveInvoiceOptionsEventEventHandler();
        public delegate void OnSaveNominalRatesEventEventHandler();
        public delegate void OnSelectionChangedEventEventHandler(object p_Contact);
        public delegate void OnSendContactIDEventEventHandler(int pContactID);
        public delegate void OnSendLicenseValidityEventHandler(bool validity);
        /// <summary>
        /// The MdiLayout enum value is passed by ref, so a handler can write back a different
        /// layout, and the caller sees the value left by the last handler.
        /// </summary>
        public delegate void OnSendMDIlayoutEventEventHandler(ref System.Windows.Forms.MdiLayout MDILayout);
        public delegate void OnSendNominalIDEventEventHandler(int pNominalID);
        /// <summary>
        /// Handlers receive an EditingMode value; because it is a value type or enum, each handler
        /// gets its own copy and cannot change the caller's.
        /// </summary>
        public delegate void OnSetClientSyncModeEventEventHandler(EditingMode Mode);
        public delegate void OnSetOpeningBalanceModeEventEventHandler(bool bValue);
        public delegate void OnShowOverviewsEventHandler(bool bShow);
        public delegate void OnStockAbandonChangesEventEventHandler();
        public delegate void OnStockBinSelectedEventEventHandler();
        public delegate void OnStockCategorySelectedEventEventHandler();
        public delegate void OnStockCodeTablesChangeEventEventHandler();
        public delegate void OnStockDeleteItemEventEventHandler();
        public delegate void OnStockDeleteRowEventEventHandler();
        public delegate void OnStockGoodsDispatchedEventEventHandler();
        public delegate void OnStockGoodsReceivedEventEventHandler();
        public delegate void OnStockItemChangeEventEventHandler();
        public delegate void OnStockItemPerBinChangeEventEventHandler();
        public delegate void OnStockItemRefreshEventEventHandler(int StockID);
        public delegate void OnStockItemSelectedChangeEventEventHandler(object StockItem);
        public delegate void OnStockItemSelectedEventEventHandler();
        public delegate void OnStockLeadTimeChangeEventEventHandler();
        public delegate void OnStockListRowChangeEventEventHandler(int StockID);
        public delegate void OnStockMaxLevelChangeEventEventHandler();
        public delegate void OnStockMinLevelChangeEventEventHandler();
        public delegate void OnStockNewItemEventEventHandler();
        public delegate void OnStockOpenItemEventEventHandler();
        public delegate void OnStockPriceDPChangeEventEventHandler();
        public delegate void OnStockQtyDPChangeEventEventHandler();
        public delegate void OnStockReorderLevelChangeEventEventHandler();
        public delegate void OnStockSaveAndCloseEventEventHandler();
        public delegate void OnStockSaveAndNewEventEventHandler();
        public delegate void OnStockSaveItemEventEventHandler();
        public delegate void OnStockTurnoverChangeEventEventHandler();
        public delegate void OnStockUnitSelectedEventEventHandler();
        public delegate void OnStockViewCodeTablesEventEventHandler();
        public delegate void OnUndockDockEventEventHandler(bool Dock);
        public delegate void OnUpdateBalanceNowEventEventHandler();
        public delegate void OnUpdateBankBalanceEventHandler(double dAmount);
        public delegate void OnUpdateBinsEventEventHandler();
        /// <summary>
        /// StatusBarPanels resolves to the same type as the fully qualified
        /// BRAROZO.SME.Financials.Win.Events.StatusBarPanels used in the Fire methods, because this
        /// class sits in that namespace.
        /// </summary>
        public delegate void OnUpdateStatusBarEventHandler(string sTextToAdd, StatusBarPanels sbPanel);
        /// <summary>
        /// Same argument order as the UpdateStatusBarImage delegate and FireUpdateStatusBarImage:
        /// image, text, panel.
        /// </summary>
        public delegate void OnUpdateStatusBarImageEventHandler(System.Drawing.Image sbImage, string sTextToAdd, StatusBarPanels sbPanel);
        public delegate void OnUpdateStockCatsEventEventHandler();
        public delegate void OnUpdateUnitsEventEventHandler();
        public delegate void OnVAT100ReportEventEventHandler();
        public delegate void OnVAT101ReportEventEventHandler();
        public delegate void OnVATCodeSelectedCashAccEventEventHandler(object VATCode);
        public delegate void OnVATCodeSelectedEventEventHandler();
        public delegate void OnVATStatisticsReportEventEventHandler();
        public delegate void OnViewAuditTrailsReportEventHandler();
        public delegate void OnViewBankAccountEventHandler();
        public delegate void OnViewContactEventEventHandler();
        public delegate void OnViewCustomerListReportEventHandler();
        public delegate void OnViewInvoiceListReportEventHandler();
        public delegate void OnViewSupplierListReportEventHandler();
        /// <summary>
        /// The plain-named delegates from here through ViewBankAccount have the same signatures as
        /// their On…EventHandler counterparts, but as separate types they are not interchangeable
        /// without wrapping.
        /// </summary>
        public delegate void RefreshApplication(bool bCloseDownCompany);
        public delegate void RefreshBackupDetails();
        public delegate void RefreshContactScreen(object oContact);
        public delegate void RefreshContactsListView(object m_contact);
        public delegate void RefreshToolBar(string group);
        public delegate void SaveAndCloseBankAccount();
        public delegate void SaveAndNewContact();
        public delegate void SaveBankAccount(bool AssignedSet);
        public delegate void SaveContact();
        public delegate void SendLicenseValidity(bool validity);
        public delegate void ShowOverviews(bool bShow);
        public delegate void UpdateBankBalance(double dAmount);
        /// <summary>
        /// Spells out BRAROZO.SME.Financials.Win.Events.StatusBarPanels in full, which names the
        /// same type as the short StatusBarPanels used in the On…EventHandler declarations.
        /// </summary>
        public delegate void UpdateStatusBar(string sTextToAdd, BRAROZO.SME.Financials.Win.Events.StatusBarPanels sbPanel);
        public delegate void UpdateStatusBarImage(System.Drawing.Image sbImage, string sTextToAdd, BRAROZO.SME.Financials.Win.Events.StatusBarPanels sbPanel);
        public delegate void ViewBankAccount();
        /// <summary>
        /// These three names start with a lowercase "on"; C# names are case-sensitive, so code must
        /// use exactly this spelling.
        /// </summary>
        public delegate void onAutoAllocateReceiptEventEventHandler();
        public delegate void onEndPayslipReceiptEventEventHandler();
        public delegate void onWithdrawUnallocatedReceiptEventEventHandler();
    } //End of Events Class

    /// <summary>
    /// Delegates declared from here on sit directly in the namespace rather than inside Events, so
    /// code refers to them without the Events. prefix, for example AbandonNominalRates rather than
    /// Events.AbandonNominalRates.
    /// </summary>
    public delegate void AbandonContactCategoryChanges();
    public delegate void AbandonNominalRates();
    public delegate void AbandonOpeningBalances();
    /// <summary>
    /// AfterSaveContactEvent and AfterSaveCustomerEvent have the same shape, one object parameter,
    /// but are separate types, so a variable of one cannot hold the other.
    /// </summary>
    public delegate void AfterSaveContactEvent(object p_Contact);

    public delegate void AfterSaveCustomerEvent(object p_customer);

    public delegate void BankRecAdjustment();
    public delegate void BankRecCancel();
    public delegate void BankRecPrint();
    public delegate void BankRecRefreshList();
    public delegate void BankRecSaveAndClose();
    public delegate void BankRecSaveAndNew();
    public delegate void BankReconcile();
    public delegate void BankTrans();
    public delegate void BankTransCancel();
    public delegate void BankTransSaveAndClose();
    public delegate void BankTransSaveAndNew();
    /// <summary>
    /// Unlike Events.OnBeforeSaveContactEventEventHandler, this takes p_Contact by value. A handler
    /// can change the object it receives, but cannot replace the caller's reference.
    /// </summary>
    public delegate void BeforeSaveContactEvent(object p_Contact);
    public delegate void CalculateInvoiceNet();
    public delegate void CategoryAreaChanged(string Category);
    public delegate void ChangeMade();
    public delegate void CloseAuditTrailsGrid();
    public delegate void CloseAuditTrailsReport();
    public delegate void CloseCustomerListGrid();
    public delegate void CloseCustomerListReport();
    public delegate void CloseInvoiceListGrid();
    public delegate void CloseInvoiceListReport();
    public delegate void CloseSupplierListGrid();
    public delegate void CloseSupplierListReport();
    public delegate void CompanyRemovedFromLicence();

    /// <summary>
    /// Carries the company as an untyped object, while CompanySelectionEvent below carries a
    /// connection string instead, so the two suit different handlers.
    /// </summary>
    public delegate void CompanySelectionChangedEvent(object pCompany);

    public delegate void CompanySelectionEvent(string psConnectString);
    /// <summary>
    /// Takes no parameters, whereas Events.OnContactAccountSelectedEventHandler takes an object
    /// sender, so a method written for one signature doesn't match the other.
    /// </summary>
    public delegate void ContactAccountSelected();
    public delegate void ContactCategories(bool Customer);
    public delegate void ContactCategorySelected();
    /// <summary>
    /// Identifies which contact field changed when a ContactDetailsAlteredEvent or
    /// OnContactDetailsAlteredEventEventHandler is invoked.
    /// </summary>
    public enum ContactDetail
    {
        /// <summary>
        /// The values are set explicitly, 0 to 3, so reordering the members would not change the
        /// number each one maps to. A stored 2 always means FAX, and casting an int outside 0–3
        /// still yields an unnamed ContactDetail value.
        /// </summary>
        ADDRESS_CONTACT = 0,
        TEL = 1,
        FAX = 2,
        EMAIL = 3
    }

    /// <summary>
    /// Same parameters as Events.OnContactDetailsAlteredEventEventHandler, but declared at
    /// namespace level as a separate type.
    /// </summary>
    public delegate void ContactDetailsAlteredEvent(ContactDetail DETAIL, string sNewDetail);
    public delegate void CreateContact(object pBObject);
    public delegate void CreateRemoteContact(object pBObject);
    public delegate void DeleteAddress();
    public delegate void DeleteBankAccount();
    public delegate void DeleteContact();
    public delegate void DetailedVATReport();
    public delegate void ECCodeSelected();
    /// <summary>
    /// Both handles are strings, so passing them in the wrong order compiles and silently swaps
    /// them; the old handle must come first.
    /// </summary>
    public delegate void FormHandleChangedEvent(string oldHandle, string newHandle);
    /// <summary>
    /// Its single-Form signature matches both OnGenericFormActivateEventEventHandler and
    /// OnGenericFormClosedEventEventHandler. Still, only a method, not a variable of this delegate
    /// type, can be assigned to either of them directly.
    /// </summary>
    public delegate void GenericFormEvent(System.Windows.Forms.Form GForm);
    public delegate void GetLicence();
    public delegate void GiveLicence();
    /// <summary>
    /// Parameterless, like Events.OnBRAROZOStartEventEventHandler, but a distinct type that lives
    /// at namespace level.
    /// </summary>
    public delegate void BRAROZOStart();
}
