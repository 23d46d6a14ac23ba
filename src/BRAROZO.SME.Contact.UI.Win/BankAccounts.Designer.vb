<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BankAccounts
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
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
    Public WithEvents lbAccountNumber As System.Windows.Forms.Label
    Public WithEvents lbSortCode As System.Windows.Forms.Label
    Public WithEvents lbRollNumber As System.Windows.Forms.Label
    Public WithEvents lbNominalID As System.Windows.Forms.Label
    Public WithEvents lbCurrentBalance As System.Windows.Forms.Label
    Public WithEvents lbRecBalance As System.Windows.Forms.Label
    Public WithEvents txtAccountNumber As BRAROZO.SME.Controls.Extended.AccountNoBox
    Public WithEvents txtSortCode1 As BRAROZO.SME.Controls.Extended.SortCodeBox
    Public WithEvents txtRollNumber As System.Windows.Forms.TextBox
    Public WithEvents btnSaveDelete As System.Windows.Forms.Button
    Public WithEvents btnNew As System.Windows.Forms.Button
    Public WithEvents btnForward As System.Windows.Forms.Button
    Public WithEvents btnBack As System.Windows.Forms.Button
    Public WithEvents lbAccountType As System.Windows.Forms.Label
    Public WithEvents cmbAccountType As System.Windows.Forms.ComboBox
    Public WithEvents AccountNumberError As System.Windows.Forms.ErrorProvider
    Friend WithEvents mbCurrentBalance2 As BRAROZO.SME.Controls.Extended.MoneyBox
    Friend WithEvents mbRecBalance2 As BRAROZO.SME.Controls.Extended.MoneyBox
    Friend WithEvents NominalCodesWarning As System.Windows.Forms.PictureBox
    Friend WithEvents NominalCodes1 As BRAROZO.SME.Ledger.UI.Win.NominalCodes
    Friend WithEvents NominalCodes As BRAROZO.SME.Ledger.UI.Win.NominalCodes
    Public WithEvents Label1 As Label
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(BankAccounts))
        Me.lbAccountNumber = New System.Windows.Forms.Label
        Me.lbSortCode = New System.Windows.Forms.Label
        Me.lbRollNumber = New System.Windows.Forms.Label
        Me.lbNominalID = New System.Windows.Forms.Label
        Me.lbCurrentBalance = New System.Windows.Forms.Label
        Me.lbRecBalance = New System.Windows.Forms.Label
        Me.txtAccountNumber = New BRAROZO.SME.Controls.Extended.AccountNoBox
        Me.txtSortCode1 = New BRAROZO.SME.Controls.Extended.SortCodeBox
        Me.txtRollNumber = New System.Windows.Forms.TextBox
        Me.btnSaveDelete = New System.Windows.Forms.Button
        Me.btnNew = New System.Windows.Forms.Button
        Me.btnForward = New System.Windows.Forms.Button
        Me.btnBack = New System.Windows.Forms.Button
        Me.lbAccountType = New System.Windows.Forms.Label
        Me.cmbAccountType = New System.Windows.Forms.ComboBox
        Me.AccountNumberError = New System.Windows.Forms.ErrorProvider
        Me.mbCurrentBalance2 = New BRAROZO.SME.Controls.Extended.MoneyBox
        Me.mbRecBalance2 = New BRAROZO.SME.Controls.Extended.MoneyBox
        Me.NominalCodesWarning = New System.Windows.Forms.PictureBox
        Me.NominalCodes = New BRAROZO.SME.Ledger.UI.Win.NominalCodes
        Me.Label1 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'lbAccountNumber
        '
        Me.lbAccountNumber.Location = New System.Drawing.Point(8, 8)
        Me.lbAccountNumber.Name = "lbAccountNumber"
        Me.lbAccountNumber.Size = New System.Drawing.Size(96, 16)
        Me.lbAccountNumber.TabIndex = 0
        Me.lbAccountNumber.Text = "Account Number"
        '
        'lbSortCode
        '
        Me.lbSortCode.Location = New System.Drawing.Point(8, 32)
        Me.lbSortCode.Name = "lbSortCode"
        Me.lbSortCode.Size = New System.Drawing.Size(96, 16)
        Me.lbSortCode.TabIndex = 1
        Me.lbSortCode.Text = "Sort Code"
        '
        'lbRollNumber
        '
        Me.lbRollNumber.Location = New System.Drawing.Point(8, 56)
        Me.lbRollNumber.Name = "lbRollNumber"
        Me.lbRollNumber.Size = New System.Drawing.Size(96, 16)
        Me.lbRollNumber.TabIndex = 2
        Me.lbRollNumber.Text = "Roll Number"
        '
        'lbNominalID
        '
        Me.lbNominalID.Location = New System.Drawing.Point(8, 80)
        Me.lbNominalID.Name = "lbNominalID"
        Me.lbNominalID.Size = New System.Drawing.Size(96, 16)
        Me.lbNominalID.TabIndex = 3
        Me.lbNominalID.Text = "Nominal Code"
        '
        'lbCurrentBalance
        '
        Me.lbCurrentBalance.Location = New System.Drawing.Point(8, 168)
        Me.lbCurrentBalance.Name = "lbCurrentBalance"
        Me.lbCurrentBalance.Size = New System.Drawing.Size(96, 16)
        Me.lbCurrentBalance.TabIndex = 4
        Me.lbCurrentBalance.Text = "Current Balance"
        '
        'lbRecBalance
        '
        Me.lbRecBalance.Location = New System.Drawing.Point(8, 192)
        Me.lbRecBalance.Name = "lbRecBalance"
        Me.lbRecBalance.Size = New System.Drawing.Size(128, 16)
        Me.lbRecBalance.TabIndex = 5
        Me.lbRecBalance.Text = "Reconcilled Balance"
        '
        'txtAccountNumber
        '
        Me.txtAccountNumber.Location = New System.Drawing.Point(128, 8)
        Me.txtAccountNumber.MaxLength = 8
        Me.txtAccountNumber.Name = "txtAccountNumber"
        Me.txtAccountNumber.Size = New System.Drawing.Size(144, 20)
        Me.txtAccountNumber.TabIndex = 0
        Me.txtAccountNumber.Text = ""
        '
        'txtSortCode1
        '
        Me.txtSortCode1.Location = New System.Drawing.Point(128, 32)
        Me.txtSortCode1.MaxLength = 8
        Me.txtSortCode1.Name = "txtSortCode1"
        Me.txtSortCode1.Size = New System.Drawing.Size(104, 20)
        Me.txtSortCode1.TabIndex = 1
        Me.txtSortCode1.Text = ""
        '
        'txtRollNumber
        '
        Me.txtRollNumber.Location = New System.Drawing.Point(128, 56)
        Me.txtRollNumber.MaxLength = 18
        Me.txtRollNumber.Name = "txtRollNumber"
        Me.txtRollNumber.Size = New System.Drawing.Size(104, 20)
        Me.txtRollNumber.TabIndex = 2
        Me.txtRollNumber.Text = ""
        '
        'btnSaveDelete
        '
        Me.btnSaveDelete.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnSaveDelete.Location = New System.Drawing.Point(176, 224)
        Me.btnSaveDelete.Name = "btnSaveDelete"
        Me.btnSaveDelete.Size = New System.Drawing.Size(69, 24)
        Me.btnSaveDelete.TabIndex = 9
        Me.btnSaveDelete.Text = "Delete"
        '
        'btnNew
        '
        Me.btnNew.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnNew.Location = New System.Drawing.Point(104, 224)
        Me.btnNew.Name = "btnNew"
        Me.btnNew.Size = New System.Drawing.Size(69, 24)
        Me.btnNew.TabIndex = 8
        Me.btnNew.Text = "New..."
        '
        'btnForward
        '
        Me.btnForward.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnForward.Location = New System.Drawing.Point(248, 224)
        Me.btnForward.Name = "btnForward"
        Me.btnForward.Size = New System.Drawing.Size(32, 24)
        Me.btnForward.TabIndex = 10
        Me.btnForward.Text = ">"
        '
        'btnBack
        '
        Me.btnBack.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnBack.Location = New System.Drawing.Point(70, 224)
        Me.btnBack.Name = "btnBack"
        Me.btnBack.Size = New System.Drawing.Size(32, 24)
        Me.btnBack.TabIndex = 7
        Me.btnBack.Text = "<"
        '
        'lbAccountType
        '
        Me.lbAccountType.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbAccountType.Location = New System.Drawing.Point(8, 128)
        Me.lbAccountType.Name = "lbAccountType"
        Me.lbAccountType.Size = New System.Drawing.Size(104, 24)
        Me.lbAccountType.TabIndex = 16
        Me.lbAccountType.Text = "Type of account"
        '
        'cmbAccountType
        '
        Me.cmbAccountType.Location = New System.Drawing.Point(128, 128)
        Me.cmbAccountType.Name = "cmbAccountType"
        Me.cmbAccountType.Size = New System.Drawing.Size(120, 21)
        Me.cmbAccountType.TabIndex = 4
        '
        'AccountNumberError
        '
        Me.AccountNumberError.ContainerControl = Me
        '
        'mbCurrentBalance2
        '
        Me.mbCurrentBalance2.DecimalPlaces = 2
        Me.mbCurrentBalance2.Location = New System.Drawing.Point(128, 168)
        Me.mbCurrentBalance2.Name = "mbCurrentBalance2"
        Me.mbCurrentBalance2.StopNegatives = False
        Me.mbCurrentBalance2.TabIndex = 5
        Me.mbCurrentBalance2.Text = "0.00"
        Me.mbCurrentBalance2.TruncatePlaces = 0
        '
        'mbRecBalance2
        '
        Me.mbRecBalance2.DecimalPlaces = 2
        Me.mbRecBalance2.Location = New System.Drawing.Point(128, 192)
        Me.mbRecBalance2.Name = "mbRecBalance2"
        Me.mbRecBalance2.StopNegatives = False
        Me.mbRecBalance2.TabIndex = 6
        Me.mbRecBalance2.Text = "0.00"
        Me.mbRecBalance2.TruncatePlaces = 0
        '
        'NominalCodesWarning
        '
        Me.NominalCodesWarning.Image = CType(resources.GetObject("NominalCodesWarning.Image"), System.Drawing.Image)
        Me.NominalCodesWarning.Location = New System.Drawing.Point(280, 81)
        Me.NominalCodesWarning.Name = "NominalCodesWarning"
        Me.NominalCodesWarning.Size = New System.Drawing.Size(8, 20)
        Me.NominalCodesWarning.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.NominalCodesWarning.TabIndex = 55
        Me.NominalCodesWarning.TabStop = False
        Me.NominalCodesWarning.Visible = False
        '
        'NominalCodes
        '
        Me.NominalCodes.AnalysisCodeToDisplay = Nothing
        Me.NominalCodes.AppEngine = Nothing
        Me.NominalCodes.AvoidNominalCodeDuplication = False
        Me.NominalCodes.BusinessObject = Nothing
        Me.NominalCodes.ContactID = 0
        Me.NominalCodes.Location = New System.Drawing.Point(128, 80)
        Me.NominalCodes.Name = "NominalCodes"
        Me.NominalCodes.NominalAccountID = 0
        Me.NominalCodes.NominalCode = Nothing
        Me.NominalCodes.NominalIDAssociated = 0
        Me.NominalCodes.ShowOnlyBanks = False
        Me.NominalCodes.ShowOnlyCustomers = False
        Me.NominalCodes.ShowOnlySuppliers = False
        Me.NominalCodes.Size = New System.Drawing.Size(144, 48)
        Me.NominalCodes.TabIndex = 56
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 104)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(96, 16)
        Me.Label1.TabIndex = 57
        Me.Label1.Text = "Description"
        '
        'BankAccounts
        '
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.NominalCodes)
        Me.Controls.Add(Me.NominalCodesWarning)
        Me.Controls.Add(Me.mbRecBalance2)
        Me.Controls.Add(Me.mbCurrentBalance2)
        Me.Controls.Add(Me.cmbAccountType)
        Me.Controls.Add(Me.lbAccountType)
        Me.Controls.Add(Me.btnSaveDelete)
        Me.Controls.Add(Me.btnNew)
        Me.Controls.Add(Me.btnForward)
        Me.Controls.Add(Me.btnBack)
        Me.Controls.Add(Me.txtRollNumber)
        Me.Controls.Add(Me.txtSortCode1)
        Me.Controls.Add(Me.txtAccountNumber)
        Me.Controls.Add(Me.lbRecBalance)
        Me.Controls.Add(Me.lbCurrentBalance)
        Me.Controls.Add(Me.lbNominalID)
        Me.Controls.Add(Me.lbRollNumber)
        Me.Controls.Add(Me.lbSortCode)
        Me.Controls.Add(Me.lbAccountNumber)
        Me.Name = "BankAccounts"
        Me.Size = New System.Drawing.Size(312, 272)
        Me.ResumeLayout(False)

    End Sub

End Class
