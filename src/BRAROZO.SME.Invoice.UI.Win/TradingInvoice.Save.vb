' Saves the invoice edited in this control and handles the toolbar actions around saving. The
' save-and-new and save-and-close handlers commit pending grid edits and check the form's error
' flags. They then call SaveInvoice, which validates the invoice, posts or saves it according to
' the selected invoice type, and returns its ID, or 0 when a check or posting fails. In modify
' mode SaveInvoice may first call ReverseOutOriginalInvoice, which reposts the original under the
' same batch number. invTypeChanged sets the type index and subtype that SaveInvoice branches on,
' and PSDiscChanged keeps the displayed totals in step with the invoice object.
Imports BRAROZO.SME.Stock
Imports Infragistics.Win.UltraWinGrid
Imports Brarozo.SME.Financials.Win.Events
Imports BRAROZO.SME.Financials.Win.WinManager
Imports BRAROZO.SME.UI.Win
Imports BRAROZO.SME.UI.Win.UIHelpers
Imports BRAROZO.SME.Functions

Imports BRAROZO.SME
Imports BRAROZO.SME.Ledger
Imports BRAROZO.SME.Ledger.UI.Win

Imports BRAROZO.SME.Codes.UI.Win

Partial Public Class TradingInvoice
    Inherits System.Windows.Forms.UserControl

#Region " Windows Form Designer generated code "

#End Region

#Region " Properties "

#End Region


