' Prepares the main financials window when it loads and rebuilds its navigation whenever the
' loaded company or licence changes. FinApp_Load runs first: it applies any pending central
' database upgrade, builds the status bar panels and the windows manager, and restores the saved
' window geometry and preferences. It then picks the last company and calls RefreshApplication.
' RefreshApplication loads the licence, recovers from a missing company file, and recreates the
' explorer groups and toolbar, then hands off to RefreshMode for the client synchronisation menus.
' These methods share the connectionstring, appFinancials, m_License and m_oForms fields, so the
' windows manager and status bar panels must exist before the first RefreshApplication call.
#Region " Option/Import Statements "
Option Explicit On 
Option Strict Off
#End Region

#Region " Imports "
Imports System.Net
Imports System.Xml
Imports System.IO
Imports System.Management
Imports System.Security.Cryptography
Imports BRAROZO.SME.Licensing
Imports BRAROZO.SME.Licensing.Components
Imports BRAROZO.SME.Financials.Win.WinManager
Imports BRAROZO.SME.Codes.UI.Win
Imports BRAROZO.SME.Reports.UI.Win
Imports BRAROZO.SME
Imports BRAROZO.Core
Imports BRAROZO.Core.DataAccess
Imports BRAROZO.SME.Contact
Imports BRAROZO.SME.Contact.UI.Win

Imports Infragistics.Win.UltraWinToolbars
Imports Infragistics.Win.UltraWinListBar
Imports Infragistics.Win.UltraWinStatusBar
Imports Infragistics.Win.UltraWinExplorerBar
Imports Infragistics.Win.UltraWinGrid
Imports System.Data.SqlClient
Imports BRAROZO.SME.Ledger.code
Imports BRAROZO.SME.Financials.Win.Events
Imports BRAROZO.SME.Financials.CustomExceptions
Imports System.Reflection.Assembly
Imports Brarozo.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Codes
Imports System.Environment
Imports Microsoft.Win32
Imports BRAROZO.SME.Licences.UI.Win
Imports BRAROZO.SME.Period.UI.Win
Imports BRAROZO.SME.Backuprestore
Imports BRAROZO.Torlator.AutoUpdate
Imports Infragistics.Win.UltraWinUpDown
Imports BRAROZO.SME.Licensing.UI.Win

#End Region


Partial Public Class FinApp : Inherits System.Windows.Forms.Form

#Region " Class Declarations "

#End Region

