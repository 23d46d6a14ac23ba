Partial Class BankReconciliation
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

    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents lblReconciled As System.Windows.Forms.Label
    Public WithEvents lblUncleared As System.Windows.Forms.Label
    Public WithEvents lblDifference As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents grdTransactions As Infragistics.Win.UltraWinGrid.UltraGrid
    Public WithEvents lblAccounts As System.Windows.Forms.Label
    Friend WithEvents BankAccountDropDown1 As BRAROZO.SME.Contact.UI.Win.BankAccountDropDown
    Public WithEvents lblNominalBal As System.Windows.Forms.Label
    Friend WithEvents txtStatementBal As BRAROZO.SME.Controls.Extended.MoneyBox
    Friend WithEvents txtNominalBalValue As BRAROZO.SME.Controls.Extended.MoneyBox
    Friend WithEvents txtDifferenceValue As BRAROZO.SME.Controls.Extended.MoneyBox
    Friend WithEvents txtRecBalanceValue As BRAROZO.SME.Controls.Extended.MoneyBox
    Friend WithEvents txtRecItemsValue As BRAROZO.SME.Controls.Extended.MoneyBox
    Friend WithEvents txtUnClearedValue As BRAROZO.SME.Controls.Extended.MoneyBox
    Public WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents cmdReconcileAll As System.Windows.Forms.Button
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim UltraGridBand1 As Infragistics.Win.UltraWinGrid.UltraGridBand = New Infragistics.Win.UltraWinGrid.UltraGridBand("", -1)
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(BankReconciliation))
        Me.grdTransactions = New Infragistics.Win.UltraWinGrid.UltraGrid
        Me.txtStatementBal = New BRAROZO.SME.Controls.Extended.MoneyBox
        Me.BankAccountDropDown1 = New BRAROZO.SME.Contact.UI.Win.BankAccountDropDown
        Me.lblAccounts = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.lblReconciled = New System.Windows.Forms.Label
        Me.lblUncleared = New System.Windows.Forms.Label
        Me.lblDifference = New System.Windows.Forms.Label
        Me.lblNominalBal = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtNominalBalValue = New BRAROZO.SME.Controls.Extended.MoneyBox
        Me.txtDifferenceValue = New BRAROZO.SME.Controls.Extended.MoneyBox
        Me.txtRecBalanceValue = New BRAROZO.SME.Controls.Extended.MoneyBox
        Me.txtRecItemsValue = New BRAROZO.SME.Controls.Extended.MoneyBox
        Me.txtUnClearedValue = New BRAROZO.SME.Controls.Extended.MoneyBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.cmdReconcileAll = New System.Windows.Forms.Button
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        CType(Me.grdTransactions, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'grdTransactions
        '
        Me.grdTransactions.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        UltraGridBand1.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.[False]
        Me.grdTransactions.DisplayLayout.BandsSerializer.Add(UltraGridBand1)
        Me.grdTransactions.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.None
        Me.grdTransactions.DisplayLayout.FilterDropDownButtonImage = CType(resources.GetObject("grdTransactions.DisplayLayout.FilterDropDownButtonImage"), System.Drawing.Image)
        Me.grdTransactions.DisplayLayout.GroupByBox.Hidden = True
        Me.grdTransactions.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.[False]
        Me.grdTransactions.Location = New System.Drawing.Point(8, 168)
        Me.grdTransactions.Name = "grdTransactions"
        Me.grdTransactions.Size = New System.Drawing.Size(784, 264)
        Me.grdTransactions.TabIndex = 1
        '
        'txtStatementBal
        '
        Me.txtStatementBal.DecimalPlaces = 2
        Me.txtStatementBal.Location = New System.Drawing.Point(112, 48)
        Me.txtStatementBal.Name = "txtStatementBal"
        Me.txtStatementBal.Size = New System.Drawing.Size(116, 20)
        Me.txtStatementBal.StopNegatives = False
        Me.txtStatementBal.TabIndex = 3
        Me.txtStatementBal.Text = "0.00"
        Me.txtStatementBal.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtStatementBal.TruncatePlaces = 0
        '
        'BankAccountDropDown1
        '
        Me.BankAccountDropDown1.ConnectionString = Nothing
        Me.BankAccountDropDown1.ContactID = 0
        Me.BankAccountDropDown1.Location = New System.Drawing.Point(112, 24)
        Me.BankAccountDropDown1.Name = "BankAccountDropDown1"
        Me.BankAccountDropDown1.NominalCode = Nothing
        Me.BankAccountDropDown1.NominalID = 0
        Me.BankAccountDropDown1.Size = New System.Drawing.Size(664, 22)
        Me.BankAccountDropDown1.TabIndex = 1
        '
        'lblAccounts
        '
        Me.lblAccounts.Location = New System.Drawing.Point(8, 24)
        Me.lblAccounts.Name = "lblAccounts"
        Me.lblAccounts.Size = New System.Drawing.Size(112, 20)
        Me.lblAccounts.TabIndex = 0
        Me.lblAccounts.Text = "Account:"
        Me.lblAccounts.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(264, 96)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(112, 20)
        Me.Label4.TabIndex = 12
        Me.Label4.Text = "Reconciled Balance:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblReconciled
        '
        Me.lblReconciled.Location = New System.Drawing.Point(264, 72)
        Me.lblReconciled.Name = "lblReconciled"
        Me.lblReconciled.Size = New System.Drawing.Size(112, 20)
        Me.lblReconciled.TabIndex = 10
        Me.lblReconciled.Text = "Reconciled Items:"
        Me.lblReconciled.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblUncleared
        '
        Me.lblUncleared.Location = New System.Drawing.Point(264, 48)
        Me.lblUncleared.Name = "lblUncleared"
        Me.lblUncleared.Size = New System.Drawing.Size(112, 20)
        Me.lblUncleared.TabIndex = 8
        Me.lblUncleared.Text = "Uncleared Items:"
        Me.lblUncleared.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblDifference
        '
        Me.lblDifference.Location = New System.Drawing.Point(8, 96)
        Me.lblDifference.Name = "lblDifference"
        Me.lblDifference.Size = New System.Drawing.Size(112, 20)
        Me.lblDifference.TabIndex = 6
        Me.lblDifference.Text = "Difference:"
        Me.lblDifference.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblNominalBal
        '
        Me.lblNominalBal.Location = New System.Drawing.Point(8, 72)
        Me.lblNominalBal.Name = "lblNominalBal"
        Me.lblNominalBal.Size = New System.Drawing.Size(112, 20)
        Me.lblNominalBal.TabIndex = 4
        Me.lblNominalBal.Text = "Nominal Balance:"
        Me.lblNominalBal.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 48)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(112, 20)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Statement Balance:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtNominalBalValue
        '
        Me.txtNominalBalValue.DecimalPlaces = 2
        Me.txtNominalBalValue.Location = New System.Drawing.Point(112, 72)
        Me.txtNominalBalValue.Name = "txtNominalBalValue"
        Me.txtNominalBalValue.ReadOnly = True
        Me.txtNominalBalValue.Size = New System.Drawing.Size(116, 20)
        Me.txtNominalBalValue.StopNegatives = False
        Me.txtNominalBalValue.TabIndex = 5
        Me.txtNominalBalValue.TabStop = False
        Me.txtNominalBalValue.Text = "0.00"
        Me.txtNominalBalValue.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtNominalBalValue.TruncatePlaces = 0
        '
        'txtDifferenceValue
        '
        Me.txtDifferenceValue.DecimalPlaces = 2
        Me.txtDifferenceValue.Location = New System.Drawing.Point(112, 96)
        Me.txtDifferenceValue.Name = "txtDifferenceValue"
        Me.txtDifferenceValue.ReadOnly = True
        Me.txtDifferenceValue.Size = New System.Drawing.Size(116, 20)
        Me.txtDifferenceValue.StopNegatives = False
        Me.txtDifferenceValue.TabIndex = 7
        Me.txtDifferenceValue.TabStop = False
        Me.txtDifferenceValue.Text = "0.00"
        Me.txtDifferenceValue.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtDifferenceValue.TruncatePlaces = 0
        '
        'txtRecBalanceValue
        '
        Me.txtRecBalanceValue.DecimalPlaces = 2
        Me.txtRecBalanceValue.Location = New System.Drawing.Point(384, 96)
        Me.txtRecBalanceValue.Name = "txtRecBalanceValue"
        Me.txtRecBalanceValue.ReadOnly = True
        Me.txtRecBalanceValue.Size = New System.Drawing.Size(116, 20)
        Me.txtRecBalanceValue.StopNegatives = False
        Me.txtRecBalanceValue.TabIndex = 13
        Me.txtRecBalanceValue.TabStop = False
        Me.txtRecBalanceValue.Text = "0.00"
        Me.txtRecBalanceValue.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtRecBalanceValue.TruncatePlaces = 0
        '
        'txtRecItemsValue
        '
        Me.txtRecItemsValue.DecimalPlaces = 2
        Me.txtRecItemsValue.Location = New System.Drawing.Point(384, 72)
        Me.txtRecItemsValue.Name = "txtRecItemsValue"
        Me.txtRecItemsValue.ReadOnly = True
        Me.txtRecItemsValue.Size = New System.Drawing.Size(116, 20)
        Me.txtRecItemsValue.StopNegatives = False
        Me.txtRecItemsValue.TabIndex = 11
        Me.txtRecItemsValue.TabStop = False
        Me.txtRecItemsValue.Text = "0.00"
        Me.txtRecItemsValue.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtRecItemsValue.TruncatePlaces = 0
        '
        'txtUnClearedValue
        '
        Me.txtUnClearedValue.DecimalPlaces = 2
        Me.txtUnClearedValue.Location = New System.Drawing.Point(384, 48)
        Me.txtUnClearedValue.Name = "txtUnClearedValue"
        Me.txtUnClearedValue.ReadOnly = True
        Me.txtUnClearedValue.Size = New System.Drawing.Size(116, 20)
        Me.txtUnClearedValue.StopNegatives = False
        Me.txtUnClearedValue.TabIndex = 9
        Me.txtUnClearedValue.TabStop = False
        Me.txtUnClearedValue.Text = "0.00"
        Me.txtUnClearedValue.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtUnClearedValue.TruncatePlaces = 0
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cmdReconcileAll)
        Me.GroupBox1.Controls.Add(Me.txtNominalBalValue)
        Me.GroupBox1.Controls.Add(Me.BankAccountDropDown1)
        Me.GroupBox1.Controls.Add(Me.txtDifferenceValue)
        Me.GroupBox1.Controls.Add(Me.txtStatementBal)
        Me.GroupBox1.Controls.Add(Me.txtUnClearedValue)
        Me.GroupBox1.Controls.Add(Me.txtRecBalanceValue)
        Me.GroupBox1.Controls.Add(Me.txtRecItemsValue)
        Me.GroupBox1.Controls.Add(Me.lblDifference)
        Me.GroupBox1.Controls.Add(Me.lblNominalBal)
        Me.GroupBox1.Controls.Add(Me.lblAccounts)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.lblReconciled)
        Me.GroupBox1.Controls.Add(Me.lblUncleared)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 16)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(784, 131)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'cmdReconcileAll
        '
        Me.cmdReconcileAll.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdReconcileAll.Location = New System.Drawing.Point(680, 96)
        Me.cmdReconcileAll.Name = "cmdReconcileAll"
        Me.cmdReconcileAll.Size = New System.Drawing.Size(88, 24)
        Me.cmdReconcileAll.TabIndex = 15
        Me.cmdReconcileAll.Text = "Reconcile All"
        '
        'BankReconciliation
        '
        Me.Controls.Add(Me.grdTransactions)
        Me.Controls.Add(Me.GroupBox1)
        Me.DockPadding.Bottom = 16
        Me.DockPadding.Left = 8
        Me.DockPadding.Right = 8
        Me.DockPadding.Top = 16
        Me.Name = "BankReconciliation"
        Me.Size = New System.Drawing.Size(800, 448)
        CType(Me.grdTransactions, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
