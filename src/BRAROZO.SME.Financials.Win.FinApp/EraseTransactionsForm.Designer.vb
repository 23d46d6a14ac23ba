<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EraseTransactionsForm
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
    Friend WithEvents EraseDatabase1 As EraseDatabase

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.EraseDatabase1 = New BRAROZO.SME.Financials.Win.FinApp.EraseDatabase
        Me.SuspendLayout()
        '
        'EraseDatabase1
        '
        Me.EraseDatabase1.AppEngine = Nothing
        Me.EraseDatabase1.ExplorerBarGroups = Nothing
        Me.EraseDatabase1.Location = New System.Drawing.Point(0, 0)
        Me.EraseDatabase1.Name = "EraseDatabase1"
        Me.EraseDatabase1.Size = New System.Drawing.Size(456, 384)
        Me.EraseDatabase1.TabIndex = 0
        Me.EraseDatabase1.WindowsManager = Nothing
        '
        'EraseTransactionsForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.GhostWhite
        Me.ClientSize = New System.Drawing.Size(416, 390)
        Me.Controls.Add(Me.EraseDatabase1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "EraseTransactionsForm"
        Me.ShowInTaskbar = False
        Me.Text = "Erase Transactions"
        Me.ResumeLayout(False)

    End Sub

End Class
