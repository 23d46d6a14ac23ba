' Handles keyboard and error events of the invoice line grid so that data entry moves from cell to
' cell while staying in edit mode. KeyDown sends F7 to inserting a blank line at the active row
' and F8 to switching the display column of the dropdown that belongs to the active column. Arrow,
' Enter and Tab keys commit the cell, move the cursor and re-enter edit mode, adding a default
' line when the cursor leaves the last row. KeyPress filters typed characters per column through
' the m_Funcs validators, and the Error handler uses bErrorReported as a toggle kept between calls
' to alternate between showing a message and cancelling.
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinGrid
Imports BRAROZO.SME.Ledger.UI.Win
Imports BRAROZO.SME.Stock
Imports BRAROZO.SME.Stock.UI.Win
Imports BRAROZO.SME.Contact
Imports BRAROZO.SME.Period
Imports BRAROZO.SME.Ledger
Imports BRAROZO.SME.Codes
Imports BRAROZO.SME.Codes.UI.Win
Imports BRAROZO.SME.UI.Win.ExtendedControlsVB
Imports BRAROZO.SME.Controls.Extended
Imports BRAROZO.SME.Financials
Imports BRAROZO.SME.Financials.Win
Imports BRAROZO.SME.Financials.Win.Events
Imports BRAROZO.SME.Functions
Imports BRAROZO.SME.Invoice

