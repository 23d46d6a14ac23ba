<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Backup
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents btnBrowse As System.Windows.Forms.Button
    Friend WithEvents txtDestination As System.Windows.Forms.TextBox
    Friend WithEvents btnBackup As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lbPathFilename As System.Windows.Forms.Label
    Friend WithEvents lbDBFile As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents txtCurrentDatabase As System.Windows.Forms.TextBox
    Friend WithEvents BackupsListView1 As BRAROZO.SME.BackupRestore.UI.Win.BackupsListView
    Friend WithEvents txtCompanyName As System.Windows.Forms.TextBox
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.btnBrowse = New System.Windows.Forms.Button
        Me.txtDestination = New System.Windows.Forms.TextBox
        Me.btnBackup = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.txtCompanyName = New System.Windows.Forms.TextBox
        Me.lbDBFile = New System.Windows.Forms.Label
        Me.txtCurrentDatabase = New System.Windows.Forms.TextBox
        Me.lbPathFilename = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.BackupsListView1 = New BRAROZO.SME.BackupRestore.UI.Win.BackupsListView
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnBrowse
        '
        Me.btnBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnBrowse.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnBrowse.Location = New System.Drawing.Point(704, 104)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.Size = New System.Drawing.Size(64, 24)
        Me.btnBrowse.TabIndex = 5
        Me.btnBrowse.Text = "Browse"
        '
        'txtDestination
        '
        Me.txtDestination.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDestination.Location = New System.Drawing.Point(16, 104)
        Me.txtDestination.Name = "txtDestination"
        Me.txtDestination.Size = New System.Drawing.Size(680, 20)
        Me.txtDestination.TabIndex = 4
        Me.txtDestination.Text = ""
        '
        'btnBackup
        '
        Me.btnBackup.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnBackup.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnBackup.Location = New System.Drawing.Point(704, 136)
        Me.btnBackup.Name = "btnBackup"
        Me.btnBackup.Size = New System.Drawing.Size(64, 24)
        Me.btnBackup.TabIndex = 6
        Me.btnBackup.Text = "&Backup"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtCompanyName)
        Me.GroupBox1.Controls.Add(Me.lbDBFile)
        Me.GroupBox1.Controls.Add(Me.txtCurrentDatabase)
        Me.GroupBox1.Controls.Add(Me.lbPathFilename)
        Me.GroupBox1.Controls.Add(Me.btnBackup)
        Me.GroupBox1.Controls.Add(Me.btnBrowse)
        Me.GroupBox1.Controls.Add(Me.txtDestination)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.HelpProvider1.SetHelpKeyword(Me.GroupBox1, "backup_database.htm")
        Me.HelpProvider1.SetHelpNavigator(Me.GroupBox1, System.Windows.Forms.HelpNavigator.Topic)
        Me.HelpProvider1.SetHelpString(Me.GroupBox1, "true")
        Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.HelpProvider1.SetShowHelp(Me.GroupBox1, True)
        Me.GroupBox1.Size = New System.Drawing.Size(780, 176)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Backup location "
        '
        'txtCompanyName
        '
        Me.txtCompanyName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCompanyName.Enabled = False
        Me.txtCompanyName.Location = New System.Drawing.Point(448, 48)
        Me.txtCompanyName.Name = "txtCompanyName"
        Me.txtCompanyName.ReadOnly = True
        Me.txtCompanyName.Size = New System.Drawing.Size(248, 20)
        Me.txtCompanyName.TabIndex = 7
        Me.txtCompanyName.TabStop = False
        Me.txtCompanyName.Text = ""
        '
        'lbDBFile
        '
        Me.lbDBFile.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbDBFile.Location = New System.Drawing.Point(16, 24)
        Me.lbDBFile.Name = "lbDBFile"
        Me.lbDBFile.Size = New System.Drawing.Size(216, 20)
        Me.lbDBFile.TabIndex = 0
        Me.lbDBFile.Text = "Current database:"
        Me.lbDBFile.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtCurrentDatabase
        '
        Me.txtCurrentDatabase.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCurrentDatabase.Enabled = False
        Me.txtCurrentDatabase.Location = New System.Drawing.Point(16, 48)
        Me.txtCurrentDatabase.Name = "txtCurrentDatabase"
        Me.txtCurrentDatabase.Size = New System.Drawing.Size(420, 20)
        Me.txtCurrentDatabase.TabIndex = 1
        Me.txtCurrentDatabase.Text = ""
        '
        'lbPathFilename
        '
        Me.lbPathFilename.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbPathFilename.Location = New System.Drawing.Point(16, 80)
        Me.lbPathFilename.Name = "lbPathFilename"
        Me.lbPathFilename.Size = New System.Drawing.Size(248, 20)
        Me.lbPathFilename.TabIndex = 3
        Me.lbPathFilename.Text = "Enter the location and filename of the backup:"
        Me.lbPathFilename.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.BackupsListView1)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.HelpProvider1.SetHelpKeyword(Me.GroupBox2, "backup_database.htm")
        Me.HelpProvider1.SetHelpNavigator(Me.GroupBox2, System.Windows.Forms.HelpNavigator.Topic)
        Me.HelpProvider1.SetHelpString(Me.GroupBox2, "true")
        Me.GroupBox2.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox2.Name = "GroupBox2"
        Me.HelpProvider1.SetShowHelp(Me.GroupBox2, True)
        Me.GroupBox2.Size = New System.Drawing.Size(780, 248)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Backup history"
        '
        'BackupsListView1
        '
        Me.BackupsListView1.AllowRestore = False
        Me.BackupsListView1.AppEngine = Nothing
        Me.BackupsListView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BackupsListView1.Location = New System.Drawing.Point(3, 16)
        Me.BackupsListView1.Name = "BackupsListView1"
        Me.BackupsListView1.pMDIParent = Nothing
        Me.BackupsListView1.Size = New System.Drawing.Size(774, 229)
        Me.BackupsListView1.TabIndex = 0
        Me.BackupsListView1.WindowsManager = Nothing
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Panel4)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(780, 436)
        Me.Panel1.TabIndex = 2
        '
        'Panel4
        '
        Me.Panel4.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel4.Controls.Add(Me.GroupBox2)
        Me.Panel4.Location = New System.Drawing.Point(0, 0)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(780, 248)
        Me.Panel4.TabIndex = 2
        '
        'Panel2
        '
        Me.Panel2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel2.Controls.Add(Me.Panel3)
        Me.Panel2.Controls.Add(Me.Panel1)
        Me.Panel2.Location = New System.Drawing.Point(10, 10)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(780, 436)
        Me.Panel2.TabIndex = 3
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.GroupBox1)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel3.Location = New System.Drawing.Point(0, 260)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(780, 176)
        Me.Panel3.TabIndex = 3
        '
        'Backup
        '
        Me.Controls.Add(Me.Panel2)
        Me.Name = "Backup"
        Me.Size = New System.Drawing.Size(800, 456)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
