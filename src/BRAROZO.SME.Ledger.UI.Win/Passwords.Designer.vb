Partial Class Passwords
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
    Public WithEvents NominalPasswords1 As BRAROZO.SME.Ledger.UI.Win.NominalPasswords
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Passwords))
        Me.NominalPasswords1 = New BRAROZO.SME.Ledger.UI.Win.NominalPasswords
        Me.SuspendLayout()
        '
        'NominalPasswords1
        '
        Me.NominalPasswords1.AppEngine = Nothing
        Me.NominalPasswords1.ConnectionStringToCheck = Nothing
        Me.NominalPasswords1.Location = New System.Drawing.Point(8, 8)
        Me.NominalPasswords1.Name = "NominalPasswords1"
        Me.NominalPasswords1.PasswordType = 0
        Me.NominalPasswords1.Size = New System.Drawing.Size(456, 296)
        Me.NominalPasswords1.Successful = False
        Me.NominalPasswords1.TabIndex = 0
        '
        'Passwords
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.GhostWhite
        Me.ClientSize = New System.Drawing.Size(482, 302)
        Me.Controls.Add(Me.NominalPasswords1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Passwords"
        Me.Text = "Passwords"
        Me.ResumeLayout(False)

    End Sub

End Class
