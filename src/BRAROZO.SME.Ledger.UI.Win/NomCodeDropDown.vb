' Provides a drop-down of nominal accounts keyed by analysis code, with a description column,
' loaded through a connection string. The constructor stores the connection string, loads and lays
' out the list, records the list selection and then applies row filters derived from it.
' SetFilters needs both the selection and the band built by ConfigureNomCodeDropDown, so that
' order matters. Choosing a row stores the matching cNominalAccount and fires a shared selection
' event. A shared refresh event reloads and re-filters the list until the control is disposed, and
' several drop-down events restore the code column as the display member.
Option Strict On
Option Explicit On

Imports BRAROZO.SME
Imports BRAROZO.SME.Codes
Imports BRAROZO.SME.Functions
Imports BRAROZO.SME.Ledger
Imports BRAROZO.SME.Financials.Win.Events


Public Class NomCodeDropDown

#Region "Consts"
    ''' <summary>
    ''' These keys are compared against upper-cased column keys in ConfigureNomCodeDropDown, so they
    ''' must stay in upper case to match.
    ''' </summary>
    Public Const KEY_NOMLIST_ANALCODE As String = "ANALYSISCODE"
    Public Const KEY_NOMLIST_DESC As String = "DESCRIPTION"
#End Region

#Region "Enums"
    ''' <summary>
    ''' Only the ClosingAdjustments members produce filters in GetFilters. None, Sales, Purchase,
    ''' Nominal and Stock leave every row visible.
    ''' </summary>
    Public Enum NominalListSelection
        None
        Sales
        Purchase
        Nominal
        Stock
        ClosingAdjustments_ClosingStock
        ClosingAdjustments_ConsumableStock
        ClosingAdjustments_AccruedExpenses
        ClosingAdjustments_WorkInProgress
        ClosingAdjustments_PrePaidExpenses
        ClosingAdjustments_DeferredIncome
    End Enum
#End Region

#Region "Constructor"
    ''' <summary>
    ''' Passing Nothing for the optional selection gives NominalListSelection.None, which means no
    ''' filtering.
    ''' </summary>
    Sub New(ByVal sConnectString As String, Optional ByVal ListSelection As NominalListSelection = Nothing)
        MyBase.New()

        'interim fix
        InitializeComponent()

        ' The connection string must be stored first, because the next two steps read it through
        ' ConnectionString.
        m_sConnectionString = sConnectString
        m_NomAccount = New cNominalAccount(ConnectionString)
        ConfigureNomCodeDropDown()
        ' The selection is set after the columns are built but before SetFilters, which reads it.
        Me.ListSelection = ListSelection
        SetFilters()

        'set up listener...
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnNominalListViewRefresh, AddressOf RefreshList

    End Sub
#End Region

#Region "Public Properties"

    ''' <summary>
    ''' Shared, so every instance fires through this one object and any listener sees selections
    ''' from all drop-downs.
    ''' </summary>
    Public Shared WithEvents m_Events As New BRAROZO.SME.Financials.Win.Events.Events()

    ''' <summary>
    ''' Holds the account from the last selected row. Until a row is picked, it is the account
    ''' created in the constructor.
    ''' </summary>
    Public Property SetNomAccount() As cNominalAccount
        Get
            Return m_NomAccount
        End Get
        Set(ByVal Value As cNominalAccount)
            m_NomAccount = Value
        End Set
    End Property

    Public Property [ListSelection]() As NominalListSelection
        Get
            Return m_ListSelection
        End Get
        Set(ByVal Value As NominalListSelection)
            m_ListSelection = Value
        End Set
    End Property

    Public Property ConnectionString() As String
        Get
            Return m_sConnectionString
        End Get
        Set(ByVal Value As String)
            m_sConnectionString = Value
        End Set
    End Property
#End Region

#Region "Private Members"

    Private m_sConnectionString As String
    Private m_NomAccount As cNominalAccount
    ''' <summary>
    ''' This one instance stays bound as the data source, and RefreshList clears and refills it in
    ''' place.
    ''' </summary>
    Private cNomList As cNominalList = New cNominalList

    Private m_ListSelection As NominalListSelection

