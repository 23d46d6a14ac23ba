Partial Class StockTurnoverSelection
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
    Friend WithEvents grpTurnoverSelection As System.Windows.Forms.GroupBox
    Friend WithEvents rbSale As System.Windows.Forms.RadioButton
    Friend WithEvents rbQty As System.Windows.Forms.RadioButton

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.grpTurnoverSelection = New System.Windows.Forms.GroupBox
        Me.rbQty = New System.Windows.Forms.RadioButton
        Me.rbSale = New System.Windows.Forms.RadioButton
        Me.grpTurnoverSelection.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpTurnoverSelection
        '
        Me.grpTurnoverSelection.Controls.Add(Me.rbQty)
        Me.grpTurnoverSelection.Controls.Add(Me.rbSale)
        Me.grpTurnoverSelection.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpTurnoverSelection.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpTurnoverSelection.Location = New System.Drawing.Point(0, 0)
        Me.grpTurnoverSelection.Name = "grpTurnoverSelection"
        Me.grpTurnoverSelection.Size = New System.Drawing.Size(120, 88)
        Me.grpTurnoverSelection.TabIndex = 0
        Me.grpTurnoverSelection.TabStop = False
        Me.grpTurnoverSelection.Text = "Turnover Selection"
        '
        'rbQty
        '
        Me.rbQty.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbQty.Location = New System.Drawing.Point(16, 56)
        Me.rbQty.Name = "rbQty"
        Me.rbQty.Size = New System.Drawing.Size(88, 24)
        Me.rbQty.TabIndex = 1
        Me.rbQty.Text = "By Quantity"
        '
        'rbSale
        '
        Me.rbSale.Checked = True
        Me.rbSale.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbSale.Location = New System.Drawing.Point(16, 24)
        Me.rbSale.Name = "rbSale"
        Me.rbSale.Size = New System.Drawing.Size(88, 24)
        Me.rbSale.TabIndex = 0
        Me.rbSale.TabStop = True
        Me.rbSale.Text = "By Sale"
        '
        'StockTurnoverSelection
        '
        Me.Controls.Add(Me.grpTurnoverSelection)
        Me.Name = "StockTurnoverSelection"
        Me.Size = New System.Drawing.Size(120, 88)
        Me.grpTurnoverSelection.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
