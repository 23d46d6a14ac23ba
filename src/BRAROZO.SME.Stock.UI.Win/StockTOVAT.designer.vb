Partial Class StockTOVAT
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
    Public WithEvents Panel1 As System.Windows.Forms.Panel
    Public WithEvents lblValVATAT As System.Windows.Forms.Label
    Public WithEvents lblValVATLY As System.Windows.Forms.Label
    Public WithEvents lblValVATTY As System.Windows.Forms.Label
    Public WithEvents lblValVATTP As System.Windows.Forms.Label
    Public WithEvents lblVATAT As System.Windows.Forms.Label
    Public WithEvents lblVATLY As System.Windows.Forms.Label
    Public WithEvents lblVATTY As System.Windows.Forms.Label
    Public WithEvents lblVATTP As System.Windows.Forms.Label
    Public WithEvents lblTOVAT As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.lblValVATAT = New System.Windows.Forms.Label
        Me.lblValVATLY = New System.Windows.Forms.Label
        Me.lblValVATTY = New System.Windows.Forms.Label
        Me.lblValVATTP = New System.Windows.Forms.Label
        Me.lblVATAT = New System.Windows.Forms.Label
        Me.lblVATLY = New System.Windows.Forms.Label
        Me.lblVATTY = New System.Windows.Forms.Label
        Me.lblVATTP = New System.Windows.Forms.Label
        Me.lblTOVAT = New System.Windows.Forms.Label
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.Window
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel1.Controls.Add(Me.lblValVATAT)
        Me.Panel1.Controls.Add(Me.lblValVATLY)
        Me.Panel1.Controls.Add(Me.lblValVATTY)
        Me.Panel1.Controls.Add(Me.lblValVATTP)
        Me.Panel1.Location = New System.Drawing.Point(64, 24)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(120, 104)
        Me.Panel1.TabIndex = 16
        '
        'lblValVATAT
        '
        Me.lblValVATAT.Location = New System.Drawing.Point(8, 78)
        Me.lblValVATAT.Name = "lblValVATAT"
        Me.lblValVATAT.Size = New System.Drawing.Size(104, 16)
        Me.lblValVATAT.TabIndex = 9
        Me.lblValVATAT.Text = "0.00"
        Me.lblValVATAT.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblValVATLY
        '
        Me.lblValVATLY.Location = New System.Drawing.Point(8, 54)
        Me.lblValVATLY.Name = "lblValVATLY"
        Me.lblValVATLY.Size = New System.Drawing.Size(104, 16)
        Me.lblValVATLY.TabIndex = 8
        Me.lblValVATLY.Text = "0.00"
        Me.lblValVATLY.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblValVATTY
        '
        Me.lblValVATTY.Location = New System.Drawing.Point(8, 30)
        Me.lblValVATTY.Name = "lblValVATTY"
        Me.lblValVATTY.Size = New System.Drawing.Size(104, 16)
        Me.lblValVATTY.TabIndex = 7
        Me.lblValVATTY.Text = "0.00"
        Me.lblValVATTY.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblValVATTP
        '
        Me.lblValVATTP.Location = New System.Drawing.Point(8, 6)
        Me.lblValVATTP.Name = "lblValVATTP"
        Me.lblValVATTP.Size = New System.Drawing.Size(104, 16)
        Me.lblValVATTP.TabIndex = 6
        Me.lblValVATTP.Text = "0.00"
        Me.lblValVATTP.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblVATAT
        '
        Me.lblVATAT.Location = New System.Drawing.Point(0, 104)
        Me.lblVATAT.Name = "lblVATAT"
        Me.lblVATAT.Size = New System.Drawing.Size(64, 16)
        Me.lblVATAT.TabIndex = 15
        Me.lblVATAT.Text = "All Time"
        Me.lblVATAT.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblVATLY
        '
        Me.lblVATLY.Location = New System.Drawing.Point(0, 80)
        Me.lblVATLY.Name = "lblVATLY"
        Me.lblVATLY.Size = New System.Drawing.Size(64, 16)
        Me.lblVATLY.TabIndex = 14
        Me.lblVATLY.Text = "Last Year"
        Me.lblVATLY.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblVATTY
        '
        Me.lblVATTY.Location = New System.Drawing.Point(0, 56)
        Me.lblVATTY.Name = "lblVATTY"
        Me.lblVATTY.Size = New System.Drawing.Size(64, 16)
        Me.lblVATTY.TabIndex = 13
        Me.lblVATTY.Text = "This Year"
        Me.lblVATTY.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblVATTP
        '
        Me.lblVATTP.Location = New System.Drawing.Point(0, 32)
        Me.lblVATTP.Name = "lblVATTP"
        Me.lblVATTP.Size = New System.Drawing.Size(64, 16)
        Me.lblVATTP.TabIndex = 12
        Me.lblVATTP.Text = "This Period"
        Me.lblVATTP.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblTOVAT
        '
        Me.lblTOVAT.Location = New System.Drawing.Point(64, 0)
        Me.lblTOVAT.Name = "lblTOVAT"
        Me.lblTOVAT.Size = New System.Drawing.Size(120, 16)
        Me.lblTOVAT.TabIndex = 11
        Me.lblTOVAT.Text = "Turnover - Exc. VAT"
        Me.lblTOVAT.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'StockTOVAT
        '
        Me.BackColor = System.Drawing.SystemColors.ControlLight
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.lblVATAT)
        Me.Controls.Add(Me.lblVATLY)
        Me.Controls.Add(Me.lblVATTY)
        Me.Controls.Add(Me.lblVATTP)
        Me.Controls.Add(Me.lblTOVAT)
        Me.Name = "StockTOVAT"
        Me.Size = New System.Drawing.Size(184, 128)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
