Partial Class ChangePassword
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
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
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lbConfirmNewPassword As System.Windows.Forms.Label
    Friend WithEvents txtConfirmPassword As System.Windows.Forms.TextBox
    Friend WithEvents lbEnterNewPassword As System.Windows.Forms.Label
    Friend WithEvents txtNewPassword As System.Windows.Forms.TextBox
    Friend WithEvents lbEnterOldPassword As System.Windows.Forms.Label
    Friend WithEvents txtEnterOldPassword As System.Windows.Forms.TextBox
    Friend WithEvents lbNote As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.lbNote = New System.Windows.Forms.Label
        Me.lbConfirmNewPassword = New System.Windows.Forms.Label
        Me.txtConfirmPassword = New System.Windows.Forms.TextBox
        Me.lbEnterNewPassword = New System.Windows.Forms.Label
        Me.txtNewPassword = New System.Windows.Forms.TextBox
        Me.lbEnterOldPassword = New System.Windows.Forms.Label
        Me.txtEnterOldPassword = New System.Windows.Forms.TextBox
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lbNote)
        Me.GroupBox1.Controls.Add(Me.lbConfirmNewPassword)
        Me.GroupBox1.Controls.Add(Me.txtConfirmPassword)
        Me.GroupBox1.Controls.Add(Me.lbEnterNewPassword)
        Me.GroupBox1.Controls.Add(Me.txtNewPassword)
        Me.GroupBox1.Controls.Add(Me.lbEnterOldPassword)
        Me.GroupBox1.Controls.Add(Me.txtEnterOldPassword)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(448, 152)
        Me.GroupBox1.TabIndex = 10
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Change password"
        '
        'lbNote
        '
        Me.lbNote.Location = New System.Drawing.Point(8, 48)
        Me.lbNote.Name = "lbNote"
        Me.lbNote.Size = New System.Drawing.Size(424, 23)
        Me.lbNote.TabIndex = 16
        Me.lbNote.Text = "* If your password has not been set or is blank, leave the old password field em" & _
            "pty"
        '
        'lbConfirmNewPassword
        '
        Me.lbConfirmNewPassword.Location = New System.Drawing.Point(8, 112)
        Me.lbConfirmNewPassword.Name = "lbConfirmNewPassword"
        Me.lbConfirmNewPassword.Size = New System.Drawing.Size(176, 23)
        Me.lbConfirmNewPassword.TabIndex = 15
        Me.lbConfirmNewPassword.Text = "Confirm new password"
        '
        'txtConfirmPassword
        '
        Me.txtConfirmPassword.Location = New System.Drawing.Point(192, 112)
        Me.txtConfirmPassword.MaxLength = 8
        Me.txtConfirmPassword.Name = "txtConfirmPassword"
        Me.txtConfirmPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtConfirmPassword.Size = New System.Drawing.Size(240, 20)
        Me.txtConfirmPassword.TabIndex = 14
        Me.txtConfirmPassword.Text = ""
        '
        'lbEnterNewPassword
        '
        Me.lbEnterNewPassword.Location = New System.Drawing.Point(8, 88)
        Me.lbEnterNewPassword.Name = "lbEnterNewPassword"
        Me.lbEnterNewPassword.Size = New System.Drawing.Size(176, 23)
        Me.lbEnterNewPassword.TabIndex = 13
        Me.lbEnterNewPassword.Text = "New password"
        '
        'txtNewPassword
        '
        Me.txtNewPassword.Location = New System.Drawing.Point(192, 88)
        Me.txtNewPassword.MaxLength = 8
        Me.txtNewPassword.Name = "txtNewPassword"
        Me.txtNewPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtNewPassword.Size = New System.Drawing.Size(240, 20)
        Me.txtNewPassword.TabIndex = 12
        Me.txtNewPassword.Text = ""
        '
        'lbEnterOldPassword
        '
        Me.lbEnterOldPassword.Location = New System.Drawing.Point(8, 24)
        Me.lbEnterOldPassword.Name = "lbEnterOldPassword"
        Me.lbEnterOldPassword.Size = New System.Drawing.Size(176, 23)
        Me.lbEnterOldPassword.TabIndex = 11
        Me.lbEnterOldPassword.Text = "Enter the old password *"
        '
        'txtEnterOldPassword
        '
        Me.txtEnterOldPassword.Location = New System.Drawing.Point(192, 24)
        Me.txtEnterOldPassword.MaxLength = 8
        Me.txtEnterOldPassword.Name = "txtEnterOldPassword"
        Me.txtEnterOldPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtEnterOldPassword.Size = New System.Drawing.Size(240, 20)
        Me.txtEnterOldPassword.TabIndex = 10
        Me.txtEnterOldPassword.Text = ""
        '
        'ChangePassword
        '
        Me.Controls.Add(Me.GroupBox1)
        Me.Name = "ChangePassword"
        Me.Size = New System.Drawing.Size(464, 176)
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
