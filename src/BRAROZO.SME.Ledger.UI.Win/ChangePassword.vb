' Lets the user change either the nominal password or the database password of the current
' company, as chosen by PasswordType. The old password is checked against the stored one through
' VerifyPassword, both when its box is validated and again in CheckStepIsComplete, and the new and
' confirm boxes are compared through Functions.PasswordsMatch. The shared Events hooks drive the
' form from outside: OnContinue runs Continue, which calls CheckStepIsComplete and then saves
' through the appEngine, and OnActionCancelled runs ActionCancelled. AppEngine,
' ConnectionStringToCheck and PasswordType need to be set before those events fire, and Successful
' and NoAlterationsMade report the outcome back to the caller.
Imports BRAROZO.SME.Financials.Win.Events
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Functions
Imports BRAROZO.SME.Functions.Functions

Public Class ChangePassword


#Region "Declarations"
    ''' <summary>
    ''' Set True by CheckStepIsComplete when all three boxes are blank; no code in this class sets
    ''' it back to False.
    ''' </summary>
    Public NoAlterationsMade As Boolean
    Private m_NewPassword As String
    ''' <summary>
    ''' When Nothing, VerifyPassword returns False and Continue saves nothing.
    ''' </summary>
    Private m_AppEngine As appEngine
    Private m_ConnectionString As String
    Private m_Successful As Boolean
    Private m_Events As BRAROZO.SME.Financials.Win.Events.Events
    Private m_PasswordType As PasswordType

#End Region

#Region "New"
    Public Sub New()
        InitializeComponent()

        ' The events are reached through the type, so they are shared, and every open
        ' ChangePassword receives each OnContinue and OnActionCancelled.
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnActionCancelled, AddressOf ActionCancelled
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnContinue, AddressOf [Continue]
    End Sub

    Private Sub ChangePassword_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        ' A shared event keeps a delegate to this instance, so the handlers are removed on dispose
        ' to stop calls reaching a disposed form.
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnActionCancelled, AddressOf ActionCancelled
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnContinue, AddressOf [Continue]
    End Sub

#End Region

#Region "Properties"

    Public Property AppEngine() As appEngine
        Get
            Return (m_AppEngine)
        End Get
        Set(ByVal Value As appEngine)
            m_AppEngine = Value
        End Set
    End Property

    ''' <summary>
    ''' Passed unchanged to every appEngine get and save call, for both password types.
    ''' </summary>
    Public Property ConnectionStringToCheck() As String
        Get
            Return m_ConnectionString
        End Get
        Set(ByVal Value As String)
            m_ConnectionString = Value
        End Set
    End Property

    ''' <summary>
    ''' Only NominalPassword and DatabasePassword are acted on; any other value saves nothing and
    ''' shows no error message.
    ''' </summary>
    Public Property PasswordType() As PasswordType
        Get
            Return m_PasswordType
        End Get
        Set(ByVal Value As PasswordType)
            m_PasswordType = Value
        End Set
    End Property

    Public Property Successful() As Boolean
        Get
            Return m_Successful
        End Get
        Set(ByVal Value As Boolean)
            m_Successful = Value
        End Set
    End Property

#End Region

