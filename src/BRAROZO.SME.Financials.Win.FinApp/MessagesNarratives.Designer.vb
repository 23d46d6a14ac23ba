Partial Class MessagesNarratives
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.grpInvoice = New System.Windows.Forms.GroupBox()
        Me.txtInvoice = New System.Windows.Forms.TextBox()
        Me.grpNarratives = New System.Windows.Forms.GroupBox()
        Me.txtNarrative = New System.Windows.Forms.TextBox()
        Me.grpMessages = New System.Windows.Forms.GroupBox()
        Me.txtThreeMonth = New System.Windows.Forms.TextBox()
        Me.txtTwoMonth = New System.Windows.Forms.TextBox()
        Me.txtOneMonth = New System.Windows.Forms.TextBox()
        Me.lblThreeMonths = New System.Windows.Forms.Label()
        Me.lblTwoMonths = New System.Windows.Forms.Label()
        Me.lblOneMonth = New System.Windows.Forms.Label()
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.grpInvoice.SuspendLayout()
        Me.grpNarratives.SuspendLayout()
        Me.grpMessages.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpInvoice
        '
        Me.grpInvoice.Controls.Add(Me.txtInvoice)
        Me.grpInvoice.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpInvoice.Location = New System.Drawing.Point(8, 8)
        Me.grpInvoice.Name = "grpInvoice"
        Me.grpInvoice.Size = New System.Drawing.Size(488, 104)
        Me.grpInvoice.TabIndex = 0
        Me.grpInvoice.TabStop = False
        Me.grpInvoice.Text = "Invoice Footer"
        '
        'txtInvoice
        '
        Me.txtInvoice.Location = New System.Drawing.Point(8, 24)
        Me.txtInvoice.MaxLength = 255
        Me.txtInvoice.Multiline = True
        Me.txtInvoice.Name = "txtInvoice"
        Me.txtInvoice.Size = New System.Drawing.Size(466, 72)
        Me.txtInvoice.TabIndex = 0
        Me.txtInvoice.Text = ""
        '
        'grpNarratives
        '
        Me.grpNarratives.Controls.Add(Me.txtNarrative)
        Me.grpNarratives.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpNarratives.Location = New System.Drawing.Point(8, 120)
        Me.grpNarratives.Name = "grpNarratives"
        Me.grpNarratives.Size = New System.Drawing.Size(488, 104)
        Me.grpNarratives.TabIndex = 1
        Me.grpNarratives.TabStop = False
        Me.grpNarratives.Text = "Statement Narrative"
        '
        'txtNarrative
        '
        Me.txtNarrative.Location = New System.Drawing.Point(11, 24)
        Me.txtNarrative.MaxLength = 200
        Me.txtNarrative.Multiline = True
        Me.txtNarrative.Name = "txtNarrative"
        Me.txtNarrative.Size = New System.Drawing.Size(466, 72)
        Me.txtNarrative.TabIndex = 1
        Me.txtNarrative.Text = ""
        '
        'grpMessages
        '
        Me.grpMessages.Controls.Add(Me.txtThreeMonth)
        Me.grpMessages.Controls.Add(Me.txtTwoMonth)
        Me.grpMessages.Controls.Add(Me.txtOneMonth)
        Me.grpMessages.Controls.Add(Me.lblThreeMonths)
        Me.grpMessages.Controls.Add(Me.lblTwoMonths)
        Me.grpMessages.Controls.Add(Me.lblOneMonth)
        Me.grpMessages.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpMessages.Location = New System.Drawing.Point(8, 232)
        Me.grpMessages.Name = "grpMessages"
        Me.grpMessages.Size = New System.Drawing.Size(488, 192)
        Me.grpMessages.TabIndex = 2
        Me.grpMessages.TabStop = False
        Me.grpMessages.Text = "Statement Messages"
        '
        'txtThreeMonth
        '
        Me.txtThreeMonth.Location = New System.Drawing.Point(88, 136)
        Me.txtThreeMonth.MaxLength = 200
        Me.txtThreeMonth.Multiline = True
        Me.txtThreeMonth.Name = "txtThreeMonth"
        Me.txtThreeMonth.Size = New System.Drawing.Size(384, 48)
        Me.txtThreeMonth.TabIndex = 9
        Me.txtThreeMonth.Text = ""
        '
        'txtTwoMonth
        '
        Me.txtTwoMonth.Location = New System.Drawing.Point(88, 80)
        Me.txtTwoMonth.MaxLength = 200
        Me.txtTwoMonth.Multiline = True
        Me.txtTwoMonth.Name = "txtTwoMonth"
        Me.txtTwoMonth.Size = New System.Drawing.Size(384, 48)
        Me.txtTwoMonth.TabIndex = 8
        Me.txtTwoMonth.Text = ""
        '
        'txtOneMonth
        '
        Me.txtOneMonth.Location = New System.Drawing.Point(88, 24)
        Me.txtOneMonth.MaxLength = 200
        Me.txtOneMonth.Multiline = True
        Me.txtOneMonth.Name = "txtOneMonth"
        Me.txtOneMonth.Size = New System.Drawing.Size(384, 48)
        Me.txtOneMonth.TabIndex = 2
        Me.txtOneMonth.Text = ""
        '
        'lblThreeMonths
        '
        Me.lblThreeMonths.Location = New System.Drawing.Point(8, 136)
        Me.lblThreeMonths.Name = "lblThreeMonths"
        Me.lblThreeMonths.Size = New System.Drawing.Size(80, 23)
        Me.lblThreeMonths.TabIndex = 7
        Me.lblThreeMonths.Text = "Three Months:"
        Me.lblThreeMonths.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblTwoMonths
        '
        Me.lblTwoMonths.Location = New System.Drawing.Point(8, 80)
        Me.lblTwoMonths.Name = "lblTwoMonths"
        Me.lblTwoMonths.Size = New System.Drawing.Size(80, 23)
        Me.lblTwoMonths.TabIndex = 6
        Me.lblTwoMonths.Text = "Two Months:"
        Me.lblTwoMonths.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblOneMonth
        '
        Me.lblOneMonth.Location = New System.Drawing.Point(8, 24)
        Me.lblOneMonth.Name = "lblOneMonth"
        Me.lblOneMonth.Size = New System.Drawing.Size(80, 23)
        Me.lblOneMonth.TabIndex = 5
        Me.lblOneMonth.Text = "One Month:"
        Me.lblOneMonth.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmdSave
        '
        Me.cmdSave.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdSave.Location = New System.Drawing.Point(336, 432)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.TabIndex = 3
        Me.cmdSave.Text = "&Save"
        '
        'cmdCancel
        '
        Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCancel.Location = New System.Drawing.Point(416, 432)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.TabIndex = 4
        Me.cmdCancel.Text = "&Cancel"
        '
        'MessagesNarratives
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.GhostWhite
        Me.ClientSize = New System.Drawing.Size(504, 464)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.grpMessages)
        Me.Controls.Add(Me.grpNarratives)
        Me.Controls.Add(Me.grpInvoice)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "MessagesNarratives"
        Me.ShowInTaskbar = False
        Me.Text = "Message and Narrative"
        Me.grpInvoice.ResumeLayout(False)
        Me.grpNarratives.ResumeLayout(False)
        Me.grpMessages.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Public WithEvents grpInvoice As System.Windows.Forms.GroupBox
    Public WithEvents grpNarratives As System.Windows.Forms.GroupBox
    Public WithEvents grpMessages As System.Windows.Forms.GroupBox
    Public WithEvents txtInvoice As System.Windows.Forms.TextBox
    Public WithEvents txtNarrative As System.Windows.Forms.TextBox
    Public WithEvents lblOneMonth As System.Windows.Forms.Label
    Public WithEvents lblTwoMonths As System.Windows.Forms.Label
    Public WithEvents lblThreeMonths As System.Windows.Forms.Label
    Public WithEvents cmdSave As System.Windows.Forms.Button
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents txtThreeMonth As System.Windows.Forms.TextBox
    Public WithEvents txtTwoMonth As System.Windows.Forms.TextBox
    Public WithEvents txtOneMonth As System.Windows.Forms.TextBox
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider

#End Region

End Class
