Imports infragistics.Win
Imports infragistics.win.UltraWinToolbars
Imports infragistics.win.UltraWinGrid
Imports BRAROZO.SME.Financials
Imports BRAROZO.Core.DataAccess

Public Class CommonLedgerFuncs

    Dim WithEvents m_Events As New Financials.Win.Events.Events
    ''' <summary>
    ''' These shared members are overwritten by every CreateSpecificToolbar call on any
    ''' instance, so they always hold the toolbar from the most recent call.
    ''' </summary>
    Public Shared WithEvents m_Toolbar As Infragistics.Win.UltraWinToolbars.UltraToolbar
    Public Shared WithEvents m_ToolbarManager As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager
    Private m_AppEngine As BusinessLogic.appEngine
    Private m_ConnectionString As String
    Private m_MDIParent As System.Windows.Forms.Form
    ''' <summary>
    ''' Each Load call fills these collections and passes them to CreateSpecificToolbar, and the
    ''' setters let a caller replace them.
    ''' </summary>
    Private ToolsToInsert As New Microsoft.VisualBasic.Collection
    Private newPopupButtonsToInsertColl As New Microsoft.VisualBasic.Collection
    Public Shared gToolsToInsertColl As New Microsoft.VisualBasic.Collection
    Public Shared gNewPopupButtonsColl As New Microsoft.VisualBasic.Collection
    Public Enum FormType
        ListView = 0
        Ledger = 1
        NominalAccountNew = 2
        NominalAccountExisting = 3
        NominalReports = 4
        FixedAssetsDeprec = 5
        PartnersDeprec = 6
        FixedAsset = 7
        Partner = 8
    End Enum

    Public Property AppEngine() As BusinessLogic.appEngine
        Get
            Return m_AppEngine
        End Get
        Set(ByVal Value As BusinessLogic.appEngine)
            m_AppEngine = Value
        End Set
    End Property

    Public Property MDIParent() As Windows.Forms.Form
        Get
            Return m_MDIParent
        End Get
        Set(ByVal Value As Windows.Forms.Form)
            m_MDIParent = Value
        End Set
    End Property

    Public Property collToolsToInsert() As Microsoft.VisualBasic.Collection
        Get
            Return ToolsToInsert
        End Get
        Set(ByVal Value As Microsoft.VisualBasic.Collection)
            ToolsToInsert = Value
        End Set
    End Property

    Public Property collPopupButtonsToInsert() As Microsoft.VisualBasic.Collection
        Get
            Return newPopupButtonsToInsertColl
        End Get
        Set(ByVal Value As Microsoft.VisualBasic.Collection)
            newPopupButtonsToInsertColl = Value
        End Set
    End Property

    Public Sub New(ByVal pAppEngine As financials.BusinessLogic.appEngine, ByVal pMDIParent As System.Windows.Forms.Form)
        m_AppEngine = pAppEngine
        m_MDIParent = pMDIParent
        ' The connection string is set only when an engine is given. The properties can set
        ' AppEngine later, but that does not refresh the connection string.
        If Not (m_AppEngine Is Nothing) Then
            m_ConnectionString = m_AppEngine.ConnectionBroker
        End If
    End Sub

    ''' <summary>
    ''' MDIParent stays Nothing with this constructor unless the property sets it later.
    ''' </summary>
    Public Sub New(ByVal pAppEngine As financials.BusinessLogic.appEngine)
        m_AppEngine = pAppEngine
        If Not (m_AppEngine Is Nothing) Then
            m_ConnectionString = m_AppEngine.ConnectionBroker
        End If
    End Sub

    Public Function LoadJournalEntryToolbar(ByVal pToolbar As Infragistics.Win.UltraWinToolbars.UltraToolbar, ByVal pToolbarManager As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager)
        Dim oTools As New Financials.Win.Tools.Tools(m_AppEngine)
        ' Start by creating all the ButtonTool objects to be inserted to the new toolbar
        Dim newToolsToInsertColl As New Microsoft.VisualBasic.Collection
        ' Add the necessary tools to the new toolbar from the ToolsToInsert collection
        ' in which the required tools were added
        Dim tempPopupButtonsToInsertColl As New Microsoft.VisualBasic.Collection
        ' The collection returned here replaces the empty one created above.
        newToolsToInsertColl = oTools.CreateJournalEntryButtons()

        Dim NewPopupButtonsColl As Microsoft.VisualBasic.Collection = oTools.GetPopupButtonTools
        Dim newPopups As Infragistics.Win.UltraWinToolbars.ButtonTool
        For Each newPopups In NewPopupButtonsColl
            ' Only the NewJournalEntry popup is kept, and no separate new-button tool is
            ' passed on.
            If newPopups.Key = NewPopupKey.NewJournalEntry.ToString Then
                tempPopupButtonsToInsertColl.Add(newPopups, , , )
            End If
        Next
        ' Go to the method-function which will create the Child MDI toolbar
        CreateSpecificToolbar(newToolsToInsertColl, Nothing, tempPopupButtonsToInsertColl, pToolbar, pToolbarManager)
    End Function

    ''' <summary>
    ''' pNewButtonTool may be Nothing, as every loader in this class passes it.
    ''' </summary>
    Public Function CreateSpecificToolbar(ByVal pButtonToolColl As Microsoft.VisualBasic.Collection, ByVal pNewButtonTool As Infragistics.Win.UltraWinToolbars.ButtonTool, ByVal pNewPopupButtonToolColl As Microsoft.VisualBasic.Collection, _
    ByVal pToolbar As Infragistics.Win.UltraWinToolbars.UltraToolbar, ByVal pToolbarManager As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager) As Infragistics.Win.UltraWinToolbars.UltraToolbar


        Dim oTools As New Financials.Win.Tools.Tools(m_AppEngine)
        ' The two assignments below replace these new collections at once, so the shared
        ' fields end up referring to the caller's collections themselves.
        gToolsToInsertColl = New Microsoft.VisualBasic.Collection
        gNewPopupButtonsColl = New Microsoft.VisualBasic.Collection

        gToolsToInsertColl = pButtonToolColl
        gNewPopupButtonsColl = pNewPopupButtonToolColl

        ' The manager is stored only after CreateMyToolbar returns, so if that call throws,
        ' the shared toolbar and manager keep their earlier values.
        m_Toolbar = oTools.CreateMyToolbar(pButtonToolColl, pNewButtonTool, pNewPopupButtonToolColl, pToolbar, pToolbarManager)
        m_ToolbarManager = pToolbarManager
        Return m_Toolbar

    End Function

    Public Function ResetToolbar(ByVal pBObject As Object)
    End Function

    Public Function LoadNominalToolbar(ByVal pToolbar As Infragistics.Win.UltraWinToolbars.UltraToolbar, ByVal pToolbarManager As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager, ByVal Form As FormType)
        Dim oTools As New Financials.Win.Tools.Tools(m_AppEngine)
        ' Start by creating all the ButtonTool objects to be inserted to the new toolbar
        Dim newToolsToInsertColl As Microsoft.VisualBasic.Collection = oTools.CreateNominalButtons(False)
        ' Add the necessary tools to the new toolbar from the ToolsToInsert collection
        ' in which the required tools were added
        Dim newTool As Infragistics.Win.UltraWinToolbars.ButtonTool
        ' ToolsToInsert starts empty on every Load call, so earlier calls add nothing to it.
        ToolsToInsert = New Microsoft.VisualBasic.Collection
        newPopupButtonsToInsertColl = New Microsoft.VisualBasic.Collection
        For Each newTool In newToolsToInsertColl
            If IsNominalToolbarItem(newTool.Key, Form) Then ToolsToInsert.Add(newTool, , , )

        Next


        ' Add here the Popup comps to the toolbar depends on which
        ' form want the particular toolbar
        Dim NewPopupButtonsColl As Microsoft.VisualBasic.Collection = oTools.GetPopupButtonTools
        Dim newPopup As Infragistics.Win.UltraWinToolbars.ButtonTool
        ' Making the first Popup comp with the new child
        For Each newPopup In NewPopupButtonsColl
            If newPopup.Key = NewPopupKey.NewNominalCode.ToString Then
                newPopupButtonsToInsertColl.Add(newPopup, , , )
            End If
        Next
        ' Making the second Popup
        For Each newPopup In NewPopupButtonsColl
            If Not newPopup.Key = NewPopupKey.NewNominalCode.ToString Then
                newPopupButtonsToInsertColl.Add(newPopup, , , )
            End If
        Next


        ' Go to the method-function which will create the Child MDI toolbar
        CreateSpecificToolbar(ToolsToInsert, Nothing, newPopupButtonsToInsertColl, pToolbar, pToolbarManager)
    End Function
    ''' <summary>
    ''' Keys not listed below return False, so a new button from CreateNominalButtons stays
    ''' hidden until it gets a case here. For example, Ledger gets PeriodEnd and Save, ListView
    ''' adds PeriodEndOptions, and NominalAccountExisting gets Save, New, Previous, Next and
    ''' PeriodEndOptions.
    ''' </summary>
    Private Function IsNominalToolbarItem(ByVal pKey As String, ByVal Form As FormType) As Boolean
        Dim bReturn As Boolean
        Select Case pKey
            Case ToolbuttonKey.btnPeriodEnd.ToString
                If Form = FormType.Ledger Or Form = FormType.ListView Then bReturn = True
            Case ToolbuttonKey.btnSave.ToString
                If Form = FormType.Ledger Or Form = FormType.ListView Or Form = FormType.NominalAccountExisting Then bReturn = True
            Case ToolbuttonKey.btnNew.ToString
                If Form = FormType.NominalAccountExisting Or Form = FormType.NominalAccountNew Then bReturn = True
            Case ToolbuttonKey.btnNomAccPrevious.ToString
                If Form = FormType.NominalAccountExisting Or Form = FormType.NominalAccountNew Then bReturn = True
            Case ToolbuttonKey.btnNomAccNext.ToString
                If Form = FormType.NominalAccountExisting Or Form = FormType.NominalAccountNew Then bReturn = True
            Case ToolbuttonKey.btnPeriodEndOptions.ToString
                ' This is the only rule written as an exclusion, so every FormType except
                ' Ledger gets this button, including the rates and report types.
                If Not Form = FormType.Ledger Then bReturn = True
        End Select
        Return bReturn
    End Function

    Public Function LoadNomRatesToolbar(ByVal pToolbar As Infragistics.Win.UltraWinToolbars.UltraToolbar, ByVal pToolbarManager As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager, ByVal Form As FormType)
        Dim oTools As New Financials.Win.Tools.Tools(m_AppEngine)
        ' Start by creating all the ButtonTool objects to be inserted to the new toolbar
        Dim newToolsToInsertColl As Microsoft.VisualBasic.Collection = oTools.CreateNominalRatesButtons()

        ' Add the necessary tools to the new toolbar from the ToolsToInsert collection
        ' in which the required tools were added
        Dim newTool As Infragistics.Win.UltraWinToolbars.ButtonTool
        ' This fills the same instance-level ToolsToInsert as LoadNominalToolbar, starting
        ' from an empty list on every call.
        ToolsToInsert = New Microsoft.VisualBasic.Collection
        newPopupButtonsToInsertColl = New Microsoft.VisualBasic.Collection
        For Each newTool In newToolsToInsertColl
            If IsNomRatesToolbarItem(newTool.Key, Form) Then ToolsToInsert.Add(newTool, , , )

        Next


        ' Add here the Popup comps to the toolbar depends on which
        ' form want the particular toolbar
        Dim NewPopupButtonsColl As Microsoft.VisualBasic.Collection = oTools.GetPopupButtonTools
        Dim newPopup As Infragistics.Win.UltraWinToolbars.ButtonTool
        ' Making the first Popup comp with the new child
        For Each newPopup In NewPopupButtonsColl
            If newPopup.Key = NewPopupKey.NewNominalCode.ToString Then
                newPopupButtonsToInsertColl.Add(newPopup, , , )
            End If
        Next
        ' Making the second Popup
        For Each newPopup In NewPopupButtonsColl
            If Not newPopup.Key = NewPopupKey.NewNominalCode.ToString Then
                newPopupButtonsToInsertColl.Add(newPopup, , , )
            End If
        Next


        ' Go to the method-function which will create the Child MDI toolbar
        CreateSpecificToolbar(ToolsToInsert, Nothing, newPopupButtonsToInsertColl, pToolbar, pToolbarManager)
    End Function
    ''' <summary>
    ''' Keys not listed return False. For example, FixedAssetsDeprec gets Prev, Next, Save and
    ''' DeleteDeprec, while FixedAsset gets Prev, Next, Save and Delete. ListView, Ledger and
    ''' the nominal types get none of these buttons.
    ''' </summary>
    Private Function IsNomRatesToolbarItem(ByVal pKey As String, ByVal Form As FormType) As Boolean
        Dim bReturn As Boolean
        Select Case pKey
            Case ToolbuttonKey.btnNomRatePrev.ToString, ToolbuttonKey.btnNomRateNext.ToString, ToolbuttonKey.btnNomRateSave.ToString
                If Form = FormType.FixedAsset Or Form = FormType.Partner Or Form = FormType.FixedAssetsDeprec Or Form = FormType.PartnersDeprec Then bReturn = True
            Case ToolbuttonKey.btnNomRateDelete.ToString
                If Form = FormType.FixedAsset Or Form = FormType.Partner Then bReturn = True
            Case ToolbuttonKey.btnNomRateDeleteDeprec.ToString
                If Form = FormType.FixedAssetsDeprec Then bReturn = True
            Case ToolbuttonKey.btnNomRateDeletePartnerCapital.ToString
                If Form = FormType.PartnersDeprec Then bReturn = True
        End Select
        Return bReturn
    End Function

End Class
