<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VATPeriodEnd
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
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents optDraft As System.Windows.Forms.RadioButton
    Friend WithEvents optFinal As System.Windows.Forms.RadioButton
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents dteVATPE As Infragistics.Win.UltraWinEditors.UltraDateTimeEditor
    Friend WithEvents btnPrint As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.dteVATPE = New Infragistics.Win.UltraWinEditors.UltraDateTimeEditor
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.optFinal = New System.Windows.Forms.RadioButton
        Me.optDraft = New System.Windows.Forms.RadioButton
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnPrint = New System.Windows.Forms.Button
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        CType(Me.dteVATPE, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'dteVATPE
        '
        Me.dteVATPE.Location = New System.Drawing.Point(24, 24)
        Me.dteVATPE.Name = "dteVATPE"
        Me.dteVATPE.Size = New System.Drawing.Size(152, 21)
        Me.dteVATPE.TabIndex = 0
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.optFinal)
        Me.GroupBox1.Controls.Add(Me.optDraft)
        Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox1.Location = New System.Drawing.Point(24, 32)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(184, 80)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "VAT Period Type"
        '
        'optFinal
        '
        Me.optFinal.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optFinal.Location = New System.Drawing.Point(24, 48)
        Me.optFinal.Name = "optFinal"
        Me.optFinal.Size = New System.Drawing.Size(136, 16)
        Me.optFinal.TabIndex = 1
        Me.optFinal.Text = "Final"
        '
        'optDraft
        '
        Me.optDraft.Checked = True
        Me.optDraft.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optDraft.Location = New System.Drawing.Point(24, 24)
        Me.optDraft.Name = "optDraft"
        Me.optDraft.Size = New System.Drawing.Size(128, 16)
        Me.optDraft.TabIndex = 0
        Me.optDraft.TabStop = True
        Me.optDraft.Text = "Draft"
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.Location = New System.Drawing.Point(384, 456)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(128, 24)
        Me.btnOK.TabIndex = 3
        Me.btnOK.Text = "Perform Period End"
        '
        'btnPrint
        '
        Me.btnPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPrint.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnPrint.Location = New System.Drawing.Point(272, 456)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(104, 24)
        Me.btnPrint.TabIndex = 2
        Me.btnPrint.Text = "Print Reports"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.dteVATPE)
        Me.GroupBox2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox2.Location = New System.Drawing.Point(224, 32)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(200, 80)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "VAT Period End Date"
        '
        'VATPeriodEnd
        '
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.btnPrint)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.GroupBox1)
        Me.Name = "VATPeriodEnd"
        Me.Size = New System.Drawing.Size(520, 488)
        CType(Me.dteVATPE, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
