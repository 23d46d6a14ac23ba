' Posts two bank payments of 100 and 47.5 against a new savings account on nominal 6400. It then
' opens the reconciliation screen inside an MDI host with a windows manager and a toolbar, as the
' application does. It picks the account in the combo and ticks each grid row with a simulated
' mouse click through Click. After checking the on-screen totals, it saves and reads back the
' stored reconciliation entries, the account's reconciled balance and its account type.
Imports System.Windows.Forms
Imports BRAROZO.SME
Imports BRAROZO.SME.Contact
Imports BRAROZO.SME.Contact.UI.Win
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Financials.Win.WinManager
Imports BRAROZO.SME.Invoice
Imports BRAROZO.SME.Ledger
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinToolbars

''' <summary>
''' BRAROZO.SME.Contact.UI.Win BankReconciliation, as Bank > Reconcile opens it: two bank payments ticked one by one give the
''' reconciled total, and saved they are stored as reconciled with that balance.
''' </summary>
Public Class BankReconciliationWinTests

    ''' <summary>
    ''' Clicks the centre of a cell by calling the grid's protected OnMouseDown, OnMouseUp and
    ''' OnMouseClick in the order a real click arrives. DoEvents then lets queued handling finish
    ''' before the caller reads the totals. The cell must be displayed: otherwise
    ''' GetCellDisplayRectangle returns an empty rectangle and the click lands at 0,0.
    ''' </summary>
    Private Shared Sub Click(ByVal view As DataGridView, ByVal column As Integer, ByVal row As Integer)
        Dim box As Drawing.Rectangle = view.GetCellDisplayRectangle(column, row, False)
        ' Integer division finds the centre, e.g. a cell at X 20 and 100 wide is clicked at x 70.
        Dim at As New MouseEventArgs(MouseButtons.Left, 1, box.X + box.Width \ 2, box.Y + box.Height \ 2, 0)
        For Each name As String In New String() {"OnMouseDown", "OnMouseUp", "OnMouseClick"}
            GetType(DataGridView).GetMethod(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(view, New Object() {at})
        Next
        Application.DoEvents()
    End Sub

    <Fact>
    Public Sub TwoItemsTickedOneByOneAreReconciledAndSaved()
        Dim engine As appEngine = NewEngine("Reconcile Ltd")
        Dim connect As String = engine.ConnectionBroker
        Dim bank As New cBank(connect)
        bank.Code = "HSBC"
        bank.Name = "High Street Bank"
        Dim account As New cBankAccount(connect)
        ' Save on the bank returns the contact ID the account needs, so the bank is saved before
        ' the account.
        account.ContactID = bank.Save()
        account.NominalAccount = engine.GetNominalAccount("6400")
        account.AccountType = 1 ' Savings
        account.Save()
        For Each amount As Double In New Double() {100, 47.5}
            Dim payments As New cJournalList
            Dim payment As New cJournalItem(connect)
            payment.TransDate = Date.Today
            payment.NominalAccount = engine.GetNominalAccount("7500")
            payment.VATCode = engine.GetVatCode(9)
            payment.BaseAmount = amount
            payments.Add(payment)
            ' The test requires -1 from each post. Every call posts a one-line journal list.
            Assert.Equal(-1, engine.PostBankTransaction(False, payments, account.NominalAccount.AccountID, engine.LookupCodes.Counters.BankCount, False))
        Next

        Using main As New Form
            main.IsMdiContainer = True
            main.Show()
            OneWindowsManager.StartAfresh()
            Dim manager As New finWindowsManager(main)
            Dim toolbars As New UltraToolbarsManager
            toolbars.DockWithinContainer = main
            Try
                Dim screen As New BankReconciliation
                screen.setAppEngine = engine
                screen.Toolbar = toolbars.Toolbars.AddToolbar("Toolbar")
                screen.ToolbarManager = toolbars
                screen.WindowsManager = manager
                screen.Dock = DockStyle.Fill
                ' CreateForm shows the screen through the windows manager, as the Bank menu does.
                manager.CreateForm(screen, "Banks", "Bank Reconciliation", GenericForm.genTabs.Introduction, GenericForm.genTabs.Advanced, "NO GUID", DuplicateFormTypes.None)
                Dim combo As UltraCombo = CType(screen.Controls.Find("UltraCombo1", True)(0), UltraCombo)
                ' The account is chosen by its nominal code; the dropdown is then opened and
                ' closed after the text is set.
                combo.Text = "6400"
                combo.ToggleDropdown()
                combo.ToggleDropdown()
                Dim grid As UltraGrid = screen.grdTransactions
                Dim view As DataGridView = CType(grid.Controls(0), DataGridView)
                ' Each tick is a click on the row's check box, as a user gives it.
                For Each row As UltraGridRow In grid.Rows
                    ' Finds the view column whose Tag is this row's Reconciled column. Single
                    ' throws if there is no such column, or more than one.
                    Click(view, view.Columns.Cast(Of DataGridViewColumn)().Single(Function(c) c.Tag Is row.Cells("Reconciled").Column).Index, row.Index)
                Next
                ' 100 + 47.5 = 147.5 in payments, shown as -147.50 to two decimals.
                Assert.Equal("-147.50", screen.Controls.Find("txtRecItemsValue", True)(0).Text)
                Assert.Equal("-147.50", screen.Controls.Find("txtRecBalanceValue", True)(0).Text)
                screen.SaveData(False)
            Finally
                ' The manager is disposed even when an assertion above fails.
                manager.Dispose()
            End Try
        End Using

        Dim saved As New cBankRecList
        saved.Populate(connect, account.NominalAccount.AccountID, New Date(1899, 12, 31), True)
        ' Both payments ticked on screen must now be stored as reconciled.
        Assert.Equal(2, saved.Cast(Of cBankRec)().Count(Function(r) r.Reconciled))
        Dim stored As New cBankAccount(connect)
        ' The stored account is located by its nominal account ID before Refresh reads it.
        stored.NominalAccount.AccountID = account.NominalAccount.AccountID
        stored.Refresh()
        Assert.Equal(-147.5, stored.ReconciledBalance, 2)
        ' Still a savings account after the save.
        Dim accounts As New cBankAccountList
        accounts.Populate(connect, account.NominalAccount.AccountID, True)
        ' Items is keyed by account ID; 1 is the savings type set when the account was made.
        Assert.Equal(1, accounts.Items(account.NominalAccount.AccountID).AccountType)
    End Sub

End Class
