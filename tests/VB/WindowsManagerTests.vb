' Two tests drive finWindowsManager against a shown MDI container form. The first creates the same
' screen twice under one category and caption and expects one identifier, one window in that
' category, and the main form as its MDI parent. The second wraps a screen whose real save throws,
' closes its window while a timer answers Yes, and expects the window to survive. Both call
' OneWindowsManager.StartAfresh before building the manager and dispose the manager at the end.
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
            ' Same category and caption with a new control; the expected equal guid shows no
            ' second window is made.
            Dim again As String = manager.CreateForm(New UserControl, "Customers", "Customer List", GenericForm.genTabs.Introduction)

            Assert.Equal(first, again)
            Dim window As GenericForm = manager.GetFormByGuid(first)
            Assert.Same(main, window.MdiParent)
            Assert.Equal(1, manager.GetFormsInCategory("Customers").Count)
            manager.Dispose()
        End Using
    End Sub

    ''' <summary>A screen whose save, once the user answers Yes to saving, fails by throwing.</summary>
    Public Class ThrowingScreen
        Inherits UserControl
        Public Property ChangesMade As Boolean = True
        Public Function SaveData(ByVal bTestIfCanBeSaved As Boolean) As BRAROZO.SME.SaveReturnEnum
            ' Only the test pass (True) succeeds; every real save (False) throws.
            If bTestIfCanBeSaved Then Return BRAROZO.SME.SaveReturnEnum.Succeeded
            Throw New InvalidOperationException("The save failed")
        End Function
    End Class

    <Fact>
    Public Sub WindowWhoseSaveThrowsStaysOpenWithItsChanges()
        Using main As New Form
            main.IsMdiContainer = True
            main.Show()
            OneWindowsManager.StartAfresh()
            Dim manager As New finWindowsManager(main)
            Dim window As GenericForm = manager.GetFormByGuid(manager.CreateForm(New ThrowingScreen, "Customers", "Customer List", GenericForm.genTabs.Introduction))
            ' The timer answers the save prompt with Yes; End Using disposes it so no later box is
            ' answered.
            Using answer As Timer = AnswerOK(New List(Of String), DialogResult.Yes)
                window.Close()
            End Using
            ' A thrown save must leave the window undisposed and still an MDI child.
            Assert.False(window.IsDisposed)
            Assert.Contains(window, main.MdiChildren)
            manager.Dispose()
        End Using
    End Sub

End Class
