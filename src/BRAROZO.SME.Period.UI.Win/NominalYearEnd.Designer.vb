<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class NominalYearEnd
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
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents lblYearStart As System.Windows.Forms.Label
    Friend WithEvents lblYearEnd As System.Windows.Forms.Label
    Friend WithEvents tabAdjustments As System.Windows.Forms.TabControl
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnPrint As System.Windows.Forms.Button
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.optFinal = New System.Windows.Forms.RadioButton
        Me.optDraft = New System.Windows.Forms.RadioButton
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.lblYearStart = New System.Windows.Forms.Label
        Me.lblYearEnd = New System.Windows.Forms.Label
        Me.tabAdjustments = New System.Windows.Forms.TabControl
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnPrint = New System.Windows.Forms.Button
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.optFinal)
        Me.GroupBox1.Controls.Add(Me.optDraft)
        Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox1.Location = New System.Drawing.Point(24, 16)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(184, 80)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Year End Type"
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
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.lblYearStart)
        Me.GroupBox2.Controls.Add(Me.lblYearEnd)
        Me.GroupBox2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox2.Location = New System.Drawing.Point(224, 16)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(288, 80)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Financial Year"
        '
        'lblYearStart
        '
        Me.lblYearStart.Location = New System.Drawing.Point(24, 24)
        Me.lblYearStart.Name = "lblYearStart"
        Me.lblYearStart.Size = New System.Drawing.Size(240, 16)
        Me.lblYearStart.TabIndex = 0
        '
        'lblYearEnd
        '
        Me.lblYearEnd.Location = New System.Drawing.Point(24, 48)
        Me.lblYearEnd.Name = "lblYearEnd"
        Me.lblYearEnd.Size = New System.Drawing.Size(240, 16)
        Me.lblYearEnd.TabIndex = 1
        '
        'tabAdjustments
        '
        Me.tabAdjustments.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tabAdjustments.Location = New System.Drawing.Point(24, 112)
        Me.tabAdjustments.Name = "tabAdjustments"
        Me.tabAdjustments.Size = New System.Drawing.Size(616, 328)
        Me.tabAdjustments.TabIndex = 2
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.Location = New System.Drawing.Point(512, 456)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(128, 24)
        Me.btnOK.TabIndex = 4
        Me.btnOK.Text = "Perform Year End"
        '
        'btnPrint
        '
        Me.btnPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPrint.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnPrint.Location = New System.Drawing.Point(400, 456)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(104, 24)
        Me.btnPrint.TabIndex = 3
        Me.btnPrint.Text = "Print Reports"
        '
        'NominalYearEnd
        '
        Me.Controls.Add(Me.tabAdjustments)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.btnPrint)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.GroupBox1)
        Me.Name = "NominalYearEnd"
        Me.Size = New System.Drawing.Size(648, 488)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
