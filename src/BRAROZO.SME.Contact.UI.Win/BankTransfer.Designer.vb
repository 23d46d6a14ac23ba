Partial Class BankTransfer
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

    Public WithEvents txtBalSource As Infragistics.Win.UltraWinEditors.UltraNumericEditor
    Public WithEvents lblFrom As System.Windows.Forms.Label
    Public WithEvents lblTo As System.Windows.Forms.Label
    Public WithEvents lblDate As System.Windows.Forms.Label
    Public WithEvents lblNarrative As System.Windows.Forms.Label
    Public WithEvents lblRef As System.Windows.Forms.Label
    Public WithEvents lblAmount As System.Windows.Forms.Label
    Public WithEvents txtReference As System.Windows.Forms.TextBox
    Public WithEvents txtBalDest As Infragistics.Win.UltraWinEditors.UltraNumericEditor
    Public WithEvents txtNarrative As System.Windows.Forms.TextBox
    Public WithEvents txtAmount As Infragistics.Win.UltraWinEditors.UltraNumericEditor
    Public WithEvents dtTransDate As Infragistics.Win.UltraWinEditors.UltraDateTimeEditor
    Public WithEvents txtNewBalDest As Infragistics.Win.UltraWinEditors.UltraNumericEditor
    Public WithEvents txtNewBalSource As Infragistics.Win.UltraWinEditors.UltraNumericEditor
    Public WithEvents lblBalanceFrom As System.Windows.Forms.Label
    Public WithEvents lblBalanceTo As System.Windows.Forms.Label
    Public WithEvents lblBalAfterTo As System.Windows.Forms.Label
    Public WithEvents lblBalAfterFrom As System.Windows.Forms.Label
    Public WithEvents grpFrom As System.Windows.Forms.GroupBox
    Public WithEvents grpTo As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents cmbBankAccSource As BankAccountDropDown
    Friend WithEvents cmbBankAccDest As BankAccountDropDown

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(BankTransfer))
        Me.txtBalSource = New Infragistics.Win.UltraWinEditors.UltraNumericEditor
        Me.txtBalDest = New Infragistics.Win.UltraWinEditors.UltraNumericEditor
        Me.lblBalanceFrom = New System.Windows.Forms.Label
        Me.lblFrom = New System.Windows.Forms.Label
        Me.lblTo = New System.Windows.Forms.Label
        Me.lblDate = New System.Windows.Forms.Label
        Me.lblNarrative = New System.Windows.Forms.Label
        Me.lblRef = New System.Windows.Forms.Label
        Me.lblAmount = New System.Windows.Forms.Label
        Me.dtTransDate = New Infragistics.Win.UltraWinEditors.UltraDateTimeEditor
        Me.txtReference = New System.Windows.Forms.TextBox
        Me.txtNarrative = New System.Windows.Forms.TextBox
        Me.txtAmount = New Infragistics.Win.UltraWinEditors.UltraNumericEditor
        Me.lblBalanceTo = New System.Windows.Forms.Label
        Me.txtNewBalDest = New Infragistics.Win.UltraWinEditors.UltraNumericEditor
        Me.txtNewBalSource = New Infragistics.Win.UltraWinEditors.UltraNumericEditor
        Me.lblBalAfterTo = New System.Windows.Forms.Label
        Me.lblBalAfterFrom = New System.Windows.Forms.Label
        Me.grpFrom = New System.Windows.Forms.GroupBox
        Me.cmbBankAccSource = New BRAROZO.SME.Contact.UI.Win.BankAccountDropDown
        Me.grpTo = New System.Windows.Forms.GroupBox
        Me.cmbBankAccDest = New BRAROZO.SME.Contact.UI.Win.BankAccountDropDown
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        CType(Me.txtBalSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtBalDest, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dtTransDate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtAmount, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtNewBalDest, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtNewBalSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpFrom.SuspendLayout()
        Me.grpTo.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtBalSource
        '
        Me.txtBalSource.FormatString = "#,##0.00 ;#,##0.00-"
        Me.txtBalSource.Location = New System.Drawing.Point(104, 48)
        Me.txtBalSource.Name = "txtBalSource"
        Me.txtBalSource.PromptChar = Global.Microsoft.VisualBasic.ChrW(32)
        Me.txtBalSource.ReadOnly = True
        Me.txtBalSource.Size = New System.Drawing.Size(117, 21)
        Me.txtBalSource.TabIndex = 3
        Me.txtBalSource.TabStop = False
        '
        'txtBalDest
        '
        Me.txtBalDest.FormatString = "#,##0.00 ;#,##0.00-"
        Me.txtBalDest.Location = New System.Drawing.Point(104, 48)
        Me.txtBalDest.Name = "txtBalDest"
        Me.txtBalDest.PromptChar = Global.Microsoft.VisualBasic.ChrW(32)
        Me.txtBalDest.ReadOnly = True
        Me.txtBalDest.Size = New System.Drawing.Size(117, 21)
        Me.txtBalDest.TabIndex = 3
        Me.txtBalDest.TabStop = False
        '
        'lblBalanceFrom
        '
        Me.lblBalanceFrom.Location = New System.Drawing.Point(8, 48)
        Me.lblBalanceFrom.Name = "lblBalanceFrom"
        Me.lblBalanceFrom.Size = New System.Drawing.Size(96, 23)
        Me.lblBalanceFrom.TabIndex = 2
        Me.lblBalanceFrom.Text = "Current Balance:"
        Me.lblBalanceFrom.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblFrom
        '
        Me.lblFrom.Location = New System.Drawing.Point(8, 24)
        Me.lblFrom.Name = "lblFrom"
        Me.lblFrom.Size = New System.Drawing.Size(96, 23)
        Me.lblFrom.TabIndex = 0
        Me.lblFrom.Text = "Account name:"
        Me.lblFrom.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblTo
        '
        Me.lblTo.Location = New System.Drawing.Point(8, 24)
        Me.lblTo.Name = "lblTo"
        Me.lblTo.Size = New System.Drawing.Size(96, 23)
        Me.lblTo.TabIndex = 0
        Me.lblTo.Text = "Account name:"
        Me.lblTo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblDate
        '
        Me.lblDate.Location = New System.Drawing.Point(8, 24)
        Me.lblDate.Name = "lblDate"
        Me.lblDate.Size = New System.Drawing.Size(96, 23)
        Me.lblDate.TabIndex = 0
        Me.lblDate.Text = "Date:"
        Me.lblDate.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblNarrative
        '
        Me.lblNarrative.Location = New System.Drawing.Point(312, 48)
        Me.lblNarrative.Name = "lblNarrative"
        Me.lblNarrative.Size = New System.Drawing.Size(96, 23)
        Me.lblNarrative.TabIndex = 6
        Me.lblNarrative.Text = "Narrative:"
        Me.lblNarrative.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblRef
        '
        Me.lblRef.Location = New System.Drawing.Point(8, 48)
        Me.lblRef.Name = "lblRef"
        Me.lblRef.Size = New System.Drawing.Size(65, 23)
        Me.lblRef.TabIndex = 4
        Me.lblRef.Text = "Reference:"
        Me.lblRef.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblAmount
        '
        Me.lblAmount.Location = New System.Drawing.Point(312, 24)
        Me.lblAmount.Name = "lblAmount"
        Me.lblAmount.Size = New System.Drawing.Size(96, 23)
        Me.lblAmount.TabIndex = 2
        Me.lblAmount.Text = "Amount:"
        Me.lblAmount.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'dtTransDate
        '
        Me.dtTransDate.Value = Date.Now
        Me.dtTransDate.Location = New System.Drawing.Point(104, 24)
        Me.dtTransDate.Name = "dtTransDate"
        Me.dtTransDate.Size = New System.Drawing.Size(117, 21)
        Me.dtTransDate.TabIndex = 1
        Me.dtTransDate.Value = resources.GetObject("dtTransDate.Value")
        '
        'txtReference
        '
        Me.txtReference.Location = New System.Drawing.Point(104, 48)
        Me.txtReference.MaxLength = 255
        Me.txtReference.Name = "txtReference"
        Me.txtReference.Size = New System.Drawing.Size(200, 20)
        Me.txtReference.TabIndex = 5
        Me.txtReference.Text = ""
        '
        'txtNarrative
        '
        Me.txtNarrative.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtNarrative.Location = New System.Drawing.Point(392, 48)
        Me.txtNarrative.MaxLength = 255
        Me.txtNarrative.Name = "txtNarrative"
        Me.txtNarrative.Size = New System.Drawing.Size(376, 20)
        Me.txtNarrative.TabIndex = 7
        Me.txtNarrative.Text = ""
        '
        'txtAmount
        '
        Me.txtAmount.FormatString = "#,##0.00 ;#,##0.00-"
        Me.txtAmount.Location = New System.Drawing.Point(392, 24)
        Me.txtAmount.Name = "txtAmount"
        Me.txtAmount.NumericType = Infragistics.Win.UltraWinEditors.NumericType.Double
        Me.txtAmount.PromptChar = Global.Microsoft.VisualBasic.ChrW(32)
        Me.txtAmount.Size = New System.Drawing.Size(117, 21)
        Me.txtAmount.TabIndex = 3
        '
        'lblBalanceTo
        '
        Me.lblBalanceTo.Location = New System.Drawing.Point(8, 48)
        Me.lblBalanceTo.Name = "lblBalanceTo"
        Me.lblBalanceTo.Size = New System.Drawing.Size(96, 23)
        Me.lblBalanceTo.TabIndex = 2
        Me.lblBalanceTo.Text = "Current Balance:"
        Me.lblBalanceTo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtNewBalDest
        '
        Me.txtNewBalDest.FormatString = "#,##0.00 ;#,##0.00-"
        Me.txtNewBalDest.Location = New System.Drawing.Point(392, 48)
        Me.txtNewBalDest.Name = "txtNewBalDest"
        Me.txtNewBalDest.NullText = "N/A"
        Me.txtNewBalDest.PromptChar = Global.Microsoft.VisualBasic.ChrW(32)
        Me.txtNewBalDest.ReadOnly = True
        Me.txtNewBalDest.Size = New System.Drawing.Size(117, 21)
        Me.txtNewBalDest.TabIndex = 5
        Me.txtNewBalDest.TabStop = False
        '
        'txtNewBalSource
        '
        Me.txtNewBalSource.FormatString = "#,##0.00 ;#,##0.00-"
        Me.txtNewBalSource.Location = New System.Drawing.Point(392, 48)
        Me.txtNewBalSource.Name = "txtNewBalSource"
        Me.txtNewBalSource.NullText = "N/A"
        Me.txtNewBalSource.PromptChar = Global.Microsoft.VisualBasic.ChrW(32)
        Me.txtNewBalSource.ReadOnly = True
        Me.txtNewBalSource.Size = New System.Drawing.Size(117, 21)
        Me.txtNewBalSource.TabIndex = 5
        Me.txtNewBalSource.TabStop = False
        '
        'lblBalAfterTo
        '
        Me.lblBalAfterTo.Location = New System.Drawing.Point(312, 48)
        Me.lblBalAfterTo.Name = "lblBalAfterTo"
        Me.lblBalAfterTo.Size = New System.Drawing.Size(80, 23)
        Me.lblBalAfterTo.TabIndex = 4
        Me.lblBalAfterTo.Text = "Balance After:"
        Me.lblBalAfterTo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblBalAfterFrom
        '
        Me.lblBalAfterFrom.Location = New System.Drawing.Point(312, 48)
        Me.lblBalAfterFrom.Name = "lblBalAfterFrom"
        Me.lblBalAfterFrom.Size = New System.Drawing.Size(80, 23)
        Me.lblBalAfterFrom.TabIndex = 4
        Me.lblBalAfterFrom.Text = "Balance After:"
        Me.lblBalAfterFrom.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'grpFrom
        '
        Me.grpFrom.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpFrom.Controls.Add(Me.cmbBankAccSource)
        Me.grpFrom.Controls.Add(Me.lblFrom)
        Me.grpFrom.Controls.Add(Me.lblBalanceFrom)
        Me.grpFrom.Controls.Add(Me.txtNewBalSource)
        Me.grpFrom.Controls.Add(Me.lblBalAfterFrom)
        Me.grpFrom.Controls.Add(Me.txtBalSource)
        Me.grpFrom.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpFrom.Location = New System.Drawing.Point(8, 24)
        Me.grpFrom.Name = "grpFrom"
        Me.grpFrom.Size = New System.Drawing.Size(776, 88)
        Me.grpFrom.TabIndex = 0
        Me.grpFrom.TabStop = False
        Me.grpFrom.Text = "From Account"
        '
        'cmbBankAccSource
        '
        Me.cmbBankAccSource.ConnectionString = Nothing
        Me.cmbBankAccSource.ContactID = 0
        Me.cmbBankAccSource.Location = New System.Drawing.Point(104, 24)
        Me.cmbBankAccSource.Name = "cmbBankAccSource"
        Me.cmbBankAccSource.NominalCode = Nothing
        Me.cmbBankAccSource.NominalID = 0
        Me.cmbBankAccSource.Size = New System.Drawing.Size(408, 24)
        Me.cmbBankAccSource.TabIndex = 6
        '
        'grpTo
        '
        Me.grpTo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpTo.Controls.Add(Me.cmbBankAccDest)
        Me.grpTo.Controls.Add(Me.txtNewBalDest)
        Me.grpTo.Controls.Add(Me.lblTo)
        Me.grpTo.Controls.Add(Me.lblBalAfterTo)
        Me.grpTo.Controls.Add(Me.lblBalanceTo)
        Me.grpTo.Controls.Add(Me.txtBalDest)
        Me.grpTo.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpTo.Location = New System.Drawing.Point(8, 120)
        Me.grpTo.Name = "grpTo"
        Me.grpTo.Size = New System.Drawing.Size(776, 88)
        Me.grpTo.TabIndex = 1
        Me.grpTo.TabStop = False
        Me.grpTo.Text = "To Account"
        '
        'cmbBankAccDest
        '
        Me.cmbBankAccDest.ConnectionString = Nothing
        Me.cmbBankAccDest.ContactID = 0
        Me.cmbBankAccDest.Location = New System.Drawing.Point(104, 24)
        Me.cmbBankAccDest.Name = "cmbBankAccDest"
        Me.cmbBankAccDest.NominalCode = Nothing
        Me.cmbBankAccDest.NominalID = 0
        Me.cmbBankAccDest.Size = New System.Drawing.Size(408, 24)
        Me.cmbBankAccDest.TabIndex = 6
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.dtTransDate)
        Me.GroupBox1.Controls.Add(Me.lblDate)
        Me.GroupBox1.Controls.Add(Me.txtAmount)
        Me.GroupBox1.Controls.Add(Me.lblAmount)
        Me.GroupBox1.Controls.Add(Me.txtReference)
        Me.GroupBox1.Controls.Add(Me.lblRef)
        Me.GroupBox1.Controls.Add(Me.txtNarrative)
        Me.GroupBox1.Controls.Add(Me.lblNarrative)
        Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox1.Location = New System.Drawing.Point(8, 216)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(776, 88)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Transfer Details"
        '
        'BankTransfer
        '
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.grpTo)
        Me.Controls.Add(Me.grpFrom)
        Me.DockPadding.All = 10
        Me.Name = "BankTransfer"
        Me.Size = New System.Drawing.Size(800, 472)
        CType(Me.txtBalSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtBalDest, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dtTransDate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtAmount, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtNewBalDest, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtNewBalSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpFrom.ResumeLayout(False)
        Me.grpTo.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
