Imports System.Windows.Forms
Imports BRAROZO.SME.Financials.Win.WinManager

''' <summary>
''' BRAROZO.SME.Financials.Win.WinManager finWindowsManager: every screen of FinApp opens as a window through CreateForm.
''' </summary>
Public Class WindowsManagerTests

    <Fact>
    Public Sub ScreenOpensOnceAsAWindowOfTheMainForm()
        Using main As New Form
            main.IsMdiContainer = True
            main.Show()
            OneWindowsManager.StartAfresh()
            Dim manager As New finWindowsManager(main)

            Dim first As String = manager.CreateForm(New UserControl, "Customers", "Customer List", GenericForm.genTabs.Introduction)
            Dim again As String = manager.CreateForm(New UserControl, "Customers", "Customer List", GenericForm.genTabs.Introduction)

            Assert.Equal(first, again)
            Dim window As GenericForm = manager.GetFormByGuid(first)
            Assert.Same(main, window.MdiParent)
            Assert.Equal(1, manager.GetFormsInCategory("Customers").Count)
            manager.Dispose()
        End Using
    End Sub

End Class
