Partial Class SelectVATCode
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents VatCombo1 As BRAROZO.SME.Codes.UI.Win.VATCombo
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblVATDesc As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.VatCombo1 = New BRAROZO.SME.Codes.UI.Win.VATCombo
        Me.lblVATDesc = New System.Windows.Forms.Label
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(296, 20)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Remaining amount will be posted as payment on account."
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'VatCombo1
        '
        Me.VatCombo1.Location = New System.Drawing.Point(8, 72)
        Me.VatCombo1.Name = "VatCombo1"
        Me.VatCombo1.setAppEngine = Nothing
        Me.VatCombo1.Size = New System.Drawing.Size(112, 24)
        Me.VatCombo1.TabIndex = 2
        Me.VatCombo1.VATDescription = Nothing
        '
        'lblVATDesc
        '
        Me.lblVATDesc.Location = New System.Drawing.Point(128, 72)
        Me.lblVATDesc.Name = "lblVATDesc"
        Me.lblVATDesc.Size = New System.Drawing.Size(176, 21)
        Me.lblVATDesc.TabIndex = 3
        Me.lblVATDesc.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.Yes
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.Location = New System.Drawing.Point(144, 104)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.TabIndex = 4
        Me.btnOK.Text = "&OK"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.No
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(229, 104)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "&Cancel"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 40)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(296, 20)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "Please select a VAT code to post it to."
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SelectVATCode
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.GhostWhite
        Me.ClientSize = New System.Drawing.Size(312, 142)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.lblVATDesc)
        Me.Controls.Add(Me.VatCombo1)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SelectVATCode"
        Me.ShowInTaskbar = False
        Me.Text = "Select VAT Code"
        Me.ResumeLayout(False)

    End Sub

End Class
