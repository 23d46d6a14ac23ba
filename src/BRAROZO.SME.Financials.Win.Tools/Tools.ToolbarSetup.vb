' Builds the button tools for a financials window toolbar and places them, with a "New" dropdown,
' on an Infragistics UltraToolbar and its UltraToolbarsManager. NewPopupItems fills m_NewPopupColl
' with the dropdown items, and PersistentToolbar replaces m_SuperCollection with the standing
' Print button; each tool is keyed by an enum member's name. CreateMyToolbar or SetupToolbar then
' registers each tool with the manager before placing it by key on the toolbar or in
' NewSuperPopup, so the collections must be built first. The app engine given to the constructor
' decides whether the goods and service invoice items appear.
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports system.Drawing.Color
Imports Infragistics
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinToolbars
Imports BRAROZO.SME.Financials.Win.Events

Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Codes.Win
Imports BRAROZO.SME.Contact

Imports System.ComponentModel
Imports BRAROZO.SME.Financials.WinForm.wfConst

Partial Public Class Tools


#Region " Class Constants "
#End Region

#Region " Private Member Properties "

#End Region
    Private WithEvents btNominalRatesSaveNew As ButtonTool
    Private WithEvents btNominalRatesSaveClose As ButtonTool
#Region " Public Member Properties "

    ''' <summary>
    ''' Setting this after construction does not refresh m_ConnectionString, which only the
    ''' constructor copies from ConnectionBroker.
    ''' </summary>
    Public Property AppEngine() As appEngine
        Get
            Return m_AppEngine
        End Get
        Set(ByVal Value As appEngine)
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

#End Region


