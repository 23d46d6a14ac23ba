' Runs a three-step wizard that collects company details, then bookkeeping choices (company type,
' VAT scheme, chart, period schedule and first period end), then a database path with passwords,
' and finally creates and registers the company database. Next/Finish advances m_StepCounter only
' after CheckStepIsComplete accepts the current step. PopulateStep then shows the matching panel
' and restores its controls from the m_ fields, which the radio, combo and text handlers keep
' updated. Every schedule or date change turns into m_PeriodEnd and is recalculated into
' m_PeriodList. On the final step the path is checked and SubmitCompany builds the database
' through appEngine; for migrated files, old INI defaults are copied and two follow-up dialogs
' run. Callers that migrate data call GrabMigrationFile or PopulateCompany first, which set
' m_MigratingDatabase and lock the bookkeeping choices.
Option Explicit On 

Imports BRAROZO.SME.Financials.Win.WinManager
Imports System.Drawing.Color
Imports BRAROZO.SME.Financials.Win.Events
Imports BRAROZO.SME.UI.Win
Imports BRAROZO.Core.DataAccess.Catalogue
Imports BRAROZO.SME.Functions.ConfigReaderWriter
Imports Microsoft.Win32
Imports Infragistics.Win

Public Class CompCreationWiz

    ''' <summary>
    ''' Property to set and return window reference
    ''' </summary>
    ''' <remarks></remarks>
    Public Property WindowsManager() As BRAROZO.SME.Financials.Win.WinManager.finWindowsManager
        Get
            ' The manager is optional. Every use in this class first checks it for Nothing, so a
            ' wizard without one skips the remain-open counting and the close flag.
            Return m_oForms
        End Get
        Set(ByVal Value As BRAROZO.SME.Financials.Win.WinManager.finWindowsManager)
            m_oForms = Value
        End Set
    End Property

    ''' <summary>
    ''' Set this before the control loads. Load copies its ConnectionBroker into m_ConnectionString,
    ''' which seeds the new company object, and hands the engine to ChartsList2. SubmitCompany later
    ''' replaces the engine with one opened on the new database, so reading this afterwards gives
    ''' the engine for the created company.
    ''' </summary>
    Public Property AppEngine() As BRAROZO.SME.Financials.BusinessLogic.appEngine
        Get
            Return m_AppEngine
        End Get
        Set(ByVal Value As BRAROZO.SME.Financials.BusinessLogic.appEngine)
            m_AppEngine = Value
        End Set
    End Property


    ''' <summary>
    ''' Image used by the wizard
    ''' </summary>
    ''' <value>Wizard image</value>
    ''' <remarks>Sets and returns the wizard image</remarks>
    Public Property WizardImage() As Image
        Get
            Return m_Picture
        End Get
        Set(ByVal Value As Image)
            m_Picture = Value
        End Set
    End Property

    ''' <summary>
    ''' Sender of Header
    ''' </summary>
    ''' <value>User wants header used</value>
    ''' <remarks>Sets and returns flag for use of Header</remarks>
    Public Property UseHeader() As Boolean
        Get
            Return m_HeaderWanted
        End Get
        Set(ByVal Value As Boolean)
            m_HeaderWanted = Value
        End Set
    End Property

    ''' <summary>
    ''' Sender of Left Hand Panel
    ''' </summary>
    ''' <value>Use left hand panel used</value>
    ''' <remarks>Sets and returns flag for use of left hand panel</remarks>
    Public Property UseLeftHandPanel() As Boolean
        Get
            Return m_UseLeftHandPanel
        End Get
        Set(ByVal Value As Boolean)
            m_UseLeftHandPanel = Value
        End Set
    End Property

    ''' <summary>
    ''' Marks a run that finishes a migration. It must be set before Load, which shows or hides the
    ''' period format group from it. It also drops the first period line from the summary, and after
    ''' a successful submit it triggers the defaults copy and the two follow-up dialogs in
    ''' btnNextFinish_Click. Locking the controls is a separate matter, handled by
    ''' m_MigratingDatabase.
    ''' </summary>
    Public Property MigrationFile() As Boolean
        Get
            Return m_MigratedFile
        End Get
        Set(ByVal Value As Boolean)
            m_MigratedFile = Value
        End Set
    End Property

    ''' <summary>
    ''' Upgraded CompanyNumber
    ''' </summary>
    ''' <value>Zero or integer depends on which company is getting upgraded</value>
    ''' <remarks>Sets and returns cCompany number</remarks>
    Public Property CompanyNumber() As Integer
        Get
            ' LoadAndSaveDefaults appends this number to each INI section name. With 3 it reads
            ' "Customer Defaults 3", "Supplier Defaults 3" and so on; left at 0 it reads the
            ' sections ending in 0.
            Return m_CompanyNumber
        End Get
        Set(ByVal Value As Integer)
            m_CompanyNumber = Value
        End Set
    End Property

    ''' <summary>
    ''' Each read recomputes the value from Common.XML in the common application data folder under
    ''' the company name, so a value given through Set is replaced on the next read. If the file is
    ''' missing, or no configuration element has CommonFilesLocation as its first child, the company
    ''' folder path is written to that setting and returned instead.
    ''' </summary>
    Public Property CentralDBPath() As String
        Get
            'Path will be something like c:\documents and settings\all users\BRAROZO Software Ltd\BRAROZO Bookkeeping\COMMON.XML
            Dim bFileExists As Boolean = True

            Dim sCommonXMLPath As String = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
            sCommonXMLPath = sCommonXMLPath.Insert(sCommonXMLPath.Length, "\\")
            sCommonXMLPath = sCommonXMLPath.Insert(sCommonXMLPath.Length, Application.CompanyName())
            sCommonXMLPath = sCommonXMLPath.Insert(sCommonXMLPath.Length, "\\")
            sCommonXMLPath = sCommonXMLPath.Insert(sCommonXMLPath.Length, "Common.XML")

            If Not System.IO.File.Exists(sCommonXMLPath) Then
                bFileExists = False
                pCentralDBPath = Nothing
            End If

            If bFileExists Then
                Dim oXMLDoc As New System.Xml.XmlDocument
                Dim oNodeList As Xml.XmlNodeList
                Dim i As Integer

                ' XmlDocument.Load throws on a file that is not well-formed XML, and nothing here
                ' catches it, so the exception reaches whoever read the property.
                oXMLDoc.Load(sCommonXMLPath)

                oNodeList = oXMLDoc.GetElementsByTagName("configuration")

                i = 0
                pCentralDBPath = Nothing

                ' Only the first child of each configuration element is examined, so a
                ' CommonFilesLocation placed later is not found. When several elements match, the
                ' last one read wins.
                While i < oNodeList.Count
                    If oNodeList.Item(i).ChildNodes.Item(0).Name = "CommonFilesLocation" Then
                        pCentralDBPath = oNodeList.Item(i).ChildNodes.Item(0).InnerXml
                    End If

                    i += 1
                End While
            End If

            ' In Visual Basic a Nothing string compares equal to "", so this branch covers both a
            ' missing file and a file with no usable entry.
            If pCentralDBPath = "" Then
                Dim sCompanyDetailsPath As String
                Dim oReaderWriter As New BRAROZO.SME.Functions.ConfigReaderWriter

                sCompanyDetailsPath = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
                sCompanyDetailsPath = sCompanyDetailsPath.Insert(sCompanyDetailsPath.Length, "\\")
                sCompanyDetailsPath = sCompanyDetailsPath.Insert(sCompanyDetailsPath.Length, Application.CompanyName())
                sCompanyDetailsPath = sCompanyDetailsPath.Insert(sCompanyDetailsPath.Length, "\\")

                ' The fallback folder is stored as CommonFilesLocation in the common configuration
                ' before it is returned.
                oReaderWriter.WriteXMLData("configuration", "CommonFilesLocation", ConfigFileType.commonXML, sCompanyDetailsPath)

                pCentralDBPath = "" + sCompanyDetailsPath + ""
            End If

            ' A substring from 0 over the full length returns the whole path unchanged.
            Return pCentralDBPath.Substring(0, pCentralDBPath.Length)
        End Get
        Set(ByVal Value As String)
            pCentralDBPath = Value
        End Set
    End Property

    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        MyBase.New()

        InitializeComponent()
    End Sub

    Private WithEvents oMigrateTool As BRAROZO.Core.DataAccess.DataMigration.migrateUI

    ''' <summary>
    ''' Raised after a migrated company has been created and both follow-up dialogs have closed. The
    ''' sender argument carries the new engine's connection string rather than this control.
    ''' </summary>
    Event MigrationFinished As EventHandler
    'the windows manager class is used to ensure that two instances of the same window
    'are not being used at the same time. It provides counting for this as well
    ' (ie prevents the closing event of one instance from closing another)
    Dim m_oForms As BRAROZO.SME.Financials.Win.WinManager.finWindowsManager
    ''' <summary>
    ''' Holds the period end dates for the new company. CalculatePeriods rebuilds it on every
    ''' schedule or date change, btnAdjustPeriods can edit it, and it is passed to NewCompany only
    ''' when not migrating.
    ''' </summary>
    Dim m_PeriodList As New Period.cPeriodList
    ''' <summary>
    ''' Created with the control. Load places it inside GroupBox3, and its SelectionChanged and
    ''' EnterPressed events drive ChartTypeChanged and ProceedOnChartsList.
    ''' </summary>
    Friend WithEvents ChartsList2 As New BRAROZO.SME.UI.Win.ChartsList
    'This counter is used to create the company in stages ie "Step 1 of 3"
    Dim m_StepCounter As Integer = 1
    Dim m_CompanyNumber As Integer
    Dim m_AppEngine As BRAROZO.SME.Financials.BusinessLogic.appEngine
    ''' <summary>
    ''' Starts as the connection of the engine the wizard was given. After a successful migrated
    ''' submit, btnNextFinish_Click points it at the new database so LoadAndSaveDefaults writes
    ''' there.
    ''' </summary>
    Dim m_ConnectionString As String
    'cCompany object
    Dim m_CompanyObj As cCompany
    ''' <summary>
    ''' Set by GetDefaultDBPath, where every branch ends it with a backslash, so step 3 can append a
    ''' file name directly.
    ''' </summary>
    Dim m_DefaultDBFolder As String
    ''' <summary>
    ''' Full path of the database file. txtPathFilename_TextChanged copies every change of the text
    ''' box into it, so writing the box, as SubmitCompany does when adding .ACC, changes this field
    ''' too.
    ''' </summary>
    Dim m_PathFilename As String
    Dim m_Picture As Image
    Dim m_HeaderWanted As Boolean
    Dim m_UseLeftHandPanel As Boolean
    'constant to hold the last step number ie stage 1 of 3...
    Const m_FinalStep As Integer = 3
    Dim m_PeriodEnd As Date
    ''' <summary>
    ''' Becomes True once GrabMigrationFile or PopulateCompany supplies an existing company. It
    ''' disables the company type, VAT, chart and period controls and makes the VAT and chart
    ''' handlers ignore changes. It also skips the existing-file check and passes Nothing instead of
    ''' the period list to NewCompany.
    ''' </summary>
    Dim m_MigratingDatabase As Boolean
    Dim m_SelectedChartType As BRAROZO.SME.ChartType
    Dim m_MandatoryFieldColour = BlanchedAlmond
    Dim sDBProvider As Object = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source="
    Dim m_CreditorControlAccount As Integer
    Dim m_DebtorControlAccount As Integer
    Dim m_DiscountControlAccount As Integer
    Dim m_DiscountReceivedAccount As Integer
    Dim m_VatNominalAccount As Integer
    Dim m_SalesNominalAccount As Integer
    Dim m_PurchaseNominalAccount As Integer
    Dim m_ContrasSuspenseAccount As Integer
    Dim m_sMakeTable As String
    Dim m_sMakeQuery As String
    ''' <summary>
    ''' The three VAT flags are kept mutually exclusive by the radio handlers and by
    ''' GrabMigrationFile. SubmitCompany turns whichever one is set into the VatRegistration value
    ''' it passes to the engine.
    ''' </summary>
    Dim m_standardVatAccounting As Boolean
    Dim m_CashVatAccounting As Boolean
    Dim m_NonVatRegistered As Boolean
    Dim m_draftVAT As Boolean
    Dim m_Password As String
    Dim m_DBPassword As String
    ''' <summary>
    ''' 1 means limited company and 2 means partner or sole trader, as set by the two radio
    ''' handlers. 0 means not yet chosen, and step 2 shows it as limited.
    ''' </summary>
    Dim m_NominalFormat As Integer
    Dim m_DataNo As Integer
    Dim m_Time As Date
    Dim m_UserID As String
    Dim m_NetworkID As String
    Dim m_MigratedFile As Boolean
    Dim pCentralDBPath As String
    ''' <summary>
    ''' 0 means no schedule has been chosen yet; step 2 shows that as quarterly.
    ''' </summary>
    Dim m_PeriodEndType As BRAROZO.SME.PeriodEndType

    Dim oHeaderLabel As New Label
    'EVENTS class allows the passing of 'settings' that would get lost on repositioning :)
    Private WithEvents m_Events As New BRAROZO.SME.Financials.Win.Events.Events

    ''' <summary>
    ''' Win32 INI reader in its ANSI form. It fills the StringBuilder up to nSize characters
    ''' including the terminator and returns the number of characters copied; a missing key yields
    ''' lpDefault.
    ''' </summary>
    Public Declare Function GetPrivateProfileString Lib "kernel32.dll" Alias "GetPrivateProfileStringA" (ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As System.Text.StringBuilder, ByVal nSize As Integer, ByVal lpFileName As String) As Integer

    ''' <summary>
    ''' Prepares the wizard pages
    ''' </summary>
    ''' <param name="sender">Source object</param>
    ''' <param name="e">EventArgs</param>
    ''' <remarks></remarks>
    Private Sub CompCreationWiz_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The period format group is shown or hidden only here, which is why MigrationFile has to
        ' be set before the control loads.
        If m_MigratedFile Then
            gbPeriodFormat.Visible = False
        Else
            gbPeriodFormat.Visible = True
        End If

        HelpProvider1.HelpNamespace = System.Windows.Forms.Application.StartupPath & "\bkhelp.chm"

        ' The three step panels are stacked on top of each other and filled to the same area.
        ' PopulateStep then makes only the current one visible.
        CompanyDetailsEditor1.BringToFront()
        CompanyDetailsEditor1.Dock = DockStyle.Fill
        BookkeepingInformationPanel.BringToFront()
        BookkeepingInformationPanel.Dock = DockStyle.Fill
        PasswordsAndDatabasePanel.BringToFront()
        PasswordsAndDatabasePanel.Dock = DockStyle.Fill

        ' This needs the control to be hosted on a form already. Once set, Enter triggers
        ' Next/Finish and Escape triggers Cancel.
        Me.ParentForm.AcceptButton = btnNextFinish
        Me.ParentForm.CancelButton = btnCancel

        'Passwords limited to 8 characters
        txtNomPassword.MaxLength = 8
        txtDBPassword.MaxLength = 8
        txtNomPasswordConfirm.MaxLength = 8
        txtDBPasswordConfirm.MaxLength = 8

        WizardHeader1.Image = BRAROZO.SME.Financials.Win.Tools.Images.Image(BRAROZO.SME.Financials.Win.Tools.ImageName.NewCompanyBlueWizard, BRAROZO.SME.Financials.Win.Tools.ImageSize.Large)
        'Monthly List Holds it's own data
        PopulateMonthlyList()
        ' Both combo lists are filled before PopulateStep and SetDefaultPeriodEndDate run, since
        ' ScheduleChanged and the period summary read cbMonth and cbYear text.
        PopulateYearlyList()

        If Not m_AppEngine Is Nothing Then
            m_ConnectionString = m_AppEngine.ConnectionBroker
        End If

        ' A company object passed in earlier by PopulateCompany or GrabMigrationFile is kept. Only
        ' a fresh run builds a new one, flagged as a new company on the current connection.
        If m_CompanyObj Is Nothing Then
            m_CompanyObj = New cCompany(m_ConnectionString)
            m_CompanyObj.Company = True
            m_CompanyObj.IsNew = True
            m_CompanyObj.ConnectionBroker = m_ConnectionString
        End If

        ChartsList2.AppEngine = m_AppEngine
        ChartsList2.Dock = DockStyle.Fill
        ChartsList2.TabIndex = 2
        GroupBox3.Controls.Add(ChartsList2)
        Me.Select()

        txtCompanyCode.Focus()

        ' Step 1 is shown first. Today then becomes the default for the date picker, which the
        ' annual and four-weekly schedules read.
        PopulateStep()
        SetDefaultPeriodEndDate()
    End Sub

    Private Sub SetDefaultPeriodEndDate()
        ' Today becomes both the stored period end and the picker value, so the two agree until
        ' the user changes one of them.
        m_PeriodEnd = Convert.ToDateTime(Date.Today)
        dtpPeriodEnd.Value = Date.Today
    End Sub

    ''' <summary>
    ''' Reflects which step the user is at
    ''' </summary>
    ''' <remarks></remarks>
    Private Function PopulateStep()
        ' All panels are hidden first, so exactly one is visible after the matching case runs. A
        ' step value outside 1 to 3 would leave none shown.
        CompanyDetailsEditor1.Visible = False
        BookkeepingInformationPanel.Visible = False
        PasswordsAndDatabasePanel.Visible = False
        Me.Focus()

        Select Case m_StepCounter

            Case 1
                btnBack.Enabled = False
                btnNextFinish.Text = "Next >"
                WizardHeader1.Step = 1
                WizardHeader1.Title = "Company Details"
                WizardHeader1.Text = "Enter the new company details below, only the company name is required at this point:"

                CompanyDetailsEditor1.Visible = True

                ' A licence whose Limit1 is 1 fixes the company name to the licensed name and
                ' tells the editor it is a single licence.
                Dim oLicense As New BRAROZO.SME.Licensing.License
                oLicense.GetLicence(1)


                ' Writing the code box raises txtCompanyCode_TextChanged, which copies the text
                ' back into m_CompanyObj.Code.
                txtCompanyCode.Text = m_CompanyObj.Code
                If oLicense.Limit1 = 1 Then
                    CompanyDetailsEditor1.SingleLicence = True

                    m_CompanyObj.Name = oLicense.CompanyName
                Else
                    CompanyDetailsEditor1.SingleLicence = False
                End If

                CompanyDetailsEditor1.Company = m_CompanyObj
                CompanyDetailsEditor1.Focus()

            Case 2
                btnBack.Enabled = True
                btnNextFinish.Text = "Next >"
                WizardHeader1.Step = 2
                WizardHeader1.Title = "Bookkeeping Information"
                WizardHeader1.Text = "Select the bookkeeping options required below. Please note that the information on this screen cannot be changed once the company has been created and periods may only be changed at year end:"
                BookkeepingInformationPanel.Visible = True

                ' Standard VAT is ticked when no scheme is ticked yet. The stored flags are then
                ' applied on top, so returning to this step shows the earlier choice or the
                ' migrated one.
                If rbStandVatAcc.Checked = False And rbCashAcc.Checked = False And rbNonVatRegistered.Checked = False Then
                    rbStandVatAcc.Checked = True
                End If

                If m_standardVatAccounting Then
                    rbStandVatAcc.Checked = True
                End If

                If m_CashVatAccounting Then
                    rbCashAcc.Checked = True
                End If

                If m_NonVatRegistered Then
                    rbNonVatRegistered.Checked = True
                End If

                Dim oDataPath As New BRAROZO.Core.DataAccess.DataPaths
                Dim oCodes As New BRAROZO.SME.Financials.BusinessLogic.cLookupCodes(oDataPath.DefaultsPath, True)
                oHeaderLabel.Text = vbCrLf & "Enter the VAT registration number and the country code." & vbNewLine & _
                "Select the method of VAT accounting in use (NOTE : This cannot be changed once the company is created)"
                GroupBox2.Focus()

                ' A format of 0 (unset) or 1 ticks Limited; 2 ticks Partner/Sole Trader.
                If m_NominalFormat = 0 Then
                    rbLimited.Checked = True
                Else
                    If m_NominalFormat = 1 Then
                        rbLimited.Checked = True
                    End If

                    If m_NominalFormat = 2 Then
                        rbPartnerSoleTrader.Checked = True
                    End If



                End If

                If m_MigratingDatabase = True Then
                    rbLimited.Enabled = False
                    rbPartnerSoleTrader.Enabled = False
                Else
                    rbLimited.Enabled = True
                    rbPartnerSoleTrader.Enabled = True
                End If

                ' List index 0 is used for ChartOfAccounts and index 1 for any other chart type.
                ChartsList2.SelectedChartType = m_SelectedChartType
                If m_SelectedChartType = BRAROZO.SME.ChartType.ChartOfAccounts Then
                    ChartsList2.lbChartTypes.SelectedIndex = 0
                Else
                    ChartsList2.lbChartTypes.SelectedIndex = 1
                End If

                If m_MigratingDatabase = True Then
                    ChartsList2.lbChartTypes.Enabled = False
                Else
                    ChartsList2.lbChartTypes.Enabled = True
                End If

                ' The schedule handlers are detached while the stored schedule is restored, so
                ' ticking buttons does not run ScheduleChanged once per change. A single explicit
                ' call follows after they are attached again.
                RemoveHandler rbQuarterly.CheckedChanged, AddressOf rbQuarterly_CheckedChanged
                RemoveHandler rbAnnually.CheckedChanged, AddressOf rbAnnually_CheckedChanged
                RemoveHandler rbLunarMonthly.CheckedChanged, AddressOf rbLunarMonthly_CheckedChanged

                ' An unset schedule (0) shows as quarterly. Stored values other than the three
                ' listed below leave the buttons as they are.
                If m_PeriodEndType = 0 Then
                    rbQuarterly.Checked = True
                Else
                    Select Case m_PeriodEndType

                        Case PeriodEndType.Annually
                            rbAnnually.Checked = True
                        Case PeriodEndType.FourWeekly
                            rbLunarMonthly.Checked = True
                        Case PeriodEndType.Quarterly
                            rbQuarterly.Checked = True
                    End Select
                End If

                AddHandler rbQuarterly.CheckedChanged, AddressOf rbQuarterly_CheckedChanged
                AddHandler rbAnnually.CheckedChanged, AddressOf rbAnnually_CheckedChanged
                AddHandler rbLunarMonthly.CheckedChanged, AddressOf rbLunarMonthly_CheckedChanged

                ' One recalculation for the restored schedule. It also switches between the date
                ' picker and the month and year boxes.
                If rbQuarterly.Checked Then
                    Call ScheduleChanged(PeriodEndType.Quarterly)
                ElseIf rbAnnually.Checked Then
                    Call ScheduleChanged(PeriodEndType.Annually)
                ElseIf rbLunarMonthly.Checked Then
                    Call ScheduleChanged(PeriodEndType.FourWeekly)
                End If

                'If radio "migrating" group boxes not enabled
                If m_MigratingDatabase = True Then
                    rbStandVatAcc.Enabled = False
                    rbCashAcc.Enabled = False
                    rbNonVatRegistered.Enabled = False
                Else
                    rbStandVatAcc.Enabled = True
                    rbCashAcc.Enabled = True
                    rbNonVatRegistered.Enabled = True
                End If

                ' A migrated company keeps its original periods, so every period control is
                ' locked.
                If m_MigratingDatabase Then
                    rbAnnually.Enabled = False
                    rbLunarMonthly.Enabled = False
                    rbMonthly.Enabled = False
                    rbQuarterly.Enabled = False
                    btnAdjustPeriods.Enabled = False
                    cbMonth.Enabled = False
                    cbYear.Enabled = False
                Else
                    rbAnnually.Enabled = True
                    rbMonthly.Enabled = True
                    rbLunarMonthly.Enabled = True
                    rbQuarterly.Enabled = True
                    btnAdjustPeriods.Enabled = True
                    cbMonth.Enabled = True
                    cbYear.Enabled = True
                End If

            Case 3
                btnNextFinish.Text = "Finish"
                PasswordsAndDatabasePanel.Visible = True

                ' For a migration the stored nominal password fills both boxes, so the match check
                ' in CheckStepIsComplete passes. The whole panel is then locked.
                If m_MigratingDatabase Then
                    txtNomPassword.Text = m_Password
                    txtNomPasswordConfirm.Text = m_Password
                    PasswordsAndDatabasePanel.Enabled = False
                End If

                WizardHeader1.Step = 3
                WizardHeader1.Title = "Database Location and Passwords"
                WizardHeader1.Text = "You may select an alternate database location below. Although not required to use Bookkeeping passwords are recommended. Passwords are limited to 8 characters in length:"

                txtPathFilename.Focus()
                txtPathFilename.SelectAll()

                ' A default file name is built only the first time this step shows with no path. A
                ' path typed or browsed earlier is kept across Back and Next.
                If m_PathFilename = "" Then

                    GetDefaultDBPath()

                    ' The code is the first three letters or digits of the company name. The name
                    ' is padded with AAA, so the loop always finds three characters. For example
                    ' "A & B Ltd" gives ABL, and a name of "Io" gives IoA.
                    Dim sCompCode As New System.Text.StringBuilder
                    Dim sWorkingString As String = m_CompanyObj.Name & "AAA"
                    Dim i As Integer = 0
                    While sCompCode.Length() <> 3
                        If Char.IsLetterOrDigit(sWorkingString.Substring(i, 1)) Then
                            sCompCode.Append(sWorkingString.Substring(i, 1))
                        End If

                        i += 1
                    End While

                    ' Format with 00# pads the counter to three digits: 1 gives 001 and 12 gives
                    ' 012. The counter rises until the upper-cased full path is absent from the
                    ' file list read from CentralDBPath, so ABL001 becomes ABL002 when ABL001.ACC
                    ' is already listed.
                    Dim k As Integer = 1
                    Dim sCompCodeWithNumbers As String = sCompCode.ToString() & Format(k, "00#")
                    Dim fileList As ArrayList = GetFileList(CentralDBPath)

                    While fileList.Contains(System.IO.Path.Combine(m_DefaultDBFolder, sCompCodeWithNumbers & ".ACC").ToUpper())
                        k += 1
                        sCompCodeWithNumbers = sCompCode.ToString() & Format(k, "00#")
                    End While

                    ' Setting the code box also sets m_CompanyObj.Code through its TextChanged
                    ' handler, so the company code follows the suggested file name.
                    txtCompanyCode.Text = sCompCodeWithNumbers.ToUpper
                    Dim _sTempCompanyCode As String = txtCompanyCode.Text
                    'Code to make short name file safe
                    _sTempCompanyCode = _sTempCompanyCode.Replace("%", "-")
                    _sTempCompanyCode = _sTempCompanyCode.Replace("!", "-")
                    _sTempCompanyCode = _sTempCompanyCode.Replace("/", "-")
                    _sTempCompanyCode = _sTempCompanyCode.Replace("*", "-")
                    _sTempCompanyCode = _sTempCompanyCode.Replace("'", "-")
                    _sTempCompanyCode = _sTempCompanyCode.Replace("""", "-")
                    _sTempCompanyCode = _sTempCompanyCode.Replace("<", "-")
                    _sTempCompanyCode = _sTempCompanyCode.Replace(">", "-")
                    _sTempCompanyCode = _sTempCompanyCode.Replace("#", "-")
                    _sTempCompanyCode = _sTempCompanyCode.Replace("&", "and")
                    _sTempCompanyCode = _sTempCompanyCode.Replace("|", "-")
                    _sTempCompanyCode = _sTempCompanyCode.Replace(":", "-")

                    ' m_DefaultDBFolder already ends in a backslash, so the code and extension
                    ' follow it directly, for example ABL002.ACC inside that folder.
                    m_PathFilename = m_DefaultDBFolder & _sTempCompanyCode & ".ACC"

                End If

                ' Writing the box also refreshes m_PathFilename through its TextChanged handler.
                txtPathFilename.Text = m_PathFilename

                If m_MigratingDatabase Then
                    GroupBox4.Enabled = False
                Else
                    GroupBox4.Enabled = True
                End If
                oHeaderLabel.Text = vbCrLf & "Password entry." & vbNewLine & vbNewLine & _
                                     "Enter all your passwords at this point. None of the passwords are mandatory. They are, however, recommended. Passwords are limited to 8 characters in length" & vbNewLine & _
                                     "Enter the path and filename for your company. You may type this in manually or browse to a folder."

        End Select

    End Function

    ''' <summary>
    ''' Chooses the folder for the suggested database file and creates the company folder under My
    ''' Documents when it is missing. Whatever the earlier branches pick, the final comparison sets
    ''' m_DefaultDBFolder to that My Documents company folder with a trailing backslash. The one
    ''' exception is when the chosen folder equals the local application data folder; a fixed
    ''' subfolder of local application data is used then.
    ''' </summary>
    Private Function GetDefaultDBPath()
        Dim oConfigReaderWriter As New BRAROZO.SME.Functions.ConfigReaderWriter
        ' This is the last company path the user opened, as stored in the user configuration. An
        ' empty value means none has been recorded.
        Dim sLastSelection As String = oConfigReaderWriter.ReadXMLData("LastCompanySelected", "LastSelection", ConfigFileType.userXML)
        Dim bUseDesktop As Boolean

        If sLastSelection = "" Then
            Dim sPath As String

            If Not System.IO.Directory.Exists(System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\" & Application.CompanyName()) Then
                System.IO.Directory.CreateDirectory(System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\" & Application.CompanyName())
            End If

            sPath = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\" & Application.CompanyName()
            m_DefaultDBFolder = sPath

        Else
            Dim oFunctions As New BRAROZO.SME.Functions.Functions
            Dim sCompleteFilename As String = oConfigReaderWriter.GetPath(sLastSelection)
            Dim sFilename As String = oFunctions.StripSurroundingApostrophes(sCompleteFilename)
            Dim sPath As String = oFunctions.StripSurroundingApostrophes(sCompleteFilename)

            If System.IO.File.Exists(sFilename) Then
                m_DefaultDBFolder = sPath
                bUseDesktop = False
            Else
                bUseDesktop = True
            End If

            If bUseDesktop Then
                If System.IO.Directory.Exists(sPath) Then
                    m_DefaultDBFolder = sPath

                    If Not System.IO.Directory.Exists(System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\" & Application.CompanyName()) Then
                        System.IO.Directory.CreateDirectory(System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\" & Application.CompanyName())
                    End If

                    sPath = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\" & Application.CompanyName()
                    m_DefaultDBFolder = sPath
                End If
            End If
        End If

        If System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) <> m_DefaultDBFolder Then
            m_DefaultDBFolder = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\" & Application.CompanyName() & "\"
        Else
            m_DefaultDBFolder = System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\BRAROZO Software Ltd\"
        End If

    End Function


    ''' <summary>
    ''' Rebuilds m_PeriodList from the stored schedule type and period end, replacing any periods
    ''' adjusted through btnAdjustPeriods. GetPeriodList passes an empty connection string.
    ''' </summary>
    Private Function CalculatePeriods(ByVal sNewConnectionString As String)

        Dim oCalcPeriods As New Period.CalculatePeriodEndDates
        m_PeriodList = oCalcPeriods.Calculate(sNewConnectionString, m_PeriodEndType, m_PeriodEnd, False, False)

    End Function

    ''' <summary>
    ''' Returns the text after the last backslash. For C:\Data\ABC001.ACC the last backslash is at
    ''' position 8 of 18, so the 10 characters from position 9 give ABC001.ACC. With no backslash
    ''' InStrRev returns 0 and the whole string comes back; a trailing backslash gives an empty
    ''' name.
    ''' </summary>
    Public Function GetFilename(ByVal sFullFilename As String)
        Dim sChDelimiter As String = "\"
        Return Mid$(sFullFilename, InStrRev(sFullFilename, sChDelimiter, , CompareMethod.Text) + 1, Len(sFullFilename) - InStrRev(sFullFilename, sChDelimiter, , CompareMethod.Text))
    End Function

    ''' <summary>
    ''' Returns everything up to and including the last backslash, C:\Data\ for the same example. It
    ''' returns an empty string when there is no backslash, which PathFilenameValid reports as a
    ''' missing path.
    ''' </summary>
    Public Function GetPath(ByVal sFullFilename As String) As String
        Return Mid$(sFullFilename, 1, InStrRev(sFullFilename, "\", , CompareMethod.Text))
    End Function

    ''' <summary>
    ''' Ensure appropriate action before new step appears
    ''' </summary>
    ''' <remarks></remarks>
    Private Function ConfirmStepCompleted()

        Dim sMsg As String = "You have not completed all the steps to move on to the next stage of Company Creation"
        Select Case m_StepCounter

            Case 0 'starting

            Case 1 'CompanyDetails

            Case 2 'BookkeepingInformation

            Case 3 'PasswordsAndDB

            Case 4

            Case 6

            Case 7

        End Select
    End Function
    ''' <summary>
    ''' Loads an existing company for migration. Spaces are removed from its VAT number, which must
    ''' therefore not be Nothing, and the migrating flag locks the step 2 controls. The VAT enum is
    ''' spread over the three flags so step 2 ticks the matching button. Browsing is disabled so the
    ''' given file stays, and PopulateStep redraws the current step with these values.
    ''' </summary>
    Public Function GrabMigrationFile(ByVal Company As cCompany, ByVal pChartType As SME.ChartType, ByVal pNomFormat As SME.NominalFormat, ByVal pVatRegType As BRAROZO.SME.VatRegistration, ByVal pFileSelected As String, ByVal NomPassword As String)
        Company.VATNumber = Company.VATNumber.Replace(" ", "")
        m_CompanyObj = Company
        m_MigratingDatabase = True
        m_NominalFormat = pNomFormat
        m_Password = NomPassword
        m_SelectedChartType = pChartType
        m_PathFilename = pFileSelected

        Select Case pVatRegType
            Case BRAROZO.SME.VatRegistration.CashAcc
                m_CashVatAccounting = True
                m_NonVatRegistered = False
                m_standardVatAccounting = False
            Case BRAROZO.SME.VatRegistration.NonVatRegistered
                m_CashVatAccounting = False
                m_NonVatRegistered = True
                m_standardVatAccounting = False
            Case BRAROZO.SME.VatRegistration.StandVatAcc
                m_CashVatAccounting = False
                m_NonVatRegistered = False
                m_standardVatAccounting = True
        End Select

        btnBrowse.Enabled = False

        PopulateStep()

    End Function

    ''' <summary>
    ''' Each contact handler forwards the changed field and the value now held by m_CompanyObj
    ''' through m_Events.
    ''' </summary>
    Private Sub txtEmail_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CompanyDetailsEditor1.EmailChanged
        m_Events.FireContactDetailsAltered(ContactDetail.Email, m_CompanyObj.Email)

    End Sub

    Private Sub txtFax_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CompanyDetailsEditor1.FaxChanged
        m_Events.FireContactDetailsAltered(ContactDetail.Fax, m_CompanyObj.Fax)
    End Sub

    Private Sub txtPrimaryContact_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CompanyDetailsEditor1.ContactChanged
        m_Events.FireContactDetailsAltered(ContactDetail.ADDRESS_CONTACT, m_CompanyObj.PrimaryContact)
    End Sub

    Private Sub txtTelephone_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CompanyDetailsEditor1.TelephoneChanged
        m_Events.FireContactDetailsAltered(ContactDetail.Tel, m_CompanyObj.Telephone)
    End Sub

    ''' <summary>
    ''' Keeps the company code in step with the box, including when code writes the box in
    ''' PopulateStep and PopulateCompany.
    ''' </summary>
    Private Sub txtCompanyCode_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCompanyCode.TextChanged
        m_CompanyObj.Code = txtCompanyCode.Text
    End Sub


#Region " bookkeeping info page "

    ''' <summary>
    ''' The VAT handlers act only when a button becomes ticked and only outside a migration. Ticking
    ''' buttons in code during a migration therefore leaves the migrated scheme flags alone.
    ''' </summary>
    Private Sub rbCashAcc_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbCashAcc.CheckedChanged
        If rbCashAcc.Checked = True Then
            If m_MigratingDatabase = False Then
                m_CashVatAccounting = True
                m_NonVatRegistered = False
                m_standardVatAccounting = False
            End If
        End If
    End Sub

    Private Sub rbStandVatAcc_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbStandVatAcc.CheckedChanged
        If rbStandVatAcc.Checked = True Then
            If m_MigratingDatabase = False Then
                m_CashVatAccounting = False
                m_NonVatRegistered = False
                m_standardVatAccounting = True
            End If
        End If
    End Sub


    Private Sub rbNonVatRegistered_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbNonVatRegistered.CheckedChanged
        If rbNonVatRegistered.Checked = True Then
            If m_MigratingDatabase = False Then
                m_CashVatAccounting = False
                m_NonVatRegistered = True
                m_standardVatAccounting = False
            End If
        End If
    End Sub


    ''' <summary>
    ''' Both company type handlers fire when the choice flips, and both set the same value: 1 for
    ''' Limited and 2 for Partner/Sole Trader. The order in which they run does not change the
    ''' result.
    ''' </summary>
    Private Sub rbLimited_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbLimited.CheckedChanged
        If rbLimited.Checked = True Then
            m_NominalFormat = 1
        Else
            m_NominalFormat = 2
        End If
    End Sub
    Private Sub rbPartnerSoleTrader_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbPartnerSoleTrader.CheckedChanged
        If rbPartnerSoleTrader.Checked = True Then
            m_NominalFormat = 2
        Else
            m_NominalFormat = 1
        End If
    End Sub

    ''' <summary>
    ''' During a migration the chart type from GrabMigrationFile is kept, even though step 2 sets
    ''' the list selection.
    ''' </summary>
    Private Sub ChartTypeChanged(ByVal pSelectedChartType As SME.ChartType) Handles ChartsList2.SelectionChanged
        If m_MigratingDatabase = False Then
            m_SelectedChartType = pSelectedChartType
        End If
    End Sub

    Private Sub rbAnnually_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbAnnually.CheckedChanged
        If rbAnnually.Checked Then
            Call ScheduleChanged(PeriodEndType.Annually)
        End If
    End Sub
    Private Sub rbLunarMonthly_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbLunarMonthly.CheckedChanged
        If rbLunarMonthly.Checked Then
            Call ScheduleChanged(PeriodEndType.FourWeekly)
        End If
    End Sub
    ''' <summary>
    ''' Stores the schedule and the period end it implies, switches the date entry, then
    ''' recalculates the periods. Annual and four-weekly read the full date from the picker. Monthly
    ''' and quarterly take the month and year boxes and use the last day of that month, falling back
    ''' to the current year when the year box is empty. For example, quarterly with March and 2025
    ''' sets m_PeriodEnd to 31 March 2025.
    ''' </summary>
    Private Sub ScheduleChanged(ByVal ScheduleType As PeriodEndType)

        Select Case ScheduleType
            Case PeriodEndType.Annually
                m_PeriodEndType = PeriodEndType.Annually
                m_PeriodEnd = Convert.ToDateTime(dtpPeriodEnd.DateTime)

                If rbLunarMonthly.Checked = True Or rbAnnually.Checked = True Then
                    ShowFullDate(True)
                Else
                    ShowFullDate(False)
                End If
            Case PeriodEndType.FourWeekly
                m_PeriodEndType = PeriodEndType.FourWeekly
                m_PeriodEnd = Convert.ToDateTime(dtpPeriodEnd.DateTime)
                If rbLunarMonthly.Checked = True Or rbAnnually.Checked = True Then
                    ShowFullDate(True)
                Else
                    ShowFullDate(False)
                End If
            Case PeriodEndType.Monthly
                m_PeriodEndType = PeriodEndType.Monthly
                If rbQuarterly.Checked = True Or rbMonthly.Checked = True Then
                    ShowFullDate(False)
                Else
                    ShowFullDate(True)
                End If
                Dim yr As Integer
                If Not cbYear.Text = "" Then
                    ' Implicit conversion of the year text; cbYear_KeyPress limits typing to
                    ' integer characters.
                    yr = cbYear.Text
                Else
                    yr = Date.Now.Year
                End If

                ' The returned date is not used here, because GetMonthEnd has already written it
                ' to m_PeriodEnd.
                GetMonthEnd(GetMonthInteger(cbMonth.Text), yr)

            Case PeriodEndType.Quarterly

                m_PeriodEndType = PeriodEndType.Quarterly
                If rbQuarterly.Checked = True Or rbMonthly.Checked = True Then
                    ShowFullDate(False)
                Else
                    ShowFullDate(True)
                End If
                Dim yr As Integer
                If Not cbYear.Text = "" Then
                    yr = cbYear.Text
                Else
                    yr = Date.Now.Year
                End If
                GetMonthEnd(GetMonthInteger(cbMonth.Text), yr)

        End Select
        ' Runs after every schedule change, so m_PeriodList follows the chosen schedule and end
        ' date.
        GetPeriodList()
    End Sub

    Private Sub rbMonthly_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbMonthly.CheckedChanged
        If rbMonthly.Checked Then
            Call ScheduleChanged(PeriodEndType.Monthly)
        End If
    End Sub

    Private Sub rbQuarterly_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbQuarterly.CheckedChanged
        If rbQuarterly.Checked Then
            Call ScheduleChanged(PeriodEndType.Quarterly)
        End If
    End Sub

    Private Sub dtpPeriodEnd_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        m_CompanyObj.PeriodCount = 1
    End Sub

#End Region

#Region " passwords and database page "

    ''' <summary>
    ''' Lets the user pick the database file, with a prompt before overwriting. The dialog starts
    ''' from the current path and file name, and only a non-empty chosen name replaces
    ''' m_PathFilename and the text box.
    ''' </summary>
    Private Sub btnBrowse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        Dim oSaveFile As New SaveFileDialog
        Dim oConfigReaderWriter As New BRAROZO.SME.Functions.ConfigReaderWriter

        oSaveFile.DefaultExt = ".ACC"
        oSaveFile.InitialDirectory = m_PathFilename
        oSaveFile.Title = "Database Name"
        oSaveFile.OverwritePrompt = True
        oSaveFile.CheckPathExists = True

        Dim sFileName As String = oConfigReaderWriter.GetFilename(m_PathFilename)
        If Not sFileName = "" Then
            oSaveFile.FileName = sFileName
        End If

        oSaveFile.Filter = "BRAROZO Bookkeeping files (*.ACC)|*.ACC|All files (*.*)|*.*"

        If oSaveFile.ShowDialog <> Windows.Forms.DialogResult.Cancel Then
            If Not oSaveFile.FileName = "" Then
                m_PathFilename = oSaveFile.FileName
                txtPathFilename.Text = m_PathFilename
            End If
        End If

    End Sub

#End Region

    ''' <summary>
    ''' Keeps m_PathFilename in step with every text change and hides the path warning once text is
    ''' present. Only CheckStepIsComplete shows the warning again.
    ''' </summary>
    Private Sub txtPathFilename_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPathFilename.TextChanged
        If Not txtPathFilename.Text.Trim = "" Then
            DatabaseWarning.Visible = False
        End If
        m_PathFilename = txtPathFilename.Text
    End Sub

    ''' <summary>
    ''' Closes the host form only after the user confirms with Yes.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Dim result As MsgBoxResult
        result = MsgBox("Are you sure you want to cancel the creation of this company?", MsgBoxStyle.YesNo + MsgBoxStyle.Information, "Cancel?")
        If result = MsgBoxResult.Yes Then
            Me.ParentForm.Close()
        End If
    End Sub

    ''' <summary>
    ''' Step 1 is the floor. Going back keeps the values stored in the m_ fields, and PopulateStep
    ''' shows them again.
    ''' </summary>
    Private Sub btnBack_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBack.Click
        If m_StepCounter > 1 Then
            m_StepCounter -= 1
            PopulateStep()
        End If
    End Sub


    ''' <summary>
    ''' With Nothing, a bare cCompany is stored that has no connection string or new-company flags,
    ''' and Load then keeps it instead of building its own. With an existing company, the wizard
    ''' switches to migration mode and labels the date as the next period end. It then fills the
    ''' code, the editor and the company type from the given values.
    ''' </summary>
    Public Sub PopulateCompany(ByVal existingCompany As cCompany, ByVal NomFormat As SME.NominalFormat)

        If existingCompany Is Nothing Then
            m_CompanyObj = New cCompany
        Else
            m_CompanyObj = existingCompany
            m_NominalFormat = NomFormat
            m_MigratingDatabase = True
            With Me
                .lbPeriodEnd.Text = "Next period end date"
                .txtCompanyCode.Text = m_CompanyObj.Code
                .CompanyDetailsEditor1.Company = m_CompanyObj

                If m_NominalFormat = 1 Then
                    rbLimited.Checked = True
                Else
                    rbPartnerSoleTrader.Checked = True
                End If
            End With
        End If
    End Sub

    ''' <summary>
    ''' Returns True only after the database is built, the settings are saved and the host form is
    ''' closed. Every other exit returns False, including a No answer, a refused folder and an
    ''' existing file. Some of those exits leave the application disabled; btnNextFinish_Click
    ''' enables it again after this returns.
    ''' </summary>
    Private Function SubmitCompany() As Boolean
        Dim oVatRegType As BRAROZO.SME.VatRegistration
        Dim bIsNewFile As Boolean
        Dim sSummary As String = ""
        Dim sChartType As String = ""

        ' Step 3 is checked again here, so values changed since the last check are caught before
        ' the summary.
        If Not CheckStepIsComplete() Then
            Exit Function
        End If

        Dim sVATType As String = ""
        Dim sPeriodStartDate As String

        'First create the summary to display

        If rbStandVatAcc.Checked Then
            sVATType = rbStandVatAcc.Text
        ElseIf rbCashAcc.Checked Then
            sVATType = rbCashAcc.Text
        Else
            sVATType = rbNonVatRegistered.Text
        End If

        sChartType = BRAROZO.SME.Functions.Functions.GetChartTypeDescription(ChartsList2.lbChartTypes.SelectedIndex)
        sSummary = "The following is a summary of the company to be created:" & vbNewLine & vbNewLine

        sSummary = sSummary & "Company Name:" & vbTab & vbTab & CompanyDetailsEditor1.Company.Name & vbNewLine
        ' IIf evaluates both branches, so both button captions are converted, but only the ticked
        ' one is shown.
        sSummary = sSummary & "Company Type:" & vbTab & vbTab & IIf(rbPartnerSoleTrader.Checked = True, StrConv(rbPartnerSoleTrader.Text, VbStrConv.ProperCase), _
                    StrConv(rbLimited.Text, VbStrConv.ProperCase)) & vbNewLine

        If Not m_MigratedFile Then
            ' Annual and four-weekly schedules show the picker's long date; monthly and quarterly
            ' show the chosen month and year, such as March 2025.
            sSummary = sSummary & "First Period End Date:" & vbTab & IIf(rbLunarMonthly.Checked = True Or rbAnnually.Checked = True, CType(dtpPeriodEnd.Value, Date).ToLongDateString, cbMonth.SelectedItem + " " + cbYear.SelectedItem) & vbNewLine
        End If

        sSummary = sSummary & "Chart:" & vbTab & vbTab & vbTab & sChartType & vbNewLine

        sSummary = sSummary & "VAT Scheme" & vbTab & vbTab & sVATType & vbNewLine & vbNewLine

        sSummary = sSummary & "The Details above cannot be amended after the company has been created." & vbNewLine
        sSummary = sSummary & "If you need to change the details, click No." & vbNewLine
        sSummary = sSummary & "Do you wish to continue?"

        If MsgBox(sSummary, MsgBoxStyle.YesNo, "Company Creation") = MsgBoxResult.Yes Then

            'Disable the application so the user cannot start other processes
            m_Events.FireDisableApplication(True)

            Dim oFunc As New BRAROZO.SME.Functions.Functions


            Dim sPathname As String = GetPath(m_PathFilename)
            Dim sFilename As String = GetFilename(m_PathFilename)
            sFilename = UCase$(sFilename)
            ' Appending to the text box also updates m_PathFilename through its handler, so abc
            ' becomes abc.ACC before the folder and existence checks below. The test uses the
            ' upper-cased name, so abc.acc already counts as having the extension.
            If Not sFilename.EndsWith(".ACC") Then
                txtPathFilename.Text = txtPathFilename.Text & ".ACC"
            End If

            ' The folder is rebuilt from every part except the last, so C:\Data\ABC001.ACC gives
            ' C:\Data\.
            Dim aPathParts As String() = m_PathFilename.Split("\")
            Dim sFolder As String = ""
            Dim ind As Integer = 0
            For ind = 0 To aPathParts.Length - 2
                sFolder = sFolder & aPathParts(ind) & "\"
            Next

            If sFolder = "" OrElse Not System.IO.Directory.Exists(sFolder) Then
                If MsgBox("The folder you specified does not exist. Would you like to create this folder?", MsgBoxStyle.YesNo + MsgBoxStyle.Critical, "Folder Not Found") = MsgBoxResult.Yes Then
                    System.IO.Directory.CreateDirectory(sFolder)
                Else
                    MsgBox("The folder you selected does not exist. Please select another.", MsgBoxStyle.Critical, "Folder Not Found")
                    txtPathFilename.Focus()
                    txtPathFilename.SelectionStart = 0
                    txtPathFilename.SelectionLength = Len(txtPathFilename.Text)
                    Exit Function
                End If
            End If

            ' An existing file is accepted only during a migration; the code below then sets
            ' bIsNewFile to False for it.
            If System.IO.File.Exists(m_PathFilename) And Not m_MigratingDatabase Then 'this should never be true on migrating anyway..
                MsgBox("This file already exists. Please choose another file", MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "Cannot Overwrite Existing Database")
                txtPathFilename.Focus()
                txtPathFilename.SelectionStart = 0
                txtPathFilename.SelectionLength = Len(txtPathFilename.Text)
            Else
                'Set new connection string

                Dim sNewConnectionString As String = BRAROZO.Core.DataAccess.GLOBALS.DBProvider & m_PathFilename

                ' Script locations beside the executable, passed to NewCompany along with the file
                ' and chart choices.
                m_sMakeTable = Application.StartupPath & "\Scripts_table"
                m_sMakeQuery = Application.StartupPath & "\Scripts_query"

                If System.IO.File.Exists(m_PathFilename) Then
                    bIsNewFile = False
                Else
                    bIsNewFile = True
                End If

                Dim oCharts As New BRAROZO.SME.UI.Win.ChartsList
                Dim oRW As New BRAROZO.SME.Functions.ConfigReaderWriter
                Me.Cursor = Cursors.WaitCursor

                ' A new company takes the object NewCompany returns and the calculated period
                ' list. A migration keeps its own object and passes no periods.
                If Not m_MigratingDatabase Then
                    m_CompanyObj = BRAROZO.SME.Financials.BusinessLogic.appEngine.NewCompany(m_CompanyObj, m_PathFilename, m_sMakeTable, m_sMakeQuery, bIsNewFile, m_SelectedChartType, m_NominalFormat, m_PeriodList)
                Else
                    BRAROZO.SME.Financials.BusinessLogic.appEngine.NewCompany(m_CompanyObj, m_PathFilename, m_sMakeTable, m_sMakeQuery, bIsNewFile, m_SelectedChartType, m_NominalFormat, Nothing)

                End If

                BRAROZO.SME.Financials.BusinessLogic.appEngine.ImportCharts(sNewConnectionString)

                ' A fresh engine is opened on the new database, so registration, settings and
                ' attachment all act on the created file and not on the connection the wizard
                ' started with.
                m_AppEngine = New BRAROZO.SME.Financials.BusinessLogic.appEngine(sNewConnectionString, True)

                m_AppEngine.RegisterCurrentCompany(bIsNewFile, m_CompanyObj, m_SelectedChartType)
                If m_MigratingDatabase = True Then
                    m_AppEngine.OpeningBalancesMode = False
                End If


                ' Values for the new company: no draft VAT, data number 0, the current time and
                ' the current user.
                m_draftVAT = False
                m_DataNo = 0
                m_Time = Date.Now
                m_UserID = System.Environment.UserName

                ' UserDomainName can throw where no domain information is available; the user name
                ' is then prefixed with W9x instead.
                Try
                    m_NetworkID = System.Environment.UserDomainName & "\" & System.Environment.UserName
                Catch ex As Exception
                    m_NetworkID = "W9x\" & System.Environment.UserName
                End Try

                m_Password = txtNomPassword.Text
                m_DBPassword = txtDBPassword.Text

                ' The flags are mutually exclusive, so at most one of these matches. If none is
                ' set, the enum keeps its default value.
                If m_standardVatAccounting Then
                    oVatRegType = BRAROZO.SME.VatRegistration.StandVatAcc
                End If

                If m_CashVatAccounting Then
                    oVatRegType = BRAROZO.SME.VatRegistration.CashAcc
                End If

                If m_NonVatRegistered Then
                    oVatRegType = BRAROZO.SME.VatRegistration.NonVatRegistered
                End If

                m_AppEngine.SetAppEngineSettings(m_CompanyObj, oVatRegType, m_draftVAT, m_Password, m_DBPassword, m_NominalFormat, m_DataNo, m_Time, m_UserID, m_NetworkID, m_SelectedChartType, False)
                m_AppEngine.SaveSettings(sNewConnectionString)

                m_AppEngine.AttachCompany(sNewConnectionString, m_CompanyObj)

                ' The new company's contact ID is passed to listeners once the company is
                ' attached.
                m_Events.FireSendContactID(m_CompanyObj.ContactID)

                Dim oReaderWriter As New BRAROZO.SME.Functions.ConfigReaderWriter
                ' GetDefaultDBPath reads this same entry the next time the wizard suggests a file.
                oReaderWriter.WriteXMLData("LastCompanySelected", "LastSelection", ConfigFileType.userXML, m_PathFilename)

                If Not m_MigratingDatabase Then
                    ' Enabled again before the company loads: loading closes the open overviews, and a
                    ' form whose MDI parent is disabled ignores Close under Mono.
                    m_Events.FireDisableApplication(False)
                    m_Events.FireCompanySelection(sNewConnectionString)
                    m_Events.FireNewCompanyCreated()
                End If

                ' After the data is migrated, the engine is opened again on the same database, so
                ' the final save runs with opening balances mode off on a fresh engine.
                If m_MigratingDatabase Then
                    Dim sMakeMigrate As String = Application.StartupPath & "\Scripts_migrate"

                    m_AppEngine.MigrateCompany(sNewConnectionString, "", "", sMakeMigrate, "", m_CompanyObj.TransactionCurrency, m_CompanyObj.ReportingCurrency)

                    m_AppEngine = Nothing

                    m_AppEngine = New BRAROZO.SME.Financials.BusinessLogic.appEngine(sNewConnectionString, True)
                    m_AppEngine.OpeningBalancesMode = False
                    m_AppEngine.SaveSettings(sNewConnectionString)

                End If

                ' The host form closes before True is returned. The caller still runs its clean-up
                ' and, for migrated files, the follow-up dialogs. The application is enabled again
                ' first: a form whose MDI parent is disabled ignores Close under Mono.
                m_Events.FireDisableApplication(False)
                If Not Me.ParentForm Is Nothing Then Me.ParentForm.Close()
                Return True
            End If
        End If
    End Function

    ''' <summary>
    ''' Select Case True takes the first condition that holds. Steps below the final one validate
    ''' and advance. The final step checks the path, the file location and any existing mapping
    ''' before SubmitCompany runs.
    ''' </summary>
    Private Sub btnNextFinish_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNextFinish.Click
        Dim bIsNewFile As Boolean

        Select Case True
            Case m_StepCounter = 0
                'Starting the wizard

            Case m_StepCounter < m_FinalStep
                ' An empty first invoice address line clears the company's addresses before
                ' validation.
                If CompanyDetailsEditor1.txtInvoiceAddress1.Text.Length < 1 Then
                    'If empty we want a no company
                    m_CompanyObj.Addresses.Clear()
                End If

                If CheckStepIsComplete() Then
                    m_StepCounter += 1
                    PopulateStep()
                End If
            Case m_StepCounter = m_FinalStep

                '1 for windows manager so that form count gets incremented
                If Not m_oForms Is Nothing Then
                    m_oForms.AddToRemainOpenArray(Me.ParentForm)
                End If

                If PathFilenameValid() = False Then
                    'we don't want to close the wizard
                    Exit Sub
                End If

                ' When the virtualisation test flags the folder, an access message is shown and
                ' the wizard stays open.
                If BRAROZO.SME.Licensing.VirtualisationTests.TestVirtualisation(BRAROZO.SME.Functions.Functions.GetPath(m_PathFilename)) Then
                    BRAROZO.SME.Functions.Functions.VistaFileCreateAccessDeniedMessage(m_PathFilename)
                    Exit Sub
                End If

                'checks if the file is already mapped to another company
                Dim fileList As ArrayList = GetFileList(CentralDBPath)
                ' List entries are compared with the upper-cased full path, the same way step 3
                ' looks for a free default name.
                If fileList.Contains(m_PathFilename.ToUpper()) Then
                    MsgBox("The specified file is mapped with some other company, please change the name of the file.", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "File Mapped With Other Company")
                    Exit Sub
                End If

                Dim bSubmitCompany As Boolean
                bSubmitCompany = SubmitCompany()

                If Not m_oForms Is Nothing Then
                    m_oForms.RemoveFromRemainOpenArray(Me.ParentForm)
                End If

                'reenable application so that the form can be selected
                m_Events.FireDisableApplication(False)
                ' For a migrated file the new engine's connection string is needed before
                ' LoadAndSaveDefaults, which builds its defaults object from m_ConnectionString.
                If m_MigratedFile = True And bSubmitCompany = True Then
                    m_ConnectionString = m_AppEngine.ConnectionBroker
                    LoadAndSaveDefaults()
                    'Ask for new Period details
                    Dim oUpgradeCompanyPeriodDetails As New UpgradedCompanyPeriodDetails
                    oUpgradeCompanyPeriodDetails.AppEngine = m_AppEngine
                    oUpgradeCompanyPeriodDetails.ShowDialog(Me.ParentForm)

                    'and Nom Codes form

                    Dim oNewCompanyNominalCodes As New UpgradedCompany_NewNominalCodes
                    oNewCompanyNominalCodes.AppEngine = m_AppEngine
                    oNewCompanyNominalCodes.ShowDialog()

                    RaiseEvent MigrationFinished(m_AppEngine.ConnectionBroker, New System.EventArgs)
                End If
        End Select

    End Sub

    ''' <summary>
    ''' Shows a warning and returns False when the path has no folder part, has no file name, or has
    ''' a name containing / \ : * ? a double quote &lt; or &gt;. For C:\Data\AB?.ACC the name
    ''' AB?.ACC matches the Like pattern and is rejected. A bare name with no backslash fails as a
    ''' missing path.
    ''' </summary>
    Private Function PathFilenameValid() As Boolean
        Dim bValid As Boolean = True
        'check to see if path is filled in
        Dim sPath As String = GetPath(m_PathFilename)
        Dim sFilename As String

        If sPath = "" Then
            MessageBox.Show("Path Required.", "BRAROZO Bookkeeping", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            PathFilenameValid = False
            Exit Function
        End If

        'check to see if filename is filled in
        sFilename = GetFilename(m_PathFilename)

        If sFilename = "" Then
            MessageBox.Show("Filename Required.", "BRAROZO Bookkeeping", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            PathFilenameValid = False
            Exit Function
        End If

        ' we want a standard filename

        bValid = Not (sFilename Like "*[/\:*?""<>]*")

        If Not bValid Then
            MessageBox.Show("Please enter a valid filename", "BRAROZO Bookkeeping", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If

        PathFilenameValid = bValid
    End Function

    ''' <summary>
    ''' PerformClick runs only when the step is already complete, so a failing step shows its
    ''' message once, from this check. The click then repeats the check in btnNextFinish_Click
    ''' before advancing.
    ''' </summary>
    Private Sub ProceedOnChartsList() Handles ChartsList2.EnterPressed
        'The user pressed Enter on the charts list, so we give focus to the Finish button
        btnNextFinish.Focus()

        'Now we proceed to finish as the user pressed enter on charts list
        If CheckStepIsComplete() Then
            btnNextFinish.PerformClick()
        End If
    End Sub

    ''' <summary>
    ''' Validates the current step and returns False unless it passes. Step 1 defers to the details
    ''' editor, and step 2 needs a company type, a schedule and a period end date. Step 3 adds up
    ''' error bits: 1 for a missing or nameless path, 2 for a nominal password mismatch and 4 for a
    ''' database password mismatch.
    ''' </summary>
    Private Function CheckStepIsComplete() As Boolean
        Dim bComplete As Boolean
        Dim iErrorCode As Integer
        Dim Functions As New BRAROZO.SME.Functions.Functions
        Select Case True
            Case m_StepCounter = 0
                'Starting the wizard
                'set flag to allow proceed

                bComplete = True

            Case (m_StepCounter = 1)
                CheckStepIsComplete = CompanyDetailsEditor1.ValidateData()
                Exit Function
            Case (m_StepCounter = 2)
                ' Any of the four schedules counts, together with non-empty picker text.
                If (rbLimited.Checked = True Or rbPartnerSoleTrader.Checked = True) And _
                (rbQuarterly.Checked = True Or rbLunarMonthly.Checked = True Or rbAnnually.Checked = True Or rbMonthly.Checked = True) And _
                (Not dtpPeriodEnd.Text = "") Then

                    bComplete = True
                Else
                    MsgBox("You must fill in the details to continue.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Details Are Incomplete")
                    If rbLimited.Checked = False And rbPartnerSoleTrader.Checked = False Then
                        rbLimited.Focus()
                        Exit Function
                    End If

                    If rbQuarterly.Checked = False And rbLunarMonthly.Checked = False And rbAnnually.Checked = False Then
                        rbQuarterly.Focus()
                        Exit Function
                    End If

                    If dtpPeriodEnd.Text = "" Then
                        dtpPeriodEnd.Focus()
                        Exit Function
                    End If
                End If
            Case (m_StepCounter = 3)
                'Now we have to compare the password and check that
                'The database does not already exist!

                Dim sFilename As String = GetFilename(txtPathFilename.Text)

                ' A name that is only an extension, such as .ACC, has nothing before its last dot
                ' and counts as a path error. A name with no dot passes here and gets .ACC added
                ' in SubmitCompany.
                If txtPathFilename.Text = "" OrElse sFilename = "" Then
                    iErrorCode += 1
                ElseIf InStrRev(sFilename, ".", , CompareMethod.Binary) > 0 AndAlso Strings.Left(sFilename, InStrRev(sFilename, ".", , CompareMethod.Binary) - 1) = "" Then
                    iErrorCode += 1
                End If

                Dim FunctionsClass As New BRAROZO.SME.Functions.Functions
                Dim PasswordResult As BRAROZO.SME.Functions.Functions.PwdContstant
                PasswordResult = FunctionsClass.PasswordsMatch(txtNomPassword.Text, txtNomPasswordConfirm.Text)
                ' An empty confirmation box is an error only when a password was typed, so two
                ' empty boxes pass and mean no password.
                If (PasswordResult = BRAROZO.SME.Functions.Functions.PwdContstant.CONFIRM_EMPTY And txtNomPassword.Text <> "") Or (PasswordResult = BRAROZO.SME.Functions.Functions.PwdContstant.DONT_MATCH) Then
                    iErrorCode += 2
                End If

                PasswordResult = FunctionsClass.PasswordsMatch(txtDBPassword.Text, txtDBPasswordConfirm.Text)
                If (PasswordResult = BRAROZO.SME.Functions.Functions.PwdContstant.CONFIRM_EMPTY And txtDBPassword.Text <> "") Or (PasswordResult = BRAROZO.SME.Functions.Functions.PwdContstant.DONT_MATCH) Then
                    iErrorCode += 4
                End If

                Select Case iErrorCode
                    Case 1
                        DatabaseWarning.Visible = True
                        NominalPasswordWarning.Visible = False
                        DatabasePasswordWarning.Visible = False

                        MsgBox("Please enter a valid database path.", MsgBoxStyle.Exclamation, "Company Details")
                        txtPathFilename.SelectAll()
                        txtPathFilename.Focus()

                    Case 2
                        DatabaseWarning.Visible = False
                        NominalPasswordWarning.Visible = True
                        DatabasePasswordWarning.Visible = False

                        MsgBox("Nominal passwords do not match.", MsgBoxStyle.Exclamation, "Company Details")
                        txtNomPasswordConfirm.SelectAll()
                        txtNomPasswordConfirm.Focus()
                    Case 4
                        DatabaseWarning.Visible = False
                        NominalPasswordWarning.Visible = False
                        DatabasePasswordWarning.Visible = True

                        MsgBox("Database passwords do not match.", MsgBoxStyle.Exclamation, "Company Details")
                        txtDBPasswordConfirm.SelectAll()
                        txtDBPasswordConfirm.Focus()

                    ' Combined errors light every matching warning; 5 = 1 + 4 shows the path and
                    ' database password warnings. Focus goes to the path unless the path is fine
                    ' and both passwords failed, which is code 6.
                    Case 3, 5, 6, 7
                        Me.DatabaseWarning.Visible = ((iErrorCode = 3) Or (iErrorCode = 5) Or (iErrorCode = 7))
                        Me.NominalPasswordWarning.Visible = ((iErrorCode = 3) Or (iErrorCode = 6) Or (iErrorCode = 7))
                        Me.DatabasePasswordWarning.Visible = ((iErrorCode = 5) Or (iErrorCode = 6) Or (iErrorCode = 7))

                        MsgBox("Please check the highlighted fields.", MsgBoxStyle.Exclamation, "Company Details")
                        If iErrorCode = 6 Then
                            txtNomPasswordConfirm.SelectAll()
                            txtNomPasswordConfirm.Focus()
                        Else
                            txtPathFilename.SelectAll()
                            txtPathFilename.Focus()
                        End If

                End Select


                CheckStepIsComplete = iErrorCode = 0
                Exit Function

        End Select

        If bComplete = True Then
            CheckStepIsComplete = True
        End If

    End Function

#Region "ReadFinancialsSettings"
    ''' <summary>
    ''' Reads one value from the FinancialsSettings section of the application configuration.
    ''' </summary>
    Private Function ReadFinancialsSettings(ByVal sTagName As String) As String
        Dim oConfigReaderWriter As New BRAROZO.SME.Functions.ConfigReaderWriter
        Dim sLine As String

        sLine = oConfigReaderWriter.ReadXMLData("FinancialsSettings", sTagName, ConfigFileType.appConfig)
        ReadFinancialsSettings = sLine
    End Function
#End Region

    ''' <summary>
    ''' Places the caret at the end of the path, so typing extends it instead of replacing it.
    ''' </summary>
    Private Sub txtPathFilename_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPathFilename.Enter
        txtPathFilename.SelectionStart = Len(txtPathFilename.Text)
    End Sub

    ''' <summary>
    ''' Both helpers set the window manager's DoNotCloseCurrentForm flag, one on and one off, and do
    ''' nothing when there is no manager.
    ''' </summary>
    Private Function StopProcesses()
        If Not m_oForms Is Nothing Then
            m_oForms.DoNotCloseCurrentForm = True
        End If

    End Function

    Private Function EnableProcesses()
        If Not m_oForms Is Nothing Then
            m_oForms.DoNotCloseCurrentForm = False
        End If
    End Function

    Private Sub txtPathFilename_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPathFilename.Leave

        ' Clears the status bar message and runs the same path checks as Finish, so a bad entry
        ' shows its warning as soon as the box is left.
        m_Events.FireUpdateStatusBar("", Financials.Win.Events.StatusBarPanels.Message)

        If Not PathFilenameValid() Then

        Else
        End If

    End Sub

    Private Sub dtpPeriodEndNotUsed_Leave(ByVal sender As Object, ByVal e As System.EventArgs)
        m_PeriodEnd = dtpPeriodEnd.Value
    End Sub

    ''' <summary>
    ''' Leave and LostFocus both store the picker value and recalculate when its text parses as a
    ''' date, so the list may be rebuilt twice when the picker loses focus.
    ''' </summary>
    Private Sub dtpPeriodEnd_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpPeriodEnd.Leave
        m_PeriodEnd = dtpPeriodEnd.Value
        If IsDate(dtpPeriodEnd.Text) Then
            GetPeriodList()
        End If
    End Sub

    Private Function IncorrectPasswordMsg()
        MsgBox("Incorrect Password. Please enter again.", MsgBoxStyle.Exclamation, "Passwords Do Not Match")
    End Function

    ''' <summary>
    ''' The dialog receives the current list and is shown only when one exists. Whatever its Periods
    ''' property holds afterwards becomes the list passed to NewCompany, until the next
    ''' recalculation replaces it.
    ''' </summary>
    Private Sub btnAdjustPeriods_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAdjustPeriods.Click

        'Period list will allow you to change ONLY the end date of each period.
        Dim oAdjustPeriods As New Period.UI.Win.PeriodAdjusterDialog(m_PeriodList)

        If Not m_PeriodList Is Nothing Then
            oAdjustPeriods.Periods = m_PeriodList
            oAdjustPeriods.ShowDialog()
        End If

        m_PeriodList = oAdjustPeriods.Periods

    End Sub


    Private Function GetPeriodList()
        CalculatePeriods("")
    End Function


    ''' <summary>
    ''' The month names double as the keys for GetMonthInteger, so they must match its spellings.
    ''' The current month is selected with the change handlers detached, so filling the list does
    ''' not recalculate periods during Load.
    ''' </summary>
    Private Function PopulateMonthlyList()

        cbMonth.Items.Add("January")
        cbMonth.Items.Add("February")
        cbMonth.Items.Add("March")
        cbMonth.Items.Add("April")
        cbMonth.Items.Add("May")
        cbMonth.Items.Add("June")
        cbMonth.Items.Add("July")
        cbMonth.Items.Add("August")
        cbMonth.Items.Add("September")
        cbMonth.Items.Add("October")
        cbMonth.Items.Add("November")
        cbMonth.Items.Add("December")

        RemoveHandler cbMonth.TextChanged, AddressOf Me.cbMonth_TextChanged
        RemoveHandler cbMonth.SelectedIndexChanged, AddressOf Me.cbMonth_SelectedIndexChanged
        cbMonth.SelectedIndex = cbMonth.Items.IndexOf(GetMonthString(Date.Now.Month))
        AddHandler cbMonth.TextChanged, AddressOf Me.cbMonth_TextChanged
        AddHandler cbMonth.SelectedIndexChanged, AddressOf Me.cbMonth_SelectedIndexChanged

    End Function

    ''' <summary>
    ''' Names not in the list, an empty box included, map to 1 (January), so callers always get a
    ''' month from 1 to 12.
    ''' </summary>
    Private Function GetMonthInteger(ByVal sMonth As String) As Integer
        Select Case sMonth
            Case "January"
                GetMonthInteger = 1
            Case "February"
                GetMonthInteger = 2
            Case "March"
                GetMonthInteger = 3
            Case "April"
                GetMonthInteger = 4
            Case "May"
                GetMonthInteger = 5
            Case "June"
                GetMonthInteger = 6
            Case "July"
                GetMonthInteger = 7
            Case "August"
                GetMonthInteger = 8
            Case "September"
                GetMonthInteger = 9
            Case "October"
                GetMonthInteger = 10
            Case "November"
                GetMonthInteger = 11
            Case "December"
                GetMonthInteger = 12
            Case Else
                GetMonthInteger = 1
        End Select
    End Function

    ''' <summary>
    ''' Months outside 1 to 12 give January.
    ''' </summary>
    Private Function GetMonthString(ByVal iMonth As Integer) As String
        Select Case iMonth
            Case 1
                GetMonthString = "January"
            Case 2
                GetMonthString = "February"
            Case 3
                GetMonthString = "March"
            Case 4
                GetMonthString = "April"
            Case 5
                GetMonthString = "May"
            Case 6
                GetMonthString = "June"
            Case 7
                GetMonthString = "July"
            Case 8
                GetMonthString = "August"
            Case 9
                GetMonthString = "September"
            Case 10
                GetMonthString = "October"
            Case 11
                GetMonthString = "November"
            Case 12
                GetMonthString = "December"
            Case Else
                GetMonthString = "January"
        End Select
    End Function

    ''' <summary>
    ''' Offers the 300 years from 1900 to 2199. As with the month list, the current year is selected
    ''' with the handlers detached.
    ''' </summary>
    Private Function PopulateYearlyList()
        Dim i As Long
        For i = 1900 To 2199
            cbYear.Items.Add(CStr(i))
        Next

        RemoveHandler cbYear.SelectedIndexChanged, AddressOf Me.cbYear_SelectedIndexChanged
        RemoveHandler cbYear.TextChanged, AddressOf Me.cbYear_TextChanged
        cbYear.SelectedIndex = cbYear.Items.IndexOf(CStr(Date.Now.Year))
        AddHandler cbYear.SelectedIndexChanged, AddressOf Me.cbYear_SelectedIndexChanged
        AddHandler cbYear.TextChanged, AddressOf Me.cbYear_TextChanged
    End Function

    ''' <summary>
    ''' True shows the date picker used by the annual and four-weekly schedules. False shows the
    ''' month and year boxes used by the monthly and quarterly schedules.
    ''' </summary>
    Function ShowFullDate(ByVal bShowFullDate As Boolean)
        If bShowFullDate Then
            dtpPeriodEnd.Visible = True
            cbMonth.Visible = False
            cbYear.Visible = False
        Else
            dtpPeriodEnd.Visible = False
            cbMonth.Visible = True
            cbYear.Visible = True
        End If


    End Function


    ''' <summary>
    ''' February's length follows Date.IsLeapYear. Callers pass months from GetMonthInteger, which
    ''' stay within 1 to 12, so days is always set before the date is built.
    ''' </summary>
    Private Function GetMonthEnd(ByVal mth As Integer, ByVal yr As Integer) As Date
        'Code for last day of the month 
        Dim days As Integer
        Select Case mth
            Case 1
                days = 31
            Case 2
                If Date.IsLeapYear(yr) = True Then
                    days = 29
                Else
                    days = 28
                End If

            Case 3
                days = 31
            Case 4
                days = 30
            Case 5
                days = 31
            Case 6
                days = 30
            Case 7
                days = 31
            Case 8
                days = 31
            Case 9
                days = 30
            Case 10
                days = 31
            Case 11
                days = 30
            Case 12
                days = 31
        End Select
        ' The date is built from its parts, so it does not depend on the culture's date order.
        ' February 2024 gives 29 February 2024 and April 2023 gives 30 April 2023. The result is
        ' also stored in m_PeriodEnd as a side effect.
        Dim sMonthEnd As Date = New Date(yr, mth, days)
        m_PeriodEnd = sMonthEnd
        Return sMonthEnd

    End Function

    ''' <summary>
    ''' Only the month end is stored here. The SelectedIndexChanged handler, which also fires when
    ''' an item is picked, recalculates the periods.
    ''' </summary>
    Private Sub cbMonth_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbMonth.TextChanged
        Dim mth As Integer = GetMonthInteger(cbMonth.Text)
        Dim yr As Int16
        If cbYear.Text <> "" Then
            ' Convert.ToInt16 throws on text that is not a whole number in its range;
            ' cbYear_KeyPress filters only the characters that are typed.
            yr = Convert.ToInt16(cbYear.Text.ToString)
        Else
            yr = Date.Now.Year
        End If

        m_PeriodEnd = GetMonthEnd(mth, yr)
    End Sub
    ''' <summary>
    ''' A year change recalculates the periods as well as the month end.
    ''' </summary>
    Private Sub cbYear_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbYear.TextChanged
        Dim mth As Integer = GetMonthInteger(cbMonth.Text)
        Dim yr As Int16
        If cbYear.Text <> "" Then
            yr = Convert.ToInt16(cbYear.Text.ToString)
        Else
            yr = Date.Now.Year
        End If
        m_PeriodEnd = GetMonthEnd(mth, yr)
        GetPeriodList()
    End Sub
    Private Sub cbMonth_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbMonth.SelectedIndexChanged
        Dim mth As Integer = GetMonthInteger(cbMonth.Text)
        Dim yr As Int16
        If cbYear.Text <> "" Then
            yr = Convert.ToInt16(cbYear.Text.ToString)
        Else
            yr = Date.Now.Year
        End If

        m_PeriodEnd = GetMonthEnd(mth, yr)
        GetPeriodList()
    End Sub
    Private Sub cbYear_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbYear.SelectedIndexChanged
        Dim mth As Integer = GetMonthInteger(cbMonth.Text)
        Dim yr As Int16
        If cbYear.Text <> "" Then
            yr = Convert.ToInt16(cbYear.Text.ToString)
        Else
            yr = Date.Now.Year
        End If

        m_PeriodEnd = GetMonthEnd(mth, yr)

        GetPeriodList()
    End Sub
    Private Sub dtpPeriodEnd_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpPeriodEnd.LostFocus
        m_PeriodEnd = dtpPeriodEnd.Value
        If IsDate(dtpPeriodEnd.Text) Then
            GetPeriodList()
        End If
    End Sub
    ''' <summary>
    ''' The password handlers only hide a warning when the two boxes match. Showing it is left to
    ''' CheckStepIsComplete.
    ''' </summary>
    Private Sub txtNomPasswordConfirm_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNomPasswordConfirm.TextChanged
        If txtNomPasswordConfirm.Text = txtNomPassword.Text Then
            NominalPasswordWarning.Visible = False
        End If
    End Sub
    Private Sub txtDBPasswordConfirm_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDBPasswordConfirm.TextChanged
        If txtDBPasswordConfirm.Text = txtDBPassword.Text Then
            DatabasePasswordWarning.Visible = False
        End If
    End Sub
    Private Sub txtDBPassword_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDBPassword.TextChanged
        If txtDBPasswordConfirm.Text = txtDBPassword.Text Then
            DatabasePasswordWarning.Visible = False
        End If
    End Sub
    Private Sub txtNomPassword_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNomPassword.TextChanged
        If txtNomPasswordConfirm.Text = txtNomPassword.Text Then
            NominalPasswordWarning.Visible = False
        End If
    End Sub

    Private Sub CompCreationWiz_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        Select Case e.KeyChar
            Case Chr(System.Windows.Forms.Keys.Enter)
                MsgBox("enter on CompCreationWiz.vb")
        End Select
    End Sub

    Private Sub txtPathFilename_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPathFilename.KeyPress
        Select Case e.KeyChar
            Case Chr(System.Windows.Forms.Keys.Enter)
                MsgBox("enter on txtPathFilename")
        End Select
    End Sub

    ''' <summary>
    ''' A typed character is rejected whenever ValidateIntegerInputChar returns True, which keeps
    ''' the year text numeric for the Int16 conversions.
    ''' </summary>
    Private Sub cbYear_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cbYear.KeyPress
        Dim oFunctions As New BRAROZO.SME.Functions.Functions
        e.Handled = oFunctions.ValidateIntegerInputChar(e.KeyChar, False)
    End Sub

    ''' <summary>
    ''' All typing is swallowed, so the month is picked from the list and matches a name known to
    ''' GetMonthInteger.
    ''' </summary>
    Private Sub cbMonth_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cbMonth.KeyPress
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Pressing Tab in the picker when its text is not a date shows a warning and returns focus to
    ''' the picker.
    ''' </summary>
    Private Sub dtpPeriodEnd_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dtpPeriodEnd.KeyDown
        'On tab key, dtpPeriodEnd should be blank and focus should go to Monthly radiobutton
        If e.KeyCode.Equals(Keys.Tab) = True Then
            If IsDate(dtpPeriodEnd.Text) = False Then
                MessageBox.Show("Period End Date Required.", "BRAROZO Bookkeeping", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                dtpPeriodEnd.Focus()
                e.Handled = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies the customer, supplier, stock and invoice defaults for CompanyNumber from the old INI
    ''' file into the new company's defaults. It then reloads the engine's defaults list and saves
    ''' the invoice settings. The INI folder comes from the DataPath registry value with if.ini
    ''' appended directly, so that value needs its trailing separator. Any exception ends the copy
    ''' without a message, and the wizard carries on.
    ''' </summary>
    Private Sub LoadAndSaveDefaults()

        Dim oDefaults As New BRAROZO.SME.Financials.BusinessLogic.cDefaults(m_ConnectionString)

        Try
            Dim oKey As Microsoft.Win32.RegistryKey
            Dim sValue As String
            Dim sDataPath As String

            ' The key is opened read-only. If it is missing, oKey is Nothing and the next line
            ' throws into the empty Catch.
            oKey = Registry.LocalMachine.OpenSubKey("Software\BRAROZO Software Ltd\Financials\Settings", False)
            'Read From Registry
            sDataPath = CStr(oKey.GetValue("DataPath"))
            oKey.Close()

            sDataPath = sDataPath & "if.ini"

            If System.IO.File.Exists(sDataPath) Then
                Dim sSection As String
                'Loading the customer defaults...

                sSection = "Customer Defaults " & CompanyNumber.ToString
                ' Each section is copied only when it exists with at least one key. A key missing
                ' inside an existing section is saved as an empty value.
                If CheckSectionExistsInIniFile(sSection, sDataPath) Then
                    ' One defaults object is reused throughout, so type, IsNew and subtype are set
                    ' again before every Save to give each write the right type and subtype.
                    oDefaults.Type = BRAROZO.SME.DefaultsType.Customer
                    oDefaults.IsNew = False
                    oDefaults.SubType = BRAROZO.SME.DefaultsSubType.DefaultCat1
                    oDefaults.DefaultValue = GetValueFromIniFile(sSection, "Cat 1", sDataPath)
                    oDefaults.Save()

                    oDefaults.Type = BRAROZO.SME.DefaultsType.Customer
                    oDefaults.IsNew = False
                    oDefaults.SubType = BRAROZO.SME.DefaultsSubType.DefaultCat2
                    oDefaults.DefaultValue = GetValueFromIniFile(sSection, "Cat 2", sDataPath)
                    oDefaults.Save()

                    oDefaults.Type = BRAROZO.SME.DefaultsType.Customer
                    oDefaults.IsNew = False
                    oDefaults.SubType = BRAROZO.SME.DefaultsSubType.DefaultPSDisc
                    oDefaults.DefaultValue = GetValueFromIniFile(sSection, "PS Disc", sDataPath)
                    oDefaults.Save()

                    oDefaults.Type = BRAROZO.SME.DefaultsType.Customer
                    oDefaults.IsNew = False
                    oDefaults.SubType = BRAROZO.SME.DefaultsSubType.DefaultEECCode
                    oDefaults.DefaultValue = GetValueFromIniFile(sSection, "EC Code", sDataPath)
                    oDefaults.Save()

                    oDefaults.Type = BRAROZO.SME.DefaultsType.Customer
                    oDefaults.IsNew = False
                    oDefaults.SubType = BRAROZO.SME.DefaultsSubType.DefaultNominal
                    oDefaults.DefaultValue = GetValueFromIniFile(sSection, "Nom Code", sDataPath)
                    oDefaults.Save()

                    oDefaults.Type = BRAROZO.SME.DefaultsType.Customer
                    oDefaults.IsNew = False
                    oDefaults.SubType = BRAROZO.SME.DefaultsSubType.DefaultCreditLimit
                    oDefaults.DefaultValue = GetValueFromIniFile(sSection, "Credit Limit", sDataPath)
                    oDefaults.Save()

                End If

                'Loading the supplier defaults...
                sSection = "Supplier Defaults " & CompanyNumber.ToString
                If CheckSectionExistsInIniFile(sSection, sDataPath) Then
                    oDefaults.Type = BRAROZO.SME.DefaultsType.Supplier
                    oDefaults.IsNew = False
                    oDefaults.SubType = BRAROZO.SME.DefaultsSubType.DefaultCat1
                    oDefaults.DefaultValue = GetValueFromIniFile(sSection, "Cat 1", sDataPath)
                    oDefaults.Save()

                    oDefaults.Type = BRAROZO.SME.DefaultsType.Supplier
                    oDefaults.IsNew = False
                    oDefaults.SubType = BRAROZO.SME.DefaultsSubType.DefaultCat2
                    oDefaults.DefaultValue = GetValueFromIniFile(sSection, "Cat 2", sDataPath)
                    oDefaults.Save()

                    oDefaults.Type = BRAROZO.SME.DefaultsType.Supplier
                    oDefaults.IsNew = False
                    oDefaults.SubType = BRAROZO.SME.DefaultsSubType.DefaultEECCode
                    oDefaults.DefaultValue = GetValueFromIniFile(sSection, "EC Code", sDataPath)
                    oDefaults.Save()

                    oDefaults.Type = BRAROZO.SME.DefaultsType.Supplier
                    oDefaults.IsNew = False
                    oDefaults.SubType = BRAROZO.SME.DefaultsSubType.DefaultNominal
                    oDefaults.DefaultValue = GetValueFromIniFile(sSection, "Nom Code", sDataPath)
                    oDefaults.Save()

                    oDefaults.Type = BRAROZO.SME.DefaultsType.Supplier
                    oDefaults.IsNew = False
                    oDefaults.SubType = BRAROZO.SME.DefaultsSubType.DefaultCreditLimit
                    oDefaults.DefaultValue = GetValueFromIniFile(sSection, "Credit Limit", sDataPath)
                    oDefaults.Save()

                End If

                'Loading the stock defaults...
                sSection = "Stock Defaults " & CompanyNumber.ToString
                If CheckSectionExistsInIniFile(sSection, sDataPath) Then

                    oDefaults.Type = BRAROZO.SME.DefaultsType.STK
                    oDefaults.IsNew = False
                    oDefaults.SubType = BRAROZO.SME.DefaultsSubType.STKCAT
                    oDefaults.DefaultValue = GetValueFromIniFile(sSection, "Category", sDataPath)
                    oDefaults.Save()

                    oDefaults.Type = BRAROZO.SME.DefaultsType.STK
                    oDefaults.IsNew = False
                    oDefaults.SubType = BRAROZO.SME.DefaultsSubType.STKACCT
                    oDefaults.DefaultValue = GetValueFromIniFile(sSection, "Nominal Code", sDataPath)
                    oDefaults.Save()

                    oDefaults.Type = BRAROZO.SME.DefaultsType.STK
                    oDefaults.IsNew = False
                    oDefaults.SubType = BRAROZO.SME.DefaultsSubType.STKQTYDP
                    oDefaults.DefaultValue = GetValueFromIniFile(sSection, "DP Quantity", sDataPath)
                    oDefaults.Save()

                    oDefaults.Type = BRAROZO.SME.DefaultsType.STK
                    oDefaults.IsNew = False
                    oDefaults.SubType = BRAROZO.SME.DefaultsSubType.STKVALDP
                    oDefaults.DefaultValue = GetValueFromIniFile(sSection, "DP Prices", sDataPath)
                    oDefaults.Save()
                End If

                'Loading the invoice defaults...
                sSection = "Invoices Defaults " & CompanyNumber.ToString


                If CheckSectionExistsInIniFile(sSection, sDataPath) Then
                    oDefaults.Type = BRAROZO.SME.DefaultsType.Invoice
                    oDefaults.IsNew = False
                    oDefaults.SubType = BRAROZO.SME.DefaultsSubType.Invoice_Trading_Narrative
                    oDefaults.DefaultValue = GetValueFromIniFile(sSection, "Narrative", sDataPath)
                    oDefaults.Save()

                    oDefaults.Type = BRAROZO.SME.DefaultsType.Invoice
                    oDefaults.IsNew = False
                    oDefaults.SubType = BRAROZO.SME.DefaultsSubType.Invoice_Trading_Type
                    oDefaults.DefaultValue = GetValueFromIniFile(sSection, "Invoice Type", sDataPath)
                    oDefaults.Save()

                End If
                ' The list is reloaded so the engine sees the values just saved.
                m_AppEngine.CompanyDefaultsList.Clear()
                m_AppEngine.CompanyDefaultsList.Populate(m_ConnectionString)

                Dim sTemp As String

                ' sSection still names the invoice section here, so these settings come from
                ' "Invoices Defaults N". Empty values fall back to one copy, no spooling, stock
                ' decrement on, stock check off, no logo and an address position of False. Any
                ' other text is converted implicitly.
                sTemp = GetValueFromIniFile(sSection, "Copies", sDataPath)
                If sTemp.Trim.Length = 0 Then
                    m_AppEngine.NoCopiesInvoice = 1
                Else
                    m_AppEngine.NoCopiesInvoice = sTemp
                End If

                sTemp = GetValueFromIniFile(sSection, "Spool Invoices", sDataPath)
                If sTemp.Trim.Length = 0 Then
                    m_AppEngine.PrintInvoicesBatch = False
                Else
                    m_AppEngine.PrintInvoicesBatch = sTemp
                End If

                sTemp = GetValueFromIniFile(sSection, "Decrement Stock Levels", sDataPath)
                If sTemp.Trim.Length = 0 Then
                    m_AppEngine.DecrementStockLevels = True
                Else
                    m_AppEngine.DecrementStockLevels = sTemp
                End If

                sTemp = GetValueFromIniFile(sSection, "Check Stock Levels", sDataPath)
                If sTemp.Trim.Length = 0 Then
                    m_AppEngine.CheckStockLevels = False
                Else
                    m_AppEngine.CheckStockLevels = sTemp
                End If

                sTemp = GetValueFromIniFile(sSection, "Use Company Logo", sDataPath)
                If sTemp.Trim.Length = 0 Then
                    m_AppEngine.CompanyLogoInv = False
                Else
                    m_AppEngine.CompanyLogoInv = sTemp
                End If

                sTemp = GetValueFromIniFile(sSection, "Address Position - Right", sDataPath)
                If sTemp.Trim.Length = 0 Then
                    m_AppEngine.AddressPositionInvoice = False
                Else
                    m_AppEngine.AddressPositionInvoice = sTemp
                End If

                m_AppEngine.SaveSettings(m_ConnectionString)
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Returns the value of one key, or an empty string when the key or section is absent, since
    ''' the default passed is empty. The 256-character buffer limits a returned value to 255
    ''' characters. If the call itself fails, a notice is shown and an empty string is returned.
    ''' </summary>
    Private Function GetValueFromIniFile(ByVal section As String, ByVal keyword As String, ByVal pathName As String) As String

        Dim sLine As String
        Dim lpReturnedString As New System.Text.StringBuilder(256)
        Dim i As Integer

        Try
            i = GetPrivateProfileString(section, keyword, "", lpReturnedString, lpReturnedString.Capacity, pathName)
            sLine = lpReturnedString.ToString
        Catch ex As Exception
            MessageBox.Show("Unable to read default: " & keyword, "Reading Defaults", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return ""
        End Try

        Return sLine

    End Function


    ''' <summary>
    ''' With a Nothing key name, the Win32 call copies all key names in the section and returns how
    ''' many characters it copied. A result of 0 therefore means the section is missing or has no
    ''' keys.
    ''' </summary>
    Private Function CheckSectionExistsInIniFile(ByVal section As String, ByVal pathName As String) As Boolean

        Dim sLine As String
        Dim lpReturnedString As New System.Text.StringBuilder(256)
        Dim i As Integer

        Try
            i = GetPrivateProfileString(section, Nothing, "", lpReturnedString, lpReturnedString.Capacity, pathName)
            sLine = lpReturnedString.ToString()
        Catch ex As Exception
            MessageBox.Show("Unable to read section: " & section, "Reading Defaults", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return CBool("")
        End Try

        If i = 0 Then
            Return False
        Else
            Return True
        End If

    End Function

    Public Enum ControlAccountsEnum
        CA_ValueAddedTax = 1
        CA_CASVAT = 2
        CA_CASVATContra = 3
        CA_DiscountGiven = 4
        CA_DiscountReceived = 5
        CA_ = 6
    End Enum

End Class
