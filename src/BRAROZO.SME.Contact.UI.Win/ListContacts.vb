' Lists customers, suppliers, banks or general contacts in an UltraGrid and lets the user open,
' create or delete them. The object passed in through BusinessObject fixes the list type during
' Load. ConfigureContactGrid then binds the grid either to BusinessObjectList, which it
' repopulates, or to the matching master list on the AppEngine, and InitializeLayout shapes the
' columns. Commands arrive through an Events object whose handlers are attached in New and Load
' and detached on dispose; double-clicks, right-clicks and context menu items turn the chosen row
' into a business object through GetSelectedContacts. ForOverviewScreen, ForSearchScreen and
' Report switch between a compact top-ten view, a list without a toolbar, and a checkbox selection
' list, so all of them must be set before Load.
Option Strict Off
Option Explicit On
Public Class ListContacts

    Public Event DeleteContact(ByVal p_sContactCode As String, ByVal p_BObject As Object)

    ''' <summary>
    ''' Mirrors the business object type chosen in Load and decides which report events are wired
    ''' and which report type is built. Customer is value 0, so a control whose business object
    ''' matched no type keeps Customer as its list type.
    ''' </summary>
    Private Enum ListType
        Customer = 0
        Supplier = 1
        Bank = 2

    End Enum

#Region "Class declarations"
    ''' <summary>
    ''' Event hub for the control. Handlers are attached in New, in Load and in AddListHandlers, and
    ''' detached in RemoveEventHandlers and RemoveListHandlers, so every AddHandler added against
    ''' this object needs a matching RemoveHandler on the dispose path.
    ''' </summary>
    Private m_Events As Financials.Win.Events.Events

    Public Event AddNewContact()
    Public Event ViewContact(ByVal p_sContactCode As String, ByVal p_BObject As Object)
    ''' <summary>
    ''' Set in Load from the business object's type; it only selects the help keyword given to the
    ''' child controls.
    ''' </summary>
    Private m_ObjectType As SME.ContactObjectType
    Private m_ForSearchScreen As Boolean
    Private m_ForOverviewScreen As Boolean
    Private m_ConnectionString As String
    Private m_BObject As Object
    ''' <summary>
    ''' When this is not Nothing the grid binds to this list, which is cleared and repopulated on
    ''' every ConfigureContactGrid call, instead of to an AppEngine master list, and
    ''' InitializeLayout shows the general contact columns.
    ''' </summary>
    Private m_BObjectList As cContactList
    Private m_MDIPArent As Form
    Private m_ContactType As String
    Private m_AppEngine As Financials.BusinessLogic.appEngine
    ''' <summary>
    ''' Chooses the Load path: RefreshList plus the list toolbar handlers, or a direct
    ''' ConfigureContactGrid call. Both paths bind the grid the same way.
    ''' </summary>
    Private m_UseListView As Boolean
    Private m_ListViewColumn As System.Windows.Forms.ListView.ColumnHeaderCollection
    ''' <summary>
    ''' Supplied by the caller through WindowsManager, or created on first need by the handlers that
    ''' open forms, using either the MDI parent field or the parent form's MdiParent.
    ''' </summary>
    Private m_oForms As Financials.Win.WinManager.finWindowsManager
    ''' <summary>
    ''' Besides the comment's meaning, this also stops right-click menus and switches the custom
    ''' filter dropdown off.
    ''' </summary>
    Private reportUse As Boolean        'Stores whether this control is used in a report window
    Private columnAdded As Boolean      'Stores is a fake column has already been added to this grid (fir 'selcting' rows on reports)

    ''' <summary>
    ''' Read again when handlers are removed on dispose, so it must not change between Load and
    ''' disposal or the wrong report handlers would be detached.
    ''' </summary>
    Private mListType As ListType

    '-- Grid data source
    Private m_GridInitialised As Boolean
    Private m_CustList As cCustomerList = New cCustomerList
    Private m_SupplierList As cSupplierList = New cSupplierList
    Private m_BankList As cBankList = New cBankList
    ''' <summary>
    ''' Whatever ConfigureContactGrid last chose: BusinessObjectList or one of the AppEngine master
    ''' lists.
    ''' </summary>
    Private m_GridDataSource As Object

    '-- Toolbar
    Private bLocalToolbarCreated As Boolean

    ''' <summary>
    ''' Cache of the tool folders and the reordered popup buttons from the last LoadToolbar call
    ''' that produced tools. A later call that yields no tool folders reuses these.
    ''' </summary>
    Dim gToolsToInsertColl As New Collection
    Dim gNewPopupButtonsColl As New Collection

    Private m_Toolbar As Infragistics.Win.UltraWinToolbars.UltraToolbar
    Private m_ToolbarManager As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager

    Friend oCustList As New cCustomerList

    Public Sub New()
        MyBase.New()

        InitializeComponent()

        ' The hub must exist before any AddHandler below, because each AddHandler reads its
        ' events.
        m_Events = New Financials.Win.Events.Events
        AddHandler m_Events.OnAfterSaveContactEvent, AddressOf SaveContact
        AddHandler m_Events.OnSelectionChangedEvent, AddressOf SelectionChanged
        AddHandler m_Events.OnCreateContactEvent, AddressOf CreateNewContact
        AddHandler m_Events.OnDeleteContactEvent, AddressOf DeleteExistingContact
        AddHandler m_Events.OnViewContactEvent, AddressOf ViewExistingContact
        ' OnDeleteContactEvent has two handlers. ConfigureContactGrid is attached after
        ' DeleteExistingContact, so after a deletion the grid is rebound from the updated list in
        ' the same event.
        AddHandler m_Events.OnDeleteContactEvent, AddressOf ConfigureContactGrid
        ' Saves and deletes both call FireSaveContact, and this handler rebinds the grid whatever
        ' the saved object's type.
        AddHandler m_Events.OnSaveContact, AddressOf ConfigureContactGrid
        AddHandler m_Events.OnEditCompany, AddressOf EditCompany
        AddHandler m_Events.OnGenericFormActivateEvent, AddressOf FormActivated
        AddHandler m_Events.OnRefreshContactsListView, AddressOf Me.RefreshMe
    End Sub

    ''' <summary>
    ''' Adapter with the signature of OnRefreshContactsListView. The contact argument is ignored,
    ''' because the rebind depends only on this control's own list or business object.
    ''' </summary>
    Protected Sub RefreshMe(ByVal contact As Object)

        ConfigureContactGrid()
    End Sub

    ''' <summary>
    ''' Returns Nothing and ignores its argument. What gets rebound depends on m_BObjectList or
    ''' m_BObject, not on the object passed in.
    ''' </summary>
    Public Function RefreshList(ByVal p_bobject As Object)
        ConfigureContactGrid()
        Return Nothing
    End Function
#End Region

    Private Sub ucCustList_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The help file is expected beside the executable, in the application's startup folder.
        HelpProvider1.HelpNamespace = System.Windows.Forms.Application.StartupPath & _
                                              "\bkhelp.chm"

        '-- Set the connectionstring if we have been passed the correct bojects
        If m_AppEngine IsNot Nothing Then
            ' The connection string is set only when an AppEngine was supplied before Load. Every
            ' business object constructed later in this control uses this value.
            m_ConnectionString = m_AppEngine.ConnectionBroker

            '-- Set the MDIparent if it has not been passed in
            If m_MDIPArent Is Nothing Then
                ' Falls back to the hosting form's MDI parent, so this needs the control to
                ' already sit on a form when Load runs.
                m_MDIPArent = Me.ParentForm.MdiParent
            End If

            '-- Configure the Customer List and set fields according to business obects passed in by calling screen
            If m_BObject IsNot Nothing Then
                ' Matching compares full type-name strings, so only the exact classes match. Any
                ' other object leaves m_ObjectType and mListType at their defaults.
                Select Case m_BObject.GetType().ToString()
                    Case GetType(cCustomer).ToString()
                        m_ObjectType = ContactObjectType.Customer
                        mListType = ListType.Customer

                    Case GetType(cSupplier).ToString()
                        m_ObjectType = ContactObjectType.Supplier
                        mListType = ListType.Supplier

                    Case GetType(cBank).ToString()
                        m_ObjectType = ContactObjectType.Bank
                        mListType = ListType.Bank

                End Select

                ' The list-view path also attaches the list toolbar handlers. Disposed removes
                ' them whenever a business object is set, whichever path was taken.
                If m_UseListView Then
                    Me.RefreshList(m_BObject)
                    AddListHandlers()
                Else
                    ConfigureContactGrid()
                End If
            End If
        End If

        ' This runs even without an AppEngine. In that case mListType is still Customer, so
        ' customer report events are wired.
        Select Case mListType
            Case ListType.Customer
                AddHandler Me.m_Events.OnViewCustomerListReport, AddressOf PreviewContactListReport
                AddHandler Me.m_Events.OnPrintCustomerListReport, AddressOf PrintContactListReport
            Case ListType.Supplier
                AddHandler Me.m_Events.OnViewSupplierListReport, AddressOf PreviewContactListReport
                AddHandler Me.m_Events.OnPrintSupplierListReport, AddressOf PrintContactListReport

        End Select


        '-- Remove the eventhandlers
        If m_ForOverviewScreen Then
            ' Overview mode detaches every handler that New and the step above just attached, so
            ' the grid only displays data. For that reason Disposed skips the removal in overview
            ' mode. Search mode keeps its handlers but never builds the toolbar.
            Me.RemoveEventHandlers()
        ElseIf Not m_ForSearchScreen Then
            Me.LoadToolbar()
        End If


        '-- Set the help documentation
        Dim mCrl As Control
        ' Each child control gets the topic for the list type. Bank sets no keyword, and any other
        ' object type gets the general contact search topic.
        Select Case m_ObjectType
            Case ContactObjectType.Customer
                For Each mCrl In Controls
                    Me.HelpProvider1.SetHelpKeyword(mCrl, "customer_list_search.htm")
                    Me.HelpProvider1.SetHelpNavigator(mCrl, HelpNavigator.Topic)
                Next
            Case ContactObjectType.Supplier
                For Each mCrl In Controls
                    Me.HelpProvider1.SetHelpKeyword(mCrl, "supplier_list_and_search.htm")
                    Me.HelpProvider1.SetHelpNavigator(mCrl, HelpNavigator.Topic)
                Next
            Case ContactObjectType.Bank

            Case Else
                For Each mCrl In Controls
                    Me.HelpProvider1.SetHelpKeyword(mCrl, "tools_search_contacts.htm")
                    Me.HelpProvider1.SetHelpNavigator(mCrl, HelpNavigator.Topic)
                Next
        End Select
    End Sub

    ''' <summary>
    ''' Wires the toolbar events for list closing, report viewing, printing and new list to the
    ''' ToolBar_ subs. Bank lists attach nothing. Keep this in step with RemoveListHandlers.
    ''' </summary>
    Private Sub AddListHandlers()
        Select Case Me.mListType
            Case ListType.Customer
                AddHandler Me.m_Events.OnCloseCustomerListGrid, AddressOf ToolBar_CloseList
                AddHandler Me.m_Events.OnCloseCustomerListReport, AddressOf ToolBar_CloseReport
                AddHandler Me.m_Events.OnViewCustomerListReport, AddressOf ToolBar_ViewReport
                AddHandler Me.m_Events.OnPrintCustomerListReport, AddressOf ToolBar_PrintReport
                AddHandler Me.m_Events.OnNewCustomerListReport, AddressOf ToolBar_NewList

            Case ListType.Supplier
                AddHandler Me.m_Events.OnCloseSupplierListGrid, AddressOf ToolBar_CloseList
                AddHandler Me.m_Events.OnCloseSupplierListReport, AddressOf ToolBar_CloseReport
                AddHandler Me.m_Events.OnViewSupplierListReport, AddressOf ToolBar_ViewReport
                AddHandler Me.m_Events.OnPrintSupplierListReport, AddressOf ToolBar_PrintReport
                AddHandler Me.m_Events.OnNewSupplierListReport, AddressOf ToolBar_NewList

        End Select


    End Sub


    ''' <summary>
    ''' Exact mirror of AddListHandlers, chosen by the same mListType. RemoveHandler for a delegate
    ''' that was never attached does nothing, so calling this when UseListView was False does no
    ''' harm.
    ''' </summary>
    Private Sub RemoveListHandlers()
        Select Case Me.mListType
            Case ListType.Customer
                RemoveHandler Me.m_Events.OnCloseCustomerListGrid, AddressOf ToolBar_CloseList
                RemoveHandler Me.m_Events.OnCloseCustomerListReport, AddressOf ToolBar_CloseReport
                RemoveHandler Me.m_Events.OnViewCustomerListReport, AddressOf ToolBar_ViewReport
                RemoveHandler Me.m_Events.OnPrintCustomerListReport, AddressOf ToolBar_PrintReport
                RemoveHandler Me.m_Events.OnNewCustomerListReport, AddressOf ToolBar_NewList

            Case ListType.Supplier
                RemoveHandler Me.m_Events.OnCloseSupplierListGrid, AddressOf ToolBar_CloseList
                RemoveHandler Me.m_Events.OnCloseSupplierListReport, AddressOf ToolBar_CloseReport
                RemoveHandler Me.m_Events.OnViewSupplierListReport, AddressOf ToolBar_ViewReport
                RemoveHandler Me.m_Events.OnPrintSupplierListReport, AddressOf ToolBar_PrintReport
                RemoveHandler Me.m_Events.OnNewSupplierListReport, AddressOf ToolBar_NewList

        End Select

    End Sub


    ''' <summary>
    ''' In overview mode Load already detached the main handlers, so they are only removed here in
    ''' the other modes. List handlers are removed whenever a business object exists.
    ''' </summary>
    Private Sub ListContacts_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed

        '-- Remove the eventhandlers
        If Not Me.m_ForOverviewScreen Then Me.RemoveEventHandlers()
        If m_BObject IsNot Nothing Then Me.RemoveListHandlers()

    End Sub

    ''' <summary>
    ''' Mirrors the AddHandler calls in New and the report handlers added in Load. It is called from
    ''' Load in overview mode and from Disposed otherwise.
    ''' </summary>
    Private Sub RemoveEventHandlers()

        RemoveHandler m_Events.OnAfterSaveContactEvent, AddressOf SaveContact
        RemoveHandler m_Events.OnSelectionChangedEvent, AddressOf SelectionChanged
        RemoveHandler m_Events.OnCreateContactEvent, AddressOf CreateNewContact
        RemoveHandler m_Events.OnDeleteContactEvent, AddressOf DeleteExistingContact
        RemoveHandler m_Events.OnViewContactEvent, AddressOf ViewExistingContact
        RemoveHandler m_Events.OnDeleteContactEvent, AddressOf ConfigureContactGrid
        RemoveHandler m_Events.OnSaveContact, AddressOf ConfigureContactGrid
        RemoveHandler m_Events.OnEditCompany, AddressOf EditCompany
        RemoveHandler m_Events.OnGenericFormActivateEvent, AddressOf FormActivated
        RemoveHandler m_Events.OnRefreshContactsListView, AddressOf Me.RefreshMe

        Select Case Me.mListType
            Case ListType.Customer
                RemoveHandler Me.m_Events.OnViewCustomerListReport, AddressOf PreviewContactListReport
                RemoveHandler Me.m_Events.OnPrintCustomerListReport, AddressOf PrintContactListReport
            Case ListType.Supplier
                RemoveHandler Me.m_Events.OnViewSupplierListReport, AddressOf PreviewContactListReport
                RemoveHandler Me.m_Events.OnPrintSupplierListReport, AddressOf PrintContactListReport

        End Select


    End Sub

    ''' <summary>
    ''' Replaces the grid's own filter dropdown with six custom conditions, but only for customer or
    ''' supplier lists outside report mode. Other lists keep the standard dropdown.
    ''' </summary>
    Private Sub grdContactList_BeforeRowFilterDropDown(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.BeforeRowFilterDropDownEventArgs) Handles grdContactList.BeforeRowFilterDropDown

        Dim ListItemCount As Integer
        Dim ValListItem As Infragistics.Win.ValueListItem

        ' These instances exist only so their runtime types can be compared with the business
        ' object's type.
        Dim mCustomer As New cCustomer(m_ConnectionString)
        Dim mSupplier As New cSupplier(m_ConnectionString)


        ' The count is read before any removal, so the loop below runs once per original item even
        ' though the collection shrinks.
        ListItemCount = e.ValueList.ValueListItems.Count()

        ' And evaluates both sides, so the business object's type is read even in report mode.
        ' This means BusinessObject must be set whenever filtering is used.
        If Me.reportUse = False And (m_BObject.GetType Is mCustomer.GetType Or m_BObject.GetType Is mSupplier.GetType) Then
            Dim FltCondition As Infragistics.Win.UltraWinGrid.FilterCondition

            'Remove all items
            For Cntr As Integer = 0 To ListItemCount - 1
                ' Always removing index 0 empties the list. For example, with three items, three
                ' removals at index 0 leave none.
                e.ValueList.ValueListItems.Remove(0)
            Next


            '-- Clear all filter option
            ValListItem = New Infragistics.Win.ValueListItem
            ValListItem.DisplayText = "All"
            ' compareValue 0 is not read by any of the overrides. Each condition checks fixed
            ' cells such as BalNow, CreditLimit or LastInvoiceDate, whichever column's dropdown
            ' was opened.
            FltCondition = New ResetAllFilterCondition(e.Column, Infragistics.Win.UltraWinGrid.FilterComparisionOperator.Custom, 0)
            ValListItem.DataValue = FltCondition
            e.ValueList.ValueListItems.Add(ValListItem)

            '-- Current Balance > 0
            ValListItem = New Infragistics.Win.ValueListItem
            ValListItem.DisplayText = "Outstanding Balance"
            FltCondition = New OutstandingFilterCondition(e.Column, Infragistics.Win.UltraWinGrid.FilterComparisionOperator.Custom, 0)
            ValListItem.DataValue = FltCondition
            e.ValueList.ValueListItems.Add(ValListItem)

            '-- Current Balance < 0
            ValListItem = New Infragistics.Win.ValueListItem
            ValListItem.DisplayText = "Credit Balance"
            FltCondition = New CreditFilterCondition(e.Column, Infragistics.Win.UltraWinGrid.FilterComparisionOperator.Custom, 0)
            ValListItem.DataValue = FltCondition
            e.ValueList.ValueListItems.Add(ValListItem)

            '-- Curent Balance > Credit Limit
            ValListItem = New Infragistics.Win.ValueListItem
            ValListItem.DisplayText = "Exceeding Credit Limit"
            FltCondition = New ExceedsCreditLimitFilterCondition(e.Column, Infragistics.Win.UltraWinGrid.FilterComparisionOperator.Custom, 0)
            ValListItem.DataValue = FltCondition
            e.ValueList.ValueListItems.Add(ValListItem)

            '-- With activity
            ValListItem = New Infragistics.Win.ValueListItem
            ValListItem.DisplayText = "With Activity"
            FltCondition = New ActivityFilterCondition(e.Column, Infragistics.Win.UltraWinGrid.FilterComparisionOperator.Custom, 0)
            ValListItem.DataValue = FltCondition
            e.ValueList.ValueListItems.Add(ValListItem)

            '-- Without activity
            ValListItem = New Infragistics.Win.ValueListItem
            ValListItem.DisplayText = "With No Activity"
            ' This condition is built on the BalNow column rather than the dropdown's column. Its
            ' MeetsCriteria reads LastInvoiceDate either way.
            FltCondition = New NoActivityFilterCondition(Me.grdContactList.DisplayLayout.Bands(0).Columns("BalNow"), Infragistics.Win.UltraWinGrid.FilterComparisionOperator.Custom, 0)
            ValListItem.DataValue = FltCondition
            e.ValueList.ValueListItems.Add(ValListItem)

        End If

    End Sub
    ''' <summary>
    ''' Resolves the current choice to a business object. If rows are selected, the last selected
    ''' row's ListObject is used; otherwise the active row's is used. A plain cContact is looked up
    ''' by ContactID in the customer, then supplier, then bank lists. Each later hit overwrites the
    ''' earlier one, so a contact that is both customer and supplier resolves to the supplier. The
    ''' current company's ContactID resolves to AppEngine.CurrentCompany. The function returns
    ''' Nothing when nothing is chosen.
    ''' </summary>
    Private Function GetSelectedContacts() As Object
        Dim iContactID As Integer
        Dim ColCntr As Integer
        Dim grdSelected As New Infragistics.Win.UltraWinGrid.Selected
        Dim oSelUnknown As Object
        Dim oSelRows As New Infragistics.Win.UltraWinGrid.SelectedRowsCollection
        Dim oSelCols As New Infragistics.Win.UltraWinGrid.SelectedColsCollection

        'objects to check on contact getting/

        Dim mCustList As New cCustomerList
        Dim mSuppList As New cSupplierList
        Dim mBankList As New cBankList


        Dim mContact As New cContact(m_ConnectionString)

        Dim mCustomer As New cCustomer(m_ConnectionString)
        Dim mSupplier As New cSupplier(m_ConnectionString)
        Dim mBank As New cBank(m_ConnectionString)


        '-- Get the selected data
        grdSelected = Me.grdContactList.Selected
        oSelRows = grdSelected.Rows

        If oSelRows.Count > 0 Then
            If oSelRows.Count > 1 Then
                ' The loop leaves oSelUnknown on the last selected row. With rows 0, 1 and 2
                ' selected, row 2 wins.
                For ColCntr = 0 To oSelRows.Count - 1
                    oSelUnknown = oSelRows(ColCntr)
                Next
            Else
                oSelUnknown = oSelRows(0)
            End If

            ' -- Get the business objects 
            If Not oSelUnknown Is Nothing Then
                If oSelUnknown.ListObject IsNot Nothing Then
                    ' With Option Strict Off these members are late-bound on Object and resolved
                    ' at run time, so a ListObject without them throws instead of failing to
                    ' compile.
                    GetSelectedContacts = oSelUnknown.ListObject()
                    If GetSelectedContacts.GetType Is mContact.GetType Then
                        mContact = CType(GetSelectedContacts, cContact)
                        iContactID = mContact.ContactID
                        ' Requires AppEngine.CurrentCompany to be set, since its ContactID is read
                        ' for every plain contact row.
                        If iContactID <> m_AppEngine.CurrentCompany.ContactID Then
                            mCustList.Populate(m_ConnectionString, iContactID)
                            If mCustList.Count > 0 Then GetSelectedContacts = mCustList.Item(0)
                            mSuppList.Populate(m_ConnectionString, iContactID)
                            If mSuppList.Count > 0 Then GetSelectedContacts = mSuppList.Item(0)
                            mBankList.Populate(m_ConnectionString, iContactID)
                            If mBankList.Count > 0 Then GetSelectedContacts = mBankList.Item(0)
                        Else
                            GetSelectedContacts = m_AppEngine.CurrentCompany
                        End If
                    End If
                End If
            End If
        End If

        '-- No selected rows, so use the active row

        If oSelRows.Count = 0 Then
            If Not Me.grdContactList Is Nothing Then
                If Not Me.grdContactList.ActiveRow Is Nothing Then
                    If Not Me.grdContactList.ActiveRow.ListObject() Is Nothing Then
                        If Me.grdContactList.ActiveRow.ListObject.GetType Is mCustomer.GetType Or _
                        Me.grdContactList.ActiveRow.ListObject.GetType Is mSupplier.GetType Or _
                        Me.grdContactList.ActiveRow.ListObject.GetType Is mBank.GetType Then

                            GetSelectedContacts = Me.grdContactList.ActiveRow.ListObject
                        End If

                        If Me.grdContactList.ActiveRow.ListObject.GetType Is mContact.GetType Then
                            mContact = CType(Me.grdContactList.ActiveRow.ListObject, cContact)
                            iContactID = mContact.ContactID
                            If iContactID <> m_AppEngine.CurrentCompany.ContactID Then
                                mCustList.Populate(m_ConnectionString, iContactID)
                                If mCustList.Count > 0 Then GetSelectedContacts = mCustList.Item(0)
                                mSuppList.Populate(m_ConnectionString, iContactID)
                                If mSuppList.Count > 0 Then GetSelectedContacts = mSuppList.Item(0)
                                mBankList.Populate(m_ConnectionString, iContactID)
                                If mBankList.Count > 0 Then GetSelectedContacts = mBankList.Item(0)
                            Else
                                GetSelectedContacts = m_AppEngine.CurrentCompany
                            End If
                        End If

                    End If
                End If
            End If
        End If

        '-- Loop the collection
        ColCntr = 0
        oSelCols = grdSelected.Columns
        If oSelCols.Count > 1 Then
            '-- Loop the collection
            For ColCntr = 0 To oSelCols.Count - 1
                oSelUnknown = oSelCols(ColCntr)
            Next
        Else
            If oSelCols.Count > 0 Then
                oSelUnknown = oSelCols(0)
            End If
        End If

        Return GetSelectedContacts

    End Function

    Private Sub grdContactList_AfterRowFilterChanged(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.AfterRowFilterChangedEventArgs) Handles grdContactList.AfterRowFilterChanged
        ' Re-runs the filters at once, so a custom condition picked from the dropdown takes effect
        ' immediately.
        Me.grdContactList.DisplayLayout.RefreshFilters()
    End Sub

    Private Sub grdContactList_CellChange(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs) Handles grdContactList.CellChange

        '-- Fire th event if a selected row
        If e.Cell.Column.Key = "Selected" Then
            ' Reports each change of the checkbox column that exists only in report mode, passing
            ' the item kind "Contact" to whoever listens on the hub.
            Me.m_Events.FireReportSelectItemEvent("Contact")
        End If

    End Sub

