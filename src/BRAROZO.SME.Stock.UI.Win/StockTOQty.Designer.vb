Partial Class StockTOQty
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Public WithEvents Panel2 As System.Windows.Forms.Panel
    Public WithEvents lblValQtyAT As System.Windows.Forms.Label
    Public WithEvents lblValQtyLY As System.Windows.Forms.Label
    Public WithEvents lblValQtyTY As System.Windows.Forms.Label
    Public WithEvents lblValQtyTP As System.Windows.Forms.Label
    Public WithEvents lblQtyAT As System.Windows.Forms.Label
    Public WithEvents lblQtyLY As System.Windows.Forms.Label
    Public WithEvents lblQtyTY As System.Windows.Forms.Label
    Public WithEvents lblQtyTP As System.Windows.Forms.Label
    Public WithEvents lblTOQty As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.lblValQtyAT = New System.Windows.Forms.Label
        Me.lblValQtyLY = New System.Windows.Forms.Label
        Me.lblValQtyTY = New System.Windows.Forms.Label
        Me.lblValQtyTP = New System.Windows.Forms.Label
        Me.lblQtyAT = New System.Windows.Forms.Label
        Me.lblQtyLY = New System.Windows.Forms.Label
        Me.lblQtyTY = New System.Windows.Forms.Label
        Me.lblQtyTP = New System.Windows.Forms.Label
        Me.lblTOQty = New System.Windows.Forms.Label
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.SystemColors.Window
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel2.Controls.Add(Me.lblValQtyAT)
        Me.Panel2.Controls.Add(Me.lblValQtyLY)
        Me.Panel2.Controls.Add(Me.lblValQtyTY)
        Me.Panel2.Controls.Add(Me.lblValQtyTP)
        Me.Panel2.Location = New System.Drawing.Point(64, 24)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(120, 104)
        Me.Panel2.TabIndex = 17
        '
        'lblValQtyAT
        '
        Me.lblValQtyAT.Location = New System.Drawing.Point(8, 78)
        Me.lblValQtyAT.Name = "lblValQtyAT"
        Me.lblValQtyAT.Size = New System.Drawing.Size(104, 16)
        Me.lblValQtyAT.TabIndex = 9
        Me.lblValQtyAT.Text = "0.00"
        Me.lblValQtyAT.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblValQtyLY
        '
        Me.lblValQtyLY.Location = New System.Drawing.Point(8, 54)
        Me.lblValQtyLY.Name = "lblValQtyLY"
        Me.lblValQtyLY.Size = New System.Drawing.Size(104, 16)
        Me.lblValQtyLY.TabIndex = 8
        Me.lblValQtyLY.Text = "0.00"
        Me.lblValQtyLY.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblValQtyTY
        '
        Me.lblValQtyTY.Location = New System.Drawing.Point(8, 30)
        Me.lblValQtyTY.Name = "lblValQtyTY"
        Me.lblValQtyTY.Size = New System.Drawing.Size(104, 16)
        Me.lblValQtyTY.TabIndex = 7
        Me.lblValQtyTY.Text = "0.00"
        Me.lblValQtyTY.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblValQtyTP
        '
        Me.lblValQtyTP.Location = New System.Drawing.Point(8, 6)
        Me.lblValQtyTP.Name = "lblValQtyTP"
        Me.lblValQtyTP.Size = New System.Drawing.Size(104, 16)
        Me.lblValQtyTP.TabIndex = 6
        Me.lblValQtyTP.Text = "0.00"
        Me.lblValQtyTP.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblQtyAT
        '
        Me.lblQtyAT.BackColor = System.Drawing.SystemColors.ControlLight
        Me.lblQtyAT.Location = New System.Drawing.Point(0, 104)
        Me.lblQtyAT.Name = "lblQtyAT"
        Me.lblQtyAT.Size = New System.Drawing.Size(64, 16)
        Me.lblQtyAT.TabIndex = 16
        Me.lblQtyAT.Text = "All Time"
        Me.lblQtyAT.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblQtyLY
        '
        Me.lblQtyLY.BackColor = System.Drawing.SystemColors.ControlLight
        Me.lblQtyLY.Location = New System.Drawing.Point(0, 80)
        Me.lblQtyLY.Name = "lblQtyLY"
        Me.lblQtyLY.Size = New System.Drawing.Size(64, 16)
        Me.lblQtyLY.TabIndex = 15
        Me.lblQtyLY.Text = "Last Year"
        Me.lblQtyLY.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblQtyTY
        '
        Me.lblQtyTY.BackColor = System.Drawing.SystemColors.ControlLight
        Me.lblQtyTY.Location = New System.Drawing.Point(0, 56)
        Me.lblQtyTY.Name = "lblQtyTY"
        Me.lblQtyTY.Size = New System.Drawing.Size(64, 16)
        Me.lblQtyTY.TabIndex = 14
        Me.lblQtyTY.Text = "This Year"
        Me.lblQtyTY.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblQtyTP
        '
        Me.lblQtyTP.BackColor = System.Drawing.SystemColors.ControlLight
        Me.lblQtyTP.Location = New System.Drawing.Point(0, 32)
        Me.lblQtyTP.Name = "lblQtyTP"
        Me.lblQtyTP.Size = New System.Drawing.Size(64, 16)
        Me.lblQtyTP.TabIndex = 13
        Me.lblQtyTP.Text = "This Period"
        Me.lblQtyTP.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblTOQty
        '
        Me.lblTOQty.BackColor = System.Drawing.SystemColors.ControlLight
        Me.lblTOQty.Location = New System.Drawing.Point(64, 0)
        Me.lblTOQty.Name = "lblTOQty"
        Me.lblTOQty.Size = New System.Drawing.Size(120, 16)
        Me.lblTOQty.TabIndex = 12
        Me.lblTOQty.Text = "Turnover - Quantity"
        Me.lblTOQty.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'StockTOQty
        '
        Me.BackColor = System.Drawing.SystemColors.ControlLight
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.lblQtyAT)
        Me.Controls.Add(Me.lblQtyLY)
        Me.Controls.Add(Me.lblQtyTY)
        Me.Controls.Add(Me.lblQtyTP)
        Me.Controls.Add(Me.lblTOQty)
        Me.Name = "StockTOQty"
        Me.Size = New System.Drawing.Size(184, 128)
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
