Partial Class RegisterCompany
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents btnBrowse As System.Windows.Forms.Button
    Friend WithEvents txtPathFilename As System.Windows.Forms.TextBox
    Friend WithEvents lbPathFilename As System.Windows.Forms.Label
    Friend WithEvents btnRegisterCompany As System.Windows.Forms.Button
    Friend WithEvents cbLoadCompany As System.Windows.Forms.CheckBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents btnBrowseNewLoc As System.Windows.Forms.Button
    Friend WithEvents txtNewPathFilename As System.Windows.Forms.TextBox
    Friend WithEvents lblNewPathFileName As System.Windows.Forms.Label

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

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.btnBrowse = New System.Windows.Forms.Button
        Me.txtPathFilename = New System.Windows.Forms.TextBox
        Me.lbPathFilename = New System.Windows.Forms.Label
        Me.btnRegisterCompany = New System.Windows.Forms.Button
        Me.cbLoadCompany = New System.Windows.Forms.CheckBox
        Me.Button1 = New System.Windows.Forms.Button
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.btnBrowseNewLoc = New System.Windows.Forms.Button
        Me.txtNewPathFilename = New System.Windows.Forms.TextBox
        Me.lblNewPathFileName = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'btnBrowse
        '
        Me.btnBrowse.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.HelpProvider1.SetHelpKeyword(Me.btnBrowse, "upgrade_company.htm")
        Me.HelpProvider1.SetHelpNavigator(Me.btnBrowse, System.Windows.Forms.HelpNavigator.Topic)
        Me.HelpProvider1.SetHelpString(Me.btnBrowse, "true")
        Me.btnBrowse.Location = New System.Drawing.Point(544, 40)
        Me.btnBrowse.Name = "btnBrowse"
        Me.HelpProvider1.SetShowHelp(Me.btnBrowse, True)
        Me.btnBrowse.Size = New System.Drawing.Size(64, 24)
        Me.btnBrowse.TabIndex = 2
        Me.btnBrowse.Text = "Browse"
        '
        'txtPathFilename
        '
        Me.HelpProvider1.SetHelpKeyword(Me.txtPathFilename, "upgrade_company.htm")
        Me.HelpProvider1.SetHelpNavigator(Me.txtPathFilename, System.Windows.Forms.HelpNavigator.Topic)
        Me.HelpProvider1.SetHelpString(Me.txtPathFilename, "true")
        Me.txtPathFilename.Location = New System.Drawing.Point(16, 40)
        Me.txtPathFilename.Name = "txtPathFilename"
        Me.HelpProvider1.SetShowHelp(Me.txtPathFilename, True)
        Me.txtPathFilename.Size = New System.Drawing.Size(522, 20)
        Me.txtPathFilename.TabIndex = 1
        Me.txtPathFilename.Text = ""
        '
        'lbPathFilename
        '
        Me.lbPathFilename.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.HelpProvider1.SetHelpKeyword(Me.lbPathFilename, "upgrade_company.htm")
        Me.HelpProvider1.SetHelpNavigator(Me.lbPathFilename, System.Windows.Forms.HelpNavigator.Topic)
        Me.HelpProvider1.SetHelpString(Me.lbPathFilename, "true")
        Me.lbPathFilename.Location = New System.Drawing.Point(16, 16)
        Me.lbPathFilename.Name = "lbPathFilename"
        Me.HelpProvider1.SetShowHelp(Me.lbPathFilename, True)
        Me.lbPathFilename.Size = New System.Drawing.Size(496, 20)
        Me.lbPathFilename.TabIndex = 0
        Me.lbPathFilename.Text = "Browse to the location of the company database you want to upgrade."
        Me.lbPathFilename.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnRegisterCompany
        '
        Me.btnRegisterCompany.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.HelpProvider1.SetHelpKeyword(Me.btnRegisterCompany, "upgrade_company.htm")
        Me.HelpProvider1.SetHelpNavigator(Me.btnRegisterCompany, System.Windows.Forms.HelpNavigator.Topic)
        Me.HelpProvider1.SetHelpString(Me.btnRegisterCompany, "true")
        Me.btnRegisterCompany.Location = New System.Drawing.Point(408, 128)
        Me.btnRegisterCompany.Name = "btnRegisterCompany"
        Me.HelpProvider1.SetShowHelp(Me.btnRegisterCompany, True)
        Me.btnRegisterCompany.Size = New System.Drawing.Size(96, 24)
        Me.btnRegisterCompany.TabIndex = 7
        Me.btnRegisterCompany.Text = "&OK"
        '
        'cbLoadCompany
        '
        Me.cbLoadCompany.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.HelpProvider1.SetHelpKeyword(Me.cbLoadCompany, "upgrade_company.htm")
        Me.HelpProvider1.SetHelpNavigator(Me.cbLoadCompany, System.Windows.Forms.HelpNavigator.Topic)
        Me.HelpProvider1.SetHelpString(Me.cbLoadCompany, "true")
        Me.cbLoadCompany.Location = New System.Drawing.Point(16, 128)
        Me.cbLoadCompany.Name = "cbLoadCompany"
        Me.HelpProvider1.SetShowHelp(Me.cbLoadCompany, True)
        Me.cbLoadCompany.Size = New System.Drawing.Size(304, 20)
        Me.cbLoadCompany.TabIndex = 6
        Me.cbLoadCompany.Text = "Load up the company"
        Me.cbLoadCompany.Visible = False
        '
        'Button1
        '
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.HelpProvider1.SetHelpKeyword(Me.Button1, "upgrade_company.htm")
        Me.HelpProvider1.SetHelpNavigator(Me.Button1, System.Windows.Forms.HelpNavigator.Topic)
        Me.HelpProvider1.SetHelpString(Me.Button1, "true")
        Me.Button1.Location = New System.Drawing.Point(512, 128)
        Me.Button1.Name = "Button1"
        Me.HelpProvider1.SetShowHelp(Me.Button1, True)
        Me.Button1.Size = New System.Drawing.Size(96, 24)
        Me.Button1.TabIndex = 8
        Me.Button1.Text = "&Cancel"
        '
        'btnBrowseNewLoc
        '
        Me.btnBrowseNewLoc.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.HelpProvider1.SetHelpKeyword(Me.btnBrowseNewLoc, "upgrade_company.htm")
        Me.HelpProvider1.SetHelpNavigator(Me.btnBrowseNewLoc, System.Windows.Forms.HelpNavigator.Topic)
        Me.HelpProvider1.SetHelpString(Me.btnBrowseNewLoc, "true")
        Me.btnBrowseNewLoc.Location = New System.Drawing.Point(544, 96)
        Me.btnBrowseNewLoc.Name = "btnBrowseNewLoc"
        Me.HelpProvider1.SetShowHelp(Me.btnBrowseNewLoc, True)
        Me.btnBrowseNewLoc.Size = New System.Drawing.Size(64, 24)
        Me.btnBrowseNewLoc.TabIndex = 5
        Me.btnBrowseNewLoc.Text = "Browse"
        '
        'txtNewPathFilename
        '
        Me.HelpProvider1.SetHelpKeyword(Me.txtNewPathFilename, "upgrade_company.htm")
        Me.HelpProvider1.SetHelpNavigator(Me.txtNewPathFilename, System.Windows.Forms.HelpNavigator.Topic)
        Me.HelpProvider1.SetHelpString(Me.txtNewPathFilename, "true")
        Me.txtNewPathFilename.Location = New System.Drawing.Point(16, 96)
        Me.txtNewPathFilename.Name = "txtNewPathFilename"
        Me.HelpProvider1.SetShowHelp(Me.txtNewPathFilename, True)
        Me.txtNewPathFilename.Size = New System.Drawing.Size(522, 20)
        Me.txtNewPathFilename.TabIndex = 4
        Me.txtNewPathFilename.Text = ""
        '
        'lblNewPathFileName
        '
        Me.lblNewPathFileName.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.HelpProvider1.SetHelpKeyword(Me.lblNewPathFileName, "upgrade_company.htm")
        Me.HelpProvider1.SetHelpNavigator(Me.lblNewPathFileName, System.Windows.Forms.HelpNavigator.Topic)
        Me.HelpProvider1.SetHelpString(Me.lblNewPathFileName, "true")
        Me.lblNewPathFileName.Location = New System.Drawing.Point(16, 72)
        Me.lblNewPathFileName.Name = "lblNewPathFileName"
        Me.HelpProvider1.SetShowHelp(Me.lblNewPathFileName, True)
        Me.lblNewPathFileName.Size = New System.Drawing.Size(496, 20)
        Me.lblNewPathFileName.TabIndex = 3
        Me.lblNewPathFileName.Text = "Browse to the location of where the company database is to be upgraded."
        Me.lblNewPathFileName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'RegisterCompany
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.GhostWhite
        Me.ClientSize = New System.Drawing.Size(616, 160)
        Me.Controls.Add(Me.btnBrowseNewLoc)
        Me.Controls.Add(Me.txtNewPathFilename)
        Me.Controls.Add(Me.lblNewPathFileName)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.cbLoadCompany)
        Me.Controls.Add(Me.btnBrowse)
        Me.Controls.Add(Me.txtPathFilename)
        Me.Controls.Add(Me.lbPathFilename)
        Me.Controls.Add(Me.btnRegisterCompany)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "RegisterCompany"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Upgrade Company"
        Me.ResumeLayout(False)

    End Sub

End Class
