Option Strict Off
Option Explicit On

Partial Class nominalLedger
    Inherits System.Windows.Forms.UserControl
#Region "Windows Form Designer generated code "

    Friend WithEvents pnlAccount As System.Windows.Forms.Panel
    Friend WithEvents chkSelectAll As System.Windows.Forms.CheckBox
    Friend WithEvents grpSelectAccs As System.Windows.Forms.GroupBox
    Friend WithEvents rbNonZero As System.Windows.Forms.RadioButton
    Friend WithEvents rbAll As System.Windows.Forms.RadioButton
    Public WithEvents grdNominal As Infragistics.Win.UltraWinGrid.UltraGrid
    Public WithEvents rbActive As System.Windows.Forms.RadioButton
    Public WithEvents pnlSelect As System.Windows.Forms.Panel
    Public WithEvents rbPrintSelected As System.Windows.Forms.RadioButton
    Public WithEvents nominalToolbarManager As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager
    Public WithEvents rbPrintAll As System.Windows.Forms.RadioButton
    Public WithEvents _StockListView_Toolbars_Dock_Area_Top As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Public WithEvents _StockListView_Toolbars_Dock_Area_Bottom As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Public WithEvents _StockListView_Toolbars_Dock_Area_Left As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Public WithEvents _StockListView_Toolbars_Dock_Area_Right As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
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
        Me.components = New System.ComponentModel.Container
        Me.pnlAccount = New System.Windows.Forms.Panel
        Me.grpSelectAccs = New System.Windows.Forms.GroupBox
        Me.rbNonZero = New System.Windows.Forms.RadioButton
        Me.rbActive = New System.Windows.Forms.RadioButton
        Me.rbAll = New System.Windows.Forms.RadioButton
        Me.grdNominal = New Infragistics.Win.UltraWinGrid.UltraGrid
        Me.pnlSelect = New System.Windows.Forms.Panel
        Me.rbPrintSelected = New System.Windows.Forms.RadioButton
        Me.rbPrintAll = New System.Windows.Forms.RadioButton
        Me.chkSelectAll = New System.Windows.Forms.CheckBox
        Me.nominalToolbarManager = New Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(Me.components)
        Me._StockListView_Toolbars_Dock_Area_Top = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me._StockListView_Toolbars_Dock_Area_Bottom = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me._StockListView_Toolbars_Dock_Area_Left = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me._StockListView_Toolbars_Dock_Area_Right = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.pnlAccount.SuspendLayout()
        Me.grpSelectAccs.SuspendLayout()
        CType(Me.grdNominal, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlSelect.SuspendLayout()
        CType(Me.nominalToolbarManager, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlAccount
        '
        Me.pnlAccount.Controls.Add(Me.grpSelectAccs)
        Me.pnlAccount.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlAccount.DockPadding.All = 5
        Me.pnlAccount.Location = New System.Drawing.Point(8, 384)
        Me.pnlAccount.Name = "pnlAccount"
        Me.pnlAccount.Size = New System.Drawing.Size(576, 56)
        Me.pnlAccount.TabIndex = 0
        '
        'grpSelectAccs
        '
        Me.grpSelectAccs.Controls.Add(Me.rbNonZero)
        Me.grpSelectAccs.Controls.Add(Me.rbActive)
        Me.grpSelectAccs.Controls.Add(Me.rbAll)
        Me.grpSelectAccs.Dock = System.Windows.Forms.DockStyle.Top
        Me.grpSelectAccs.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpSelectAccs.Location = New System.Drawing.Point(5, 5)
        Me.grpSelectAccs.Name = "grpSelectAccs"
        Me.grpSelectAccs.Size = New System.Drawing.Size(566, 48)
        Me.grpSelectAccs.TabIndex = 3
        Me.grpSelectAccs.TabStop = False
        Me.grpSelectAccs.Text = "Select"
        '
        'rbNonZero
        '
        Me.rbNonZero.Location = New System.Drawing.Point(360, 16)
        Me.rbNonZero.Name = "rbNonZero"
        Me.rbNonZero.Size = New System.Drawing.Size(192, 24)
        Me.rbNonZero.TabIndex = 5
        Me.rbNonZero.Text = "Accounts with Non-Zero Balance"
        '
        'rbActive
        '
        Me.rbActive.Location = New System.Drawing.Point(168, 16)
        Me.rbActive.Name = "rbActive"
        Me.rbActive.Size = New System.Drawing.Size(184, 24)
        Me.rbActive.TabIndex = 4
        Me.rbActive.Text = "All Active Accounts"
        '
        'rbAll
        '
        Me.rbAll.Location = New System.Drawing.Point(16, 16)
        Me.rbAll.Name = "rbAll"
        Me.rbAll.Size = New System.Drawing.Size(112, 24)
        Me.rbAll.TabIndex = 3
        Me.rbAll.Text = "All Accounts"
        '
        'grdNominal
        '
        Me.grdNominal.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grdNominal.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.None
        Me.grdNominal.Location = New System.Drawing.Point(8, 32)
        Me.grdNominal.Name = "grdNominal"
        Me.grdNominal.Size = New System.Drawing.Size(576, 314)
        Me.grdNominal.TabIndex = 1
        '
        'pnlSelect
        '
        Me.pnlSelect.Controls.Add(Me.rbPrintSelected)
        Me.pnlSelect.Controls.Add(Me.rbPrintAll)
        Me.pnlSelect.Controls.Add(Me.chkSelectAll)
        Me.pnlSelect.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlSelect.Location = New System.Drawing.Point(8, 352)
        Me.pnlSelect.Name = "pnlSelect"
        Me.pnlSelect.Size = New System.Drawing.Size(576, 32)
        Me.pnlSelect.TabIndex = 6
        '
        'rbPrintSelected
        '
        Me.rbPrintSelected.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rbPrintSelected.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbPrintSelected.Location = New System.Drawing.Point(464, 4)
        Me.rbPrintSelected.Name = "rbPrintSelected"
        Me.rbPrintSelected.TabIndex = 5
        Me.rbPrintSelected.Text = "Print Selected"
        '
        'rbPrintAll
        '
        Me.rbPrintAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rbPrintAll.Checked = True
        Me.rbPrintAll.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbPrintAll.Location = New System.Drawing.Point(344, 4)
        Me.rbPrintAll.Name = "rbPrintAll"
        Me.rbPrintAll.TabIndex = 4
        Me.rbPrintAll.TabStop = True
        Me.rbPrintAll.Text = "Print All"
        '
        'chkSelectAll
        '
        Me.chkSelectAll.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkSelectAll.Location = New System.Drawing.Point(16, 4)
        Me.chkSelectAll.Name = "chkSelectAll"
        Me.chkSelectAll.TabIndex = 3
        Me.chkSelectAll.Text = "Select All"
        '
        'nominalToolbarManager
        '
        Me.nominalToolbarManager.DockWithinContainer = Me
        Me.nominalToolbarManager.Visible = False
        '
        '_StockListView_Toolbars_Dock_Area_Top
        '
        Me._StockListView_Toolbars_Dock_Area_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._StockListView_Toolbars_Dock_Area_Top.BackColor = System.Drawing.SystemColors.Control
        Me._StockListView_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top
        Me._StockListView_Toolbars_Dock_Area_Top.ForeColor = System.Drawing.SystemColors.ControlText
        Me._StockListView_Toolbars_Dock_Area_Top.Location = New System.Drawing.Point(8, 16)
        Me._StockListView_Toolbars_Dock_Area_Top.Name = "_StockListView_Toolbars_Dock_Area_Top"
        Me._StockListView_Toolbars_Dock_Area_Top.Size = New System.Drawing.Size(576, 0)
        Me._StockListView_Toolbars_Dock_Area_Top.ToolbarsManager = Me.nominalToolbarManager
        '
        '_StockListView_Toolbars_Dock_Area_Bottom
        '
        Me._StockListView_Toolbars_Dock_Area_Bottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._StockListView_Toolbars_Dock_Area_Bottom.BackColor = System.Drawing.SystemColors.Control
        Me._StockListView_Toolbars_Dock_Area_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom
        Me._StockListView_Toolbars_Dock_Area_Bottom.ForeColor = System.Drawing.SystemColors.ControlText
        Me._StockListView_Toolbars_Dock_Area_Bottom.Location = New System.Drawing.Point(8, 440)
        Me._StockListView_Toolbars_Dock_Area_Bottom.Name = "_StockListView_Toolbars_Dock_Area_Bottom"
        Me._StockListView_Toolbars_Dock_Area_Bottom.Size = New System.Drawing.Size(576, 0)
        Me._StockListView_Toolbars_Dock_Area_Bottom.ToolbarsManager = Me.nominalToolbarManager
        '
        '_StockListView_Toolbars_Dock_Area_Left
        '
        Me._StockListView_Toolbars_Dock_Area_Left.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._StockListView_Toolbars_Dock_Area_Left.BackColor = System.Drawing.SystemColors.Control
        Me._StockListView_Toolbars_Dock_Area_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left
        Me._StockListView_Toolbars_Dock_Area_Left.ForeColor = System.Drawing.SystemColors.ControlText
        Me._StockListView_Toolbars_Dock_Area_Left.Location = New System.Drawing.Point(8, 16)
        Me._StockListView_Toolbars_Dock_Area_Left.Name = "_StockListView_Toolbars_Dock_Area_Left"
        Me._StockListView_Toolbars_Dock_Area_Left.Size = New System.Drawing.Size(0, 424)
        Me._StockListView_Toolbars_Dock_Area_Left.ToolbarsManager = Me.nominalToolbarManager
        '
        '_StockListView_Toolbars_Dock_Area_Right
        '
        Me._StockListView_Toolbars_Dock_Area_Right.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._StockListView_Toolbars_Dock_Area_Right.BackColor = System.Drawing.SystemColors.Control
        Me._StockListView_Toolbars_Dock_Area_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right
        Me._StockListView_Toolbars_Dock_Area_Right.ForeColor = System.Drawing.SystemColors.ControlText
        Me._StockListView_Toolbars_Dock_Area_Right.Location = New System.Drawing.Point(584, 16)
        Me._StockListView_Toolbars_Dock_Area_Right.Name = "_StockListView_Toolbars_Dock_Area_Right"
        Me._StockListView_Toolbars_Dock_Area_Right.Size = New System.Drawing.Size(0, 424)
        Me._StockListView_Toolbars_Dock_Area_Right.ToolbarsManager = Me.nominalToolbarManager
        '
        'nominalLedger
        '
        Me.Controls.Add(Me.grdNominal)
        Me.Controls.Add(Me.pnlSelect)
        Me.Controls.Add(Me.pnlAccount)
        Me.Controls.Add(Me._StockListView_Toolbars_Dock_Area_Right)
        Me.Controls.Add(Me._StockListView_Toolbars_Dock_Area_Left)
        Me.Controls.Add(Me._StockListView_Toolbars_Dock_Area_Top)
        Me.Controls.Add(Me._StockListView_Toolbars_Dock_Area_Bottom)
        Me.DockPadding.Bottom = 16
        Me.DockPadding.Left = 8
        Me.DockPadding.Right = 8
        Me.DockPadding.Top = 16
        Me.Name = "nominalLedger"
        Me.Size = New System.Drawing.Size(592, 456)
        Me.pnlAccount.ResumeLayout(False)
        Me.grpSelectAccs.ResumeLayout(False)
        CType(Me.grdNominal, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlSelect.ResumeLayout(False)
        CType(Me.nominalToolbarManager, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
