' Handles printing an invoice and applying grid edits and drop-down picks to the lines of the
' invoice held in m_Invoice. PrintInvoice builds a Crystal Reports document through InvoiceReport
' and opens it in a single-instance generic form. StockLevelsOK is a yes/no gate that warns when a
' line would take a bin's stock below zero. The selection handlers and Update*Column methods write
' the picked or typed value into the matching line, then refresh the grid or recalculate totals
' and the VAT summary.
Imports BRAROZO.SME.Invoice.UI.Win.Invoicing
Imports BRAROZO.SME.Codes
Imports BRAROZO.SME.Codes.UI.Win
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Financials.Win.Tools
Imports BRAROZO.SME.Financials.Win.Events
Imports BRAROZO.SME.Ledger
Imports BRAROZO.SME.UI.Win
Imports BRAROZO.SME.Contact
Imports BRAROZO.SME.Functions
Imports BRAROZO.SME.Financials.Win.WinManager
Imports BRAROZO.SME.Stock
Imports BRAROZO.SME.Stock.UI.Win
Imports BRAROZO.SME.Reports.UI.Win
Imports BRAROZO.SME.Ledger.UI.Win
Imports BRAROZO.SME.UI.Win.ExtendedControlsVB

Partial Public Class TradingInvoice
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Chooses goods or service layout from the form's invoice format, then sets the document title
    ''' parameter from the invoice subtype. When batch printing is on and the document is not a
    ''' quotation, the single invoice ID is replaced by a batch reference, so the window title then
    ''' reads "Invoice: 0".
    ''' </summary>
    Private Sub PrintInvoice(ByVal nInvoiceID As Integer)


        Dim nInvType As InvoiceType
        If InvoiceFormat = eInvoiceFormat.invoiceTrading Then
            nInvType = SME.InvoiceType.Goods
        Else
            nInvType = SME.InvoiceType.Service
        End If

        Dim rep As New CrystalDecisions.CrystalReports.Engine.ReportDocument
        Dim nAddressPosition As Integer
        Dim strAddress As String

        strAddress = g_AppIFin.CurrentCompany.addressId

        ' A blank, whitespace-only or "0" address ID maps to position 0; any other value goes
        ' through CInt, so "3" gives 3 and a non-numeric value throws.
        If strAddress Is Nothing OrElse strAddress.Trim.Length = 0 Or strAddress = "0" Then
            nAddressPosition = 0
        Else
            nAddressPosition = CInt(strAddress)
        End If

        Dim reportWindow As ReportViewerControl
        Dim strBatchNo As String
        ' Batch printing selects by batch number instead of ID, e.g. m_nBatchNo 42 gives "S42".
        ' Outside this branch strBatchNo stays Nothing when passed to the report.
        If g_AppIFin.PrintInvoicesBatch And (m_Invoice.SubType <> InvoiceSubType.Quotation) Then
            nInvoiceID = 0
            strBatchNo = "S" & CStr(m_nBatchNo)
        End If

        ' The flag passed after the logo setting is the inverse of PrePrintedInvoices.
        Dim oReport As New InvoiceReports.InvoiceReport(Me.ConnectString, rep, nInvoiceID, strBatchNo, nInvType, g_AppIFin.CompanyLogoInv, True, Not g_AppIFin.PrePrintedInvoices, nAddressPosition, g_AppIFin.InvoiceMarginLeft, g_AppIFin.InvoiceMarginTop, g_AppIFin.AddressPositionInvoice)

        Select Case m_Invoice.SubType
            Case InvoiceSubType.CreditNote
                rep.SetParameterValue("pfDocument", "Credit Note")
            Case InvoiceSubType.Quotation
                rep.SetParameterValue("pfDocument", "Quotation")
            Case Else
                rep.SetParameterValue("pfDocument", "Invoice")
        End Select

        rep.SetParameterValue("pfFooter", g_AppIFin.InvoiceFooter.Trim)
        reportWindow = New ReportViewerControl(rep)

        m_oForms.CreateForm(reportWindow, _
            "Generic", _
            "Invoice: " & CStr(nInvoiceID), _
            GenericForm.genTabs.Introduction, _
            GenericForm.genTabs.ShowAllTabs, _
            "NO GUID", _
            DuplicateFormTypes.singleInstance)

    End Sub

    ''' <summary>
    ''' Keeps only one narrative on the invoice: drops the first existing entry, if there is one,
    ''' and then adds the text box contents. With an empty list nothing is removed.
    ''' </summary>
    Private Sub SetNarrative()
        If m_Invoice.Narrative.Count > 0 Then
            m_Invoice.Narrative.RemoveAt(0)
        End If
        m_Invoice.AddNarrative("", txtNarrative.Text)

    End Sub

    ''' <summary>
    ''' Returns True when posting may go ahead. The check runs only when stock-level checking is on
    ''' and the subtype is neither CreditNote nor Unknown, and only for lines with both a bin and a
    ''' stock item whose IDs are positive.
    ''' </summary>
    Private Function StockLevelsOK() As Boolean
        Dim nQuantity As Double
        Dim bFirst As Boolean
        Dim blnOkToPost As Boolean

        If g_AppIFin.CheckStockLevels _
        And (m_Invoice.SubType <> InvoiceSubType.CreditNote _
        And m_Invoice.SubType <> InvoiceSubType.Unknown) Then

            Dim oStockLevel As cStockLevel
            Dim oLine As Object
            bFirst = True

            For Each oLine In m_Invoice.Lines
                If Not (oLine.Bin Is Nothing) And Not (oLine.Stock Is Nothing) Then
                    If (oLine.Bin.BinID > 0) And (oLine.Stock.StockID > 0) Then
                        oStockLevel = New cStockLevel(m_ConnectionString)
                        oStockLevel.StockID = oLine.Stock.StockID
                        oStockLevel.Bin.BinID = oLine.Bin.BinID
                        oStockLevel.Refresh()

                        ' Service invoices count each line as one unit whatever quantity it holds.
                        If Me.InvoiceFormat = eInvoiceFormat.invoiceTrading Then
                            nQuantity = oLine.Quantity
                        Else
                            nQuantity = 1
                        End If

                        ' Example: a current level of 3 and a quantity of 5 gives -2, so this line
                        ' triggers the warnings.
                        If oStockLevel.CurrentLevel - nQuantity < 0 Then
                            ' The general warning appears only for the first short line. Answering
                            ' No for an invoice stops posting at once. Answering No for a
                            ' quotation leaves blnOkToPost False, skips the offer to list items,
                            ' and falls through to the per-item prompt below.
                            If bFirst Then
                                If m_Invoice.SubType = InvoiceSubType.Quotation Then
                                    If MessageBox.Show("There are stock items whose current stock levels will fall below zero if this Quotation is accepted and posted as an Invoice!" & vbCrLf & vbCrLf & "Would you like to the post the quotation anyway?", "Check Stock Levels", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = DialogResult.Yes Then
                                        blnOkToPost = True
                                    End If
                                Else
                                    If MessageBox.Show("There are stock items whose current stock levels will fall below zero if this invoice is posted!" & vbCrLf & vbCrLf & "Would you like to the post the invoice anyway?", "Check Stock Levels", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = DialogResult.Yes Then
                                        blnOkToPost = True
                                    Else
                                        Return False
                                    End If
                                End If

                                If blnOkToPost Then
                                    ' Declining the item list accepts the whole invoice
                                    ' immediately, so later lines are not checked.
                                    If MessageBox.Show("Would you like to see the indivdual items of stock that will fall below zero" & vbCrLf & "if this invoice is posted?", "Check Stock Levels", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                                        Return True
                                    End If
                                End If

                                bFirst = False

                            End If
                            oLine.Stock.Refresh()
                            ' Shown for each short line after the first decision. Any No here
                            ' returns False so the user can edit the invoice.
                            If MessageBox.Show("Stock Code '" & oLine.Stock.Code & "' currently has " & CStr(oStockLevel.CurrentLevel) & " items in stock, but you have entered " & CStr(nQuantity) & " items for this code on this invoice." & vbCrLf & vbCrLf & "Would you like to continue posting the invoice?  (Choose No to edit the invoice)", "Check Stock Levels", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = DialogResult.No Then
                                Return False
                            End If

                        End If
                    End If
                End If
            Next

        End If

        Return True

    End Function

    ''' <summary>
    ''' Does nothing unless the parent form is the active one. Otherwise it puts the bin chosen in
    ''' BinDropDown1 on the line under the grid's active row, located by ListIndex. The cBin created
    ''' first is replaced by the drop-down's object.
    ''' </summary>
    Protected Sub StockBinSelectedHandler()
        Dim oTmpLine As Object

        If Not m_oFuncs.checkIfActive(Me.ParentForm, Me.ParentForm.ParentForm, m_oForms) Then
            Exit Sub
        End If

        Dim oBin As New cBin
        If InvoiceFormat = eInvoiceFormat.invoiceService Then
            oTmpLine = DirectCast(m_Invoice.Lines.Item(Me.grdInvoice.ActiveRow.ListIndex), cServiceLine)
        Else
            oTmpLine = DirectCast(m_Invoice.Lines.Item(Me.grdInvoice.ActiveRow.ListIndex), cGoodsLine)
        End If

        oBin = Me.BinDropDown1.setBinBO

        oTmpLine.Bin = oBin

    End Sub

    Protected Sub NomAccountSelectedHandler()
        ' A one-shot suppression flag: when set, it is cleared and this single event is ignored.
        If m_DisableNomCodeSelectedEvent Then
            m_DisableNomCodeSelectedEvent = False
            Exit Sub
        End If

        Dim oTmpLine As Object


        ' Creates the window manager on first use so the active-form check below can run.
        If m_oForms Is Nothing Then
            m_oForms = New finWindowsManager(Me.ParentForm)
        End If

        If Not Me.ParentForm Is Nothing Then
            If m_oForms.ActiveGenericForm Is Me.ParentForm Then
                If Not grdInvoice.ActiveRow Is Nothing Then

                    Dim oNomAcct As cNominalAccount = Me.NomCodeDropDown1.SetNomAccount

                    ' This handler locates the line by the row's Index, while the VAT handler uses
                    ' ListIndex.
                    oTmpLine = m_Invoice.Lines.Item(grdInvoice.ActiveRow.Index)

                    oTmpLine.NominalAccount = oNomAcct

                    ' The VAT code follows the customer's EEC code: "GB" takes the VAT code held
                    ' on the chosen nominal account, "XX" takes code 7, and every other code takes
                    ' code 8.
                    If m_Customer.EECCode.Code = "GB" Then
                        oTmpLine.VATCode = g_AppIFin.GetVatCode(oTmpLine.NominalAccount.VATCode)
                    ElseIf m_Customer.EECCode.Code = "XX" Then
                        oTmpLine.VATCode = g_AppIFin.GetVatCode(7)
                    Else
                        oTmpLine.VATCode = g_AppIFin.GetVatCode(8)
                    End If

                    m_Invoice.Lines(grdInvoice.ActiveRow.Index) = oTmpLine

                    ' RefreshDisplay repaints the rows and FireInitializeRow raises InitializeRow
                    ' again for each row, so derived cell values are rebuilt from the updated
                    ' lines.
                    grdInvoice.Rows.Refresh(Infragistics.Win.UltraWinGrid.RefreshRow.RefreshDisplay)
                    grdInvoice.Rows.Refresh(Infragistics.Win.UltraWinGrid.RefreshRow.FireInitializeRow)
                    DisplayInvoiceLineIndCodes()
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Applies the VAT code picked in VATCodeDropDown1 to the active row's line, but only when the
    ''' parent form is the active generic form and a row is active.
    ''' </summary>
    Protected Sub VATCodeSelectedHandler()

        If m_oForms Is Nothing Then
            m_oForms = New finWindowsManager(Me.ParentForm)
        End If

        If Not Me.ParentForm Is Nothing Then
            If m_oForms.ActiveGenericForm Is Me.ParentForm Then
                If Not grdInvoice.ActiveRow Is Nothing Then

                    Dim oVATCode As cVATCode = Me.VATCodeDropDown1.SetVATCode
                    Dim oTmpLine As Object

                    oTmpLine = m_Invoice.Lines.Item(grdInvoice.ActiveRow.ListIndex)

                    oTmpLine.VATCode = oVATCode
                    ' Set after the new code is assigned, so the line's VAT amount is reset to the
                    ' default the line reports once that code is in place, and any previous manual
                    ' amount is replaced.
                    oTmpLine.BaseVAT = oTmpLine.DefaultVATAmount

                    m_Invoice.Lines(grdInvoice.ActiveRow.ListIndex) = oTmpLine

                    grdInvoice.Rows.Refresh(Infragistics.Win.UltraWinGrid.RefreshRow.RefreshDisplay)
                    grdInvoice.Rows.Refresh(Infragistics.Win.UltraWinGrid.RefreshRow.FireInitializeRow)
                    DisplayInvoiceLineIndCodes()

                    'called here so that the VAT summary panel is refreshed
                    'as the customer VAT status may have changed affecting the amount of VAT
                    DisplayInvoiceTotals()

                End If
            End If
        End If
    End Sub

    Private Sub UpdateStockCodeColumn(ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs)

    End Sub

    Private Sub UpdateStockDescColumnXXXX(ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs)
        Dim cCmdLine As New cServiceLine(g_AppIFin.ConnectionBroker, VatLedger.Sales)

    End Sub

    ''' <summary>
    ''' Rounds the line's price and quantity to four decimal places (1.234567 becomes 1.2346) before
    ''' recalculating the line total, the invoice totals and the VAT summary, in that order.
    ''' </summary>
    Private Sub UpdatePriceAndQuantityColumn(ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs)
        Dim oTmpLine As Object

        If Me.InvoiceFormat = eInvoiceFormat.invoiceService Then
            oTmpLine = DirectCast(m_Invoice.Lines.Item(e.Cell.Row.Index), cServiceLine)
        Else
            oTmpLine = DirectCast(m_Invoice.Lines.Item(e.Cell.Row.Index), cGoodsLine)
        End If

        oTmpLine.Price = Math.Round(oTmpLine.Price, 4)
        oTmpLine.Quantity = Math.Round(oTmpLine.Quantity, 4)

        CalculateLineTotal(oTmpLine)

        DisplayInvoiceTotals()
        RefreshVATSummary()

    End Sub

    Private Sub UpdateAmountColumn(ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs)
        Dim oTmpLine As Object

        If Me.InvoiceFormat = eInvoiceFormat.invoiceService Then
            oTmpLine = DirectCast(m_Invoice.Lines.Item(e.Cell.Row.Index), cServiceLine)
        Else
            oTmpLine = DirectCast(m_Invoice.Lines.Item(e.Cell.Row.Index), cGoodsLine)
        End If

        ' The price is taken straight from the edited cell, and CDbl throws if the value is not
        ' numeric. The line total is then recalculated before the invoice totals.
        oTmpLine.Price = CDbl(e.Cell.Value)
        CalculateLineTotal(oTmpLine)

        DisplayInvoiceTotals()
        RefreshVATSummary()
    End Sub

    Private Sub UpdateNomCodeColumn(ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs)
        Dim NomAcct As cNominalAccount
        Dim oTmpLine As cTransactionLine

        ' Looks up the account by the typed cell value. If no account is found the line keeps its
        ' previous nominal account.
        NomAcct = g_AppIFin.GetNominalAccount(e.Cell.Value)
        If Not NomAcct Is Nothing Then
            oTmpLine = m_Invoice.Lines.Item(e.Cell.Row.Index)
            oTmpLine.NominalAccount = NomAcct
        End If

    End Sub

    Private Sub UpdateUnitCodeColumn(ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs)
        Dim oTmpLine As Object


        ' Units apply only to trading invoices. On service invoices, or when the unit code is not
        ' found, the line is left unchanged.
        If Me.InvoiceFormat = eInvoiceFormat.invoiceTrading Then
            Dim CodeStockUnit As cStockUnit
            CodeStockUnit = g_AppIFin.GetStockUnit(e.Cell.Value)
            If Not CodeStockUnit Is Nothing Then
                oTmpLine = DirectCast(m_Invoice.Lines.Item(e.Cell.Row.Index), cGoodsLine)
                oTmpLine.Units = CodeStockUnit

            End If
        End If
    End Sub

End Class
