Partial Class BankStats
    Inherits System.Windows.Forms.UserControl

    'UserControl1 overrides dispose to clean up the component list.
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

    Friend WithEvents grpBank As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents grdCashBalances As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents cmbRefresh As System.Windows.Forms.Button
    Friend WithEvents grdBankBalances As Infragistics.Win.UltraWinGrid.UltraGrid
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.grpBank = New System.Windows.Forms.GroupBox()
        Me.grdBankBalances = New Infragistics.Win.UltraWinGrid.UltraGrid()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.grdCashBalances = New Infragistics.Win.UltraWinGrid.UltraGrid()
        Me.cmbRefresh = New System.Windows.Forms.Button()
        Me.grpBank.SuspendLayout()
        CType(Me.grdBankBalances, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.grdCashBalances, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grpBank
        '
        Me.grpBank.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.grpBank.Controls.Add(Me.grdBankBalances)
        Me.grpBank.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpBank.Location = New System.Drawing.Point(8, 16)
        Me.grpBank.Name = "grpBank"
        Me.grpBank.Size = New System.Drawing.Size(840, 208)
        Me.grpBank.TabIndex = 0
        Me.grpBank.TabStop = False
        Me.grpBank.Text = "Bank Balances"
        '
        'grdBankBalances
        '
        Me.grdBankBalances.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.grdBankBalances.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.None
        Me.grdBankBalances.Location = New System.Drawing.Point(8, 20)
        Me.grdBankBalances.Name = "grdBankBalances"
        Me.grdBankBalances.Size = New System.Drawing.Size(824, 168)
        Me.grdBankBalances.TabIndex = 1
        Me.grdBankBalances.TabStop = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.grdCashBalances)
        Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox1.Location = New System.Drawing.Point(8, 240)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(840, 200)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Cash Balances"
        '
        'grdCashBalances
        '
        Me.grdCashBalances.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.grdCashBalances.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.None
        Me.grdCashBalances.Location = New System.Drawing.Point(8, 24)
        Me.grdCashBalances.Name = "grdCashBalances"
        Me.grdCashBalances.Size = New System.Drawing.Size(824, 160)
        Me.grdCashBalances.TabIndex = 0
        Me.grdCashBalances.TabStop = False
        '
        'cmbRefresh
        '
        Me.cmbRefresh.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbRefresh.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmbRefresh.Location = New System.Drawing.Point(744, 448)
        Me.cmbRefresh.Name = "cmbRefresh"
        Me.cmbRefresh.Size = New System.Drawing.Size(104, 24)
        Me.cmbRefresh.TabIndex = 2
        Me.cmbRefresh.Text = "&Refresh Values"
        '
        'BankStats
        '
        Me.Controls.Add(Me.cmbRefresh)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.grpBank)
        Me.Name = "BankStats"
        Me.Size = New System.Drawing.Size(856, 488)
        Me.grpBank.ResumeLayout(False)
        CType(Me.grdBankBalances, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.grdCashBalances, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
