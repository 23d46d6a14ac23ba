Partial Class VATCodeAnalysisGrid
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
    Friend WithEvents grdVATTrans As Infragistics.Win.UltraWinGrid.UltraGrid
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.grdVATTrans = New Infragistics.Win.UltraWinGrid.UltraGrid
        CType(Me.grdVATTrans, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grdVATTrans
        '
        Me.grdVATTrans.CausesValidation = False
        Me.grdVATTrans.Location = New System.Drawing.Point(8, 16)
        Me.grdVATTrans.Name = "grdVATTrans"
        Me.grdVATTrans.Size = New System.Drawing.Size(544, 424)
        Me.grdVATTrans.TabIndex = 0
        Me.grdVATTrans.Text = "UltraGrid1"
        '
        'VATCodeAnalysisGrid
        '
        Me.Controls.Add(Me.grdVATTrans)
        Me.Name = "VATCodeAnalysisGrid"
        Me.Size = New System.Drawing.Size(568, 488)
        CType(Me.grdVATTrans, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
