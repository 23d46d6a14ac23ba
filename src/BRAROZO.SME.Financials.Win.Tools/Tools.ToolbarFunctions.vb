' Builds the sets of Infragistics toolbar buttons for each area of the financials UI, and provides
' small helpers that enable, disable or swap buttons on an existing UltraToolbar. Each Create
' method works out which buttons to show from its Boolean or string arguments and, in most cases,
' from the CurrentMode of AppEngine.CurrentCompany cast to cContact. It passes each chosen button
' field to AddButtonToSuperCollection with a key, caption, display style, image, tooltip and
' category, then returns the class-level m_SuperCollection. None of these methods clears
' m_SuperCollection or creates a new one. Option Strict Off allows several functions here to leave
' out a return type, so they return Object.
Option Strict Off
Option Explicit On

Imports System.Drawing
Imports System.ComponentModel
Imports System.Windows.Forms
Imports BRAROZO.SME.Contact
Imports Brarozo.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Financials.Win.WinManager
Imports BRAROZO.SME.Financials.Win.Events
Imports Infragistics.Win.UltraWinToolbars
Imports BRAROZO.SME.Codes.UI.Win

Partial Public Class Tools


#Region "   Toolbar Functions "

    ''' <summary>
    ''' Only a Nothing toolbar is tolerated. The key goes straight to Tools.Item, so callers must
    ''' pass a key that is on this toolbar. The function has no As clause and never assigns a
    ''' result, so it always returns Nothing and works as a procedure.
    ''' </summary>
    Public Function DisableButton(ByVal pButtonKey As String, ByVal pToolbar As UltraToolbar)
        If pToolbar IsNot Nothing Then
            ' SharedProps is the Infragistics property set shared by every instance of a tool, so
            ' disabling here affects the tool wherever that instance's shared properties apply,
            ' not just this toolbar slot.
            pToolbar.Tools.Item(pButtonKey).SharedProps.Enabled = False
        End If
    End Function

    ''' <summary>
    ''' Mirror of DisableButton, with the same Nothing-toolbar guard and the same Nothing result.
    ''' </summary>
    Public Function EnableButton(ByVal pButtonKey As String, ByVal pToolbar As UltraToolbar)
        If pToolbar IsNot Nothing Then
            pToolbar.Tools.Item(pButtonKey).SharedProps.Enabled = True
        End If
    End Function

    ''' <summary>
    ''' Puts a different button in an existing button's position. Unlike the enable and disable
    ''' helpers, it does not guard against a Nothing toolbar or Nothing buttons, so either would
    ''' raise an error at the first member access.
    ''' </summary>
    Public Function ReplaceButton(ByVal pExistingButton As ButtonTool, ByVal pNewButton As ButtonTool, ByVal pToolbar As UltraToolbar)
        Dim IdxButtonRemove As Integer

        ' IndexOf looks the button up by key and returns -1 when the existing button is not on
        ' this toolbar. In that case the whole call changes nothing.
        IdxButtonRemove = pToolbar.Tools.IndexOf(pExistingButton.Key)

        If IdxButtonRemove >= 0 Then
            ' Removing first and then inserting at the saved index keeps the replacement in the
            ' old slot. For example, a button found at index 2 is removed and the new key goes
            ' back in at index 2, so the buttons around it keep their order.
            pToolbar.Tools.RemoveAt(IdxButtonRemove)

            ' Only the new button's key is passed to InsertTool, so the tool placed on the toolbar
            ' is identified by that key rather than by the pNewButton object.
            pToolbar.Tools.InsertTool(IdxButtonRemove, pNewButton.Key)
        End If
    End Function

    ''' <summary>
    ''' Fills the popup collection lazily. If m_NewPopupColl is Nothing, NewPopupItems is never
    ''' called and the function returns Nothing.
    ''' </summary>
    Public Function GetPopupButtonTools() As Collection
        If m_NewPopupColl IsNot Nothing Then
            ' An existing but empty collection triggers NewPopupItems. A collection that already
            ' holds items is returned without being rebuilt.
            If m_NewPopupColl.Count = 0 Then NewPopupItems()
        End If
        ' The field is checked again after NewPopupItems may have run. If it is Nothing, the
        ' result is left unassigned and the caller gets Nothing.
        If m_NewPopupColl IsNot Nothing Then GetPopupButtonTools = m_NewPopupColl
    End Function

    ''' <summary>
    ''' Always adds the same two Reports-category buttons, a print preview and an Excel export, with
    ''' no mode or flag checks.
    ''' </summary>
    Public Function CreateAuditTrailButtons() As Collection
        With Me
            .AddButtonToSuperCollection(btViewAuditTrailsReport, ToolbuttonKey.btViewAuditTrailsReport, "Print Preview", ToolDisplayStyle.ImageAndText, Images.Image(ImageName.Print), "Preview Audit Trails Report", tools.Category.Reports)
            .AddButtonToSuperCollection(btExportAuditTrailsToExcel, ToolbuttonKey.btExportAuditTrailsToExcel, "Export", ToolDisplayStyle.ImageAndText, Images.Image(ImageName.Export), "Export Audit Trails to Excel", tools.Category.Reports)
        End With
        ' This hands the caller the same Collection object held in m_SuperCollection, not a copy.
        ' When the field is Nothing the function returns Nothing, because the result is never
        ' assigned.
        If m_SuperCollection IsNot Nothing Then CreateAuditTrailButtons = m_SuperCollection
    End Function

    ''' <summary>
    ''' Unconditionally adds open, delete and preview buttons for a customer list. Unlike
    ''' CreateCustomerButtons, delete here does not depend on the editing mode.
    ''' </summary>
    Public Function CreateCustomerListButtons() As Collection
        With Me

            .AddButtonToSuperCollection(btOpenExistingCustomer, ToolbuttonKey.btOpenExistingCustomer, "Open Customer", ToolDisplayStyle.ImageAndText, Images.Image(ImageName.Customer), "Open Customer", tools.Category.Customers)
            .AddButtonToSuperCollection(btDeleteCustomer, ToolbuttonKey.btDeleteCustomer, "Delete Customer", ToolDisplayStyle.ImageAndText, Images.Image(ImageName.Delete), "Delete Customer", tools.Category.Customers)
            .AddButtonToSuperCollection(btViewCustomerListReport, ToolbuttonKey.btViewCustomerListReport, "Print Preview", ToolDisplayStyle.ImageAndText, Images.Image(ImageName.Print), "Preview Customer List Report", tools.Category.Customers)
        End With
        If m_SuperCollection IsNot Nothing Then CreateCustomerListButtons = m_SuperCollection
    End Function

    ''' <summary>
    ''' Supplier counterpart of CreateCustomerListButtons: the same three roles, in the Suppliers
    ''' category, with no mode check.
    ''' </summary>
    Public Function CreateSupplierListButtons() As Collection
        With Me

            .AddButtonToSuperCollection(btOpenExistingSupplier, ToolbuttonKey.btOpenExistingSupplier, "Open Supplier", ToolDisplayStyle.ImageAndText, Images.Image(ImageName.Supplier), "Open Supplier", tools.Category.Suppliers)
            .AddButtonToSuperCollection(btDeleteSupplier, ToolbuttonKey.btDeleteSupplier, "Delete Supplier", ToolDisplayStyle.ImageAndText, Images.Image(ImageName.Delete), "Delete Supplier", tools.Category.Suppliers)
            .AddButtonToSuperCollection(btViewSupplierListReport, ToolbuttonKey.btViewSupplierListReport, "Print Preview", ToolDisplayStyle.ImageAndText, Images.Image(ImageName.Print), "Preview Supplier List Report", tools.Category.Suppliers)
        End With
        If m_SuperCollection IsNot Nothing Then CreateSupplierListButtons = m_SuperCollection
    End Function

    ''' <summary>
    ''' showButton is matched against literal strings, so any other value adds no conditional
    ''' button. All company buttons use the Customers category.
    ''' </summary>
    Public Function CreateCompanyButtons(ByVal isPopup As Boolean, Optional ByVal showButton As String = "") As Collection

        With Me

            ' In the popup branch, New, Delete and Rename are always added, and Open only for
            ' "OpenCompany". For example, isPopup True with "OpenCompany" gives four buttons, and
            ' with the default "" gives three.
            If isPopup = True Then
                .AddButtonToSuperCollection(btNewCompany, ToolbuttonKey.btNewCompany, "New Company", ToolDisplayStyle.ImageAndText, Images.Image(ImageName.Company), "New Company", tools.Category.Customers)
                If showButton = "OpenCompany" Then
                .AddButtonToSuperCollection(btOpenCompany, ToolbuttonKey.btOpenCompany, "Open Company", ToolDisplayStyle.ImageAndText, Images.Image(ImageName.Open), "Open Company", tools.Category.Customers)
                End If
                .AddButtonToSuperCollection(btDeleteCompany, ToolbuttonKey.btDeleteCompany, "Delete Company", ToolDisplayStyle.ImageAndText, Images.Image(ImageName.Delete), "Deletes a Financials database", tools.Category.Customers)
                .AddButtonToSuperCollection(btRenameCompany, ToolbuttonKey.btRenameCompany, "Rename Datafile", ToolDisplayStyle.ImageAndText, Images.Image(ImageName.Open), "Renames or moves a companies datafile", tools.Category.Customers)
            Else
                ' Outside a popup, at most one button is added because the three string tests are
                ' mutually exclusive. With the default empty string, nothing is added at all.
                If showButton = "OpenCompany" Then
                    .AddButtonToSuperCollection(btOpenCompany, ToolbuttonKey.btOpenCompany, "Open Company", ToolDisplayStyle.ImageAndText, Images.Image(ImageName.Open), "Open Company", tools.Category.Customers)
                End If
                If showButton = "Save" Then
                    .AddButtonToSuperCollection(btSaveCompany, ToolbuttonKey.btSaveCompany, "Save", ToolDisplayStyle.ImageAndText, Images.Image(ImageName.Save), "Save", tools.Category.Customers)
                End If
                If showButton = "Save and Close" Then
                    ' This reuses the btSaveCompany field and key from the plain Save case; only
                    ' the caption and image differ. A click handler therefore sees the same key
                    ' for "Save" and "Save and Close".
                    .AddButtonToSuperCollection(btSaveCompany, ToolbuttonKey.btSaveCompany, "Save and Close", ToolDisplayStyle.ImageAndText, Images.Image(ImageName.SaveAndClose), "Save and Close", tools.Category.Customers)
                End If
            End If
        End With

        If m_SuperCollection IsNot Nothing Then CreateCompanyButtons = m_SuperCollection
    End Function

    ''' <summary>
    ''' The popup shows New and Open, a detail view gets the contact save buttons, Delete depends on
    ''' editAdd mode, and any non-popup gets Categories. For example, isOverview False, isPopup
    ''' False in editAdd gives the save buttons, Delete Customer and Customer Categories.
    ''' </summary>
    Public Function CreateCustomerButtons(ByVal isOverview As Boolean, ByVal isPopup As Boolean) As Collection
        With Me
            If isPopup = True Then
                .AddButtonToSuperCollection(btNewCustomer, ToolbuttonKey.btNewCustomer, "New Customer", ToolDisplayStyle.ImageAndText, Images.Image(ImageName.Customer), "New Customer", tools.Category.Customers)
                .AddButtonToSuperCollection(btOpenExistingCustomer, ToolbuttonKey.btOpenExistingCustomer, "Open Customer", ToolDisplayStyle.ImageAndText, Images.Image(ImageName.Customer), "Open Customer", tools.Category.Customers)
            End If

            If isOverview = False And isPopup = False Then
                ' Save buttons come from CreateContactSaveButtons and are added only when the view
                ' is neither an overview nor a popup.
                CreateContactSaveButtons()
            End If

            ' CType raises InvalidCastException if CurrentCompany is not a cContact. Delete is
            ' offered only in editAdd mode, whether or not the toolbar is a popup.
            If CType(AppEngine.CurrentCompany, cContact).CurrentMode = EditingMode.editAdd Then
                .AddButtonToSuperCollection(btDeleteCustomer, ToolbuttonKey.btDeleteCustomer, "Delete Customer", ToolDisplayStyle.ImageAndText, Images.Image(ImageName.Delete), "Delete Customer", tools.Category.Customers)
            End If
            If isPopup = False Then
                ' Categories are added to every non-popup toolbar, whether it is an overview or a
                ' detail view.
                .AddButtonToSuperCollection(btCustomerCategories, ToolbuttonKey.btCustomerCategories, "Customer Categories", ToolDisplayStyle.ImageAndText, Images.Image(ImageName.Customer), "Customer Categories", tools.Category.Customers)
            End If
        End With
        If m_SuperCollection IsNot Nothing Then CreateCustomerButtons = m_SuperCollection
    End Function

    ''' <summary>
    ''' Same structure and conditions as CreateCustomerButtons, applied to supplier buttons. For
    ''' example, isOverview True, isPopup False in editView adds only Supplier Categories.
    ''' </summary>
    Public Function CreateSupplierButtons(ByVal isOverview As Boolean, ByVal isPopup As Boolean) As Collection
        With Me
            If isPopup = True Then
                .AddButtonToSuperCollection(btNewSupplier, ToolbuttonKey.btNewSupplier, "New Supplier", ToolDisplayStyle.ImageAndText, Images.Image(ImageName.Supplier), "New Supplier", tools.Category.Suppliers)
                .AddButtonToSuperCollection(btOpenExistingSupplier, ToolbuttonKey.btOpenExistingSupplier, "Open Supplier", ToolDisplayStyle.ImageAndText, Images.Image(ImageName.Supplier), "Open Supplier", tools.Category.Suppliers)
            End If

            If isOverview = False And isPopup = False Then
                CreateContactSaveButtons()
            End If

            If CType(AppEngine.CurrentCompany, cContact).CurrentMode = EditingMode.editAdd Then
                .AddButtonToSuperCollection(btDeleteSupplier, ToolbuttonKey.btDeleteSupplier, "Delete Supplier", ToolDisplayStyle.ImageAndText, Images.Image(ImageName.Delete), "Delete Supplier", tools.Category.Suppliers)
            End If

            If isPopup = False Then
                .AddButtonToSuperCollection(btSupplierCategories, ToolbuttonKey.btSupplierCategories, "Supplier Categories", ToolDisplayStyle.ImageAndText, Images.Image(ImageName.Supplier), "Supplier Categories", tools.Category.Suppliers)
            End If
        End With
        If m_SuperCollection IsNot Nothing Then CreateSupplierButtons = m_SuperCollection
    End Function

    Public Function CreateBankButtons(ByVal isOverview As Boolean, ByVal isPopup As Boolean) As Collection
        With Me
            If isPopup = True Then
                ' The caption has a trailing space, unlike the tooltip.
                .AddButtonToSuperCollection(btNewBank, ToolbuttonKey.btNewBank, "New Bank ", ToolDisplayStyle.ImageAndText, Images.Image(ImageName.BankNew), "New Bank", tools.Category.Customers)
                If CType(AppEngine.CurrentCompany, cContact).CurrentMode = EditingMode.editView Then
                    ' In editView the New Bank button is still added but is disabled after being
                    ' added to the collection, so it appears greyed out rather than missing.
                    btNewBank.SharedProps.Enabled = False
                End If
                .AddButtonToSuperCollection(btOpenExistingBank, ToolbuttonKey.btOpenExistingBank, "Open Bank", ToolDisplayStyle.ImageAndText, Images.Image(ImageName.Bank), "Open Bank", tools.Category.Bank)
            End If

            If isOverview = False And isPopup = False Then
                CreateContactSaveButtons()
            End If

            ' Delete Bank follows the same editAdd rule as the other contact types. The mode here
            ' is read through m_AppEngine rather than AppEngine.
            If CType(m_AppEngine.CurrentCompany, cContact).CurrentMode = EditingMode.editAdd Then
                .AddButtonToSuperCollection(btDeleteBank, ToolbuttonKey.btDeleteBank, "Delete Bank ", ToolDisplayStyle.ImageAndText, Images.Image(ImageName.Delete), "Delete Bank", tools.Category.Customers)
            End If

            If isPopup = False Then
                ' Reconcile is left out in editView, while Bank Transfer is added in every
                ' non-popup case. For example, isPopup False in editView adds Bank Transfer only,
                ' plus the save buttons when isOverview is False.
                If CType(m_AppEngine.CurrentCompany, cContact).CurrentMode <> EditingMode.editView Then
                    .AddButtonToSuperCollection(btReconcile, ToolbuttonKey.btReconcile, "Reconcile Bank Transactions", ToolDisplayStyle.ImageAndText, Images.Image(ImageName.Reconcile), "Reconcile Bank Transactions", tools.Category.Bank)
                End If
                .AddButtonToSuperCollection(btBankTransfer, ToolbuttonKey.btBankTransfer, "Bank Transfer", ToolDisplayStyle.ImageAndText, Images.Image(ImageName.BankTransfer), "Bank Transfer", tools.Category.Bank)
            End If
        End With
        If m_SuperCollection IsNot Nothing Then CreateBankButtons = m_SuperCollection
    End Function

    ''' <summary>
    ''' isPopup and isContext combine to give a popup menu, a context menu or a full toolbar. For
    ''' example, isPopup True, isContext True in editEdit adds New, Open, Stock Received, Stock
    ''' Dispatched, Stock Code Tables and both reports, seven buttons in all.
    ''' </summary>
    Public Function CreateStockButtons(ByVal isPopup As Boolean, ByVal isContext As Boolean) As Collection
        With Me

            If isPopup = True Then
                ' New Stock Item appears only in a popup and only in editAdd or editEdit mode. Or
                ' evaluates both casts every time.
                If CType(AppEngine.CurrentCompany, cContact).CurrentMode = EditingMode.editAdd Or CType(AppEngine.CurrentCompany, cContact).CurrentMode = EditingMode.editEdit Then
                    .AddButtonToSuperCollection(btNewStock, ToolbuttonKey.btNewStock, "New Stock Item", ToolDisplayStyle.DefaultForToolType, Images.Image(ImageName.Stock), "New Stock Item", tools.Category.Stock)
                End If
            End If

            ' Open Stock Item is added in every combination of flags and modes.
            .AddButtonToSuperCollection(btOpenStock, ToolbuttonKey.btOpenStock, "Open Stock Item", ToolDisplayStyle.ImageAndText, Images.Image(ImageName.Stock), "Open Stock Item", tools.Category.Stock)
            If isPopup = False Then
                ' A non-popup stock toolbar always gets the full Save, Save and Close, Save and
                ' New and Cancel group.
                .AddButtonToSuperCollection(btSaveStock, ToolbuttonKey.btSaveStock, "Save", ToolDisplayStyle.ImageAndText, Images.Image(ImageName.Save), "Save", tools.Category.Stock)
                .AddButtonToSuperCollection(btSaveAndCloseStock, ToolbuttonKey.btSaveAndCloseStock, "Save and Close", ToolDisplayStyle.ImageAndText, Images.Image(ImageName.SaveAndClose), "Save and Close", tools.Category.Stock)
                .AddButtonToSuperCollection(btSaveAndNewStock, ToolbuttonKey.btSaveAndNewStock, "Save and New", ToolDisplayStyle.ImageAndText, Images.Image(ImageName.SaveAndNew), "Save and New", tools.Category.Stock)
                .AddButtonToSuperCollection(btStockCancel, ToolbuttonKey.btStockCancel, "Cancel", ToolDisplayStyle.ImageAndText, Images.Image(ImageName.Close), "Cancel", tools.Category.Stock)
            End If
            If CType(AppEngine.CurrentCompany, cContact).CurrentMode = EditingMode.editAdd Then
                .AddButtonToSuperCollection(btDeleteStock, ToolbuttonKey.btDeleteStock, "Delete Stock Item", ToolDisplayStyle.ImageAndText, Images.Image(ImageName.Delete), "Delete Stock Item", tools.Category.Stock)
            End If
            If isPopup = False Then
                ' Delete Row needs both a non-popup toolbar and editAdd mode, whereas Delete Stock
                ' Item above needs only editAdd.
                If CType(AppEngine.CurrentCompany, cContact).CurrentMode = EditingMode.editAdd Then
                    .AddButtonToSuperCollection(btDeleteStockRow, ToolbuttonKey.btDeleteStockRow, "Delete Row", ToolDisplayStyle.ImageAndText, Images.Image(ImageName.Delete), "Delete Row", tools.Category.Stock)
                End If
            End If
            ' The movement and code-table buttons are skipped only for a plain popup, that is
            ' isPopup True with isContext False.
            If isContext = True Or isPopup = False Then
                .AddButtonToSuperCollection(btGoodsReceived, ToolbuttonKey.btGoodsReceived, "Stock Received", ToolDisplayStyle.ImageAndText, Images.Image(ImageName.StockReceived), "Receive Stock Items", tools.Category.Stock)
                .AddButtonToSuperCollection(btGoodsDispatched, ToolbuttonKey.btGoodsDispatched, "Stock Dispatched", ToolDisplayStyle.ImageAndText, Images.Image(ImageName.StockDispatched), "Dispatch Stock Items", tools.Category.Stock)
                .AddButtonToSuperCollection(btStockCodeTables, ToolbuttonKey.btStockCodeTables, "Stock Code Tables", ToolDisplayStyle.ImageAndText, Images.Image(ImageName.StockCodeTables), "Stock Code Tables", tools.Category.Stock)
                If isContext = True Then
                    ' The two report buttons exist only in the context variant and use the Reports
                    ' category rather than Stock.
                    .AddButtonToSuperCollection(btReportStockCodesList, ToolbuttonKey.btReportStockCodesList, "Stock Codes List Report", ToolDisplayStyle.DefaultForToolType, Images.Image(ImageName.StockReports), "Report: Stock Codes List", tools.Category.Reports)
                    .AddButtonToSuperCollection(btReportStockCodesListPerBin, ToolbuttonKey.btReportStockCodesListPerBin, "Stock Codes List Report Per Bin", ToolDisplayStyle.DefaultForToolType, Images.Image(ImageName.StockReports), "Report: Stock Codes List Per Bin", tools.Category.Reports)
                End If
            End If

        End With
        If m_SuperCollection IsNot Nothing Then CreateStockButtons = m_SuperCollection
    End Function

    ''' <summary>
    ''' In popup mode the result is New, Open and, in editAdd, Delete Nominal Account. Otherwise the
    ''' journal-entry and nominal-account buttons are combined into one toolbar.
    ''' </summary>
    Public Function CreateNominalButtons(ByVal bIsPopup As Boolean) As Collection

        With Me
            If bIsPopup = True Then
                .AddButtonToSuperCollection(btNewNominalAcc, ToolbuttonKey.btNewNominalAcc, "New Nominal Account", ToolDisplayStyle.DefaultForToolType, Images.Image(ImageName.Nominal), "New Nominal Account", tools.Category.Nominal)
                .AddButtonToSuperCollection(btOpenNominalAcc, ToolbuttonKey.btOpenNominalAcc, "Open Nominal Account", ToolDisplayStyle.ImageAndText, Images.Image(ImageName.Nominal), "Open Nominal Account", tools.Category.Nominal)
                If CType(AppEngine.CurrentCompany, cContact).CurrentMode = EditingMode.editAdd Then
                    .AddButtonToSuperCollection(btDeleteNominalAcc, ToolbuttonKey.btDeleteNominalAcc, "Delete Nominal Account", ToolDisplayStyle.ImageAndText, Images.Image(ImageName.Delete), "Delete Nominal Account", tools.Category.Nominal)
                End If
            Else

                ' Non-popup order is three journal buttons, five account buttons, an optional
                ' Delete, then Nominal Ledger. That gives ten buttons in editAdd mode and nine
                ' otherwise.
                .AddButtonToSuperCollection(btSaveAndCloseJournals, ToolbuttonKey.btSaveAndCloseJournals, "Save and Close", ToolDisplayStyle.ImageAndText, Images.Image(ImageName.SaveAndClose), "Save and Close Journal Entry", tools.Category.Nominal)
                .AddButtonToSuperCollection(btSaveAndNewJournals, ToolbuttonKey.btSaveAndNewJournals, "Save Journals", ToolDisplayStyle.ImageAndText, Images.Image(ImageName.SaveAndNew), "Save Journals", tools.Category.Nominal)
                .AddButtonToSuperCollection(btClearJournals, ToolbuttonKey.btClearJournals, "Clear Journals", ToolDisplayStyle.ImageAndText, Images.Image(ImageName.Clear), "Clear Journals", tools.Category.Nominal)
                ' btOpenNominalAcc is added in both branches, so Open Nominal Account is present
                ' whatever bIsPopup is.
                .AddButtonToSuperCollection(btOpenNominalAcc, ToolbuttonKey.btOpenNominalAcc, "Open Nominal Account", ToolDisplayStyle.ImageAndText, Images.Image(ImageName.Nominal), "Open Nominal Account", tools.Category.Nominal)
                .AddButtonToSuperCollection(btSaveNominalAcc, ToolbuttonKey.btSaveNominalAcc, "Save", ToolDisplayStyle.ImageAndText, Images.Image(ImageName.Save), "Save Nominal Account", tools.Category.Nominal)
                .AddButtonToSuperCollection(btSaveAndCloseNominalAcc, ToolbuttonKey.btSaveAndCloseNominalAcc, "Save and Close", ToolDisplayStyle.ImageAndText, Images.Image(ImageName.SaveAndClose), "Save and Close", tools.Category.Nominal)
                .AddButtonToSuperCollection(btSaveAndNewNominalAcc, ToolbuttonKey.btSaveAndNewNominalAcc, "Save and New", ToolDisplayStyle.ImageAndText, Images.Image(ImageName.SaveAndNew), "Save and New", tools.Category.Nominal)
                .AddButtonToSuperCollection(btNominalCancel, ToolbuttonKey.btNominalCancel, "Cancel", ToolDisplayStyle.ImageAndText, Images.Image(ImageName.Close), "Cancel", tools.Category.Nominal)
                If CType(AppEngine.CurrentCompany, cContact).CurrentMode = EditingMode.editAdd Then
                    .AddButtonToSuperCollection(btDeleteNominalAcc, ToolbuttonKey.btDeleteNominalAcc, "Delete Nominal Account", ToolDisplayStyle.ImageAndText, Images.Image(ImageName.Delete), "Delete Nominal Account", tools.Category.Nominal)
                End If
                .AddButtonToSuperCollection(btListNominalAccounts, ToolbuttonKey.btListNominalAccounts, "Nominal Ledger", ToolDisplayStyle.ImageAndText, Images.Image(ImageName.Nominal), "Nominal Ledger", tools.Category.Nominal)
            End If

        End With

        If m_SuperCollection IsNot Nothing Then CreateNominalButtons = m_SuperCollection
    End Function

    ''' <summary>
    ''' Always adds the same six buttons. The two captioned "New" are told apart only by their keys
    ''' and images, one fixed-assets and one partners.
    ''' </summary>
    Public Function CreateNominalRatesButtons() As Collection
        With Me
            .AddButtonToSuperCollection(btFixedAssetsNew, ToolbuttonKey.btFixedAssetsNew, "New", ToolDisplayStyle.ImageAndText, Images.Image(ImageName.FixedAssets), "New", tools.Category.Nominal)
            .AddButtonToSuperCollection(btPartnersNew, ToolbuttonKey.btPartnersNew, "New", ToolDisplayStyle.ImageAndText, Images.Image(ImageName.Partners), "New", tools.Category.Nominal)
            .AddButtonToSuperCollection(btNominalRatesSave, ToolbuttonKey.btNominalRatesSave, "Save", ToolDisplayStyle.ImageAndText, Images.Image(ImageName.Save), "Save", tools.Category.Nominal)
            .AddButtonToSuperCollection(btNominalRatesSaveClose, ToolbuttonKey.btNominalRatesSaveClose, "Save and Close", ToolDisplayStyle.ImageAndText, Images.Image(ImageName.SaveAndClose), "Save and Close", tools.Category.Nominal)
            .AddButtonToSuperCollection(btNominalRatesSaveNew, ToolbuttonKey.btNominalRatesSaveNew, "Save and New", ToolDisplayStyle.ImageAndText, Images.Image(ImageName.SaveAndNew), "Save and New", tools.Category.Nominal)
            .AddButtonToSuperCollection(btNominalRatesAbandon, ToolbuttonKey.btNominalRatesAbandon, "Cancel", ToolDisplayStyle.ImageAndText, Images.Image(ImageName.Close), "Cancel", tools.Category.Nominal)
        End With

        If m_SuperCollection IsNot Nothing Then CreateNominalRatesButtons = m_SuperCollection
    End Function

    ''' <summary>
    ''' An editable form gets save buttons unless it is in editView. A list view gets View and
    ''' Delete, plus Close unless removeCancel is True.
    ''' </summary>
    Public Function CreateBankAccountButtons(ByVal isEditable As Boolean, Optional ByVal removeCancel As Boolean = False) As Collection
        With Me
            If isEditable = True Then
                ' isEditable True in editView adds nothing here, so the caller gets back only what
                ' was already in m_SuperCollection.
                If CType(AppEngine.CurrentCompany, cContact).CurrentMode <> EditingMode.editView Then
                    .AddButtonToSuperCollection(btBankSaveBankAccount, ToolbuttonKey.btBankSaveBankAccount, "Save Bank Account", ToolDisplayStyle.ImageAndText, Images.Image(ImageName.Save), "Save Bank Account", tools.Category.Bank)
                    ' The caption doubles the ampersand because a single & in a Windows
                    ' Forms-style caption marks a mnemonic. The tooltip uses a single & because it
                    ' is shown as plain text.
                    .AddButtonToSuperCollection(btBankSaveAndCloseBankAccount, ToolbuttonKey.btBankSaveAndCloseBankAccount, "Save && Close Bank Account", ToolDisplayStyle.ImageAndText, Images.Image(ImageName.SaveAndClose), "Save & Close Bank Account", tools.Category.Bank)
                End If
            Else
                .AddButtonToSuperCollection(btBankViewBankAccount, ToolbuttonKey.btBankViewBankAccount, "View Bank Account", ToolDisplayStyle.ImageAndText, Images.Image(ImageName.Bank), "View Bank Account", tools.Category.Bank)
                .AddButtonToSuperCollection(btBankDeleteBankAccount, ToolbuttonKey.btBankDeleteBankAccount, "Delete Bank Account", ToolDisplayStyle.ImageAndText, Images.Image(ImageName.Delete), "Delete Bank Account", tools.Category.Bank)
                ' removeCancel is read only in the non-editable branch and has no effect when
                ' isEditable is True.
                If Not removeCancel Then
                    .AddButtonToSuperCollection(btBankCloseListOfBankAccounts, ToolbuttonKey.btBankCloseListOfBankAccounts, "Close", ToolDisplayStyle.ImageAndText, Images.Image(ImageName.Close), "Close List Of Bank Accounts", tools.Category.Bank)
                End If
            End If
        End With
        ' As with the other Create methods, the function returns Nothing when m_SuperCollection is
        ' Nothing.
        If m_SuperCollection IsNot Nothing Then CreateBankAccountButtons = m_SuperCollection
    End Function

#End Region

End Class
