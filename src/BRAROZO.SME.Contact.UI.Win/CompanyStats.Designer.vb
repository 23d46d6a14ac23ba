<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CompanyStats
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
    Friend WithEvents txtStock As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents txtSuppliersBalance As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents txtSuppliers As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents txtCustomersBalance As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents txtCustomers As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents txtStockValue As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents Label23 As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance5 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance6 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Me.txtStock = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.Label22 = New System.Windows.Forms.Label
        Me.txtSuppliersBalance = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.Label18 = New System.Windows.Forms.Label
        Me.txtSuppliers = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.Label19 = New System.Windows.Forms.Label
        Me.txtCustomersBalance = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.Label20 = New System.Windows.Forms.Label
        Me.txtCustomers = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.Label21 = New System.Windows.Forms.Label
        Me.txtStockValue = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.Label23 = New System.Windows.Forms.Label
        CType(Me.txtStock, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtSuppliersBalance, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtSuppliers, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtCustomersBalance, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtCustomers, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtStockValue, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'txtStock
        '
        Appearance1.BackColorDisabled = System.Drawing.Color.GhostWhite
        Appearance1.BackColorDisabled2 = System.Drawing.Color.GhostWhite
        Appearance1.ForeColorDisabled = System.Drawing.SystemColors.ControlText
        Appearance1.TextHAlign = Infragistics.Win.HAlign.Right
        Me.txtStock.Appearance = Appearance1
        Me.txtStock.Enabled = False
        Me.txtStock.Location = New System.Drawing.Point(96, 48)
        Me.txtStock.Name = "txtStock"
        Me.txtStock.Size = New System.Drawing.Size(95, 21)
        Me.txtStock.TabIndex = 57
        '
        'Label22
        '
        Me.Label22.Location = New System.Drawing.Point(0, 48)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(96, 21)
        Me.Label22.TabIndex = 58
        Me.Label22.Text = "Stock:"
        Me.Label22.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtSuppliersBalance
        '
        Appearance2.BackColorDisabled = System.Drawing.Color.GhostWhite
        Appearance2.BackColorDisabled2 = System.Drawing.Color.GhostWhite
        Appearance2.ForeColorDisabled = System.Drawing.SystemColors.ControlText
        Appearance2.TextHAlign = Infragistics.Win.HAlign.Right
        Me.txtSuppliersBalance.Appearance = Appearance2
        Me.txtSuppliersBalance.Enabled = False
        Me.txtSuppliersBalance.Location = New System.Drawing.Point(240, 24)
        Me.txtSuppliersBalance.Name = "txtSuppliersBalance"
        Me.txtSuppliersBalance.Size = New System.Drawing.Size(95, 21)
        Me.txtSuppliersBalance.TabIndex = 55
        '
        'Label18
        '
        Me.Label18.Location = New System.Drawing.Point(192, 24)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(48, 21)
        Me.Label18.TabIndex = 56
        Me.Label18.Text = "Balance:"
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtSuppliers
        '
        Appearance3.BackColorDisabled = System.Drawing.Color.GhostWhite
        Appearance3.BackColorDisabled2 = System.Drawing.Color.GhostWhite
        Appearance3.ForeColorDisabled = System.Drawing.SystemColors.ControlText
        Appearance3.TextHAlign = Infragistics.Win.HAlign.Right
        Me.txtSuppliers.Appearance = Appearance3
        Me.txtSuppliers.Enabled = False
        Me.txtSuppliers.Location = New System.Drawing.Point(96, 24)
        Me.txtSuppliers.Name = "txtSuppliers"
        Me.txtSuppliers.Size = New System.Drawing.Size(95, 21)
        Me.txtSuppliers.TabIndex = 53
        '
        'Label19
        '
        Me.Label19.Location = New System.Drawing.Point(0, 24)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(96, 21)
        Me.Label19.TabIndex = 54
        Me.Label19.Text = "Suppliers:"
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtCustomersBalance
        '
        Appearance4.BackColorDisabled = System.Drawing.Color.GhostWhite
        Appearance4.BackColorDisabled2 = System.Drawing.Color.GhostWhite
        Appearance4.ForeColorDisabled = System.Drawing.SystemColors.ControlText
        Appearance4.TextHAlign = Infragistics.Win.HAlign.Right
        Me.txtCustomersBalance.Appearance = Appearance4
        Me.txtCustomersBalance.Enabled = False
        Me.txtCustomersBalance.Location = New System.Drawing.Point(240, 0)
        Me.txtCustomersBalance.Name = "txtCustomersBalance"
        Me.txtCustomersBalance.Size = New System.Drawing.Size(95, 21)
        Me.txtCustomersBalance.TabIndex = 51
        '
        'Label20
        '
        Me.Label20.Location = New System.Drawing.Point(192, 0)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(48, 21)
        Me.Label20.TabIndex = 52
        Me.Label20.Text = "Balance:"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtCustomers
        '
        Appearance5.BackColorDisabled = System.Drawing.Color.GhostWhite
        Appearance5.BackColorDisabled2 = System.Drawing.Color.GhostWhite
        Appearance5.ForeColorDisabled = System.Drawing.SystemColors.ControlText
        Appearance5.TextHAlign = Infragistics.Win.HAlign.Right
        Me.txtCustomers.Appearance = Appearance5
        Me.txtCustomers.Enabled = False
        Me.txtCustomers.Location = New System.Drawing.Point(96, 0)
        Me.txtCustomers.Name = "txtCustomers"
        Me.txtCustomers.Size = New System.Drawing.Size(95, 21)
        Me.txtCustomers.TabIndex = 49
        '
        'Label21
        '
        Me.Label21.Location = New System.Drawing.Point(0, 0)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(96, 21)
        Me.Label21.TabIndex = 50
        Me.Label21.Text = "Customers:"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtStockValue
        '
        Appearance6.BackColorDisabled = System.Drawing.Color.GhostWhite
        Appearance6.BackColorDisabled2 = System.Drawing.Color.GhostWhite
        Appearance6.ForeColorDisabled = System.Drawing.SystemColors.ControlText
        Appearance6.TextHAlign = Infragistics.Win.HAlign.Right
        Me.txtStockValue.Appearance = Appearance6
        Me.txtStockValue.Enabled = False
        Me.txtStockValue.Location = New System.Drawing.Point(240, 48)
        Me.txtStockValue.Name = "txtStockValue"
        Me.txtStockValue.Size = New System.Drawing.Size(95, 21)
        Me.txtStockValue.TabIndex = 59
        '
        'Label23
        '
        Me.Label23.Location = New System.Drawing.Point(192, 48)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(40, 21)
        Me.Label23.TabIndex = 60
        Me.Label23.Text = "Value:"
        Me.Label23.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'CompanyStats
        '
        Me.Controls.Add(Me.txtStock)
        Me.Controls.Add(Me.Label22)
        Me.Controls.Add(Me.txtSuppliersBalance)
        Me.Controls.Add(Me.Label18)
        Me.Controls.Add(Me.txtSuppliers)
        Me.Controls.Add(Me.Label19)
        Me.Controls.Add(Me.txtCustomersBalance)
        Me.Controls.Add(Me.Label20)
        Me.Controls.Add(Me.txtCustomers)
        Me.Controls.Add(Me.Label21)
        Me.Controls.Add(Me.txtStockValue)
        Me.Controls.Add(Me.Label23)
        Me.Name = "CompanyStats"
        Me.Size = New System.Drawing.Size(344, 72)
        CType(Me.txtStock, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtSuppliersBalance, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtSuppliers, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtCustomersBalance, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtCustomers, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtStockValue, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
