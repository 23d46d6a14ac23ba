Partial Class JournalEntries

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
    Friend WithEvents grdJournals As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents txtRef As System.Windows.Forms.TextBox
    Friend WithEvents dateEdJournalDate As Infragistics.Win.UltraWinEditors.UltraDateTimeEditor
    Friend WithEvents VATTypeDropDown As Infragistics.Win.UltraWinGrid.UltraDropDown
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Me.grdJournals = New Infragistics.Win.UltraWinGrid.UltraGrid
        Me.dateEdJournalDate = New Infragistics.Win.UltraWinEditors.UltraDateTimeEditor
        Me.txtRef = New System.Windows.Forms.TextBox
        Me.VATTypeDropDown = New Infragistics.Win.UltraWinGrid.UltraDropDown
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        CType(Me.grdJournals, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dateEdJournalDate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.VATTypeDropDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'grdJournals
        '
        Me.grdJournals.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance1.BackColor = System.Drawing.SystemColors.Window
        Me.grdJournals.DisplayLayout.Appearance = Appearance1
        Me.grdJournals.Location = New System.Drawing.Point(8, 88)
        Me.grdJournals.Name = "grdJournals"
        Me.grdJournals.Size = New System.Drawing.Size(792, 328)
        Me.grdJournals.TabIndex = 1
        '
        'dateEdJournalDate
        '
        Me.dateEdJournalDate.DateTime = New Date(2004, 4, 28, 0, 0, 0, 0)
        Me.dateEdJournalDate.Location = New System.Drawing.Point(96, 24)
        Me.dateEdJournalDate.Name = "dateEdJournalDate"
        Me.dateEdJournalDate.TabIndex = 1
        Me.dateEdJournalDate.Value = New Date(2004, 4, 28, 0, 0, 0, 0)
        '
        'txtRef
        '
        Me.txtRef.Location = New System.Drawing.Point(384, 24)
        Me.txtRef.MaxLength = 255
        Me.txtRef.Name = "txtRef"
        Me.txtRef.Size = New System.Drawing.Size(395, 20)
        Me.txtRef.TabIndex = 3
        Me.txtRef.Text = ""
        '
        'VATTypeDropDown
        '
        Me.VATTypeDropDown.DisplayMember = ""
        Me.VATTypeDropDown.Location = New System.Drawing.Point(150, 514)
        Me.VATTypeDropDown.Name = "VATTypeDropDown"
        Me.VATTypeDropDown.Size = New System.Drawing.Size(120, 24)
        Me.VATTypeDropDown.TabIndex = 3
        Me.VATTypeDropDown.Text = "UltraDropDown1"
        Me.VATTypeDropDown.ValueMember = ""
        Me.VATTypeDropDown.Visible = False
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(72, 20)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Date:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(280, 24)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(72, 20)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Reference:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.dateEdJournalDate)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.txtRef)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox1.Location = New System.Drawing.Point(8, 14)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(792, 58)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'JournalEntries
        '
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.VATTypeDropDown)
        Me.Controls.Add(Me.grdJournals)
        Me.Name = "JournalEntries"
        Me.Size = New System.Drawing.Size(808, 430)
        CType(Me.grdJournals, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dateEdJournalDate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.VATTypeDropDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
