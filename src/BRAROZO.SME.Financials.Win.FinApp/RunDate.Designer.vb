<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RunDate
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
    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents rbToday As System.Windows.Forms.RadioButton
    Friend WithEvents rbAnotherDate As System.Windows.Forms.RadioButton
    Friend WithEvents rbLastRunDate As System.Windows.Forms.RadioButton
    Friend WithEvents dtRunDate As Infragistics.Win.UltraWinSchedule.UltraCalendarCombo
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DateButton1 As Infragistics.Win.UltraWinSchedule.CalendarCombo.DateButton = New Infragistics.Win.UltraWinSchedule.CalendarCombo.DateButton
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(RunDate))
        Me.cmdSave = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.dtRunDate = New Infragistics.Win.UltraWinSchedule.UltraCalendarCombo
        Me.Label1 = New System.Windows.Forms.Label
        Me.rbToday = New System.Windows.Forms.RadioButton
        Me.rbAnotherDate = New System.Windows.Forms.RadioButton
        Me.rbLastRunDate = New System.Windows.Forms.RadioButton
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        CType(Me.dtRunDate, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdSave
        '
        Me.cmdSave.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdSave.Location = New System.Drawing.Point(117, 128)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.TabIndex = 0
        Me.cmdSave.Text = "&Save"
        '
        'cmdCancel
        '
        Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCancel.Location = New System.Drawing.Point(32, 128)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "&Cancel"
        '
        'dtRunDate
        '
        DateButton1.Caption = "Today"
        Me.dtRunDate.DateButtons.Add(DateButton1)
        Me.dtRunDate.Location = New System.Drawing.Point(72, 8)
        Me.dtRunDate.Name = "dtRunDate"
        Me.dtRunDate.NonAutoSizeHeight = 23
        Me.dtRunDate.Size = New System.Drawing.Size(120, 21)
        Me.dtRunDate.TabIndex = 2
        Me.dtRunDate.Value = resources.GetObject("dtRunDate.Value")
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(56, 23)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Run Date:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'rbToday
        '
        Me.rbToday.Checked = True
        Me.rbToday.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbToday.Location = New System.Drawing.Point(8, 48)
        Me.rbToday.Name = "rbToday"
        Me.rbToday.Size = New System.Drawing.Size(120, 24)
        Me.rbToday.TabIndex = 4
        Me.rbToday.TabStop = True
        Me.rbToday.Text = "Use Today's Date"
        '
        'rbAnotherDate
        '
        Me.rbAnotherDate.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbAnotherDate.Location = New System.Drawing.Point(8, 96)
        Me.rbAnotherDate.Name = "rbAnotherDate"
        Me.rbAnotherDate.Size = New System.Drawing.Size(120, 24)
        Me.rbAnotherDate.TabIndex = 5
        Me.rbAnotherDate.Text = "Use Another Date"
        '
        'rbLastRunDate
        '
        Me.rbLastRunDate.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbLastRunDate.Location = New System.Drawing.Point(8, 72)
        Me.rbLastRunDate.Name = "rbLastRunDate"
        Me.rbLastRunDate.Size = New System.Drawing.Size(120, 24)
        Me.rbLastRunDate.TabIndex = 6
        Me.rbLastRunDate.Text = "Use Last Run Date"
        '
        'RunDate
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.GhostWhite
        Me.ClientSize = New System.Drawing.Size(200, 158)
        Me.Controls.Add(Me.rbLastRunDate)
        Me.Controls.Add(Me.rbAnotherDate)
        Me.Controls.Add(Me.rbToday)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.dtRunDate)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdSave)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "RunDate"
        Me.ShowInTaskbar = False
        Me.Text = "Set Run Date"
        CType(Me.dtRunDate, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
