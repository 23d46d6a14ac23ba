Imports BRAROZO.SME.Controls.Extended
Partial Public Class StartingInvoiceNumber
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents lbNote As System.Windows.Forms.Label
    Friend WithEvents StartInvoiceNumber As BRAROZO.SME.Controls.Extended.NumberBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.StartInvoiceNumber = New BRAROZO.SME.Controls.Extended.NumberBox
        Me.lbNote = New System.Windows.Forms.Label
        Me.btnOK = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'StartInvoiceNumber
        '
        Me.StartInvoiceNumber.ErrorString = "Invalid number - must be numbers (1-9)"
        Me.StartInvoiceNumber.LeadingZeros = 0
        Me.StartInvoiceNumber.Location = New System.Drawing.Point(16, 64)
        Me.StartInvoiceNumber.MaxLength = 9
        Me.StartInvoiceNumber.Name = "StartInvoiceNumber"
        Me.StartInvoiceNumber.NullText = "0"
        Me.StartInvoiceNumber.Size = New System.Drawing.Size(200, 20)
        Me.StartInvoiceNumber.TabIndex = 0
        Me.StartInvoiceNumber.Text = "0"
        '
        'lbNote
        '
        Me.lbNote.Location = New System.Drawing.Point(16, 8)
        Me.lbNote.Name = "lbNote"
        Me.lbNote.Size = New System.Drawing.Size(344, 56)
        Me.lbNote.TabIndex = 1
        Me.lbNote.Text = "You must enter a starting Invoice Number. After this all Trading && Service Invoi" & _
        "ces will be automatically assigned a number sequentially which cannot be changed" & _
        "."
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.Location = New System.Drawing.Point(248, 64)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(88, 24)
        Me.btnOK.TabIndex = 2
        Me.btnOK.Text = "OK"
        '
        'StartingInvoiceNumber
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(352, 102)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.lbNote)
        Me.Controls.Add(Me.StartInvoiceNumber)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "StartingInvoiceNumber"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Invoice Number"
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
