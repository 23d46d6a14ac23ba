Imports System.Windows.Forms
Imports BRAROZO.Core.DataAccess
Imports BRAROZO.SME
Imports BRAROZO.SME.Contact
Imports BRAROZO.SME.Contact.UI.Win
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Financials.Win.WinManager
Imports BRAROZO.SME.Invoice

''' <summary>
''' BRAROZO.SME.Contact.UI.Win ContactsListView: the customer list on a company file made by appEngine.NewCompany with the
''' standard chart, after a customer is saved; LoadedCompanyDetails on a company made with the wizard's numbers;
''' the new-customer screen saving a customer with the EC code a fresh company's defaults give, and with the categories
''' chosen after its EC code was cleared, and opened on a company whose default EC code is blank;
''' the bank screen saving a bank with one account on a chart bank nominal, and the Banks list;
''' on the bank screen, a new bank's account keeping the opening balance typed, an account edited after the new
''' bank's save, an account deleted after the new bank's save, an account of a saved bank deleted on its screen, no
''' account shown once a bank without accounts is picked on a second bank's screen, an account of a saved bank kept
''' when its edit is cancelled, the Sales nominal keeping its code
''' when a new customer opened over a new bank's screen is saved, New on the accounts part once its accounts are
''' cleared;
''' the company address part keeping as default the address ticked before the company is saved;
''' a customer's Activity tab listing each of its quotes;
''' a customer's screen showing the balance an invoice posted elsewhere leaves.
''' </summary>
Public Class ContactUIWinTests

    <Fact>
    Public Sub ContactsListShowsASavedCustomer()
        Dim dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(dir)
        Dim file As String = Path.Combine(dir, "Books.mdb")
        Dim company As New cCompany
        company.Name = "Contact Test Ltd"
        appEngine.NewCompany(company, file, "", "", True, ChartType.Standard, NominalFormat.Limited, Nothing)
        Dim connect As String = GLOBALS.DBProvider & file & ";"
        appEngine.ImportCharts(connect)

        Dim customer As New cCustomer(connect)
        customer.Code = "ACME"
        customer.Name = "Acme Ltd"
        Assert.True(customer.Save() > 0)

        Dim engine As New appEngine(connect, True)
        Using form As New Form
            Dim list As New ContactsListView(form, engine)
            list.BusinessObject = New cCustomer(connect)
            form.Controls.Add(list)
            form.Show()

            Dim view As ListView = CType(list.Controls("lvCustList"), ListView)
            Assert.Equal(1, view.Items.Count)
            Assert.Equal("ACME", view.Items(0).Text)
            Assert.Equal("Acme Ltd", view.Items(0).SubItems(1).Text)
        End Using
    End Sub

    <Fact>
    Public Sub DetailsShowTheLimitedStandardVatCompanyTheWizardMade()
        ' The numbers the wizard passes: 1 from its Limited button, the chart list's second entry
        ' (Standard Chart), and StandVatAcc from its standard VAT button.
        Dim dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(dir)
        Dim file As String = Path.Combine(dir, "Books.mdb")
        Dim company As New cCompany
        company.Name = "Details Test Ltd"
        company = appEngine.NewCompany(company, file, "", "", True, CType(1, ChartType), CType(1, NominalFormat), Nothing)
        Dim connect As String = GLOBALS.DBProvider & file & ";"
        appEngine.ImportCharts(connect)
        Dim engine As New appEngine(connect, True)
        engine.SetAppEngineSettings(company, VatRegistration.StandVatAcc, False, "", "", 1, 0, Date.Now, "user", "network", 1, False)
        engine.SaveSettings(connect)

        Using form As New Form
            Dim details As New LoadedCompanyDetails
            form.Controls.Add(details)
            form.Show()
            details.SelectionChanged(connect, New appEngine(connect, True))
            Assert.Equal("Limited Company", details.Controls("txtNomFormat").Text)
            Assert.Equal("Standard VAT Accounting", details.Controls("txtVATScheme").Text)
            Assert.Equal("Standard Chart", details.Controls("txtChart").Text)
        End Using
    End Sub

    <Fact>
    Public Sub NewCustomerScreenTakesTheCompanyDefaultsOfAFreshCompany()
        Dim dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(dir)
        Dim file As String = Path.Combine(dir, "Books.mdb")
        Dim company As New cCompany
        company.Name = "Defaults Test Ltd"
        appEngine.NewCompany(company, file, "", "", True, ChartType.Standard, NominalFormat.Limited, Nothing)
        Dim connect As String = GLOBALS.DBProvider & file & ";"
        appEngine.ImportCharts(connect)
        Dim engine As New appEngine(connect, True)

        Using main As New Form
            main.IsMdiContainer = True
            main.Show()
            OneWindowsManager.StartAfresh()
            Dim manager As New finWindowsManager(main)
            ToolbarMaster.m_ToolbarManager = New Infragistics.Win.UltraWinToolbars.UltraToolbarsManager
            ToolbarMaster.m_ToolbarManager.DockWithinContainer = main
            ToolbarMaster.m_Toolbar = ToolbarMaster.m_ToolbarManager.Toolbars.AddToolbar("Toolbar")
            Try
                Dim screen As New pContactDetails
                screen.WindowsManager = manager
                screen.AppEngine = engine
                screen.NewContact = True
                screen.BusinessObject = New cCustomer(connect)
                manager.CreateForm(screen, "Customers", "Customer", GenericForm.genTabs.Introduction, GenericForm.genTabs.ShowAllTabs, "NO GUID", DuplicateFormTypes.None)
                Assert.Equal("GB", screen.ucmbEECCode.Text)
                screen.Controls.Find("GroupBox1", True)(0).Controls.OfType(Of TextBox)().Single(Function(t) t.MaxLength = 10).Text = "ACME"
                screen.Contact1.txtName.Text = "Acme Ltd"
                Assert.Equal(SaveReturnEnum.Succeeded, screen.SaveData(False))
                Dim saved As New cCustomerList
                saved.Populate(connect, "ACME")
                Assert.Equal("GB", CType(Assert.Single(saved), cCustomer).EECCode.Code)
            Finally
                manager.Dispose()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub NewCustomerWithNoEcCodeKeepsTheCategoriesChosenAfterATypo()
        Dim connect As String = GridCompany.NewEngine("Fresh Test Ltd").ConnectionBroker
        Dim category As New BRAROZO.SME.Codes.cCategoryCode(connect) With {.Code = "RET", .Description = "Retail", .Category = "C1"}
        category.Save()
        Dim customer As cCustomer = SavedNewCustomer(connect, Sub(screen)
                                                                  screen.ucmbEECCode.Text = ""
                                                                  For Each combo As Infragistics.Win.UltraWinGrid.UltraCombo In {screen.ucmbCat1, screen.ucmbCat2}
                                                                      combo.Text = "RTE"
                                                                      combo.Text = "RET"
                                                                  Next
                                                              End Sub)
        Assert.Equal("RET/RET", customer.Cat1.Code & "/" & customer.Cat2.Code)
    End Sub

    <Fact>
    Public Sub NewCustomerScreenOpensAndSavesWhenTheDefaultEcCodeIsBlank()
        Dim connect As String = GridCompany.NewEngine("Fresh Test Ltd").ConnectionBroker
        Using conn As New System.Data.OleDb.OleDbConnection(connect)
            conn.Open()
            Call New System.Data.OleDb.OleDbCommand("UPDATE tblDefaults SET [Value] = '' WHERE Type = 1 AND SubType = 9", conn).ExecuteNonQuery()
        End Using
        Assert.Equal("", SavedNewCustomer(connect, Sub(screen) Assert.Equal("", screen.ucmbEECCode.Text)).EECCode.Code)
    End Sub

    <Fact>
    Public Sub ActivityOfACustomerListsEachOfItsQuotes()
        Dim engine As appEngine = GridCompany.NewEngine("Activity Test Ltd")
        Dim customer As cCustomer = CustomerWithAnInvoice(engine)
        ' Quotes are saved, not posted, so neither has a transaction number yet.
        NewSalesInvoice(engine, customer.ContactID, InvoiceSubType.Quote).Save()
        NewSalesInvoice(engine, customer.ContactID, InvoiceSubType.Quote).Save()
        OnContactScreen(engine, customer, False, "Customers", "Customer",
                        Sub(screen)
                            screen.tcContactInfo.SelectedTab = screen.tabActivity
                            Assert.Equal(3, GridCompany.Grid(screen.CustSuppActivity1, "grdActivity").Rows.Count)
                        End Sub)
    End Sub

    <Fact>
    Public Sub CustomerScreenShowsTheBalanceAnInvoicePostedElsewhereLeaves()
        Dim engine As appEngine = GridCompany.NewEngine("Balance Test Ltd")
        Dim customer As cCustomer = CustomerWithAnInvoice(engine)
        OnContactScreen(engine, customer, False, "Customers", "Customer",
                        Sub(screen)
                            Dim balance As Control = screen.Controls.Find("txtBalNow", True)(0)
                            Assert.Equal(120.0, CDbl(balance.Text))
                            Assert.Equal(-1, engine.PostManualSalesInvoice(NewSalesInvoice(engine, customer.ContactID, InvoiceSubType.Regular), False))
                            ' As the screens that post raise it once they are done.
                            Call New BRAROZO.SME.Financials.Win.Events.Events().FireUpdateBalanceNow()
                            Assert.Equal(240.0, CDbl(balance.Text))
                        End Sub)
    End Sub

    ''' <summary>A customer, ACME, with a sales invoice of 120 posted by the engine as the manual invoice screen posts it.</summary>
    Private Shared Function CustomerWithAnInvoice(ByVal engine As appEngine) As cCustomer
        Dim customer As New cCustomer(engine.ConnectionBroker) With {.Code = "ACME", .Name = "Acme Ltd"}
        customer.Addresses.Add(New cAddress(engine.ConnectionBroker))
        customer.Save()
        Dim saved As New cCustomerList
        saved.Populate(engine.ConnectionBroker, "ACME")
        customer = CType(Assert.Single(saved), cCustomer)
        Assert.Equal(-1, engine.PostManualSalesInvoice(NewSalesInvoice(engine, customer.ContactID, InvoiceSubType.Regular), False))
        customer.Refresh()
        Return customer
    End Function

    ''' <summary>A sales invoice of 100 net and 20 VAT on 4000 for the customer, raised by the engine.</summary>
    Private Shared Function NewSalesInvoice(ByVal engine As appEngine, ByVal contactId As Integer, ByVal subType As InvoiceSubType) As cSalesInvoice
        Dim invoice As cSalesInvoice = CType(engine.RaiseManualInvoice(subType), cSalesInvoice)
        invoice.Contact.ContactID = contactId
        invoice.TransDate = Date.Today
        invoice.CurrCode = engine.GetCurrencyCode("GBP")
        invoice.ConvRate = 1
        invoice.Reference = "INV1"
        Dim line As New cTransactionLine(engine.ConnectionBroker, VatLedger.Sales)
        line.NominalAccount = engine.GetNominalAccount("4000")
        line.VATCode = engine.GetVatCode(1)
        line.BaseNet = 100
        line.BaseVat = 20
        line.BaseGross = 120
        invoice.Lines.Add(line)
        invoice.TotalInvoice()
        Return invoice
    End Function

    ''' <summary>The new-customer screen on the company, given the edit, saved as ACME; the customer read back.</summary>
    Private Shared Function SavedNewCustomer(ByVal connect As String, ByVal edit As Action(Of pContactDetails)) As cCustomer
        OnContactScreen(New appEngine(connect, True), New cCustomer(connect), True, "Customers", "Customer",
                        Sub(screen)
                            edit(screen)
                            screen.Controls.Find("GroupBox1", True)(0).Controls.OfType(Of TextBox)().Single(Function(t) t.MaxLength = 10).Text = "ACME"
                            screen.Contact1.txtName.Text = "Acme Ltd"
                            Assert.Equal(SaveReturnEnum.Succeeded, screen.SaveData(False))
                        End Sub)
        Dim saved As New cCustomerList
        saved.Populate(connect, "ACME")
        Return CType(Assert.Single(saved), cCustomer)
    End Function

    <Fact>
    Public Sub BankScreenSavesABankWithAChartBankNominalAndTheBanksListShowsIt()
        Dim dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(dir)
        Dim file As String = Path.Combine(dir, "Books.mdb")
        Dim company As New cCompany
        company.Name = "Bank Test Ltd"
        appEngine.NewCompany(company, file, "", "", True, ChartType.Standard, NominalFormat.Limited, Nothing)
        Dim connect As String = GLOBALS.DBProvider & file & ";"
        appEngine.ImportCharts(connect)
        Dim engine As New appEngine(connect, True)

        ' Message boxes are answered and their captions kept.
        Dim seen As New List(Of String)
        Dim answer As New Timer With {.Interval = 200}
        AddHandler answer.Tick, Sub()
                                    For Each f As Form In Application.OpenForms
                                        If f.GetType().Name = "MessageBoxForm" AndAlso f.Visible Then
                                            seen.Add(f.Text)
                                            f.DialogResult = DialogResult.OK
                                            Exit For
                                        End If
                                    Next
                                End Sub
        Using main As New Form
            main.IsMdiContainer = True
            main.Show()
            OneWindowsManager.StartAfresh()
            Dim manager As New finWindowsManager(main)
            ToolbarMaster.m_ToolbarManager = New Infragistics.Win.UltraWinToolbars.UltraToolbarsManager
            ToolbarMaster.m_ToolbarManager.DockWithinContainer = main
            ToolbarMaster.m_Toolbar = ToolbarMaster.m_ToolbarManager.Toolbars.AddToolbar("Toolbar")
            answer.Start()
            Try
                Dim screen As New pContactDetails
                screen.WindowsManager = manager
                screen.AppEngine = engine
                screen.NewContact = True
                screen.BusinessObject = New cBank(connect)
                manager.CreateForm(screen, "Banks", "Bank", GenericForm.genTabs.Introduction, GenericForm.genTabs.ShowAllTabs, "NO GUID", DuplicateFormTypes.None)
                ' Saved before its Bank Accounts tab is opened, a bank asks for an account.
                Assert.NotEqual(SaveReturnEnum.Succeeded, screen.SaveData(False))
                Assert.Contains("Incomplete details", seen)

                screen.tcContactInfo.SelectedTab = screen.TabPage2
                screen.BankAccounts1.txtAccountNumber.Text = "12345678"
                Dim codes As BRAROZO.SME.Ledger.UI.Win.NominalCodes = CType(screen.BankAccounts1.Controls("NominalCodes"), BRAROZO.SME.Ledger.UI.Win.NominalCodes)
                codes.ucmbNominalCodes.Text = "6400"
                codes.txtDescription.Text = "Bank current account"
                screen.BankAccounts1.btnSaveDelete.PerformClick()
                screen.tcContactInfo.SelectedTab = screen.TabPage1
                screen.Controls.Find("GroupBox1", True)(0).Controls.OfType(Of TextBox)().Single(Function(t) t.MaxLength = 10).Text = "HSBC"
                screen.Contact1.txtName.Text = "High Street Bank"
                Assert.Equal(SaveReturnEnum.Succeeded, screen.SaveData(False))
            Finally
                answer.Stop()
                manager.Dispose()
            End Try
        End Using

        Using form As New Form
            Dim list As New ContactsListView(form, New appEngine(connect, True))
            list.BusinessObject = New cBank(connect)
            form.Controls.Add(list)
            form.Show()
            Dim view As ListView = CType(list.Controls("lvCustList"), ListView)
            Assert.Equal("HSBC", Assert.Single(view.Items.Cast(Of ListViewItem)).Text)
        End Using
    End Sub

    <Fact>
    Public Sub OpeningBalanceOfANewBanksAccountIsKeptAndPosted()
        Dim engine As appEngine = GridCompany.NewEngine("Bank Test Ltd")
        OnBankScreen(engine, Nothing, Sub(screen) SaveNewBankWithAnAccount(screen, "500"))
        Assert.Equal(500.0, CDbl(GridCompany.Scalar(engine, "SELECT CurBal FROM tblBankAccount")))
        Assert.Equal(2, CInt(GridCompany.Scalar(engine, "SELECT COUNT(*) FROM tblNominalLedger")))
    End Sub

    <Fact>
    Public Sub AccountEditedAfterTheNewBankIsSavedIsSavedToo()
        Dim engine As appEngine = GridCompany.NewEngine("Bank Test Ltd")
        OnBankScreen(engine, Nothing, Sub(screen)
                                          SaveNewBankWithAnAccount(screen, "0")
                                          screen.BankAccounts1.txtRollNumber.Text = "987"
                                          Assert.Equal(SaveReturnEnum.Succeeded, screen.SaveData(False))
                                      End Sub)
        Assert.Equal("987", GridCompany.Scalar(engine, "SELECT RollNo FROM tblBankAccount"))
    End Sub

    <Fact>
    Public Sub AccountDeletedAfterTheNewBankIsSavedIsDeleted()
        Dim engine As appEngine = GridCompany.NewEngine("Bank Test Ltd")
        OnBankScreen(engine, Nothing, Sub(screen)
                                          SaveNewBankWithAnAccount(screen, "0")
                                          screen.BankAccounts1.btnSaveDelete.PerformClick()
                                      End Sub)
        Assert.Equal(0, CInt(GridCompany.Scalar(engine, "SELECT COUNT(*) FROM tblBankAccount WHERE Deleted = 0")))
    End Sub

    <Fact>
    Public Sub AccountOfASavedBankIsDeleted()
        Dim engine As appEngine = GridCompany.NewEngine("Bank Test Ltd")
        OnBankScreen(engine, Nothing, Sub(screen) SaveNewBankWithAnAccount(screen, "0"))
        OnBankScreen(engine, StoredBank(engine, "HSBC"), Sub(screen) screen.BankAccounts1.btnSaveDelete.PerformClick())
        Assert.Equal(0, CInt(GridCompany.Scalar(engine, "SELECT COUNT(*) FROM tblBankAccount WHERE Deleted = 0")))
    End Sub

    <Fact>
    Public Sub AccountOfASavedBankEditedAndCancelledIsKept()
        Dim engine As appEngine = GridCompany.NewEngine("Bank Test Ltd")
        OnBankScreen(engine, Nothing, Sub(screen) SaveNewBankWithAnAccount(screen, "0"))
        OnBankScreen(engine, StoredBank(engine, "HSBC"),
                     Sub(screen)
                         ' An edit turns New into Cancel.
                         screen.BankAccounts1.txtRollNumber.Text = "987"
                         screen.BankAccounts1.btnNew.PerformClick()
                         Assert.Equal("12345678", Assert.Single(screen.BankAccounts1.BankAccountList.Cast(Of cBankAccount)).AccountNumber)
                     End Sub)
    End Sub

    <Fact>
    Public Sub BankScreenShowsNoAccountOfAnotherBankPickedWithNone()
        Dim engine As appEngine = GridCompany.NewEngine("Bank Test Ltd")
        OnBankScreen(engine, Nothing, Sub(screen) SaveNewBankWithAnAccount(screen, "0"))
        Dim empty As New cBank(engine.ConnectionBroker) With {.Code = "CASH", .Name = "Cash Box"}
        empty.Addresses.Add(New cAddress(engine.ConnectionBroker))
        empty.Save()
        empty = StoredBank(engine, "CASH")
        OnBankScreen(engine, StoredBank(engine, "HSBC"),
                     Sub(screen)
                         Assert.Equal("12345678", screen.BankAccounts1.txtAccountNumber.Text)
                         ' A second bank's screen over it, where the bank without accounts is picked, as the Banks list does.
                         OpenScreen(screen.WindowsManager, engine, empty, False, "Banks", "Bank: Cash Box")
                         Call New BRAROZO.SME.Financials.Win.Events.Events().FireContactSelectionChanged(empty)
                         Assert.Equal("", screen.BankAccounts1.txtAccountNumber.Text)
                         Assert.Empty(screen.BankAccounts1.BankAccountList)
                     End Sub)
    End Sub

    <Fact>
    Public Sub NewOnTheAccountsPartAfterItsAccountsAreClearedStartsAnAccount()
        Dim engine As appEngine = GridCompany.NewEngine("Bank Test Ltd")
        OnBankScreen(engine, Nothing, Sub(screen)
                                          ' ClearObjects, which the contact screen's Save and New calls, leaves no accounts array.
                                          screen.BankAccounts1.ClearObjects()
                                          screen.BankAccounts1.btnNew.PerformClick()
                                          Assert.Equal("Cancel", screen.BankAccounts1.btnNew.Text)
                                      End Sub)
    End Sub

    <Fact>
    Public Sub DefaultAddressAddedBeforeTheCompanyIsSavedIsTheStoredAddress()
        Dim engine As appEngine = GridCompany.NewEngine("Address Test Ltd")
        ' The address editor is filled in, its Default address ticked, and OK pressed.
        Dim answer As New Timer With {.Interval = 200}
        AddHandler answer.Tick, Sub()
                                    For Each f As Form In Application.OpenForms
                                        If TypeOf f Is ContactAddressEditor AndAlso f.Visible Then
                                            f.Controls.Find("Description", True)(0).Text = "Head office"
                                            CType(f.Controls.Find("chkDefault", True)(0), CheckBox).Checked = True
                                            CType(f.Controls.Find("OK", True)(0), Button).PerformClick()
                                            Exit For
                                        End If
                                    Next
                                End Sub
        Using form As New Form
            ' A company not saved yet has no ID, so its addresses wait for it.
            Dim address As New CompactAddress With {.AppEngine = engine, .BusinessObject = New cCompany(engine.ConnectionBroker)}
            form.Controls.Add(address)
            form.Show()
            answer.Start()
            address.btnNew.PerformClick()
            answer.Stop()
            ' The company is saved and its ID sent, as the company wizard sends it.
            Call New BRAROZO.SME.Financials.Win.Events.Events().FireSendContactID(CInt(GridCompany.Scalar(engine, "SELECT MIN(ContactID) FROM tblContact")))
        End Using
        Assert.Equal(GridCompany.Scalar(engine, "SELECT AddressID FROM tblAddress WHERE Description = 'Head office'").ToString(),
                     GridCompany.Scalar(engine, "SELECT Value FROM tblDefaults WHERE Type = 5 AND SubType = 17").ToString())
    End Sub

    <Fact>
    Public Sub NewCustomerSavedOverANewBanksScreenLeavesTheSalesNominalItsCode()
        Dim engine As appEngine = GridCompany.NewEngine("Bank Test Ltd")
        OnBankScreen(engine, Nothing,
                     Sub(screen)
                         SaveNewBankWithAnAccount(screen, "0")
                         ' Customer > Create New Customer, opened over the bank's screen and saved.
                         Dim customer As pContactDetails = OpenScreen(screen.WindowsManager, engine, New cCustomer(engine.ConnectionBroker), True, "Customers", "Customer")
                         customer.Controls.Find("GroupBox1", True)(0).Controls.OfType(Of TextBox)().Single(Function(t) t.MaxLength = 10).Text = "ACME"
                         customer.Contact1.txtName.Text = "Acme Ltd"
                         Assert.Equal(SaveReturnEnum.Succeeded, customer.SaveData(False))
                     End Sub)
        Assert.Equal("Sales", GridCompany.Scalar(engine, "SELECT Description FROM tblNominalList WHERE AnalysisCode1 = '4000'"))
        Assert.Equal("6400", GridCompany.Scalar(engine, "SELECT n.AnalysisCode1 FROM tblBankAccount AS b INNER JOIN tblNominalList AS n ON n.NominalID = b.NominalID"))
    End Sub

    ''' <summary>The bank screen on its Bank Accounts tab for the bank (a new one when Nothing), given the edit.</summary>
    Private Shared Sub OnBankScreen(ByVal engine As appEngine, ByVal bank As cBank, ByVal edit As Action(Of pContactDetails))
        OnContactScreen(engine, If(bank, New cBank(engine.ConnectionBroker)), bank Is Nothing, "Banks", "Bank",
                        Sub(screen)
                            screen.tcContactInfo.SelectedTab = screen.TabPage2
                            edit(screen)
                        End Sub)
    End Sub

    ''' <summary>The contact's screen opened in the list's window as the program opens it, given the edit; message boxes answered Yes.</summary>
    Private Shared Sub OnContactScreen(ByVal engine As appEngine, ByVal contact As Object, ByVal isNew As Boolean, ByVal list As String, ByVal kind As String, ByVal edit As Action(Of pContactDetails))
        Dim answer As Timer = GridCompany.AnswerOK(New List(Of String), DialogResult.Yes)
        Using main As New Form With {.IsMdiContainer = True}
            main.Show()
            OneWindowsManager.StartAfresh()
            Dim manager As New finWindowsManager(main)
            ToolbarMaster.m_ToolbarManager = New Infragistics.Win.UltraWinToolbars.UltraToolbarsManager
            ToolbarMaster.m_ToolbarManager.DockWithinContainer = main
            ToolbarMaster.m_Toolbar = ToolbarMaster.m_ToolbarManager.Toolbars.AddToolbar("Toolbar")
            Try
                edit(OpenScreen(manager, engine, contact, isNew, list, kind))
            Finally
                answer.Stop()
                manager.Dispose()
            End Try
        End Using
    End Sub

    ''' <summary>The contact's screen created in the list's window by the windows manager, as the program creates it.</summary>
    Private Shared Function OpenScreen(ByVal manager As finWindowsManager, ByVal engine As appEngine, ByVal contact As Object, ByVal isNew As Boolean, ByVal list As String, ByVal kind As String) As pContactDetails
        Dim screen As New pContactDetails With {.WindowsManager = manager, .AppEngine = engine, .NewContact = isNew}
        screen.BusinessObject = contact
        manager.CreateForm(screen, list, kind, GenericForm.genTabs.Introduction, GenericForm.genTabs.ShowAllTabs, "NO GUID", DuplicateFormTypes.None)
        Return screen
    End Function

    ''' <summary>The bank stored with the code, read back as the Banks list reads it.</summary>
    Private Shared Function StoredBank(ByVal engine As appEngine, ByVal code As String) As cBank
        Dim banks As New cBankList
        banks.Populate(engine.ConnectionBroker, code)
        Return CType(banks(0), cBank)
    End Function

    ''' <summary>On a new bank's screen: an account on 6400 with the balance given, stored with its own Save button; the bank saved as HSBC.</summary>
    Private Shared Sub SaveNewBankWithAnAccount(ByVal screen As pContactDetails, ByVal balance As String)
        screen.BankAccounts1.txtAccountNumber.Text = "12345678"
        Dim codes As BRAROZO.SME.Ledger.UI.Win.NominalCodes = CType(screen.BankAccounts1.Controls("NominalCodes"), BRAROZO.SME.Ledger.UI.Win.NominalCodes)
        codes.ucmbNominalCodes.Text = "6400"
        codes.txtDescription.Text = "Bank current account"
        screen.BankAccounts1.Controls.Find("mbCurrentBalance2", True)(0).Text = balance
        screen.BankAccounts1.btnSaveDelete.PerformClick()
        screen.Controls.Find("GroupBox1", True)(0).Controls.OfType(Of TextBox)().Single(Function(t) t.MaxLength = 10).Text = "HSBC"
        screen.Contact1.txtName.Text = "High Street Bank"
        Assert.Equal(SaveReturnEnum.Succeeded, screen.SaveData(False))
    End Sub

End Class
