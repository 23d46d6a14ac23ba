Partial Class StockLevels
    Inherits System.Windows.Forms.UserControl

    'UserControl1 overrides dispose to clean up the component list.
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

    Public WithEvents lblCurrentLevel As System.Windows.Forms.Label
    Public WithEvents lblMaxLevel As System.Windows.Forms.Label
    Public WithEvents lblMinLevel As System.Windows.Forms.Label
    Public WithEvents lblReorderLevel As System.Windows.Forms.Label
    Public WithEvents lblLeadTime As System.Windows.Forms.Label
    Friend WithEvents txtLeadTime As BRAROZO.SME.Controls.Extended.MoneyBox
    Friend WithEvents txtReorderLevel As BRAROZO.SME.Controls.Extended.MoneyBox
    Friend WithEvents txtMinLevel As BRAROZO.SME.Controls.Extended.MoneyBox
    Friend WithEvents txtMaxLevel As BRAROZO.SME.Controls.Extended.MoneyBox
    Friend WithEvents txtCurrentLevel As BRAROZO.SME.Controls.Extended.MoneyBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lblCurrentLevel = New System.Windows.Forms.Label
        Me.lblMaxLevel = New System.Windows.Forms.Label
        Me.lblMinLevel = New System.Windows.Forms.Label
        Me.lblReorderLevel = New System.Windows.Forms.Label
        Me.lblLeadTime = New System.Windows.Forms.Label
        Me.txtLeadTime = New BRAROZO.SME.Controls.Extended.MoneyBox
        Me.txtReorderLevel = New BRAROZO.SME.Controls.Extended.MoneyBox
        Me.txtMinLevel = New BRAROZO.SME.Controls.Extended.MoneyBox
        Me.txtMaxLevel = New BRAROZO.SME.Controls.Extended.MoneyBox
        Me.txtCurrentLevel = New BRAROZO.SME.Controls.Extended.MoneyBox
        Me.SuspendLayout()
        '
        'lblCurrentLevel
        '
        Me.lblCurrentLevel.Location = New System.Drawing.Point(374, 32)
        Me.lblCurrentLevel.Name = "lblCurrentLevel"
        Me.lblCurrentLevel.Size = New System.Drawing.Size(97, 16)
        Me.lblCurrentLevel.TabIndex = 8
        Me.lblCurrentLevel.Text = "Current Level:"
        Me.lblCurrentLevel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblMaxLevel
        '
        Me.lblMaxLevel.Location = New System.Drawing.Point(184, 32)
        Me.lblMaxLevel.Name = "lblMaxLevel"
        Me.lblMaxLevel.Size = New System.Drawing.Size(97, 16)
        Me.lblMaxLevel.TabIndex = 6
        Me.lblMaxLevel.Text = "Maximum Level:"
        Me.lblMaxLevel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblMinLevel
        '
        Me.lblMinLevel.Location = New System.Drawing.Point(184, 0)
        Me.lblMinLevel.Name = "lblMinLevel"
        Me.lblMinLevel.Size = New System.Drawing.Size(97, 16)
        Me.lblMinLevel.TabIndex = 4
        Me.lblMinLevel.Text = "Minimum Level:"
        Me.lblMinLevel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblReorderLevel
        '
        Me.lblReorderLevel.Location = New System.Drawing.Point(0, 32)
        Me.lblReorderLevel.Name = "lblReorderLevel"
        Me.lblReorderLevel.Size = New System.Drawing.Size(97, 16)
        Me.lblReorderLevel.TabIndex = 2
        Me.lblReorderLevel.Text = "Reorder Level:"
        Me.lblReorderLevel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblLeadTime
        '
        Me.lblLeadTime.Location = New System.Drawing.Point(0, 0)
        Me.lblLeadTime.Name = "lblLeadTime"
        Me.lblLeadTime.Size = New System.Drawing.Size(97, 16)
        Me.lblLeadTime.TabIndex = 0
        Me.lblLeadTime.Text = "Lead Time (Days):"
        Me.lblLeadTime.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtLeadTime
        '
        Me.txtLeadTime.DecimalPlaces = 0
        Me.txtLeadTime.Location = New System.Drawing.Point(96, 0)
        Me.txtLeadTime.Name = "txtLeadTime"
        Me.txtLeadTime.Size = New System.Drawing.Size(76, 20)
        Me.txtLeadTime.StopNegatives = True
        Me.txtLeadTime.TabIndex = 10
        Me.txtLeadTime.Text = "0"
        Me.txtLeadTime.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtReorderLevel
        '
        Me.txtReorderLevel.DecimalPlaces = 2
        Me.txtReorderLevel.Location = New System.Drawing.Point(96, 32)
        Me.txtReorderLevel.Name = "txtReorderLevel"
        Me.txtReorderLevel.Size = New System.Drawing.Size(76, 20)
        Me.txtReorderLevel.StopNegatives = True
        Me.txtReorderLevel.TabIndex = 11
        Me.txtReorderLevel.Text = "0.00"
        Me.txtReorderLevel.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtMinLevel
        '
        Me.txtMinLevel.DecimalPlaces = 2
        Me.txtMinLevel.Location = New System.Drawing.Point(288, 0)
        Me.txtMinLevel.Name = "txtMinLevel"
        Me.txtMinLevel.Size = New System.Drawing.Size(76, 20)
        Me.txtMinLevel.StopNegatives = True
        Me.txtMinLevel.TabIndex = 12
        Me.txtMinLevel.Text = "0.00"
        Me.txtMinLevel.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtMaxLevel
        '
        Me.txtMaxLevel.DecimalPlaces = 2
        Me.txtMaxLevel.Location = New System.Drawing.Point(288, 32)
        Me.txtMaxLevel.Name = "txtMaxLevel"
        Me.txtMaxLevel.Size = New System.Drawing.Size(76, 20)
        Me.txtMaxLevel.StopNegatives = True
        Me.txtMaxLevel.TabIndex = 13
        Me.txtMaxLevel.Text = "0.00"
        Me.txtMaxLevel.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtCurrentLevel
        '
        Me.txtCurrentLevel.DecimalPlaces = 2
        Me.txtCurrentLevel.Enabled = False
        Me.txtCurrentLevel.Location = New System.Drawing.Point(464, 32)
        Me.txtCurrentLevel.Name = "txtCurrentLevel"
        Me.txtCurrentLevel.Size = New System.Drawing.Size(76, 20)
        Me.txtCurrentLevel.StopNegatives = True
        Me.txtCurrentLevel.TabIndex = 14
        Me.txtCurrentLevel.Text = "0.00"
        Me.txtCurrentLevel.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'StockLevels
        '
        Me.Controls.Add(Me.txtCurrentLevel)
        Me.Controls.Add(Me.txtMaxLevel)
        Me.Controls.Add(Me.txtMinLevel)
        Me.Controls.Add(Me.txtReorderLevel)
        Me.Controls.Add(Me.txtLeadTime)
        Me.Controls.Add(Me.lblMaxLevel)
        Me.Controls.Add(Me.lblMinLevel)
        Me.Controls.Add(Me.lblReorderLevel)
        Me.Controls.Add(Me.lblLeadTime)
        Me.Controls.Add(Me.lblCurrentLevel)
        Me.Name = "StockLevels"
        Me.Size = New System.Drawing.Size(544, 56)
        Me.ResumeLayout(False)

    End Sub

End Class
