Imports System.Reflection
Imports System.Windows.Forms
Imports BRAROZO.SME.Contact
Imports BRAROZO.SME.Financials.BusinessLogic
Imports Infragistics.Win.UltraWinGrid

''' <summary>
''' BRAROZO.SME.Financials.Win.FinApp FinApp on the last company: with Supplier > List Suppliers and the supplier's form opened from it, Windows > List Suppliers
''' brings the list forward with its own tools, and Open Supplier from it brings the row's supplier forward again.
''' </summary>
Partial Public Class FinAppTests

    <Fact>
    Public Sub WindowsMenuBringsTheSupplierListForwardWithItsToolsAndOpenSupplierBringsTheRowsSupplierBack()
        OnLastCompany("Window Menu Ltd",
            Sub(main, connect)
                Dim supplier As New cSupplier(connect)
                supplier.Code = "ACME01"
                supplier.Name = "Acme Supplies"
                supplier.EECCode.Code = "GB"
                supplier.Save()
                ' The program's list of suppliers holds it, as the supplier screen adds the supplier it saves.
                CType(main.GetType().GetField("_appFinancials", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(main), appEngine).SupplierMasterList.Add(supplier)
                Dim menuItem As Object = main.GetType().GetField("_SupplierMenuListSuppliers", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(main)
                menuItem.GetType().GetMethod("PerformClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(menuItem, Nothing)
                Application.DoEvents()
                Dim list As Form = main.ActiveMdiChild
                Dim grid As UltraGrid = CType(list.Controls.Find("grdContactList", True)(0), UltraGrid)
                grid.ActiveRow = grid.Rows(0)
                ' Open Supplier on the list's toolbar: the supplier's form comes forward with its own tools.
                Dim openSupplier As Action = Sub()
                                                 Dim tools As Func(Of IEnumerable(Of ToolStripItem)) = Function() main.Controls.Cast(Of Control)().SelectMany(Function(area) area.Controls.OfType(Of ToolStrip)()).SelectMany(Function(strip) strip.Items.Cast(Of ToolStripItem)())
                                                 tools().Single(Function(i) i.Text = "Open Supplier").PerformClick()
                                                 Application.DoEvents()
                                                 Assert.Equal("Supplier: Acme Supplies", main.ActiveMdiChild.Text)
                                                 Assert.Contains("Supplier Categories", tools().Select(Function(i) i.Text))
                                             End Sub
                openSupplier()
                ' Windows > List Suppliers, as a click on the open menu.
                Dim windows As ToolStripMenuItem = main.Controls.Cast(Of Control)().SelectMany(Function(area) area.Controls.OfType(Of MenuStrip)()).Single().Items.OfType(Of ToolStripMenuItem)().Single(Function(i) i.Text = "&Windows")
                windows.ShowDropDown()
                Application.DoEvents()
                windows.DropDownItems.Cast(Of ToolStripItem)().Single(Function(i) i.Text = "List Suppliers").PerformClick()
                Application.DoEvents()
                Assert.Same(list, main.ActiveMdiChild)
                ' The supplier's form, open behind the list, comes forward.
                openSupplier()
            End Sub)
    End Sub

End Class
