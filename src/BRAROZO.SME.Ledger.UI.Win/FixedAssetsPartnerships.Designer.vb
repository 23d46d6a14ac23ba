Partial Class FixedAssetsPartnerships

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

#Region " Windows Form Designer generated code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.grdCodes = New Infragistics.Win.UltraWinGrid.UltraGrid
        Me.pnlName = New System.Windows.Forms.Panel
        Me.txtName = New System.Windows.Forms.TextBox
        Me.lblName = New System.Windows.Forms.Label
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        CType(Me.grdCodes, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlName.SuspendLayout()
        Me.SuspendLayout()
        '
        'grdCodes
        '
        Me.grdCodes.Cursor = System.Windows.Forms.Cursors.Default
        Me.grdCodes.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.[False]
        Me.grdCodes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdCodes.Location = New System.Drawing.Point(0, 28)
        Me.grdCodes.Name = "grdCodes"
        Me.grdCodes.Size = New System.Drawing.Size(408, 188)
        Me.grdCodes.TabIndex = 3
        '
        'pnlName
        '
        Me.pnlName.Controls.Add(Me.txtName)
        Me.pnlName.Controls.Add(Me.lblName)
        Me.pnlName.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlName.Location = New System.Drawing.Point(0, 0)
        Me.pnlName.Name = "pnlName"
        Me.pnlName.Size = New System.Drawing.Size(408, 28)
        Me.pnlName.TabIndex = 1
        '
        'txtName
        '
        Me.txtName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtName.Location = New System.Drawing.Point(48, 0)
        Me.txtName.MaxLength = 255
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(358, 20)
        Me.txtName.TabIndex = 2
        Me.txtName.Text = ""
        '
        'lblName
        '
        Me.lblName.Location = New System.Drawing.Point(0, 0)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(48, 23)
        Me.lblName.TabIndex = 0
        Me.lblName.Text = "Name:"
        Me.lblName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'FixedAssetsPartnerships
        '
        Me.Controls.Add(Me.grdCodes)
        Me.Controls.Add(Me.pnlName)
        Me.Name = "FixedAssetsPartnerships"
        Me.Size = New System.Drawing.Size(408, 216)
        CType(Me.grdCodes, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlName.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

    Public WithEvents grdCodes As Infragistics.Win.UltraWinGrid.UltraGrid
    Public WithEvents pnlName As System.Windows.Forms.Panel
    Public WithEvents txtName As System.Windows.Forms.TextBox
    Public WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider

End Class
