Partial Class Selector
    Inherits System.Windows.Forms.UserControl

#Region " Windows Form Designer generated code "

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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Public WithEvents txtCode As System.Windows.Forms.TextBox
    Public WithEvents txtDescription As System.Windows.Forms.TextBox
    Public WithEvents grpSearch As System.Windows.Forms.GroupBox
    Public WithEvents lblCode As System.Windows.Forms.Label
    Public WithEvents lblDesc As System.Windows.Forms.Label
    Public WithEvents chkSelectAll As System.Windows.Forms.CheckBox
    Public WithEvents pnlListView As System.Windows.Forms.Panel
    Public WithEvents stockCatListView As BRAROZO.SME.Codes.UI.Win.cStockCatListView
    Public WithEvents nomCodesListView As BRAROZO.SME.Codes.UI.Win.cNomCodeListView
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.pnlListView = New System.Windows.Forms.Panel
        Me.txtCode = New System.Windows.Forms.TextBox
        Me.txtDescription = New System.Windows.Forms.TextBox
        Me.grpSearch = New System.Windows.Forms.GroupBox
        Me.lblDesc = New System.Windows.Forms.Label
        Me.lblCode = New System.Windows.Forms.Label
        Me.chkSelectAll = New System.Windows.Forms.CheckBox
        Me.grpSearch.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlListView
        '
        Me.pnlListView.Location = New System.Drawing.Point(16, 88)
        Me.pnlListView.Name = "pnlListView"
        Me.pnlListView.Size = New System.Drawing.Size(448, 208)
        Me.pnlListView.TabIndex = 0
        '
        'txtCode
        '
        Me.txtCode.Location = New System.Drawing.Point(48, 24)
        Me.txtCode.Name = "txtCode"
        Me.txtCode.Size = New System.Drawing.Size(75, 20)
        Me.txtCode.TabIndex = 1
        Me.txtCode.Text = ""
        '
        'txtDescription
        '
        Me.txtDescription.Location = New System.Drawing.Point(224, 24)
        Me.txtDescription.MaxLength = 255
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.Size = New System.Drawing.Size(190, 20)
        Me.txtDescription.TabIndex = 2
        Me.txtDescription.Text = ""
        '
        'grpSearch
        '
        Me.grpSearch.Controls.Add(Me.lblDesc)
        Me.grpSearch.Controls.Add(Me.txtCode)
        Me.grpSearch.Controls.Add(Me.txtDescription)
        Me.grpSearch.Controls.Add(Me.lblCode)
        Me.grpSearch.Location = New System.Drawing.Point(16, 16)
        Me.grpSearch.Name = "grpSearch"
        Me.grpSearch.Size = New System.Drawing.Size(448, 64)
        Me.grpSearch.TabIndex = 3
        Me.grpSearch.TabStop = False
        Me.grpSearch.Text = "Search By"
        '
        'lblDesc
        '
        Me.lblDesc.Location = New System.Drawing.Point(160, 24)
        Me.lblDesc.Name = "lblDesc"
        Me.lblDesc.Size = New System.Drawing.Size(64, 23)
        Me.lblDesc.TabIndex = 4
        Me.lblDesc.Text = "Description:"
        Me.lblDesc.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblCode
        '
        Me.lblCode.Location = New System.Drawing.Point(8, 24)
        Me.lblCode.Name = "lblCode"
        Me.lblCode.Size = New System.Drawing.Size(48, 23)
        Me.lblCode.TabIndex = 3
        Me.lblCode.Text = "Code:"
        Me.lblCode.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkSelectAll
        '
        Me.chkSelectAll.Location = New System.Drawing.Point(16, 304)
        Me.chkSelectAll.Name = "chkSelectAll"
        Me.chkSelectAll.TabIndex = 4
        Me.chkSelectAll.Text = "Select All"
        '
        'Selector
        '
        Me.BackColor = System.Drawing.SystemColors.ControlLight
        Me.Controls.Add(Me.chkSelectAll)
        Me.Controls.Add(Me.grpSearch)
        Me.Controls.Add(Me.pnlListView)
        Me.Name = "Selector"
        Me.Size = New System.Drawing.Size(696, 472)
        Me.grpSearch.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
