<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TurnoverOptions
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

    Friend WithEvents grpPeriod As System.Windows.Forms.GroupBox
    Public WithEvents rbCurrentPeriod As System.Windows.Forms.RadioButton
    Public WithEvents rbTY As System.Windows.Forms.RadioButton
    Public WithEvents rbLY As System.Windows.Forms.RadioButton
    Public WithEvents rbAT As System.Windows.Forms.RadioButton
    Public WithEvents rbDateRange As System.Windows.Forms.RadioButton
    Friend WithEvents lblMinValue As System.Windows.Forms.Label
    Public WithEvents txtMinValue As System.Windows.Forms.TextBox
    Public WithEvents DateSelector1 As BRAROZO.SME.Reports.UI.Win.DateSelector

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.grpPeriod = New System.Windows.Forms.GroupBox()
        Me.rbCurrentPeriod = New System.Windows.Forms.RadioButton()
        Me.rbTY = New System.Windows.Forms.RadioButton()
        Me.rbLY = New System.Windows.Forms.RadioButton()
        Me.rbAT = New System.Windows.Forms.RadioButton()
        Me.rbDateRange = New System.Windows.Forms.RadioButton()
        Me.lblMinValue = New System.Windows.Forms.Label()
        Me.txtMinValue = New System.Windows.Forms.TextBox()
        Me.DateSelector1 = New BRAROZO.SME.Reports.UI.Win.DateSelector()
        Me.grpPeriod.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpPeriod
        '
        Me.grpPeriod.Controls.Add(Me.rbCurrentPeriod)
        Me.grpPeriod.Controls.Add(Me.rbTY)
        Me.grpPeriod.Controls.Add(Me.rbLY)
        Me.grpPeriod.Controls.Add(Me.rbAT)
        Me.grpPeriod.Controls.Add(Me.rbDateRange)
        Me.grpPeriod.Controls.Add(Me.lblMinValue)
        Me.grpPeriod.Controls.Add(Me.txtMinValue)
        Me.grpPeriod.Location = New System.Drawing.Point(8, 8)
        Me.grpPeriod.Name = "grpPeriod"
        Me.grpPeriod.Size = New System.Drawing.Size(632, 80)
        Me.grpPeriod.TabIndex = 0
        Me.grpPeriod.TabStop = False
        Me.grpPeriod.Text = "Turnover"
        '
        'rbCurrentPeriod
        '
        Me.rbCurrentPeriod.Checked = True
        Me.rbCurrentPeriod.Location = New System.Drawing.Point(16, 20)
        Me.rbCurrentPeriod.Name = "rbCurrentPeriod"
        Me.rbCurrentPeriod.Size = New System.Drawing.Size(112, 24)
        Me.rbCurrentPeriod.TabIndex = 0
        Me.rbCurrentPeriod.TabStop = True
        Me.rbCurrentPeriod.Text = "Current Period"
        '
        'rbTY
        '
        Me.rbTY.Location = New System.Drawing.Point(136, 20)
        Me.rbTY.Name = "rbTY"
        Me.rbTY.Size = New System.Drawing.Size(96, 24)
        Me.rbTY.TabIndex = 1
        Me.rbTY.Text = "This Year"
        '
        'rbLY
        '
        Me.rbLY.Location = New System.Drawing.Point(240, 20)
        Me.rbLY.Name = "rbLY"
        Me.rbLY.Size = New System.Drawing.Size(96, 24)
        Me.rbLY.TabIndex = 2
        Me.rbLY.Text = "Last Year"
        '
        'rbAT
        '
        Me.rbAT.Location = New System.Drawing.Point(344, 20)
        Me.rbAT.Name = "rbAT"
        Me.rbAT.Size = New System.Drawing.Size(80, 24)
        Me.rbAT.TabIndex = 3
        Me.rbAT.Text = "All Time"
        '
        'rbDateRange
        '
        Me.rbDateRange.Location = New System.Drawing.Point(432, 20)
        Me.rbDateRange.Name = "rbDateRange"
        Me.rbDateRange.Size = New System.Drawing.Size(96, 24)
        Me.rbDateRange.TabIndex = 4
        Me.rbDateRange.Text = "Range"
        '
        'lblMinValue
        '
        Me.lblMinValue.Location = New System.Drawing.Point(16, 50)
        Me.lblMinValue.Name = "lblMinValue"
        Me.lblMinValue.Size = New System.Drawing.Size(112, 20)
        Me.lblMinValue.TabIndex = 5
        Me.lblMinValue.Text = "Minimum Value"
        '
        'txtMinValue
        '
        Me.txtMinValue.Location = New System.Drawing.Point(136, 48)
        Me.txtMinValue.Name = "txtMinValue"
        Me.txtMinValue.Size = New System.Drawing.Size(96, 20)
        Me.txtMinValue.TabIndex = 6
        Me.txtMinValue.Text = "0"
        '
        'DateSelector1
        '
        Me.DateSelector1.Enabled = False
        Me.DateSelector1.Location = New System.Drawing.Point(8, 96)
        Me.DateSelector1.Name = "DateSelector1"
        Me.DateSelector1.Size = New System.Drawing.Size(632, 136)
        Me.DateSelector1.TabIndex = 1
        '
        'TurnoverOptions
        '
        Me.Controls.Add(Me.DateSelector1)
        Me.Controls.Add(Me.grpPeriod)
        Me.Name = "TurnoverOptions"
        Me.Size = New System.Drawing.Size(648, 240)
        Me.grpPeriod.ResumeLayout(False)
        Me.grpPeriod.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
