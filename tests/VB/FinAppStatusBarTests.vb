Imports System.Reflection
Imports System.Windows.Forms
Imports BRAROZO.Core.DataAccess
Imports BRAROZO.SME
Imports BRAROZO.SME.Contact
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Financials.Win.Events
Imports BRAROZO.SME.Functions
Imports Infragistics.Win.UltraWinStatusBar

Partial Public Class FinAppTests

    ''' <summary>
    ''' The status bar has the four panels FinApp adds; text sent under the other panel names shows in
    ''' the panel each stands for: messages in the general panel, the company mode in the mode panel.
    ''' </summary>
    <Fact>
    Public Sub StatusBarShowsTextSentUnderEveryPanelName()
        OnLastCompany("Status Bar Ltd",
            Sub(main, connect)
                Call New Events().FireUpdateStatusBar("Opening Company...please wait.", StatusBarPanels.Panel1)
                main.UpdateStatusBar("Being Reviewed", StatusBarPanels.FormMode)
                Dim bar As UltraStatusBar = CType(main.GetType().GetField("_UltraStatusBar1", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(main), UltraStatusBar)
                Assert.Equal("Opening Company...please wait.", bar.Panels(StatusBarPanels.DateTalk.ToString).Text)
                Assert.Equal("Being Reviewed", bar.Panels(StatusBarPanels.ClientSync.ToString).Text)
            End Sub)
    End Sub

End Class
