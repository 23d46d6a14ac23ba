Imports System.Windows.Forms
Imports BRAROZO.SME
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Ledger
Imports BRAROZO.SME.Ledger.UI.Win

''' <summary>
''' VAT > VAT Statistics on the VAT of Nominal > Journal Entries lines, posted as the journal screen
''' posts them: input VAT reaches box 4, output VAT box 1.
''' </summary>
Partial Public Class PeriodUIWinTests

    <Fact>
    Public Sub VATStatisticsCountTheVATOfAJournal()
        Dim engine As appEngine = NewEngine("Journal VAT Ltd")
        ' A telephone debit of 100 with input VAT 20 and a sales credit of 50 with output VAT 10, as
        ' JournalEntries.GeneratePostingsList makes them, balanced through the bank.
        Dim journals As New cJournalList
        For Each line As Object() In New Object() {New Object() {"7200", -100.0, -20.0, VATType.InputVAT}, New Object() {"4000", 50.0, 10.0, VATType.OutputVAT}, New Object() {"6400", 60.0, 0.0, VATType.InputVAT}}
            Dim journal As New cJournalItem(engine.ConnectionBroker)
            journal.NominalAccount = engine.GetNominalAccount(CStr(line(0)))
            journal.BaseAmount = CDbl(line(1))
            journal.BaseVATAmount = CDbl(line(2))
            journal.VatType = CType(line(3), VATType)
            journal.VATCode = engine.GetVatCode(If(CDbl(line(2)) = 0, 9, 1))
            journal.TransDate = #1/15/2026#
            journals.Add(journal)
        Next
        Assert.Equal(-1, engine.PostJournalEntries(False, journals))
        Using form As New Form
            Dim stats As New VATStats
            stats.AppEngine = engine
            form.Controls.Add(stats)
            form.Show()
            stats.RefreshValues()
            Assert.Equal(20.0, Math.Abs(CDbl(Find(Of Control)(stats, "Box4").Text)))
            Assert.Equal(10.0, Math.Abs(CDbl(Find(Of Control)(stats, "Box1").Text)))
        End Using
    End Sub

End Class
