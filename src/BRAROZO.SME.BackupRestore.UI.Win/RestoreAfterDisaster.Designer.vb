Partial Public Class RestoreAfterDisaster
    Inherits System.Windows.Forms.Form

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents CompCre7Panel As System.Windows.Forms.Panel
    Friend WithEvents btnBrowse As System.Windows.Forms.Button
    Friend WithEvents txtPathFilename As System.Windows.Forms.TextBox
    Friend WithEvents lbPathFilename As System.Windows.Forms.Label
    Friend WithEvents btnRestore As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Private components As System.ComponentModel.IContainer
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.CompCre7Panel = New System.Windows.Forms.Panel
        Me.Label1 = New System.Windows.Forms.Label
        Me.btnBrowse = New System.Windows.Forms.Button
        Me.txtPathFilename = New System.Windows.Forms.TextBox
        Me.lbPathFilename = New System.Windows.Forms.Label
        Me.btnRestore = New System.Windows.Forms.Button
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.CompCre7Panel.SuspendLayout()
        Me.SuspendLayout()
        '
        'CompCre7Panel
        '
        Me.CompCre7Panel.Controls.Add(Me.Label1)
        Me.CompCre7Panel.Controls.Add(Me.btnBrowse)
        Me.CompCre7Panel.Controls.Add(Me.txtPathFilename)
        Me.CompCre7Panel.Controls.Add(Me.lbPathFilename)
        Me.CompCre7Panel.Controls.Add(Me.btnRestore)
        Me.CompCre7Panel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CompCre7Panel.Location = New System.Drawing.Point(0, 0)
        Me.CompCre7Panel.Name = "CompCre7Panel"
        Me.CompCre7Panel.Size = New System.Drawing.Size(616, 142)
        Me.CompCre7Panel.TabIndex = 9
        '
        'Label1
        '
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label1.Location = New System.Drawing.Point(24, 112)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(496, 24)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "* This option should be used in the event that your database has been damaged or l" & _
        "ost."
        '
        'btnBrowse
        '
        Me.btnBrowse.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnBrowse.Location = New System.Drawing.Point(544, 56)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.Size = New System.Drawing.Size(64, 24)
        Me.btnBrowse.TabIndex = 2
        Me.btnBrowse.Text = "Browse"
        '
        'txtPathFilename
        '
        Me.txtPathFilename.Location = New System.Drawing.Point(24, 56)
        Me.txtPathFilename.Name = "txtPathFilename"
        Me.txtPathFilename.Size = New System.Drawing.Size(512, 20)
        Me.txtPathFilename.TabIndex = 1
        Me.txtPathFilename.Text = ""
        '
        'lbPathFilename
        '
        Me.lbPathFilename.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbPathFilename.Location = New System.Drawing.Point(24, 16)
        Me.lbPathFilename.Name = "lbPathFilename"
        Me.lbPathFilename.Size = New System.Drawing.Size(496, 24)
        Me.lbPathFilename.TabIndex = 0
        Me.lbPathFilename.Text = "Please type in the location of the database file which you need to restore *"
        '
        'btnRestore
        '
        Me.btnRestore.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnRestore.Location = New System.Drawing.Point(544, 88)
        Me.btnRestore.Name = "btnRestore"
        Me.btnRestore.Size = New System.Drawing.Size(64, 24)
        Me.btnRestore.TabIndex = 3
        Me.btnRestore.Text = "Restore"
        '
        'RestoreAfterDisaster
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.GhostWhite
        Me.ClientSize = New System.Drawing.Size(616, 142)
        Me.Controls.Add(Me.CompCre7Panel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "RestoreAfterDisaster"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Restore After Disaster"
        Me.CompCre7Panel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
