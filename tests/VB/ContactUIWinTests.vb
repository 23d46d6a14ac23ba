Imports System.Windows.Forms
Imports BRAROZO.Core.DataAccess
Imports BRAROZO.SME
Imports BRAROZO.SME.Contact
Imports BRAROZO.SME.Contact.UI.Win
Imports BRAROZO.SME.Financials.BusinessLogic

''' <summary>
''' 039 ContactsListView: the customer list on a company file made by appEngine.NewCompany with the
''' standard chart, after a customer is saved; LoadedCompanyDetails on a company made with the wizard's numbers.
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

End Class
