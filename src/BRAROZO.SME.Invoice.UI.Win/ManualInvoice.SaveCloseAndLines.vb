' Saves, abandons and closes a manual sales or purchase invoice held in this control, and fills in
' defaults for new lines on its grid. Save and clear requests act only when the parent form is the
' active form of the window manager. The grid's active row is committed before SaveInvoice runs,
' so cell edits reach m_Invoice first. Each new line gets a nominal account, then a VAT code and
' an indicator code, chosen from the account's EEC code, the opening-balance mode, cash accounting
' and the ledger. Grid events copy nominal and VAT details into extra text columns and route each
' edited cell to a per-column update routine.
Imports BRAROZO.SME.UI.Win
Imports Infragistics.Win.UltraWinGrid
Imports BRAROZO.SME.Codes

Imports BRAROZO.SME.DefaultsType
Imports BRAROZO.SME.DefaultsSubType
Imports BRAROZO.SME.Codes.ControlType

Imports BRAROZO.SME.Codes.cNominalAccount.SystemAccountType

Imports BRAROZO.SME

Partial Public Class ManualInvoice
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Marks m_OriginalInvoice fully paid and settled and saves it, then flips its subtype, clears
    ''' its ID and posts it again in batch m_nBatchNo. The order matters: Save must run while the
    ''' original ID is still set, before the ID is zeroed.
    ''' </summary>
    Private Sub ReverseOutOriginalInvoice()
        ' Set the outstanding balance to 0
        m_OriginalInvoice.BasePaid = m_OriginalInvoice.BaseInvoiceTotal()

        ' Set the status of the invoice to settled, just to make sure (we don't want an pre-existing invoices
        ' with value outstanding).
        m_OriginalInvoice.Status = InvoiceStatus.INV_STATUS_SETTLED

        m_OriginalInvoice.Save()

        ' Reads the subtype before it is flipped below, so only an original that was a credit has
        ' its totals reversed.
        If m_OriginalInvoice.SubType = InvoiceSubType.INV_SUBTYPE_Credit Then
            ' Nullify the allocations
            ReverseInvoiceTotals(m_OriginalInvoice)
        End If

        ' Toggles the subtype: None becomes Credit and any other subtype becomes None, so an
        ' ordinary invoice is reposted as a credit and a credit as an ordinary invoice.
        If m_OriginalInvoice.SubType = InvoiceSubType.INV_SUBTYPE_None Then
            If Mode = eMode.Mode_Modify Then
                m_OriginalInvoice.Status = InvoiceStatus.INV_STATUS_SETTLED
            End If
            m_OriginalInvoice.SubType = InvoiceSubType.INV_SUBTYPE_Credit
        Else
            m_OriginalInvoice.SubType = InvoiceSubType.INV_SUBTYPE_None
        End If

        ' Detaches the object from the record saved above; elsewhere in this file an ID of 0 means
        ' the invoice has no saved record.
        m_OriginalInvoice.InvoiceID = 0

        ' For example, a total of 100 gives BasePaid 100 from the first step, which is reposted
        ' here as -100.
        m_OriginalInvoice.BasePaid = -1 * (m_OriginalInvoice.BasePaid)

        ' The cast follows the ledger, so m_OriginalInvoice must be a cSalesInvoice for sales or a
        ' cPurchaseInvoice otherwise, or CType throws.
        If InvoiceLedger = eInvoiceLedger.invoiceSales Then
            g_AppIFin.PostManualSalesInvoice(CType(m_OriginalInvoice, cSalesInvoice), m_nBatchNo, False)
        Else
            g_AppIFin.PostPurchaseInvoice(CType(m_OriginalInvoice, cPurchaseInvoice), m_nBatchNo, False)
        End If

    End Sub

    ''' <summary>
    ''' Creates the window manager on first use. The handler returns without doing anything when
    ''' there is no parent form, when another form is active, or when the invoice is not updatable.
    ''' </summary>
    Private Sub SaveAndCloseEventHandler()

        If m_oForms Is Nothing Then
            m_oForms = New BRAROZO.SME.Financials.Win.WinManager.finWindowsManager(Me.ParentForm)
        End If

        If Not Me.ParentForm Is Nothing Then
            If Not m_oForms.ActiveGenericForm Is Me.ParentForm Then
                Exit Sub
            End If
        Else
            Exit Sub
        End If

        If Not m_bIsInvoiceUpdatable Then
            Exit Sub
        End If

        ' Cleared first, so only an error raised while committing the row below stops the save.
        Me.m_bDataError = False

        Me.grdInvoice.PerformAction(UltraGridAction.CommitRow)

        If Not m_bDataError Then

            SaveInvoice()
            ' The form is closed only when SaveInvoice reports no error and the invoice has a
            ' nonzero ID. ChangesMade is cleared before Close, so the closing form sees no pending
            ' changes. The saved event fires after the close.
            If Not m_ErrorOccurred Then
                If m_Invoice.InvoiceID <> 0 Then

                    ChangesMade = False

                    Me.ParentForm.Close()

                    If InvoiceLedger = eInvoiceLedger.invoiceSales Then
                        Me.m_Events.FireNewSalesInvoiceSaved()
                    Else
                        Me.m_Events.FireNewPurchaseInvoiceSaved()
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Commits and saves like save-and-close, but skips the form, updatable and error checks and
    ''' leaves the form open. It returns the saved ID, which is 0 when no record was produced, and
    ''' fires the saved event only for a nonzero ID.
    ''' </summary>
    Friend Function SaveOpeningBalances() As Integer

        Me.grdInvoice.PerformAction(UltraGridAction.CommitRow)

        SaveInvoice()

        If m_Invoice.InvoiceID <> 0 Then
            If InvoiceLedger = eInvoiceLedger.invoiceSales Then
                Me.m_Events.FireNewSalesInvoiceSaved()
            Else
                Me.m_Events.FireNewPurchaseInvoiceSaved()
            End If
        End If

        Return m_Invoice.InvoiceID
    End Function

    ''' <summary>
    ''' Uses the same active-form guard as saving. Only a Yes answer calls ClearInvoice; No leaves
    ''' the invoice untouched.
    ''' </summary>
    Private Sub ClearInvoiceEventHandler()
        Dim rs As MsgBoxResult

        If m_oForms Is Nothing Then
            m_oForms = New BRAROZO.SME.Financials.Win.WinManager.finWindowsManager(Me.ParentForm)
        End If

        If Not Me.ParentForm Is Nothing Then
            If Not m_oForms.ActiveGenericForm Is Me.ParentForm Then
                Exit Sub
            End If
        Else
            Exit Sub
        End If

        rs = MsgBox("Are you sure you wish to abandon the invoice?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "Abandon Invoice")

        If rs = MsgBoxResult.Yes Then
            ClearInvoice()
        End If
    End Sub

    ''' <summary>
    ''' Builds the line on the VAT ledger that matches the invoice ledger, fills its defaults,
    ''' appends it to m_Invoice.Lines and flags unsaved changes.
    ''' </summary>
    Private Sub AddDefaultInvoiceLine()
        Dim oLine As New cTransactionLine

        If InvoiceLedger = eInvoiceLedger.invoiceSales Then
            oLine = New cTransactionLine(g_AppIFin.ConnectionBroker, BRAROZO.SME.VatLedger.Vat_Ledger_Sales)
        Else
            oLine = New cTransactionLine(g_AppIFin.ConnectionBroker, BRAROZO.SME.VatLedger.Vat_Ledger_Purchases)
        End If

        DefaultLineValues(oLine)
        m_Invoice.Lines.Add(oLine)

        m_bChangesMade = True

        ' For purchases, the purchase-of-service flag is reapplied from the checkbox after the new
        ' line is in the list, so the new line is covered too.
        If m_InvLedger = eInvoiceLedger.invoicePurchase Then
            SetECPurchaseOfServiceFlag(chkIsPurchaseService.Checked, True)
        End If

    End Sub

    ''' <summary>
    ''' The line is untyped, so its member calls are late bound. Opening balances always use the
    ''' contras suspense account. Otherwise the account's own nominal account is used, reloaded by
    ''' ID. Failing that, the configured sales or purchase default is used, then the sales or
    ''' purchase control account. A found account nominal code is also written to
    ''' NomCodeDropDown1.Text.
    ''' </summary>
    Private Sub DefaultLineValues(ByRef line)
        Dim nomCode As cNominalAccount
        Dim bExtAccountFound As Boolean

        If Not m_Account Is Nothing Then
            If Not m_Account.NominalAccount Is Nothing Then
                nomCode = g_AppIFin.GetNominalAccount(m_Account.NominalAccount.AccountID)
                If Not nomCode Is Nothing Then
                    bExtAccountFound = True
                    NomCodeDropDown1.Text = nomCode.AnalysisCode
                End If
            End If
        End If

        If InvoiceLedger = eInvoiceLedger.invoiceSales Then
            If OpeningBalance Then

                line.NominalAccount = g_AppIFin.ControlAccounts.ContrasSuspenseAccount

                Call SetDefaultVatCode(line)
            Else
                If bExtAccountFound Then
                    line.NominalAccount = nomCode
                Else
                    nomCode = g_AppIFin.GetNominalAccount(g_AppIFin.GetDefault(DefaultsType.DEFAULT_TYPE_SALESEXP, DefaultsSubType.DEFAULT_SUBTYPE_NOMINAL).DefaultValue)

                    If Not nomCode Is Nothing Then
                        line.NominalAccount = nomCode
                    Else
                        line.NominalAccount = g_AppIFin.ControlAccounts.SalesNominalAccount
                    End If
                End If

                Call SetDefaultVatCode(line)
            End If
        Else

            If Not OpeningBalance Then
                line.VATCode = g_AppIFin.GetVatCode(g_AppIFin.GetDefault(DefaultsType.DEFAULT_TYPE_PURCHASEEXP, DefaultsSubType.DEFAULT_SUBTYPE_VAT).DefaultValue)
            End If

            If OpeningBalance Then

                line.NominalAccount = g_AppIFin.ControlAccounts.ContrasSuspenseAccount

                Call SetDefaultVatCode(line)
            Else
                If bExtAccountFound Then
                    line.NominalAccount = nomCode
                Else
                    nomCode = g_AppIFin.GetNominalAccount(g_AppIFin.GetDefault(DefaultsType.DEFAULT_TYPE_PURCHASEEXP, DefaultsSubType.DEFAULT_SUBTYPE_NOMINAL).DefaultValue)

                    If Not nomCode Is Nothing Then
                        line.NominalAccount = nomCode
                    Else
                        line.NominalAccount = g_AppIFin.ControlAccounts.PurchaseNominalAccount
                    End If
                End If

                Call SetDefaultVatCode(line)
            End If
        End If

        ' The indicator code is set after the VAT code. Amounts start at zero, so a new line adds
        ' no value until it is edited.
        Call SetDefaultIndCode(line)

        line.BaseVat = 0
        line.BaseGross = 0
        line.BaseNet = 0

    End Sub

    ''' <summary>
    ''' The VAT code depends on m_Account.EECCode.Code, so m_Account and its EECCode must be set
    ''' before this runs. For example, a code other than "GB" or "XX" with the service box visible
    ''' and ticked gets VAT code 1, whatever the cash-accounting or opening-balance setting.
    ''' </summary>
    Private Sub SetDefaultVatCode(ByRef line)

        If m_Account.EECCode.Code = "GB" Then
            If OpeningBalance Then
                If g_AppIFin.CashAccounting Then
                    line.VATCode = g_AppIFin.GetVatCode(1)
                Else
                    line.VATCode = g_AppIFin.GetVatCode(cVATCode.enumVATCode.OUTSCOPE)
                End If
            Else
                ' Requires the line's NominalAccount to be assigned first, as DefaultLineValues
                ' does. An empty code on the nominal account falls back to code 1.
                line.VATCode = g_AppIFin.GetVatCode(line.NominalAccount.VATCode)

                If line.VATCode.Code = "" Then
                    line.VATCode = g_AppIFin.GetVatCode(1)
                End If
            End If
        ElseIf m_Account.EECCode.Code = "XX" Then
            If g_AppIFin.CashAccounting Then
                line.VATCode = g_AppIFin.GetVatCode(7)
            Else
                If OpeningBalance Then
                    line.VATCode = g_AppIFin.GetVatCode(cVATCode.enumVATCode.OUTSCOPE)
                Else
                    line.VATCode = g_AppIFin.GetVatCode(7)
                End If
            End If
        Else
            ' For any other EEC code, a visible and ticked service box takes precedence over both
            ' cash accounting and opening balance.
            If chkIsPurchaseService.Visible And chkIsPurchaseService.Checked Then
                line.VATCode = g_AppIFin.GetVatCode(1)
            Else
                If g_AppIFin.CashAccounting Then
                    line.VATCode = g_AppIFin.GetVatCode(8)
                Else
                    If OpeningBalance Then
                        line.VATCode = g_AppIFin.GetVatCode(cVATCode.enumVATCode.OUTSCOPE)
                    Else
                        line.VATCode = g_AppIFin.GetVatCode(8)
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Goods is chosen only for a sales line on an account whose code is neither "GB" nor "XX".
    ''' Every other case gets None.
    ''' </summary>
    Private Sub SetDefaultIndCode(ByRef line)
        If m_Account.EECCode.Code = "GB" Or m_Account.EECCode.Code = "XX" Then
            line.IndicatorCode = IndicatorCodeEnum.None
        Else
            If InvoiceLedger = eInvoiceLedger.invoicePurchase Then
                line.IndicatorCode = IndicatorCodeEnum.None
            ElseIf InvoiceLedger = eInvoiceLedger.invoiceSales Then
                line.IndicatorCode = IndicatorCodeEnum.Goods
            End If
        End If

    End Sub

    ''' <summary>
    ''' Appends three unbound string columns to band 0, for the nominal code, the nominal
    ''' description and the VAT code. grdInvoice_InitializeRow fills them.
    ''' </summary>
    Private Sub grdInvoice_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles grdInvoice.InitializeLayout
        Dim grdInvoice As UltraGrid
        Dim layout As UltraGridLayout
        Dim band As UltraGridBand

        grdInvoice = CType(sender, UltraGrid)
        layout = e.Layout

        band = grdInvoice.DisplayLayout.Bands(0)
        band.Columns.Insert(band.Columns.Count, KEY_NOMCODE)
        band.Columns.Item(KEY_NOMCODE).DataType = GetType(System.String)

        band.Columns.Insert(band.Columns.Count, KEY_NOMDESC)
        band.Columns.Item(KEY_NOMDESC).DataType = GetType(System.String)

        band.Columns.Insert(band.Columns.Count, KEY_VATCODE)
        band.Columns.Item(KEY_VATCODE).DataType = GetType(System.String)

        band = Nothing
        layout = Nothing

    End Sub

    ''' <summary>
    ''' Reads the line at the row's index from the grid's cTransactionLineList. Row index must equal
    ''' list index, and each line needs a NominalAccount and a VATCode.
    ''' </summary>
    Private Sub grdInvoice_InitializeRow(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeRowEventArgs) Handles grdInvoice.InitializeRow
        Dim grd As UltraGrid
        Dim strCode As String

        grd = CType(sender, UltraGrid)

        strCode = CType(CType(grd.DataSource, cTransactionLineList).Item(e.Row.Index), cTransactionLine).NominalAccount.AnalysisCode
        e.Row.Cells(KEY_NOMCODE).Value = strCode

        strCode = CType(CType(grd.DataSource, cTransactionLineList).Item(e.Row.Index), cTransactionLine).NominalAccount.Description
        e.Row.Cells(KEY_NOMDESC).Value = strCode

        strCode = CType(CType(grd.DataSource, cTransactionLineList).Item(e.Row.Index), cTransactionLine).VATCode.Code
        e.Row.Cells(KEY_VATCODE).Value = strCode

    End Sub

    ''' <summary>
    ''' Edits are ignored until m_bChangesMade is set. The key is upper-cased before comparing, so a
    ''' column matches only if its KEY_ constant is upper case.
    ''' </summary>
    Private Sub grdInvoice_AfterCellUpdate(ByVal sender As Object, ByVal e As CellEventArgs) Handles grdInvoice.AfterCellUpdate
        Dim strColumnName As String

        If Not m_bChangesMade Then
            Exit Sub
        End If

        strColumnName = UCase(e.Cell.Column.Key)

        If strColumnName = KEY_NOMCODE Then
            UpdateNomCodeColumn(e)
        ElseIf strColumnName = KEY_VATCODE Then
            UpdateVATCodeColumn(e)
        ElseIf strColumnName = KEY_BASENET Then
            UpdateBaseNetAmount(e)
        ElseIf strColumnName = KEY_BASEVAT Then
            UpdateBaseVATAmount(e)
        End If

    End Sub

    ''' <summary>
    ''' The drop-down's selected first cell supplies the indicator code. With no selection or an
    ''' empty value, EC sales accounts get Goods and every other case gets None.
    ''' </summary>
    Private Sub UpdateIndCodeColumn(ByVal sender As Object, ByVal e As CellEventArgs)
        Dim theLine As New cTransactionLine
        Dim grdGrid As Infragistics.Win.UltraWinGrid.UltraGrid

        theLine = m_Invoice.Lines(e.Cell.Row.Index)

        If IndCodeDropDown1.ultraDropInd.SelectedRow Is Nothing Then
            If IsECAccount(m_Account) And InvoiceLedger = eInvoiceLedger.invoiceSales Then
                theLine.IndicatorCode = IndicatorCodeEnum.Goods
            ElseIf IsECAccount(m_Account) And InvoiceLedger = eInvoiceLedger.invoicePurchase Then
                theLine.IndicatorCode = IndicatorCodeEnum.None
            Else
                theLine.IndicatorCode = IndicatorCodeEnum.None
            End If

        Else
            If IndCodeDropDown1.ultraDropInd.SelectedRow.Cells(0).Value Is Nothing Then
                If IsECAccount(m_Account) And InvoiceLedger = eInvoiceLedger.invoiceSales Then
                    theLine.IndicatorCode = IndicatorCodeEnum.Goods
                ElseIf IsECAccount(m_Account) And InvoiceLedger = eInvoiceLedger.invoicePurchase Then
                    theLine.IndicatorCode = IndicatorCodeEnum.None
                Else
                    theLine.IndicatorCode = IndicatorCodeEnum.None
                End If
            Else
                theLine.IndicatorCode = CType(IndCodeDropDown1.ultraDropInd.SelectedRow.Cells(0).Value, Integer)
            End If
        End If

        ' Detaching AfterCellUpdate keeps the label written below from re-entering
        ' grdInvoice_AfterCellUpdate. It is reattached once the line is stored back.
        grdGrid = CType(sender, UltraGrid)
        RemoveHandler grdGrid.AfterCellUpdate, AddressOf grdInvoice_AfterCellUpdate

        Select Case theLine.IndicatorCode
            Case IndicatorCodeEnum.Goods
                e.Cell.Value = "Goods"
            Case IndicatorCodeEnum.Serv
                e.Cell.Value = "Service"
            Case IndicatorCodeEnum.TriangularGoods
                e.Cell.Value = "Tri. Goods"
            Case IndicatorCodeEnum.None
                e.Cell.Value = "None"
        End Select

        ' Stores the line back at the same index, keeping m_Invoice.Lines aligned with the grid
        ' rows.
        m_Invoice.Lines(e.Cell.Row.Index) = theLine

        AddHandler grdGrid.AfterCellUpdate, AddressOf grdInvoice_AfterCellUpdate

        ' Discards the cell's pending edit in the grid after the label and the line have been
        ' written.
        e.Cell.CancelUpdate()
    End Sub

End Class
