' A user control around the cmbStock grid combo that lists stock items and reports which one the
' user picks. Assigning setAppEngine stores the engine and its ConnectionBroker string, then fills
' a cStockList from it. When AllowNonStockItem is set, a "*" placeholder row goes first; the list
' is then bound and the columns laid out. Picking a row stores that cStock in setStockBO and
' raises the selected event on the shared events object. A shared stock-change event calls
' RefreshList, which reuses the stored connection string and engine, so setAppEngine must run
' first.
Imports BRAROZO.SME.Financials.BusinessLogic


Public Class StockListDropDown

    ''' <summary>
    ''' Shared by every instance, so all dropdowns raise their selection through the same events
    ''' object; FireStockItemSelectedEvent passes no data, so listeners read setStockBO themselves.
    ''' </summary>
    Public Shared WithEvents m_Events As New Financials.Win.Events.Events

    Private appFinancials As appEngine 'Current Instance of Financials BOM objects
    Private connectionString As String
    Private mStockBObject As Object
    ''' <summary>
    ''' Read only while the list loads, so it must be set before setAppEngine or RefreshList for the
    ''' placeholder row to appear.
    ''' </summary>
    Private m_AllowNonStock As Boolean
    ''' <summary>
    ''' One list instance is cleared and refilled in place, so the combo stays bound to the same
    ''' object across refreshes.
    ''' </summary>
    Dim stockList As New cStockList


    Public Sub New()
        MyBase.new()
        InitializeComponent()

        ' Subscribes to a shared event; the Disposed handler removes it, otherwise the shared
        ' event would keep referencing this control and keep calling RefreshList.
        AddHandler Financials.Win.Events.Events.OnStockItemChangeEvent, AddressOf RefreshList

    End Sub

    ''' <summary>
    ''' Holds the last selected item as Object, so callers cast it to cStock; cmbStock_RowSelected
    ''' assigns it.
    ''' </summary>
    Public Property setStockBO() As Object
        Get
            Return Me.mStockBObject
        End Get
        Set(ByVal Value As Object)
            Me.mStockBObject = Value
        End Set
    End Property

    Public Property AllowNonStockItem() As Boolean
        Get
            Return Me.m_AllowNonStock
        End Get
        Set(ByVal value As Boolean)
            Me.m_AllowNonStock = value
        End Set
    End Property

    Public Property setAppEngine() As appEngine
        Get
            Return Me.appFinancials
        End Get
        Set(ByVal Value As appEngine)
            Me.appFinancials = Value
            ' Assigning Nothing only clears the engine; the bound list and connection string keep
            ' their earlier values.
            If Not Me.appFinancials Is Nothing Then
                Me.connectionString = Me.appFinancials.ConnectionBroker

                Me.stockList.Clear()
                Me.stockList.Populate(Me.connectionString)
                ' Builds a placeholder with Code "*", StockID -1 and VAT code and nominal account
                ' from the STK defaults, inserted at index 0 so it shows first.
                If Me.AllowNonStockItem Then
                    Dim stockItem As New cStock
                    stockItem.Code = "*"
                    stockItem.StockID = -1
                    stockItem.VatCode = Me.appFinancials.GetVatCode(Me.appFinancials.GetDefault(BRAROZO.SME.DefaultsType.STK, BRAROZO.SME.DefaultsSubType.STKVAT).DefaultValue)
                    stockItem.NominalAccount = Me.appFinancials.GetNominalAccount(Me.appFinancials.GetDefault(BRAROZO.SME.DefaultsType.STK, BRAROZO.SME.DefaultsSubType.STKACCT).DefaultValue)
                    stockItem.Description = "<Non Stock Item>"
                    Me.stockList.Insert(0, stockItem)
                End If
                ' Binding comes before setupGridColumns because the band's columns come from the
                ' data source.
                Me.cmbStock.DataSource = Me.stockList
                Me.setupGridColumns()

            End If
        End Set
    End Property


    ''' <summary>
    ''' Keeps Code (width 100, first) and Description (width 300, second), matching keys
    ''' case-insensitively through UCase, and hides every other column.
    ''' </summary>
    Private Sub setupGridColumns()
        Dim c As Integer
        Dim strColumnName As String
        Dim intCols As Integer

        With Me.cmbStock.DisplayLayout.Bands(0)

            intCols = .Columns.Count
            For c = 0 To intCols - 1
                strColumnName = UCase(.Columns(c).Key)

                Select Case strColumnName
                    Case "CODE"
                        .Columns(c).Width = 100
                        .Columns(c).Header.VisiblePosition = 0
                    Case "DESCRIPTION"
                        .Columns(c).Width = 300
                        .Columns(c).Header.VisiblePosition = 1
                    Case Else
                        .Columns(c).Hidden = True
                End Select
            Next c
        End With
        Me.cmbStock.DisplayMember = "Code"


    End Sub

    Private Sub cmbStock_RowSelected(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.RowSelectedEventArgs) Handles cmbStock.RowSelected
        If Not (e.Row Is Nothing) Then
            ' ListIndex is the row's position in the bound cStockList, so with AllowNonStockItem
            ' on, index 0 yields the placeholder.
            Me.setStockBO = CType(CType(Me.cmbStock.DataSource, cStockList).Item(e.Row.ListIndex), cStock)
            Me.m_Events.FireStockItemSelectedEvent()
        End If
    End Sub

    Private Sub cmbStock_BeforeDropDown(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles cmbStock.BeforeDropDown
        Me.cmbStock.DisplayLayout.Grid.DisplayLayout.Bands(0).Columns("Code").PerformAutoResize(Infragistics.Win.UltraWinGrid.PerformAutoSizeType.VisibleRows)
        Me.cmbStock.DisplayLayout.Grid.DisplayLayout.Bands(0).Columns("Description").PerformAutoResize(Infragistics.Win.UltraWinGrid.PerformAutoSizeType.VisibleRows)
        ' Dropdown, close-up and leaving the control all reset the display to the code, undoing
        ' any SetDisplayMember("DESCRIPTION") call.
        Me.SetDisplayMember("CODE")
    End Sub

    Private Sub cmbStock_InitializeLayout(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles cmbStock.InitializeLayout
        With cmbStock
            .DropDownWidth = -1 'Set this to -1 so the width can be automatically sized. 
        End With
    End Sub

    Private Sub cmbStock_AfterCloseUp(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.DropDownEventArgs) Handles cmbStock.AfterCloseUp
        Me.SetDisplayMember("CODE")
    End Sub


    Private Sub cmbStock_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbStock.Leave
        Me.SetDisplayMember("CODE")
    End Sub

    ''' <summary>
    ''' Only the exact string "CODE" picks the code column; any other key, including "code", picks
    ''' the description. The chosen column gets the ascending sort indicator and the other none.
    ''' </summary>
    Public Sub SetDisplayMember(ByVal columnKey As String)
        If columnKey = "CODE" Then
            Me.cmbStock.DisplayMember = "CODE"
            Me.cmbStock.DisplayLayout.Bands(0).Columns("CODE").SortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.Ascending
            Me.cmbStock.DisplayLayout.Bands(0).Columns("DESCRIPTION").SortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.None
        Else
            Me.cmbStock.DisplayMember = "DESCRIPTION"
            Me.cmbStock.DisplayLayout.Bands(0).Columns("DESCRIPTION").SortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.Ascending
            Me.cmbStock.DisplayLayout.Bands(0).Columns("CODE").SortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.None
        End If
    End Sub

    Private Sub StockListDropDown_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        'Remove Handlers
        RemoveHandler Financials.Win.Events.Events.OnStockItemChangeEvent, AddressOf RefreshList
    End Sub

    ''' <summary>
    ''' Repeats the setAppEngine load without rebinding, then refreshes the rows and fires
    ''' InitializeRow for each.
    ''' </summary>
    Public Sub RefreshList()
        Me.stockList.Clear()
        Me.stockList.Populate(Me.connectionString)
        If Me.AllowNonStockItem Then
            Dim stockItem As New cStock
            stockItem.Code = "*"
            stockItem.StockID = -1
            stockItem.VatCode = Me.appFinancials.GetVatCode(Me.appFinancials.GetDefault(BRAROZO.SME.DefaultsType.STK, BRAROZO.SME.DefaultsSubType.STKVAT).DefaultValue)
            stockItem.NominalAccount = Me.appFinancials.GetNominalAccount(Me.appFinancials.GetDefault(BRAROZO.SME.DefaultsType.STK, BRAROZO.SME.DefaultsSubType.STKACCT).DefaultValue)
            stockItem.Description = "<Non Stock Item>"
            Me.stockList.Insert(0, stockItem)
        End If
        Me.cmbStock.Rows.Refresh(Infragistics.Win.UltraWinGrid.RefreshRow.FireInitializeRow)
    End Sub
End Class
