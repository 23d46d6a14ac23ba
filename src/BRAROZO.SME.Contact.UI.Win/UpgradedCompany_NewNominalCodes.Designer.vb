Partial Class UpgradedCompany_NewNominalCodes
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents grdFixedAssets As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents grdPartnerships As Infragistics.Win.UltraWinGrid.UltraGrid

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.grdFixedAssets = New Infragistics.Win.UltraWinGrid.UltraGrid
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.grdPartnerships = New Infragistics.Win.UltraWinGrid.UltraGrid
        Me.cmdOK = New System.Windows.Forms.Button
        CType(Me.grdFixedAssets, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grdPartnerships, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(552, 23)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "A new nominal account sub type has been added for Depreciation 'Charge for Year'." & _
            ""
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 40)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(552, 23)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Below is a list of Fixed Assets and suggested nominal codes for the new charge fo" & _
            "r year accounts."
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'grdFixedAssets
        '
        Me.grdFixedAssets.Location = New System.Drawing.Point(8, 96)
        Me.grdFixedAssets.Name = "grdFixedAssets"
        Me.grdFixedAssets.Size = New System.Drawing.Size(552, 248)
        Me.grdFixedAssets.TabIndex = 2
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 64)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(552, 23)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Please confirm the names for the fixed assets listed."
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(9, 352)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(552, 23)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "Please also confirm the names for the partners listed."
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'grdPartnerships
        '
        Me.grdPartnerships.Location = New System.Drawing.Point(9, 384)
        Me.grdPartnerships.Name = "grdPartnerships"
        Me.grdPartnerships.Size = New System.Drawing.Size(552, 128)
        Me.grdPartnerships.TabIndex = 5
        '
        'cmdOK
        '
        Me.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdOK.Location = New System.Drawing.Point(486, 520)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.TabIndex = 6
        Me.cmdOK.Text = "&OK"
        '
        'UpgradedCompany_NewNominalCodes
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.GhostWhite
        Me.ClientSize = New System.Drawing.Size(570, 552)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.grdPartnerships)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.grdFixedAssets)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Name = "UpgradedCompany_NewNominalCodes"
        Me.Text = "Nominal Account Updates"
        CType(Me.grdFixedAssets, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grdPartnerships, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
