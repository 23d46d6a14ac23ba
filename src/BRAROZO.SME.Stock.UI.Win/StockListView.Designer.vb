Imports BRAROZO.SME.Codes.UI.Win


Partial Class StockListView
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

    Public WithEvents lvwStockRecs As cStockListView
    Public WithEvents stockToolbarManager As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager
    Public WithEvents _StockListView_Toolbars_Dock_Area_Left As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Public WithEvents _StockListView_Toolbars_Dock_Area_Right As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Public WithEvents _StockListView_Toolbars_Dock_Area_Top As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Public WithEvents _StockListView_Toolbars_Dock_Area_Bottom As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.lvwStockRecs = New cStockListView
        Me.stockToolbarManager = New Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(Me.components)
        Me._StockListView_Toolbars_Dock_Area_Left = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me._StockListView_Toolbars_Dock_Area_Right = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me._StockListView_Toolbars_Dock_Area_Top = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me._StockListView_Toolbars_Dock_Area_Bottom = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        CType(Me.stockToolbarManager, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lvwStockRecs
        '
        Me.lvwStockRecs.ConnectionBroker = ""
        Me.lvwStockRecs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvwStockRecs.FullRowSelect = True
        Me.lvwStockRecs.Location = New System.Drawing.Point(0, 0)
        Me.lvwStockRecs.Name = "lvwStockRecs"
        Me.lvwStockRecs.Size = New System.Drawing.Size(472, 416)
        Me.lvwStockRecs.TabIndex = 0
        Me.lvwStockRecs.View = System.Windows.Forms.View.Details
        '
        'stockToolbarManager
        '
        Me.stockToolbarManager.DockWithinContainer = Me
        '
        '_StockListView_Toolbars_Dock_Area_Left
        '
        Me._StockListView_Toolbars_Dock_Area_Left.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._StockListView_Toolbars_Dock_Area_Left.BackColor = System.Drawing.SystemColors.Control
        Me._StockListView_Toolbars_Dock_Area_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left
        Me._StockListView_Toolbars_Dock_Area_Left.ForeColor = System.Drawing.SystemColors.ControlText
        Me._StockListView_Toolbars_Dock_Area_Left.Location = New System.Drawing.Point(0, 0)
        Me._StockListView_Toolbars_Dock_Area_Left.Name = "_StockListView_Toolbars_Dock_Area_Left"
        Me._StockListView_Toolbars_Dock_Area_Left.Size = New System.Drawing.Size(0, 416)
        Me._StockListView_Toolbars_Dock_Area_Left.ToolbarsManager = Me.stockToolbarManager
        '
        '_StockListView_Toolbars_Dock_Area_Right
        '
        Me._StockListView_Toolbars_Dock_Area_Right.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._StockListView_Toolbars_Dock_Area_Right.BackColor = System.Drawing.SystemColors.Control
        Me._StockListView_Toolbars_Dock_Area_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right
        Me._StockListView_Toolbars_Dock_Area_Right.ForeColor = System.Drawing.SystemColors.ControlText
        Me._StockListView_Toolbars_Dock_Area_Right.Location = New System.Drawing.Point(472, 0)
        Me._StockListView_Toolbars_Dock_Area_Right.Name = "_StockListView_Toolbars_Dock_Area_Right"
        Me._StockListView_Toolbars_Dock_Area_Right.Size = New System.Drawing.Size(0, 416)
        Me._StockListView_Toolbars_Dock_Area_Right.ToolbarsManager = Me.stockToolbarManager
        '
        '_StockListView_Toolbars_Dock_Area_Top
        '
        Me._StockListView_Toolbars_Dock_Area_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._StockListView_Toolbars_Dock_Area_Top.BackColor = System.Drawing.SystemColors.Control
        Me._StockListView_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top
        Me._StockListView_Toolbars_Dock_Area_Top.ForeColor = System.Drawing.SystemColors.ControlText
        Me._StockListView_Toolbars_Dock_Area_Top.Location = New System.Drawing.Point(0, 0)
        Me._StockListView_Toolbars_Dock_Area_Top.Name = "_StockListView_Toolbars_Dock_Area_Top"
        Me._StockListView_Toolbars_Dock_Area_Top.Size = New System.Drawing.Size(472, 0)
        Me._StockListView_Toolbars_Dock_Area_Top.ToolbarsManager = Me.stockToolbarManager
        '
        '_StockListView_Toolbars_Dock_Area_Bottom
        '
        Me._StockListView_Toolbars_Dock_Area_Bottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._StockListView_Toolbars_Dock_Area_Bottom.BackColor = System.Drawing.SystemColors.Control
        Me._StockListView_Toolbars_Dock_Area_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom
        Me._StockListView_Toolbars_Dock_Area_Bottom.ForeColor = System.Drawing.SystemColors.ControlText
        Me._StockListView_Toolbars_Dock_Area_Bottom.Location = New System.Drawing.Point(0, 416)
        Me._StockListView_Toolbars_Dock_Area_Bottom.Name = "_StockListView_Toolbars_Dock_Area_Bottom"
        Me._StockListView_Toolbars_Dock_Area_Bottom.Size = New System.Drawing.Size(472, 0)
        Me._StockListView_Toolbars_Dock_Area_Bottom.ToolbarsManager = Me.stockToolbarManager
        '
        'StockListView
        '
        Me.Controls.Add(Me.lvwStockRecs)
        Me.Controls.Add(Me._StockListView_Toolbars_Dock_Area_Left)
        Me.Controls.Add(Me._StockListView_Toolbars_Dock_Area_Right)
        Me.Controls.Add(Me._StockListView_Toolbars_Dock_Area_Top)
        Me.Controls.Add(Me._StockListView_Toolbars_Dock_Area_Bottom)
        Me.Name = "StockListView"
        Me.Size = New System.Drawing.Size(472, 416)
        CType(Me.stockToolbarManager, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
