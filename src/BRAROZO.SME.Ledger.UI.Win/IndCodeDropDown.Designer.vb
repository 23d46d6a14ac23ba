Partial Class IndCodeDropDown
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

    Public WithEvents ultraDropInd As Infragistics.Win.UltraWinGrid.UltraDropDown

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.ultraDropInd = New Infragistics.Win.UltraWinGrid.UltraDropDown
        CType(Me.ultraDropInd, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ultraDropInd
        '
        Me.ultraDropInd.DisplayMember = ""
        Me.ultraDropInd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ultraDropInd.Location = New System.Drawing.Point(0, 0)
        Me.ultraDropInd.Name = "ultraDropInd"
        Me.ultraDropInd.Size = New System.Drawing.Size(128, 32)
        Me.ultraDropInd.TabIndex = 0
        Me.ultraDropInd.Text = "UltraDropDown1"
        Me.ultraDropInd.ValueMember = ""
        Me.ultraDropInd.Visible = False
        '
        'IndCodeDropDown
        '
        Me.Controls.Add(Me.ultraDropInd)
        Me.Name = "IndCodeDropDown"
        Me.Size = New System.Drawing.Size(128, 32)
        CType(Me.ultraDropInd, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