#Region "Sub - Private - txtEnterOldPassword_Validating"
    ''' <summary>
    ''' A blank old password is not checked here, matching the note that says to leave it empty when
    ''' no password is set. The check runs again in CheckStepIsComplete. A wrong password keeps the
    ''' focus in the box through e.Cancel.
    ''' </summary>
    Private Sub txtEnterOldPassword_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtEnterOldPassword.Validating

        If txtEnterOldPassword.Text <> "" Then
            If Not VerifyPassword(txtEnterOldPassword.Text) Then
                DisplayErrorMessage()

                ' Selecting the whole text lets the user's retyping replace the wrong password.
                txtEnterOldPassword.SelectionStart = 0
                txtEnterOldPassword.SelectionLength = Len(txtEnterOldPassword.Text)

                e.Cancel = True

                ' The new boxes are cleared so a new password is never left standing against an
                ' old one that failed.
                txtNewPassword.Text = ""
                txtConfirmPassword.Text = ""
            End If
        End If

    End Sub

#End Region

#Region "Sub - Private - txtNewPassword_Leave"
    Private Sub txtNewPassword_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNewPassword.Leave
        m_NewPassword = txtNewPassword.Text

        ' On a first pass the confirm box is still blank, so any non-blank new password moves
        ' focus there; editing the new password after confirming clears the confirm box and forces
        ' it to be retyped.
        If txtNewPassword.Text <> txtConfirmPassword.Text Then
            txtConfirmPassword.Text = ""
            txtConfirmPassword.Focus()
        End If
    End Sub
#End Region

#Region "Sub - Private - txtConfirmPassword_Validating"

    Private Sub txtConfirmPassword_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtConfirmPassword.Validating
        Dim objFunctions As New BRAROZO.SME.Functions.Functions
        Dim PwdResult As PwdContstant = objFunctions.PasswordsMatch(txtNewPassword.Text, txtConfirmPassword.Text)

        ' Only a DONT_MATCH result rejects the entry; e.Cancel keeps the focus in the confirm box
        ' with its text selected.
        If PwdResult = PwdContstant.DONT_MATCH And Not PwdResult = PwdContstant.CONFIRM_EMPTY Then
            MsgBox("Incorrect Password. Please enter again.", MsgBoxStyle.Exclamation, "Passwords Do Not Match")
            txtConfirmPassword.SelectionStart = 0
            txtConfirmPassword.SelectionLength = Len(txtConfirmPassword.Text)
            e.Cancel = True
        End If

        ' When PasswordsMatch reports CONFIRM_EMPTY while the new box has text, the confirm
        ' box is cleared and entry restarts at the new password.
        If PwdResult = PwdContstant.CONFIRM_EMPTY And Not txtNewPassword.Text = "" Then
            MsgBox("Incorrect Password. Please enter again.", MsgBoxStyle.Exclamation, "Passwords Do Not Match")
            txtConfirmPassword.Text = ""
            txtNewPassword.Focus()
            txtNewPassword.SelectAll()
        End If
    End Sub

#End Region

#Region "Sub - Public - EnableFields"
    ''' <summary>
    ''' EnableFields and DisableFields both blank all three boxes, so either call leaves
    ''' CheckStepIsComplete seeing an untouched form.
    ''' </summary>
    Public Sub EnableFields()
        lbEnterOldPassword.Enabled = True
        txtEnterOldPassword.Enabled = True
        txtEnterOldPassword.Text = ""
        lbEnterNewPassword.Enabled = True
        txtNewPassword.Enabled = True
        txtNewPassword.Text = ""
        lbConfirmNewPassword.Enabled = True
        txtConfirmPassword.Enabled = True
        txtConfirmPassword.Text = ""
        lbNote.Enabled = True
    End Sub
#End Region

#Region "Sub - Public - DisableFields"
    Public Sub DisableFields()
        lbEnterOldPassword.Enabled = False
        txtEnterOldPassword.Enabled = False
        txtEnterOldPassword.Text = ""
        lbEnterNewPassword.Enabled = False
        txtNewPassword.Enabled = False
        txtNewPassword.Text = ""
        lbConfirmNewPassword.Enabled = False
        txtConfirmPassword.Enabled = False
        txtConfirmPassword.Text = ""
        lbNote.Enabled = False
    End Sub
#End Region

#Region "Sub - Public - Continue"
    ''' <summary>
    ''' bNoNeedToConfirm is handed to CheckStepIsComplete; the save only runs when that check passes
    ''' and at least one box holds text.
    ''' </summary>
    Public Sub [Continue](ByVal bNoNeedToConfirm As Boolean)

        Dim bContinue As Boolean = True

        If CheckStepIsComplete(bNoNeedToConfirm) = True Then

            If txtEnterOldPassword.Text = "" And txtNewPassword.Text = "" And txtConfirmPassword.Text = "" Then
                bContinue = False
            End If

            If bContinue = True Then

                If Not m_AppEngine Is Nothing Then
                    If m_PasswordType = PasswordType.NominalPassword Then
                        m_AppEngine.SaveNominalPassword(m_ConnectionString, txtNewPassword.Text)
                        ' After a nominal save the flag is also stored as True, marking that a
                        ' nominal password is now in use.
                        m_AppEngine.SaveNominalPasswordFlag(m_ConnectionString, True)
                        MsgBox("Nominal password was sucessfully changed", MsgBoxStyle.OKOnly, "Nominal Password Changed")
                    End If

                    If m_PasswordType = PasswordType.DatabasePassword Then
                        m_AppEngine.SaveDBPassword(m_ConnectionString, txtNewPassword.Text)
                        MsgBox("Database password was sucessfully changed", MsgBoxStyle.OKOnly, "Database Password Changed")
                    End If
                End If

            End If

            ' Set True whenever the check passed, even when m_AppEngine is Nothing and nothing was
            ' saved.
            Successful = True

        Else

            Successful = False

        End If

    End Sub
#End Region

#Region "Sub - Public - ActionCancelled"
    Public Sub ActionCancelled()
        ' With CausesValidation off, moving focus into the confirm box no longer raises validation
        ' on the box being left; txtEnterOldPassword_Enter turns it back on.
        txtConfirmPassword.CausesValidation = False
        Successful = False
    End Sub

    Private Sub txtEnterOldPassword_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtEnterOldPassword.Enter
        txtConfirmPassword.CausesValidation = True
    End Sub
#End Region

#Region "Func - Public - CheckStepIsComplete"
    ''' <summary>
    ''' Returns True only when bContinue ends True. With all boxes blank it returns False and sets
    ''' NoAlterationsMade. With both new boxes filled it needs bNoNeedToConfirm False, a verified
    ''' old password and matching entries. With one or both new boxes blank, it passes when the old
    ''' password verifies and both new boxes are blank. Each early Exit Function returns the default
    ''' False.
    ''' </summary>
    Public Function CheckStepIsComplete(Optional ByVal bNoNeedToConfirm As Boolean = False) As Boolean

        Dim bContinue As Boolean

        Dim okToContinue As Boolean

        Dim objFunctions As New BRAROZO.SME.Functions.Functions

        If txtEnterOldPassword.Text = "" And txtNewPassword.Text = "" And txtConfirmPassword.Text = "" Then
            NoAlterationsMade = True
        Else

            If txtNewPassword.Text <> "" And txtConfirmPassword.Text <> "" Then
                ' With bNoNeedToConfirm True this branch leaves bContinue False, so the function
                ' returns False.
                If bNoNeedToConfirm = False Then

                    If VerifyPassword(txtEnterOldPassword.Text) Then

                        If objFunctions.PasswordsMatch(txtNewPassword.Text, txtConfirmPassword.Text) = PwdContstant.DONT_MATCH Then
                            bContinue = False

                            txtConfirmPassword.Focus()
                            txtConfirmPassword.SelectAll()

                            ' Leaving here returns False with the focus already moved to the
                            ' confirm box for correction.
                            Exit Function
                        Else
                            bContinue = True
                        End If

                    Else

                        DisplayErrorMessage()

                        txtEnterOldPassword.SelectAll()
                        txtEnterOldPassword.Focus()

                        ' Clearing both new boxes makes the user re-enter them after correcting
                        ' the old password.
                        txtNewPassword.Text = ""
                        txtConfirmPassword.Text = ""

                    End If

                End If
            ElseIf txtNewPassword.Text = "" Or txtConfirmPassword.Text = "" Then

                ' Reached when one new box is blank, or both are blank while the old password box
                ' has text.
                If bNoNeedToConfirm = False Then
                    If VerifyPassword(txtEnterOldPassword.Text) Then

                        ' A result other than DONT_MATCH falls through to the checks below without
                        ' setting bContinue.
                        If objFunctions.PasswordsMatch(txtNewPassword.Text, txtConfirmPassword.Text) = PwdContstant.DONT_MATCH Then

                            MsgBox("The passwords must match to continue.", MsgBoxStyle.Information, "Password Mis-Match")

                            If txtNewPassword.Text = "" Then
                                txtNewPassword.Focus()
                                Exit Function
                            End If

                            If txtConfirmPassword.Text = "" Then
                                txtConfirmPassword.Focus()
                                Exit Function
                            End If
                        End If

                    Else

                        DisplayErrorMessage()

                        txtEnterOldPassword.SelectAll()
                        txtEnterOldPassword.Focus()

                        txtNewPassword.Text = ""
                        txtConfirmPassword.Text = ""

                        Exit Function

                    End If
                End If


                ' A failed verification leaves the function above, so all three blank here means
                ' nothing was entered, and the step is accepted.
                If txtEnterOldPassword.Text = "" And txtNewPassword.Text = "" And txtConfirmPassword.Text = "" Then
                    NoAlterationsMade = True
                    bContinue = True
                End If

                ' VB's And evaluates every operand, so VerifyPassword, with its licence lookups,
                ' runs each time this line is reached, even when a new box has text.
                If txtNewPassword.Text = "" And txtConfirmPassword.Text = "" And VerifyPassword(txtEnterOldPassword.Text) Then
                    bContinue = True
                End If
            End If

            If bContinue = True Then
                okToContinue = True
            End If
        End If
        Return okToContinue
    End Function
