Imports System.Windows.Forms
Imports BRAROZO.Core.DataAccess
Imports BRAROZO.SME
Imports BRAROZO.SME.Contact
Imports BRAROZO.SME.Contact.UI.Win
Imports BRAROZO.SME.Financials.BusinessLogic

''' <summary>
''' 039 ContactsListView: the customer list on a company file made by appEngine.NewCompany with the
''' standard chart, after a customer is saved.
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

End Class
