' Drives the TAF import and AP export screens as a user would, then checks what reaches the
' company file. Each test builds a throwaway company or engine, hosts a screen in a plain form,
' and fills controls found by name. Buttons that open dialogs are pressed through Click, whose
' timer answers those dialogs. Results are read back afterwards through the business objects, the
' ledger or a CSV parser, not from the screens. Two tests only feed keys to the mapping grid and
' pass if nothing throws.
Imports System.Windows.Forms
Imports BRAROZO.Core.DataAccess
Imports BRAROZO.SME
Imports BRAROZO.SME.Contact
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Integration.UI.Win
Imports BRAROZO.SME.Ledger
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinTabControl

''' <summary>
''' BRAROZO.SME.Integration.UI.Win TAFImport: on a company file made by appEngine.NewCompany with a bank account, a people
''' file and a transactions file picked in the screen's file dialog, a nominal mapping saved, the
''' bank chosen, then Import.
''' </summary>
Public Class IntegrationUIWinTests

    ''' <summary>
    ''' Searches the whole control tree by name and takes the first match. When no control has that
    ''' name, indexing the empty array fails the test at once instead of returning Nothing.
    ''' </summary>
    Private Shared Function Find(Of T As Control)(ByVal parent As Control, ByVal name As String) As T
        Return CType(parent.Controls.Find(name, True)(0), T)
    End Function

    ''' <summary>
    ''' Clicks a button and answers what it opens as a user would: the file dialog with the file's
    ''' name and Open, a message box with OK.
    ''' </summary>
    Private Shared Sub Click(ByVal owner As Form, ByVal button As Button, ByVal file As String)
        ' When the press opens a modal dialog, PerformClick does not return until that dialog
        ' closes. A Windows Forms timer still ticks inside the dialog's message loop, so this
        ' handler runs while the click is pending. A chain of dialogs, such as a warning, a save
        ' dialog and a closing message, is therefore answered one per tick, 300 ms apart.
        Dim answer As New Timer With {.Interval = 300}
        AddHandler answer.Tick, Sub()
                                    For Each open As Form In Application.OpenForms
                                        ' The form under test is skipped so its own buttons are
                                        ' never pressed by the handler.
                                        If open Is owner Then Continue For
                                        For Each c As Control In open.Controls
                                            ' Only a box whose exact type is ComboBox and whose
                                            ' text has no "*" gets the file name, so a filter box
                                            ' showing a pattern such as "*.csv" is left alone. A
                                            ' message box has no such box, so a file of Nothing is
                                            ' harmless there.
                                            If c.GetType() Is GetType(ComboBox) AndAlso Not c.Text.Contains("*") Then c.Text = file
                                        Next
                                        For Each c As Control In open.Controls
                                            ' At most one matching button is pressed per form,
                                            ' even when it has several buttons labelled Open, OK
                                            ' or Save.
                                            If TypeOf c Is Button AndAlso (c.Text = "Open" OrElse c.Text = "OK" OrElse c.Text = "Save") Then CType(c, Button).PerformClick() : Exit For
                                        Next
                                        ' Only the first open form other than the owner is
                                        ' answered on each tick. The next dialog waits for the
                                        ' next tick.
                                        Exit For
                                    Next
                                End Sub
        answer.Start()
        button.PerformClick()
        ' Stopped once the click returns so the timer cannot answer forms the test opens later.
        answer.Stop()
    End Sub

    <Fact>
    Public Sub TAFImportAddsTheClientAndPostsItsTransactions()
        ' A fresh folder under the temp path keeps this run's company file and CSVs apart from
        ' every other run.
        Dim dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(dir)
        Dim file As String = Path.Combine(dir, "Books.mdb")
        Dim company As New cCompany
        company.Name = "TAF Import Ltd"
        ' The company file is created first. ImportCharts and the engine then open it through
        ' connect, which is the provider prefix followed by the file path and ";".
        appEngine.NewCompany(company, file, "", "", True, ChartType.Standard, NominalFormat.Limited, Nothing)
        Dim connect As String = GLOBALS.DBProvider & file & ";"
        appEngine.ImportCharts(connect)
        Dim engine As New appEngine(connect, True)
        ' The bank that takes the receipts: a bank contact and its account on 6400.
        Dim bankContact As New cBank(connect)
        bankContact.Code = "BANK"
        bankContact.Name = "High Street Bank"
        bankContact.Save()
        Dim bankAccount As New cBankAccount(connect)
        bankAccount.ContactID = bankContact.ContactID
        ' Ties the bank to nominal 6400. This is the code typed into the import's bank combo and
        ' the code the receipt is expected to post to.
        bankAccount.NominalAccount = engine.GetNominalAccount("6400")
        bankAccount.Save()

        Dim people As String = Path.Combine(dir, "people.csv")
        ' A header row and one person. Title, Forenames and Surname of SMITH01 are expected to
        ' come back as the customer name "Mr John Smith".
        IO.File.WriteAllText(people, "Ident,Title,Forenames,Surname,Addr 1,Addr 2,Addr 3,Town,County,Postcode,Phone,Fax" & vbLf &
                                     "SMITH01,Mr,John,Smith,1 High Street,,,Leeds,West Yorkshire,LS1 1AA,0113 496 0000," & vbLf)
        Dim transactions As String = Path.Combine(dir, "transactions.csv")
        ' An invoice of 100 net plus 20 VAT on TAF code FEES, and a receipt of 120 from the same
        ' client. The receipt equals the invoice gross, 100 + 20 = 120.
        IO.File.WriteAllText(transactions, "SI,SMITH01,FEES,,150324,TAF1,Accounts,100.00,20,20.00" & vbLf &
                                           "SR,SMITH01,FEES,,200324,TAF2,Payment,120.00,0,0" & vbLf)

        Using form As New Form
            Dim screen As New TAFImport
            screen.ConnectBroker = engine.ConnectionBroker
            screen.AppEngine = engine
            screen.Dock = DockStyle.Fill
            form.Controls.Add(screen)
            form.Show()
            Dim tabs As UltraTabControl = Find(Of UltraTabControl)(screen, "TabControl")

            ' Each file is loaded from its own tab, and the tab is selected before its button is
            ' pressed, as a user would.
            tabs.SelectedTab = tabs.Tabs(0)
            Click(form, Find(Of Button)(screen, "btnPopulateTransactions"), transactions)
            tabs.SelectedTab = tabs.Tabs(2)
            Click(form, Find(Of Button)(screen, "btnPopulatePeople"), people)

            tabs.SelectedTab = tabs.Tabs(5)
            Dim mapping As UltraGrid = Find(Of UltraGrid)(screen, "grdNominalCodeSetup")
            ' The first mapping row sends FEES to 4100. It is saved before the import, so the
            ' invoice net can post to 4100.
            mapping.Rows(0).Cells("TAFCODE").Value = "FEES"
            mapping.Rows(0).Cells("NOMINALCODE").Value = "4100"
            Find(Of Button)(screen, "btnSaveMappings").PerformClick()

            tabs.SelectedTab = tabs.Tabs(3)
            Dim bank As UltraCombo = Find(Of UltraCombo)(screen, "UltraCombo1")
            ' Focus goes into the combo, 6400 is typed, then focus moves to Import as it would
            ' when a user clicks that button.
            bank.Focus()
            bank.Text = "6400"
            Find(Of Button)(screen, "brnImport3").Focus()

            ' "Import was completed successfully" is answered, and the screen closes its form.
            Click(form, Find(Of Button)(screen, "brnImport3"), Nothing)
            Assert.True(screen.IsDisposed)
        End Using

        Dim customers As New cCustomerList
        customers.Populate(connect, "SMITH01")
        Assert.Equal("Mr John Smith", customers.Item("SMITH01").Name)

        Dim ledger As New cLedger
        ledger.Populate(connect, "ALL")
        Dim posted As New List(Of String)
        For Each item As cLedgerItem In ledger
            ' Each ledger item becomes "analysis code, space, amount". One Contains check
            ' therefore tests the account and the signed amount together.
            posted.Add(engine.GetNominalAccount(item.NominalAccount.AccountID).AnalysisCode & " " & item.BaseAmount)
        Next
        ' The invoice's net on the code mapped to FEES (a credit), the receipt into the chosen bank
        ' (a debit).
        Assert.Contains("4100 100", posted)
        Assert.Contains("6400 -120", posted)
    End Sub

    <Fact>
    Public Sub TAFMappingDeleteWithNoRowSelectedDoesNotThrow()
        Dim engine As appEngine = NewEngine("TAF Mapping Ltd")
        Dim screen As New TAFImport
        screen.ConnectBroker = engine.ConnectionBroker
        screen.AppEngine = engine
        Using form As Form = Show(screen)
            Dim tabs As UltraTabControl = Find(Of UltraTabControl)(screen, "TabControl")
            tabs.SelectedTab = tabs.Tabs(5)
            Dim mapping As UltraGrid = Find(Of UltraGrid)(screen, "grdNominalCodeSetup")
            ' Delete pressed while a mapping cell is active and no row is selected.
            mapping.ActiveCell = mapping.Rows(0).Cells("TAFCODE")
            ' Confirms the precondition: a cell is active, but no row is selected.
            Assert.Equal(0, mapping.Selected.Rows.Count)
            ' OnKeyDown is protected, so it is called by reflection straight on the grid. An
            ' exception in the handler surfaces as a TargetInvocationException and fails the test,
            ' which asserts nothing else.
            GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(mapping, New Object() {New KeyEventArgs(Keys.Delete)})
        End Using
    End Sub

    <Fact>
    Public Sub TAFMappingKeysWithNoActiveCellDoNotThrow()
        Dim engine As appEngine = NewEngine("TAF Keys Ltd")
        Dim screen As New TAFImport
        screen.ConnectBroker = engine.ConnectionBroker
        screen.AppEngine = engine
        Using form As Form = Show(screen)
            Dim tabs As UltraTabControl = Find(Of UltraTabControl)(screen, "TabControl")
            tabs.SelectedTab = tabs.Tabs(5)
            Dim mapping As UltraGrid = Find(Of UltraGrid)(screen, "grdNominalCodeSetup")
            ' A letter and F8 typed while the mapping grid has focus and no cell is active.
            mapping.Focus()
            ' Cleared after focusing, so the keys arrive with no active cell, which is the case
            ' under test.
            mapping.ActiveCell = Nothing
            ' Both the key press and the F8 key-down reach the protected handlers the same way.
            ' The test passes only if neither throws.
            GetType(Control).GetMethod("OnKeyPress", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(mapping, New Object() {New KeyPressEventArgs("a"c)})
            GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(mapping, New Object() {New KeyEventArgs(Keys.F8)})
        End Using
    End Sub

    <Fact>
    Public Sub APExportQuotesAReferenceThatHasAComma()
        Dim engine As appEngine = NewEngine("AP Export Ltd")
        Dim journals As New cJournalList
        ' Two lines of 25 and -25 on 7600 and 6400 balance to zero. Both carry the batch reference
        ' "J1, adj", whose comma the export has to quote.
        For Each line As KeyValuePair(Of String, Double) In New Dictionary(Of String, Double) From {{"7600", 25}, {"6400", -25}}
            Dim journal As New cJournalItem(engine.ConnectionBroker)
            journal.NominalAccount = engine.GetNominalAccount(line.Key)
            journal.TransDate = #1/15/2026#
            journal.BaseAmount = line.Value
            journal.BatchRef = "J1, adj"
            journals.Add(journal)
        Next
        ' The journal must post before anything exists to export.
        Assert.Equal(-1, engine.PostJournalEntries(journals, False))
        Dim file As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() & ".csv")

        ' The form is disposed when the Using block ends, after Click has returned with all
        ' dialogs answered.
        Using form As Form = Show(New APIntegration With {.setAppEngine = engine})
            ' The warning is answered OK, the file named and saved, the closing message answered OK.
            Click(form, Find(Of Button)(form, "Button1"), file)
        End Using

        ' Read as a standard CSV, as the program's own import (TAFImport) reads one.
        Using parser As New Microsoft.VisualBasic.FileIO.TextFieldParser(file)
            parser.SetDelimiters(",")
            ' With quotes honoured, a quoted "J1, adj" stays one field. Unquoted, it would split
            ' into "J1" and " adj", giving six fields instead of five.
            parser.HasFieldsEnclosedInQuotes = True
            Dim lines As Integer = 0
            Do While Not parser.EndOfData
                Dim fields() As String = parser.ReadFields()
                Assert.Equal(5, fields.Length)
                Assert.EndsWith("J1, adj", fields(4))
                lines += 1
            Loop
            ' One CSV line per journal line, so two lines.
            Assert.Equal(2, lines)
        End Using
    End Sub

End Class
