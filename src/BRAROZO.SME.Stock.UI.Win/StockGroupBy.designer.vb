Partial Class StockGroupBy
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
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

    Public WithEvents grpGroupBy As System.Windows.Forms.GroupBox
    Public WithEvents rbNoGrouping As System.Windows.Forms.RadioButton
    Public WithEvents rbBin As System.Windows.Forms.RadioButton
    Public WithEvents rbCategory As System.Windows.Forms.RadioButton
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.grpGroupBy = New System.Windows.Forms.GroupBox()
        Me.rbNoGrouping = New System.Windows.Forms.RadioButton()
        Me.rbBin = New System.Windows.Forms.RadioButton()
        Me.rbCategory = New System.Windows.Forms.RadioButton()
        Me.grpGroupBy.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpGroupBy
        '
        Me.grpGroupBy.BackColor = System.Drawing.Color.GhostWhite
        Me.grpGroupBy.Controls.Add(Me.rbNoGrouping)
        Me.grpGroupBy.Controls.Add(Me.rbBin)
        Me.grpGroupBy.Controls.Add(Me.rbCategory)
        Me.grpGroupBy.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpGroupBy.Location = New System.Drawing.Point(0, 0)
        Me.grpGroupBy.Name = "grpGroupBy"
        Me.grpGroupBy.Size = New System.Drawing.Size(224, 120)
        Me.grpGroupBy.TabIndex = 0
        Me.grpGroupBy.TabStop = False
        Me.grpGroupBy.Text = "Grouping"
        '
        'rbNoGrouping
        '
        Me.rbNoGrouping.Checked = True
        Me.rbNoGrouping.Location = New System.Drawing.Point(16, 24)
        Me.rbNoGrouping.Name = "rbNoGrouping"
        Me.rbNoGrouping.Size = New System.Drawing.Size(192, 24)
        Me.rbNoGrouping.TabIndex = 2
        Me.rbNoGrouping.TabStop = True
        Me.rbNoGrouping.Text = "None"
        '
        'rbBin
        '
        Me.rbBin.Location = New System.Drawing.Point(16, 88)
        Me.rbBin.Name = "rbBin"
        Me.rbBin.Size = New System.Drawing.Size(192, 24)
        Me.rbBin.TabIndex = 1
        Me.rbBin.Text = "By Bin"
        '
        'rbCategory
        '
        Me.rbCategory.Location = New System.Drawing.Point(16, 56)
        Me.rbCategory.Name = "rbCategory"
        Me.rbCategory.Size = New System.Drawing.Size(192, 24)
        Me.rbCategory.TabIndex = 0
        Me.rbCategory.Text = "By Category"
        '
        'StockGroupBy
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me.grpGroupBy)
        Me.Name = "StockGroupBy"
        Me.Size = New System.Drawing.Size(224, 120)
        Me.grpGroupBy.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
