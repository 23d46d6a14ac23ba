Partial Class Copyright
    Inherits System.Windows.Forms.Form

    Friend WithEvents txtCopyright As System.Windows.Forms.TextBox
    Friend WithEvents OK As System.Windows.Forms.Button

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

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
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.txtCopyright = New System.Windows.Forms.TextBox
        Me.OK = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'txtCopyright
        '
        Me.txtCopyright.Location = New System.Drawing.Point(8, 16)
        Me.txtCopyright.Multiline = True
        Me.txtCopyright.Name = "txtCopyright"
        Me.txtCopyright.ReadOnly = True
        Me.txtCopyright.Size = New System.Drawing.Size(424, 256)
        Me.txtCopyright.TabIndex = 0
        Me.txtCopyright.TabStop = False
        Me.txtCopyright.Text = ""
        '
        'OK
        '
        Me.OK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.OK.Location = New System.Drawing.Point(328, 288)
        Me.OK.Name = "OK"
        Me.OK.Size = New System.Drawing.Size(104, 24)
        Me.OK.TabIndex = 1
        Me.OK.Text = "&OK"
        '
        'Copyright
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.GhostWhite
        Me.ClientSize = New System.Drawing.Size(440, 318)
        Me.Controls.Add(Me.OK)
        Me.Controls.Add(Me.txtCopyright)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Copyright"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Copyright"
        Me.ResumeLayout(False)

    End Sub

End Class
