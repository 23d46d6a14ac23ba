' Decides at startup whether the financials form may open, by checking a licence object's flags
' and dates, prompting the user through message boxes and optionally showing a licence entry
' dialog. PoliceLicence sets two flags, EnterDetails and DoExit, across its branches, then runs
' the entry dialog if asked and returns False when DoExit is set. Branches close the splash screen
' before any prompt, and most refresh the window title through SetFormTitle. That title uses the
' product version and, when a company is loaded, the database file name taken from the connection
' string.
Imports BRAROZO.SME.Financials.Win.Tools
Imports BRAROZO.SME.Functions

Partial Public Class FinApp
	Inherits System.Windows.Forms.Form


#Region "Declarations"

#End Region


	''' <summary>
	''' Used to test for a valid licence, any time the licence has expired may proceed, else lock down
	''' </summary>
	''' <param name="Lic"></param>
	''' <returns></returns>
	''' <remarks>
	''' Changes to this function will need to be updated if logic changes for lockouts.
	''' </remarks>
	Private Function PoliceLicence(ByVal Lic As BRAROZO.SME.Licensing.License, ByVal connectionString As String) As Boolean
		' Result keeps its default value, neither Yes nor No, on paths that show no Yes/No prompt,
		' so the answer handling further down is skipped for them.
		Dim Result As DialogResult
		Dim DoExit As Boolean = False
		Dim EnterDetails As Boolean = False

		' An unlicensed state is split into grace licence, valid but not started or expired,
		' changed system date, and corrupt.
		If Lic.IsLicensed = False Then
			If Lic.GraceLicence = True Then
				'check that grace period has not expired.
				CloseSplashScreen()
				Result = MsgBox("Grace period has expired, Would You like" & Chr(13) & _
				"to enter details of your full licence now?" & Chr(13) & _
				"Note: To continue must enter licence details now.", MsgBoxStyle.YesNo, "Grace period has expired")

				SetFormTitle(connectionString)
			ElseIf Lic.GraceLicence = False And Lic.Corrupt = False Then
				If Lic.DateEntered > System.DateTime.Now Then
					'licence is not due to start until the entered has date passed
					CloseSplashScreen()
					Result = MsgBox("Licence due to start on " & Lic.DateEntered.ToLongDateString & ". " & Chr(13) & _
					"Would you like to enter details of your full licence now?" & Chr(13) & _
					"Note: To continue you must enter licence details now.", MsgBoxStyle.YesNo, "Licence has not started, You must enter licence details now")
					SetFormTitle(connectionString)
				Else
					'is in the date so licence has expired check that grace period is not exceeded
					Dim expiry As DateTime = Lic.ExpiryDate.AddMonths(1)
					' The grace window runs one month past ExpiryDate; for example, an expiry of
					' 15 March gives a cutoff of 15 April, so opening on 10 April shows the grace
					' notice while 16 April reaches the expired prompt.
					If expiry.Date >= Date.Today.Date Then
						'licence is expired but grace period extension is in the future.
						CloseSplashScreen()
						Result = MsgBox("This Licence has expired, but a months grace has been added" & vbNewLine & "No Access to this application will be allowed after " & CType(expiry, String), MsgBoxStyle.OkOnly, "Grace Period")
						EnterDetails = False
						DoExit = False

						Dim configReader As New ConfigReaderWriter()
						Dim configConverter As New ConfigReaderWriter()
						Dim dateMarker As DateTime
						Dim markerRead As Boolean
						' A stored date marker is compared with today to detect a clock set back;
						' when the read or parse fails, the marker, grace date and lock flag are
						' written to the application config and processing continues.
						Try
							dateMarker = DateTime.Parse(configReader.ReadXMLData("FinancialsSettings", "LicenseDateMarker", ConfigReaderWriter.ConfigFileType.Application))
							markerRead = True
						Catch ex As Exception
							configReader.WriteXMLData("FinancialsSettings", "LicenseDateMarker", ConfigReaderWriter.ConfigFileType.Application, CType(Date.Today.Date, String))
							configReader.WriteXMLData("FinancialsSettings", "GracePeriodDate", ConfigReaderWriter.ConfigFileType.Application, CType(expiry.Date, String))
							configReader.WriteXMLData("FinancialsSettings", "LockLicenseDate", ConfigReaderWriter.ConfigFileType.Application, configConverter.ConvertFromBoolean(True))
							markerRead = True
						End Try
						If markerRead Then
							Try
								' A today earlier than the recorded marker is treated as a
								' rolled-back clock, and DoExit makes the method return False.
								If Date.Today.Date < dateMarker Then
									CloseSplashScreen()
									MsgBox("Your system date appears to be corrupt. Please ensure that your system date is properly configured." & vbNewLine & "You will not be allowed to proceed until this correction has been made.", MsgBoxStyle.Exclamation, "Possible Invalid System Date")
									DoExit = True
									EnterDetails = False
								End If
							Catch ex As Exception
							End Try
						End If
					Else
						'licence is expired and no grace period exists
						CloseSplashScreen()
						Result = MsgBox("Licence has expired, Would You like to enter details of your full licence now?" & Chr(13) & _
						"Note: To continue must enter licence details now.", MsgBoxStyle.YesNo, "Licence has expired, You must enter licence details now")
						SetFormTitle(connectionString)
					End If
				End If
			ElseIf Lic.SystemDateChanged Then
				CloseSplashScreen()
				MsgBox("The application has been opened after your licence expired, please restore your system date to the correct date, and then provide a valid licence", MsgBoxStyle.Critical, "System date has changed")
				DoExit = True
				EnterDetails = False
			ElseIf Lic.Corrupt Then
				'Licence does not match what is in the db - which means licence has been tampered with, we should lock down
				CloseSplashScreen()
				Result = MsgBox("Licence is corrupt, , Would You like" & Chr(13) & _
				"to enter details of your full licence now?" & Chr(13) & _
				"Note: To continue must enter licence details now.", MsgBoxStyle.YesNo, "Licence is corrupt, , You must enter licence details now")
				SetFormTitle(connectionString)
			End If
			' Yes on any unlicensed prompt opens the licence entry dialog; No sets LastDateOpened
			' to the day before expiry and saves the licence before asking the user to confirm
			' cancellation.
			If Result = MsgBoxResult.Yes Then
				EnterDetails = True
				DoExit = True
			ElseIf Result = MsgBoxResult.No Then
				'need to exit and Terminate the application
				Lic.LastDateOpened = Lic.ExpiryDate.AddDays(-1)
				Lic.UpdateLicense(True)
				Dim s As String = "Company details will be cleared if you select the Cancel Button now." & Chr(10) & Chr(13) & _
				  "Do you wish to proceed with your Cancellation of this application. Press YES to proceed, Press NO to continue entering full licence details now."
				Dim result1 As DialogResult = MessageBox.Show(s, "Cancel application", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2)
				If result1 = MsgBoxResult.Yes Then
					DoExit = True
				Else
					EnterDetails = True
					DoExit = False
				End If
				EnterDetails = False
				DoExit = True
			End If
		Else
			' A licensed grace licence offers early entry of full details, and a DateEntered still
			' in the future gives a second prompt and forces DoExit.
			If Lic.GraceLicence = True Then
				'check that grace period has not expired.
				CloseSplashScreen()
				Result = MsgBox("This is a grace licence would you like to enter full licence details now?", MsgBoxStyle.YesNo, "BRAROZO Bookkeeping")
				If Result = MsgBoxResult.Yes Then
					EnterDetails = True
					DoExit = False
				End If

				SetFormTitle(connectionString)
				If Lic.DateEntered > System.DateTime.Now Then
					'licence is not due to start until the entered has date passed
					CloseSplashScreen()
					Result = MsgBox("This grace licence is not due to start until " & Lic.DateEntered.ToLongDateString & Chr(13) & _
					"Would you like to enter your full licence to start today?", MsgBoxStyle.YesNo Or MsgBoxStyle.Exclamation, "Future licence")
					If Result = MsgBoxResult.Yes Then
						EnterDetails = True
					End If
					DoExit = True
				End If
			Else
				EnterDetails = False
				DoExit = False
				' diff.Days counts whole days until expiry; with 20 days left and neither marker
				' stored, the 30-day reminder shows and LicenceMessage becomes "30Done", and once
				' within 7 days the 7-day reminder fires because its own marker differs.
				Dim diff As TimeSpan = Lic.ExpiryDate.Subtract(Date.Today)
				If diff.Days <= 7 And Lic.LicenceMessage <> "7Done" Then
					CloseSplashScreen()
					MsgBox("Your licence expires in " & diff.Days.ToString & " days time.", MsgBoxStyle.OkOnly, "Licence Expiry Reminder")
					Lic.LicenceMessage = "7Done"
					Lic.UpdateLicense()
				ElseIf diff.Days <= 30 And Lic.LicenceMessage <> "30Done" Then
					CloseSplashScreen()
					MsgBox("Your licence expires in " & diff.Days.ToString & " days time.", MsgBoxStyle.OkOnly, "Licence Expiry Reminder")
					Lic.LicenceMessage = "30Done"
					Lic.UpdateLicense()
				End If

				SetFormTitle(connectionString)
			End If
		End If


		' Cancel in the entry dialog lets a grace licence continue but exits otherwise, while any
		' other result continues; GetLicence(1) is called on the licence afterwards whatever the
		' result.
		If EnterDetails = True Then
			Dim LE As New EnterLic
			LE.LicenceEntry1.AppEngin = appFinancials
			LE.LicenceEntry1.Licence = Lic
			Dim result1 As DialogResult = LE.ShowDialog(Me)
			If result1 = DialogResult.Cancel Then
				EnterDetails = False
				If Lic.GraceLicence = True Then
					DoExit = False
				Else
					DoExit = True
				End If
			Else
				DoExit = False
			End If
			Lic.GetLicence(1)
		End If

		If DoExit = True Then
			Return False
		End If
		Return True
	End Function


	''' <summary>
	''' Stops the splash screen's timer and then closes it, and does nothing when no splash screen
	''' exists.
	''' </summary>
	Private Sub CloseSplashScreen()
		If Not splashScreen Is Nothing Then
			splashScreen.Timer1.Stop()
			splashScreen.Close()
		End If
	End Sub

	Private Sub SetFormTitle(ByVal connectionString As String)
		Dim functions As New BRAROZO.SME.Functions.Functions()
		Dim version() As String = Application.ProductVersion.Split(CType(".", Char()), 4)
		' Without a loaded application engine the title shows only the product name and version;
		' otherwise it also shows the current company name and the database file name.
		If appFinancials Is Nothing Then
			Me.Text = String.Format("{0} ( Version {1}.{2} )", Application.ProductName, version(0), version(1))
		Else
			Debug.Assert(connectionString IsNot Nothing)
			Dim path, filename As String
			path = functions.ExtractPathFromConnectionString(connectionString)
			filename = functions.ExtractFilenameFromConnectionString(connectionString)
			' The path and file name pulled from the connection string are joined and their
			' surrounding apostrophes stripped, and GetFileName keeps only the file part for the
			' title.
			path &= filename
			path = functions.StripSurroundingApostrophes(path)
			Me.Text = String.Format("{0} {1}.{2} - {3} ({4})", Application.ProductName, version(0), version(1), CType(appFinancials.CurrentCompany, BRAROZO.SME.Contact.cContact).Name, System.IO.Path.GetFileName(path))

		End If
	End Sub

End Class
