' Shows the result of an update check, lets the user open the download link and lets them choose
' whether automatic updates stay on. The four-argument constructor stores the message, link,
' version state and checkbox default. Load copies these into the controls and reshapes the buttons
' for the state, OK opens the link, and Closing writes the checkbox to the user preferences file
' however the form is closed.
Imports BRAROZO.Torlator.AutoUpdate

Partial Public Class UpgradeDialog
    Inherits System.Windows.Forms.Form


    Private _URL As String
    Private _UpgradeMessage As String
    Private _VersionStatus As AutoUpdater.VersionState
    Private _AutoUpdateEnabledDefault As Boolean

    ''' <summary>
    ''' Reads or writes the AutoUpdate value under UserPreferences in the user config file,
    ''' converting through ConfigReaderWriter's boolean helpers, with a new reader-writer made on
    ''' each access.
    ''' </summary>
    Private Property IsAutoUpdateEnabled() As Boolean
        Get
            Dim user As New BRAROZO.SME.Functions.ConfigReaderWriter
            Dim result As Boolean = user.ConvertToBoolean(user.ReadXMLData("UserPreferences", "AutoUpdate", BRAROZO.SME.Functions.ConfigReaderWriter.ConfigFileType.User))
            user = Nothing
            Return result
        End Get
        Set(ByVal Value As Boolean)
            Dim user As New BRAROZO.SME.Functions.ConfigReaderWriter
            user.WriteXMLData("UserPreferences", "AutoUpdate", BRAROZO.SME.Functions.ConfigReaderWriter.ConfigFileType.User, user.ConvertFromBoolean(Value))
            user = Nothing
        End Set
    End Property

#Region " Windows Form Designer generated code "

    Public Sub New(ByVal UpgradeMessage As String, ByVal URL As String, ByVal VersionStatus As AutoUpdater.VersionState, ByVal AutoUpdateEnabledDefault As Boolean)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        _UpgradeMessage = UpgradeMessage
        _URL = URL
        _VersionStatus = VersionStatus
        _AutoUpdateEnabledDefault = AutoUpdateEnabledDefault
    End Sub

    ''' <summary>
    ''' Leaves all stored fields at their defaults, so when Load runs _UpgradeMessage and _URL are
    ''' Nothing and _VersionStatus holds its enum's default value.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region

    Private Sub UpgradeDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lblUpgradeMessage.Text = _UpgradeMessage
        chkAutoUpdateEnabled.Checked = _AutoUpdateEnabledDefault
        ConfigureForm(_VersionStatus)
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        ' Any failure to open the link is reported as a connection fault, and the dialog closes
        ' either way.
        Try
            BRAROZO.Torlator.AutoUpdate.AutoUpdater.OpenLink(_URL)
        Catch ex As System.Exception
            MessageBox.Show(BRAROZO.Torlator.AutoUpdate.AutoUpdater.CONNECTIONFAULTMESSAGE, "BRAROZO Bookkeeping", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
        Me.Close()
    End Sub

    Private Sub ConfigureForm(ByVal VersionStatus As AutoUpdater.VersionState)
        ' Branches on the stored _VersionStatus rather than the argument. Latest and NotConnected
        ' hide OK and turn Cancel into a lone OK button.
        Select Case _VersionStatus
            Case AutoUpdater.VersionState.Latest
                btnOK.Visible = False
                btnCancel.Text = "OK"
                ' Moves the remaining button left by half its width plus 10 pixels, so a button 80
                ' wide moves 50 pixels left.
                btnCancel.Left -= Convert.ToInt32(btnCancel.Width / 2) + 10
                Me.Text = "BRAROZO Bookkeeping is up to date"
            Case AutoUpdater.VersionState.NotConnected
                btnOK.Visible = False
                btnCancel.Text = "OK"
                btnCancel.Left -= Convert.ToInt32(btnCancel.Width / 2) + 10
                Me.Text = "No internet connection found"
            ' NotLatest keeps both buttons as designed so the user can follow the link.
            Case AutoUpdater.VersionState.NotLatest : Exit Select
            ' Null is rejected by throwing from the Load handler.
            Case AutoUpdater.VersionState.Null : Throw New System.ApplicationException("VersionState cannot be null")
        End Select
    End Sub

    Private Sub UpgradeDialog_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Runs on every close, including Cancel and the window's close box, so the checkbox choice
        ' is written each time.
        Me.IsAutoUpdateEnabled = chkAutoUpdateEnabled.Checked
    End Sub
End Class
