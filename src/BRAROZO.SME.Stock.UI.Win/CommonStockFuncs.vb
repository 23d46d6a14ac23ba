' Builds the toolbar for each stock screen by taking the stock buttons from Tools, keeping only
' those that the given FormType allows (and, in dbReview mode, that are not blocked), and putting
' the popup buttons in order with mnuNew first. It then passes everything to
' Tools.CreateMyToolbar. The resulting toolbar and its manager are kept in shared fields, which
' ResetToolbar later reuses. TakePostedFigures is a separate helper that copies posted stock
' figures from one level to another.
Imports BRAROZO.SME.Financials.Win.Tools

Public Class CommonStockFuncs

    Enum FormType
        ListView
        StockList
        StockItemNew
        StockItemExisting
        StockCodes
        StockReceived
        StockDispatched
        StockReports
    End Enum

    ''' <summary>
    ''' Because these are Shared, every instance shares one toolbar and manager, and the most recent
    ''' CreateSpecificToolbar call on any instance replaces them.
    ''' </summary>
    Public Shared WithEvents stockToolbar As Infragistics.Win.UltraWinToolbars.UltraToolbar
    Public Shared WithEvents stockToolbarManager As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager

    Private WithEvents m_Events As BRAROZO.SME.Financials.Win.Events.Events
    Private appFinancials As BRAROZO.SME.Financials.BusinessLogic.appEngine
    Private ConnectionString As String

    Public Property AppEngine() As BRAROZO.SME.Financials.BusinessLogic.appEngine
        Get
            Return appFinancials
        End Get
        Set(ByVal Value As BRAROZO.SME.Financials.BusinessLogic.appEngine)
            appFinancials = Value
            ' Unlike the constructor, this setter reads ConnectionBroker with no Nothing check, so
            ' the value assigned must not be Nothing.
            ConnectionString = appFinancials.ConnectionBroker
        End Set
    End Property


    Private ToolsToInsert As New Collection
    ''' <summary>
    ''' This is the collection LoadStockToolbar fills, starting from an empty list on every call.
    ''' </summary>
    Public Property collToolsToInsert() As Collection
        Get
            Return Me.ToolsToInsert
        End Get
        Set(ByVal Value As Collection)
            ToolsToInsert = Value
        End Set
    End Property

    Private newPopupButtonsToInsertColl As New Collection
    Public Property collPopupButtonsToInsert() As Collection
        Get
            Return newPopupButtonsToInsertColl
        End Get
        Set(ByVal Value As Collection)
            newPopupButtonsToInsertColl = Value
        End Set
    End Property

    Public Sub New(ByVal appEngine As BRAROZO.SME.Financials.BusinessLogic.appEngine)
        m_Events = New BRAROZO.SME.Financials.Win.Events.Events
        appFinancials = appEngine
        If Not appFinancials Is Nothing Then ConnectionString = appFinancials.ConnectionBroker
    End Sub

    Public Function LoadStockToolbar(ByVal pToolbar As Infragistics.Win.UltraWinToolbars.UltraToolbar, ByVal pToolbarManager As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager, ByVal Form As FormType)

        ' appFinancials must already be set, because the editing mode is read from it for each
        ' button.
        Dim toolClass As New Tools(appFinancials)

        Dim allHavingToolsColl As Collection = toolClass.CreateStockButtons(False, False)
        Dim toolsCorrect As Boolean
        ToolsToInsert = New Collection
        newPopupButtonsToInsertColl = New Collection

        For Each tool As Infragistics.Win.UltraWinToolbars.ButtonTool In allHavingToolsColl
            toolsCorrect = True
            ' CurrentCompany must be a cContact, or DirectCast throws. For example, in dbReview
            ' mode mnuCredit on a ListView form passes IsStockToolbarItem but is dropped here;
            ' outside dbReview mode it is kept.
            If DirectCast(appFinancials.CurrentCompany, BRAROZO.SME.Contact.cContact).CurrentMode = BRAROZO.SME.EditingMode.dbReview Then
                'Remove all unwanted tools in dbReview mode
                toolsCorrect = IsButtonAvailableInDBReviewMode(tool)
                If toolsCorrect Then
                    If IsStockToolbarItem(tool.Key, Form) Then ToolsToInsert.Add(tool)
                End If
            Else
                If IsStockToolbarItem(tool.Key, Form) Then ToolsToInsert.Add(tool)
            End If
        Next

        ' The popup buttons are not filtered by form type or editing mode; all of them are added.
        Dim allPoupButtonsColl As Collection = toolClass.GetPopupButtonTools

        'Add the 'New' Popup button first.
        For Each tool As Infragistics.Win.UltraWinToolbars.ButtonTool In allPoupButtonsColl
            If tool.Key = BRAROZO.SME.ToolbuttonKey.mnuNew.ToString() Then
                newPopupButtonsToInsertColl.Add(tool)
                Exit For
            End If
        Next
        For Each tool As Infragistics.Win.UltraWinToolbars.ButtonTool In allPoupButtonsColl
            If tool.Key <> BRAROZO.SME.ToolbuttonKey.mnuNew.ToString() Then
                newPopupButtonsToInsertColl.Add(tool)
            End If
        Next

        ' No separate New button is passed; the New entry reaches the toolbar only through the
        ' popup collection.
        CreateSpecificToolbar(ToolsToInsert, Nothing, newPopupButtonsToInsertColl, pToolbar, pToolbarManager)
    End Function

    ''' <summary>
    ''' The parameter is late-bound and is only read for its Key. Any key not listed is allowed, and
    ''' the Boolean result comes back boxed in Object.
    ''' </summary>
    Private Function IsButtonAvailableInDBReviewMode(ByVal toolButton) As Object
        Select Case toolButton.Key
            Case BRAROZO.SME.ToolbuttonKey.mnuCredit.ToString()
                Return False
            Case BRAROZO.SME.ToolbuttonKey.mnuNew.ToString()
                Return False
            Case BRAROZO.SME.ToolbuttonKey.mnuBinTransfer.ToString()
                Return False
            Case BRAROZO.SME.ToolbuttonKey.tbrStockWriteOff.ToString()
                Return False
            Case Else
                Return True
        End Select
    End Function

    ''' <summary>
    ''' Returns False for any key not listed and for any listed key whose form is not named. For
    ''' example, mnuBin gives True for StockDispatched but False for ListView, and tbrStockWriteOff
    ''' is shown only on StockCodes.
    ''' </summary>
    Private Function IsStockToolbarItem(ByVal pKey As String, ByVal Form As FormType) As Boolean
        Select Case pKey
            Case BRAROZO.SME.ToolbuttonKey.tbrNew.ToString()
                If Form = FormType.ListView Or Form = FormType.StockList Then
                    Return True
                End If
            Case BRAROZO.SME.ToolbuttonKey.tbrStockNewItem.ToString()
                If Form = FormType.StockCodes Or Form = FormType.StockItemNew Or Form = FormType.StockItemExisting Then
                    Return True
                End If
            Case BRAROZO.SME.ToolbuttonKey.mnuBin.ToString()
                If Form = FormType.StockCodes Or Form = FormType.StockItemNew Or Form = FormType.StockItemExisting Or Form = FormType.StockDispatched Or Form = FormType.StockReceived Then
                    Return True
                End If
            Case BRAROZO.SME.ToolbuttonKey.mnuCredit.ToString()
                If Form = FormType.ListView Or Form = FormType.StockItemExisting Or Form = FormType.StockList Then
                    Return True
                End If
            Case BRAROZO.SME.ToolbuttonKey.tbrStockWriteOff.ToString()
                If Form = FormType.StockCodes Then
                    Return True
                End If
            Case BRAROZO.SME.ToolbuttonKey.tbrPartNumber.ToString()
                If Form = FormType.ListView Or Form = FormType.StockCodes Or Form = FormType.StockItemNew Or Form = FormType.StockItemExisting Or Form = FormType.StockList Or Form = FormType.StockDispatched Or Form = FormType.StockReports Then
                    Return True
                End If
            Case BRAROZO.SME.ToolbuttonKey.mnuStockTake.ToString()
                If Form = FormType.ListView Or Form = FormType.StockCodes Or Form = FormType.StockItemNew Or Form = FormType.StockItemExisting Or Form = FormType.StockList Or Form = FormType.StockReceived Or Form = FormType.StockReports Then
                    Return True
                End If
            Case BRAROZO.SME.ToolbuttonKey.tbrSupplier.ToString()
                If Form = FormType.ListView Or Form = FormType.StockDispatched Or Form = FormType.StockItemNew Or Form = FormType.StockItemExisting Or Form = FormType.StockReceived Or Form = FormType.StockReports Then
                    Return True
                End If
            Case BRAROZO.SME.ToolbuttonKey.tbrCost.ToString()
                If Form = FormType.StockCodes Or Form = FormType.StockItemNew Or Form = FormType.StockItemExisting Or Form = FormType.StockDispatched Or Form = FormType.StockReceived Then
                    Return True
                End If
            Case BRAROZO.SME.ToolbuttonKey.mnuBinTransfer.ToString()
                If Form = FormType.StockItemNew Or Form = FormType.StockItemExisting Or Form = FormType.StockDispatched Or Form = FormType.StockReceived Then
                    Return True
                End If
        End Select
        Return False
    End Function

    Public Function CreateSpecificToolbar(ByVal pButtonToolColl As Collection, ByVal pNewButtonTool As Infragistics.Win.UltraWinToolbars.ButtonTool, ByVal pNewPopupButtonToolColl As Collection, ByVal pToolbar As Infragistics.Win.UltraWinToolbars.UltraToolbar, ByVal pToolbarManager As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager) As Infragistics.Win.UltraWinToolbars.UltraToolbar
        Dim tool As New Tools(appFinancials)
        ' The manager is stored only after CreateMyToolbar returns, so the two shared fields
        ' always come from the same call.
        stockToolbar = tool.CreateMyToolbar(pButtonToolColl, pNewButtonTool, pNewPopupButtonToolColl, pToolbar, pToolbarManager)
        stockToolbarManager = pToolbarManager
        Return stockToolbar
    End Function

    Public Function ResetToolbar(ByVal pBObject) As Object
        ' pBObject is ignored and the form type is always ListView. The shared toolbar and manager
        ' must already have been set by an earlier CreateSpecificToolbar call.
        LoadStockToolbar(stockToolbar, stockToolbarManager, FormType.ListView)
    End Function

    ''' <summary>
    ''' Takes a stored level's current level and turnover, which goods in and out and invoices
    ''' move, into the level a screen shows; its other fields keep the screen's unsaved edits.
    ''' </summary>
    Public Shared Sub TakePostedFigures(ByVal shown As cStockLevel, ByVal stored As cStockLevel)
        shown.CurrentLevel = stored.CurrentLevel
        ' Quantities and turnover are copied for the same four periods, so the two sets always
        ' come from the same stored level.
        shown.QtyTP = stored.QtyTP : shown.QtyTY = stored.QtyTY : shown.QtyLY = stored.QtyLY : shown.QtyAT = stored.QtyAT
        shown.ToTP = stored.ToTP : shown.ToTY = stored.ToTY : shown.ToLY = stored.ToLY : shown.ToAT = stored.ToAT
    End Sub
End Class
