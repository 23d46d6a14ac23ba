<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class NominalPasswords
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
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents lbPassword As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents ChangePassword1 As ChangePassword
    Friend WithEvents cbChangePassword As System.Windows.Forms.CheckBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.txtPassword = New System.Windows.Forms.TextBox
        Me.lbPassword = New System.Windows.Forms.Label
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.ChangePassword1 = New BRAROZO.SME.Ledger.UI.Win.ChangePassword
        Me.cbChangePassword = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'txtPassword
        '
        Me.txtPassword.Location = New System.Drawing.Point(200, 24)
        Me.txtPassword.MaxLength = 8
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(240, 20)
        Me.txtPassword.TabIndex = 0
        Me.txtPassword.Text = ""
        '
        'lbPassword
        '
        Me.lbPassword.Location = New System.Drawing.Point(8, 24)
        Me.lbPassword.Name = "lbPassword"
        Me.lbPassword.Size = New System.Drawing.Size(176, 23)
        Me.lbPassword.TabIndex = 1
        '
        'btnOK
        '
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.Location = New System.Drawing.Point(56, 248)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(88, 23)
        Me.btnOK.TabIndex = 10
        Me.btnOK.Text = "Continue..."
        '
        'btnCancel
        '
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(320, 248)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(88, 23)
        Me.btnCancel.TabIndex = 11
        Me.btnCancel.Text = "Cancel"
        '
        'ChangePassword1
        '
        Me.ChangePassword1.AppEngine = Nothing
        Me.ChangePassword1.ConnectionStringToCheck = Nothing
        Me.ChangePassword1.Location = New System.Drawing.Point(0, 80)
        Me.ChangePassword1.Name = "ChangePassword1"
        Me.ChangePassword1.PasswordType = Global.BRAROZO.SME.PasswordType.NominalPassword
        Me.ChangePassword1.Size = New System.Drawing.Size(464, 168)
        Me.ChangePassword1.Successful = False
        Me.ChangePassword1.TabIndex = 12
        '
        'cbChangePassword
        '
        Me.cbChangePassword.Location = New System.Drawing.Point(8, 56)
        Me.cbChangePassword.Name = "cbChangePassword"
        Me.cbChangePassword.Size = New System.Drawing.Size(312, 24)
        Me.cbChangePassword.TabIndex = 13
        Me.cbChangePassword.Text = "Change password"
        '
        'NominalPasswords
        '
        Me.Controls.Add(Me.cbChangePassword)
        Me.Controls.Add(Me.ChangePassword1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.lbPassword)
        Me.Controls.Add(Me.txtPassword)
        Me.Name = "NominalPasswords"
        Me.Size = New System.Drawing.Size(480, 280)
        Me.ResumeLayout(False)

    End Sub

End Class