Partial Public Class TradingInvoice
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Each branch that moves the cursor follows the same order: exit edit mode so the typed value
    ''' is committed, perform the move, mark the key handled, then enter edit mode again on the new
    ''' cell.
    ''' </summary>
    Private Sub grdInvoice_KeyDown(ByVal sender As Object, _
                                   ByVal e As System.Windows.Forms.KeyEventArgs) _
                                   Handles grdInvoice.KeyDown

        Dim ctlGrid As Infragistics.Win.UltraWinGrid.UltraGrid
        Dim glLine As Object
        Dim iIndex As Integer
        Dim iKeyValue As Integer
        Dim sBasis, sColName As String

        ' The handler is only wired to grdInvoice, so sender is that grid.
        ctlGrid = CType(sender, Infragistics.Win.UltraWinGrid.UltraGrid)

        If e.KeyCode = Keys.F7 Then
            ' F7 does nothing when there is no active row.
            If ctlGrid.ActiveRow IsNot Nothing Then
                iIndex = ctlGrid.ActiveRow.Index
                ' The service format gets a cServiceLine and every other format a cGoodsLine, both
                ' created against the Sales VAT ledger.
                If InvoiceFormat = eInvoiceFormat.invoiceService Then
                    glLine = New cServiceLine(ConnectString, VatLedger.Sales)
                Else
                    glLine = New cGoodsLine(ConnectString, VatLedger.Sales)
                End If

                DefaultLineValues(glLine)
                ' Inserting at the active index places the new line before the active one; with
                ' the active row at index 2, the new line takes index 2 and the old line moves to
                ' 3.
                m_Invoice.Lines.Insert(iIndex, glLine)

                ' Edit mode is left before the refresh so that the grid redraws from
                ' m_Invoice.Lines, including the inserted line.
                ctlGrid.PerformAction(UltraWinGrid.UltraGridAction.ExitEditMode)
                ctlGrid.Rows.Refresh(RefreshRow.RefreshDisplay)
                ' Indicator codes are redrawn after every refresh that changes the rows, as in the
                ' Down, Enter and delete paths below.
                DisplayInvoiceLineIndCodes()
                ctlGrid.PerformAction(UltraWinGrid.UltraGridAction.EnterEditMode)
                e.Handled = True
                If ctlGrid.ActiveRow IsNot Nothing Then
                    ' The action is passed as a raw numeric value cast to UltraGridAction; after
                    ' it, the stock code cell of the active row becomes active and editing resumes
                    ' there.
                    ctlGrid.PerformAction(CType(34, UltraWinGrid.UltraGridAction))
                    ctlGrid.ActiveCell = grdInvoice.ActiveRow.Cells(KEY_STOCKCODE)
                    ctlGrid.PerformAction(UltraWinGrid.UltraGridAction.EnterEditMode)
                End If
            End If
        ElseIf e.KeyCode = Keys.F8 Then
            ' the user wishes to toggle the view in the dropdown
            ' between stock codes, and descriptions
            If ctlGrid.ActiveCell IsNot Nothing Then sColName = ctlGrid.ActiveCell.Column.Key
            ' Only the nominal, VAT and stock columns react to F8. Nominal and stock toggle
            ' between two display members, while VAT cycles CODE, DESCRIPTION, RATE and back to
            ' CODE.
            If sColName = KEY_NOMCODE Then
                If NomCodeDropDown1.ultraDropNom.DisplayMember = "ANALYSISCODE" Then
                    NomCodeDropDown1.SetDisplayMember("DESCRIPTION")
                Else
                    NomCodeDropDown1.SetDisplayMember("ANALYSISCODE")
                End If
            ElseIf sColName = KEY_VATCODE Then
                ' A display member other than these three leaves the VAT dropdown unchanged.
                Select Case VATCodeDropDown1.ultraDropVAT.DisplayMember
                    Case "CODE"
                        VATCodeDropDown1.SetDisplayMember("DESCRIPTION")
                    Case "DESCRIPTION"
                        VATCodeDropDown1.SetDisplayMember("RATE")
                    Case "RATE"
                        VATCodeDropDown1.SetDisplayMember("CODE")
                End Select
            ElseIf sColName = KEY_STOCKCODE Then
                If StockListDropDown1.cmbStock.DisplayMember = "CODE" Then
                    StockListDropDown1.SetDisplayMember("DESCRIPTION")
                Else
                    StockListDropDown1.SetDisplayMember("CODE")
                End If
            End If

        Else
            ' Every other key needs an active cell; without one the grid handles the key itself.
            If ctlGrid.ActiveCell IsNot Nothing Then

                iKeyValue = e.KeyValue

                Select Case iKeyValue
                    Case Keys.Up

                        ' While the dropdown is open, Up is left to the grid so it moves within
                        ' the list instead of between rows.
                        If Not ctlGrid.ActiveCell.DroppedDown Then
                            'Call the insert row function to commit the record.
                            ctlGrid.PerformAction(UltraWinGrid.UltraGridAction.ExitEditMode, False, False)

                            ctlGrid.PerformAction(UltraWinGrid.UltraGridAction.AboveCell, False, False)

                            ' Suppress the keypress so the grid won't process it
                            ' and cause an Index Out Of Bound Exception if the key
                            ' is held down
                            e.Handled = True

                            ' continue in edit mode
                            ctlGrid.PerformAction(UltraWinGrid.UltraGridAction.EnterEditMode, False, False)
                        End If
                    Case Keys.Down

                        ' Opening the stock dropdown here makes the check below false once the
                        ' list is shown, so Down then goes to the list rather than to the row
                        ' below.
                        If ctlGrid.ActiveCell.Column.Key = KEY_STOCKCODE Then
                            ctlGrid.ActiveCell.DroppedDown = True
                        End If

                        If Not ctlGrid.ActiveCell.DroppedDown Then

                            'Call the insert row function to commit the record.
                            ctlGrid.PerformAction(UltraWinGrid.UltraGridAction.ExitEditMode, False, False)

                            ' On the last row, Down first appends a default line so there is a row
                            ' to move into; with 3 rows and the active index at 2, a fourth line
                            ' is added and the cursor moves onto it.
                            If ctlGrid.ActiveRow.Index = ctlGrid.Rows.Count - 1 Then
                                AddDefaultInvoiceLine()
                                ctlGrid.Rows.Refresh(RefreshRow.RefreshDisplay)
                                DisplayInvoiceLineIndCodes()
                                ' Suppress the keypress so the grid won't process it
                                ' and cause an Index Out Of Bound Exception if the key
                                ' is held down
                                ctlGrid.PerformAction(UltraWinGrid.UltraGridAction.BelowCell, False, False)
                                ' A second action is passed as a raw numeric value after the move
                                ' below.
                                ctlGrid.PerformAction(CType(7, UltraWinGrid.UltraGridAction), False, False)
                            Else

                                ctlGrid.PerformAction(UltraWinGrid.UltraGridAction.BelowCell, False, False)
                            End If

                            ' The key is marked handled in both branches, whether or not a line
                            ' was added.
                            e.Handled = True

                            ' continue in edit mode
                            ctlGrid.PerformAction(UltraWinGrid.UltraGridAction.EnterEditMode, False, False)
                        End If

                    ' Right moves by tab order, so it steps to the next cell, crossing the row
                    ' end, rather than moving within the cell text.
                    Case Keys.Right
                        'Call the insert row function to commit the record.
                        ctlGrid.PerformAction(UltraWinGrid.UltraGridAction.ExitEditMode, False, False)
                        ctlGrid.PerformAction(UltraWinGrid.UltraGridAction.NextCellByTab, False, False)

                        ' Suppress the keypress so the grid won't process it
                        ' and cause an Index Out Of Bound Exception if the key
                        ' is held down
                        e.Handled = True

                        ' continue in edit mode
                        ctlGrid.PerformAction(UltraWinGrid.UltraGridAction.EnterEditMode, False, False)

                    ' Enter and Tab behave the same.
                    Case Keys.Enter, Keys.Tab
                        If ctlGrid.ActiveRow.Index = ctlGrid.Rows.Count - 1 Then

                            ' sBasis is the column that finishes a line: the indicator code for EC
                            ' sale customers, the VAT code on trading invoices, otherwise the
                            ' amount. Leaving that column on the last row without Shift appends a
                            ' line, so the NextCellByTab below has a row to go to.
                            If IsECSale(m_Customer) Then
                                sBasis = KEY_DISPLAY_INDCODE
                            ElseIf InvoiceFormat = eInvoiceFormat.invoiceTrading Then
                                sBasis = KEY_VATCODE
                            Else
                                sBasis = KEY_AMOUNT
                            End If
                            ' The column key is upper-cased before the comparison with sBasis.
                            If UCase(ctlGrid.ActiveCell.Column.Key) = sBasis Then
                                If Not e.Shift Then
                                    AddDefaultInvoiceLine()
                                    ctlGrid.Rows.Refresh(RefreshRow.RefreshDisplay)
                                    DisplayInvoiceLineIndCodes()
                                End If
                            End If
                        End If

                        ' Before the commit, the dropdown is reset to its code column and the
                        ' selected row's code is written into the cell, so the cell holds a code
                        ' even if F8 had switched the display to a description or rate.
                        If ctlGrid.ActiveCell.Column.Key = KEY_NOMCODE Then
                            NomCodeDropDown1.SetDisplayMember("ANALYSISCODE")
                            If NomCodeDropDown1.ultraDropNom.SelectedRow IsNot Nothing Then
                                ctlGrid.ActiveCell.Value = NomCodeDropDown1.ultraDropNom.SelectedRow.Cells("ANALYSISCODE").Value
                            End If
                        End If

                        If ctlGrid.ActiveCell.Column.Key = KEY_VATCODE Then
                            VATCodeDropDown1.SetDisplayMember("CODE")
                            If VATCodeDropDown1.ultraDropVAT.SelectedRow IsNot Nothing Then
                                ctlGrid.ActiveCell.Value = VATCodeDropDown1.ultraDropVAT.SelectedRow.Cells("CODE").Value
                            End If
                        End If

                        If ctlGrid.ActiveCell.Column.Key = KEY_STOCKCODE Then
                            StockListDropDown1.SetDisplayMember("CODE")
                            If StockListDropDown1.cmbStock.SelectedRow IsNot Nothing Then
                                ctlGrid.ActiveCell.Value = StockListDropDown1.cmbStock.SelectedRow.Cells("CODE").Value
                            End If
                        End If

                        'Call the insert row function to commit the record.
                        ctlGrid.PerformAction(UltraWinGrid.UltraGridAction.ExitEditMode, False, False)
                        ' Shift reverses the direction. Shift on the stock code cell of the first
                        ' line (ListIndex 0) moves focus out of the grid to the discount combo.
                        If e.Shift Then
                            If ctlGrid.ActiveRow.ListIndex = 0 And ctlGrid.ActiveCell.Column.Key = KEY_STOCKCODE Then
                                PsDiscCombo1.cmbPSDisc.Focus()
                            Else
                                ctlGrid.PerformAction(UltraWinGrid.UltraGridAction.PrevCellByTab, False, False)
                            End If
                        Else
                            ' Continue on to the next cell, which due to end-of-row navigation
                            ' will trigger insertion of a new row.
                            ctlGrid.PerformAction(UltraWinGrid.UltraGridAction.NextCellByTab, False, False)
                        End If
                        ' Suppress the keypress so the grid won't process it
                        ' and cause an Index Out Of Bound Exception if the key
                        ' is held down
                        e.Handled = True

                        ' continue in edit mode
                        ' Only wish to enter edit mode if active cell belongs to a grid (as we wish
                        ' to first (e.g. account code)

                        If Me.ActiveControl.Parent Is ctlGrid Then
                            ' Edit mode resumes only while focus is still inside the grid, so
                            ' after focus moves to the discount combo the grid stays out of edit
                            ' mode.
                            ctlGrid.PerformAction(UltraWinGrid.UltraGridAction.EnterEditMode, False, False)
                        End If

                    ' Left mirrors Right, moving back by tab order.
                    Case Keys.Left
                        'Call the insert row function to commit the record.
                        ctlGrid.PerformAction(UltraWinGrid.UltraGridAction.ExitEditMode, False, False)
                        ctlGrid.PerformAction(UltraWinGrid.UltraGridAction.PrevCellByTab, False, False)

                        ' Suppress the keypress so the grid won't process it
                        ' and cause an Index Out Of Bound Exception if the key
                        ' is held down
                        e.Handled = True

                        ' continue in edit mode
                        ctlGrid.PerformAction(UltraWinGrid.UltraGridAction.EnterEditMode, False, False)

                    ' F4 is kept out of Case Else so it never reaches the dropdown check;
                    ' e.Handled stays False, so the grid still receives the key.
                    Case Keys.F4
                        ' do nothing

                    Case Else
                        ' Any other key opens the active cell's dropdown when
                        ' KeyShouldActivateDropdownBox accepts the key value and Shift state.
                        If KeyShouldActivateDropdownBox(e.KeyValue, e.Shift) Then
                            ctlGrid.ActiveCell.DroppedDown = True
                        End If
                End Select
            End If
        End If
    End Sub

    ''' <summary>
    ''' bErrorReported alternates between calls. The first error sets a column-specific message and
    ''' raises the flag; the next error is cancelled and clears the flag. Columns that match no
    ''' branch keep the grid's own ErrorText.
    ''' </summary>
    Private Sub grdInvoice_Error(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.ErrorEventArgs) Handles grdInvoice.Error
        ' Causes a windows range error if not cancelled
        ' Grid is then set to edit mode on the next line providing exception handling
        ' is provided
        If Not bErrorReported Then
            If e.DataErrorInfo.Cell.Column.Key = KEY_NOMCODE Then
                e.ErrorText = "Invalid Nominal Code. Please Re-enter."
            ElseIf sender.ActiveCell.Column.Key = KEY_VATCODE Then
                e.ErrorText = "Invalid VAT Code. Please Re-enter."
            ElseIf UCase(e.DataErrorInfo.Cell.Column.Key) = KEY_BINDESC Then
                e.ErrorText = "Invalid Bin Name. Please Re-enter."
            ElseIf UCase(e.DataErrorInfo.Cell.Column.Key) = KEY_PRICE Or UCase(e.DataErrorInfo.Cell.Column.Key) = KEY_QUANTITY _
                Or UCase(e.DataErrorInfo.Cell.Column.Key) = KEY_AMOUNT Then
                ' The header caption is lower-cased into the message; a caption of "Quantity"
                ' gives "Numeric value required for quantity. Please Re-enter."
                e.ErrorText = "Numeric value required for " & LCase(e.DataErrorInfo.Cell.Column.Header.Caption) & ". Please Re-enter."
            End If
            bErrorReported = True
        Else
            e.Cancel = True
            bErrorReported = False
        End If
        ' DataError is set in both branches, whether the error was reported or cancelled.
        DataError = True
    End Sub

    ''' <summary>
    ''' Each validator's result becomes e.Handled, so a True result discards the typed character.
    ''' Price and amount pass True as the second argument, while quantity passes False.
    ''' </summary>
    Private Sub grdInvoice_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles grdInvoice.KeyPress

        If sender.ActiveCell IsNot Nothing Then
            If UCase(sender.ActiveCell.Column.Key) = KEY_PRICE Then
                e.Handled = m_Funcs.ValidateNumericInputChar(e.KeyChar, True)
            ElseIf UCase(sender.ActiveCell.Column.Key) = KEY_QUANTITY Then
                e.Handled = m_Funcs.ValidateNumericInputChar(e.KeyChar, False)
            ElseIf UCase(sender.ActiveCell.Column.Key) = KEY_AMOUNT Then
                e.Handled = m_Funcs.ValidateNumericInputChar(e.KeyChar, True)
            ElseIf UCase(sender.ActiveCell.Column.Key) = KEY_NOMCODE Then
                e.Handled = m_Funcs.ValidateNominalCodeInputChar(e.KeyChar)
            ElseIf UCase(sender.ActiveCell.Column.Key) = KEY_VATCODE Then
                e.Handled = m_Funcs.ValidateVATCodeInputChar(e.KeyChar)
            ElseIf UCase(sender.ActiveCell.Column.Key) = KEY_STOCKCODE Then
                ' Typing "*" in the stock code cell selects the first item of the list bound to
                ' the stock dropdown and shows it through DisplayStockItem; the asterisk itself is
                ' not typed.
                If CStr(e.KeyChar) = "*" Then
                    m_itemSelected = CType(StockListDropDown1.cmbStock.DataSource, cStockList)(0)
                    e.Handled = True
                    DisplayStockItem()
                End If
            End If
        Else
            ' Without an active cell, every typed character is discarded.
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Totals are recalculated first, then the display is refreshed, then the indicator codes are
    ''' redrawn for the remaining lines.
    ''' </summary>
    Private Sub grdInvoice_AfterRowsDeleted(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdInvoice.AfterRowsDeleted
        DisplayInvoiceTotals()
        grdInvoice.Rows.Refresh(Infragistics.Win.UltraWinGrid.RefreshRow.RefreshDisplay)
        DisplayInvoiceLineIndCodes()
    End Sub

End Class
