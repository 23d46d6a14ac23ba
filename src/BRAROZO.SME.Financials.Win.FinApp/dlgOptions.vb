' Loads user preferences, logging settings and the central data location from ConfigReaderWriter
' into an options dialog, then writes them back and pushes the opening-balance and brought-forward
' modes into the shared appEngine on Apply or OK. The appEngine must be assigned through
' setAppEngine before the form loads, because Load, OK, Apply and the child-form buttons all read
' it. Y/N strings for select-previous-company, overview screens and category filtering live in
' fields that are kept in step by CheckedChanged handlers and written verbatim. OK also raises the
' overview, filter and sync-mode events and commits any password change through the two
' ChangePassword controls. It closes the form only when the last licence validity reported through
' the shared OnSendLicenseValidity event was True. Other buttons open company setup forms,
' relocate or move the central bk.dat file with a licence check, and run an update check against a
' configured feed.
Imports BRAROZO.SME.UI.Win
Imports BRAROZO.Core.DataAccess
Imports BRAROZO.SME.Licensing
Imports BRAROZO.SME.Licensing.UI.Win
Imports BRAROZO.SME.Licensing.License
Imports BRAROZO.SME.Ledger
Imports BRAROZO.SME.Functions
Imports BRAROZO.SME.Financials.Win.Events
Imports BRAROZO.SME.Financials.Win.WinManager
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.Torlator.AutoUpdate
Imports BRAROZO.Torlator
Imports BRAROZO.Torlator.Diagnostics
Imports System.Text.RegularExpressions

Public Class dlgOptions : Inherits System.Windows.Forms.Form
#Region "Attributes"
    ''' <summary>
    ''' Y or N mirror of the select-last-company checkbox, set by SetCheck and written as-is to
    ''' SelectPreviousCompany.
    ''' </summary>
    Private m_sSelectPrevCompany As String
    ''' <summary>
    ''' Y or N mirror of the overview-screens checkbox, set on Load and in its CheckedChanged
    ''' handler, written as-is to DisplayOverviews.
    ''' </summary>
    Private m_ShowOverviewScreens As String
    ''' <summary>
    ''' Y or N mirror of the filter-by-category checkbox, maintained the same way and written to
    ''' FilterByCategory.
    ''' </summary>
    Private m_FilterByCategory As String
    ''' <summary>
    ''' Engine shared with the rest of the application; it is Nothing until setAppEngine is
    ''' assigned, and most handlers dereference it without a check.
    ''' </summary>
    Private appFinancials As appEngine
    ''' <summary>
    ''' Taken from appFinancials.ConnectionBroker when the engine is set; cmdDefaults passes it to
    ''' CompanyDefaults.
    ''' </summary>
    Dim connectionString As String
    ''' <summary>
    ''' Instance used to raise the overview, filter, sync-mode, central-moved and
    ''' refresh-company-list events.
    ''' </summary>
    Private m_Events As New BRAROZO.SME.Financials.Win.Events.Events
    ''' <summary>
    ''' False until Apply is pressed; after that, OK passes True to CommitPasswordChange, so later
    ''' commits skip confirmation.
    ''' </summary>
    Private m_DoNotConfirmPassword As Boolean
    Private m_WinManager As finWindowsManager
    ''' <summary>
    ''' Last value received from OnSendLicenseValidity; it starts False, so OK will not close the
    ''' form until a True has been reported.
    ''' </summary>
    Private licenseValidity As Boolean

#End Region
#Region "Constuctor"

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' The handler is attached through the type name, so this is a shared event, and any sender
        ' can update licenseValidity while the form exists.
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnSendLicenseValidity, AddressOf GetLicenseValidity
        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region

    Private pLicence As License
    ''' <summary>
    ''' Stores the licence and, when the entry control already exists, hands it the licence and the
    ''' current engine; Load later builds a new LicenceEntry3 and passes this value to it again.
    ''' </summary>
    Public Property Licence() As License
        Get
            Return pLicence
        End Get
        Set(ByVal Value As License)

            pLicence = Value

            If Not LicenceEntry3 Is Nothing Then
                LicenceEntry3.Licence = Licence
                LicenceEntry3.AppEngin = appFinancials
            End If

        End Set
    End Property
    Public Property WinManager() As finWindowsManager
        Get
            Return m_WinManager
        End Get
        Set(ByVal Value As finWindowsManager)
            m_WinManager = Value

        End Set
    End Property

