<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BinSearchAndSelect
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

    Friend WithEvents LookFor As System.Windows.Forms.TextBox
    Friend WithEvents FindNow As System.Windows.Forms.Button
    Friend WithEvents BinList1 As BRAROZO.SME.Stock.UI.Win.BinList
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Public WithEvents rbPrintSelected As System.Windows.Forms.RadioButton
    Public WithEvents rbPrintAll As System.Windows.Forms.RadioButton
    Friend WithEvents chkSelectAll As System.Windows.Forms.CheckBox
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.LookFor = New System.Windows.Forms.TextBox()
        Me.FindNow = New System.Windows.Forms.Button()
        Me.BinList1 = New BRAROZO.SME.Stock.UI.Win.BinList()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.rbPrintSelected = New System.Windows.Forms.RadioButton()
        Me.rbPrintAll = New System.Windows.Forms.RadioButton()
        Me.chkSelectAll = New System.Windows.Forms.CheckBox()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'LookFor
        '
        Me.LookFor.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LookFor.ForeColor = System.Drawing.SystemColors.GrayText
        Me.LookFor.Location = New System.Drawing.Point(160, 0)
        Me.LookFor.MaxLength = 100
        Me.LookFor.Name = "LookFor"
        Me.LookFor.Size = New System.Drawing.Size(384, 20)
        Me.LookFor.TabIndex = 2
        Me.LookFor.Text = "Type search items here."
        '
        'FindNow
        '
        Me.FindNow.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FindNow.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.FindNow.Location = New System.Drawing.Point(544, 0)
        Me.FindNow.Name = "FindNow"
        Me.FindNow.Size = New System.Drawing.Size(80, 20)
        Me.FindNow.TabIndex = 3
        Me.FindNow.Text = "Find First"
        '
        'BinList1
        '
        Me.BinList1.BinsList = Nothing
        Me.BinList1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BinList1.Location = New System.Drawing.Point(0, 0)
        Me.BinList1.Name = "BinList1"
        Me.BinList1.Size = New System.Drawing.Size(776, 336)
        Me.BinList1.TabIndex = 4
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.rbPrintSelected)
        Me.Panel1.Controls.Add(Me.rbPrintAll)
        Me.Panel1.Controls.Add(Me.chkSelectAll)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 336)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(776, 32)
        Me.Panel1.TabIndex = 6
        '
        'rbPrintSelected
        '
        Me.rbPrintSelected.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rbPrintSelected.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbPrintSelected.Location = New System.Drawing.Point(664, 4)
        Me.rbPrintSelected.Name = "rbPrintSelected"
        Me.rbPrintSelected.TabIndex = 5
        Me.rbPrintSelected.Text = "Print Selected"
        '
        'rbPrintAll
        '
        Me.rbPrintAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rbPrintAll.Checked = True
        Me.rbPrintAll.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbPrintAll.Location = New System.Drawing.Point(544, 4)
        Me.rbPrintAll.Name = "rbPrintAll"
        Me.rbPrintAll.TabIndex = 4
        Me.rbPrintAll.TabStop = True
        Me.rbPrintAll.Text = "Print All"
        '
        'chkSelectAll
        '
        Me.chkSelectAll.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkSelectAll.Location = New System.Drawing.Point(16, 4)
        Me.chkSelectAll.Name = "chkSelectAll"
        Me.chkSelectAll.TabIndex = 3
        Me.chkSelectAll.Text = "Select All"
        '
        'BinSearchAndSelect
        '
        Me.Controls.Add(Me.FindNow)
        Me.Controls.Add(Me.LookFor)
        Me.Controls.Add(Me.BinList1)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "BinSearchAndSelect"
        Me.Size = New System.Drawing.Size(776, 368)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
