' Keeps a manual invoice's grid, its transaction lines and its on-screen totals in step. Grid
' keypresses are filtered per column, and closing a code dropdown sends the edit to a column
' routine. That routine takes the line at the edited row's index from m_Invoice.Lines, sets its
' account or VAT code, recalculates VAT and gross, stores it back and redisplays the invoice
' totals. Choosing a contact loads it into m_Account and m_Invoice. It starts fresh lines when the
' contact changes. SetAsActiveWindow builds the invoicing toolbar on first activation and rebuilds
' it from the saved tool collections afterwards.
Imports BRAROZO.SME.Ledger.UI.Win
Imports BRAROZO.SME.Codes.UI.Win
Imports BRAROZO.SME.Financials.Win.WinManager
Imports BRAROZO.SME.Financials.Win.Tools
Imports BRAROZO.SME.Contact
Imports BRAROZO.SME.Functions
Imports BRAROZO.SME.UI.Win

Partial Public Class ManualInvoice
    Inherits System.Windows.Forms.UserControl

#Region " Global Variables "
#End Region
#Region " Event Handlers "

    ''' <summary>
    ''' After the column's update, unless the tab key already moved focus, the grid steps back one
    ''' cell and forward again, then enters edit mode, so the same cell ends up active and editable.
    ''' m_bTabKeyHandled is cleared at the end of every close-up, whichever column it was.
    ''' </summary>
    Private Sub grdInvoice_AfterCellListCloseUp(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs) Handles grdInvoice.AfterCellListCloseUp
        If UCase(e.Cell.Column.Key) = KEY_NOMCODE Then
            UpdateNomCodeColumn(e)
            If m_bTabKeyHandled = False Then
                grdInvoice.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.PrevCellByTab)
                grdInvoice.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.NextCellByTab)
                grdInvoice.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode)
            End If
        ElseIf UCase(e.Cell.Column.Key) = KEY_VATCODE Then
            UpdateVATCodeColumn(e)
            If m_bTabKeyHandled = False Then
                grdInvoice.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.PrevCellByTab)
                grdInvoice.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.NextCellByTab)
                grdInvoice.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode)
            End If
        ElseIf UCase(e.Cell.Column.Key) = KEY_DISPLAY_INDCODE Then
            UpdateIndCodeColumn(sender, e)
            If m_bTabKeyHandled = False Then
                grdInvoice.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.PrevCellByTab)
                grdInvoice.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.NextCellByTab)
                grdInvoice.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode)
            End If
        End If

        'Reset tab key flag...
        m_bTabKeyHandled = False
    End Sub
    ''' <summary>
    ''' Setting e.Handled to True stops the character reaching the cell, so each validator's result
    ''' decides whether the key is accepted. The nominal column is filtered only while the dropdown
    ''' displays ANALYSISCODE. With no active cell every key passes. ActiveCell is read late-bound
    ''' from an Object sender.
    ''' </summary>
    Private Sub grdInvoice_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles grdInvoice.KeyPress
        If sender.ActiveCell Is Nothing = False Then
            If UCase(sender.ActiveCell.Column.Key) = KEY_NOMCODE Then
                If NomCodeDropDown1.ultraDropNom.DisplayMember = "ANALYSISCODE" Then
                    e.Handled = m_Funcs.ValidateNominalCodeInputChar(e.KeyChar)
                End If
            ElseIf UCase(sender.ActiveCell.Column.Key) = KEY_VATCODE Then
                e.Handled = m_Funcs.ValidateVATCodeInputChar(e.KeyChar)
            ElseIf UCase(sender.ActiveCell.Column.Key) = KEY_BASENET Then
                e.Handled = m_Funcs.ValidateNumericInputChar(e.KeyChar, True)
            ElseIf UCase(sender.ActiveCell.Column.Key) = KEY_BASEVAT Then
                e.Handled = m_Funcs.ValidateNumericInputChar(e.KeyChar, True)
            End If
        End If
    End Sub

#End Region

#Region "Column updates"

    ''' <summary>
    ''' On a normal invoice the VAT code follows SetDefaultVatCode. On an opening balance it is
    ''' chosen here instead. Example: cash accounting on, the purchase-service box hidden and an
    ''' account EEC code of "FR" give GetVatCode(8). The same case with "GB" gives GetVatCode(1).
    ''' </summary>
    Private Sub UpdateNomCodeColumn(ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs)
        Dim thisLine As cTransactionLine = New cTransactionLine
        ' The grid row index is used directly as the index into m_Invoice.Lines, so grid rows and
        ' invoice lines must stay in the same order.
        thisLine = m_Invoice.Lines(e.Cell.Row.Index)
        With thisLine
            .NominalAccount = g_AppIFin.GetNominalAccount(e.Cell.Value)
            If OpeningBalance = False Then
                Me.SetDefaultVatCode(thisLine)
            Else
                If g_AppIFin.CashAccounting Then
                    If chkIsPurchaseService.Visible = True And chkIsPurchaseService.Checked = True Then
                        .VATCode = g_AppIFin.GetVatCode(1)
                    Else
                        If m_Account.EECCode.Code = "GB" Then
                            .VATCode = g_AppIFin.GetVatCode(1)
                        ElseIf m_Account.EECCode.Code = "XX" Then
                            .VATCode = g_AppIFin.GetVatCode(7)
                        Else
                            .VATCode = g_AppIFin.GetVatCode(8)
                        End If
                    End If
                Else
                    If chkIsPurchaseService.Visible = True And chkIsPurchaseService.Checked = True Then
                        .VATCode = g_AppIFin.GetVatCode(1)
                    Else
                        .VATCode = g_AppIFin.GetVatCode(Codes.cVATCode.enumVATCode.OUTSCOPE)
                    End If
                End If
            End If
        End With
        m_Invoice.Lines(e.Cell.Row.Index) = thisLine
    End Sub

    ''' <summary>
    ''' A net amount change recalculates VAT from the line's default, discarding any VAT typed
    ''' earlier.
    ''' </summary>
    Private Sub UpdateBaseNetAmount(ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs)
        Dim thisLine As cTransactionLine = New cTransactionLine
        thisLine = m_Invoice.Lines(e.Cell.Row.Index)
        CalculateLineTotals_DefaultVAT(thisLine)
        m_Invoice.Lines(e.Cell.Row.Index) = thisLine
    End Sub

    ''' <summary>
    ''' A VAT amount change keeps the typed VAT and only rebuilds the gross.
    ''' </summary>
    Private Sub UpdateBaseVATAmount(ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs)
        Dim thisLine As cTransactionLine = New cTransactionLine
        thisLine = m_Invoice.Lines(e.Cell.Row.Index)
        CalculateLineTotals_ModifiedVAT(thisLine)
        m_Invoice.Lines(e.Cell.Row.Index) = thisLine
    End Sub

    Private Sub UpdateVATCodeColumn(ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs)
        Dim thisLine As cTransactionLine = New cTransactionLine
        thisLine = m_Invoice.Lines(e.Cell.Row.Index)
        With thisLine
            .VATCode = g_AppIFin.GetVatCode(e.Cell.Value)
            CalculateLineTotals_DefaultVAT(thisLine)
        End With
        m_Invoice.Lines(e.Cell.Row.Index) = thisLine
    End Sub

    ''' <summary>
    ''' Example: net 100 with DefaultVatAmount 20 gives VAT 20 and gross 120. If the
    ''' purchase-service box is visible and checked, VAT becomes 0 and gross 100. A hidden box
    ''' counts as unchecked. Totals are then recalculated for the whole invoice, not just this line.
    ''' </summary>
    Private Sub CalculateLineTotals_DefaultVAT(ByVal Line As cTransactionLine)
        If chkIsPurchaseService.Visible Then
            If chkIsPurchaseService.Checked = False Then
                Line.BaseVat = Line.DefaultVatAmount
                Line.BaseGross = Line.BaseNet + Line.BaseVat
            Else
                Line.BaseVat = 0
                Line.BaseGross = Line.BaseNet
            End If
        Else
            Line.BaseVat = Line.DefaultVatAmount
            Line.BaseGross = Line.BaseNet + Line.BaseVat
        End If
        DisplayInvoiceTotals()
    End Sub

    ''' <summary>
    ''' Gross is net plus whatever VAT the line already holds, for example 100 + 17.50 = 117.50.
    ''' </summary>
    Private Sub CalculateLineTotals_ModifiedVAT(ByVal Line As cTransactionLine)
        Line.BaseGross = Line.BaseNet + Line.BaseVat
        DisplayInvoiceTotals()
    End Sub

    ''' <summary>
    ''' For purchase invoices m_Invoice is read through a cPurchaseInvoice variable before
    ''' totalling. Other ledgers total m_Invoice directly. Both paths format with INV_VALUE_FORMAT.
    ''' </summary>
    Private Sub DisplayInvoiceTotals()
        Dim thisPurchInvoice As cPurchaseInvoice

        If Me.InvoiceLedger = eInvoiceLedger.invoicePurchase Then
            thisPurchInvoice = m_Invoice
            thisPurchInvoice.TotalInvoice()
            txtNetTotal.Text = Format(thisPurchInvoice.BaseInvoiceNet, INV_VALUE_FORMAT)
            txtVATTotal.Text = Format(thisPurchInvoice.BaseVatTotal, INV_VALUE_FORMAT)
            txtInvTotal.Text = Format(thisPurchInvoice.BaseInvoiceTotal, INV_VALUE_FORMAT)
        Else
            m_Invoice.TotalInvoice()
            txtNetTotal.Text = Format(m_Invoice.BaseInvoiceNet, INV_VALUE_FORMAT)
            txtVATTotal.Text = Format(m_Invoice.BaseVATTotal, INV_VALUE_FORMAT)
            txtInvTotal.Text = Format(m_Invoice.BaseInvoiceTotal, INV_VALUE_FORMAT)
        End If
    End Sub
#End Region

#Region " Account Selection Stuff "

    ''' <summary>
    ''' The window manager is created lazily. Nothing happens unless this control's parent form is
    ''' the manager's active generic form. m_LastContactCode is updated whenever that holds, even
    ''' when the sender is not ContactAccounts1.
    ''' </summary>
    Private Sub SelectContactAccount(ByVal sender As Object)
        ' If form not shown, parent will be nothing...
        If m_oForms Is Nothing Then
            m_oForms = New finWindowsManager(Me.ParentForm)
        End If
        If Not Me.ParentForm Is Nothing Then
            If m_oForms.ActiveGenericForm Is Me.ParentForm Then

                Dim bPerformChecks As Boolean = True

                If sender Is ContactAccounts1 Then
                    Call LoadAccount(ContactAccounts1.ContactCode)
                    ' Example: after "A01", picking "A01" again keeps its lines, while picking
                    ' "B02" clears them to one default line. An invoice with no lines always gets
                    ' a default line.
                    If m_Invoice.Lines.Count = 0 Or (Not m_LastContactCode = ContactAccounts1.ContactCode) Then
                        m_Invoice.Lines.Clear()
                        AddDefaultInvoiceLine()
                        ' Refreshing with FireInitializeRow makes the grid reinitialise its rows
                        ' for the replaced line list before the ind codes are shown.
                        grdInvoice.Rows.Refresh(Infragistics.Win.UltraWinGrid.RefreshRow.FireInitializeRow)
                        DisplayInvoiceLineIndCodes()
                    End If
                    ' Focus moves past the contact picker only when the parent holds other
                    ' controls.
                    If Me.Parent.Controls.Count > 1 Then
                        'if  only one (this one) no need to set focus
                        ' as we ought to have been set to it anyway...
                        Me.Parent.SelectNextControl(ContactAccounts1, True, True, True, True)
                    End If
                End If
                m_LastContactCode = ContactAccounts1.ContactCode
            End If
        End If

    End Sub

