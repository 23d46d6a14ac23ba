Partial Class ContactsListView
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

    Friend WithEvents lvCustList As System.Windows.Forms.ListView
    Friend WithEvents colContactCode As System.Windows.Forms.ColumnHeader
    Friend WithEvents colName As System.Windows.Forms.ColumnHeader
    Friend WithEvents colTel As System.Windows.Forms.ColumnHeader

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lvCustList = New System.Windows.Forms.ListView
        Me.colContactCode = New System.Windows.Forms.ColumnHeader
        Me.colName = New System.Windows.Forms.ColumnHeader
        Me.colTel = New System.Windows.Forms.ColumnHeader
        Me.SuspendLayout()
        '
        'lvCustList
        '
        Me.lvCustList.AllowColumnReorder = True
        Me.lvCustList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colContactCode, Me.colName, Me.colTel})
        Me.lvCustList.FullRowSelect = True
        Me.lvCustList.Location = New System.Drawing.Point(0, 0)
        Me.lvCustList.Name = "lvCustList"
        Me.lvCustList.Size = New System.Drawing.Size(240, 320)
        Me.lvCustList.TabIndex = 2
        Me.lvCustList.View = System.Windows.Forms.View.Details
        '
        'colContactCode
        '
        Me.colContactCode.Text = "Code"
        '
        'colName
        '
        Me.colName.Text = "Name"
        '
        'colTel
        '
        Me.colTel.Text = ""
        Me.colTel.Width = 0
        '
        'ContactsListView
        '
        Me.Controls.Add(Me.lvCustList)
        Me.Name = "ContactsListView"
        Me.Size = New System.Drawing.Size(304, 328)
        Me.ResumeLayout(False)

    End Sub

End Class
