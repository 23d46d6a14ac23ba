' A supplier is created on the supplier screen of a fresh company. The test checks that the
' nominal picker defaults to 5000 and is no shorter than the EEC code box, then saves. It then
' changes the nominal to 7200 and saves again, and after each save it reads the stored supplier
' back through Saved.
Imports System.Windows.Forms
Imports BRAROZO.Core.DataAccess
Imports BRAROZO.SME
Imports BRAROZO.SME.Contact
Imports BRAROZO.SME.Contact.UI.Win
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Financials.Win.WinManager

''' <summary>
''' Supplier > Create New Supplier: the supplier screen (BRAROZO.SME.Contact.UI.Win pContactDetails) offers the purchase
''' nominal accounts with the default 5000, and a supplier is stored, then changed, with its nominal.
''' </summary>
Public Class SupplierNominalTests

    <Fact>
    Public Sub NewSupplierIsSavedWithItsNominalAndChanged()
        Dim dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(dir)
        Dim file As String = Path.Combine(dir, "Books.mdb")
        Dim company As New cCompany
        company.Name = "Supplier Nominal Ltd"
        appEngine.NewCompany(company, file, "", "", True, ChartType.Standard, NominalFormat.Limited, Nothing)
        Dim connect As String = GLOBALS.DBProvider & file & ";"
        appEngine.ImportCharts(connect)
        Dim engine As New appEngine(connect, True)

        Using main As New Form
            main.IsMdiContainer = True
            main.Show()
            OneWindowsManager.StartAfresh()
            Dim manager As New finWindowsManager(main)
            ' ToolbarMaster's shared manager and toolbar are set on the main form before the
            ' supplier screen is created.
            ToolbarMaster.m_ToolbarManager = New Infragistics.Win.UltraWinToolbars.UltraToolbarsManager
            ToolbarMaster.m_ToolbarManager.DockWithinContainer = main
            ToolbarMaster.m_Toolbar = ToolbarMaster.m_ToolbarManager.Toolbars.AddToolbar("Toolbar")
            Try
                Dim screen As New pContactDetails
                screen.WindowsManager = manager
                screen.AppEngine = engine
                screen.NewContact = True
                screen.BusinessObject = New cSupplier(connect)
                manager.CreateForm(screen, "Suppliers", "Supplier", GenericForm.genTabs.Introduction, GenericForm.genTabs.ShowAllTabs, "NO GUID", DuplicateFormTypes.None)
                ' The nominal picker is found by its name among all nested controls of the screen.
                Dim picker As Infragistics.Win.UltraWinGrid.UltraCombo = CType(screen.Controls.Find("ucmbNominalCodes", True)(0), Infragistics.Win.UltraWinGrid.UltraCombo)
                Assert.Equal("5000", picker.Text)
                Assert.True(picker.Height >= screen.ucmbEECCode.Height)
                ' The code box is taken as the only TextBox in GroupBox1 with a MaxLength of 10.
                screen.Controls.Find("GroupBox1", True)(0).Controls.OfType(Of TextBox)().Single(Function(t) t.MaxLength = 10).Text = "SUPP"
                screen.Contact1.txtName.Text = "Supplies Ltd"
                Assert.Equal(SaveReturnEnum.Succeeded, screen.SaveData(False))
                Assert.Equal(engine.GetNominalAccount("5000").AccountID, Saved(connect).NominalAccount.AccountID)

                ' The same screen, now holding the saved supplier, is saved with 7200. Saved still
                ' finding exactly one SUPP shows this second save changed the supplier rather than
                ' adding another.
                picker.Text = "7200"
                Assert.Equal(SaveReturnEnum.Succeeded, screen.SaveData(False))
                Assert.Equal(engine.GetNominalAccount("7200").AccountID, Saved(connect).NominalAccount.AccountID)
            Finally
                manager.Dispose()
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' This reads the suppliers with code SUPP and fails the test unless exactly one is found.
    ''' </summary>
    Private Shared Function Saved(ByVal connect As String) As cSupplier
        Dim suppliers As New cSupplierList
        suppliers.Populate(connect, "SUPP")
        Return CType(Assert.Single(suppliers), cSupplier)
    End Function

End Class