#Region " SaveInvoice functions "


    ''' <summary>
    ''' Every early exit returns the Integer default of 0, so callers treat a result of 0 as "not
    ''' saved". The two line scans below only record flags. The nested checks that follow report the
    ''' first failure in this order: nominal code, bin, total, account, date, VAT code, line
    ''' validation, stock levels.
    ''' </summary>
    Private Function SaveInvoice() As Integer
        Dim oBin As cBin
        Dim sInvBatch As String
        Dim nInvoiceID As Integer
        Dim bInvBatchRef As Boolean
        Dim InvoiceLine As Object  ' cTradingLine
        Dim InvType As InvoiceSubType
        Dim bNomCodeEmpty As Boolean
        Dim bStockItemNoBin As Boolean

        oBin = New cBin
        ' Reset on each attempt so the flag reflects only this save.
        m_ErrorOccurred = False
        m_Invoice.TransDate = dtEdInvDate.Value
        If BRAROZO.SME.Functions.Functions.ValidatePostingDate(m_Invoice.TransDate, "Save Invoice") = False Then
            m_ErrorOccurred = True
            Exit Function
        End If
        ' Only lines with a nominal account are examined. A stock line (StockID > 0) whose account
        ' ID is still 0 stops the scan and blocks the save.
        For Each InvoiceLine In m_Invoice.Lines
            If Not InvoiceLine.NominalAccount Is Nothing Then
                If (InvoiceLine.NominalAccount.AccountID = 0) And (InvoiceLine.Stock.StockID > 0) Then
                    bNomCodeEmpty = True
                    Exit For
                End If
            End If
        Next
        If PsDiscCombo1.IsInvalidCode = True Then
            m_ErrorOccurred = True
            Exit Function
        End If
        ' Same filter as above. Any stock line whose bin ID is 0 or negative blocks the save until
        ' a bin is chosen.
        For Each InvoiceLine In m_Invoice.Lines
            If Not InvoiceLine.NominalAccount Is Nothing Then
                If (InvoiceLine.Stock.StockID > 0) And (InvoiceLine.Bin.BinID <= 0) Then
                    bStockItemNoBin = True
                    Exit For
                End If
            End If
        Next


        If bNomCodeEmpty = False Then
            If bStockItemNoBin = False Then
                ' Only a strictly positive base total passes. Negative and zero totals get
                ' separate messages below.
                If m_Invoice.BaseInvoiceTotal > 0.0# Then
                    If Not m_Customer Is Nothing Then
                        If Not dtEdInvDate.Value Is Nothing Then
                            ' Only the first row of the grid is checked for a VAT code. An empty
                            ' cell text on that row stops the save.
                            Dim row As UltraGridRow = grdInvoice.GetRow(ChildRow.First)
                            If row.Cells(KEY_VATCODE).Text.Length > 0 Then
                                If ValidateInvoiceLines(m_Invoice) Then
                                    If StockLevelsOK() Then
                                        m_Invoice.deliveryaddress = AddressSelector2.Address
                                        ' The index comes from invTypeChanged. Indices 0, 1 and 3
                                        ' go through batch numbering and posting, while 2 and 4
                                        ' are saved directly without a batch number.
                                        Select Case m_InvTypeIndex
                                            Case 0, 1, 3    ''''Trading Invoice Sale credits
                                                If Mode <> eMode.Mode_Modify Then
                                                    ' A new batch number is taken from the sales counter
                                                    ' only when none is set. bInvBatchRef records that
                                                    ' the counter must be advanced after a successful
                                                    ' post.
                                                    If m_nBatchNo = 0 Then
                                                        m_nBatchNo = g_AppIFin.LookupCodes.Counters.SalesCount
                                                        bInvBatchRef = True
                                                    End If
                                                Else
                                                    ' For these original subtypes the existing record is
                                                    ' updated in place rather than reversed.
                                                    If (m_OriginalInvoice.SubType = InvoiceSubType.Sale) Or _
                                                        (m_OriginalInvoice.SubType = InvoiceSubType.Purchase_NonGoods) Or _
                                                        (m_OriginalInvoice.SubType = InvoiceSubType.Sale_Credit) Then
                                                        ' The save runs under the original subtype, and the
                                                        ' current subtype is restored afterwards so the
                                                        ' later post uses the newly selected type.
                                                        If m_bChangesMade = True Then
                                                            InvType = m_Invoice.SubType
                                                            m_Invoice.SubType = m_OriginalInvoice.SubType
                                                            m_Invoice.Save()
                                                            m_Invoice.SubType = InvType
                                                        End If
                                                        If m_nBatchNo = 0 Then
                                                            m_nBatchNo = g_AppIFin.LookupCodes.Counters.SalesCount
                                                            bInvBatchRef = True
                                                        End If
                                                    Else
                                                        ' The reversal only runs when the original is the
                                                        ' invoice loaded in this control. Either way the new
                                                        ' invoice gets ID 0 below, so posting creates a
                                                        ' fresh record.
                                                        If m_OriginalInvoice.InvoiceID = Me.InvoiceID Then
                                                            ' The reversal posts under the original's date. Once a
                                                            ' period end has closed its period, posting refuses it,
                                                            ' after the original has been marked paid.
                                                            If m_OriginalInvoice.PeriodID <> 0 And m_OriginalInvoice.PeriodID < g_AppIFin.CurrentSalesPeriodID Then
                                                                MessageBox.Show("An invoice from a closed period cannot be modified.", "Closed Period", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                                                m_ErrorOccurred = True
                                                                Exit Function
                                                            End If
                                                            ' Reuses the original's batch number, so the
                                                            ' reversal and the replacement post share a batch.
                                                            ' This must happen before ReverseOutOriginalInvoice,
                                                            ' which posts under m_nBatchNo.
                                                            sInvBatch = g_AppIFin.GetInvoiceBatchRef(m_OriginalInvoice.InvoiceID)
                                                            m_nBatchNo = Invoicing.GetBatchNoFromRef(sInvBatch)
                                                            Call ReverseOutOriginalInvoice()
                                                        End If
                                                        m_Invoice.InvoiceID = 0
                                                    End If
                                                End If
                                                ' An unset invoice number counter is seeded from the
                                                ' form's number. For example, with m_nInvoiceNo 100
                                                ' the counter becomes 99.
                                                If g_AppIFin.LookupCodes.Counters.InvoiceNo = 0 Then
                                                    g_AppIFin.LookupCodes.Counters.InvoiceNo = m_nInvoiceNo - 1
                                                End If
                                                ' A Sale_Credit is posted as Quote_NonGoods. Index 3
                                                ' then saves a Sale_Credit copy after posting.
                                                If m_Invoice.SubType = InvoiceSubType.Sale_Credit Then m_Invoice.SubType = InvoiceSubType.Quote_NonGoods
                                                ' A zero ID makes the post create a new record
                                                ' rather than overwrite one.
                                                m_Invoice.InvoiceID = 0
                                                If InvoiceFormat = eInvoiceFormat.invoiceTrading Then
                                                    nInvoiceID = g_AppIFin.PostTradingInvoice(m_Invoice, m_nBatchNo)
                                                Else
                                                    nInvoiceID = g_AppIFin.PostServiceInvoice(m_Invoice, m_nBatchNo)
                                                End If
                                                ' A post result of 1 is taken as a refusal for a
                                                ' closed period. Exiting here skips the counter
                                                ' increment below, so the same batch number is
                                                ' offered on the next attempt.
                                                If nInvoiceID = 1 Then
                                                    MessageBox.Show("An invoice cannot be posted to a closed period." & vbCrLf & "Please change the Transaction Date.", "Closed Period", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                                    dtEdInvDate.Focus()
                                                    m_ErrorOccurred = True
                                                    Exit Function
                                                End If
                                                If m_InvTypeIndex = 3 Then   '''This saves the same invoice again as an auto reference
                                                    ' The ID and transaction number are cleared so this
                                                    ' save creates a second record instead of
                                                    ' overwriting the one just posted.
                                                    m_Invoice.InvoiceID = 0
                                                    m_Invoice.TransactionNumber = 0
                                                    m_Invoice.SubType = InvoiceSubType.Sale_Credit
                                                    m_Invoice.Save()
                                                End If
                                                ' The sales counter is advanced and stored only
                                                ' after a successful post that consumed a newly
                                                ' issued batch number.
                                                If bInvBatchRef = True Then
                                                    g_AppIFin.LookupCodes.Counters.SalesCount += 1
                                                    g_AppIFin.LookupCodes.Counters.Save()
                                                    bInvBatchRef = False
                                                End If
                                            Case 2    ''''Trading Invoice Purchase debits
                                                m_Invoice.Save()
                                            Case 4
                                                m_Invoice.Save()
                                        End Select
                                        ' These refresh events fire after every successful branch,
                                        ' including the direct saves for indices 2 and 4.
                                        m_Events.FireNewSalesInvoiceSaved()
                                        m_Events.FireNominalListViewRefresh()
                                        m_Events.FireStockTurnoverChangeEvent()
                                        If Not m_oForms Is Nothing Then
                                            RefreshLists(m_Invoice, m_oForms)
                                        End If
                                        If Not m_Invoice.Contact Is Nothing Then
                                            m_Events.FireRefreshContactScreen(m_Invoice.Contact)
                                        End If

                                        ' Returns whatever ID the invoice object holds after its
                                        ' post or save.
                                        Return CInt(m_Invoice.InvoiceID)
                                    Else
                                        m_ErrorOccurred = True
                                    End If
                                End If
                            Else
                                MessageBox.Show("A VAT Code has not been entered.", "Save Invoice", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                m_ErrorOccurred = True
                            End If
                        Else
                            MessageBox.Show("The Invoive Date has not been entered.", "Save Invoice", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            m_ErrorOccurred = True
                        End If
                    Else
                        MessageBox.Show("An Account has not been entered.", "Save Invoice", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        m_ErrorOccurred = True
                    End If
                Else
                    If m_Invoice.BaseInvoiceTotal < 0.0# Then
                        MessageBox.Show("Invoices and credit notes cannot have negative totals", "Save Invoice", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Else
                        MessageBox.Show("Invoices and credit notes cannot have zero totals", "Save Invoice", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                    m_ErrorOccurred = True
                End If
            Else
                MessageBox.Show("You must enter a Bin for each line that contains a Stock Code to continue", "Save Invoice", MessageBoxButtons.OK, MessageBoxIcon.Error)
                m_ErrorOccurred = True
            End If
        Else
            MessageBox.Show("You must enter a nominal code to continue", "Save Invoice", MessageBoxButtons.OK, MessageBoxIcon.Error)
            m_ErrorOccurred = True
        End If
    End Function

    ''' <summary>
    ''' Cancels the original invoice in two steps. It first marks the original as fully paid and
    ''' saves it. It then reposts a copy as a new record with the paid amount negated, under the
    ''' batch number the caller already set. For example, an original total of 120 is saved with
    ''' BasePaid 120, and the copy is posted with BasePaid -120. The post result is not checked
    ''' here.
    ''' </summary>
    Private Sub ReverseOutOriginalInvoice()
        m_OriginalInvoice.BasePaid = m_OriginalInvoice.BaseInvoiceTotal
        m_OriginalInvoice.Status = InvoiceStatus.Fully_Allocated_Paid
        m_OriginalInvoice.Save()
        ' Totals are reversed only for a Sale_NonGoods original, and only before the subtype is
        ' switched below.
        If m_OriginalInvoice.SubType = InvoiceSubType.Sale_NonGoods Then
            ReverseInvoiceTotals(m_OriginalInvoice)
        End If
        ' Quote_NonGoods becomes Sale_NonGoods. Every other subtype becomes Quote_NonGoods.
        If m_OriginalInvoice.SubType = InvoiceSubType.Quote_NonGoods Then
            m_OriginalInvoice.SubType = InvoiceSubType.Sale_NonGoods
        Else
            m_OriginalInvoice.SubType = InvoiceSubType.Quote_NonGoods
        End If
        m_OriginalInvoice.InvoiceID = 0
        m_OriginalInvoice.BasePaid = -1 * m_OriginalInvoice.BasePaid
        If InvoiceFormat = eInvoiceFormat.invoiceTrading Then
            g_AppIFin.PostTradingInvoice(m_OriginalInvoice, m_nBatchNo)
        Else
            g_AppIFin.PostServiceInvoice(m_OriginalInvoice, m_nBatchNo)
        End If
    End Sub

