' Shows two read-only balance grids: one bound to a bank account list and one bound to a locally
' built DataTable of cash-in-hand nominal accounts with their current and reconciled balances. On
' load the table gets its columns, each grid is populated and bound, and the columns are then
' configured by key, with every other column hidden. The refresh button repopulates both sources.
' Because the InitializeLayout handlers set the initialised flags during the first binding, later
' calls refresh the existing rows instead of rebinding. AppEngine must be set before load, since
' it supplies the connection string that every data call uses.
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Functions
Imports BRAROZO.SME.Codes
Imports Infragistics.Win.UltraWinGrid

Public Class BankStats

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#Region "Private Members"

    'APP_ENGINE
    Private m_AppBookkeeping As appEngine
    'CONNECTION STRING
    Private m_ConnectionString As String

    'BANK KEYS
    Private Const KEY_BANK_ACCOUNT As String = "ACCOUNT"
    ''' <summary>
    ''' These keys are compared against upper-cased grid column keys in SetupGridBankColumns, so
    ''' they must stay uppercase. KEY_BANK_ACCOUNT names an unbound column that the layout handler
    ''' adds, not a property of the list.
    ''' </summary>
    Private Const KEY_BANK_NOM_ACCOUNT As String = "NOMINALACCOUNT"
    Private Const KEY_BANK_BALANCE As String = "CURRENTBALANCE"
    Private Const KEY_BANK_REC_BALANCE As String = "RECONCILEDBALANCE"

    'CASH KEYS
    Private Const KEY_CASH_ACCOUNT As String = "DESCRIPTION"
    Private Const KEY_CASH_BALANCE As String = "NOMBALANCE"
    ''' <summary>
    ''' Has the same text as KEY_BANK_REC_BALANCE, but here it names a column of m_CashTable, which
    ''' CreateDataTable defines.
    ''' </summary>
    Private Const KEY_CASH_REC_BALANCE As String = "RECONCILEDBALANCE"

    'BOOLEAN CONTROLS 
    Private m_InitialisedBankGrid As Boolean
    ''' <summary>
    ''' The InitializeLayout handlers set these flags on first binding. The Configure methods read
    ''' them to choose between setting the data source and refreshing rows.
    ''' </summary>
    Private m_InitialisedCashGrid As Boolean

    'COLLECTIONS
    Private m_BankList As New cBankAccountList
    ''' <summary>
    ''' Both objects live for the whole form and stay bound across refreshes. The table's columns
    ''' are added once, and its rows are cleared and rebuilt on each refresh.
    ''' </summary>
    Private m_CashTable As New DataTable

#End Region

#Region "Public Properties"

    Public Property AppEngine() As appEngine
        Get
            Return m_AppBookkeeping
        End Get
        Set(ByVal Value As appEngine)
            m_AppBookkeeping = Value
            ' Assigning Nothing leaves the previously cached connection string in place.
            If Not m_AppBookkeeping Is Nothing Then
                m_ConnectionString = m_AppBookkeeping.ConnectionBroker
            End If
        End Set
    End Property


#End Region

#Region "Form Events"

    ''' <summary>
    ''' Order matters here. The table needs its columns before ConfigureCashGrid adds rows. Both
    ''' grids must be bound before the column setup runs, because the setup loops over band columns
    ''' that exist only after binding, including the inserted account column.
    ''' </summary>
    Private Sub BankStats_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'CREATE THE SUMMARY TABLE
        CreateDataTable()

        'CONFIGURE THE GRIDS
        ConfigureCashGrid()
        ConfigureBankGrid()

        'SETUP COLUMNS
        SetupGridCashColumns()
        SetupGridBankColumns()

    End Sub

#End Region

