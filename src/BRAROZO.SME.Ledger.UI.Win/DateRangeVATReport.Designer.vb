Partial Public Class DateRangeVATReport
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

    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents DateSelector1 As BRAROZO.SME.Reports.UI.Win.DateSelector

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.DateSelector1 = New BRAROZO.SME.Reports.UI.Win.DateSelector
        Me.SuspendLayout()
        '
        'cmdOK
        '
        Me.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdOK.Location = New System.Drawing.Point(472, 97)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(80, 23)
        Me.cmdOK.TabIndex = 1
        Me.cmdOK.Text = "&OK"
        '
        'cmdCancel
        '
        Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCancel.Location = New System.Drawing.Point(564, 97)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.TabIndex = 2
        Me.cmdCancel.Text = "&Cancel"
        '
        'DateSelector1
        '
        Me.DateSelector1.DockPadding.Bottom = 7
        Me.DateSelector1.DockPadding.Top = 7
        Me.DateSelector1.EndingDate = New Date(CType(0, Long))
        Me.DateSelector1.EndingPeriod = 0
        Me.DateSelector1.HideTransactions = False
        Me.DateSelector1.Location = New System.Drawing.Point(8, 0)
        Me.DateSelector1.Name = "DateSelector1"
        Me.DateSelector1.reportTypeNumber = BRAROZO.SME.Reports.UI.Win.DateSelector.OPT_BUTTONS.BUTTON_DATE_RANGE
        Me.DateSelector1.setAppEngine = Nothing
        Me.DateSelector1.Size = New System.Drawing.Size(632, 96)
        Me.DateSelector1.StartingDate = New Date(CType(0, Long))
        Me.DateSelector1.StartingPeriod = 1
        Me.DateSelector1.TabIndex = 0
        Me.DateSelector1.VATPeriods = False
        '
        'DateRangeVATReport
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.GhostWhite
        Me.ClientSize = New System.Drawing.Size(648, 126)
        Me.Controls.Add(Me.DateSelector1)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DateRangeVATReport"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "VAT Report Date Range"
        Me.ResumeLayout(False)

    End Sub
End Class
