''' <summary>
''' Stretches the control across its parent when it loads, and keeps WizardPanel as wide as the
''' control whenever it is resized. Loading needs a parent container to read the width from.
''' </summary>
Public Class WizardControl

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub WizardControl_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Width = Parent.Width
        WizardPanel.Width = Parent.Width
    End Sub

    Private Sub WizardControl_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Me.Width = Me.Width
        WizardPanel.Width = Me.Width
    End Sub
End Class
