Imports System.Windows.Forms
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Period.UI.Win

''' <summary>
''' Period > Period End on a new company: the company's mode, as its counters store it, lets the
''' screen perform the period end of the ticked ledgers.
''' </summary>
Partial Public Class PeriodUIWinTests

    ' Answers each message box as it shows with the next of the answers; the queue keeps what is left.
    Private Shared Function AnswerBoxes(ByVal answers As Queue(Of DialogResult)) As Timer
        Dim timer As New Timer With {.Interval = 200}
        AddHandler timer.Tick, Sub()
                                   For Each f As Form In Application.OpenForms
                                       If f.GetType().Name = "MessageBoxForm" AndAlso f.Visible AndAlso answers.Count > 0 Then
                                           f.DialogResult = answers.Dequeue()
                                           Exit For
                                       End If
                                   Next
                               End Sub
        timer.Start()
        Return timer
    End Function

    <Fact>
    Public Sub PerformPeriodEndClosesTheTickedLedgerOfANewCompany()
        Dim engine As appEngine = NewEngine("Mode Test Ltd")
        engine.LookupCodes.Counters.ConnectionBroker = engine.ConnectionBroker
        engine.LookupCodes.Counters.Initialise()
        engine = New appEngine(engine.ConnectionBroker, True)

        ' Yes to "perform a period end?", No to the backup, OK to "Period End Complete".
        Dim answers As New Queue(Of DialogResult)(New DialogResult() {DialogResult.Yes, DialogResult.No, DialogResult.OK})
        Using form As New Form
            Dim screen As New PeriodEnd(engine)
            form.Controls.Add(screen)
            form.Show()
            Dim perform As Button = Find(Of Button)(screen, "btnNext")
            Assert.True(perform.Enabled)
            Find(Of CheckBox)(screen, "chkSales").Checked = True
            Dim answer As Timer = AnswerBoxes(answers)
            perform.PerformClick()
            answer.Stop()
        End Using
        Assert.Equal(0, answers.Count)
        Assert.Equal(1, Count(engine.ConnectionBroker, "SELECT COUNT(*) FROM tblPeriod WHERE SalesPeriodEnd <> 0 AND PeriodNo = 1"))
        Assert.Equal(0, Count(engine.ConnectionBroker, "SELECT COUNT(*) FROM tblPeriod WHERE NominalPeriodEnd <> 0"))
    End Sub

    <Fact>
    Public Sub PeriodEndOfTheLastOpenPeriodTurnsPerformOff()
        Dim engine As appEngine = NewEngine("Last Period Ltd")
        engine.LookupCodes.Counters.ConnectionBroker = engine.ConnectionBroker
        engine.LookupCodes.Counters.Initialise()
        ' Every ledger of the year is closed but the sales ledger of the first period.
        Dim year As New BRAROZO.SME.Period.cPeriodList
        year.Populate(engine.ConnectionBroker)
        For Each p As BRAROZO.SME.Period.cPeriod In year
            p.SalesPeriodEnd = p.PeriodNo <> 1
            p.PurchasePeriodEnd = True
            p.NominalPeriodEnd = True
            p.StockPeriodEnd = True
            p.Save()
        Next
        engine = New appEngine(engine.ConnectionBroker, True)

        Dim answers As New Queue(Of DialogResult)(New DialogResult() {DialogResult.Yes, DialogResult.No, DialogResult.OK})
        Using form As New Form
            Dim screen As New PeriodEnd(engine)
            form.Controls.Add(screen)
            form.Show()
            Dim perform As Button = Find(Of Button)(screen, "btnNext")
            Assert.True(perform.Enabled)
            Find(Of CheckBox)(screen, "chkSales").Checked = True
            Dim answer As Timer = AnswerBoxes(answers)
            perform.PerformClick()
            answer.Stop()
            Assert.Equal(0, answers.Count)
            Assert.False(perform.Enabled)
        End Using
    End Sub

End Class
