Partial Class UpgradeDialog
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    Friend WithEvents lblUpgradeMessage As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents chkAutoUpdateEnabled As System.Windows.Forms.CheckBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblUpgradeMessage = New System.Windows.Forms.Label
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.chkAutoUpdateEnabled = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'lblUpgradeMessage
        '
        Me.lblUpgradeMessage.Location = New System.Drawing.Point(16, 8)
        Me.lblUpgradeMessage.Name = "lblUpgradeMessage"
        Me.lblUpgradeMessage.Size = New System.Drawing.Size(280, 56)
        Me.lblUpgradeMessage.TabIndex = 0
        Me.lblUpgradeMessage.Text = "lblUpgradeMessage"
        Me.lblUpgradeMessage.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnOK
        '
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.Location = New System.Drawing.Point(64, 64)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(88, 24)
        Me.btnOK.TabIndex = 0
        Me.btnOK.Text = "Download Now"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(168, 64)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(88, 24)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "Download Later"
        '
        'GroupBox1
        '
        Me.GroupBox1.Location = New System.Drawing.Point(-8, 88)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(328, 8)
        Me.GroupBox1.TabIndex = 6
        Me.GroupBox1.TabStop = False
        '
        'chkAutoUpdateEnabled
        '
        Me.chkAutoUpdateEnabled.Checked = True
        Me.chkAutoUpdateEnabled.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAutoUpdateEnabled.Location = New System.Drawing.Point(8, 104)
        Me.chkAutoUpdateEnabled.Name = "chkAutoUpdateEnabled"
        Me.chkAutoUpdateEnabled.Size = New System.Drawing.Size(280, 16)
        Me.chkAutoUpdateEnabled.TabIndex = 7
        Me.chkAutoUpdateEnabled.Text = "Check for new versions in the future"
        '
        'UpgradeDialog
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.GhostWhite
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(314, 128)
        Me.Controls.Add(Me.chkAutoUpdateEnabled)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.lblUpgradeMessage)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "UpgradeDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "A new version of BRAROZO Bookkeeping is available"
        Me.ResumeLayout(False)

    End Sub

End Class