#End Region

#Region " General Code "


    ''' <summary>
    ''' The call only acts when the given form is this control's parent form and its name matches
    ''' one of the invoicing names. The first time, the toolbar is loaded and the shared tool
    ''' collections from CommonInvoiceFuncs are copied into local fields. On later activations the
    ''' toolbar is recreated from those copies.
    ''' </summary>
    Private Sub SetAsActiveWindow(ByVal ActiveForm As System.Windows.Forms.Form)
        Dim oFuncs As CommonInvoiceFuncs = New CommonInvoiceFuncs(g_AppIFin, Me.ParentForm)

        If Not Me.ParentForm Is ActiveForm Then
            Exit Sub
        Else
            If Me.ParentForm.Name.StartsWith("Manual Invoice") Or Me.ParentForm.Name = "Sales Manual Invoicing" = True _
            Or Me.ParentForm.Name = "Purchase Invoicing" = True _
            Or Me.ParentForm.Name.StartsWith("Purchase Invoice") Then
                If bLocalToolbarCreated = False Then
                    ' Need to create the sales invoicing toolbar...
                    oFuncs.LoadManualOrPurchaseInvoiceToolbar(Toolbar, ToolbarManager, Me.Mode)
                    gToolsToInsertColl = CommonInvoiceFuncs.gToolsToInsertColl
                    gNewPopupButtonsColl = CommonInvoiceFuncs.gNewPopupButtonsColl
                    bLocalToolbarCreated = True
                Else
                    oFuncs.CreateSpecificToolbar(gToolsToInsertColl, Nothing, gNewPopupButtonsColl, Toolbar, ToolbarManager)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' m_Account is built only on the first call: a new customer from the connection string for
    ''' sales, otherwise the supplier from the master list by code. Later calls reuse that object
    ''' and overwrite its ID and code from ContactAccounts1 before refreshing it.
    ''' </summary>
    Private Sub LoadAccount(ByVal sCode As String)
        Dim oCustomer As New cCustomer
        If m_Account Is Nothing Then
            If Me.InvoiceLedger = eInvoiceLedger.invoiceSales Then
                m_Account = New cCustomer(m_ConnectionString)
            Else
                m_Account = g_AppIFin.SupplierMasterList.Item(sCode)
            End If
        End If

        m_Account.ContactID = ContactAccounts1.ContactID
        m_Account.Code = ContactAccounts1.ContactCode
        m_Account.Refresh()
        m_Invoice.ConnectionBroker = g_AppIFin.ConnectionBroker
        m_Invoice.Contact.ContactID = m_Account.ContactID
        m_Invoice.Contact.Code = sCode
        ' The address scroll bar spans every address index, so three addresses give a range of 0
        ' to 2. With one address or none it is disabled.
        If m_Account.Addresses.Count > 1 Then
            hScrlAddresses.Enabled = True
            hScrlAddresses.Minimum = 0
            hScrlAddresses.Maximum = m_Account.Addresses.Count - 1
        Else
            'Reset scroll addresses bar code for when completing the OBs from EMU
            hScrlAddresses.Enabled = False
        End If
    End Sub
#End Region

End Class
