' Hosts the entry and amendment of a single manual sales or purchase invoice in a user control.
' The host sets AppEngine, ConnectString, InvoiceLedger, InvoiceID, Mode and Editable before the
' control loads. On the first Load, the handler builds the lookup dropdowns and creates blank
' working and original invoice objects. It then either loads, batch-totals and displays an
' existing invoice, or applies the configured defaults for a new one. The working invoice
' m_Invoice, the snapshot m_OriginalInvoice, m_Account and the batch totals are shared across
' these steps, and m_bInitialised keeps the setup to one run.
Imports BRAROZO.SME.Financials.Win.Events
Imports Infragistics.Win.UltraWinGrid

Partial Public Class ManualInvoice
    Inherits System.Windows.Forms.UserControl
    ' Private variables

    Public WriteOnly Property AppEngine() As Financials.BusinessLogic.appEngine
        Set(ByVal Value As Financials.BusinessLogic.appEngine)
            ' This must be assigned before the control loads, because Load builds the dropdowns
            ' from its ConnectionBroker and reads the run date and defaults from it.
            g_AppIFin = Value
        End Set
    End Property
    Public Property OpeningBalance() As Boolean
        Get
            Return m_OpeningBalance
        End Get
        Set(ByVal Value As Boolean)
            m_OpeningBalance = Value
        End Set
    End Property
    Public Property WindowsManager() As SME.Financials.Win.WinManager.finWindowsManager
        Get
            Return m_oForms
        End Get
        Set(ByVal Value As SME.Financials.Win.WinManager.finWindowsManager)
            m_oForms = Value
        End Set
    End Property
    Public Property Mode() As eMode
        Get
            Return m_Mode
        End Get
        Set(ByVal Value As eMode)
            m_Mode = Value
        End Set
    End Property
    Public Property ConnectString() As String
        Get
            Return m_ConnectionString
        End Get
        Set(ByVal Value As String)
            m_ConnectionString = Value
        End Set
    End Property
    Public Property Toolbar() As Infragistics.Win.UltraWinToolbars.UltraToolbar
        Get
            Return m_Toolbar
        End Get
        Set(ByVal Value As Infragistics.Win.UltraWinToolbars.UltraToolbar)
            m_Toolbar = Value
        End Set
    End Property
    ''' <summary>
    ''' Zero makes Load start a new invoice; any other value makes Load fetch and display that
    ''' invoice.
    ''' </summary>
    Public Property InvoiceID() As Integer
        Get
            Return m_InvoiceID
        End Get
        Set(ByVal Value As Integer)
            m_InvoiceID = Value
        End Set
    End Property
    Public Property ToolbarManager() As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager
        Get
            Return m_ToolbarManager
        End Get
        Set(ByVal Value As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager)
            m_ToolbarManager = Value
        End Set
    End Property
    Public Property ContactCode() As String
        Get
            Return m_sContactCode
        End Get
        Set(ByVal Value As String)
            m_sContactCode = Value
            ' Assigning a code also reloads the account through LoadAccount, so setting this
            ' property does more than store the value.
            LoadAccount(m_sContactCode)
        End Set
    End Property
    ''' <summary>
    ''' Load applies this only when an existing invoice is shown; a new invoice is always made
    ''' editable.
    ''' </summary>
    Public Property Editable() As Boolean
        Get
            Return m_Editable
        End Get
        Set(ByVal Value As Boolean)
            m_Editable = Value
        End Set
    End Property
    Public Property OpeningBalancesMode() As Boolean
        Get
            Return m_bOpeningBalances
        End Get
        Set(ByVal Value As Boolean)
            m_bOpeningBalances = Value
        End Set
    End Property
    ''' <summary>
    ''' This decides the help topic, the invoice factory, the account class, the master list used,
    ''' and which indicator codes a line may carry, so it must be set before Load.
    ''' </summary>
    Public Property InvoiceLedger() As eInvoiceLedger
        Get
            Return m_InvLedger
        End Get
        Set(ByVal Value As eInvoiceLedger)
            m_InvLedger = Value
        End Set
    End Property
    ''' <summary>
    ''' Comparing window handles limits the save prompt to the hosting form's own closing. Only
    ''' Cancel keeps the form open; Yes and No both let the close go ahead.
    ''' </summary>
    Protected Sub ParentFormClosing(ByVal [sender] As System.Object, ByVal e As System.ComponentModel.CancelEventArgs)
        Dim thisForm As System.Windows.Forms.Form
        Dim eRes As MsgBoxResult
        ' Only fire if event comes from parent form
        thisForm = [sender]
        If thisForm.Handle.Equals(Me.ParentForm.Handle) Then
            eRes = MsgBox("Do you wish to save the Invoice?", MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question)
            If eRes = MsgBoxResult.Cancel Then
                e.Cancel = True
            ElseIf eRes = MsgBoxResult.Yes Then
            End If
        End If
    End Sub
    Private Sub ManualInvoice_Load(ByVal sender As Object, ByVal e As EventArgs) _
    Handles MyBase.Load

        ' ParentForm must already be set when Load fires; KeyPreview lets the form see key presses
        ' before the focused control does.
        Me.ParentForm.KeyPreview = True

        ' The help file is read from the application's startup folder, and every top-level child
        ' control gets the same topic, chosen by ledger. Controls nested inside containers are not
        ' visited by this loop.
        Me.HelpProvider1.HelpNamespace = Application.StartupPath & "\bkhelp.chm"

        If Me.InvoiceLedger = eInvoiceLedger.invoiceSales Then
            For Each ctrl As Control In Me.Controls
                Me.HelpProvider1.SetHelpKeyword(ctrl, "customer_sales_manual_invoices.htm")
                Me.HelpProvider1.SetHelpNavigator(ctrl, HelpNavigator.Topic)
            Next
        Else
            For Each ctrl As Control In Me.Controls
                Me.HelpProvider1.SetHelpKeyword(ctrl, "purchase_invoice.htm")
                Me.HelpProvider1.SetHelpNavigator(ctrl, HelpNavigator.Topic)
            Next
        End If

        ' Initialise the flag that indicates if the invoice can be updated ?
        m_bIsInvoiceUpdatable = True

        ' Setup runs once per control instance. Later Load events only reset the updatable and
        ' changes-made flags, so the loaded invoice is not rebuilt.
        If m_bInitialised = False Then
            ' Set the background colour of the total text boxes.
            Me.txtInvTotal.BackColor = SystemColors.Window
            Me.txtNetTotal.BackColor = SystemColors.Window
            Me.txtVATTotal.BackColor = SystemColors.Window
            Me.txtBatchGross.BackColor = SystemColors.Window
            Me.txtBatchNet.BackColor = SystemColors.Window
            Me.txtBatchVAT.BackColor = SystemColors.Window

            Me.NomCodeDropDown1 = New Ledger.UI.Win.NomCodeDropDown( _
                    g_AppIFin.ConnectionBroker, _
                    Ledger.UI.Win.NomCodeDropDown.NominalListSelection.None)

            Me.VATCodeDropDown1 = New Ledger.UI.Win.VATCodeDropDown( _
                                                g_AppIFin.ConnectionBroker)

            Me.IndCodeDropDown1 = New Ledger.UI.Win.IndCodeDropDown(g_AppIFin.ConnectionBroker)

            Me.ContactAccounts1.AppEngine = g_AppIFin

            ' Set Trans Date on DateTime Editor
            Me.dtpInvDate.DateTime = g_AppIFin.RunDate

            ' The date picker is set first because InitialiseInvoice copies its value onto both
            ' new invoice objects.
            InitialiseInvoice()
            CreateAccountDropdown()
            ConfigureGrid()
            ConfigureVATDropDown(Me.VatDropDown)
            ' Set the original invoice type to 0, this is used below
            m_OriginalInvoiceSubType = 0

            'If the invoice is sent in
            If (Me.InvoiceID <> 0) Then
                LoadInvoice(m_Invoice, Me.InvoiceID, False)
                'Set the batch totals
                SetInvoiceBatchTotals()

                'If the invoice is a contra then reverse the signs of the values
                If Me.m_Invoice.SubType = InvoiceSubType.INV_SUBTYPE_Credit Then
                    ' For a credit, the loaded totals are sign-reversed before anything is
                    ' displayed.
                    ReverseInvoiceTotals(m_Invoice)
                End If

                ' In modify mode, m_OriginalInvoice is refreshed from the stored record and kept
                ' as a snapshot. The working copy's ID is then zeroed, so it no longer refers to
                ' that record. SetInvoiceBatchTotals has to run before this, because it looks up
                ' the batch by the invoice ID.
                If Me.Mode = eMode.Mode_Modify Then
                    m_OriginalInvoice.InvoiceID = m_Invoice.InvoiceID
                    m_OriginalInvoice.Refresh()
                    ' Store the original invoice type
                    m_OriginalInvoiceSubType = m_OriginalInvoice.SubType

                    m_Invoice.InvoiceID = 0
                End If


                ' AfterCellUpdate is switched off while the grid is filled, so populated values
                ' are not handled as user edits. If DisplayInvoice throws, the re-enable step is
                ' not reached.
                grdInvoice.EventManager.SetEnabled(GridEventIds.AfterCellUpdate, False)

                DisplayInvoice()

                grdInvoice.EventManager.SetEnabled(GridEventIds.AfterCellUpdate, True)

                SetEditableState(Me.Editable)
            Else
                SetEditableState(True)

                Dim invDefault As String

                ' A non-blank default must be integer text, or CInt throws. "1" selects the second
                ' invoice-type row; any other number, such as "0" or "2", selects the first row,
                ' as does a blank default.
                invDefault = g_AppIFin.GetDefault(DefaultsType.Cust_Supp, DefaultsSubType.CustSupp_CC_Invoice).DefaultValue
                If invDefault.Trim.Length > 0 Then
                    Dim creditIndex As Integer
                    creditIndex = CInt(invDefault)
                    If creditIndex = 1 Then
                        ' Set the associated value in the underlying back end grid.
                        Me.InvoiceTypeCombo.cmbInvType.Value = Me.InvoiceTypeCombo.cmbInvType.Rows(1).Cells(0).Value
                    Else
                        Me.InvoiceTypeCombo.cmbInvType.Value = Me.InvoiceTypeCombo.cmbInvType.Rows(0).Cells(0).Value
                    End If
                Else
                    ' Set the associated value in the underlying back end grid.
                    Me.InvoiceTypeCombo.cmbInvType.Value = Me.InvoiceTypeCombo.cmbInvType.Rows(0).Cells(0).Value
                End If
                ' The configured default narrative is placed in the text box before SetNarrative
                ' runs.
                txtNarrative.Text = g_AppIFin.GetDefault(DefaultsType.Cust_Supp, DefaultsSubType.CustSupp_Invoice_Default_Nar).DefaultValue
                SetNarrative()
            End If

            ' Display the batch totals
            DisplayBatchTotals()

            ' The flag is set only after every setup step has succeeded; an exception leaves it
            ' False, so the next Load repeats the setup.
            m_bInitialised = True
        End If
        ' Reset the changes made flag
        m_bChangesMade = False

    End Sub


    ''' <summary>
    ''' Looks up the batch reference for the current invoice ID, then fetches that batch's totals.
    ''' Net and VAT land in fields, while gross goes into a local variable and is not kept. This
    ''' needs a loaded invoice with a non-zero ID.
    ''' </summary>
    Private Sub SetInvoiceBatchTotals()

        Dim strBatchRef As String
        Dim dblBatchGross As Double

        ' get the current batch totals
        strBatchRef = g_AppIFin.GetInvoiceBatchRef(m_Invoice.InvoiceID)
        g_AppIFin.GetInvoiceBatchTotals(strBatchRef, dblBatchGross, m_dblBatchNet, m_dblBatchVAT)

        DisplayBatchTotals()

    End Sub
    ''' <summary>
    ''' Copies the loaded invoice into the controls: contact, account, type combo, reference, the
    ''' first narrative note only, and the date. It then swaps the blank m_Account for the customer
    ''' or supplier master-list entry and reloads the grid rows from the invoice lines.
    ''' Indicator-code labels are filled last, after the rows exist.
    ''' </summary>
    Private Sub DisplayInvoice()

        Dim lNumLines As Integer

        Dim note As New SME.cNote

        Me.ContactAccounts1.ContactCode = m_Invoice.Contact.Code
        Me.ContactAccounts1.ContactID = m_Invoice.Contact.ContactID

        LoadAccount(m_Invoice.Contact.Code)
        SetInvoiceTypeCombo()
        ' Assigning the text raises txtRef_TextChanged, which writes the same reference back into
        ' m_Invoice.Reference.
        txtRef.Text = m_Invoice.Reference

        If Not m_Invoice.Narrative Is Nothing Then
            If m_Invoice.Narrative.Count > 0 Then
                note = m_Invoice.Narrative.Item(0)
                txtNarrative.Text = note.Narrative
            End If
        End If

        dtpInvDate.Value = m_Invoice.TransDate

        If InvoiceLedger = eInvoiceLedger.invoiceSales Then
            m_Account = g_AppIFin.CustomerMasterList.Item(m_Invoice.Contact.Code)
        Else
            m_Account = g_AppIFin.SupplierMasterList.Item(m_Invoice.Contact.Code)
        End If

        ' The master-list entry is refreshed so that it reflects current stored values rather than
        ' the cached list.
        m_Account.Refresh()

        lNumLines = m_Invoice.Lines.Count

        grdInvoice.Rows.Refresh(RefreshRow.ReloadData)

        DisplayInvoiceTotals()
        DisplayInvoiceLineIndCodes()

    End Sub
    ''' <summary>
    ''' Turns each row's stored indicator code into the label shown in the display column, checking
    ''' it against the ledger. For each row it finds the display cell, then rescans the same row's
    ''' cells for the value cell. A sales code on a purchase invoice, or a purchase code on a sales
    ''' invoice, throws ApplicationException and ends the whole pass. Purchase codes on a purchase
    ''' invoice, and any unmatched value, leave the display cell unchanged.
    ''' </summary>
    Private Sub DisplayInvoiceLineIndCodes()

        Dim Row As Infragistics.Win.UltraWinGrid.UltraGridRow
        Dim Cell As Infragistics.Win.UltraWinGrid.UltraGridCell
        Dim LookupCell As Infragistics.Win.UltraWinGrid.UltraGridCell
        Dim val As Object
        Dim RowEnumerator As RowEnumerator
        Dim CellEnumerator As IEnumerator
        Dim LookupCellEnumerator As IEnumerator

        ' Find the cell that contains the backend id value
        RowEnumerator = Me.grdInvoice.Rows.GetEnumerator()

        ' Start looping through the rows 
        Do While RowEnumerator.MoveNext
            Row = RowEnumerator.Current
            ' Get the cells
            CellEnumerator = Row.Cells.GetEnumerator()
            ' Loop through the cells to find the indicator code display cell
            Do While CellEnumerator.MoveNext
                Cell = CellEnumerator.Current
                If Cell.Column.Key = KEY_DISPLAY_INDCODE Then
                    ' Find the cell containing the indicator code value
                    LookupCellEnumerator = Row.Cells.GetEnumerator
                    Do While LookupCellEnumerator.MoveNext
                        LookupCell = LookupCellEnumerator.Current
                        If LookupCell.Column.Key = KEY_VALUE_INDCODE Then
                            val = LookupCell.Value
                            ' val is an Object, so each comparison with an enum member is resolved
                            ' at run time. For example, icSalesGoods on a sales invoice yields
                            ' "Goods", while on a purchase invoice it throws.
                            If val = Codes.IndicatorCodeEnum.icPurchaseService Then
                                If Me.InvoiceLedger = eInvoiceLedger.invoiceSales Then
                                    Throw New ApplicationException("Sales Invoice can't use PurchaseService indicator code")
                                End If
                            ElseIf val = Codes.IndicatorCodeEnum.icPurchaseGoods Then
                                If Me.InvoiceLedger = eInvoiceLedger.invoiceSales Then
                                    Throw New ApplicationException("Sales Invoice can't use PurchaseGoods indicator code")
                                End If
                            ElseIf val = Codes.IndicatorCodeEnum.icNone Then
                                Cell.Value = "None"
                            ElseIf val = Codes.IndicatorCodeEnum.icSalesGoods Then
                                If Me.InvoiceLedger = eInvoiceLedger.invoicePurchase Then
                                    Throw New ApplicationException("Purchase Invoice can't use SalesGoods indicator code")
                                Else
                                    Cell.Value = "Goods"
                                End If
                            ElseIf val = Codes.IndicatorCodeEnum.icSalesTriGoods Then
                                If Me.InvoiceLedger = eInvoiceLedger.invoicePurchase Then
                                    Throw New ApplicationException("Purchase Invoice can't use SalesTriGoods indicator code")
                                Else
                                    Cell.Value = "Tri. Goods"
                                End If
                            ElseIf val = Codes.IndicatorCodeEnum.icSalesService Then
                                If Me.InvoiceLedger = eInvoiceLedger.invoicePurchase Then
                                    Throw New ApplicationException("Purchase Invoice can't use SalesService indicator code")
                                Else
                                    Cell.Value = "Service"
                                End If
                            End If
                        End If
                    Loop
                End If
            Loop
        Loop
    End Sub
    ''' <summary>
    ''' Both the working and the original invoice start as Regular, from the factory matching the
    ''' ledger. m_Account starts as an empty customer or supplier built from ConnectString, so that
    ''' property must be set before Load.
    ''' </summary>
    Private Sub InitialiseInvoice()
        If InvoiceLedger = eInvoiceLedger.invoiceSales Then
            m_Invoice = g_AppIFin.RaiseManualInvoice(InvoiceSubType.Regular)
            m_OriginalInvoice = g_AppIFin.RaiseManualInvoice(InvoiceSubType.Regular)
            m_Account = New SME.Contact.cCustomer(m_ConnectionString)
        Else
            m_Invoice = g_AppIFin.RaisePurchaseInvoice(InvoiceSubType.Regular)
            m_OriginalInvoice = g_AppIFin.RaisePurchaseInvoice(InvoiceSubType.Regular)
            m_Account = New SME.Contact.cSupplier(m_ConnectionString)
        End If

        m_Invoice.TransDate = dtpInvDate.Value
        m_OriginalInvoice.TransDate = dtpInvDate.Value

        ' The constructed currency object is replaced at once by the GBP lookup, and the
        ' conversion rate is fixed at 1.
        Dim cur As New Codes.cCurrencyCode(g_AppIFin.ConnectionBroker)
        cur = g_AppIFin.GetCurrencyCode("GBP")
        m_Invoice.CurrCode = cur

        m_Invoice.ConvRate = 1

    End Sub
    Private Sub CreateAccountDropdown()
    End Sub
    ''' <summary>
    ''' Resets the working invoice and its controls so a new entry can start. The date picker keeps
    ''' its value and is copied back onto the invoice. m_OriginalInvoice and the batch totals are
    ''' left as they were.
    ''' </summary>
    Public Sub ClearInvoice()
        txtNarrative.Clear()
        txtRef.Clear()
        txtAddress.Clear()
        ContactAccounts1.Clear()
        m_Invoice.Lines.Clear()
        m_Invoice.InvoiceID = 0
        m_Invoice.Narrative.Clear()

        ' The lines are cleared before the reload, so the grid rebinds to an empty collection; the
        ' later calls repaint it.
        grdInvoice.Rows.Refresh(RefreshRow.ReloadData)
        grdInvoice.Rows.Refresh(RefreshRow.RefreshDisplay)
        grdInvoice.Refresh()

        ' Zero is written in the same INV_VALUE_FORMAT used elsewhere for invoice values, so an
        ' empty invoice shows consistent totals.
        txtNetTotal.Text = Format(0, INV_VALUE_FORMAT)
        txtVATTotal.Text = Format(0, INV_VALUE_FORMAT)
        txtInvTotal.Text = Format(0, INV_VALUE_FORMAT)

        m_bChangesMade = False

        m_Invoice.TransDate = dtpInvDate.Value

    End Sub
    ''' <summary>
    ''' Every change to the reference box, typed or assigned in code, is copied straight onto
    ''' m_Invoice.Reference, so the invoice always holds the box's current text.
    ''' </summary>
    Private Sub txtRef_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles txtRef.TextChanged
        Dim tb As New Infragistics.Win.UltraWinEditors.UltraTextEditor
        ' The sender is cast to the editor type; the editor created on the line above is
        ' discarded.
        tb = CType(sender, Infragistics.Win.UltraWinEditors.UltraTextEditor)

        m_Invoice.Reference = tb.Text
    End Sub
End Class
