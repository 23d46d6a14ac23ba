' Part of the ManualInvoice control that checks amounts typed into the invoice grid and applies
' the EC rules to the invoice. It shows or hides the purchase-service checkbox and the indicator
' code column, and writes indicator codes, VAT codes and posting ledgers onto the invoice lines.
' OnLoad and the contact-selected handler both end in ConfigureFormForEC, which decides what the
' form shows from the ledger, the account's EEC code, the cash accounting setting and
' OpeningBalance. ConfigureFormForEC and the checkbox handler both reach
' SetECPurchaseOfServiceFlag, which keeps m_Invoice's lines and grdInvoice's rows in step,
' treating row i as line i. The defaults written by ConfigureFormForEC only apply while
' m_Invoice.InvoiceID is 0.
Option Explicit On

Imports BRAROZO.SME.Common.BusinessLogic
Imports BRAROZO.SME
Imports BRAROZO.SME.Invoice
Imports BRAROZO.SME.UI.Win
Imports BRAROZO.SME.Codes
Imports System.Text

Partial Public Class ManualInvoice
    Inherits System.Windows.Forms.UserControl


#Region " Key Constants "
#End Region

#Region " Class Member Data "

#End Region

#Region " Form Control Declarations "
#End Region

#Region " Private Functions "

    ''' <summary>
    ''' Selects the invoice type combo row by fixed position from the invoice subtype, so the
    ''' combo's row order must match these indexes. For example, inv_TaxPaid picks row 0 and
    ''' inv_ClientPayments picks row 1. A subtype not listed here leaves the current selection as it
    ''' is.
    ''' </summary>
    Private Sub SetInvoiceTypeCombo()

        Select Case m_Invoice.SubType
            Case InvoiceSubType.inv_FullDepositsAndFees
                Me.InvoiceTypeCombo.cmbInvType.SelectedRow = Me.InvoiceTypeCombo.cmbInvType.Rows(2)
            Case InvoiceSubType.inv_DepositsAmount
                Me.InvoiceTypeCombo.cmbInvType.SelectedRow = Me.InvoiceTypeCombo.cmbInvType.Rows(3)
            Case InvoiceSubType.inv_TaxPaid
                Me.InvoiceTypeCombo.cmbInvType.SelectedRow = Me.InvoiceTypeCombo.cmbInvType.Rows(0)
            Case InvoiceSubType.inv_MiscellaneousFees
                Me.InvoiceTypeCombo.cmbInvType.SelectedRow = Me.InvoiceTypeCombo.cmbInvType.Rows(4)
            Case InvoiceSubType.inv_ClientPayments
                Me.InvoiceTypeCombo.cmbInvType.SelectedRow = Me.InvoiceTypeCombo.cmbInvType.Rows(1)
        End Select

    End Sub

    ''' <summary>
    ''' Handles values the grid could not accept. For the four amount columns it either explains the
    ''' problem or repairs the value itself. Every other column restores the old value and lets the
    ''' grid show its own error.
    ''' </summary>
    Private Sub grdInvoice_CellDataError(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CellDataErrorEventArgs) Handles grdInvoice.CellDataError

        ''Cancel event from appearing.
        e.RaiseErrorEvent = False

        ' The key is upper-cased before comparing, so a column keyed "Net" or "net" still matches
        ' the literal "NET".
        If grdInvoice.ActiveCell.Column.Key.ToUpper = KEY_BASENET OrElse _
            grdInvoice.ActiveCell.Column.Key.ToUpper = KEY_BASEVAT OrElse _
            grdInvoice.ActiveCell.Column.Key.ToUpper = "NET" OrElse _
            grdInvoice.ActiveCell.Column.Key.ToUpper = "VAT" Then

            ' A non-numeric entry only gets a message here. RaiseErrorEvent stays False, so the
            ' grid shows no error of its own.
            If Not IsNumeric(grdInvoice.ActiveCell.Text) Then
                MsgBox("You have entered an invalid value. Please try again.", MsgBoxStyle.Information, "Invalid Value")

            ElseIf (CDbl(grdInvoice.ActiveCell.Text) <= INV_MINVALUE) Or (CDbl(grdInvoice.ActiveCell.Text) >= INV_MAXVALUE) Then

                ' The range is exclusive at both ends: a value equal to INV_MINVALUE or
                ' INV_MAXVALUE is rejected along with anything outside it.
                Dim sMessage As New StringBuilder
                sMessage.Append("Please enter a value between ")
                sMessage.Append(INV_MINVALUE.ToString)
                sMessage.Append(" and ")
                sMessage.Append(INV_MAXVALUE.ToString)
                sMessage.Append(".")

                MsgBox(sMessage.ToString, MsgBoxStyle.Information, "Invalid Value")

            Else

                ' Math.Round with no digits gives a whole number and rounds halves to even. For
                ' example, "2.5" is stored as 2, "3.5" as 4 and "7.4" as 7.
                grdInvoice.ActiveCell.Value = Math.Round(CDbl(grdInvoice.ActiveCell.Text))
                ' Entering and then leaving edit mode straight after the write leaves the cell out
                ' of edit mode, holding the rounded value.
                grdInvoice.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode)
                grdInvoice.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode)
            End If

        Else
            ' Only non-amount columns reach this branch. They go back to their previous value and
            ' let the grid raise its normal error.
            e.RestoreOriginalValue = True
            e.RaiseErrorEvent = True
        End If

    End Sub

    ''' <summary>
    ''' When the user moves into a nominal-code or VAT-code cell that already has text, the matching
    ''' suppress flag is raised. This lets the code's selected events tell plain activation of a
    ''' filled cell apart from a new pick.
    ''' </summary>
    Private Sub grdInvoice_BeforeCellActivate(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CancelableCellEventArgs) Handles grdInvoice.BeforeCellActivate
        ' Blank or whitespace-only cells do not raise a flag, and an existing flag is never
        ' lowered here.
        If e.Cell.Column.Key = Me.KEY_NOMCODE And e.Cell.Text.Trim.Length > 0 Then
            m_DisableNomCodeSelectedEvent = True

        ElseIf e.Cell.Column.Key = Me.KEY_VATCODE And e.Cell.Text.Trim.Length > 0 Then

            m_DisableVATCodeSelectedEvent = True

        End If
    End Sub

