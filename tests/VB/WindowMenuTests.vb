Imports System.Reflection
Imports System.Windows.Forms
Imports BRAROZO.SME.Contact
Imports BRAROZO.SME.Financials.BusinessLogic
Imports Infragistics.Win.UltraWinGrid

''' <summary>
''' 009 FinApp on the last company: with Supplier > List Suppliers and a supplier form open, Windows > List Suppliers
''' brings the list forward with its own tools, and Open Supplier from it opens the supplier of the row.
''' </summary>
Partial Public Class FinAppTests

    <Fact>
    Public Sub WindowsMenuBringsTheSupplierListForwardWithItsToolsAndOpenSupplierOpensTheRow()
        OnLastCompany("Window Menu Ltd",
            Sub(main, connect)
                Dim supplier As New cSupplier(connect)
                supplier.Code = "ACME01"
                supplier.Name = "Acme Supplies"
                supplier.EECCode.Code = "GB"
                supplier.Save()
                ' The program's list of suppliers holds it, as the supplier screen adds the supplier it saves.
                CType(main.GetType().GetField("_appFinancials", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(main), appEngine).SupplierMasterList.Add(supplier)
                For Each tool As String In New String() {"_SupplierMenuListSuppliers", "_SupplierMenuNewSupplier"}
                    Dim menuItem As Object = main.GetType().GetField(tool, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(main)
                    menuItem.GetType().GetMethod("PerformClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(menuItem, Nothing)
                    Application.DoEvents()
                Next
                Dim list As Form = Assert.Single(main.MdiChildren.Where(Function(f) f.Text = "List Suppliers"))
                Assert.NotSame(list, main.ActiveMdiChild)
                ' Windows > List Suppliers, as a click on the open menu.
                Dim windows As ToolStripMenuItem = main.Controls.Cast(Of Control)().SelectMany(Function(area) area.Controls.OfType(Of MenuStrip)()).Single().Items.OfType(Of ToolStripMenuItem)().Single(Function(i) i.Text = "&Windows")
                windows.ShowDropDown()
                Application.DoEvents()
                windows.DropDownItems.Cast(Of ToolStripItem)().Single(Function(i) i.Text = "List Suppliers").PerformClick()
                Application.DoEvents()
                Assert.Same(list, main.ActiveMdiChild)
                Dim grid As UltraGrid = CType(list.Controls.Find("grdContactList", True)(0), UltraGrid)
                grid.ActiveRow = grid.Rows(0)
                main.Controls.Cast(Of Control)().SelectMany(Function(area) area.Controls.OfType(Of ToolStrip)()).SelectMany(Function(strip) strip.Items.Cast(Of ToolStripItem)()).Single(Function(i) i.Text = "Open Supplier").PerformClick()
                Application.DoEvents()
                Assert.Equal("Supplier: Acme Supplies", main.ActiveMdiChild.Text)
            End Sub)
    End Sub

End Class
