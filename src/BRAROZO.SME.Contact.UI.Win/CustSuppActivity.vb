' Shows one contact's invoices in a two-band grid, with a running balance per invoice and the
' ledger postings for each invoice on demand. Assigning setAppEngine supplies the connection
' string and the engine, so it must come before contactAcc, whose setter rebuilds the DataSet from
' that string. A new DataSet goes through createDataSet and populateTables, is bound to
' grdActivity and then styled. Child posting rows are not loaded up front:
' PopulateInvoiceDrillDown adds them when an invoice row is first expanded. CalculateBalances
' rewrites the Balance column after load, sort, filter and RefreshData, following the grid's
' current row order.
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Ledger
Imports BRAROZO.SME.Codes
Imports BRAROZO.SME.Period
Imports BRAROZO.SME.UI.Win.ExtendedControlsVB

Public Class CustSuppActivity
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Current contact; its runtime type decides whether sales or purchase invoices are listed.
    ''' </summary>
    Private contact As cContact
    ''' <summary>
    ''' Replaced by a new DataSet on every createDataSet call, so drill-down rows loaded for the
    ''' previous DataSet are dropped.
    ''' </summary>
    Private mTransactionDataSet As DataSet
    ''' <summary>
    ''' Used by PopulateInvoiceDrillDown to look up nominal accounts for each posting.
    ''' </summary>
    Private appBookkeeping As BRAROZO.SME.Financials.BusinessLogic.appEngine
    ''' <summary>
    ''' Taken from the engine's ConnectionBroker; keeps its previous value if the engine is set to
    ''' Nothing.
    ''' </summary>
    Private connectionString As String

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' The setter stores any value but reloads the grid only for a non-null contact with ContactID
    ''' above zero, so a contact with ID 0 leaves the previous contact's rows on screen.
    ''' </summary>
    Public Property contactAcc() As cContact
        Get
            Return contact
        End Get
        Set(ByVal Value As cContact)
            contact = Value

            If Not contact Is Nothing Then
                If contact.ContactID > 0 Then
                    UpdateTransactionsList()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Besides storing the engine, the setter copies its connection string, which every later load
    ''' and drill-down reads.
    ''' </summary>
    Public Property setAppEngine() As BRAROZO.SME.Financials.BusinessLogic.appEngine
        Get
            Return appBookkeeping
        End Get
        Set(ByVal Value As BRAROZO.SME.Financials.BusinessLogic.appEngine)
            appBookkeeping = Value

            If Not appBookkeeping Is Nothing Then
                connectionString = appBookkeeping.ConnectionBroker
            End If
        End Set
    End Property

    ''' <summary>
    ''' Bands 0 and 1 exist only after the DataSet with its relation is bound, so binding must
    ''' precede the sort indicator and column setup. Balances stay at the zero written by
    ''' populateTables until load, a sort, a filter or RefreshData runs CalculateBalances.
    ''' </summary>
    Private Sub UpdateTransactionsList()

        createDataSet()
        grdActivity.DataSource = mTransactionDataSet


        ' AfterSortChange is switched off while the default sort indicators are set, so that
        ' setting them does not run CalculateBalances through the handler mid-setup.
        grdActivity.EventManager.SetEnabled(Infragistics.Win.UltraWinGrid.GridEventIds.AfterSortChange, False)
        grdActivity.DisplayLayout.Bands(0).Columns("Date").SortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.Ascending
        grdActivity.DisplayLayout.Bands(1).Columns("N/Code").SortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.Ascending
        grdActivity.EventManager.SetEnabled(Infragistics.Win.UltraWinGrid.GridEventIds.AfterSortChange, True)

        setupGridStyles()
        setupGridColumns()
    End Sub

    ''' <summary>
    ''' Reloads and rebinds the current contact's invoices, then recomputes balances, without
    ''' calling setupGridStyles or setupGridColumns.
    ''' </summary>
    Public Sub RefreshData()
        createDataSet()
        grdActivity.DataSource = mTransactionDataSet

        CalculateBalances()
        grdActivity.Rows.Refresh(Infragistics.Win.UltraWinGrid.RefreshRow.RefreshDisplay)
    End Sub

    ''' <summary>
    ''' Builds a parent invoice table and a child drill-down table joined on TransNo; only the
    ''' invoice table is filled here, and the child table starts empty.
    ''' </summary>
    Private Sub createDataSet()

        'Build temporary datatables for display purposes.
        Dim tableInvoice As DataTable = New DataTable("tableInvoice")
        Dim tableDrillDown As DataTable = New DataTable("tableDrillDown")

        'table Invoice
        Dim ColDate As DataColumn = New DataColumn("Date", GetType(System.DateTime))
        Dim ColPeriod As DataColumn = New DataColumn("Period", GetType(System.String))
        Dim ColTransCode As DataColumn = New DataColumn("Trans Type", GetType(System.String))
        Dim ColReference2 As DataColumn = New DataColumn("Reference2", GetType(System.String))
        Dim ColStatus As DataColumn = New DataColumn("Status", GetType(System.String))
        Dim ColAmount As DataColumn = New DataColumn("Total", GetType(System.Double))
        Dim ColPaid As DataColumn = New DataColumn("Paid T/M", GetType(System.Double))
        Dim ColBalance As DataColumn = New DataColumn("Balance", GetType(System.Double))
        Dim ColTransNo As DataColumn = New DataColumn("TransNo", GetType(System.Int32))
        Dim ColNarrative As DataColumn = New DataColumn("Narrative", GetType(System.String))

        'table DrillDown
        Dim colNominalAccount As DataColumn = New DataColumn("N/Code", GetType(System.String))
        Dim colNominalAccID As DataColumn = New DataColumn("Nominal Account", GetType(System.String))
        Dim colReference As DataColumn = New DataColumn("Reference", GetType(System.String))
        Dim colBatchRef As DataColumn = New DataColumn("Batch Ref", GetType(System.String))
        Dim colDescription As DataColumn = New DataColumn("Narrative", GetType(System.String))
        Dim colDrillAmount As DataColumn = New DataColumn("Amount", GetType(System.Double))
        Dim colTransactionNo As DataColumn = New DataColumn("TransNo", GetType(System.Int32))

        'Add columns to table
        tableInvoice.Columns.Add(ColDate)
        tableInvoice.Columns.Add(ColPeriod)
        tableInvoice.Columns.Add(ColTransCode)
        tableInvoice.Columns.Add(ColReference2)
        tableInvoice.Columns.Add(ColStatus)
        tableInvoice.Columns.Add(ColAmount)
        tableInvoice.Columns.Add(ColPaid)
        tableInvoice.Columns.Add(ColBalance)
        tableInvoice.Columns.Add(ColTransNo)
        tableInvoice.Columns.Add(ColNarrative)


        'Add columns to table
        tableDrillDown.Columns.Add(colTransactionNo)
        tableDrillDown.Columns.Add(colNominalAccount)
        tableDrillDown.Columns.Add(colNominalAccID)
        tableDrillDown.Columns.Add(colReference)
        tableDrillDown.Columns.Add(colBatchRef)
        tableDrillDown.Columns.Add(colDescription)
        tableDrillDown.Columns.Add(colDrillAmount)


        ' A fresh DataSet is created on each call, not cleared and reused.
        mTransactionDataSet = New DataSet("mTransactionsDataSet")

        'Add tables to the data set
        mTransactionDataSet.Tables.Add(tableInvoice)
        mTransactionDataSet.Tables.Add(tableDrillDown)


        ' The relation links each invoice row to its postings in band 1 through TransNo. It adds
        ' no unique constraint on the invoice TransNo: unposted invoices, such as quotes, all
        ' carry TransNo 0.
        Dim LinkCol As Data.DataRelation = New DataRelation("BatchRefLink", ColTransNo, colTransactionNo, False)
        mTransactionDataSet.Relations.Add(LinkCol)


        populateTables(tableInvoice, tableDrillDown)
    End Sub


    ''' <summary>
    ''' Fills one invoice row per invoice of the contact. Sales lists are used only when the
    ''' contact's runtime type is exactly cCustomer; any other type, including a subclass of
    ''' cCustomer, takes the purchase branch.
    ''' </summary>
    Private Sub populateTables(ByVal tableInvoice As DataTable, ByVal tableDrillDown As DataTable)
        Dim newRow As DataRow
        Dim objInvoice
        Dim objInvoiceList
        Dim PeriodDates As New SelectPeriodDates

        Dim objCustomer As New cCustomer(connectionString)
        Dim objNominalAccount As New cNominalAccount(connectionString)
        Dim objLedgerItem As New cLedgerItem(connectionString)
        Dim Status As Integer
        Dim functions As New BRAROZO.SME.Functions.Functions
        Dim Notes As New cNote


        If Me.contact.GetType Is objCustomer.GetType Then
            objInvoiceList = New Invoice.cSalesInvoiceList
            objInvoice = New Invoice.cSalesInvoice(connectionString)
        Else
            objInvoiceList = New Invoice.cPurchaseInvoiceList
            objInvoice = New Invoice.cPurchaseInvoice(connectionString)
        End If


        ' Loads only the invoices whose contact matches the current ContactID.
        objInvoiceList.Populate(connectionString, contact.ContactID)

        ' The period list is loaded once before the loop so each row's period text comes from a
        ' lookup by PeriodID.
        PeriodDates.populatePeriodList(connectionString)

        For Each objInvoice In objInvoiceList

            newRow = tableInvoice.NewRow
            newRow("Date") = objInvoice.TransDate
            newRow("Period") = PeriodDates.getPeriodDates(objInvoice.PeriodID)

            Status = objInvoice.Status

            ' Status is passed in so unconfirmed invoices are labelled U/C instead of by type.
            newRow("Trans Type") = GetInvType(objInvoice.Type, objInvoice.SubType, Status)
            newRow("Reference2") = objInvoice.Reference
            newRow("Status") = functions.GetInvoiceStatusDesc(Status)
            newRow("Total") = objInvoice.BaseInvoiceTotal
            newRow("Paid T/M") = objInvoice.BasePaid

            ' Only the first narrative entry of an invoice is kept; an invoice with no narrative
            ' list or an empty one leaves the cell null.
            If Not objInvoice.Narrative Is Nothing Then
                If objInvoice.Narrative.Count > 0 Then newRow("Narrative") = objInvoice.Narrative.Item(0).Narrative
            End If

            ' Placeholder only; the real running balance is written into this cell by
            ' CalculateBalances.
            newRow("Balance") = 0
            ' This number is the key the relation uses to attach the invoice's postings in band 1.
            newRow("TransNo") = objInvoice.TransactionNumber
            tableInvoice.Rows.Add(newRow)
            newRow = Nothing
        Next


    End Sub

    ''' <summary>
    ''' Loads the ledger for the expanded row's transaction number and adds one child row per ledger
    ''' item. Reference and narrative are copied from the parent row into every child, and each
    ''' child carries the item's own TransNo so the relation places it under that invoice.
    ''' </summary>
    Private Sub PopulateInvoiceDrillDown(ByVal e As Infragistics.Win.UltraWinGrid.CancelableRowEventArgs)
        Dim objLedger As New cLedger
        Dim objLedgerItem As cLedgerItem
        Dim newRow As DataRow
        Dim narrative As String
        Dim reference As String
        Dim objNominalAccount As cNominalAccount
        Dim transNo As Integer

        transNo = CType(e.Row.Cells("TransNo").Value, Integer)

        objLedger.Populate(connectionString, transNo)

        ' With no ledger items nothing is added, so the row still has no children and the next
        ' expansion queries again.
        If objLedger.Count > 0 Then

            transNo = CType(e.Row.Cells("TransNo").Value, Integer)
            reference = CType(e.Row.Cells("Reference2").Value, String)
            narrative = Convert.ToString(e.Row.Cells("Narrative").Value)

            For Each objLedgerItem In objLedger

                ' The table was created as tableDrillDown; the lookup still finds it because table
                ' names in a DataSet match case-insensitively when only one table fits.
                newRow = mTransactionDataSet.Tables("TableDrillDown").NewRow
                newRow("TransNo") = objLedgerItem.TransactionNumber
                ' Each posting fetches its nominal account through the engine to show its analysis
                ' code and description.
                objNominalAccount = appBookkeeping.GetNominalAccount(objLedgerItem.NominalAccount.AccountID)
                newRow("N/Code") = objNominalAccount.AnalysisCode
                newRow("Nominal Account") = objNominalAccount.Description
                newRow("Reference") = reference
                newRow("Batch Ref") = objLedgerItem.BatchRef
                newRow("Narrative") = narrative
                ' Ledger amounts are shown with their sign flipped; a BaseAmount of 120.00 appears
                ' as -120.00.
                newRow("Amount") = objLedgerItem.BaseAmount * -1

                mTransactionDataSet.Tables("TableDrillDown").Rows.Add(newRow)
                newRow = Nothing
            Next
        End If
    End Sub

    ''' <summary>
    ''' Column keys must match the names given in createDataSet, or the lookups here fail. TransNo
    ''' is hidden in both bands because it only serves the relation.
    ''' </summary>
    Private Sub setupGridColumns()

        '----------Invoice---------'
        With grdActivity.DisplayLayout.Bands(0)

            ' Deletion is blocked on invoice rows since they are a read-only view built from the
            ' invoice lists.
            .Layout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False

            .Columns("Date").Width = 75
            .Columns("Date").Header.VisiblePosition = 0
            .Columns("Date").CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit


            .Columns("Period").Width = 100
            .Columns("Period").Header.Caption = "Period"
            .Columns("Period").Header.VisiblePosition = 1
            .Columns("Period").CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit

            .Columns("Trans Type").Width = 75
            .Columns("Trans Type").Header.VisiblePosition = 2

            .Columns("Reference2").Width = 100
            .Columns("Reference2").Header.VisiblePosition = 3
            .Columns("Reference2").Header.Caption = "Reference"

            .Columns("Status").Width = 50
            .Columns("Status").Header.VisiblePosition = 4
            .Columns("Status").Header.Caption = "Status"

            .Columns("Total").Width = 75
            .Columns("Total").Header.VisiblePosition = 5
            .Columns("Total").Format = "#0.00"
            .Columns("Total").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right

            .Columns("Paid T/M").Width = 75
            .Columns("Paid T/M").Header.VisiblePosition = 6
            .Columns("Paid T/M").Format = "#0.00"
            .Columns("Paid T/M").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right


            .Columns("Balance").Width = 75
            .Columns("Balance").Format = "#0.00"
            .Columns("Balance").Header.VisiblePosition = 7
            .Columns("Balance").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right


            .Columns("TransNo").Hidden = True
            .Columns("Narrative").Hidden = True
        End With

        '-----------Drill Down Invoice
        With grdActivity.DisplayLayout.Bands(1)

            .Columns("N/Code").Width = 100
            .Columns("N/Code").Header.VisiblePosition = 0

            .Columns("Nominal Account").Width = 200
            .Columns("Nominal Account").Header.VisiblePosition = 1

            .Columns("Reference").Width = 200
            .Columns("Reference").Header.VisiblePosition = 2

            .Columns("Batch Ref").Width = 50
            .Columns("Batch Ref").Header.VisiblePosition = 3

            .Columns("Narrative").Width = 200
            .Columns("Narrative").Header.VisiblePosition = 4

            .Columns("Amount").Width = 100
            .Columns("Amount").Header.VisiblePosition = 45
            .Columns("Amount").Format = "#0.00"
            .Columns("Amount").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
            .Columns("TransNo").Hidden = True
        End With
    End Sub

    ''' <summary>
    ''' Clears any existing appearances, then sets border and background colours between BeginUpdate
    ''' and EndUpdate so the grid repaints once. OutlookGroupBy lets the user group rows by dragging
    ''' a column header.
    ''' </summary>
    Private Sub setupGridStyles()

        If grdActivity.DisplayLayout.Appearances.Count > 0 Then
            grdActivity.DisplayLayout.Appearances.Clear()
        End If

        grdActivity.BeginUpdate()

        grdActivity.DisplayLayout.Override.CellAppearance.BorderColor = System.Drawing.SystemColors.ControlLight
        grdActivity.DisplayLayout.Override.RowAppearance.BorderColor = System.Drawing.SystemColors.ControlLight
        grdActivity.DisplayLayout.Appearance.BackColor = System.Drawing.SystemColors.Window

        grdActivity.EndUpdate()

        grdActivity.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False
        grdActivity.DisplayLayout.AutoFitColumns = True


        grdActivity.DisplayLayout.ViewStyleBand = Infragistics.Win.UltraWinGrid.ViewStyleBand.OutlookGroupBy

        grdActivity.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect
    End Sub

    ''' <summary>
    ''' Balances are cumulative in display order, so a new sort order needs them recomputed.
    ''' </summary>
    Private Sub grdActivity_AfterSortChange(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.BandEventArgs) Handles grdActivity.AfterSortChange
        CalculateBalances()
    End Sub

    ''' <summary>
    ''' Filtered-out rows are skipped in the sum, so changing a filter changes the balances of the
    ''' visible rows.
    ''' </summary>
    Private Sub grdActivity_AfterRowFilterChanged(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.AfterRowFilterChangedEventArgs) Handles grdActivity.AfterRowFilterChanged
        CalculateBalances()
    End Sub

    ''' <summary>
    ''' Adds Total minus Paid T/M row by row in the grid's current order and writes the running sum
    ''' into Balance. For Total 100 and Paid 40, then 50 and 50, then 30 and 0, the balances read
    ''' 60, 60, 90. Only band-0 rows that are not filtered out are counted or updated, so a hidden
    ''' row keeps its last balance.
    ''' </summary>
    Private Sub CalculateBalances()
        Dim row As Infragistics.Win.UltraWinGrid.UltraGridRow
        Dim rows As Infragistics.Win.UltraWinGrid.RowEnumerator
        Dim balance As Double = 0


        rows = grdActivity.Rows.GetEnumerator


        While rows.MoveNext()
            row = rows.Current
            If row.Band.Index = 0 And Not row.IsFilteredOut Then
                If Not row.Cells Is Nothing Then
                    ' The cell values are subtracted directly, so the columns must hold numbers.
                    balance = balance + (row.Cells("Total").Value - row.Cells("Paid T/M").Value)
                    row.Cells("Balance").Value = balance
                End If
            End If
        End While


        grdActivity.Rows.Refresh(Infragistics.Win.UltraWinGrid.RefreshRow.RefreshDisplay)

    End Sub

    ''' <summary>
    ''' An unconfirmed invoice always gives U/C whatever its type. Otherwise a non-empty subtype
    ''' description S is put in brackets before the type description T, giving (S)T, and an empty
    ''' one gives just T.
    ''' </summary>
    Private Function GetInvType(ByVal Type As BRAROZO.SME.InvoiceType, ByVal SubType As BRAROZO.SME.InvoiceSubType, ByVal status As BRAROZO.SME.InvoiceStatus) As String
        Dim invTypeDesc As String
        Dim invSubTypeDesc As String

        If status = BRAROZO.SME.InvoiceStatus.UnConfirmed Then
            Return "U/C"
        Else
            invTypeDesc = BRAROZO.SME.Functions.Functions.GetInvoiceTypeDesc(Type)
            invSubTypeDesc = BRAROZO.SME.Functions.Functions.GetInvoiceSubTypeDesc(SubType)

            If invSubTypeDesc <> "" Then
                Return "(" & invSubTypeDesc & ")" & invTypeDesc
            Else
                Return invTypeDesc
            End If
        End If
    End Function


    ''' <summary>
    ''' Runs when the grid builds its layout on binding, turning on per-band row filtering and
    ''' blocking adds and deletes.
    ''' </summary>
    Private Sub grdActivity_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles grdActivity.InitializeLayout
        With e.Layout
            'show advanced filtering
            .Override.RowFilterMode = Infragistics.Win.UltraWinGrid.RowFilterMode.AllRowsInBand
            .Override.AllowRowFiltering = Infragistics.Win.DefaultableBoolean.True
            .Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect
            .Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False
            .Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.No
        End With
    End Sub

    ''' <summary>
    ''' Removes the entry at position 1 from each column's filter drop-down before the list is
    ''' shown.
    ''' </summary>
    Private Sub grdActivity_BeforeRowFilterDropDown(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.BeforeRowFilterDropDownEventArgs) Handles grdActivity.BeforeRowFilterDropDown
        e.ValueList.ValueListItems.Remove(1)
    End Sub

    ''' <summary>
    ''' Computes balances once the control loads, since binding alone leaves them at zero.
    ''' </summary>
    Private Sub CustSuppActivity_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        CalculateBalances()
    End Sub

    ''' <summary>
    ''' The base call raises Load first, so the Load handler's balance pass runs before the shared
    ''' grid style is applied.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)
        VisualStyles.Colors.SetGridStyle(grdActivity)
    End Sub

    ''' <summary>
    ''' Drill-down rows are fetched only while the row has no children, so each invoice's postings
    ''' are loaded once and reused on later expansions.
    ''' </summary>
    Private Sub grdActivity_BeforeRowExpanded(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CancelableRowEventArgs) Handles grdActivity.BeforeRowExpanded
        If Not e.Row.HasChild Then
            PopulateInvoiceDrillDown(e)
        End If
    End Sub
End Class