#Region " Form Load "
    ''' <summary>
    ''' Runs once per form load; when it ends with Success False (application already running, or
    ''' the central database could not be located), the form closes instead of loading a company.
    ''' </summary>
    Private Sub FinApp_Load(ByVal sender As System.Object, _
                            ByVal e As System.EventArgs) Handles MyBase.Load

        ' Shown only when upgrading the central database throws, so the user can point the
        ' application at it.
        Dim locateDBDialog As New LocateCentralDBDialog
        Dim commonConfigRW As New BRAROZO.SME.Functions.ConfigReaderWriter
        Dim Success As Boolean
        ' Renames the old CommonFilesPath element to CommonFilesLocation in Common.XML, only
        ' when the old element still holds a value.
        If commonConfigRW.ReadXMLData("configuration", "CommonFilesPath", BRAROZO.SME.Functions.ConfigReaderWriter.ConfigFileType.CommonFiles) <> "" Then
            commonConfigRW.ModifyXMLElementName(commonConfigRW.GetXMLFilename(BRAROZO.SME.Functions.ConfigReaderWriter.ConfigFileType.CommonFiles), _
                                        "configuration", _
                                        "CommonFilesPath", _
                                        "CommonFilesLocation")

        End If
        ' Success keeps its default of False when m_AlreadyRunning is set, which sends the load
        ' straight to Me.Close at the end.
        If Not m_AlreadyRunning Then
            HelpProvider1.HelpNamespace = Application.StartupPath & "\bkhelp.chm"
            Success = True
            Dim result As System.Windows.Forms.DialogResult = System.Windows.Forms.DialogResult.OK
            Dim centralLicense As BRAROZO.SME.Licensing.License = New BRAROZO.SME.Licensing.License
            Try
                ' After a successful central upgrade the UpgradeCentralDB preference is written as
                ' "n", so the next start skips the upgrade; if the upgrade throws, that preference
                ' is left unchanged.
                If UpgradeDatabase Then
                    centralLicense.UpdateCentralDatabase()
                    Dim ConfigRW As New BRAROZO.SME.Functions.ConfigReaderWriter
                    ConfigRW.WriteXMLData("UserPreferences", _
                                                      "UpgradeCentralDB", _
                                                      BRAROZO.SME.Functions.ConfigReaderWriter.ConfigFileType.FinancialsMainUserPrefsFile, _
                                                      "n")
                    ConfigRW = Nothing
                End If
            Catch ex As Exception
                Success = False
                ' result starts as OK, so the dialog is shown at least once; any answer other than
                ' Abort or Cancel counts as success, and Abort or Cancel leaves Success False and
                ' ends the loop.
                While Not Success And Not result = Windows.Forms.DialogResult.Abort And Not result = Windows.Forms.DialogResult.Cancel
                    result = locateDBDialog.ShowDialog

                    If Not result = Windows.Forms.DialogResult.Abort And Not result = Windows.Forms.DialogResult.Cancel Then
                        Success = True
                    Else
                        Success = False
                    End If
                End While

            End Try
            centralLicense = Nothing
        End If

        ' Everything below needs the central database; the Else branch closes the form.
        If Success Then


            ' Toolbars are locked before the toolbar contents are rebuilt in RefreshApplication.
            UltraToolbarsManager1.LockToolbars = True

            ' At most two tab groups can be shown side by side for MDI children.
            Me.UltraTabbedMdiManager1.MaxTabGroups = 2


            splashScreen = New SplashScreen
#Region "Status Bar"

            ' Status bar events are enabled before the panels are added, so clicks on the keyed
            ' panels can reach the form's handlers.
            UltraStatusBar1.EventManager.AllEventsEnabled = True
            UltraStatusBar1.EventManager.CanFireEvent(Infragistics.Win.UltraWinStatusBar.StatusBarEventIds.PanelClick)

            UltraStatusBar1.WrapText = False
            ' Each panel's Key is the StatusBarPanels name, which is how the later status bar
            ' updates (for example DateTalk and RunDate) find the panel to write to.
            usbImagesPanel.Key = StatusBarPanels.DesktopDrive.ToString
            ' Widths are fractions of the form width at this point, before the saved size below is
            ' applied. For a 1000 pixel form they come to 100, 300, 400 and 200, which is the full
            ' width in total, as FinApp_Resize sets them.
            usbImagesPanel.Width = Convert.ToInt32(Me.Width * 0.1)
            usbGenPanel.Key = StatusBarPanels.DateTalk.ToString
            usbGenPanel.Width = Convert.ToInt32(Me.Width * 0.3)
            usbClientSyncModePanel.Key = StatusBarPanels.ClientSync.ToString
            usbClientSyncModePanel.Width = Convert.ToInt32(Me.Width * 0.4)

            usbRunDatePanel.Key = StatusBarPanels.RunDate.ToString
            ' The run date panel starts blank and is filled only once a company engine exists,
            ' near the end of RefreshApplication.
            usbRunDatePanel.Text = ""

            usbRunDatePanel.Width = Convert.ToInt32(Me.Width * 0.2)

            ' The order of adding the panels sets their left-to-right order: drive image, general
            ' messages, client sync mode, run date.
            UltraStatusBar1.Panels.Add(usbImagesPanel)
            UltraStatusBar1.Panels.Add(usbGenPanel)
            UltraStatusBar1.Panels.Add(usbClientSyncModePanel)
            UltraStatusBar1.Panels.Add(usbRunDatePanel)

#End Region

            '# Set up to use windows manager #
            m_oForms = New finWindowsManager(Me)
            ' Both fields refer to the same manager instance, so code using either name sees the
            ' same open forms.
            m_finWindowsManager = m_oForms
#Region " Set X, Y, Width and Height on screen "
            ' Used further down to read the last company preferences.
            Dim myConfigRW As New BRAROZO.SME.Functions.ConfigReaderWriter
            ' There is no financials.xml
            If Not File.Exists(GetFolderPath(SpecialFolder.LocalApplicationData) & "\" & Application.CompanyName & "\Financials.xml") Then
                ' With no user preferences file the window starts centred and maximised; saved
                ' geometry read below can still set its size and position.
                Me.StartPosition = FormStartPosition.CenterScreen
                Me.WindowState = FormWindowState.Maximized
            End If
            ' A separate reader pulls the four saved geometry values and the two display
            ' preferences from the user preferences file.
            Dim screenConfigRW As New BRAROZO.SME.Functions.ConfigReaderWriter
            Dim screenTop, screenLeft, screenWidth, screenHeight As Integer
            ' The values are parsed in the order Left, Top, Width, Height.
            Try
                screenLeft = Integer.Parse(screenConfigRW.ReadXMLData("ScreenConfiguration", _
                                                                        "Left", _
                                                                        BRAROZO.SME.Functions.ConfigReaderWriter.ConfigFileType.FinancialsMainUserPrefsFile))
                screenTop = Integer.Parse(screenConfigRW.ReadXMLData("ScreenConfiguration", _
                                                    "Top", _
                                                    BRAROZO.SME.Functions.ConfigReaderWriter.ConfigFileType.FinancialsMainUserPrefsFile))
                screenWidth = Integer.Parse(screenConfigRW.ReadXMLData("ScreenConfiguration", _
                                                                "Width", _
                                                                BRAROZO.SME.Functions.ConfigReaderWriter.ConfigFileType.FinancialsMainUserPrefsFile))
                screenHeight = Integer.Parse(screenConfigRW.ReadXMLData("ScreenConfiguration", _
                                                                "Height", _
                                                                BRAROZO.SME.Functions.ConfigReaderWriter.ConfigFileType.FinancialsMainUserPrefsFile))

            Catch Exp As Exception
                ' -999 marks "not saved". Any one value that is missing or unparsable sends all
                ' four to -999, so a file with Left and Top but no Width keeps the designer size
                ' and position entirely.
                screenLeft = -999
                screenHeight = -999
                screenTop = -999
                screenWidth = -999
            End Try


            ' Each saved value is applied only when it differs from the -999 marker, so a stored
            ' value of exactly -999 is also ignored.
            If screenWidth <> -999 Then
                Me.Width = screenWidth
            End If

            If screenHeight <> -999 Then
                Me.Height = screenHeight
            End If

            If screenTop <> -999 Then
                Me.Top = screenTop
            End If

            If screenLeft <> -999 Then
                Me.Left = screenLeft
            End If
#End Region

            ' ConvertToBoolean turns the stored preference text into the flags that decide whether
            ' overview screens are shown and whether forms are filtered by category.
            m_ShowOverviewScreens = screenConfigRW.ConvertToBoolean(screenConfigRW.ReadXMLData("DisplayOverviewScreens", _
                                                                                     "DisplayOverviews", _
                                                                                     BRAROZO.SME.Functions.ConfigReaderWriter.ConfigFileType.FinancialsMainUserPrefsFile))
            m_FilterByCategory = screenConfigRW.ConvertToBoolean(screenConfigRW.ReadXMLData("FilterFormsByCategory", _
                                                                                    "FilterByCategory", _
                                                                                    BRAROZO.SME.Functions.ConfigReaderWriter.ConfigFileType.FinancialsMainUserPrefsFile))
            If Not m_oForms Is Nothing Then m_oForms.FilterByCategory = True

            ' The explorer bar's built-in context menu is turned off and its background set before
            ' RefreshApplication fills its groups.
            UltraExplorerBar1.ShowDefaultContextMenu = False
            UltraExplorerBar1.BackColor = System.Drawing.SystemColors.ControlLight

            ' Try to load the last company...
            If myConfigRW.ConvertToBoolean(myConfigRW.ReadXMLData("UserPreferences", "SelectPreviousCompany", BRAROZO.SME.Functions.ConfigReaderWriter.ConfigFileType.FinancialsMainUserPrefsFile)) Then

                ' connectionStringPart2 holds the saved company location; appending it to the
                ' fixed connectionStringPart1 gives the connection string that RefreshApplication
                ' opens.
                connectionStringPart2 = myConfigRW.ReadXMLData("LastCompanySelected", "LastSelection", BRAROZO.SME.Functions.ConfigReaderWriter.ConfigFileType.FinancialsMainUserPrefsFile)
                If connectionStringPart2 <> "" Then
                    connectionstring = connectionStringPart1 + connectionStringPart2
                End If
            End If

            Dim LastCompany As String
            ' Read as text and compared with "Y" below, for the fallback that takes the last
            ' company from the application config.
            LastCompany = myConfigRW.ReadXMLData("UserPreferences", "SelectPreviousCompany", 1)
            ' RefreshApplication returns True only when it ran without a company connection
            ' string, because branchEnabled is set only on that path. So the fallback below runs
            ' only when no company is open yet.
            If RefreshApplication(False, False, True) Then
                If connectionStringPart2 = "" Then
                    If LastCompany = "Y" Then
                        Dim SelectedCompanyPath As String
                        ' The fallback location comes from the application's own config
                        ' AppSettings, not the user preferences file.
                        SelectedCompanyPath = System.Configuration.ConfigurationSettings.AppSettings("LastCompanySelected")
                        If SelectedCompanyPath = "" Then
                            '# Though we set it to show previous company, there is none, so show the find company dialog
                            Dim frmCompany As New OpenExistingCompany
                            ' The open company dialog is shown modeless, and appFinancials may
                            ' still be Nothing at this point.
                            frmCompany.AppEngine = Me.appFinancials
                            frmCompany.Show()
                        Else
                            If Me.appFinancials Is Nothing Then
                                ' The company is opened from the config path only when no engine
                                ' exists yet.
                                connectionstring = connectionStringPart1 & SelectedCompanyPath

                                Me.appFinancials = New appEngine(Me.connectionstring, True)
                                Dim DataUpgraded As Boolean = False
                                Try
                                    ' Constructing UpgradeDatafile upgrades the company file when
                                    ' needed; an UpgradeException from it shows a message and
                                    ' stops the company from loading.
                                    Dim newUpgradeDatafile As New UpgradeDatafile(connectionstring)
                                    DataUpgraded = True
                                Catch ex As UpgradeException
                                    MsgBox(ex.UserFriendlyErrorMessage, MsgBoxStyle.Exclamation, "Upgrade Error")
                                    DataUpgraded = False

                                End Try

                                If DataUpgraded Then
                                    Dim commonFuncs As New CommonContactFuncs(Me.appFinancials, Me)
                                    ' The company is loaded and the UI refreshed only when the
                                    ' current user is granted access. RefreshApplication runs
                                    ' again with bIsFreshApplication False so it does not repeat
                                    ' the upgrade and access steps.
                                    If commonFuncs.GrantApplicationAccess(Me.appFinancials, Me, connectionstring) Then
                                        Me.appFinancials.LoadCompany(Me.connectionstring)
                                        RefreshApplication(False, False, False)
                                    End If
                                    commonFuncs.Dispose()
                                    commonFuncs = Nothing
                                End If
                            End If
                        End If
                    End If
                End If
            End If

            ' Auto update check
            If IsAutoUpdateEnabled Then
                ' Any failure while reading the update feed is reported to the user and never
                ' stops the form from loading.
                Try

                    ' Use the product version of the application as the version to check against the repository
                    Dim currentVer As New Version(Application.ProductVersion)

                    ' holds the result of the version check
                    Dim versionState As AutoUpdater.VersionState = AutoUpdater.VersionState.Null

                    ' compare the current version with the one published in the update feed
                    versionState = AutoUpdater.IsLatestVersion(currentVer, AutoUpdateRSSUrl)
                    If versionState = AutoUpdater.VersionState.NotLatest Then
                        ' a later version has been found, so show the user the upgrade dialog
                        Dim upd As New UpgradeDialog(AutoUpdater.UpgradeMessage, AutoUpdateInstallerUrl, versionState, IsAutoUpdateEnabled)
                        ' The upgrade dialog is modal, so the main window waits until the user
                        ' dismisses it.
                        upd.ShowDialog()
                    End If

                Catch ex As Exception
                    ' A feed the server answers with 404 is missing; any other failure gets the
                    ' general connection fault message.
                    If TypeOf ex Is WebException AndAlso TryCast(CType(ex, WebException).Response, HttpWebResponse)?.StatusCode = HttpStatusCode.NotFound Then
                        MessageBox.Show(AutoUpdater.RSSMISSINGMESSAGE, "BRAROZO Bookkeeping", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    Else
                        MessageBox.Show(AutoUpdater.CONNECTIONFAULTMESSAGE, "BRAROZO Bookkeeping", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    End If
                End Try
            End If
        Else
            ' Reached when Success is False; see the start of this method.
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Its return value is branchEnabled, which is True only when the licence was loaded with no
    ''' company connection string. Every early exit returns False, because the result is assigned
    ''' only near the end.
    ''' </summary>
    Private Function RefreshApplication(Optional ByVal bCloseDownCompany As Boolean = False, Optional ByVal bDBIsOpen As Boolean = False, Optional ByVal bIsFreshApplication As Boolean = False) As Boolean


        ' Shown each time loading the licence throws, until the licence loads or the user chooses
        ' Abort.
        Dim locateDBDialog As New LocateCentralDBDialog
        Dim success As Boolean = False
        Dim [continue] As Boolean = False
        Dim result As System.Windows.Forms.DialogResult = System.Windows.Forms.DialogResult.OK
        Dim licenceOK As Boolean
        Dim doUpgrade As Boolean
        Dim branchEnabled As Boolean
        Dim currentLicense As BRAROZO.SME.Licensing.License
        Dim msgResult As MsgBoxResult
        ' The status bar reads "No Company Loaded" until a company engine finishes loading further
        ' down.
        m_Events.FireUpdateStatusBar("No Company Loaded", StatusBarPanels.DateTalk)

        'Get the current license
        If connectionstring = "" Then

            ' With no connection string there is no company, so any previous engine is dropped.
            appFinancials = Nothing
        Else

            Dim functs As New BRAROZO.SME.Functions.Functions
            Dim filename As String = ""
            Dim folder As String
            Dim openDataFileDialog As New OpenFileDialog
            Dim result2 As New DialogResult
            Dim responseNoFile As DialogResult
            Dim response As DialogResult
            Dim newLicense As New BRAROZO.SME.Licensing.License
            Dim config As New BRAROZO.SME.Functions.ConfigReaderWriter
            ' The company file path is rebuilt from the folder and filename parts of the
            ' connection string, then surrounding apostrophes are stripped before File.Exists
            ' checks it.
            folder = functs.ExtractPathFromConnectionString(connectionstring)
            filename = functs.ExtractFilenameFromConnectionString(connectionstring)

            ' result2 starts as Cancel, so answering No to the locate question also counts as "not
            ' located" in the checks below.
            result2 = DialogResult.Cancel
            Dim myFunctions As New BRAROZO.SME.Functions.Functions

            filename = folder & filename
            filename = myFunctions.StripSurroundingApostrophes(filename)
            If Not File.Exists(filename) Then
                ' The licence is loaded here because FindCompany, UpdateCompany and Limit1 below
                ' all need it.
                newLicense.GetLicence(1)
                responseNoFile = MsgBox("The company database file does not exist, the original location was" & vbCrLf & filename & vbCrLf & "Would you like to locate the file yourself?", vbYesNo, "Company cannot be found")
                If responseNoFile = Windows.Forms.DialogResult.Yes Then
                    ' CheckFileExists keeps the dialog from returning a path that does not exist.
                    openDataFileDialog.CheckFileExists = True
                    Dim found As Boolean = False
                    Dim oTempApp As appEngine
                    ' Set flag so that if you find it, you can exit the loop.
                    ' True if database found; false otherwise.
                    Do
                        ' Let user locate database file and try to find it.
                        result2 = openDataFileDialog.ShowDialog
                        ' was there a file opened dialog
                        If result2 = Windows.Forms.DialogResult.OK Then
                            ' Everything from the last "Data Source=" onward is replaced with the
                            ' chosen file, keeping the earlier connection settings. A file chosen
                            ' before the user cancels still rewrites connectionstring; the
                            ' clearing branch below then discards it.
                            connectionstring = connectionstring.Substring(0, connectionstring.LastIndexOf("Data Source=")) & "Data Source=" & openDataFileDialog.FileName
                            ' A temporary engine is opened only to read the file's CompanyGuid,
                            ' which must match a company already in the licence.
                            oTempApp = New appEngine(connectionstring, True)
                            'get the company from the given file
                            Dim oCompany As BRAROZO.SME.Licensing.Company = newLicense.FindCompany(oTempApp.CompanyGuid)
                            If oCompany Is Nothing Then
                                MsgBox("This company is not the same company as the datafile which cannot be found, please re-select")
                            Else
                                found = True
                                ' A matching company gets its DataPath updated in the licence, and
                                ' the chosen file is saved as the last selection.
                                oCompany.DataPath = openDataFileDialog.FileName
                                newLicense.UpdateCompany(oCompany)
                                config.WriteXMLData("LastCompanySelected", "LastSelection", 1, openDataFileDialog.FileName)
                            End If
                            ' The dialog repeats after a mismatch and stops on a match or on
                            ' Cancel.
                            oTempApp = Nothing
                        End If
                        ' Bah, he clicked cancel.
                    Loop Until (found = True) Or (result2 = Windows.Forms.DialogResult.Cancel)
                End If
                ' Both inner branches clear the connection string and set SelectPreviousCompany to
                ' "N", so an unlocated file never stays selected. The ElseIf condition reduces to
                ' Limit1 <> 1 once this test is True.
                If result2 <> Windows.Forms.DialogResult.OK Or responseNoFile = Windows.Forms.DialogResult.No Then
                    'The user doesn't want to locate so we need to ask them if they want to delete all the companies from their license,or if they 
                    ' have a white one then we can just let them select a new company to open because we cannot assume that the other one that 
                    ' exists is the right one
                    If newLicense.Limit1 = 1 Then
                        ' Only a licence whose Limit1 is 1 offers to remove every company from the
                        ' licence before the connection is cleared.
                        response = MsgBox("Would you like to delete this company from your licence?", vbYesNo, "Company cannot be found")
                        If response = Windows.Forms.DialogResult.Yes Then
                            'if they say yes then set the companies collection to nothing and then save their license
                            newLicense.RemoveAllCompanies()
                            connectionstring = ""
                            config.WriteXMLData("UserPreferences", "SelectPreviousCompany", 1, "N")
                        Else
                            'if they dont want the company removing then clear the connection so that they can select a new company.
                            connectionstring = ""
                            config.WriteXMLData("UserPreferences", "SelectPreviousCompany", 1, "N")
                        End If
                    ElseIf (responseNoFile = Windows.Forms.DialogResult.No Or result2 <> Windows.Forms.DialogResult.OK) And newLicense.Limit1 <> 1 Then
                        connectionstring = ""
                        config.WriteXMLData("UserPreferences", "SelectPreviousCompany", 1, "N")
                    End If
                End If
            End If
        End If
        ' Drops any engine left over when the missing-file handling above cleared the connection
        ' string.
        If connectionstring = "" Then appFinancials = Nothing

        ' Only Abort ends the loop without a licence; OK or Cancel from the locate dialog retries
        ' the load.
        While Not [continue] And Not result = Windows.Forms.DialogResult.Abort
            If Not connectionstring = "" Then
                ' A new engine is created on every pass, and the licence is attached to it.
                appFinancials = New appEngine(connectionstring, True)

                appFinancials.Licence = New BRAROZO.SME.Licensing.License
                Try

                    appFinancials.Licence.GetLicence(1)
                    [continue] = True

                Catch ex As Exception
                    result = locateDBDialog.ShowDialog
                End Try
                ' The licence is kept in m_License, which the no-connection branch reuses on later
                ' calls.
                m_License = appFinancials.Licence
                currentLicense = appFinancials.Licence
            Else


                Try
                    ' Without a company, the licence held from earlier calls in m_License is
                    ' reloaded instead.
                    m_License.GetLicence(1)
                    [continue] = True

                Catch ex As Exception
                    result = locateDBDialog.ShowDialog
                End Try
                currentLicense = m_License
                ' These three flags become True only on this no-company path; with a company open
                ' they stay False, so CreateGroups and the toolbar get False for licenceOK and
                ' doUpgrade.
                branchEnabled = True
                licenceOK = True
                doUpgrade = True
            End If

        End While

        '# If they want to disconnect, then close all the forms, set datset etc to nothing #
        If bCloseDownCompany Then
            ' Closing a company closes every generic form first, then the overview screen held in
            ' each explorer group's Tag.
            m_Events.FireUpdateStatusBar("Closing Company Please Wait...", StatusBarPanels.DateTalk)

            ' doUpgrade is set True when closing a company whose database is not open.
            If Not bDBIsOpen Then doUpgrade = True
            Dim oForm As Overview
            If Not m_oForms Is Nothing Then
                m_oForms.CloseAllGenericForms()

                For Each theGroup As UltraExplorerBarGroup In UltraExplorerBar1.Groups
                    ' The tag of an explorer bar group holds the overview screen loaded within it,
                    ' so close every overview screen that is still open.
                    If theGroup.Tag IsNot Nothing Then
                        oForm = CType(theGroup.Tag, Overview)
                        oForm.Close()
                    End If
                Next
                Me.Cursor = Windows.Forms.Cursors.Default
                m_Events.FireUpdateStatusBar("", StatusBarPanels.DateTalk)
            End If

        End If

        ' The title reflects the connection string after any missing-file handling, so it can be
        ' empty.
        SetFormTitle(connectionstring)

        ' Abort in the locate loop above closes the main window.
        If Not result = Windows.Forms.DialogResult.Abort Then

            Me.Cursor = Windows.Forms.Cursors.WaitCursor

            Dim LastGroupKey As String
            m_Events.FireUpdateStatusBar("Loading Company...Please Wait", StatusBarPanels.DateTalk)
            ' PoliceLicence checks the licence against the connection; if it fails, the form
            ' closes.
            If (Not result = Windows.Forms.DialogResult.Abort) AndAlso PoliceLicence(currentLicense, connectionstring) Then


                If Not appFinancials Is Nothing Then
                    ' After the licence check, connectionstring is replaced with the engine's
                    ' ConnectionBroker.
                    connectionstring = appFinancials.ConnectionBroker
                End If


                Dim oGroup As UltraExplorerBarGroup


                ' The controls hosted in each group's container are disposed before the groups are
                ' cleared, because clearing the collection alone would leave them undisposed.
                For Each oGroup In UltraExplorerBar1.Groups
                    Dim oCtrl As System.Windows.Forms.Control
                    For Each oCtrl In oGroup.Container.Controls
                        If Not oCtrl Is Nothing Then
                            oCtrl.Dispose()
                        End If
                    Next
                Next
                UltraExplorerBar1.Groups.Clear()
                UltraToolbarsManager1.Tools.Clear()
                UltraExplorerBar1.Style = UltraExplorerBarStyle.OutlookNavigationPane

                UltraExplorerBar1.ViewStyle = UltraExplorerBarViewStyle.Office2003

                ' The groups are rebuilt from scratch; CreateGroups decides which group ends up
                ' selected.
                CreateGroups(licenceOK)

                ' The selected group's key becomes LastGroupKey and the current category. If no
                ' group is selected, LastGroupKey stays Nothing when it is passed to the toolbar.
                Dim theGroup As UltraExplorerBarGroup = UltraExplorerBar1.SelectedGroup

                If Not theGroup Is Nothing Then
                    LastGroupKey = theGroup.Key


                    m_CurrentCategory = theGroup.Key
                    m_LastGroup = m_CurrentCategory


                End If

                CreateStandardToolbar(doUpgrade, LastGroupKey, False)

                ' Only a fresh start with an open company upgrades the datafile and grants access
                ' here; FinApp_Load handles its own fallback company separately.
                If bIsFreshApplication Then
                    If Not connectionstring = "" Then


                        'We need to grant the user access as every new company file needs to create this user by default
                        Dim commonFuncs As New CommonContactFuncs(appFinancials, Me)
                        ' Supplies the Companies key used for the toolbar when access is refused.
                        Dim theGroups As New ExplorerGroups
                        Dim DataUpgraded As Boolean = False

                        Try
                            'we may have upgrade our data without popping up a dialog, do this if the company file needs updating.
                            Dim newUpgradeDatafile As New UpgradeDatafile(connectionstring)
                            DataUpgraded = True
                        Catch ex As UpgradeException
                            MsgBox(ex.UserFriendlyErrorMessage, MsgBoxStyle.Exclamation, "Upgrade Error")
                            DataUpgraded = False
                        End Try

                        ' If the upgrade fails, the access check is skipped and loading continues
                        ' with the company as it is.
                        If DataUpgraded Then

                            ' When access is refused, the UI is rebuilt for the companies area
                            ' only, with the company overview and list, and the function exits
                            ' returning False.
                            If Not commonFuncs.GrantApplicationAccess(appFinancials, Me, connectionstring) Then
                                commonFuncs.Dispose()
                                commonFuncs = Nothing
                                ClearGroups()
                                CreateGroups(True)
                                CreateStandardToolbar(True, theGroups.Companies, False)
                                Dim cDetails As New AllCompanyDetails
                                ' The category is set on the finWindowsManager type itself, not on
                                ' the m_oForms instance.
                                finWindowsManager.m_CurrentCategory = LastGroupKey
                                If Not appFinancials Is Nothing Then
                                    cDetails.AppEngine = appFinancials
                                    cDetails.WindowsManager = m_oForms
                                End If
                                theGroup = UltraExplorerBar1.SelectedGroup
                                If Not theGroup Is Nothing Then
                                    DoOverviewScreen(cDetails, theGroup)
                                    PopulateCompanyList(theGroup)
                                End If
                                Exit Function
                            Else
                                commonFuncs.Dispose()
                                commonFuncs = Nothing
                            End If
                        Else
                            commonFuncs.Dispose()
                            commonFuncs = Nothing
                        End If
                    End If
                End If


                ' Listeners are told about the selected category even when it is Nothing.
                m_Events.FireCategoryAreaChanegdEvent(LastGroupKey)
                ' In the companies area the all-companies overview is shown, and it is told which
                ' company is loaded when an engine exists.
                If LastGroupKey = ExGroups.Companies Then
                    Dim cDetails As New AllCompanyDetails
                    finWindowsManager.m_CurrentCategory = LastGroupKey
                    If Not appFinancials Is Nothing Then
                        cDetails.AppEngine = appFinancials
                        cDetails.WindowsManager = m_oForms
                        cDetails.CompanyLoaded(appFinancials.ConnectionBroker)
                    End If
                    DoOverviewScreen(cDetails, theGroup)
                    PopulateCompanyList(theGroup)
                End If

                ' With a licence that holds no companies, the user is offered to create one.
                If currentLicense.Companies.Count = 0 Then


                    ' the explorerbar is empty so create a new company.
                    msgResult = MsgBox("No companies are registered would you like to create a new company?", MsgBoxStyle.YesNo, "No companies found")


                    If msgResult = MsgBoxResult.Yes Then
                        CreateNewCompany()
                    End If

                End If


                ' This is the only assignment of the result; see the method comment for when it is
                ' True.
                RefreshApplication = branchEnabled

                If Not appFinancials Is Nothing Then

                    ' When loading last company, take the run date from company properties
                    If appFinancials.LastRunDate > #1/1/1899# Then appFinancials.RunDate = appFinancials.LastRunDate

                    ' The date shown is LastRunDate when that is later than the cut-off literal
                    ' above; otherwise it is the RunDate the engine already held.
                    m_Events.FireUpdateStatusBar("Run Date: " & appFinancials.RunDate.ToLongDateString, StatusBarPanels.RunDate)
                    usbRunDatePanel.Appearance.Image = BRAROZO.SME.Financials.Win.Tools.Images.Image(BRAROZO.SME.Financials.Win.Tools.ImageName.Date, BRAROZO.SME.Financials.Win.Tools.ImageSize.Small)

                    Me.Cursor = Windows.Forms.Cursors.Default
                    m_Events.FireUpdateStatusBar("", StatusBarPanels.DateTalk)

                End If

            Else
                ' Closing after a failed licence check returns False; the success flag set here is
                ' not the return value.
                Me.Close()

                success = True
                Exit Function

            End If
        Else
            Me.Close()
            success = True
            Exit Function
        End If

        ' success is still False whenever this line is reached, because it is set True only right
        ' before the early exits, so the cursor and message are always reset here.
        If success = False Then
            Me.Cursor = Windows.Forms.Cursors.Default

            m_Events.FireUpdateStatusBar("", StatusBarPanels.DateTalk)

        End If

        ' RefreshMode does nothing without an engine.
        RefreshMode()

        ' The opening balance and client sync modes are broadcast, and the customer, supplier and
        ' bank lists are filled. This relies on CreateGroups having created groups with those
        ' keys.
        If Not appFinancials Is Nothing Then
            m_Events.FireSetOpeningBalanceMode(appFinancials.OpeningBalancesMode)
            m_Events.FireSetClientSyncMode(appFinancials.CurrentCompany.CurrentMode)
            If appFinancials.OpeningBalancesMode Then
                m_Events.FireUpdateStatusBar("Company in Opening Balance Mode", StatusBarPanels.DateTalk)
            Else
                m_Events.FireUpdateStatusBar("", StatusBarPanels.DateTalk)
            End If

            PopulateCustomerList(UltraExplorerBar1.Groups.Item(ExGroups.Customers))
            PopulateSupplierList(UltraExplorerBar1.Groups.Item(ExGroups.Suppliers))

            PopulateBanksList(UltraExplorerBar1.Groups.Item(ExGroups.Banks))
        End If

    End Function
    ''' <summary>
    ''' The client sync status text and the three client synchronisation menu items are set from the
    ''' current company's editing mode.
    ''' </summary>
    Private Sub RefreshMode()
        If Not appFinancials Is Nothing Then
            Dim modestr As String = GetMode(appFinancials.CurrentCompany.CurrentMode)
            Me.UpdateStatusBar(modestr, StatusBarPanels.ClientSync)
            ' For Normal or FromClient, the export caption targets the accountant and View is
            ' enabled; Import is enabled only for FromClient, so Normal disables it.
            If appFinancials.CurrentCompany.CurrentMode = EditingMode.Normal Or _
                appFinancials.CurrentCompany.CurrentMode = EditingMode.FromClient Then
                ToolsMenuClientSyncExport.SharedProps.Caption = "Client Synchronisation : &Export to Accountant"
                ToolsMenuClientSyncImport.SharedProps.Caption = "Client Synchronisation : &Import from Accountant"

                If appFinancials.CurrentCompany.CurrentMode = EditingMode.Normal Then
                    ToolsMenuClientSyncImport.SharedProps.Enabled = False
                Else
                    ToolsMenuClientSyncImport.SharedProps.Enabled = True
                End If
                ToolsMenuClientSyncView.SharedProps.Enabled = True
            End If

            ' For FromAccountant or ExportedFromAccountant, the export caption targets the client
            ' and both Import and View are disabled. Any other mode leaves the menus as they were.
            If appFinancials.CurrentCompany.CurrentMode = EditingMode.FromAccountant Or appFinancials.CurrentCompany.CurrentMode = EditingMode.ExportedFromAccountant Then
                ToolsMenuClientSyncExport.SharedProps.Caption = "Client Synchronisation : Export to &Client"
                ToolsMenuClientSyncImport.SharedProps.Enabled = False
                ToolsMenuClientSyncView.SharedProps.Enabled = False
            End If

        End If
    End Sub
#End Region


#Region "Events"
#End Region

End Class
