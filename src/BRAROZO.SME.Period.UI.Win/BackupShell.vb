Public Class BackupShell

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Created in code, not in the designer, then docked to fill the whole fixed-size dialog.
        Backup1 = New BRAROZO.SME.BackupRestore.UI.Win.Backup()
        Backup1.Dock = DockStyle.Fill

        Me.Controls.Add(Backup1)
        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub BackupShell_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class