#Region "Public Properties"
    ''' <summary>
    ''' Also caches the connection string and gives the engine to LicenceEntry3; assign it before
    ''' the form is shown, because Load reads appFinancials unconditionally.
    ''' </summary>
    Public Property setAppEngine() As appEngine
        Get
            Return appFinancials
        End Get
        Set(ByVal Value As appEngine)
            appFinancials = Value
            If Not appFinancials Is Nothing Then
                connectionString = appFinancials.ConnectionBroker
                LicenceEntry3.AppEngin = appFinancials
            End If
        End Set
    End Property

#End Region
#Region "Private Methods"

    ''' <summary>
    ''' Saves every setting, pushes the balance modes to the engine, raises the change events,
    ''' commits passwords, and then decides whether to close.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        Dim CommitResult As Boolean

        Dim cCfg As New ConfigReaderWriter()
        ' Logging is reconfigured from the current box values before they are saved, so the
        ' running trace and the saved settings agree.
        ConfigureLogging(ucbLoggingEnabled.Checked)
        cCfg.WriteXMLData("UserPreferences", "UpgradeCentralDB", ConfigReaderWriter.ConfigFileType.User, cCfg.ConvertFromBoolean(ucbUpgradeCentralDat.Checked))
        cCfg.WriteXMLData("UserPreferences", "LoggingEnabled", ConfigReaderWriter.ConfigFileType.User, cCfg.ConvertFromBoolean(ucbLoggingEnabled.Checked))
        cCfg.WriteXMLData("UserPreferences", "LogFileName", ConfigReaderWriter.ConfigFileType.User, txbLogFileName.Text)
        ' The stored value is the box value times 1024; for example, a box showing 5 writes 5120,
        ' and Load divides it back.
        cCfg.WriteXMLData("UserPreferences", "LogFileSize", ConfigReaderWriter.ConfigFileType.User, ConvertLogFileSizeToKB.ToString)
        cCfg.WriteXMLData("UserPreferences", "AutoUpdate", ConfigReaderWriter.ConfigFileType.User, cCfg.ConvertFromBoolean(ucbAutoUpdate.Checked))
        cCfg.WriteXMLData("UserPreferences", "SelectPreviousCompany", ConfigReaderWriter.ConfigFileType.User, m_sSelectPrevCompany)
        cCfg.WriteXMLData("DisplayOverviewScreens", "DisplayOverviews", ConfigReaderWriter.ConfigFileType.User, m_ShowOverviewScreens)
        cCfg.WriteXMLData("FilterFormsByCategory", "FilterByCategory", ConfigReaderWriter.ConfigFileType.User, m_FilterByCategory)

        ' Each mode is first set on the engine and then persisted through its connection, so the
        ' in-memory and stored values match.
        appFinancials.OpeningBalancesMode = chkSetOpeningBals.Checked
        appFinancials.SetOpeningBalancesMode(appFinancials.ConnectionBroker, appFinancials.OpeningBalancesMode)

        appFinancials.BalanceBroughtForward = chkBalanceBroughtForward.Checked
        appFinancials.SetBalanceBroughtForward(appFinancials.ConnectionBroker, appFinancials.BalanceBroughtForward)

        m_Events.FireShowOverviews(ucbShowOverviewScreens.Checked)
        m_Events.FireFilterFormsByCategory(ucmbFilterFormsByCategory.Checked)
        ' Dereferences CurrentCompany, and rebroadcasts the current mode whether or not anything
        ' changed.
        m_Events.FireSetClientSyncMode(appFinancials.CurrentCompany.CurrentMode)

        ' Passes True only once Apply has been used; see m_DoNotConfirmPassword.
        If CommitPasswordChange(m_DoNotConfirmPassword) Then
            CommitResult = True
        Else
            CommitResult = False
        End If

        'If the Change Password Tabs have been selected, but no passwords have been entered this Commit Result should
        'also return true.
        'We do not want to prevent the form from closing if the passwords have not been altered.
        Dim password1Unchanged As Boolean
        If Not ChangePassword1 Is Nothing Then
            If ChangePassword1.NoAlterationsMade Then
                password1Unchanged = True
            End If
        End If

        Dim password2Unchanged As Boolean
        If Not ChangePassword2 Is Nothing Then
            If ChangePassword2.NoAlterationsMade Then
                password2Unchanged = True
            End If
        End If

        ' If either control reports no alterations, CommitResult becomes True regardless of what
        ' CommitPasswordChange returned.
        If password1Unchanged Or password2Unchanged Then
            'No passwords have been changed and we can therefore continue.
            CommitResult = True
        End If

        If CommitResult = True Then

            'This if block determines whether or not to close the form depending on whether the license was valid or not.
            If licenseValidity = False Then
                MsgBox("The license you entered is invalid and has not be saved.", MsgBoxStyle.Information, "Invalid License")
            Else : Me.Close()
            End If

        End If

    End Sub

    ''' <summary>
    ''' Fills the controls from the Common and User config files, normalises the log size, builds
    ''' the licence entry control and wires the password controls to the engine.
    ''' </summary>
    Private Sub dlgOptions_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.HelpProvider1.HelpNamespace = Application.StartupPath + "\bkhelp.chm"

        Dim Config As New ConfigReaderWriter()

        Dim strComLoc As String
        strComLoc = Config.ReadXMLData("configuration", "CommonFilesLocation", ConfigReaderWriter.ConfigFileType.Common)
        CentralLocation.Text = strComLoc

        Dim selectprevious As Boolean
        Dim overview As Boolean
        Dim filtercategory As Boolean
        selectprevious = Config.ConvertToBoolean(Config.ReadXMLData("UserPreferences", "SelectPreviousCompany", ConfigReaderWriter.ConfigFileType.User))
        overview = Config.ConvertToBoolean(Config.ReadXMLData("DisplayOverviewScreens", "DisplayOverviews", ConfigReaderWriter.ConfigFileType.User))
        filtercategory = Config.ConvertToBoolean(Config.ReadXMLData("FilterFormsByCategory", "FilterByCategory", ConfigReaderWriter.ConfigFileType.User))

        Dim loggingEnabled As Boolean = False
        Dim upgradeCentralDB As Boolean = False
        Dim strLogFileName As String = String.Empty
        Dim strlogFileSize As String = String.Empty
        Dim intLogFileSize As Integer = 0


        Dim bAutoUpdate As Boolean = False
        bAutoUpdate = Config.ConvertToBoolean(Config.ReadXMLData("UserPreferences", "AutoUpdate", ConfigReaderWriter.ConfigFileType.User))
        ucbAutoUpdate.Checked = bAutoUpdate

        strlogFileSize = Config.ReadXMLData("UserPreferences", "LogFileSize", ConfigReaderWriter.ConfigFileType.User)
        strLogFileName = Config.ReadXMLData("UserPreferences", "LogFileName", ConfigReaderWriter.ConfigFileType.User)
        loggingEnabled = Config.ConvertToBoolean(Config.ReadXMLData("UserPreferences", "LoggingEnabled", ConfigReaderWriter.ConfigFileType.User))
        upgradeCentralDB = Config.ConvertToBoolean(Config.ReadXMLData("UserPreferences", "UpgradeCentralDB", ConfigReaderWriter.ConfigFileType.User))

        ' The stored size is divided by 1024 for display; VB's / gives a Double that is rounded on
        ' assignment, so 1536 shows as 2, while 512 rounds to 0, is clamped to 1 and is rewritten.
        If strlogFileSize <> String.Empty Then
            intLogFileSize = Convert.ToInt32(strlogFileSize) / 1024
            If intLogFileSize < 1 Then
                txbLogFileSize.Text = "1"
                ' The box must already hold 1 when ConvertLogFileSizeToKB runs, because that
                ' function reads the box; this writes 1024.
                Config.WriteXMLData("UserPreferences", "LogFileSize", ConfigReaderWriter.ConfigFileType.User, ConvertLogFileSizeToKB.ToString)
            Else
                txbLogFileSize.Text = intLogFileSize.ToString
            End If

        Else
            ' A missing size gets the same default of 1, stored as 1024.
            txbLogFileSize.Text = "1"
            Config.WriteXMLData("UserPreferences", "LogFileSize", ConfigReaderWriter.ConfigFileType.User, ConvertLogFileSizeToKB.ToString)
        End If

        If strLogFileName <> String.Empty Then
            txbLogFileName.Text = strLogFileName
        Else
            txbLogFileName.Text = String.Empty
        End If

        ' EnableLoggingControls is called directly so the enabled state matches the loaded value
        ' even if no change handler ran.
        ucbUpgradeCentralDat.Checked = upgradeCentralDB
        ucbLoggingEnabled.Checked = loggingEnabled
        EnableLoggingControls(loggingEnabled)

        ucbSelectLastCompany.Checked = selectprevious
        ucbShowOverviewScreens.Checked = overview
        ucmbFilterFormsByCategory.Checked = filtercategory

        ' The Y/N fields are set explicitly so they are correct even when the checkbox value did
        ' not change and no handler ran.
        If ucbShowOverviewScreens.Checked Then
            m_ShowOverviewScreens = "Y"
        Else
            m_ShowOverviewScreens = "N"
        End If

        If ucmbFilterFormsByCategory.Checked Then
            m_FilterByCategory = "Y"
        Else
            m_FilterByCategory = "N"
        End If

        ' Same for the select-previous field.
        SetCheck(ucbSelectLastCompany.Checked)

        ' A fresh LicenceEntry control is built in code on each load, placed on the licensing page
        ' and given the stored Licence.
        LicenceEntry3 = New BRAROZO.SME.Licensing.UI.Win.LicenceEntry()
        LicenceEntry3.BackColor = System.Drawing.SystemColors.ControlLight
        LicenceEntry3.Location = New System.Drawing.Point(8, 8)
        LicenceEntry3.Name = "LicenceEntry3"
        LicenceEntry3.Size = New System.Drawing.Size(432, 248)
        LicenceEntry3.TabIndex = 0

        LicenceEntry3.Licence = Licence

        LicencingPage.Controls.Add(LicenceEntry3)

        ' Both ChangePassword controls check against the engine's connection, one with
        ' PasswordType.NL and one with PasswordType.DB.
        If Not ChangePassword1 Is Nothing Then
            ChangePassword1.ConnectionStringToCheck = appFinancials.ConnectionBroker
            ChangePassword1.PasswordType = PasswordType.NL
            ChangePassword1.AppEngine = appFinancials
        End If

        If Not ChangePassword2 Is Nothing Then
            ChangePassword2.ConnectionStringToCheck = appFinancials.ConnectionBroker
            ChangePassword2.PasswordType = PasswordType.DB
            ChangePassword2.AppEngine = appFinancials
        End If

        ' These two checkboxes come from the engine's current values rather than from the config
        ' files.
        chkSetOpeningBals.Checked = appFinancials.OpeningBalancesMode
        chkBalanceBroughtForward.Checked = appFinancials.BalanceBroughtForward
    End Sub

    Private Sub ucbSelectLastCompany_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ucbSelectLastCompany.CheckedChanged
        SetCheck(ucbSelectLastCompany.Checked)
    End Sub

    ''' <summary>
    ''' Saves the same settings as OK and updates the engine modes, but raises none of the overview,
    ''' filter or sync events and leaves the form open.
    ''' </summary>
    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click

        ConfigureLogging(ucbLoggingEnabled.Checked)

        Dim cCfg As New ConfigReaderWriter()
        cCfg.WriteXMLData("UserPreferences", "SelectPreviousCompany", ConfigReaderWriter.ConfigFileType.User, m_sSelectPrevCompany)
        cCfg.WriteXMLData("DisplayOverviewScreens", "DisplayOverviews", ConfigReaderWriter.ConfigFileType.User, m_ShowOverviewScreens)
        cCfg.WriteXMLData("FilterFormsByCategory", "FilterByCategory", ConfigReaderWriter.ConfigFileType.User, m_FilterByCategory)
        cCfg.WriteXMLData("UserPreferences", "LogFileSize", ConfigReaderWriter.ConfigFileType.User, ConvertLogFileSizeToKB.ToString)
        cCfg.WriteXMLData("UserPreferences", "LogFileName", ConfigReaderWriter.ConfigFileType.User, txbLogFileName.Text)
        cCfg.WriteXMLData("UserPreferences", "LoggingEnabled", ConfigReaderWriter.ConfigFileType.User, cCfg.ConvertFromBoolean(ucbLoggingEnabled.Checked))
        cCfg.WriteXMLData("UserPreferences", "UpgradeCentralDB", ConfigReaderWriter.ConfigFileType.User, cCfg.ConvertFromBoolean(ucbUpgradeCentralDat.Checked))
        cCfg.WriteXMLData("UserPreferences", "AutoUpdate", ConfigReaderWriter.ConfigFileType.User, cCfg.ConvertFromBoolean(ucbAutoUpdate.Checked))

        appFinancials.OpeningBalancesMode = chkSetOpeningBals.Checked
        appFinancials.SetOpeningBalancesMode(appFinancials.ConnectionBroker, appFinancials.OpeningBalancesMode)

        appFinancials.BalanceBroughtForward = chkBalanceBroughtForward.Checked
        appFinancials.SetBalanceBroughtForward(appFinancials.ConnectionBroker, appFinancials.BalanceBroughtForward)

        ' This call uses the default False, so Apply still asks for confirmation; the flag only
        ' changes what a later OK passes.
        m_DoNotConfirmPassword = True
        CommitPasswordChange()
    End Sub

    ''' <summary>
    ''' Translates the checkbox state into the Y/N string stored for SelectPreviousCompany.
    ''' </summary>
    Private Function SetCheck(ByVal bCheckVal As Boolean)
        If bCheckVal = True Then
            m_sSelectPrevCompany = "Y"
        Else
            m_sSelectPrevCompany = "N"
        End If
    End Function

    ''' <summary>
    ''' Uses the connectionString cached by setAppEngine, which is Nothing if no engine was
    ''' assigned.
    ''' </summary>
    Private Sub cmdDefaults_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDefaults.Click
        Dim Defaults As New CompanyDefaults(connectionString)
        Defaults.setAppEngine = appFinancials
        Defaults.Dock = DockStyle.Fill
        Defaults.Text = "Company Defaults"
        Defaults.Show()
    End Sub

    ''' <summary>
    ''' Runs Continue on every control present, then returns Successful of the last one that reports
    ''' alterations; with neither altered, the Boolean default False is returned. If both changed
    ''' and control 1 failed but control 2 succeeded, the result is True.
    ''' </summary>
    Private Function CommitPasswordChange(Optional ByVal bNoNeedToConfirmPassword As Boolean = False) As Boolean

        If Not ChangePassword1 Is Nothing Then
            ChangePassword1.Continue(bNoNeedToConfirmPassword)
            If Not ChangePassword1.NoAlterationsMade Then
                CommitPasswordChange = ChangePassword1.Successful
            End If
        End If

        If Not ChangePassword2 Is Nothing Then
            ChangePassword2.Continue(bNoNeedToConfirmPassword)
            If Not ChangePassword2.NoAlterationsMade Then
                CommitPasswordChange = ChangePassword2.Successful
            End If
        End If

    End Function

    ''' <summary>
    ''' Notifies each password control through ActionCancelled, then closes without saving any
    ''' setting.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        If Not ChangePassword1 Is Nothing Then
            ChangePassword1.ActionCancelled()
        End If

        If Not ChangePassword2 Is Nothing Then
            ChangePassword2.ActionCancelled()
        End If

        Me.Close()
    End Sub

    Private Sub ucbShowOverviewScreens_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ucbShowOverviewScreens.CheckedChanged
        If ucbShowOverviewScreens.Checked Then
            m_ShowOverviewScreens = "Y"
        Else
            m_ShowOverviewScreens = "N"
        End If
    End Sub

    ''' <summary>
    ''' The check is on the shared FormArray count, so any tracked open window blocks the change.
    ''' </summary>
    Private Sub cmdRunDate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRunDate.Click
        Dim setRunDate As New RunDate()
        If finWindowsManager.FormArray.Count = 0 Then
            setRunDate.setAppEngine = appFinancials
            setRunDate.Dock = DockStyle.Fill
            setRunDate.Show()
        Else
            MsgBox("The run date cannot be changed when existing data / report windows are open" + ControlChars.NewLine + "Please close windows before changing the run date", MsgBoxStyle.Critical, "Run Date")
        End If
    End Sub


    ''' <summary>
    ''' Each of these buttons opens a new non-modal instance, docked to fill and sharing the same
    ''' engine; pressing a button twice opens two windows.
    ''' </summary>
    Private Sub cmdVatCodes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdVatCodes.Click
        Dim tblVatCode As VATCodeTable
        tblVatCode = New VATCodeTable()
        tblVatCode.setAppEngine = appFinancials
        tblVatCode.Dock = System.Windows.Forms.DockStyle.Fill
        tblVatCode.Show()
    End Sub

    Private Sub cmdNarrMessages_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNarrMessages.Click
        Dim MessageNarratives As MessagesNarratives
        MessageNarratives = New MessagesNarratives()
        MessageNarratives.setAppEngine = appFinancials
        MessageNarratives.Dock = System.Windows.Forms.DockStyle.Fill
        MessageNarratives.Show()
    End Sub

    Private Sub ucmbFilterFormsByCategory_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ucmbFilterFormsByCategory.CheckedChanged
        If ucmbFilterFormsByCategory.Checked Then
            m_FilterByCategory = "Y"
        Else
            m_FilterByCategory = "N"
        End If
    End Sub

    Private Sub cmdPSDiscCodes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPSDiscCodes.Click
        Dim PSDiscs As PSDiscounts
        PSDiscs = New PSDiscounts()
        PSDiscs.setAppEngine = appFinancials
        PSDiscs.Dock = System.Windows.Forms.DockStyle.Fill
        PSDiscs.Show()
    End Sub

    Private Sub cmdCats_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCats.Click
        Dim Cats As Categories
        Cats = New Categories()
        Cats.setAppEngine = appFinancials
        Cats.Dock = System.Windows.Forms.DockStyle.Fill
        Cats.Show()
    End Sub

    Private Sub cmdInvoices_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInvoices.Click
        Dim Inv As InvoiceOptions
        Inv = New InvoiceOptions()
        Inv.setAppEngine = appFinancials
        Inv.Dock = System.Windows.Forms.DockStyle.Fill
        Inv.Show()
    End Sub

    Private Sub cmdStockCodes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdStockCodes.Click
        Dim stk As StockCodeTables
        stk = New StockCodeTables()
        stk.setAppEngine = appFinancials
        stk.Dock = System.Windows.Forms.DockStyle.Fill
        stk.Show()
    End Sub
    ''' <summary>
    ''' Button1 follows the same pattern for StationaryOptions.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim stat As StationaryOptions
        stat = New StationaryOptions()
        stat.setAppEngine = appFinancials
        stat.Dock = System.Windows.Forms.DockStyle.Fill
        stat.Show()
    End Sub


    ''' <summary>
    ''' Relocate only: the folder dialog hides the new-folder button and nothing is copied.
    ''' </summary>
    Private Sub ChangeCentralLocation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeCentralLocation.Click
        Dim intresult As Integer
        intresult = MsgBox("Location of the central database should only be changed by knowledgeable personnel." + ControlChars.NewLine + "Are you sure you want to continue?", MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo, "Warning")
        If intresult = MsgBoxResult.Yes Then ChangeLocation(False)
    End Sub

    ''' <summary>
    ''' Repeats the folder dialog until a licence checks out or the user cancels; with Mv True, it
    ''' also releases connections and copies bk.dat from the old location before each check.
    ''' </summary>
    Private Sub ChangeLocation(ByVal Mv As Boolean)
        Dim config As New ConfigReaderWriter()
        Dim FolderCheck As New Windows.Forms.FolderBrowserDialog()
        Dim LicCheck As New License()


        Dim LicMove As New License()
        ' Populated from the location in effect on entry, before any new path is written.
        LicMove.PopulateLicence(1)

        Dim filesLocation As String
        ' Kept so that a cancel can restore it; paths written here end with a backslash, which the
        ' bk.dat concatenation below relies on.
        filesLocation = config.ReadXMLData("configuration", "CommonFilesLocation", ConfigReaderWriter.ConfigFileType.Common)

        Dim LicValid As Boolean = False
        Dim BrowsePath As Boolean = False

        If Mv = False Then
            FolderCheck.ShowNewFolderButton = False
        Else
            'ShowNewFolderButton is defaulted to True therefore this else block could be left out.
        End If

        FolderCheck.Description = "Locate new bk.dat file"

        ' And evaluates both sides; the loop ends on a successful licence check or on Cancel.
        Do While ((LicValid = False) And (BrowsePath = False))
            If FolderCheck.ShowDialog = Windows.Forms.DialogResult.OK Then
                ' The new path is written before the copy and the check; for example, D:\Books is
                ' stored as D:\Books\ and the copy target is D:\Books\bk.dat.
                config.WriteXMLData("configuration", "CommonFilesLocation", ConfigReaderWriter.ConfigFileType.Common, FolderCheck.SelectedPath + "\")
                If Mv = True Then
                    DataLayer.ReleaseConnections(appFinancials.Licence.ConnectionString)
                    ' File.Copy without the overwrite flag throws when bk.dat already exists at
                    ' the target; the catch shows the message and the loop moves on to the licence
                    ' check.
                    Try
                        'Rather than create a backup, the bk.dat file we are moving from will be coppied only, not moved. 
                        IO.File.Copy(filesLocation + "bk.dat", FolderCheck.SelectedPath + "\bk.dat")
                        LicMove.AuthorisationCode = "99999999"          'Set the FS licence to unlimited...
                        LicMove.ExpiryDate = New Date(1899, 1, 1)
                        LicMove.UpdateLicense()

                        m_Events.FireCentralHasMoved(filesLocation, FolderCheck.SelectedPath + "\bk.dat")

                    Catch ex As Exception
                        MsgBox("The file cannot be copied, the system reported the following error" + ControlChars.NewLine + ex.Message)
                    End Try
                End If
                ' An exception shows the no-licence message and the dialog reopens; a licence that
                ' loads but has IsLicensed False reopens it with no message.
                Try
                    LicCheck.PopulateLicence(1)
                    If LicCheck.IsLicensed = True Then
                        LicValid = True
                    End If
                Catch ex As Exception
                    MsgBox("No Valid Licence can be found in " + ControlChars.NewLine + FolderCheck.SelectedPath, MsgBoxStyle.Critical, "Bookkeeping Licence")
                End Try
            Else
                ' Cancel restores the location read on entry, undoing any path written by earlier
                ' failed attempts.
                BrowsePath = True
                config.WriteXMLData("configuration", "CommonFilesLocation", ConfigReaderWriter.ConfigFileType.Common, filesLocation)
            End If
        Loop
        ' Whatever the outcome, the box shows the stored location, the engine's licence is rebuilt
        ' and repopulated, and listeners are told to refresh the company list.
        CentralLocation.Text = config.ReadXMLData("configuration", "CommonFilesLocation", ConfigReaderWriter.ConfigFileType.Common)
        CentralLocation.Refresh()
        If Not appFinancials Is Nothing Then
            appFinancials.Licence = Nothing
            appFinancials.Licence = New License()
            appFinancials.Licence.PopulateLicence(1)
        End If
        m_Events.FireRefreshCompanyListEvent()
        LicCheck = New License
        LicMove = Nothing
    End Sub

    Private Sub MoveCentralLocation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveCentralLocation.Click
        Dim intresult As Integer
        intresult = MsgBox("Central database should only be moved by knowledgeable personnel." + ControlChars.NewLine + "Are you sure you want to continue?", MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo, "Warning")
        If intresult = MsgBoxResult.Yes Then ChangeLocation(True)
    End Sub


    ''' <summary>
    ''' Whenever a page other than licensing is selected at this point, the Enter key is bound to
    ''' OK.
    ''' </summary>
    Private Sub UltraTabControl1_TabIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UltraTabControl1.TabIndexChanged
        If UltraTabControl1.SelectedTab IsNot LicencingPage Then Me.AcceptButton = btnOK
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick

    End Sub

    ''' <summary>
    ''' Handler for the shared OnSendLicenseValidity event; it keeps only the latest value, which
    ''' btnOK checks.
    ''' </summary>
    Private Sub GetLicenseValidity(ByVal pLicenseValidity As Boolean)
        licenseValidity = pLicenseValidity
    End Sub

    ''' <summary>
    ''' Trims the name in place, then cancels validation (keeping focus) when the name is blank or
    ''' contains any of \ / : &lt; &gt; | ? *; for example, trace?.log is refused.
    ''' </summary>
    Private Sub txbLogFileName_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txbLogFileName.Validating
        Dim tempBlank As Boolean = False
        Dim tempSpecial As Boolean = False
        Dim pattern As String = "[\\]|[/]|[:]|[<]|[>]|[\|]|[\?]|[\*]"
        txbLogFileName.Text = Trim(txbLogFileName.Text)
        Dim LogFileNameRegEx As New Regex(pattern)
        tempSpecial = LogFileNameRegEx.IsMatch(txbLogFileName.Text)
        If txbLogFileName.Text = String.Empty Then
            tempBlank = True
        End If
        If (tempSpecial = True) Or (tempBlank = True) Then
            e.Cancel = True
        Else
            e.Cancel = False

        End If
        If tempSpecial = True Then
            MessageBox.Show("Log file name cannot include any of the following characters \n \\/:*?<>|")
        End If
        If tempBlank = True Then
            MessageBox.Show("You must specifiy a name for the log file")
        End If


    End Sub
    Private Sub txbLogFileSize_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txbLogFileSize.Validating
        txbLogFileSize.Text = Trim(txbLogFileSize.Text)
        ' \D matches any non-digit, so -5, 1.5 and 1,000 are all refused; only plain digit strings
        ' pass.
        Dim pattern As String = "\D"
        Dim LogFileSizeRegEx As New Regex(pattern)
        Dim blnIsNotNumber, blnIsBlank, blnIsZero As Boolean
        blnIsNotNumber = LogFileSizeRegEx.IsMatch(txbLogFileSize.Text)
        blnIsBlank = False
        blnIsZero = False
        If txbLogFileSize.Text = String.Empty Then
            blnIsBlank = True
        End If
        ' AndAlso keeps Convert.ToInt32 away from blank or non-numeric text; a digit string beyond
        ' Int32 range still throws OverflowException here.
        If (Not blnIsNotNumber AndAlso Not blnIsBlank AndAlso Convert.ToInt32(txbLogFileSize.Text) = 0) Then
            blnIsZero = True
        End If

        If (blnIsNotNumber = True) Or (blnIsBlank = True) Or (blnIsZero = True) Then
            e.Cancel = True
        Else
            e.Cancel = False

        End If

        If blnIsNotNumber = True Then
            MessageBox.Show("Log file size must be numeric and a whole number. No decimal places allowed")
        End If
        If blnIsBlank = True Then
            MessageBox.Show("You must specify a size for the log file")
        End If
        ' Zero also cancels validation, but the box is reset to 1 instead of a message being
        ' shown.
        If blnIsZero = True Then
            txbLogFileSize.Text = "1"
        End If
    End Sub


    Private Sub ucbLoggingEnabled_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ucbLoggingEnabled.CheckedChanged
        EnableLoggingControls(ucbLoggingEnabled.Checked)
    End Sub

    ''' <summary>
    ''' The name and size boxes are editable only while logging is enabled.
    ''' </summary>
    Private Sub EnableLoggingControls(ByVal Enable As Boolean)
        txbLogFileName.Enabled = Enable
        txbLogFileSize.Enabled = Enable
    End Sub

    ''' <summary>
    ''' Builds the trace path from the common application data folder, the company name and the box
    ''' text; for example, C:\ProgramData plus CompanyName and trace.log gives
    ''' C:\ProgramData\CompanyName\trace.log.
    ''' </summary>
    Private Sub ConfigureLogging(ByVal enabled As Boolean)

        Dim strCommonFilesLocation As String = "\" + Application.CompanyName
        Dim strLoggingFileLocation As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + strCommonFilesLocation
        Dim strLogFileName As String = strLoggingFileLocation + "\"
        strLogFileName = strLogFileName + txbLogFileName.Text


        If enabled = True Then
            ' A running trace only has its path changed; the size text is passed only when tracing
            ' starts, so a new size takes effect on a later start.
            If Logging.LoggingTraceToFileStarted = True Then
                Logging.ChangeTraceLogFilePath(strLogFileName)
            Else
                Logging.StartupLoggingTraceToFile(strLogFileName, txbLogFileSize.Text)
            End If
        Else
            If Logging.LoggingTraceToFileStarted = True Then
                Logging.ShutdownLoggingTraceToFile()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reads the box directly, so it relies on validation having left a whole number; values above
    ''' 2,097,151 overflow Int32 when multiplied by 1024.
    ''' </summary>
    Private Function ConvertLogFileSizeToKB() As Integer
        Dim intLogFileSize As Integer
        intLogFileSize = Convert.ToInt32(txbLogFileSize.Text)
        Return intLogFileSize * 1024
    End Function


    ''' <summary>
    ''' Compares Application.ProductVersion with the feed whose address is read from the Application
    ''' config, along with the installer address.
    ''' </summary>
    Private Sub btnUpdateNow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdateNow.Click
        Dim localVersion As System.Version = New System.Version(Application.ProductVersion)
        Dim ConfigReadWriter As ConfigReaderWriter
        Dim installerUrl, feedUrl As String
        Dim bSuccess As Boolean
        Dim latestVersion As Torlator.AutoUpdate.AutoUpdater.VersionState = Torlator.AutoUpdate.AutoUpdater.VersionState.Null

        ConfigReadWriter = New ConfigReaderWriter
        feedUrl = ConfigReadWriter.ReadXMLData("UserPreferences", "AutoUpdateRSSUrl", ConfigReaderWriter.ConfigFileType.Application)
        installerUrl = ConfigReadWriter.ReadXMLData("UserPreferences", "AutoUpdateInstallerUrl", ConfigReaderWriter.ConfigFileType.Application)

        bSuccess = False
        Try
            latestVersion = AutoUpdater.IsLatestVersion(localVersion, feedUrl)
            bSuccess = True
        Catch ex As Exception
            ' Only a WebException whose response is a 404 is treated as a missing feed.
            ' Every other failure gets the connection-fault message.
            If TypeOf (ex) Is System.Net.WebException AndAlso TryCast(CType(ex, System.Net.WebException).Response, System.Net.HttpWebResponse)?.StatusCode = System.Net.HttpStatusCode.NotFound Then
                MessageBox.Show(AutoUpdater.RSSMISSINGMESSAGE, "BRAROZO Bookkeeping", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                MessageBox.Show(AutoUpdater.CONNECTIONFAULTMESSAGE, "BRAROZO Bookkeeping", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        End Try

        If bSuccess Then
            Dim UpdateDialog As UpgradeDialog
            ' The dialog receives the current auto-update choice; afterwards, the checkbox is
            ' re-read from the User config so it shows what is now saved.
            UpdateDialog = New UpgradeDialog(AutoUpdater.UpgradeMessage, installerUrl, latestVersion, ucbAutoUpdate.Checked)
            UpdateDialog.ShowDialog()

            Dim cCfg As New ConfigReaderWriter
            ucbAutoUpdate.Checked = cCfg.ConvertToBoolean(cCfg.ReadXMLData("UserPreferences", "AutoUpdate", ConfigReaderWriter.ConfigFileType.User))
        End If

    End Sub
#End Region

End Class
