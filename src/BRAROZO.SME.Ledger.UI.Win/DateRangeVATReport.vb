' Collects a date or VAT-period range and opens one of four VAT reports in a report viewer.
' Setting the engine property supplies the connection string and passes the engine to the date
' selector. Setting the form type picks the report and puts the selector into VAT-period mode. On
' OK, the code builds a parameter collection, loads data for the chosen range and checks that
' there is something to show. If there is, it hands everything to a ReportViewer opened through
' the windows manager. A shared event source calls FormActivate so the hosting form's toolbar is
' built once and then restored.
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Financials.Win.Events
Imports BRAROZO.SME.Reports.UI.Win
Imports BRAROZO.SME.Financials.Win.WinManager

Partial Public Class DateRangeVATReport
    Private m_oForms As finWindowsManager
    Private m_MDIParent As Form
    Private appBookkeeping As appEngine
    Private connectionString As String
    Private formType As formUse
    Private xmlFilePath As String
    ''' <summary>
    ''' Its ConnectionBroker is set again on every OK click before Populate is called.
    ''' </summary>
    Private vatTransList As New cVatList
    ''' <summary>
    ''' False until the first activation of the parent form loads the nominal toolbar; after that,
    ''' the cached tool collections below are reused.
    ''' </summary>
    Private localToolbarCreated As Boolean
    ''' <summary>
    ''' Replaced by the collection from CommonLedgerFuncs on first activation, so the initial empty
    ''' instance matters only before then.
    ''' </summary>
    Private ToolsToInsert As New Collection
    Private NewPopupButtonsToInsert As New Collection
    ''' <summary>
    ''' Shared by every instance of this form, so each open instance gets every activation event and
    ''' must filter by its own parent form.
    ''' </summary>
    Public Shared WithEvents m_Events As New BRAROZO.SME.Financials.Win.Events.Events
    ''' <summary>
    ''' cmdOK acts only on these four values; any other value falls to Case Else and the dialog
    ''' simply closes.
    ''' </summary>
    Public Enum formUse As Integer
        Detailed_VAT = 1
        VAT_100 = 2
        VAT_101 = 3
        VAT_Statistics = 4
    End Enum

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' The matching RemoveHandler in the Disposed handler is needed because the shared event
        ' would otherwise keep referencing and calling a disposed form.
        AddHandler m_Events.OnGenericFormActivateEvent, AddressOf FormActivate

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Must be set before OK, because cmdOK reads CurrentCompany without a null check. Assigning
    ''' Nothing leaves the previous connection string and the selector's engine unchanged.
    ''' </summary>
    Public Property setAppEngine() As appEngine
        Get
            Return appBookkeeping
        End Get
        Set(ByVal Value As appEngine)
            appBookkeeping = Value
            If Not appBookkeeping Is Nothing Then
                connectionString = appBookkeeping.ConnectionBroker
                DateSelector1.setAppEngine = appBookkeeping
            End If
        End Set
    End Property
    ''' <summary>
    ''' Any assignment switches the selector to VAT periods, so its "current" option means the
    ''' current VAT period, as relabelled in Load.
    ''' </summary>
    Public Property setFormType() As formUse
        Get
            Return formType
        End Get
        Set(ByVal Value As formUse)
            formType = Value
            DateSelector1.VATPeriods = True
        End Set
    End Property

    ''' <summary>
    ''' May be left unset; cmdOK then builds a manager itself.
    ''' </summary>
    Public Property WindowsManager() As finWindowsManager
        Set(ByVal Value As finWindowsManager)
            m_oForms = Value
        End Set
        Get
            WindowsManager = m_oForms
        End Get
    End Property

    ''' <summary>
    ''' Every path ends at Me.Close, so the dialog is single-use whether a report opened, a message
    ''' was shown or the form type was not recognised.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim statsDataSet As New DataSet
        Dim rptReport As New BRAROZO.SME.Reports.UI.Win.ReportViewer
        Dim rptParameters As New Collection
        Dim vatPeriodList As New vatTransPeriod
        Dim bStats As Boolean
        Dim bHasStats As Boolean
        Dim sReportTitle As String

        'Ensure that WindowsManager has been set up if called from an external window
        If m_oForms Is Nothing Then
            ' Builds the manager from the parent form's own parent, so this requires both
            ' ParentForm levels to exist when no manager was supplied.
            m_oForms = New finWindowsManager(Me.ParentForm.ParentForm)
        End If

        Select Case formType
            Case formUse.Detailed_VAT, formUse.VAT_100, formUse.VAT_101, formUse.VAT_Statistics

                ' Parameters are appended in a fixed order: company name, title, selector report
                ' type number, start and end descriptions, then the literal "Final". VAT 101 adds
                ' its table as a seventh item.
                rptParameters.Add((appBookkeeping.CurrentCompany).Name)
                Select Case formType
                    Case formUse.Detailed_VAT
                        sReportTitle = "Detailed VAT Report"
                        bStats = False
                    Case formUse.VAT_100
                        sReportTitle = "VAT Return - VAT 100"
                        bStats = False
                    Case formUse.VAT_101
                        sReportTitle = "EC Sales List - VAT 101"
                        bStats = False
                    Case formUse.VAT_Statistics
                        sReportTitle = "VAT Statistics Report"
                        bStats = True
                End Select
                rptParameters.Add(sReportTitle)
                rptParameters.Add(DateSelector1.reportTypeNumber)

                Dim sStartDate As String
                Dim sEndDate As String
                ' Both description strings are filled by reference from the selector's current
                ' choice.
                DateSelector1.GetRangeDesc(sStartDate, sEndDate)
                rptParameters.Add(sStartDate)
                rptParameters.Add(sEndDate)
                rptParameters.Add("Final")

                ' VAT 101 passes its data as a DataTable parameter, while the other three reports
                ' go through an XML file.
                If formType = formUse.VAT_101 Then
                    Dim Vat101 As New cVat101List
                    Dim Vat101Table As New DataTable
                    'Date range selection handling including populate for report
                    If DateSelector1.rbAll.Checked = True Then
                        ' For "Current", DefaultPeriodMaxDate is passed as both start and end. The
                        ' last flag is True only for a date range, so the same start and end
                        ' values are read as dates or as periods. If no option is checked,
                        ' Populate is not called.
                        Vat101.Populate(connectionString, False)
                    ElseIf DateSelector1.rbCurrent.Checked = True Then
                        Vat101.Populate(connectionString, False, vatTransPeriod.DefaultPeriodMaxDate, _
                                        vatTransPeriod.DefaultPeriodMaxDate, False)
                    ElseIf DateSelector1.rbDateRange.Checked = True Then
                        Vat101.Populate(connectionString, False, DateSelector1.StartingDate, DateSelector1.EndingDate, True)
                    ElseIf DateSelector1.rbPeriodRange.Checked = True Then
                        Vat101.Populate(connectionString, False, DateSelector1.StartingDate, DateSelector1.EndingDate, False)
                    End If
                    Vat101Table = Vat101.VAT101DataTable

                    ' If appBookkeeping is Nothing, no report opens, but the dialog still closes.
                    If Vat101Table.Rows.Count > 0 Then
                        rptParameters.Add(Vat101Table)
                        If Not appBookkeeping Is Nothing Then
                            rptReport.nReportType = BRAROZO.SME.Reports.UI.Win.ReportViewer.eReportType.VAT101
                            rptReport.setAppEngine = appBookkeeping
                            rptReport.Dock = System.Windows.Forms.DockStyle.Fill
                            rptReport.reportParameters = rptParameters
                            m_oForms.CreateForm(rptReport, "Generic", sReportTitle, GenericForm.genTabs.Introduction, _
                                GenericForm.genTabs.AllTabs, "NO GUID", DuplicateFormTypes.dftPreview)
                        End If
                    Else
                        ' The dialog is hidden before the message box and then closed at the end
                        ' of the handler.
                        Me.Hide()
                        MessageBox.Show("There are no Transactions for this report.", "VAT 101 Report", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                Else
                    ''''''''''''''''''''''detailed VAT Statistics Report and Detailed VAT''''''''''''''''''''''''''''''''
                    xmlFilePath = Application.StartupPath & "\DetailedVAT.xml"
                    vatTransList.ConnectionBroker = connectionString
                    'Date range selection handling including populate for report
                    If DateSelector1.rbAll.Checked = True Then 'All
                        ' The flag before the last argument is True for a period range and False
                        ' for a date range, which is the opposite position from the VAT 101 call.
                        vatTransList.Populate(connectionString, False, True)
                    ElseIf DateSelector1.rbCurrent.Checked = True Then  'current period
                        vatTransList.Populate(connectionString, False, vatTransPeriod.DefaultPeriodMaxDate, True)
                    ElseIf DateSelector1.rbDateRange.Checked = True Then  'Date range
                        vatTransList.Populate(connectionString, False, DateSelector1.StartingDate, DateSelector1.EndingDate, False, True)
                    ElseIf DateSelector1.rbPeriodRange.Checked = True Then  'Period range
                        vatTransList.Populate(connectionString, False, DateSelector1.StartingDate, DateSelector1.EndingDate, True, True)
                    End If

                    ' There are two checks. A non-empty list proves transactions exist, and
                    ' GetVATStats over the same range decides whether any statistics result.
                    If vatTransList.Count > 0 Then
                        If DateSelector1.rbAll.Checked = True Then  'All
                            bHasStats = vatTransList.GetVATStats
                        ElseIf DateSelector1.rbCurrent.Checked = True Then  'current period
                            bHasStats = vatTransList.GetVATStats(vatTransPeriod.DefaultPeriodMaxDate)
                        ElseIf DateSelector1.rbDateRange.Checked = True Then  'Date range
                            bHasStats = vatTransList.GetVATStats(DateSelector1.StartingDate, DateSelector1.EndingDate, False)
                        ElseIf DateSelector1.rbPeriodRange.Checked = True Then  'Period range
                            bHasStats = vatTransList.GetVATStats(DateSelector1.StartingDate, DateSelector1.EndingDate, True)
                        End If

                        If bHasStats Then
                            statsDataSet = vatTransList.VATDataSet
                            ' The XML must be written before the viewer is configured, because the
                            ' viewer receives the file path rather than the DataSet.
                            statsDataSet.WriteXml(xmlFilePath)

                            If Not appBookkeeping Is Nothing Then
                                ' VAT_101 never reaches this point, and the three cases set the
                                ' same XMLPath and differ only in report type.
                                Select Case formType
                                    Case formUse.Detailed_VAT
                                        rptReport.nReportType = BRAROZO.SME.Reports.UI.Win.ReportViewer.eReportType.VATDetailed
                                        rptReport.XMLPath = xmlFilePath
                                    Case formUse.VAT_100
                                        rptReport.nReportType = BRAROZO.SME.Reports.UI.Win.ReportViewer.eReportType.VAT100
                                        rptReport.XMLPath = xmlFilePath
                                    Case formUse.VAT_Statistics
                                        rptReport.nReportType = BRAROZO.SME.Reports.UI.Win.ReportViewer.eReportType.VATStatistics
                                        rptReport.XMLPath = xmlFilePath
                                End Select
                                rptReport.setAppEngine = appBookkeeping
                                rptReport.Dock = System.Windows.Forms.DockStyle.Fill
                                rptReport.reportParameters = rptParameters
                                m_oForms.CreateForm(rptReport, "Generic", sReportTitle, GenericForm.genTabs.Introduction, _
                                    GenericForm.genTabs.AllTabs, "NO GUID", DuplicateFormTypes.dftPreview)
                            End If
                        Else
                            ' Unlike the empty-list case, the dialog is not hidden before this
                            ' message.
                            MsgBox("Nothing to report.", MsgBoxStyle.Exclamation, "VAT Report")
                        End If
                    Else
                        Me.Hide()
                        MessageBox.Show("There are no VAT Transactions for this report.", "VAT Report", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If
            Case Else
        End Select

        Me.Close()

    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub DateRangeVATReport_Disposed(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Disposed
        RemoveHandler m_Events.OnGenericFormActivateEvent, AddressOf FormActivate
    End Sub

    ''' <summary>
    ''' Creates a fresh CommonLedgerFuncs on each call, while the toolbar and its manager are shared
    ''' members of that class. The first matching activation loads the NominalReports toolbar and
    ''' caches its collections. Later ones rebuild from the cache.
    ''' </summary>
    Protected Sub FormActivate(ByVal ActiveForm As Form)
        Dim oCommonLedgerFuncs As New CommonLedgerFuncs(appBookkeeping)
        ' Activations of any other form are ignored, which matters because every instance hears
        ' the shared event.
        If ActiveForm Is Me.ParentForm Then
            If localToolbarCreated Then
                oCommonLedgerFuncs.CreateSpecificToolbar(ToolsToInsert, Nothing, NewPopupButtonsToInsert, _
                        CommonLedgerFuncs.m_Toolbar, CommonLedgerFuncs.m_ToolbarManager)
            Else
                oCommonLedgerFuncs.LoadNominalToolbar(CommonLedgerFuncs.m_Toolbar, CommonLedgerFuncs.m_ToolbarManager, _
                                                        CommonLedgerFuncs.FormType.NominalReports)
                ToolsToInsert = oCommonLedgerFuncs.collToolsToInsert
                NewPopupButtonsToInsert = oCommonLedgerFuncs.collPopupButtonsToInsert
                localToolbarCreated = True
            End If
        End If
        oCommonLedgerFuncs = Nothing
    End Sub

    Private Sub DateRangeVATReport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Relabels the option to match the VAT-period mode set by setFormType.
        DateSelector1.rbCurrent.Text = "Current VAT Period"
    End Sub
End Class
