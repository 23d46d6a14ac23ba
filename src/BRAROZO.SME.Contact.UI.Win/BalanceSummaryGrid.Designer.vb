Partial Class BalanceSummaryGrid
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

  Friend WithEvents grdActivity As Infragistics.Win.UltraWinGrid.UltraGrid

  'NOTE: The following procedure is required by the Windows Form Designer
  'It can be modified using the Windows Form Designer.  
  'Do not modify it using the code editor.
  <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    Me.grdActivity = New Infragistics.Win.UltraWinGrid.UltraGrid
    CType(Me.grdActivity, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    'grdActivity
    '
    Me.grdActivity.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.None
    Me.grdActivity.DisplayLayout.BorderStyleCaption = Infragistics.Win.UIElementBorderStyle.None
    Me.grdActivity.Dock = System.Windows.Forms.DockStyle.Fill
    Me.grdActivity.Location = New System.Drawing.Point(0, 0)
    Me.grdActivity.Name = "grdActivity"
    Me.grdActivity.Size = New System.Drawing.Size(536, 240)
    Me.grdActivity.TabIndex = 2
    '
    'BalanceSummaryGrid
    '
    Me.Controls.Add(Me.grdActivity)
    Me.Name = "BalanceSummaryGrid"
    Me.Size = New System.Drawing.Size(536, 240)
    CType(Me.grdActivity, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)

  End Sub

End Class
