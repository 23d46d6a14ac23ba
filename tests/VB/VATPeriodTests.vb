Imports System.Windows.Forms
Imports BRAROZO.SME.Codes
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Ledger
Imports BRAROZO.SME.Ledger.UI.Win
Imports BRAROZO.SME.Period.UI.Win

''' <summary>
''' VAT > VAT Statistics and VAT > VAT Period End on the VAT rows of a bank payment posted as the bank
''' payments screen (BRAROZO.SME.Contact.UI.Win) posts it: the rows written in the open VAT period are the ones the
''' statistics count and the period end takes.
''' </summary>
Partial Public Class PeriodUIWinTests

    ' Two payments of 120 (VAT 20) and 60 (VAT 10) to 7200, from the bank account 6400.
    Private Shared Sub PostBankPayment(ByVal engine As appEngine)
        Dim payments As New cJournalList
        For Each gross As Double In New Double() {120, 60}
            Dim line As New cJournalItem(engine.ConnectionBroker)
            line.NominalAccount = engine.GetNominalAccount("7200")
            line.TransDate = #1/15/2026#
            line.BaseAmount = gross
            line.BaseVATAmount = gross / 6
            line.VATCode = engine.GetVatCode(1)
            payments.Add(line)
        Next
        Assert.Equal(-1, engine.PostBankTransaction(True, payments, engine.GetNominalAccount("6400").AccountID, 1, False))
        engine.LookupCodes.Counters.BankCount += 1
        engine.SaveLookUpCodesCountersForBankTransaction(engine.LookupCodes.Counters)
    End Sub

    <Fact>
    Public Sub VATStatisticsCountTheOpenPeriodsBankPayments()
        Dim engine As appEngine = NewEngine("VAT Statistics Ltd")
        PostBankPayment(engine)
        Using form As New Form
            Dim stats As New VATStats
            stats.AppEngine = engine
            form.Controls.Add(stats)
            form.Show()
            stats.RefreshValues()
            Assert.Equal("30.00", Find(Of Control)(stats, "Box4").Text)
            Assert.Equal("150.00", Find(Of Control)(stats, "Box7").Text)
        End Using
    End Sub

    <Fact>
    Public Sub VATPeriodEndDraftThenFinalTakesTheOpenRows()
        Dim engine As appEngine = NewEngine("VAT Period End Ltd")
        PostBankPayment(engine)
        ' OK to the draft's end; Yes, No to the backup and OK to the final's end.
        Dim answers As New Queue(Of DialogResult)(New DialogResult() {DialogResult.OK, DialogResult.Yes, DialogResult.No, DialogResult.OK})
        Dim connect As String = engine.ConnectionBroker
        engine.RunDate = #1/31/2026#
        Using form As New Form
            Dim screen As New VATPeriodEnd(engine)
            form.Controls.Add(screen)
            form.Show()
            Dim perform As Button = Find(Of Button)(screen, "btnOK")
            Dim answer As Timer = AnswerBoxes(answers)
            perform.PerformClick()
            Assert.Equal(2, Count(connect, "SELECT COUNT(*) FROM tblVATDraft WHERE date(Period) = '2026-01-31'"))
            Assert.Equal(2, Count(connect, "SELECT COUNT(*) FROM tblVATTrans WHERE date(Period) = '2099-12-31'"))
            Find(Of RadioButton)(screen, "optFinal").Checked = True
            perform.PerformClick()
            answer.Stop()
        End Using
        Assert.Equal(0, answers.Count)
        Assert.Equal(2, Count(connect, "SELECT COUNT(*) FROM tblVATTrans WHERE date(Period) = '2026-01-31'"))
    End Sub

End Class