#Region "Toolbar"
    ''' <summary>
    ''' Builds the list toolbar for the current business object. Customer and supplier lists get
    ''' their list button folders. The popup button tied to the type is moved to the front, for
    ''' example [A, CREDIT_LIMIT, B] becomes [CREDIT_LIMIT, A, B] for customers. Everything is then
    ''' handed to ToolbarMaster. It is called from Load and whenever this control's parent form is
    ''' activated. Being a Function with no Return, it yields Nothing.
    ''' </summary>
    Private Function LoadToolbar()
        '--
        Dim mButtonToReplace As Infragistics.Win.UltraWinToolbars.ButtonTool
        Dim mButtonToInsert As Infragistics.Win.UltraWinToolbars.ButtonTool

        Dim ToolfoldersColl As Collection
        Dim NewPopupButtonsColl As Collection

        Dim mCustomer As New cCustomer(m_ConnectionString)
        Dim mSupplier As New cSupplier(m_ConnectionString)
        Dim mBank As New cBank(m_ConnectionString)


        Dim oToolBarMaster As ToolbarMaster
        Dim oToolBars As Infragistics.Win.UltraWinToolbars.UltraToolbar
        Dim oToolbarMngr As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager

        Dim oToolfoldersColl As Collection
        Dim oNewPopupButtonsColl As Collection

        ' Tools and ToolbarMaster both need the AppEngine, so this must run after AppEngine is
        ' set.
        Dim Tools As Financials.Win.Tools.Tools = New Financials.Win.Tools.Tools(m_AppEngine)
        oToolfoldersColl = New Collection
        oNewPopupButtonsColl = New Collection

        oToolBarMaster = New ToolbarMaster(m_AppEngine)

        If bLocalToolbarCreated = False Then

            ' Without a business object there is nothing to choose tools for, so it leaves
            ' silently.
            If m_BObject Is Nothing Then Exit Function
            '-- Create the tools 
            If m_BObject.GetType Is mCustomer.GetType() Then
                oToolfoldersColl = Tools.CreateCustomerListButtons()
            ElseIf m_BObject.GetType Is mSupplier.GetType() Then
                oToolfoldersColl = Tools.CreateSupplierListButtons()
            End If

            ' Only customer and supplier objects produce tool folders here. Any other type takes
            ' the Else branch, reuses the cached collections and leaves mButtonToInsert as
            ' Nothing.
            If Not oToolfoldersColl.Count = 0 Then
                '-- Set the tool you want to replace
                NewPopupButtonsColl = Tools.GetPopupButtonTools()
                ' Finds the popup button whose key matches the type: the credit limit tool for
                ' customers, the payment plan tool for suppliers and the bank balance tool for
                ' banks.
                For Each mButtonToReplace In NewPopupButtonsColl
                    If m_BObject.GetType Is mCustomer.GetType Then
                        If mButtonToReplace.Key = ToolbuttonKey.tbsCREDIT_LIMIT_TOOLS_CUSTOMER.ToString Then
                            mButtonToInsert = mButtonToReplace
                            Exit For
                        End If
                    ElseIf m_BObject.GetType Is mSupplier.GetType Then
                        If mButtonToReplace.Key = ToolbuttonKey.tbsPAYMENT_PLAN_SUPPLIER.ToString Then
                            mButtonToInsert = mButtonToReplace
                            Exit For
                        End If
                    ElseIf m_BObject.GetType Is mBank.GetType Then
                        If mButtonToReplace.Key = ToolbuttonKey.tbsBANK_BALANCE_BANK.ToString Then
                            mButtonToInsert = mButtonToReplace
                            Exit For
                        End If
                    End If
                Next

                ' The first pass adds the chosen button and the second adds every other button in
                ' its original order, so the chosen one ends up first.
                For Each mButtonToReplace In NewPopupButtonsColl
                    If mButtonToReplace.Key = mButtonToInsert.Key Then
                        oNewPopupButtonsColl.Add(mButtonToReplace)
                        Exit For
                    End If
                Next

                For Each mButtonToReplace In NewPopupButtonsColl
                    If mButtonToReplace.Key <> mButtonToInsert.Key Then
                        oNewPopupButtonsColl.Add(mButtonToReplace)
                    End If
                Next
                gToolsToInsertColl = New Collection
                gNewPopupButtonsColl = New Collection


                ' The cache now refers to the collections just built, so a later call that yields
                ' no folders replays this exact toolbar.
                gToolsToInsertColl = oToolfoldersColl
                gNewPopupButtonsColl = oNewPopupButtonsColl
            Else
                oToolfoldersColl = gToolsToInsertColl
                oNewPopupButtonsColl = gNewPopupButtonsColl
            End If

            '-- Configure the toolbar
            oToolBarMaster.CreateSpecificToolbar(oToolfoldersColl, mButtonToInsert, oNewPopupButtonsColl, ToolbarMaster.m_Toolbar, ToolbarMaster.m_ToolbarManager)

            oToolBarMaster.Dispose()

        End If


    End Function

    ''' <summary>
    ''' Targets of AddListHandlers. These subs do nothing, so the list toolbar's close, view, print
    ''' and new events have no effect here.
    ''' </summary>
    Private Sub ToolBar_CloseList()

    End Sub

    Private Sub ToolBar_CloseReport()
    End Sub

    Private Sub ToolBar_ViewReport()
    End Sub

    Private Sub ToolBar_PrintReport()
    End Sub

    Private Sub ToolBar_NewList()
    End Sub

#End Region

#Region "Context Menu"

    Friend WithEvents contContextMenu As New System.Windows.Forms.ContextMenu
    Friend WithEvents cmenuAddNew As New System.Windows.Forms.MenuItem
    Friend WithEvents cmenuViewModify As New System.Windows.Forms.MenuItem
    Friend WithEvents cmenuDelete As New System.Windows.Forms.MenuItem

    '---------------------------------------------------------------

    '    CONTEXT MENU

    '---------------------------------------------------------------


    '---------------------------------------------------------------

    '    cmenuAddNew_click

    '---------------------------------------------------------------
    Private Sub cmenuAddNew_click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmenuAddNew.Click

        ' Opens a blank contact details form with no AppEngine and no business object. The fixed
        ' key "NO GUID" is given to the window manager in place of a contact ID.
        Dim oContactDetails As pContactDetails
        oContactDetails = New pContactDetails()

        If m_oForms Is Nothing Then
            ' The windows manager is created from the hosting form's MDI parent, so this needs the
            ' control to be on an MDI child form.
            m_oForms = New Financials.Win.WinManager.finWindowsManager(Me.ParentForm.MdiParent)
        End If

        oContactDetails.WindowsManager = m_oForms
        oContactDetails.AppEngine = Nothing

        oContactDetails.BusinessObject = Nothing
        m_oForms.CreateForm(oContactDetails, "Contacts", "New Contact", _
        Financials.Win.WinManager.GenericForm.genTabs.Introduction, Financials.Win.WinManager.GenericForm.genTabs.Advanced, "NO GUID", DuplicateFormTypes.ftContact_Details)

    End Sub

    '---------------------------------------------------------------

    '    cmenuViewModify_click

    '---------------------------------------------------------------

    Private Sub cmenuViewModify_click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmenuViewModify.Click

        Dim oGroups As ExplorerGroups
        Dim mBank As cBank
        Dim mCustomer As New cCustomer(m_ConnectionString)
        Dim mSupplier As New cSupplier(m_ConnectionString)
        mBank = New cBank(m_ConnectionString)

        ' Resolved before the form is built. Its exact type then decides which explorer group and
        ' which tab caption are used.
        Dim oObj As Object = GetSelectedContacts()

        '-- Create a form
        Dim oContactDetails As pContactDetails
        oContactDetails = New pContactDetails

        If m_oForms Is Nothing Then
            m_oForms = New Financials.Win.WinManager.finWindowsManager(Me.ParentForm.MdiParent)
        End If

        oContactDetails.WindowsManager = m_oForms
        oContactDetails.AppEngine = m_AppEngine

        oContactDetails.BusinessObject = oObj

        oGroups = New ExplorerGroups

        If oObj IsNot Nothing Then
            ' The same ContactID is used as the lookup key here and as the key passed to
            ' CreateForm below, so a new tab is created only when OpenForm returns False.
            If m_oForms.OpenForm(CStr(oObj.ContactID), "", DuplicateFormTypes.ftContact_Details) = False Then

                If mCustomer.GetType Is oObj.GetType Then
                    m_Events.FireGoToGroup(oGroups.Customers)
                    m_oForms.CreateForm(oContactDetails, _
                    "Customers", _
                    "Customer: " & oObj.Name, _
                    Financials.Win.WinManager.GenericForm.genTabs.Introduction, _
                    Financials.Win.WinManager.GenericForm.genTabs.Advanced, oObj.ContactID, DuplicateFormTypes.ftContact_Details)
                End If

                If mSupplier.GetType Is oObj.GetType Then
                    m_Events.FireGoToGroup(oGroups.Suppliers)
                    m_oForms.CreateForm(oContactDetails, _
                    "Suppliers", _
                    "Supplier: " & oObj.Name, _
                    Financials.Win.WinManager.GenericForm.genTabs.Introduction, _
                    Financials.Win.WinManager.GenericForm.genTabs.Advanced, oObj.ContactID, DuplicateFormTypes.ftContact_Details)
                End If

                If mBank.GetType Is oObj.GetType Then
                    m_Events.FireGoToGroup(oGroups.Banks)
                    m_oForms.CreateForm(oContactDetails, _
                    "Banks", _
                    "Bank: " & oObj.Name, _
                    Financials.Win.WinManager.GenericForm.genTabs.Introduction, _
                    Financials.Win.WinManager.GenericForm.genTabs.Advanced, oObj.ContactID, DuplicateFormTypes.ftContact_Details)
                End If


                ' Company objects open in CompanyDetails instead of the contact form, under the
                ' Companies group, using the same ContactID key.
                Dim mCompany As New cCompany(m_ConnectionString)
                Dim oCompanyDetails As New CompanyDetails
                If oObj.GetType Is mCompany.GetType Then
                    oCompanyDetails.AppEngine = m_AppEngine
                    oCompanyDetails.BusinessObject = oObj
                    m_Events.FireGoToGroup(oGroups.Companies)
                    m_oForms.CreateForm(oCompanyDetails, _
                    "Companies", _
                    "Edit Company: " & oObj.Name, _
                    Financials.Win.WinManager.GenericForm.genTabs.Introduction, _
                    Financials.Win.WinManager.GenericForm.genTabs.Advanced, oObj.ContactID, DuplicateFormTypes.ftContact_Details)
                End If

            End If

        End If
    End Sub

    '---------------------------------------------------------------

    '    cmenuDelete_click

    '---------------------------------------------------------------

    Private Sub cmenuDelete_click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmenuDelete.Click

        ' The same flow as DeleteExistingContact but started from the context menu. Here Delete is
        ' called on the resolved object itself, not on the master list's entry with the same code.
        Dim oBusObj As Object = GetSelectedContacts()

        Dim oCustomer As New cCustomer(m_ConnectionString)
        Dim oSupplier As New cSupplier(m_ConnectionString)
        Dim oBank As cBank
        oBank = New cBank(m_ConnectionString)

        If Not oBusObj Is Nothing Then
            '-- A bank with a balance, or an invoiced customer or supplier, has activity
            If (oBusObj.GetType Is oBank.GetType AndAlso oBusObj.BalNow <> 0) OrElse ((oBusObj.GetType Is oCustomer.GetType OrElse oBusObj.GetType Is oSupplier.GetType) AndAlso oBusObj.LastInvoiceDate <> #1/1/1899#) Then
                MsgBox("Cannot delete contact with activity.", MsgBoxStyle.Exclamation, "Contact with Activity")
            ElseIf MsgBox("Are you sure you want to permanently delete this contact?", MsgBoxStyle.YesNo Or MsgBoxStyle.Critical, "Delete?") = MsgBoxResult.Yes Then


                If oBusObj.GetType Is oCustomer.GetType Or oBusObj.GetType Is oSupplier.GetType Or oBusObj.GetType Is oBank.GetType Then
                    ' The record is deleted first and then removed from the master list. If Delete
                    ' throws, the list keeps the entry. The list entry is found by Code, then its
                    ' index, then RemoveAt.
                    oBusObj.Delete()
                    If oBusObj.GetType Is oCustomer.GetType Then
                        m_AppEngine.CustomerMasterList.RemoveAt(m_AppEngine.CustomerMasterList.IndexOf(m_AppEngine.CustomerMasterList.Item(oBusObj.Code)))
                    ElseIf oBusObj.GetType Is oSupplier.GetType Then
                        m_AppEngine.SupplierMasterList.RemoveAt(m_AppEngine.SupplierMasterList.IndexOf(m_AppEngine.SupplierMasterList.Item(oBusObj.Code)))
                    Else
                        m_AppEngine.BankMasterList.RemoveAt(m_AppEngine.BankMasterList.IndexOf(m_AppEngine.BankMasterList.Item(oBusObj.Code)))
                    End If
                    ' The deleted object is announced as saved, and the OnSaveContact handler then
                    ' rebinds this grid.
                    m_Events.FireSaveContact(oBusObj)
                End If
            End If
        End If


    End Sub


#End Region

    '---------------------------------------------------------------

    '    SHOWLIST VIEW COLS

    '---------------------------------------------------------------
    Public Property ShowListViewCols() As System.Windows.Forms.ListView.ColumnHeaderCollection
        Get
            Return m_ListViewColumn
        End Get
        Set(ByVal Value As System.Windows.Forms.ListView.ColumnHeaderCollection)
            m_ListViewColumn = Value
        End Set
    End Property


    '---------------------------------------------------------------

    '    FOR SEARCH SCREEN

    '   The search screen freezes when the toolbar is being created and it has ultratoolbars in it
    '   Put a flag to see if this is called form the search screen and if not load toolbar
    '   Can be looked at when upgraed if any problems in the search scrren
    '---------------------------------------------------------------
    Public Property ForSearchScreen() As Boolean
        Get
            ' Read in Load and FormActivated. When True the toolbar is never built or rebuilt, but
            ' the event handlers stay attached.
            Return m_ForSearchScreen
        End Get
        Set(ByVal Value As Boolean)
            m_ForSearchScreen = Value
        End Set
    End Property

    '---------------------------------------------------------------

    '    OVERVIEW FORM

    '    Used in the Business Overviw form to display the smaler cusomter list grid

    '---------------------------------------------------------------
    Public Property ForOverviewScreen() As Boolean
        Get
            ' Must be set before Load. It removes the event handlers, restricts the grid to the
            ' code, name, balance, credit limit and overdue columns, fills Overdue per row, shows
            ' only the top ten rows and turns off double-click opening.
            Return m_ForOverviewScreen
        End Get
        Set(ByVal Value As Boolean)
            m_ForOverviewScreen = Value
        End Set
    End Property

    '---------------------------------------------------------------

    '    USEVIEW

    '   Display the data in a custoer viw control

    '---------------------------------------------------------------
    Public Property UseListView() As Boolean
        Get
            Return m_UseListView
        End Get
        Set(ByVal Value As Boolean)
            m_UseListView = Value
        End Set
    End Property

    '---------------------------------------------------------------

    '    PROPERTY    WINDOWMANAGER

    '---------------------------------------------------------------
    Public Property WindowsManager() As Financials.Win.WinManager.finWindowsManager
        Get
            Return m_oForms
        End Get
        Set(ByVal Value As Financials.Win.WinManager.finWindowsManager)
            m_oForms = Value
        End Set
    End Property

    '---------------------------------------------------------------

    '    PROPERTY    CONTACT TYPE
    '---------------------------------------------------------------
    Public Property ContactType() As String
        Get
            Return m_ContactType
        End Get
        Set(ByVal Value As String)
            m_ContactType = Value
        End Set
    End Property
    '---------------------------------------------------------------

    '    PROPERTY BUSINESSOBJECT
    '---------------------------------------------------------------
    Public Property BusinessObject() As Object
        Get
            ' Its runtime type drives the list type, the data source, the column layout and the
            ' toolbar. A right-click on a row overwrites this field with the clicked row's object,
            ' so afterwards the property returns that object.
            Return m_BObject
        End Get
        Set(ByVal Value As Object)
            m_BObject = Value
        End Set
    End Property

    '---------------------------------------------------------------

    '    PROPERTY BUSINESSOBJECTLIST
    '---------------------------------------------------------------
    Public Property BusinessObjectList() As cContactList
        Get
            ' When set, ConfigureContactGrid repopulates it from the database on every refresh
            ' using AppEngine.ConnectionBroker.
            Return m_BObjectList
        End Get
        Set(ByVal Value As cContactList)
            m_BObjectList = Value
        End Set
    End Property

    '---------------------------------------------------------------

    '    PROPERTY    CUSTOMERLIST
    '---------------------------------------------------------------
    Public Property CustomerList() As cCustomerList
        Get
            Return m_CustList
        End Get
        Set(ByVal Value As cCustomerList)
            m_CustList = Value
        End Set
    End Property

    '---------------------------------------------------------------

    '    PROPERTY    SupplierList
    '---------------------------------------------------------------
    Public Property SupplierList() As cSupplierList
        Get
            Return m_SupplierList
        End Get
        Set(ByVal Value As cSupplierList)
            m_SupplierList = Value
        End Set
    End Property


    '---------------------------------------------------------------

    '    PROPERTY    Appengine
    '---------------------------------------------------------------
    Public Property AppEngine() As Financials.BusinessLogic.appEngine
        Get
            Return m_AppEngine
        End Get
        Set(ByVal Value As Financials.BusinessLogic.appEngine)
            m_AppEngine = Value
        End Set
    End Property

    '---------------------------------------------------------------

    '    PROPERTY   MDIPARENT
    '---------------------------------------------------------------
    Public Property MDIParent() As System.Windows.Forms.Form
        Get
            Return m_MDIPArent
        End Get
        Set(ByVal Value As System.Windows.Forms.Form)
            m_MDIPArent = Value
        End Set
    End Property

    '---------------------------------------------------------------

    '    PROPERTY   REPORT - This controls whether the 'select column' is shown in the grid

    '---------------------------------------------------------------
    Public Property Report() As Boolean
        Get
            Return reportUse
        End Get
        Set(ByVal Value As Boolean)
            ' Applies the click behaviour at once, so the grid must already exist. Report mode
            ' lets cells take clicks for the checkbox column; otherwise a click selects the whole
            ' row.
            reportUse = Value

            If reportUse Then
                grdContactList.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.Default
            Else
                grdContactList.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect
            End If

        End Set
    End Property

    '---------------------------------------------------------------

    '    TOOLBAR

    '   The toolbar that was passed in from the calling screen
    '---------------------------------------------------------------
    Public Property Toolbar() As Infragistics.Win.UltraWinToolbars.UltraToolbar
        Get
            ' Only stored here. LoadToolbar builds onto ToolbarMaster's shared toolbar instead.
            Return m_Toolbar
        End Get
        Set(ByVal Value As Infragistics.Win.UltraWinToolbars.UltraToolbar)
            m_Toolbar = Value
        End Set
    End Property

    '---------------------------------------------------------------

    '    TOOLBAR
    '   The toolbarmanager that was passed in from the calling screen
    '---------------------------------------------------------------
    Public Property ToolbarManager() As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager
        Get
            Return m_ToolbarManager
        End Get
        Set(ByVal Value As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager)
            m_ToolbarManager = Value
        End Set

    End Property

#Region "Events"
    '---------------------------------------------------------------

    '    EVENT   SaveContact
    '---------------------------------------------------------------
    Protected Sub SaveContact(ByVal m_contact As Object)
        ' Rebinds the grid whatever the saved object's type, so every attached list refreshes on
        ' any contact save.
        Me.RefreshList(m_contact)
    End Sub

    Protected Sub SelectionChanged(ByVal m_contact As Object)
    End Sub
    '---------------------------------------------------------------

    '    EVENT   CreateNewContact

    '    Create a new contact tab
    '---------------------------------------------------------------
    Protected Sub CreateNewContact(ByVal pBObject As Object)
        ' Every attached list receives this event, so only the list whose parent form is the
        ' active generic form acts. The new form gets a fresh empty object of the same exact type
        ' as pBObject, under the fixed key "NO GUID".
        Dim oGroups As ExplorerGroups
        Dim mCustomer As New cCustomer(m_ConnectionString)
        Dim mSupplier As New cSupplier(m_ConnectionString)
        Dim mBank As New cBank(m_ConnectionString)


        '-- Create a form
        Dim oContactDetails As pContactDetails
        oContactDetails = New pContactDetails

        If m_oForms Is Nothing Then
            ' The windows manager is created from the MDI parent field here, whereas the context
            ' menu and double-click handlers use the parent form's MdiParent.
            m_oForms = New Financials.Win.WinManager.finWindowsManager(m_MDIPArent)
        End If

        oContactDetails.WindowsManager = m_oForms
        oContactDetails.AppEngine = m_AppEngine
        oContactDetails.NewContact = True


        oGroups = New ExplorerGroups

        If Not m_oForms Is Nothing Then
            If m_oForms.ActiveGenericForm Is Me.ParentForm Then
                If Not pBObject Is Nothing Then
                    'if the object passed in is a customer...
                    If pBObject.GetType Is mCustomer.GetType Then
                        oContactDetails.BusinessObject = mCustomer
                        m_Events.FireGoToGroup(oGroups.Customers)
                        m_oForms.CreateForm(oContactDetails, "Customers", _
                         "Customer", Financials.Win.WinManager.GenericForm.genTabs.Introduction, _
                         Financials.Win.WinManager.GenericForm.genTabs.Advanced, "NO GUID", DuplicateFormTypes.ftContact_Details)
                    End If

                    'if the object passed in is a supplier...
                    If pBObject.GetType Is mSupplier.GetType Then
                        oContactDetails.BusinessObject = mSupplier
                        m_Events.FireGoToGroup(oGroups.Suppliers)
                        m_oForms.CreateForm(oContactDetails, "Suppliers", _
                        "Supplier", Financials.Win.WinManager.GenericForm.genTabs.Introduction, _
                         Financials.Win.WinManager.GenericForm.genTabs.Advanced, "NO GUID", DuplicateFormTypes.ftContact_Details)
                    End If

                    'if the object passed in is a bank...
                    If pBObject.GetType Is mBank.GetType Then
                        oContactDetails.BusinessObject = mBank
                        m_Events.FireGoToGroup(oGroups.Banks)
                        m_oForms.CreateForm(oContactDetails, "Banks", _
                        "Bank", Financials.Win.WinManager.GenericForm.genTabs.Introduction, _
                         Financials.Win.WinManager.GenericForm.genTabs.Advanced, "NO GUID", DuplicateFormTypes.ftContact_Details)
                    End If
                End If
            End If
        End If
    End Sub

    '---------------------------------------------------------------

    '    EVENT   DeleteExistingContact
    '---------------------------------------------------------------
    Protected Sub DeleteExistingContact()
        ' Acts only when this control's parent form is the active generic form, because every list
        ' receives the delete event. A bank with a non-zero BalNow, or a customer or supplier
        ' whose LastInvoiceDate differs from #1/1/1899#, is refused. Otherwise, after
        ' confirmation, the master list entry with the same Code is deleted and removed.
        Dim oBusinessObject As Object
        Dim oCustomer As New cCustomer(m_ConnectionString)
        Dim oSupplier As New cSupplier(m_ConnectionString)
        Dim oBank As cBank
        oBank = New cBank(m_ConnectionString)
        Dim bHasActivity As Boolean
        Dim oDeletedObject As Object

        '-- Set the business object to be deleted
        If Not m_oForms Is Nothing Then
            If m_oForms.ActiveGenericForm Is Me.ParentForm Then
                ' Selected rows take priority over the active row, as set out in
                ' GetSelectedContacts.
                oBusinessObject = GetSelectedContacts()

                If Not oBusinessObject Is Nothing Then
                    '-- A bank with a balance has activity
                    If oBusinessObject.GetType Is oBank.GetType Then
                        If oBusinessObject.BalNow <> 0 Then bHasActivity = True
                    End If

                    '-- A customer or supplier that has been invoiced has activity
                    If oBusinessObject.GetType Is oCustomer.GetType Or oBusinessObject.GetType Is oSupplier.GetType Then
                        If oBusinessObject.LastInvoiceDate <> #1/1/1899# Then bHasActivity = True
                    End If

                    If bHasActivity Then
                        MsgBox("Cannot delete contact with activity.", MsgBoxStyle.Exclamation, "Contact with Activity")
                    Else
                        If Not oBusinessObject Is Nothing Then
                            '-- Message box to double check with the user that this is indeed what they want to do 
                            If MsgBox("Are you sure you want to permanently delete this contact?", MsgBoxStyle.YesNo Or MsgBoxStyle.Critical, "Delete?") = MsgBoxResult.Yes Then

                                '-- Is it a customer if it is remove from both the accountsobject list and the cusobject list control
                                If oBusinessObject.GetType Is oCustomer.GetType Then
                                    oCustomer = CType(oBusinessObject, cCustomer)
                                    ' Delete is called on the master list's entry for this Code,
                                    ' which may be a different instance from the resolved object.
                                    ' The entry is then looked up again for its index before
                                    ' RemoveAt.
                                    m_AppEngine.CustomerMasterList.Item(oBusinessObject.Code).Delete()
                                    Dim mIndex As Int32 = m_AppEngine.CustomerMasterList.IndexOf(m_AppEngine.CustomerMasterList.Item(oBusinessObject.Code))
                                    m_AppEngine.CustomerMasterList.RemoveAt(mIndex)
                                    oDeletedObject = oCustomer
                                End If

                                If oBusinessObject.GetType Is oSupplier.GetType Then
                                    oSupplier = CType(oBusinessObject, cSupplier)
                                    m_AppEngine.SupplierMasterList.Item(oBusinessObject.Code).Delete()
                                    Dim mIndex As Int32 = m_AppEngine.SupplierMasterList.IndexOf(m_AppEngine.SupplierMasterList.Item(oBusinessObject.Code))
                                    m_AppEngine.SupplierMasterList.RemoveAt(mIndex)
                                    oDeletedObject = oSupplier
                                End If

                                If oBusinessObject.GetType Is oBank.GetType Then
                                    oBank = CType(oBusinessObject, cBank)
                                    m_AppEngine.BankMasterList.Item(oBusinessObject.Code).Delete()
                                    Dim mIndex As Int32 = m_AppEngine.BankMasterList.IndexOf(m_AppEngine.BankMasterList.Item(oBusinessObject.Code))
                                    m_AppEngine.BankMasterList.RemoveAt(mIndex)
                                    oDeletedObject = oBank
                                End If

                                '-- fire the contact saved event to update the screen  (will get cought by respective save routines)   
                                If oBusinessObject.GetType Is oCustomer.GetType Or oBusinessObject.GetType Is oSupplier.GetType Or oBusinessObject.GetType Is oBank.GetType Then
                                    ' The resolved object is announced as saved.
                                    ' ConfigureContactGrid, attached after this handler on the
                                    ' delete event, also rebinds the grid.
                                    m_Events.FireSaveContact(oDeletedObject)
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    '---------------------------------------------------------------

    '    EVENT   ViewExistingContact
    '---------------------------------------------------------------
    Protected Sub ViewExistingContact()
        ' Gated on the active generic form like the other hub handlers. A company opens in
        ' CompanyDetails straight away; a customer, supplier or bank opens a contact form only
        ' when OpenForm finds none for its ContactID.
        Dim oGroups As ExplorerGroups
        Dim mCustomer As New cCustomer(m_ConnectionString)
        Dim oContactDetails As pContactDetails
        Dim mSupplier As New cSupplier(m_ConnectionString)
        Dim mBank As New cBank(m_ConnectionString)
        Dim mCompany As New cCompany(m_ConnectionString)

        oGroups = New ExplorerGroups

        '-- Create a form
        If m_oForms Is Nothing Then
            m_oForms = New Financials.Win.WinManager.finWindowsManager(m_MDIPArent)
        End If

        If Not m_oForms Is Nothing Then
            If m_oForms.ActiveGenericForm Is Me.ParentForm Then

                Dim mObject As Object = GetSelectedContacts()

                If mObject IsNot Nothing AndAlso mObject.GetType Is mCompany.GetType Then
                    Dim oCompanyDetails As New CompanyDetails

                    oCompanyDetails.AppEngine = m_AppEngine
                    oCompanyDetails.BusinessObject = mObject

                    m_Events.FireGoToGroup(oGroups.Companies)
                    m_oForms.CreateForm(oCompanyDetails, _
                    "Companies", _
                    "Edit Company: " & mObject.Name, _
                    Financials.Win.WinManager.GenericForm.genTabs.Introduction, Financials.Win.WinManager.GenericForm.genTabs.Advanced, mObject.ContactID, DuplicateFormTypes.ftContact_Details)
                Else

                    If mObject IsNot Nothing Then
                        If m_oForms.OpenForm(CStr(mObject.ContactID), "", DuplicateFormTypes.ftContact_Details) = False Then
                            oContactDetails = New pContactDetails()
                            oContactDetails.WindowsManager = m_oForms
                            oContactDetails.AppEngine = m_AppEngine

                            oContactDetails.BusinessObject = mObject

                            If mObject.GetType Is mCustomer.GetType Then
                                '-- Fire the event to update the explorer bar
                                m_Events.FireGoToGroup(oGroups.Customers)
                                m_oForms.CreateForm(oContactDetails, _
                                "Customers", _
                                "Customer: " & mObject.Name, _
                                Financials.Win.WinManager.GenericForm.genTabs.Introduction, _
                                Financials.Win.WinManager.GenericForm.genTabs.Advanced, mObject.ContactID, DuplicateFormTypes.ftContact_Details)
                            End If

                            If mObject.GetType Is mSupplier.GetType Then
                                '-- Fire the event to update the explorer bar

                                m_Events.FireGoToGroup(oGroups.Suppliers)
                                m_oForms.CreateForm(oContactDetails, "Suppliers", _
                                "Supplier: " & mObject.Name, _
                                Financials.Win.WinManager.GenericForm.genTabs.Introduction, _
                                Financials.Win.WinManager.GenericForm.genTabs.Advanced, mObject.ContactID, DuplicateFormTypes.ftContact_Details)
                            End If

                            If mObject.GetType Is mBank.GetType Then
                                '-- Fire the event to update the explorer bar
                                m_Events.FireGoToGroup(oGroups.Banks)
                                m_oForms.CreateForm(oContactDetails, _
                                "Banks", _
                                "Bank: " & mObject.Name, _
                                Financials.Win.WinManager.GenericForm.genTabs.Introduction, _
                                Financials.Win.WinManager.GenericForm.genTabs.Advanced, mObject.ContactID, DuplicateFormTypes.ftContact_Details)
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub
    '---------------------------------------------------------------

    '    EVENT   EditCompany
    '---------------------------------------------------------------
    Protected Sub EditCompany()
        '-- Create a form

        Dim oGroups As ExplorerGroups
        ' Opens whatever GetSelectedContacts returns in the company editor without checking its
        ' type. The late-bound Name and ContactID must therefore exist on the returned object.
        Dim oCompanyDetails As New CompanyDetails
        oGroups = New ExplorerGroups

        If Not m_oForms Is Nothing Then
            If m_oForms.ActiveGenericForm Is Me.ParentForm Then
                Dim mCompany As Object = GetSelectedContacts()

                If m_oForms Is Nothing Then
                    m_oForms = New Financials.Win.WinManager.finWindowsManager(m_MDIPArent)
                End If
                oCompanyDetails.AppEngine = m_AppEngine
                oCompanyDetails.BusinessObject = mCompany

                m_Events.FireGoToGroup(oGroups.Companies)
                m_oForms.CreateForm(oCompanyDetails, "Companies", _
                "Edit Company: " & mCompany.Name, _
                Financials.Win.WinManager.GenericForm.genTabs.Introduction, Financials.Win.WinManager.GenericForm.genTabs.Advanced, mCompany.ContactID, DuplicateFormTypes.ftContact_Details)
            End If

        End If

    End Sub
#End Region

#Region "Grid"

    Friend WithEvents ugrdContactList As New Infragistics.Win.UltraWinGrid.UltraGrid

    ''' <summary>
    ''' Chooses the data source: BusinessObjectList, repopulated, when set; otherwise the master
    ''' list matching the exact type of BusinessObject. It then binds, forces InitializeRow for
    ''' every row and, in overview mode, trims the list to ten rows.
    ''' </summary>
    Public Sub ConfigureContactGrid()

        '---- Set the datasource for the grid depending on the BO passed in
        Dim mCustomer As New cCustomer(m_ConnectionString)
        Dim mSupplier As New cSupplier(m_ConnectionString)
        Dim mBank As New cBank(m_ConnectionString)

        If Not m_BObjectList Is Nothing Then
            m_BObjectList.Clear()
            ' Clear followed by Populate reloads from the database on each call, so the grid shows
            ' current records after saves and deletes.
            m_BObjectList.Populate(AppEngine.ConnectionBroker)
            m_GridDataSource = m_BObjectList
        Else

            ' Without a list, BusinessObject must be set, because its type is read here. A type
            ' other than the three leaves the previous data source in place.
            If m_BObject.GetType Is mCustomer.GetType Then
                m_GridDataSource = m_AppEngine.CustomerMasterList
            End If

            If m_BObject.GetType Is mSupplier.GetType Then
                m_GridDataSource = m_AppEngine.SupplierMasterList
            End If

            If m_BObject.GetType Is mBank.GetType Then
                m_GridDataSource = m_AppEngine.BankMasterList
            End If

        End If


        '-- Set the datasource of the grid to the populated objects
        grdContactList.DataSource = m_GridDataSource

        grdContactList.Dock = DockStyle.Fill
        ' Fires InitializeRow for every row so that the computed Overdue cell is refreshed after a
        ' rebind.
        grdContactList.Rows.Refresh(Infragistics.Win.UltraWinGrid.RefreshRow.FireInitializeRow)

        '-- Sort out the grid if we are on the overview screen

        If m_ForOverviewScreen Then FilterRows()

    End Sub

    Private Sub grdContactList_InitializeRow(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeRowEventArgs) Handles grdContactList.InitializeRow
        If Me.m_ForOverviewScreen Then
            ' Overdue is the sum of the three older balance buckets. For example BalM1 100, BalM2
            ' 50 and BalM3 25 give 175. It runs only in overview mode, where InitializeLayout adds
            ' the Overdue column.
            e.Row.Cells("Overdue").Value = e.Row.Cells("BalM1").Value + e.Row.Cells("BalM2").Value + e.Row.Cells("BalM3").Value
        End If
    End Sub

    ''' <summary>
    ''' Shapes the columns. All columns start read-only; contact lists show eight contact columns.
    ''' Customer, supplier and bank objects then get the overview, report or normal layout, and
    ''' common widths and formats follow. The work is skipped once m_GridInitialised is True.
    ''' </summary>
    Private Sub grdContactList_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles grdContactList.InitializeLayout

        Dim columnCntr As Int32
        Dim iColCount As Integer
        Dim mCustomer As New cCustomer(m_ConnectionString)
        Dim mSupplier As New cSupplier(m_ConnectionString)
        Dim mBank As New cBank(m_ConnectionString)

        '-- Check if we have already configured the grid
        If Not Me.m_GridInitialised Then

            '-- Loop the columns of the grid and set the activation property
            iColCount = e.Layout.Bands(0).Columns.Count
            For columnCntr = 0 To iColCount - 1
                e.Layout.Bands(0).Columns(columnCntr).CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit
            Next
            Try

                ' For a general contact list only the listed contact fields stay visible, ordered
                ' Code, Name, Primary Contact, Email, Telephone, Fax, Web, Type.
                If Not Me.m_BObjectList Is Nothing Then
                    With e.Layout.Bands(0)
                        .Columns.Insert(.Columns.Count, "Overdue")
                        .Columns("Overdue").DataType = GetType(Double)

                        iColCount = .Columns.Count
                        For columnCntr = 0 To iColCount - 1
                            Select Case UCase(.Columns(columnCntr).Key)
                                Case "CODE", "CONTACTTYPE", "EMAIL", "FAX", "NAME", "PRIMARYCONTACT", "TELEPHONE", "WEB"
                                    .Columns(columnCntr).Hidden = False
                                Case Else
                                    .Columns(columnCntr).Hidden = True
                            End Select
                        Next

                        '-- Set the column display for the primary contacts
                        .Columns("Code").Header.VisiblePosition = 0
                        .Columns("Name").Header.VisiblePosition = 1
                        .Columns("PrimaryContact").Header.VisiblePosition = 2
                        .Columns("Email").Header.VisiblePosition = 3
                        .Columns("Telephone").Header.VisiblePosition = 4
                        .Columns("Fax").Header.VisiblePosition = 5
                        .Columns("Web").Header.VisiblePosition = 6
                        .Columns("ContactType").Header.VisiblePosition = 7
                        .Columns("PrimaryContact").Header.Caption = "Primary Contact"
                        .Columns("ContactType").Header.Caption = "Type"
                    End With

                End If
            Catch ex As Exception
                ' Errors while shaping the contact list are written to the console and layout
                ' continues with the type-specific steps below.
                Console.WriteLine(ex.Message)
            End Try


            ' Only these three types mark the grid as initialised. BusinessObject must be set here
            ' even when the grid is bound to BusinessObjectList.
            If m_BObject.GetType Is mCustomer.GetType Or m_BObject.GetType Is mSupplier.GetType Or m_BObject.GetType Is mBank.GetType Then
                Me.m_GridInitialised = True
                If m_ForOverviewScreen Then
                    With e.Layout.Bands(0)
                        .Columns.Insert(.Columns.Count, "Overdue")
                        .Columns("Overdue").DataType = GetType(Double)

                        iColCount = .Columns.Count
                        For columnCntr = 0 To iColCount - 1
                            Select Case UCase(.Columns(columnCntr).Key)
                                ' The overview keeps five visible columns: code, name, credit
                                ' limit, current balance and the computed overdue total.
                                Case "CODE", "NAME", "BALNOW", "CREDITLIMIT", "OVERDUE"
                                    .Columns(columnCntr).Hidden = False
                                Case Else
                                    .Columns(columnCntr).Hidden = True
                            End Select
                        Next

                        '-- Set the column display for the primary contacts
                        .Columns("Code").Header.VisiblePosition = 0
                        .Columns("Name").Header.VisiblePosition = 1
                        .Columns("CreditLimit").Header.VisiblePosition = 2
                        .Columns("BalNow").Header.VisiblePosition = 3
                        .Columns("Overdue").Header.VisiblePosition = 4
                        ' Two decimals, so 1234.5 shows as 1234.50.
                        .Columns("Overdue").Format = "0.00"

                        .Columns("CreditLimit").Header.Caption = "Credit Limit"
                        .Columns("CreditLimit").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right

                        .Columns("BalNow").Header.Caption = "Current Balance"
                        .Columns("BalNow").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right

                    End With
                    e.Layout.Bands(0).Columns("Overdue").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
                    grdContactList.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False
                Else
                    If reportUse Then
                        With e.Layout.Bands(0)
                            iColCount = .Columns.Count
                            For columnCntr = 0 To iColCount - 1
                                Select Case UCase(.Columns(columnCntr).Key)
                                    Case "CODE", "NAME", "BALNOW", "SELECTED", "CONTACTTYPE"
                                        .Columns(columnCntr).Hidden = False
                                    Case Else
                                        .Columns(columnCntr).Hidden = True
                                End Select
                            Next

                        End With

                        ' The checkbox column is inserted only once per control, guarded by
                        ' columnAdded, because InitializeLayout can run again when the grid is
                        ' rebound.
                        If Not columnAdded Then
                            With Me.grdContactList.DisplayLayout.Bands(0)
                                '+++ Fake column being added for checking purposes
                                .Columns.Insert(.Columns.Count, "Selected")
                                .Columns("Selected").DataType = GetType(Boolean)
                                columnAdded = True

                            End With
                        End If

                        grdContactList.DisplayLayout.AutoFitColumns = True
                        ' This is the only editable column, since every column was set to NoEdit
                        ' at the start.
                        grdContactList.DisplayLayout.Bands(0).Columns("Selected").CellActivation = Infragistics.Win.UltraWinGrid.Activation.AllowEdit
                    Else
                        'Customers and suppliers have links to invoices.
                        'A balance is therefore meaningful.
                        iColCount = e.Layout.Bands(0).Columns.Count
                        e.Layout.Bands(0).Columns("ToYTD").Hidden = True
                        e.Layout.Bands(0).Columns("PSDisc").Hidden = True
                        e.Layout.Bands(0).Columns("Cat2").Hidden = True
                        e.Layout.Bands(0).Columns("LastInvoiceDate").Hidden = True
                        e.Layout.Bands(0).Columns("BalTM").Hidden = True
                        e.Layout.Bands(0).Columns("Unallocated").Hidden = True
                        e.Layout.Bands(0).Columns("ReportingCurrencyCode").Hidden = True
                        e.Layout.Bands(0).Columns("ToLY").Hidden = True
                        e.Layout.Bands(0).Columns("EECCode").Hidden = True
                        e.Layout.Bands(0).Columns("IsCustomer").Hidden = True
                        e.Layout.Bands(0).Columns("IsSupplier").Hidden = True
                        e.Layout.Bands(0).Columns("IsBank").Hidden = True
                        ' Credit limit and current balance stay visible only for customers and
                        ' suppliers, so a bank list hides them.
                        If Not m_BObject.GetType Is mCustomer.GetType And Not m_BObject.GetType Is mSupplier.GetType Then
                            e.Layout.Bands(0).Columns("CreditLimit").Hidden = True
                        End If
                        e.Layout.Bands(0).Columns("CurrCode").Hidden = True
                        e.Layout.Bands(0).Columns("BalM1").Hidden = True
                        e.Layout.Bands(0).Columns("BalM2").Hidden = True
                        e.Layout.Bands(0).Columns("BalM3").Hidden = True
                        e.Layout.Bands(0).Columns("ToEE").Hidden = True
                        If Not m_BObject.GetType Is mCustomer.GetType And Not m_BObject.GetType Is mSupplier.GetType Then
                            e.Layout.Bands(0).Columns("BalNow").Hidden = True
                        End If
                        e.Layout.Bands(0).Columns("Cat1").Hidden = True
                        e.Layout.Bands(0).Columns("ToTM").Hidden = True
                        e.Layout.Bands(0).Columns("ToAT").Hidden = True
                        e.Layout.Bands(0).Columns("NominalAccount").Hidden = True

                        ' OutlookGroupBy adds the group-by area, so users can group rows by
                        ' dragging a column header.
                        e.Layout.ViewStyleBand = Infragistics.Win.UltraWinGrid.ViewStyleBand.OutlookGroupBy
                        e.Layout.Bands(0).Columns("Code").AllowRowFiltering = Infragistics.Win.DefaultableBoolean.True
                        e.Layout.Bands(0).Columns("Web").Hidden = True
                        e.Layout.Bands(0).Columns("VATCode").Hidden = True

                        e.Layout.Bands(0).Columns("CreditLimit").Header.Caption = "Credit Limit"
                        e.Layout.Bands(0).Columns("CreditLimit").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
                    End If
                    e.Layout.Bands(0).Columns("BalNow").Header.Caption = "Current Balance"
                    e.Layout.Bands(0).Columns("BalNow").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right

                    If Not Me.m_BObjectList Is Nothing Then
                        With e.Layout.Bands(0)
                            iColCount = .Columns.Count
                            For columnCntr = 0 To iColCount - 1
                                Select Case UCase(.Columns(columnCntr).Key)
                                    Case "ISCUSTOMER", "ISSUPPLIER", "ISBANK"
                                        .Columns(columnCntr).Hidden = True
                                    Case Else

                                End Select
                            Next
                        End With
                    End If

                    ' Bank lists are ordered by contact details; customer and supplier lists show
                    ' the balance third, then either the report checkbox or the credit limit and
                    ' contact details.
                    If Not m_BObject.GetType Is mCustomer.GetType And Not m_BObject.GetType Is mSupplier.GetType Then
                        e.Layout.Bands(0).Columns("Code").Header.VisiblePosition = 0
                        e.Layout.Bands(0).Columns("Name").Header.VisiblePosition = 1
                        e.Layout.Bands(0).Columns("PrimaryContact").Header.VisiblePosition = 2
                        e.Layout.Bands(0).Columns("PrimaryContact").Header.Caption = "Primary Contact"
                        e.Layout.Bands(0).Columns("Telephone").Header.VisiblePosition = 3
                        e.Layout.Bands(0).Columns("Fax").Header.VisiblePosition = 4
                        e.Layout.Bands(0).Columns("Email").Header.VisiblePosition = 5
                        e.Layout.Bands(0).Columns("ContactType").Header.Caption = "Contact Type"
                        e.Layout.Bands(0).Columns("ContactType").Width = 50

                    Else

                        e.Layout.Bands(0).Columns("ContactType").Hidden = True
                        e.Layout.Bands(0).Columns("Code").Header.VisiblePosition = 0
                        e.Layout.Bands(0).Columns("Name").Header.VisiblePosition = 1

                        e.Layout.Bands(0).Columns("BalNow").Header.VisiblePosition = 2
                        If reportUse Then
                            e.Layout.Bands(0).Columns("Selected").Header.VisiblePosition = 3
                        Else
                            e.Layout.Bands(0).Columns("CreditLimit").Header.VisiblePosition = 3
                            e.Layout.Bands(0).Columns("PrimaryContact").Header.VisiblePosition = 4
                            e.Layout.Bands(0).Columns("PrimaryContact").Header.Caption = "Primary Contact"
                            e.Layout.Bands(0).Columns("Telephone").Header.VisiblePosition = 5
                            e.Layout.Bands(0).Columns("Fax").Header.VisiblePosition = 6
                            e.Layout.Bands(0).Columns("Email").Header.VisiblePosition = 7
                        End If

                    End If

                End If
            End If
            ' These columns must exist in every list this grid is bound to, because they are set
            ' whatever the object type.
            e.Layout.Bands(0).Columns("Code").Header.Caption = "A/c Code"
            e.Layout.Bands(0).Columns("Code").Width = 50
            e.Layout.Bands(0).Columns("Name").Width = 100
            e.Layout.Bands(0).Columns("PrimaryContact").Width = 100
            e.Layout.Bands(0).Columns("Telephone").Width = 75
            e.Layout.Bands(0).Columns("Fax").Width = 75
            e.Layout.Bands(0).Columns("Email").Width = 75

            grdContactList.DisplayLayout.Override.CellAppearance.BorderColor = System.Drawing.SystemColors.ControlLight
            grdContactList.DisplayLayout.Override.RowAppearance.BorderColor = System.Drawing.SystemColors.ControlLight
            grdContactList.DisplayLayout.Appearance.BackColor = System.Drawing.SystemColors.Window
            e.Layout.Bands(0).RowLayoutLabelPosition = Infragistics.Win.UltraWinGrid.LabelPosition.Top
            e.Layout.Override.HeaderAppearance.TextHAlign = Infragistics.Win.HAlign.Left
            With e.Layout.Override

                If m_BObject.GetType Is mCustomer.GetType Or m_BObject.GetType Is mSupplier.GetType Or m_BObject.GetType Is mBank.GetType Then

                    ' Two decimals for balance and credit limit on the three contact types.
                    grdContactList.DisplayLayout.Bands(0).Columns("BalNow").Format = "0.00"
                    grdContactList.DisplayLayout.Bands(0).Columns("CreditLimit").Format = "0.00"
                End If

            End With
            grdContactList.DisplayLayout.AutoFitColumns = True
            e.Layout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False
            ' In report mode the cell click action stays at Default, so the Selected checkbox can
            ' be ticked.
            If Not reportUse Then e.Layout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect

        End If
    End Sub


    ''' <summary>
    ''' Overview mode shows only the first ten rows and makes the first row active. Index is the
    ''' position in the sorted rows, so the ten rows with the highest BalNow stay visible; an
    ''' 11-row list hides exactly one row. HeaderClickAction Select makes a
    ''' header click select the column, so clicking a header does not resort the grid.
    ''' </summary>
    Private Sub FilterRows()
        ' Marking BalNow as sorted descending puts the largest balances first before rows are
        ' hidden by index.
        Me.grdContactList.DisplayLayout.Bands(0).Columns("BalNow").SortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.Descending
        Me.grdContactList.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.Select

        '-- Loop throught the rows and filter out al but the first 10
        Dim mGridRow As Infragistics.Win.UltraWinGrid.UltraGridRow
        For Each mGridRow In Me.grdContactList.Rows
            If mGridRow.Index > 9 Then
                mGridRow.Hidden = True
            Else
                mGridRow.Hidden = False
            End If
        Next
        ' The first row in display order becomes active, so commands that fall back to the active
        ' row act on the largest balance.
        Me.grdContactList.ActiveRow = Me.grdContactList.GetRow(Infragistics.Win.UltraWinGrid.ChildRow.First)


    End Sub

    ''' <summary>
    ''' Opens the chosen contact in its details form. The caption is prefixed Edit Customer, Edit
    ''' Supplier, Edit Bank or Edit Company according to the exact type. A new tab is created only
    ''' when OpenForm finds none for the ContactID. Unlike the hub handlers, this does not check
    ''' which form is active.
    ''' </summary>
    Private Sub grdContactList_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdContactList.DoubleClick

        '-- If we are just selecting invoices for a report or a statement, or on the overview screen, then do nothing
        If Report Or m_ForOverviewScreen Then Exit Sub

        Dim oGroups As ExplorerGroups
        Dim mCustomer As New cCustomer(m_ConnectionString)
        Dim oContactDetails As pContactDetails
        Dim mSupplier As New cSupplier(m_ConnectionString)
        Dim mBank As New cBank(m_ConnectionString)

        oGroups = New ExplorerGroups

        Dim mObject As Object = GetSelectedContacts()

        '-- Create a form
        oContactDetails = New pContactDetails()

        If m_oForms Is Nothing Then
            m_oForms = New Financials.Win.WinManager.finWindowsManager(Me.ParentForm.MdiParent)
        End If

        oContactDetails.WindowsManager = m_oForms
        oContactDetails.AppEngine = m_AppEngine

        oContactDetails.BusinessObject = mObject

        If mObject IsNot Nothing Then
            If m_oForms.OpenForm(CStr(mObject.ContactID), "", DuplicateFormTypes.ftContact_Details) = False Then

                If mObject.GetType Is mCustomer.GetType Then
                    '-- Fire the event to update the explorer bar
                    m_Events.FireGoToGroup(oGroups.Customers)
                    m_oForms.CreateForm(oContactDetails, "Customers", _
                    "Edit Customer: " & mObject.Name, Financials.Win.WinManager.GenericForm.genTabs.Introduction, _
                    Financials.Win.WinManager.GenericForm.genTabs.Advanced, mObject.ContactID, DuplicateFormTypes.ftContact_Details)
                End If

                If mObject.GetType Is mSupplier.GetType Then
                    '-- Fire the event to update the explorer bar

                    m_Events.FireGoToGroup(oGroups.Suppliers)
                    m_oForms.CreateForm(oContactDetails, "Suppliers", _
                    "Edit Supplier: " & mObject.Name, Financials.Win.WinManager.GenericForm.genTabs.Introduction, _
                    Financials.Win.WinManager.GenericForm.genTabs.Advanced, mObject.ContactID, DuplicateFormTypes.ftContact_Details)
                End If

                If mObject.GetType Is mBank.GetType Then
                    '-- Fire the event to update the explorer bar
                    m_Events.FireGoToGroup(oGroups.Banks)
                    m_oForms.CreateForm(oContactDetails, _
                    "Banks", _
                    "Edit Bank: " & mObject.Name, _
                    Financials.Win.WinManager.GenericForm.genTabs.Introduction, _
                    Financials.Win.WinManager.GenericForm.genTabs.Advanced, mObject.ContactID, DuplicateFormTypes.ftContact_Details)
                End If
                Dim mCompany As New cCompany(m_ConnectionString)
                Dim oCompanyDetails As New CompanyDetails

                If mObject.GetType Is mCompany.GetType Then
                    oCompanyDetails.AppEngine = m_AppEngine
                    oCompanyDetails.BusinessObject = mObject

                    m_Events.FireGoToGroup(oGroups.Companies)
                    m_oForms.CreateForm(oCompanyDetails, _
                    "Companies", _
                    "Edit Company: " & mObject.Name, _
                    Financials.Win.WinManager.GenericForm.genTabs.Introduction, _
                    Financials.Win.WinManager.GenericForm.genTabs.Advanced, mObject.ContactID, DuplicateFormTypes.ftContact_Details)
                End If

            End If

        End If


    End Sub


    Private Sub EnableAllContextMenuItems()

        cmenuAddNew.Enabled = True
        cmenuDelete.Enabled = True
        cmenuViewModify.Enabled = True

    End Sub

    Private Sub NullifyAllContextObjects()

    End Sub
#End Region


    ''' <summary>
    ''' A hidden toolbar manager used only to host the right-click popup menu. Its tools are rebuilt
    ''' on every right-click.
    ''' </summary>
    Private WithEvents uToolbarManager As New Infragistics.Win.UltraWinToolbars.UltraToolbarsManager
    Private WithEvents uToolbar As New Infragistics.Win.UltraWinToolbars.UltraToolbar("uToolbar")
    Private WithEvents uContextMenu As New Infragistics.Win.UltraWinToolbars.PopupMenuTool("uContextMenu")

    ''' <summary>
    ''' Right-click first makes the row under the mouse active and stores its resolved business
    ''' object in m_BObject. It then fills the popup with the customer, supplier or bank tools for
    ''' that type. Report mode disables the menu entirely.
    ''' </summary>
    Private Sub grdContactList_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles grdContactList.MouseDown

        '-- If we are just selecting invoices for a report or a statement then do nothing
        If reportUse Then Exit Sub

        Dim mp As Point = New Point()
        Dim mp2 As Point = New Point(e.X, e.Y)

        Dim mCustomer As New cCustomer(m_ConnectionString)
        Dim mSupplier As New cSupplier(m_ConnectionString)
        Dim mBank As New cBank(m_ConnectionString)

        Dim mCustList As New cCustomerList
        Dim mSuppList As New cSupplierList
        Dim mBankList As New cBankList
        Dim bIsCompany As Boolean

        Select Case e.Button
            Case System.Windows.Forms.MouseButtons.Left
                'Left button was pressed.

            Case System.Windows.Forms.MouseButtons.Middle
                'Middle button was pressed.

            Case System.Windows.Forms.MouseButtons.Right

                ' Clearing every tool and toolbar first stops tools from earlier right-clicks from
                ' piling up or clashing by key.
                uContextMenu.Tools.Clear()
                uToolbar.Tools.Clear()
                uToolbarManager.Tools.Clear()
                uToolbarManager.Toolbars.Clear()


                ' AddToolbar returns a new toolbar that replaces the field, reusing the old key.
                uToolbar = uToolbarManager.Toolbars.AddToolbar(uToolbar.Key)

                uToolbarManager.DockWithinContainer = Me

                'Hide the toolbar.
                uToolbarManager.Visible = False

                'Set the style of the Context menu.
                uContextMenu.SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText
                uContextMenu.Settings.PopupStyle = Infragistics.Win.UltraWinToolbars.PopupStyle.Menu
                uContextMenu.Settings.IsSideStripVisible = Infragistics.Win.DefaultableBoolean.False

                'Add the Context Menu tool.
                uToolbarManager.Tools.Add(uContextMenu)

                'Add the Context Menu tool to the Toolbar.
                uToolbar.Tools.AddTool(uContextMenu.Key)

                '-- Get the mouse location
                Dim mContact As New cContact(m_ConnectionString)

                mp = New System.Drawing.Point()
                mp.X = e.X
                mp.Y = e.Y

                'Find the row under the mouse
                Dim uie As Infragistics.Win.UIElement
                ' Hit-tests the click point to find the grid element, and from it the row it
                ' belongs to, if any.
                uie = grdContactList.DisplayLayout.UIElement.ElementFromPoint(mp)

                Dim oRow As Infragistics.Win.UltraWinGrid.UltraGridRow
                oRow = CType(uie.GetContext(GetType(Infragistics.Win.UltraWinGrid.UltraGridRow)), Infragistics.Win.UltraWinGrid.UltraGridRow)

                If Not oRow Is Nothing Then
                    ' Making the clicked row active means later commands that fall back to the
                    ' active row act on it.
                    Me.grdContactList.ActiveRow = oRow

                    '-- Get the business objects 
                    If oRow.ListObject IsNot Nothing Then

                        ' Same resolution as GetSelectedContacts: customer, then supplier, then
                        ' bank, each overwriting the previous. The current company's ContactID
                        ' marks the click as a company.
                        If oRow.ListObject.GetType Is mContact.GetType Then
                            mContact = CType(oRow.ListObject, cContact)
                            Dim iContactID As Integer = mContact.ContactID
                            If iContactID <> m_AppEngine.CurrentCompany.ContactID Then
                                mCustList.Populate(m_ConnectionString, iContactID)
                                If mCustList.Count > 0 Then m_BObject = mCustList.Item(0)
                                mSuppList.Populate(m_ConnectionString, iContactID)
                                If mSuppList.Count > 0 Then m_BObject = mSuppList.Item(0)
                                mBankList.Populate(m_ConnectionString, iContactID)
                                If mBankList.Count > 0 Then m_BObject = mBankList.Item(0)
                            Else
                                bIsCompany = True
                                m_BObject = m_AppEngine.CurrentCompany
                            End If

                        End If
                        If oRow.ListObject.GetType Is mCustomer.GetType Then
                            mCustomer = CType(oRow.ListObject, cCustomer)
                            m_BObject = mCustomer
                        End If
                        If oRow.ListObject.GetType Is mSupplier.GetType Then
                            mSupplier = CType(oRow.ListObject, cSupplier)
                            m_BObject = mSupplier
                        End If
                        If oRow.ListObject.GetType Is mBank.GetType Then
                            mBank = CType(oRow.ListObject, cBank)
                            m_BObject = mBank
                        End If
                    End If
                End If

                '--
                Dim oButton As Infragistics.Win.UltraWinToolbars.ButtonTool


                Dim oTools As Financials.Win.Tools.Tools
                oTools = New Financials.Win.Tools.Tools(m_AppEngine)



                '-- Load the specific tools relevant for this screen
                Dim oToolCollection As Collection
                oToolCollection = New Collection
                ' A company click leaves the collection empty, so the popup shows no tools.
                If bIsCompany Then

                Else
                    ' When the click misses every row, m_BObject keeps its earlier value, so the
                    ' menu offers that type's tools.
                    Select Case m_BObject.GetType.ToString()
                        Case mCustomer.GetType().ToString()
                            oToolCollection = oTools.CreateCustomerButtons(False, True)
                        Case mSupplier.GetType().ToString()
                            oToolCollection = oTools.CreateSupplierButtons(False, True)
                        Case mBank.GetType().ToString()
                            oToolCollection = oTools.CreateBankButtons(False, True)
                        Case Else

                    End Select
                End If

                '-- Create the popup menu False, True = File, Edit, Tools
                For Each oButton In oToolCollection
                    ' Entries that are Nothing are skipped. Each tool must be registered on the
                    ' manager before its key can be added to the popup.
                    If Not oButton Is Nothing Then
                        uToolbarManager.Tools.Add(oButton)
                        uContextMenu.Tools.AddTool(oButton.Key)
                    End If
                Next

                uContextMenu.ShowPopup()


            Case System.Windows.Forms.MouseButtons.XButton2
                'Second XButton was pressed.

            Case System.Windows.Forms.MouseButtons.XButton1
                'First XButton  was pressed.
            Case System.Windows.Forms.MouseButtons.None
                'No button was pressed.
            Case Else
                'Do nothing.
        End Select

    End Sub

