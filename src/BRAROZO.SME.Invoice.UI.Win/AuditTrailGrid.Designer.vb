Imports Infragistics.Win.UltraWinGrid.ExcelExport
Imports Infragistics.Win.UltraWinToolbars
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Financials.Win.Events

Partial Public Class AuditTrailGrid
	Inherits System.Windows.Forms.UserControl

#Region " Windows Form Designer generated code "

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

	Friend WithEvents ExcelExport As UltraGridExcelExporter
	Friend WithEvents HelpProvider1 As HelpProvider
	Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
	Friend WithEvents cmdUpdate As System.Windows.Forms.Button
	Friend WithEvents rbDateRange As System.Windows.Forms.RadioButton
	Friend WithEvents rbAll As System.Windows.Forms.RadioButton
	Friend WithEvents lblDateFrom As System.Windows.Forms.Label
	Friend WithEvents lblDateTo As System.Windows.Forms.Label
	Friend WithEvents dateTo As Infragistics.Win.UltraWinSchedule.UltraCalendarCombo
	Friend WithEvents dateFrom As Infragistics.Win.UltraWinSchedule.UltraCalendarCombo
	Friend WithEvents grdAuditTrail As Infragistics.Win.UltraWinGrid.UltraGrid
	Friend WithEvents Panel1 As System.Windows.Forms.Panel
	Friend WithEvents Panel2 As System.Windows.Forms.Panel
	Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
	Friend WithEvents lblNetTotal As System.Windows.Forms.Label
	Friend WithEvents txtNetTotal As System.Windows.Forms.TextBox
	Friend WithEvents lblVATTotal As System.Windows.Forms.Label
	Friend WithEvents txtVATTotal As System.Windows.Forms.TextBox
	Friend WithEvents txtTotal As System.Windows.Forms.TextBox
	Friend WithEvents lblTotal As System.Windows.Forms.Label
	Friend WithEvents txtDiscountTotal As System.Windows.Forms.TextBox
	Friend WithEvents lblDiscountTotal As System.Windows.Forms.Label

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer. 
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim DateButton1 As Infragistics.Win.UltraWinSchedule.CalendarCombo.DateButton = New Infragistics.Win.UltraWinSchedule.CalendarCombo.DateButton
		Dim DateButton2 As Infragistics.Win.UltraWinSchedule.CalendarCombo.DateButton = New Infragistics.Win.UltraWinSchedule.CalendarCombo.DateButton
		Me.ExcelExport = New Infragistics.Win.UltraWinGrid.ExcelExport.UltraGridExcelExporter
		Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
		Me.GroupBox1 = New System.Windows.Forms.GroupBox
		Me.cmdUpdate = New System.Windows.Forms.Button
		Me.dateFrom = New Infragistics.Win.UltraWinSchedule.UltraCalendarCombo
		Me.dateTo = New Infragistics.Win.UltraWinSchedule.UltraCalendarCombo
		Me.lblDateTo = New System.Windows.Forms.Label
		Me.lblDateFrom = New System.Windows.Forms.Label
		Me.rbDateRange = New System.Windows.Forms.RadioButton
		Me.rbAll = New System.Windows.Forms.RadioButton
		Me.grdAuditTrail = New Infragistics.Win.UltraWinGrid.UltraGrid
		Me.Panel1 = New System.Windows.Forms.Panel
		Me.Panel2 = New System.Windows.Forms.Panel
		Me.GroupBox2 = New System.Windows.Forms.GroupBox
		Me.lblNetTotal = New System.Windows.Forms.Label
		Me.txtNetTotal = New System.Windows.Forms.TextBox
		Me.lblVATTotal = New System.Windows.Forms.Label
		Me.txtVATTotal = New System.Windows.Forms.TextBox
		Me.txtTotal = New System.Windows.Forms.TextBox
		Me.lblTotal = New System.Windows.Forms.Label
		Me.txtDiscountTotal = New System.Windows.Forms.TextBox
		Me.lblDiscountTotal = New System.Windows.Forms.Label
		Me.GroupBox1.SuspendLayout()
		CType(Me.dateFrom, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.dateTo, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.grdAuditTrail, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.Panel1.SuspendLayout()
		Me.Panel2.SuspendLayout()
		Me.GroupBox2.SuspendLayout()
		Me.SuspendLayout()
		'
		'ExcelExport
		'
		Me.ExcelExport.FileLimitBehaviour = Infragistics.Win.UltraWinGrid.ExcelExport.FileLimitBehaviour.ThrowException
		'
		'GroupBox1
		'
		Me.GroupBox1.Controls.Add(Me.cmdUpdate)
		Me.GroupBox1.Controls.Add(Me.dateFrom)
		Me.GroupBox1.Controls.Add(Me.dateTo)
		Me.GroupBox1.Controls.Add(Me.lblDateTo)
		Me.GroupBox1.Controls.Add(Me.lblDateFrom)
		Me.GroupBox1.Controls.Add(Me.rbDateRange)
		Me.GroupBox1.Controls.Add(Me.rbAll)
		Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.GroupBox1.Location = New System.Drawing.Point(8, 24)
		Me.GroupBox1.Name = "GroupBox1"
		Me.GroupBox1.Size = New System.Drawing.Size(656, 48)
		Me.GroupBox1.TabIndex = 3
		Me.GroupBox1.TabStop = False
		Me.GroupBox1.Text = "Select"
		'
		'cmdUpdate
		'
		Me.cmdUpdate.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.cmdUpdate.Location = New System.Drawing.Point(560, 16)
		Me.cmdUpdate.Name = "cmdUpdate"
		Me.cmdUpdate.Size = New System.Drawing.Size(72, 24)
		Me.cmdUpdate.TabIndex = 6
		Me.cmdUpdate.Text = "Refresh"
		'
		'dateFrom
		'
		DateButton1.Caption = "Today"
		Me.dateFrom.DateButtons.Add(DateButton1)
		Me.dateFrom.Location = New System.Drawing.Point(264, 16)
		Me.dateFrom.Name = "dateFrom"
		Me.dateFrom.NonAutoSizeHeight = 23
		Me.dateFrom.Size = New System.Drawing.Size(104, 21)
		Me.dateFrom.TabIndex = 0
		'
		'dateTo
		'
		DateButton2.Caption = "Today"
		Me.dateTo.DateButtons.Add(DateButton2)
		Me.dateTo.Location = New System.Drawing.Point(432, 16)
		Me.dateTo.Name = "dateTo"
		Me.dateTo.NonAutoSizeHeight = 23
		Me.dateTo.Size = New System.Drawing.Size(104, 21)
		Me.dateTo.TabIndex = 1
		'
		'lblDateTo
		'
		Me.lblDateTo.Location = New System.Drawing.Point(392, 20)
		Me.lblDateTo.Name = "lblDateTo"
		Me.lblDateTo.Size = New System.Drawing.Size(32, 16)
		Me.lblDateTo.TabIndex = 2
		Me.lblDateTo.Text = "To:"
		'
		'lblDateFrom
		'
		Me.lblDateFrom.Location = New System.Drawing.Point(208, 20)
		Me.lblDateFrom.Name = "lblDateFrom"
		Me.lblDateFrom.Size = New System.Drawing.Size(40, 16)
		Me.lblDateFrom.TabIndex = 3
		Me.lblDateFrom.Text = "From:"
		'
		'rbDateRange
		'
		Me.rbDateRange.Location = New System.Drawing.Point(104, 16)
		Me.rbDateRange.Name = "rbDateRange"
		Me.rbDateRange.Size = New System.Drawing.Size(88, 24)
		Me.rbDateRange.TabIndex = 5
		Me.rbDateRange.Text = "Date Range"
		'
		'rbAll
		'
		Me.rbAll.Checked = True
		Me.rbAll.Location = New System.Drawing.Point(24, 16)
		Me.rbAll.Name = "rbAll"
		Me.rbAll.Size = New System.Drawing.Size(72, 24)
		Me.rbAll.TabIndex = 4
		Me.rbAll.TabStop = True
		Me.rbAll.Text = "All"
		'
		'grdAuditTrail
		'
		Me.grdAuditTrail.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
					Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
		Me.grdAuditTrail.Location = New System.Drawing.Point(0, 0)
		Me.grdAuditTrail.Name = "grdAuditTrail"
		Me.grdAuditTrail.Size = New System.Drawing.Size(766, 380)
		Me.grdAuditTrail.TabIndex = 2
		'
		'Panel1
		'
		Me.Panel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
					Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
		Me.Panel1.Controls.Add(Me.grdAuditTrail)
		Me.Panel1.Location = New System.Drawing.Point(16, 120)
		Me.Panel1.Name = "Panel1"
		Me.Panel1.Size = New System.Drawing.Size(766, 380)
		Me.Panel1.TabIndex = 10
		'
		'Panel2
		'
		Me.Panel2.Controls.Add(Me.GroupBox1)
		Me.Panel2.Location = New System.Drawing.Point(16, 8)
		Me.Panel2.Name = "Panel2"
		Me.Panel2.Size = New System.Drawing.Size(680, 100)
		Me.Panel2.TabIndex = 1
		'
		'GroupBox2
		'
		Me.GroupBox2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.GroupBox2.Controls.Add(Me.lblNetTotal)
		Me.GroupBox2.Controls.Add(Me.txtNetTotal)
		Me.GroupBox2.Controls.Add(Me.lblVATTotal)
		Me.GroupBox2.Controls.Add(Me.txtVATTotal)
		Me.GroupBox2.Controls.Add(Me.txtTotal)
		Me.GroupBox2.Controls.Add(Me.lblTotal)
		Me.GroupBox2.Controls.Add(Me.txtDiscountTotal)
		Me.GroupBox2.Controls.Add(Me.lblDiscountTotal)
		Me.GroupBox2.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.GroupBox2.Location = New System.Drawing.Point(268, 538)
		Me.GroupBox2.Name = "GroupBox2"
		Me.GroupBox2.Size = New System.Drawing.Size(504, 46)
		Me.GroupBox2.TabIndex = 11
		Me.GroupBox2.TabStop = False
		Me.GroupBox2.Text = "Sums"
		'
		'lblNetTotal
		'
		Me.lblNetTotal.Location = New System.Drawing.Point(10, 20)
		Me.lblNetTotal.Name = "lblNetTotal"
		Me.lblNetTotal.Size = New System.Drawing.Size(56, 16)
		Me.lblNetTotal.TabIndex = 13
		Me.lblNetTotal.Text = "Net Total"
		'
		'txtNetTotal
		'
		Me.txtNetTotal.Enabled = False
		Me.txtNetTotal.Location = New System.Drawing.Point(66, 16)
		Me.txtNetTotal.Name = "txtNetTotal"
		Me.txtNetTotal.Size = New System.Drawing.Size(64, 20)
		Me.txtNetTotal.TabIndex = 14
		Me.txtNetTotal.Text = "0.00"
		'
		'lblVATTotal
		'
		Me.lblVATTotal.Location = New System.Drawing.Point(136, 20)
		Me.lblVATTotal.Name = "lblVATTotal"
		Me.lblVATTotal.Size = New System.Drawing.Size(58, 16)
		Me.lblVATTotal.TabIndex = 13
		Me.lblVATTotal.Text = "VAT Total"
		'
		'txtVATTotal
		'
		Me.txtVATTotal.Enabled = False
		Me.txtVATTotal.Location = New System.Drawing.Point(194, 18)
		Me.txtVATTotal.Name = "txtVATTotal"
		Me.txtVATTotal.Size = New System.Drawing.Size(60, 20)
		Me.txtVATTotal.TabIndex = 14
		Me.txtVATTotal.Text = "0.00"
		'
		'txtTotal
		'
		Me.txtTotal.Enabled = False
		Me.txtTotal.Location = New System.Drawing.Point(294, 16)
		Me.txtTotal.Name = "txtTotal"
		Me.txtTotal.Size = New System.Drawing.Size(60, 20)
		Me.txtTotal.TabIndex = 14
		Me.txtTotal.Text = "0.00"
		'
		'lblTotal
		'
		Me.lblTotal.Location = New System.Drawing.Point(258, 20)
		Me.lblTotal.Name = "lblTotal"
		Me.lblTotal.Size = New System.Drawing.Size(52, 16)
		Me.lblTotal.TabIndex = 13
		Me.lblTotal.Text = "Total"
		'
		'txtDiscountTotal
		'
		Me.txtDiscountTotal.Enabled = False
		Me.txtDiscountTotal.Location = New System.Drawing.Point(438, 16)
		Me.txtDiscountTotal.Name = "txtDiscountTotal"
		Me.txtDiscountTotal.Size = New System.Drawing.Size(60, 20)
		Me.txtDiscountTotal.TabIndex = 14
		Me.txtDiscountTotal.Text = "0.00"
		'
		'lblDiscountTotal
		'
		Me.lblDiscountTotal.Location = New System.Drawing.Point(360, 18)
		Me.lblDiscountTotal.Name = "lblDiscountTotal"
		Me.lblDiscountTotal.Size = New System.Drawing.Size(80, 16)
		Me.lblDiscountTotal.TabIndex = 13
		Me.lblDiscountTotal.Text = "Discount Total"
		'
		'AuditTrailGrid
		'
		Me.Controls.Add(Me.GroupBox2)
		Me.Controls.Add(Me.Panel2)
		Me.Controls.Add(Me.Panel1)
		Me.Name = "AuditTrailGrid"
		Me.Size = New System.Drawing.Size(806, 588)
		Me.GroupBox1.ResumeLayout(False)
		CType(Me.dateFrom, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.dateTo, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.grdAuditTrail, System.ComponentModel.ISupportInitialize).EndInit()
		Me.Panel1.ResumeLayout(False)
		Me.Panel2.ResumeLayout(False)
		Me.GroupBox2.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub

#End Region


End Class
