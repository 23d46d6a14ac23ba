Partial Class StockMovements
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
    Public WithEvents Panel1 As System.Windows.Forms.Panel
    Public WithEvents grdStockMoves As Infragistics.Win.UltraWinGrid.UltraGrid
    Public WithEvents chkAdjStock As System.Windows.Forms.CheckBox
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Public WithEvents StockListDropDown1 As StockListDropDown
    Public WithEvents BinDropDown1 As BinDropDown
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.chkAdjStock = New System.Windows.Forms.CheckBox()
        Me.grdStockMoves = New Infragistics.Win.UltraWinGrid.UltraGrid()
        Me.StockListDropDown1 = New BRAROZO.SME.Stock.UI.Win.StockListDropDown
        Me.BinDropDown1 = New BRAROZO.SME.Stock.UI.Win.BinDropDown
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.Panel1.SuspendLayout()
        CType(Me.grdStockMoves, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.chkAdjStock)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(10, 262)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(508, 32)
        Me.Panel1.TabIndex = 2
        '
        'chkAdjStock
        '
        Me.chkAdjStock.Location = New System.Drawing.Point(0, 7)
        Me.chkAdjStock.Name = "chkAdjStock"
        Me.chkAdjStock.Size = New System.Drawing.Size(160, 24)
        Me.chkAdjStock.TabIndex = 1
        Me.chkAdjStock.Text = "Adjust Stock Turnover"
        '
        'grdStockMoves
        '
        Me.grdStockMoves.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Me.grdStockMoves.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.TemplateOnTop
        Me.grdStockMoves.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdStockMoves.Location = New System.Drawing.Point(10, 10)
        Me.grdStockMoves.Name = "grdStockMoves"
        Me.grdStockMoves.Size = New System.Drawing.Size(508, 252)
        Me.grdStockMoves.TabIndex = 0
        '
        'StockListDropDown1
        '
        Me.StockListDropDown1.AllowNonStockItem = False
        Me.StockListDropDown1.BackColor = System.Drawing.SystemColors.Control
        Me.StockListDropDown1.Location = New System.Drawing.Point(248, 80)
        Me.StockListDropDown1.Name = "StockListDropDown1"
        Me.StockListDropDown1.setAppEngine = Nothing
        Me.StockListDropDown1.setStockBO = Nothing
        Me.StockListDropDown1.Size = New System.Drawing.Size(80, 24)
        Me.StockListDropDown1.TabIndex = 2
        Me.StockListDropDown1.Visible = False
        '
        'BinDropDown1
        '
        Me.BinDropDown1.BackColor = System.Drawing.SystemColors.Control
        Me.BinDropDown1.Location = New System.Drawing.Point(288, 136)
        Me.BinDropDown1.Name = "BinDropDown1"
        Me.BinDropDown1.setAppEngine = Nothing
        Me.BinDropDown1.setBinBO = Nothing
        Me.BinDropDown1.setBinList = Nothing
        Me.BinDropDown1.Size = New System.Drawing.Size(80, 24)
        Me.BinDropDown1.TabIndex = 3
        Me.BinDropDown1.Visible = False
        '
        'StockMovements
        '
        Me.Controls.Add(Me.BinDropDown1)
        Me.Controls.Add(Me.StockListDropDown1)
        Me.Controls.Add(Me.grdStockMoves)
        Me.Controls.Add(Me.Panel1)
        Me.DockPadding.All = 10
        Me.Name = "StockMovements"
        Me.Size = New System.Drawing.Size(528, 304)
        Me.Panel1.ResumeLayout(False)
        CType(Me.grdStockMoves, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
