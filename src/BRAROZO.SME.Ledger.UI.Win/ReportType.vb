' Builds a fixed two-option choice in code: one group box fills the control and holds the Detailed
' and Summary radio buttons, which WinForms makes mutually exclusive because they share that
' container. No property reports the choice, so code in the same assembly reads Checked on the
' Friend fields rbDetailed and rbSummary.
Partial Class ReportSelectOptions

    ''' <summary>
    ''' Nominal ledger report type choice; "Detailed" starts checked.
    ''' </summary>
    Public Class ReportType
        Inherits System.Windows.Forms.UserControl

        Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
        Friend WithEvents rbDetailed As System.Windows.Forms.RadioButton
        Friend WithEvents rbSummary As System.Windows.Forms.RadioButton

        Public Sub New()
            MyBase.New()
            Me.GroupBox1 = New System.Windows.Forms.GroupBox
            Me.rbDetailed = New System.Windows.Forms.RadioButton
            Me.rbSummary = New System.Windows.Forms.RadioButton
            ' Layout is held off on both the group box and the control while the children are
            ' added and sized, then resumed at the end without forcing an immediate relayout.
            Me.GroupBox1.SuspendLayout()
            Me.SuspendLayout()
            '
            'GroupBox1
            '
            Me.GroupBox1.Controls.Add(Me.rbSummary)
            Me.GroupBox1.Controls.Add(Me.rbDetailed)
            ' With Dock Fill the box follows the control's size, so its own 200 by 136 matches the
            ' control's size set further down.
            Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
            Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.GroupBox1.Name = "GroupBox1"
            Me.GroupBox1.Size = New System.Drawing.Size(200, 136)
            Me.GroupBox1.TabIndex = 0
            ' The group box takes no tab stop, so Tab moves straight to the radio buttons.
            Me.GroupBox1.TabStop = False
            Me.GroupBox1.Text = "Report Type"
            '
            'rbDetailed
            '
            Me.rbDetailed.Checked = True
            Me.rbDetailed.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.rbDetailed.Location = New System.Drawing.Point(16, 32)
            Me.rbDetailed.Name = "rbDetailed"
            Me.rbDetailed.Size = New System.Drawing.Size(144, 24)
            Me.rbDetailed.TabIndex = 0
            ' rbDetailed is the button checked at start, so it is the tab stop for the pair.
            Me.rbDetailed.TabStop = True
            Me.rbDetailed.Text = "Detailed"
            '
            'rbSummary
            '
            Me.rbSummary.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.rbSummary.Location = New System.Drawing.Point(16, 64)
            Me.rbSummary.Name = "rbSummary"
            Me.rbSummary.Size = New System.Drawing.Size(144, 24)
            Me.rbSummary.TabIndex = 1
            Me.rbSummary.Text = "Summary"
            '
            'ReportType
            '
            Me.Controls.Add(Me.GroupBox1)
            Me.Name = "ReportType"
            Me.Size = New System.Drawing.Size(200, 136)
            Me.GroupBox1.ResumeLayout(False)
            Me.ResumeLayout(False)
        End Sub

    End Class

End Class
