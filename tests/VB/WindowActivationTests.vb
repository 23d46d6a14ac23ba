Imports System.Reflection
Imports System.Windows.Forms
Imports BRAROZO.SME.Stock
Imports Infragistics.Win.UltraWinGrid

''' <summary>
''' BRAROZO.SME.Financials.Win.FinApp FinApp on the last company: Stock > List Stock Items opens the row clicked, the first one too, and once Receive
''' Goods opened from it is closed the list's own tools are back and the row clicked next is the one opened.
''' </summary>
Partial Public Class FinAppTests

    <Fact>
    Public Sub StockListOpensTheRowClickedAndHasItsToolsBackWhenReceiveGoodsCloses()
        OnLastCompany("Window Activation Ltd",
            Sub(main, connect)
                For Each code As String In New String() {"GAD002", "WID001"}
                    Dim item As New cStock(connect)
                    item.Code = code
                    item.Description = code
                    item.Save()
                Next
                ' Windows shown by category, as the new user's settings have it (FilterByCategory Y).
                main.FilterFormsByCategory(True)
                Dim menuItem As Object = main.GetType().GetField("_StockMenuListStock", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(main)
                menuItem.GetType().GetMethod("PerformClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(menuItem, Nothing)
                Application.DoEvents()
                Dim grid As UltraGrid = CType(Assert.Single(main.MdiChildren.Where(Function(f) f.Text = "List Stock Items")).Controls.Find("grdStockRecs", True)(0), UltraGrid)
                ' A click on the row makes it active; then the tool of the toolbar shown, and the window it opened.
                Dim choose As Func(Of Integer, String, Form) =
                    Function(row, caption)
                        Application.DoEvents()
                        grid.ActiveRow = grid.Rows(row)
                        main.Controls.Cast(Of Control)().SelectMany(Function(area) area.Controls.OfType(Of ToolStrip)()).SelectMany(Function(strip) strip.Items.Cast(Of ToolStripItem)()).Single(Function(i) i.Text = caption).PerformClick()
                        Application.DoEvents()
                        Return main.ActiveMdiChild
                    End Function
                Dim answer As Timer = AnswerNo()
                Try
                    Dim opened As Form = choose(0, "Open Stock Item")
                    Assert.Equal("Stock Item: GAD002", opened.Text)
                    opened.Close()
                    choose(1, "Stock Received").Close()
                    Assert.Equal("Stock Item: GAD002", choose(0, "Open Stock Item").Text)
                Finally
                    answer.Stop()
                End Try
            End Sub)
    End Sub

End Class
