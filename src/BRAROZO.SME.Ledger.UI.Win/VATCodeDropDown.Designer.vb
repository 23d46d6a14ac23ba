Imports Infragistics.Win.UltraWinGrid

Partial Class VATCodeDropDown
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
    Public WithEvents ultraDropVAT As UltraDropDown
    <DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.ultraDropVAT = New UltraDropDown()
        CType(Me.ultraDropVAT, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        Me.ultraDropVAT.DisplayMember = ""
        Me.ultraDropVAT.Dock = DockStyle.Fill
        Me.ultraDropVAT.Location = New System.Drawing.Point(0, 0)
        Me.ultraDropVAT.Name = "ultraDropVAT"
        Me.ultraDropVAT.Size = New System.Drawing.Size(128, 32)
        Me.ultraDropVAT.TabIndex = 0
        Me.ultraDropVAT.Text = "UltraDropDown1"
        Me.ultraDropVAT.ValueMember = ""
        Me.ultraDropVAT.Visible = False
        Me.Controls.Add(Me.ultraDropVAT)
        Me.Name = "VATCodeDropDown"
        Me.Size = New System.Drawing.Size(128, 32)
        CType(Me.ultraDropVAT, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
