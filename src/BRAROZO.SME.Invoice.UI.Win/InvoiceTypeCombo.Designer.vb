Partial Class InvoiceTypeCombo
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
    Public WithEvents cmbInvType As Infragistics.Win.UltraWinGrid.UltraCombo
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.cmbInvType = New Infragistics.Win.UltraWinGrid.UltraCombo
        CType(Me.cmbInvType, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmbInvType
        '
        Me.cmbInvType.DisplayMember = ""
        Me.cmbInvType.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmbInvType.Location = New System.Drawing.Point(0, 0)
        Me.cmbInvType.Name = "cmbInvType"
        Me.cmbInvType.Size = New System.Drawing.Size(152, 21)
        Me.cmbInvType.TabIndex = 0
        Me.cmbInvType.ValueMember = ""
        '
        'InvoiceTypeCombo
        '
        Me.Controls.Add(Me.cmbInvType)
        Me.Name = "InvoiceTypeCombo"
        Me.Size = New System.Drawing.Size(152, 24)
        CType(Me.cmbInvType, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
