Partial Class ContactAccounts
    Inherits System.Windows.Forms.UserControl

    Public WithEvents UltraCombo1 As Infragistics.Win.UltraWinGrid.UltraCombo
    Public WithEvents lblName As System.Windows.Forms.Label

#Region " Component Designer generated code "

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
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Me.UltraCombo1 = New Infragistics.Win.UltraWinGrid.UltraCombo
        Me.lblName = New System.Windows.Forms.Label
        CType(Me.UltraCombo1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'UltraCombo1
        '
        Appearance1.BackColorDisabled = System.Drawing.SystemColors.Window
        Appearance1.BackColorDisabled2 = System.Drawing.SystemColors.Window
        Appearance1.ForeColorDisabled = System.Drawing.SystemColors.ControlText
        Me.UltraCombo1.Appearance = Appearance1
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
        Me.lblName.Location = New System.Drawing.Point(118, 0)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(364, 21)
        Me.lblName.TabIndex = 1
        Me.lblName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ContactAccounts
        '
        Me.Controls.Add(Me.lblName)
        Me.Controls.Add(Me.UltraCombo1)
        Me.Name = "ContactAccounts"
        Me.Size = New System.Drawing.Size(488, 22)
        CType(Me.UltraCombo1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
