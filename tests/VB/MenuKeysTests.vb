Imports System.Reflection
Imports System.Windows.Forms

''' <summary>
''' BRAROZO.SME.Financials.Win.FinApp FinApp on the last company: Alt+C opens the Customer menu, and again after a screen opened from the Stock menu
''' changed the toolbar while the menu bar held the keyboard.
''' </summary>
Partial Public Class FinAppTests

    <Fact>
    Public Sub AltCOpensTheCustomerMenuAfterTheToolbarChangedInMenuMode()
        OnLastCompany("Menu Keys Ltd",
            Sub(main, connect)
                Dim menu As MenuStrip = main.Controls.Cast(Of Control)().SelectMany(Function(area) area.Controls.OfType(Of MenuStrip)()).Single()
                ' Alt+C as Mono's message loop hands it on (WM_SYSCHAR); Escape closes the menu, the menu bar keeps the keyboard.
                Dim altC As Message = Message.Create(main.Handle, &H106, New IntPtr(AscW("c"c)), IntPtr.Zero)
                main.PreProcessMessage(altC)
                Application.DoEvents()
                menu.Items.OfType(Of ToolStripMenuItem)().Single(Function(i) i.Text = "&Customer").DropDown.Close(ToolStripDropDownCloseReason.Keyboard)
                Dim menuItem As Object = main.GetType().GetField("_StockMenuStockTables", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(main)
                menuItem.GetType().GetMethod("PerformClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(menuItem, Nothing)
                Application.DoEvents()
                Assert.False(menu.IsDisposed)
                main.PreProcessMessage(altC)
                Application.DoEvents()
                Assert.True(menu.Items.OfType(Of ToolStripMenuItem)().Single(Function(i) i.Text = "&Customer").DropDown.Visible)
            End Sub)
    End Sub

End Class
