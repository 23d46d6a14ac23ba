''' <summary>
''' Collects and checks a nominal or database password for a company connection before the caller
''' goes on. PasswordChecker is the entry point: it asks the appEngine whether a password of the
''' requested kind is stored and, if one is, shows a Passwords dialog. That dialog's
''' NominalPasswords1 control gets the same engine, connection string and password type. The control
''' checks the typed text against the stored password, or hands the work to its ChangePassword1
''' child when the change box is ticked, and then closes its parent form with OK or Cancel.
''' PasswordChecker reads that dialog result and, for nominal passwords, the engine's saved session
''' flag to decide success.
''' </summary>
Public Class NominalPasswords
    Inherits System.Windows.Forms.UserControl
    Private m_NewPassword As String
    Private m_AppEngine As BRAROZO.SME.Financials.BusinessLogic.appEngine
    Private m_ConnectionString As String
    ''' <summary>
    ''' Set to True only when OK succeeds and a parent form exists, and to False only when Cancel is
    ''' clicked with a parent form; otherwise it keeps its default of False.
    ''' </summary>
    Private m_Successful As Boolean
    ''' <summary>
    ''' Selects the prompt text, which stored password VerifyPassword fetches, and whether OK saves
    ''' the nominal session flag.
    ''' </summary>
    Private m_PasswordType As PasswordType

    Public Property PasswordType() As PasswordType
        Get
            PasswordType = m_PasswordType
        End Get
        Set(ByVal Value As PasswordType)
            m_PasswordType = Value
        End Set
    End Property
    Public Property AppEngine() As BRAROZO.SME.Financials.BusinessLogic.appEngine
        Get
            AppEngine = m_AppEngine
        End Get
        Set(ByVal Value As BRAROZO.SME.Financials.BusinessLogic.appEngine)
            m_AppEngine = Value
        End Set
    End Property
    Public Property ConnectionStringToCheck() As String
        Get
            ConnectionStringToCheck = m_ConnectionString
        End Get
        Set(ByVal Value As String)
            m_ConnectionString = Value
        End Set
    End Property
    Public Property Successful() As Boolean
        Get
            Successful = m_Successful
        End Get
        Set(ByVal Value As Boolean)
            m_Successful = Value
        End Set
    End Property

    ''' <summary>
    ''' Settings are copied to ChangePassword1 only here, so properties set after Load do not reach
    ''' the child. The control always starts in plain-entry mode, and a type other than the two
    ''' known values leaves the label's designer text in place.
    ''' </summary>
    Private Sub NominalPasswords_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If m_PasswordType = PasswordType.DatabasePassword Then
            Me.lbPassword.Text = "Enter the database password"
        End If

        If m_PasswordType = PasswordType.NominalPassword Then
            Me.lbPassword.Text = "Enter the nominal password"
        End If


        If Not ChangePassword1 Is Nothing Then
            ChangePassword1.ConnectionStringToCheck = m_ConnectionString
            ChangePassword1.AppEngine = m_AppEngine
            ChangePassword1.PasswordType = m_PasswordType
        End If
        DisablePasswordChange()


    End Sub

    ''' <summary>
    ''' Change mode greys out the plain password prompt and box and enables the child's fields;
    ''' DisablePasswordChange does the reverse, so only one way of entering is active at a time.
    ''' </summary>
    Private Sub EnablePasswordChange()
        Me.lbPassword.Enabled = False
        Me.txtPassword.Enabled = False
        If Not ChangePassword1 Is Nothing Then ChangePassword1.EnableFields()
    End Sub

    Private Sub DisablePasswordChange()

        Me.lbPassword.Enabled = True
        Me.txtPassword.Enabled = True
        If Not ChangePassword1 Is Nothing Then ChangePassword1.DisableFields()
    End Sub

    Private Sub cbChangePassword_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbChangePassword.CheckedChanged

        If Me.cbChangePassword.Checked Then
            EnablePasswordChange()
        Else
            DisablePasswordChange()
        End If
    End Sub

    Private Sub txtPassword_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPassword.Leave

    End Sub

    ''' <summary>
    ''' The control is hidden while the step is checked, and shown again with focus in the password
    ''' box if the check fails, so the user can retry without the dialog closing.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.Visible = False
        Me.Hide()
        If CheckStepIsComplete() Then
            ' With no engine nothing is saved, yet a step passed through change mode still closes
            ' the dialog with OK.
            If Not m_AppEngine Is Nothing Then
                ' A verified plain entry saves the session flag as True, and
                ' PasswordChecker.InterimFunc later reads that flag to report success. In change
                ' mode, ChangePassword1.Continue(False) is called instead, so the flag's value
                ' then depends on the child.
                If m_PasswordType = PasswordType.NominalPassword Then ' nominal password
                    If Me.cbChangePassword.Checked = True Then
                        If Not ChangePassword1 Is Nothing Then ChangePassword1.Continue(False)
                    Else
                        m_AppEngine.SaveNominalPasswordFlag(m_ConnectionString, True)
                    End If
                End If

                ' For database passwords only change mode does extra work, because InterimFunc
                ' treats any result other than Abort or Cancel as success for this type.
                If m_PasswordType = PasswordType.DatabasePassword Then '  database password
                    If Me.cbChangePassword.Checked = True Then
                        If Not ChangePassword1 Is Nothing Then ChangePassword1.Continue(False)
                    End If
                End If
            End If

            ' The OK DialogResult is what InterimFunc receives from ShowDialog; without a parent
            ' form nothing closes and Successful stays unchanged.
            If Not Me.ParentForm Is Nothing Then
                Me.ParentForm.DialogResult = DialogResult.OK
                Me.ParentForm.Close()
                Successful = True
            End If
        Else
            Me.Visible = True
            Me.Show()
            Me.txtPassword.Focus()
        End If

    End Sub

    ''' <summary>
    ''' A Cancel result makes PasswordChecker.InterimFunc return False.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        If Not Me.ParentForm Is Nothing Then
            Me.ParentForm.DialogResult = DialogResult.Cancel
            Me.ParentForm.Close()
            Successful = False
        End If
    End Sub

    Private Sub txtConfirmPassword_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)

        Proceed(e)
    End Sub

    Private Sub txtEnterOldPassword_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)

        Proceed(e)
    End Sub

    Private Sub txtNewPassword_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)

        Proceed(e)

    End Sub

    Private Sub txtPassword_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPassword.KeyPress

        Proceed(e)
    End Sub

    Private Sub cbChangePassword_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)

        Proceed(e)
    End Sub

    ''' <summary>
    ''' Enter (Keys.Enter, character 13) runs the same path as clicking OK. Other keys pass through
    ''' untouched because e.Handled is never set.
    ''' </summary>
    Private Sub Proceed(ByVal e As System.Windows.Forms.KeyPressEventArgs)
        If e.KeyChar = Chr(Keys.Enter) Then
            Me.btnOK.Focus()
            btnOK.PerformClick()
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when bp is True; every other path leaves the function's default of False.
    ''' In change mode the child decides, and a missing child counts as incomplete. In plain mode a
    ''' mismatch shows a warning for the current type and selects the whole entry.
    ''' </summary>
    Private Function CheckStepIsComplete() As Boolean

        Dim sampleFunctions As Functions.Functions = New Functions.Functions
        Dim bp As Boolean

        If Me.cbChangePassword.Checked Then
            If Not ChangePassword1 Is Nothing Then
                bp = ChangePassword1.CheckStepIsComplete(False)
            Else
                bp = False
            End If
        Else
            If VerifyPassword(Me.txtPassword.Text) Then

                bp = True
            Else
                If m_PasswordType = PasswordType.NominalPassword Then
                    MsgBox("The nominal password entered does not match the one held in the database. Please enter again.", MsgBoxStyle.Exclamation, "Passwords Do Not Match")
                End If
                If m_PasswordType = PasswordType.DatabasePassword Then
                    MsgBox("The database password entered does not match the one held in the database. Please enter again.", MsgBoxStyle.Exclamation, "Passwords Do Not Match")
                End If
                ' Selecting the whole entry means the next keystroke replaces the rejected
                ' password.
                Me.txtPassword.SelectionStart = 0
                Me.txtPassword.SelectionLength = Len(Me.txtPassword.Text)
                Me.txtPassword.Focus()
                bp = False
            End If
        End If

        If bp = True Then
            CheckStepIsComplete = True
        End If
    End Function

    ''' <summary>
    ''' Fetches the stored password of the current type from the engine and finds, under licence 1,
    ''' the company matching the engine's CompanyGuid. That company's data path and name are given
    ''' to the comparer before comparing. Any result other than DONT_MATCH counts as a match. With
    ''' no engine, or a type that is neither, the result is False.
    ''' </summary>
    Private Function VerifyPassword(ByVal sEnteredPassword As String) As Boolean

        Dim sampleFunctions As Functions.Functions = New Functions.Functions
        Dim sRetrievedPassword As String
        Dim objLicence As New BRAROZO.SME.Licensing.License
        Dim objReturnedCompany As BRAROZO.SME.Licensing.Company
        Dim enumReturnedValue As Functions.Functions.PwdContstant

        ' The licence must be loaded and its companies populated before FindCompany can search
        ' them.
        objLicence.GetLicence(1)
        objLicence.Companies.Populate(objLicence.LicenceID)

        If Not m_AppEngine Is Nothing Then
            If m_PasswordType = PasswordType.NominalPassword Then
                sRetrievedPassword = m_AppEngine.GetNominalPassword(m_ConnectionString)

                If Not AppEngine Is Nothing Then
                    objReturnedCompany = New BRAROZO.SME.Licensing.Company
                    objReturnedCompany = objLicence.FindCompany(AppEngine.CompanyGuid)

                    ' When no company matches, the comparer keeps its default FileName and
                    ' CompanyName and the comparison still runs.
                    If Not objReturnedCompany Is Nothing Then
                        sampleFunctions.FileName = objReturnedCompany.DataPath
                        sampleFunctions.CompanyName = objReturnedCompany.CompanyName
                    End If
                End If

                enumReturnedValue = sampleFunctions.PasswordsMatch(sEnteredPassword, sRetrievedPassword)
                If enumReturnedValue = Functions.Functions.PwdContstant.DONT_MATCH Then
                    VerifyPassword = False
                Else

                    VerifyPassword = True
                End If
            ElseIf m_PasswordType = PasswordType.DatabasePassword Then
                sRetrievedPassword = m_AppEngine.GetDatabasePassword(m_ConnectionString)

                If Not AppEngine Is Nothing Then
                    objReturnedCompany = New BRAROZO.SME.Licensing.Company
                    objReturnedCompany = objLicence.FindCompany(AppEngine.CompanyGuid)

                    If Not objReturnedCompany Is Nothing Then
                        sampleFunctions.FileName = objReturnedCompany.DataPath
                        sampleFunctions.CompanyName = objReturnedCompany.CompanyName
                    End If
                End If

                enumReturnedValue = sampleFunctions.PasswordsMatch(sEnteredPassword, sRetrievedPassword)
                If enumReturnedValue = Functions.Functions.PwdContstant.DONT_MATCH Then
                    VerifyPassword = False
                Else
                    VerifyPassword = True
                End If
            End If
        End If

    End Function

 
End Class


Public Class PasswordChecker
    Private m_ConnectionString As String
    Private m_AppEngine As BRAROZO.SME.Financials.BusinessLogic.appEngine
    Private m_MDIParent As Form
    Private m_PasswordType As PasswordType

    Public Property PasswordType() As PasswordType
        Get
            PasswordType = m_PasswordType
        End Get
        Set(ByVal Value As PasswordType)
            m_PasswordType = Value
        End Set
    End Property

    Public Property ConnectionStringToCheck() As String
        Get
            ConnectionStringToCheck = m_ConnectionString
        End Get
        Set(ByVal Value As String)
            m_ConnectionString = Value
        End Set
    End Property

    ''' <summary>
    ''' A Nothing engine leaves m_AppEngine unset, which makes both Enter functions return False.
    ''' pMDIParent becomes the owner of the modal dialog.
    ''' </summary>
    Public Sub New(ByVal pAppEngine As BRAROZO.SME.Financials.BusinessLogic.appEngine, ByVal pMDIParent As Form)
        If Not pAppEngine Is Nothing Then
            m_AppEngine = pAppEngine
        End If

        m_MDIParent = pMDIParent
    End Sub

    ''' <summary>
    ''' ConnectionStringToCheck and PasswordType must be set first; the dialog branches on
    ''' m_PasswordType, not on which Enter method was called. An empty stored password returns True
    ''' with no prompt, and so does a session flag that is already True. Otherwise the dialog
    ''' decides. With no engine the result is False.
    ''' </summary>
    Public Function EnterNominalPassword() As Boolean

        If Not m_AppEngine Is Nothing Then
            If m_AppEngine.GetNominalPassword(m_ConnectionString) <> "" Then ' check for nominal password
                If m_AppEngine.GetNominalPasswordFlag(m_ConnectionString) = False Then ' or pwd saved for session. If so, skip straight to connection
                    EnterNominalPassword = InterimFunc()
                Else
                    ' skip to next line in form's code to enable successful connection
                    EnterNominalPassword = True
                End If
            Else
                EnterNominalPassword = True
            End If
        End If

    End Function

    ''' <summary>
    ''' Works like EnterNominalPassword without the session flag: an empty stored password returns
    ''' True, otherwise the dialog decides, and with no engine the result is False.
    ''' </summary>
    Public Function EnterDatabasePassword() As Boolean

        If Not m_AppEngine Is Nothing Then
            If m_AppEngine.GetDatabasePassword(m_ConnectionString) <> "" Then ' check for database password
                EnterDatabasePassword = InterimFunc()
            Else
                EnterDatabasePassword = True
            End If
        End If
    End Function

    ''' <summary>
    ''' The dialog title uses the file name extracted from the connection string. The result is
    ''' captured before Dispose, and the dialog runs modally over m_MDIParent.
    ''' </summary>
    Private Function InterimFunc() As Boolean

        Dim NomiPwds As New Passwords
        Dim sampleFunctions As Functions.Functions = New Functions.Functions
        Dim frmReturnString As String = sampleFunctions.ExtractFilenameFromConnectionString(m_ConnectionString)
        Dim nResult As DialogResult

        NomiPwds.Text = "Password Entry for: " & frmReturnString
        NomiPwds.NominalPasswords1.AppEngine = m_AppEngine
        NomiPwds.NominalPasswords1.ConnectionStringToCheck = m_ConnectionString
        NomiPwds.NominalPasswords1.PasswordType = m_PasswordType
        NomiPwds.StartPosition = FormStartPosition.CenterScreen
        nResult = NomiPwds.ShowDialog(m_MDIParent)
        NomiPwds.Dispose()

        ' Abort or Cancel gives False; btnCancel produces Cancel. For nominal passwords an OK
        ' result still needs the engine's flag to be True, so a change that leaves the flag False
        ' yields False. Database passwords return True, and any other type falls through to the
        ' default of False.
        If nResult = System.Windows.Forms.DialogResult.Abort Or nResult = System.Windows.Forms.DialogResult.Cancel Then
            InterimFunc = False
        Else
            If m_PasswordType = PasswordType.NominalPassword Then
                If m_AppEngine.GetNominalPasswordFlag(m_ConnectionString) = True Then ' check for nominal password
                    InterimFunc = True
                Else
                    InterimFunc = False
                End If
            ElseIf m_PasswordType = PasswordType.DatabasePassword Then
                InterimFunc = True
            End If
        End If

    End Function

End Class
