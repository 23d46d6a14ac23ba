Partial Public Class StockTables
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
    Public WithEvents grpGroupBy As System.Windows.Forms.GroupBox
    Friend WithEvents cbCategories As System.Windows.Forms.CheckBox
    Friend WithEvents cbBins As System.Windows.Forms.CheckBox
    Friend WithEvents cbUnits As System.Windows.Forms.CheckBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.grpGroupBy = New System.Windows.Forms.GroupBox()
        Me.cbUnits = New System.Windows.Forms.CheckBox()
        Me.cbBins = New System.Windows.Forms.CheckBox()
        Me.cbCategories = New System.Windows.Forms.CheckBox()
        Me.grpGroupBy.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpGroupBy
        '
        Me.grpGroupBy.Controls.Add(Me.cbUnits)
        Me.grpGroupBy.Controls.Add(Me.cbBins)
        Me.grpGroupBy.Controls.Add(Me.cbCategories)
        Me.grpGroupBy.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpGroupBy.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpGroupBy.Location = New System.Drawing.Point(10, 10)
        Me.grpGroupBy.Name = "grpGroupBy"
        Me.grpGroupBy.Size = New System.Drawing.Size(212, 116)
        Me.grpGroupBy.TabIndex = 0
        Me.grpGroupBy.TabStop = False
        Me.grpGroupBy.Text = "Include"
        '
        'cbUnits
        '
        Me.cbUnits.Checked = True
        Me.cbUnits.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbUnits.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cbUnits.Location = New System.Drawing.Point(24, 88)
        Me.cbUnits.Name = "cbUnits"
        Me.cbUnits.Size = New System.Drawing.Size(176, 24)
        Me.cbUnits.TabIndex = 2
        Me.cbUnits.Text = "Units"
        '
        'cbBins
        '
        Me.cbBins.Checked = True
        Me.cbBins.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbBins.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cbBins.Location = New System.Drawing.Point(24, 56)
        Me.cbBins.Name = "cbBins"
        Me.cbBins.Size = New System.Drawing.Size(176, 24)
        Me.cbBins.TabIndex = 1
        Me.cbBins.Text = "Bins"
        '
        'cbCategories
        '
        Me.cbCategories.Checked = True
        Me.cbCategories.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbCategories.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cbCategories.Location = New System.Drawing.Point(24, 24)
        Me.cbCategories.Name = "cbCategories"
        Me.cbCategories.Size = New System.Drawing.Size(176, 24)
        Me.cbCategories.TabIndex = 0
        Me.cbCategories.Text = "Categories"
        '
        'StockTables
        '
        Me.Controls.Add(Me.grpGroupBy)
        Me.DockPadding.All = 10
        Me.Name = "StockTables"
        Me.Size = New System.Drawing.Size(232, 136)
        Me.grpGroupBy.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
