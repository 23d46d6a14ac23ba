Partial Class LedgerSearchAndSelect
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents FindNow As System.Windows.Forms.Button
    Friend WithEvents LookFor As System.Windows.Forms.TextBox
    Friend WithEvents NominalLedger1 As BRAROZO.SME.Ledger.UI.Win.nominalLedger
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.FindNow = New System.Windows.Forms.Button
        Me.LookFor = New System.Windows.Forms.TextBox
        Me.NominalLedger1 = New BRAROZO.SME.Ledger.UI.Win.nominalLedger
        Me.SuspendLayout()
        '
        'FindNow
        '
        Me.FindNow.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FindNow.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.FindNow.Location = New System.Drawing.Point(544, 0)
        Me.FindNow.Name = "FindNow"
        Me.FindNow.Size = New System.Drawing.Size(80, 20)
        Me.FindNow.TabIndex = 8
        Me.FindNow.Text = "Find First"
        '
        'LookFor
        '
        Me.LookFor.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LookFor.ForeColor = System.Drawing.SystemColors.GrayText
        Me.LookFor.Location = New System.Drawing.Point(160, 0)
        Me.LookFor.MaxLength = 100
        Me.LookFor.Name = "LookFor"
        Me.LookFor.Size = New System.Drawing.Size(384, 20)
        Me.LookFor.TabIndex = 7
        Me.LookFor.Text = "Type search items here."
        '
        'NominalLedger1
        '
        Me.NominalLedger1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.NominalLedger1.Location = New System.Drawing.Point(0, 0)
        Me.NominalLedger1.Name = "NominalLedger1"
        Me.NominalLedger1.setAppEngine = Nothing
        Me.NominalLedger1.setNoCols = 0
        Me.NominalLedger1.Size = New System.Drawing.Size(712, 400)
        Me.NominalLedger1.TabIndex = 10
        Me.NominalLedger1.WindowsManager = Nothing
        '
        'LedgerSearchAndSelect
        '
        Me.Controls.Add(Me.FindNow)
        Me.Controls.Add(Me.LookFor)
        Me.Controls.Add(Me.NominalLedger1)
        Me.Name = "LedgerSearchAndSelect"
        Me.Size = New System.Drawing.Size(712, 400)
        Me.ResumeLayout(False)

    End Sub

End Class
