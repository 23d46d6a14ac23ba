Partial Class WizardControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents WizardPanel As System.Windows.Forms.Panel
    Friend WithEvents ubtnBack As Infragistics.Win.Misc.UltraButton
    Friend WithEvents ubtnNextFinish As Infragistics.Win.Misc.UltraButton
    Friend WithEvents ubtnCancel As Infragistics.Win.Misc.UltraButton
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.WizardPanel = New System.Windows.Forms.Panel
        Me.ubtnCancel = New Infragistics.Win.Misc.UltraButton
        Me.ubtnNextFinish = New Infragistics.Win.Misc.UltraButton
        Me.ubtnBack = New Infragistics.Win.Misc.UltraButton
        Me.WizardPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'WizardPanel
        '
        Me.WizardPanel.BackColor = System.Drawing.Color.LightSteelBlue
        Me.WizardPanel.Controls.Add(Me.ubtnCancel)
        Me.WizardPanel.Controls.Add(Me.ubtnNextFinish)
        Me.WizardPanel.Controls.Add(Me.ubtnBack)
        Me.WizardPanel.Location = New System.Drawing.Point(0, 0)
        Me.WizardPanel.Name = "WizardPanel"
        Me.WizardPanel.Size = New System.Drawing.Size(352, 56)
        Me.WizardPanel.TabIndex = 0
        '
        'ubtnCancel
        '
        Me.ubtnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ubtnCancel.Location = New System.Drawing.Point(256, 16)
        Me.ubtnCancel.Name = "ubtnCancel"
        Me.ubtnCancel.Size = New System.Drawing.Size(88, 24)
        Me.ubtnCancel.TabIndex = 2
        Me.ubtnCancel.Text = "Cancel"
        '
        'ubtnNextFinish
        '
        Me.ubtnNextFinish.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ubtnNextFinish.Location = New System.Drawing.Point(136, 16)
        Me.ubtnNextFinish.Name = "ubtnNextFinish"
        Me.ubtnNextFinish.Size = New System.Drawing.Size(88, 24)
        Me.ubtnNextFinish.TabIndex = 1
        Me.ubtnNextFinish.Text = "Next >"
        '
        'ubtnBack
        '
        Me.ubtnBack.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ubtnBack.Location = New System.Drawing.Point(40, 16)
        Me.ubtnBack.Name = "ubtnBack"
        Me.ubtnBack.Size = New System.Drawing.Size(88, 24)
        Me.ubtnBack.TabIndex = 0
        Me.ubtnBack.Text = "< Back"
        '
        'WizardControl
        '
        Me.Controls.Add(Me.WizardPanel)
        Me.Name = "WizardControl"
        Me.Size = New System.Drawing.Size(360, 64)
        Me.WizardPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
