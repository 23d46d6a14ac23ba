Partial Class UpgradedCompanyPeriodDetails
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents rbQuarterly As System.Windows.Forms.RadioButton
    Friend WithEvents rbMonthly As System.Windows.Forms.RadioButton
    Friend WithEvents rbLunarMonthly As System.Windows.Forms.RadioButton
    Friend WithEvents rbAnnually As System.Windows.Forms.RadioButton
    Friend WithEvents dtpPeriodEnd As Infragistics.Win.UltraWinEditors.UltraDateTimeEditor
    Friend WithEvents btnAdjustPeriods As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents grdYears As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents lblPeriodDates As System.Windows.Forms.Label
    Friend WithEvents cmbPeriods As Infragistics.Win.UltraWinGrid.UltraCombo
    Friend WithEvents cbYear As System.Windows.Forms.ComboBox
    Friend WithEvents cbMonth As System.Windows.Forms.ComboBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.cmdOK = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.cbMonth = New System.Windows.Forms.ComboBox
        Me.cbYear = New System.Windows.Forms.ComboBox
        Me.cmbPeriods = New Infragistics.Win.UltraWinGrid.UltraCombo
        Me.lblPeriodDates = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.btnAdjustPeriods = New System.Windows.Forms.Button
        Me.dtpPeriodEnd = New Infragistics.Win.UltraWinEditors.UltraDateTimeEditor
        Me.rbAnnually = New System.Windows.Forms.RadioButton
        Me.rbLunarMonthly = New System.Windows.Forms.RadioButton
        Me.rbMonthly = New System.Windows.Forms.RadioButton
        Me.rbQuarterly = New System.Windows.Forms.RadioButton
        Me.grdYears = New Infragistics.Win.UltraWinGrid.UltraGrid
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.GroupBox1.SuspendLayout()
        CType(Me.cmbPeriods, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dtpPeriodEnd, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grdYears, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdOK
        '
        Me.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdOK.Location = New System.Drawing.Point(325, 432)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.TabIndex = 9
        Me.cmdOK.Text = "&OK"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cbMonth)
        Me.GroupBox1.Controls.Add(Me.cbYear)
        Me.GroupBox1.Controls.Add(Me.cmbPeriods)
        Me.GroupBox1.Controls.Add(Me.lblPeriodDates)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.btnAdjustPeriods)
        Me.GroupBox1.Controls.Add(Me.dtpPeriodEnd)
        Me.GroupBox1.Controls.Add(Me.rbAnnually)
        Me.GroupBox1.Controls.Add(Me.rbLunarMonthly)
        Me.GroupBox1.Controls.Add(Me.rbMonthly)
        Me.GroupBox1.Controls.Add(Me.rbQuarterly)
        Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox1.Location = New System.Drawing.Point(8, 240)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(392, 184)
        Me.GroupBox1.TabIndex = 9
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Current Year"
        '
        'cbMonth
        '
        Me.cbMonth.Location = New System.Drawing.Point(152, 89)
        Me.cbMonth.Name = "cbMonth"
        Me.cbMonth.Size = New System.Drawing.Size(80, 21)
        Me.cbMonth.TabIndex = 4
        '
        'cbYear
        '
        Me.cbYear.Location = New System.Drawing.Point(232, 89)
        Me.cbYear.Name = "cbYear"
        Me.cbYear.Size = New System.Drawing.Size(56, 21)
        Me.cbYear.TabIndex = 5
        '
        'cmbPeriods
        '
        Me.cmbPeriods.DisplayMember = ""
        Me.cmbPeriods.Location = New System.Drawing.Point(152, 152)
        Me.cmbPeriods.Name = "cmbPeriods"
        Me.cmbPeriods.Size = New System.Drawing.Size(75, 21)
        Me.cmbPeriods.TabIndex = 8
        Me.cmbPeriods.ValueMember = ""
        '
        'lblPeriodDates
        '
        Me.lblPeriodDates.Location = New System.Drawing.Point(240, 152)
        Me.lblPeriodDates.Name = "lblPeriodDates"
        Me.lblPeriodDates.Size = New System.Drawing.Size(144, 23)
        Me.lblPeriodDates.TabIndex = 15
        Me.lblPeriodDates.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(16, 152)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(128, 23)
        Me.Label5.TabIndex = 13
        Me.Label5.Text = "Set current period:"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(16, 88)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(128, 23)
        Me.Label4.TabIndex = 10
        Me.Label4.Text = "First period end date:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnAdjustPeriods
        '
        Me.btnAdjustPeriods.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnAdjustPeriods.Location = New System.Drawing.Point(152, 120)
        Me.btnAdjustPeriods.Name = "btnAdjustPeriods"
        Me.btnAdjustPeriods.Size = New System.Drawing.Size(136, 23)
        Me.btnAdjustPeriods.TabIndex = 7
        Me.btnAdjustPeriods.Text = "&Adjust periods..."
        '
        'dtpPeriodEnd
        '
        Me.dtpPeriodEnd.DateTime = New Date(2004, 3, 3, 0, 0, 0, 0)
        Me.dtpPeriodEnd.Location = New System.Drawing.Point(152, 89)
        Me.dtpPeriodEnd.Name = "dtpPeriodEnd"
        Me.dtpPeriodEnd.Size = New System.Drawing.Size(136, 21)
        Me.dtpPeriodEnd.TabIndex = 6
        Me.dtpPeriodEnd.Value = New Date(2004, 3, 3, 0, 0, 0, 0)
        '
        'rbAnnually
        '
        Me.rbAnnually.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbAnnually.Location = New System.Drawing.Point(152, 48)
        Me.rbAnnually.Name = "rbAnnually"
        Me.rbAnnually.TabIndex = 3
        Me.rbAnnually.Text = "Annually"
        '
        'rbLunarMonthly
        '
        Me.rbLunarMonthly.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbLunarMonthly.Location = New System.Drawing.Point(16, 48)
        Me.rbLunarMonthly.Name = "rbLunarMonthly"
        Me.rbLunarMonthly.TabIndex = 2
        Me.rbLunarMonthly.Text = "4 Week periods"
        '
        'rbMonthly
        '
        Me.rbMonthly.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbMonthly.Location = New System.Drawing.Point(152, 24)
        Me.rbMonthly.Name = "rbMonthly"
        Me.rbMonthly.TabIndex = 1
        Me.rbMonthly.Text = "Monthly"
        '
        'rbQuarterly
        '
        Me.rbQuarterly.Checked = True
        Me.rbQuarterly.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbQuarterly.Location = New System.Drawing.Point(16, 24)
        Me.rbQuarterly.Name = "rbQuarterly"
        Me.rbQuarterly.TabIndex = 0
        Me.rbQuarterly.TabStop = True
        Me.rbQuarterly.Text = "Quarterly"
        '
        'grdYears
        '
        Me.grdYears.Location = New System.Drawing.Point(8, 80)
        Me.grdYears.Name = "grdYears"
        Me.grdYears.Size = New System.Drawing.Size(392, 152)
        Me.grdYears.TabIndex = 13
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 56)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(328, 16)
        Me.Label3.TabIndex = 12
        Me.Label3.Text = "If no Period Ends were performed please select 'Annually'."
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 32)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(264, 16)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "Please select the Period Duration for each year."
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(264, 16)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "The following date are previous Year End Dates."
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'UpgradedCompanyPeriodDetails
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.GhostWhite
        Me.ClientSize = New System.Drawing.Size(408, 464)
        Me.Controls.Add(Me.grdYears)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.cmdOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "UpgradedCompanyPeriodDetails"
        Me.ShowInTaskbar = False
        Me.Text = "Setup Periods and Year Ends"
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.cmbPeriods, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dtpPeriodEnd, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grdYears, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
