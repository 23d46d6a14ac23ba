Partial Class StockOverview
    Inherits System.Windows.Forms.UserControl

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

    Friend WithEvents OverviewHeader1 As BRAROZO.SME.UI.Win.ExtendedControlsVB.OverviewHeader
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.OverviewHeader1 = New BRAROZO.SME.UI.Win.ExtendedControlsVB.OverviewHeader
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.SuspendLayout()
        '
        'OverviewHeader1
        '
        Me.OverviewHeader1.BackColor = System.Drawing.SystemColors.Control
        Me.OverviewHeader1.Dock = System.Windows.Forms.DockStyle.Top
        Me.OverviewHeader1.DockPadding.Bottom = 5
        Me.OverviewHeader1.DockPadding.Right = 8
        Me.OverviewHeader1.DockPadding.Top = 5
        Me.OverviewHeader1.HeaderStyle = BRAROZO.SME.UI.Win.ExtendedControlsVB.HeaderStyle.Overview
        Me.OverviewHeader1.Image = Nothing
        Me.OverviewHeader1.Location = New System.Drawing.Point(0, 0)
        Me.OverviewHeader1.Name = "OverviewHeader1"
        Me.OverviewHeader1.Size = New System.Drawing.Size(552, 24)
        Me.OverviewHeader1.TabIndex = 0
        Me.OverviewHeader1.Text = "OverviewHeader1"
        '
        'StockOverview
        '
        Me.Controls.Add(Me.OverviewHeader1)
        Me.HelpProvider1.SetHelpKeyword(Me, "stock_overview.htm")
        Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.Name = "StockOverview"
        Me.Size = New System.Drawing.Size(552, 200)
        Me.ResumeLayout(False)

    End Sub

End Class
