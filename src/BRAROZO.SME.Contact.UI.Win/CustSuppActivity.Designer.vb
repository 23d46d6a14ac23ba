Partial Class CustSuppActivity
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

    Public WithEvents grdActivity As Infragistics.Win.UltraWinGrid.UltraGrid

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.grdActivity = New Infragistics.Win.UltraWinGrid.UltraGrid
        CType(Me.grdActivity, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grdActivity
        '
        Me.grdActivity.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Me.grdActivity.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdActivity.Location = New System.Drawing.Point(0, 0)
        Me.grdActivity.Name = "grdActivity"
        Me.grdActivity.Size = New System.Drawing.Size(472, 368)
        Me.grdActivity.TabIndex = 0
        '
        'CustSuppActivity
        '
        Me.Controls.Add(Me.grdActivity)
        Me.Name = "CustSuppActivity"
        Me.Size = New System.Drawing.Size(472, 368)
        CType(Me.grdActivity, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
