Partial Class CategoryCombo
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
    Public WithEvents cmbCat As Infragistics.Win.UltraWinGrid.UltraCombo

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer. 
    'Do not modify it using the code editor.
    <DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.cmbCat = New Infragistics.Win.UltraWinGrid.UltraCombo
        CType(Me.cmbCat, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmbCat
        '
        Me.cmbCat.DisplayMember = ""
        Me.cmbCat.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmbCat.Location = New System.Drawing.Point(0, 0)
        Me.cmbCat.Name = "cmbCat"
        Me.cmbCat.Size = New System.Drawing.Size(112, 21)
        Me.cmbCat.TabIndex = 7
        Me.cmbCat.ValueMember = ""
        '
        'CategoryCombo
        '
        Me.Controls.Add(Me.cmbCat)
        Me.Name = "CategoryCombo"
        Me.Size = New System.Drawing.Size(112, 24)
        CType(Me.cmbCat, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
