Partial Class InvOptions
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
    Public WithEvents grpPrint As System.Windows.Forms.GroupBox
    Public WithEvents rbIndividually As System.Windows.Forms.RadioButton
    Public WithEvents rbBatches As System.Windows.Forms.RadioButton
    Public WithEvents grpStock As System.Windows.Forms.GroupBox
    Public WithEvents chkAutoDecrement As System.Windows.Forms.CheckBox
    Public WithEvents chkCheckLevels As System.Windows.Forms.CheckBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.grpPrint = New System.Windows.Forms.GroupBox
        Me.rbBatches = New System.Windows.Forms.RadioButton
        Me.rbIndividually = New System.Windows.Forms.RadioButton
        Me.grpStock = New System.Windows.Forms.GroupBox
        Me.chkCheckLevels = New System.Windows.Forms.CheckBox
        Me.chkAutoDecrement = New System.Windows.Forms.CheckBox
        Me.grpPrint.SuspendLayout()
        Me.grpStock.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpPrint
        '
        Me.grpPrint.Controls.Add(Me.rbBatches)
        Me.grpPrint.Controls.Add(Me.rbIndividually)
        Me.grpPrint.Dock = System.Windows.Forms.DockStyle.Top
        Me.grpPrint.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpPrint.Location = New System.Drawing.Point(10, 10)
        Me.grpPrint.Name = "grpPrint"
        Me.grpPrint.Size = New System.Drawing.Size(260, 80)
        Me.grpPrint.TabIndex = 0
        Me.grpPrint.TabStop = False
        Me.grpPrint.Text = "Print Invoices"
        '
        'rbBatches
        '
        Me.rbBatches.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbBatches.Location = New System.Drawing.Point(16, 48)
        Me.rbBatches.Name = "rbBatches"
        Me.rbBatches.TabIndex = 1
        Me.rbBatches.Text = "Batches"
        '
        'rbIndividually
        '
        Me.rbIndividually.Checked = True
        Me.rbIndividually.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbIndividually.Location = New System.Drawing.Point(16, 24)
        Me.rbIndividually.Name = "rbIndividually"
        Me.rbIndividually.TabIndex = 0
        Me.rbIndividually.TabStop = True
        Me.rbIndividually.Text = "Individually"
        '
        'grpStock
        '
        Me.grpStock.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpStock.Controls.Add(Me.chkCheckLevels)
        Me.grpStock.Controls.Add(Me.chkAutoDecrement)
        Me.grpStock.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpStock.Location = New System.Drawing.Point(10, 96)
        Me.grpStock.Name = "grpStock"
        Me.grpStock.Size = New System.Drawing.Size(260, 88)
        Me.grpStock.TabIndex = 2
        Me.grpStock.TabStop = False
        Me.grpStock.Text = "Stock Levels"
        '
        'chkCheckLevels
        '
        Me.chkCheckLevels.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkCheckLevels.Location = New System.Drawing.Point(16, 56)
        Me.chkCheckLevels.Name = "chkCheckLevels"
        Me.chkCheckLevels.Size = New System.Drawing.Size(228, 24)
        Me.chkCheckLevels.TabIndex = 5
        Me.chkCheckLevels.Text = "Check Stock Levels"
        '
        'chkAutoDecrement
        '
        Me.chkAutoDecrement.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkAutoDecrement.Location = New System.Drawing.Point(16, 24)
        Me.chkAutoDecrement.Name = "chkAutoDecrement"
        Me.chkAutoDecrement.Size = New System.Drawing.Size(228, 24)
        Me.chkAutoDecrement.TabIndex = 4
        Me.chkAutoDecrement.Text = "Automatically Decrement Stock Levels"
        '
        'InvOptions
        '
        Me.Controls.Add(Me.grpStock)
        Me.Controls.Add(Me.grpPrint)
        Me.DockPadding.All = 10
        Me.Name = "InvOptions"
        Me.Size = New System.Drawing.Size(280, 192)
        Me.grpPrint.ResumeLayout(False)
        Me.grpStock.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
