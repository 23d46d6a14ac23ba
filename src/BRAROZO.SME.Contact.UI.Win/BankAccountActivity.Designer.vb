Partial Class BankAccountActivity
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents CashInHandActivityPanel As System.Windows.Forms.Panel
    Friend WithEvents BankAccActivityPanel As System.Windows.Forms.Panel
    Friend WithEvents grdBankAccountActivity As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents grdCashInHandActivity As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.CashInHandActivityPanel = New System.Windows.Forms.Panel
        Me.grdCashInHandActivity = New Infragistics.Win.UltraWinGrid.UltraGrid
        Me.BankAccActivityPanel = New System.Windows.Forms.Panel
        Me.grdBankAccountActivity = New Infragistics.Win.UltraWinGrid.UltraGrid
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.CashInHandActivityPanel.SuspendLayout()
        CType(Me.grdCashInHandActivity, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.BankAccActivityPanel.SuspendLayout()
        CType(Me.grdBankAccountActivity, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'CashInHandActivityPanel
        '
        Me.CashInHandActivityPanel.Controls.Add(Me.grdCashInHandActivity)
        Me.CashInHandActivityPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.CashInHandActivityPanel.Location = New System.Drawing.Point(0, 0)
        Me.CashInHandActivityPanel.Name = "CashInHandActivityPanel"
        Me.CashInHandActivityPanel.Size = New System.Drawing.Size(712, 80)
        Me.CashInHandActivityPanel.TabIndex = 1
        '
        'grdCashInHandActivity
        '
        Me.grdCashInHandActivity.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdCashInHandActivity.Location = New System.Drawing.Point(0, 0)
        Me.grdCashInHandActivity.Name = "grdCashInHandActivity"
        Me.grdCashInHandActivity.Size = New System.Drawing.Size(712, 80)
        Me.grdCashInHandActivity.TabIndex = 2
        Me.grdCashInHandActivity.Text = "Cash In Hand Activity"
        '
        'BankAccActivityPanel
        '
        Me.BankAccActivityPanel.Controls.Add(Me.grdBankAccountActivity)
        Me.BankAccActivityPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BankAccActivityPanel.Location = New System.Drawing.Point(0, 80)
        Me.BankAccActivityPanel.Name = "BankAccActivityPanel"
        Me.BankAccActivityPanel.Size = New System.Drawing.Size(712, 192)
        Me.BankAccActivityPanel.TabIndex = 2
        '
        'grdBankAccountActivity
        '
        Me.grdBankAccountActivity.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdBankAccountActivity.Location = New System.Drawing.Point(0, 0)
        Me.grdBankAccountActivity.Name = "grdBankAccountActivity"
        Me.grdBankAccountActivity.Size = New System.Drawing.Size(712, 192)
        Me.grdBankAccountActivity.TabIndex = 1
        Me.grdBankAccountActivity.Text = "Bank Account Activity"
        '
        'BankAccountActivity
        '
        Me.Controls.Add(Me.BankAccActivityPanel)
        Me.Controls.Add(Me.CashInHandActivityPanel)
        Me.Name = "BankAccountActivity"
        Me.Size = New System.Drawing.Size(712, 272)
        Me.CashInHandActivityPanel.ResumeLayout(False)
        CType(Me.grdCashInHandActivity, System.ComponentModel.ISupportInitialize).EndInit()
        Me.BankAccActivityPanel.ResumeLayout(False)
        CType(Me.grdBankAccountActivity, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
