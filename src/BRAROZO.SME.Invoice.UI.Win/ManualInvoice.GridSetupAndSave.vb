' Sets up the invoice-lines grid and saves a manually entered sales or purchase invoice.
' ConfigureGrid binds the grid to m_Invoice.Lines and shows only the type, nominal, VAT and amount
' columns. SaveAndNewEventHandler commits the grid row and calls SaveInvoice. On success it raises
' the ledger's saved event, clears the contact and moves the sales reference on. SaveInvoice
' checks the contact, date, totals and first grid row, then chooses or reuses a batch number,
' reverses the original when modifying, and posts through g_AppIFin. State is shared through
' m_ErrorOccurred, m_bDataError, m_nBatchNo and the batch totals, which carry over from one save
' to the next.
Imports System.Data.OleDb
Imports BRAROZO.SME.Financials.Win.Events
Imports Infragistics.Win.UltraWinGrid
Imports BRAROZO.SME.Codes
Imports BRAROZO.SME.Contact
Imports BRAROZO.SME.Functions
Imports BRAROZO.SME.Financials.Win.WinManager
Imports BRAROZO.SME.Period
Imports Brarozo.SME.Financials.BusinessLogic

Partial Public Class ManualInvoice
    Inherits System.Windows.Forms.UserControl



    ''' <summary>
    ''' Binds the grid and styles its columns, so m_Invoice must already hold the invoice whose
    ''' Lines become the data source. Every later lookup by a KEY_ constant relies on the bound
    ''' lines exposing a column with that key.
    ''' </summary>
    Private Sub ConfigureGrid()

        Dim colBaseType As Infragistics.Win.UltraWinGrid.UltraGridColumn
        Dim tl As cTransactionLine
        Dim nColumnCount As Int32
        Dim nColumnNumber As Int32
        Dim sColumnKey As String

        tl = New cTransactionLine
        Dim oNomCode As New cNominalAccount(m_ConnectionString)

        With Me.grdInvoice
            ' Allow user to add rows to grid 
            .DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.Yes

            ' Allow user to update 
            .DisplayLayout.Bands(0).Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.True

            ' Edit-mode events are switched off while columns are added and restyled, so no
            ' BeforeEnterEditMode handler runs during layout. They are switched back on once the
            ' layout is complete.
            .EventManager.SetEnabled(Infragistics.Win.UltraWinGrid.GridEventIds.BeforeEnterEditMode, False)

            ' Set the datasource for the UltraGrid to the invoice lines.
            .DataSource = m_Invoice.Lines

            'Add the indicator code column
            colBaseType = .DisplayLayout.Bands(0).Columns.Add("Ind. Code")
            ' The key is replaced after Add, so all later lookups, including the Select Case
            ' below, must use KEY_DISPLAY_INDCODE rather than the header text.
            colBaseType.Key = KEY_DISPLAY_INDCODE
            .DisplayLayout.Bands(0).Columns(KEY_DISPLAY_INDCODE).Style = ColumnStyle.DropDown
            .DisplayLayout.Bands(0).Columns(KEY_DISPLAY_INDCODE).ButtonDisplayStyle = ButtonDisplayStyle.Always
            .DisplayLayout.Bands(0).Columns(KEY_DISPLAY_INDCODE).ValueList = IndCodeDropDown1.ultraDropInd
            .DisplayLayout.Bands(0).Columns(KEY_DISPLAY_INDCODE).Header.Caption = "Type"


            ' Looks up the data value whose display text is "None" in the indicator drop-down, so
            ' each new row starts with that type.
            .DisplayLayout.Bands(0).Columns(KEY_DISPLAY_INDCODE). _
                 DefaultCellValue = .DisplayLayout.Bands(0).Columns(KEY_DISPLAY_INDCODE). _
                 ValueList.GetValue("None", 0)

            'hide the columns not required in the managed view
            With Me.grdInvoice.DisplayLayout.Bands(0)
                nColumnCount = .Columns.Count
                For nColumnNumber = 0 To nColumnCount - 1
                    ' Keys are upper-cased before matching, so the Select Case only matches if the
                    ' KEY_ constants are themselves upper case; any other column falls to Case
                    ' Else and is hidden.
                    sColumnKey = UCase(.Columns.Item(nColumnNumber).Key)

                    Select Case sColumnKey
                        ' The value column stays hidden, while the drop-down display column next
                        ' to it is the one the user sees and edits.
                        Case KEY_VALUE_INDCODE
                            .Columns.Item(nColumnNumber).Hidden = True

                        Case KEY_DISPLAY_INDCODE
                            .Columns.Item(nColumnNumber).Hidden = False

                        Case KEY_BASEGROSS, KEY_BASEVAT, KEY_BASENET, KEY_NOMCODE, KEY_VATCODE, KEY_NOMDESC
                            .Columns.Item(nColumnNumber).Hidden = False

                        Case Else
                            .Columns(nColumnNumber).Hidden = True
                    End Select
                Next
                ' Opening-balance entries hide the nominal code and description even though the
                ' loop above made them visible, leaving only type, amounts and VAT code.
                If Me.OpeningBalance = True Then
                    .Columns(KEY_NOMCODE).Hidden = True
                    .Columns(KEY_NOMDESC).Hidden = True
                End If

            End With

            .DisplayLayout.AutoFitColumns = True

            .DisplayLayout.Bands(0).Columns(KEY_NOMCODE).Header.Caption = "Nom/c"
            .DisplayLayout.Bands(0).Columns(KEY_NOMCODE).Style = ColumnStyle.DropDownList
            .DisplayLayout.Bands(0).Columns(KEY_NOMCODE).ValueList = NomCodeDropDown1.ultraDropNom

            .DisplayLayout.Bands(0).Columns(KEY_NOMDESC).Header.Caption = "Nominal Account"
            .DisplayLayout.Bands(0).Columns(KEY_NOMDESC).Style = ColumnStyle.Edit
            ' The description cell can be selected but not edited, so the text shown follows the
            ' chosen nominal code.
            .DisplayLayout.Bands(0).Columns(KEY_NOMDESC).CellActivation = Activation.ActivateOnly

            .DisplayLayout.Bands(0).Columns(KEY_VATCODE).Header.Caption = "VAT/c"
            .DisplayLayout.Bands(0).Columns(KEY_VATCODE).Style = ColumnStyle.DropDownList
            .DisplayLayout.Bands(0).Columns(KEY_VATCODE).ValueList = VATCodeDropDown1.ultraDropVAT

            .DisplayLayout.Bands(0).Columns(KEY_BASENET).Header.Caption = "Net"
            .DisplayLayout.Bands(0).Columns(KEY_BASEVAT).Header.Caption = "VAT"
            .DisplayLayout.Bands(0).Columns(KEY_BASEGROSS).Header.Caption = "Amount"

            .DisplayLayout.Bands(0).Columns(KEY_NOMCODE).Header.Appearance.TextHAlign = Infragistics.Win.HAlign.Left
            .DisplayLayout.Bands(0).Columns(KEY_NOMDESC).Header.Appearance.TextHAlign = Infragistics.Win.HAlign.Left
            .DisplayLayout.Bands(0).Columns(KEY_BASENET).Header.Appearance.TextHAlign = Infragistics.Win.HAlign.Right

            .DisplayLayout.Bands(0).Columns(KEY_VATCODE).Header.Appearance.TextHAlign = Infragistics.Win.HAlign.Left
            .DisplayLayout.Bands(0).Columns(KEY_BASEVAT).Header.Appearance.TextHAlign = Infragistics.Win.HAlign.Right
            .DisplayLayout.Bands(0).Columns(KEY_BASEGROSS).Header.Appearance.TextHAlign = Infragistics.Win.HAlign.Right

            ' Positions 0 to 5 fix the left-to-right order: code, description, net, VAT code, VAT,
            ' gross.
            .DisplayLayout.Bands(0).Columns(KEY_NOMCODE).Header.VisiblePosition = 0
            .DisplayLayout.Bands(0).Columns(KEY_NOMDESC).Header.VisiblePosition = 1
            .DisplayLayout.Bands(0).Columns(KEY_BASENET).Header.VisiblePosition = 2
            .DisplayLayout.Bands(0).Columns(KEY_VATCODE).Header.VisiblePosition = 3
            .DisplayLayout.Bands(0).Columns(KEY_BASEVAT).Header.VisiblePosition = 4
            .DisplayLayout.Bands(0).Columns(KEY_BASEGROSS).Header.VisiblePosition = 5

            .DisplayLayout.Bands(0).Columns(KEY_NOMCODE).Width = 60
            .DisplayLayout.Bands(0).Columns(KEY_NOMDESC).Width = 160
            .DisplayLayout.Bands(0).Columns(KEY_BASENET).Width = 120
            .DisplayLayout.Bands(0).Columns(KEY_VATCODE).Width = 60
            .DisplayLayout.Bands(0).Columns(KEY_BASEVAT).Width = 120
            .DisplayLayout.Bands(0).Columns(KEY_BASEGROSS).Width = 120


            ' Net, VAT and gross share one display format and one allowed range, so a value
            ' outside INV_MINVALUE to INV_MAXVALUE is rejected at the cell.
            .DisplayLayout.Bands(0).Columns(KEY_BASENET).Format = INV_VALUE_FORMAT
            .DisplayLayout.Bands(0).Columns(KEY_BASENET).MinValue = INV_MINVALUE
            .DisplayLayout.Bands(0).Columns(KEY_BASENET).MaxValue = INV_MAXVALUE

            .DisplayLayout.Bands(0).Columns(KEY_BASEVAT).Format = INV_VALUE_FORMAT
            .DisplayLayout.Bands(0).Columns(KEY_BASEVAT).MinValue = INV_MINVALUE
            .DisplayLayout.Bands(0).Columns(KEY_BASEVAT).MaxValue = INV_MAXVALUE

            .DisplayLayout.Bands(0).Columns(KEY_BASEGROSS).Format = INV_VALUE_FORMAT
            .DisplayLayout.Bands(0).Columns(KEY_BASEGROSS).MinValue = INV_MINVALUE
            .DisplayLayout.Bands(0).Columns(KEY_BASEGROSS).MaxValue = INV_MAXVALUE

            With .DisplayLayout.Bands(0)

                .Columns(KEY_BASENET).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
                .Columns(KEY_BASEVAT).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
                .Columns(KEY_BASEGROSS).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
                ' Gross cells can be activated but not typed into, unlike net and VAT.
                .Columns(KEY_BASEGROSS).CellActivation = Activation.ActivateOnly

            End With

            .EventManager.SetEnabled(Infragistics.Win.UltraWinGrid.GridEventIds.BeforeEnterEditMode, True)
        End With



        With Me.grdInvoice

            'Change the borders on the grids cells so that they only appear as single underlines
            .DisplayLayout.Override.CellAppearance.BorderColor = System.Drawing.SystemColors.ControlLight
            ' Light borders on cells and rows give the grid an underlined look.
            .DisplayLayout.Override.RowAppearance.BorderColor = System.Drawing.SystemColors.ControlLight
        End With

    End Sub


    ''' <summary>
    ''' Both text boxes send key presses to the shared HandleKeyPress, so they follow the same key
    ''' handling.
    ''' </summary>
    Private Sub txtRef_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtRef.KeyPress
        Call HandleKeyPress(sender, e)
    End Sub

    Private Sub txtNarrative_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNarrative.KeyPress
        Call HandleKeyPress(sender, e)
    End Sub


    Private Sub DisplayAddress(ByVal AddressIndex As Integer)
        Exit Sub
    End Sub


    Private Sub hScrlAddresses_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles hScrlAddresses.Scroll
        Dim hs As HScrollBar
        hs = CType(sender, HScrollBar)
        Exit Sub
    End Sub

    ''' <summary>
    ''' Runs the save-and-new action. It returns early unless this control's parent form is the
    ''' window manager's active form, so only the window in front saves. It also returns early when
    ''' the invoice cannot be updated.
    ''' </summary>
    Private Sub SaveAndNewEventHandler()
        Dim nNextRef As Integer

        If m_oForms Is Nothing Then
            m_oForms = New finWindowsManager(Me.ParentForm)
        End If


        If Not (Me.ParentForm Is Nothing) Then
            If Not (m_oForms.ActiveGenericForm Is Me.ParentForm) Then Exit Sub
        Else
            Exit Sub
        End If


        If m_bIsInvoiceUpdatable = False Then
            Exit Sub
        End If

        ' The flag is cleared before CommitRow so that any data error raised while the row is
        ' committed can be detected right after it.
        m_bDataError = False

        'Stops any cells in edit mode and updates the data source
        'Does not fire the cell validation events.
        grdInvoice.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.CommitRow)

        If m_bDataError = True Then
            Exit Sub
        End If

        ' SaveInvoice reports failure through m_ErrorOccurred. A non-zero InvoiceID confirms that
        ' posting assigned an id before the form is reset for the next invoice.
        SaveInvoice()
        If Not m_ErrorOccurred Then
            If m_Invoice.InvoiceID <> 0 Then
                ChangesMade = False
                If InvoiceLedger = eInvoiceLedger.invoiceSales Then
                    m_Events.FireNewSalesInvoiceSaved()
                    ' nNextRef stays 0 when the reference is not numeric. For example, "1005"
                    ' becomes "1006" below, while "ABC" becomes "1".
                    If IsNumeric(txtRef.Text.Trim) Then
                        nNextRef = CInt(txtRef.Text.Trim)
                    End If
                Else
                    m_Events.FireNewPurchaseInvoiceSaved()
                End If
                ' The contact is cleared before the reference and narrative are set, because
                ' ClearContact also calls ClearInvoice.
                ClearContact()
                If InvoiceLedger = eInvoiceLedger.invoiceSales Then
                    txtRef.Text = CStr(nNextRef + 1)
                End If

                ' The narrative is reset to the application's default description, then
                ' SetNarrative is applied to it.
                txtNarrative.Text = g_AppIFin.GetDefault(DefaultsType.MISC_DEFAULT, DefaultsSubType.DESCRIPTION_DEFAULT).DefaultValue
                SetNarrative()

            End If
        End If


    End Sub

    ''' <summary>
    ''' Reloads the lists, refreshes the invoice's contact and tells the contact screen, but only
    ''' once a window manager exists. Exceptions are not caught here; SaveInvoice's first call
    ''' reports them as a missing company.
    ''' </summary>
    Private Function RefreshContacts()

        'We want to refresh the latest account information

        If Not (m_oForms Is Nothing) Then
            RefreshLists(m_Invoice, m_oForms)
            m_Invoice.Contact.Refresh()
            m_Events.FireRefreshContactScreen(m_Invoice.Contact)
        End If

    End Function

    ''' <summary>
    ''' Runs both when ContactAccounts1 raises ClearContact and when called directly. The ledger
    ''' decides whether a customer or a supplier is put on the invoice before the invoice itself is
    ''' cleared.
    ''' </summary>
    Private Sub ClearContact() Handles ContactAccounts1.ClearContact
        'reset to the nominal dummy account
        If InvoiceLedger = eInvoiceLedger.invoiceSales Then
            m_Account = g_AppIFin.CustomerMasterList.Item("")
            m_Invoice.Contact = New cCustomer(m_ConnectionString)
        Else
            m_Account = g_AppIFin.SupplierMasterList.Item("")
            m_Invoice.Contact = New cSupplier(m_ConnectionString)
        End If
        Call ClearInvoice()

    End Sub

    ''' <summary>
    ''' Checks, posts and accounts for one invoice. Each check that fails shows a message and stops
    ''' posting. Only a post that returns an invoice id adds to the batch totals and advances the
    ''' batch counter.
    ''' </summary>
    Private Sub SaveInvoice()
        Dim bNewBatchNo As Boolean
        Dim PostingResult As Integer
        Dim grdRow As Infragistics.Win.UltraWinGrid.UltraGridRow
        Dim sRef As String
        Dim Purchase As cPurchaseInvoice
        Dim tl As cTransactionLine

        m_ErrorOccurred = False

        Try
            ' Refreshing first makes sure the account details used for posting are current. Any
            ' failure here is treated as the company having been removed.
            Call RefreshContacts()

        Catch ex As Exception
            MessageBox.Show("The selected company no longer exists", "Save Invoice", MessageBoxButtons.OK, MessageBoxIcon.Error)
            m_ErrorOccurred = True
            Exit Sub
        End Try

        With Me.ContactAccounts1
            ' A typed account code that matches no row in the combo leaves SelectedRow empty, so
            ' the save stops.
            If .UltraCombo1.SelectedRow Is Nothing Then
                MessageBox.Show("You have entered an invalid Account Code", "Invalid Account Code", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                m_ErrorOccurred = True
                Exit Sub
            End If
        End With

        ' Check date has not been altered to a closed/historical period
        If Not BRAROZO.SME.Functions.Functions.ValidatePostingDate(dtpInvDate.DateTime, "Save Invoice") Then
            m_ErrorOccurred = True
            Exit Sub
        End If

        ' A positive total always passes this check, while a credit-note subtype passes with any
        ' total. For example, -50 passes for an original CREDIT_NOTE but shows the negative-total
        ' message for any other subtype.
        If m_Invoice.BaseInvoiceTotal > 0 Or m_OriginalInvoiceSubType = InvoiceSubType.CREDIT_NOTE Or m_OriginalInvoiceSubType = InvoiceSubType.JOURNAL_CREDIT_NOTE Then

            If m_Invoice.Contact.ContactID > 0 Then

                If Not dtpInvDate.Value Is Nothing Then

                    ' Only the first grid row is checked for a nominal code and a VAT code before
                    ' posting.
                    grdRow = grdInvoice.GetRow(0)

                    If Not grdRow Is Nothing Then

                        If grdRow.Cells(KEY_NOMCODE).Text.Length > 0 Then

                            If grdRow.Cells(KEY_VATCODE).Text.Length > 0 Then

                                If Mode <> eMode.Mode_Modify Then

                                    'creating a new invoice
                                    'Modifying invoice is done by creating a credit note and new invoice with the same batch number
                                    If m_nBatchNo = 0 Then
                                        If InvoiceLedger = eInvoiceLedger.invoiceSales Then
                                            m_nBatchNo = g_AppIFin.LookupCodes.Counters.SalesCount
                                        Else
                                            m_nBatchNo = g_AppIFin.LookupCodes.Counters.PurchCount
                                        End If
                                        bNewBatchNo = True
                                    End If
                                ElseIf m_OriginalInvoice.InvoiceID = Me.InvoiceID Then
                                    ' The reversal posts under the original's date. Once a period end
                                    ' has closed its period, posting refuses it, after the original has
                                    ' been marked paid.
                                    If m_OriginalInvoice.PeriodID <> 0 And m_OriginalInvoice.PeriodID < IIf(InvoiceLedger = eInvoiceLedger.invoiceSales, g_AppIFin.CurrentSalesPeriodID, g_AppIFin.CurrentPurchasePeriodID) Then
                                        ' For example, an original in period 7 with the ledger's
                                        ' current period at 9 stops here, while period 9 or period
                                        ' 0 continues.
                                        System.Windows.Forms.MessageBox.Show("An invoice from a closed period cannot be modified.", "Closed Period", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                        m_ErrorOccurred = True
                                        Exit Sub
                                    End If
                                    'Get the batch number of the original invoice
                                    sRef = g_AppIFin.GetInvoiceBatchRef(m_OriginalInvoice.InvoiceID)
                                    ' The replacement invoice posts under the original's batch
                                    ' number, and the original is reversed before the new post.
                                    m_nBatchNo = GetBatchNoFromRef(sRef)
                                    ReverseOutOriginalInvoice()
                                End If

                                If InvoiceLedger = eInvoiceLedger.invoiceSales Then
                                    ' Posting returns a result code, where 1 means a closed
                                    ' period, as handled below.
                                    PostingResult = g_AppIFin.PostManualSalesInvoice(CType(m_Invoice, cSalesInvoice), m_nBatchNo, False)
                                Else
                                    If Me.chkIsPurchaseService.Checked = True Then
                                        ' Purchase of a service: calculate the VAT of each line from its VAT rate
                                        Purchase = CType(m_Invoice, cPurchaseInvoice)
                                        For Each tl In Purchase.Lines
                                            ' For a purchased service, the entered VAT is replaced
                                            ' by the rate-based amount. For example, a net of 200
                                            ' at rate 20 gives 40.
                                            tl.BaseVat = tl.BaseNet * (tl.VATRate / 100)
                                            ' Purchase invoice to be updated to posting ledger as "Purchase Invoices"
                                            tl.PostingLedger = VatLedger.PurchasInvoices
                                        Next
                                    End If
                                    PostingResult = g_AppIFin.PostPurchaseInvoice(CType(m_Invoice, cPurchaseInvoice), m_nBatchNo, False)
                                End If

                                ' Focus moves to the date so the user can pick an open period and
                                ' save again.
                                If PostingResult = 1 Then
                                    'Cannot post to closed period
                                    System.Windows.Forms.MessageBox.Show("An invoice cannot be posted to a closed period." & Chr(13) & Chr(10) & "Please change the Transaction Date.", "Closed Period", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    Me.dtpInvDate.Focus()
                                    m_ErrorOccurred = True
                                Else

                                    ' Batch totals only grow once posting has given the invoice an
                                    ' id, and they keep adding up across saves until something
                                    ' else resets them.
                                    If m_Invoice.InvoiceID <> 0 Then
                                        m_dblBatchVAT += m_Invoice.BaseVatTotal
                                        m_dblBatchNet += m_Invoice.BaseInvoiceNet
                                        DisplayBatchTotals()
                                    End If

                                    ' The counter is increased and saved only after a new batch
                                    ' number has produced a posted invoice, so a failed post
                                    ' leaves the stored counter unchanged.
                                    If bNewBatchNo = True Then
                                        If m_Invoice.InvoiceID <> 0 Then
                                            If InvoiceLedger = eInvoiceLedger.invoiceSales Then
                                                g_AppIFin.LookupCodes.Counters.SalesCount += 1
                                            Else
                                                g_AppIFin.LookupCodes.Counters.PurchCount += 1
                                            End If
                                            g_AppIFin.LookupCodes.Counters.Save()
                                            bNewBatchNo = False
                                        End If
                                    End If

                                    ' Account details are refreshed after posting so the contact
                                    ' screen shows the new balance, and nominal views are then
                                    ' told to refresh.
                                    RefreshContacts()

                                    m_Events.FireNominalListViewRefresh()

                                End If
                            Else
                                MessageBox.Show("A VAT Code has not been entered.", "Save Invoice", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                m_ErrorOccurred = True
                            End If
                        Else
                            MessageBox.Show("A Nominal Code has not been entered.", "Save Invoice", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            m_ErrorOccurred = True
                        End If
                    Else
                        MessageBox.Show("No Invoice to post.", "Invoicing", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                Else
                    MessageBox.Show("The Invoice Date has not been entered.", "Save Invoice", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    m_ErrorOccurred = True
                End If
            Else
                MessageBox.Show("An Account has not been entered.", "Save Invoice", MessageBoxButtons.OK, MessageBoxIcon.Error)
                m_ErrorOccurred = True
            End If
        Else

            If m_Invoice.BaseInvoiceTotal < 0 Then
                MessageBox.Show("Invoices and credit notes cannot have negative totals", "Save Invoice", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

            If m_Invoice.BaseInvoiceTotal = 0 Then
                MessageBox.Show("Invoices and credit notes cannot have zero totals", "Save Invoice", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

            m_ErrorOccurred = True
        End If

        ' The handler is detached while the service checkbox is reset and hidden, so that reset
        ' does not run chkIsPurchaseService_CheckedChanged. This reset runs on every path except
        ' the early exits above.
        RemoveHandler Me.chkIsPurchaseService.CheckedChanged, AddressOf chkIsPurchaseService_CheckedChanged
        Me.chkIsPurchaseService.Checked = False
        Me.chkIsPurchaseService.Visible = False
        AddHandler Me.chkIsPurchaseService.CheckedChanged, AddressOf chkIsPurchaseService_CheckedChanged
    End Sub


    ''' <summary>
    ''' Shows the running batch totals with the "N" format, for example 1234.5 as 1,234.50 under an
    ''' English culture. Gross is VAT plus net.
    ''' </summary>
    Private Sub DisplayBatchTotals()
        Me.txtBatchNet.Text = m_dblBatchNet.ToString("N")
        Me.txtBatchVAT.Text = m_dblBatchVAT.ToString("N")
        Me.txtBatchGross.Text = (m_dblBatchVAT + m_dblBatchNet).ToString("N")
    End Sub

End Class
