Partial Class OpenWindows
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
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.tvOpenWindows = New System.Windows.Forms.TreeView
        Me.lvOpenWindows = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.cbTileWindows = New System.Windows.Forms.CheckBox
        Me.btnCloseAll = New System.Windows.Forms.Button
        Me.CheckBox1 = New System.Windows.Forms.CheckBox
        Me.btnDockUndock = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'tvOpenWindows
        '
        Me.tvOpenWindows.ImageIndex = -1
        Me.tvOpenWindows.Location = New System.Drawing.Point(728, 328)
        Me.tvOpenWindows.Name = "tvOpenWindows"
        Me.tvOpenWindows.SelectedImageIndex = -1
        Me.tvOpenWindows.ShowLines = False
        Me.tvOpenWindows.Size = New System.Drawing.Size(224, 184)
        Me.tvOpenWindows.TabIndex = 0
        Me.tvOpenWindows.Visible = False
        '
        'lvOpenWindows
        '
        Me.lvOpenWindows.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.lvOpenWindows.FullRowSelect = True
        Me.lvOpenWindows.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lvOpenWindows.Location = New System.Drawing.Point(16, 24)
        Me.lvOpenWindows.Name = "lvOpenWindows"
        Me.lvOpenWindows.Size = New System.Drawing.Size(232, 184)
        Me.lvOpenWindows.TabIndex = 4
        Me.lvOpenWindows.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Category"
        Me.ColumnHeader1.Width = 220
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cbTileWindows)
        Me.GroupBox1.Controls.Add(Me.btnCloseAll)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(248, 240)
        Me.GroupBox1.TabIndex = 5
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Open Windows"
        '
        'cbTileWindows
        '
        Me.cbTileWindows.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cbTileWindows.Location = New System.Drawing.Point(136, 208)
        Me.cbTileWindows.Name = "cbTileWindows"
        Me.cbTileWindows.TabIndex = 2
        Me.cbTileWindows.Text = "Tile Windows"
        '
        'btnCloseAll
        '
        Me.btnCloseAll.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCloseAll.Location = New System.Drawing.Point(8, 208)
        Me.btnCloseAll.Name = "btnCloseAll"
        Me.btnCloseAll.Size = New System.Drawing.Size(120, 23)
        Me.btnCloseAll.TabIndex = 0
        Me.btnCloseAll.Text = "Close All Windows"
        '
        'CheckBox1
        '
        Me.CheckBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckBox1.Location = New System.Drawing.Point(152, 160)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(88, 24)
        Me.CheckBox1.TabIndex = 2
        Me.CheckBox1.Text = "Tile Windows"
        '
        'btnDockUndock
        '
        Me.btnDockUndock.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnDockUndock.Location = New System.Drawing.Point(480, 440)
        Me.btnDockUndock.Name = "btnDockUndock"
        Me.btnDockUndock.Size = New System.Drawing.Size(32, 23)
        Me.btnDockUndock.TabIndex = 1
        Me.btnDockUndock.TabStop = False
        Me.btnDockUndock.Text = "U"
        Me.btnDockUndock.Visible = False
        '
        'OpenWindows
        '
        Me.Controls.Add(Me.lvOpenWindows)
        Me.Controls.Add(Me.tvOpenWindows)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.CheckBox1)
        Me.Controls.Add(Me.btnDockUndock)
        Me.Name = "OpenWindows"
        Me.Size = New System.Drawing.Size(272, 256)
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents tvOpenWindows As System.Windows.Forms.TreeView
    Friend WithEvents lvOpenWindows As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents btnCloseAll As System.Windows.Forms.Button
    Friend WithEvents btnDockUndock As System.Windows.Forms.Button
    Friend WithEvents cbTileWindows As System.Windows.Forms.CheckBox

End Class