#End Region


    Public Sub ConfigureNomCodeDropDown()
        Dim colIndex As Integer
        Dim numColumns As Integer
        Dim colKey As String
        'populate nom list
        cNomList.Populate(ConnectionString, False)
        ultraDropNom.DataSource = cNomList
        ultraDropNom.ValueMember = KEY_NOMLIST_ANALCODE
        ultraDropNom.DisplayMember = KEY_NOMLIST_ANALCODE

        'as there is no predisplay columns property , we'll have to get round this problem by hiding the 
        'columns we dont want to view before displaying the GUI

        With ultraDropNom.DisplayLayout.Bands(0)
            numColumns = .Columns.Count
            For colIndex = 0 To numColumns - 1
                ' Upper-casing lets a column keyed "Description" or "AnalysisCode" match the
                ' constants.
                colKey = UCase(.Columns(colIndex).Key)
                Select Case colKey
                    Case KEY_NOMLIST_DESC, KEY_NOMLIST_ANALCODE
                        .Columns(colIndex).Hidden = False
                    Case Else
                        .Columns(colIndex).Hidden = True
                End Select
            Next colIndex
            ' These steps address the two columns by their exact constant keys, unlike the
            ' case-insensitive loop above.
            .Columns(KEY_NOMLIST_ANALCODE).Header.Caption = "Code"
            .Columns(KEY_NOMLIST_DESC).Header.Caption = "Description"
            .Columns(KEY_NOMLIST_ANALCODE).Width = 60
            .Columns(KEY_NOMLIST_DESC).Width = 200
        End With
        ultraDropNom.DisplayLayout.Bands(0).Columns(KEY_NOMLIST_ANALCODE).Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList
        ultraDropNom.DisplayLayout.Bands(0).Columns(KEY_NOMLIST_ANALCODE).SortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.Ascending
    End Sub

    Private Sub UltraDropNom_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles ultraDropNom.InitializeLayout
        ultraDropNom.DropDownWidth = -1
    End Sub


    Private Sub UltraDropDown1_RowSelected(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.RowSelectedEventArgs) Handles ultraDropNom.RowSelected

        If Not e.Row Is Nothing Then
            ' ListIndex is the row's position in the underlying cNominalList, not its on-screen
            ' position. A sorted or filtered row that is the third item in the list maps to index
            ' 2.
            SetNomAccount = CType(CType(ultraDropNom.DataSource, cNominalList)(e.Row.ListIndex), cNominalAccount)
            m_Events.FireNomAccountSelectedEvent()
        End If
    End Sub

    ''' <summary>
    ''' Both arrays stay Nothing when no case matches. Each matching case builds a one-element group
    ''' filter, and only WorkInProgress also builds a subgroup filter, for a current-assets group
    ''' and a work-in-progress subgroup.
    ''' </summary>
    Private Sub GetFilters(ByRef GroupFilters() As String, ByRef SubGroupFilters() As String)
        Dim cFuns As New BRAROZO.SME.Functions.Functions
        Select Case ListSelection
            Case NominalListSelection.ClosingAdjustments_ClosingStock
                ReDim GroupFilters(0)
                GroupFilters(0) = BRAROZO.SME.Functions.Functions.GetNominalGroupLetter(NominalGroupIndex.STOCK_GROUP)
            Case NominalListSelection.ClosingAdjustments_ConsumableStock
                ReDim GroupFilters(0)
                GroupFilters(0) = BRAROZO.SME.Functions.Functions.GetNominalGroupLetter(NominalGroupIndex.EXPENSE_GROUP)
            Case NominalListSelection.ClosingAdjustments_AccruedExpenses
                ReDim GroupFilters(0)
                GroupFilters(0) = BRAROZO.SME.Functions.Functions.GetNominalGroupLetter(NominalGroupIndex.EXPENSE_GROUP)
            Case NominalListSelection.ClosingAdjustments_DeferredIncome
                ReDim GroupFilters(0)
                GroupFilters(0) = BRAROZO.SME.Functions.Functions.GetNominalGroupLetter(NominalGroupIndex.Income_GROUP)
            Case NominalListSelection.ClosingAdjustments_WorkInProgress
                ReDim GroupFilters(0)
                GroupFilters(0) = BRAROZO.SME.Functions.Functions.GetNominalGroupLetter(NominalGroupIndex.CURRENT_ASSETS_GROUP)
                ReDim SubGroupFilters(0)
                SubGroupFilters(0) = BRAROZO.SME.Functions.Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.WORK_IN_PROGRESS_SUBGROUP)
            Case NominalListSelection.ClosingAdjustments_PrePaidExpenses
                ReDim GroupFilters(0)
                GroupFilters(0) = BRAROZO.SME.Functions.Functions.GetNominalGroupLetter(NominalGroupIndex.EXPENSE_GROUP)
        End Select
    End Sub

    ''' <summary>
    ''' Existing filters are cleared first, so calling this again after a refresh does not stack
    ''' duplicate conditions.
    ''' </summary>
    Private Sub SetFilters()
        Dim FilterCollection As Infragistics.Win.UltraWinGrid.ColumnFiltersCollection
        Dim GroupFilters() As String
        Dim SubGroupFilters() As String
        GetFilters(GroupFilters, SubGroupFilters)
        FilterCollection = ultraDropNom.DisplayLayout.Bands(0).ColumnFilters
        FilterCollection.ClearAllFilters()
        Dim idx As Integer
        If Not GroupFilters Is Nothing Then
            ' The conditions within one column are joined with Or, so a row matching any listed
            ' group letter passes.
            FilterCollection("Group").LogicalOperator = Infragistics.Win.UltraWinGrid.FilterLogicalOperator.Or
            For idx = 0 To UBound(GroupFilters)
                FilterCollection("Group").FilterConditions.Add(Infragistics.Win.UltraWinGrid.FilterComparisionOperator.Equals, GroupFilters(idx))
            Next
        End If
        ' For WorkInProgress, the Group and SubGroup columns both carry filters, so a row is
        ' checked against each of them.
        If Not SubGroupFilters Is Nothing Then
            FilterCollection("SubGroup").LogicalOperator = Infragistics.Win.UltraWinGrid.FilterLogicalOperator.Or
            For idx = 0 To UBound(SubGroupFilters)
                FilterCollection("SubGroup").FilterConditions.Add(Infragistics.Win.UltraWinGrid.FilterComparisionOperator.Equals, SubGroupFilters(idx))
            Next
        End If
        ' Rows that fail the filters are hidden rather than left in the list.
        ultraDropNom.DisplayLayout.Override.RowFilterAction = Infragistics.Win.UltraWinGrid.RowFilterAction.HideFilteredOutRows
        ' Refreshing the rows re-evaluates them against the filters just set.
        ultraDropNom.Rows.Refresh(Infragistics.Win.UltraWinGrid.RefreshRow.FireInitializeRow)
    End Sub

    ''' <summary>
    ''' Reloads from the database and reapplies the filters for the unchanged ListSelection. The
    ''' sort indicator is set again after the reload.
    ''' </summary>
    Private Sub RefreshList()
        cNomList.Clear()
        cNomList.Populate(ConnectionString, False)
        SetFilters()
        ultraDropNom.DisplayLayout.Bands(0).Columns(KEY_NOMLIST_ANALCODE).SortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.Ascending
    End Sub

    ''' <summary>
    ''' Detaching here stops the shared event from reaching a disposed control.
    ''' </summary>
    Private Sub NomCodeDropDown_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnNominalListViewRefresh, AddressOf RefreshList
    End Sub

    Private Sub ultraDropNom_BeforeDropDown(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ultraDropNom.BeforeDropDown
        ' Both visible columns are sized to the rows currently visible just before the list opens.
        ultraDropNom.DisplayLayout.Grid.DisplayLayout.Bands(0).Columns(KEY_NOMLIST_ANALCODE).PerformAutoResize(Infragistics.Win.UltraWinGrid.PerformAutoSizeType.VisibleRows)
        ultraDropNom.DisplayLayout.Grid.DisplayLayout.Bands(0).Columns(KEY_NOMLIST_DESC).PerformAutoResize(Infragistics.Win.UltraWinGrid.PerformAutoSizeType.VisibleRows)
        ' The code column is restored on opening, closing and leaving, so a description display
        ' set by SetDisplayMember lasts only until one of these events.
        ultraDropNom.DisplayMember = KEY_NOMLIST_ANALCODE
    End Sub

    Private Sub ultraDropNom_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ultraDropNom.Leave
        ultraDropNom.DisplayMember = KEY_NOMLIST_ANALCODE
    End Sub

    Private Sub ultraDropNom_AfterCloseUp(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.DropDownEventArgs) Handles ultraDropNom.AfterCloseUp
        ultraDropNom.DisplayMember = KEY_NOMLIST_ANALCODE
    End Sub

    ''' <summary>
    ''' The comparison is case-sensitive. Any other key, including "analysiscode", an unknown key or
    ''' Nothing, switches the display to the description column.
    ''' </summary>
    Public Sub SetDisplayMember(ByVal columnKey As String)
        If columnKey = NomCodeDropDown.KEY_NOMLIST_ANALCODE Then
            ultraDropNom.DisplayMember = NomCodeDropDown.KEY_NOMLIST_ANALCODE
            ultraDropNom.DisplayLayout.Bands(0).Columns(NomCodeDropDown.KEY_NOMLIST_ANALCODE).SortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.Ascending
            ultraDropNom.DisplayLayout.Bands(0).Columns(NomCodeDropDown.KEY_NOMLIST_DESC).SortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.None
        Else
            ultraDropNom.DisplayMember = NomCodeDropDown.KEY_NOMLIST_DESC
            ultraDropNom.DisplayLayout.Bands(0).Columns(NomCodeDropDown.KEY_NOMLIST_DESC).SortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.Ascending
            ultraDropNom.DisplayLayout.Bands(0).Columns(NomCodeDropDown.KEY_NOMLIST_ANALCODE).SortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.None
        End If
    End Sub
End Class
