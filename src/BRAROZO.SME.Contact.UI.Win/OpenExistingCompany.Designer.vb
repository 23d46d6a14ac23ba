Partial Class OpenExistingCompany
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

    Friend WithEvents CompCre7Panel As System.Windows.Forms.Panel
    Friend WithEvents btnBrowse As System.Windows.Forms.Button
    Friend WithEvents txtPathFilename As System.Windows.Forms.TextBox
    Friend WithEvents lbPathFilename As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.CompCre7Panel = New System.Windows.Forms.Panel
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnBrowse = New System.Windows.Forms.Button
        Me.txtPathFilename = New System.Windows.Forms.TextBox
        Me.lbPathFilename = New System.Windows.Forms.Label
        Me.btnOK = New System.Windows.Forms.Button
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.CompCre7Panel.SuspendLayout()
        Me.SuspendLayout()
        '
        'CompCre7Panel
        '
        Me.CompCre7Panel.Controls.Add(Me.btnCancel)
        Me.CompCre7Panel.Controls.Add(Me.btnBrowse)
        Me.CompCre7Panel.Controls.Add(Me.txtPathFilename)
        Me.CompCre7Panel.Controls.Add(Me.lbPathFilename)
        Me.CompCre7Panel.Controls.Add(Me.btnOK)
        Me.CompCre7Panel.Location = New System.Drawing.Point(0, 0)
        Me.CompCre7Panel.Name = "CompCre7Panel"
        Me.CompCre7Panel.Size = New System.Drawing.Size(616, 128)
        Me.CompCre7Panel.TabIndex = 0
        '
        'btnCancel
        '
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.HelpProvider1.SetHelpKeyword(Me.btnCancel, "open_company_from_file.htm")
        Me.HelpProvider1.SetHelpNavigator(Me.btnCancel, System.Windows.Forms.HelpNavigator.Topic)
        Me.HelpProvider1.SetHelpString(Me.btnCancel, "true")
        Me.btnCancel.Location = New System.Drawing.Point(512, 72)
        Me.btnCancel.Name = "btnCancel"
        Me.HelpProvider1.SetShowHelp(Me.btnCancel, True)
        Me.btnCancel.Size = New System.Drawing.Size(96, 24)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "&Cancel"
        '
        'btnBrowse
        '
        Me.btnBrowse.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.HelpProvider1.SetHelpKeyword(Me.btnBrowse, "open_company_from_file.htm")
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
        Me.HelpProvider1.SetHelpKeyword(Me.txtPathFilename, "open_company_from_file.htm")
        Me.HelpProvider1.SetHelpNavigator(Me.txtPathFilename, System.Windows.Forms.HelpNavigator.Topic)
        Me.HelpProvider1.SetHelpString(Me.txtPathFilename, "true")
        Me.txtPathFilename.Location = New System.Drawing.Point(16, 40)
        Me.txtPathFilename.Name = "txtPathFilename"
        Me.HelpProvider1.SetShowHelp(Me.txtPathFilename, True)
        Me.txtPathFilename.Size = New System.Drawing.Size(520, 20)
        Me.txtPathFilename.TabIndex = 1
        Me.txtPathFilename.Text = ""
        '
        'lbPathFilename
        '
        Me.lbPathFilename.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.HelpProvider1.SetHelpKeyword(Me.lbPathFilename, "open_company_from_file.htm")
        Me.HelpProvider1.SetHelpNavigator(Me.lbPathFilename, System.Windows.Forms.HelpNavigator.Topic)
        Me.HelpProvider1.SetHelpString(Me.lbPathFilename, "true")
        Me.lbPathFilename.Location = New System.Drawing.Point(16, 16)
        Me.lbPathFilename.Name = "lbPathFilename"
        Me.HelpProvider1.SetShowHelp(Me.lbPathFilename, True)
        Me.lbPathFilename.Size = New System.Drawing.Size(496, 20)
        Me.lbPathFilename.TabIndex = 0
        Me.lbPathFilename.Text = "Please type in the location of the database file you want to open or search via t" & _
        "he 'Browse' button."
        Me.lbPathFilename.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnOK
        '
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.HelpProvider1.SetHelpKeyword(Me.btnOK, "open_company_from_file.htm")
        Me.HelpProvider1.SetHelpNavigator(Me.btnOK, System.Windows.Forms.HelpNavigator.Topic)
        Me.HelpProvider1.SetHelpString(Me.btnOK, "true")
        Me.btnOK.Location = New System.Drawing.Point(408, 72)
        Me.btnOK.Name = "btnOK"
        Me.HelpProvider1.SetShowHelp(Me.btnOK, True)
        Me.btnOK.Size = New System.Drawing.Size(96, 24)
        Me.btnOK.TabIndex = 3
        Me.btnOK.Text = "&OK"
        '
        'OpenExistingCompany
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.GhostWhite
        Me.ClientSize = New System.Drawing.Size(616, 110)
        Me.Controls.Add(Me.CompCre7Panel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "OpenExistingCompany"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Open Existing Company"
        Me.CompCre7Panel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
