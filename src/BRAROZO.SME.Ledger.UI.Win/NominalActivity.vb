' Shows one nominal account inside a host generic form, with an embedded NominalAccount1 editor
' for its details and an Infragistics grid of its ledger transactions; the grid's header rows load
' up front and its analysis rows load the first time a row is expanded. Assigning setAppEngine
' supplies the connection string, and assigning setNomAcc or a selection-change event loads the
' editor and rebuilds the grid through updateTransactionsList. Save, close, cancel, change and
' activation requests arrive as shared events that every open instance receives, and each handler
' calls checkIfActive so that only the instance in the active window acts. The isNominalActivity
' flag switches the debit/credit sign convention and the column captions between a nominal view
' and a payments/receipts view.
Imports System.Resources
Imports BRAROZO.SME.Financials.Win
Imports Infragistics.Win
Imports BRAROZO.SME.Codes

Public Class NominalActivity

    ''' <summary>
    ''' One Events object shared by all instances; this class uses it to raise the nominal list
    ''' refresh and new-account requests after a save.
    ''' </summary>
    Public Shared WithEvents m_Events As BRAROZO.SME.Financials.Win.Events.Events = New BRAROZO.SME.Financials.Win.Events.Events

    ''' <summary>
    ''' Copied from appBookkeeping.ConnectionBroker when the engine is assigned, and passed to every
    ''' ledger, period and invoice lookup below.
    ''' </summary>
    Private connectionString As String
    ''' <summary>
    ''' Rebuilt from scratch by createDataSet on each updateTransactionsList call, so drill-down
    ''' rows loaded earlier are discarded with it.
    ''' </summary>
    Private mTransactionDataSet As DataSet
    Private m_oForms As WinManager.finWindowsManager
    ''' <summary>
    ''' Set only by SaveAndCloseNomAccount after a save without errors; CloseSavedForm reads it, so
    ''' a form closes only after its own save has succeeded.
    ''' </summary>
    Private closeForm As Boolean
    Private m_oFuncs As Functions.Functions = New Functions.Functions
    ''' <summary>
    ''' False until the first activation builds the nominal toolbar; later activations reuse the two
    ''' cached collections below instead of rebuilding it.
    ''' </summary>
    Private localToolbarCreated As Boolean
    Private ToolsToInsert As Collection = New Collection
    Private NewPopupButtonsToInsert As Collection = New Collection
    ''' <summary>
    ''' When True, negative amounts go to Debits and positive ones to Credits, and the captions stay
    ''' Debits/Credits; when False, the signs swap and the captions become Payments/Receipts.
    ''' </summary>
    Private isNominalActivity As Boolean

    Public Sub New()
        InitializeComponent()
        ' These events are shared, so every open NominalActivity receives each one; the handlers
        ' decide for themselves whether their window is the active one.
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnNomTransGridUpdateEvent, AddressOf updateTransactionsList
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnNominalSaveAccountEvent, AddressOf SaveNomAccount
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnNominalSaveAndCloseAccountEvent, AddressOf SaveAndCloseNomAccount
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnNominalSaveAndNewAccountEvent, AddressOf SaveAndNewNomAccount
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnCloseSavedFormEvent, AddressOf CloseSavedForm
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnNomAccountSelectedChangeEvent, AddressOf NomAccountSelectionChanged
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnGenericFormActivateEvent, AddressOf FormActivate
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnChangeMadeEvent, AddressOf MadeChanges
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnCancelSave, AddressOf CancelSave
    End Sub

    Public Property WindowsManager() As WinManager.finWindowsManager
        Get
            Return m_oForms
        End Get
        Set(ByVal Value As WinManager.finWindowsManager)
            m_oForms = Value
        End Set
    End Property

    Private appBookkeeping As BRAROZO.SME.Financials.BusinessLogic.appEngine

    ''' <summary>
    ''' The setter must run before the account is set, because connectionString is empty until then
    ''' and every query in this class uses it.
    ''' </summary>
    Public Property setAppEngine() As BRAROZO.SME.Financials.BusinessLogic.appEngine
        Get
            Return appBookkeeping
        End Get
        Set(ByVal Value As BRAROZO.SME.Financials.BusinessLogic.appEngine)
            appBookkeeping = Value
            If Not appBookkeeping Is Nothing Then
                connectionString = appBookkeeping.ConnectionBroker
                NominalAccount1.setAppEngine = appBookkeeping
            End If
        End Set
    End Property
    Private nomAccountLedger As cLedger
    ''' <summary>
    ''' Account ID used as the key for both the header ledger query and the drill-down query.
    ''' </summary>
    Private nomID As Integer
    Private nomAccount As cNominalAccount

    ''' <summary>
    ''' The setter reads Value.AccountID immediately, so it needs a non-null account; it then
    ''' configures the editor and reloads the whole grid, which queries the database.
    ''' </summary>
    Public Property setNomAcc() As cNominalAccount
        Get
            Return nomAccount
        End Get
        Set(ByVal Value As cNominalAccount)
            nomAccount = Value
            ' Cached here because populateTables and PopulateNominalDrillDown query by this ID
            ' rather than through nomAccount.
            nomID = nomAccount.AccountID
            setupNominalAccount1()
            updateTransactionsList()
        End Set
    End Property

    Public Property nomActivity() As Boolean
        Get
            Return isNominalActivity
        End Get
        Set(ByVal Value As Boolean)
            isNominalActivity = Value
        End Set
    End Property

    ''' <summary>
    ''' Requires nomAccount to be set before the control loads, since BeginEdit is called on it
    ''' unconditionally.
    ''' </summary>
    Private Sub NominalActivity_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'code to set focus to description textbox and begin edit on
        'nominal account code from selected in treeview or when
        'New Nominal Account menu option is selected
        Me.NominalAccount1.cmbType.Focus()
        Me.nomAccount.BeginEdit()
    End Sub


    ''' <summary>
    ''' The shared events hold delegates to this instance, so without these RemoveHandler calls a
    ''' disposed control would stay reachable and keep answering save and selection events.
    ''' </summary>
    Private Sub NominalActivity_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        NominalAccount1.Dispose()
        appBookkeeping = Nothing
        grdTransactions.Dispose()
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnNomTransGridUpdateEvent, AddressOf updateTransactionsList
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnNominalSaveAccountEvent, AddressOf SaveNomAccount
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnNominalSaveAndCloseAccountEvent, AddressOf SaveAndCloseNomAccount
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnNominalSaveAndNewAccountEvent, AddressOf SaveAndNewNomAccount
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnCloseSavedFormEvent, AddressOf CloseSavedForm
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnNomAccountSelectedChangeEvent, AddressOf NomAccountSelectionChanged
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnGenericFormActivateEvent, AddressOf FormActivate
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnChangeMadeEvent, AddressOf MadeChanges
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnCancelSave, AddressOf CancelSave
    End Sub



    ''' <summary>
    ''' Used on the setNomAcc path only; loadNewNomAccount assigns the account to the editor without
    ''' repeating the form type and code-box settings.
    ''' </summary>
    Private Sub setupNominalAccount1()
        'code to open nominal account for a pre-exising account
        NominalAccount1.setNomAcc() = Me.nomAccount
        NominalAccount1.setFormType() = NominalAccount.FormTypeEnum.ACCOUNTEDIT
        ' The code is the account's identity, so it cannot be edited on an existing account.
        NominalAccount1.txtCode.Enabled = False
        Me.NominalAccount1.Dock = DockStyle.Fill
    End Sub


    ''' <summary>
    ''' Column keys must match the names created in createDataSet exactly; a renamed or missing
    ''' column makes the indexer fail here, and band 1 exists only because of the relation added
    ''' there.
    ''' </summary>
    Private Sub setupGridColumns()
        Dim oBand1 As Infragistics.Win.UltraWinGrid.UltraGridBand
        Dim oBand2 As Infragistics.Win.UltraWinGrid.UltraGridBand

        ' sets transaction header grid properties
        Me.grdTransactions.DisplayLayout.AutoFitColumns = True
        ' With AutoFitColumns on, the widths set below act as relative proportions of the grid
        ' width, not fixed pixel sizes.
        Me.grdTransactions.DisplayLayout.ViewStyleBand = Infragistics.Win.UltraWinGrid.ViewStyleBand.OutlookGroupBy

        '---------------------------------------------
        'sets up parent/header rows within grid
        '---------------------------------------------
        oBand1 = Me.grdTransactions.DisplayLayout.Bands(0)

        ' Nominal ID, Batch Ref, BaseAmount and PeriodID stay bound but hidden: Batch Ref and
        ' PeriodID key the drill-down relation and BaseAmount feeds the running balance.
        oBand1.Columns("Nominal ID").Hidden = True
        oBand1.Columns("Date").Width = 15
        oBand1.Columns("Date").Header.Caption = "From Date"
        oBand1.Columns("Date").Header.VisiblePosition = 0
        oBand1.Columns("Date").CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit
        oBand1.Columns("Period").Width = 30
        oBand1.Columns("Period").Header.Caption = "Period"
        oBand1.Columns("Period").Header.VisiblePosition = 1
        oBand1.Columns("Period").CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit
        oBand1.Columns("Reference").Width = 20
        oBand1.Columns("Reference").Header.VisiblePosition = 2
        oBand1.Columns("Reference").CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit
        oBand1.Columns("Batch Ref").Hidden = True
        oBand1.Columns("Transaction Type").Width = 25
        oBand1.Columns("Transaction Type").Header.VisiblePosition = 3
        oBand1.Columns("Transaction Type").CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit
        oBand1.Columns("BaseAmount").Hidden = True
        oBand1.Columns("Debits").Width = 20
        oBand1.Columns("Debits").Header.VisiblePosition = 4
        oBand1.Columns("Debits").Format = "#0.00"
        oBand1.Columns("Debits").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
        oBand1.Columns("Debits").CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit
        oBand1.Columns("Credits").Width = 20
        oBand1.Columns("Credits").Header.VisiblePosition = 5
        oBand1.Columns("Credits").Format = "#0.00"
        oBand1.Columns("Credits").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
        oBand1.Columns("Credits").CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit
        oBand1.Columns("Balance").Width = 20
        oBand1.Columns("Balance").Header.VisiblePosition = 6
        oBand1.Columns("Balance").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
        oBand1.Columns("Balance").CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit
        'change wording of column headers on drilldown
        If Not isNominalActivity Then
            oBand1.Columns("Debits").Header.Caption = "Payments"
            oBand1.Columns("Credits").Header.Caption = "Receipts"
        End If
        oBand1.Columns("PeriodID").Hidden = True
        oBand1 = Nothing

        '--------------------------------------------------
        'sets up drill down/parent rows within grid
        '--------------------------------------------------
        oBand2 = Me.grdTransactions.DisplayLayout.Bands(1)

        ' Child-band layout depends on the view: the nominal view leaves the contact columns in
        ' their default positions, while the other view places Contact Code and Contact Name
        ' before Reference.
        oBand2.Columns("Nominal ID").Hidden = True
        oBand2.Columns("Date").Width = 100
        oBand2.Columns("Date").Header.VisiblePosition = 0
        If isNominalActivity Then
            oBand2.Columns("Reference").Width = 150
            oBand2.Columns("Reference").Header.VisiblePosition = 1
            oBand2.Columns("Batch Ref").Hidden = True
            oBand2.Columns("Narrative").Width = 300
            oBand2.Columns("Narrative").Header.VisiblePosition = 2
            oBand2.Columns("Debits").Width = 100
            oBand2.Columns("Debits").Header.VisiblePosition = 3
            oBand2.Columns("Debits").Format = "#0.00"
            oBand2.Columns("Debits").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
            oBand2.Columns("Credits").Width = 100
            oBand2.Columns("Credits").Header.VisiblePosition = 4
        Else
            oBand2.Columns("Contact Code").Width = 100
            oBand2.Columns("Contact Code").Header.VisiblePosition = 1
            oBand2.Columns("Contact Name").Width = 150
            oBand2.Columns("Contact Name").Header.VisiblePosition = 2
            oBand2.Columns("Reference").Width = 150
            oBand2.Columns("Reference").Header.VisiblePosition = 3
            oBand2.Columns("Batch Ref").Hidden = True
            oBand2.Columns("Narrative").Width = 300
            oBand2.Columns("Narrative").Header.VisiblePosition = 4
            oBand2.Columns("Debits").Width = 100
            oBand2.Columns("Debits").Header.VisiblePosition = 5
            oBand2.Columns("Debits").Format = "#0.00"
            oBand2.Columns("Debits").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
            oBand2.Columns("Credits").Width = 100
            oBand2.Columns("Credits").Header.VisiblePosition = 6
            'change wording of column headers on drilldown
            oBand2.Columns("Debits").Header.Caption = "Payments"
            oBand2.Columns("Credits").Header.Caption = "Receipts"
        End If
        ' Credits formatting is shared by both branches, so it sits after the If rather than
        ' inside each arm.
        oBand2.Columns("Credits").Format = "#0.00"
        oBand2.Columns("Credits").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
        oBand2.Columns("PeriodID").Hidden = True
        oBand2 = Nothing

    End Sub

    Private Sub setupGridStyles()
        Me.grdTransactions.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False
    End Sub

    ''' <summary>
    ''' Header rows carry a computed Balance string column that child rows lack, and child rows
    ''' carry contact and narrative columns that header rows lack.
    ''' </summary>
    Private Sub createDataSet()
        Dim oTableLedger As DataTable
        Dim oTableDrillDown As DataTable
        Dim oDataRelation As DataRelation

        oTableLedger = New DataTable("tableLedger")
        oTableDrillDown = New DataTable("tableDrillDown")

        'data columns for parent/header rows
        Dim DCNominalID As DataColumn = New DataColumn("Nominal ID", GetType(System.Int32))
        Dim DCTransDate As DataColumn = New DataColumn("Date", GetType(System.DateTime))
        Dim DCPeriod As DataColumn = New DataColumn("Period", GetType(System.String))
        Dim DCReference As DataColumn = New DataColumn("Reference", GetType(System.String))
        Dim DCBatchRef As DataColumn = New DataColumn("Batch Ref", GetType(System.String))
        Dim DCTranType As DataColumn = New DataColumn("Transaction Type", GetType(System.String))
        Dim DCBaseAmount As DataColumn = New DataColumn("BaseAmount", GetType(System.Double))
        Dim DCDebits As DataColumn = New DataColumn("Debits", GetType(System.Double))
        Dim DCCredits As DataColumn = New DataColumn("Credits", GetType(System.Double))
        ' Typed String because CalculateBalances writes formatted text with a Dr or Cr suffix into
        ' it rather than a number.
        Dim DCBalance As DataColumn = New DataColumn("Balance", GetType(System.String))
        Dim DCPeriodID As DataColumn = New DataColumn("PeriodID", GetType(System.Int32))

        'data columns for nominal account analysis rows
        Dim DCNAnalysisID As DataColumn = New DataColumn("Nominal ID", GetType(System.Int32))
        Dim DCNAnalysisDate As DataColumn = New DataColumn("Date", GetType(System.DateTime))
        Dim DCNAnalysisContactCode As DataColumn = New DataColumn("Contact Code", GetType(System.String))
        Dim DCNAnalysisContactName As DataColumn = New DataColumn("Contact Name", GetType(System.String))
        Dim DCNAnalysisReference As DataColumn = New DataColumn("Reference", GetType(System.String))
        Dim DCNAnalysisBatchRef As DataColumn = New DataColumn("Batch Ref", GetType(System.String))
        Dim DCNAnalysisNarrative As DataColumn = New DataColumn("Narrative", GetType(System.String))
        Dim DCNAnalysisDebits As DataColumn = New DataColumn("Debits", GetType(System.Double))
        Dim DCNAnalysisCredits As DataColumn = New DataColumn("Credits", GetType(System.Double))
        Dim DCNAnalysisPeriodID As DataColumn = New DataColumn("PeriodID", GetType(System.Int32))

        oTableLedger.Columns.Add(DCNominalID)
        oTableLedger.Columns.Add(DCTransDate)
        oTableLedger.Columns.Add(DCPeriod)
        oTableLedger.Columns.Add(DCReference)
        oTableLedger.Columns.Add(DCBatchRef)
        oTableLedger.Columns.Add(DCTranType)
        oTableLedger.Columns.Add(DCBaseAmount)
        oTableLedger.Columns.Add(DCDebits)
        oTableLedger.Columns.Add(DCCredits)
        oTableLedger.Columns.Add(DCBalance)
        oTableLedger.Columns.Add(DCPeriodID)

        oTableDrillDown.Columns.Add(DCNAnalysisID)
        oTableDrillDown.Columns.Add(DCNAnalysisDate)
        oTableDrillDown.Columns.Add(DCNAnalysisContactCode)
        oTableDrillDown.Columns.Add(DCNAnalysisContactName)
        oTableDrillDown.Columns.Add(DCNAnalysisReference)
        oTableDrillDown.Columns.Add(DCNAnalysisBatchRef)
        oTableDrillDown.Columns.Add(DCNAnalysisNarrative)
        oTableDrillDown.Columns.Add(DCNAnalysisDebits)
        oTableDrillDown.Columns.Add(DCNAnalysisCredits)
        oTableDrillDown.Columns.Add(DCNAnalysisPeriodID)

        mTransactionDataSet = New DataSet("mTransactionsDataSet")
        mTransactionDataSet.Tables.Add(oTableLedger)
        mTransactionDataSet.Tables.Add(oTableDrillDown)

        ' Arrays of length two (indexes 0 and 1): a child row belongs to a header row only when
        ' both its batch reference and its period ID match.
        Dim ParentCols(1) As DataColumn
        Dim ChildCols(1) As DataColumn

        ParentCols(0) = DCBatchRef
        ParentCols(1) = DCPeriodID

        ChildCols(0) = DCNAnalysisBatchRef
        ChildCols(1) = DCNAnalysisPeriodID

        ' The relation makes the grid show tableDrillDown as band 1 under each tableLedger row; a
        ' child row added without matching keys would be rejected, because adding the relation
        ' also creates a foreign-key constraint.
        oDataRelation = New DataRelation("BatchRefLink", ParentCols, ChildCols)
        mTransactionDataSet.Relations.Add(oDataRelation)

        ' Only header rows are filled here; child rows are loaded per header row by
        ' grdTransactions_BeforeRowExpanded.
        populateTables(oTableLedger, oTableDrillDown)
    End Sub

    ''' <summary>
    ''' Fills tableLedger with one row per item returned by the ledger query for nomID; Balance is
    ''' left empty for CalculateBalances to fill.
    ''' </summary>
    Private Sub populateTables(ByVal tableLedger As DataTable, ByVal tableDrillDown As DataTable)
        Dim row As DataRow
        Dim LineItem As cLedgerItem
        LineItem = New cLedgerItem(Me.connectionString)
        Dim amount As Double
        Dim oLedger As cLedger = New cLedger
        Dim functions As Functions.Functions = New Functions.Functions
        Dim selectPeriod As Period.SelectPeriodDates = New Period.SelectPeriodDates
        Dim nTransType As Integer

        'Create object to hold notes
        Dim objLedgerNote As cNote = New cNote

        'Populate array list with periods from Period.dll
        selectPeriod.populatePeriodList(connectionString)

        oLedger.Populate(connectionString, nomID, True)
        For Each LineItem In oLedger
            row = tableLedger.NewRow()
            row("Nominal ID") = LineItem.NominalAccount.AccountID
            row("Date") = LineItem.TransDate
            'Get Period From name in Period object
            row("Period") = selectPeriod.getPeriodDates(LineItem.Period)
            row("PeriodID") = LineItem.PeriodID

            nTransType = LineItem.TransactionType
            ' Reference is the source prefix, six spaces and the batch ref; a SalesInvoice item
            ' with batch ref B1 gives "SDB      B1".
            row("Reference") = GetTransSourceDesc(nTransType) & "      " & LineItem.BatchRef

            row("Batch Ref") = LineItem.BatchRef
            row("Transaction Type") = functions.getTransTypeString(nTransType)
            ' Only one of Debits or Credits is set per row, always as a positive value; BaseAmount
            ' keeps the signed value for the running balance.
            amount = LineItem.BaseAmount
            row("BaseAmount") = amount
            If isNominalActivity Then
                ' In the nominal view an amount of -75 puts 75 in Debits and leaves Credits empty,
                ' while 40 puts 40 in Credits.
                If amount < 0 Then
                    row("Debits") = -1 * amount
                Else
                    row("Credits") = amount
                End If
            Else
                If amount < 0 Then
                    row("Credits") = -1 * amount
                Else
                    row("Debits") = amount
                End If
            End If
            tableLedger.Rows.Add(row)
        Next

    End Sub


    ''' <summary>
    ''' Queries the ledger items for nomID and the expanded row's batch reference and appends them
    ''' to tableDrillDown, where the relation attaches them to that header row.
    ''' </summary>
    Private Sub PopulateNominalDrillDown(ByVal e As Infragistics.Win.UltraWinGrid.CancelableRowEventArgs)

        Dim oLedger As New cLedger
        Dim batchRef As String
        Dim LineItem As cLedgerItem
        Dim row As DataRow
        Dim amount As Double
        batchRef = CType(e.Row.Cells("Batch Ref").Value, String)
        oLedger.Populate(Me.connectionString, nomID, batchRef)
        For Each LineItem In oLedger
            row = Me.mTransactionDataSet.Tables("tableDrillDown").NewRow()
            row("Nominal ID") = LineItem.NominalAccount.AccountID
            row("Date") = LineItem.TransDate
            row("Reference") = LineItem.UserReference
            row("Batch Ref") = LineItem.BatchRef
            row("PeriodID") = LineItem.PeriodID
            LineItem.getNarratives()
            ' Only the first narrative of an item is shown; an item with none gets an empty string
            ' so InitializeRow and filtering see text rather than DBNull.
            If LineItem.Narrative.Count > 0 Then
                row("Narrative") = CType(LineItem.Narrative.Item(0), cNote).Narrative
            Else
                row("Narrative") = ""
            End If

            amount = LineItem.BaseAmount
            If isNominalActivity Then
                If amount < 0 Then
                    row("Debits") = -1 * amount
                Else
                    row("Credits") = amount
                End If
            Else
                If amount < 0 Then
                    row("Credits") = -1 * amount
                Else
                    row("Debits") = amount
                End If

                ' Contact details are looked up only in the payments/receipts view and only for
                ' purchase payments and sales receipts, with one remittance or receipt load per
                ' row; other rows keep an empty Contact Code and InitializeRow fills in N/A.
                If LineItem.TransactionType = BRAROZO.SME.TransactionType.PurchasePayment Then
                    'update contact name/code if trans type purchase payment
                    Dim oRemit As New BRAROZO.SME.Invoice.cRemittance(Me.connectionString)
                    oRemit.ConnectionBroker = Me.connectionString
                    oRemit.LedgerTransactionNumber = LineItem.LedgerID
                    oRemit.Refresh(False)
                    oRemit.Supplier.Refresh()
                    row("Contact Code") = oRemit.Supplier.Code()
                    row("Contact Name") = oRemit.Supplier.Name
                ElseIf LineItem.TransactionType = BRAROZO.SME.TransactionType.SalesReceipt Then
                    'update contact name/code if trans type sales payment
                    Dim oReceipt As New BRAROZO.SME.Invoice.cReceipt(Me.connectionString)
                    oReceipt.ConnectionBroker = Me.connectionString
                    oReceipt.NominalLedgerNumber = LineItem.LedgerID
                    oReceipt.Refresh(False)
                    oReceipt.Customer.Refresh()
                    row("Contact Code") = oReceipt.Customer.Code()
                    row("Contact Name") = oReceipt.Customer.Name
                End If
            End If
            Me.mTransactionDataSet.Tables("tableDrillDown").Rows.Add(row)
        Next
    End Sub


    ''' <summary>
    ''' Makes the grid read-only for structure: rows can be filtered and selected but not added or
    ''' deleted, and a click selects the whole row.
    ''' </summary>
    Private Sub grdTransactions_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles grdTransactions.InitializeLayout
        With e.Layout
            .Override.RowFilterMode = Infragistics.Win.UltraWinGrid.RowFilterMode.AllRowsInBand
            .Override.AllowRowFiltering = Infragistics.Win.DefaultableBoolean.True
            .Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect
            .Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False
            .Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.No
        End With
    End Sub

    ''' <summary>
    ''' The running balance depends on the visible order of header rows, so it is recomputed after
    ''' every sort and filter change.
    ''' </summary>
    Private Sub grdTransactions_AfterSortChange(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.BandEventArgs) Handles grdTransactions.AfterSortChange
        CalculateBalances()
    End Sub

    Private Sub grdTransactions_AfterRowFilterChanged(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.AfterRowFilterChangedEventArgs) Handles grdTransactions.AfterRowFilterChanged
        CalculateBalances()
    End Sub

    ''' <summary>
    ''' Walks the top-level rows in display order and writes a cumulative total of BaseAmount into
    ''' Balance for each band-0 row that is not filtered out, so hidden rows do not contribute.
    ''' </summary>
    Private Sub CalculateBalances()
        Dim rowEnum As Infragistics.Win.UltraWinGrid.RowEnumerator = Me.grdTransactions.Rows.GetEnumerator
        Dim row As Infragistics.Win.UltraWinGrid.UltraGridRow
        Dim balance As Double = 0.0

        While rowEnum.MoveNext
            row = rowEnum.Current
            If row.Band.Index = 0 And row.IsFilteredOut = False Then
                If Not row.Cells Is Nothing Then
                    balance = CDbl(balance + row.Cells("BaseAmount").Value)
                    ' A negative running total is shown as its absolute value with Dr and a
                    ' positive one with Cr: amounts -50 then 20 give "50.00 Dr" then "30.00 Dr".
                    If balance < 0.0 Then
                        row.Cells("Balance").Value = Format(balance * -1, "#0.00") & " Dr"
                    ElseIf balance > 0.0 Then
                        row.Cells("Balance").Value = Format(balance, "#0.00") & " Cr"
                    Else
                        ' A zero total gets trailing spaces in place of a suffix, giving "0.00
                        ' ".
                        row.Cells("Balance").Value = Format(balance, "#0.00   ")
                    End If
                End If
            End If
        End While
    End Sub

    ''' <summary>
    ''' Runs for each row as it is bound; in the payments/receipts view, child rows without a
    ''' contact code show N/A in both contact columns.
    ''' </summary>
    Private Sub grdTransactions_InitializeRow(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeRowEventArgs) Handles grdTransactions.InitializeRow
        If Not isNominalActivity Then
            If e.Row.Band.Index = 1 Then
                If e.Row.Cells("Contact Code").Text.Trim.Length = 0 Then
                    e.Row.Cells("Contact Code").Value = "N/A"
                    e.Row.Cells("Contact Name").Value = "N/A"
                End If
            End If
        End If
    End Sub

    'default filter to current period
    Private Sub FilterRows()
        Dim columnFilters As Infragistics.Win.UltraWinGrid.ColumnFiltersCollection
        Dim currentPeriod As Integer
        Dim selectPeriod As Period.SelectPeriodDates = New Period.SelectPeriodDates

        'setup local variables to be current period
        columnFilters = grdTransactions.DisplayLayout.Bands(0).ColumnFilters
        ' Uses appBookkeeping directly, so the engine must be assigned before the grid is loaded.
        currentPeriod = appBookkeeping.CurrentNominalPeriodID

        'Populate array list with periods from Period.dll
        selectPeriod.populatePeriodList(connectionString)

        'Filter by period only 
        columnFilters.ClearAllFilters()
        ' The filter value is produced by the same getPeriodDates lookup that fills the Period
        ' column, so the comparison is between two strings formatted the same way.
        columnFilters("Period").FilterConditions.Add(Infragistics.Win.UltraWinGrid.FilterComparisionOperator.Equals, selectPeriod.getPeriodDates(currentPeriod))

        grdTransactions.DisplayLayout.RefreshFilters()

    End Sub

    ''' <summary>
    ''' Validates the editor fields in the order description, type, sub-type, VAT; the first empty
    ''' one shows a warning, takes focus and sets errorSaving, and nothing is saved. Callers check
    ''' errorSaving rather than the return value.
    ''' </summary>
    Public Function SaveData(ByVal bTestExists As Boolean) As SaveReturnEnum
        If (Not Me.ParentForm Is Nothing) Then
            ' The windows manager is created lazily from the grandparent form if the host has not
            ' supplied one; every event handler below repeats this step.
            If m_oForms Is Nothing Then
                m_oForms = New WinManager.finWindowsManager(Me.ParentForm.ParentForm)
            End If
            ' When bTestExists is True nothing is validated or saved and 1 is returned, leaving
            ' errorSaving unchanged from the previous save.
            If Not bTestExists Then
                Me.errorSaving = False
                If Me.NominalAccount1.cmbDescription.Text.Trim.Length > 0 Then
                    If Me.NominalAccount1.cmbType.Text.Trim.Length > 0 Then
                        If Me.NominalAccount1.cmbSubType.Text.Trim.Length > 0 Then
                            If Me.NominalAccount1.VatCombo1.cmbVAT.Text.Trim.Length > 0 Then
                                ' Re-assigning through the property reloads the editor and
                                ' rebuilds the transaction grid before the save itself.
                                setNomAcc = Me.NominalAccount1.setNomAcc
                                nomAccount.Save()

                                MessageBox.Show("Nominal Account: " + nomAccount.AnalysisCode + Chr(13) + Chr(10) + "Has been saved.", "Nominal Save Complete", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                ' The shared nominal lookup list is cleared and reloaded so that a
                                ' new or renamed account appears in other screens' code lookups.
                                Me.appBookkeeping.LookupCodes.NominalCodes.Clear()
                                Me.appBookkeeping.LookupCodes.NominalCodes.Populate(Me.connectionString, False)
                                nomAccount.EndEdit()
                                m_Events.FireNominalListViewRefresh()
                                ' A successful save clears the unsaved-changes flag that
                                ' MadeChanges sets.
                                Me.ChangesMade = False
                            Else
                                MessageBox.Show("A VAT Code must be entered.", "Enter VAT Code", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                Me.NominalAccount1.VatCombo1.cmbVAT.Focus()
                                Me.errorSaving = True
                            End If
                        Else
                            MessageBox.Show("An Account Sub-Type must be entered.", "Enter Account Sub-Type", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            Me.NominalAccount1.cmbSubType.Focus()
                            Me.errorSaving = True
                        End If
                    Else
                        MessageBox.Show("An Account Type must be entered.", "Enter Account Type", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Me.NominalAccount1.cmbType.Focus()
                        Me.errorSaving = True
                    End If
                Else
                    MessageBox.Show("An Account Description must be entered.", "Enter Account Description", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Me.NominalAccount1.cmbDescription.Focus()
                    Me.errorSaving = True
                End If
            Else
                Return 1
            End If
        Else
            ' With no host form nothing can be saved, so the call is reported as an error.
            Me.errorSaving = True
        End If
    End Function


    ''' <summary>
    ''' Rebuilds the DataSet and rebinds the grid; setting DataSource to Nothing first makes the
    ''' grid drop its old bands before the new DataSet is bound. setupGridColumns and FilterRows
    ''' must come after binding because they index bands and columns that exist only once the data
    ''' is bound.
    ''' </summary>
    Protected Sub updateTransactionsList()

        createDataSet()

        Me.grdTransactions.DataSource = Nothing
        Me.grdTransactions.DataSource = Me.mTransactionDataSet
        Me.grdTransactions.Rows.Refresh(Infragistics.Win.UltraWinGrid.RefreshRow.ReloadData)

        ' we want it to start sorted
        Me.grdTransactions.DisplayLayout.Bands(0).Columns("Date").SortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.Ascending
        Me.grdTransactions.DisplayLayout.Bands(1).Columns("Date").SortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.Ascending
        setupGridColumns()
        FilterRows()
    End Sub

    ''' <summary>
    ''' After a successful save the account is put back into edit mode so the form stays editable.
    ''' </summary>
    Protected Sub SaveNomAccount()

        If (Not Me.ParentForm Is Nothing) Then
            If m_oForms Is Nothing Then
                m_oForms = New WinManager.finWindowsManager(Me.ParentForm.ParentForm)
            End If

            ' Each open instance receives the event, but only the one whose window is active
            ' saves.
            If m_oFuncs.checkIfActive(Me.ParentForm, Me.ParentForm.ParentForm, m_oForms) Then
                SaveData(False)
                If Not errorSaving Then
                    nomAccount.BeginEdit()
                End If
            End If
        End If
    End Sub

    Protected Sub SaveAndCloseNomAccount()
        'call to event
        If (Not Me.ParentForm Is Nothing) Then
            If m_oForms Is Nothing Then
                m_oForms = New WinManager.finWindowsManager(Me.ParentForm.ParentForm)
            End If
            ' The form is not closed here; this only sets closeForm, and a later CloseSavedForm
            ' event closes it.
            If m_oFuncs.checkIfActive(Me.ParentForm, Me.ParentForm.ParentForm, m_oForms) Then
                SaveData(False)
                If Not errorSaving Then
                    closeForm = True
                End If
            End If

        End If
    End Sub

    Protected Sub SaveAndNewNomAccount()
        'call to event
        ' call to save data and close form on user selecting New Account option
        If (Not Me.ParentForm Is Nothing) Then
            If m_oForms Is Nothing Then
                m_oForms = New WinManager.finWindowsManager(Me.ParentForm.ParentForm)
            End If
            If m_oFuncs.checkIfActive(Me.ParentForm, Me.ParentForm.ParentForm, m_oForms) Then
                SaveData(False)
                If Not errorSaving Then
                    ' Raises the new-account request before closing, then marks this parent as the
                    ' active generic form so the manager knows which window is closing.
                    m_Events.FireNominalNewAccount()
                    m_oForms.ActiveGenericForm = Me.ParentForm
                    ParentForm.Close()
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Ignores activity, so every instance receives the event; only one whose own save-and-close
    ''' succeeded has closeForm set and closes.
    ''' </summary>
    Protected Sub CloseSavedForm()

        If (Not Me.ParentForm Is Nothing) Then
            If closeForm = True Then
                ParentForm.Close()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only the active instance that holds an account cancels its account edit when the event
    ''' fires.
    ''' </summary>
    Protected Sub CancelSave()
        If (Not Me.ParentForm Is Nothing) Then
            If m_oForms Is Nothing Then
                m_oForms = New WinManager.finWindowsManager(Me.ParentForm.ParentForm)
            End If
            If m_oFuncs.checkIfActive(Me.ParentForm, Me.ParentForm.ParentForm, m_oForms) AndAlso Not nomAccount Is Nothing Then
                nomAccount.CancelEdit()
            End If
        End If
    End Sub

    ''' <summary>
    ''' NomAcc is Object and is read late-bound, so the argument must expose AnalysisCode and
    ''' AccountID; the window caption and GUID are updated for the new account, for example
    ''' AccountID 42 gives GUID N42.
    ''' </summary>
    Protected Sub NomAccountSelectionChanged(ByVal NomAcc As Object)
        If (Not Me.ParentForm Is Nothing) Then

            If m_oForms Is Nothing Then
                m_oForms = New WinManager.finWindowsManager(Me.ParentForm.ParentForm)
            End If

            If m_oFuncs.checkIfActive(Me.ParentForm, Me.ParentForm.ParentForm, m_oForms) Then

                CType(Me.ParentForm, WinManager.GenericForm).Text = "Nominal Account: " & NomAcc.AnalysisCode.ToString
                NomAcc = CType(NomAcc, cNominalAccount)
                loadNewNomAccount(NomAcc)
                CType(Me.ParentForm, WinManager.GenericForm).GUID = "N" & NomAcc.AccountID

            End If
        End If
    End Sub

    ''' <summary>
    ''' On activation of this window while the Nominal category is current, the first call loads the
    ''' nominal toolbar and caches its tool collections, and later calls re-insert the cached tools
    ''' instead.
    ''' </summary>
    Protected Sub FormActivate(ByVal ActiveForm As System.Windows.Forms.Form)
        Dim NominalActive As Boolean
        ' NominalActive stays False when no windows manager has been assigned yet, so no toolbar
        ' is shown until one exists.
        If Not m_oForms Is Nothing Then
            If WinManager.finWindowsManager.m_CurrentCategory = "Nominal" Then
                NominalActive = True
            Else
                NominalActive = False
            End If

        End If

        If (Not Me.ParentForm Is Nothing) Then
            ' Need to bring the toolbar forward if CURRENTCATEGORY IS NOMINAL ACCOUNT
            Dim comFuncs As New CommonLedgerFuncs(appBookkeeping)
            If Me.ParentForm Is ActiveForm Then
                If NominalActive Then
                    If localToolbarCreated Then
                        comFuncs.CreateSpecificToolbar(ToolsToInsert, Nothing, NewPopupButtonsToInsert, CommonLedgerFuncs.m_Toolbar, CommonLedgerFuncs.m_ToolbarManager)
                    Else
                        comFuncs.LoadNominalToolbar(CommonLedgerFuncs.m_Toolbar, CommonLedgerFuncs.m_ToolbarManager, CommonLedgerFuncs.FormType.NominalAccountExisting)
                        ToolsToInsert = comFuncs.collToolsToInsert
                        NewPopupButtonsToInsert = comFuncs.collPopupButtonsToInsert
                        localToolbarCreated = True
                    End If
                End If
            End If
            comFuncs = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Marks unsaved changes only on the active instance, since all open instances receive the
    ''' shared event.
    ''' </summary>
    Protected Sub MadeChanges()
        If (Not Me.ParentForm Is Nothing) Then
            If m_oForms Is Nothing Then
                m_oForms = New WinManager.finWindowsManager(Me.ParentForm.ParentForm)
            End If
            If m_oFuncs.checkIfActive(Me.ParentForm, Me.ParentForm.ParentForm, m_oForms) Then
                Me.ChangesMade = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Used for selection changes: it assigns the account straight to the editor without the
    ''' form-type and code-box settings of setupNominalAccount1, then reloads the grid.
    ''' </summary>
    Private Sub loadNewNomAccount(ByVal nomAcc As cNominalAccount)

        Me.nomAccount = nomAcc
        Me.nomID = nomAcc.AccountID
        Me.NominalAccount1.setNomAcc() = Me.nomAccount

        Me.updateTransactionsList()

    End Sub

    ''' <summary>
    ''' Maps a transaction type to the source prefix shown in Reference; any type not listed returns
    ''' Nothing, which concatenation treats as an empty string.
    ''' </summary>
    Private Function GetTransSourceDesc(ByVal nTransType As Integer) As String


        Select Case nTransType
            Case BRAROZO.SME.TransactionType.SalesInvoice, BRAROZO.SME.TransactionType.SalesManual
                Return "SDB"
            Case BRAROZO.SME.TransactionType.PurchaseInvoice
                Return "PDB"
            Case BRAROZO.SME.TransactionType.SalesReceipt, BRAROZO.SME.TransactionType.PurchasePayment
                Return "BANK"
            Case BRAROZO.SME.TransactionType.BankAdjustmentPayment, BRAROZO.SME.TransactionType.BankAdjustmentReceipt
                Return "BANK"
            Case BRAROZO.SME.TransactionType.CashReceipt, BRAROZO.SME.TransactionType.CashPayment
                Return "CASH"
            Case BRAROZO.SME.TransactionType.BankPayment, BRAROZO.SME.TransactionType.BankReceipt
                Return "BANK"
            Case BRAROZO.SME.TransactionType.NominalJournal
                Return "TAF"
        End Select

    End Function

    ''' <summary>
    ''' Removes the entry at index 1 from every filter dropdown before it is shown.
    ''' </summary>
    Private Sub grdTransactions_BeforeRowFilterDropDown(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.BeforeRowFilterDropDownEventArgs) Handles grdTransactions.BeforeRowFilterDropDown

        e.ValueList.ValueListItems.Remove(1)

    End Sub

    ''' <summary>
    ''' Child rows are loaded only the first time a header row is expanded; once the relation has
    ''' given it children, later expansions reuse them until the grid is rebuilt.
    ''' </summary>
    Private Sub grdTransactions_BeforeRowExpanded(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CancelableRowEventArgs) Handles grdTransactions.BeforeRowExpanded

        'this sub pulls in Nominal analysis data if the user clicks the [+] symbol

        'populate child band if it has not yet been populated
        If e.Row.HasChild = False Then
            If (Not Me.ParentForm Is Nothing) Then
                ' The wait cursor covers the drill-down query and any contact lookups, which run
                ' synchronously on the UI thread.
                Me.ParentForm.Cursor = System.Windows.Forms.Cursors.WaitCursor
            End If
            PopulateNominalDrillDown(e)
            If (Not Me.ParentForm Is Nothing) Then
                Me.ParentForm.Cursor = System.Windows.Forms.Cursors.Default
            End If
        End If

    End Sub

#Region "Public Properties"

    ''' <summary>
    ''' Set by MadeChanges on the active instance and cleared after a successful save; this class
    ''' never reads it.
    ''' </summary>
    Public ChangesMade As Boolean
    ''' <summary>
    ''' Reset at the start of each validating save and set by any failed check or a missing host
    ''' form; the save handlers read it to decide whether to resume editing, close or open a new
    ''' account.
    ''' </summary>
    Public errorSaving As Boolean


#End Region

End Class
