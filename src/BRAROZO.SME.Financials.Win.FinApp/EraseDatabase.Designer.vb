<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EraseDatabase
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents gbWarnings As System.Windows.Forms.GroupBox
    Friend WithEvents lbWarning2 As System.Windows.Forms.Label
    Friend WithEvents lbWarning1 As System.Windows.Forms.Label
    Friend WithEvents gbEraseTrans As System.Windows.Forms.GroupBox
    Friend WithEvents btnEraseDatabase As System.Windows.Forms.Button
    Friend WithEvents lbNotes As System.Windows.Forms.Label
    Friend WithEvents lbWarning3 As System.Windows.Forms.Label
    Friend WithEvents gbBackupDB As System.Windows.Forms.GroupBox
    Friend WithEvents btnBackupDB As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.gbWarnings = New System.Windows.Forms.GroupBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.lbWarning3 = New System.Windows.Forms.Label
        Me.lbWarning2 = New System.Windows.Forms.Label
        Me.lbWarning1 = New System.Windows.Forms.Label
        Me.gbEraseTrans = New System.Windows.Forms.GroupBox
        Me.btnEraseDatabase = New System.Windows.Forms.Button
        Me.lbNotes = New System.Windows.Forms.Label
        Me.gbBackupDB = New System.Windows.Forms.GroupBox
        Me.btnBackupDB = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.gbWarnings.SuspendLayout()
        Me.gbEraseTrans.SuspendLayout()
        Me.gbBackupDB.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbWarnings
        '
        Me.gbWarnings.Controls.Add(Me.Label2)
        Me.gbWarnings.Controls.Add(Me.lbWarning3)
        Me.gbWarnings.Controls.Add(Me.lbWarning2)
        Me.gbWarnings.Controls.Add(Me.lbWarning1)
        Me.gbWarnings.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.gbWarnings.Location = New System.Drawing.Point(8, 8)
        Me.gbWarnings.Name = "gbWarnings"
        Me.gbWarnings.Size = New System.Drawing.Size(400, 216)
        Me.gbWarnings.TabIndex = 4
        Me.gbWarnings.TabStop = False
        '
        'Label2
        '
        Me.Label2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label2.ForeColor = System.Drawing.Color.Red
        Me.Label2.Location = New System.Drawing.Point(16, 80)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(368, 64)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "This option allows you to delete all of the transactions and account balances wit" & _
            "hout losing your names and addresses, nominal descriptions and category codes. On" & _
            "ly use this as a last resort. If you have only been evaluating this package, but" & _
            " wish to avoid re-entering your addresses, then use this option. It is recommend" & _
            "ed that you backup your database before continuing."
        '
        'lbWarning3
        '
        Me.lbWarning3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbWarning3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbWarning3.Location = New System.Drawing.Point(16, 160)
        Me.lbWarning3.Name = "lbWarning3"
        Me.lbWarning3.Size = New System.Drawing.Size(368, 48)
        Me.lbWarning3.TabIndex = 6
        Me.lbWarning3.Text = "If you choose to continue, any open forms will be closed as the application clear" & _
            "s the database of its transactions. Please be patient while this task is being p" & _
            "erformed."
        '
        'lbWarning2
        '
        Me.lbWarning2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbWarning2.ForeColor = System.Drawing.Color.Red
        Me.lbWarning2.Location = New System.Drawing.Point(16, 40)
        Me.lbWarning2.Name = "lbWarning2"
        Me.lbWarning2.Size = New System.Drawing.Size(368, 40)
        Me.lbWarning2.TabIndex = 5
        Me.lbWarning2.Text = "What you are about to do is VERY DESTRUCTIVE. All existing balances and transactio" & _
            "ns will be erased. "
        '
        'lbWarning1
        '
        Me.lbWarning1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbWarning1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbWarning1.ForeColor = System.Drawing.Color.Red
        Me.lbWarning1.Location = New System.Drawing.Point(16, 16)
        Me.lbWarning1.Name = "lbWarning1"
        Me.lbWarning1.Size = New System.Drawing.Size(368, 16)
        Me.lbWarning1.TabIndex = 4
        Me.lbWarning1.Text = "Warning:"
        '
        'gbEraseTrans
        '
        Me.gbEraseTrans.Controls.Add(Me.btnEraseDatabase)
        Me.gbEraseTrans.Controls.Add(Me.lbNotes)
        Me.gbEraseTrans.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.gbEraseTrans.Location = New System.Drawing.Point(8, 304)
        Me.gbEraseTrans.Name = "gbEraseTrans"
        Me.gbEraseTrans.Size = New System.Drawing.Size(400, 64)
        Me.gbEraseTrans.TabIndex = 5
        Me.gbEraseTrans.TabStop = False
        Me.gbEraseTrans.Text = "Erase transactions"
        '
        'btnEraseDatabase
        '
        Me.btnEraseDatabase.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnEraseDatabase.Location = New System.Drawing.Point(248, 20)
        Me.btnEraseDatabase.Name = "btnEraseDatabase"
        Me.btnEraseDatabase.Size = New System.Drawing.Size(120, 24)
        Me.btnEraseDatabase.TabIndex = 3
        Me.btnEraseDatabase.Text = "Delete transactions"
        '
        'lbNotes
        '
        Me.lbNotes.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbNotes.Location = New System.Drawing.Point(16, 25)
        Me.lbNotes.Name = "lbNotes"
        Me.lbNotes.Size = New System.Drawing.Size(192, 16)
        Me.lbNotes.TabIndex = 2
        Me.lbNotes.Text = "Delete all database transactions"
        '
        'gbBackupDB
        '
        Me.gbBackupDB.Controls.Add(Me.btnBackupDB)
        Me.gbBackupDB.Controls.Add(Me.Label1)
        Me.gbBackupDB.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.gbBackupDB.Location = New System.Drawing.Point(8, 232)
        Me.gbBackupDB.Name = "gbBackupDB"
        Me.gbBackupDB.Size = New System.Drawing.Size(400, 64)
        Me.gbBackupDB.TabIndex = 6
        Me.gbBackupDB.TabStop = False
        Me.gbBackupDB.Text = "Backup database"
        '
        'btnBackupDB
        '
        Me.btnBackupDB.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnBackupDB.Location = New System.Drawing.Point(248, 20)
        Me.btnBackupDB.Name = "btnBackupDB"
        Me.btnBackupDB.Size = New System.Drawing.Size(120, 24)
        Me.btnBackupDB.TabIndex = 3
        Me.btnBackupDB.Text = "Backup database"
        '
        'Label1
        '
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label1.Location = New System.Drawing.Point(16, 26)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(232, 16)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Backup the database (strongly recommended)"
        '
        'EraseDatabase
        '
        Me.Controls.Add(Me.gbBackupDB)
        Me.Controls.Add(Me.gbEraseTrans)
        Me.Controls.Add(Me.gbWarnings)
        Me.Name = "EraseDatabase"
        Me.Size = New System.Drawing.Size(416, 376)
        Me.gbWarnings.ResumeLayout(False)
        Me.gbEraseTrans.ResumeLayout(False)
        Me.gbBackupDB.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