#End Region

#Region "Func - Private - VerifyPassword"
    ''' <summary>
    ''' Returns False when m_AppEngine is Nothing. Otherwise it reads the stored password for the
    ''' current PasswordType, gives objFunctions the company's data path and name, and compares. Any
    ''' result but DONT_MATCH counts as verified.
    ''' </summary>
    Private Function VerifyPassword(ByVal sEnteredPassword As String) As Boolean
        Dim bVerify As Boolean
        Dim objFunctions As New BRAROZO.SME.Functions.Functions

        Dim PwdRequest As PwdContstant

        If Not m_AppEngine Is Nothing Then

            Dim sPasswordToCheck As String

            If m_PasswordType = PasswordType.NominalPassword Then

                Dim sCurrentNominalPassword As String = m_AppEngine.GetNominalPassword(m_ConnectionString)

                If Not Me.AppEngine Is Nothing Then
                    Dim Company As New BRAROZO.SME.Licensing.Company
                    ' The nominal case finds the company through the engine's own Licence and
                    ' CompanyGuid.
                    Company = AppEngine.Licence.FindCompany(AppEngine.CompanyGuid)
                    objFunctions.FileName = Company.DataPath
                    objFunctions.CompanyName = Company.CompanyName
                End If

                PwdRequest = objFunctions.PasswordsMatch(sEnteredPassword, sCurrentNominalPassword)
            End If

            If m_PasswordType = PasswordType.DatabasePassword Then
                sPasswordToCheck = m_AppEngine.GetDatabasePassword(m_ConnectionString)

                If Not Me.AppEngine Is Nothing Then
                    Dim Company As BRAROZO.SME.Licensing.Company
                    Dim License As New BRAROZO.SME.Licensing.License
                    ' The database case builds its own License, loads licence 1 and its companies,
                    ' then looks the company up by CurrentCompany.CompanyGUID.
                    License.GetLicence(1)
                    License.Companies.Populate(License.LicenceID)
                    Company = New BRAROZO.SME.Licensing.Company
                    Company = License.FindCompany(AppEngine.CurrentCompany.CompanyGUID)
                    objFunctions.FileName = Company.DataPath
                    objFunctions.CompanyName = Company.CompanyName
                End If

                PwdRequest = objFunctions.PasswordsMatch(sEnteredPassword, sPasswordToCheck)
            End If

            If PwdRequest = PwdContstant.DONT_MATCH Then
                bVerify = False
            Else
                bVerify = True
            End If
        End If

        Return (bVerify)
    End Function
#End Region

#Region "Func - Private - DisplayErrorMessage"
    ''' <summary>
    ''' The message names the password type being changed; other types show nothing.
    ''' </summary>
    Private Function DisplayErrorMessage()

        If m_PasswordType = PasswordType.NominalPassword Then
            MsgBox("The nominal password entered does not match the one held in the database. Please enter again.", MsgBoxStyle.Exclamation, "Passwords Do Not Match")
        End If
        If m_PasswordType = PasswordType.DatabasePassword Then
            MsgBox("The database password entered does not match the one held in the database. Please enter again.", MsgBoxStyle.Exclamation, "Passwords Do Not Match")
        End If

    End Function
#End Region

End Class
