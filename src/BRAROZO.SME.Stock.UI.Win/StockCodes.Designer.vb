Partial Class StockCodes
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

    Public WithEvents Panel2 As System.Windows.Forms.Panel
    Public WithEvents tabCodeTables As Infragistics.Win.UltraWinTabControl.UltraTabControl
    Public WithEvents UltraTabSharedControlsPage1 As Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
    Public WithEvents tabCats As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Public WithEvents tabBins As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Public WithEvents tabUnits As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Public WithEvents grdCategory As Infragistics.Win.UltraWinGrid.UltraGrid
    Public WithEvents grdBin As Infragistics.Win.UltraWinGrid.UltraGrid
    Public WithEvents grdUnit As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim ultraTab1 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim ultraTab2 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim ultraTab3 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Me.tabCats = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.grdCategory = New Infragistics.Win.UltraWinGrid.UltraGrid
        Me.tabBins = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.grdBin = New Infragistics.Win.UltraWinGrid.UltraGrid
        Me.tabUnits = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.grdUnit = New Infragistics.Win.UltraWinGrid.UltraGrid
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.tabCodeTables = New Infragistics.Win.UltraWinTabControl.UltraTabControl
        Me.UltraTabSharedControlsPage1 = New Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.tabCats.SuspendLayout()
        CType(Me.grdCategory, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabBins.SuspendLayout()
        CType(Me.grdBin, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabUnits.SuspendLayout()
        CType(Me.grdUnit, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        CType(Me.tabCodeTables, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabCodeTables.SuspendLayout()
        Me.SuspendLayout()
        '
        'tabCats
        '
        Me.tabCats.Controls.Add(Me.grdCategory)
        Me.tabCats.DockPadding.All = 5
        Me.tabCats.Location = New System.Drawing.Point(-10000, -10000)
        Me.tabCats.Name = "tabCats"
        Me.tabCats.Size = New System.Drawing.Size(376, 394)
        '
        'grdCategory
        '
        Me.grdCategory.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HelpProvider1.SetHelpKeyword(Me.grdCategory, "stock_code_tables_categories.htm")
        Me.HelpProvider1.SetHelpNavigator(Me.grdCategory, System.Windows.Forms.HelpNavigator.Topic)
        Me.grdCategory.Location = New System.Drawing.Point(5, 5)
        Me.grdCategory.Name = "grdCategory"
        Me.HelpProvider1.SetShowHelp(Me.grdCategory, True)
        Me.grdCategory.Size = New System.Drawing.Size(366, 384)
        Me.grdCategory.TabIndex = 32
        '
        'tabBins
        '
        Me.tabBins.Controls.Add(Me.grdBin)
        Me.tabBins.DockPadding.All = 5
        Me.tabBins.Location = New System.Drawing.Point(-10000, -10000)
        Me.tabBins.Name = "tabBins"
        Me.tabBins.Size = New System.Drawing.Size(376, 394)
        '
        'grdBin
        '
        Me.grdBin.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdBin.Location = New System.Drawing.Point(5, 5)
        Me.grdBin.Name = "grdBin"
        Me.grdBin.Size = New System.Drawing.Size(366, 384)
        Me.grdBin.TabIndex = 1
        '
        'tabUnits
        '
        Me.tabUnits.Controls.Add(Me.grdUnit)
        Me.tabUnits.DockPadding.All = 5
        Me.tabUnits.Location = New System.Drawing.Point(1, 23)
        Me.tabUnits.Name = "tabUnits"
        Me.tabUnits.Size = New System.Drawing.Size(376, 394)
        '
        'grdUnit
        '
        Me.grdUnit.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HelpProvider1.SetHelpKeyword(Me.grdUnit, "stock_code_tables_units.htm")
        Me.HelpProvider1.SetHelpNavigator(Me.grdUnit, System.Windows.Forms.HelpNavigator.Topic)
        Me.grdUnit.Location = New System.Drawing.Point(5, 5)
        Me.grdUnit.Name = "grdUnit"
        Me.HelpProvider1.SetShowHelp(Me.grdUnit, True)
        Me.grdUnit.Size = New System.Drawing.Size(366, 384)
        Me.grdUnit.TabIndex = 1
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.tabCodeTables)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(10, 10)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(380, 420)
        Me.Panel2.TabIndex = 32
        '
        'tabCodeTables
        '
        Me.tabCodeTables.Controls.Add(Me.UltraTabSharedControlsPage1)
        Me.tabCodeTables.Controls.Add(Me.tabCats)
        Me.tabCodeTables.Controls.Add(Me.tabBins)
        Me.tabCodeTables.Controls.Add(Me.tabUnits)
        Me.tabCodeTables.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HelpProvider1.SetHelpKeyword(Me.tabCodeTables, "stock_code_tables_bins.htm")
        Me.HelpProvider1.SetHelpNavigator(Me.tabCodeTables, System.Windows.Forms.HelpNavigator.Topic)
        Me.tabCodeTables.Location = New System.Drawing.Point(0, 0)
        Me.tabCodeTables.Name = "tabCodeTables"
        Me.tabCodeTables.SharedControlsPage = Me.UltraTabSharedControlsPage1
        Me.HelpProvider1.SetShowHelp(Me.tabCodeTables, True)
        Me.tabCodeTables.Size = New System.Drawing.Size(380, 420)
        Me.tabCodeTables.TabIndex = 0
        ultraTab1.TabPage = Me.tabCats
        ultraTab1.Text = "Categories"
        ultraTab2.TabPage = Me.tabBins
        ultraTab2.Text = "Bins"
        ultraTab3.TabPage = Me.tabUnits
        ultraTab3.Text = "Units"
        Me.tabCodeTables.Tabs.AddRange(New Infragistics.Win.UltraWinTabControl.UltraTab() {ultraTab1, ultraTab2, ultraTab3})
        '
        'UltraTabSharedControlsPage1
        '
        Me.UltraTabSharedControlsPage1.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabSharedControlsPage1.Name = "UltraTabSharedControlsPage1"
        Me.UltraTabSharedControlsPage1.Size = New System.Drawing.Size(376, 394)
        '
        'StockCodes
        '
        Me.Controls.Add(Me.Panel2)
        Me.DockPadding.All = 10
        Me.Name = "StockCodes"
        Me.Size = New System.Drawing.Size(400, 440)
        Me.tabCats.ResumeLayout(False)
        CType(Me.grdCategory, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabBins.ResumeLayout(False)
        CType(Me.grdBin, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabUnits.ResumeLayout(False)
        CType(Me.grdUnit, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        CType(Me.tabCodeTables, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabCodeTables.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub


End Class
