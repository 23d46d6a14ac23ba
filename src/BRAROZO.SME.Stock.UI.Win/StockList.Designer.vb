Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinToolbars

Partial Class StockList
    Inherits System.Windows.Forms.UserControl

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

    Public WithEvents grdStockRecs As Infragistics.Win.UltraWinGrid.UltraGrid
    Public WithEvents stockToolbarManager As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager
    Public WithEvents _StockListView_Toolbars_Dock_Area_Top As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Public WithEvents _StockListView_Toolbars_Dock_Area_Bottom As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Public WithEvents _StockListView_Toolbars_Dock_Area_Left As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Public WithEvents _StockListView_Toolbars_Dock_Area_Right As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.grdStockRecs = New Infragistics.Win.UltraWinGrid.UltraGrid
        Me.stockToolbarManager = New Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(Me.components)
        Me._StockListView_Toolbars_Dock_Area_Top = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me._StockListView_Toolbars_Dock_Area_Bottom = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me._StockListView_Toolbars_Dock_Area_Left = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me._StockListView_Toolbars_Dock_Area_Right = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        CType(Me.grdStockRecs, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.stockToolbarManager, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grdStockRecs
        '
        Me.grdStockRecs.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.None
        Me.grdStockRecs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdStockRecs.Location = New System.Drawing.Point(8, 16)
        Me.grdStockRecs.Name = "grdStockRecs"
        Me.grdStockRecs.Size = New System.Drawing.Size(680, 488)
        Me.grdStockRecs.TabIndex = 2
        '
        'stockToolbarManager
        '
        Me.stockToolbarManager.DockWithinContainer = Me
        Me.stockToolbarManager.Visible = False
        '
        '_StockListView_Toolbars_Dock_Area_Top
        '
        Me._StockListView_Toolbars_Dock_Area_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._StockListView_Toolbars_Dock_Area_Top.BackColor = System.Drawing.SystemColors.Control
        Me._StockListView_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top
        Me._StockListView_Toolbars_Dock_Area_Top.ForeColor = System.Drawing.SystemColors.ControlText
        Me._StockListView_Toolbars_Dock_Area_Top.Location = New System.Drawing.Point(8, 16)
        Me._StockListView_Toolbars_Dock_Area_Top.Name = "_StockListView_Toolbars_Dock_Area_Top"
        Me._StockListView_Toolbars_Dock_Area_Top.Size = New System.Drawing.Size(680, 0)
        Me._StockListView_Toolbars_Dock_Area_Top.ToolbarsManager = Me.stockToolbarManager
        '
        '_StockListView_Toolbars_Dock_Area_Bottom
        '
        Me._StockListView_Toolbars_Dock_Area_Bottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._StockListView_Toolbars_Dock_Area_Bottom.BackColor = System.Drawing.SystemColors.Control
        Me._StockListView_Toolbars_Dock_Area_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom
        Me._StockListView_Toolbars_Dock_Area_Bottom.ForeColor = System.Drawing.SystemColors.ControlText
        Me._StockListView_Toolbars_Dock_Area_Bottom.Location = New System.Drawing.Point(8, 504)
        Me._StockListView_Toolbars_Dock_Area_Bottom.Name = "_StockListView_Toolbars_Dock_Area_Bottom"
        Me._StockListView_Toolbars_Dock_Area_Bottom.Size = New System.Drawing.Size(680, 0)
        Me._StockListView_Toolbars_Dock_Area_Bottom.ToolbarsManager = Me.stockToolbarManager
        '
        '_StockListView_Toolbars_Dock_Area_Left
        '
        Me._StockListView_Toolbars_Dock_Area_Left.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._StockListView_Toolbars_Dock_Area_Left.BackColor = System.Drawing.SystemColors.Control
        Me._StockListView_Toolbars_Dock_Area_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left
        Me._StockListView_Toolbars_Dock_Area_Left.ForeColor = System.Drawing.SystemColors.ControlText
        Me._StockListView_Toolbars_Dock_Area_Left.Location = New System.Drawing.Point(8, 16)
        Me._StockListView_Toolbars_Dock_Area_Left.Name = "_StockListView_Toolbars_Dock_Area_Left"
        Me._StockListView_Toolbars_Dock_Area_Left.Size = New System.Drawing.Size(0, 488)
        Me._StockListView_Toolbars_Dock_Area_Left.ToolbarsManager = Me.stockToolbarManager
        '
        '_StockListView_Toolbars_Dock_Area_Right
        '
        Me._StockListView_Toolbars_Dock_Area_Right.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._StockListView_Toolbars_Dock_Area_Right.BackColor = System.Drawing.SystemColors.Control
        Me._StockListView_Toolbars_Dock_Area_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right
        Me._StockListView_Toolbars_Dock_Area_Right.ForeColor = System.Drawing.SystemColors.ControlText
        Me._StockListView_Toolbars_Dock_Area_Right.Location = New System.Drawing.Point(688, 16)
        Me._StockListView_Toolbars_Dock_Area_Right.Name = "_StockListView_Toolbars_Dock_Area_Right"
        Me._StockListView_Toolbars_Dock_Area_Right.Size = New System.Drawing.Size(0, 488)
        Me._StockListView_Toolbars_Dock_Area_Right.ToolbarsManager = Me.stockToolbarManager
        '
        'StockList
        '
        Me.Controls.Add(Me.grdStockRecs)
        Me.Controls.Add(Me._StockListView_Toolbars_Dock_Area_Right)
        Me.Controls.Add(Me._StockListView_Toolbars_Dock_Area_Left)
        Me.Controls.Add(Me._StockListView_Toolbars_Dock_Area_Top)
        Me.Controls.Add(Me._StockListView_Toolbars_Dock_Area_Bottom)
        Me.DockPadding.Bottom = 16
        Me.DockPadding.Left = 8
        Me.DockPadding.Right = 8
        Me.DockPadding.Top = 16
        Me.Name = "StockList"
        Me.Size = New System.Drawing.Size(696, 520)
        CType(Me.grdStockRecs, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.stockToolbarManager, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
