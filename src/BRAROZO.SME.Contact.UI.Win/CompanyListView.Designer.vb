Partial Class CompanyListView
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

    Friend WithEvents lvCompanyList As System.Windows.Forms.ListView

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents colTel As System.Windows.Forms.ColumnHeader
    Friend WithEvents colCompanyName As System.Windows.Forms.ColumnHeader
    Friend WithEvents colPath As System.Windows.Forms.ColumnHeader
    Friend WithEvents SaveFile As System.Windows.Forms.SaveFileDialog
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lvCompanyList = New System.Windows.Forms.ListView
        Me.colCompanyName = New System.Windows.Forms.ColumnHeader
        Me.colPath = New System.Windows.Forms.ColumnHeader
        Me.colTel = New System.Windows.Forms.ColumnHeader
        Me.SaveFile = New System.Windows.Forms.SaveFileDialog
        Me.SuspendLayout()
        '
        'lvCompanyList
        '
        Me.lvCompanyList.AllowColumnReorder = True
        Me.lvCompanyList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colCompanyName, Me.colPath, Me.colTel})
        Me.lvCompanyList.FullRowSelect = True
        Me.lvCompanyList.Location = New System.Drawing.Point(0, 0)
        Me.lvCompanyList.Name = "lvCompanyList"
        Me.lvCompanyList.Size = New System.Drawing.Size(240, 320)
        Me.lvCompanyList.TabIndex = 2
        Me.lvCompanyList.View = System.Windows.Forms.View.Details
        '
        'colCompanyName
        '
        Me.colCompanyName.Text = "Name"
        '
        'colPath
        '
        Me.colPath.Text = "Filename"
        '
        'colTel
        '
        Me.colTel.Text = ""
        Me.colTel.Width = 0
        '
        'SaveFile
        '
        Me.SaveFile.Title = "Select the name and directory of the new datafile"
        '
        'CompanyListView
        '
        Me.Controls.Add(Me.lvCompanyList)
        Me.Name = "CompanyListView"
        Me.Size = New System.Drawing.Size(304, 328)
        Me.ResumeLayout(False)

    End Sub

End Class