#Region "Grid Events"

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Initialise the layout of the bank summary grid
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Private Sub grdBankBalances_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles grdBankBalances.InitializeLayout
        ' InitializeLayout can fire again if a data source is assigned again. The flag stops the
        ' unbound account column from being inserted a second time under the same key.
        If Not m_InitialisedBankGrid Then
            'DO INITIALISATION ROUTINES
            grdBankBalances.DisplayLayout.AutoFitColumns = True
            grdBankBalances.DisplayLayout.Override.CellClickAction = CellClickAction.RowSelect

            With e.Layout
                With grdBankBalances.DisplayLayout.Bands(0)
                    ' The unbound column is appended after the bound ones. InitializeRow fills it
                    ' per row, and SetupGridBankColumns moves it to visible position 0.
                    .Columns.Insert(.Columns.Count, KEY_BANK_ACCOUNT)
                    .Columns(KEY_BANK_ACCOUNT).DataType = GetType(String)
                End With
            End With

            m_InitialisedBankGrid = True
        End If
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Initialise a row for a bank account in the bank balance grid
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Private Sub grdBankBalances_InitializeRow(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeRowEventArgs) Handles grdBankBalances.InitializeRow
        ' The grid row index is used as the position in the bound bank list to get its nominal
        ' account ID. The description then comes from the app engine, one lookup per row, and runs
        ' again whenever rows are refreshed with FireInitializeRow.
        Dim accountID As Integer = CType(grdBankBalances.DataSource, cBankAccountList)(e.Row.Index).NominalAccount.AccountID
        e.Row.Cells(KEY_BANK_ACCOUNT).Value = m_AppBookkeeping.GetNominalAccount(accountID).Description
    End Sub

    ''' <summary>
    ''' The cash grid has no unbound column, so only display behaviour is set on first layout.
    ''' </summary>
    Private Sub grdCashBalances_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles grdCashBalances.InitializeLayout
        If Not m_InitialisedCashGrid Then
            'DO INITIALISATION ROUTINES
            grdCashBalances.DisplayLayout.AutoFitColumns = True
            grdCashBalances.DisplayLayout.Override.CellClickAction = CellClickAction.RowSelect

            m_InitialisedCashGrid = True
        End If
    End Sub

#End Region

#Region "Private Methods"

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Create the datatable to hold the summary information
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Private Sub CreateDataTable()
        'CREATE COLUMNS
        Dim cashColumn As New DataColumn(KEY_CASH_ACCOUNT, GetType(String))
        ' The balances are typed Double so the "0.00" column format applies to them as numbers.
        Dim balColumn As New DataColumn(KEY_CASH_BALANCE, GetType(Double))
        Dim recBalColumn As New DataColumn(KEY_CASH_REC_BALANCE, GetType(Double))

        'ADD THEM TO THE TABLE
        m_CashTable.Columns.Add(cashColumn)
        m_CashTable.Columns.Add(balColumn)
        m_CashTable.Columns.Add(recBalColumn)

    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Configure the datasource of the cash summary grid
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Private Sub ConfigureCashGrid()
        'CASH LIST
        Dim cashlist As New cNominalList
        'CASH RECORD
        Dim cash As cNominalAccount = New cNominalAccount(m_ConnectionString)

        'GET THE CASH LIST - DEFAULT ONLY
        cashlist.Populate(m_ConnectionString, Functions.Functions.GetNominalGroupLetter(NominalGroupIndex.CurrentAssets), _
                            Functions.Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.CashInHand), False)

        'CLEAR ANY ROWS FROM A PREVIOUS LOAD
        m_CashTable.Rows.Clear()

        'LOOP THROUGH THE LIST
        For Each cash In cashlist
            'ADD EACH ROW INTO THE GRID
            Dim cashRow As DataRow = m_CashTable.NewRow

            'SET THE ROW VALUES
            cashRow(KEY_CASH_ACCOUNT) = cash.Description
            'calculate the balance for cash in hand
            Dim cashBalance As cNominalAccountBalance = New cNominalAccountBalance(m_ConnectionString, cash.AccountID)

            ' An account with no balance records gets 0 for both balances instead of an empty
            ' cell, so it displays as 0.00 and 0.00.
            If cashBalance.RecordsFound Then
                cashRow(KEY_CASH_BALANCE) = cashBalance.NomBalance
                cashRow(KEY_CASH_REC_BALANCE) = cashBalance.ReconciledBalance
            Else
                cashRow(KEY_CASH_BALANCE) = 0
                cashRow(KEY_CASH_REC_BALANCE) = 0
            End If

            'ADD TO TABLE
            m_CashTable.Rows.Add(cashRow)
        Next

        'IS IT AN INITIALISATION OR REFERSH
        If Not m_InitialisedCashGrid Then
            'SET THE DATA SOURCE
            grdCashBalances.DataSource = m_CashTable
            ' Border and background colours are set only when the source is first bound. Later
            ' calls keep the same layout.
            grdCashBalances.DisplayLayout.Override.CellAppearance.BorderColor = SystemColors.ControlLight
            grdCashBalances.DisplayLayout.Override.RowAppearance.BorderColor = SystemColors.ControlLight
            grdCashBalances.DisplayLayout.Appearance.BackColor = SystemColors.Window
        Else
            ' On refresh the table object is already the data source and its rows have just been
            ' rebuilt. Refresh re-fires InitializeRow for the grid's rows.
            grdCashBalances.Rows.Refresh(RefreshRow.FireInitializeRow)
        End If

    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Configure the datasource of the bank grid
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Private Sub ConfigureBankGrid()
        'GET ALL THE BANK ACCOUNTS
        m_BankList.Populate(m_ConnectionString)

        'IS IT AN INITIALISATION OR REFERSH
        If Not m_InitialisedBankGrid Then
            'SET THE DATA SOURCE
            grdBankBalances.DataSource = m_BankList
            ' This runs only on first binding, just as in ConfigureCashGrid.
            grdBankBalances.DisplayLayout.Override.CellAppearance.BorderColor = SystemColors.ControlLight
            grdBankBalances.DisplayLayout.Override.RowAppearance.BorderColor = SystemColors.ControlLight
            grdBankBalances.DisplayLayout.Appearance.BackColor = SystemColors.Window
        Else
            ' Populate reloads m_BankList in place, so the grid stays bound to the same object.
            ' Refreshing with FireInitializeRow re-runs the account description lookup for each
            ' row.
            grdBankBalances.Rows.Refresh(RefreshRow.FireInitializeRow)
        End If

    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Setup the columns for the bank grid
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Private Sub SetupGridBankColumns()
        'VARIABLES USED FOR LOOPING THE COLUMNS
        Dim i As Integer
        Dim ColumnCount As Integer
        Dim ColumnKey As String

        With grdBankBalances.DisplayLayout.Bands(0)
            ColumnCount = .Columns.Count
            For i = 0 To ColumnCount - 1
                ' Upper-casing the key lets a bound property such as CurrentBalance match the
                ' uppercase constant regardless of its case.
                ColumnKey = UCase(.Columns(i).Key.ToUpper)

                ' Every column without a case is hidden, leaving only Account, Balance and
                ' Reconciled. For example, the NOMINALACCOUNT column stays hidden because
                ' KEY_BANK_NOM_ACCOUNT has no case here.
                Select Case ColumnKey
                    Case KEY_BANK_ACCOUNT
                        .Columns(i).Hidden = False
                        .Columns(i).Header.Caption = "Account"
                        .Columns(i).Width = 100
                        .Columns(i).Header.VisiblePosition = 0
                        .Columns(i).CellActivation = Activation.NoEdit

                    Case KEY_BANK_BALANCE
                        .Columns(i).Hidden = False
                        .Columns(i).Header.Caption = "Balance"
                        .Columns(i).Width = 50
                        .Columns(i).Header.VisiblePosition = 1
                        .Columns(i).CellActivation = Activation.NoEdit
                        .Columns(i).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
                        ' The two-decimal format shows a balance of 1234.5 as 1234.50.
                        .Columns(i).Format = "0.00"

                    Case KEY_BANK_REC_BALANCE
                        .Columns(i).Hidden = False
                        .Columns(i).Header.Caption = "Reconciled"
                        .Columns(i).Width = 50
                        .Columns(i).Header.VisiblePosition = 2
                        .Columns(i).CellActivation = Activation.NoEdit
                        .Columns(i).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
                        .Columns(i).Format = "0.00"

                    Case Else
                        .Columns(i).Hidden = True

                End Select
            Next
        End With

    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Setup the columns in the cash grid
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Private Sub SetupGridCashColumns()
        'VARIABLES USED FOR LOOPING THE COLUMNS
        Dim i As Integer
        Dim ColumnCount As Integer
        Dim ColumnKey As String

        With grdCashBalances.DisplayLayout.Bands(0)
            ColumnCount = .Columns.Count
            For i = 0 To ColumnCount - 1
                ' Columns are matched case-insensitively against the cash keys, in the same way as
                ' in the bank grid setup.
                ColumnKey = UCase(.Columns(i).Key.ToUpper)

                Select Case ColumnKey
                    Case KEY_CASH_ACCOUNT
                        .Columns(i).Hidden = False
                        .Columns(i).Header.Caption = "Account"
                        .Columns(i).Width = 100
                        .Columns(i).Header.VisiblePosition = 0
                        .Columns(i).CellActivation = Activation.NoEdit

                    Case KEY_CASH_BALANCE
                        .Columns(i).Hidden = False
                        .Columns(i).Header.Caption = "Balance"
                        .Columns(i).Width = 50
                        .Columns(i).Header.VisiblePosition = 1
                        .Columns(i).CellActivation = Activation.NoEdit
                        .Columns(i).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
                        .Columns(i).Format = "0.00"

                    Case KEY_CASH_REC_BALANCE
                        .Columns(i).Hidden = False
                        .Columns(i).Header.Caption = "Reconciled"
                        .Columns(i).Width = 50
                        .Columns(i).Header.VisiblePosition = 2
                        .Columns(i).CellActivation = Activation.NoEdit
                        .Columns(i).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
                        .Columns(i).Format = "0.00"

                    Case Else
                        ' Hides any column of the table other than the three defined in
                        ' CreateDataTable.
                        .Columns(i).Hidden = True

                End Select
            Next
        End With

    End Sub

#End Region

#Region "Control Events"

    ''' <summary>
    ''' Only the data is reloaded. The column setup is not repeated because neither grid is rebound,
    ''' so the existing layout stays in place.
    ''' </summary>
    Private Sub cmbRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbRefresh.Click
        'CONFIGURE THE GRIDS
        ConfigureCashGrid()
        ConfigureBankGrid()

    End Sub

#End Region

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        ' The base OnLoad raises the Load event, so BankStats_Load binds and configures both grids
        ' before the shared grid style below is applied.
        MyBase.OnLoad(e)

        BRAROZO.SME.UI.Win.ExtendedControlsVB.VisualStyles.Colors.SetGridStyle(grdBankBalances)
        BRAROZO.SME.UI.Win.ExtendedControlsVB.VisualStyles.Colors.SetGridStyle(grdCashBalances)

    End Sub

End Class
