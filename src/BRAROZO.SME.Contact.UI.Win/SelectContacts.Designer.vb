Partial Class SelectContacts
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents pnlGridSearch As System.Windows.Forms.Panel
    Public WithEvents ContactSearchAndSelect1 As BRAROZO.SME.Contact.UI.Win.ContactSearchAndSelect
    Friend WithEvents pnlOptions As System.Windows.Forms.Panel
    Friend WithEvents chkSelectAll As System.Windows.Forms.CheckBox
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents gbReportDetail As System.Windows.Forms.GroupBox
    Friend WithEvents rbSummary As System.Windows.Forms.RadioButton
    Friend WithEvents rbDetailed As System.Windows.Forms.RadioButton
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Public WithEvents rbPrintAll As System.Windows.Forms.RadioButton
    Public WithEvents rbPrintSelected As System.Windows.Forms.RadioButton
    Public WithEvents chkAddress As System.Windows.Forms.CheckBox

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.pnlGridSearch = New System.Windows.Forms.Panel()
        Me.ContactSearchAndSelect1 = New BRAROZO.SME.Contact.UI.Win.ContactSearchAndSelect()
        Me.pnlOptions = New System.Windows.Forms.Panel()
        Me.chkSelectAll = New System.Windows.Forms.CheckBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.gbReportDetail = New System.Windows.Forms.GroupBox()
        Me.rbSummary = New System.Windows.Forms.RadioButton()
        Me.rbDetailed = New System.Windows.Forms.RadioButton()
        Me.chkAddress = New System.Windows.Forms.CheckBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.rbPrintAll = New System.Windows.Forms.RadioButton()
        Me.rbPrintSelected = New System.Windows.Forms.RadioButton()
        Me.pnlGridSearch.SuspendLayout()
        Me.pnlOptions.SuspendLayout()
        Me.gbReportDetail.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlGridSearch
        '
        Me.pnlGridSearch.Controls.Add(Me.ContactSearchAndSelect1)
        Me.pnlGridSearch.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlGridSearch.DockPadding.All = 10
        Me.pnlGridSearch.Location = New System.Drawing.Point(10, 10)
        Me.pnlGridSearch.Name = "pnlGridSearch"
        Me.pnlGridSearch.Size = New System.Drawing.Size(700, 428)
        Me.pnlGridSearch.TabIndex = 4
        '
        'ContactSearchAndSelect1
        '
        Me.ContactSearchAndSelect1.AppEngine = Nothing
        Me.ContactSearchAndSelect1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ContactSearchAndSelect1.Location = New System.Drawing.Point(10, 10)
        Me.ContactSearchAndSelect1.Name = "ContactSearchAndSelect1"
        Me.ContactSearchAndSelect1.setFormType = BRAROZO.SME.Contact.UI.Win.ContactSearchAndSelect.formUse.Other
        Me.ContactSearchAndSelect1.Size = New System.Drawing.Size(680, 408)
        Me.ContactSearchAndSelect1.TabIndex = 0
        Me.ContactSearchAndSelect1.WindowsManager = Nothing
        '
        'pnlOptions
        '
        Me.pnlOptions.Controls.Add(Me.chkSelectAll)
        Me.pnlOptions.Controls.Add(Me.Panel2)
        Me.pnlOptions.Controls.Add(Me.gbReportDetail)
        Me.pnlOptions.Controls.Add(Me.Panel1)
        Me.pnlOptions.Controls.Add(Me.GroupBox2)
        Me.pnlOptions.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlOptions.DockPadding.Bottom = 8
        Me.pnlOptions.DockPadding.Left = 12
        Me.pnlOptions.DockPadding.Right = 8
        Me.pnlOptions.DockPadding.Top = 8
        Me.pnlOptions.Location = New System.Drawing.Point(10, 438)
        Me.pnlOptions.Name = "pnlOptions"
        Me.pnlOptions.Size = New System.Drawing.Size(700, 64)
        Me.pnlOptions.TabIndex = 5
        '
        'chkSelectAll
        '
        Me.chkSelectAll.Anchor = ((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right)
        Me.chkSelectAll.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkSelectAll.Location = New System.Drawing.Point(12, 22)
        Me.chkSelectAll.Name = "chkSelectAll"
        Me.chkSelectAll.Size = New System.Drawing.Size(152, 24)
        Me.chkSelectAll.TabIndex = 0
        Me.chkSelectAll.Text = "Select All"
        '
        'Panel2
        '
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel2.Location = New System.Drawing.Point(164, 8)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(16, 48)
        Me.Panel2.TabIndex = 6
        '
        'gbReportDetail
        '
        Me.gbReportDetail.Controls.Add(Me.rbSummary)
        Me.gbReportDetail.Controls.Add(Me.rbDetailed)
        Me.gbReportDetail.Controls.Add(Me.chkAddress)
        Me.gbReportDetail.Dock = System.Windows.Forms.DockStyle.Right
        Me.gbReportDetail.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.gbReportDetail.Location = New System.Drawing.Point(180, 8)
        Me.gbReportDetail.Name = "gbReportDetail"
        Me.gbReportDetail.Size = New System.Drawing.Size(248, 48)
        Me.gbReportDetail.TabIndex = 3
        Me.gbReportDetail.TabStop = False
        Me.gbReportDetail.Text = "Report Detail"
        '
        'rbSummary
        '
        Me.rbSummary.Checked = True
        Me.rbSummary.Location = New System.Drawing.Point(128, 14)
        Me.rbSummary.Name = "rbSummary"
        Me.rbSummary.Size = New System.Drawing.Size(112, 24)
        Me.rbSummary.TabIndex = 1
        Me.rbSummary.TabStop = True
        Me.rbSummary.Text = "Summary"
        '
        'rbDetailed
        '
        Me.rbDetailed.Location = New System.Drawing.Point(8, 14)
        Me.rbDetailed.Name = "rbDetailed"
        Me.rbDetailed.Size = New System.Drawing.Size(112, 24)
        Me.rbDetailed.TabIndex = 0
        Me.rbDetailed.Text = "Detailed"
        '
        'chkAddress
        '
        Me.chkAddress.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkAddress.Location = New System.Drawing.Point(8, 14)
        Me.chkAddress.Name = "chkAddress"
        Me.chkAddress.Size = New System.Drawing.Size(112, 24)
        Me.chkAddress.TabIndex = 2
        Me.chkAddress.Text = "Print Address"
        '
        'Panel1
        '
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel1.Location = New System.Drawing.Point(428, 8)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(16, 48)
        Me.Panel1.TabIndex = 5
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.rbPrintAll)
        Me.GroupBox2.Controls.Add(Me.rbPrintSelected)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Right
        Me.GroupBox2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox2.Location = New System.Drawing.Point(444, 8)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(248, 48)
        Me.GroupBox2.TabIndex = 4
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Print Selection"
        '
        'rbPrintAll
        '
        Me.rbPrintAll.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
        Me.rbPrintAll.Checked = True
        Me.rbPrintAll.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbPrintAll.Location = New System.Drawing.Point(8, 14)
        Me.rbPrintAll.Name = "rbPrintAll"
        Me.rbPrintAll.Size = New System.Drawing.Size(112, 24)
        Me.rbPrintAll.TabIndex = 1
        Me.rbPrintAll.TabStop = True
        Me.rbPrintAll.Text = "Print All"
        '
        'rbPrintSelected
        '
        Me.rbPrintSelected.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
        Me.rbPrintSelected.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbPrintSelected.Location = New System.Drawing.Point(128, 14)
        Me.rbPrintSelected.Name = "rbPrintSelected"
        Me.rbPrintSelected.Size = New System.Drawing.Size(112, 24)
        Me.rbPrintSelected.TabIndex = 2
        Me.rbPrintSelected.Text = "Print Selected"
        '
        'SelectContacts
        '
        Me.Controls.Add(Me.pnlGridSearch)
        Me.Controls.Add(Me.pnlOptions)
        Me.DockPadding.All = 10
        Me.Name = "SelectContacts"
        Me.Size = New System.Drawing.Size(720, 512)
        Me.pnlGridSearch.ResumeLayout(False)
        Me.pnlOptions.ResumeLayout(False)
        Me.gbReportDetail.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
