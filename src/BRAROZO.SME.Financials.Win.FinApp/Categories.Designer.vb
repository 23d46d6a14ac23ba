Partial Class Categories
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Public WithEvents pnlButtons As System.Windows.Forms.Panel
    Public WithEvents cmdSave As System.Windows.Forms.Button
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents ContactCategories1 As BRAROZO.SME.Contact.UI.Win.ContactCategories
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.pnlButtons = New System.Windows.Forms.Panel
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdSave = New System.Windows.Forms.Button
        Me.ContactCategories1 = New BRAROZO.SME.Contact.UI.Win.ContactCategories
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.pnlButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlButtons
        '
        Me.pnlButtons.Controls.Add(Me.cmdCancel)
        Me.pnlButtons.Controls.Add(Me.cmdSave)
        Me.pnlButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlButtons.Location = New System.Drawing.Point(0, 374)
        Me.pnlButtons.Name = "pnlButtons"
        Me.pnlButtons.Size = New System.Drawing.Size(512, 32)
        Me.pnlButtons.TabIndex = 1
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCancel.Location = New System.Drawing.Point(431, 2)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "&Cancel"
        '
        'cmdSave
        '
        Me.cmdSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSave.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdSave.Location = New System.Drawing.Point(344, 2)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.TabIndex = 0
        Me.cmdSave.Text = "&Save"
        '
        'ContactCategories1
        '
        Me.ContactCategories1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ContactCategories1.DockPadding.All = 10
        Me.ContactCategories1.Location = New System.Drawing.Point(0, 0)
        Me.ContactCategories1.Name = "ContactCategories1"
        Me.ContactCategories1.ReportUse = False
        Me.ContactCategories1.setAppEngine = Nothing
        Me.ContactCategories1.Size = New System.Drawing.Size(512, 374)
        Me.ContactCategories1.TabIndex = 2
        Me.ContactCategories1.Toolbar = Nothing
        Me.ContactCategories1.ToolbarManager = Nothing
        Me.ContactCategories1.WindowsManager = Nothing
        '
        'Categories
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.GhostWhite
        Me.ClientSize = New System.Drawing.Size(512, 406)
        Me.Controls.Add(Me.ContactCategories1)
        Me.Controls.Add(Me.pnlButtons)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Categories"
        Me.ShowInTaskbar = False
        Me.Text = "Categories"
        Me.pnlButtons.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
