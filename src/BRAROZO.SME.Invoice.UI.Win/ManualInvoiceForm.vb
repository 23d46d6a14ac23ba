' Handles keyboard navigation and editing in the invoice-line grid of a manual sales or purchase
' invoice, and keeps m_Invoice in step with grid edits, the date, reference, narrative and invoice
' type. The grid's KeyDown handler inserts lines, cycles what the dropdowns display, and moves
' between cells while keeping edit mode on. It also appends a default line when Enter or Tab
' leaves the last entry column of the last row. Handlers for the shared Events class write the
' chosen nominal account, VAT code or recalculated net into the line at the active row, then
' refresh the grid and totals. Edits set m_bChangesMade, which SaveData clears after a save
' attempt, and disposal detaches the shared event handlers.
Imports System.ComponentModel
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinGrid

Imports BRAROZO.SME
Imports BRAROZO.SME.Period
Imports BRAROZO.SME.Codes
Imports BRAROZO.SME.Contact
Imports BRAROZO.SME.Invoice
Imports BRAROZO.SME.Stock
Imports BRAROZO.SME.Functions
Imports BRAROZO.SME.Financials.Win.WinManager
Imports BRAROZO.SME.Financials.Win.Events
Imports BRAROZO.SME.Ledger
Imports BRAROZO.SME.UI.Win.ExtendedControlsVB
Imports BRAROZO.SME.UI.Win.ExtendGrid
Imports BRAROZO.SME.UI.Win.ExtendText
Imports BRAROZO.SME.UI.Win.FormControls
Imports BRAROZO.SME.Ledger.UI.Win.AccountView
Imports BRAROZO.SME.Codes.UI.Win
Imports BRAROZO.SME.Controls.Extended

