Imports System.Windows.Forms
Imports BRAROZO.SME
Imports BRAROZO.SME.Codes
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Ledger.UI.Win

''' <summary>
''' The toolbar tools doing their work: Nominal > Fixed Assets > New Fixed Asset saved with Save.
''' </summary>
Partial Public Class ToolbarKeysTests

    Private Shared Function ToolItem(ByVal parent As Control, ByVal caption As String) As ToolStripItem
        For Each child As Control In parent.Controls
            If TypeOf child Is ToolStrip Then
                For Each item As ToolStripItem In DirectCast(child, ToolStrip).Items
                    If item.Text = caption Then Return item
                Next
            End If
            Dim found As ToolStripItem = ToolItem(child, caption)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    ' Clicks the tool while a timer answers each message box it shows with the given result.
    Private Shared Sub ClickAnswering(ByVal host As Host, ByVal caption As String, ByVal result As DialogResult)
        Dim timer As New Timer With {.Interval = 200}
        AddHandler timer.Tick, Sub()
                                   For Each f As Form In Application.OpenForms
                                       If f.GetType().Name = "MessageBoxForm" AndAlso f.Visible Then f.DialogResult = result : Exit For
                                   Next
                               End Sub
        timer.Start()
        ToolItem(host.Main, caption).PerformClick()
        timer.Stop()
    End Sub

    <Fact>
    Public Sub NewFixedAssetIsSavedWithItsSaveTool()
        Dim engine As appEngine = NewEngine()
        Using host As New Host
            Dim screen As New FixedAssetsPartnerships
            screen.setFormType = FixedAssetsPartnerships.formUse.Fixed_Assets
            screen.setAppEngine = engine
            screen.WindowsManager = host.Manager
            host.Open(screen)
            screen.Controls.Find("txtName", True)(0).Text = "Van"
            ClickAnswering(host, "Save", DialogResult.OK)
        End Using
        Dim saved As New cNominalRateList
        saved.Populate(engine.ConnectionBroker, "D", "G")
        Assert.Contains("Van", saved.Cast(Of cNominalRate)().Select(Function(r) r.RateDescription))
    End Sub

End Class
