' Drives a bank reconciliation screen: the user picks a bank account, its ledger entries load into
' a two-level grid, and ticking the Reconciled flags recomputes the reconciled, uncleared and
' difference totals shown in text boxes. An account selection builds a DataSet of top-level
' entries and payslip lines linked by payslip number, binds it, styles the grid, then runs
' calculateBalances, which reruns after every tick, filter change or Reconcile All. Toolbar
' commands arrive as shared events that every open instance receives; the account-load, refresh,
' save, print and adjustment handlers first ask checkIfActive before acting. Saving writes each
' entry's flag through cBankRec and the reconciled balance through cBankAccount, and printing
' saves first. contactID must be set before setAppEngine, because the engine setter copies the
' contact ID into the account drop-down at that moment.
Imports BRAROZO.SME.Controls.Extended.Framework
Imports BRAROZO.SME.Ledger
Imports BRAROZO.SME.Invoice
Imports Infragistics.Win
''' <summary>
''' Holds one account's reconciliation per instance, while the toolbar tool collections are Shared,
''' so every open reconciliation window rebuilds its toolbar from the same lists.
''' </summary>
Public Class BankReconciliation

    ''' <summary>
    ''' Used for the checkIfActive gate in the command handlers; populateTables makes its own
    ''' instance to turn transaction type codes into names.
    ''' </summary>
    Private m_oFuncs As New BRAROZO.SME.Functions.Functions

    ''' <summary>
    ''' Subscribes to the broadcast events before any property is set, so an instance can react to
    ''' account selection and toolbar commands as soon as it exists.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' The events are Shared, so these subscriptions keep a reference to this instance until
        ' Disposed removes them, and every open reconciliation window receives each broadcast.
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnBankRecRefreshListEvent, AddressOf Me.RefreshList
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnBankAccountSelected, AddressOf Me.LoadAccountTrans
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnGenericFormActivateEvent, AddressOf Me.SetAsActiveWindow
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnBankRecSaveAndCloseEvent, AddressOf Me.SaveAndClose
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnBankRecSaveAndNewEvent, AddressOf Me.SaveAndNew
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnBankRecPrintEvent, AddressOf Me.PrintReport
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnBankRecAdjustmentEvent, AddressOf Me.BankAdjustment
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnBankRecCancelEvent, AddressOf Me.CancelBankRec
    End Sub

#Region " Disposed Handlers "

    Private Sub BankReconciliation_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        ' Detaching lets a disposed control stop reacting to the shared broadcasts; RemoveHandler
        ' matches on target and method, so these fresh AddressOf delegates remove the ones added
        ' in the constructor.
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnBankRecRefreshListEvent, AddressOf Me.RefreshList
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnBankAccountSelected, AddressOf Me.LoadAccountTrans
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnGenericFormActivateEvent, AddressOf Me.SetAsActiveWindow
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnBankRecSaveAndCloseEvent, AddressOf Me.SaveAndClose
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnBankRecSaveAndNewEvent, AddressOf Me.SaveAndNew
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnBankRecPrintEvent, AddressOf Me.PrintReport
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnBankRecAdjustmentEvent, AddressOf Me.BankAdjustment
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnBankRecCancelEvent, AddressOf Me.CancelBankRec
    End Sub

#End Region

#Region " My Declarations"

    Private bank As cBank
    ''' <summary>
    ''' Copied into the account drop-down only inside LoadBankAccounts, so a value set after
    ''' setAppEngine does not reach the drop-down.
    ''' </summary>
    Private bankContactID As Integer
    Private appBookkeeping As BRAROZO.SME.Financials.BusinessLogic.appEngine
    ''' <summary>
    ''' Taken from the engine's ConnectionBroker and passed to every cBankRec, cBankAccount, list
    ''' query and balance lookup.
    ''' </summary>
    Private connectionString As String
    Private bankRecList As New cBankRecList
    ''' <summary>
    ''' Negated nominal balance at the engine's run date; the left-hand side of the difference shown
    ''' to the user.
    ''' </summary>
    Private mOpeningBalance As Double
    ''' <summary>
    ''' Starts as the account's stored ReconciledBalance; once calculateBalances runs with its flag
    ''' set it becomes minus the sum of BaseAmount over reconciled entries, and SaveData writes it
    ''' back to the account.
    ''' </summary>
    Private mRecBalance As Double
    ''' <summary>
    ''' Receipts minus payments of reconciled entries among the rows the filter leaves visible.
    ''' </summary>
    Private mRecItemsBalance As Double
    ''' <summary>
    ''' Receipts minus payments of unreconciled entries among the rows the filter leaves visible.
    ''' </summary>
    Private mUnRecItemsBalance As Double
    ''' <summary>
    ''' Nominal account ID read from the drop-down on account load; it drives both list queries, the
    ''' adjustment dialog and the report.
    ''' </summary>
    Private nomID As Integer
    ''' <summary>
    ''' Loaded on each account selection and kept by ResetForm; SaveData writes the balance only
    ''' when it has been set.
    ''' </summary>
    Private BankAccount As cBankAccount
    Private Shared WithEvents m_Events As New BRAROZO.SME.Financials.Win.Events.Events

    ''' <summary>
    ''' Shared across instances; filled from CommonBankFuncs the first time an instance builds its
    ''' toolbar and reused to rebuild the toolbar on later activations.
    ''' </summary>
    Private Shared gToolsToInsertColl As New Collection
    Private Shared gNewPopupButtonsColl As New Collection
    ''' <summary>
    ''' Per instance, so each window runs the full toolbar build once, on its first activation.
    ''' </summary>
    Private bLocalToolbarCreated As Boolean

    Private m_oForms As BRAROZO.SME.Financials.Win.WinManager.finWindowsManager
    Private m_Toolbar As Infragistics.Win.UltraWinToolbars.UltraToolbar
    Private m_ToolbarManager As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager
    ''' <summary>
    ''' Declared as Object, so the Not in the click handler is late-bound; it holds the Boolean last
    ''' passed to RecAll.
    ''' </summary>
    Private bAllReconciled As Object = False
    Public ChangesMade As Boolean
    ''' <summary>
    ''' Holds the two related tables the grid binds to; replaced on every account load and refresh.
    ''' </summary>
    Private mTransactionDataSet As System.Data.DataSet
    ''' <summary>
    ''' Fixed early start date set in LoadBankAccounts and passed to both list queries.
    ''' </summary>
    Private mStartDate As Date

#End Region

#Region " My Properties"

    ''' <summary>
    ''' Must be set before setAppEngine for the drop-down to receive it.
    ''' </summary>
    Public Property contactID() As Integer
        Get
            Return bankContactID
        End Get
        Set(ByVal Value As Integer)
            bankContactID = Value
        End Set
    End Property

    ''' <summary>
    ''' Created lazily from the grandparent form by the command handlers when not supplied here.
    ''' </summary>
    Public Property WindowsManager() As BRAROZO.SME.Financials.Win.WinManager.finWindowsManager
        Get
            Return m_oForms
        End Get
        Set(ByVal Value As BRAROZO.SME.Financials.Win.WinManager.finWindowsManager)
            m_oForms = Value
        End Set
    End Property

    ''' <summary>
    ''' Setting an engine triggers the drop-down setup; setting Nothing only clears the stored
    ''' engine and leaves the connection string and controls unchanged.
    ''' </summary>
    Public Property setAppEngine() As BRAROZO.SME.Financials.BusinessLogic.appEngine
        Get
            Return appBookkeeping
        End Get
        Set(ByVal Value As BRAROZO.SME.Financials.BusinessLogic.appEngine)
            appBookkeeping = Value
            If appBookkeeping IsNot Nothing Then
                connectionString = appBookkeeping.ConnectionBroker
                LoadBankAccounts()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Used by SetAsActiveWindow and LoadAccountTrans to reach the reconciliation tools by their
    ''' ToolbuttonKey names.
    ''' </summary>
    Public Property Toolbar() As Infragistics.Win.UltraWinToolbars.UltraToolbar
        Get
            Return m_Toolbar
        End Get
        Set(ByVal Value As Infragistics.Win.UltraWinToolbars.UltraToolbar)
            m_Toolbar = Value
        End Set
    End Property

    Public Property ToolbarManager() As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager
        Get
            Return m_ToolbarManager
        End Get
        Set(ByVal Value As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager)
            m_ToolbarManager = Value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Prepares the screen for an account choice: the drop-down gets its connection and contact so
    ''' it can list accounts, the total boxes go to the window colour, and the grid stays hidden
    ''' until updateTransactionsList shows it.
    ''' </summary>
    Private Sub LoadBankAccounts()


        'Setup Grid Values
        mStartDate = New Date(1899, 12, 31)

        'Set up the drop donw list and call to populate descriptions
        BankAccountDropDown1.ConnectionString = connectionString
        BankAccountDropDown1.ContactID = bankContactID

        'Set colours - white
        txtDifferenceValue.BackColor = System.Drawing.SystemColors.Window
        txtNominalBalValue.BackColor = System.Drawing.SystemColors.Window
        txtRecBalanceValue.BackColor = System.Drawing.SystemColors.Window
        txtRecItemsValue.BackColor = System.Drawing.SystemColors.Window
        txtUnClearedValue.BackColor = System.Drawing.SystemColors.Window


        'Hide the grid until an account is selected
        grdTransactions.Visible = False

        ChangesMade = False

    End Sub

    ''' <summary>
    ''' Runs after each rebinding, because the new data source brings a fresh set of columns. The
    ''' Select Case matches upper-cased captions against the DataTable column names, and any column
    ''' not named falls to Case Else and is hidden, so LedgerID, PayslipIntNo and BaseAmount stay in
    ''' the data for saving and totals but never show.
    ''' </summary>
    Private Sub setupGridColumns()

        Dim i As Integer
        Dim iColumns As Integer
        Dim oFilter As Infragistics.Win.UltraWinGrid.ColumnFilter

        'Hide unwanted columns
        'For the main table
        With Me.grdTransactions.DisplayLayout.Bands(0)
            'Figure out how many columns there are 
            iColumns = .Columns.Count

            'Loop for all columns, setting visibility and caption where needed
            For i = 0 To iColumns - 1

                ' Every column starts read-only; only Reconciled is reopened for editing below, so
                ' the tick box is the only value a user can change.
                .Columns(i).CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit

                Select Case UCase(.Columns(i).Header.Caption)
                    Case "TRANSTYPE"
                        .Columns(i).Width = 140
                        .Columns(i).Header.Caption = "Type"
                        .Columns(i).Header.VisiblePosition = 0
                    Case "TRANSDATE"
                        .Columns(i).Width = 100
                        .Columns(i).Header.Caption = "Date"
                        .Columns(i).Header.VisiblePosition = 1
                    Case "REFERENCE"
                        .Columns(i).Width = 200
                        .Columns(i).Format = "0.00"
                        .Columns(i).Header.VisiblePosition = 2
                    Case "PAYSLIPNO"
                        .Columns(i).Width = 100
                        .Columns(i).Header.Caption = "Payslip No"
                        .Columns(i).Header.VisiblePosition = 3
                    Case "PAYMENT"
                        .Columns(i).Width = 150
                        .Columns(i).Format = "0.00"
                        .Columns(i).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
                        .Columns(i).Header.VisiblePosition = 4
                    Case "RECEIPT"
                        .Columns(i).Width = 150
                        .Columns(i).Format = "0.00"
                        .Columns(i).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
                        .Columns(i).Header.VisiblePosition = 5
                    Case "RECONCILED"
                        .Columns(i).Width = 95
                        .Columns(i).Header.VisiblePosition = 6
                        ' The one editable column in the top band; edits here reach
                        ' grdTransactions_CellChange.
                        .Columns(i).CellActivation = Infragistics.Win.UltraWinGrid.Activation.AllowEdit
                    Case Else
                        .Columns(i).Hidden = True
                End Select
            Next i

            ' Positions are reapplied by key after the loop so the order holds whatever order the
            ' columns were visited in; each key must exist in the bound table for the lookup to
            ' succeed.
            .Columns("TransType").Header.VisiblePosition = 0
            .Columns("TransDate").Header.VisiblePosition = 1
            .Columns("Reference").Header.VisiblePosition = 2
            .Columns("PayslipNo").Header.VisiblePosition = 3
            .Columns("Payment").Header.VisiblePosition = 4
            .Columns("Receipt").Header.VisiblePosition = 5
            .Columns("Reconciled").Header.VisiblePosition = 6

        End With

        'Set up child row
        With Me.grdTransactions.DisplayLayout.Bands(1)
            'Figure out how many columns there are 
            iColumns = .Columns.Count

            'Loop for all columns, setting visibility and caption where needed
            For i = 0 To iColumns - 1

                .Columns(i).CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit

                ' The child band keeps only reference, amounts and flag; its type, date and
                ' payslip number columns fall to Case Else and are hidden.
                Select Case UCase(.Columns(i).Header.Caption)
                    Case "REFERENCE"
                        .Columns(i).Width = 200
                        .Columns(i).Header.Caption = "Reference"
                        .Columns(i).Format = "0.00"
                    Case "PAYMENT"
                        .Columns(i).Width = 150
                        .Columns(i).Header.Caption = "Payment"
                        .Columns(i).Format = "0.00"
                        .Columns(i).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
                    Case "RECEIPT"
                        .Columns(i).Width = 150
                        .Columns(i).Header.Caption = "Receipt"
                        .Columns(i).Format = "0.00"
                        .Columns(i).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
                    Case "RECONCILED"
                        .Columns(i).Header.Caption = "Reconciled"
                        .Columns(i).Width = 85
                        ' Child ticks are editable too; CellChange clears the parent's tick when a
                        ' child tick is removed.
                        .Columns(i).CellActivation = Infragistics.Win.UltraWinGrid.Activation.AllowEdit
                    Case Else
                        .Columns(i).Hidden = True
                End Select
            Next i

            .Columns("Reference").Header.VisiblePosition = 0
            .Columns("Payment").Header.VisiblePosition = 1
            .Columns("Receipt").Header.VisiblePosition = 2
            .Columns("Reconciled").Header.VisiblePosition = 3
        End With


        'Hide reconciled entries.
        oFilter = Me.grdTransactions.DisplayLayout.Bands(0).ColumnFilters("Reconciled")
        oFilter.LogicalOperator = Infragistics.Win.UltraWinGrid.FilterLogicalOperator.Or
        ' The filter is on the top band only, so a visible unreconciled parent still lists all its
        ' payslip lines, ticked or not. Rows it hides are skipped by the visible-only loops in
        ' calculateBalances, RecAll and PrintReport, but SaveData still writes them.
        oFilter.FilterConditions.Add(Infragistics.Win.UltraWinGrid.FilterComparisionOperator.Equals, False)
        oFilter = Nothing

        'Define how the headings appear
        grdTransactions.DisplayLayout.ViewStyleBand = Infragistics.Win.UltraWinGrid.ViewStyleBand.OutlookGroupBy

        'Whether to automatically SET columns or not 
        grdTransactions.DisplayLayout.AutoFitColumns = True

        'Use a standard grid.
        grdTransactions.DisplayLayout.Override.CellAppearance.BorderColor = System.Drawing.SystemColors.ControlLight
        grdTransactions.DisplayLayout.Override.RowAppearance.BorderColor = System.Drawing.SystemColors.ControlLight
        grdTransactions.DisplayLayout.Appearance.BackColor = System.Drawing.SystemColors.Window
    End Sub
    ''' <summary>
    ''' Turns on single-column header sorting and row filtering; AllRowsInBand makes the Reconciled
    ''' filter apply to every row of the band rather than to one sibling group.
    ''' </summary>
    Private Sub grdTransactions_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles grdTransactions.InitializeLayout

        With e.Layout
            'Set up header click
            .Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortSingle
            .Override.RowFilterMode = Infragistics.Win.UltraWinGrid.RowFilterMode.AllRowsInBand
            .Override.AllowRowFiltering = Infragistics.Win.DefaultableBoolean.True
            'Whether to automatically SET columns or not 
            .AutoFitColumns = True

        End With

    End Sub

    ''' <summary>
    ''' CheckOnExpand keeps the indicator on each row until it is expanded and checked for children.
    ''' </summary>
    Private Sub grdTransactions_InitializeRow(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeRowEventArgs) Handles grdTransactions.InitializeRow
        'Change expansion markings to always be '+'
        e.Row.ExpansionIndicator = Infragistics.Win.UltraWinGrid.ShowExpansionIndicator.CheckOnExpand

    End Sub
    ''' <summary>
    ''' Walks the top-level rows once, adding receipts and subtracting payments into the reconciled
    ''' and uncleared item totals, and descends into payslip lines only when the parent itself is
    ''' not ticked. With calcOpeningBal True it also rebuilds mRecBalance from zero as minus the
    ''' BaseAmount of each reconciled entry, including rows the filter hides; with False it keeps
    ''' the value loaded from the account. It ends by writing the three totals and refreshing the
    ''' difference.
    ''' </summary>
    Private Sub calculateBalances(ByVal calcOpeningBal As Boolean)
        Dim oRow As Infragistics.Win.UltraWinGrid.UltraGridRow
        Dim oChildRow As Infragistics.Win.UltraWinGrid.UltraGridRow
        Dim bFinished As Boolean

        ' Both item totals are rebuilt from zero on each call, so repeated calls never accumulate.
        mRecItemsBalance = 0
        mUnRecItemsBalance = 0
        If calcOpeningBal Then
            mRecBalance = 0
        End If

        For Each oRow In Me.grdTransactions.Rows
            bFinished = False
            ' Hidden rows add nothing to the item totals; they reach only the balance branch at
            ' the bottom.
            If Not oRow.IsFilteredOut Then
                'Check to see if it is reconciled
                If CBool(oRow.Cells("Reconciled").Text) Then
                    'If there is a receipt, add it to the total
                    If oRow.Cells("Receipt").Value IsNot DBNull.Value Then
                        ' Receipts count positive and payments negative; DBNull marks the unused
                        ' side, since populateTables fills only one of the two. Example: a
                        ' reconciled receipt of 100 and a reconciled payment of 30 give a
                        ' reconciled items total of 70.
                        mRecItemsBalance = mRecItemsBalance + oRow.Cells("Receipt").Value
                    End If

                    'If there is a payment, add it to the total
                    If oRow.Cells("Payment").Value IsNot DBNull.Value Then
                        mRecItemsBalance = mRecItemsBalance + (oRow.Cells("Payment").Value * -1)
                    End If

                    'If calculating opening balance, remember to subtract any item thats reconciled
                    'and thus depreciate the closing balance.
                    If calcOpeningBal Then
                        If CBool(oRow.Cells("Reconciled").Text) Then
                            ' BaseAmount is negative for receipts, so subtracting it adds the
                            ' receipt: a reconciled receipt with BaseAmount -100 raises
                            ' mRecBalance by 100, and a payment of 40 lowers it by 40. For a
                            ' ticked parent only its own BaseAmount is used and its lines are not
                            ' visited.
                            mRecBalance = mRecBalance - oRow.Cells("BaseAmount").Value
                        End If
                    End If

                Else
                    'Item is NOT reconciled. Do something if there is a child...
                    If oRow.HasChild Then
                        ' An unticked parent's lines are judged one by one, so a partly ticked
                        ' payslip splits its lines between the reconciled and uncleared totals.
                        oChildRow = oRow.GetChild(0)

                        ' The exit test is checked before each pass and bFinished is set only
                        ' after the last sibling is handled, so every child, a lone one included,
                        ' is processed exactly once.
                        Do Until (oChildRow.HasNextSibling = False And bFinished = True)

                            If Not CBool(oChildRow.Cells("Reconciled").Text) Then

                                'If there is a receipt, add it to the total
                                If oChildRow.Cells("Receipt").Value IsNot DBNull.Value Then
                                    mUnRecItemsBalance = mUnRecItemsBalance + (oChildRow.Cells("Receipt").Value)
                                End If

                                'If there is a payment, add it to the total
                                If oChildRow.Cells("Payment").Value IsNot DBNull.Value Then
                                    mUnRecItemsBalance = mUnRecItemsBalance + (oChildRow.Cells("Payment").Value * -1)
                                End If
                            Else

                                'If there is a receipt, add it to the total
                                If oChildRow.Cells("Receipt").Value IsNot DBNull.Value Then
                                    mRecItemsBalance = mRecItemsBalance + (oChildRow.Cells("Receipt").Value)
                                End If

                                'If there is a payment, add it to the total
                                If oChildRow.Cells("Payment").Value IsNot DBNull.Value Then
                                    mRecItemsBalance = mRecItemsBalance + (oChildRow.Cells("Payment").Value * -1)
                                End If
                            End If

                            If calcOpeningBal Then
                                If CBool(oChildRow.Cells("Reconciled").Text) Then
                                    ' Only ticked lines reduce the reconciled balance, whatever
                                    ' the parent's own flag shows.
                                    mRecBalance = mRecBalance - oChildRow.Cells("BaseAmount").Value
                                End If
                            End If


                            If Not oChildRow.HasNextSibling Then
                                bFinished = True
                            Else
                                oChildRow = oChildRow.GetSibling(Infragistics.Win.UltraWinGrid.SiblingRow.Next)
                            End If
                        Loop
                    Else
                        'Option 1 and 3 (No lines or more lines). Only one line,  but can have a 0 amount
                        If oRow.Cells("Receipt").Value IsNot DBNull.Value Then
                            ' An unticked entry with no payslip lines counts fully toward the
                            ' uncleared total.
                            mUnRecItemsBalance = mUnRecItemsBalance + (oRow.Cells("Receipt").Value)
                        End If

                        If oRow.Cells("Payment").Value IsNot DBNull.Value Then
                            mUnRecItemsBalance = mUnRecItemsBalance + (oRow.Cells("Payment").Value * -1)
                        End If

                        If calcOpeningBal Then
                            If CBool(oRow.Cells("Reconciled").Text) Then
                                mRecBalance = mRecBalance - oRow.Cells("BaseAmount").Value
                            End If
                        End If
                    End If


                End If

            Else
                If calcOpeningBal Then
                    If CBool(oRow.Cells("Reconciled").Text) Then
                        ' Filtered-out rows still move the balance, but only through the parent's
                        ' own flag and BaseAmount; their child lines are not visited.
                        mRecBalance = mRecBalance - oRow.Cells("BaseAmount").Value
                    End If
                End If
            End If


        Next

        ' The #0.00 format keeps at least one integer digit and two decimals: 1234.5 shows as
        ' 1234.50 and -3 as -3.00.
        txtUnClearedValue.Text = Format(mUnRecItemsBalance, "#0.00")
        txtRecItemsValue.Text = Format(mRecItemsBalance, "#0.00")
        txtRecBalanceValue.Text = Format(mRecBalance, "#0.00")

        ' Runs last so the difference is refreshed after the new totals are written.
        calculateDifference()


    End Sub

    ''' <summary>
    ''' Visibility decides what enters the item totals, so any header filter change triggers a full
    ''' rebuild, mRecBalance included.
    ''' </summary>
    Private Sub grdTransactions_AfterRowFilterChanged(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.AfterRowFilterChangedEventArgs) Handles grdTransactions.AfterRowFilterChanged

        'Recalculate
        calculateBalances(True)

    End Sub

    ''' <summary>
    ''' Recomputes on every keystroke; partial or unparsable input is handled inside
    ''' calculateDifference.
    ''' </summary>
    Private Sub txtStatementBal_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtStatementBal.TextChanged

        'Calculate difference
        calculateDifference()
    End Sub

    ''' <summary>
    ''' The difference is mOpeningBalance minus the typed statement balance: an opening balance of
    ''' 500 and a statement of 450 show 50.00. An empty box or a lone minus sign, which appears
    ''' while typing a negative, leaves the shown difference as it was, and so does text CDbl cannot
    ''' read, caught as InvalidCastException.
    ''' </summary>
    Private Sub calculateDifference()
        Dim dStatementBalance As Double

        If txtStatementBal.Text.Trim.Length <> 0 And txtStatementBal.Text <> "-" Then
            Try
                dStatementBalance = CDbl(txtStatementBal.Text)
            Catch ex As InvalidCastException
                Exit Sub
            End Try
            txtDifferenceValue.Text = Format(mOpeningBalance - dStatementBalance, "#0.00")
        End If

    End Sub

    ''' <summary>
    ''' Fires while a Reconciled tick is being changed, with e.Cell.Text already holding the new
    ''' state. Changing a parent copies that state to every payslip line; unticking a line also
    ''' unticks its parent, while ticking a line leaves the parent alone, so a parent is rebuilt
    ''' from its lines only when the data is next loaded.
    ''' </summary>
    Private Sub grdTransactions_CellChange(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs) Handles grdTransactions.CellChange
        Dim oChildRow As Infragistics.Win.UltraWinGrid.UltraGridRow
        Dim bFinished As Boolean

        'If reconciled is clicked, loop through all its siblings and set the 
        If e.Cell.Column.Header.Caption = "Reconciled" Then

            'Edits to the grid value lookup were triggering this AGAIN, so turn it off here and then back on 
            'when we're done. Wasted hours of my life on this one.
            Me.grdTransactions.EventManager.SetEnabled(Infragistics.Win.UltraWinGrid.GridEventIds.AfterRowFilterChanged, False)

            'If it has a child, do something....
            If e.Cell.Row.HasChild Then

                'try setting its child and its siblings
                oChildRow = e.Cell.Row.GetChild(0)

                ' Same first-to-last sibling walk as in calculateBalances; each line's Value is
                ' set directly.
                Do Until (oChildRow.HasNextSibling = False And bFinished = True)
                    oChildRow.Cells("Reconciled").Value = CBool(e.Cell.Text)

                    If Not oChildRow.HasNextSibling Then
                        bFinished = True
                    Else
                        oChildRow = oChildRow.GetSibling(Infragistics.Win.UltraWinGrid.SiblingRow.Next)
                    End If
                Loop

            Else
                'If it doesn't have a child, it may BE a child, so reset its parent
                If e.Cell.Row.HasParent And e.Cell.Text.ToUpper = "FALSE" Then
                    ' Only the parent is touched here; ticking the last open line of a payslip
                    ' does not tick the parent.
                    e.Cell.Row.ParentRow.Cells("Reconciled").Value = False
                End If
            End If

            'Recalculate
            calculateBalances(True)
            ' Restored only after the recalculation, so later filter changes by the user rebuild
            ' the totals again.
            Me.grdTransactions.EventManager.SetEnabled(Infragistics.Win.UltraWinGrid.GridEventIds.AfterRowFilterChanged, True)


        End If
    End Sub


    ''' <summary>
    ''' Sets the flag on every top-level row the filter leaves visible and on all of that row's
    ''' payslip lines, then rebuilds the totals and mRecBalance. Filtered-out rows keep their flags,
    ''' so with the default unreconciled-only filter it acts only on the entries that were listed.
    ''' </summary>
    Private Sub RecAll(ByVal bState As Boolean)
        'All unreconciled items will be reconciled
        Dim oChildRow As Infragistics.Win.UltraWinGrid.UltraGridRow
        Dim bFinished As Boolean
        Dim oRow As Infragistics.Win.UltraWinGrid.UltraGridRow

        For Each oRow In Me.grdTransactions.Rows

            If Not oRow.IsFilteredOut Then

                oRow.Cells("Reconciled").Value = bState

                ' Reset per parent so the next row's child walk starts fresh.
                bFinished = False

                If oRow.HasChild Then

                    'try setting its child and its siblings
                    oChildRow = oRow.GetChild(0)

                    Do Until (oChildRow.HasNextSibling = False And bFinished = True)
                        oChildRow.Cells("Reconciled").Value = bState

                        If Not oChildRow.HasNextSibling Then
                            bFinished = True
                        Else
                            oChildRow = oChildRow.GetSibling(Infragistics.Win.UltraWinGrid.SiblingRow.Next)
                        End If
                    Loop

                Else
                    'no children.
                End If

            End If

        Next
        'Recalculate
        calculateBalances(True)
    End Sub

    ''' <summary>
    ''' Keeps the earliest date seen in minDate. CDate(Nothing) is Date's default value and stands
    ''' for no date yet, so the first row always replaces it and later rows replace it only when
    ''' earlier. Example: rows dated day 10, day 3 and day 7 leave day 3.
    ''' </summary>
    Private Sub getMinDate(ByRef minDate As Date, ByVal rowDate As Date)

        If minDate <> CDate(Nothing) Then
            If rowDate < minDate Then
                minDate = rowDate
            End If
        Else
            minDate = rowDate
        End If

    End Sub

    ''' <summary>
    ''' Handles an account chosen in the drop-down: reads the account's stored reconciled balance,
    ''' works out the opening balance at the engine's run date, rebuilds and binds the grid, and
    ''' computes the item totals while keeping the stored balance. The four reconciliation tools are
    ''' enabled only while the combo shows an account name.
    ''' </summary>
    Protected Sub LoadAccountTrans()

        'Load into the child grid, the transactions that are not yet reconciled.

        If Not Me.ParentForm Is Nothing Then

            ' The windows manager is built on first need from the grandparent form; each gated
            ' handler repeats this lazy setup.
            If m_oForms Is Nothing Then
                m_oForms = New BRAROZO.SME.Financials.Win.WinManager.finWindowsManager(Me.ParentForm.ParentForm)
            End If

            ' Every instance hears the broadcast; only the one checkIfActive approves loads the
            ' account.
            If Me.m_oFuncs.checkIfActive(Me.ParentForm, Me.ParentForm.ParentForm, m_oForms) Then

                Dim thisStartingBal As BRAROZO.SME.Codes.cNominalAccountBalance
                nomID = BankAccountDropDown1.NominalID

                'use the ReconciledBalance
                BankAccount = New cBankAccount(Me.connectionString)
                ' The account is located by its nominal ID; Refresh fills ReconciledBalance read
                ' on the next line.
                BankAccount.NominalAccount.AccountID = nomID
                BankAccount.Refresh()
                mRecBalance = BankAccount.ReconciledBalance

                'Calc the opening balance
                thisStartingBal = New BRAROZO.SME.Codes.cNominalAccountBalance(Me.connectionString, BankAccount.NominalAccount.AccountID, appBookkeeping.RunDate)

                ' The nominal balance is negated for display: a NomBalance of -1200 shows as 1200.
                ' CStr leaves it unformatted, so 1200.5 shows as 1200.5 rather than 1200.50.
                mOpeningBalance = -thisStartingBal.NomBalance

                txtNominalBalValue.Text = CStr(mOpeningBalance)

                'Update the transaction list grid
                updateTransactionsList()

                'Calculate balances again
                calculateBalances(False)

                ' The tools are looked up by ToolbuttonKey names; only cmdBankAdjustment is tested
                ' for existence before all four are addressed.
                If m_Toolbar.Tools.Exists(ToolbuttonKey.cmdBankAdjustment.ToString) Then
                    If Me.BankAccountDropDown1.UltraCombo1.Text.Length > 0 Then
                        m_Toolbar.Tools(ToolbuttonKey.cmdBankAdjustment.ToString).SharedProps.Enabled = True
                        m_Toolbar.Tools(ToolbuttonKey.cmdBankRecCancel.ToString).SharedProps.Enabled = True
                        m_Toolbar.Tools(ToolbuttonKey.cmdBankRecSaveAndClose.ToString).SharedProps.Enabled = True
                        m_Toolbar.Tools(ToolbuttonKey.cmdBankRecSaveAndNew.ToString).SharedProps.Enabled = True
                    Else
                        m_Toolbar.Tools(ToolbuttonKey.cmdBankAdjustment.ToString).SharedProps.Enabled = False
                        m_Toolbar.Tools(ToolbuttonKey.cmdBankRecCancel.ToString).SharedProps.Enabled = False
                        m_Toolbar.Tools(ToolbuttonKey.cmdBankRecSaveAndClose.ToString).SharedProps.Enabled = False
                        m_Toolbar.Tools(ToolbuttonKey.cmdBankRecSaveAndNew.ToString).SharedProps.Enabled = False
                    End If
                End If

            End If

        End If

        ' Runs whether or not this instance acted above, and stops rows being deleted from the top
        ' band.
        Me.grdTransactions.DisplayLayout.Bands(0).Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False

    End Sub

    ''' <summary>
    ''' Rebuilds the DataSet from the database and rebinds while keeping the selected account;
    ''' clearing DataSource first drops the old bands before the new DataSet is attached. This
    ''' method itself does not call calculateBalances.
    ''' </summary>
    Protected Sub RefreshList()

        If Not Me.ParentForm Is Nothing Then

            If m_oForms Is Nothing Then
                m_oForms = New BRAROZO.SME.Financials.Win.WinManager.finWindowsManager(Me.ParentForm.ParentForm)
            End If

            If Me.m_oFuncs.checkIfActive(Me.ParentForm, Me.ParentForm.ParentForm, m_oForms) Then
                Me.grdTransactions.DataSource = Nothing
                Me.grdTransactions.Refresh()
                updateTransactionsList()

            End If

        End If

    End Sub

    ''' <summary>
    ''' Runs on every activation broadcast, and only the instance whose ParentForm became active
    ''' touches the toolbar. The first time, LoadReconcileToolbar builds the tools and the Shared
    ''' collections are copied from CommonBankFuncs; later activations rebuild from those
    ''' collections through CreateSpecificToolbar. With no account chosen, the four reconciliation
    ''' tools are disabled.
    ''' </summary>
    Protected Sub SetAsActiveWindow(ByVal ActiveForm As System.Windows.Forms.Form)

        ' Always needs to be in the Event handler for this
        Dim bankFuncs As New CommonBankFuncs(appBookkeeping, Me.ParentForm)

        'Change the toolbar to whatever this window requires (for multiple document interface)
        If ActiveForm Is Me.ParentForm Then

            If Not bLocalToolbarCreated Then

                bankFuncs.LoadReconcileToolbar(Toolbar, ToolbarManager)

                gToolsToInsertColl = CommonBankFuncs.gToolsToInsertColl
                gNewPopupButtonsColl = CommonBankFuncs.gNewPopupButtonsColl

                bLocalToolbarCreated = True
            Else
                bankFuncs.CreateSpecificToolbar(gToolsToInsertColl, Nothing, gNewPopupButtonsColl, Toolbar, ToolbarManager)
            End If

            If BankAccountDropDown1.UltraCombo1.Text.Trim.Length = 0 Then
                m_Toolbar.Tools(ToolbuttonKey.cmdBankAdjustment.ToString).SharedProps.Enabled = False
                m_Toolbar.Tools(ToolbuttonKey.cmdBankRecCancel.ToString).SharedProps.Enabled = False
                m_Toolbar.Tools(ToolbuttonKey.cmdBankRecSaveAndClose.ToString).SharedProps.Enabled = False
                m_Toolbar.Tools(ToolbuttonKey.cmdBankRecSaveAndNew.ToString).SharedProps.Enabled = False
            End If

        End If

    End Sub

    ''' <summary>
    ''' Writes all flags and the reconciled balance, ignoring SaveData's return value, then closes
    ''' the hosting form.
    ''' </summary>
    Protected Sub SaveAndClose()
        'Save the data and close
        If Not Me.ParentForm Is Nothing Then

            If m_oForms Is Nothing Then
                m_oForms = New BRAROZO.SME.Financials.Win.WinManager.finWindowsManager(Me.ParentForm.ParentForm)
            End If

            If Me.m_oFuncs.checkIfActive(Me.ParentForm, Me.ParentForm.ParentForm, m_oForms) Then

                SaveData(False)
                Me.ParentForm.Close()
            End If

        End If

    End Sub

    ''' <summary>
    ''' Saves, then clears the screen for another account; the member balances and BankAccount keep
    ''' their old values until the next account load.
    ''' </summary>
    Protected Sub SaveAndNew()
        If Not Me.ParentForm Is Nothing Then

            If m_oForms Is Nothing Then
                m_oForms = New BRAROZO.SME.Financials.Win.WinManager.finWindowsManager(Me.ParentForm.ParentForm)
            End If

            If Me.m_oFuncs.checkIfActive(Me.ParentForm, Me.ParentForm.ParentForm, m_oForms) Then

                SaveData(False)
                ResetForm()
            End If

        End If

    End Sub

    ''' <summary>
    ''' Saves first so the stored flags match the grid before the report is built. The report's
    ''' start date is the earliest TransDate among visible entries, taken from the payslip lines
    ''' where a parent has them and from the row itself otherwise; the statement and nominal
    ''' balances go in as the text shown in their boxes.
    ''' </summary>
    Protected Sub PrintReport()

        If Not Me.ParentForm Is Nothing Then

            If m_oForms Is Nothing Then
                m_oForms = New BRAROZO.SME.Financials.Win.WinManager.finWindowsManager(Me.ParentForm.ParentForm)
            End If

            If Me.m_oFuncs.checkIfActive(Me.ParentForm, Me.ParentForm.ParentForm, m_oForms) Then

                'Call the Print Report Window
                Dim ReportControl As New BRAROZO.SME.Reports.UI.Win.ReportViewer
                Dim viewerControl As BRAROZO.SME.Reports.UI.Win.ReportViewerControl
                Dim report As CrystalDecisions.CrystalReports.Engine.ReportDocument
                Dim path, bankAccountName As String
                Dim bFinish As Boolean
                Dim dRowDate As Date
                Dim oRow As Infragistics.Win.UltraWinGrid.UltraGridRow
                Dim oChildRow As Infragistics.Win.UltraWinGrid.UltraGridRow
                Dim dMinDate As Date


                Dim selectedReports As Collection = New Collection

                'Must save the reconciliation first!
                SaveData(False)

                'get values
                bankAccountName = Trim(Me.BankAccountDropDown1.UltraCombo1.Text)

                ' get the start dateReport
                dMinDate = Nothing
                ' Only rows the filter leaves visible feed the start date; if none are visible,
                ' dMinDate keeps Date's default value and the report receives that.
                For Each oRow In Me.grdTransactions.Rows()
                    If Not oRow.IsFilteredOut Then
                        If oRow.HasChild Then

                            oChildRow = oRow.GetChild(0)

                            ' Same sibling walk as elsewhere, written as a While loop.
                            While Not (oChildRow.HasNextSibling = False And bFinish = True)


                                dRowDate = CType(oChildRow.Cells("TransDate").Value, Date)

                                getMinDate(dMinDate, dRowDate)

                                If Not oChildRow.HasNextSibling Then
                                    bFinish = True
                                Else
                                    oChildRow = oChildRow.GetSibling(Infragistics.Win.UltraWinGrid.SiblingRow.Next)
                                End If
                            End While

                            ' Without this reset, the next parent's walk would skip its last line,
                            ' or its only line.
                            bFinish = False

                        Else
                            dRowDate = CType(oRow.Cells("TransDate").Value, Date)
                            getMinDate(dMinDate, dRowDate)
                        End If
                    End If
                Next


                'setup params

                path = System.Windows.Forms.Application.StartupPath

                ' The report receives the engine's connection, the nominal ID, company name and
                ' run date, plus the account name from the combo, the start date as a short date
                ' string, and the two balance texts.
                report = New cContactReports.BankReconcileReport(path, appBookkeeping.ConnectionBroker, _
                            nomID, _
                            appBookkeeping.CurrentCompany.Name, _
                            appBookkeeping.RunDate, bankAccountName, dMinDate.ToShortDateString(), _
                            txtStatementBal.Text, txtNominalBalValue.Text).Report

                ' The viewer wraps the report document and is opened as a generic window through
                ' the windows manager.
                viewerControl = New BRAROZO.SME.Reports.UI.Win.ReportViewerControl(report)

                'display the screen
                m_oForms.CreateForm(viewerControl, "Generic", _
                    "Bank Reconcile Report", BRAROZO.SME.Financials.Win.WinManager.GenericForm.genTabs.Advanced, BRAROZO.SME.Financials.Win.WinManager.GenericForm.genTabs.ShowAllTabs, _
                    "NO GUID", BRAROZO.SME.DuplicateFormTypes.None)

            End If

        End If

    End Sub

    ''' <summary>
    ''' Opens the adjustment dialog modally for the current nominal account, sharing this control's
    ''' engine and windows manager; the grid is not reloaded here after the dialog closes.
    ''' </summary>
    Protected Sub BankAdjustment()
        If Not Me.ParentForm Is Nothing Then
            If m_oForms Is Nothing Then
                m_oForms = New BRAROZO.SME.Financials.Win.WinManager.finWindowsManager(Me.ParentForm.ParentForm)
            End If

            If Me.m_oFuncs.checkIfActive(Me.ParentForm, Me.ParentForm.ParentForm, m_oForms) Then
                Dim adjustWin As New BankRecAdjustment
                adjustWin.setAppEngine = appBookkeeping
                adjustWin.setNomID = nomID
                adjustWin.WindowsManager = m_oForms
                adjustWin.ShowDialog()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Nothing is written: the change flag is cleared and the screen returns to its
    ''' before-selection state.
    ''' </summary>
    Protected Sub CancelBankRec()
        ChangesMade = False
        ResetForm()
    End Sub

    ''' <summary>
    ''' Returns the screen to its before-selection look: no account, no bound data, zero totals,
    ''' hidden grid. nomID, BankAccount and the member balances keep their values until the next
    ''' account load.
    ''' </summary>
    Private Sub ResetForm()

        'Reset All fields
        Me.BankAccountDropDown1.UltraCombo1.Value = Nothing
        Me.BankAccountDropDown1.lblName.Text = ""
        Me.grdTransactions.DataSource = Nothing
        Me.grdTransactions.Rows.Refresh(Infragistics.Win.UltraWinGrid.RefreshRow.ReloadData)
        ' Setting the statement text fires TextChanged, which recomputes the difference from the
        ' old opening balance; the next line then overwrites that result with zero, so it must
        ' stay after this one.
        Me.txtStatementBal.Text = "0.00"
        Me.txtDifferenceValue.Text = "0.00"
        Me.txtNominalBalValue.Text = "0.00"
        Me.txtRecBalanceValue.Text = "0.00"
        Me.txtRecItemsValue.Text = "0.00"
        Me.txtUnClearedValue.Text = "0.00"
        Me.grdTransactions.Visible = False

    End Sub

    ''' <summary>
    ''' With bTestExists True nothing is written and AlreadyExists is returned. Otherwise every grid
    ''' row is written, including rows hidden by the filter. For a payslip only the children are
    ''' saved, not the parent's own entry; the parent's flag is rebuilt from its children on the
    ''' next load. Entries with LedgerID 0 are skipped. The account's ReconciledBalance is then
    ''' overwritten with mRecBalance when BankAccount has been loaded by
    ''' LoadAccountTrans.
    ''' </summary>
    Public Function SaveData(ByVal bTestExists As Boolean) As SaveReturnEnum

        ' Each grid row gets its own new cBankRec carrying only the LedgerID and the flag before
        ' Save. When writing, no Return is reached, so the caller receives SaveReturnEnum's
        ' default value.
        Dim dRow As Infragistics.Win.UltraWinGrid.UltraGridRow
        Dim dRowChild As Infragistics.Win.UltraWinGrid.UltraGridRow
        Dim bFinish As Boolean
        Dim BankRec As cBankRec

        If Not bTestExists Then

            'Let's see iterate through the rows and see which ones are reconciled
            For Each dRow In grdTransactions.Rows
                If dRow.HasChild Then
                    dRowChild = dRow.GetChild(0)
                    While Not (dRowChild.HasNextSibling = False And bFinish = True)
                        BankRec = New cBankRec(Me.connectionString)
                        BankRec.LedgerID = dRowChild.Cells("LedgerID").Value

                        ' The text of the Boolean cell is compared with "True"; any other text, an
                        ' empty cell included, saves as not reconciled.
                        If dRowChild.Cells("Reconciled").Text = "True" Then
                            BankRec.Reconciled = True
                        Else
                            BankRec.Reconciled = False
                        End If

                        If BankRec.LedgerID <> 0 Then
                            BankRec.Save()
                        End If

                        If Not dRowChild.HasNextSibling Then
                            bFinish = True
                        Else

                            dRowChild = dRowChild.GetSibling(Infragistics.Win.UltraWinGrid.SiblingRow.Next)

                        End If
                    End While
                    ' Cleared after each walk; left True, the next parent's last or only line
                    ' would not be saved.
                    bFinish = False
                Else

                    BankRec = New cBankRec(Me.connectionString)
                    BankRec.LedgerID = dRow.Cells("LedgerID").Value

                    If dRow.Cells("Reconciled").Text = "True" Then
                        BankRec.Reconciled = True
                    Else
                        BankRec.Reconciled = False
                    End If

                    If BankRec.LedgerID <> 0 Then
                        BankRec.Save()
                    End If

                End If
            Next

            If BankAccount IsNot Nothing Then
                BankAccount.ReconciledBalance = mRecBalance
                BankAccount.Save()
            End If

        Else
            Return SaveReturnEnum.AlreadyExists
        End If


    End Function

    ''' <summary>
    ''' Builds a fresh DataSet, shows the grid and rebinds; setupGridColumns must come after the
    ''' rebinding because it styles the bands the binding creates, including the child band that
    ''' exists only through the PaySlipLink relation.
    ''' </summary>
    Private Sub updateTransactionsList()

        createDataSet()

        grdTransactions.Visible = True
        grdTransactions.DataSource = Nothing

        Me.grdTransactions.DataSource = mTransactionDataSet
        Me.grdTransactions.Rows.Refresh(Infragistics.Win.UltraWinGrid.RefreshRow.ReloadData)

        'Setup the Appearance of the grid
        setupGridColumns()

    End Sub

    ''' <summary>
    ''' Both tables share the same ten columns so parent and child rows can be handled alike. The
    ''' PaySlipLink relation joins them on PayslipIntNo; created this way, ADO.NET adds a unique
    ''' constraint on the parent column and a foreign key on the child column, so parent payslip
    ''' numbers must be distinct and each child must match a parent, or Rows.Add throws.
    ''' </summary>
    Private Sub createDataSet()

        Dim tableBankRecs As New DataTable("tableBankRecs")
        Dim tableDrillDown As New DataTable("tableDrillDown")
        Dim tableBankRecsPKLedgerID, tableBankRecsBaseAmount, tableBankRecsPayment, tableBankRecsReceipt As DataColumn
        Dim tableBankRecsTransType, tableBankRecsReference, tableBankRecsPaySlipNo As DataColumn
        Dim tableDrillDownPKLedgerID, tableDrillDownBaseAmount, tableDrillDownPayment, tableDrillDownReceipt As DataColumn
        Dim tableDrillDownTransType, tableDrillDownReference, tableDrillDownPaySlipNo As DataColumn
        Dim tableBankRecsTransDate As DataColumn
        Dim tableDrillDownTransDate As DataColumn
        Dim tableBankRecsPayslipIntNo, tableDrillDownPayslipIntNo As DataColumn
        Dim tableBankRecsReconciled, tableDrillDownReconciled As DataColumn
        Dim pk() As DataColumn
        Dim payslipRelation As DataRelation

        'Set up the mainTable
        tableBankRecsPKLedgerID = New DataColumn("LedgerID", GetType(System.Int32))
        tableBankRecsTransType = New DataColumn("TransType", GetType(System.String))
        tableBankRecsTransDate = New DataColumn("TransDate", GetType(System.DateTime))
        tableBankRecsReference = New DataColumn("Reference", GetType(System.String))
        tableBankRecsPayslipIntNo = New DataColumn("PayslipIntNo", GetType(System.Int32))
        tableBankRecsPaySlipNo = New DataColumn("PayslipNo", GetType(System.String))
        tableBankRecsBaseAmount = New DataColumn("BaseAmount", GetType(System.Double))
        tableBankRecsPayment = New DataColumn("Payment", GetType(System.Double))
        tableBankRecsReceipt = New DataColumn("Receipt", GetType(System.Double))
        tableBankRecsReconciled = New DataColumn("Reconciled", GetType(System.Boolean))

        tableDrillDownPKLedgerID = New DataColumn("LedgerID", GetType(System.Int32))
        tableDrillDownTransType = New DataColumn("TransType", GetType(System.String))
        tableDrillDownTransDate = New DataColumn("TransDate", GetType(System.DateTime))
        tableDrillDownReference = New DataColumn("Reference", GetType(System.String))
        tableDrillDownPayslipIntNo = New DataColumn("PayslipIntNo", GetType(System.Int32))
        tableDrillDownPaySlipNo = New DataColumn("PayslipNo", GetType(System.String))
        tableDrillDownBaseAmount = New DataColumn("BaseAmount", GetType(System.Double))
        tableDrillDownPayment = New DataColumn("Payment", GetType(System.Double))
        tableDrillDownReceipt = New DataColumn("Receipt", GetType(System.Double))
        tableDrillDownReconciled = New DataColumn("Reconciled", GetType(System.Boolean))

        ReDim pk(0)

        'Setup the datatable
        tableBankRecs.Columns.Add(tableBankRecsPKLedgerID)
        tableBankRecs.Columns.Add(tableBankRecsTransType)
        tableBankRecs.Columns.Add(tableBankRecsTransDate)
        tableBankRecs.Columns.Add(tableBankRecsReference)
        tableBankRecs.Columns.Add(tableBankRecsPayslipIntNo)
        tableBankRecs.Columns.Add(tableBankRecsPaySlipNo)
        tableBankRecs.Columns.Add(tableBankRecsBaseAmount)
        tableBankRecs.Columns.Add(tableBankRecsPayment)
        tableBankRecs.Columns.Add(tableBankRecsReceipt)
        tableBankRecs.Columns.Add(tableBankRecsReconciled)

        tableDrillDown.Columns.Add(tableDrillDownPKLedgerID)
        tableDrillDown.Columns.Add(tableDrillDownTransType)
        tableDrillDown.Columns.Add(tableDrillDownTransDate)
        tableDrillDown.Columns.Add(tableDrillDownReference)
        tableDrillDown.Columns.Add(tableDrillDownPayslipIntNo)
        tableDrillDown.Columns.Add(tableDrillDownPaySlipNo)
        tableDrillDown.Columns.Add(tableDrillDownBaseAmount)
        tableDrillDown.Columns.Add(tableDrillDownPayment)
        tableDrillDown.Columns.Add(tableDrillDownReceipt)
        tableDrillDown.Columns.Add(tableDrillDownReconciled)

        mTransactionDataSet = New DataSet("mTransactionsDataSet")

        'Add tables
        mTransactionDataSet.Tables.Add(tableBankRecs)
        mTransactionDataSet.Tables.Add(tableDrillDown)

        'Establish relationships
        payslipRelation = New DataRelation("PaySlipLink", tableBankRecsPayslipIntNo, tableDrillDownPayslipIntNo)

        'Add it
        mTransactionDataSet.Relations.Add(payslipRelation)


        'create data tables.
        Call populateTables(tableBankRecs, tableDrillDown)

        ' Runs after both tables are filled, since it reads the child flags to set each parent's
        ' flag.
        Call SetDrilldownReconciled(tableBankRecs, tableDrillDown)
    End Sub

    ''' <summary>
    ''' A parent with payslip lines counts as reconciled only if every line is. The loop stops at
    ''' the first unticked line: lines ticked, unticked, ticked leave the parent False after two
    ''' checks. Parents with a negative temporary number match no line, because only positive
    ''' numbers reach the child table, so they keep their own stored flag.
    ''' </summary>
    Private Sub SetDrilldownReconciled(ByVal tableBankRecs As DataTable, ByVal tableDrillDown As DataTable)

        Dim RowBankRecsParent As DataRow
        Dim RowBankRecsChild As DataRow
        Dim i As Integer
        Dim bReconciled As Boolean

        For Each RowBankRecsParent In tableBankRecs.Rows

            'Set reconciled value
            Dim childRows() As DataRow
            ' The filter is built as text from the parent's number, such as PaySlipIntNo = 42, and
            ' a negative number such as -1 still forms a valid comparison.
            childRows = tableDrillDown.Select("PaySlipIntNo" & " = " & RowBankRecsParent("PaySlipIntNo"))

            If childRows.Length > 0 Then
                bReconciled = True
                i = 0

                Do
                    RowBankRecsChild = childRows(i)
                    bReconciled = CBool(RowBankRecsChild("Reconciled"))
                    i = i + 1
                Loop Until bReconciled = False Or i = childRows.Length

                RowBankRecsParent("Reconciled") = bReconciled

            End If


        Next

    End Sub

    ''' <summary>
    ''' Fills the parent table from the list queried with True and the child table from the list
    ''' queried with False, both for nomID from mStartDate. Each BaseAmount goes to exactly one
    ''' side: a negative amount becomes a positive Receipt and leaves Payment DBNull, and anything
    ''' else, zero included, becomes Payment. Example: -250 gives Receipt 250; 80 gives Payment 80.
    ''' </summary>
    Private Sub populateTables(ByVal tableBankRecs As DataTable, ByVal tableDrillDown As DataTable)
        Dim rowBankRecs, rowDrillDown As DataRow
        Dim bankRecListAll, bankRecListPaid As New cBankRecList
        Dim bankRec As New cBankRec(connectionString)
        Dim dAmount As Double
        Dim iTransType As Integer
        Dim dTotal As Double
        Dim oFuncs As New BRAROZO.SME.Functions.Functions
        Dim iTempPaySlipIntNo As Integer = 0
        Dim oNomLedger As New BRAROZO.SME.Ledger.cLedger

        'All transactions for bank
        bankRecListAll.Populate(connectionString, nomID, mStartDate, True)
        dTotal = 0

        'Do the first table
        For Each bankRec In bankRecListAll

            rowBankRecs = tableBankRecs.NewRow
            rowBankRecs.Item("LedgerID") = bankRec.LedgerID
            iTransType = bankRec.TransType
            ' Type codes are stored as display names from getTransTypeString, so the grid shows
            ' names rather than numbers.
            rowBankRecs.Item("TransType") = oFuncs.getTransTypeString(iTransType)
            rowBankRecs.Item("TransDate") = bankRec.TransDate
            rowBankRecs.Item("Reference") = bankRec.Reference
            dAmount = bankRec.BaseAmount
            rowBankRecs.Item("BaseAmount") = dAmount
            'Check that only one side is used
            If dAmount < 0 Then
                rowBankRecs.Item("Receipt") = (dAmount * -1)
            Else
                rowBankRecs.Item("Payment") = dAmount
            End If

            rowBankRecs.Item("Reconciled") = bankRec.Reconciled

            rowBankRecs.Item("PayslipNo") = bankRec.PaySlipNo

            ' Entries without a payslip get distinct negative numbers -1, -2, -3 in order, so the
            ' unique constraint on the parent column holds and no child, all of which carry
            ' positive numbers, links to them. The temporary number is also written back to the
            ' list entry.
            If bankRec.PaySlipIntNo = 0 Then
                iTempPaySlipIntNo = iTempPaySlipIntNo - 1
                bankRec.PaySlipIntNo = iTempPaySlipIntNo
                rowBankRecs.Item("PayslipIntNo") = iTempPaySlipIntNo
            Else
                rowBankRecs.Item("PayslipIntNo") = bankRec.PaySlipIntNo
            End If

            tableBankRecs.Rows.Add(rowBankRecs)
        Next

        'Do the second table
        bankRecListPaid.Populate(connectionString, nomID, mStartDate, False)

        'Do the second table
        For Each bankRec In bankRecListPaid
            ' Only lines belonging to a payslip become child rows, and each must carry a number
            ' present among the parents or the foreign key constraint rejects it.
            If bankRec.PaySlipIntNo > 0 Then
                rowDrillDown = tableDrillDown.NewRow
                rowDrillDown.Item("LedgerID") = bankRec.LedgerID
                iTransType = bankRec.TransType
                rowDrillDown.Item("TransType") = oFuncs.getTransTypeString(iTransType)
                rowDrillDown.Item("TransDate") = bankRec.TransDate
                rowDrillDown.Item("Reference") = bankRec.Reference
                dAmount = bankRec.BaseAmount
                rowDrillDown.Item("BaseAmount") = dAmount
                'Check that only one side is used
                If dAmount < 0 Then
                    rowDrillDown.Item("Receipt") = (dAmount * -1)
                Else
                    rowDrillDown.Item("Payment") = dAmount
                End If

                rowDrillDown.Item("PayslipNo") = bankRec.PaySlipNo

                rowDrillDown.Item("Reconciled") = bankRec.Reconciled

                rowDrillDown.Item("PayslipIntNo") = bankRec.PaySlipIntNo

                tableDrillDown.Rows.Add(rowDrillDown)

            End If

        Next


    End Sub

    ''' <summary>
    ''' Points the help provider at the help file beside the executable and gives each direct child
    ''' control the same topic; controls nested inside containers are not reached by this loop.
    ''' </summary>
    Private Sub BankReconciliation_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Add Help support
        HelpProvider1.HelpNamespace = Application.StartupPath & "\bkhelp.chm"
        Dim ctrl As Control
        For Each ctrl In Me.Controls
            HelpProvider1.SetHelpKeyword(ctrl, "bank_reconciliation.htm")
            HelpProvider1.SetHelpNavigator(ctrl, HelpNavigator.Topic)
        Next
    End Sub

    ''' <summary>
    ''' Tidies the filter drop-down for a header: the entry at index 1 is removed, which needs at
    ''' least two entries, and True and False show as Yes and No. Only the display text changes, so
    ''' the values filtered on stay Boolean.
    ''' </summary>
    Private Sub grdTransactions_BeforeRowFilterDropDown(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.BeforeRowFilterDropDownEventArgs) Handles grdTransactions.BeforeRowFilterDropDown
        ' Remove empty option
        e.ValueList.ValueListItems.RemoveAt(1)

        Dim vli As Infragistics.Win.ValueListItem
        For Each vli In e.ValueList.ValueListItems
            If vli.DisplayText = "True" Then
                vli.DisplayText = "Yes"
            End If
            If vli.DisplayText = "False" Then
                vli.DisplayText = "No"
            End If
        Next

    End Sub

    ''' <summary>
    ''' The base OnLoad runs first, raising Load and so the help setup, before the shared grid style
    ''' is applied.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)
        BRAROZO.SME.UI.Win.ExtendedControlsVB.VisualStyles.Colors.SetGridStyle(grdTransactions)
    End Sub

    ''' <summary>
    ''' Toggles between ticking and unticking all visible entries. The state lives only in
    ''' bAllReconciled, so manual ticks and account changes do not move it: the first click always
    ''' ticks, and the caption names the action the next click will take.
    ''' </summary>
    Private Sub cmdReconcileAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReconcileAll.Click
        bAllReconciled = Not bAllReconciled
        RecAll(bAllReconciled)

        If bAllReconciled = True Then
            cmdReconcileAll.Text = "Un-reconcile All"
        Else
            cmdReconcileAll.Text = "Reconcile All"
        End If

    End Sub
End Class
