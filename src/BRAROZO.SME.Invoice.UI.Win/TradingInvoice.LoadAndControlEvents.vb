' Wires the trading and service invoice control to its load-time setup, its shared application
' events and the edits made in its header fields and line grid. The Load handler builds the
' dropdowns, VAT list and grids once, then either loads an existing invoice by InvoiceID or
' prepares a new one from the invoicing defaults. Header handlers copy values into m_Invoice and
' set m_bChangesMade. Handlers for the shared events act only when m_oForms reports this control's
' parent form as the active generic form, and Disposed detaches them. Grid cells map to
' m_Invoice.Lines by row index, so grid row order must match the line collection.
Option Strict Off
Option Explicit On

Imports BRAROZO.SME.Financials.Win.Events
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Ledger
Imports BRAROZO.SME.Financials.Win.WinManager

Partial Public Class TradingInvoice
    Inherits System.Windows.Forms.UserControl

#Region "Class Constants"

#End Region

#Region "Member Variables"

#End Region


#Region "Private Methods"

    ''' <summary>
    ''' Copies an edited stock description into the invoice line at the same index as the grid row.
    ''' oLine is declared as Object, so the CType only checks the line's class and the property sets
    ''' are late-bound under Option Strict Off. Both the stock item's description and the line's own
    ''' description are overwritten.
    ''' </summary>
    Private Sub UpdateStockDescColumn(ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs)
        Dim oLine As Object
        If Me.InvoiceFormat = eInvoiceFormat.invoiceService Then
            oLine = CType(m_Invoice.Lines.Item(e.Cell.Row.Index), cServiceLine)
        Else
            oLine = CType(m_Invoice.Lines.Item(e.Cell.Row.Index), cGoodsLine)
        End If
        oLine.Stock.Description = e.Cell.Value
        oLine.Description = e.Cell.Value
    End Sub

    ''' <summary>
    ''' Applies a VAT code chosen in the grid to the matching invoice line, using the same
    ''' row-to-line index mapping as UpdateStockDescColumn.
    ''' </summary>
    Private Sub UpDateVATCodeColumn(ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs)
        Dim oLine As Object

        If Me.InvoiceFormat = eInvoiceFormat.invoiceService Then
            oLine = CType(m_Invoice.Lines.Item(e.Cell.Row.Index), cServiceLine)
        Else
            oLine = CType(m_Invoice.Lines.Item(e.Cell.Row.Index), cGoodsLine)
        End If

        ' Only numeric cell values change the line, and gross is rebuilt as net plus VAT, so a net
        ' of 100 with a VAT amount of 20 gives a gross of 120. The totals and VAT summary below
        ' are refreshed even when the value is not numeric.
        If IsNumeric(e.Cell.Value) Then
            oLine.VATCode = g_AppIFin.GetVatCode(e.Cell.Value)
            oLine.BaseVAT = oLine.DefaultVatAmount
            oLine.BaseGross = oLine.BaseNet + oLine.BaseVAT
        End If

        DisplayInvoiceTotals()
        RefreshVATSummary()
    End Sub

    ''' <summary>
    ''' Handles the shared contact-selected event, which every open invoice control receives.
    ''' m_oForms is created on first use so the active-form check below can run.
    ''' </summary>
    Private Sub SelectContactAccount(ByVal sender As Object)
        If m_oForms Is Nothing Then
            m_oForms = New finWindowsManager(Me.ParentForm)
        End If
        If Not ParentForm Is Nothing Then
            ' Only the invoice whose parent form is the active generic form reacts, so selecting a
            ' contact in one window leaves other open invoices unchanged.
            If m_oForms.ActiveGenericForm Is ParentForm Then
                SelectAccount(Me.ContactAccounts1.ContactCode)
                ' An invoice with no lines is given a default line. The grid then reloads its data
                ' and fires InitializeRow again so the new row is set up before its industry codes
                ' are shown.
                If m_Invoice.Lines.Count = 0 Then
                    m_Invoice.Lines.Clear()
                    AddDefaultInvoiceLine()
                    Me.grdInvoice.Rows.Refresh(Infragistics.Win.UltraWinGrid.RefreshRow.ReloadData)
                    Me.grdInvoice.Rows.Refresh(Infragistics.Win.UltraWinGrid.RefreshRow.FireInitializeRow)
                    DisplayInvoiceLineIndCodes()
                End If
                ' Focus moves on from the contact selector to the next control in tab order.
                Me.Parent.SelectNextControl(ContactAccounts1, True, True, True, True)
            End If
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Load can run more than once, so the one-time setup is guarded by m_bInitialised. The EC
    ''' layout at the end is applied on every load.
    ''' </summary>
    Private Sub TradingInvoice_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        HelpProvider1.HelpNamespace = Application.StartupPath & "\bkhelp.chm"

        If Me.InvoiceFormat = eInvoiceFormat.invoiceTrading Then
            ' Only the control's direct children get a help keyword. Controls nested inside
            ' containers are not visited by this loop.
            For Each oCtl As Control In Me.Controls
                HelpProvider1.SetHelpKeyword(oCtl, "customer_trading_invoices.htm")
                HelpProvider1.SetHelpNavigator(oCtl, Windows.Forms.HelpNavigator.Topic)
            Next
        Else
            For Each oCtl As Control In Me.Controls
                HelpProvider1.SetHelpKeyword(oCtl, "customer_sales_service_invoice.htm")
                HelpProvider1.SetHelpNavigator(oCtl, Windows.Forms.HelpNavigator.Topic)
            Next
        End If

        m_bIsInvoiceUpdatable = True

        If Not m_bInitialised Then
            'The object creation code has been moved here from InitialiseComponent. This is to ensure that these objects are not created in designer mode.

            Me.txtTotal.BackColor = SystemColors.Window
            Me.txtNet.BackColor = SystemColors.Window
            Me.txtVAT.BackColor = SystemColors.Window

            ' The dropdowns are built here, after design time, and before ConfigureInvGrid runs
            ' later in this block.
            Me.NomCodeDropDown1 = New BRAROZO.SME.Ledger.UI.Win.NomCodeDropDown(g_AppIFin.ConnectionBroker, BRAROZO.SME.Ledger.UI.Win.NomCodeDropDown.NominalListSelection.None)
            Me.VATCodeDropDown1 = New BRAROZO.SME.Ledger.UI.Win.VATCodeDropDown(g_AppIFin.ConnectionBroker)
            Me.IndCodeDropDown1 = New BRAROZO.SME.Ledger.UI.Win.IndCodeDropDown(g_AppIFin.ConnectionBroker)

            Me.ContactAccounts1.AppEngine = g_AppIFin

            VATList.Populate(True, g_AppIFin.ConnectionBroker)

            Me.StockListDropDown1.AllowNonStockItem = True
            Me.StockListDropDown1.setAppEngine = g_AppIFin

            CreateVATAnalysisArray()
            InitialiseInvoice()

            ConfigureVATSummaryGrid()
            ConfigureInvGrid()
            SetTextBoxSizes()

            ' A zero invoice counter means no invoice number has been issued yet, so the number
            ' box is left open for the user to choose the first number.
            If g_AppIFin.LookupCodes.Counters.InvoiceNo = 0 Then
                'If there are no invoices then enable the text box for selecting the user input
                txtInvoiceNo.Enabled = True
            Else
                txtInvoiceNo.Enabled = False
            End If

            ' A non-zero InvoiceID loads a saved invoice, and zero starts a new one.
            If Me.InvoiceID <> 0 Then
                Invoicing.LoadInvoice(m_Invoice, Me.InvoiceID, True)
                ConfigureInvTypeDropdown()
                ' A final credit note has its totals reversed after loading, before anything is
                ' displayed.
                If m_Invoice.SubType = BRAROZO.SME.InvoiceSubType.invoiceFinalCreditNote Then
                    Invoicing.ReverseInvoiceTotals(m_Invoice)
                End If
                ' In modify mode a second copy is loaded into m_OriginalInvoice, kept apart from
                ' the copy being edited.
                If Me.Mode = eMode.Mode_Modify Then
                    Invoicing.LoadInvoice(Me.m_OriginalInvoice, Me.InvoiceID, True)
                End If

                DisplayInvoice()
                SetEditableState(Me.Editable)
            Else
                'we're creating a new invoice
                SetEditableState(True)

                Dim sInvType As String
                ' The stored default invoice type selects a fixed row of the type combo. CF maps
                ' to row 2, pro forma to row 3, quotation to row 4, cash book to row 1, and any
                ' other value or an empty default to row 0.
                sInvType = g_AppIFin.GetDefault(BRAROZO.SME.DefaultsType.Invoicing, BRAROZO.SME.DefaultsSubType.Invoice_Trading_Type).DefaultValue
                If sInvType.Trim.Length > 0 Then
                    Select Case CInt(sInvType)
                        Case BRAROZO.SME.InvoiceType.invoiceCF : Me.InvoiceTypeCombo.cmbInvType.Value = Me.InvoiceTypeCombo.cmbInvType.Rows(2).Cells(0).Value
                        Case BRAROZO.SME.InvoiceType.invoiceProForma : Me.InvoiceTypeCombo.cmbInvType.Value = Me.InvoiceTypeCombo.cmbInvType.Rows(3).Cells(0).Value
                        Case BRAROZO.SME.InvoiceType.invoiceQuotation : Me.InvoiceTypeCombo.cmbInvType.Value = Me.InvoiceTypeCombo.cmbInvType.Rows(4).Cells(0).Value
                        Case BRAROZO.SME.InvoiceType.invoiceCashBook : Me.InvoiceTypeCombo.cmbInvType.Value = Me.InvoiceTypeCombo.cmbInvType.Rows(1).Cells(0).Value
                        Case Else : Me.InvoiceTypeCombo.cmbInvType.Value = Me.InvoiceTypeCombo.cmbInvType.Rows(0).Cells(0).Value
                    End Select
                Else
                    Me.InvoiceTypeCombo.cmbInvType.Value = Me.InvoiceTypeCombo.cmbInvType.Rows(0).Cells(0).Value
                End If

                txtInvoiceNo.Text = m_Invoice.InvoiceNumber.ToString
                txtNarrative.Text = g_AppIFin.GetDefault(BRAROZO.SME.DefaultsType.Invoicing, BRAROZO.SME.DefaultsSubType.Invoice_Trading_Narrative).DefaultValue
                SetNarrative()
            End If
            ' m_bChangesMade is cleared last because setting txtNarrative.Text above fires its
            ' TextChanged handler, which flags a change.
            m_bInitialised = True
            m_bChangesMade = False
        End If

        'Configure the display to customise for European Community transactions
        ConfigureFormForEC()
    End Sub

    ''' <summary>
    ''' Each time the control is entered while its form is active and the invoice counter is still
    ''' zero, the user is asked for a starting number, prefilled with 1. The chosen number is copied
    ''' into the number box.
    ''' </summary>
    Private Sub TradingInvoice_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Enter
        If Not m_oForms Is Nothing Then
            If Me.ParentForm Is m_oForms.ActiveGenericForm Then
                If g_AppIFin.LookupCodes.Counters.InvoiceNo = 0 Then
                    'If there are no invoices then enable the text box for selecting the user input
                    txtInvoiceNo.Enabled = True
                    Dim startNumberDialog As New StartingInvoiceNumber
                    startNumberDialog.StartInvoiceNumber.Text = "1"
                    startNumberDialog.ShowDialog(Me)
                    Me.txtInvoiceNo.Text = startNumberDialog.StartingInvNumber
                    startNumberDialog.Dispose()
                    txtInvoiceNo.Focus()
                Else
                    txtInvoiceNo.Enabled = False
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' The events detached here are shared ones reached through the Events type, so their delegates
    ''' would otherwise keep this disposed control alive and its handlers running.
    ''' </summary>
    Private Sub TradingInvoice_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockItemSelectedEvent, AddressOf StockItemSelectedHandler
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnSaveAndNewGoodsOrServiceInvoiceEvent, AddressOf SaveAndNewInvoiceEventHandler
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnSaveAndCloseGoodsOrServiceInvoiceEvent, AddressOf SaveAndCloseInvoiceEventHandler
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnAbandonGoodsOrServiceInvoiceEvent, AddressOf ClearInvoiceEventHandler
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnGenericFormActivateEvent, AddressOf SetAsActiveWindow
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnInvoiceTypeSelectedEvent, AddressOf invTypeChanged
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnPSDiscSelectedEvent, AddressOf PSDiscChanged
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnContactAccountSelected, AddressOf SelectContactAccount


        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnStockBinSelectedEvent, AddressOf StockBinSelectedHandler
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnNomAccountSelectedEvent, AddressOf NomAccountSelectedHandler
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnVATCodeSelectedEvent, AddressOf VATCodeSelectedHandler

        RemoveHandler Me.ContactAccounts1.ContactSelected, AddressOf Me.ContactAccounts1_OnContactSelected
        If Not NomCodeDropDown1 Is Nothing Then NomCodeDropDown1.Dispose()

    End Sub

    ''' <summary>
    ''' MyBase.OnLoad raises Load, so TradingInvoice_Load finishes before the grid style is applied.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)

        BRAROZO.SME.UI.Win.ExtendedControlsVB.VisualStyles.Colors.SetGridStyle(Me.grdInvoice)
    End Sub

    ''' <summary>
    ''' Stores the stock item picked in the stock dropdown and fills the bin list for it, but only
    ''' for the invoice on the active form.
    ''' </summary>
    Protected Sub StockItemSelectedHandler()
        If Not m_oForms Is Nothing Then
            If m_oForms.ActiveGenericForm Is Me.ParentForm Then

                m_itemSelected = Me.StockListDropDown1.setStockBO
                populateBinList(m_itemSelected)

            End If
        End If
    End Sub


    ''' <summary>
    ''' Returns True for the letter key codes A to Z (65 to 90) and for codes 96 to 105, which
    ''' Windows.Forms.Keys defines as NumPad0 to NumPad9. The Shift argument does not affect the
    ''' result.
    ''' </summary>
    Private Function KeyShouldActivateDropdownBox(ByVal KeyCode As Integer, ByVal Shift As Boolean) As Boolean
        KeyShouldActivateDropdownBox = (KeyCode >= Asc("A") And KeyCode <= Asc("Z")) Or (KeyCode >= 96 And KeyCode <= 105)
    End Function

    Private Sub AddressSelector1_AddressChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        m_Invoice.InvoiceAddress = AddressSelector2.Address
    End Sub

    Private Sub AddressSelector2_AddressChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddressSelector2.AddressChanged
        m_Invoice.DeliveryAddress = AddressSelector2.Address
    End Sub

    ''' <summary>
    ''' Selects the whole date on entry so that typing replaces it rather than editing part of it.
    ''' </summary>
    Private Sub dtEdInvDate_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtEdInvDate.Enter
        Dim dtEdTransDate As Infragistics.Win.UltraWinEditors.UltraDateTimeEditor
        dtEdTransDate = dtEdInvDate
        dtEdTransDate.SelectAll()
    End Sub

    ''' <summary>
    ''' Only flags a change. The date is written to the invoice once the editor has validated.
    ''' </summary>
    Private Sub dtEdInvDate_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtEdInvDate.ValueChanged
        m_bChangesMade = True
    End Sub

    Private Sub dtEdInvDate_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtEdInvDate.Validated

        Dim dtEInv As Infragistics.Win.UltraWinEditors.UltraDateTimeEditor
        dtEInv = CType(sender, Infragistics.Win.UltraWinEditors.UltraDateTimeEditor)
        m_Invoice.TransDate = dtEInv.Value

    End Sub

    Private Sub txtRef_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtRef.KeyPress
        HandleKeyPress(sender, e)
    End Sub

    Private Sub txtNarrative_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNarrative.KeyPress
        HandleKeyPress(sender, e)
    End Sub

    ''' <summary>
    ''' The reference is copied into the invoice on every keystroke, not only when the box loses
    ''' focus.
    ''' </summary>
    Private Sub txtRef_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtRef.TextChanged
        m_Invoice.InvoiceReference = GetTextBoxText(sender)

        m_bChangesMade = True
    End Sub

    ''' <summary>
    ''' Cancelling keeps focus in the box until it holds a positive number.
    ''' </summary>
    Private Sub txtInvoiceNo_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtInvoiceNo.Validating

        If Not IsNumeric(Me.txtInvoiceNo.Text) Then
            MsgBox("Invalid Invoice No.", MsgBoxStyle.Exclamation, "Invoice No")
            e.Cancel = True
        ElseIf Me.m_nInvoiceNo <= 0 Then
            ' m_nInvoiceNo is set in TextChanged, so numeric text that is not an integer, such as
            ' "1.5", arrives here as 0 and is rejected.
            MsgBox("Invalid Invoice No.", MsgBoxStyle.Exclamation, "Invoice No")
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Integer text is parsed and capped at 100000000, so "123456789" is stored as 100000000.
    ''' IsNumeric on an Integer variable is always True, so m_nInvoiceNo is updated on every change
    ''' and becomes 0 when the text is not an integer.
    ''' </summary>
    Private Sub txtInvoiceNo_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtInvoiceNo.TextChanged
        Dim nNewInvNumber As Integer
        Dim oFunctions As New BRAROZO.SME.CSFunctions
        If oFunctions.IsInteger(Me.txtInvoiceNo.Text) Then
            nNewInvNumber = Integer.Parse(txtInvoiceNo.Text)
            If nNewInvNumber > 100000000 Then
                nNewInvNumber = 100000000
            End If

        End If
        If IsNumeric(nNewInvNumber) Then
            Me.m_nInvoiceNo = nNewInvNumber
        End If
    End Sub

    ''' <summary>
    ''' Setting Handled to the validator's result discards the key when the validator returns True.
    ''' </summary>
    Private Sub txtInvoiceNo_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtInvoiceNo.KeyPress
        e.Handled = m_Funcs.ValidateIntegerInputChar(e.KeyChar, False)
    End Sub

    ''' <summary>
    ''' The narrative is applied when the user leaves the box, not on each keystroke.
    ''' </summary>
    Private Sub txtNarrative_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtNarrative.Leave
        SetNarrative()
    End Sub

    Private Sub txtNarrative_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtNarrative.TextChanged
        m_bChangesMade = True
    End Sub

    ''' <summary>
    ''' Appends the stock, bin, unit, nominal and VAT columns and the two DP columns at the end of
    ''' band 0, after the bound columns. The DP quantity and price columns are typed as Integer and
    ''' the rest as String.
    ''' </summary>
    Private Sub grdInvoice_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles grdInvoice.InitializeLayout
        Dim ginvLines As Infragistics.Win.UltraWinGrid.UltraGrid
        Dim grdLayout As Infragistics.Win.UltraWinGrid.UltraGridLayout
        Dim grdBand As Infragistics.Win.UltraWinGrid.UltraGridBand

        ginvLines = CType(sender, Infragistics.Win.UltraWinGrid.UltraGrid)
        grdLayout = e.Layout
        grdBand = ginvLines.DisplayLayout.Bands(0)

        grdBand.Columns.Insert(grdBand.Columns.Count, KEY_STOCKCODE)
        grdBand.Columns(KEY_STOCKCODE).DataType = GetType(String)

        grdBand.Columns.Insert(grdBand.Columns.Count, KEY_STOCKDESC)
        grdBand.Columns(KEY_STOCKDESC).DataType = GetType(String)

        grdBand.Columns.Insert(grdBand.Columns.Count, KEY_BINDESC)
        grdBand.Columns(KEY_BINDESC).DataType = GetType(String)

        grdBand.Columns.Insert(grdBand.Columns.Count, KEY_UNITCODE)
        grdBand.Columns(KEY_UNITCODE).DataType = GetType(String)

        grdBand.Columns.Insert(grdBand.Columns.Count, KEY_NOMCODE)
        grdBand.Columns(KEY_NOMCODE).DataType = GetType(String)

        grdBand.Columns.Insert(grdBand.Columns.Count, KEY_VATCODE)
        grdBand.Columns(KEY_VATCODE).DataType = GetType(String)

        grdBand.Columns.Insert(grdBand.Columns.Count, KEY_DPQTY)
        grdBand.Columns(KEY_DPQTY).DataType = GetType(Integer)

        grdBand.Columns.Insert(grdBand.Columns.Count, KEY_DPPRICE)
        grdBand.Columns(KEY_DPPRICE).DataType = GetType(Integer)

        grdBand = Nothing
        grdLayout = Nothing
    End Sub

    ''' <summary>
    ''' On the first focus after entering the grid, focus jumps to the first cell, edit mode starts
    ''' and focus tabs to the next cell. m_bGridGotFocus stops this repeating while focus stays in
    ''' the grid, and Leave clears it so the next entry repeats it.
    ''' </summary>
    Private Sub grdInvoice_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdInvoice.GotFocus
        If Not m_bGridGotFocus Then
            grdInvoice.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.FirstCellInGrid)
            grdInvoice.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode)
            grdInvoice.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.NextCellByTab)
            m_bGridGotFocus = True
        End If
    End Sub

    Private Sub grdInvoice_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdInvoice.Leave
        m_bGridGotFocus = False
    End Sub

End Class
