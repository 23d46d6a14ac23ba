<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BankAccountDropDown
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents UltraCombo1 As Infragistics.Win.UltraWinGrid.UltraCombo
    Friend WithEvents lblName As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.UltraCombo1 = New Infragistics.Win.UltraWinGrid.UltraCombo
        Me.lblName = New System.Windows.Forms.Label
        CType(Me.UltraCombo1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'UltraCombo1
        '
        Me.UltraCombo1.DisplayMember = ""
        Me.UltraCombo1.Location = New System.Drawing.Point(0, 0)
        Me.UltraCombo1.Name = "UltraCombo1"
        Me.UltraCombo1.Size = New System.Drawing.Size(116, 21)
        Me.UltraCombo1.TabIndex = 0
        Me.UltraCombo1.ValueMember = ""
        '
        'lblName
        '
        Me.lblName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblName.Location = New System.Drawing.Point(118, 4)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(364, 16)
        Me.lblName.TabIndex = 1
        '
        'BankAccountDropDown
        '
        Me.Controls.Add(Me.lblName)
        Me.Controls.Add(Me.UltraCombo1)
        Me.Name = "BankAccountDropDown"
        Me.Size = New System.Drawing.Size(488, 22)
        CType(Me.UltraCombo1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
