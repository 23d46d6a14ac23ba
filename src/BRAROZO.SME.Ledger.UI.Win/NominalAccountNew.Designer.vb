Partial Class NominalAccountNew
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
    Public WithEvents grpNominalAccount As System.Windows.Forms.GroupBox
    Public WithEvents NominalAccount1 As BRAROZO.SME.Ledger.UI.Win.NominalAccount
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.grpNominalAccount = New System.Windows.Forms.GroupBox
        Me.NominalAccount1 = New BRAROZO.SME.Ledger.UI.Win.NominalAccount
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.grpNominalAccount.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpNominalAccount
        '
        Me.grpNominalAccount.Controls.Add(Me.NominalAccount1)
        Me.grpNominalAccount.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpNominalAccount.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpNominalAccount.Location = New System.Drawing.Point(10, 10)
        Me.grpNominalAccount.Name = "grpNominalAccount"
        Me.grpNominalAccount.Size = New System.Drawing.Size(724, 140)
        Me.grpNominalAccount.TabIndex = 0
        Me.grpNominalAccount.TabStop = False
        Me.grpNominalAccount.Text = "Account Details"
        '
        'NominalAccount1
        '
        Me.NominalAccount1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.NominalAccount1.DockPadding.Left = 10
        Me.NominalAccount1.DockPadding.Right = 10
        Me.NominalAccount1.Location = New System.Drawing.Point(3, 16)
        Me.NominalAccount1.Name = "NominalAccount1"
        Me.NominalAccount1.setAppEngine = Nothing
        Me.NominalAccount1.setFormType = 0
        Me.NominalAccount1.setNomAcc = Nothing
        Me.NominalAccount1.Size = New System.Drawing.Size(718, 121)
        Me.NominalAccount1.TabIndex = 0
        '
        'NominalAccountNew
        '
        Me.Controls.Add(Me.grpNominalAccount)
        Me.DockPadding.All = 10
        Me.Name = "NominalAccountNew"
        Me.Size = New System.Drawing.Size(744, 160)
        Me.grpNominalAccount.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
