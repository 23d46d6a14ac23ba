' Builds toolbars for bank screens and updates a bank account's transactions-posted flag. Each
' Load*Toolbar method gets button sets from a Tools instance, orders the popup buttons, and calls
' CreateSpecificToolbar. It then stores its collections in the shared gToolsToInsertColl and
' gNewPopupButtonsColl, so the most recent call from any instance wins. CreateSpecificToolbar
' keeps the resulting toolbar and its manager in shared fields too. The two SetTransactionsFlag
' overloads look up an account by nominal ID, make sure OldNominalAccount is filled, and save it
' by two different routes.
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Financials.Win.Tools
Imports Infragistics.Win.UltraWinToolbars
Imports BRAROZO.SME.Codes
Imports BRAROZO.SME.Ledger
Imports BRAROZO.SME



Public Class CommonBankFuncs

    ''' <summary>
    ''' Shared, so the toolbar and manager from the latest CreateSpecificToolbar call on any
    ''' instance replace these.
    ''' </summary>
    Public Shared WithEvents m_ToolbarManager As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager
    Public Shared WithEvents m_Toolbar As Infragistics.Win.UltraWinToolbars.UltraToolbar

    Private m_ConnectionString As String
    Private m_MDIParent As Form
    Private m_AppEngine As appEngine

    Public Shared gToolsToInsertColl As Collection = New Collection
    Public Shared gNewPopupButtonsColl As Collection = New Collection

    Public Sub New(ByVal pAppEngine As appEngine, ByVal pMDIParent As Form)
        m_AppEngine = pAppEngine
        m_MDIParent = pMDIParent
        ' The connection string is captured only here; the AppEngine setter does not refresh it,
        ' so SetTransactionsFlag keeps using this value.
        If m_AppEngine Is Nothing = False Then m_ConnectionString = m_AppEngine.ConnectionBroker
    End Sub

    Public Property AppEngine() As appEngine
        Get
            Return m_AppEngine
        End Get
        Set(ByVal Value As appEngine)
            m_AppEngine = Value
        End Set
    End Property

    ''' <summary>
    ''' Bank chooses between the bank and the general receipts-and-payments button sets; IsOpenedFor
    ''' is passed through unchanged.
    ''' </summary>
    Public Function LoadReceiptsAndPaymentsToolbar(ByVal pToolbar As UltraToolbar, ByVal pToolbarManager As UltraToolbarsManager, ByVal Bank As Boolean, ByVal IsOpenedFor As Integer)
        Dim oTool As BRAROZO.SME.Financials.Win.Tools.Tools = New BRAROZO.SME.Financials.Win.Tools.Tools(m_AppEngine)
        Dim colRedirectButtons As Collection = New Collection()
        Dim colNewPopupButtons As Collection = New Collection()

        If Bank = True Then
            colRedirectButtons = oTool.CreateBankReceiptsAndPaymentsButtons(IsOpenedFor)
        Else
            colRedirectButtons = oTool.CreateReceiptsAndPaymentsButtons(IsOpenedFor)
        End If

        Dim popupbtnColl As Collection = oTool.GetPopupButtonTools()
        ' Only popup tools keyed NewPopupKey.bAdd are kept. For Each As ButtonTool throws an
        ' InvalidCastException if the collection holds any other type.
        For Each popupbtn As ButtonTool In popupbtnColl
            If popupbtn.Key = BRAROZO.SME.NewPopupKey.bAdd.ToString Then
                colNewPopupButtons.Add(popupbtn)
            End If
        Next

        Dim buttontoolNew As ButtonTool
        CreateSpecificToolbar(colRedirectButtons, buttontoolNew, colNewPopupButtons, pToolbar, pToolbarManager)

        ' The shared fields end up referencing this call's own collections, not copies of them.
        gToolsToInsertColl = New Collection
        gNewPopupButtonsColl = New Collection
        gToolsToInsertColl = colRedirectButtons
        gNewPopupButtonsColl = colNewPopupButtons

    End Function

    Public Function LoadReconcileToolbar(ByVal pToolbar As UltraToolbar, ByVal pToolbarManager As UltraToolbarsManager)
        Dim oTool As BRAROZO.SME.Financials.Win.Tools.Tools = New BRAROZO.SME.Financials.Win.Tools.Tools(m_AppEngine)
        Dim colRedirectButtons As Collection = New Collection()
        Dim colNewPopupButtons As Collection = New Collection()

        colRedirectButtons = oTool.CreateBankReconcileButtons()
        Dim popupbtnColl As Collection = oTool.GetPopupButtonTools()
        ' Moves bReconcileSave to the front and keeps the rest in their original order; for
        ' example, [A, bReconcileSave, B] becomes [bReconcileSave, A, B].
        For Each popupbtn As ButtonTool In popupbtnColl
            If popupbtn.Key = BRAROZO.SME.ToolbuttonKey.bReconcileSave.ToString Then
                colNewPopupButtons.Add(popupbtn)
                Exit For
            End If
        Next
        For Each popupbtn As ButtonTool In popupbtnColl
            If popupbtn.Key <> BRAROZO.SME.ToolbuttonKey.bReconcileSave.ToString Then
                colNewPopupButtons.Add(popupbtn)
            End If
        Next

        Dim buttontoolNew As ButtonTool
        CreateSpecificToolbar(colRedirectButtons, buttontoolNew, colNewPopupButtons, pToolbar, pToolbarManager)

        gToolsToInsertColl = New Collection
        gNewPopupButtonsColl = New Collection
        gToolsToInsertColl = colRedirectButtons
        gNewPopupButtonsColl = colNewPopupButtons
    End Function

    Public Function LoadTransferToolbar(ByVal pToolbar As UltraToolbar, ByVal pToolbarManager As UltraToolbarsManager)
        Dim oTool As BRAROZO.SME.Financials.Win.Tools.Tools = New BRAROZO.SME.Financials.Win.Tools.Tools(m_AppEngine)
        Dim colRedirectButtons As Collection = New Collection()
        Dim colNewPopupButtons As Collection = New Collection()

        colRedirectButtons = oTool.CreateBankTransferButtons()
        Dim popupbtnColl As Collection = oTool.GetPopupButtonTools()
        ' The bTransfer button is placed first, then every other button except bReconcileSave
        ' follows in its original order.
        For Each popupbtn As ButtonTool In popupbtnColl
            If popupbtn.Key = BRAROZO.SME.ToolbuttonKey.bTransfer.ToString Then
                colNewPopupButtons.Add(popupbtn)
                Exit For
            End If
        Next
        For Each popupbtn As ButtonTool In popupbtnColl
            ' For example, [bReconcileSave, A, bTransfer, B] becomes [bTransfer, A, B].
            If popupbtn.Key <> BRAROZO.SME.ToolbuttonKey.bReconcileSave.ToString AndAlso popupbtn.Key <> BRAROZO.SME.ToolbuttonKey.bTransfer.ToString Then
                colNewPopupButtons.Add(popupbtn)
            End If
        Next

        Dim buttontoolNew As ButtonTool
        CreateSpecificToolbar(colRedirectButtons, buttontoolNew, colNewPopupButtons, pToolbar, pToolbarManager)

        gToolsToInsertColl = New Collection
        gNewPopupButtonsColl = New Collection
        gToolsToInsertColl = colRedirectButtons
        gNewPopupButtonsColl = colNewPopupButtons

    End Function


    Public Function CreateSpecificToolbar(ByVal pButtonToolColl As Collection, ByVal pNewButtonTool As ButtonTool, ByVal pNewPopupButtonToolColl As Collection, ByVal pToolbar As UltraToolbar, ByVal pToolbarManager As UltraToolbarsManager) As UltraToolbar
        Dim oTools As BRAROZO.SME.Financials.Win.Tools.Tools = New BRAROZO.SME.Financials.Win.Tools.Tools(m_AppEngine)
        Dim tlb As ToolbarMaster = New ToolbarMaster(m_AppEngine)
        Dim colNewButtons As Collection = New Collection()
        Dim colPopupButtons As Collection = oTools.GetPopupButtonTools()

        ' CreateNewPopupButtons receives the full popup list fetched here, together with the
        ' bReconcileSave key.
        colNewButtons = tlb.CreateNewPopupButtons(colPopupButtons, BRAROZO.SME.ToolbuttonKey.bReconcileSave.ToString)

        ' CreateMyToolbar gets the button collection, the new-button tool and the popup set; its
        ' result is stored in the shared m_Toolbar and also returned.
        m_Toolbar = oTools.CreateMyToolbar(pButtonToolColl, pNewButtonTool, colNewButtons, pToolbar, pToolbarManager)

        m_ToolbarManager = pToolbarManager
        Return m_Toolbar
    End Function

    ''' <summary>
    ''' In this overload TransactionsPosted is set only when bSetTransPostedToTrue is True; the
    ''' account is saved through its own Save either way.
    ''' </summary>
    Public Function SetTransactionsFlag(ByVal iBankNominalID As Integer, ByVal bSetTransPostedToTrue As Boolean)
        Dim oBankAcct As cBankAccount
        Dim oBankAcctList As cBankAccountList = New cBankAccountList
        Dim oNominalAcct As cNominalAccount = New cNominalAccount(m_ConnectionString)

        ' Only the first account returned is used; if none match the ID, nothing is changed or
        ' saved.
        oBankAcctList.Populate(m_ConnectionString, iBankNominalID, True)
        If oBankAcctList.Count > 0 Then
            oBankAcct = oBankAcctList.Item(0)
        End If

        If oBankAcct Is Nothing = False Then
            ' OldNominalAccount is copied from the current NominalAccount when it is missing or
            ' its AccountID is 0; a non-zero old account is left as it is.
            If oBankAcct.OldNominalAccount Is Nothing Then
                oBankAcct.OldNominalAccount = oBankAcct.NominalAccount
            ElseIf oBankAcct.OldNominalAccount.AccountID = 0 Then
                oBankAcct.OldNominalAccount = oBankAcct.NominalAccount
            End If

            If bSetTransPostedToTrue = True Then
                oBankAcct.TransactionsPosted = True
            End If
            oBankAcct.Save()
        End If


    End Function

    ''' <summary>
    ''' This overload always sets TransactionsPosted to True when an account is found, and it saves
    ''' through AppEngine.SaveBankAccount instead of the account's Save.
    ''' </summary>
    Public Function SetTransactionsFlag(ByVal bIsForTransactions As Boolean, ByVal iBankNominalID As Integer)
        Dim oBankAcct As cBankAccount
        Dim oBankAcctList As cBankAccountList = New cBankAccountList
        Dim oNominalAcct As cNominalAccount = New cNominalAccount(m_ConnectionString)

        oBankAcctList.Populate(m_ConnectionString, iBankNominalID, True)
        If oBankAcctList.Count > 0 Then
            oBankAcct = oBankAcctList.Item(0)
        End If

        If oBankAcct Is Nothing = False Then
            If oBankAcct.OldNominalAccount Is Nothing Then
                oBankAcct.OldNominalAccount = oBankAcct.NominalAccount
            ElseIf oBankAcct.OldNominalAccount.AccountID = 0 Then
                oBankAcct.OldNominalAccount = oBankAcct.NominalAccount
            End If

            oBankAcct.TransactionsPosted = True
            ' Goes through the AppEngine property, so a Nothing engine raises a
            ' NullReferenceException here.
            AppEngine.SaveBankAccount(oBankAcct)
        End If

    End Function


End Class
