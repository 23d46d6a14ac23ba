' Drives the nominal screens that find accounts by group and sub-group letter against a new
' company per test, each made with NewEngine under its own name. Data goes in either through
' PostJournals, which posts journal lines dated 15/01/2026 through the engine, or through the
' screens themselves, hosted on a plain Form or a ToolbarKeysTests.Host. Results are read back
' from the screens' grids with Codes, or from tblNominalLedger and tblNominalList by SQL through
' Count. Where a save or the depreciation dialog raises message boxes, their answers are queued
' with AnswerBoxes just before the action, and the returned timer is stopped after it.
Imports System.Windows.Forms
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME
Imports BRAROZO.SME.Ledger
Imports BRAROZO.SME.Ledger.UI.Win

''' <summary>
''' The nominal screens that find their accounts by group and sub-group letter: Nominal > Fixed Assets
''' (view, new, depreciation) and Period > Year End, on the standard chart, where the fixed assets sit
''' on D/E with their depreciation on D/G.
''' </summary>
Partial Public Class PeriodUIWinTests

    ''' <summary>
    ''' Reads the named column of every row as a string, in the grid's row order. The callers
    ''' compare the result with arrays element by element, so both the set of codes and their order
    ''' are checked. An empty grid gives an empty list.
    ''' </summary>
    Private Shared Function Codes(ByVal grid As Infragistics.Win.UltraWinGrid.UltraGrid, ByVal key As String) As List(Of String)
        Dim found As New List(Of String)
        For i As Integer = 0 To grid.Rows.Count - 1
            found.Add(CStr(grid.Rows(i).Cells(key).Value))
        Next
        Return found
    End Function

    <Fact>
    Public Sub FixedAssetsViewListsTheAssetsWithTheirRates()
        Dim engine As appEngine = NewEngine("Fixed Assets Ltd")
        Using form As New Form
            ' As Nominal > Fixed Assets > View Fixed Assets opens it.
            Dim rates As New NominalRates
            rates.setFormType = NominalRates.formUse.Fixed_Asset_View
            rates.setAppEngine = engine
            ' The letters come from the same lookup functions for the Assets group and the FAD
            ' sub-group rather than from literals, so the test follows the chart's own lettering.
            rates.nomGroup = BRAROZO.SME.Functions.Functions.GetNominalGroupLetter(NominalGroupIndex.Assets)
            rates.nomSubGroup = BRAROZO.SME.Functions.Functions.GetNominalSubGroupLetter(NominalSubGroupIndex.FAD)
            form.Controls.Add(rates)
            form.Show()
            Dim grid As Infragistics.Win.UltraWinGrid.UltraGrid = Find(Of Infragistics.Win.UltraWinGrid.UltraGrid)(rates, "grdNominalRates")
            ' Five codes ending in 1, in this order; 0021 is the account the depreciation tests
            ' below charge for the 0020 asset.
            Assert.Equal(New String() {"0011", "0021", "0031", "0041", "0051"}, Codes(grid, "AnalysisCode").ToArray())
            ' Row 1 is 0021, so its rate of 20 must agree with the Rate the depreciation adjuster
            ' shows for the same account.
            Assert.Equal("20", grid.Rows(1).Cells("NomRate").Text)
        End Using
    End Sub

    <Fact>
    Public Sub NewFixedAssetOffersAnAccountInEachSubGroupOfTheAssets()
        Dim engine As appEngine = NewEngine("New Fixed Asset Ltd")
        Using form As New Form
            Dim asset As New FixedAssetsPartnerships
            asset.setFormType = FixedAssetsPartnerships.formUse.Fixed_Assets
            form.Controls.Add(asset)
            ' Unlike the view screen, the engine is set here after the control is added to the
            ' form but before it is shown.
            asset.setAppEngine = engine
            form.Show()
            Dim grid As Infragistics.Win.UltraWinGrid.UltraGrid = Find(Of Infragistics.Win.UltraWinGrid.UltraGrid)(asset, "grdCodes")
            Assert.Equal(New String() {"E", "G", "H", "I"}, Codes(grid, "SubGroup").ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub NewFixedAssetRefusesTheSameCodeTwiceInItsSet()
        Dim engine As appEngine = NewEngine("Fixed Asset Codes Ltd")
        Using form As New Form
            Dim asset As New FixedAssetsPartnerships
            asset.setFormType = FixedAssetsPartnerships.formUse.Fixed_Assets
            form.Controls.Add(asset)
            asset.setAppEngine = engine
            form.Show()
            Dim grid As Infragistics.Win.UltraWinGrid.UltraGrid = Find(Of Infragistics.Win.UltraWinGrid.UltraGrid)(asset, "grdCodes")
            Find(Of TextBox)(asset, "txtName").Text = "Van"
            ' The last row is given the code proposed for the first.
            Dim code As String = CStr(grid.Rows(0).Cells("AnalysisCode").Value)
            grid.Rows(grid.Rows.Count - 1).Cells("AnalysisCode").Value = code
            ' Up to two OK answers are queued for the boxes raised by the refused save.
            Dim answer As Timer = AnswerBoxes(New Queue(Of DialogResult)(New DialogResult() {DialogResult.OK, DialogResult.OK}))
            asset.SaveData(False)
            ' The timer is stopped straight after the save, so that no leftover answer reaches a
            ' later box.
            answer.Stop()
            ' Both checks are needed. errorSaving shows that the save was refused, and a count of
            ' zero shows that no account with the shared code reached tblNominalList, not even the
            ' first row's.
            Assert.True(asset.errorSaving)
            Assert.Equal(0, Count(engine.ConnectionBroker, "SELECT COUNT(*) FROM tblNominalList WHERE AnalysisCode1 = '" & code & "'"))
        End Using
    End Sub

    <Fact>
    Public Sub DepreciationAdjustmentOfAnAssetIsPostedBalanced()
        Dim engine As appEngine = NewEngine("Depreciation Ltd")
        ' A fixed run date makes the proposed adjustment independent of the day the test runs.
        engine.RunDate = #1/31/2026#
        ' Plant and machinery of 1000 bought from the bank; the chart gives its depreciation 20%.
        PostJournals(engine, New Dictionary(Of String, Double) From {{"0020", -1000}, {"6400", 1000}})
        Dim answers As New Queue(Of DialogResult)(New DialogResult() {DialogResult.Yes})
        Using dialog As Form = DepreciationAdjuster.GetDialog(engine)
            dialog.Show()
            Dim grid As Infragistics.Win.UltraWinGrid.UltraGrid = Find(Of Infragistics.Win.UltraWinGrid.UltraGrid)(dialog, "UltraGrid1")
            Dim assets As List(Of String) = Codes(grid, "Code")
            Assert.Equal(New String() {"0011", "0021", "0031", "0041", "0051"}, assets.ToArray())
            Assert.Equal(20.0, CDbl(grid.Rows(assets.IndexOf("0021")).Cells("Rate").Value))
            ' 200 is 20% of the 1000 posted to 0020: 1000 × 20 / 100.
            Assert.Equal(200.0, CDbl(grid.Rows(assets.IndexOf("0021")).Cells("Adjustment").Value))
            ' The answers start only now, after the grid checks, so the single Yes goes to the box
            ' raised by Button3's click.
            Dim answer As Timer = AnswerBoxes(answers)
            Find(Of Button)(dialog, "Button3").PerformClick()
            answer.Stop()
        End Using
        Dim connect As String = engine.ConnectionBroker
        ' Credits are positive in this ledger. Exactly one line of +200 on 0021 and one of -200 on
        ' 8000 shows the charge was posted once and balanced; a repeated post would make either
        ' count 2.
        Assert.Equal(1, Count(connect, "SELECT COUNT(*) FROM tblNominalLedger l JOIN tblNominalList n ON n.NominalID = l.NominalID WHERE n.AnalysisCode1 = '0021' AND l.BaseAmount = 200"))
        Assert.Equal(1, Count(connect, "SELECT COUNT(*) FROM tblNominalLedger l JOIN tblNominalList n ON n.NominalID = l.NominalID WHERE n.AnalysisCode1 = '8000' AND l.BaseAmount = -200"))
    End Sub

    <Fact>
    Public Sub FinalYearEndClosesTheExpensesToProfitAndLoss()
        Dim engine As appEngine = NewEngine("Year End Ltd")
        ' Purchases of 500 and rent of 200 paid from the bank, sales of 1000 paid into it.
        PostJournals(engine, New Dictionary(Of String, Double) From {{"5000", -500}, {"7300", -200}, {"4000", 1000}, {"6400", -300}})
        FinalYearEnd(engine)
        Dim connect As String = engine.ConnectionBroker
        ' The date function compares the day alone, so only the closing lines dated 31/12/2026 are
        ' counted and the January journals are left out.
        Dim yearEnd As String = "SELECT COUNT(*) FROM tblNominalLedger l JOIN tblNominalList n ON n.NominalID = l.NominalID WHERE date(l.TransDate) = '2026-12-31' AND "
        ' Each profit and loss line is reversed by its own amount: purchases on 5000 get +500
        ' against -500 on 3200, rent on 7300 gets +200, and sales on 4000 get -1000.
        Assert.Equal(1, Count(connect, yearEnd & "n.AnalysisCode1 = '5000' AND l.BaseAmount = 500"))
        Assert.Equal(1, Count(connect, yearEnd & "n.AnalysisCode1 = '3200' AND l.BaseAmount = -500"))
        Assert.Equal(1, Count(connect, yearEnd & "n.AnalysisCode1 = '7300' AND l.BaseAmount = 200"))
        Assert.Equal(1, Count(connect, yearEnd & "n.AnalysisCode1 = '4000' AND l.BaseAmount = -1000"))
        ' The inner query totals each account in the listed groups. The outer query counts the
        ' accounts whose rounded total is not zero, which must be none after the close.
        Assert.Equal(0, Count(connect, "SELECT COUNT(*) FROM (SELECT SUM(l.BaseAmount) AS total FROM tblNominalLedger l JOIN tblNominalList n ON n.NominalID = l.NominalID WHERE n.[Group] IN ('A', 'B', 'G', 'J', 'K') GROUP BY l.NominalID) WHERE round(total, 2) <> 0"))
        ' 3200 keeps the year's net result: +1000 sales - 500 purchases - 200 rent = 300. Count
        ' returns the query's single value, here a sum.
        Assert.Equal(300, Count(connect, "SELECT CAST(SUM(l.BaseAmount) AS INTEGER) FROM tblNominalLedger l JOIN tblNominalList n ON n.NominalID = l.NominalID WHERE n.AnalysisCode1 = '3200'"))
        ' The whole ledger must still net to zero once the closing lines are added.
        Assert.Equal(0, Count(connect, "SELECT COUNT(*) FROM (SELECT SUM(BaseAmount) AS total FROM tblNominalLedger) WHERE round(total, 2) <> 0"))
    End Sub

    ' The new nominal account screen, as Nominal > Create New Nominal Account opens it.
    Private Shared Function OpenNewNominalAccount(ByVal engine As appEngine, ByVal host As ToolbarKeysTests.Host) As NominalAccountNew
        ' The screen gets a new cNominalAccount on the engine's connection before it is opened.
        ' The VAT test reads that same object back through setNomAcc to learn which group and
        ' sub-group the screen defaulted to.
        Dim screen As New NominalAccountNew
        screen.WindowsManager = host.Manager
        screen.setAppEngine = engine
        screen.setNomAcc = New BRAROZO.SME.Codes.cNominalAccount(engine.ConnectionBroker)
        host.Open(screen)
        Return screen
    End Function

    <Fact>
    Public Sub NewNominalAccountShowsTheTypeAndSubTypePickedByTheirDescriptions()
        Dim engine As appEngine = NewEngine("Nominal Types Ltd")
        Using host As New ToolbarKeysTests.Host
            Dim screen As NominalAccountNew = OpenNewNominalAccount(engine, host)
            Dim type As Infragistics.Win.UltraWinGrid.UltraCombo = Find(Of Infragistics.Win.UltraWinGrid.UltraCombo)(screen, "cmbType")
            ' Row 1 rather than row 0 is picked, and the combo must then show the row's
            ' description, Debtors, as its text.
            type.SelectedRow = type.Rows(1)
            Assert.Equal("Debtors", type.Text)
            Dim subType As Infragistics.Win.UltraWinGrid.UltraCombo = Find(Of Infragistics.Win.UltraWinGrid.UltraCombo)(screen, "cmbSubType")
            subType.SelectedRow = subType.Rows(1)
            Assert.Equal("Sundry debtors", subType.Text)
        End Using
    End Sub

    <Fact>
    Public Sub NewNominalAccountOpensWithTheDefaultVATCodeOfItsType()
        Dim engine As appEngine = NewEngine("Nominal VAT Ltd")
        Using host As New ToolbarKeysTests.Host
            Dim screen As NominalAccountNew = OpenNewNominalAccount(engine, host)
            Dim account As BRAROZO.SME.Codes.cNominalAccount = screen.setNomAcc
            ' The expected code comes from the same lookup on the account's own group and
            ' sub-group, so the test holds whichever type the screen defaults to. It is compared
            ' as text because the combo's Text is a string.
            Dim expected As Integer = New BRAROZO.SME.Functions.Functions().GetDefaultVATCode(account.Group, account.SubGroup)
            Assert.Equal(CStr(expected), Find(Of Infragistics.Win.UltraWinGrid.UltraCombo)(screen, "cmbVAT").Text)
        End Using
    End Sub

    <Fact>
    Public Sub SaveAndNewStoresEachNewNominalAccountInAnIncomeSubTypeOfTheDefaultType()
        Dim engine As appEngine = NewEngine("Nominal Income Ltd")
        Using host As New ToolbarKeysTests.Host
            Dim screen As NominalAccountNew = OpenNewNominalAccount(engine, host)
            Dim subType As Infragistics.Win.UltraWinGrid.UltraCombo = Find(Of Infragistics.Win.UltraWinGrid.UltraCombo)(screen, "cmbSubType")
            ' Save and New twice: the second account is made on the form the first one cleared.
            For Each code As String In {"4950", "4960"}
                Find(Of TextBox)(screen, "txtCode").Text = code
                Find(Of TextBox)(screen, "txtDescription").Text = "Sundry income " & code
                ' The last sub-type row is picked each time. Its SubGroup cell is read back so the
                ' SQL can check the exact sub-group stored.
                subType.SelectedRow = subType.Rows(subType.Rows.Count - 1)
                Dim subGroup As String = subType.SelectedRow.Cells("SubGroup").Text
                ' The save is fired through the shared Events class, not through a control on the
                ' screen.
                Call New BRAROZO.SME.Financials.Win.Events.Events().FireNominalSaveAndNewAccount()
                ' Exactly one row per code, in group B and the picked sub-group, shows each
                ' account was stored once. On the second pass this also covers an account entered
                ' on the form the first save cleared.
                Assert.Equal(1, Count(engine.ConnectionBroker, "SELECT COUNT(*) FROM tblNominalList WHERE AnalysisCode1 = '" & code & "' AND [Group] = 'B' AND SubGroup = '" & subGroup & "'"))
            Next
        End Using
    End Sub

    <Fact>
    Public Sub FinalYearEndSharesThePartnershipProfitBetweenThePartners()
        Dim engine As appEngine = NewEngine("Year End Partners", NominalFormat.Partnership)
        ' The company's nominal format, as the wizard's settings give it on opening.
        engine.NominalFormat = NominalFormat.Partnership
        ' Sales of 1000 paid into the bank; the chart shares the profit 50/50 on 3003 and 3013.
        PostJournals(engine, New Dictionary(Of String, Double) From {{"4000", 1000}, {"6400", -1000}})
        FinalYearEnd(engine)
        Dim connect As String = engine.ConnectionBroker
        Dim balance As String = "SELECT CAST(SUM(l.BaseAmount) AS INTEGER) FROM tblNominalLedger l JOIN tblNominalList n ON n.NominalID = l.NominalID WHERE n.AnalysisCode1 = "
        ' The 1000 profit is split 500 and 500 onto 3002 and 3012, and 3200 nets to zero, so none
        ' of the profit is left there.
        Assert.Equal(500, Count(connect, balance & "'3002'"))
        Assert.Equal(500, Count(connect, balance & "'3012'"))
        Assert.Equal(0, Count(connect, balance & "'3200'"))
        Assert.Equal(0, Count(connect, "SELECT COUNT(*) FROM (SELECT SUM(BaseAmount) AS total FROM tblNominalLedger) WHERE round(total, 2) <> 0"))
    End Sub

    <Fact>
    Public Sub DepreciationIsChargedOnceAYearOnTheReducedValue()
        Dim engine As appEngine = NewEngine("Depreciation Years Ltd")
        engine.RunDate = #1/31/2026#
        ' Plant and machinery of 1000 bought from the bank, depreciated at the chart's 20%.
        PostJournals(engine, New Dictionary(Of String, Double) From {{"0020", -1000}, {"6400", 1000}})
        ' Collects the adjustment proposed for 0021 on each of three runs. Run 1 proposes 200 (20%
        ' of 1000). Run 2, in the same year, proposes 0. Run 3, in the next year, proposes 160,
        ' which is 20% of the reduced value 1000 - 200 = 800.
        Dim proposed As New List(Of Double)
        For run As Integer = 1 To 3
            If run = 3 Then
                ' The year ended, and the next year's periods made, as the period end makes them.
                FinalYearEnd(engine)
                ' Monthly periods are made from 31/01/2027, so the next year exists before the
                ' engine is moved into it.
                Call New BRAROZO.SME.Period.CalculatePeriodEndDates().Calculate(engine.ConnectionBroker, PeriodEndType.Monthly, #1/31/2027#, True, False)
                Dim nextYear As New BRAROZO.SME.Period.cPeriod(engine.ConnectionBroker)
                ' The current period is taken from a new cPeriod on the same connection, read
                ' after the new periods were made.
                engine.CurrentNominalPeriodID = nextYear.GetYearEndPeriodID()
            End If
            ' Each run gets a new queue of Yes then OK, and its timer is stopped at the end of
            ' that run, so unused answers never carry over to the next run.
            Dim answer As Timer = AnswerBoxes(New Queue(Of DialogResult)(New DialogResult() {DialogResult.Yes, DialogResult.OK}))
            Using dialog As Form = DepreciationAdjuster.GetDialog(engine)
                dialog.Show()
                Dim grid As Infragistics.Win.UltraWinGrid.UltraGrid = Find(Of Infragistics.Win.UltraWinGrid.UltraGrid)(dialog, "UltraGrid1")
                ' The row index of 0021 is looked up on every run rather than fixed.
                proposed.Add(CDbl(grid.Rows(Codes(grid, "Code").IndexOf("0021")).Cells("Adjustment").Value))
                Find(Of Button)(dialog, "Button3").PerformClick()
            End Using
            answer.Stop()
        Next
        Assert.Equal(New Double() {200, 0, 160}, proposed.ToArray())
    End Sub

    ''' <summary>Journal lines on 15/01/2026, each account's amount, posted as the journal screen posts them.</summary>
    Friend Shared Sub PostJournals(ByVal engine As appEngine, ByVal lines As Dictionary(Of String, Double))
        ' All lines go into one list and are posted in a single call. Each key must be a code in
        ' the chart, since its account is looked up through the engine. Being dictionary keys, the
        ' accounts appear at most once each.
        Dim journals As New cJournalList
        For Each line As KeyValuePair(Of String, Double) In lines
            Dim journal As New cJournalItem(engine.ConnectionBroker)
            journal.NominalAccount = engine.GetNominalAccount(line.Key)
            journal.TransDate = #1/15/2026#
            journal.BaseAmount = line.Value
            journals.Add(journal)
        Next
        ' -1 is the return the test expects from a successful post. Any other value stops the test
        ' before later checks run on a ledger without the journals.
        Assert.Equal(-1, engine.PostJournalEntries(journals, False))
    End Sub

    ''' <summary>Period > Year End's final run.</summary>
    Private Shared Sub FinalYearEnd(ByVal engine As appEngine)
        ' The year-end control is shown on a form before PerformYearEnd runs. The form is disposed
        ' once the run returns, so later checks read only the database.
        Using form As New Form
            Dim screen As New BRAROZO.SME.Period.UI.Win.NominalYearEnd(engine)
            form.Controls.Add(screen)
            form.Show()
            screen.PerformYearEnd(False)
        End Using
    End Sub

End Class
