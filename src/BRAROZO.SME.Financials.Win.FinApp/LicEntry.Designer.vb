Partial Class LicEntry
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
    Friend WithEvents OK As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.OK = New System.Windows.Forms.Button
        Me.Button1 = New System.Windows.Forms.Button
        Me.LicenceEntry1 = New BRAROZO.SME.Licensing.UI.Win.LicenceEntry
        Me.SuspendLayout()
        '
        'OK
        '
        Me.OK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.OK.Location = New System.Drawing.Point(344, 152)
        Me.OK.Name = "OK"
        Me.OK.TabIndex = 1
        Me.OK.Text = "OK"
        '
        'Button1
        '
        Me.Button1.DialogResult = System.Windows.Forms.DialogResult.Abort
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button1.Location = New System.Drawing.Point(344, 184)
        Me.Button1.Name = "Button1"
        Me.Button1.TabIndex = 2
        Me.Button1.Text = "Abort"
        '
        'LicenceEntry1
        '
        Me.LicenceEntry1.AppEngin = Nothing
        Me.LicenceEntry1.Licence = Nothing
        Me.LicenceEntry1.Location = New System.Drawing.Point(0, 0)
        Me.LicenceEntry1.Name = "LicenceEntry1"
        Me.LicenceEntry1.Size = New System.Drawing.Size(432, 232)
        Me.LicenceEntry1.TabIndex = 3
        '
        'LicEntry
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.GhostWhite
        Me.ClientSize = New System.Drawing.Size(432, 230)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.OK)
        Me.Controls.Add(Me.LicenceEntry1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "LicEntry"
        Me.ShowInTaskbar = False
        Me.Text = "Enter Licence Details To Continue"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LicenceEntry1 As BRAROZO.SME.Licensing.UI.Win.LicenceEntry

End Class
