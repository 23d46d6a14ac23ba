Partial Class StockDP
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Public WithEvents lblQuantity As System.Windows.Forms.Label
    Public WithEvents lblPrices As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblQuantity = New System.Windows.Forms.Label()
        Me.lblPrices = New System.Windows.Forms.Label()
        Me.nudPrices = New System.Windows.Forms.NumericUpDown()
        Me.nudQty = New System.Windows.Forms.NumericUpDown()
        CType(Me.nudPrices, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudQty, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblQuantity
        '
        Me.lblQuantity.Location = New System.Drawing.Point(0, 41)
        Me.lblQuantity.Name = "lblQuantity"
        Me.lblQuantity.Size = New System.Drawing.Size(88, 16)
        Me.lblQuantity.TabIndex = 2
        Me.lblQuantity.Text = "DP Quantity:"
        Me.lblQuantity.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblPrices
        '
        Me.lblPrices.Location = New System.Drawing.Point(0, 9)
        Me.lblPrices.Name = "lblPrices"
        Me.lblPrices.Size = New System.Drawing.Size(88, 16)
        Me.lblPrices.TabIndex = 0
        Me.lblPrices.Text = "DP Prices:"
        Me.lblPrices.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'nudPrices
        '
        Me.nudPrices.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nudPrices.Location = New System.Drawing.Point(80, 7)
        Me.nudPrices.Name = "nudPrices"
        Me.nudPrices.Size = New System.Drawing.Size(96, 20)
        Me.nudPrices.TabIndex = 1
        '
        'nudQty
        '
        Me.nudQty.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nudQty.Location = New System.Drawing.Point(80, 39)
        Me.nudQty.Name = "nudQty"
        Me.nudQty.Size = New System.Drawing.Size(96, 20)
        Me.nudQty.TabIndex = 3
        '
        'StockDP
        '
        Me.Controls.Add(Me.nudQty)
        Me.Controls.Add(Me.nudPrices)
        Me.Controls.Add(Me.lblQuantity)
        Me.Controls.Add(Me.lblPrices)
        Me.Name = "StockDP"
        Me.Size = New System.Drawing.Size(176, 64)
        CType(Me.nudPrices, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudQty, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents nudPrices As System.Windows.Forms.NumericUpDown
    Public WithEvents nudQty As System.Windows.Forms.NumericUpDown

End Class