#End Region

#Region " Private Subs "

    ''' <summary>
    ''' Styles the grid, wires the contact handler and applies the EC layout before the checkbox is
    ''' synced to the stored purchase flag.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)
        BRAROZO.SME.UI.Win.ExtendedControlsVB.VisualStyles.Colors.SetGridStyle(Me.grdInvoice)
        ' Removing the handler before adding it keeps exactly one subscription if OnLoad runs more
        ' than once. RemoveHandler does nothing when the handler is not attached.
        RemoveHandler ContactAccounts1.ContactSelected, AddressOf ContactAccounts1_OnContactSelected
        AddHandler ContactAccounts1.ContactSelected, AddressOf ContactAccounts1_OnContactSelected

        'EC
        ConfigureFormForEC()
        ' The checkbox is set after ConfigureFormForEC has run. If the new value differs,
        ' CheckedChanged fires and SetECPurchaseOfServiceFlag rewrites every line to match. The
        ' DirectCast throws if a purchase-ledger invoice is not a cPurchaseInvoice.
        If InvoiceLedger = eInvoiceLedger.invoicePurchase Then
            Dim purInv As cPurchaseInvoice = DirectCast(m_Invoice, cPurchaseInvoice)
            chkIsPurchaseService.Checked = purInv.IsECService
        End If

        'EC
    End Sub

#End Region

#Region " Events "

    ''' <summary>
    ''' Choosing a new contact discards the current invoice content and starts afresh. There is one
    ''' default line, zero totals, the picker date, and EC settings worked out for the new account.
    ''' </summary>
    Public Sub ContactAccounts1_OnContactSelected()

        ' Clearing the lines and setting InvoiceID to 0 makes the invoice count as new. Because of
        ' this, ConfigureFormForEC writes its default indicator codes onto the freshly added line.
        m_Invoice.Lines.Clear()
        m_Invoice.InvoiceID = 0
        AddDefaultInvoiceLine()

        '''''Refresh the grid appropriately.
        grdInvoice.Rows.Refresh(Infragistics.Win.UltraWinGrid.RefreshRow.ReloadData)
        ' The data is reloaded first so that InitializeRow runs against the rebuilt rows, and then
        ' the control repaints.
        grdInvoice.Rows.Refresh(Infragistics.Win.UltraWinGrid.RefreshRow.FireInitializeRow)
        grdInvoice.Refresh()

        ' The three totals are reset by hand because the lines were cleared directly rather than
        ' through edits.
        Me.txtNetTotal.Text = Format(0, INV_VALUE_FORMAT)
        Me.txtVATTotal.Text = Format(0, INV_VALUE_FORMAT)
        Me.txtInvTotal.Text = Format(0, INV_VALUE_FORMAT)
        ' The reset is marked as unchanged, so it does not count as a user edit.
        m_bChangesMade = False
        ' The invoice date is copied from the picker because the contact change gives a new
        ' invoice that would not otherwise hold it.
        m_Invoice.TransDate = dtpInvDate.Value

        'EC
        ConfigureFormForEC()
        'EC
    End Sub

