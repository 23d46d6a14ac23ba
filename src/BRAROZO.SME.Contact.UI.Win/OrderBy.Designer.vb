Imports System.ComponentModel
Imports System
Imports System.Drawing
Imports System.Windows.Forms
Imports Infragistics.Win.UltraWinGrid
Partial Class OrderBy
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

    Public WithEvents grpList As System.Windows.Forms.GroupBox
    Friend WithEvents rbCode As System.Windows.Forms.RadioButton
    Friend WithEvents rbName As System.Windows.Forms.RadioButton
    Public WithEvents grpTurnover As System.Windows.Forms.GroupBox
    Friend WithEvents rbTurnover As System.Windows.Forms.RadioButton
    Friend WithEvents rbCodeTurnover As System.Windows.Forms.RadioButton
    Public WithEvents grpAged As System.Windows.Forms.GroupBox
    Public WithEvents rbCodeAged As System.Windows.Forms.RadioButton
    Public WithEvents rbNameAged As System.Windows.Forms.RadioButton
    Public WithEvents rbBalance As System.Windows.Forms.RadioButton
    Public WithEvents rbCurrentPeriod As System.Windows.Forms.RadioButton
    Public WithEvents rb3Period As System.Windows.Forms.RadioButton
    Public WithEvents rb1Period As System.Windows.Forms.RadioButton
    Public WithEvents rb2Period As System.Windows.Forms.RadioButton
    Public WithEvents cmbSort As Infragistics.Win.UltraWinGrid.UltraCombo
    Friend WithEvents lblSort As System.Windows.Forms.Label


    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim UltraGridBand1 As Infragistics.Win.UltraWinGrid.UltraGridBand = New Infragistics.Win.UltraWinGrid.UltraGridBand("", -1)
        Me.grpList = New System.Windows.Forms.GroupBox
        Me.rbCode = New System.Windows.Forms.RadioButton
        Me.rbName = New System.Windows.Forms.RadioButton
        Me.grpTurnover = New System.Windows.Forms.GroupBox
        Me.rbTurnover = New System.Windows.Forms.RadioButton
        Me.rbCodeTurnover = New System.Windows.Forms.RadioButton
        Me.grpAged = New System.Windows.Forms.GroupBox
        Me.lblSort = New System.Windows.Forms.Label
        Me.cmbSort = New Infragistics.Win.UltraWinGrid.UltraCombo
        Me.rb3Period = New System.Windows.Forms.RadioButton
        Me.rb1Period = New System.Windows.Forms.RadioButton
        Me.rb2Period = New System.Windows.Forms.RadioButton
        Me.rbBalance = New System.Windows.Forms.RadioButton
        Me.rbCurrentPeriod = New System.Windows.Forms.RadioButton
        Me.rbCodeAged = New System.Windows.Forms.RadioButton
        Me.rbNameAged = New System.Windows.Forms.RadioButton
        Me.grpList.SuspendLayout()
        Me.grpTurnover.SuspendLayout()
        Me.grpAged.SuspendLayout()
        CType(Me.cmbSort, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grpList
        '
        Me.grpList.Controls.Add(Me.rbCode)
        Me.grpList.Controls.Add(Me.rbName)
        Me.grpList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpList.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpList.Location = New System.Drawing.Point(0, 0)
        Me.grpList.Name = "grpList"
        Me.grpList.Size = New System.Drawing.Size(280, 208)
        Me.grpList.TabIndex = 3
        Me.grpList.TabStop = False
        Me.grpList.Text = "Order By"
        '
        'rbCode
        '
        Me.rbCode.Checked = True
        Me.rbCode.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbCode.Location = New System.Drawing.Point(16, 24)
        Me.rbCode.Name = "rbCode"
        Me.rbCode.Size = New System.Drawing.Size(152, 24)
        Me.rbCode.TabIndex = 1
        Me.rbCode.TabStop = True
        Me.rbCode.Text = "Account Code"
        '
        'rbName
        '
        Me.rbName.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbName.Location = New System.Drawing.Point(16, 56)
        Me.rbName.Name = "rbName"
        Me.rbName.Size = New System.Drawing.Size(152, 24)
        Me.rbName.TabIndex = 0
        Me.rbName.Text = "Account Name"
        '
        'grpTurnover
        '
        Me.grpTurnover.Controls.Add(Me.rbTurnover)
        Me.grpTurnover.Controls.Add(Me.rbCodeTurnover)
        Me.grpTurnover.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpTurnover.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpTurnover.Location = New System.Drawing.Point(0, 0)
        Me.grpTurnover.Name = "grpTurnover"
        Me.grpTurnover.Size = New System.Drawing.Size(280, 208)
        Me.grpTurnover.TabIndex = 4
        Me.grpTurnover.TabStop = False
        Me.grpTurnover.Text = "Order By"
        '
        'rbTurnover
        '
        Me.rbTurnover.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbTurnover.Location = New System.Drawing.Point(16, 56)
        Me.rbTurnover.Name = "rbTurnover"
        Me.rbTurnover.Size = New System.Drawing.Size(152, 24)
        Me.rbTurnover.TabIndex = 1
        Me.rbTurnover.Text = "Turnover"
        '
        'rbCodeTurnover
        '
        Me.rbCodeTurnover.Checked = True
        Me.rbCodeTurnover.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbCodeTurnover.Location = New System.Drawing.Point(16, 24)
        Me.rbCodeTurnover.Name = "rbCodeTurnover"
        Me.rbCodeTurnover.Size = New System.Drawing.Size(152, 24)
        Me.rbCodeTurnover.TabIndex = 0
        Me.rbCodeTurnover.TabStop = True
        Me.rbCodeTurnover.Text = "Account Code"
        '
        'grpAged
        '
        Me.grpAged.Controls.Add(Me.lblSort)
        Me.grpAged.Controls.Add(Me.cmbSort)
        Me.grpAged.Controls.Add(Me.rb3Period)
        Me.grpAged.Controls.Add(Me.rb1Period)
        Me.grpAged.Controls.Add(Me.rb2Period)
        Me.grpAged.Controls.Add(Me.rbBalance)
        Me.grpAged.Controls.Add(Me.rbCurrentPeriod)
        Me.grpAged.Controls.Add(Me.rbCodeAged)
        Me.grpAged.Controls.Add(Me.rbNameAged)
        Me.grpAged.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpAged.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpAged.Location = New System.Drawing.Point(0, 0)
        Me.grpAged.Name = "grpAged"
        Me.grpAged.Size = New System.Drawing.Size(280, 208)
        Me.grpAged.TabIndex = 5
        Me.grpAged.TabStop = False
        Me.grpAged.Text = "Order By"
        '
        'lblSort
        '
        Me.lblSort.Location = New System.Drawing.Point(16, 160)
        Me.lblSort.Name = "lblSort"
        Me.lblSort.Size = New System.Drawing.Size(32, 23)
        Me.lblSort.TabIndex = 8
        Me.lblSort.Text = "Sort:"
        Me.lblSort.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmbSort
        '
        UltraGridBand1.ColHeadersVisible = False
        Me.cmbSort.DisplayLayout.BandsSerializer.Add(UltraGridBand1)
        Me.cmbSort.DisplayMember = ""
        Me.cmbSort.Location = New System.Drawing.Point(48, 160)
        Me.cmbSort.Name = "cmbSort"
        Me.cmbSort.Size = New System.Drawing.Size(160, 21)
        Me.cmbSort.TabIndex = 7
        Me.cmbSort.Text = "Ascending"
        Me.cmbSort.ValueMember = ""
        '
        'rb3Period
        '
        Me.rb3Period.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rb3Period.Location = New System.Drawing.Point(144, 88)
        Me.rb3Period.Name = "rb3Period"
        Me.rb3Period.Size = New System.Drawing.Size(120, 24)
        Me.rb3Period.TabIndex = 6
        Me.rb3Period.Text = "3+ Months"
        '
        'rb1Period
        '
        Me.rb1Period.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rb1Period.Location = New System.Drawing.Point(144, 24)
        Me.rb1Period.Name = "rb1Period"
        Me.rb1Period.Size = New System.Drawing.Size(120, 24)
        Me.rb1Period.TabIndex = 5
        Me.rb1Period.Text = "1 Month"
        '
        'rb2Period
        '
        Me.rb2Period.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rb2Period.Location = New System.Drawing.Point(144, 56)
        Me.rb2Period.Name = "rb2Period"
        Me.rb2Period.Size = New System.Drawing.Size(120, 24)
        Me.rb2Period.TabIndex = 4
        Me.rb2Period.Text = "2 Months"
        '
        'rbBalance
        '
        Me.rbBalance.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbBalance.Location = New System.Drawing.Point(16, 88)
        Me.rbBalance.Name = "rbBalance"
        Me.rbBalance.Size = New System.Drawing.Size(120, 24)
        Me.rbBalance.TabIndex = 3
        Me.rbBalance.Text = "Current Balance"
        '
        'rbCurrentPeriod
        '
        Me.rbCurrentPeriod.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbCurrentPeriod.Location = New System.Drawing.Point(16, 120)
        Me.rbCurrentPeriod.Name = "rbCurrentPeriod"
        Me.rbCurrentPeriod.Size = New System.Drawing.Size(120, 24)
        Me.rbCurrentPeriod.TabIndex = 2
        Me.rbCurrentPeriod.Text = "Current Month"
        '
        'rbCodeAged
        '
        Me.rbCodeAged.Checked = True
        Me.rbCodeAged.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbCodeAged.Location = New System.Drawing.Point(16, 24)
        Me.rbCodeAged.Name = "rbCodeAged"
        Me.rbCodeAged.Size = New System.Drawing.Size(120, 24)
        Me.rbCodeAged.TabIndex = 1
        Me.rbCodeAged.TabStop = True
        Me.rbCodeAged.Text = "Account Code"
        '
        'rbNameAged
        '
        Me.rbNameAged.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbNameAged.Location = New System.Drawing.Point(16, 56)
        Me.rbNameAged.Name = "rbNameAged"
        Me.rbNameAged.Size = New System.Drawing.Size(120, 24)
        Me.rbNameAged.TabIndex = 0
        Me.rbNameAged.Text = "Account Name"
        '
        'OrderBy
        '
        Me.Controls.Add(Me.grpAged)
        Me.Controls.Add(Me.grpTurnover)
        Me.Controls.Add(Me.grpList)
        Me.Name = "OrderBy"
        Me.Size = New System.Drawing.Size(280, 208)
        Me.grpList.ResumeLayout(False)
        Me.grpTurnover.ResumeLayout(False)
        Me.grpAged.ResumeLayout(False)
        CType(Me.cmbSort, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