#End Region

#Region " Save Invoice event handlers "

    ''' <summary>
    ''' The static flag persists across calls and blocks a second save while one is in progress, for
    ''' example while one of SaveInvoice's message boxes is open. The flag is cleared once the
    ''' attempt ends, whatever the outcome.
    ''' </summary>
    Private Sub SaveAndNewInvoiceEventHandler()
        Static bInSaveAndNew As Boolean
        Dim nInvoiceID As Integer

        If Not m_oForms Is Nothing Then
            If Me.ParentForm Is m_oForms.ActiveGenericForm Then
                bErrorReported = False
                If Not bInSaveAndNew Then
                    bInSaveAndNew = True
                    If m_oForms Is Nothing Then m_oForms = New finWindowsManager(Me.ParentForm)
                    If Not Me.ParentForm Is Nothing Then
                        If m_bIsInvoiceUpdatable Then
                            ' Leaving edit mode and moving focus commits the pending cell edit and
                            ' runs validation, which may set DataError before it is tested.
                            grdInvoice.PerformAction(UltraGridAction.ExitEditMode)
                            Me.SelectNextControl(Me, True, True, False, False)
                            If Not (DataError Or ContactAccounts1.InvalidCode) Then
                                If m_oForms.ActiveGenericForm Is Me.ParentForm Then
                                    grdInvoice.PerformAction(UltraGridAction.ExitEditMode)
                                    nInvoiceID = SaveInvoice()
                                    If (nInvoiceID <> 0) Then
                                        If (m_Invoice.SubType <> InvoiceSubType.Purchase_NonGoods) Then
                                            ' The invoice is printed immediately only when batch
                                            ' printing is off. Purchase_NonGoods invoices are
                                            ' never printed here.
                                            If g_AppIFin.PrintInvoicesBatch = False Then PrintInvoice(nInvoiceID)
                                        End If
                                        ' After a successful save the form is cleared, and the
                                        ' narrative is reset to the sales ledger default ready for
                                        ' the next invoice.
                                        ClearInvoice()
                                        txtNarrative.Text = g_AppIFin.GetDefault(DefaultsType.SalesLedger, DefaultsSubType.SalesNominalDescription).DefaultValue
                                        SetNarrative()
                                    End If
                                End If
                            End If
                        End If
                    End If
                    bInSaveAndNew = False
                    ' Cleared after every attempt so one failure does not block the next save.
                    DataError = False
                End If
            End If
        End If
    End Sub

    Private Sub SaveAndCloseInvoiceEventHandler()
        Dim nInvoiceID As Integer

        bErrorReported = False
        ' Creates the window manager on demand, tied to the parent form, because the active-window
        ' check below needs it.
        If m_oForms Is Nothing Then m_oForms = New finWindowsManager(Me.ParentForm)
        If Not Me.ParentForm Is Nothing Then
            If m_oForms.ActiveGenericForm Is Me.ParentForm Then
                If m_bIsInvoiceUpdatable Then
                    grdInvoice.PerformAction(UltraGridAction.ExitEditMode)
                    Me.SelectNextControl(Me, True, True, False, False)
                    If Not (DataError Or ContactAccounts1.InvalidCode) Then
                        nInvoiceID = SaveInvoice()
                        If (nInvoiceID <> 0) Then
                            ' The change flag is cleared before the form closes. Printing happens
                            ' after Close and is not gated by the batch printing setting.
                            m_bChangesMade = False
                            Me.ParentForm.Close()
                            If (m_Invoice.SubType <> InvoiceSubType.Purchase_NonGoods) Then
                                PrintInvoice(nInvoiceID)
                            End If

                        End If
                    End If
                End If
            End If
        End If
        DataError = False
    End Sub

    ''' <summary>
    ''' Clears the invoice only when this control's form is the active one and the user confirms
    ''' with Yes.
    ''' </summary>
    Private Sub ClearInvoiceEventHandler()

        Dim ButtonClicked As MsgBoxResult
        If m_oForms Is Nothing Then m_oForms = New finWindowsManager(Me.ParentForm)

        If Not Me.ParentForm Is Nothing Then
            If m_oForms.ActiveGenericForm Is Me.ParentForm Then
                ButtonClicked = MsgBox("Are you sure you wish to abandon the invoice?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Abandon Invoice")
                If ButtonClicked = MsgBoxResult.Yes Then
                    ClearInvoice()
                End If
            End If
        End If
    End Sub

#End Region

#Region " TotalInvoice functions "

    ''' <summary>
    ''' Recalculates the invoice first, then shows its base net, VAT and total using the shared
    ''' value format.
    ''' </summary>
    Private Sub DisplayInvoiceTotals()
        m_Invoice.TotalInvoice()
        txtNet.Text = Format(m_Invoice.BaseInvoiceNet, INV_VALUE_FORMAT)
        txtVAT.Text = Format(m_Invoice.BaseVatTotal, INV_VALUE_FORMAT)
        txtTotal.Text = Format(m_Invoice.BaseInvoiceTotal, INV_VALUE_FORMAT)
    End Sub

#End Region

#Region " SetAsActiveWindow"

    ''' <summary>
    ''' On the first activation the goods or service toolbar is built, and the shared button
    ''' collections from CommonInvoiceFuncs are cached. Later activations rebuild the toolbar from
    ''' those cached collections.
    ''' </summary>
    Private Sub SetAsActiveWindow(ByVal ActiveForm As Form)
        Dim oFuncs As New CommonInvoiceFuncs(g_AppIFin, Me.ParentForm)

        If ActiveForm Is Me.ParentForm Then

            If bLocalToolbarCreated = False Then
                oFuncs.LoadGoodsOrServiceInvoiceToolbar(Toolbar, ToolbarManager, Mode)
                gToolsToInsertColl = CommonInvoiceFuncs.gToolsToInsertColl
                gNewPopupButtonsColl = CommonInvoiceFuncs.gNewPopupButtonsColl
                bLocalToolbarCreated = True
            Else
                oFuncs.CreateSpecificToolbar(gToolsToInsertColl, Nothing, gNewPopupButtonsColl, Toolbar, ToolbarManager)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Maps the combo row index to a subtype, and SaveInvoice branches on the stored index: 0
    ''' Quote_NonGoods, 1 Sale_NonGoods, 2 Purchase_NonGoods, 3 Sale_Credit, 4 Sale. Any other index
    ''' leaves the subtype unchanged but still marks the invoice as changed.
    ''' </summary>
    Protected Sub invTypeChanged()
        m_InvTypeIndex = InvoiceTypeCombo.selectedRowIndex
        Select Case m_InvTypeIndex
            Case 2
                m_Invoice.SubType = InvoiceSubType.Purchase_NonGoods
            Case 3

                m_Invoice.SubType = InvoiceSubType.Sale_Credit
            Case 0

                m_Invoice.SubType = InvoiceSubType.Quote_NonGoods
            Case 4

                m_Invoice.SubType = InvoiceSubType.Sale
            Case 1
                m_Invoice.SubType = InvoiceSubType.Sale_NonGoods
        End Select
        m_bChangesMade = True
    End Sub

    ''' <summary>
    ''' An empty discount text clears the code. Either way the totals and VAT summary are
    ''' recomputed, so the display reflects the discount now in force.
    ''' </summary>
    Protected Sub PSDiscChanged()
        If PsDiscCombo1.cmbPSDisc.Text.Length > 0 Then
            m_Invoice.DiscountCode = g_AppIFin.GetDiscountCode(PsDiscCombo1.cmbPSDisc.Text)
        Else
            m_Invoice.DiscountCode = Nothing
        End If
        DisplayInvoiceTotals()
        RefreshVATSummary()
        m_bChangesMade = True
    End Sub

#End Region

End Class
