<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LicEntry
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
    Friend WithEvents LicenceEntry1 As Brarozo.SME.Licensing.UI.Win.LicenceEntry

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.LicenceEntry1 = New Brarozo.SME.Licensing.UI.Win.LicenceEntry
        Me.SuspendLayout()
        '
        'LicenceEntry1
        '
        Me.LicenceEntry1.AppEngin = Nothing
        Me.LicenceEntry1.Licence = Nothing
        Me.LicenceEntry1.Location = New System.Drawing.Point(8, 8)
        Me.LicenceEntry1.Name = "LicenceEntry1"
        Me.LicenceEntry1.Size = New System.Drawing.Size(432, 232)
        Me.LicenceEntry1.TabIndex = 0
        '
        'LicEntry
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.GhostWhite
        Me.ClientSize = New System.Drawing.Size(440, 238)
        Me.Controls.Add(Me.LicenceEntry1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "LicEntry"
        Me.ShowInTaskbar = False
        Me.Text = "Licence Entry"
        Me.ResumeLayout(False)

    End Sub

End Class
