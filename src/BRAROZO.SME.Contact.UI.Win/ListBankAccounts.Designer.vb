Partial Class ListBankAccounts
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
    Friend WithEvents CashInHandPanel As System.Windows.Forms.Panel

    Friend WithEvents BankAccountsPanel As System.Windows.Forms.Panel
    Friend WithEvents grdBankAccounts As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents grdCashInHand As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.CashInHandPanel = New System.Windows.Forms.Panel
        Me.grdCashInHand = New Infragistics.Win.UltraWinGrid.UltraGrid
        Me.BankAccountsPanel = New System.Windows.Forms.Panel
        Me.grdBankAccounts = New Infragistics.Win.UltraWinGrid.UltraGrid
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.CashInHandPanel.SuspendLayout()
        CType(Me.grdCashInHand, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.BankAccountsPanel.SuspendLayout()
        CType(Me.grdBankAccounts, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'CashInHandPanel
        '
        Me.CashInHandPanel.Controls.Add(Me.grdCashInHand)
        Me.CashInHandPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.CashInHandPanel.Location = New System.Drawing.Point(0, 0)
        Me.CashInHandPanel.Name = "CashInHandPanel"
        Me.CashInHandPanel.Size = New System.Drawing.Size(616, 80)
        Me.CashInHandPanel.TabIndex = 1
        '
        'grdCashInHand
        '
        Me.grdCashInHand.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdCashInHand.Location = New System.Drawing.Point(0, 0)
        Me.grdCashInHand.Name = "grdCashInHand"
        Me.grdCashInHand.Size = New System.Drawing.Size(616, 80)
        Me.grdCashInHand.TabIndex = 3
        Me.grdCashInHand.Text = "Cash In Hand"
        '
        'BankAccountsPanel
        '
        Me.BankAccountsPanel.Controls.Add(Me.grdBankAccounts)
        Me.BankAccountsPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BankAccountsPanel.Location = New System.Drawing.Point(0, 80)
        Me.BankAccountsPanel.Name = "BankAccountsPanel"
        Me.BankAccountsPanel.Size = New System.Drawing.Size(616, 200)
        Me.BankAccountsPanel.TabIndex = 2
        '
        'grdBankAccounts
        '
        Me.grdBankAccounts.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdBankAccounts.Location = New System.Drawing.Point(0, 0)
        Me.grdBankAccounts.Name = "grdBankAccounts"
        Me.grdBankAccounts.Size = New System.Drawing.Size(616, 200)
        Me.grdBankAccounts.TabIndex = 1
        Me.grdBankAccounts.Text = "Bank Accounts"
        '
        'ListBankAccounts
        '
        Me.Controls.Add(Me.BankAccountsPanel)
        Me.Controls.Add(Me.CashInHandPanel)
        Me.Name = "ListBankAccounts"
        Me.Size = New System.Drawing.Size(616, 280)
        Me.CashInHandPanel.ResumeLayout(False)
        CType(Me.grdCashInHand, System.ComponentModel.ISupportInitialize).EndInit()
        Me.BankAccountsPanel.ResumeLayout(False)
        CType(Me.grdBankAccounts, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
