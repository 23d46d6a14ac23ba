<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EditBankAccount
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

    Friend WithEvents GroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents lbAccountNumber As System.Windows.Forms.Label
    Friend WithEvents txtAccountNumber As System.Windows.Forms.TextBox
    Friend WithEvents txtSortCode As System.Windows.Forms.TextBox
    Friend WithEvents lbSortCode As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtRollNumber As System.Windows.Forms.TextBox
    Friend WithEvents lbRollNumber As System.Windows.Forms.Label
    Friend WithEvents lbNominalCode As System.Windows.Forms.Label
    Friend WithEvents lbCurrentBalance As System.Windows.Forms.Label
    Friend WithEvents lbReconciledBalance As System.Windows.Forms.Label
    Friend WithEvents mbRecBalance2 As Infragistics.Win.UltraWinEditors.UltraCurrencyEditor
    Friend WithEvents mbCurrentBalance2 As Infragistics.Win.UltraWinEditors.UltraCurrencyEditor
    Friend WithEvents lbNomAccDesc As System.Windows.Forms.Label
    Friend WithEvents BankNominalCode As BRAROZO.SME.Ledger.UI.Win.NominalCodes

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GroupBox = New System.Windows.Forms.GroupBox
        Me.BankNominalCode = New BRAROZO.SME.Ledger.UI.Win.NominalCodes
        Me.lbNomAccDesc = New System.Windows.Forms.Label
        Me.mbRecBalance2 = New Infragistics.Win.UltraWinEditors.UltraCurrencyEditor
        Me.mbCurrentBalance2 = New Infragistics.Win.UltraWinEditors.UltraCurrencyEditor
        Me.lbReconciledBalance = New System.Windows.Forms.Label
        Me.lbCurrentBalance = New System.Windows.Forms.Label
        Me.lbNominalCode = New System.Windows.Forms.Label
        Me.txtRollNumber = New System.Windows.Forms.TextBox
        Me.lbRollNumber = New System.Windows.Forms.Label
        Me.txtSortCode = New System.Windows.Forms.TextBox
        Me.lbSortCode = New System.Windows.Forms.Label
        Me.txtAccountNumber = New System.Windows.Forms.TextBox
        Me.lbAccountNumber = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.GroupBox.SuspendLayout()
        CType(Me.mbRecBalance2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mbCurrentBalance2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox
        '
        Me.GroupBox.Controls.Add(Me.BankNominalCode)
        Me.GroupBox.Controls.Add(Me.lbNomAccDesc)
        Me.GroupBox.Controls.Add(Me.mbRecBalance2)
        Me.GroupBox.Controls.Add(Me.mbCurrentBalance2)
        Me.GroupBox.Controls.Add(Me.lbReconciledBalance)
        Me.GroupBox.Controls.Add(Me.lbCurrentBalance)
        Me.GroupBox.Controls.Add(Me.lbNominalCode)
        Me.GroupBox.Controls.Add(Me.txtRollNumber)
        Me.GroupBox.Controls.Add(Me.lbRollNumber)
        Me.GroupBox.Controls.Add(Me.txtSortCode)
        Me.GroupBox.Controls.Add(Me.lbSortCode)
        Me.GroupBox.Controls.Add(Me.txtAccountNumber)
        Me.GroupBox.Controls.Add(Me.lbAccountNumber)
        Me.GroupBox.Controls.Add(Me.Label1)
        Me.GroupBox.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox.Name = "GroupBox"
        Me.GroupBox.Size = New System.Drawing.Size(712, 120)
        Me.GroupBox.TabIndex = 0
        Me.GroupBox.TabStop = False
        '
        'BankNominalCode
        '
        Me.BankNominalCode.AnalysisCodeToDisplay = Nothing
        Me.BankNominalCode.AppEngine = Nothing
        Me.BankNominalCode.AvoidNominalCodeDuplication = False
        Me.BankNominalCode.BusinessObject = Nothing
        Me.BankNominalCode.ContactID = 0
        Me.BankNominalCode.Enabled = False
        Me.BankNominalCode.Location = New System.Drawing.Point(448, 24)
        Me.BankNominalCode.Name = "BankNominalCode"
        Me.BankNominalCode.NominalAccountID = 0
        Me.BankNominalCode.NominalCode = Nothing
        Me.BankNominalCode.NominalIDAssociated = 0
        Me.BankNominalCode.ShowOnlyBanks = False
        Me.BankNominalCode.ShowOnlyCustomers = False
        Me.BankNominalCode.ShowOnlySuppliers = False
        Me.BankNominalCode.Size = New System.Drawing.Size(120, 24)
        Me.BankNominalCode.TabIndex = 15
        '
        'lbNomAccDesc
        '
        Me.lbNomAccDesc.Enabled = False
        Me.lbNomAccDesc.Location = New System.Drawing.Point(576, 24)
        Me.lbNomAccDesc.Name = "lbNomAccDesc"
        Me.lbNomAccDesc.Size = New System.Drawing.Size(100, 24)
        Me.lbNomAccDesc.TabIndex = 14
        Me.lbNomAccDesc.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'mbRecBalance2
        '
        Me.mbRecBalance2.FormatString = "0.00"
        Me.mbRecBalance2.Location = New System.Drawing.Point(448, 72)
        Me.mbRecBalance2.Name = "mbRecBalance2"
        Me.mbRecBalance2.PromptChar = Global.Microsoft.VisualBasic.ChrW(32)
        Me.mbRecBalance2.Size = New System.Drawing.Size(104, 21)
        Me.mbRecBalance2.TabIndex = 13
        '
        'mbCurrentBalance2
        '
        Me.mbCurrentBalance2.FormatString = "0.00"
        Me.mbCurrentBalance2.Location = New System.Drawing.Point(448, 48)
        Me.mbCurrentBalance2.Name = "mbCurrentBalance2"
        Me.mbCurrentBalance2.PromptChar = Global.Microsoft.VisualBasic.ChrW(32)
        Me.mbCurrentBalance2.Size = New System.Drawing.Size(104, 21)
        Me.mbCurrentBalance2.TabIndex = 12
        '
        'lbReconciledBalance
        '
        Me.lbReconciledBalance.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbReconciledBalance.Location = New System.Drawing.Point(320, 76)
        Me.lbReconciledBalance.Name = "lbReconciledBalance"
        Me.lbReconciledBalance.Size = New System.Drawing.Size(104, 24)
        Me.lbReconciledBalance.TabIndex = 8
        Me.lbReconciledBalance.Text = "Reconciled balance"
        '
        'lbCurrentBalance
        '
        Me.lbCurrentBalance.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbCurrentBalance.Location = New System.Drawing.Point(320, 48)
        Me.lbCurrentBalance.Name = "lbCurrentBalance"
        Me.lbCurrentBalance.Size = New System.Drawing.Size(104, 24)
        Me.lbCurrentBalance.TabIndex = 7
        Me.lbCurrentBalance.Text = "Current balance"
        '
        'lbNominalCode
        '
        Me.lbNominalCode.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbNominalCode.Location = New System.Drawing.Point(320, 24)
        Me.lbNominalCode.Name = "lbNominalCode"
        Me.lbNominalCode.Size = New System.Drawing.Size(104, 24)
        Me.lbNominalCode.TabIndex = 6
        Me.lbNominalCode.Text = "Nominal code"
        '
        'txtRollNumber
        '
        Me.txtRollNumber.Location = New System.Drawing.Point(120, 72)
        Me.txtRollNumber.MaxLength = 18
        Me.txtRollNumber.Name = "txtRollNumber"
        Me.txtRollNumber.Size = New System.Drawing.Size(112, 20)
        Me.txtRollNumber.TabIndex = 5
        Me.txtRollNumber.Text = ""
        '
        'lbRollNumber
        '
        Me.lbRollNumber.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbRollNumber.Location = New System.Drawing.Point(16, 72)
        Me.lbRollNumber.Name = "lbRollNumber"
        Me.lbRollNumber.Size = New System.Drawing.Size(104, 24)
        Me.lbRollNumber.TabIndex = 4
        Me.lbRollNumber.Text = "Roll number"
        '
        'txtSortCode
        '
        Me.txtSortCode.Location = New System.Drawing.Point(120, 48)
        Me.txtSortCode.Name = "txtSortCode"
        Me.txtSortCode.Size = New System.Drawing.Size(112, 20)
        Me.txtSortCode.TabIndex = 3
        Me.txtSortCode.Text = ""
        '
        'lbSortCode
        '
        Me.lbSortCode.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbSortCode.Location = New System.Drawing.Point(16, 48)
        Me.lbSortCode.Name = "lbSortCode"
        Me.lbSortCode.Size = New System.Drawing.Size(104, 24)
        Me.lbSortCode.TabIndex = 2
        Me.lbSortCode.Text = "Sort code"
        '
        'txtAccountNumber
        '
        Me.txtAccountNumber.Location = New System.Drawing.Point(120, 24)
        Me.txtAccountNumber.MaxLength = 8
        Me.txtAccountNumber.Name = "txtAccountNumber"
        Me.txtAccountNumber.Size = New System.Drawing.Size(176, 20)
        Me.txtAccountNumber.TabIndex = 1
        Me.txtAccountNumber.Text = ""
        '
        'lbAccountNumber
        '
        Me.lbAccountNumber.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbAccountNumber.Location = New System.Drawing.Point(16, 24)
        Me.lbAccountNumber.Name = "lbAccountNumber"
        Me.lbAccountNumber.Size = New System.Drawing.Size(104, 24)
        Me.lbAccountNumber.TabIndex = 0
        Me.lbAccountNumber.Text = "Account number"
        '
        'Label1
        '
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label1.Location = New System.Drawing.Point(24, 48)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(104, 24)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Sort code"
        '
        'EditBankAccount
        '
        Me.Controls.Add(Me.GroupBox)
        Me.Name = "EditBankAccount"
        Me.Size = New System.Drawing.Size(736, 144)
        Me.GroupBox.ResumeLayout(False)
        CType(Me.mbRecBalance2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mbCurrentBalance2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
