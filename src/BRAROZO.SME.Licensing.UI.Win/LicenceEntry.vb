' A licence editing panel, hosted inside a parent form, that shows the stored licence, lets the
' user change the organisation name, expiry date, company limit and authorisation code, and writes
' the result back. Load fills the fields from the Licence property, which must be set first. Each
' field handler reports pass or fail through m_Events.FireSendLicenseValidity. CheckScreenLicence
' builds a licence from the screen values and enables the update button only when its generated
' code matches the typed one. The update click then may clear or rename companies, saves and
' reloads the licence, and closes the parent form.
Imports BRAROZO.SME.Licensing
Imports BRAROZO.SME.Financials.BusinessLogic

Public Class LicenceEntry
	''' <summary>
	''' Shared notifier: every validation path raises True or False through it.
	''' </summary>
	Dim m_Events As New BRAROZO.SME.Financials.Win.Events.Events
	Private pLicence As License
	Private pAppEngine As appEngine

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call

	End Sub

	''' <summary>
	''' CheckScreenLicence and the update click read this without a Nothing check, so it has to be
	''' assigned before the user can reach those paths.
	''' </summary>
	Public Property Licence() As License
		Get
			Return pLicence
		End Get
		Set(ByVal Value As License)
			pLicence = Value
		End Set
	End Property

	''' <summary>
	''' Optional; when Nothing, the loaded-company check and the single-company rename in the update
	''' click are skipped.
	''' </summary>
	Public Property AppEngin() As appEngine
		Get
			Return pAppEngine
		End Get
		Set(ByVal Value As appEngine)
			pAppEngine = Value
		End Set
	End Property

	Private Sub LicenceEntry_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		Dim regWriter1 As Functions.ConfigReaderWriter
		Dim regWriter2 As Functions.ConfigReaderWriter
		Dim RegValue As DateTime
		' The button starts disabled; only a matching code in CheckScreenLicence turns it on.
		btUpdateLicence.Enabled = False
		If Not pLicence Is Nothing Then
			Product.Text = Application.ProductName
			OrganisationName.Text = pLicence.CompanyName
			KeyCode.Text = pLicence.KeyCode
			ExpiryDate.DateTime = pLicence.ExpiryDate
			Limit1.Text = CStr(pLicence.Limit1)
			CompaniesUsed.Value = pLicence.Companies.Count

			'If a date is written to the settings file then 
			'we cannot change the date of the licence there are 
			'too many variations which can change the date without the 
			'user running out of the evaluation...
			regWriter1 = New Functions.ConfigReaderWriter
			regWriter2 = New Functions.ConfigReaderWriter
			' If the marker cannot be read or parsed as a date, today's date is written, so the
			' marker exists after the first load.
			Try
				RegValue = DateTime.Parse(regWriter1.ReadXMLData("FinancialsSettings", "LicenseDateMarker", Functions.ConfigReaderWriter.ConfigFileType.Application))
			Catch ex As Exception
				regWriter1.WriteXMLData("FinancialsSettings", "LicenseDateMarker", Functions.ConfigReaderWriter.ConfigFileType.Application, Date.Today.Date)
			End Try
			' A true LockLicenseDate setting stops the user editing the expiry date.
			If regWriter1.ConvertToBoolean(regWriter1.ReadXMLData("FinancialsSettings", "LockLicenseDate", Functions.ConfigReaderWriter.ConfigFileType.Application)) Then
				ExpiryDate.Enabled = False
			End If
		End If
		' Me.ParentForm must be non-Nothing here; inside the options dialog the cancel button is
		' hidden and the update button is relabelled and widened.
		If Me.ParentForm.Name = "dlgOptions" Then
			btCancel.Visible = False
			btUpdateLicence.Text = "Update Licence"
			btUpdateLicence.Width = 120
		End If
	End Sub
	Private Sub Limit1_ValidationError(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinEditors.ValidationErrorEventArgs) Handles Limit1.ValidationError
		Limit1ErrorProvider.SetError(Limit1, "Must be over zero")
		m_Events.FireSendLicenseValidity(False)
	End Sub
	Private Sub Limit1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Limit1.Validated
		Limit1ErrorProvider.SetError(Limit1, "")
		m_Events.FireSendLicenseValidity(True)
	End Sub
	Private Sub OrganisationName_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles OrganisationName.Leave

		If Not Licence Is Nothing Then
			' The key code is recomputed from the typed name each time focus leaves, even if the
			' name did not change.
			KeyCode.Text = Licence.GetCustomerCode(OrganisationName.Text)
			' Only an edited name that differs after trimming is checked; a name of two characters
			' such as "AB" passes here but later fails CheckScreenLicence, which needs more than
			' two.
			If OrganisationName.Modified = True And Trim(pLicence.CompanyName) <> Trim(OrganisationName.Text) Then
				If OrganisationName.Text.Length < 2 Then
					OrgansiationNameErrorProvider.SetError(OrganisationName, "The company name must contain at least two characters")
					m_Events.FireSendLicenseValidity(False)
				Else
					' This branch raises no validity event, so the previous validity state stands.
					OrgansiationNameErrorProvider.SetError(OrganisationName, "NOTE: Changing the company name will require a new authorisation code")
					MsgBox("NOTE: Changing the company name will require a new authorisation code", MsgBoxStyle.Information, "Company Name")
				End If
			Else
				OrgansiationNameErrorProvider.SetError(OrganisationName, "")
				m_Events.FireSendLicenseValidity(True)
			End If
		End If
	End Sub
	Private Sub AuthorisationCode_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles AuthorisationCode.Leave
		CheckScreenLicence()
	End Sub
	Private Sub AuthorisationCode_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles AuthorisationCode.KeyUp
		' The check runs as soon as the eighth character is typed; at any other length the error
		' is cleared, so a partial code shows no error until focus leaves.
		If AuthorisationCode.Text.Length = 8 Then
			CheckScreenLicence()
		Else
			AuthorisationCodeErrorProvider.SetError(AuthorisationCode, "")
			m_Events.FireSendLicenseValidity(True)
		End If
	End Sub
	Private Sub ExpiryDate_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExpiryDate.Leave
		' Only dates before today are rejected; today itself is accepted.
		If ExpiryDate.DateTime < Date.Today Then
			ExpiryDateErrorProvider.SetError(ExpiryDate, "A valid date must be entered, A licence cannot be given without a valid expiry date.")
			m_Events.FireSendLicenseValidity(False)
		Else
			ExpiryDateErrorProvider.SetError(ExpiryDate, "")
			m_Events.FireSendLicenseValidity(True)
		End If
	End Sub
	Private Sub Limit1_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Limit1.Leave
		btUpdateLicence.Focus()
	End Sub

	''' <summary>
	''' GetLicence(1) loads a base licence before the screen values overwrite its fields, so
	''' GenerateAuthCode works from what the user typed. The expiry date is compared with the stored
	''' licence's last-opened date first. When that test fails, the code is not compared at all.
	''' </summary>
	Private Sub CheckScreenLicence()
		Dim screenLicence As License
		screenLicence = New License
		If OrganisationName.Text.Length > 2 Then
			screenLicence.GetLicence(1)
			screenLicence.ProductID = 1
			screenLicence.CompanyName = OrganisationName.Text
			screenLicence.KeyCode = KeyCode.Text
			screenLicence.ExpiryDate = CDate(ExpiryDate.DateTime)
			screenLicence.Limit1 = CInt(Limit1.Value)
			If ExpiryDate.Value < pLicence.LastDateOpened Then
				ExpiryDateErrorProvider.SetError(ExpiryDate, "The expiry date of the licence is less than the last time the licence was updated (" & pLicence.LastDateOpened.ToShortDateString & "), Please contact BRAROZO Support")
				m_Events.FireSendLicenseValidity(False)
				btUpdateLicence.Enabled = False
			Else
				' Plain string comparison, so case and surrounding spaces in the typed code
				' matter.
				If screenLicence.GenerateAuthCode <> AuthorisationCode.Text Then
					AuthorisationCodeErrorProvider.SetError(AuthorisationCode, "Authorisation code is invalid check details")
					m_Events.FireSendLicenseValidity(False)
					btUpdateLicence.Enabled = False
				Else
					btUpdateLicence.Enabled = True
					AuthorisationCodeErrorProvider.SetError(AuthorisationCode, "")
					m_Events.FireSendLicenseValidity(True)
				End If
			End If
		Else
			OrgansiationNameErrorProvider.SetError(OrganisationName, "NOTE: The company name must contain more than two characters")
			m_Events.FireSendLicenseValidity(False)
			btUpdateLicence.Enabled = False
		End If
	End Sub


	''' <summary>
	''' DialogResult starts as Yes and each confirmation stage can turn it to No, which skips every
	''' later stage. For example, if the limit drops from 5 to 3 while a company is loaded, the
	''' result becomes No and nothing is saved.
	''' </summary>
	Private Sub UpdateLicenceButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btUpdateLicence.Click
		Dim UpdateLicenceEvent As New BRAROZO.SME.Financials.Win.Events.Events
		Dim DialogResult As DialogResult
		Dim lComp As Company

		'reset errors
		AuthorisationCodeErrorProvider.SetError(AuthorisationCode, "")
		OrgansiationNameErrorProvider.SetError(OrganisationName, "")
		ExpiryDateErrorProvider.SetError(ExpiryDate, "")
		Limit1ErrorProvider.SetError(Limit1, "")
		m_Events.FireSendLicenseValidity(True)

		' Any name other than the exact evaluation text resets the grace period end to 1 January
		' 1899.
		If OrganisationName.Text <> "BRAROZO Evaluation" Then
			Licence.GracePeriodEnd = New Date(1899, 1, 1)
		End If
		DialogResult = vbYes
		' RemoveAllCompanies runs only when the limit is lowered, the user agrees and no company
		' Guid is loaded.
		If Licence.Limit1 > Limit1.Value Then
			DialogResult = MsgBox("The licence is being reduced in the number of companies that can be created." & Chr(13) & _
								  "If you do this the companies list will be reset so that you can add the" & Chr(13) & _
								  "reduced number of companies again that your licence allows" & Chr(13) & _
								  "Are you sure you wish to continue?", MsgBoxStyle.YesNo, "Reduction in Licence")
			If DialogResult = vbYes Then

				If Not AppEngin Is Nothing Then
					If AppEngin.CompanyGuid <> "" Then
						MsgBox("A licence cannot be reduced while a company is loaded, please unload the company and then reduce the licence", MsgBoxStyle.Critical, "Unload Company")
						DialogResult = vbNo
					End If
				End If

				If DialogResult <> vbNo Then
					Licence.RemoveAllCompanies()
				End If
			End If
		End If
		If DialogResult = vbYes Then
			' With a limit of one, an edited name is copied to the current company, which is
			' saved. The matching entry in AppEngin.Licence is updated and the company list and
			' overview are refreshed.
			If (Limit1.Value = 1) And (OrganisationName.Modified = True) Then
				DialogResult = MsgBox("Changing the organisation name, when the licence" & vbCrLf & _
										"limit is one will change your company's" & vbCrLf & _
										"name to be that on the licence" & vbCrLf & _
										"Do you wish to continue?", MsgBoxStyle.YesNo, "Confirm Company Name Change")
				If DialogResult = vbYes Then
					If Not AppEngin Is Nothing Then
						lComp = New Company
						AppEngin.CurrentCompany.Name = OrganisationName.Text
						AppEngin.CurrentCompany.Save()
						lComp = AppEngin.Licence.FindCompany(AppEngin.CompanyGuid)
						If Not lComp Is Nothing Then
							lComp.CompanyName = OrganisationName.Text
							AppEngin.Licence.UpdateCompany(lComp)
						End If
						UpdateLicenceEvent.FireRefreshCompanyListEvent()
						UpdateLicenceEvent.FireRefreshCompanyOverviewEvent(AppEngin)
					End If
				End If
			End If
		End If

		' Screen values are written into the licence and persisted. GetLicence(1) then reloads it,
		' so the object reflects the stored state.
		If DialogResult = vbYes Then
			Licence.CompanyName = OrganisationName.Text
			Licence.KeyCode = KeyCode.Text
			Licence.ExpiryDate = CDate(ExpiryDate.DateTime)
			Licence.Limit1 = CInt(Limit1.Value)
			Licence.AuthorisationCode = AuthorisationCode.Text
			Licence.UpdateLicense()
			Licence.GetLicence(1)
			MsgBox("Licence has been updated successfully", MsgBoxStyle.Information, "BRAROZO Bookkeeping")
		End If
		' The parent form closes with OK on every path, including when the user answered No and
		' nothing was saved.
		Me.ParentForm.DialogResult = DialogResult.OK
		Me.ParentForm.Close()
	End Sub
	Private Sub Limit1_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Limit1.Enter
		' Selecting the whole value on entry lets typing replace it.
		Limit1.SelectAll()
	End Sub

	Private Sub ExpiryDate_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExpiryDate.Enter
		ExpiryDate.SelectAll()
	End Sub

	''' <summary>
	''' Once enabled, the button becomes the parent's accept button so Enter triggers the update;
	''' disabling it later does not undo this.
	''' </summary>
	Private Sub UpdateLicenceButton_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles btUpdateLicence.EnabledChanged
		If btUpdateLicence.Enabled Then
			Me.ParentForm.AcceptButton = btUpdateLicence
		End If
	End Sub

	Private Sub OrganisationName_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OrganisationName.ValueChanged
		' Typing a name of two or more characters clears the name error immediately, before focus
		' leaves.
		If OrganisationName.Text.Length > 1 Then
			OrgansiationNameErrorProvider.SetError(OrganisationName, "")
			m_Events.FireSendLicenseValidity(True)
		End If
	End Sub

	Private Sub btCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btCancel.Click

	End Sub
End Class