#Region "Reports"
    '---------------------------------------------------------------

    '    PREVIEW CONTACT LIST REPORT

    '---------------------------------------------------------------
    Private Sub PreviewContactListReport()

        ' Opens a preview tab for the customer or supplier list report, fed with a data set taken
        ' from this grid. Only those two list types set a report type and a title.
        Dim mReport As BRAROZO.SME.Reports.UI.Win.ReportViewer
        Dim sReportTitle As String

        If AppEngine Is Nothing = False Then

            mReport = New BRAROZO.SME.Reports.UI.Win.ReportViewer()


            If m_oForms Is Nothing Then
                m_oForms = New Financials.Win.WinManager.finWindowsManager(m_MDIPArent)
            End If

            Select Case mListType
                Case ListType.Customer
                    mReport.nReportType = BRAROZO.SME.Reports.UI.Win.ReportViewer.eReportType.CustomerListDetailed
                    sReportTitle = "Customer List Report"
                Case ListType.Supplier
                    mReport.nReportType = BRAROZO.SME.Reports.UI.Win.ReportViewer.eReportType.SupplierListDetailed
                    sReportTitle = "Supplier List Report"

            End Select

            mReport.setAppEngine = AppEngine
            mReport.Dock = DockStyle.Fill
            mReport.WindowsManager = m_oForms
            ' The report data comes from the grid control through GetDataSet rather than from the
            ' database lists.
            mReport.ReportDataSet = BRAROZO.SME.Reports.UI.Win.Tools.GetDataSet(Me.grdContactList)
            m_oForms.CreateForm(mReport, _
            "Generic", sReportTitle, _
            Financials.Win.WinManager.GenericForm.genTabs.Introduction, _
            Financials.Win.WinManager.GenericForm.genTabs.Advanced, "NO GUID", DuplicateFormTypes.ftContact_Details)

        End If

    End Sub

    ''' <summary>
    ''' Prints the customer or supplier list report straight to the printer. The report document is
    ''' opened and connected through ReportViewer first, and it is always disposed in Finally, even
    ''' if opening or printing throws.
    ''' </summary>
    Private Sub PrintContactListReport()

        'Report Document to be previewed
        Dim crReportDocument As New CrystalDecisions.CrystalReports.Engine.ReportDocument

        Dim mReport As New BRAROZO.SME.Reports.UI.Win.ReportViewer()

        If m_oForms Is Nothing Then
            m_oForms = New Financials.Win.WinManager.finWindowsManager(MDIParent)
        End If

        Select Case mListType
            Case ListType.Customer
                mReport.nReportType = BRAROZO.SME.Reports.UI.Win.ReportViewer.eReportType.CustomerListDetailed
            Case ListType.Supplier
                mReport.nReportType = BRAROZO.SME.Reports.UI.Win.ReportViewer.eReportType.SupplierListDetailed

        End Select

        mReport.setAppEngine = AppEngine
        mReport.Dock = DockStyle.Fill
        mReport.WindowsManager = m_oForms
        mReport.ReportDataSet = BRAROZO.SME.Reports.UI.Win.Tools.GetDataSet(Me.grdContactList)

        mReport.oReport = crReportDocument
        'ReportConnect will populate the report with the data retrieved when the report is open
        Try
            If mReport.OpenReport() Then
                mReport.ReportConnect()
                CrystalReportViewer.ReportSource = crReportDocument

                'PrintToPrinter( <Number of copies to print>, <collate a multicopy print>, <start page>, <end page>) 
                crReportDocument.PrintToPrinter(1, True, 0, 0)
            End If
        Finally
            crReportDocument.Dispose()
        End Try

    End Sub

    '---------------------------------------------------------------

    '    PREVIEW INVOICE LIST REPORT

    '---------------------------------------------------------------
    Private Sub PreviewInvoiceListReport()

        ' The Select sets a type per list, but the assignment right after it leaves the report
        ' type as InvoiceListDetailed for every list type.
        Dim mReport As BRAROZO.SME.Reports.UI.Win.ReportViewer

        If AppEngine Is Nothing = False Then

            mReport = New BRAROZO.SME.Reports.UI.Win.ReportViewer()

            If m_oForms Is Nothing Then
                m_oForms = New Financials.Win.WinManager.finWindowsManager(m_MDIPArent)
            End If

            'Can use this screen for all three contact types
            Select Case mListType
                Case ListType.Bank
                    mReport.nReportType = BRAROZO.SME.Reports.UI.Win.ReportViewer.eReportType.BankListDetailed
                Case ListType.Customer
                    mReport.nReportType = BRAROZO.SME.Reports.UI.Win.ReportViewer.eReportType.CustomerListDetailed
                Case ListType.Supplier
                    mReport.nReportType = BRAROZO.SME.Reports.UI.Win.ReportViewer.eReportType.SupplierListDetailed

            End Select

            mReport.nReportType = BRAROZO.SME.Reports.UI.Win.ReportViewer.eReportType.InvoiceListDetailed

            mReport.setAppEngine = AppEngine
            mReport.Dock = DockStyle.Fill
            mReport.WindowsManager = m_oForms
            mReport.ReportDataSet = BRAROZO.SME.Reports.UI.Win.Tools.GetDataSet(Me.grdContactList)

            m_oForms.CreateForm(mReport, _
            "Generic", "Invoice List Report", _
            Financials.Win.WinManager.GenericForm.genTabs.Introduction, _
            Financials.Win.WinManager.GenericForm.genTabs.Advanced, "NO GUID", DuplicateFormTypes.ftContact_Details)

        End If

    End Sub
    Friend WithEvents CrystalReportViewer As New CrystalDecisions.Windows.Forms.CrystalReportViewer
    ''' <summary>
    ''' Prints through a ReportViewer set up like the preview. The report type follows the list type
    ''' and the report is connected only when OpenReport succeeds.
    ''' </summary>
    Private Sub PrintInvoiceListReport()

        'Report Document to be previewed
        Dim crReportDocument As New CrystalDecisions.CrystalReports.Engine.ReportDocument

        Dim mReport As New BRAROZO.SME.Reports.UI.Win.ReportViewer()

        If m_oForms Is Nothing Then
            m_oForms = New Financials.Win.WinManager.finWindowsManager(MDIParent)
        End If

        Select Case mListType
            Case ListType.Bank
                mReport.nReportType = BRAROZO.SME.Reports.UI.Win.ReportViewer.eReportType.BankListDetailed
            Case ListType.Customer
                mReport.nReportType = BRAROZO.SME.Reports.UI.Win.ReportViewer.eReportType.CustomerListDetailed
            Case ListType.Supplier
                mReport.nReportType = BRAROZO.SME.Reports.UI.Win.ReportViewer.eReportType.SupplierListDetailed

        End Select


        mReport.setAppEngine = AppEngine
        mReport.Dock = DockStyle.Fill
        mReport.WindowsManager = m_oForms
        mReport.ReportDataSet = BRAROZO.SME.Reports.UI.Win.Tools.GetDataSet(Me.grdContactList)

        mReport.oReport = crReportDocument
        'ReportConnect will populate the report with the data retrieved when the report is open
        If mReport.OpenReport() Then
            mReport.ReportConnect()
            CrystalReportViewer.ReportSource = crReportDocument
        End If


        'PrintToPrinter( <Number of copies to print>, <collate a multicopy print>, <start page>, <end page>) 
        crReportDocument.PrintToPrinter(1, True, 0, 0)

    End Sub
#End Region

#Region "Windows Events"
    '---------------------------------------------------------------

    '    FORM   ACTIVATED

    '---------------------------------------------------------------
    Private Sub FormActivated(ByVal aform As System.Windows.Forms.Form)

        'Skip when used on the overview screen or the search screen
        If Not Me.m_ForOverviewScreen AndAlso Not m_ForSearchScreen Then
            Dim vGenForms As Financials.Win.WinManager.GenericForm
            ' The activated form must be a GenericForm, or CType throws.
            vGenForms = CType(aform, Financials.Win.WinManager.GenericForm)

            If Not Me.ParentForm Is Nothing Then
                If m_oForms IsNot Nothing Then
                    ' Only this control's own parent form rebuilds the toolbar on activation;
                    ' other forms being activated leave it alone.
                    If vGenForms Is Me.ParentForm Then
                        Me.LoadToolbar()
                    End If
                End If
            End If
        End If

    End Sub

    '---------------------------------------------------------------

    '---------------------------------------------------------------
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        ' The base call raises Load, so ucCustList_Load binds the grid before the visual style is
        ' applied.
        MyBase.OnLoad(e)

        BRAROZO.SME.UI.Win.ExtendedControlsVB.VisualStyles.Colors.SetGridStyle(grdContactList)

    End Sub
#End Region

    ''' <summary>
    ''' Keeps rows whose current balance is greater than the credit limit. Balance 1200 with limit
    ''' 1000 is shown; a balance equal to the limit is hidden.
    ''' </summary>
    Private Class ExceedsCreditLimitFilterCondition
        Inherits Infragistics.Win.UltraWinGrid.FilterCondition

        ''' <summary>
        ''' Serialization constructor, so the grid can rebuild this condition from a saved layout.
        ''' </summary>
        Public Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

        Public Sub New(ByVal column As Infragistics.Win.UltraWinGrid.UltraGridColumn, ByVal comparisionOperator As Infragistics.Win.UltraWinGrid.FilterComparisionOperator, ByVal compareValue As Object)
            MyBase.New(column, comparisionOperator, compareValue)
        End Sub

        Public Overrides Function MeetsCriteria(ByVal row As Infragistics.Win.UltraWinGrid.UltraGridRow) As Boolean
            ' Both cells are converted to text and parsed using the current culture, so they must
            ' hold numeric values. An empty cell makes Parse throw.
            Dim mBalance As Double = Double.Parse(row.Cells("BalNow").Value)
            Dim mCreditLimit As Double = Double.Parse(row.Cells("CreditLimit").Value)
            If mBalance > mCreditLimit Then
                Return True
            Else
                Return False
            End If
        End Function

    End Class

    ''' <summary>
    ''' Keeps rows with a positive current balance. A balance of exactly 0 is excluded, as it is by
    ''' the credit filter.
    ''' </summary>
    Private Class OutstandingFilterCondition
        Inherits Infragistics.Win.UltraWinGrid.FilterCondition

        Public Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

        Public Sub New(ByVal column As Infragistics.Win.UltraWinGrid.UltraGridColumn, ByVal comparisionOperator As Infragistics.Win.UltraWinGrid.FilterComparisionOperator, ByVal compareValue As Object)
            MyBase.New(column, comparisionOperator, compareValue)
        End Sub

        Public Overrides Function MeetsCriteria(ByVal row As Infragistics.Win.UltraWinGrid.UltraGridRow) As Boolean
            Dim mBalance As Double = Double.Parse(row.Cells("BalNow").Value)
            If mBalance > 0 Then
                Return True
            Else
                Return False
            End If
        End Function
    End Class

    ''' <summary>
    ''' Keeps rows with a negative current balance, which the dropdown labels Credit Balance.
    ''' </summary>
    Private Class CreditFilterCondition
        Inherits Infragistics.Win.UltraWinGrid.FilterCondition

        Public Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

        Public Sub New(ByVal column As Infragistics.Win.UltraWinGrid.UltraGridColumn, ByVal comparisionOperator As Infragistics.Win.UltraWinGrid.FilterComparisionOperator, ByVal compareValue As Object)
            MyBase.New(column, comparisionOperator, compareValue)
        End Sub

        Public Overrides Function MeetsCriteria(ByVal row As Infragistics.Win.UltraWinGrid.UltraGridRow) As Boolean
            Dim mBalance As Double = Double.Parse(row.Cells("BalNow").Value)
            If mBalance < 0 Then
                Return True
            Else
                Return False
            End If
        End Function
    End Class

    ''' <summary>
    ''' Keeps rows whose LastInvoiceDate differs from #1/1/1899#, the same test the delete handlers
    ''' use to refuse contacts with activity.
    ''' </summary>
    Private Class ActivityFilterCondition
        Inherits Infragistics.Win.UltraWinGrid.FilterCondition

        Public Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

        Public Sub New(ByVal column As Infragistics.Win.UltraWinGrid.UltraGridColumn, ByVal comparisionOperator As Infragistics.Win.UltraWinGrid.FilterComparisionOperator, ByVal compareValue As Object)
            MyBase.New(column, comparisionOperator, compareValue)
        End Sub

        Public Overrides Function MeetsCriteria(ByVal row As Infragistics.Win.UltraWinGrid.UltraGridRow) As Boolean
            ' The cell value is converted to text and parsed back with the current culture, so the
            ' cell must hold a readable date.
            Dim lastInvoiceDate As DateTime = DateTime.Parse(row.Cells("LastInvoiceDate").Value)


            If lastInvoiceDate <> #1/1/1899# Then
                Return True
            Else
                Return False
            End If
        End Function
    End Class

    ''' <summary>
    ''' Inverse of ActivityFilterCondition: keeps only rows whose LastInvoiceDate equals #1/1/1899#.
    ''' </summary>
    Private Class NoActivityFilterCondition
        Inherits Infragistics.Win.UltraWinGrid.FilterCondition

        Public Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

        Public Sub New(ByVal column As Infragistics.Win.UltraWinGrid.UltraGridColumn, ByVal comparisionOperator As Infragistics.Win.UltraWinGrid.FilterComparisionOperator, ByVal compareValue As Object)
            MyBase.New(column, comparisionOperator, compareValue)
        End Sub

        Public Overrides Function MeetsCriteria(ByVal row As Infragistics.Win.UltraWinGrid.UltraGridRow) As Boolean
            Dim lastInvoiceDate As DateTime = DateTime.Parse(row.Cells("LastInvoiceDate").Value)

            If lastInvoiceDate = #1/1/1899# Then
                Return True
            Else
                Return False
            End If
        End Function
    End Class

    ''' <summary>
    ''' Accepts every row, so choosing All in the dropdown shows the whole list again.
    ''' </summary>
    Private Class ResetAllFilterCondition
        Inherits Infragistics.Win.UltraWinGrid.FilterCondition

        Public Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

        Public Sub New(ByVal column As Infragistics.Win.UltraWinGrid.UltraGridColumn, ByVal comparisionOperator As Infragistics.Win.UltraWinGrid.FilterComparisionOperator, ByVal compareValue As Object)
            MyBase.New(column, comparisionOperator, compareValue)
        End Sub

        Public Overrides Function MeetsCriteria(ByVal row As Infragistics.Win.UltraWinGrid.UltraGridRow) As Boolean
            Return True
        End Function
    End Class
End Class
