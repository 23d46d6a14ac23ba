Partial Public Class BinDropDown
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
    Public WithEvents cmbBin As Infragistics.Win.UltraWinGrid.UltraDropDown

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.cmbBin = New Infragistics.Win.UltraWinGrid.UltraDropDown
        CType(Me.cmbBin, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmbBin
        '
        Me.cmbBin.DisplayMember = ""
        Me.cmbBin.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmbBin.Location = New System.Drawing.Point(0, 0)
        Me.cmbBin.Name = "cmbBin"
        Me.cmbBin.Size = New System.Drawing.Size(80, 24)
        Me.cmbBin.TabIndex = 0
        Me.cmbBin.Text = "UltraDropDown1"
        Me.cmbBin.ValueMember = ""
        Me.cmbBin.Visible = False
        '
        'BinDropDown
        '
        Me.Controls.Add(Me.cmbBin)
        Me.Name = "BinDropDown"
        Me.Size = New System.Drawing.Size(80, 24)
        CType(Me.cmbBin, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
