Partial Class StockCodeDesc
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
    Public WithEvents txtCode As System.Windows.Forms.TextBox
    Public WithEvents txtDesc As System.Windows.Forms.TextBox
    Public WithEvents lblDesc As System.Windows.Forms.Label
    Public WithEvents lblCode As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> _
Private Sub InitializeComponent()
        Me.txtCode = New System.Windows.Forms.TextBox
        Me.txtDesc = New System.Windows.Forms.TextBox
        Me.lblDesc = New System.Windows.Forms.Label
        Me.lblCode = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'txtCode
        '
        Me.txtCode.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtCode.Location = New System.Drawing.Point(72, 2)
        Me.txtCode.MaxLength = 30
        Me.txtCode.Name = "txtCode"
        Me.txtCode.Size = New System.Drawing.Size(168, 20)
        Me.txtCode.TabIndex = 1
        Me.txtCode.Text = ""
        '
        'txtDesc
        '
        Me.txtDesc.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDesc.Location = New System.Drawing.Point(328, 2)
        Me.txtDesc.MaxLength = 255
        Me.txtDesc.Name = "txtDesc"
        Me.txtDesc.Size = New System.Drawing.Size(224, 20)
        Me.txtDesc.TabIndex = 3
        Me.txtDesc.Text = ""
        '
        'lblDesc
        '
        Me.lblDesc.Location = New System.Drawing.Point(256, 2)
        Me.lblDesc.Name = "lblDesc"
        Me.lblDesc.Size = New System.Drawing.Size(64, 16)
        Me.lblDesc.TabIndex = 2
        Me.lblDesc.Text = "Description:"
        '
        'lblCode
        '
        Me.lblCode.Location = New System.Drawing.Point(0, 2)
        Me.lblCode.Name = "lblCode"
        Me.lblCode.Size = New System.Drawing.Size(72, 16)
        Me.lblCode.TabIndex = 0
        Me.lblCode.Text = "Code:"
        '
        'StockCodeDesc
        '
        Me.Controls.Add(Me.txtCode)
        Me.Controls.Add(Me.txtDesc)
        Me.Controls.Add(Me.lblDesc)
        Me.Controls.Add(Me.lblCode)
        Me.Name = "StockCodeDesc"
        Me.Size = New System.Drawing.Size(560, 64)
        Me.ResumeLayout(False)

    End Sub

End Class
