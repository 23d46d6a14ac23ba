Partial Class StockPrices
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
    Public WithEvents txtCostPrice As BRAROZO.SME.Controls.Extended.MoneyBox
    Public WithEvents txtSalePrice As BRAROZO.SME.Controls.Extended.MoneyBox
    Public WithEvents lblCostPrice As System.Windows.Forms.Label
    Public WithEvents lblSalePrice As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.txtCostPrice = New BRAROZO.SME.Controls.Extended.MoneyBox
        Me.txtSalePrice = New BRAROZO.SME.Controls.Extended.MoneyBox
        Me.lblCostPrice = New System.Windows.Forms.Label
        Me.lblSalePrice = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'lblCostPrice
        '
        Me.lblCostPrice.Location = New System.Drawing.Point(0, 4)
        Me.lblCostPrice.Name = "lblCostPrice"
        Me.lblCostPrice.Size = New System.Drawing.Size(72, 16)
        Me.lblCostPrice.TabIndex = 0
        Me.lblCostPrice.Text = "Cost Price:"
        '
        'txtCostPrice
        '
        Me.txtCostPrice.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCostPrice.Location = New System.Drawing.Point(80, 2)
        Me.txtCostPrice.Name = "txtCostPrice"
        Me.txtCostPrice.Size = New System.Drawing.Size(96, 20)
        Me.txtCostPrice.TabIndex = 1
        '
        'lblSalePrice
        '
        Me.lblSalePrice.Location = New System.Drawing.Point(0, 30)
        Me.lblSalePrice.Name = "lblSalePrice"
        Me.lblSalePrice.Size = New System.Drawing.Size(72, 16)
        Me.lblSalePrice.TabIndex = 2
        Me.lblSalePrice.Text = "Sale Price:"
        '
        'txtSalePrice
        '
        Me.txtSalePrice.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSalePrice.Location = New System.Drawing.Point(80, 28)
        Me.txtSalePrice.Name = "txtSalePrice"
        Me.txtSalePrice.Size = New System.Drawing.Size(96, 20)
        Me.txtSalePrice.TabIndex = 3
        '
        'StockPrices
        '
        Me.Controls.Add(Me.txtCostPrice)
        Me.Controls.Add(Me.lblCostPrice)
        Me.Controls.Add(Me.txtSalePrice)
        Me.Controls.Add(Me.lblSalePrice)
        Me.Name = "StockPrices"
        Me.Size = New System.Drawing.Size(177, 56)
        Me.ResumeLayout(False)

    End Sub

End Class
