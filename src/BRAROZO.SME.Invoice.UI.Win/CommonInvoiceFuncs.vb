' Builds the toolbar for each invoice screen. Each Load method creates a Tools.Tools object on the
' current AppEngine and asks it for that screen's full set of button tools. It then filters those
' buttons by screen mode or ledger, picks the wanted "new" popup entries, and hands both
' collections to CreateSpecificToolbar. CreateSpecificToolbar passes the collections, the caller's
' toolbar and its manager to Tools.CreateMyToolbar, then stores the result, the manager and both
' collections in Shared fields. Because those fields are Shared, every instance writes the same
' slots, so they always describe the toolbar built by the latest call from any instance.
Option Explicit On 

Imports Infragistics.Win.UltraWinToolbars
Imports BRAROZO.SME.Ledger.UI.Win.ToolBarPermission
Imports BRAROZO.SME.Financials
Imports BRAROZO.SME.Financials.Win

Public Class CommonInvoiceFuncs


    ''' <summary>
    ''' Shared by all instances and replaced on every CreateSpecificToolbar call, so it always holds
    ''' the toolbar built most recently by any instance of this class.
    ''' </summary>
    Public Shared WithEvents m_Toolbar As UltraToolbar
    ''' <summary>
    ''' Set together with m_Toolbar in CreateSpecificToolbar to the manager the caller passed; like
    ''' m_Toolbar it is shared, and the last write wins.
    ''' </summary>
    Public Shared WithEvents m_ToolbarManager As UltraToolbarsManager
    Private m_AppEngine As BusinessLogic.appEngine
    ''' <summary>
    ''' Filled from AppEngine.ConnectionBroker only in the constructor. It stays Nothing when the
    ''' constructor gets no engine, and it is not refreshed when the AppEngine property is set
    ''' later.
    ''' </summary>
    Private m_ConnectionString As String
    Private m_MDIParent As Form
    Private WithEvents m_Events As New Events.Events()

    ''' <summary>
    ''' After a CreateSpecificToolbar call these refer to the very Collection objects the caller
    ''' passed, not copies, so later changes the caller makes to those collections show up here as
    ''' well.
    ''' </summary>
    Public Shared gToolsToInsertColl As New Collection
    Public Shared gNewPopupButtonsColl As New Collection
    Public Shared WithEvents nominalToolbar As UltraToolbar

    '///////////////////////////////////////////////////////////////////////////////////
    'load invoice toolbar for UserControl Goods/Service Invoice
    '///////////////////////////////////////////////////////////////////////////////////
    Public Function LoadGoodsOrServiceInvoiceToolbar(ByVal pToolbar As UltraToolbar, _
                                             ByVal pToolbarManager As UltraToolbarsManager, _
                                             ByVal Mode As eMode) As Object

        Dim lToolButton As ButtonTool
        Dim lButtonsColl As Collection
        Dim lButtonToolColl As Collection
        Dim lPopupButtonToolColl As Collection

        ' Tools is created on whatever engine m_AppEngine holds at call time, so assigning
        ' AppEngine before a call changes where the buttons come from.
        Dim fTools As New Tools.Tools(m_AppEngine)
        ' The function's result is never assigned again, so callers always get Nothing back and
        ' must reach the built toolbar through the shared m_Toolbar.
        LoadGoodsOrServiceInvoiceToolbar = Nothing

        ' add tools to popup menu of userControl Invoice 

        lButtonsColl = New Collection()
        lPopupButtonToolColl = New Collection()


        '// add normal ButtonTools from the collection to the 
        '// user defined toolbarButtonCollection
        lButtonToolColl = fTools.CreateGoodsOrServiceInvoiceButtons()
        ' In modify mode every button except the goods/service re-VAT button is kept, and in entry
        ' mode all buttons are kept. For any other eMode value no standard button is added, so the
        ' toolbar gets only the popup entry.
        For Each lToolButton In lButtonToolColl
            If Mode = eMode.Mode_Modify Then
                If lToolButton.Key <> ToolbuttonKey.GoodsOrServiceInvoiceReVATButton.ToString() Then
                    lButtonsColl.Add(lToolButton)
                End If
            ElseIf Mode = eMode.Mode_Entry Then
                lButtonsColl.Add(lToolButton)
            End If
        Next


        lButtonToolColl = fTools.GetPopupButtonTools()

        ' Only the new-contact entry goes into the popup list, whatever the mode.
        For Each lToolButton In lButtonToolColl
            If lToolButton.Key = NewPopupKey.InvoiceNewContactKey.ToString() Then
                lPopupButtonToolColl.Add(lToolButton)
            End If

        Next

        ' update the MDI toolbar
        CreateSpecificToolbar(lButtonsColl, Nothing, lPopupButtonToolColl, pToolbar, pToolbarManager)

    End Function

    '///////////////////////////////////////////////////////////////////////////////////
    'load invoice toolbar for Invoice List user controls
    '///////////////////////////////////////////////////////////////////////////////////
    Public Function LoadInvoiceListToolbar(ByVal pToolbar As UltraToolbar, _
                                             ByVal pToolbarManager As UltraToolbarsManager, _
                                             ByVal Ledger As eInvoiceLedger, _
                                             ByVal invoiceList As Boolean) As Object

        Dim lToolButton As ButtonTool
        Dim lButtonsColl As Collection
        Dim lButtonToolColl As Collection
        Dim lNewButtonToolColl As Collection
        Dim lPopupButtonToolColl As Collection

        Dim fTools As New Tools.Tools(m_AppEngine)

        ' As in the other Load methods, the result stays Nothing and the toolbar is reached
        ' through m_Toolbar.
        LoadInvoiceListToolbar = Nothing
        lButtonsColl = New Collection()
        lNewButtonToolColl = New Collection()

        ' get normal buttonTools from tools object
        lButtonToolColl = fTools.CreateInvoiceListButtons(invoiceList)

        ' A button is kept only when IsInvoiceListToolbarItem accepts its key for this ledger; for
        ' example, the purchase build and receive buttons survive only on the sales list.
        For Each lToolButton In lButtonToolColl

            If IsInvoiceListToolbarItem(lToolButton.Key, Ledger) Then
                lButtonsColl.Add(lToolButton)
            End If

        Next

        ' get popup buttonTools from tools object
        lPopupButtonToolColl = fTools.GetPopupButtonTools

        ' This first pass puts the ledger's own party first: new customer for sales, new supplier
        ' for purchase. For sales, the resulting popup order is customer, then company, contact
        ' and supplier in the order GetPopupButtonTools returns them.
        For Each lToolButton In lPopupButtonToolColl

            If Ledger = eInvoiceLedger.invoiceSales Then

                If lToolButton.Key = NewPopupKey.InvoiceNewCustomerKey.ToString() Then
                    lNewButtonToolColl.Add(lToolButton)
                End If


            End If

            If Ledger = eInvoiceLedger.invoicePurchase Then

                If lToolButton.Key = NewPopupKey.InvoiceNewSupplierKey.ToString() Then
                    lNewButtonToolColl.Add(lToolButton)
                End If

            End If
        Next

        ' get popup buttonTools from tools object again - other popups 
        ' are required, too (combined list)
        For Each lToolButton In lPopupButtonToolColl
            ' Company and contact are appended for every ledger value, so for a ledger that is
            ' neither sales nor purchase they are the only popup entries.
            If lToolButton.Key = NewPopupKey.InvoiceNewCompanyKey.ToString() Or _
            lToolButton.Key = NewPopupKey.InvoiceNewContactKey.ToString() Then
                lNewButtonToolColl.Add(lToolButton)
            End If

            ' The opposite party is added here, after the own party from the first pass. The key
            ' each pass adds differs per ledger, so no key taken in the first pass is added again
            ' in this one.
            If Ledger = eInvoiceLedger.invoiceSales Then

                If lToolButton.Key = NewPopupKey.InvoiceNewSupplierKey.ToString() Then
                    lNewButtonToolColl.Add(lToolButton)
                End If

            End If

            If Ledger = eInvoiceLedger.invoicePurchase Then

                If lToolButton.Key = NewPopupKey.InvoiceNewCustomerKey.ToString() Then
                    lNewButtonToolColl.Add(lToolButton)
                End If

            End If

        Next

        ' update the MDI toolbar
        CreateSpecificToolbar(lButtonsColl, Nothing, lNewButtonToolColl, pToolbar, pToolbarManager)

    End Function

    '///////////////////////////////////////////////////////////////////////////////////
    'load invoice toolbar for UserControl Manual/Purchase Invoice
    '///////////////////////////////////////////////////////////////////////////////////
    Public Function LoadManualOrPurchaseInvoiceToolbar(ByVal pToolbar As UltraToolbar, _
                                                       ByVal pToolbarManager As UltraToolbarsManager, _
                                             ByVal Mode As eMode) As Object

        Dim lToolButton As ButtonTool
        Dim lButtonsColl As Collection
        Dim lButtonToolColl As Collection
        Dim lPopupButtonToolColl As Collection

        Dim fTools As New Tools.Tools(m_AppEngine)

        ' The result stays Nothing; the toolbar is published through the shared m_Toolbar.
        LoadManualOrPurchaseInvoiceToolbar = Nothing

        ' add tools to popup menu of userControl Invoice 

        lButtonsColl = New Collection()
        lPopupButtonToolColl = New Collection()

        ' add normal ButtonTools from the collection to the 
        ' user defined toolbarButtonCollection
        lButtonToolColl = fTools.CreateManualOrPurchaseInvoiceButtons()
        For Each lToolButton In lButtonToolColl

            ' Same mode filter as the goods/service toolbar, except that in modify mode the
            ' manual/purchase re-VAT button is dropped; any other mode adds no standard buttons.
            If Mode = eMode.Mode_Modify Then
                If lToolButton.Key <> ToolbuttonKey.ManualOrPurchaseInvoiceReVATButton.ToString() Then
                    lButtonsColl.Add(lToolButton)
                End If
            ElseIf Mode = eMode.Mode_Entry Then
                lButtonsColl.Add(lToolButton)
            End If
        Next

        ' get popup buttonTools from tools object
        lButtonToolColl = fTools.GetPopupButtonTools()
        ' Only the new-contact popup entry is offered on this screen.
        For Each lToolButton In lButtonToolColl

            If lToolButton.Key = NewPopupKey.InvoiceNewContactKey.ToString() Then
                lPopupButtonToolColl.Add(lToolButton)
            End If
        Next

        ' update the MDI toolbar
        CreateSpecificToolbar(lButtonsColl, Nothing, lPopupButtonToolColl, pToolbar, pToolbarManager)

    End Function

    '///////////////////////////////////////////////////////////////////////////////////
    'load invoice toolbar for UserControl Opening Balance 
    '///////////////////////////////////////////////////////////////////////////////////
    Public Function LoadOpeningBalanceToolbar(ByVal pToolbar As UltraToolbar, _
                                             ByVal pToolbarManager As UltraToolbarsManager) As Object

        Dim lButtonToolColl, lButtonsColl As Collection
        Dim lPopupButtonToolColl As Collection

        Dim fTools As New Tools.Tools(m_AppEngine)

        LoadOpeningBalanceToolbar = Nothing

        ' add tools to popup menu of userControl Invoice 

        lButtonsColl = New Collection()

        ' The opening balance screen gets no popup entries, and its buttons are passed to the
        ' toolbar unfiltered, exactly as CreateOpeningBalanceButtons returns them.
        lPopupButtonToolColl = New Collection()

        ' add normal ButtonTools from the collection to the 
        ' user defined toolbarButtonCollection
        lButtonToolColl = fTools.CreateOpeningBalanceButtons()

        ' update the MDI toolbar
        CreateSpecificToolbar(lButtonToolColl, Nothing, lPopupButtonToolColl, pToolbar, pToolbarManager)

    End Function

    '///////////////////////////////////////////////////////////////////////////////////
    'check, if a button (passed with its key) has to appear in the Invoice List toolbar
    '///////////////////////////////////////////////////////////////////////////////////
    Private Function IsInvoiceListToolbarItem(ByVal pKey As String, _
                                               ByVal Ledger As eInvoiceLedger) As Boolean

        ' Defaults to False. Any key not listed below, and the build and receive keys on a
        ' non-sales ledger, are therefore left off the list toolbar.
        IsInvoiceListToolbarItem = False

        Select Case pKey

            ' Edit, print-existing, zero-line, payment, credit, resend, preview and print keys are
            ' accepted for every ledger.
            Case ToolbuttonKey.InvoiceListEditExistingButton.ToString(), _
                    ToolbuttonKey.InvoiceListPrintExistingButton.ToString()
            IsInvoiceListToolbarItem = True
            Exit Function
            Case ToolbuttonKey.InvoiceListAddZeroLineButton.ToString()
                IsInvoiceListToolbarItem = True
                Exit Function

            Case ToolbuttonKey.InvoiceListPaymentButton.ToString()

                IsInvoiceListToolbarItem = True
                Exit Function


            Case ToolbuttonKey.InvoiceListCreditButton.ToString(), _
                    ToolbuttonKey.InvoiceListResendButton.ToString(), _
                    ToolbuttonKey.InvoiceListPrintPreview.ToString(), _
                    ToolbuttonKey.InvoiceListPrintButton.ToString()

                IsInvoiceListToolbarItem = True
                Exit Function


            Case ToolbuttonKey.InvoiceListPurchaseBuildButton.ToString(), _
                ToolbuttonKey.InvoiceListPurchaseReceiveButton.ToString()

                ' Build and receive appear only for the sales ledger; for any other ledger the
                ' function ends with the default False.
                If Ledger = eInvoiceLedger.invoiceSales Then
                    IsInvoiceListToolbarItem = True
                    Exit Function
                End If

        End Select

    End Function

    ''' <summary>
    ''' Returns True only for the keys "Cut", "Copy" and "Paste"; every other key gives False.
    ''' </summary>
    Private Function IsOtherToolbarItem(ByVal pKey As String) As Boolean

        IsOtherToolbarItem = False

        Select Case pKey

            Case "Cut"
            IsOtherToolbarItem = True
            Exit Function

            Case "Copy"
            IsOtherToolbarItem = True
            Exit Function

            Case "Paste"
            IsOtherToolbarItem = True
            Exit Function


        End Select

    End Function

    ''' <summary>
    ''' Called last by every Load method, and each of them passes Nothing for pNewButtonTool. That
    ''' argument and both collections are forwarded unchanged to CreateMyToolbar.
    ''' </summary>
    Public Function CreateSpecificToolbar(ByVal pButtonToolColl As Collection, _
                                            ByVal pNewButtonTool As ButtonTool, _
                                            ByVal pNewPopupButtonToolColl As Collection, _
                                            ByVal pToolbar As UltraToolbar, _
                                            ByVal pToolbarManager As UltraToolbarsManager) As UltraToolbar


        ' The fresh collections created here are replaced at once by the caller's collections, so
        ' the shared fields end up pointing at the passed objects themselves.
        gToolsToInsertColl = New Collection
        gNewPopupButtonsColl = New Collection
        gToolsToInsertColl = pButtonToolColl
        gNewPopupButtonsColl = pNewPopupButtonToolColl

        Dim MyTool As New Tools.Tools(m_AppEngine)

        ' Whatever CreateMyToolbar returns becomes both the shared m_Toolbar and this method's
        ' return value.
        m_Toolbar = MyTool.CreateMyToolbar(pButtonToolColl, pNewButtonTool, pNewPopupButtonToolColl, pToolbar, pToolbarManager)

        m_ToolbarManager = pToolbarManager

        Return m_Toolbar

    End Function

    ''' <summary>
    ''' Ignores pBObject and always returns Nothing; it does not touch the shared toolbar fields.
    ''' </summary>
    Public Function ResetToolbar(ByVal pBObject As Object) As Object

        ResetToolbar = Nothing

    End Function


    '/////////////////////////////////////////////////////////////////////////////
    'New
    '/////////////////////////////////////////////////////////////////////////////
    Public Sub New(ByVal pAppEngine As BusinessLogic.appEngine, _
                    ByVal pMDIParent As Form)

        m_AppEngine = pAppEngine
        m_MDIParent = pMDIParent

        ' The connection string is read only when an engine is supplied. With Nothing the object
        ' is still built, but every Tools object it later creates receives Nothing as its engine.
        If Not m_AppEngine Is Nothing Then
            m_ConnectionString = m_AppEngine.ConnectionBroker
        End If

    End Sub

    ''' <summary>
    ''' Changing the engine affects every later Load call, because each one builds its Tools object
    ''' from m_AppEngine at that moment.
    ''' </summary>
    Public Property AppEngine() As BusinessLogic.appEngine

        Get
            Return m_AppEngine
        End Get

        Set(ByVal Value As BusinessLogic.appEngine)
            m_AppEngine = Value
        End Set

    End Property

    Public Property MDIParent() As Form

        Get
            Return m_MDIParent
        End Get

        Set(ByVal Value As Form)
            m_MDIParent = Value
        End Set

    End Property

End Class
