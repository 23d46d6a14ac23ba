Imports System.Reflection
Imports System.Windows.Forms
Imports BRAROZO.SME
Imports BRAROZO.SME.Contact
Imports BRAROZO.SME.Contact.UI.Win
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Invoice
Imports Infragistics.Win.UltraWinGrid

''' <summary>
''' BRAROZO.SME.Contact.UI.Win ReceiptsAndPayments, Bank > Sales Receipts and Bank > Purchase Payments, opened through the
''' windows manager as FinApp opens them: the bank and the contact picked from their lists, the
''' amount typed and allocated to the contact's invoice in the grid, then Save and Close.
''' </summary>
Public Class ReceiptsAndPaymentsWinTests

    ' A bank account and a contact of the ledger with an invoice of 100 and VAT 20, posted by the engine
    ' of the company opened afresh, as the invoice screens post it.
    Private Shared Function PostInvoice(ByVal sales As Boolean) As appEngine
        Dim connect As String = ToolbarKeysTests.NewEngine().ConnectionBroker
        Dim contact As cContact = If(sales, CType(New cCustomer(connect), cContact), New cSupplier(connect))
        contact.Code = "ACC1"
        contact.Name = "Account One"
        contact.Addresses.Add(New cAddress(connect))
        Dim contactId As Integer = contact.Save()
        Dim engine As New appEngine(connect, True)
        engine.RunDate = Date.Today
        ToolbarKeysTests.NewBankAccount(engine)
        Dim invoice As cTransaction = If(sales, CType(engine.RaiseManualInvoice(InvoiceSubType.Regular), cTransaction), engine.RaisePurchaseInvoice(InvoiceSubType.Regular))
        invoice.Contact.ContactID = contactId
        invoice.TransDate = Date.Today
        invoice.CurrCode = engine.GetCurrencyCode("GBP")
        invoice.ConvRate = 1
        invoice.Reference = "INV1"
        Dim line As New cTransactionLine(engine.ConnectionBroker, If(sales, VatLedger.Sales, VatLedger.Purchase))
        line.NominalAccount = engine.GetNominalAccount(If(sales, "4000", "5000"))
        line.VATCode = engine.GetVatCode(1)
        line.BaseNet = 100
        line.BaseVat = 20
        line.BaseGross = 120
        invoice.Lines.Add(line)
        invoice.TotalInvoice()
        Assert.Equal(-1, If(sales, engine.PostManualSalesInvoice(CType(invoice, cSalesInvoice), False), engine.PostPurchaseInvoice(CType(invoice, cPurchaseInvoice), False)))
        Return engine
    End Function

    ' Picks the one row of a list as a user does: the button drops the list down, the row is clicked.
    Friend Shared Function Pick(ByVal parent As Control) As Control
        Dim combo As UltraCombo = CType(parent.Controls.Find("UltraCombo1", True)(0), UltraCombo)
        combo.ToggleDropdown()
        Dim list As Control = CType(GetType(UltraGridBase).GetField("View", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(combo), Control)
        combo.SelectedRow = combo.Rows(0)
        combo.ToggleDropdown()
        Return list
    End Function

    ' Opens the screen through the windows manager with the company's engine and the host's toolbar, as FinApp does.
    Friend Shared Sub Open(ByVal host As ToolbarKeysTests.Host, ByVal screen As Object, ByVal engine As appEngine)
        screen.ConnectString = engine.ConnectionBroker
        screen.AppEngine = engine
        screen.Toolbar = host.Toolbar
        screen.ToolbarManager = host.Toolbars
        screen.WindowsManager = host.Manager
        host.Open(screen)
    End Sub

    ' Opens the screen, picks the bank and the contact from their lists, types the amount and allocates it all to the
    ' contact's invoice, then Save and Close.
    Private Shared Sub Allocate(ByVal engine As appEngine, ByVal ledger As ReceiptsAndPayments.enumLedgerType, ByVal value As Double)
        Using host As New ToolbarKeysTests.Host
            Dim screen As New ReceiptsAndPayments(engine.ConnectionBroker, ledger)
            screen.Ledger = ledger
            Open(host, screen, engine)
            ' The bank's list shows its account inside the list that drops down.
            Dim list As Control = Pick(screen.Controls.Find("BankAccountDropDown1", True)(0))
            Assert.True(list.Parent.ClientRectangle.Contains(list.Bounds), list.Bounds.ToString())
            Pick(screen.Controls.Find("ContactAccounts1", True)(0))
            ' The amount box stands beside its label.
            Dim amount As Control = screen.Controls.Find("txtAmount", True)(0)
            Assert.Equal(screen.Controls.Find("Label5", True)(0).Top, amount.Top)
            amount.Text = value.ToString()
            Dim grid As UltraGrid = CType(screen.Controls.Find("grdReceipts", True)(0), UltraGrid)
            grid.Rows(0).Cells("THISENTRY").Value = value
            Call New BRAROZO.SME.Financials.Win.Events.Events().FireSaveAndCloseReceipt()
        End Using
    End Sub

    Private Shared Function Receive(ByVal ledger As ReceiptsAndPayments.enumLedgerType) As appEngine
        Dim engine As appEngine = PostInvoice(ledger = ReceiptsAndPayments.enumLedgerType.Sales)
        Allocate(engine, ledger, 120.0)
        Assert.Equal(120.0, CDbl(GridCompany.Scalar(engine, "SELECT BasePaid FROM tblInvoice")), 2)
        Assert.Equal(0.0, CDbl(GridCompany.Scalar(engine, "SELECT SUM(BaseAmount) FROM tblNominalLedger")), 2)
        Return engine
    End Function

    <Fact>
    Public Sub SalesReceiptIsAllocatedToTheInvoice()
        Dim engine As appEngine = Receive(ReceiptsAndPayments.enumLedgerType.Sales)
        Assert.Equal(120.0, CDbl(GridCompany.Scalar(engine, "SELECT BaseValue FROM tblReceipts WHERE InvoiceID = 1")), 2)
    End Sub

    <Fact>
    Public Sub PurchasePaymentIsAllocatedToTheInvoice()
        Dim engine As appEngine = Receive(ReceiptsAndPayments.enumLedgerType.Purchase)
        Assert.Equal(120.0, CDbl(GridCompany.Scalar(engine, "SELECT BaseValue FROM tblRemittance WHERE InvoiceID = 1")), 2)
    End Sub

    ' A receipt of part of the invoice leaves it owing the rest; a second one, on the screen opened again, adds to what
    ' was paid.
    <Fact>
    Public Sub PartReceiptsAddUpOnTheInvoice()
        Dim engine As appEngine = PostInvoice(True)
        Allocate(engine, ReceiptsAndPayments.enumLedgerType.Sales, 40.0)
        Assert.Equal(40.0, CDbl(GridCompany.Scalar(engine, "SELECT BasePaid FROM tblInvoice")), 2)
        Allocate(engine, ReceiptsAndPayments.enumLedgerType.Sales, 80.0)
        Assert.Equal(120.0, CDbl(GridCompany.Scalar(engine, "SELECT BasePaid FROM tblInvoice")), 2)
        Assert.Equal(2, CInt(GridCompany.Scalar(engine, "SELECT COUNT(*) FROM tblReceipts WHERE InvoiceID = 1")))
        Assert.Equal(0.0, CDbl(GridCompany.Scalar(engine, "SELECT SUM(BaseAmount) FROM tblNominalLedger")), 2)
    End Sub

    ' An allocation within the cash received but above what the invoice owes is refused.
    <Fact>
    Public Sub AllocationAboveWhatTheInvoiceOwesIsRefused()
        Dim engine As appEngine = PostInvoice(True)
        Dim seen As New List(Of String)
        Using host As New ToolbarKeysTests.Host, answer As Timer = GridCompany.AnswerOK(seen)
            Dim screen As New ReceiptsAndPayments(engine.ConnectionBroker, ReceiptsAndPayments.enumLedgerType.Sales)
            screen.Ledger = ReceiptsAndPayments.enumLedgerType.Sales
            Open(host, screen, engine)
            Pick(screen.Controls.Find("BankAccountDropDown1", True)(0))
            Pick(screen.Controls.Find("ContactAccounts1", True)(0))
            screen.Controls.Find("txtAmount", True)(0).Text = "150"
            CType(screen.Controls.Find("grdReceipts", True)(0), UltraGrid).Rows(0).Cells("THISENTRY").Value = 150.0
            Assert.Contains(seen, Function(s) s.Contains("Allocation is greater than invoice remaining amount."))
        End Using
    End Sub

End Class
