Partial Class InvoiceList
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    Friend WithEvents grdInvoiceList As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents ExcelExport As Infragistics.Win.UltraWinGrid.ExcelExport.UltraGridExcelExporter
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents dateRangeChoices As BRAROZO.SME.Reports.UI.Win.DateSelector
    Friend WithEvents cmdRefresh As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Me.grdInvoiceList = New Infragistics.Win.UltraWinGrid.UltraGrid
        Me.ExcelExport = New Infragistics.Win.UltraWinGrid.ExcelExport.UltraGridExcelExporter
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.dateRangeChoices = New BRAROZO.SME.Reports.UI.Win.DateSelector
        Me.cmdRefresh = New System.Windows.Forms.Button
        CType(Me.grdInvoiceList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grdInvoiceList
        '
        Me.grdInvoiceList.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance1.BackColor = System.Drawing.SystemColors.Window
        Me.grdInvoiceList.DisplayLayout.Appearance = Appearance1
        Me.grdInvoiceList.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.None
        Me.grdInvoiceList.Location = New System.Drawing.Point(8, 144)
        Me.grdInvoiceList.Name = "grdInvoiceList"
        Me.grdInvoiceList.Size = New System.Drawing.Size(688, 336)
        Me.grdInvoiceList.TabIndex = 0
        '
        'ExcelExport
        '
        Me.ExcelExport.FileLimitBehaviour = Infragistics.Win.UltraWinGrid.ExcelExport.FileLimitBehaviour.ThrowException
        '
        'dateRangeChoices
        '
        Me.dateRangeChoices.Dock = System.Windows.Forms.DockStyle.Top
        Me.dateRangeChoices.DockPadding.Bottom = 7
        Me.dateRangeChoices.DockPadding.Top = 7
        Me.dateRangeChoices.EndingDate = New Date(CType(0, Long))
        Me.dateRangeChoices.EndingPeriod = 0
        Me.dateRangeChoices.HideTransactions = False
        Me.dateRangeChoices.Location = New System.Drawing.Point(8, 16)
        Me.dateRangeChoices.Name = "dateRangeChoices"
        Me.dateRangeChoices.reportTypeNumber = BRAROZO.SME.Reports.UI.Win.DateSelector.OPT_BUTTONS.BUTTON_CURRENT_PERIOD
        Me.dateRangeChoices.setAppEngine = Nothing
        Me.dateRangeChoices.Size = New System.Drawing.Size(688, 96)
        Me.dateRangeChoices.StartingDate = New Date(CType(0, Long))
        Me.dateRangeChoices.StartingPeriod = 1
        Me.dateRangeChoices.TabIndex = 1
        Me.dateRangeChoices.VATPeriods = False
        '
        'cmdRefresh
        '
        Me.cmdRefresh.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdRefresh.Location = New System.Drawing.Point(620, 112)
        Me.cmdRefresh.Name = "cmdRefresh"
        Me.cmdRefresh.TabIndex = 2
        Me.cmdRefresh.Text = "Refresh"
        '
        'InvoiceList
        '
        Me.Controls.Add(Me.cmdRefresh)
        Me.Controls.Add(Me.dateRangeChoices)
        Me.Controls.Add(Me.grdInvoiceList)
        Me.DockPadding.Bottom = 16
        Me.DockPadding.Left = 8
        Me.DockPadding.Right = 8
        Me.DockPadding.Top = 16
        Me.Name = "InvoiceList"
        Me.Size = New System.Drawing.Size(704, 488)
        CType(Me.grdInvoiceList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
