Option Explicit On 

Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Contact
Imports BRAROZO.SME.Financials.Win.WinManager
Imports BRAROZO.SME.UI.Win
Imports BRAROZO.SME.Ledger
Imports BRAROZO.SME.UI.Win.ExtendedControlsVB
Imports BRAROZO.SME.Codes
Imports BRAROZO.SME.Codes.BusinessActions
Imports Infragistics.Win.UltraWinToolbars
Imports BRAROZO.SME.Financials.CustomExceptions
Imports BRAROZO.SME.Invoice
Imports BRAROZO.SME.Controls.Extended
Imports System.IO
Imports System.ComponentModel
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Shared
Imports BRAROZO.SME.Financials.Win.Events
Imports BRAROZO.SME.Financials.Win.WinManager.finWindowsManager
Imports Infragistics.Win


''' <summary>
''' Holds one allocation session at a time: the contact's invoices, one receipt or remittance per
''' invoice at the same index, and running cash and discount totals. The sales and purchase classes
''' are kept in Object fields and used late-bound, so both must expose the same member names, such
''' as BaseValue, BaseDiscount, BasePaid, BaseInvoiceTotal and Status, or calls fail at run time.
''' </summary>
Public Class ReceiptsAndPayments

#Region "Enumerators"
    ''' <summary>
    ''' Set once in the constructor and read by nearly every branch: Sales pairs customers with
    ''' cReceipt objects and payslip fields, Purchase pairs suppliers with cRemittance objects and
    ''' remittance numbering.
    ''' </summary>
    Public Enum enumLedgerType
        Sales
        Purchase
    End Enum
#End Region

#Region "Constants"
    ''' <summary>
    ''' Keys are upper-case because ConfigureInvGrid upper-cases each bound column key before
    ''' comparing. REMAINING, THISENTRY, VATCODE, STATUSDESC and BASEDISCOUNT are added as unbound
    ''' columns in grdReceipts_InitializeLayout and filled in grdReceipts_InitializeRow; TRANSDATE,
    ''' REFERENCE, STATUS, BASEINVOICETOTAL and BASEPAID come from the bound invoice list.
    ''' </summary>
    Private Const KEY_Date As String = "TRANSDATE"
    Private Const KEY_Ref As String = "REFERENCE"
    Private Const KEY_Status As String = "STATUS"
    Private Const KEY_Outstanding As String = "BASEINVOICETOTAL"
    Private Const KEY_Paid As String = "BASEPAID"
    Private Const KEY_Remaining As String = "REMAINING"
    Private Const KEY_VATCode As String = "VATCODE"
    Private Const KEY_ThisEntry As String = "THISENTRY"
    Private Const KEY_StatusDesc As String = "STATUSDESC"
    Private Const KEY_Discount As String = "BASEDISCOUNT"

    ''' <summary>
    ''' Two-section .NET format: the first section formats positives and zero with a trailing space,
    ''' the second formats negatives without a leading sign, so 1234.5 shows as "1,234.50 " and
    ''' -1234.5 as "1,234.50-", keeping digits aligned in right-aligned columns.
    ''' </summary>
    Private Const CURRENCY_VALUE_FORMAT As String = "#,##0.00 ;#,##0.00-"
#End Region

#Region "Private Member Variables"
    ''' <summary>
    ''' Set True after a successful post and by ClearDetails so that FormClosing skips its "save
    ''' data" prompt; FormClosing sets it back to False every time it runs.
    ''' </summary>
    Private m_DoNotSave As Boolean
    ''' <summary>
    ''' Holds a cCustomer or cSupplier. AccountSelectedFromDropDownEvent replaces it with the first
    ''' contact matching the selected code, and PostReceipt tests its ContactID of 0 to tell "no
    ''' account selected" apart from other failures.
    ''' </summary>
    Private m_Contact As Object
    Private m_nContactID As Integer
    Private m_sContactCode As String
    ''' <summary>
    ''' The grid's data source. It is cleared and repopulated on every contact selection and is
    ''' index-aligned with m_cReceiptList and the three arrays below.
    ''' </summary>
    Private m_InvoiceList As Object
    Private m_ConnectionString As String
    Private m_Toolbar As UltraToolbar
    Private m_ToolbarManager As UltraToolbarsManager
    Private m_LedgerType As enumLedgerType
    Private m_AppIFin As appEngine
    ''' <summary>
    ''' Sized to the invoice count and filled by CreateReceiptList. m_InvoicePaid keeps each
    ''' invoice's BasePaid as loaded and is the baseline from which BasePaid is recomputed after
    ''' every edit, so repeated edits of one row never add up; m_VATCodes holds the text shown in
    ''' the V/c column.
    ''' </summary>
    Private m_InvoiceTotal() As Double
    Private m_InvoicePaid() As Double
    Private m_VATCodes() As String

    Private m_cReceipt As New cReceipt
    ''' <summary>
    ''' One cReceipt or cRemittance per invoice at the same index; a row's BaseValue is the cash
    ''' allocated to that invoice and its BaseDiscount the discount allocated to it.
    ''' </summary>
    Private m_cReceiptList As Object
    Private m_sBankNomCode As String
    Private m_nBankNomID As Integer
    ''' <summary>
    ''' Running totals written by CalculateAllocatedRemaining, and partly by AutoAllocate.
    ''' m_dblRemaining is typed amount minus allocated cash and can go negative when withdrawals are
    ''' entered; m_dblTotalAllocation is the typed amount itself, whose sign drives the
    ''' cash-accounting withdrawal prompt.
    ''' </summary>
    Private m_dblRemaining As Double
    Private m_dblDiscountRemaining As Double
    Private m_dblDiscount As Double
    Private m_dblDiscountAllocated As Double
    Private m_dblAllocated As Double
    Private m_dblTotalAllocation As Double
    ''' <summary>
    ''' Payslip total and number for sales. The total accumulates across successive posts while a
    ''' payslip number is entered, until EndPayslipHandler resets it.
    ''' </summary>
    Private m_dblPaySlipTotal As Double
    Private m_sPaySlipNo As String
    Private m_dblAmount As Double
    Private m_sNarrative As String
    ''' <summary>
    ''' Batch number taken from the bank counter on the first post and kept for later posts from
    ''' this instance, since ClearDetails does not reset it.
    ''' </summary>
    Private m_nBatchNo As Integer
    Private m_nPinSlipNo As Integer
    ''' <summary>
    ''' While True, each sales post takes the next pin slip number from the counter; after a post
    ''' with a payslip number it turns False, so later receipts reuse the same pin slip number until
    ''' the payslip is ended.
    ''' </summary>
    Private m_bIncPinSlipNo As Boolean = True
    Private m_bCancelSave As Boolean
    Private m_gridGotFocus As Boolean
    Private m_Reference2 As String
    Private m_oForms As finWindowsManager
    Private m_Funcs As New Functions.Functions
    ' These are the variables introduced to hold the previously created toolbar in Reviewmode
    Private gToolsToInsertColl As New Microsoft.VisualBasic.Collection
    Private gNewPopupButtonsColl As New Microsoft.VisualBasic.Collection
    ''' <summary>
    ''' VAT code used for unallocated cash. VATCodeSelected sets it, and PostReceipt falls back to
    ''' the engine's sales VAT code when it is still Nothing.
    ''' </summary>
    Private VATCodeForUnallocated As cVATCode
    Private WithEvents m_Events As New BRAROZO.SME.Financials.Win.Events.Events
    ''' <summary>
    ''' Alternates on each grid data error so that only every other error event shows a message; see
    ''' grdReceipts_Error.
    ''' </summary>
    Private bErrorReported As Boolean
    Private bLocalToolbarCreated As Boolean
    Private m_RCAllocateMsgDone As Boolean
#End Region

#Region "Properties"
    ''' <summary>
    ''' Must be set before the control loads: SetDefaults reads RunDate from it, Load passes it to
    ''' the contact drop-down, and the grid layout reads the company's editing mode.
    ''' </summary>
    Public Property AppEngine() As appEngine
        Get
            AppEngine = m_AppIFin
        End Get
        Set(ByVal Value As appEngine)
            m_AppIFin = Value
        End Set
    End Property

    Public Property Ledger() As enumLedgerType
        Get
            Ledger = m_LedgerType
        End Get
        Set(ByVal Value As enumLedgerType)
            m_LedgerType = Value
        End Set
    End Property

    Public Property ConnectString() As String
        Get
            ConnectString = m_ConnectionString
        End Get
        Set(ByVal Value As String)
            m_ConnectionString = Value
        End Set
    End Property

    Public Property Toolbar() As UltraToolbar
        Get
            Return m_Toolbar
        End Get
        Set(ByVal value As UltraToolbar)
            m_Toolbar = value
        End Set
    End Property

    Public Property ToolbarManager() As UltraToolbarsManager
        Get
            Return m_ToolbarManager
        End Get
        Set(ByVal value As UltraToolbarsManager)
            m_ToolbarManager = value
        End Set
    End Property

    Public Property WindowsManager() As finWindowsManager
        Get
            Return m_oForms
        End Get
        Set(ByVal value As finWindowsManager)
            m_oForms = value
        End Set
    End Property
#End Region

