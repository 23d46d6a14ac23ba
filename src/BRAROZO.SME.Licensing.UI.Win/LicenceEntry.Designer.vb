Partial Class LicenceEntry
	Inherits System.Windows.Forms.UserControl

	Friend WithEvents btUpdateLicence As Infragistics.Win.Misc.UltraButton
	Friend WithEvents btCancel As Infragistics.Win.Misc.UltraButton
	Friend WithEvents AuthorisationCodeErrorProvider As System.Windows.Forms.ErrorProvider
	Friend WithEvents ExpiryDateErrorProvider As System.Windows.Forms.ErrorProvider
	Friend WithEvents Limit1 As Infragistics.Win.UltraWinEditors.UltraNumericEditor
	Friend WithEvents ProductLabel As Infragistics.Win.Misc.UltraLabel
	Friend WithEvents Product As Infragistics.Win.UltraWinEditors.UltraTextEditor
	Friend WithEvents Limit1ErrorProvider As System.Windows.Forms.ErrorProvider
	Friend WithEvents AuthorisationCode As Infragistics.Win.UltraWinEditors.UltraTextEditor
	Friend WithEvents OrganisationNameLabel As Infragistics.Win.Misc.UltraLabel
	Friend WithEvents KeyCodeLabel As Infragistics.Win.Misc.UltraLabel
	Friend WithEvents ExpiryDateLabel As Infragistics.Win.Misc.UltraLabel
	Friend WithEvents NumberOfCompaniesLabel As Infragistics.Win.Misc.UltraLabel
	Friend WithEvents OrgansiationNameErrorProvider As System.Windows.Forms.ErrorProvider
	Friend WithEvents CompaniesUsedLabel As Infragistics.Win.Misc.UltraLabel
	Friend WithEvents OrganisationName As Infragistics.Win.UltraWinEditors.UltraTextEditor
	Friend WithEvents KeyCode As Infragistics.Win.UltraWinEditors.UltraTextEditor
	Friend WithEvents ExpiryDate As Infragistics.Win.UltraWinEditors.UltraDateTimeEditor
	Friend WithEvents AuthorisationCodeLabel As Infragistics.Win.Misc.UltraLabel
	Friend WithEvents CompaniesUsed As Infragistics.Win.UltraWinEditors.UltraNumericEditor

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
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
		Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
		Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
		Me.ProductLabel = New Infragistics.Win.Misc.UltraLabel
		Me.Product = New Infragistics.Win.UltraWinEditors.UltraTextEditor
		Me.OrganisationNameLabel = New Infragistics.Win.Misc.UltraLabel
		Me.KeyCodeLabel = New Infragistics.Win.Misc.UltraLabel
		Me.ExpiryDateLabel = New Infragistics.Win.Misc.UltraLabel
		Me.NumberOfCompaniesLabel = New Infragistics.Win.Misc.UltraLabel
		Me.CompaniesUsedLabel = New Infragistics.Win.Misc.UltraLabel
		Me.OrganisationName = New Infragistics.Win.UltraWinEditors.UltraTextEditor
		Me.KeyCode = New Infragistics.Win.UltraWinEditors.UltraTextEditor
		Me.ExpiryDate = New Infragistics.Win.UltraWinEditors.UltraDateTimeEditor
		Me.Limit1 = New Infragistics.Win.UltraWinEditors.UltraNumericEditor
		Me.CompaniesUsed = New Infragistics.Win.UltraWinEditors.UltraNumericEditor
		Me.AuthorisationCodeLabel = New Infragistics.Win.Misc.UltraLabel
		Me.AuthorisationCode = New Infragistics.Win.UltraWinEditors.UltraTextEditor
		Me.AuthorisationCodeErrorProvider = New System.Windows.Forms.ErrorProvider
		Me.OrgansiationNameErrorProvider = New System.Windows.Forms.ErrorProvider
		Me.btUpdateLicence = New Infragistics.Win.Misc.UltraButton
		Me.Limit1ErrorProvider = New System.Windows.Forms.ErrorProvider
		Me.ExpiryDateErrorProvider = New System.Windows.Forms.ErrorProvider
		Me.btCancel = New Infragistics.Win.Misc.UltraButton
		CType(Me.Product, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.OrganisationName, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.KeyCode, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.ExpiryDate, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.Limit1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.CompaniesUsed, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.AuthorisationCode, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'ProductLabel
		'
		Me.ProductLabel.Location = New System.Drawing.Point(8, 8)
		Me.ProductLabel.Name = "ProductLabel"
		Me.ProductLabel.Size = New System.Drawing.Size(104, 16)
		Me.ProductLabel.TabIndex = 2
		Me.ProductLabel.Text = "Product"
		'
		'Product
		'
		Appearance2.BackColorDisabled = System.Drawing.Color.GhostWhite
		Appearance2.BackColorDisabled2 = System.Drawing.Color.GhostWhite
		Appearance2.ForeColorDisabled = System.Drawing.SystemColors.GrayText
		Me.Product.Appearance = Appearance2
		Me.Product.Enabled = False
		Me.Product.Location = New System.Drawing.Point(144, 0)
		Me.Product.MaxLength = 100
		Me.Product.Name = "Product"
		Me.Product.ReadOnly = True
		Me.Product.Size = New System.Drawing.Size(256, 21)
		Me.Product.TabIndex = 3
		'
		'OrganisationNameLabel
		'
		Me.OrganisationNameLabel.Location = New System.Drawing.Point(8, 32)
		Me.OrganisationNameLabel.Name = "OrganisationNameLabel"
		Me.OrganisationNameLabel.Size = New System.Drawing.Size(104, 16)
		Me.OrganisationNameLabel.TabIndex = 2
		Me.OrganisationNameLabel.Text = "Company Name"
		'
		'KeyCodeLabel
		'
		Me.KeyCodeLabel.Location = New System.Drawing.Point(8, 56)
		Me.KeyCodeLabel.Name = "KeyCodeLabel"
		Me.KeyCodeLabel.Size = New System.Drawing.Size(120, 16)
		Me.KeyCodeLabel.TabIndex = 2
		Me.KeyCodeLabel.Text = "Customer Key Code"
		'
		'ExpiryDateLabel
		'
		Me.ExpiryDateLabel.Location = New System.Drawing.Point(8, 80)
		Me.ExpiryDateLabel.Name = "ExpiryDateLabel"
		Me.ExpiryDateLabel.Size = New System.Drawing.Size(104, 16)
		Me.ExpiryDateLabel.TabIndex = 2
		Me.ExpiryDateLabel.Text = "Expiry Date"
		'
		'NumberOfCompaniesLabel
		'
		Me.NumberOfCompaniesLabel.Location = New System.Drawing.Point(8, 104)
		Me.NumberOfCompaniesLabel.Name = "NumberOfCompaniesLabel"
		Me.NumberOfCompaniesLabel.Size = New System.Drawing.Size(128, 16)
		Me.NumberOfCompaniesLabel.TabIndex = 2
		Me.NumberOfCompaniesLabel.Text = "Number of Companies"
		'
		'CompaniesUsedLabel
		'
		Me.CompaniesUsedLabel.Location = New System.Drawing.Point(8, 128)
		Me.CompaniesUsedLabel.Name = "CompaniesUsedLabel"
		Me.CompaniesUsedLabel.Size = New System.Drawing.Size(104, 16)
		Me.CompaniesUsedLabel.TabIndex = 2
		Me.CompaniesUsedLabel.Text = "Companies Used"
		'
		'OrganisationName
		'
		Me.OrganisationName.Location = New System.Drawing.Point(144, 24)
		Me.OrganisationName.MaxLength = 100
		Me.OrganisationName.Name = "OrganisationName"
		Me.OrganisationName.Size = New System.Drawing.Size(256, 21)
		Me.OrganisationName.TabIndex = 1
		'
		'KeyCode
		'
		Appearance1.BackColorDisabled = System.Drawing.Color.GhostWhite
		Appearance1.BackColorDisabled2 = System.Drawing.Color.GhostWhite
		Appearance1.ForeColorDisabled = System.Drawing.SystemColors.GrayText
		Me.KeyCode.Appearance = Appearance1
		Me.KeyCode.Enabled = False
		Me.KeyCode.Location = New System.Drawing.Point(144, 48)
		Me.KeyCode.MaxLength = 8
		Me.KeyCode.Name = "KeyCode"
		Me.KeyCode.ReadOnly = True
		Me.KeyCode.Size = New System.Drawing.Size(256, 21)
		Me.KeyCode.TabIndex = 2
		'
		'ExpiryDate
		'
		Me.ExpiryDate.Location = New System.Drawing.Point(144, 72)
		Me.ExpiryDate.Name = "ExpiryDate"
		Me.ExpiryDate.Size = New System.Drawing.Size(88, 21)
		Me.ExpiryDate.TabIndex = 3
		'
		'Limit1
		'
		Me.Limit1.Location = New System.Drawing.Point(144, 96)
		Me.Limit1.MaxValue = 1000
		Me.Limit1.MinValue = 1
		Me.Limit1.Name = "Limit1"
		Me.Limit1.PromptChar = Global.Microsoft.VisualBasic.ChrW(32)
		Me.Limit1.Size = New System.Drawing.Size(88, 21)
		Me.Limit1.TabIndex = 4
		'
		'CompaniesUsed
		'
		Appearance4.BackColorDisabled = System.Drawing.Color.GhostWhite
		Appearance4.BackColorDisabled2 = System.Drawing.Color.GhostWhite
		Appearance4.ForeColorDisabled = System.Drawing.SystemColors.GrayText
		Me.CompaniesUsed.Appearance = Appearance4
		Me.CompaniesUsed.Enabled = False
		Me.CompaniesUsed.Location = New System.Drawing.Point(144, 120)
		Me.CompaniesUsed.MaxValue = 1000
		Me.CompaniesUsed.MinValue = 0
		Me.CompaniesUsed.Name = "CompaniesUsed"
		Me.CompaniesUsed.PromptChar = Global.Microsoft.VisualBasic.ChrW(32)
		Me.CompaniesUsed.ReadOnly = True
		Me.CompaniesUsed.Size = New System.Drawing.Size(88, 21)
		Me.CompaniesUsed.TabIndex = 5
		'
		'AuthorisationCodeLabel
		'
		Me.AuthorisationCodeLabel.Location = New System.Drawing.Point(8, 152)
		Me.AuthorisationCodeLabel.Name = "AuthorisationCodeLabel"
		Me.AuthorisationCodeLabel.Size = New System.Drawing.Size(104, 16)
		Me.AuthorisationCodeLabel.TabIndex = 2
		Me.AuthorisationCodeLabel.Text = "Authorisation Code"
		'
		'AuthorisationCode
		'
		Me.AuthorisationCode.Location = New System.Drawing.Point(144, 144)
		Me.AuthorisationCode.MaxLength = 8
		Me.AuthorisationCode.Name = "AuthorisationCode"
		Me.AuthorisationCode.Size = New System.Drawing.Size(88, 21)
		Me.AuthorisationCode.TabIndex = 6
		'
		'AuthorisationCodeErrorProvider
		'
		Me.AuthorisationCodeErrorProvider.ContainerControl = Me
		'
		'OrgansiationNameErrorProvider
		'
		Me.OrgansiationNameErrorProvider.ContainerControl = Me
		'
		'btUpdateLicence
		'
		Me.btUpdateLicence.DialogResult = System.Windows.Forms.DialogResult.OK
		Me.btUpdateLicence.HotTracking = True
		Me.btUpdateLicence.Location = New System.Drawing.Point(152, 176)
		Me.btUpdateLicence.Name = "btUpdateLicence"
		Me.btUpdateLicence.Size = New System.Drawing.Size(64, 32)
		Me.btUpdateLicence.TabIndex = 7
		Me.btUpdateLicence.Text = "&OK"
		'
		'Limit1ErrorProvider
		'
		Me.Limit1ErrorProvider.ContainerControl = Me
		'
		'ExpiryDateErrorProvider
		'
		Me.ExpiryDateErrorProvider.ContainerControl = Me
		'
		'btCancel
		'
		Me.btCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.btCancel.HotTracking = True
		Me.btCancel.Location = New System.Drawing.Point(224, 176)
		Me.btCancel.Name = "btCancel"
		Me.btCancel.Size = New System.Drawing.Size(64, 32)
		Me.btCancel.TabIndex = 8
		Me.btCancel.Text = "&Cancel"
		'
		'LicenceEntry
		'
		Me.Controls.Add(Me.btCancel)
		Me.Controls.Add(Me.btUpdateLicence)
		Me.Controls.Add(Me.AuthorisationCode)
		Me.Controls.Add(Me.Limit1)
		Me.Controls.Add(Me.ExpiryDate)
		Me.Controls.Add(Me.OrganisationName)
		Me.Controls.Add(Me.Product)
		Me.Controls.Add(Me.ProductLabel)
		Me.Controls.Add(Me.OrganisationNameLabel)
		Me.Controls.Add(Me.KeyCodeLabel)
		Me.Controls.Add(Me.ExpiryDateLabel)
		Me.Controls.Add(Me.NumberOfCompaniesLabel)
		Me.Controls.Add(Me.CompaniesUsedLabel)
		Me.Controls.Add(Me.KeyCode)
		Me.Controls.Add(Me.CompaniesUsed)
		Me.Controls.Add(Me.AuthorisationCodeLabel)
		Me.Name = "LicenceEntry"
		Me.Size = New System.Drawing.Size(432, 232)
		CType(Me.Product, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.OrganisationName, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.KeyCode, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.ExpiryDate, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.Limit1, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.CompaniesUsed, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.AuthorisationCode, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub

End Class
