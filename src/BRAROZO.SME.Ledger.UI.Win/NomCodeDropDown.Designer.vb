Option Strict On
Option Explicit On

Partial Class NomCodeDropDown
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

    Private components As System.ComponentModel.IContainer
    Public WithEvents ultraDropNom As Infragistics.Win.UltraWinGrid.UltraDropDown

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.ultraDropNom = New Infragistics.Win.UltraWinGrid.UltraDropDown
        CType(Me.ultraDropNom, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ultraDropNom
        '
        Me.ultraDropNom.DisplayMember = ""
        Me.ultraDropNom.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ultraDropNom.Location = New System.Drawing.Point(0, 0)
        Me.ultraDropNom.Name = "ultraDropNom"
        Me.ultraDropNom.Size = New System.Drawing.Size(128, 32)
        Me.ultraDropNom.TabIndex = 0
        Me.ultraDropNom.ValueMember = ""
        Me.ultraDropNom.Visible = False
        '
        'NomCodeDropDown
        '
        Me.Controls.Add(Me.ultraDropNom)
        Me.Name = "NomCodeDropDown"
        Me.Size = New System.Drawing.Size(128, 32)
        CType(Me.ultraDropNom, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
