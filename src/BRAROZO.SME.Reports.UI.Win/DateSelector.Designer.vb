<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DateSelector
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim dateButton1 As Infragistics.Win.UltraWinSchedule.CalendarCombo.DateButton = New Infragistics.Win.UltraWinSchedule.CalendarCombo.DateButton
        Dim dateButton2 As Infragistics.Win.UltraWinSchedule.CalendarCombo.DateButton = New Infragistics.Win.UltraWinSchedule.CalendarCombo.DateButton
        Me.grpDateSelector = New System.Windows.Forms.GroupBox
        Me.chkShowBalanceBroughtForward = New System.Windows.Forms.CheckBox
        Me.chkHidePaid = New System.Windows.Forms.CheckBox
        Me.lblPeriodEnd = New System.Windows.Forms.Label
        Me.lblPeriodStart = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.cmbPeriodEnd = New Infragistics.Win.UltraWinGrid.UltraCombo
        Me.cmbPeriodStart = New Infragistics.Win.UltraWinGrid.UltraCombo
        Me.dateEnd = New Infragistics.Win.UltraWinSchedule.UltraCalendarCombo
        Me.dateStart = New Infragistics.Win.UltraWinSchedule.UltraCalendarCombo
        Me.rbPeriodRange = New System.Windows.Forms.RadioButton
        Me.rbDateRange = New System.Windows.Forms.RadioButton
        Me.rbAll = New System.Windows.Forms.RadioButton
        Me.rbCurrent = New System.Windows.Forms.RadioButton
        Me.grpDateSelector.SuspendLayout()
        CType(Me.cmbPeriodEnd, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbPeriodStart, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dateEnd, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dateStart, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grpDateSelector
        '
        Me.grpDateSelector.Controls.Add(Me.chkShowBalanceBroughtForward)
        Me.grpDateSelector.Controls.Add(Me.chkHidePaid)
        Me.grpDateSelector.Controls.Add(Me.lblPeriodEnd)
        Me.grpDateSelector.Controls.Add(Me.lblPeriodStart)
        Me.grpDateSelector.Controls.Add(Me.Label3)
        Me.grpDateSelector.Controls.Add(Me.Label4)
        Me.grpDateSelector.Controls.Add(Me.Label2)
        Me.grpDateSelector.Controls.Add(Me.Label1)
        Me.grpDateSelector.Controls.Add(Me.cmbPeriodEnd)
        Me.grpDateSelector.Controls.Add(Me.cmbPeriodStart)
        Me.grpDateSelector.Controls.Add(Me.dateEnd)
        Me.grpDateSelector.Controls.Add(Me.dateStart)
        Me.grpDateSelector.Controls.Add(Me.rbPeriodRange)
        Me.grpDateSelector.Controls.Add(Me.rbDateRange)
        Me.grpDateSelector.Controls.Add(Me.rbAll)
        Me.grpDateSelector.Controls.Add(Me.rbCurrent)
        Me.grpDateSelector.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpDateSelector.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpDateSelector.Location = New System.Drawing.Point(0, 7)
        Me.grpDateSelector.Name = "grpDateSelector"
        Me.grpDateSelector.Size = New System.Drawing.Size(632, 122)
        Me.grpDateSelector.TabIndex = 0
        Me.grpDateSelector.TabStop = False
        Me.grpDateSelector.Text = "Select Transactions In"
        '
        'chkShowBalanceBroughtForward
        '
        Me.chkShowBalanceBroughtForward.Enabled = False
        Me.chkShowBalanceBroughtForward.Location = New System.Drawing.Point(16, 88)
        Me.chkShowBalanceBroughtForward.Name = "chkShowBalanceBroughtForward"
        Me.chkShowBalanceBroughtForward.Size = New System.Drawing.Size(216, 24)
        Me.chkShowBalanceBroughtForward.TabIndex = 15
        Me.chkShowBalanceBroughtForward.Text = "Show Balance Brought Forward"
        Me.chkShowBalanceBroughtForward.Visible = False
        '
        'chkHidePaid
        '
        Me.chkHidePaid.Location = New System.Drawing.Point(16, 88)
        Me.chkHidePaid.Name = "chkHidePaid"
        Me.chkHidePaid.Size = New System.Drawing.Size(192, 24)
        Me.chkHidePaid.TabIndex = 14
        Me.chkHidePaid.Text = "Oustanding invoices only"
        Me.chkHidePaid.Visible = False
        '
        'lblPeriodEnd
        '
        Me.lblPeriodEnd.Location = New System.Drawing.Point(536, 52)
        Me.lblPeriodEnd.Name = "lblPeriodEnd"
        Me.lblPeriodEnd.Size = New System.Drawing.Size(88, 23)
        Me.lblPeriodEnd.TabIndex = 13
        Me.lblPeriodEnd.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblPeriodStart
        '
        Me.lblPeriodStart.Location = New System.Drawing.Point(352, 52)
        Me.lblPeriodStart.Name = "lblPeriodStart"
        Me.lblPeriodStart.Size = New System.Drawing.Size(88, 23)
        Me.lblPeriodStart.TabIndex = 10
        Me.lblPeriodStart.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(448, 52)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(24, 23)
        Me.Label3.TabIndex = 11
        Me.Label3.Text = "To:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(448, 20)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(24, 23)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "To:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(256, 52)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(40, 23)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "From:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(256, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(40, 23)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "From:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmbPeriodEnd
        '
        Me.cmbPeriodEnd.DisplayMember = ""
        Me.cmbPeriodEnd.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.OfficeXP
        Me.cmbPeriodEnd.Location = New System.Drawing.Point(480, 52)
        Me.cmbPeriodEnd.Name = "cmbPeriodEnd"
        Me.cmbPeriodEnd.Size = New System.Drawing.Size(48, 21)
        Me.cmbPeriodEnd.TabIndex = 12
        Me.cmbPeriodEnd.ValueMember = ""
        '
        'cmbPeriodStart
        '
        Me.cmbPeriodStart.DisplayMember = ""
        Me.cmbPeriodStart.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.OfficeXP
        Me.cmbPeriodStart.Location = New System.Drawing.Point(296, 52)
        Me.cmbPeriodStart.Name = "cmbPeriodStart"
        Me.cmbPeriodStart.Size = New System.Drawing.Size(48, 21)
        Me.cmbPeriodStart.TabIndex = 9
        Me.cmbPeriodStart.ValueMember = ""
        '
        'dateEnd
        '
        Me.dateEnd.BorderStyle = Infragistics.Win.UIElementBorderStyle.Etched
        Me.dateEnd.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Office2007RibbonButton
        dateButton1.Caption = "Today"
        Me.dateEnd.DateButtons.Add(dateButton1)
        Me.dateEnd.Location = New System.Drawing.Point(480, 20)
        Me.dateEnd.Name = "dateEnd"
        Me.dateEnd.NonAutoSizeHeight = 23
        Me.dateEnd.NullDateLabel = "  /  /"
        Me.dateEnd.Size = New System.Drawing.Size(144, 21)
        Me.dateEnd.TabIndex = 6
        '
        'dateStart
        '
        Me.dateStart.BorderStyle = Infragistics.Win.UIElementBorderStyle.Etched
        Me.dateStart.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Office2007RibbonButton
        dateButton2.Caption = "Today"
        Me.dateStart.DateButtons.Add(dateButton2)
        Me.dateStart.Location = New System.Drawing.Point(296, 20)
        Me.dateStart.Name = "dateStart"
        Me.dateStart.NonAutoSizeHeight = 23
        Me.dateStart.NullDateLabel = "  /  /"
        Me.dateStart.Size = New System.Drawing.Size(144, 21)
        Me.dateStart.TabIndex = 4
        '
        'rbPeriodRange
        '
        Me.rbPeriodRange.Location = New System.Drawing.Point(152, 52)
        Me.rbPeriodRange.Name = "rbPeriodRange"
        Me.rbPeriodRange.TabIndex = 7
        Me.rbPeriodRange.Text = "Period Range"
        '
        'rbDateRange
        '
        Me.rbDateRange.Location = New System.Drawing.Point(152, 20)
        Me.rbDateRange.Name = "rbDateRange"
        Me.rbDateRange.TabIndex = 2
        Me.rbDateRange.Text = "Date Range"
        '
        'rbAll
        '
        Me.rbAll.Checked = True
        Me.rbAll.Location = New System.Drawing.Point(16, 52)
        Me.rbAll.Name = "rbAll"
        Me.rbAll.Size = New System.Drawing.Size(128, 24)
        Me.rbAll.TabIndex = 1
        Me.rbAll.TabStop = True
        Me.rbAll.Text = "All"
        '
        'rbCurrent
        '
        Me.rbCurrent.Location = New System.Drawing.Point(16, 20)
        Me.rbCurrent.Name = "rbCurrent"
        Me.rbCurrent.Size = New System.Drawing.Size(128, 24)
        Me.rbCurrent.TabIndex = 0
        Me.rbCurrent.Text = "Current Period"
        '
        'DateSelector
        '
        Me.Controls.Add(Me.grpDateSelector)
        Me.DockPadding.Bottom = 7
        Me.DockPadding.Top = 7
        Me.Name = "DateSelector"
        Me.Size = New System.Drawing.Size(632, 136)
        Me.grpDateSelector.ResumeLayout(False)
        CType(Me.cmbPeriodEnd, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbPeriodStart, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dateEnd, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dateStart, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents grpDateSelector As System.Windows.Forms.GroupBox
    Public WithEvents cmbPeriodEnd As Infragistics.Win.UltraWinGrid.UltraCombo
    Public WithEvents cmbPeriodStart As Infragistics.Win.UltraWinGrid.UltraCombo
    Public WithEvents dateEnd As Infragistics.Win.UltraWinSchedule.UltraCalendarCombo
    Public WithEvents dateStart As Infragistics.Win.UltraWinSchedule.UltraCalendarCombo
    Public WithEvents rbPeriodRange As System.Windows.Forms.RadioButton
    Public WithEvents rbDateRange As System.Windows.Forms.RadioButton
    Public WithEvents rbAll As System.Windows.Forms.RadioButton
    Public WithEvents rbCurrent As System.Windows.Forms.RadioButton
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents lblPeriodStart As System.Windows.Forms.Label
    Public WithEvents lblPeriodEnd As System.Windows.Forms.Label
    Public WithEvents chkHidePaid As System.Windows.Forms.CheckBox
    Public WithEvents chkShowBalanceBroughtForward As System.Windows.Forms.CheckBox
End Class
