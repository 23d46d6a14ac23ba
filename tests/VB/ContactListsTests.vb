' Checks that a supplier opened from the supplier list, while the customer list is also open,
' saves a telephone typed on its screen. A supplier is saved straight to the company file and
' added to the engine's supplier list. Both list menus are then clicked, and the grid is taken
' from the active MDI child. Its first row is opened with the Open Supplier tool, the telephone is
' typed and Save is clicked. The stored telephone is read back through a separate connection.
Imports System.Reflection
Imports System.Windows.Forms
Imports BRAROZO.SME.Contact
Imports Infragistics.Win.UltraWinGrid

''' <summary>
''' BRAROZO.SME.Financials.Win.FinApp FinApp on the last company, with Customer > List Customers and Supplier > List Suppliers both open: the
''' supplier opened from its list with Open Supplier is saved with the telephone typed.
''' </summary>
Partial Public Class FinAppTests

    <Fact>
    Public Sub SupplierOpenedWithBothContactListsOpenIsSaved()
        OnLastCompany("Contact Lists Ltd",
            Sub(main, connect)
                ' The engine is a private field of the main form, so it is read by reflection.
                Dim engine As BRAROZO.SME.Financials.BusinessLogic.appEngine = CType(main.GetType().GetField("_appFinancials", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(main), BRAROZO.SME.Financials.BusinessLogic.appEngine)
                Dim supplier As New cSupplier(connect)
                supplier.Code = "PAPER01"
                supplier.Name = "Paper Co"
                supplier.EECCode.Code = "GB"
                supplier.Addresses.Add(New cAddress(connect))
                supplier.NominalAccount = engine.GetNominalAccount("5000")
                supplier.Save()
                ' Saved beside the running program, as another user's would be: the program's supplier list takes it in.
                engine.SupplierMasterList.Add(supplier)
                ' Finds a toolbar item by its caption across every ToolStrip held by the main
                ' form's child controls. Single throws unless exactly one item has that caption.
                Dim tool As Func(Of String, ToolStripItem) =
                    Function(caption) main.Controls.Cast(Of Control)().SelectMany(Function(area) area.Controls.OfType(Of ToolStrip)()).SelectMany(Function(strip) strip.Items.Cast(Of ToolStripItem)()).Single(Function(i) i.Text = caption)
                ' The supplier list is clicked last, after the customer list, and the grid lookup
                ' below searches the active MDI child.
                For Each menuName As String In New String() {"_CustomerMenuListCustomers", "_SupplierMenuListSuppliers"}
                    Dim menuItem As Object = main.GetType().GetField(menuName, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(main)
                    menuItem.GetType().GetMethod("PerformClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(menuItem, Nothing)
                    Application.DoEvents()
                Next
                Dim grid As UltraGrid = CType(main.ActiveMdiChild.Controls.Find("grdContactList", True)(0), UltraGrid)
                grid.ActiveRow = grid.Rows(0)
                tool("Open Supplier").PerformClick()
                Application.DoEvents()
                Assert.Equal("Supplier: Paper Co", main.ActiveMdiChild.Text)
                main.ActiveMdiChild.Controls.Find("txtTel", True)(0).Text = "0114 999000"
                ' The timer answers message boxes while Save is processed, and it is stopped
                ' afterwards.
                Dim answer As Timer = AnswerNo()
                tool("Save").PerformClick()
                Application.DoEvents()
                answer.Stop()
                Using conn As New System.Data.OleDb.OleDbConnection(connect)
                    conn.Open()
                    ' Exactly one contact row may carry the typed number.
                    Assert.Equal(1, CInt(New System.Data.OleDb.OleDbCommand("SELECT COUNT(*) FROM tblContact WHERE Telephone = '0114 999000'", conn).ExecuteScalar()))
                End Using
            End Sub)
    End Sub

End Class
