Partial Class OpenFormsByCategory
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

    Friend WithEvents OpenFormsByCategory_Fill_Panel As System.Windows.Forms.Panel
    Friend WithEvents utmContextOpenForms As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager
    Friend WithEvents OpenFormsByCategory_Fill_Panel_Fill_Panel As System.Windows.Forms.Panel
    Friend WithEvents _OpenFormsByCategory_Toolbars_Dock_Area_Left As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents _OpenFormsByCategory_Toolbars_Dock_Area_Right As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents _OpenFormsByCategory_Toolbars_Dock_Area_Top As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents _OpenFormsByCategory_Toolbars_Dock_Area_Bottom As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.utmContextOpenForms = New Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(Me.components)
        Me.OpenFormsByCategory_Fill_Panel = New System.Windows.Forms.Panel
        Me.OpenFormsByCategory_Fill_Panel_Fill_Panel = New System.Windows.Forms.Panel
        Me._OpenFormsByCategory_Toolbars_Dock_Area_Left = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me._OpenFormsByCategory_Toolbars_Dock_Area_Right = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me._OpenFormsByCategory_Toolbars_Dock_Area_Top = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me._OpenFormsByCategory_Toolbars_Dock_Area_Bottom = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        CType(Me.utmContextOpenForms, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.OpenFormsByCategory_Fill_Panel.SuspendLayout()
        Me.SuspendLayout()
        '
        'utmContextOpenForms
        '
        Me.utmContextOpenForms.DockWithinContainer = Me
        '
        'OpenFormsByCategory_Fill_Panel
        '
        Me.OpenFormsByCategory_Fill_Panel.Controls.Add(Me.OpenFormsByCategory_Fill_Panel_Fill_Panel)
        Me.OpenFormsByCategory_Fill_Panel.Cursor = System.Windows.Forms.Cursors.Default
        Me.OpenFormsByCategory_Fill_Panel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OpenFormsByCategory_Fill_Panel.Location = New System.Drawing.Point(0, 0)
        Me.OpenFormsByCategory_Fill_Panel.Name = "OpenFormsByCategory_Fill_Panel"
        Me.OpenFormsByCategory_Fill_Panel.Size = New System.Drawing.Size(256, 24)
        Me.OpenFormsByCategory_Fill_Panel.TabIndex = 0
        '
        'OpenFormsByCategory_Fill_Panel_Fill_Panel
        '
        Me.OpenFormsByCategory_Fill_Panel_Fill_Panel.Cursor = System.Windows.Forms.Cursors.Default
        Me.OpenFormsByCategory_Fill_Panel_Fill_Panel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OpenFormsByCategory_Fill_Panel_Fill_Panel.Location = New System.Drawing.Point(0, 0)
        Me.OpenFormsByCategory_Fill_Panel_Fill_Panel.Name = "OpenFormsByCategory_Fill_Panel_Fill_Panel"
        Me.OpenFormsByCategory_Fill_Panel_Fill_Panel.Size = New System.Drawing.Size(256, 24)
        Me.OpenFormsByCategory_Fill_Panel_Fill_Panel.TabIndex = 0
        '
        '_OpenFormsByCategory_Toolbars_Dock_Area_Left
        '
        Me._OpenFormsByCategory_Toolbars_Dock_Area_Left.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._OpenFormsByCategory_Toolbars_Dock_Area_Left.BackColor = System.Drawing.SystemColors.Control
        Me._OpenFormsByCategory_Toolbars_Dock_Area_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left
        Me._OpenFormsByCategory_Toolbars_Dock_Area_Left.ForeColor = System.Drawing.SystemColors.ControlText
        Me._OpenFormsByCategory_Toolbars_Dock_Area_Left.Location = New System.Drawing.Point(0, 0)
        Me._OpenFormsByCategory_Toolbars_Dock_Area_Left.Name = "_OpenFormsByCategory_Toolbars_Dock_Area_Left"
        Me._OpenFormsByCategory_Toolbars_Dock_Area_Left.Size = New System.Drawing.Size(0, 24)
        Me._OpenFormsByCategory_Toolbars_Dock_Area_Left.ToolbarsManager = Me.utmContextOpenForms
        '
        '_OpenFormsByCategory_Toolbars_Dock_Area_Right
        '
        Me._OpenFormsByCategory_Toolbars_Dock_Area_Right.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._OpenFormsByCategory_Toolbars_Dock_Area_Right.BackColor = System.Drawing.SystemColors.Control
        Me._OpenFormsByCategory_Toolbars_Dock_Area_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right
        Me._OpenFormsByCategory_Toolbars_Dock_Area_Right.ForeColor = System.Drawing.SystemColors.ControlText
        Me._OpenFormsByCategory_Toolbars_Dock_Area_Right.Location = New System.Drawing.Point(256, 0)
        Me._OpenFormsByCategory_Toolbars_Dock_Area_Right.Name = "_OpenFormsByCategory_Toolbars_Dock_Area_Right"
        Me._OpenFormsByCategory_Toolbars_Dock_Area_Right.Size = New System.Drawing.Size(0, 24)
        Me._OpenFormsByCategory_Toolbars_Dock_Area_Right.ToolbarsManager = Me.utmContextOpenForms
        '
        '_OpenFormsByCategory_Toolbars_Dock_Area_Top
        '
        Me._OpenFormsByCategory_Toolbars_Dock_Area_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._OpenFormsByCategory_Toolbars_Dock_Area_Top.BackColor = System.Drawing.SystemColors.Control
        Me._OpenFormsByCategory_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top
        Me._OpenFormsByCategory_Toolbars_Dock_Area_Top.ForeColor = System.Drawing.SystemColors.ControlText
        Me._OpenFormsByCategory_Toolbars_Dock_Area_Top.Location = New System.Drawing.Point(0, 0)
        Me._OpenFormsByCategory_Toolbars_Dock_Area_Top.Name = "_OpenFormsByCategory_Toolbars_Dock_Area_Top"
        Me._OpenFormsByCategory_Toolbars_Dock_Area_Top.Size = New System.Drawing.Size(256, 0)
        Me._OpenFormsByCategory_Toolbars_Dock_Area_Top.ToolbarsManager = Me.utmContextOpenForms
        '
        '_OpenFormsByCategory_Toolbars_Dock_Area_Bottom
        '
        Me._OpenFormsByCategory_Toolbars_Dock_Area_Bottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._OpenFormsByCategory_Toolbars_Dock_Area_Bottom.BackColor = System.Drawing.SystemColors.Control
        Me._OpenFormsByCategory_Toolbars_Dock_Area_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom
        Me._OpenFormsByCategory_Toolbars_Dock_Area_Bottom.ForeColor = System.Drawing.SystemColors.ControlText
        Me._OpenFormsByCategory_Toolbars_Dock_Area_Bottom.Location = New System.Drawing.Point(0, 24)
        Me._OpenFormsByCategory_Toolbars_Dock_Area_Bottom.Name = "_OpenFormsByCategory_Toolbars_Dock_Area_Bottom"
        Me._OpenFormsByCategory_Toolbars_Dock_Area_Bottom.Size = New System.Drawing.Size(256, 0)
        Me._OpenFormsByCategory_Toolbars_Dock_Area_Bottom.ToolbarsManager = Me.utmContextOpenForms
        '
        'OpenFormsByCategory
        '
        Me.Controls.Add(Me.OpenFormsByCategory_Fill_Panel)
        Me.Controls.Add(Me._OpenFormsByCategory_Toolbars_Dock_Area_Left)
        Me.Controls.Add(Me._OpenFormsByCategory_Toolbars_Dock_Area_Right)
        Me.Controls.Add(Me._OpenFormsByCategory_Toolbars_Dock_Area_Top)
        Me.Controls.Add(Me._OpenFormsByCategory_Toolbars_Dock_Area_Bottom)
        Me.Name = "OpenFormsByCategory"
        Me.Size = New System.Drawing.Size(256, 24)
        CType(Me.utmContextOpenForms, System.ComponentModel.ISupportInitialize).EndInit()
        Me.OpenFormsByCategory_Fill_Panel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
