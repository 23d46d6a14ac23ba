Partial Class StockListDropDown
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

    Public WithEvents cmbStock As Infragistics.Win.UltraWinGrid.UltraDropDown

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.cmbStock = New Infragistics.Win.UltraWinGrid.UltraDropDown()
        CType(Me.cmbStock, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmbStock
        '
        Me.cmbStock.DisplayMember = ""
        Me.cmbStock.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmbStock.Location = New System.Drawing.Point(0, 0)
        Me.cmbStock.Name = "cmbStock"
        Me.cmbStock.Size = New System.Drawing.Size(80, 24)
        Me.cmbStock.TabIndex = 2
        Me.cmbStock.Text = "UltraDropDown1"
        Me.cmbStock.ValueMember = ""
        Me.cmbStock.Visible = False
        '
        'StockListDropDown
        '
        Me.Controls.Add(Me.cmbStock)
        Me.Name = "StockListDropDown"
        Me.Size = New System.Drawing.Size(80, 24)
        CType(Me.cmbStock, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
