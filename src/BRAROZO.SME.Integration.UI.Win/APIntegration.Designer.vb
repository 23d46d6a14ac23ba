<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class APIntegration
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
    Friend WithEvents rbAll As System.Windows.Forms.RadioButton
    Friend WithEvents grdAPExport As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents rbTB As System.Windows.Forms.RadioButton
    Friend WithEvents APIntegration_Fill_Panel As System.Windows.Forms.Panel
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents SaveFileDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.rbAll = New System.Windows.Forms.RadioButton
        Me.grdAPExport = New Infragistics.Win.UltraWinGrid.UltraGrid
        Me.Label1 = New System.Windows.Forms.Label
        Me.rbTB = New System.Windows.Forms.RadioButton
        Me.APIntegration_Fill_Panel = New System.Windows.Forms.Panel
        Me.Button1 = New System.Windows.Forms.Button
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.SaveFileDialog = New System.Windows.Forms.SaveFileDialog
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        CType(Me.grdAPExport, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.APIntegration_Fill_Panel.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'rbAll
        '
        Me.rbAll.Dock = System.Windows.Forms.DockStyle.Right
        Me.rbAll.Location = New System.Drawing.Point(800, 8)
        Me.rbAll.Name = "rbAll"
        Me.rbAll.TabIndex = 3
        Me.rbAll.Text = "All Transactions"
        '
        'grdAPExport
        '
        Me.grdAPExport.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grdAPExport.Location = New System.Drawing.Point(16, 40)
        Me.grdAPExport.Name = "grdAPExport"
        Me.grdAPExport.Size = New System.Drawing.Size(888, 448)
        Me.grdAPExport.TabIndex = 2
        Me.grdAPExport.Text = "UltraGrid1"
        '
        'Label1
        '
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label1.Location = New System.Drawing.Point(16, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(624, 24)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Filter the text box below to the specification you require and then press the exp" & _
            "ort button"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'rbTB
        '
        Me.rbTB.Dock = System.Windows.Forms.DockStyle.Right
        Me.rbTB.Location = New System.Drawing.Point(672, 8)
        Me.rbTB.Name = "rbTB"
        Me.rbTB.Size = New System.Drawing.Size(96, 24)
        Me.rbTB.TabIndex = 3
        Me.rbTB.Text = "Trial Balance"
        '
        'APIntegration_Fill_Panel
        '
        Me.APIntegration_Fill_Panel.Controls.Add(Me.Button1)
        Me.APIntegration_Fill_Panel.Controls.Add(Me.grdAPExport)
        Me.APIntegration_Fill_Panel.Controls.Add(Me.Panel1)
        Me.APIntegration_Fill_Panel.Cursor = System.Windows.Forms.Cursors.Default
        Me.APIntegration_Fill_Panel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.APIntegration_Fill_Panel.Location = New System.Drawing.Point(0, 0)
        Me.APIntegration_Fill_Panel.Name = "APIntegration_Fill_Panel"
        Me.APIntegration_Fill_Panel.Size = New System.Drawing.Size(920, 544)
        Me.APIntegration_Fill_Panel.TabIndex = 0
        '
        'Button1
        '
        Me.Button1.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button1.Location = New System.Drawing.Point(412, 504)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(96, 32)
        Me.Button1.TabIndex = 4
        Me.Button1.Text = "Export"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.Panel3)
        Me.Panel1.Controls.Add(Me.rbTB)
        Me.Panel1.Controls.Add(Me.Panel2)
        Me.Panel1.Controls.Add(Me.rbAll)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.DockPadding.Bottom = 8
        Me.Panel1.DockPadding.Left = 16
        Me.Panel1.DockPadding.Right = 16
        Me.Panel1.DockPadding.Top = 8
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(920, 40)
        Me.Panel1.TabIndex = 5
        '
        'Panel3
        '
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel3.Location = New System.Drawing.Point(640, 8)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(32, 24)
        Me.Panel3.TabIndex = 5
        '
        'Panel2
        '
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel2.Location = New System.Drawing.Point(768, 8)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(32, 24)
        Me.Panel2.TabIndex = 4
        '
        'APIntegration
        '
        Me.Controls.Add(Me.APIntegration_Fill_Panel)
        Me.Name = "APIntegration"
        Me.Size = New System.Drawing.Size(920, 544)
        CType(Me.grdAPExport, System.ComponentModel.ISupportInitialize).EndInit()
        Me.APIntegration_Fill_Panel.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
