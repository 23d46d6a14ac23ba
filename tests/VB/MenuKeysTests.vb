Imports System.Reflection
Imports System.Windows.Forms
Imports BRAROZO.Core.DataAccess
Imports BRAROZO.SME
Imports BRAROZO.SME.Contact
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Functions

''' <summary>
''' 009 FinApp on the last company: Alt+C opens the Customer menu, and again after a screen opened from the Stock menu
''' changed the toolbar while the menu bar held the keyboard.
''' </summary>
Partial Public Class FinAppTests

    <Fact>
    Public Sub AltCOpensTheCustomerMenuAfterTheToolbarChangedInMenuMode()
        Dim dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName()) & "/"
        Directory.CreateDirectory(dir)
        Dim file As String = dir.TrimEnd("/"c) & "\Books.mdb"
        Dim company As New cCompany
        company.Name = "Menu Keys Ltd"
        appEngine.NewCompany(company, file, "", "", True, ChartType.Standard, NominalFormat.Limited, Nothing)
        appEngine.ImportCharts(GLOBALS.DBProvider & file & ";")

        Using New FreshSettings(dir)
            Dim c As New ConfigReaderWriter
            c.WriteXMLData("UserPreferences", "SelectPreviousCompany", ConfigReaderWriter.ConfigFileType.User, "Y")
            c.WriteXMLData("LastCompanySelected", "LastSelection", ConfigReaderWriter.ConfigFileType.User, file)
            Dim answer As Windows.Forms.Timer = AnswerNo()
            Using main As New BRAROZO.SME.Financials.Win.FinApp.FinApp
                main.Show()
                Application.DoEvents()
                answer.Stop()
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
            End Using
        End Using
    End Sub

End Class
