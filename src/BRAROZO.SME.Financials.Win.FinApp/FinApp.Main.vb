' Starts the financial application and reads its settings for database upgrade, auto-update,
' logging and log location. Main runs the FinApp form on a message loop. Each settings property
' creates a new ConfigReaderWriter on every access, so repeated reads always go back to the config
' store. Only the upgrade and auto-update flags come from the User config file; the URL and
' logging settings come from the Application file.
Imports BRAROZO.SME.Financials.Win.Events
Imports BRAROZO.SME.Financials.Win.WinManager
Imports BRAROZO.SME.UI.Win

Partial Public Class FinApp
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Windows Forms needs a single-threaded apartment for COM-based features such as clipboard and
    ''' common dialogs.
    ''' </summary>
    <STAThread()> _
    Public Shared Sub Main()
        ' Application.Run blocks until this form closes, so the process exits once the main form
        ' is gone.
        Application.Run(New FinApp)
    End Sub

#Region "Properties"

    ''' <summary>
    ''' Because this is Shared, it can be read before any FinApp instance exists. The text value
    ''' goes through ConvertToBoolean.
    ''' </summary>
    Private Shared ReadOnly Property UpgradeDatabase() As Boolean
        Get
            Dim c As BRAROZO.SME.Functions.ConfigReaderWriter = New BRAROZO.SME.Functions.ConfigReaderWriter
            Dim result As Boolean = c.ConvertToBoolean(c.ReadXMLData("UserPreferences", "UpgradeCentralDB", BRAROZO.SME.Functions.ConfigReaderWriter.ConfigFileType.User))
            c = Nothing
            Return result
        End Get
    End Property 'UpgradeDatabase

    Private ReadOnly Property IsAutoUpdateEnabled() As Boolean
        Get
            Dim c As BRAROZO.SME.Functions.ConfigReaderWriter = New BRAROZO.SME.Functions.ConfigReaderWriter
            Dim result As Boolean = c.ConvertToBoolean(c.ReadXMLData("UserPreferences", "AutoUpdate", BRAROZO.SME.Functions.ConfigReaderWriter.ConfigFileType.User))
            c = Nothing
            Return result
        End Get
    End Property 'IsAutoUpdateEnabled

    ''' <summary>
    ''' Both update URLs are returned exactly as stored, with no check or conversion.
    ''' </summary>
    Private ReadOnly Property AutoUpdateRSSUrl() As String
        Get
            Dim c As BRAROZO.SME.Functions.ConfigReaderWriter = New BRAROZO.SME.Functions.ConfigReaderWriter
            Return c.ReadXMLData("UserPreferences", "AutoUpdateRSSUrl", BRAROZO.SME.Functions.ConfigReaderWriter.ConfigFileType.Application)
        End Get
    End Property 'AutoUpdateRSSUrl

    Private ReadOnly Property AutoUpdateInstallerUrl() As String
        Get
            Dim c As BRAROZO.SME.Functions.ConfigReaderWriter = New BRAROZO.SME.Functions.ConfigReaderWriter
            Return c.ReadXMLData("UserPreferences", "AutoUpdateInstallerUrl", BRAROZO.SME.Functions.ConfigReaderWriter.ConfigFileType.Application)
        End Get
    End Property 'AutoUpdateInstallerUrl

    Private ReadOnly Property LoggingToFileEnabled() As Boolean
        Get
            Dim c As BRAROZO.SME.Functions.ConfigReaderWriter = New BRAROZO.SME.Functions.ConfigReaderWriter
            Dim result As Boolean = c.ConvertToBoolean(c.ReadXMLData("UserPreferences", "LoggingEnabled", BRAROZO.SME.Functions.ConfigReaderWriter.ConfigFileType.Application))
            c = Nothing
            Return result
        End Get
    End Property 'LoggingToFileEnabled

    ''' <summary>
    ''' The size comes back as raw text, so callers must parse it themselves.
    ''' </summary>
    Private ReadOnly Property LogFileSize() As String
        Get
            Dim c As BRAROZO.SME.Functions.ConfigReaderWriter = New BRAROZO.SME.Functions.ConfigReaderWriter
            Dim result As String = c.ReadXMLData("UserPreferences", "LogFileSize", BRAROZO.SME.Functions.ConfigReaderWriter.ConfigFileType.Application)
            c = Nothing
            Return result
        End Get
    End Property 'LogFileSize

    ''' <summary>
    ''' The path is built from local app data, then the company name, then the configured file name.
    ''' For example, company Acme and file fin.log give LocalAppData\Acme\fin.log.
    ''' </summary>
    Private ReadOnly Property LogFilePath() As String
        Get
            Dim sCompanyName As String = "\" & Application.CompanyName
            Dim c As BRAROZO.SME.Functions.ConfigReaderWriter
            Dim sAppPath As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & sCompanyName
            c = New BRAROZO.SME.Functions.ConfigReaderWriter
            Dim sLogPath As String = sAppPath & "\"
            sLogPath = sLogPath & c.ReadXMLData("UserPreferences", "LogFileName", BRAROZO.SME.Functions.ConfigReaderWriter.ConfigFileType.Application)
            c = Nothing
            Return sLogPath
        End Get
    End Property 'LogFilePath

    ''' <summary>
    ''' The setter only stores the reference; nothing is added to or laid out on the form here.
    ''' </summary>
    Public Property OverviewUserControl() As System.Windows.Forms.Control
        Get
            Return m_UserControl
        End Get
        Set(ByVal Value As System.Windows.Forms.Control)
            m_UserControl = Value
        End Set
    End Property

#End Region


    ''' <summary>
    ''' Because these fields are WithEvents, Handles clauses can receive their events, and assigning
    ''' a new instance moves those handlers to it.
    ''' </summary>
    Private WithEvents appFinancials As BRAROZO.SME.Financials.BusinessLogic.appEngine
    Private WithEvents m_oForms As BRAROZO.SME.Financials.Win.WinManager.finWindowsManager







#End Region


End Class