#Region "Constructor"

    ''' <summary>
    ''' The contact drop-down lists customers or suppliers to match the ledger, and both drop-downs
    ''' get the connection string passed here. The handlers are attached to shared static events, so
    ''' every open instance receives every event; the matching RemoveHandler calls in
    ''' ReceiptsAndPayments_Disposed must list the same pairs, or a disposed control keeps being
    ''' invoked and kept alive.
    ''' </summary>
    Public Sub New(ByVal ConnectString As String, ByVal eLedger As enumLedgerType)

        MyBase.New()
        Me.InitializeComponent()
        Me.Ledger = eLedger
        If Me.Ledger = enumLedgerType.Sales Then
            Me.ContactAccounts1.ContactType = ContactAccounts.enumContactType.Customers
        Else
            Me.ContactAccounts1.ContactType = ContactAccounts.enumContactType.Suppliers
        End If

        Me.ContactAccounts1.ConnectionString = ConnectString
        Me.BankAccountDropDown1.ConnectionString = ConnectString

        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnContactAccountSelected, AddressOf Me.AccountSelectedFromDropDownEvent
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnBankAccountSelected, AddressOf Me.BankAccountSelectedFromDropDown
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnGenericFormActivateEvent, AddressOf Me.SetAsActiveWindow
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnSaveAndCloseReceiptEvent, AddressOf Me.SaveAndCloseReceipt
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnSaveAndNewReceiptEvent, AddressOf Me.SaveAndNewReceipt
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnClearReceiptEvent, AddressOf Me.ClearReceipt
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnGenericFormClosingEvent, AddressOf Me.FormClosing
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.onAutoAllocateReceiptEvent, AddressOf Me.AutoAllocateHandler
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.onWithdrawUnallocatedReceiptEvent, AddressOf Me.WithdrawUnallocatedHandler
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.onEndPayslipReceiptEvent, AddressOf Me.EndPayslipHandler
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnVATCodeSelectedCashAccEvent, AddressOf Me.VATCodeSelected

    End Sub

#End Region

#Region "Form Events"

    ''' <summary>
    ''' Points every top-level control at the help file topic for the current ledger, creates the
    ''' ledger-specific invoice list, receipt list and contact, binds the grid once, and sets the
    ''' default figures and date.
    ''' </summary>
    Private Sub ReceiptsAndPayments_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        HelpProvider1.HelpNamespace = Application.StartupPath & "\bkhelp.chm"

        If Me.Ledger = enumLedgerType.Sales Then
            Dim chCtrl As Control
            For Each chCtrl In Controls
                HelpProvider1.SetHelpKeyword(chCtrl, "sales_reciepts.htm")
                HelpProvider1.SetHelpNavigator(chCtrl, System.Windows.Forms.HelpNavigator.Topic)
            Next
        Else
            Dim chCtrl As Control
            For Each chCtrl In Controls
                HelpProvider1.SetHelpKeyword(chCtrl, "purchase_payments.htm")
                HelpProvider1.SetHelpNavigator(chCtrl, System.Windows.Forms.HelpNavigator.Topic)
            Next
        End If

        ' The concrete types chosen here are used late-bound everywhere else, which is how one set
        ' of allocation code serves both ledgers.
        If Me.Ledger = enumLedgerType.Sales Then
            m_InvoiceList = New cSalesInvoiceList
            m_cReceiptList = New cReceiptList
            m_Contact = New cCustomer
        Else
            m_InvoiceList = New cPurchaseInvoiceList
            m_cReceiptList = New cRemittanceList
            m_Contact = New cSupplier
        End If
        Me.ContactAccounts1.AppEngine = Me.AppEngine
        ' The grid is bound only while it has no data source; binding raises InitializeLayout,
        ' which adds the unbound columns that the sort indicator line and later code depend on.
        If Me.grdReceipts.DataSource Is Nothing Then
            grdReceipts.DataSource = m_InvoiceList
            'Reset Sort Indicator
            grdReceipts.DisplayLayout.Bands(0).Columns(KEY_Date).SortIndicator = SortIndicator.Ascending
        End If

        SetDefaults()

        txtPaySlipTotal.BackColor = System.Drawing.SystemColors.Window
        txtBalance.BackColor = System.Drawing.SystemColors.Window
        txtAllocated.BackColor = System.Drawing.SystemColors.Window
        txtRemaining.BackColor = System.Drawing.SystemColors.Window

    End Sub

    ''' <summary>
    ''' Zeroes the figure boxes and defaults the transaction date to the engine's run date, so
    ''' m_AppIFin must already be assigned. Payslip fields apply to sales only and are hidden for
    ''' purchases.
    ''' </summary>
    Private Sub SetDefaults()
        txtBalance.Text = 0.0.ToString("N")
        txtAmount.Text = 0.0.ToString("N")
        txtDiscount.Text = 0.0.ToString("N")
        txtPaySlipTotal.Text = 0.0.ToString("N")
        dteTransDate.Value = m_AppIFin.RunDate

        If Me.Ledger = enumLedgerType.Purchase Then
            lblPaySlipDesc.Visible = False
            txtPayslipNo.Visible = False
            Label6.Visible = False
            txtPaySlipTotal.Visible = False
        End If
    End Sub

#End Region

#Region "Grid Procedures"

    ''' <summary>
    ''' Shows only the listed columns and hides every other bound column. It runs before
    ''' grdReceipts_InitializeLayout adds the unbound columns, so those added columns are not
    ''' affected by this loop.
    ''' </summary>
    Private Sub ConfigureInvGrid()

        Dim varBand As UltraGridBand
        Dim nCount As Integer
        Dim sKey As String

        varBand = grdReceipts.DisplayLayout.Bands(0)

        For nCount = 0 To varBand.Columns.Count - 1
            sKey = varBand.Columns(nCount).Key.ToUpper
            Select Case sKey
                Case KEY_Date, KEY_Ref, KEY_Outstanding, KEY_Paid, KEY_Remaining, KEY_ThisEntry, KEY_Discount
                    varBand.Columns(nCount).Hidden = False

                Case Else
                    varBand.Columns(nCount).Hidden = True

            End Select
        Next

        varBand = Nothing

    End Sub

    ''' <summary>
    ''' Validates and applies a new "This Entry" value in two stages: first against the cash still
    ''' unallocated on the form, then against what is left on the invoice. The cell's OriginalValue
    ''' is added back in both checks because the stored totals still include this row's previous
    ''' entry. The comparison flips direction for negative entries, so a withdrawal may not go
    ''' further below zero than the remaining balance allows.
    ''' </summary>
    Private Sub UpdateThisEntry(ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs)

        Dim bCancelUpdate As Boolean
        Dim bGoodToGo As Boolean
        Dim objInvoice As Object
        Dim objReceipt As Object
        Dim iResult As Microsoft.VisualBasic.MsgBoxResult

        Dim objRemittance As New cRemittance(m_ConnectionString)

        ' Example, positive case: amount 100, other rows 30, this row previously 20, so
        ' m_dblRemaining is 50; a new value of 70 passes (70 <= 50 + 20) while 80 fails. Negative
        ' case with m_dblRemaining -40 and no previous entry: -30 passes (-30 >= -40) and -50
        ' fails.
        If CDbl(e.Cell.Value) > 0 Or m_dblRemaining >= 0 Then

            If CDbl(e.Cell.Value) <= m_dblRemaining + CDbl(e.Cell.OriginalValue) Then

                bGoodToGo = True

            End If

        Else

            If CDbl(e.Cell.Value) >= m_dblRemaining + CDbl(e.Cell.OriginalValue) Then

                bGoodToGo = True

            End If

        End If

        If bGoodToGo Then

            'Get the receipt
            If Me.Ledger = enumLedgerType.Sales Then
                objReceipt = New cReceipt
            Else
                objReceipt = New cRemittance
            End If

            ' The receipt and invoice are taken from the lists at the row's ListIndex, not its
            ' display position, so sorting the grid does not break the pairing.
            objReceipt = m_cReceiptList(e.Cell.Row.ListIndex)
            objReceipt.ReverseUC = False

            'Get the invoice being updated.
            objInvoice = m_InvoiceList(e.Cell.Row.ListIndex)
            bGoodToGo = False

            If CDbl(e.Cell.Value) > 0 Or m_dblRemaining >= 0 Then

                ' BasePaid already includes this row's previous entry and discount, so adding the
                ' original cell value back gives the room left on the invoice. Example: total 120,
                ' paid on load 0, previous entry 20, so BasePaid is 20 and the limit is 120 - 20 +
                ' 20 = 120.
                If CDbl(e.Cell.Value) <= objInvoice.BaseInvoiceTotal - objInvoice.BasePaid + CDbl(e.Cell.OriginalValue) Then
                    bGoodToGo = True
                End If

            Else

                If CDbl(e.Cell.Value) >= objInvoice.BaseInvoiceTotal - objInvoice.BasePaid + CDbl(e.Cell.OriginalValue) Then
                    bGoodToGo = True
                End If

            End If

            If bGoodToGo Then

                'Cash accounts: if withdrawing cash to allocate then flag as UC.
                If m_AppIFin.CashAccounting Then
                    ' Cash accounting only: a negative typed amount with a negative row entry asks
                    ' whether the money is being withdrawn for re-allocation or reversed out. No
                    ' marks the receipt with ReverseUC, and Cancel undoes the cell edit and skips
                    ' all updates below.
                    If m_dblTotalAllocation < 0 Then
                        If CDbl(e.Cell.Value) < 0 Then

                            iResult = MsgBox("If this cash is being withdrawn to allocate it then click Yes, otherwise if this cash is being reversed out to Cancel it then click No.", MsgBoxStyle.Information Or MsgBoxStyle.YesNoCancel, "Payments & Receipts")
                            If iResult = MsgBoxResult.No Then
                                objReceipt.ReverseUC = True
                            ElseIf iResult = MsgBoxResult.Cancel Then
                                e.Cell.CancelUpdate()
                                bCancelUpdate = True
                            End If
                        End If
                    End If
                End If

                If Not bCancelUpdate Then

                    'Update the appropriate variables on the receipt and invoice objects
                    objReceipt.BaseValue = CDbl(e.Cell.Value)
                    ' BasePaid is rebuilt from the paid amount as loaded rather than incremented.
                    ' Example: paid on load 50, entry 30, discount 5 gives 85, and editing the
                    ' entry again to 40 gives 95, not 125.
                    objInvoice.BasePaid = m_InvoicePaid(e.Cell.Row.ListIndex) + (objReceipt.BaseValue + objReceipt.BaseDiscount)


                    ' Only remittances carry these figures. PaidToDate takes this entry back out
                    ' of BasePaid, so it equals the amount paid before this payment, and Remaining
                    ' is the invoice total minus that amount.
                    If objReceipt.GetType Is objRemittance.GetType Then
                        objReceipt.Outstanding = objInvoice.BaseInvoiceTotal
                        objReceipt.PaidToDate = objInvoice.BasePaid - (objReceipt.BaseValue + objReceipt.BaseDiscount)
                        objReceipt.Remaining = objInvoice.BaseInvoiceTotal - objReceipt.PaidToDate
                    End If

                    'Repopulate the collections
                    m_InvoiceList(e.Cell.Row.ListIndex) = objInvoice
                    m_cReceiptList(e.Cell.Row.ListIndex) = objReceipt

                    ' Totals are recalculated before the grid reloads, and reloading re-runs
                    ' grdReceipts_InitializeRow so the Remaining cell reflects the new entry. The
                    ' amount and discount boxes are then locked so the total being allocated
                    ' cannot change under existing allocations; contact selection and ClearDetails
                    ' unlock them.
                    CalculateAllocatedRemaining()

                    ' Refresh grid.
                    grdReceipts.Rows.Refresh(RefreshRow.ReloadData)

                    'Disable Amount and Discount textboxes
                    txtAmount.Enabled = False
                    txtDiscount.Enabled = False

                End If

            Else
                MsgBox("Allocation is greater than invoice remaining amount.", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "Payments & Receipts")
            End If

        Else
            MsgBox("Insufficent amount remaining to make the allocation", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "Payments & Receipts")

        End If

    End Sub

    ''' <summary>
    ''' Applies a new discount to a row. Non-numeric input is replaced by the previous value, and a
    ''' non-numeric previous value counts as 0. The new value must fit within the unallocated
    ''' discount plus this row's previous discount, and within the invoice's remaining amount plus
    ''' that previous discount. Example: typed discount 10, other rows 4, this row 3, so 3 is
    ''' unallocated; a new value of 6 passes (6 &lt;= 3 + 3) and 7 fails.
    ''' </summary>
    Private Sub UpdateDiscountColumn(ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs)

        Dim objInvoice As Object, objReceipt As Object
        Dim dblCurrentValue As Double, dblDiscount As Double

        If Me.Ledger = enumLedgerType.Sales Then
            objReceipt = New cReceipt
        Else
            objReceipt = New cRemittance
        End If

        objReceipt = m_cReceiptList(e.Cell.Row.ListIndex)
        objInvoice = m_InvoiceList(e.Cell.Row.ListIndex)

        If IsNumeric(e.Cell.OriginalValue) Then
            dblDiscount = CDbl(e.Cell.OriginalValue)
        Else
            dblDiscount = 0.0
        End If
        If IsNumeric(e.Cell.Value) Then
            dblCurrentValue = CDbl(e.Cell.Value)
        Else
            e.Cell.Value = dblDiscount
            dblCurrentValue = dblDiscount
        End If

        'Check that there is enough discount remaining to provide a proper allocation.
        If dblCurrentValue <= (m_dblDiscountRemaining + dblDiscount) Then

            'Check that the allocation does not exceed the Invoices remaining amount.
            If dblCurrentValue <= (objInvoice.BaseInvoiceTotal - objInvoice.BasePaid + dblDiscount) Then

                objReceipt.BaseDiscount = dblCurrentValue
                ' As in UpdateThisEntry, BasePaid is rebuilt from the paid amount as loaded plus
                ' this row's cash and discount, so changing only the discount still counts the
                ' existing cash entry.
                objInvoice.BasePaid = m_InvoicePaid(e.Cell.Row.ListIndex) + (objReceipt.BaseValue + objReceipt.BaseDiscount)

                m_cReceiptList(e.Cell.Row.ListIndex) = objReceipt
                m_InvoiceList(e.Cell.Row.ListIndex) = objInvoice

                CalculateAllocatedRemaining()
                txtAmount.Enabled = False
                txtDiscount.Enabled = False

            Else
                MsgBox("Allocation is greater than invoice remaining amount.", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "Payments & Receipts")
            End If

        Else
            MsgBox("Insufficient discount available to make the allocation.", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "Payments & Receipts")
        End If

    End Sub

    ''' <summary>
    ''' Runs when the grid is bound. It hides unwanted bound columns, adds the five unbound columns
    ''' whose values grdReceipts_InitializeRow fills, and sets order, captions, alignment, currency
    ''' format, widths and editability. Only This Entry and Discount can be edited, and not even
    ''' those when the company is in DB Review mode.
    ''' </summary>
    Private Sub grdReceipts_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles grdReceipts.InitializeLayout

        Dim Grid As Infragistics.Win.UltraWinGrid.UltraGrid
        Dim Layout As Infragistics.Win.UltraWinGrid.UltraGridLayout
        Dim BandNormal As Infragistics.Win.UltraWinGrid.UltraGridBand

        ConfigureInvGrid()

        Grid = CType(sender, Infragistics.Win.UltraWinGrid.UltraGrid)
        Grid.DisplayLayout.AutoFitColumns = True

        Layout = e.Layout
        With Layout

            'Add the calculated columns.
            BandNormal = Grid.DisplayLayout.Bands(0)
            With BandNormal

                .Columns.Add(KEY_Remaining)
                .Columns.Item(KEY_Remaining).DataType = GetType(Double)

                .Columns.Add(KEY_ThisEntry)
                .Columns.Item(KEY_ThisEntry).DataType = GetType(Double)

                .Columns.Add(KEY_VATCode)
                .Columns.Item(KEY_VATCode).DataType = GetType(String)

                .Columns.Add(KEY_StatusDesc)
                .Columns.Item(KEY_StatusDesc).DataType = GetType(String)

                .Columns.Add(KEY_Discount)
                .Columns.Item(KEY_Discount).DataType = GetType(Double)

            End With

            .Override.CellAppearance.ForeColorDisabled = SystemColors.WindowText
            .Scrollbars = Scrollbars.Both
            .Override.BorderStyleCell = UIElementBorderStyle.Default
            .Override.BorderStyleRow = UIElementBorderStyle.Default
            .Override.CellAppearance.BorderColor = SystemColors.ControlLight
            .Override.RowAppearance.BorderColor = SystemColors.ControlLight

        End With

        With Grid.DisplayLayout.Bands(0)

            .Columns.Item(KEY_Date).Header.VisiblePosition = 0
            .Columns.Item(KEY_Ref).Header.VisiblePosition = 1
            .Columns.Item(KEY_StatusDesc).Header.VisiblePosition = 2
            .Columns.Item(KEY_VATCode).Header.VisiblePosition = 3
            .Columns.Item(KEY_Outstanding).Header.VisiblePosition = 4
            .Columns.Item(KEY_Paid).Header.VisiblePosition = 5
            .Columns.Item(KEY_Remaining).Header.VisiblePosition = 6
            .Columns.Item(KEY_Discount).Header.VisiblePosition = 7
            .Columns.Item(KEY_ThisEntry).Header.VisiblePosition = 8

            'Set Caption
            .Columns.Item(KEY_Date).Header.Caption = "Date"
            .Columns.Item(KEY_Ref).Header.Caption = "Reference"
            .Columns.Item(KEY_StatusDesc).Header.Caption = "Status"
            .Columns.Item(KEY_VATCode).Header.Caption = "V/c"
            .Columns.Item(KEY_Outstanding).Header.Caption = "Inv. Total"
            .Columns.Item(KEY_Paid).Header.Caption = "Paid"
            .Columns.Item(KEY_Remaining).Header.Caption = "Remaining"
            .Columns.Item(KEY_ThisEntry).Header.Caption = "This Entry"
            .Columns.Item(KEY_Discount).Header.Caption = "Discount"

            'Set Alignment of data
            .Columns.Item(KEY_Date).CellAppearance.TextHAlign = HAlign.Left
            .Columns.Item(KEY_Ref).CellAppearance.TextHAlign = HAlign.Left
            .Columns.Item(KEY_StatusDesc).CellAppearance.TextHAlign = HAlign.Left
            .Columns.Item(KEY_VATCode).CellAppearance.TextHAlign = HAlign.Left
            .Columns.Item(KEY_Outstanding).CellAppearance.TextHAlign = HAlign.Right
            .Columns.Item(KEY_Paid).CellAppearance.TextHAlign = HAlign.Right
            .Columns.Item(KEY_Remaining).CellAppearance.TextHAlign = HAlign.Right
            .Columns.Item(KEY_ThisEntry).CellAppearance.TextHAlign = HAlign.Right
            .Columns.Item(KEY_Discount).CellAppearance.TextHAlign = HAlign.Right

            'Set Formatting
            .Columns.Item(KEY_Outstanding).Format = CURRENCY_VALUE_FORMAT
            .Columns.Item(KEY_Paid).Format = CURRENCY_VALUE_FORMAT
            .Columns.Item(KEY_Remaining).Format = CURRENCY_VALUE_FORMAT
            .Columns.Item(KEY_ThisEntry).Format = CURRENCY_VALUE_FORMAT
            .Columns.Item(KEY_Discount).Format = CURRENCY_VALUE_FORMAT

            'Set Widths
            .Columns.Item(KEY_Date).Width = 70
            .Columns.Item(KEY_Ref).Width = 80
            .Columns.Item(KEY_StatusDesc).Width = 60
            .Columns.Item(KEY_VATCode).Width = 65
            .Columns.Item(KEY_Outstanding).Width = 100
            .Columns.Item(KEY_Paid).Width = 100
            .Columns.Item(KEY_Remaining).Width = 100
            .Columns.Item(KEY_ThisEntry).Width = 100
            .Columns.Item(KEY_Discount).Width = 90

            'Align Headers
            .Columns.Item(KEY_Date).Header.Appearance.TextHAlign = HAlign.Left
            .Columns.Item(KEY_Ref).Header.Appearance.TextHAlign = HAlign.Left
            .Columns.Item(KEY_StatusDesc).Header.Appearance.TextHAlign = HAlign.Left
            .Columns.Item(KEY_VATCode).Header.Appearance.TextHAlign = HAlign.Left
            .Columns.Item(KEY_Outstanding).Header.Appearance.TextHAlign = HAlign.Right
            .Columns.Item(KEY_Paid).Header.Appearance.TextHAlign = HAlign.Right
            .Columns.Item(KEY_Remaining).Header.Appearance.TextHAlign = HAlign.Right
            .Columns.Item(KEY_ThisEntry).Header.Appearance.TextHAlign = HAlign.Right
            .Columns.Item(KEY_Discount).Header.Appearance.TextHAlign = HAlign.Right

            'Activation
            .Columns.Item(KEY_Date).CellActivation = Activation.NoEdit
            .Columns.Item(KEY_Ref).CellActivation = Activation.NoEdit
            .Columns.Item(KEY_StatusDesc).CellActivation = Activation.NoEdit
            .Columns.Item(KEY_VATCode).CellActivation = Activation.NoEdit
            .Columns.Item(KEY_Outstanding).CellActivation = Activation.NoEdit
            .Columns.Item(KEY_Paid).CellActivation = Activation.NoEdit
            .Columns.Item(KEY_Remaining).CellActivation = Activation.NoEdit

            'they should not be able to allocate cash against invoices from within DB Review mode.
            If Me.AppEngine.CurrentCompany.CurrentMode = EditingMode.DBReview Then
                .Columns.Item(KEY_ThisEntry).CellActivation = Activation.NoEdit
            Else
                .Columns.Item(KEY_ThisEntry).CellActivation = Activation.AllowEdit
            End If

            ' A new entry or discount cell starts at 0 rather than empty, so the numeric
            ' conversions in UpdateThisEntry and CalculateAllocatedRemaining have a value to read.
            .Columns.Item(KEY_ThisEntry).DefaultCellValue = 0.0

            'they should not be able to allocate discount against invoices from within DB Review mode.
            If Me.AppEngine.CurrentCompany.CurrentMode = EditingMode.DBReview Then
                .Columns.Item(KEY_Discount).CellActivation = Activation.NoEdit
            Else
                .Columns.Item(KEY_Discount).CellActivation = Activation.AllowEdit
            End If

            .Columns.Item(KEY_Discount).DefaultCellValue = 0.0

        End With

    End Sub