Partial Public Class ManualInvoice
    Inherits UserControl

    ''' <summary>
    ''' Dispatches grid keystrokes: F7 inserts a line, F8 cycles the dropdown display column, and
    ''' other keys act only when a cell is active. Arrow keys leave edit mode, move, then re-enter
    ''' edit mode so typing continues in the new cell; Up and Down are skipped while the cell's
    ''' dropdown is open so the list itself can be navigated.
    ''' </summary>
    Private Sub grdInvoice_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles grdInvoice.KeyDown


        Dim theInvLine As cTransactionLine
        Dim theGrid As UltraGrid
        Dim nLine As Integer
        Dim strColKey As String
        Dim nKeyPressCode As Integer
        Dim strNewVal As String
        Dim bKeySet As Boolean
        Dim strDisplayMember As String

        theGrid = sender

        If e.KeyCode = Keys.F7 Then
            If theGrid.ActiveRow IsNot Nothing Then
                nLine = theGrid.ActiveRow.Index
                ' The new line's VAT ledger follows the invoice ledger: sales VAT for sales
                ' invoices, purchase VAT for every other ledger.
                If InvoiceLedger = eInvoiceLedger.invoiceSales Then
                    theInvLine = New cTransactionLine(Invoicing.g_AppIFin.ConnectionBroker, VatLedger.Tax_SalesVAT)
                Else
                    theInvLine = New cTransactionLine(Invoicing.g_AppIFin.ConnectionBroker, VatLedger.Tax_PurchaseVAT)
                End If
                Call DefaultLineValues(theInvLine)
                ' Inserting at the active row's index puts the new line above it, e.g. with index
                ' 2 active the new line takes index 2 and the old line moves to 3.
                m_Invoice.Lines.Insert(nLine, theInvLine)
                ' Edit mode is left before the refresh so that FireInitializeRow re-runs row
                ' initialisation over the shifted rows, after which DisplayInvoiceLineIndCodes
                ' redraws its per-line values.
                theGrid.PerformAction(UltraGridAction.ExitEditMode)
                theGrid.Rows.Refresh(RefreshRow.FireInitializeRow)
                Call DisplayInvoiceLineIndCodes()
                theGrid.PerformAction(UltraGridAction.EnterEditMode)
                e.Handled = True
                If theGrid.ActiveRow IsNot Nothing Then
                    ' After this grid action the nominal code cell of the active row is made the
                    ' active, editable cell, so entry on the line starts there.
                    theGrid.PerformAction(CType(34, UltraGridAction))
                    theGrid.ActiveCell = grdInvoice.ActiveRow.Cells(KEY_NOMCODE)
                    theGrid.PerformAction(UltraGridAction.EnterEditMode)
                End If
            End If

        ElseIf e.KeyCode = Keys.F8 Then
            ' F8 acts only on the nominal code and VAT code columns; any other column leaves both
            ' dropdowns unchanged.
            strColKey = theGrid.ActiveCell.Column.Key
            If strColKey = KEY_NOMCODE Then
                ' The nominal dropdown toggles between code and description, while the VAT
                ' dropdown cycles CODE, DESCRIPTION, RATE and back to CODE; any other current VAT
                ' display member is left as it is.
                If Me.NomCodeDropDown1.ultraDropNom.DisplayMember = "ANALYSISCODE" Then
                    Me.NomCodeDropDown1.SetDisplayMember("DESCRIPTION")
                Else
                    Me.NomCodeDropDown1.SetDisplayMember("ANALYSISCODE")
                End If
            ElseIf strColKey = KEY_VATCODE Then
                strDisplayMember = Me.VATCodeDropDown1.ultraDropVAT.DisplayMember
                Select Case strDisplayMember
                    Case "CODE"
                        Me.VATCodeDropDown1.SetDisplayMember("DESCRIPTION")
                    Case "DESCRIPTION"
                        Me.VATCodeDropDown1.SetDisplayMember("RATE")
                    Case "RATE"
                        Me.VATCodeDropDown1.SetDisplayMember("CODE")
                End Select
            End If


        Else


            If theGrid.ActiveCell IsNot Nothing Then

                ' KeyValue can be matched against Keys members here because for these keys the
                ' enum value equals the key code.
                nKeyPressCode = e.KeyValue

                Select Case nKeyPressCode
                    Case Keys.Up
                        If Not theGrid.ActiveCell.DroppedDown Then
                            theGrid.PerformAction(UltraGridAction.ExitEditMode, False, False)
                            theGrid.PerformAction(UltraGridAction.AboveCell, False, False)
                            e.Handled = True
                            theGrid.PerformAction(UltraGridAction.EnterEditMode, False, False)
                        End If
                    Case Keys.Down
                        If Not theGrid.ActiveCell.DroppedDown Then
                            theGrid.PerformAction(UltraGridAction.ExitEditMode, False, False)
                            theGrid.PerformAction(UltraGridAction.BelowCell, False, False)
                            e.Handled = True
                            theGrid.PerformAction(UltraGridAction.EnterEditMode, False, False)
                        End If
                    Case Keys.Right
                        theGrid.PerformAction(UltraGridAction.ExitEditMode, False, False)
                        theGrid.PerformAction(UltraGridAction.NextCellByTab, False, False)
                        e.Handled = True
                        theGrid.PerformAction(UltraGridAction.EnterEditMode, False, False)
                    Case Keys.Enter, Keys.Tab
                        m_bTabKeyHandled = True

                        ' A default line is appended only on the last row and only when leaving
                        ' its final entry column: KEY_DISPLAY_INDCODE for EC accounts on
                        ' non-opening-balance sales invoices, KEY_BASEVAT otherwise. E.g. with
                        ' three rows, Tab in the base VAT cell of row index 2 on a purchase
                        ' invoice adds a fourth line.
                        If theGrid.ActiveRow.Index = theGrid.Rows.Count - 1 Then
                            If Me.IsECAccount(m_Account) And _
                                Me.InvoiceLedger = eInvoiceLedger.invoiceSales And _
                                Not Me.OpeningBalance Then
                                ' The key is upper-cased before comparing, so the column constants
                                ' are matched in upper case.
                                If UCase(theGrid.ActiveCell.Column.Key) = KEY_DISPLAY_INDCODE Then
                                    AddDefaultInvoiceLine()
                                    theGrid.Rows.Refresh(RefreshRow.FireInitializeRow)
                                    DisplayInvoiceLineIndCodes()
                                End If
                            Else
                                If UCase(theGrid.ActiveCell.Column.Key) = KEY_BASEVAT Then
                                    AddDefaultInvoiceLine()
                                    theGrid.Rows.Refresh(RefreshRow.FireInitializeRow)
                                    DisplayInvoiceLineIndCodes()
                                End If
                            End If
                        End If

                        ' Before leaving a nominal code cell the dropdown is switched back to
                        ' codes and the cell takes the selected row's code. If the typed text
                        ' differs from that code the cell is cleared and the user warned, e.g.
                        ' typed "40" against a selected code "4000" clears the cell.
                        If theGrid.ActiveCell.Column.Key = KEY_NOMCODE Then
                            'set NomCode..
                            Me.NomCodeDropDown1.SetDisplayMember("ANALYSISCODE")
                            If Not Me.NomCodeDropDown1.ultraDropNom.SelectedRow Is Nothing Then
                                strNewVal = theGrid.ActiveCell.Text
                                theGrid.ActiveCell.Value = Me.NomCodeDropDown1.ultraDropNom.SelectedRow.Cells("ANALYSISCODE").Value
                                If Not strNewVal.Equals(theGrid.ActiveCell.Value) Then
                                    theGrid.ActiveCell.Value = String.Empty
                                    MsgBox("Invalid Nominal Code. Please Re-enter.", MsgBoxStyle.Information, "Invalid Value")
                                End If
                            End If
                        End If

                        ' The VAT code cell takes the selected row's CODE with no comparison
                        ' against what was typed.
                        If theGrid.ActiveCell.Column.Key = KEY_VATCODE Then
                            Me.VATCodeDropDown1.SetDisplayMember("CODE")
                            If Not Me.VATCodeDropDown1.ultraDropVAT.SelectedRow Is Nothing Then
                                theGrid.ActiveCell.Value = Me.VATCodeDropDown1.ultraDropVAT.SelectedRow.Cells("CODE").Value
                            End If
                        End If

                        ' Leaving edit mode commits the cell value before the move.
                        theGrid.PerformAction(UltraGridAction.ExitEditMode, False, False)

                        ' Shift moves backwards; on the first row's first entry column (base net
                        ' for opening balances, nominal code otherwise) focus jumps out to the
                        ' invoice type combo instead.
                        If e.Shift Then
                            If Me.OpeningBalance Then
                                strColKey = KEY_BASENET
                            Else
                                strColKey = KEY_NOMCODE
                            End If
                            If theGrid.ActiveRow.ListIndex = 0 And theGrid.ActiveCell.Column.Key.ToUpper() = strColKey.ToUpper() Then
                                Me.InvoiceTypeCombo.cmbInvType.Focus()
                                bKeySet = False
                            Else
                                theGrid.PerformAction(UltraGridAction.PrevCellByTab, False, False)
                            End If
                        Else
                            theGrid.PerformAction(UltraGridAction.NextCellByTab, False, False)
                        End If

                        e.Handled = True

                        ' Edit mode is re-entered only while focus is still inside the grid, which
                        ' is not the case after the jump to the invoice type combo.
                        If Me.ActiveControl.Parent Is theGrid Then
                            theGrid.PerformAction(UltraGridAction.EnterEditMode, False, False)
                        End If

                    Case Keys.Left
                        theGrid.PerformAction(UltraGridAction.ExitEditMode, False, False)
                        theGrid.PerformAction(UltraGridAction.PrevCellByTab, False, False)
                        e.Handled = True
                        theGrid.PerformAction(UltraGridAction.EnterEditMode, False, False)

                    ' F4 returns without setting Handled, leaving the key to the grid's own
                    ' handling.
                    Case Keys.F4
                        Exit Sub

                    Case Else
                        ' Letter keys and numeric keypad digits open the active cell's dropdown.
                        If KeyShouldActivateDropdownBox(e.KeyValue, e.Shift) Then
                            theGrid.ActiveCell.DroppedDown = True
                        End If

                End Select

            End If
        End If

    End Sub

    ''' <summary>
    ''' True for key codes 65 to 90 (A to Z) and 96 to 105 (keypad 0 to 9); for every other code the
    ''' function is left at its default False, and Shift does not affect the result.
    ''' </summary>
    Private Function KeyShouldActivateDropdownBox(ByVal KeyCode As Integer, ByVal Shift As Boolean) As Boolean
        If KeyCode >= 65 And KeyCode <= 90 Or KeyCode >= 96 And KeyCode <= 105 Then
            KeyShouldActivateDropdownBox = True
        End If
    End Function

    Private Sub txtRef_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtRef.ValueChanged
        m_bChangesMade = True
    End Sub


    ''' <summary>
    ''' The date is copied into the invoice only once m_bInitialised is set; the changes flag is set
    ''' in either case.
    ''' </summary>
    Private Sub dtpInvDate_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles dtpInvDate.ValueChanged
        If m_bInitialised Then
            m_Invoice.TransDate = sender.DateTime
        End If
        m_bChangesMade = True
    End Sub

    Private Sub dtpInvDate_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles dtpInvDate.KeyPress
        Invoicing.HandleKeyPress(sender, e)
    End Sub


    ''' <summary>
    ''' Runs its set-up actions and enters edit mode only on the first focus since the grid was last
    ''' left, because grdInvoice_Leave resets m_bGridGotFocus; repeated GotFocus events while the
    ''' grid keeps focus do nothing.
    ''' </summary>
    Private Sub grdInvoice_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdInvoice.GotFocus
        If Not (m_bGridGotFocus) Then
            grdInvoice.PerformAction(CType(7, UltraGridAction))
            grdInvoice.PerformAction(CType(39, UltraGridAction))
            grdInvoice.PerformAction(UltraGridAction.EnterEditMode)
            m_bGridGotFocus = True
        End If
    End Sub

    ''' <summary>
    ''' The handlers hang off shared events, so removing them stops those events from calling into
    ''' the disposed control and from keeping it referenced.
    ''' </summary>
    Private Sub ManualInvoice_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed

        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnSaveAndNewManualOrPurchaseInvoiceEvent, AddressOf SaveAndNewEventHandler
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnSaveAndCloseManualOrPurchaseInvoiceEvent, AddressOf SaveAndCloseEventHandler
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnAbandonManualOrPurchaseInvoiceEvent, AddressOf ClearInvoiceEventHandler
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnGenericFormActivateEvent, AddressOf SetAsActiveWindow
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnContactAccountSelected, AddressOf SelectContactAccount
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnNomAccountSelectedEvent, AddressOf NomAccountSelectedHandler
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnVATCodeSelectedEvent, AddressOf VATCodeSelectedHandler
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnInvoiceTypeSelectedEvent, AddressOf invTypeChanged
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnCalculateInvoiceNetEvent, AddressOf CalculateInvoiceNet

        RemoveHandler ContactAccounts1.ContactSelected, AddressOf Me.ContactAccounts1_OnContactSelected
        If Not NomCodeDropDown1 Is Nothing Then NomCodeDropDown1.Dispose()

    End Sub

    ''' <summary>
    ''' After deletion the remaining rows are reinitialised and the totals redisplayed.
    ''' </summary>
    Private Sub grdInvoice_AfterRowsDeleted(ByVal sender As Object, ByVal e As EventArgs) Handles grdInvoice.AfterRowsDeleted
        Me.grdInvoice.Rows.Refresh(RefreshRow.FireInitializeRow)
        DisplayInvoiceTotals()
    End Sub

    ''' <summary>
    ''' Stores the state in m_bIsInvoiceUpdatable, which SaveData reads, and applies it to header
    ''' controls and every grid column. Per-column overrides come after the loop on purpose: for
    ''' opening balances under standard VAT accounting the VAT code and VAT columns are disabled,
    ''' and gross and nominal description are set to NoEdit whatever bState is.
    ''' </summary>
    Private Sub SetEditableState(ByVal bState As Boolean)
        Dim nCol As Integer

        m_bIsInvoiceUpdatable = bState
        txtRef.ReadOnly = Not bState
        txtNarrative.ReadOnly = Not bState
        txtRef.Enabled = bState
        txtNarrative.Enabled = bState
        Me.ContactAccounts1.Enabled = bState
        Me.InvoiceTypeCombo.Enabled = bState
        Me.chkIsPurchaseService.Enabled = bState

        For nCol = 0 To grdInvoice.DisplayLayout.Bands(0).Columns.Count - 1
            If bState Then
                grdInvoice.DisplayLayout.Bands(0).Columns(nCol).CellActivation = Activation.AllowEdit
            Else
                grdInvoice.DisplayLayout.Bands(0).Columns(nCol).CellActivation = Activation.Disabled
            End If
        Next
        If OpeningBalance Then
            If Invoicing.g_AppIFin.StandardVatAccounting Then
                grdInvoice.DisplayLayout.Bands(0).Columns(KEY_VATCODE).CellActivation = Activation.Disabled
                grdInvoice.DisplayLayout.Bands(0).Columns(KEY_BASEVAT).CellActivation = Activation.Disabled
            End If
        End If

        grdInvoice.DisplayLayout.Bands(0).Columns(KEY_BASEGROSS).CellActivation = Activation.NoEdit
        grdInvoice.DisplayLayout.Bands(0).Columns(KEY_NOMDESC).CellActivation = Activation.NoEdit

        If bState Then
            grdInvoice.DisplayLayout.Override.AllowDelete = DefaultableBoolean.True
        Else
            grdInvoice.DisplayLayout.Override.AllowDelete = DefaultableBoolean.False
        End If

        dtpInvDate.ReadOnly = Not (bState)
        dtpInvDate.Enabled = bState

        ' In modify mode the contact cannot be changed even when the invoice is editable.
        If Me.Mode = eMode.Mode_Modify Then
            Me.ContactAccounts1.Enabled = False
        Else
            'contact accounts enabled state set outside of this function
            'to allow single CashBook accounts to disable selection...
        End If

    End Sub

    ''' <summary>
    ''' With bTestIfCanBeSaved False, the pending grid edit is committed first; if grdInvoice_Error
    ''' flags it, nothing is saved and SaveFail is returned. Otherwise the invoice is saved,
    ''' SaveFail is returned only when m_ErrorOccurred is set, and the sales or purchase saved event
    ''' fires. With True nothing is saved and NoSaveRequired is returned, clearing ChangesMade for a
    ''' read-only invoice.
    ''' </summary>
    Public Function SaveData(ByVal bTestIfCanBeSaved As Boolean) As BRAROZO.SME.SaveReturnEnum

        If bTestIfCanBeSaved = False Then
            m_bDataError = False
            ' m_bDataError is reset first so only an error raised by this commit blocks the save.
            grdInvoice.PerformAction(UltraGridAction.ExitEditMode)
            If Not m_bDataError Then
                Call SaveInvoice()
                If m_ErrorOccurred Then
                    SaveData = SaveReturnEnum.SaveFail
                End If
                If Me.InvoiceLedger = eInvoiceLedger.invoiceSales Then
                    m_Events.FireNewSalesInvoiceSaved()
                Else
                    m_Events.FireNewPurchaseInvoiceSaved()
                End If
            Else
                SaveData = SaveReturnEnum.SaveFail
            End If
            ' ChangesMade is cleared after every save attempt, including a failed one.
            Me.ChangesMade = False
        Else
            If Not (Me.m_bIsInvoiceUpdatable) Then
                ChangesMade = False
            End If
            SaveData = SaveReturnEnum.NoSaveRequired

        End If

    End Function


    ''' <summary>
    ''' Wraps m_bChangesMade, which the edit handlers set and SaveData clears.
    ''' </summary>
    Public Property ChangesMade() As Boolean
        Get
            ChangesMade = m_bChangesMade
        End Get
        Set(ByVal Value As Boolean)
            m_bChangesMade = Value
        End Set
    End Property


    Private Sub grdInvoice_CellChange(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs) Handles grdInvoice.CellChange
        m_bChangesMade = True
    End Sub

    ''' <summary>
    ''' Runs for a shared event, so it acts only when this control's parent form is the active
    ''' generic form and a row is active. A set suppression flag swallows exactly one event and
    ''' clears itself. The dropdown's account goes into the line at the active row's Index, its
    ''' default VAT code is applied, then the line is written back and rows refreshed.
    ''' </summary>
    Protected Sub NomAccountSelectedHandler()

        If m_DisableNomCodeSelectedEvent Then
            m_DisableNomCodeSelectedEvent = False
            Exit Sub
        End If

        Dim objInvoiceLine As Object
        Dim objNomAcct As cNominalAccount

        ' m_oForms is created on first use from the parent form.
        If m_oForms Is Nothing Then
            m_oForms = New finWindowsManager(Me.ParentForm)
        End If

        If Me.ParentForm IsNot Nothing Then
            If m_oForms.ActiveGenericForm Is Me.ParentForm Then
                If grdInvoice.ActiveRow IsNot Nothing Then

                    objNomAcct = NomCodeDropDown1.SetNomAccount
                    objInvoiceLine = m_Invoice.Lines(Me.grdInvoice.ActiveRow.Index)
                    objInvoiceLine.NominalAccount = objNomAcct

                    Call SetDefaultVatCode(objInvoiceLine)

                    m_Invoice.Lines(Me.grdInvoice.ActiveRow.Index) = objInvoiceLine

                    grdInvoice.Rows.Refresh(RefreshRow.RefreshDisplay)
                    grdInvoice.Rows.Refresh(RefreshRow.FireInitializeRow)

                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Acts only when this control is the parent form's active control, and the suppression flag is
    ''' checked inside that test, so events for other forms do not consume it. Setting the VAT code
    ''' also resets BaseVAT to the line's default VAT amount before the totals are redisplayed; the
    ''' line is found by ListIndex.
    ''' </summary>
    Protected Sub VATCodeSelectedHandler()
        Dim objInvoiceLine As Object
        Dim objVatCode As cVATCode

        If Me.ParentForm.ActiveControl Is Me Then
            If m_DisableVATCodeSelectedEvent Then
                m_DisableVATCodeSelectedEvent = False
                Exit Sub
            End If

            If Not grdInvoice.ActiveRow Is Nothing Then
                objVatCode = VATCodeDropDown1.SetVATCode
                objInvoiceLine = Me.m_Invoice.Lines(grdInvoice.ActiveRow.ListIndex)
                objInvoiceLine.VATCode = objVatCode
                objInvoiceLine.BaseVAT = objInvoiceLine.DefaultVATAmount
                m_Invoice.Lines(Me.grdInvoice.ActiveRow.ListIndex) = objInvoiceLine
                grdInvoice.Rows.Refresh(RefreshRow.RefreshDisplay)
                grdInvoice.Rows.Refresh(RefreshRow.FireInitializeRow)
                Call DisplayInvoiceTotals()
            End If
        End If
    End Sub

    Private Sub txtNarrative_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles txtNarrative.Leave
        Call SetNarrative()
        m_bChangesMade = True
    End Sub

    ''' <summary>
    ''' Keeps the text box as the first narrative entry: an existing first entry is removed and the
    ''' current text appended, so repeated Leave events do not pile up copies.
    ''' </summary>
    Private Sub SetNarrative()
        If m_Invoice.Narrative.Count > 0 Then
            m_Invoice.Narrative.RemoveAt(0)
        End If
        m_Invoice.AddNarrative("", Me.txtNarrative.Text)
    End Sub

    ''' <summary>
    ''' Treats the figure typed in the net column as gross and splits it: net is zeroed, VAT taken
    ''' from DefaultVatAmount rounded to 2 places, and net becomes gross minus VAT. E.g. 120 typed
    ''' with a default VAT of 20 gives gross 120, VAT 20 and net 100, which is written back to the
    ''' cell. Non-numeric text leaves the line untouched.
    ''' </summary>
    Private Sub CalculateLineNET(ByVal nLine As Integer)
        Dim cLine As cTransactionLine

        If IsNumeric(Me.grdInvoice.ActiveRow.Cells(KEY_BASENET).Text) Then
            cLine = m_Invoice.Lines(nLine)
            cLine.BaseNet = Math.Round(CDbl(grdInvoice.ActiveRow.Cells(KEY_BASENET).Text), 2)
            cLine.BaseGross = cLine.BaseNet
            cLine.BaseNet = 0
            cLine.BaseVat = Math.Round(cLine.DefaultVatAmount, 2)
            cLine.BaseNet = cLine.BaseGross - cLine.BaseVat
            m_Invoice.Lines(nLine) = cLine
            Me.grdInvoice.ActiveRow.Cells(KEY_BASENET).Value = cLine.BaseNet
        End If
    End Sub

    ''' <summary>
    ''' Recalculates the active line and the totals only when checkIfActive reports this form
    ''' active, a row is active and the purchase service box is unchecked. Here m_oForms is built
    ''' from the parent's parent form if no earlier handler has created it.
    ''' </summary>
    Protected Sub CalculateInvoiceNet()

        If Not Me.ParentForm Is Nothing Then

            If Me.m_oForms Is Nothing Then
                Me.m_oForms = New finWindowsManager(Me.ParentForm.ParentForm)
            End If

            If m_Funcs.checkIfActive(Me.ParentForm, Me.ParentForm.ParentForm, Me.m_oForms) Then
                If Me.grdInvoice.ActiveRow Is Nothing = False And Me.chkIsPurchaseService.Checked = False Then
                    Call CalculateLineNET(Me.grdInvoice.ActiveRow.ListIndex)
                    grdInvoice.Rows.Refresh(RefreshRow.RefreshDisplay)
                    Call DisplayInvoiceTotals()
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Gives each amount or code column its own message; for any other column the error is
    ''' cancelled. m_bDataError is set in every case, which makes SaveData abort.
    ''' </summary>
    Private Sub grdInvoice_Error(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinGrid.ErrorEventArgs) Handles grdInvoice.Error
        If e.DataErrorInfo.Cell.Column.Key = KEY_NOMCODE Then
            e.ErrorText = "Invalid Nominal Code. Please Re-enter."
        ElseIf e.DataErrorInfo.Cell.Column.Key = KEY_VATCODE Then
            e.ErrorText = "Invalid VAT Code. Please Re-enter."
        ElseIf UCase(e.DataErrorInfo.Cell.Column.Key) = KEY_BASENET Then
            e.ErrorText = "The NET amount for an invoice line must be between 0 an 10,000,000.00, Please Re-Enter."
        ElseIf UCase(e.DataErrorInfo.Cell.Column.Key) = KEY_BASEVAT Then
            e.ErrorText = "The VAT amount for an invoice line must be between 0 an 10,000,000.00, Please Re-Enter."
        ElseIf UCase(e.DataErrorInfo.Cell.Column.Key) = KEY_BASEGROSS Then
            e.ErrorText = "The amount for an invoice line must be between 0 an 10,000,000.00, Please Re-Enter."
        Else
            e.Cancel = True
        End If
        m_bDataError = True
    End Sub

    ''' <summary>
    ''' Clearing the flag lets the next GotFocus run the grid set-up again.
    ''' </summary>
    Private Sub grdInvoice_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles grdInvoice.Leave
        m_bGridGotFocus = False
    End Sub

    ''' <summary>
    ''' Combo index 0 maps to Standard and 1 to Credit; any other index leaves SubType as it was but
    ''' still marks changes. Nothing happens before an invoice exists.
    ''' </summary>
    Protected Sub invTypeChanged()
        If Not IsNothing(m_Invoice) Then
            Select Case Me.InvoiceTypeCombo.selectedRowIndex
                Case 0
                    m_Invoice.SubType = InvoiceSubType.Standard
                Case 1
                    m_Invoice.SubType = InvoiceSubType.Credit
            End Select
            m_bChangesMade = True
        End If
    End Sub

End Class