#End Region


#Region " Common Functions"

    'EC
    Private Sub ConfigureFormForEC()

        Dim idxRow As Integer = 0
        Dim idxAccounts As Integer = 0
        Dim bIsECPurchase As Boolean = False
        Dim bIsECSale As Boolean = False

        ' An account is EC when its EEC code is not "GB", "XX" or blank, and a missing account is
        ' never EC. Only purchase-ledger invoices can be EC purchases.
        bIsECPurchase = (InvoiceLedger = eInvoiceLedger.invoicePurchase) And IsECAccount(m_Account)
        If bIsECPurchase Then
            ' Example: for an EC purchase account with OpeningBalance True and cash accounting
            ' off, the service option is cleared and hidden. If cash accounting is on, or
            ' OpeningBalance is False, the checkbox stays visible.
            If Invoicing.g_AppIFin.CashAccounting = False And OpeningBalance Then

                ' If the checkbox was ticked, this raises CheckedChanged, which calls
                ' SetECPurchaseOfServiceFlag(False, False) itself. The explicit call below then
                ' runs the same rewrite again, but only for a new invoice.
                Me.chkIsPurchaseService.Checked = False
                If CBool(m_Invoice.InvoiceID = 0) Then SetECPurchaseOfServiceFlag(False, False)
                Me.chkIsPurchaseService.Visible = False
            Else
                Me.chkIsPurchaseService.Visible = True
            End If
        Else
            ' For a non-EC account the service option is always unticked. On the purchase ledger
            ' it is also hidden, and a new invoice has its lines reset to the non-service
            ' defaults.
            Me.chkIsPurchaseService.Checked = False
            If InvoiceLedger = eInvoiceLedger.invoicePurchase Then
                If CBool(m_Invoice.InvoiceID = 0) Then SetECPurchaseOfServiceFlag(False, False)
                Me.chkIsPurchaseService.Visible = False
            End If
        End If

        ' The indicator column is shown only for an EC sale. Even then it stays hidden when cash
        ' accounting is off and OpeningBalance is True.
        bIsECSale = (InvoiceLedger = eInvoiceLedger.invoiceSales) And IsECAccount(m_Account)
        If bIsECSale = True Then
            If Invoicing.g_AppIFin.CashAccounting = False And OpeningBalance Then
                SetVisibilityOfIndCodeColumn(False)
            Else
                SetVisibilityOfIndCodeColumn(True)
            End If
        Else
            SetVisibilityOfIndCodeColumn(False)
        End If

        ' Default indicator codes are written only to new invoices (InvoiceID 0), so an existing
        ' invoice keeps the codes already on its lines. A missing m_Invoice is reported by
        ' throwing rather than ignored.
        If InvoiceLedger = eInvoiceLedger.invoiceSales And bIsECSale = False Then
            If m_Invoice IsNot Nothing Then
                If CBool(m_Invoice.InvoiceID = 0) Then SetValueOfIndCodeColumn(IndicatorCodeEnum.NOTDEFINED)
            Else
                Throw New ApplicationException("m_Invoice was null")
            End If
        ElseIf InvoiceLedger = eInvoiceLedger.invoiceSales And bIsECSale = True Then
            If m_Invoice IsNot Nothing Then
                ' EC sales start with every line marked ecsGOODS. Every other sales or purchase
                ' case below starts with NOTDEFINED.
                If CBool(m_Invoice.InvoiceID = 0) Then SetValueOfIndCodeColumn(IndicatorCodeEnum.ecsGOODS)
            Else
                Throw New ApplicationException("m_Invoice was null")
            End If
        End If

        If InvoiceLedger = eInvoiceLedger.invoicePurchase And bIsECPurchase = False Then
            If m_Invoice IsNot Nothing Then
                If CBool(m_Invoice.InvoiceID = 0) Then SetValueOfIndCodeColumn(IndicatorCodeEnum.NOTDEFINED)
            Else
                Throw New ApplicationException("m_Invoice was null")
            End If
        ElseIf InvoiceLedger = eInvoiceLedger.invoicePurchase And bIsECPurchase = True Then
            If m_Invoice IsNot Nothing Then
                If CBool(m_Invoice.InvoiceID = 0) Then SetValueOfIndCodeColumn(IndicatorCodeEnum.NOTDEFINED)
            Else
                Throw New ApplicationException("m_Invoice was null")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Rewrites every purchase line for the EC service rule, then sets IsECService from
    ''' purInv.ECPurchaseFlagIsValid rather than from value. When value is False and leaveLinesIfCleared is True,
    ''' no line is touched and only the validation runs. Throws for any ledger other than purchase,
    ''' and after clearing IsECService when the validation is Invalid or Unassigned.
    ''' </summary>
    Private Sub SetECPurchaseOfServiceFlag(ByVal value As Boolean, ByVal leaveLinesIfCleared As Boolean)
        If InvoiceLedger = eInvoiceLedger.invoicePurchase Then

            Dim vatNone As cVATCode = Invoicing.g_AppIFin.GetVatCode(cVATCode.enumVATCode.OUTSCOPE)
            Dim vatGBS As cVATCode = Invoicing.g_AppIFin.GetVatCode(8)
            Dim vat1 As cVATCode = Invoicing.g_AppIFin.GetVatCode(1)
            Dim purInv As cPurchaseInvoice = DirectCast(m_Invoice, cPurchaseInvoice)
            Dim count As Integer = purInv.Lines.Count
            If Not count = 0 Then
                For i As Integer = 0 To count - 1
                    Dim purline As cTransactionLine = DirectCast(purInv.Lines(i), cTransactionLine)
                    ' Ticking forces each line into the service posting: indicator
                    ' PURCHASESERVICE, posting ledger invECService, VAT code 1 with its rate, and
                    ' base VAT 0.
                    If value Then

                        purline.IndicatorCode = IndicatorCodeEnum.PURCHASESERVICE
                        purline.PostingLedger = VatLedger.invECService
                        'we need to set the vat code as well for the service VAT posting type
                        purline.VATCode = vat1
                        purline.VATRate = vat1.Rate
                        purline.BaseVat = 0.0
                        ' The row check uses And, so both sides are always evaluated. This is
                        ' harmless because neither side can throw.
                        If Not (grdInvoice.Rows.Count = 0) And i <= grdInvoice.Rows.Count - 1 Then
                            ' The cell gets the same code 1 that was fetched into vat1, keeping
                            ' the grid and the line in agreement.
                            grdInvoice.Rows(i).Cells(KEY_VATCODE).Value = 1
                            '''''Refresh the code for base Vat Column
                            grdInvoice.Rows(i).Cells(KEY_BASEVAT).Value = 0
                            ' CellActivation is set on the column, not the cell, so these lines
                            ' lock the VAT code and base VAT columns for every row. The last line
                            ' processed decides the final state.
                            grdInvoice.DisplayLayout.Bands(0).Columns(KEY_VATCODE).CellActivation = Infragistics.Win.UltraWinGrid.Activation.Disabled
                            grdInvoice.DisplayLayout.Bands(0).Columns(KEY_BASEVAT).CellActivation = Infragistics.Win.UltraWinGrid.Activation.Disabled
                        End If
                    Else
                        ' With leaveLinesIfCleared True, unticking leaves the lines as they are.
                        If leaveLinesIfCleared = False Then
                            'EC
                            If CBool(m_Account.EECCode.Code = "GB" Or _
                                m_Account.EECCode.Code = "XX" Or _
                                m_Account.EECCode.Code = "") Then


                                ' For a non-EC account, the line's VAT code returns to the account
                                ' default before the indicator is cleared. The grid row then shows
                                ' that code and the recalculated base VAT.
                                Call SetDefaultVatCode(purline)

                                'EC
                                'if its still Cash Accounting then we'll 
                                'make the VAT code for it the default VAT code for that passed account
                                If Invoicing.g_AppIFin.CashAccounting = True And OpeningBalance Then
                                    ' When cash accounting is on and OpeningBalance is True, the
                                    ' VAT columns become editable again.
                                    purline.IndicatorCode = IndicatorCodeEnum.NOTDEFINED
                                    purline.PostingLedger = VatLedger.invPrinciple
                                    If Not (grdInvoice.Rows.Count = 0) And i <= grdInvoice.Rows.Count - 1 Then
                                        grdInvoice.Rows(i).Cells(KEY_VATCODE).Value = purline.VATCode.Code
                                        '''''Refresh the code for base Vat Column
                                        grdInvoice.Rows(i).Cells(KEY_BASEVAT).Value = purline.BaseVat
                                        grdInvoice.DisplayLayout.Bands(0).Columns(KEY_VATCODE).CellActivation = Infragistics.Win.UltraWinGrid.Activation.AllowEdit
                                        grdInvoice.DisplayLayout.Bands(0).Columns(KEY_BASEVAT).CellActivation = Infragistics.Win.UltraWinGrid.Activation.AllowEdit
                                    End If
                                ElseIf Invoicing.g_AppIFin.CashAccounting = False And OpeningBalance = True Then
                                    ' When cash accounting is off and OpeningBalance is True, the
                                    ' columns stay locked even though the service posting has been
                                    ' removed.
                                    purline.IndicatorCode = IndicatorCodeEnum.NOTDEFINED
                                    purline.PostingLedger = VatLedger.invPrinciple
                                    If Not (grdInvoice.Rows.Count = 0) And i <= grdInvoice.Rows.Count - 1 Then
                                        grdInvoice.Rows(i).Cells(KEY_VATCODE).Value = purline.VATCode.Code
                                        '''''Refresh the code for base Vat Column
                                        grdInvoice.Rows(i).Cells(KEY_BASEVAT).Value = purline.BaseVat
                                        '''''Freeze Vat Code Column
                                        grdInvoice.DisplayLayout.Bands(0).Columns(KEY_VATCODE).CellActivation = Infragistics.Win.UltraWinGrid.Activation.Disabled
                                        grdInvoice.DisplayLayout.Bands(0).Columns(KEY_BASEVAT).CellActivation = Infragistics.Win.UltraWinGrid.Activation.Disabled
                                    End If

                                Else
                                    ' Every other case, including OpeningBalance False, makes both
                                    ' columns editable.
                                    purline.IndicatorCode = IndicatorCodeEnum.NOTDEFINED
                                    purline.PostingLedger = VatLedger.invPrinciple
                                    If Not (grdInvoice.Rows.Count = 0) And i <= grdInvoice.Rows.Count - 1 Then
                                        grdInvoice.Rows(i).Cells(KEY_VATCODE).Value = purline.VATCode.Code
                                        '''''Refresh the code for base Vat Column
                                        grdInvoice.Rows(i).Cells(KEY_BASEVAT).Value = purline.BaseVat
                                        'set the column from frozen to editable
                                        grdInvoice.DisplayLayout.Bands(0).Columns(KEY_VATCODE).CellActivation = Infragistics.Win.UltraWinGrid.Activation.AllowEdit
                                        grdInvoice.DisplayLayout.Bands(0).Columns(KEY_BASEVAT).CellActivation = Infragistics.Win.UltraWinGrid.Activation.AllowEdit
                                    End If

                                End If

                            Else
                                ' The EC-account branch gives the same three outcomes as the
                                ' non-EC branch above: default VAT code, NOTDEFINED, invPrinciple.
                                ' The columns are locked only for an opening balance without cash
                                ' accounting.
                                Call SetDefaultVatCode(purline)

                                If OpeningBalance And Invoicing.g_AppIFin.CashAccounting = True Then
                                    purline.IndicatorCode = IndicatorCodeEnum.NOTDEFINED
                                    purline.PostingLedger = VatLedger.invPrinciple
                                    If Not (grdInvoice.Rows.Count = 0) And i <= grdInvoice.Rows.Count - 1 Then
                                        grdInvoice.Rows(i).Cells(KEY_VATCODE).Value = purline.VATCode.Code
                                        '''''Refresh the code for base Vat Column
                                        grdInvoice.Rows(i).Cells(KEY_BASEVAT).Value = purline.BaseVat
                                        grdInvoice.DisplayLayout.Bands(0).Columns(KEY_VATCODE).CellActivation = Infragistics.Win.UltraWinGrid.Activation.AllowEdit
                                        grdInvoice.DisplayLayout.Bands(0).Columns(KEY_BASEVAT).CellActivation = Infragistics.Win.UltraWinGrid.Activation.AllowEdit
                                    End If
                                ElseIf OpeningBalance And Not Invoicing.g_AppIFin.CashAccounting Then
                                    purline.IndicatorCode = IndicatorCodeEnum.NOTDEFINED
                                    purline.PostingLedger = VatLedger.invPrinciple
                                    If Not (grdInvoice.Rows.Count = 0) And i <= grdInvoice.Rows.Count - 1 Then
                                        grdInvoice.Rows(i).Cells(KEY_VATCODE).Value = purline.VATCode.Code
                                        '''''Refresh the code for base Vat Column
                                        grdInvoice.Rows(i).Cells(KEY_BASEVAT).Value = purline.BaseVat
                                        '''''Freeze Vat Code Column
                                        grdInvoice.DisplayLayout.Bands(0).Columns(KEY_VATCODE).CellActivation = Infragistics.Win.UltraWinGrid.Activation.Disabled
                                        grdInvoice.DisplayLayout.Bands(0).Columns(KEY_BASEVAT).CellActivation = Infragistics.Win.UltraWinGrid.Activation.Disabled
                                    End If
                                ElseIf Not OpeningBalance And (Invoicing.g_AppIFin.CashAccounting Or Not Invoicing.g_AppIFin.CashAccounting) Then
                                    ' The Or test is true for either cash accounting setting, so
                                    ' this branch covers every case where OpeningBalance is False.
                                    purline.IndicatorCode = IndicatorCodeEnum.NOTDEFINED
                                    purline.PostingLedger = VatLedger.invPrinciple
                                    If Not (grdInvoice.Rows.Count = 0) And i <= grdInvoice.Rows.Count - 1 Then
                                        grdInvoice.Rows(i).Cells(KEY_VATCODE).Value = purline.VATCode.Code
                                        '''''Refresh the code for base Vat Column
                                        grdInvoice.Rows(i).Cells(KEY_BASEVAT).Value = purline.BaseVat
                                        'set the column from frozen to editable
                                        grdInvoice.DisplayLayout.Bands(0).Columns(KEY_VATCODE).CellActivation = Infragistics.Win.UltraWinGrid.Activation.AllowEdit
                                        grdInvoice.DisplayLayout.Bands(0).Columns(KEY_BASEVAT).CellActivation = Infragistics.Win.UltraWinGrid.Activation.AllowEdit
                                    End If
                                End If

                            End If
                            'EC
                        End If
                    End If

                Next
            End If
            ' This runs even when there are no lines, so an empty purchase invoice still has
            ' IsECService recomputed and may still throw.
            Select Case purInv.ECPurchaseFlagIsValid
                Case ECPurchaseValidationResult.GoodsFlagSet
                    purInv.IsECService = False
                Case ECPurchaseValidationResult.Invalid
                    purInv.IsECService = False
                    Throw New ApplicationException("ECPurchaseValidationResult.Invalid")
                Case ECPurchaseValidationResult.ServiceFlagSet
                    purInv.IsECService = True
                Case ECPurchaseValidationResult.Unassigned
                    purInv.IsECService = False
                    Throw New ApplicationException("ECPurchaseValidationResult.Unassigned")
            End Select
        Else
            ' Sales invoices never reach the line loop; calling this on them always throws.
            Throw New ApplicationException("Tried to set EC Service flag on a non-purchase transaction")
        End If

    End Sub

    ''' <summary>
    ''' The checkbox drives the flag with leaveLinesIfCleared False, so lines are rewritten on both tick and
    ''' untick.
    ''' </summary>
    Private Sub chkIsPurchaseService_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkIsPurchaseService.CheckedChanged
        ' Also raised when code changes Checked, as in OnLoad and ConfigureFormForEC. Any
        ' exception from the flag logic propagates out of this handler.
        SetECPurchaseOfServiceFlag(chkIsPurchaseService.Checked, False)
    End Sub

    ''' <summary>
    ''' account is typed Object, so EECCode is resolved at run time. For example, a code of "FR"
    ''' gives True, while "GB", "XX" or a blank code gives False.
    ''' </summary>
    Private Function IsECAccount(ByRef account As Object) As Boolean
        If Not account Is Nothing Then
            Return CBool(account.EECCode.Code <> "GB" And _
                account.EECCode.Code <> "XX" And _
                account.EECCode.Code <> "")
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Every band-0 column whose upper-cased key equals KEY_DISPLAY_INDCODE is hidden or shown.
    ''' Passing True shows it; passing False hides it.
    ''' </summary>
    Private Function SetVisibilityOfIndCodeColumn(ByVal visible As Boolean)

        Dim grdCols As Integer = 0
        Dim i As Integer = 0
        Dim colname As String
        Dim oBand As Infragistics.Win.UltraWinGrid.UltraGridBand = grdInvoice.DisplayLayout.Bands(0)
        grdCols = oBand.Columns.Count

        For i = 0 To grdCols - 1
            colname = UCase(oBand.Columns(i).Key)

            If colname = Me.KEY_DISPLAY_INDCODE Then
                oBand.Columns(i).Hidden = Not visible
            End If

        Next

        oBand = Nothing

    End Function

    ''' <summary>
    ''' Writes the indicator to every invoice line and shows its display text in the indicator cell
    ''' of every grid row. For example, ecsGOODS marks all lines ecsGOODS and each row shows
    ''' "Goods".
    ''' </summary>
    Private Function SetValueOfIndCodeColumn(ByVal indicatorCode As IndicatorCodeEnum)

        Dim indStr As String = ""
        ' An enum value not listed here leaves indStr at its initial value. The lines still
        ' receive the code itself.
        Select Case indicatorCode
            Case IndicatorCodeEnum.PURCHASEGOODS
                indStr = "PurchaseGoods"
            Case IndicatorCodeEnum.PURCHASESERVICE
                indStr = "PurchaseService"
            Case IndicatorCodeEnum.ecsGOODS
                indStr = "Goods"
            Case IndicatorCodeEnum.ecsSERVICE
                indStr = "Service"
            Case IndicatorCodeEnum.ecsTRIANGULATION
                indStr = "Tri. Goods"
            Case IndicatorCodeEnum.NOTDEFINED
                indStr = "None"
        End Select

        Dim invLine As cTransactionLine
        For Each invLine In m_Invoice.Lines
            invLine.IndicatorCode = indicatorCode
        Next

        ' The cell key is matched exactly here, without upper-casing, unlike
        ' SetVisibilityOfIndCodeColumn.
        For Each Row As Infragistics.Win.UltraWinGrid.UltraGridRow In grdInvoice.Rows()
            For Each Cell As Infragistics.Win.UltraWinGrid.UltraGridCell In Row.Cells
                If Cell.Column.Key = Me.KEY_DISPLAY_INDCODE Then
                    Cell.Value = indStr
                End If
            Next
        Next

    End Function

#End Region

End Class