#End Region

#Region "Contact variables"

    ''' <summary>
    ''' Reloads this control for the newly chosen contact, but only when this control's form is the
    ''' active generic form, because every open instance receives the shared event. It resets the
    ''' totals, empties and repopulates the invoice list for the current sales or purchase period,
    ''' rebuilds the receipt list and arrays, refetches the contact for its balance, reloads the
    ''' grid and recalculates.
    ''' </summary>
    Private Sub AccountSelectedFromDropDownEvent(ByVal sender As Object)

        Dim objContactList As Object
        Dim nPeriodID As Integer
        Dim dblBalance As Double
        Dim bDirection As Boolean

        ' The windows manager is created lazily from the parent form when none was supplied
        ' through the WindowsManager property.
        If m_oForms Is Nothing Then
            m_oForms = New finWindowsManager(Me.ParentForm)
        End If

        If Not Me.ParentForm Is Nothing Then
            If m_oForms.ActiveGenericForm Is Me.ParentForm Then
                bDirection = True
                m_dblRemaining = 0.0
                m_dblDiscount = 0.0
                m_dblAllocated = 0.0
                m_dblTotalAllocation = 0.0

                'Disable eventing
                grdReceipts.EventManager.SetEnabled(Infragistics.Win.UltraWinGrid.GridEventIds.AfterCellUpdate, False)

                'Get the appropriate contact list.
                If Me.Ledger = enumLedgerType.Sales Then
                    objContactList = New cCustomerList
                Else
                    objContactList = New cSupplierList
                End If

                'Clear the Invoice and Receipt lists.
                m_InvoiceList.Clear()
                m_cReceiptList.Clear()
                m_bCancelSave = False

                'Get the appropriate Period ID.
                If Me.Ledger = enumLedgerType.Sales Then
                    nPeriodID = m_AppIFin.CurrentSalesPeriodID
                Else
                    nPeriodID = m_AppIFin.CurrentPurchasePeriodID
                End If

                m_InvoiceList.Populate(m_AppIFin.ConnectionBroker, Me.ContactAccounts1.ContactID, bDirection, nPeriodID)

                ' The arrays are sized to the new invoice count before CreateReceiptList fills
                ' them by index; with no invoices, ReDim to -1 yields empty arrays and the grid
                ' shows no rows.
                ReDim m_InvoiceTotal(CInt(m_InvoiceList.Count - 1))
                ReDim m_InvoicePaid(CInt(m_InvoiceList.Count - 1))
                ReDim m_VATCodes(CInt(m_InvoiceList.Count - 1))

                CreateReceiptList()

                'Store this because it can sometimes "fall over" when we attempt a post due to refresh.
                m_nContactID = Me.ContactAccounts1.ContactID
                m_sContactCode = Me.ContactAccounts1.ContactCode

                ' The contact is looked up again by code and the first match is used; if nothing
                ' matches, m_Contact keeps its previous object and the balance shown comes from
                ' it.
                objContactList.Populate(m_AppIFin.ConnectionBroker, m_sContactCode)

                If objContactList.Count > 0 Then
                    m_Contact = objContactList(0)
                End If

                dblBalance = m_Contact.BalNow
                Me.txtBalance.Text = dblBalance.ToString("N")


                grdReceipts.Rows.Refresh(RefreshRow.ReloadData)

                ' sort indicator needs to be set again
                grdReceipts.DisplayLayout.Bands(0).Columns(KEY_Date).SortIndicator = SortIndicator.Ascending

                'Re-enable eventing
                grdReceipts.EventManager.SetEnabled(Infragistics.Win.UltraWinGrid.GridEventIds.AfterCellUpdate, True)

                txtAmount.Enabled = True
                txtDiscount.Enabled = True

                ' Recalculating here turns the typed amount and discount into the remaining totals
                ' now that every receipt starts at zero.
                CalculateAllocatedRemaining()

            End If
        End If


    End Sub

    ''' <summary>
    ''' Appends one fresh receipt or remittance per loaded invoice and fills the arrays at the same
    ''' index, so it must run straight after the receipt list is cleared and the arrays are resized.
    ''' Each invoice's V/c text is its single distinct line VAT code, or "Mult." otherwise. Example:
    ''' lines coded 1, 1, 2 give "Mult.", lines coded 1, 1 give "1", and an invoice with no lines
    ''' also gives "Mult.".
    ''' </summary>
    Private Sub CreateReceiptList()

        Dim oLine As Object
        Dim iCount As Integer
        Dim oReceipt As Object
        Dim arVatCodes As New ArrayList

        For iCount = 0 To CInt(m_InvoiceList.Count - 1)
            If Me.Ledger = enumLedgerType.Sales Then
                oReceipt = New cReceipt(m_AppIFin.ConnectionBroker)
            Else
                oReceipt = New cRemittance(m_AppIFin.ConnectionBroker)
            End If

            arVatCodes.Clear()
            For Each oLine In m_InvoiceList(iCount).Lines
                If Not arVatCodes.Contains(oLine.VATCode.Code) Then
                    arVatCodes.Add(oLine.VATCode.Code)
                End If
            Next

            If arVatCodes.Count = 1 Then
                m_VATCodes(iCount) = CStr(arVatCodes(0))
            Else
                m_VATCodes(iCount) = "Mult."
            End If

            m_cReceiptList.Add(oReceipt)

            'Get Totals and Paid from Invoices
            m_InvoiceTotal(iCount) = m_InvoiceList(iCount).BaseInvoiceTotal - m_InvoiceList(iCount).BasePaid
            m_InvoicePaid(iCount) = m_InvoiceList(iCount).BasePaid
        Next iCount

    End Sub

    ''' <summary>
    ''' Returns the form to its empty state after a post or an abandon: clears the contact and text
    ''' boxes, empties both lists, reloads the grid, unlocks the amount and discount boxes and
    ''' zeroes the totals. Setting m_DoNotSave stops FormClosing from offering to save an empty
    ''' form. Writing the amount and discount boxes also fires their TextChanged handlers, which
    ''' recalculate from the now empty receipt list.
    ''' </summary>
    Private Sub ClearDetails()

        Me.ContactAccounts1.Clear()
        Me.txtAmount.Text = 0.0.ToString("N")
        Me.txtDiscount.Text = 0.0.ToString("N")
        Me.txtRef1.Text = ""
        Me.m_Reference2 = ""
        Me.txtNarrative.Text = ""
        Me.txtAllocated.Text = 0.0.ToString("N")
        Me.txtRemaining.Text = 0.0.ToString("N")
        Me.txtBalance.Text = 0.0.ToString("N")
        'Clear the Invoice and Receipt lists.
        m_cReceiptList.Clear()
        m_InvoiceList.Clear()
        grdReceipts.Rows.Refresh(RefreshRow.ReloadData)

        'Enable the Amount and Discount textboxes.
        txtAmount.Enabled = True
        txtDiscount.Enabled = True

        m_dblRemaining = 0.0
        m_dblDiscount = 0.0
        m_dblAllocated = 0.0
        m_dblTotalAllocation = 0.0
        m_Contact.ContactID = 0
        m_nContactID = 0
        m_DoNotSave = True
    End Sub

#End Region

#Region "Form Save and Close Functions"

    ''' <summary>
    ''' Commits any pending grid edit first, so it passes through AfterCellUpdate and the totals are
    ''' current, then runs the checks in order and stops at the first failure. A successful post
    ''' sets m_DoNotSave before closing, so FormClosing does not ask again.
    ''' </summary>
    Private Sub SaveAndCloseReceipt()

        Dim bGoodToPost As Boolean
        Dim bGoodToContinue As Boolean

        If Not Me.ParentForm.ActiveControl Is Nothing Then
            If Me.ParentForm.ActiveControl Is Me Then
                grdReceipts.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.CommitRow)
                'Check date field first
                bGoodToContinue = ValidateDateField()
                'Check if all the discount has been allocated.
                If bGoodToContinue Then
                    bGoodToContinue = ValidateDiscount()
                End If
                If bGoodToContinue Then
                    'Check if any unallocated cash exists.
                    bGoodToContinue = CheckForUnallocatedCash()
                End If
                If bGoodToContinue Then
                    'Post the start of the receipt.
                    bGoodToPost = PostReceipt()
                End If
                If bGoodToPost Then
                    m_DoNotSave = True
                    Me.ParentForm.Close()
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns True when nothing is left unallocated, or the typed amount is zero, or the user
    ''' accepts. Under cash accounting the VAT code selection dialog reopens until it ends with Yes,
    ''' No or Cancel; iResult starts at 0, which is none of these, so the dialog shows at least
    ''' once. Otherwise a Yes/No message explains that the remainder becomes a payment on account.
    ''' Only Yes lets posting go on. Example: amount 100 with 70 allocated leaves 30 and triggers
    ''' the prompt.
    ''' </summary>
    Private Function CheckForUnallocatedCash() As Boolean
        Dim iResult As Microsoft.VisualBasic.MsgBoxResult

        If Not m_dblRemaining = 0 And Not m_dblAmount = 0 Then

            If m_AppIFin.CashAccounting Then
                'Obtain the VAT Code.
                Dim oSelVat As New SelectVATCode

                oSelVat.VatCombo1.setAppEngine = m_AppIFin
                While iResult <> MsgBoxResult.Yes AndAlso iResult <> MsgBoxResult.No AndAlso iResult <> MsgBoxResult.Cancel
                    oSelVat.ShowDialog()
                    iResult = oSelVat.DialogResult
                End While
            Else
                If AppEngine.CurrentCompany.CurrentMode = EditingMode.DBReview Or AppEngine.CurrentCompany.CurrentMode = EditingMode.DBRev_ChangedInRev Then
                    iResult = MsgBox("You cannot allocate money against invoices when using a review copy, so the remaining amount will be posted as payment on account." & vbCrLf & vbCrLf & "Do you wish to continue?", MsgBoxStyle.Information Or MsgBoxStyle.YesNo, "Payments & Receipts")
                Else
                    iResult = MsgBox("Remaining amount will be posted as payment on account." & vbCrLf & vbCrLf & "Do you wish to continue?", MsgBoxStyle.Information Or MsgBoxStyle.YesNo, "Payments & Receipts")
                End If
            End If
        Else
            iResult = MsgBoxResult.Yes
        End If

        Return iResult = MsgBoxResult.Yes

    End Function

    ''' <summary>
    ''' Same checks as SaveAndCloseReceipt, but the date is checked before the pending grid row is
    ''' committed, and the form stays open; on success PostReceipt clears the details, ready for the
    ''' next receipt.
    ''' </summary>
    Private Sub SaveAndNewReceipt()
        Dim bGoodToPost As Boolean
        Dim bGoodToContinue As Boolean

        If Not Me.ParentForm.ActiveControl Is Nothing Then
            If Me.ParentForm.ActiveControl Is Me Then
                'Check date field first
                bGoodToContinue = ValidateDateField()
                If bGoodToContinue Then
                    grdReceipts.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.CommitRow)
                    'Check if all the discount has been allocated.
                    bGoodToContinue = ValidateDiscount()
                    If bGoodToContinue Then
                        'Check if any unallocated cash exists.
                        bGoodToContinue = CheckForUnallocatedCash()
                    End If
                    If bGoodToContinue Then
                        'Post the start of the receipt.
                        bGoodToPost = PostReceipt()
                    End If

                End If
            End If
        End If

    End Sub

#End Region

    ''' <summary>
    ''' Asks before discarding. The contact drop-down is flagged True here before ClearDetails,
    ''' whereas PostReceipt sets the same flag to False before its own ClearDetails.
    ''' </summary>
    Private Sub ClearReceipt()

        Dim iResult As MsgBoxResult

        If Not Me.ParentForm.ActiveControl Is Nothing Then
            If Me.ParentForm.ActiveControl Is Me Then

                iResult = MsgBox("Are you sure you wish to abandon?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "Payments & Receipts")
                If iResult = MsgBoxResult.Yes Then

                    Me.ContactAccounts1.IsCalledFromReceiptsAndPayments = True
                    ClearDetails()

                End If

            End If
        End If

    End Sub

    ''' <summary>
    ''' Posts the current session and returns True only when something reached the bank. The gates
    ''' are a VAT-code consistency check under cash accounting, a selected contact, and a bank
    ''' account. It then posts all invoice allocations in one engine call, then any unallocated
    ''' remainder as a separate receipt or payment with no invoice, and on success advances the bank
    ''' counter, updates the payslip total, clears the form and fires refresh events. Engine results
    ''' of 1 (closed period) and -2 (exception) show a message and return False; other results go
    ''' on.
    ''' </summary>
    Private Function PostReceipt() As Boolean

        Dim nIndex As Integer
        Dim UCBalance As Double
        Dim UCAmount As Double
        Dim VATTotal As Double
        Dim bAddReceiptCount As Boolean
        Dim dblInvoicePaid As Double
        Dim VATApplied As Double
        Dim TransID As Integer
        Dim TransNo As Integer
        Dim UCTransNo As Integer
        Dim nVatBase As Double
        Dim nVatTotal As Double
        Dim bGoodToPost As Boolean
        Dim bBankTransReceipts As Boolean
        Dim objReceipt As Object
        Dim objInvoice As Object
        Dim objContact As Object

        Dim bAllocationsValid As Boolean

        Dim cBnkAcc As New cBankAccount(ConnectString)


        ' bAllocationsValid is True when the allocation check passes. Outside cash accounting the
        ' check is skipped and posting proceeds.
        If m_AppIFin.CashAccounting Then
            bAllocationsValid = ValidateAllocations()
        Else
            bAllocationsValid = True
        End If

        If bAllocationsValid Then
            If m_nContactID > 0 Then
                If m_nBankNomID > 0 Then

                    ' The bank account is loaded from the selected nominal ID; its ContactID is
                    ' used later to refresh the matching bank list entry.
                    cBnkAcc.NominalAccount.AccountID = m_nBankNomID
                    cBnkAcc.Refresh()

                    'Create a list of items in the receipt.
                    If Me.Ledger = enumLedgerType.Sales Then
                        objReceipt = New cReceipt
                        objInvoice = New cSalesInvoice
                        objContact = New cCustomer(ConnectString)
                    Else
                        objReceipt = New cRemittance
                        objInvoice = New cPurchaseInvoice
                        objContact = New cSupplier(ConnectString)
                        ' Get the remittance number
                        m_AppIFin.LookupCodes.Counters.RemittanceCount += 1
                        TransNo = m_AppIFin.LookupCodes.Counters.RemittanceCount
                        m_AppIFin.LookupCodes.Counters.Save()
                    End If

                    objContact.ContactID = m_nContactID
                    objContact.Refresh()

                    ' The batch number is read from the bank counter only for the first post of
                    ' this instance; the counter itself is advanced once, after a post succeeds,
                    ' via bAddReceiptCount.
                    If m_nBatchNo = 0 Then
                        m_nBatchNo = m_AppIFin.LookupCodes.Counters.BankCount
                        bAddReceiptCount = True
                    End If

                    If m_InvoiceList.Count > 0 Then

                        bBankTransReceipts = True

                        If Me.Ledger = enumLedgerType.Sales Then
                            ' A new pin slip number (counter plus one) is taken only while
                            ' m_bIncPinSlipNo is True; while a payslip is open, the previous
                            ' number is reused.
                            If m_bIncPinSlipNo = True Then
                                m_nPinSlipNo = m_AppIFin.LookupCodes.Counters.PinSlipNo + 1
                            End If
                        End If

                        'Get the line values to populate the relevant invoice fields.
                        Do
                            objInvoice = m_InvoiceList(nIndex)
                            objReceipt = m_cReceiptList(nIndex)

                            'Cash accounts: get $ VAT of all Unallocated invoices that are completely paid.
                            If m_AppIFin.CashAccounting Then
                                If Functions.Functions.isInvoiceUnallocated(objInvoice.Status) Then
                                    If objReceipt.BaseValue <> 0 Then
                                        dblInvoicePaid = m_InvoicePaid(nIndex)
                                        ' VAT for cash being withdrawn from an unallocated-cash
                                        ' item is taken in proportion to the amount withdrawn.
                                        ' Example: VAT total 20, paid on load 120, entry -60 gives
                                        ' VATApplied = -(20 / 120 * -60) = 10, and the VAT base
                                        ' grows by 60 - 10 = 50.
                                        VATApplied = -(objInvoice.BaseVatTotal / dblInvoicePaid * objReceipt.BaseValue)
                                        nVatTotal += VATApplied
                                        nVatBase += -objReceipt.BaseValue - VATApplied
                                    End If
                                End If
                            End If

                            ' Every receipt, including those with a zero entry, gets the header
                            ' values before the whole list is handed to the engine.
                            SetReceiptHeaderValues(objReceipt, objInvoice, objContact)
                            nIndex += 1
                        Loop Until nIndex = m_cReceiptList.Count

                        If Me.Ledger = enumLedgerType.Sales Then
                            TransID = m_AppIFin.PostInvoiceListReceipts(0, m_InvoiceList, m_cReceiptList, m_nBatchNo, m_nPinSlipNo, nVatTotal, nVatBase, UCBalance, UCAmount, m_dblDiscount, m_InvoicePaid)
                            If TransID = 1 Then
                                MessageBox.Show("A Sales Receipt cannot be posted to a closed period." & vbCrLf & "Please change the Transaction Date.", "Closed Period", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                dteTransDate.Focus()
                                PostReceipt = False
                                Exit Function
                            ElseIf TransID = -2 Then
                                'Check for a security exception.
                                MessageBox.Show("A Sales Receipt cannot be posted due to an Exception.", "Post Receipts", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                PostReceipt = False
                                Exit Function
                            End If
                        Else
                            TransID = m_AppIFin.PostInvoiceListPayments(1, m_InvoiceList, m_cReceiptList, m_nBatchNo, TransNo, nVatTotal, nVatBase, UCBalance, UCAmount, m_dblDiscount, m_InvoicePaid)
                            If TransID = 1 Then
                                MessageBox.Show("A Purchase Payment cannot be posted to a closed period." & vbCrLf & "Please change the Transaction Date.", "Closed Period", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                dteTransDate.Focus()
                                PostReceipt = False
                                Exit Function
                            ElseIf TransID = -2 Then
                                'Check for a security exception.
                                MessageBox.Show("A Purchase Payment cannot be posted due to an Exception.", "Post Receipts", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                PostReceipt = False
                                Exit Function
                            End If
                        End If

                    End If

                    'Cash accounts:  If there is UC left then post it as a receipt.
                    If m_AppIFin.IsUnallocatedCashPresent(m_AppIFin.CashAccounting, m_dblTotalAllocation, UCBalance, UCAmount, m_dblRemaining, VATTotal) Then
                        bBankTransReceipts = False
                        'Overpayment.
                        If Me.Ledger = enumLedgerType.Sales Then
                            'Add a payslip int value here as the cReceipt object needs this for correct posting.
                            m_nPinSlipNo = m_AppIFin.LookupCodes.Counters.PinSlipNo + 1
                            objReceipt.PaySlipIntNo = m_nPinSlipNo

                            objReceipt = New cReceipt(ConnectString)
                        Else
                            objReceipt = New cRemittance(ConnectString)
                            objReceipt.Type = RemittanceType.UnallocatedCash
                        End If

                        ' Passing Nothing as the invoice leaves the receipt without an invoice
                        ' link, which marks it as cash on account.
                        objInvoice = Nothing
                        SetReceiptHeaderValues(objReceipt, objInvoice, objContact)
                        If VATCodeForUnallocated Is Nothing Then
                            VATCodeForUnallocated = m_AppIFin.GetVatCode(BRAROZO.SME.CodeType.SalesVAT)
                        End If
                        ' The VAT code's Code text must parse as an integer, or Int32.Parse throws
                        ' here.
                        objReceipt.VatCodeID = Int32.Parse(VATCodeForUnallocated.Code)

                        If Me.Ledger = enumLedgerType.Sales Then
                            TransID = m_AppIFin.PostUnallocatedCashReceipt(True, objReceipt, m_dblRemaining, m_dblDiscount, m_nBatchNo, VATCodeForUnallocated, VATTotal, False, m_nPinSlipNo)
                            If TransID = 1 Then
                                MessageBox.Show("A Sales Receipt cannot be posted to a closed period." & vbCrLf & "Please change the Transaction Date.", "Closed Period", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                PostReceipt = False
                                Exit Function
                            ElseIf TransID = -2 Then
                                'Security exception has been raised.
                                MessageBox.Show("A Sales Receipt cannot be posted due to an Exception.", "Post Receipts", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                PostReceipt = False
                                Exit Function
                            End If
                        Else
                            objReceipt.RemittanceNumber = TransNo
                            TransID = m_AppIFin.PostUnallocatedCashPayment(True, objReceipt, m_dblRemaining, m_dblDiscount, m_nBatchNo, VATCodeForUnallocated, VATTotal)
                            If TransID = 1 Then
                                MessageBox.Show("A Purchase Payment cannot be posted to a closed period." & vbCrLf & "Please change the Transaction Date.", "Closed Period", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                PostReceipt = False
                                Exit Function
                            ElseIf TransID = -2 Then
                                'Security exception has been raised.
                                MessageBox.Show("A Purchase Payment cannot be posted due to an Exception.", "Post Receipts", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                PostReceipt = False
                                Exit Function
                            End If
                        End If
                        'Check for the ID of the receipt / payment.
                        If Me.Ledger = enumLedgerType.Sales Then
                            UCTransNo = objReceipt.ReceiptID
                        Else
                            UCTransNo = objReceipt.RemittanceID
                        End If
                        'Set the transaction mark if the transaction was good.
                        If UCTransNo <> 0 Then
                            bBankTransReceipts = True
                        End If
                    End If

                    ' After a successful post: the bank counter advances once, the typed amount is
                    ' added to the payslip total, and the form is cleared. The payslip total must
                    ' be added before ClearDetails, because clearing the amount box recalculates
                    ' m_dblAmount to 0.
                    If bBankTransReceipts = True Then
                        If bAddReceiptCount = True Then
                            m_AppIFin.LookupCodes.Counters.BankCount += 1
                            m_AppIFin.LookupCodes.Counters.Save()
                            bAddReceiptCount = False
                        End If

                        m_dblPaySlipTotal = m_dblPaySlipTotal + m_dblAmount
                        ' With a payslip number entered, its total keeps growing and the number
                        ' box is locked. Example: receipts of 100 and 50 on payslip 7 show a total
                        ' of 150. Without a number, the next post takes a new pin slip number.
                        If m_sPaySlipNo <> "" Then
                            txtPaySlipTotal.Text = CStr(m_dblPaySlipTotal.ToString("N"))
                            Me.txtPayslipNo.ReadOnly = True
                            m_bIncPinSlipNo = False
                        Else
                            Me.txtPayslipNo.ReadOnly = False
                            m_bIncPinSlipNo = True
                        End If

                        Me.ContactAccounts1.IsCalledFromReceiptsAndPayments = False
                        ClearDetails()
                        bGoodToPost = True

                        'Refresh the balance & contact information in the main window.
                        If Me.Ledger = enumLedgerType.Sales Then
                            m_Events.FireReceiptPostedEvent()
                        Else
                            m_Events.FirePaymentPostedEvent()
                        End If
                        m_Events.FireNominalListViewRefresh()
                        m_Events.FireNomTransGridUpdateEvent()
                        m_Events.FireUpdateBalanceNow()

                        ' Refresh contact list
                        Dim oGroups As New ExplorerGroups
                        Dim objCust As New cCustomer(m_ConnectionString)
                        Dim objSupp As New cSupplier(m_ConnectionString)
                        Dim objBank As New cBank(m_ConnectionString)

                        ' The cached master-list entry for this contact is found by code and
                        ' replaced with the refreshed contact, so other windows see the new
                        ' balance. The explorer list view is refreshed only when it is showing
                        ' that contact category.
                        If objContact.IsCustomer Or objContact.GetType Is objCust.GetType Then

                            Dim objGotCust As New cCustomer(ConnectString)

                            Dim index As Integer = m_AppIFin.CustomerMasterList.IndexOf(m_AppIFin.CustomerMasterList.Item(objContact.Code))
                            objGotCust = m_AppIFin.CustomerMasterList(index)

                            objGotCust = objContact
                            objGotCust.Refresh()


                            m_AppIFin.CustomerMasterList(index) = objGotCust

                            ' Refresh customer list view
                            If BRAROZO.SME.Financials.Win.WinManager.finWindowsManager.m_CurrentCategory = oGroups.Customers Then
                                m_Events.FireRefreshContactsListView(objContact)
                            End If

                        End If

                        If objContact.IsSupplier Or objContact.GetType Is objSupp.GetType Then

                            Dim objGotSupp As New cSupplier(ConnectString)

                            Dim index As Integer = m_AppIFin.SupplierMasterList.IndexOf(m_AppIFin.SupplierMasterList.Item(objContact.Code))
                            objGotSupp = m_AppIFin.SupplierMasterList(index)

                            objGotSupp = objContact
                            objGotSupp.Refresh()

                            m_AppIFin.SupplierMasterList(index) = objGotSupp

                            ' Refresh supplier list view
                            If BRAROZO.SME.Financials.Win.WinManager.finWindowsManager.m_CurrentCategory = oGroups.Suppliers Then
                                m_Events.FireRefreshContactsListView(objContact)
                            End If

                        End If

                        If Not m_oForms Is Nothing Then
                            If BRAROZO.SME.Financials.Win.WinManager.finWindowsManager.m_CurrentCategory = oGroups.Banks Then
                                If objContact.IsBank = True Then
                                    m_Events.FireRefreshContactsListView(objContact)
                                End If
                            End If
                        End If

                        m_Events.FireRefreshContactScreen(objContact)


                        ' Refresh bank list
                        Dim BankList As New cBankList
                        Dim ContactId As Integer = cBnkAcc.ContactID
                        Dim BankUpdated As cBank

                        BankList.Populate(ConnectString, ContactId)

                        If BankList.Count > 0 Then
                            If Not BankList.Item(0) Is Nothing Then
                                BankUpdated = BankList(0)
                            End If
                        End If

                        If Not BankUpdated Is Nothing Then
                            ' Refresh bank screen
                            m_Events.FireRefreshContactScreen(BankUpdated)

                            ' Refresh bank list view
                            If Not m_oForms Is Nothing Then
                                If BRAROZO.SME.Financials.Win.WinManager.finWindowsManager.m_CurrentCategory = oGroups.Banks Then
                                    m_Events.FireRefreshContactsListView(BankUpdated)
                                End If
                            End If
                        End If

                        ' Are there transactions
                        Dim CommonFuncs As New CommonBankFuncs(m_AppIFin, Me.ParentForm)
                        ' Set as transactions in the folder
                        CommonFuncs.SetTransactionsFlag(m_nBankNomID, True)

                    Else
                        ' Failure without an exception: a ContactID of 0 means no account was
                        ' chosen; any other case is reported as a general posting failure.
                        If m_Contact.ContactID = 0 Then
                            MsgBox("You have not selected an account.", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "Post Receipts & Payments")
                        Else
                            MsgBox("Could not post transaction.", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "Post Receipts & Payments")
                        End If
                    End If

                Else
                    MsgBox("You must select a bank account.", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "Payments & Receipts")
                End If
            Else
                If Me.Ledger = enumLedgerType.Sales Then
                    MsgBox("You must select a customer.", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "Payments & Receipts")
                Else
                    MsgBox("You must select a supplier.", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "Payments & Receipts")
                End If
            End If
        Else
            MsgBox("There is a VAT Code mismatch between Unallocated Cash and the Invoices to which you are attempting to allocate against.", MsgBoxStyle.Exclamation, "Payments & Receipts")
        End If

        Return bGoodToPost

    End Function

    ''' <summary>
    ''' The typed discount must be fully allocated across rows before posting. Example: typed 10
    ''' with 10 allocated passes; typed 10 with 7 allocated shows the message and blocks saving. The
    ''' comparison is exact, with both totals coming from CalculateAllocatedRemaining or
    ''' AutoAllocate.
    ''' </summary>
    Private Function ValidateDiscount() As Boolean

        If m_dblDiscount = m_dblDiscountAllocated Then
            Return True
        Else
            MsgBox("The total discount amount must be allocated.", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "Payments & Receipts")
            Return False
        End If

    End Function

    ''' <summary>
    ''' Cash accounting check that unallocated cash is re-allocated only to invoices with matching
    ''' VAT. The first pass collects the distinct sales or purchase VAT codes of unallocated-cash
    ''' items that have a non-zero entry. No codes means nothing to check and passes; more than one
    ''' code fails. With exactly one code, every VAT transaction of each other invoice with a
    ''' non-zero entry must carry it. Example: unallocated code 1 against an invoice with codes 1
    ''' and 2 fails.
    ''' </summary>
    Private Function ValidateAllocations() As Boolean

        Dim objInvoice As Object
        Dim nIndex As Integer
        Dim objReceipt As Object
        Dim objRecTrans As cVatTrans
        Dim objRecVATList As New cVatList
        Dim bFail As Boolean
        Dim sMiscCode As String
        Dim arMiscVatCodes As New ArrayList

        'Get the VAT codes of the unallocated cash being allocated.
        For Each objInvoice In m_InvoiceList
            objReceipt = m_cReceiptList(nIndex)
            If Not objReceipt.BaseValue = 0 Then
                If Functions.Functions.isInvoiceUnallocated(objInvoice.Status) Then
                    objRecVATList.Populate(m_AppIFin.ConnectionBroker, False, objInvoice.InvoiceID, True)
                    For Each objRecTrans In objRecVATList
                        If objRecTrans.VatLedger = SME.VatLedger.Sales Or objRecTrans.VatLedger = SME.VatLedger.Purchase Then
                            If Not arMiscVatCodes.Contains(objRecTrans.VATCode.Code) Then
                                arMiscVatCodes.Add(objRecTrans.VATCode.Code)
                            End If
                        End If
                    Next
                End If
            End If

            nIndex += 1
        Next
        ' The index is reset because the second pass walks both lists again from the start.
        nIndex = 0

        'Check that the variables gathered are okay.
        If arMiscVatCodes.Count = 1 Then
            'There is only one VAT code.
            sMiscCode = arMiscVatCodes(0)
            For Each objInvoice In m_InvoiceList
                'Get the receipt object.
                objReceipt = m_cReceiptList(nIndex)
                If Not objReceipt.BaseValue = 0 Then
                    If Not Functions.Functions.isInvoiceUnallocated(objInvoice.Status) Then
                        objRecVATList.Populate(m_AppIFin.ConnectionBroker, False, objInvoice.InvoiceID, True)
                        For Each objRecTrans In objRecVATList
                            If objRecTrans.VATCode.Code <> sMiscCode Then
                                bFail = True
                            End If
                        Next
                    End If
                End If

                nIndex += 1
            Next
        ElseIf arMiscVatCodes.Count > 1 Then
            'Vat Code mismatch.
            bFail = True
        End If

        Return Not bFail

    End Function

    ''' <summary>
    ''' Rejects a blank or unfilled mask, or a value the date control reports as invalid, then
    ''' always applies the shared posting-date rule as well; any one failing check makes the result
    ''' False.
    ''' </summary>
    Private Function ValidateDateField() As Boolean

        Dim bAllowPosting As Boolean

        bAllowPosting = True

        'Check date field
        If Me.dteTransDate.Text = "" Or Me.dteTransDate.Text = "__/__/____" Then
            MsgBox("Invalid Date.", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "Payments & Receipts")
            bAllowPosting = False
        ElseIf Not dteTransDate.IsDateValid Then
            MsgBox("Invalid Date.", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "Payments & Receipts")
            bAllowPosting = False
        End If


        If Not Functions.Functions.ValidatePostingDate(CDate(dteTransDate.Value), "Payments & Receipts") Then
            bAllowPosting = False
        End If

        Return bAllowPosting

    End Function

    ''' <summary>
    ''' Copies the form's header fields onto a receipt or remittance: contact, base currency at
    ''' conversion rate 1, bank nominal ID and code, references, transaction date, pin slip number
    ''' for sales, and a new narrative holding one note with the current narrative text. The invoice
    ''' is set only when one is given, so unallocated-cash postings stay unlinked.
    ''' </summary>
    Private Sub SetReceiptHeaderValues(ByVal Receipt As Object, ByVal Invoice As Object, ByVal ThisContact As Object)

        Dim objTrans As New cNote
        Dim objNarr As New cNarrative

        'Set the receipts customer value.
        If Me.Ledger = enumLedgerType.Sales Then
            Receipt.Customer = ThisContact

            Receipt.PaySlipNo = Me.txtPayslipNo.Text
        Else
            Receipt.Supplier = ThisContact
        End If

        'Section updated when currency added to the system and we could read the base currency from the table.
        Receipt.CurrencyCode = m_AppIFin.GetCurrencyCode("GBP")

        Receipt.BankAccount.NominalAccount.AccountID = m_nBankNomID


        Receipt.BankAccount.NominalAccount.AnalysisCode = m_sBankNomCode
        Receipt.ConvRate = 1

        If Not Invoice Is Nothing Then
            Receipt.Invoice = Invoice
        End If

        Receipt.Reference = Me.txtRef1.Text
        Receipt.AllocationRef = m_Reference2

        Receipt.TransDate = dteTransDate.Value

        If Me.Ledger = enumLedgerType.Sales Then
            'Add a payslip int value here as the cReceipt object needs this for correct posting.
            Receipt.PaySlipIntNo = m_nPinSlipNo
        End If

        'Set the narrative value
        objTrans.Narrative = m_sNarrative
        objNarr.Add(objTrans)
        Receipt.Narrative = objNarr

    End Sub

#Region "Grid Value Change Events"

    ''' <summary>
    ''' Fills the unbound cells for each bound invoice row, and hides cancelled invoices. Remaining
    ''' is the invoice total minus the paid amount as loaded minus this row's entry and discount.
    ''' Example: total 120, paid on load 50, entry 30, discount 5 gives 35. The snapshot array is
    ''' used instead of BasePaid because BasePaid already includes the entry and would count it
    ''' twice.
    ''' </summary>
    Private Sub grdReceipts_InitializeRow(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeRowEventArgs) Handles grdReceipts.InitializeRow

        Dim dblTotal As Double
        Dim dblPaid As Double
        Dim dblAllocated As Double
        Dim dblDiscount As Double

        Dim Grid As Infragistics.Win.UltraWinGrid.UltraGrid
        Grid = CType(sender, Infragistics.Win.UltraWinGrid.UltraGrid)


        If Functions.Functions.isInvoiceCancelled(CInt(e.Row.Cells(KEY_Status).Value)) Then
            e.Row.Hidden = True
        Else

            If Me.Ledger = enumLedgerType.Sales Then
                dblTotal = CType(CType(Grid.DataSource, cSalesInvoiceList).Item(e.Row.ListIndex), cSalesInvoice).BaseInvoiceTotal
            Else
                dblTotal = CType(CType(Grid.DataSource, cPurchaseInvoiceList).Item(e.Row.ListIndex), cPurchaseInvoice).BaseInvoiceTotal
            End If

            Dim sTempVAT As String = m_VATCodes(e.Row.ListIndex)
            dblPaid = m_InvoicePaid(e.Row.ListIndex)
            e.Row.Cells(KEY_VATCode).Value = sTempVAT
            e.Row.Cells(KEY_StatusDesc).Value = Functions.Functions.GetInvoiceStatusDesc(CInt(m_InvoiceList(e.Row.ListIndex).Status))

            dblAllocated = m_cReceiptList(e.Row.ListIndex).BaseValue
            dblDiscount = m_cReceiptList(e.Row.ListIndex).BaseDiscount

            e.Row.Cells(KEY_Remaining).Value = dblTotal - dblPaid - (dblAllocated + dblDiscount)
            e.Row.Cells(KEY_ThisEntry).Value = dblAllocated
            e.Row.Cells(KEY_Discount).Value = dblDiscount

        End If

    End Sub

    ''' <summary>
    ''' Routes edits of the two editable columns to their handlers, then switches AfterCellUpdate
    ''' off so that programmatic cell writes and grid reloads cannot run the handlers again.
    ''' grdReceipts_CellChange switches it back on when the user edits a cell, and
    ''' grdReceipts_KeyDown after an Enter fill.
    ''' </summary>
    Private Sub grdReceipts_AfterCellUpdate(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs) Handles grdReceipts.AfterCellUpdate
        If e.Cell.Column.Key = KEY_ThisEntry Then
            UpdateThisEntry(e)

            'Suspend after-update eventing until the next cell change
            grdReceipts.EventManager.SetEnabled(Infragistics.Win.UltraWinGrid.GridEventIds.AfterCellUpdate, False)

        ElseIf e.Cell.Column.Key = KEY_Discount Then
            UpdateDiscountColumn(e)

            'Suspend after-update eventing until the next cell change
            grdReceipts.EventManager.SetEnabled(Infragistics.Win.UltraWinGrid.GridEventIds.AfterCellUpdate, False)

        End If
    End Sub

#End Region

    ''' <summary>
    ''' Detaches every shared-event handler attached in the constructor, so a disposed control no
    ''' longer reacts to other windows' commands.
    ''' </summary>
    Private Sub ReceiptsAndPayments_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnContactAccountSelected, AddressOf Me.AccountSelectedFromDropDownEvent
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnBankAccountSelected, AddressOf Me.BankAccountSelectedFromDropDown
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnGenericFormActivateEvent, AddressOf Me.SetAsActiveWindow
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnSaveAndCloseReceiptEvent, AddressOf Me.SaveAndCloseReceipt
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnSaveAndNewReceiptEvent, AddressOf Me.SaveAndNewReceipt
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnClearReceiptEvent, AddressOf Me.ClearReceipt
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnGenericFormClosingEvent, AddressOf Me.FormClosing
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.onAutoAllocateReceiptEvent, AddressOf Me.AutoAllocateHandler
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.onWithdrawUnallocatedReceiptEvent, AddressOf Me.WithdrawUnallocatedHandler
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.onEndPayslipReceiptEvent, AddressOf Me.EndPayslipHandler
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnVATCodeSelectedCashAccEvent, AddressOf Me.VATCodeSelected
    End Sub

    ''' <summary>
    ''' Recalculates on every keystroke, so the Remaining and Allocated boxes follow the typed
    ''' amount live.
    ''' </summary>
    Private Sub txtAmount_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAmount.TextChanged
        CalculateAllocatedRemaining()

    End Sub

    ''' <summary>
    ''' Rebuilds all running totals from the typed amount, the typed discount and the receipt list.
    ''' The sums use Decimal so adding many rows does not drift, and non-numeric boxes count as 0.
    ''' Displayed Remaining and Allocated combine cash and discount. Example: amount 100, discount
    ''' 10, entries 60, row discounts 4 gives Remaining 46 (40 + 6) and Allocated 64.
    ''' </summary>
    Private Sub CalculateAllocatedRemaining()

        Dim tTotAmt As Decimal = 0.0
        Dim tTotDis As Decimal = 0.0
        Dim tAmount As Decimal
        Dim tRemaining As Decimal
        Dim tDiscount As Decimal = 0.0
        Dim tDiscountRem As Decimal

        If IsNumeric(txtAmount.Text) Then
            tAmount = CDec(txtAmount.Text)
        End If

        If IsNumeric(txtDiscount.Text) Then
            tDiscount = CDec(txtDiscount.Text)
        End If

        For x As Integer = 0 To m_cReceiptList.Count - 1
            tTotAmt += m_cReceiptList(x).BaseValue
            tTotDis += m_cReceiptList(x).BaseDiscount
        Next

        tRemaining = tAmount - tTotAmt
        tDiscountRem = tDiscount - tTotDis

        txtRemaining.Text = CStr((tRemaining + tDiscountRem).ToString("N"))
        txtAllocated.Text = CStr((tTotAmt + tTotDis).ToString("N"))

        m_dblAllocated = tTotAmt
        m_dblDiscountAllocated = tTotDis
        m_dblDiscountRemaining = tDiscountRem
        m_dblAmount = tAmount
        m_dblRemaining = tRemaining
        m_dblDiscount = tDiscount
        m_dblTotalAllocation = tAmount

    End Sub

    ''' <summary>
    ''' Only the m_cReceipt field is updated here; posted receipts take their reference from txtRef1
    ''' directly in SetReceiptHeaderValues.
    ''' </summary>
    Private Sub txtRef1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtRef1.TextChanged
        m_cReceipt.Reference = sender.Text
    End Sub

    Private Sub txtDiscount_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDiscount.TextChanged
        CalculateAllocatedRemaining()
    End Sub

    Private Sub txtAmount_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAmount.Validated
        FormatNumericTextBox(sender)
    End Sub

    ''' <summary>
    ''' Rewrites the box in "N" format using the current culture, with non-numeric text becoming
    ''' 0.00. Example: "1234.5" becomes "1,234.50" in an English culture. Writing Text fires the
    ''' box's TextChanged handler, so the totals are recalculated again.
    ''' </summary>
    Private Sub FormatNumericTextBox(ByVal sender As Object)

        Dim dblVal As Double

        If IsNumeric(sender.text) Then
            dblVal = CDbl(sender.Text)
        Else
            dblVal = 0.0
        End If

        sender.Text = dblVal.ToString("N")

    End Sub

    Private Sub txtDiscount_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDiscount.Validated
        FormatNumericTextBox(sender)
    End Sub

    ''' <summary>
    ''' Remembers the chosen bank's nominal code and ID; PostReceipt refuses to post while the ID is
    ''' 0 and copies both into every receipt header.
    ''' </summary>
    Private Sub BankAccountSelectedFromDropDown()

        m_sBankNomCode = Me.BankAccountDropDown1.NominalCode
        m_nBankNomID = Me.BankAccountDropDown1.NominalID

    End Sub

    ''' <summary>
    ''' Closes the current payslip after confirmation: the running total and number are cleared, the
    ''' number box is unlocked, and the next sales post takes a fresh pin slip number.
    ''' </summary>
    Protected Sub EndPayslipHandler()

        Dim iResult As DialogResult

        iResult = MessageBox.Show("End this payslip?", "Confirm End Payslip", MessageBoxButtons.YesNo, MessageBoxIcon.Question)

        If iResult = Windows.Forms.DialogResult.Yes Then

            m_dblPaySlipTotal = 0
            m_sPaySlipNo = ""
            m_bIncPinSlipNo = True
            Me.txtPayslipNo.Text = ""
            Me.txtPaySlipTotal.Text = 0.0.ToString("N")
            Me.txtPayslipNo.ReadOnly = False

        End If

    End Sub

    ''' <summary>
    ''' Setting Handled to True drops the key, so the shared helper decides which characters are
    ''' kept, keeping the payslip number to integer input.
    ''' </summary>
    Private Sub txtPayslipNo_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPayslipNo.KeyPress
        e.Handled = m_Funcs.ValidateIntegerInputChar(e.KeyChar, False)
    End Sub

    Private Sub txtPayslipNo_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPayslipNo.TextChanged
        m_sPaySlipNo = sender.Text
    End Sub

    Private Sub txtNarrative_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNarrative.TextChanged
        m_sNarrative = sender.text

    End Sub

    ''' <summary>
    ''' Runs on the shared form-activation event and acts only for this control's form. On the first
    ''' activation it loads the receipts toolbar, keeps the full tool set in normal mode, and in DB
    ''' Review modes builds a reduced toolbar without the narrative navigation buttons. When
    ''' bLocalToolbarCreated is True, it instead rebuilds from the collections stored in this
    ''' instance. The Send Receipt button is shown only for the sales ledger.
    ''' </summary>
    Private Sub SetAsActiveWindow(ByVal ActiveForm As Form)
        Dim CommonBankFuncs As New CommonBankFuncs(Me.m_AppIFin, Me.ParentForm)
        Dim createNewToolbar As Boolean
        Dim objToolButton As Infragistics.Win.UltraWinToolbars.ButtonTool
        Dim bButtonAvailable As Boolean
        Dim newToolsColl As Microsoft.VisualBasic.Collection
        If ActiveForm Is Me.ParentForm Then
            If bLocalToolbarCreated = False Then
                CommonBankFuncs.LoadReceiptsAndPaymentsToolbar(Toolbar, ToolbarManager, False, Ledger)
                If Not (m_AppIFin Is Nothing) Then
                    If Not m_AppIFin.CurrentCompany.CurrentMode = EditingMode.DBReview And Not m_AppIFin.CurrentCompany.CurrentMode = EditingMode.DBRev_ChangedInRev Then
                        createNewToolbar = True
                    End If
                End If
                newToolsColl = New Microsoft.VisualBasic.Collection
                If Not createNewToolbar Then
                    For Each objToolButton In CommonBankFuncs.gToolsToInsertColl
                        bButtonAvailable = IsButtonAvailableInDBReviewMode(objToolButton)
                        If bButtonAvailable Then
                            newToolsColl.Add(objToolButton, Nothing, Nothing, Nothing)
                        End If
                    Next
                    ' Each instance keeps its own collections, so it rebuilds its own toolbar.
                    gToolsToInsertColl = newToolsColl
                Else
                    gToolsToInsertColl = CommonBankFuncs.gToolsToInsertColl
                End If
                gNewPopupButtonsColl = CommonBankFuncs.gNewPopupButtonsColl
                If Not createNewToolbar Then
                    CommonBankFuncs.CreateSpecificToolbar(gToolsToInsertColl, Nothing, gNewPopupButtonsColl, Toolbar, ToolbarManager)
                End If
            Else
                CommonBankFuncs.CreateSpecificToolbar(gToolsToInsertColl, Nothing, gNewPopupButtonsColl, Toolbar, ToolbarManager)
            End If
            Toolbar.Tools(ToolbuttonKey.SendReceipt.ToString).SharedProps.Visible = (Me.Ledger = enumLedgerType.Sales)

        End If
    End Sub

    ''' <summary>
    ''' Decides which toolbar buttons stay in DB Review mode: the previous and next narrative
    ''' buttons are dropped, every other key is kept.
    ''' </summary>
    Private Function IsButtonAvailableInDBReviewMode(ByVal toolButton As Object)
        Dim buttonKey As Object
        buttonKey = toolButton.Key
        Select Case buttonKey
            Case ToolbuttonKey.PreviousNarrative.ToString, ToolbuttonKey.NextNarrative.ToString
                Return False
            Case Else
                Return True
        End Select

    End Function

    ''' <summary>
    ''' For each unallocated-cash item that has a paid amount, sets its entry to the negative of the
    ''' amount paid on load and zeroes the invoice's BasePaid, releasing that cash for
    ''' re-allocation. Example: paid on load 80 gives an entry of -80, which raises m_dblRemaining
    ''' by 80 on recalculation. Rows are walked by grid position and the lists by the same number,
    ''' so the grid and lists must have the same length.
    ''' </summary>
    Private Sub WithdrawUnallocatedCash()

        Dim nCount As Integer
        Dim objInvoice As Object
        Dim objReceipt As Object

        For nCount = 0 To grdReceipts.Rows.Count - 1

            'Get the appropriate invoice and receipt object.
            objInvoice = m_InvoiceList(nCount)

            If objInvoice.Status = InvoiceStatus.INV_UNALLOCATED Then
                'Get the receipt object.
                objReceipt = m_cReceiptList(nCount)
                If objInvoice.BasePaid <> 0 Then
                    'Modify the object values.
                    objReceipt.BaseValue = -m_InvoicePaid(nCount)
                    objInvoice.BasePaid = 0
                End If
                'Reset the appropriate objects in the collection.
                m_cReceiptList(nCount) = objReceipt
            End If

        Next

        'Refresh the allocated / remaining values.
        CalculateAllocatedRemaining()

    End Sub

    ''' <summary>
    ''' Releases unallocated cash, then refreshes the display and reloads row data so the Remaining
    ''' and This Entry cells show the new figures.
    ''' </summary>
    Protected Sub WithdrawUnallocatedHandler()

        WithdrawUnallocatedCash()
        grdReceipts.Rows.Refresh(RefreshRow.RefreshDisplay)
        grdReceipts.Rows.Refresh(RefreshRow.ReloadData)

    End Sub

    ''' <summary>
    ''' Auto-allocation works in a fixed order: unallocated cash and credit notes are withdrawn
    ''' first, so their negative entries add to the money available, then the grid is reloaded and
    ''' the remainder is spread across invoices. Example: amount 0 with 80 unallocated gives 80 to
    ''' allocate. AfterCellUpdate is off during the final reload so the written values are not
    ''' validated again.
    ''' </summary>
    Protected Sub AutoAllocateHandler()

        WithdrawUnallocatedCash()
        WithdrawCreditNotes()

        grdReceipts.Rows.Refresh(RefreshRow.RefreshDisplay)
        grdReceipts.Rows.Refresh(RefreshRow.ReloadData)

        AutoAllocate()

        'Disable eventing
        grdReceipts.EventManager.SetEnabled(Infragistics.Win.UltraWinGrid.GridEventIds.AfterCellUpdate, False)

        grdReceipts.Rows.Refresh(RefreshRow.RefreshDisplay)
        grdReceipts.Rows.Refresh(RefreshRow.ReloadData)

        grdReceipts.EventManager.SetEnabled(Infragistics.Win.UltraWinGrid.GridEventIds.AfterCellUpdate, True)

    End Sub

    ''' <summary>
    ''' For each credit note with a negative total and a non-zero outstanding amount, puts the full
    ''' credit total into the row's entry and marks the note as fully used. Example: a credit of -30
    ''' with nothing used gives an entry of -30, adding 30 to the money available.
    ''' </summary>
    Private Sub WithdrawCreditNotes()

        Dim nCount As Integer
        Dim objInvoice As Object
        Dim objReceipt As Object
        Dim dblOutstanding As Double

        For nCount = 0 To grdReceipts.Rows.Count - 1

            'Get the appropriate invoice and receipt object.
            objInvoice = m_InvoiceList(nCount)

            If objInvoice.SubType = InvoiceSubType.CREDIT_NOTE Then

                'Get the receipt object.
                objReceipt = m_cReceiptList(nCount)
                dblOutstanding = objInvoice.BaseInvoiceTotal - m_InvoicePaid(nCount)


                If objInvoice.BaseInvoiceTotal < 0 And Not dblOutstanding = 0.0 Then
                    'Modify the value of the receipt object.

                    objReceipt.BaseValue = objInvoice.BaseInvoiceTotal
                    objInvoice.BasePaid = objInvoice.BaseInvoiceTotal

                End If

                'Reset the appropriate objects in the collection.
                m_cReceiptList(nCount) = objReceipt

            End If

        Next

        'Refresh the allocated / remaining values.
        CalculateAllocatedRemaining()

    End Sub

    ''' <summary>
    ''' Spreads the remaining cash and discount over invoices in grid display order, so the date
    ''' sort decides which invoices are paid first. Rows that already hold an entry, such as
    ''' withdrawn items, are skipped. On each row with something outstanding, discount is taken
    ''' first, capped at the outstanding amount, then cash is capped at what the discount leaves.
    ''' Example: 100 cash and 5 discount; invoice A of 60 gets discount 5 and cash 55; invoice B of
    ''' 80 gets the remaining 45, and the loop stops at zero.
    ''' </summary>
    Private Sub AutoAllocate()

        Dim iCount As Integer
        Dim objInvoice As Object
        Dim objReceipt As Object
        Dim dblRemainingAllocated As Double
        Dim dblDiscAllocated As Double
        Dim dblRemainingAmount As Double
        Dim dblRemainingDiscount As Double
        Dim objRemittance As New cRemittance(m_ConnectionString)

        dblRemainingAmount = m_dblRemaining
        dblRemainingDiscount = m_dblDiscountRemaining

        If grdReceipts.Rows.Count > 0 Then

            Do

                ' Setting ActiveRow both moves the grid selection and yields the row's ListIndex,
                ' which maps the display position back to the lists.
                grdReceipts.ActiveRow = grdReceipts.Rows(iCount)

                'Get the appropriate invoice and receipt object.
                objInvoice = m_InvoiceList(grdReceipts.ActiveRow.ListIndex)
                objReceipt = m_cReceiptList(grdReceipts.ActiveRow.ListIndex)


                If objReceipt.BaseValue = 0 Then

                    If objInvoice.BaseInvoiceTotal - objInvoice.BasePaid > 0 Then

                        'Replace the paid amount for the receipt with the discount for that particular invoice so allocated checks work out.
                        If dblRemainingDiscount > objInvoice.BaseInvoiceTotal - objInvoice.BasePaid Then
                            objReceipt.BaseDiscount = objInvoice.BaseInvoiceTotal - objInvoice.BasePaid
                        Else
                            objReceipt.BaseDiscount = dblRemainingDiscount
                        End If

                        'Modify the appropriate values.
                        objInvoice.BasePaid = objInvoice.BasePaid + objReceipt.BaseDiscount

                        If dblRemainingAmount > objInvoice.BaseInvoiceTotal - objInvoice.BasePaid Then
                            objReceipt.BaseValue = objInvoice.BaseInvoiceTotal - objInvoice.BasePaid
                        Else
                            objReceipt.BaseValue = dblRemainingAmount
                        End If

                        ' For an unallocated-cash item, the entry lowers its paid amount instead
                        ' of raising it.
                        If objInvoice.Status = InvoiceStatus.INV_UNALLOCATED Then
                            objInvoice.BasePaid = objInvoice.BasePaid - objReceipt.BaseValue
                        Else
                            objInvoice.BasePaid = objInvoice.BasePaid + objReceipt.BaseValue
                        End If

                        ' Rounding to two places keeps the stop test exact; without it, binary
                        ' leftovers such as 0.0000001 would keep the loop running to the last row.
                        dblRemainingAmount = Math.Round(dblRemainingAmount - objReceipt.BaseValue, 2)
                        dblRemainingDiscount = Math.Round(dblRemainingDiscount - objReceipt.BaseDiscount, 2)

                        dblRemainingAllocated = dblRemainingAllocated + objReceipt.BaseValue

                        'Allocated for Discount
                        dblDiscAllocated = dblDiscAllocated + objReceipt.BaseDiscount

                        If objReceipt.GetType Is objRemittance.GetType Then
                            objReceipt.Outstanding = objInvoice.BaseInvoiceTotal
                            objReceipt.PaidToDate = objInvoice.BasePaid - (objReceipt.BaseValue + objReceipt.BaseDiscount)
                            objReceipt.Remaining = objInvoice.BaseInvoiceTotal - objReceipt.PaidToDate
                        End If

                    End If

                End If

                'Reset the appropriate objects in the collection.
                m_InvoiceList(grdReceipts.ActiveRow.ListIndex) = objInvoice
                m_cReceiptList(grdReceipts.ActiveRow.ListIndex) = objReceipt

                iCount += 1

                'Break if we are either out of money or all invoices have been allocated to.
            Loop Until dblRemainingAmount + dblRemainingDiscount = 0.0 Or iCount = grdReceipts.Rows.Count

            'Disable Amount and Discount textboxes
            txtAmount.Enabled = False
            txtDiscount.Enabled = False

        End If


        'Set the internal variables.
        m_dblRemaining = dblRemainingAmount
        m_dblAllocated = dblRemainingAllocated
        m_dblDiscountAllocated = dblDiscAllocated

        'Set the appropriate text boxes.
        txtRemaining.Text = CStr(dblRemainingAmount.ToString("N"))
        txtAllocated.Text = CStr(dblRemainingAllocated.ToString("N"))

        ' These lines replace the two just above, so the boxes show combined cash and discount,
        ' the same way CalculateAllocatedRemaining shows them.
        txtRemaining.Text = CStr((dblRemainingAmount + dblRemainingDiscount).ToString("N"))
        txtAllocated.Text = CStr((dblRemainingAllocated + dblDiscAllocated).ToString("N"))

    End Sub

    ''' <summary>
    ''' Filters keystrokes in the This Entry and Discount cells: in DB Review mode every key is
    ''' blocked with a message, otherwise the shared numeric validator decides which characters to
    ''' drop.
    ''' </summary>
    Private Sub grdReceipts_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles grdReceipts.KeyPress

        Dim Functions As BRAROZO.SME.Functions.Functions

        'Check that the paramters are satisfied then validate if the appropriate column is being altered.
        If Not grdReceipts.ActiveCell Is Nothing Then
            If grdReceipts.ActiveCell.Column.Key.Trim.ToUpper = KEY_ThisEntry Or grdReceipts.ActiveCell.Column.Key.Trim.ToUpper = KEY_Discount Then
                If AppEngine.CurrentCompany.CurrentMode = EditingMode.DBReview Then
                    MsgBox("You cannot allocate money against invoices when using a review copy.", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "Payments & Receipts")
                    e.Handled = True
                Else
                    Functions = New BRAROZO.SME.Functions.Functions
                    e.Handled = Functions.ValidateNumericInputChar(e.KeyChar, True)
                End If
            End If
        End If

    End Sub


    ''' <summary>
    ''' Keyboard shortcuts in the grid. Enter on This Entry fills the cell with the smaller of the
    ''' row's Remaining and the form's remaining cash, unless the invoice is held; for example, row
    ''' 35 with 50 remaining gives 35, and with 20 remaining gives 20. Tab on an empty cell writes
    ''' 0.00. On the last row, Tab, Enter or Backspace steps back a row and leaves edit mode so the
    ''' edit is committed. F3 holds the invoice, saves it and reloads.
    ''' </summary>
    Private Sub grdReceipts_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles grdReceipts.KeyDown

        Dim bExitEditFlag As Boolean

        If e.KeyCode = System.Windows.Forms.Keys.Delete Or e.KeyCode = System.Windows.Forms.Keys.Back Then

            If Not grdReceipts.ActiveCell Is Nothing Then
                If grdReceipts.ActiveCell.Text = "" Then
                End If
            End If

        Else

            If Not grdReceipts.ActiveCell Is Nothing Then
                If grdReceipts.ActiveCell.Column.Key = KEY_ThisEntry Then
                    If e.KeyCode = Keys.Enter Then

                        If grdReceipts.ActiveRow.Cells(KEY_Status).Value = InvoiceStatus.INV_HELD Then

                            MessageBox.Show("This item is held!" & vbCrLf & vbCrLf & "You must release the item first before allocating/deallocating cash to the item.", "Item Held", MessageBoxButtons.OK, MessageBoxIcon.Warning)

                        Else

                            ' Row Remaining already excludes this row's current entry, so the fill
                            ' never exceeds what is left on the invoice.
                            If grdReceipts.ActiveRow.Cells(KEY_Remaining).Value <= m_dblRemaining Then
                                grdReceipts.ActiveRow.Cells(KEY_ThisEntry).Value = grdReceipts.ActiveRow.Cells(KEY_Remaining).Value
                            Else
                                grdReceipts.ActiveRow.Cells(KEY_ThisEntry).Value = m_dblRemaining
                            End If
                            bExitEditFlag = True

                        End If

                        grdReceipts.Rows.Refresh(RefreshRow.RefreshDisplay)

                    End If

                End If
            End If


            If Not grdReceipts.ActiveCell Is Nothing Then
                If e.KeyCode = Keys.Tab Or e.KeyCode = Keys.Enter Or e.KeyCode = System.Windows.Forms.Keys.Back Then
                    If e.KeyCode = Keys.Tab And grdReceipts.ActiveCell.Text = "" Then
                        grdReceipts.ActiveCell.SelText = "0.00"
                    End If
                    'Check if we really want to exit, if last line we don't want to.
                    If sender.ActiveRow.ListIndex = sender.Rows.Count - 1 Then

                        grdReceipts.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.PrevRow)
                        grdReceipts.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode)

                    End If

                ElseIf e.KeyCode = Keys.F3 Then
                    'F3 key has been pressed - hold the item.
                    Dim cInvoice As Object
                    cInvoice = m_InvoiceList(grdReceipts.ActiveRow.ListIndex)
                    cInvoice.HoldInvoice()
                    cInvoice.Save()
                    grdReceipts.Rows.Refresh(RefreshRow.ReloadData)

                End If
            End If

            'Workaround until a better way can be found to over-ride the global toolbar functions.
            If Not grdReceipts.ActiveCell Is Nothing Then

                If grdReceipts.ActiveCell.Column.Key = KEY_ThisEntry Then
                    If e.KeyCode = Keys.Enter And bExitEditFlag = True Then

                        ' After an Enter fill, the cursor moves to the next row, or the next cell
                        ' on the last row, which commits the value, and AfterCellUpdate is
                        ' switched back on for the next edit.
                        If grdReceipts.ActiveRow.HasNextSibling() = True Then

                            grdReceipts.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.NextRow)
                            grdReceipts.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode)

                        Else

                            grdReceipts.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.NextCell)

                        End If

                        'Enable eventing
                        grdReceipts.EventManager.SetEnabled(Infragistics.Win.UltraWinGrid.GridEventIds.AfterCellUpdate, True)

                    End If
                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' Undoes the suspension set in grdReceipts_AfterCellUpdate once the user starts editing a cell
    ''' again, so the next committed value is validated.
    ''' </summary>
    Private Sub grdReceipts_CellChange(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs) Handles grdReceipts.CellChange

        'Re-enable after-update eventing now the cell is being edited again
        grdReceipts.EventManager.SetEnabled(Infragistics.Win.UltraWinGrid.GridEventIds.AfterCellUpdate, True)

    End Sub

    ''' <summary>
    ''' Setting Cancel keeps focus in the date control until ValidateDateField passes.
    ''' </summary>
    Private Sub dteTransDate_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        ' Validate date only 
        e.Cancel = Not ValidateDateField()
    End Sub

    ''' <summary>
    ''' Offers to save when a form closes, unless m_DoNotSave is set or this control is not the
    ''' active control of its form. Yes runs the save checks and posts, and an invalid date cancels
    ''' the close; Cancel keeps the form open; No closes without posting. Every instance receives
    ''' this shared event, so each resets its m_DoNotSave on any close.
    ''' </summary>
    Private Sub FormClosing(ByVal sender As Object, ByVal e As CancelEventArgs)

        Dim iResult As Microsoft.VisualBasic.MsgBoxResult

        Dim bGoodToPost As Boolean
        Dim bGoodToContinue As Boolean

        If Not m_DoNotSave Then
            If Not Me.ParentForm Is Nothing Then

                If Not Me.ParentForm.ActiveControl Is Nothing Then
                    If Me.ParentForm.ActiveControl Is Me Then
                        iResult = MsgBox("Do you wish to save data?", MsgBoxStyle.Question Or MsgBoxStyle.YesNoCancel, "Save data")
                        If iResult = MsgBoxResult.Yes Then

                            grdReceipts.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.CommitRow)
                            'Check date field first
                            If ValidateDateField() Then
                                'Check if all the discount has been allocated.
                                bGoodToContinue = ValidateDiscount()
                                If bGoodToContinue Then
                                    'Check if any unallocated cash exists.
                                    bGoodToContinue = CheckForUnallocatedCash()
                                End If
                                If bGoodToContinue Then
                                    'Post the start of the receipt.
                                    bGoodToPost = PostReceipt()
                                End If
                            Else
                                e.Cancel = True
                            End If

                        ElseIf iResult = MsgBoxResult.Cancel Then
                            e.Cancel = True
                        End If

                    End If
                End If
            End If

        End If

        m_DoNotSave = False

    End Sub

    ''' <summary>
    ''' On the first focus after entering the grid, activates the first row and cycles edit mode so
    ''' the cursor lands on an editable cell. Leaving the grid clears the flag, so this happens each
    ''' time the grid is entered again.
    ''' </summary>
    Private Sub grdReceipts_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdReceipts.GotFocus

        'Set the grid object to the first instance available
        'and allow the editing mode.

        If Not m_gridGotFocus Then

            grdReceipts.ActiveRow = grdReceipts.GetRow(Infragistics.Win.UltraWinGrid.ChildRow.First)
            grdReceipts.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode)
            grdReceipts.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode)
            grdReceipts.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.NextCell)

            m_gridGotFocus = True

        End If

    End Sub

    Private Sub grdReceipts_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdReceipts.Leave
        m_gridGotFocus = False
    End Sub

    ''' <summary>
    ''' Nothing keeps the previous code. Any other object must be a cVATCode, or CType throws.
    ''' </summary>
    Protected Sub VATCodeSelected(ByVal VATCode As Object)
        If Not VATCode Is Nothing Then
            VATCodeForUnallocated = CType(VATCode, SME.Codes.cVATCode)
        End If

    End Sub

    ''' <summary>
    ''' Clicking into an empty This Entry cell writes 0.00 so the cell always holds a number for the
    ''' later conversions.
    ''' </summary>
    Private Sub grdReceipts_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles grdReceipts.MouseDown
        If Not grdReceipts.ActiveCell Is Nothing Then
            If grdReceipts.ActiveCell.Column.Key = KEY_ThisEntry Then
                If grdReceipts.ActiveCell.Text = "" Then
                    grdReceipts.ActiveCell.SelText = "0.00"
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' The base call raises Load, so ReceiptsAndPayments_Load has bound the grid before the shared
    ''' grid style is applied.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)
        VisualStyles.Colors.SetGridStyle(grdReceipts)
    End Sub

    ' Need to check which column in error
    Private Sub grdReceipts_Error(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.ErrorEventArgs) Handles grdReceipts.Error

        ' Shows a friendly message for bad input in This Entry or Discount and leaves other
        ' columns with the grid's default text. The flag alternates, so an error directly after a
        ' reported one is cancelled silently and the next one is reported again.
        If Not bErrorReported Then
            If e.DataErrorInfo.Cell.Column.Key = KEY_ThisEntry Then
                e.ErrorText = "Invalid Value. Please Re-enter."

            ElseIf e.DataErrorInfo.Cell.Column.Key = KEY_Discount Then
                e.ErrorText = "Invalid Value. Please Re-enter."
            End If
            ' Report only once
            bErrorReported = True
        Else
            ' Cancel so the error does not pop up again
            e.Cancel = True
            bErrorReported = False
        End If
    End Sub

End Class
