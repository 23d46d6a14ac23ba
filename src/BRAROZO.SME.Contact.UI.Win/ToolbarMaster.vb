' Builds the toolbar shown for customer, supplier, bank, company and contact-category screens.
' Each loader asks Tools for that screen's buttons and its "New" popup buttons, puts the screen's
' own "New" button first, and has Tools build the toolbar. The resulting toolbar, its manager and
' both button collections are stored in Shared fields, so the most recent load from any instance
' is what every instance sees. ResetToolbar rebuilds from those stored fields, so a loader must
' run before it.
Imports Infragistics.Win.UltraWinToolbars
Imports BRAROZO.SME.Financials.Win.Events

Public Class ToolbarMaster
    Private WithEvents m_Events As New Events
    ''' <summary>
    ''' Shared across all instances and overwritten by every loader and by CreateSpecificToolbar;
    ''' ResetToolbar reads these as its target toolbar and manager.
    ''' </summary>
    Public Shared WithEvents m_Toolbar As Infragistics.Win.UltraWinToolbars.UltraToolbar
    Public Shared WithEvents m_ToolbarManager As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager
    Private m_AppEngine As BRAROZO.SME.Financials.BusinessLogic.appEngine
    Private m_ConnectionString As String
    ''' <summary>
    ''' Shared record of the last loaded main and popup button collections.
    ''' LoadContactCategoryToolbar stores its collections in the opposite roles; see there.
    ''' </summary>
    Public Shared gToolsToInsertColl As New Collection
    Public Shared gNewPopupButtonsColl As New Collection

    Public Property AppEngine() As BRAROZO.SME.Financials.BusinessLogic.appEngine
        Get
            Return m_AppEngine
        End Get
        Set(ByVal Value As BRAROZO.SME.Financials.BusinessLogic.appEngine)
            m_AppEngine = Value
        End Set
    End Property

    Public Sub New(ByVal pAppEngine As BRAROZO.SME.Financials.BusinessLogic.appEngine)
        m_AppEngine = pAppEngine
        If Not m_AppEngine Is Nothing Then
            m_ConnectionString = m_AppEngine.ConnectionBroker
        End If
    End Sub

    ''' <summary>
    ''' Customer screen: customer buttons plus the popup list with Contact_New moved first.
    ''' </summary>
    Public Function LoadCustomerToolbar(ByVal pToolbar As Infragistics.Win.UltraWinToolbars.UltraToolbar, _
                                        ByVal pToolbarManager As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager)

        Dim oTools As New BRAROZO.SME.Financials.Win.Tools.Tools(m_AppEngine)
        Dim oToolColl As New Microsoft.VisualBasic.Collection
        Dim oNewToolColl As New Collection
        Dim oPopupButtonToolColl As Collection
        Dim oNewButtonTool As Infragistics.Win.UltraWinToolbars.ButtonTool = Nothing

        oToolColl = oTools.CreateCustomerButtons(True, False)

        oPopupButtonToolColl = oTools.GetPopupButtonTools()
        ' The key string comes from the enum name, so it must match the Key that Tools gave the
        ' button.
        oNewToolColl = Me.CreateNewPopupButtons(oPopupButtonToolColl, BRAROZO.SME.ToolbuttonKey.Contact_New.ToString())

        m_Toolbar = oTools.CreateMyToolbar(oToolColl, oNewButtonTool, oNewToolColl, _
                                                   pToolbar, pToolbarManager)
        m_ToolbarManager = pToolbarManager

        ' The new collections are replaced at once, so the shared fields end up as the same
        ' collection objects passed to the toolbar, not copies.
        gToolsToInsertColl = New Collection
        gNewPopupButtonsColl = New Collection

        gToolsToInsertColl = oToolColl
        gNewPopupButtonsColl = oNewToolColl

    End Function

    ''' <summary>
    ''' Same flow as the customer loader, with bank buttons and Banks_New first.
    ''' </summary>
    Public Function LoadBanksToolbar(ByVal pToolbar As Infragistics.Win.UltraWinToolbars.UltraToolbar, _
                                        ByVal pToolbarManager As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager)
        Dim oTools As New BRAROZO.SME.Financials.Win.Tools.Tools(m_AppEngine)
        Dim oToolColl As New Collection
        Dim oPopupButtonToolColl As Collection
        Dim oNewButtonTool As Infragistics.Win.UltraWinToolbars.ButtonTool = Nothing
        Dim oNewToolColl As New Collection

        oToolColl = oTools.CreateBankButtons(True, False)

        oPopupButtonToolColl = oTools.GetPopupButtonTools()
        oNewToolColl = Me.CreateNewPopupButtons(oPopupButtonToolColl, BRAROZO.SME.ToolbuttonKey.Banks_New.ToString())

        m_Toolbar = oTools.CreateMyToolbar(oToolColl, oNewButtonTool, oNewToolColl, _
                                                   pToolbar, pToolbarManager)
        m_ToolbarManager = pToolbarManager


        gToolsToInsertColl = New Collection
        gNewPopupButtonsColl = New Collection

        gToolsToInsertColl = oToolColl
        gNewPopupButtonsColl = oNewToolColl

    End Function


    ''' <summary>
    ''' Same flow as the customer loader, with supplier buttons and Supplier_New first.
    ''' </summary>
    Public Function LoadSupplierToolbar(ByVal pToolbar As Infragistics.Win.UltraWinToolbars.UltraToolbar, _
                                        ByVal pToolbarManager As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager)
        Dim oTools As New BRAROZO.SME.Financials.Win.Tools.Tools(m_AppEngine)
        Dim oToolColl As New Collection
        Dim oPopupButtonToolColl As Collection
        Dim oNewButtonTool As Infragistics.Win.UltraWinToolbars.ButtonTool = Nothing
        Dim oNewToolColl As New Collection

        oToolColl = oTools.CreateSupplierButtons(True, False)
        oPopupButtonToolColl = oTools.GetPopupButtonTools()
        oNewToolColl = Me.CreateNewPopupButtons(oPopupButtonToolColl, BRAROZO.SME.ToolbuttonKey.Supplier_New.ToString())

        m_Toolbar = oTools.CreateMyToolbar(oToolColl, oNewButtonTool, oNewToolColl, _
                                                   pToolbar, pToolbarManager)
        m_ToolbarManager = pToolbarManager


        gToolsToInsertColl = New Collection
        gNewPopupButtonsColl = New Collection

        gToolsToInsertColl = oToolColl
        gNewPopupButtonsColl = oNewToolColl
    End Function

    ''' <summary>
    ''' Company screen: showButton is passed straight to CreateCompanyButtons; the Company key is
    ''' moved first in the popup list.
    ''' </summary>
    Public Function LoadCompanyToolbar(ByVal pToolbar As Infragistics.Win.UltraWinToolbars.UltraToolbar, _
                                        ByVal pToolbarManager As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager, _
                                        Optional ByVal showButton As String = "")

        Dim oTools As New BRAROZO.SME.Financials.Win.Tools.Tools(m_AppEngine)
        Dim oToolColl As Microsoft.VisualBasic.Collection
        Dim oPopupButtonToolColl As Collection
        Dim oNewButtonTool As Infragistics.Win.UltraWinToolbars.ButtonTool = Nothing
        Dim oNewToolColl As New Collection

        oToolColl = oTools.CreateCompanyButtons(False, showButton)
        oPopupButtonToolColl = oTools.GetPopupButtonTools()

        oNewToolColl = Me.CreateNewPopupButtons(oPopupButtonToolColl, BRAROZO.SME.ToolbuttonKey.Company.ToString())

        m_Toolbar = oTools.CreateMyToolbar(oToolColl, oNewButtonTool, oNewToolColl, _
                                                   pToolbar, pToolbarManager)
        m_ToolbarManager = pToolbarManager

        gToolsToInsertColl = New Collection
        gNewPopupButtonsColl = New Collection

        gToolsToInsertColl = oToolColl
        gNewPopupButtonsColl = oNewToolColl

    End Function


    Private Function IsOtherToolbarItem(ByVal pKey As String) As Boolean
        Dim bIsOtherItem As Boolean = False

        Return bIsOtherItem


    End Function


    ''' <summary>
    ''' The category buttons from Tools go in the main-button slot, and the popup list, reordered
    ''' the same way as CreateNewPopupButtons with Contact_New or Supplier_New first, goes in the
    ''' popup slot.
    ''' </summary>
    Public Function LoadContactCategoryToolbar(ByVal pToolbar As Infragistics.Win.UltraWinToolbars.UltraToolbar, _
                                            ByVal pToolbarManager As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager, ByVal Customer As Boolean)
        Dim oTools As New BRAROZO.SME.Financials.Win.Tools.Tools(m_AppEngine)
        Dim oToolColl As Collection
        Dim oPopupButtonToolColl As Collection
        Dim oNewButtonTool As Infragistics.Win.UltraWinToolbars.ButtonTool = Nothing
        Dim oPopupbtnTool As Infragistics.Win.UltraWinToolbars.ButtonTool
        Dim oNewToolColl As Collection

        oNewToolColl = New Microsoft.VisualBasic.Collection
        oToolColl = New Microsoft.VisualBasic.Collection


        If Customer = True Then
            oNewToolColl = oTools.CreateCustomerCategoryButtons()
        Else
            oNewToolColl = oTools.CreateSupplierCategoryButtons()
        End If

        oPopupButtonToolColl = oTools.GetPopupButtonTools()


        'First Add the New Customer Button
        For Each oPopupbtnTool In oPopupButtonToolColl
            If Customer = True Then
                If oPopupbtnTool.Key = BRAROZO.SME.ToolbuttonKey.Contact_New.ToString Then
                    oToolColl.Add(oPopupbtnTool)
                    Exit For
                End If
            Else
                If oPopupbtnTool.Key = BRAROZO.SME.ToolbuttonKey.Supplier_New.ToString() Then
                    oToolColl.Add(oPopupbtnTool)
                    Exit For
                End If
            End If
        Next

        For Each oPopupbtnTool In oPopupButtonToolColl
            If Customer = True Then
                If Not oPopupbtnTool.Key = BRAROZO.SME.ToolbuttonKey.Contact_New.ToString Then
                    oToolColl.Add(oPopupbtnTool)
                End If
            Else
                If Not oPopupbtnTool.Key = BRAROZO.SME.ToolbuttonKey.Supplier_New.ToString() Then
                    oToolColl.Add(oPopupbtnTool)
                End If
            End If
        Next

        ' Goes through CreateSpecificToolbar, which also updates the shared toolbar and manager.
        Me.CreateSpecificToolbar(oNewToolColl, oNewButtonTool, oToolColl, pToolbar, pToolbarManager)


        gToolsToInsertColl = New Collection
        gNewPopupButtonsColl = New Collection

        ' Here gToolsToInsertColl holds the category buttons and gNewPopupButtonsColl holds the
        ' reordered popups.
        gToolsToInsertColl = oNewToolColl
        gNewPopupButtonsColl = oToolColl


    End Function

    ''' <summary>
    ''' Builds a toolbar from collections the caller has already prepared, records it and its
    ''' manager in the shared fields, and returns it.
    ''' </summary>
    Public Function CreateSpecificToolbar(ByVal pButtonToolColl As Microsoft.VisualBasic.Collection, _
                                        ByVal pNewButtonTool As Infragistics.Win.UltraWinToolbars.ButtonTool, _
                                        ByVal pNewPopupButtonToolColl As Collection, _
                                        ByVal pToolbar As Infragistics.Win.UltraWinToolbars.UltraToolbar, _
                                        ByVal pToolbarManager As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager) _
                                        As Infragistics.Win.UltraWinToolbars.UltraToolbar

        Dim oTools As New BRAROZO.SME.Financials.Win.Tools.Tools(m_AppEngine)

        m_Toolbar = oTools.CreateMyToolbar(pButtonToolColl, pNewButtonTool, _
                                                   pNewPopupButtonToolColl, pToolbar, pToolbarManager)
        m_ToolbarManager = pToolbarManager
        Return m_Toolbar

    End Function

    ''' <summary>
    ''' Reloads the customer, supplier or bank toolbar into the last stored toolbar and manager.
    ''' Matching is by exact runtime type; any other type changes nothing. pBObject must not be
    ''' Nothing, because GetType is called on it.
    ''' </summary>
    Public Function ResetToolbar(ByVal pBObject As Object)
        Dim oCustomer As New cCustomer(m_ConnectionString)
        Dim oSupplier As New cSupplier(m_ConnectionString)
        Dim oBank As New cBank(m_ConnectionString)

        If pBObject.GetType Is oCustomer.GetType Then
            Me.LoadCustomerToolbar(m_Toolbar, m_ToolbarManager)
        ElseIf pBObject.GetType Is oSupplier.GetType Then
            Me.LoadSupplierToolbar(m_Toolbar, m_ToolbarManager)
        ElseIf pBObject.GetType Is oBank.GetType Then
            Me.LoadBanksToolbar(m_Toolbar, m_ToolbarManager)
        End If
    End Function

    ''' <summary>
    ''' Returns a new collection with the first button whose Key equals buttonKey first, then the
    ''' rest in their original order. For example, keys [A, Contact_New, B] with Contact_New give
    ''' [Contact_New, A, B]. A missing key leaves the order unchanged, and later duplicates of the
    ''' key are dropped. The input collection is not modified.
    ''' </summary>
    Public Function CreateNewPopupButtons(ByRef newPopupButtons As Collection, ByVal buttonKey As String) As Collection
        Dim oPopupbtnTool As Infragistics.Win.UltraWinToolbars.ButtonTool
        Dim oPopupButtonToolColl As New Collection

        'First Add the New Customer Button
        For Each oPopupbtnTool In newPopupButtons
            If oPopupbtnTool.Key = buttonKey Then
                oPopupButtonToolColl.Add(oPopupbtnTool)
                Exit For
            End If
        Next

        For Each oPopupbtnTool In newPopupButtons
            If Not oPopupbtnTool.Key = buttonKey Then
                oPopupButtonToolColl.Add(oPopupbtnTool)
            End If
        Next

        Return oPopupButtonToolColl

    End Function

    Public Function ResetOriginalToolbar()

    End Function

    Public Sub Dispose()

    End Sub

End Class
