' Builds the main MDI window: a 220-pixel left panel filled by an explorer bar, a 1-pixel splitter
' beside it, four toolbar dock areas driven by one toolbars manager that uses the 16-pixel image
' list, a tabbed MDI manager that shows child forms as tabs, and a bottom status bar. The three
' Infragistics components are set up between BeginInit and EndInit while layout is suspended, so
' their settings are applied together. A Resize handler keeps the status panels proportional to
' the window.
Imports System.Data.SqlClient
Imports System.ComponentModel
Imports System.Configuration.ConfigurationSettings
Imports System.Security.Permissions

Imports Microsoft.Win32

Imports Infragistics.Win.UltraWinExplorerBar
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinTabbedMdi
Imports Infragistics.Win.UltraWinToolbars
Imports Infragistics.Win.Misc

Imports BRAROZO.SME.Financials.Win.WinManager
Imports BRAROZO.SME.Financials.Win.Events

Imports BRAROZO.SME.Financials.Win.Tools
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Financials.CustomExceptions

Imports BRAROZO.Torlator.ExceptionHandler
Imports BRAROZO.Torlator.AutoUpdate



Partial Public Class FinApp
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "


    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.


    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(FinApp))
        Me.ilGenImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.ParentPanel = New System.Windows.Forms.Panel()
        Me.UltraExplorerBar1 = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBar()
        Me.NavSplitter = New System.Windows.Forms.Splitter()
        Me._FinApp_Toolbars_Dock_Area_Top = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea()
        Me.UltraToolbarsManager1 = New Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(Me.components)
        Me._FinApp_Toolbars_Dock_Area_Bottom = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea()
        Me._FinApp_Toolbars_Dock_Area_Left = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea()
        Me._FinApp_Toolbars_Dock_Area_Right = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea()
        Me.UltraTabbedMdiManager1 = New Infragistics.Win.UltraWinTabbedMdi.UltraTabbedMdiManager(Me.components)
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.UltraStatusBar1 = New Infragistics.Win.UltraWinStatusBar.UltraStatusBar()
        Me.fldBrowse = New System.Windows.Forms.FolderBrowserDialog()
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.ParentPanel.SuspendLayout()
        CType(Me.UltraExplorerBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UltraToolbarsManager1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UltraTabbedMdiManager1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ilGenImageList
        '
        Me.ilGenImageList.ImageSize = New System.Drawing.Size(16, 16)
        Me.ilGenImageList.ImageStream = CType(resources.GetObject("ilGenImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ilGenImageList.TransparentColor = System.Drawing.Color.Transparent
        '
        'ParentPanel
        '
        Me.ParentPanel.Controls.Add(Me.UltraExplorerBar1)
        Me.ParentPanel.Dock = System.Windows.Forms.DockStyle.Left
        Me.ParentPanel.Location = New System.Drawing.Point(0, 0)
        Me.ParentPanel.Name = "ParentPanel"
        Me.ParentPanel.Size = New System.Drawing.Size(220, 583)
        Me.ParentPanel.TabIndex = 8
        '
        'UltraExplorerBar1
        '
        Me.UltraExplorerBar1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UltraExplorerBar1.Location = New System.Drawing.Point(0, 0)
        Me.UltraExplorerBar1.Name = "UltraExplorerBar1"
        Me.UltraExplorerBar1.Size = New System.Drawing.Size(220, 583)
        Me.UltraExplorerBar1.TabIndex = 0
        '
        'NavSplitter
        '
        Me.NavSplitter.Location = New System.Drawing.Point(220, 0)
        Me.NavSplitter.Name = "NavSplitter"
        Me.NavSplitter.Size = New System.Drawing.Size(1, 583)
        Me.NavSplitter.TabIndex = 9
        Me.NavSplitter.TabStop = False
        '
        '_FinApp_Toolbars_Dock_Area_Top
        '
        Me._FinApp_Toolbars_Dock_Area_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._FinApp_Toolbars_Dock_Area_Top.BackColor = System.Drawing.Color.FromArgb(CType(CType(158, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(245, Byte), Integer))
        Me._FinApp_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top
        Me._FinApp_Toolbars_Dock_Area_Top.ForeColor = System.Drawing.SystemColors.ControlText
        Me._FinApp_Toolbars_Dock_Area_Top.Location = New System.Drawing.Point(0, 0)
        Me._FinApp_Toolbars_Dock_Area_Top.Name = "_FinApp_Toolbars_Dock_Area_Top"
        Me._FinApp_Toolbars_Dock_Area_Top.Size = New System.Drawing.Size(1008, 0)
        Me._FinApp_Toolbars_Dock_Area_Top.ToolbarsManager = Me.UltraToolbarsManager1
        '
        'UltraToolbarsManager1
        '
        Me.UltraToolbarsManager1.AlwaysShowFullMenus = True
        Me.UltraToolbarsManager1.DockWithinContainer = Me
        Me.UltraToolbarsManager1.ImageListSmall = Me.ilGenImageList
        Me.UltraToolbarsManager1.ShowFullMenusDelay = 500
        Me.UltraToolbarsManager1.Style = Infragistics.Win.UltraWinToolbars.ToolbarStyle.Office2003
        '
        '_FinApp_Toolbars_Dock_Area_Bottom
        '
        Me._FinApp_Toolbars_Dock_Area_Bottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._FinApp_Toolbars_Dock_Area_Bottom.BackColor = System.Drawing.Color.FromArgb(CType(CType(158, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(245, Byte), Integer))
        Me._FinApp_Toolbars_Dock_Area_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom
        Me._FinApp_Toolbars_Dock_Area_Bottom.ForeColor = System.Drawing.SystemColors.ControlText
        Me._FinApp_Toolbars_Dock_Area_Bottom.Location = New System.Drawing.Point(0, 583)
        Me._FinApp_Toolbars_Dock_Area_Bottom.Name = "_FinApp_Toolbars_Dock_Area_Bottom"
        Me._FinApp_Toolbars_Dock_Area_Bottom.Size = New System.Drawing.Size(1008, 0)
        Me._FinApp_Toolbars_Dock_Area_Bottom.ToolbarsManager = Me.UltraToolbarsManager1
        '
        '_FinApp_Toolbars_Dock_Area_Left
        '
        Me._FinApp_Toolbars_Dock_Area_Left.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._FinApp_Toolbars_Dock_Area_Left.BackColor = System.Drawing.Color.FromArgb(CType(CType(158, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(245, Byte), Integer))
        Me._FinApp_Toolbars_Dock_Area_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left
        Me._FinApp_Toolbars_Dock_Area_Left.ForeColor = System.Drawing.SystemColors.ControlText
        Me._FinApp_Toolbars_Dock_Area_Left.Location = New System.Drawing.Point(0, 0)
        Me._FinApp_Toolbars_Dock_Area_Left.Name = "_FinApp_Toolbars_Dock_Area_Left"
        Me._FinApp_Toolbars_Dock_Area_Left.Size = New System.Drawing.Size(0, 583)
        Me._FinApp_Toolbars_Dock_Area_Left.ToolbarsManager = Me.UltraToolbarsManager1
        '
        '_FinApp_Toolbars_Dock_Area_Right
        '
        Me._FinApp_Toolbars_Dock_Area_Right.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._FinApp_Toolbars_Dock_Area_Right.BackColor = System.Drawing.Color.FromArgb(CType(CType(158, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(245, Byte), Integer))
        Me._FinApp_Toolbars_Dock_Area_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right
        Me._FinApp_Toolbars_Dock_Area_Right.ForeColor = System.Drawing.SystemColors.ControlText
        Me._FinApp_Toolbars_Dock_Area_Right.Location = New System.Drawing.Point(1008, 0)
        Me._FinApp_Toolbars_Dock_Area_Right.Name = "_FinApp_Toolbars_Dock_Area_Right"
        Me._FinApp_Toolbars_Dock_Area_Right.Size = New System.Drawing.Size(0, 583)
        Me._FinApp_Toolbars_Dock_Area_Right.ToolbarsManager = Me.UltraToolbarsManager1
        '
        'UltraTabbedMdiManager1
        '
        Me.UltraTabbedMdiManager1.MdiParent = Me
        Me.UltraTabbedMdiManager1.TabGroupSettings.TabStyle = Infragistics.Win.UltraWinTabs.TabStyle.VisualStudio
        '
        'ImageList1
        '
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth24Bit
        Me.ImageList1.ImageSize = New System.Drawing.Size(32, 32)
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'UltraStatusBar1
        '
        Me.UltraStatusBar1.BorderStylePanel = Infragistics.Win.UIElementBorderStyle.Dotted
        Me.UltraStatusBar1.Location = New System.Drawing.Point(0, 583)
        Me.UltraStatusBar1.Name = "UltraStatusBar1"
        Me.UltraStatusBar1.Size = New System.Drawing.Size(1008, 23)
        Me.UltraStatusBar1.TabIndex = 17
        Me.UltraStatusBar1.Text = "UltraStatusBar"
        '
        'fldBrowse
        '
        Me.fldBrowse.SelectedPath = "fld"
        '
        'FinApp
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.GhostWhite
        Me.ClientSize = New System.Drawing.Size(1008, 606)
        Me.Controls.Add(Me.NavSplitter)
        Me.Controls.Add(Me.ParentPanel)
        Me.Controls.Add(Me._FinApp_Toolbars_Dock_Area_Left)
        Me.Controls.Add(Me._FinApp_Toolbars_Dock_Area_Right)
        Me.Controls.Add(Me._FinApp_Toolbars_Dock_Area_Top)
        Me.Controls.Add(Me._FinApp_Toolbars_Dock_Area_Bottom)
        Me.Controls.Add(Me.UltraStatusBar1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.IsMdiContainer = True
        Me.Name = "FinApp"
        Me.ParentPanel.ResumeLayout(False)
        CType(Me.UltraExplorerBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UltraToolbarsManager1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UltraTabbedMdiManager1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region

    ''' <summary>
    ''' Sizes the status panels as shares of the whole window width, borders included: 30%, 40% and
    ''' 20%, leaving a tenth spare. A 1000-pixel window gives 300, 400 and 200. Convert.ToInt32
    ''' rounds halves to the even number. All three panels must be assigned before the first resize,
    ''' since their Width is set without a null check.
    ''' </summary>
    Private Sub FinApp_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        usbGenPanel.Width = Convert.ToInt32(Me.Width * 0.1)
        usbGenPanel.Width = Convert.ToInt32(Me.Width * 0.3)
        usbClientSyncModePanel.Width = Convert.ToInt32(Me.Width * 0.4)
        usbRunDatePanel.Width = Convert.ToInt32(Me.Width * 0.2)
    End Sub

End Class
