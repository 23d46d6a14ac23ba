Option Explicit On 

Partial Class NominalCodes
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Public WithEvents ucmbNominalCodes As Infragistics.Win.UltraWinGrid.UltraCombo
    Public WithEvents txtDescription As System.Windows.Forms.TextBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ucmbNominalCodes = New Infragistics.Win.UltraWinGrid.UltraCombo
        Me.txtDescription = New System.Windows.Forms.TextBox
        CType(Me.ucmbNominalCodes, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ucmbNominalCodes
        '
        Me.ucmbNominalCodes.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ucmbNominalCodes.DisplayMember = ""
        Me.ucmbNominalCodes.Location = New System.Drawing.Point(0, 0)
        Me.ucmbNominalCodes.Name = "ucmbNominalCodes"
        Me.ucmbNominalCodes.Size = New System.Drawing.Size(144, 21)
        Me.ucmbNominalCodes.TabIndex = 1
        Me.ucmbNominalCodes.ValueMember = ""
        '
        'txtDescription
        '
        Me.txtDescription.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDescription.Location = New System.Drawing.Point(0, 24)
        Me.txtDescription.MaxLength = 255
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.Size = New System.Drawing.Size(144, 20)
        Me.txtDescription.TabIndex = 2
        Me.txtDescription.Text = ""
        '
        'NominalCodes
        '
        Me.Controls.Add(Me.txtDescription)
        Me.Controls.Add(Me.ucmbNominalCodes)
        Me.Name = "NominalCodes"
        Me.Size = New System.Drawing.Size(144, 48)
        CType(Me.ucmbNominalCodes, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
