Imports BRAROZO.SME.Contact.UI.Win
Imports BRAROZO.SME.Financials.BusinessLogic
Imports Infragistics.Win.UltraWinGrid

''' <summary>
''' BRAROZO.SME.Contact.UI.Win BankReceiptsAndPayments, Bank > Bank Payment, opened through the windows manager as FinApp
''' opens it: the bank picked from its list, a batch saved with Save and New, a second one with Save
''' and Close.
''' </summary>
Public Class BankReceiptsAndPaymentsWinTests

    <Fact>
    Public Sub TwoBatchesOfBankPaymentsArePosted()
        Dim engine As appEngine = ToolbarKeysTests.NewEngine()
        ToolbarKeysTests.NewBankAccount(engine)
        Using host As New ToolbarKeysTests.Host
            Dim screen As New BankReceiptsAndPayments(engine.ConnectionBroker, BankReceiptsAndPayments.enumLedgerType.Purchase)
            screen.Ledger = BankReceiptsAndPayments.enumLedgerType.Purchase
            ReceiptsAndPaymentsWinTests.Open(host, screen, engine)
            ReceiptsAndPaymentsWinTests.Pick(screen.Controls.Find("BankAccountDropDown1", True)(0))
            Dim grid As UltraGrid = CType(screen.Controls.Find("grdReceipts", True)(0), UltraGrid)
            Dim events As New BRAROZO.SME.Financials.Win.Events.Events
            For Each total As Double In {120.0, 60.0}
                grid.Rows(0).Cells("NOMINALCODE").Value = "7100"
                grid.Rows(0).Cells("TAXCODE").Value = "1"
                grid.Rows(0).Cells("BASEAMOUNT").Value = total
                If total > 100 Then events.FireSaveAndNewReceipt() Else events.FireSaveAndCloseReceipt()
            Next
        End Using
        Assert.Equal(180.0, CDbl(GridCompany.Scalar(engine, "SELECT SUM(BaseAmount) FROM tblNominalLedger WHERE NominalID = (SELECT NominalID FROM tblNominalList WHERE AnalysisCode1 = '6400')")), 2)
        Assert.Equal(0.0, CDbl(GridCompany.Scalar(engine, "SELECT SUM(BaseAmount) FROM tblNominalLedger")), 2)
        Assert.Equal("First Bank", GridCompany.Scalar(engine, "SELECT Name FROM tblContact WHERE Code = 'BANK'"))
    End Sub

    ' The blank line the screen opens with does not end the checks: a line after it with an amount but no nominal
    ' code stops the save, and nothing is posted.
    <Fact>
    Public Sub LineWithNoNominalCodeAfterTheBlankLineIsNotPosted()
        Dim engine As appEngine = ToolbarKeysTests.NewEngine()
        ToolbarKeysTests.NewBankAccount(engine)
        Dim seen As New List(Of String)
        Using host As New ToolbarKeysTests.Host, answer As Windows.Forms.Timer = GridCompany.AnswerOK(seen)
            Dim screen As New BankReceiptsAndPayments(engine.ConnectionBroker, BankReceiptsAndPayments.enumLedgerType.Purchase)
            screen.Ledger = BankReceiptsAndPayments.enumLedgerType.Purchase
            ReceiptsAndPaymentsWinTests.Open(host, screen, engine)
            ReceiptsAndPaymentsWinTests.Pick(screen.Controls.Find("BankAccountDropDown1", True)(0))
            Dim grid As UltraGrid = CType(screen.Controls.Find("grdReceipts", True)(0), UltraGrid)
            ' Tab in the last cell of the last line adds a line, as the user adds one.
            grid.ActiveCell = grid.Rows(0).Cells("BASEVATAMOUNT")
            GetType(Windows.Forms.Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(grid, New Object() {New Windows.Forms.KeyEventArgs(Windows.Forms.Keys.Tab)})
            grid.Rows(1).Cells("BASEAMOUNT").Value = 50.0
            Call New BRAROZO.SME.Financials.Win.Events.Events().FireSaveAndCloseReceipt()
        End Using
        Assert.Contains(seen, Function(s) s.Contains("Each transaction must contain a valid nominal code"))
        Assert.Equal(0, CInt(GridCompany.Scalar(engine, "SELECT COUNT(*) FROM tblNominalLedger")))
    End Sub

End Class
