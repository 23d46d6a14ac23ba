Partial Class NominalListView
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

    Friend WithEvents lvwNomCodes As Codes.UI.Win.cNomCodeListView
    Friend WithEvents _NominalListView_Toolbars_Dock_Area_Left As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents _NominalListView_Toolbars_Dock_Area_Right As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents _NominalListView_Toolbars_Dock_Area_Top As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents _NominalListView_Toolbars_Dock_Area_Bottom As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents nominalToolbarManager As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager
    Friend WithEvents pnlAccount As System.Windows.Forms.Panel
    Friend WithEvents rbActive As System.Windows.Forms.RadioButton
    Friend WithEvents rbAll As System.Windows.Forms.RadioButton

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.lvwNomCodes = New BRAROZO.SME.Codes.UI.Win.cNomCodeListView()
        Me.nominalToolbarManager = New Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(Me.components)
        Me._NominalListView_Toolbars_Dock_Area_Left = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea()
        Me._NominalListView_Toolbars_Dock_Area_Right = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea()
        Me._NominalListView_Toolbars_Dock_Area_Top = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea()
        Me._NominalListView_Toolbars_Dock_Area_Bottom = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea()
        Me.pnlAccount = New System.Windows.Forms.Panel()
        Me.rbActive = New System.Windows.Forms.RadioButton()
        Me.rbAll = New System.Windows.Forms.RadioButton()
        CType(Me.nominalToolbarManager, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlAccount.SuspendLayout()
        Me.SuspendLayout()
        '
        'lvwNomCodes
        '
        Me.lvwNomCodes.ConnectionBroker = ""
        Me.lvwNomCodes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvwNomCodes.FullRowSelect = True
        Me.lvwNomCodes.Location = New System.Drawing.Point(0, 0)
        Me.lvwNomCodes.MultiSelect = False
        Me.lvwNomCodes.Name = "lvwNomCodes"
        Me.lvwNomCodes.Size = New System.Drawing.Size(432, 408)
        Me.lvwNomCodes.TabIndex = 0
        Me.lvwNomCodes.View = System.Windows.Forms.View.Details
        '
        'nominalToolbarManager
        '
        Me.nominalToolbarManager.DockWithinContainer = Me
        '
        '_NominalListView_Toolbars_Dock_Area_Left
        '
        Me._NominalListView_Toolbars_Dock_Area_Left.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._NominalListView_Toolbars_Dock_Area_Left.BackColor = System.Drawing.SystemColors.Control
        Me._NominalListView_Toolbars_Dock_Area_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left
        Me._NominalListView_Toolbars_Dock_Area_Left.ForeColor = System.Drawing.SystemColors.ControlText
        Me._NominalListView_Toolbars_Dock_Area_Left.Location = New System.Drawing.Point(0, 0)
        Me._NominalListView_Toolbars_Dock_Area_Left.Name = "_NominalListView_Toolbars_Dock_Area_Left"
        Me._NominalListView_Toolbars_Dock_Area_Left.Size = New System.Drawing.Size(0, 440)
        Me._NominalListView_Toolbars_Dock_Area_Left.ToolbarsManager = Me.nominalToolbarManager
        '
        '_NominalListView_Toolbars_Dock_Area_Right
        '
        Me._NominalListView_Toolbars_Dock_Area_Right.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._NominalListView_Toolbars_Dock_Area_Right.BackColor = System.Drawing.SystemColors.Control
        Me._NominalListView_Toolbars_Dock_Area_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right
        Me._NominalListView_Toolbars_Dock_Area_Right.ForeColor = System.Drawing.SystemColors.ControlText
        Me._NominalListView_Toolbars_Dock_Area_Right.Location = New System.Drawing.Point(432, 0)
        Me._NominalListView_Toolbars_Dock_Area_Right.Name = "_NominalListView_Toolbars_Dock_Area_Right"
        Me._NominalListView_Toolbars_Dock_Area_Right.Size = New System.Drawing.Size(0, 440)
        Me._NominalListView_Toolbars_Dock_Area_Right.ToolbarsManager = Me.nominalToolbarManager
        '
        '_NominalListView_Toolbars_Dock_Area_Top
        '
        Me._NominalListView_Toolbars_Dock_Area_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._NominalListView_Toolbars_Dock_Area_Top.BackColor = System.Drawing.SystemColors.Control
        Me._NominalListView_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top
        Me._NominalListView_Toolbars_Dock_Area_Top.ForeColor = System.Drawing.SystemColors.ControlText
        Me._NominalListView_Toolbars_Dock_Area_Top.Location = New System.Drawing.Point(0, 0)
        Me._NominalListView_Toolbars_Dock_Area_Top.Name = "_NominalListView_Toolbars_Dock_Area_Top"
        Me._NominalListView_Toolbars_Dock_Area_Top.Size = New System.Drawing.Size(432, 0)
        Me._NominalListView_Toolbars_Dock_Area_Top.ToolbarsManager = Me.nominalToolbarManager
        '
        '_NominalListView_Toolbars_Dock_Area_Bottom
        '
        Me._NominalListView_Toolbars_Dock_Area_Bottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._NominalListView_Toolbars_Dock_Area_Bottom.BackColor = System.Drawing.SystemColors.Control
        Me._NominalListView_Toolbars_Dock_Area_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom
        Me._NominalListView_Toolbars_Dock_Area_Bottom.ForeColor = System.Drawing.SystemColors.ControlText
        Me._NominalListView_Toolbars_Dock_Area_Bottom.Location = New System.Drawing.Point(0, 440)
        Me._NominalListView_Toolbars_Dock_Area_Bottom.Name = "_NominalListView_Toolbars_Dock_Area_Bottom"
        Me._NominalListView_Toolbars_Dock_Area_Bottom.Size = New System.Drawing.Size(432, 0)
        Me._NominalListView_Toolbars_Dock_Area_Bottom.ToolbarsManager = Me.nominalToolbarManager
        '
        'pnlAccount
        '
        Me.pnlAccount.Controls.Add(Me.rbActive)
        Me.pnlAccount.Controls.Add(Me.rbAll)
        Me.pnlAccount.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlAccount.Location = New System.Drawing.Point(0, 408)
        Me.pnlAccount.Name = "pnlAccount"
        Me.pnlAccount.Size = New System.Drawing.Size(432, 32)
        Me.pnlAccount.TabIndex = 5
        '
        'rbActive
        '
        Me.rbActive.Checked = True
        Me.rbActive.Location = New System.Drawing.Point(104, 8)
        Me.rbActive.Name = "rbActive"
        Me.rbActive.Size = New System.Drawing.Size(136, 24)
        Me.rbActive.TabIndex = 1
        Me.rbActive.TabStop = True
        Me.rbActive.Text = "All Active Accounts"
        '
        'rbAll
        '
        Me.rbAll.Location = New System.Drawing.Point(8, 8)
        Me.rbAll.Name = "rbAll"
        Me.rbAll.Size = New System.Drawing.Size(88, 24)
        Me.rbAll.TabIndex = 0
        Me.rbAll.Text = "All Accounts"
        '
        'NominalListView
        '
        Me.Controls.Add(Me.lvwNomCodes)
        Me.Controls.Add(Me.pnlAccount)
        Me.Controls.Add(Me._NominalListView_Toolbars_Dock_Area_Left)
        Me.Controls.Add(Me._NominalListView_Toolbars_Dock_Area_Right)
        Me.Controls.Add(Me._NominalListView_Toolbars_Dock_Area_Top)
        Me.Controls.Add(Me._NominalListView_Toolbars_Dock_Area_Bottom)
        Me.Name = "NominalListView"
        Me.Size = New System.Drawing.Size(432, 440)
        CType(Me.nominalToolbarManager, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlAccount.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