#Region " Public Methods "

    Public Sub New(ByVal pAppEngine As appEngine)
        MyBase.New()

        ' A Nothing engine is accepted but leaves m_AppEngine and the connection string unset, and
        ' NewPopupItems then leaves out the goods and service invoice items.
        If pAppEngine Is Nothing = False Then
            m_AppEngine = pAppEngine
            m_ConnectionString = m_AppEngine.ConnectionBroker
        End If

        ' Created here, whatever the engine, so code reading m_SuperCollection has a collection
        ' even before PersistentToolbar runs.
        m_SuperCollection = New Collection

    End Sub

    ''' <summary>
    ''' Rebuilds m_NewPopupColl from scratch on each call, so calling it again does not hit
    ''' duplicate keys in Collection.Add. Items go in the order below, which SetupNewButton keeps
    ''' within each of its two passes. Customer, supplier, bank and company take keys from
    ''' ToolbuttonKey; the rest take keys from NewPopupKey.
    ''' </summary>
    Public Function NewPopupItems()
        m_NewPopupColl = New Collection

        'Customer

        Me.btNewCustomerForNewBtnForPopup = New ButtonTool(ToolbuttonKey.btNewCustomer.ToString)

        Me.btNewCustomerForNewBtnForPopup.SharedProps.Caption = "New Customer"
        Me.btNewCustomerForNewBtnForPopup.SharedProps.DisplayStyle = ToolDisplayStyle.ImageAndText
        Me.btNewCustomerForNewBtnForPopup.SharedProps.AppearancesSmall.Appearance.Image = Images.Image(ImageName.Customer)
        Me.btNewCustomerForNewBtnForPopup.SharedProps.Category = Category.[New]
        Me.btNewCustomerForNewBtnForPopup.SharedProps.ToolTipText = "New Customer"
        Me.btNewCustomerForNewBtnForPopup.SharedProps.AppearancesSmall.Appearance.BackColor = Transparent
        m_NewPopupColl.Add(btNewCustomerForNewBtnForPopup, ToolbuttonKey.btNewCustomer.ToString)

        ' Supplier

        Me.btNewSupplierForNewBtnForPopup = New ButtonTool(ToolbuttonKey.btNewSupplier.ToString)

        Me.btNewSupplierForNewBtnForPopup.SharedProps.Caption = "New Supplier"
        Me.btNewSupplierForNewBtnForPopup.SharedProps.DisplayStyle = ToolDisplayStyle.ImageAndText
        Me.btNewSupplierForNewBtnForPopup.SharedProps.AppearancesSmall.Appearance.Image = Images.Image(ImageName.Supplier)
        ' Supplier is filed under Creditors rather than New, so SetupNewButton treats it as a
        ' matching item only when Creditors is the requested category.
        Me.btNewSupplierForNewBtnForPopup.SharedProps.Category = Category.Creditors
        Me.btNewSupplierForNewBtnForPopup.SharedProps.ToolTipText = "New Supplier"
        Me.btNewSupplierForNewBtnForPopup.SharedProps.AppearancesSmall.Appearance.BackColor = Transparent
        m_NewPopupColl.Add(btNewSupplierForNewBtnForPopup, ToolbuttonKey.btNewSupplier.ToString)

        ' Bank

        Me.btNewBankForNewBtnForPopup = New ButtonTool(ToolbuttonKey.btNewBank.ToString)

        Me.btNewBankForNewBtnForPopup.SharedProps.Caption = "New Bank"
        Me.btNewBankForNewBtnForPopup.SharedProps.DisplayStyle = ToolDisplayStyle.ImageAndText
        Me.btNewBankForNewBtnForPopup.SharedProps.AppearancesSmall.Appearance.Image = Images.Image(ImageName.Bank)
        Me.btNewBankForNewBtnForPopup.SharedProps.Category = Category.[New]
        Me.btNewBankForNewBtnForPopup.SharedProps.ToolTipText = "New Bank"
        Me.btNewBankForNewBtnForPopup.SharedProps.AppearancesSmall.Appearance.BackColor = Transparent
        m_NewPopupColl.Add(btNewBankForNewBtnForPopup, ToolbuttonKey.btNewBank.ToString)

        ' Stock Item
        AddButtonToNewPopupCollection(btNewStockForNewBtnForPopup, NewPopupKey.NewStock, "New Stock Item", "New Stock Item", ToolDisplayStyle.ImageAndText, Images.Image(ImageName.Stock), Category.Stock)

        ' Journal
        AddButtonToNewPopupCollection(btNewJournalsForNewBtnForPopup, NewPopupKey.NewJournalEntry, "New Journal Entry", "New Journal Entry", ToolDisplayStyle.ImageAndText, Images.Image(ImageName.EnterNominal), Category.Nominal)

        ' Nominal Account
        AddButtonToNewPopupCollection(btNewNominalAccForNewBtnForPopup, NewPopupKey.NewNominalAccount, "New Nominal Account", "New Nominal Account", ToolDisplayStyle.ImageAndText, Images.Image(ImageName.Nominal), Category.Nominal)

        ' Goods Invoice
        If Not m_AppEngine Is Nothing Then
            ' The current company is cast to cContact to read its mode, and CType raises
            ' InvalidCastException if it is another type. In View_Fixed_Assets mode the goods and
            ' service invoice items are left out.
            If (CType(m_AppEngine.CurrentCompany, cContact).CurrentMode = EditingMode.View_Fixed_Assets) = False Then
                AddButtonToNewPopupCollection(btNewGoodsInvoiceForNewBtnForPopup, NewPopupKey.NewGoodsInvoice, "New Trading Invoice", "New Goods Invoice", ToolDisplayStyle.ImageAndText, Images.Image(ImageName.Support), Category.Invoicing)

                ' Service Invoice
                AddButtonToNewPopupCollection(btNewServiceInvoiceForNewBtnForPopup, NewPopupKey.NewServiceInvoice, "New Service Invoice", "New Service Invoice", ToolDisplayStyle.ImageAndText, Images.Image(ImageName.Support), Category.Invoicing)
            End If

        End If

        ' Manual Invoice
        AddButtonToNewPopupCollection(btNewManualInvoiceForNewBtnForPopup, NewPopupKey.NewManual, "New Manual Invoice", "New Manual Invoice", ToolDisplayStyle.ImageAndText, Images.Image(ImageName.Support), Category.Invoicing)

        ' Purchase invoice
        AddButtonToNewPopupCollection(btNewPurchaseInvoiceForNewBtnForPopup, NewPopupKey.NewPurchase, "New Purchase Invoice", "New Purchase Invoice", ToolDisplayStyle.ImageAndText, Images.Image(ImageName.Support), Category.Invoicing)

        ' Company
        Me.btNewCompanyForNewBtnForPopup = New ButtonTool(ToolbuttonKey.btNewCompany.ToString)

        Me.btNewCompanyForNewBtnForPopup.SharedProps.Caption = "New Company"
        Me.btNewCompanyForNewBtnForPopup.SharedProps.DisplayStyle = ToolDisplayStyle.ImageAndText
        Me.btNewCompanyForNewBtnForPopup.SharedProps.AppearancesSmall.Appearance.Image = Images.Image(ImageName.Company)
        Me.btNewCompanyForNewBtnForPopup.SharedProps.Category = Category.[New]
        Me.btNewCompanyForNewBtnForPopup.SharedProps.ToolTipText = "New Company"
        Me.btNewCompanyForNewBtnForPopup.SharedProps.AppearancesSmall.Appearance.BackColor = Transparent
        m_NewPopupColl.Add(btNewCompanyForNewBtnForPopup, ToolbuttonKey.btNewCompany.ToString)

        ' AuditTrailsReport
        AddButtonToNewPopupCollection(btNewAuditTrailsReportForNewBtnForPopup, NewPopupKey.NewAuditTrailsReport, "New Audit Trails Report", "New Audit Trails Report", ToolDisplayStyle.ImageAndText, Images.Image(ImageName.AuditReports), Category.Reports)
    End Function

    ''' <summary>
    ''' ByRef lets the caller's field, such as btNewStockForNewBtnForPopup, end up holding the new
    ''' tool. The caption comes before the tooltip here, while AddButtonToSuperCollection takes the
    ''' tooltip after the image. Reusing a key makes Collection.Add raise ArgumentException.
    ''' </summary>
    Private Sub AddButtonToNewPopupCollection(ByRef pButton As ButtonTool, ByVal eButtonKey As NewPopupKey, ByVal sCaption As String, ByVal sToolTipText As String, ByVal ButtonDisplayStyle As ToolDisplayStyle, ByVal ButtonImage As System.Drawing.Image, ByVal ButtonCategory As Category)

        pButton = New ButtonTool(eButtonKey.ToString)
        pButton.SharedProps.Caption = sCaption
        pButton.SharedProps.ToolTipText = sToolTipText
        pButton.SharedProps.DisplayStyle = ButtonDisplayStyle
        pButton.SharedProps.AppearancesSmall.Appearance.Image = ButtonImage
        pButton.SharedProps.Category = ButtonCategory
        pButton.SharedProps.AppearancesSmall.Appearance.BackColor = Transparent
        m_NewPopupColl.Add(pButton, eButtonKey.ToString)

    End Sub

    ''' <summary>
    ''' Discards whatever m_SuperCollection held, leaving only the Print button, keyed "btPrint".
    ''' </summary>
    Public Function PersistentToolbar()

        m_SuperCollection = New Collection

        Me.btPrint = New ButtonTool(ToolbuttonKey.btPrint.ToString())
        Me.btPrint.SharedProps.DisplayStyle = CType(5, ToolDisplayStyle)
        Me.btPrint.SharedProps.AppearancesSmall.Appearance.Image = Images.Image(ImageName.Print)
        Me.btPrint.SharedProps.ToolTipText = "Print"
        Me.btPrint.SharedProps.Category = Category.Print
        m_SuperCollection.Add(Me.btPrint, ToolbuttonKey.btPrint.ToString)
    End Function

    ''' <summary>
    ''' Follows the same pattern as AddButtonToNewPopupCollection, but adds to m_SuperCollection and
    ''' leaves the back colour as it is.
    ''' </summary>
    Private Sub AddButtonToSuperCollection(ByRef pButton As ButtonTool, ByVal eButtonKey As ToolbuttonKey, ByVal sCaption As String, ByVal ButtonDisplayStyle As ToolDisplayStyle, ByVal ButtonImage As System.Drawing.Image, ByVal sToolTipText As String, ByVal ButtonCategory As Category)

        pButton = New ButtonTool(eButtonKey.ToString)
        pButton.SharedProps.Caption = sCaption
        pButton.SharedProps.DisplayStyle = ButtonDisplayStyle
        pButton.SharedProps.AppearancesSmall.Appearance.Image = ButtonImage
        pButton.SharedProps.ToolTipText = sToolTipText
        pButton.SharedProps.Category = ButtonCategory

        m_SuperCollection.Add(pButton, eButtonKey.ToString)
    End Sub

    ''' <summary>
    ''' Does a linear scan comparing Key, skips Nothing entries and returns False for an empty
    ''' collection. CreateMyToolbar uses it to keep items that are already direct toolbar buttons
    ''' out of the New dropdown.
    ''' </summary>
    Private Function IsKeyInButtonColl(ByVal pColl As Collection, ByVal sKey As String) As Boolean
        Dim pTool As ButtonTool
        For Each pTool In pColl
            If Not pTool Is Nothing AndAlso pTool.Key = sKey Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Rebuilds pToolbar: it unregisters the current tools, re-registers NewSuperPopup and fills it
    ''' from pNewPopupButtonToolColl, then appends each tool from pButtonToolColl with group
    ''' separators where the category changes. Each tool is added to the manager before its key is
    ''' added to the toolbar or popup, because AddTool refers to a tool the manager already holds.
    ''' </summary>
    Public Function CreateMyToolbar(ByVal pButtonToolColl As Collection, ByVal pNewButtonTool As ButtonTool, ByVal pNewPopupButtonToolColl As Collection, ByVal pToolbar As UltraToolbar, ByVal pToolbarManager As UltraToolbarsManager) As UltraToolbar

        Dim bFirst As Boolean = True
        Dim bAddedToggleSep As Boolean
        Dim pNewPopupButtonTool As ButtonTool
        Dim pButtonTool As ButtonTool
        Dim eButtonCat As Tools.Category
        Dim iButtonIDx As Integer
        Dim pToolbarButtonTool As ToolBase

        If pToolbar.Tools.Count > 0 Then
            ' The index wraps to 0 whenever it passes the end, and the loop exits only when the
            ' toolbar's count reaches zero. It therefore depends on each removal from the manager
            ' also removing that tool's instance from this toolbar. For example, with 3 tools,
            ' removing index 0 leaves 2 tools and moves the index to 1, so the loop keeps wrapping
            ' until the toolbar is empty.
            While iButtonIDx < pToolbar.Tools.Count

                pToolbarButtonTool = pToolbar.Tools(iButtonIDx)

                If pToolbarManager.Tools.Exists(pToolbarButtonTool.Key) Then
                    pToolbarManager.Tools.Remove(pToolbarButtonTool)
                End If

                iButtonIDx += 1

                If iButtonIDx >= pToolbar.Tools.Count Then
                    If pToolbar.Tools.Count = 0 Then
                        Exit While
                    End If
                    iButtonIDx = 0
                End If
            End While
            pToolbar.Tools.Clear()
        End If

        ' Removing the popup first keeps the following Add from putting a second tool with the
        ' same key in the manager.
        If pToolbarManager.Tools.Exists(NewSuperPopup.Key) Then
            pToolbarManager.Tools.Remove(NewSuperPopup)
        End If

        pToolbarManager.Tools.Add(NewSuperPopup)

        Dim iNewSuperPopupIdx As Integer
        ' if the popup exists in the current toolbar remove it
        If pToolbar.Tools.Exists(NewSuperPopup.Key) Then
            iNewSuperPopupIdx = pToolbar.Tools.IndexOf(NewSuperPopup.Key)
            pToolbar.Tools.RemoveAt(iNewSuperPopupIdx)
        End If

        pToolbar.Tools.AddTool(NewSuperPopup.Key)

        NewSuperPopup.DropDownArrowStyle = CType(3, DropDownArrowStyle)
        NewSuperPopup.Settings.PopupStyle = CType(2, PopupStyle)
        NewSuperPopup.Settings.IsSideStripVisible = DefaultableBoolean.False

        For Each pNewPopupButtonTool In pNewPopupButtonToolColl
            If Not pNewPopupButtonTool Is Nothing Then
                ' we need to allocate the tools collection
                If Not pToolbarManager.Tools.Exists(pNewPopupButtonTool.Key) Then
                    pToolbarManager.Tools.Add(pNewPopupButtonTool)
                End If

                ' For example, if btNewCustomer is also passed as a direct button, it is
                ' registered but not repeated under New.
                If Not IsKeyInButtonColl(pButtonToolColl, pNewPopupButtonTool.Key) Then
                    NewSuperPopup.Tools.AddTool(pNewPopupButtonTool.Key)
                End If

            End If
        Next

        NewSuperPopup.SharedProps.DisplayStyle = ToolDisplayStyle.ImageAndText
        NewSuperPopup.SharedProps.Caption = "New"

        ' The popup borrows the image and tooltip of its first item; with no items, a plain Object
        ' is set as the image.
        If NewSuperPopup.Tools.Count > 0 Then
            NewSuperPopup.SharedProps.AppearancesSmall.Appearance.Image = NewSuperPopup.Tools(0).SharedProps.AppearancesSmall.Appearance.Image
            NewSuperPopup.SharedProps.ToolTipText = NewSuperPopup.Tools(0).SharedProps.ToolTipText
        Else
            NewSuperPopup.SharedProps.AppearancesSmall.Appearance.Image = New Object
        End If


        ' Unlike the popup loop, this loop does not skip Nothing entries, so a Nothing entry would
        ' raise NullReferenceException on Key.
        For Each pButtonTool In pButtonToolColl


            If Not pToolbarManager.Tools.Exists(pButtonTool.Key) Then
                pToolbarManager.Tools.Add(pButtonTool)
            End If

            If Not pToolbar.Tools.Exists(pButtonTool.Key) Then
                pToolbar.Tools.AddTool(pButtonTool.Key)
            End If

            ' eButtonCat holds the previous button's category, and it starts at 0 so the first
            ' button never triggers this branch. For categories Print, Print, Reports, the third
            ' button starts a new group here, while the first is marked by bFirst below.
            If (pButtonTool.SharedProps.Category <> eButtonCat) And (eButtonCat <> 0) Then
                pToolbar.Tools(pButtonTool.Key).InstanceProps.IsFirstInGroup = True
                bAddedToggleSep = True
                bFirst = False
            End If

            If bFirst = True Then
                pToolbar.Tools(pButtonTool.Key).InstanceProps.IsFirstInGroup = True
                bFirst = False
            End If


            ' If a button's category has the value 0, the next button gets no separator even when
            ' its category differs.
            eButtonCat = CType(pButtonTool.SharedProps.Category, Tools.Category)

        Next


        Return pToolbar

    End Function

    ''' <summary>
    ''' Runs SetupNewButton first, so the New button and dropdown sit ahead of whatever
    ''' SetupStandardToolbar adds.
    ''' </summary>
    Public Function SetupToolbar(ByVal pCategory As Category, ByVal pToolbar As UltraToolbar, ByVal pToolbarManager As UltraToolbarsManager)


        SetupNewButton(pCategory, pToolbar, pToolbarManager)

        SetupStandardToolbar(pCategory, pToolbar, pToolbarManager)

    End Function

    ''' <summary>
    ''' Puts the first button from m_NewButtonColl whose category matches on the toolbar, then the
    ''' NewSuperPopup dropdown. The dropdown lists items of the requested category first and then
    ''' all other items. Unlike CreateMyToolbar, it makes no Exists checks, so it expects a manager
    ''' and toolbar that do not yet hold these keys.
    ''' </summary>
    Private Function SetupNewButton(ByVal pCategory As Category, ByVal pToolbar As UltraToolbar, ByVal pToolbarManager As UltraToolbarsManager)
        Dim pButton As ButtonTool
        ' Exit For means only the first matching button is added, even if several share the
        ' category.
        For Each pButton In m_NewButtonColl
            If pButton.SharedProps.Category = pCategory Then

                pToolbarManager.Tools.Add(pButton)
                pToolbar.Tools.AddTool(pButton.Key)
                Exit For
            End If
        Next

        pToolbarManager.Tools.Add(NewSuperPopup)
        pToolbar.Tools.AddTool(NewSuperPopup.Key)
        NewSuperPopup.SharedProps.Caption = "x"
        NewSuperPopup.SharedProps.DisplayStyle = ToolDisplayStyle.ImageAndText
        NewSuperPopup.Settings.PopupStyle = CType(2, PopupStyle)
        NewSuperPopup.Settings.IsSideStripVisible = DefaultableBoolean.False
        NewSuperPopup.Settings.ToolAppearance.Image = Images.Image(ImageName.Support)

        Dim pNewPopupButtonTool As ButtonTool

        ' In the first pass, items matching pCategory go to the top. For Invoicing, the invoice
        ' items come before Customer, Supplier and the others.
        For Each pNewPopupButtonTool In m_NewPopupColl
            If Not pNewPopupButtonTool Is Nothing Then
                If pNewPopupButtonTool.SharedProps.Category = pCategory Then

                    pToolbarManager.Tools.Add(pNewPopupButtonTool)
                    NewSuperPopup.Tools.AddTool(pNewPopupButtonTool.Key)
                End If
            End If
        Next

        ' The second pass appends every non-matching item. Together, the two passes register each
        ' non-Nothing item once.
        For Each pNewPopupButtonTool In m_NewPopupColl
            If Not pNewPopupButtonTool Is Nothing Then
                If pNewPopupButtonTool.SharedProps.Category <> pCategory Then

                    pToolbarManager.Tools.Add(pNewPopupButtonTool)
                    NewSuperPopup.Tools.AddTool(pNewPopupButtonTool.Key)
                End If
            End If
        Next
    End Function

#End Region


End Class

#Region " Button Enums "
#End Region
#Region " Button Properties "

#End Region

#Region " Responder RoutineS "

#End Region

#Region " Private Methods "

#End Region
