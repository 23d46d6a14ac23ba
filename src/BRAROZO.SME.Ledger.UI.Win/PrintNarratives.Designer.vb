Partial Class PrintNarratives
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
    Public WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents rbPrint As System.Windows.Forms.RadioButton
    Friend WithEvents rbDoNotPrint As System.Windows.Forms.RadioButton
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.rbPrint = New System.Windows.Forms.RadioButton
        Me.rbDoNotPrint = New System.Windows.Forms.RadioButton
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rbPrint)
        Me.GroupBox1.Controls.Add(Me.rbDoNotPrint)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(200, 136)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Narratives"
        '
        'rbPrint
        '
        Me.rbPrint.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbPrint.Location = New System.Drawing.Point(16, 64)
        Me.rbPrint.Name = "rbPrint"
        Me.rbPrint.Size = New System.Drawing.Size(144, 24)
        Me.rbPrint.TabIndex = 1
        Me.rbPrint.Text = "Print Narratives"
        '
        'rbDoNotPrint
        '
        Me.rbDoNotPrint.Checked = True
        Me.rbDoNotPrint.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbDoNotPrint.Location = New System.Drawing.Point(16, 32)
        Me.rbDoNotPrint.Name = "rbDoNotPrint"
        Me.rbDoNotPrint.Size = New System.Drawing.Size(144, 24)
        Me.rbDoNotPrint.TabIndex = 0
        Me.rbDoNotPrint.TabStop = True
        Me.rbDoNotPrint.Text = "Don't Print Narratives"
        '
        'PrintNarratives
        '
        Me.Controls.Add(Me.GroupBox1)
        Me.Name = "PrintNarratives"
        Me.Size = New System.Drawing.Size(200, 136)
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
