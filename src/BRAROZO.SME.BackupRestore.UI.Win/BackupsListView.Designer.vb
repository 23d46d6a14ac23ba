Partial Class BackupsListView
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

    Friend WithEvents lvPrevBackups As System.Windows.Forms.ListView
    Friend WithEvents FilePath As System.Windows.Forms.ColumnHeader
    Friend WithEvents FileName As System.Windows.Forms.ColumnHeader
    Friend WithEvents FileSize As System.Windows.Forms.ColumnHeader
    Friend WithEvents Missing As System.Windows.Forms.ColumnHeader
    Friend WithEvents CreationDate As System.Windows.Forms.ColumnHeader
    Friend WithEvents FileCompanyName As System.Windows.Forms.ColumnHeader

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lvPrevBackups = New System.Windows.Forms.ListView()
        Me.CreationDate = New System.Windows.Forms.ColumnHeader()
        Me.FileCompanyName = New System.Windows.Forms.ColumnHeader()
        Me.FilePath = New System.Windows.Forms.ColumnHeader()
        Me.FileName = New System.Windows.Forms.ColumnHeader()
        Me.FileSize = New System.Windows.Forms.ColumnHeader()
        Me.Missing = New System.Windows.Forms.ColumnHeader()
        Me.SuspendLayout()
        '
        'lvPrevBackups
        '
        Me.lvPrevBackups.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.CreationDate, Me.FileCompanyName, Me.FilePath, Me.FileName, Me.FileSize, Me.Missing})
        Me.lvPrevBackups.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvPrevBackups.FullRowSelect = True
        Me.lvPrevBackups.Location = New System.Drawing.Point(0, 0)
        Me.lvPrevBackups.MultiSelect = False
        Me.lvPrevBackups.Name = "lvPrevBackups"
        Me.lvPrevBackups.Size = New System.Drawing.Size(296, 208)
        Me.lvPrevBackups.TabIndex = 1
        Me.lvPrevBackups.View = System.Windows.Forms.View.Details
        '
        'CreationDate
        '
        Me.CreationDate.Text = "Creation Date"
        '
        'FileCompanyName
        '
        Me.FileCompanyName.Text = "Company Name"
        '
        'FilePath
        '
        Me.FilePath.Text = "File Path"
        '
        'FileName
        '
        Me.FileName.Text = "File Name"
        '
        'FileSize
        '
        Me.FileSize.Text = "File Size"
        '
        'Missing
        '
        Me.Missing.Text = "Moved/Overwritten"
        '
        'BackupsListView
        '
        Me.Controls.Add(Me.lvPrevBackups)
        Me.Name = "BackupsListView"
        Me.Size = New System.Drawing.Size(296, 208)
        Me.ResumeLayout(False)

    End Sub

End Class
