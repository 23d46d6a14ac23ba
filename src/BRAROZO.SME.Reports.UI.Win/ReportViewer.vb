' Shows one Crystal report per control. The caller sets setAppEngine, nReportType,
' reportParameters and the date, period and ID properties, and OnLoad then builds and displays the
' report in one pass. OpenReport first chooses a .rpt file beside the executable or constructs a
' report class. It then sets parameters, record selection formulas, data sources and subreports
' for each report type, reading the 1-based reportParameters collection, whose layout differs for
' every type. ReportConnect then points every table of the main report and of the three subreport
' slots at the server taken from the connection string or XMLPath. When OpenReport returns False,
' closeForm makes the Load handler dispose the control; disposal removes the shared close-event
' handler and, for remittances, may mark the printed remittances.
Imports System.Data
Imports System.Configuration
Imports System.IO
Imports System.Text
Imports System.Drawing.Printing

Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Windows.Forms
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared

Imports BRAROZO.SME.Contact
Imports BRAROZO.SME.Functions
Imports BRAROZO.SME.Invoice
Imports BRAROZO.SME.Period
Imports BRAROZO.SME.Codes

Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Financials.Win.Events
Imports BRAROZO.SME.Financials.Win.WinManager

''' <summary>
''' Holds one report per instance. Every input property must be set before the control loads,
''' because OnLoad builds the report only once and nothing here re-reads the properties afterwards.
''' </summary>
Public Class ReportViewer

    ''' <summary>
    ''' The document handed to the viewer. It starts as an empty ReportDocument. OpenReport then
    ''' either loads it from a file or replaces it with a report class, a trial balance builder's
    ''' report or a turnover builder's report. ReportConnect and OnLoad work on whatever object it
    ''' holds after that.
    ''' </summary>
    Public oReport As New ReportDocument
    ''' <summary>
    ''' Subreport slots start as unloaded documents, so ReportConnect and the Drill handler can test
    ''' FilePath and IsLoaded without null checks. Only the report types that open subreports
    ''' overwrite them.
    ''' </summary>
    Private oSubReport1 As New ReportDocument
    Private oSubReport2 As New ReportDocument
    Private oSubReport3 As New ReportDocument
    Private WithEvents m_Events As New BRAROZO.SME.Financials.Win.Events.Events
    ''' <summary>
    ''' Set only by the file-based branches of OpenReport; the report-class branches leave it unset.
    ''' VB compares Nothing as equal to an empty string, so the file check and Load are then
    ''' skipped.
    ''' </summary>
    Private reportPath As String
    Private reportType As Integer
    ''' <summary>
    ''' Captured from appFinancials.ConnectionBroker when setAppEngine is assigned. The OleDb
    ''' queries use it, and ConnectEachReport parses the server name out of it.
    ''' </summary>
    Private connectionString As String
    Private appFinancials As appEngine
    ''' <summary>
    ''' Consulted only by CloseReport, to decide whether this viewer's parent form is the active
    ''' one.
    ''' </summary>
    Public Property WindowsManager() As finWindowsManager
        Get
            Return m_oForms
        End Get
        Set(ByVal Value As finWindowsManager)
            m_oForms = Value
        End Set
    End Property
    ''' <summary>
    ''' Holds an eReportType value as a plain Integer; OpenReport picks both the report file and the
    ''' parameter layout from it.
    ''' </summary>
    Public Property nReportType() As Integer
        Get
            Return reportType
        End Get
        Set(ByVal Value As Integer)
            reportType = Value
        End Set
    End Property
    Private m_InvoiceID As Integer
    ''' <summary>
    ''' Read by the trading and service invoice reports as pfInvoiceID.
    ''' </summary>
    Public Property InvoiceID() As Integer
        Get
            Return m_InvoiceID
        End Get
        Set(ByVal Value As Integer)
            m_InvoiceID = Value
        End Set
    End Property
    ''' <summary>
    ''' Must be assigned before nominalID and before the control loads. nominalID looks accounts up
    ''' through appFinancials, and OpenReport reads the company, run date and stationery settings
    ''' from it.
    ''' </summary>
    Public Property setAppEngine() As appEngine
        Get
            Return appFinancials
        End Get
        Set(ByVal Value As appEngine)
            appFinancials = Value
            ' A snapshot of the connection string taken at assignment; reassigning
            ' ConnectionBroker later does not change this field.
            connectionString = appFinancials.ConnectionBroker
        End Set
    End Property
    Private nomID As Integer
    Private accName As String
    Private nomAcc As Codes.cNominalAccount
    ''' <summary>
    ''' The ID feeds the bank reconciliation subreport filters. A value of zero or less is stored
    ''' but skips the account lookup, leaving nomAcc as it was.
    ''' </summary>
    Public Property nominalID() As Integer
        Get
            Return nomID
        End Get
        Set(ByVal Value As Integer)
            nomID = Value
            If nomID > 0 Then
                nomAcc = appFinancials.GetNominalAccount(nomID)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Appended to the bank reconciliation report title.
    ''' </summary>
    Public Property accountName() As String
        Get
            Return accName
        End Get
        Set(ByVal Value As String)
            accName = Value
        End Set
    End Property
    Private reportParams As Collection
    ''' <summary>
    ''' A VB Collection indexed from 1, whose meaning at each index depends on nReportType. Each
    ''' OpenReport branch reads its own indices late-bound, so a missing index raises an error and a
    ''' value of the wrong kind fails when it is converted.
    ''' </summary>
    Public Property reportParameters() As Collection
        Get
            Return reportParams
        End Get
        Set(ByVal Value As Collection)
            reportParams = Value
        End Set
    End Property
    Private m_ReportDataSet As DataSet
    ''' <summary>
    ''' Its first table is the data source for the audit trail report and for the detailed customer,
    ''' supplier and invoice lists, so those types need it set with at least one table.
    ''' </summary>
    Public Property ReportDataSet() As DataSet
        Get
            Return m_ReportDataSet
        End Get
        Set(ByVal Value As DataSet)
            m_ReportDataSet = Value
        End Set
    End Property
    Private m_XMLpath As String
    Private m_IsXMLDataSet As Boolean
    ''' <summary>
    ''' Assigning any value, even an empty one, switches ConnectEachReport to use this path as the
    ''' server name; nothing here clears the flag again.
    ''' </summary>
    Public Property XMLPath() As String
        Get
            Return m_XMLpath
        End Get
        Set(ByVal Value As String)
            m_XMLpath = Value
            m_IsXMLDataSet = True
        End Set
    End Property
    Private startDate As Date
    ''' <summary>
    ''' startingDate and endingDate bound the ledger date filters, the statement date parameters and
    ''' the history date filter.
    ''' </summary>
    Public Property startingDate() As Date
        Get
            Return startDate
        End Get
        Set(ByVal Value As Date)
            startDate = Value
        End Set
    End Property
    Private endDate As Date
    Public Property endingDate() As Date
        Get
            Return endDate
        End Get
        Set(ByVal Value As Date)
            endDate = Value
        End Set
    End Property
    Private startPeriod As Integer
    ''' <summary>
    ''' startingPeriod and endingPeriod bound the ledger period filter, the statement period
    ''' parameters and the history period filter. The supplier ledger's pfBeginTP and pfEndTP come
    ''' from the current purchase period instead.
    ''' </summary>
    Public Property startingPeriod() As Integer
        Get
            Return startPeriod
        End Get
        Set(ByVal Value As Integer)
            startPeriod = Value
        End Set
    End Property
    Private endPeriod As Integer
    Public Property endingPeriod() As Integer
        Get
            Return endPeriod
        End Get
        Set(ByVal Value As Integer)
            endPeriod = Value
        End Set
    End Property
    Private m_oForms As finWindowsManager
    ''' <summary>
    ''' Taken from reportParams(2) for supplier remittances, and updated in ReportViewer_Disposed
    ''' when the user agrees.
    ''' </summary>
    Private remittanceList As cRemittanceList
    ''' <summary>
    ''' Set by OnLoad when OpenReport fails; ReportViewer_Load then disposes the control instead of
    ''' showing it.
    ''' </summary>
    Private closeForm As Boolean

    ''' <summary>
    ''' Used for getStartEndOfCurrentMonth, which fills the current-month bounds from RunDate.
    ''' </summary>
    Private m_Functions As New Functions.Functions()

    ''' <summary>
    ''' Subscribes to a shared event, so the subscription outlives this instance unless
    ''' ReportViewer_Disposed removes it.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnCloseAuditTrailsReport, AddressOf CloseReport
    End Sub

    ''' <summary>
    ''' The numeric values matter, not just the order, because nReportType is an Integer and
    ''' some callers set it with the bare number.
    ''' Counting on from NominalCodesList = 17 gives Customer_Ledger 18 through
    ''' NominalControlAccounts 30, so VATStatistics = 31 fills the gap before QuickFigures = 32.
    ''' Inserting or reordering a member shifts these values and breaks those callers.
    ''' </summary>
    Public Enum eReportType As Integer
        StockCodesList = 0
        ''' <summary>
        ''' Counting on from zero gives StockCodesListPerBin 1 through VAT101 16, so
        ''' NominalCodesList = 17 continues the sequence without a clash.
        ''' </summary>
        StockCodesListPerBin
        StockValuation
        StockTurnover
        StockReorderList
        StockPriceList
        StockCodeTables
        StockAuditTrails
        TrialBalanceActive
        TrialBalanceAll
        TradingInvoiceLaser
        ServiceInvoiceLaser
        AuditTrails
        BankReconciliation
        VATDetailed
        VAT100
        VAT101
        VATStatistics = 31
        NominalCodesList = 17
        Customer_Ledger
        Supplier_Ledger
        Customer_Statements
        Supplier_Remittances
        Customer_History
        Supplier_History
        Customer_List
        Supplier_List
        Nominal_Ledger
        Turnover
        TurnoverComplex
        AgedDebtorsCreditors
        NominalControlAccounts
        QuickFigures = 32 'Not Required in 1.3
        ''' <summary>
        ''' Counting on from QuickFigures = 32 gives FixedAssets 33, CustomerListDetailed 34,
        ''' SupplierListDetailed 35, InvoiceListDetailed 36 and BankListDetailed 37.
        ''' </summary>
        FixedAssets
        CustomerListDetailed
        SupplierListDetailed
        InvoiceListDetailed
        BankListDetailed
    End Enum

    ''' <summary>
    ''' Runs the whole build before the base class raises Load. OpenReport fills oReport,
    ''' ReportConnect reconnects whatever document and subreports it left, A4 paper is set, and only
    ''' the finished document becomes the viewer's source.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        'This function opens the report, and selects it's relevant details
        If OpenReport() Then
            ' Must follow OpenReport, because several branches replace oReport or open subreports
            ' that ReportConnect has to reach.
            Me.ReportConnect()
            'A4 Page Portrait
            oReport.PrintOptions.PaperSize = CrystalDecisions.Shared.PaperSize.PaperA4
            CrystalReportViewer.ReportSource = oReport
        Else
            ' Has to be set before MyBase.OnLoad below, since that call raises Load and
            ' ReportViewer_Load reads this flag.
            closeForm = True
        End If

        MyBase.OnLoad(e)
    End Sub

    ''' <summary>
    ''' Works in two passes over reportType. The first pass picks a .rpt path or constructs a report
    ''' class; the file is then checked and loaded. The second pass sets parameters, record
    ''' selection, data sources, sorting, grouping and subreports. It returns False only when the
    ''' chosen file is missing. Apart from the margin and brought-forward handlers, exceptions from
    ''' Crystal or from reportParams propagate to OnLoad.
    ''' </summary>
    Public Function OpenReport() As Boolean
        ' All .rpt files are looked up in the executable's folder, and the same folder is passed
        ' to the trial balance and turnover builders.
        Dim reportFolder As String = Application.StartupPath
        Dim bError As Boolean
        ' Collects a Crystal record selection formula. Starting empty lets the helpers test
        ' Trim.Length to decide whether to join with AND.
        Dim strRecSel As String = ""
        'check if the file exists in the run directory,
        'if not return an error message.

        Select Case reportType
            Case eReportType.StockCodesListPerBin
                reportPath = reportFolder & "\StockCodesListPerBin.rpt"

            Case eReportType.StockCodesList
                reportPath = Path.Combine(reportFolder, "StockCodesList.rpt")

            Case eReportType.StockTurnover
                reportPath = reportFolder & "\StockTO.rpt"

            Case eReportType.StockPriceList
                reportPath = Path.Combine(reportFolder, "StockPriceList.rpt")

            Case eReportType.StockValuation
                reportPath = Path.Combine(reportFolder, "StockValuation.rpt")

            Case eReportType.StockReorderList
                reportPath = Path.Combine(reportFolder, "StockReorderList.rpt")

            Case eReportType.StockCodeTables
                reportPath = Path.Combine(reportFolder, "StockCodeTables.rpt")

            Case eReportType.StockAuditTrails
                reportPath = Path.Combine(reportFolder, "StockAuditTrails.rpt")

            Case eReportType.TrialBalanceActive
                reportPath = reportFolder & "\TrialBalanceActive.rpt"

            Case eReportType.TrialBalanceAll
                reportPath = reportFolder & "\TrialBalanceAll.rpt"

            Case eReportType.TradingInvoiceLaser
                reportPath = reportFolder & "\TradingInvoice_Laser.rpt"

            Case eReportType.ServiceInvoiceLaser
                reportPath = reportFolder & "\ServiceInvoice_Laser.rpt"

            Case eReportType.AuditTrails
                reportPath = reportFolder & "\AuditTrailReport.rpt"

            Case eReportType.BankReconciliation
                reportPath = reportFolder & "\BankRec.rpt"

            Case eReportType.VATDetailed
                reportPath = reportFolder & "\DetailedVAT.rpt"

            Case eReportType.VAT100
                reportPath = reportFolder & "\VATReturn100.rpt"

            Case eReportType.VAT101
                reportPath = reportFolder & "\VATReturn101.rpt"

            Case eReportType.VATStatistics
                reportPath = Path.Combine(reportFolder, "VATStatistics.rpt")

            Case eReportType.NominalCodesList
                reportPath = reportFolder & "\NominalCodesList.rpt"

            Case eReportType.Customer_Ledger
                reportPath = reportFolder & "\CustLedger.rpt"

            Case eReportType.Supplier_Ledger
                reportPath = reportFolder & "\SuppLedger.rpt"

            Case eReportType.Customer_Statements
                ' The same PrePrintedStatements setting later shifts the page margins for
                ' statements and remittances.
                If appFinancials.PrePrintedStatements Then
                    reportPath = reportFolder & "\StatementPrePrinted.rpt"
                Else
                    reportPath = reportFolder & "\Statement.rpt"
                End If

            Case eReportType.Supplier_Remittances
                If appFinancials.PrePrintedStatements Then
                    reportPath = reportFolder & "\SupplierRemittancePrePrinted.rpt"
                Else
                    reportPath = reportFolder & "\SupplierRemittance.rpt"
                End If

            ' Report classes are constructed directly, so reportPath stays unset and no file is
            ' checked or loaded for these types.
            Case eReportType.Nominal_Ledger
                oReport = New NominalLedger

            Case eReportType.Customer_History
                oReport = New CustomerHistory

            Case eReportType.Supplier_History
                oReport = New SupplierHistory

            ' Both list types share one report; the second pass sets pfContact and the Customer or
            ' Supplier filter.
            Case eReportType.Customer_List, eReportType.Supplier_List
                oReport = New CustomerList

            Case eReportType.AgedDebtorsCreditors
                oReport = New AgedDebtorsCreditors

            Case eReportType.Turnover
                reportPath = Path.Combine(reportFolder, "Turnover.rpt")

            Case eReportType.TurnoverComplex
                reportPath = Path.Combine(reportFolder, "TurnoverComplex.rpt")

            Case eReportType.NominalControlAccounts
                reportPath = Path.Combine(reportFolder, "NominalControlAccounts.rpt")

            Case eReportType.QuickFigures
                reportPath = Path.Combine(reportFolder, "QuickFiguresReport.rpt")

            Case eReportType.FixedAssets
                reportPath = Path.Combine(reportFolder, "FixedAssets.rpt")

            ' Both detailed lists use one file, told apart by pfContactType in the second pass.
            Case eReportType.CustomerListDetailed, eReportType.SupplierListDetailed
                reportPath = Path.Combine(reportFolder, "ContactListDetailed.rpt")

            Case eReportType.InvoiceListDetailed
                reportPath = Path.Combine(reportFolder, "InvoiceListDetailed.rpt")

        End Select

        If reportPath <> "" Then
            ' A missing file shows its full path and returns False, which makes OnLoad set
            ' closeForm.
            If Not File.Exists(reportPath) Then
                MessageBox.Show("Report not found: " & reportPath, "Report", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End If
            ' Loads into the existing oReport instance. For the active trial balance the loaded
            ' file is then replaced by the builder's report, yet the file must still exist to pass
            ' the check above.
            oReport.Load(reportPath)
        End If

        Select Case reportType
            ' reportParams here: 1 is the bin ID collection, 2 the category code collection, 3 the
            ' filter caption and 4 the group-by value.
            Case eReportType.StockCodesList, eReportType.StockValuation,
                    eReportType.StockReorderList, eReportType.StockPriceList
                oReport.SetParameterValue("pfCompanyName", appFinancials.CurrentCompany.Name)
                oReport.SetParameterValue("pfPrintDate", appFinancials.RunDate)
                ' Only the price list swaps a Nothing filter for None. Because And evaluates both
                ' sides, index 3 must exist in the collection for every type in this branch, even
                ' when its value is Nothing.
                If reportType = eReportType.StockPriceList And reportParams(3) Is Nothing Then
                    oReport.SetParameterValue("pfFilter", "None")
                Else
                    oReport.SetParameterValue("pfFilter", reportParams(3))
                End If
                oReport.SetParameterValue("pfGroupBy", reportParams(4))
                Dim binColl, catColl As Collection
                binColl = reportParams(1)
                catColl = reportParams(2)
                ' Fills strRecSel through ByRef. When the result is not empty, the helper also
                ' writes the same Deleted-prefixed formula to oReport itself.
                Call selectRecsByCatAndBin(strRecSel, binColl, catColl)
                If strRecSel.Trim.Length > 0 Then
                    oReport.RecordSelectionFormula = "({tblStock.Deleted} = False) AND " & strRecSel
                End If

            Case eReportType.StockAuditTrails
                oReport.SetParameterValue("pfCompanyName", appFinancials.CurrentCompany.Name)
                oReport.SetParameterValue("pfPrintDate", appFinancials.RunDate)

            Case eReportType.TrialBalanceActive
                Dim rpt As New Ledger.cLedgerReports
                ' reportParams here: 1 is the range type (0 means no range), 2 and 3 the range
                ' captions, 4 either Date or period mode, and 5 and 6 the range values, passed to
                ' the builder in that order. Each branch replaces oReport with the document built
                ' by TrialBalanceReport, so the parameters below go to that document.
                If reportParams(1) <> 0 Then
                    If reportParams(4) = "Date" Then
                        Dim endDate As New Date
                        Dim startDate As New Date
                        endDate = reportParams(5)
                        startDate = reportParams(6)
                        ' Date mode passes the two dates as culture-dependent short date strings.
                        oReport = (New Ledger.cLedgerReports.TrialBalanceReport(connectionString, reportFolder, _
                                                                                endDate.ToShortDateString(), startDate.ToShortDateString())).Report
                    Else
                        oReport = (New Ledger.cLedgerReports.TrialBalanceReport(connectionString, reportFolder, CInt(reportParams(5)), CInt(reportParams(6)))).Report
                    End If
                Else
                    oReport = (New Ledger.cLedgerReports.TrialBalanceReport(connectionString, reportFolder, 0, 0)).Report
                End If
                oReport.SetParameterValue("pfCompanyName", appFinancials.CurrentCompany.Name)
                oReport.SetParameterValue("pfPrintDate", appFinancials.RunDate)
                oReport.SetParameterValue("pfRangeType", reportParams(1))
                oReport.SetParameterValue("pfRangeStart", reportParams(2))
                oReport.SetParameterValue("pfRangeEnd", reportParams(3))

            Case eReportType.TrialBalanceAll
                oReport.SetParameterValue("pfCompanyName", appFinancials.CurrentCompany.Name)
                oReport.SetParameterValue("pfPrintDate", appFinancials.RunDate)

            ' reportParams here: 1 bins, 2 categories, 3 the filter caption with any Filtered By
            ' prefix removed, 4 group-by, 5 quantity flag, 6 range type, 7 and 8 range captions, 9
            ' and 10 range bounds.
            Case eReportType.StockTurnover
                oReport.SetParameterValue("pfCompanyName", appFinancials.CurrentCompany.Name)
                oReport.SetParameterValue("pfPrintDate", appFinancials.RunDate)
                oReport.SetParameterValue("pfReportTitle", "Turnover Report")
                oReport.SetParameterValue("pfFilter", Replace(reportParams(3), "Filtered By: ", ""))
                oReport.SetParameterValue("pfGroupBy", reportParams(4))
                oReport.SetParameterValue("pfbooQty", reportParams(5))
                oReport.SetParameterValue("pfRangeType", reportParams(6))
                oReport.SetParameterValue("pfRangeStart", reportParams(7))
                oReport.SetParameterValue("pfRangeEnd", reportParams(8))

                Dim binColl, catColl As Collection
                binColl = reportParams(1)
                catColl = reportParams(2)
                Call selectRecsByCatAndBin(strRecSel, binColl, catColl)
                ' Range type 1 limits invoices to the current stock period, 2 to TransDate between
                ' indices 9 and 10, and 3 to PeriodID between 9 and 10; any other value adds no
                ' range. Example: no bins or categories, type 3 and bounds 4 and 6 end as
                ' ({tblStock.Deleted} = False) AND ({tblInvoice.PeriodID} >= 4 AND
                ' {tblInvoice.PeriodID} <= 6), replacing any formula the helper set.
                Select Case reportParams(6)
                    Case 1
                        If strRecSel.Trim.Length > 0 Then
                            strRecSel = strRecSel & " AND "
                        End If
                        strRecSel = strRecSel & "({tblInvoice.PeriodID} = " & appFinancials.CurrentStockPeriodID & ")"
                    Case 2
                        If strRecSel.Trim.Length > 0 Then
                            strRecSel = strRecSel & " AND "
                        End If
                        ' The bounds are inserted as the text of indices 9 and 10 inside
                        ' cdate(#...#). Unlike CrystalDate, their format therefore follows
                        ' whatever string conversion the values get.
                        strRecSel = strRecSel & "({tblInvoice.TransDate} >= cdate(#" & reportParams(9) & "#) AND " & _
                                                "{tblInvoice.TransDate} <= cdate(#" & reportParams(10) & "#))"
                    Case 3
                        If strRecSel.Trim.Length > 0 Then
                            strRecSel = strRecSel & " AND "
                        End If
                        strRecSel = strRecSel & "({tblInvoice.PeriodID} >= " & reportParams(9) & " AND " & _
                                                "{tblInvoice.PeriodID} <= " & reportParams(10) & ")"
                End Select
                If strRecSel.Trim.Length > 0 Then
                    oReport.RecordSelectionFormula = "({tblStock.Deleted} = False) AND " & strRecSel
                End If


            Case eReportType.TradingInvoiceLaser
                oReport.SetParameterValue("pfInvoiceID", InvoiceID)
                oReport.SetParameterValue("pfPrintCaptions", True)

            Case eReportType.ServiceInvoiceLaser
                oReport.SetParameterValue("pfInvoiceID", InvoiceID)
                oReport.SetParameterValue("pfPrintCaptions", True)

            ' reportParams here: 1 statement date, 2 statement balance, 3 nominal balance. Both
            ' subreports filter on nomID, so nominalID must be set. Keeping them in the slots lets
            ' ReportConnect reconnect them.
            Case eReportType.BankReconciliation
                oReport.SetParameterValue("pfCompanyName", appFinancials.CurrentCompany.Name)
                oReport.SetParameterValue("pfPrintDate", appFinancials.RunDate)
                oReport.SetParameterValue("pfReportTitle", "Bank Reconciliation Report - " & accName)
                oReport.SetParameterValue("pfStatementDate", reportParams(1))
                oReport.SetParameterValue("pfStatementBalance", reportParams(2))
                oReport.SetParameterValue("pfNominalBalance", reportParams(3))
                oSubReport1 = oReport.OpenSubreport("Receipts")
                oSubReport1.RecordSelectionFormula = "{qrySelectBankRecsReceipts.NominalID} = " & nomID
                oSubReport2 = oReport.OpenSubreport("Remittances")
                oSubReport2.RecordSelectionFormula = "({qrySelectBankRecsRemittances.NominalID} = " & nomID & ")"

            Case eReportType.AuditTrails
                oReport.SetParameterValue("pfCompanyName", appFinancials.CurrentCompany.Name)
                oReport.SetParameterValue("pfPrintDate", appFinancials.RunDate)
                ' Bound to an in-memory table, so ReportDataSet must hold at least one table for
                ' this type.
                oReport.SetDataSource(ReportDataSet.Tables.Item(0))

            ' reportParams here: 1 company name (taken from the caller rather than
            ' CurrentCompany), 2 title, 3 range type, 4 and 5 range start and end, 6 mode, and for
            ' VAT101 only, 7 the data source. These reports also hide the group tree.
            Case eReportType.VAT100, eReportType.VAT101, eReportType.VATDetailed, eReportType.VATStatistics
                oReport.SetParameterValue("pfCompanyName", reportParams(1))
                oReport.SetParameterValue("pfPrintDate", appFinancials.RunDate)
                oReport.SetParameterValue("pfTitle", reportParams(2))
                oReport.SetParameterValue("pfMode", reportParams(6))
                oReport.SetParameterValue("pfRangeType", reportParams(3))
                oReport.SetParameterValue("pfRangeStart", reportParams(4))
                oReport.SetParameterValue("pfRangeEnd", reportParams(5))
                If reportType = eReportType.VAT101 Then
                    oReport.SetDataSource(reportParameters(7))
                End If
                CrystalReportViewer.DisplayGroupTree = False
                CrystalReportViewer.ShowGroupTreeButton = False

            Case eReportType.NominalCodesList
                oReport.SetParameterValue("pfCompanyName", appFinancials.CurrentCompany.Name)
                oReport.SetParameterValue("pfPrintDate", appFinancials.RunDate)
                oReport.SetParameterValue("pfTitle", "Nominal Code List")

            ' reportParams here: 1 collection of nominal IDs, 2 narratives flag, 3 range type (0
            ' means none), 4 and 5 captions, 6 Date or period mode, 7 and 8 range bounds, 9
            ' detailed flag, 10 show-balance flag.
            Case eReportType.Nominal_Ledger
                Dim dataTab As New DataTable
                oReport.SetParameterValue("pfCompanyName", appFinancials.CurrentCompany.Name)
                oReport.SetParameterValue("pfPrintDate", appFinancials.RunDate)
                oReport.SetParameterValue("pfReportTitle", "Nominal Ledger Report")
                oReport.SetParameterValue("pfbooNarratives", reportParams(2))
                oReport.SetParameterValue("pfRangeType", reportParams(3))
                oReport.SetParameterValue("pfRangeStart", reportParams(4))
                oReport.SetParameterValue("pfRangeEnd", reportParams(5))
                oReport.SetParameterValue("pfDetailed", reportParams(9))
                oReport.SetParameterValue("pfShowBalance", reportParams(10))

                Dim coll As Collection
                Dim trans As Boolean
                Dim boolParams As Boolean
                Dim i As Integer
                coll = reportParams(1)
                ' IDs 5 and 9 give ({tblNominalList.NominalID} = 5 OR {tblNominalList.NominalID} =
                ' 9); an empty collection leaves no ID filter.
                If coll.Count > 0 Then
                    strRecSel = "("
                    For i = 1 To coll.Count
                        If i = 1 Then
                            strRecSel += "{tblNominalList.NominalID} = " & coll(i)
                        Else
                            strRecSel += " OR {tblNominalList.NominalID} = " & coll(i)
                        End If
                    Next
                    strRecSel += ")"
                End If

                ' With a range, the ID filter is wrapped and ANDed with the range, and trans
                ' records which closing form to use. Example: ID 5 and periods 3 to 5 give
                ' (({tblNominalList.NominalID} = 5) AND ({qrySelectNominalLedgerAll.Period} >= 3
                ' AND {qrySelectNominalLedgerAll.Period} <= 5)).
                If reportParams(3) <> 0 Then
                    If strRecSel.Trim.Length > 0 Then
                        strRecSel = "(" & strRecSel & " AND ("
                        trans = True
                    Else
                        strRecSel = "("
                    End If
                    ' Both branches call the same helper and differ only in boolParams. It is True
                    ' for period mode and is reused below to pick how the brought-forward window
                    ' ends.
                    If reportParams(6) = "Date" Then
                        boolParams = False
                        selectRecsNominalLedger(strRecSel, "{qrySelectNominalLedgerAll", boolParams)
                    Else
                        boolParams = True
                        selectRecsNominalLedger(strRecSel, "{qrySelectNominalLedgerAll", boolParams)
                    End If

                    If trans Then
                        strRecSel = strRecSel & "))"
                    Else
                        strRecSel = strRecSel & ")"
                    End If

                    ' The balance brought forward is computed only when index 10 asks for it;
                    ' otherwise dataTab stays an empty table.
                    If reportParams(10) Then
                        'Method to get Balance Brought Forward (Data Table), in a try/catch block
                        dataTab = CalculateBalanceBroughtForward(boolParams)
                    End If

                    ' An empty brought-forward table falls back to the plain nominal code list
                    ' with pfNoBalance True. The table is empty when the balance was not
                    ' requested, when there is no earlier period, or after an error.
                    If dataTab.Rows.Count > 0 Then
                        oReport.SetParameterValue("pfNoBalance", False)
                    Else
                        dataTab = GetNominalCodes()
                        oReport.SetParameterValue("pfNoBalance", True)
                    End If
                    oReport.SetDataSource(dataTab)
                Else
                    ' Without a range there is no brought-forward figure, so pfShowBalance is
                    ' forced off even if index 10 set it on above.
                    dataTab = GetNominalCodes()
                    oReport.SetDataSource(dataTab)
                    oReport.SetParameterValue("pfShowBalance", False)
                    oReport.SetParameterValue("pfNoBalance", True)
                End If

                ' The formula may be empty when no IDs and no range were given, in which case no
                ' extra selection is applied.
                oReport.RecordSelectionFormula = strRecSel

            ' reportParams here: 1 all-transactions flag, 2 use periods rather than dates, 3
            ' contact ID collection, 4 address flag, 5 hide-paid flag. Parameters the chosen mode
            ' does not use receive 0 or a fixed placeholder date, and pfBeginTM and pfEndTM carry
            ' the month containing RunDate.
            Case eReportType.Customer_Ledger
                Dim coll As New Collection
                Dim i As Integer
                oReport.SetParameterValue("pfCompanyName", appFinancials.CurrentCompany.Name)
                oReport.SetParameterValue("pfPrintDate", appFinancials.RunDate)
                oReport.SetParameterValue("pfReportTitle", "Customer Ledger Report")
                oReport.SetParameterValue("pfAddress", reportParams(4))
                oReport.SetParameterValue("pfAllTransactions", reportParams(1))
                oReport.SetParameterValue("pfHidePaid", reportParams(5))
                If reportParams(1) = False Then
                    If reportParams(2) = True Then 'Use Tran Periods
                        oReport.SetParameterValue("pfBeginTP", startPeriod)
                        oReport.SetParameterValue("pfEndTP", endPeriod)
                        oReport.SetParameterValue("pfBeginTM", "01/01/1900")
                        oReport.SetParameterValue("pfEndTM", "01/01/1900")
                        oReport.SetParameterValue("pfUsePeriods", True)
                        ' Replaces strRecSel with a startingPeriod to endingPeriod filter that
                        ' also excludes transactions dated after RunDate.
                        selectRecsLedgerPeriod(strRecSel, "qrySelectSalesInvoiceAll")
                    Else 'Use Tran Dates
                        Dim beginTM, endTM As New Date
                        m_Functions.getStartEndOfCurrentMonth(appFinancials.RunDate, beginTM, endTM)
                        oReport.SetParameterValue("pfBeginTP", 0)
                        oReport.SetParameterValue("pfEndTP", 0)
                        oReport.SetParameterValue("pfBeginTM", beginTM)
                        oReport.SetParameterValue("pfEndTM", endTM)
                        oReport.SetParameterValue("pfUsePeriods", False)
                        selectRecsLedgerDate(strRecSel, "qrySelectSalesInvoiceAll")
                    End If
                Else
                    ' All transactions: no date or period selection is built, so only the contact
                    ' filter below can restrict the rows.
                    Dim beginTM, endTM As New Date
                    m_Functions.getStartEndOfCurrentMonth(appFinancials.RunDate, beginTM, endTM)
                    oReport.SetParameterValue("pfBeginTP", 0)
                    oReport.SetParameterValue("pfEndTP", 0)
                    oReport.SetParameterValue("pfBeginTM", beginTM)
                    oReport.SetParameterValue("pfEndTM", endTM)
                    oReport.SetParameterValue("pfUsePeriods", False)
                End If

                coll = reportParams(3)
                ' Contacts 4 and 7 append ({tblContact.ContactID} = 4 OR {tblContact.ContactID} =
                ' 7), joined by AND when a range filter already exists.
                If coll.Count > 0 Then
                    If strRecSel.Trim.Length > 0 Then
                        strRecSel = strRecSel & " AND ("
                    Else
                        strRecSel = "("
                    End If
                    For i = 1 To coll.Count
                        If i = 1 Then
                            strRecSel += "{tblContact.ContactID} = " & coll(i)
                        Else
                            strRecSel += " OR {tblContact.ContactID} = " & coll(i)
                        End If
                    Next
                    strRecSel += ")"
                End If
                oReport.RecordSelectionFormula = strRecSel

                ' The AgeAnalysis subreport is fed the table built by AgedContactCollection from
                ' RunDate and the connection, rather than a query of its own. Storing it in slot 2
                ' lets ReportConnect reconnect it too.
                oSubReport2 = oReport.OpenSubreport("AgeAnalysis")
                oSubReport2.SetDataSource(New AgedContactCollection(appFinancials.RunDate, _
                                                                    appFinancials.ConnectionBroker()).GetDataTable())
            ' Same parameter layout and filters as the customer ledger, but against
            ' qrySelectPurchaseInvoicesReport. In period mode, pfBeginTP and pfEndTP both receive
            ' the current purchase period, while the record filter still uses startingPeriod and
            ' endingPeriod.
            Case eReportType.Supplier_Ledger
                Dim coll As New Collection
                Dim i As Integer
                oReport.SetParameterValue("pfCompanyName", appFinancials.CurrentCompany.Name)
                oReport.SetParameterValue("pfPrintDate", appFinancials.RunDate)
                oReport.SetParameterValue("pfReportTitle", "Supplier Ledger Report")
                oReport.SetParameterValue("pfAddress", reportParams(4))
                oReport.SetParameterValue("pfAllTransactions", reportParams(1))
                oReport.SetParameterValue("pfHidePaid", reportParams(5))
                If reportParams(1) = False Then
                    If reportParams(2) = True Then 'Use Tran Periods
                        oReport.SetParameterValue("pfBeginTP", appFinancials.CurrentPurchasePeriodID)
                        oReport.SetParameterValue("pfEndTP", appFinancials.CurrentPurchasePeriodID)
                        oReport.SetParameterValue("pfBeginTM", "01/01/1900")
                        oReport.SetParameterValue("pfEndTM", "01/01/1900")
                        oReport.SetParameterValue("pfUsePeriods", True)
                        selectRecsLedgerPeriod(strRecSel, "qrySelectPurchaseInvoicesReport")
                    Else 'Use Tran Dates
                        Dim beginTM, endTM As New Date
                        m_Functions.getStartEndOfCurrentMonth(appFinancials.RunDate, beginTM, endTM)
                        oReport.SetParameterValue("pfBeginTP", 0)
                        oReport.SetParameterValue("pfEndTP", 0)
                        oReport.SetParameterValue("pfBeginTM", beginTM)
                        oReport.SetParameterValue("pfEndTM", endTM)
                        oReport.SetParameterValue("pfUsePeriods", False)
                        selectRecsLedgerDate(strRecSel, "qrySelectPurchaseInvoicesReport")
                    End If
                Else
                    Dim beginTM, endTM As New Date
                    m_Functions.getStartEndOfCurrentMonth(appFinancials.RunDate, beginTM, endTM)
                    oReport.SetParameterValue("pfBeginTP", 0)
                    oReport.SetParameterValue("pfEndTP", 0)
                    oReport.SetParameterValue("pfBeginTM", beginTM)
                    oReport.SetParameterValue("pfEndTM", endTM)
                    oReport.SetParameterValue("pfUsePeriods", False)
                End If

                coll = reportParams(3)
                If coll.Count > 0 Then
                    If strRecSel.Trim.Length > 0 Then
                        strRecSel = strRecSel & " AND ("
                    Else
                        strRecSel = "("
                    End If
                    For i = 1 To coll.Count
                        If i = 1 Then
                            strRecSel += "{tblContact.ContactID} = " & coll(i)
                        Else
                            strRecSel += " OR {tblContact.ContactID} = " & coll(i)
                        End If
                    Next
                    strRecSel += ")"
                End If
                oReport.RecordSelectionFormula = strRecSel

                oSubReport2 = oReport.OpenSubreport("AgeAnalysis")
                oSubReport2.SetDataSource(New AgedContactCollection(appFinancials.RunDate, _
                                                                    appFinancials.ConnectionBroker()).GetDataTable())
            ' reportParams here: 1 DataTable of statement lines, 2 all-transactions flag, 3 use
            ' periods, 4 hide-paid flag. Three modes set the period, date and current-month
            ' parameters; the all-transactions mode passes a wide fixed date window.
            Case eReportType.Customer_Statements
                Dim coll As New Collection
                Dim dataTable As New DataTable

                Dim dateFromMonth, dateToMonth As New Date
                Dim invoices As New cSalesInvoiceList
                Dim pofrom, poto As New cPeriod(connectionString)

                Dim nPeriodId As Integer

                ' In period mode, the current sales period is passed as both pfBeginTP and
                ' pfEndTP.
                nPeriodId = appFinancials.CurrentSalesPeriodID
                m_Functions.getStartEndOfCurrentMonth(appFinancials.RunDate, dateFromMonth, dateToMonth)
                oReport.SetParameterValue("pfPrintDate", appFinancials.RunDate)
                oReport.SetParameterValue("pfCompanyLogo", appFinancials.CompanyLogoStatements)
                oReport.SetParameterValue("pfMsgTM", appFinancials.StatementNarrative)
                oReport.SetParameterValue("pfMsgM1", appFinancials.OneMonthMessage)
                oReport.SetParameterValue("pfMsgM2", appFinancials.TwoMonthMessage)
                oReport.SetParameterValue("pfMsgM3", appFinancials.ThreeMonthMessage)
                oReport.SetParameterValue("pfHidePaid", reportParams(4))
                oReport.SetParameterValue("pfAddressPositionRight", appFinancials.AddressPositionStatements)
                oReport.SetParameterValue("pfAddressID", appFinancials.CurrentCompany.ContactID)


                If reportParams(2) = False Then
                    If reportParams(3) = True Then 'Use Tran Periods
                        oReport.SetParameterValue("pfBeginTP", nPeriodId)
                        oReport.SetParameterValue("pfEndTP", nPeriodId)
                        oReport.SetParameterValue("pfStartPeriod", startPeriod)
                        oReport.SetParameterValue("pfEndPeriod", endPeriod)
                        oReport.SetParameterValue("pfStartDate", "01/01/1900")
                        oReport.SetParameterValue("pfEndDate", "01/01/1900")
                        oReport.SetParameterValue("pfBeginTM", "01/01/1900")
                        oReport.SetParameterValue("pfEndTM", "01/01/1900")
                        oReport.SetParameterValue("pfUsePeriods", True)
                    Else 'Use Tran Dates
                        oReport.SetParameterValue("pfBeginTP", 0)
                        oReport.SetParameterValue("pfEndTP", 0)
                        oReport.SetParameterValue("pfStartPeriod", 0)
                        oReport.SetParameterValue("pfEndPeriod", 0)
                        oReport.SetParameterValue("pfStartDate", startDate)
                        oReport.SetParameterValue("pfEndDate", endDate)
                        oReport.SetParameterValue("pfBeginTM", dateFromMonth)
                        oReport.SetParameterValue("pfEndTM", dateToMonth)
                        oReport.SetParameterValue("pfUsePeriods", False)
                    End If
                Else
                    oReport.SetParameterValue("pfBeginTP", 0)
                    oReport.SetParameterValue("pfEndTP", 0)
                    oReport.SetParameterValue("pfStartPeriod", 0)
                    oReport.SetParameterValue("pfEndPeriod", 0)
                    oReport.SetParameterValue("pfStartDate", "01/01/1900")
                    oReport.SetParameterValue("pfEndDate", "01/01/2300")
                    oReport.SetParameterValue("pfBeginTM", dateFromMonth)
                    oReport.SetParameterValue("pfEndTM", dateToMonth)
                    oReport.SetParameterValue("pfUsePeriods", False)
                End If

                ' For pre-printed stationery, the stored offsets are multiplied by 57, rounded and
                ' added to the report's own margins: a left offset of 2 adds 114. The top offset
                ' is added to the top and subtracted from the bottom, so the printable height is
                ' unchanged. Each margin is clamped at 0, and any exception only shows a message
                ' while loading continues.
                If appFinancials.PrePrintedStatements Then
                    Try
                        Dim oPmOptions As PageMargins = oReport.PrintOptions.PageMargins()
                        oPmOptions.leftMargin = oPmOptions.leftMargin + Math.Round(appFinancials.StatementMarginLeft * 57)
                        If oPmOptions.leftMargin < 0 Then
                            oPmOptions.leftMargin = 0
                        End If
                        oPmOptions.topMargin = oPmOptions.topMargin + Math.Round(appFinancials.StatementMarginTop * 57)
                        If oPmOptions.topMargin < 0 Then
                            oPmOptions.topMargin = 0
                        End If
                        oPmOptions.bottomMargin = oPmOptions.bottomMargin - Math.Round(appFinancials.StatementMarginTop * 57)
                        If oPmOptions.bottomMargin < 0 Then
                            oPmOptions.bottomMargin = 0
                        End If
                        oReport.PrintOptions.ApplyPageMargins(oPmOptions)
                    Catch ex As Exception
                        MessageBox.Show("Invalid Page Margins. Check the Page Margin Setting in Stationery Options", "Print Statements")
                    End Try
                End If

                ' Column 5 of the statement table is rewritten in place: any value containing U/C
                ' becomes On Account before the table is bound.
                dataTable = reportParams(1)
                Dim dr As DataRow
                For Each dr In dataTable.Rows
                    Dim str As String = dr(5)
                    If str.IndexOf("U/C") >= 0 Then
                        dr(5) = "On Account"
                    End If
                Next

                'Company Details 
                oSubReport1 = oReport.OpenSubreport("ContactCompanyDetails.rpt")
                ' OrElse stops at the first true test, so Trim is never called on a Nothing
                ' addressId. An ID that is Nothing, 0 or blank selects the company contact's
                ' addresses by contact only.
                If appFinancials.CurrentCompany.addressId Is Nothing OrElse appFinancials.CurrentCompany.addressId = "0" OrElse appFinancials.CurrentCompany.addressId.Trim.Length = 0 Then
                    oSubReport1.RecordSelectionFormula = "{qrySelectActiveAddresses.ContactID} = " & appFinancials.CurrentCompany.ContactID.ToString

                Else
                    oSubReport1.RecordSelectionFormula = "{qrySelectActiveAddresses.ContactID} = " & appFinancials.CurrentCompany.ContactID.ToString & " AND {qrySelectActiveAddresses.AddressID} = " & appFinancials.CurrentCompany.addressId.ToString
                End If

                ' Opened without a selection formula of its own; keeping it in a slot lets
                ' ReportConnect reconnect it.
                oSubReport2 = oReport.OpenSubreport("ContactContactDetails.rpt")

                oSubReport3 = oReport.OpenSubreport("AgeAnalysis")
                oSubReport3.SetDataSource(New AgedContactCollection(appFinancials.RunDate, _
                                                                    appFinancials.ConnectionBroker()).GetDataTable())
                oReport.SetDataSource(dataTable)

            ' reportParams here: 1 is the DataTable of remittance lines bound as the main data,
            ' and 2 the cRemittanceList kept for the prompt in ReportViewer_Disposed. The margin
            ' shift and company address selection work as for statements.
            Case eReportType.Supplier_Remittances
                Dim dtbl As New DataTable("Remittances")
                oReport.SetParameterValue("pfCompanyLogo", appFinancials.CompanyLogoStatements)
                oReport.SetParameterValue("pfPrintDate", appFinancials.RunDate)

                oReport.SetParameterValue("pfAddressPositionRight", appFinancials.AddressPositionStatements)
                oReport.SetParameterValue("pfAddressID", appFinancials.CurrentCompany.ContactID)

                dtbl = reportParams(1)
                remittanceList = reportParams(2)
                oReport.SetDataSource(dtbl)

                oSubReport1 = oReport.OpenSubreport("ContactCompanyDetails.rpt")

                If appFinancials.PrePrintedStatements Then
                    Try
                        Dim oPmOptions As PageMargins = oReport.PrintOptions.PageMargins()
                        oPmOptions.leftMargin = oPmOptions.leftMargin + Math.Round(appFinancials.StatementMarginLeft * 57)
                        If oPmOptions.leftMargin < 0 Then
                            oPmOptions.leftMargin = 0
                        End If
                        oPmOptions.topMargin = oPmOptions.topMargin + Math.Round(appFinancials.StatementMarginTop * 57)
                        If oPmOptions.topMargin < 0 Then
                            oPmOptions.topMargin = 0
                        End If
                        oPmOptions.bottomMargin = oPmOptions.bottomMargin - Math.Round(appFinancials.StatementMarginTop * 57)
                        If oPmOptions.bottomMargin < 0 Then
                            oPmOptions.bottomMargin = 0
                        End If
                        oReport.PrintOptions.ApplyPageMargins(oPmOptions)
                    Catch ex As Exception
                        MessageBox.Show("Invalid Page Margins. Check the Page Margin Setting in Stationery Options", "Print Remittances")
                    End Try
                End If

                If appFinancials.CurrentCompany.addressId Is Nothing OrElse appFinancials.CurrentCompany.addressId = "0" OrElse appFinancials.CurrentCompany.addressId.Trim.Length = 0 Then
                    oSubReport1.RecordSelectionFormula = "{qrySelectActiveAddresses.ContactID} = " & appFinancials.CurrentCompany.ContactID.ToString

                Else
                    oSubReport1.RecordSelectionFormula = "{qrySelectActiveAddresses.ContactID} = " & appFinancials.CurrentCompany.ContactID.ToString & " AND {qrySelectActiveAddresses.AddressID} = " & appFinancials.CurrentCompany.addressId.ToString
                End If
                oSubReport2 = oReport.OpenSubreport("ContactContactDetails.rpt")

            ' reportParams here: 1 use periods, 2 contact ID collection, 3 range type, 4 and 5
            ' range captions, 6 detail level. The base filter keeps only invoices that have sales
            ' or purchase transactions for the chosen side.
            Case eReportType.Customer_History, eReportType.Supplier_History
                Dim coll As New Collection
                Dim i As Integer
                oReport.SetParameterValue("pfCompanyName", appFinancials.CurrentCompany.Name)
                oReport.SetParameterValue("pfPrintDate", appFinancials.RunDate)
                oReport.SetParameterValue("pfRangeType", reportParams(3))
                oReport.SetParameterValue("pfRangeStart", reportParams(4))
                oReport.SetParameterValue("pfRangeEnd", reportParams(5))
                oReport.SetParameterValue("pfReportDetail", reportParams(6))
                If reportType = eReportType.Customer_History Then
                    oReport.SetParameterValue("pfReportTitle", "Customer History Report")
                    strRecSel = "{tblInvoice.SalesTrans} > 0"
                Else
                    oReport.SetParameterValue("pfReportTitle", "Supplier History Report")
                    strRecSel = "{tblInvoice.PurchTrans} > 0"
                End If
                ' Period mode takes priority. Otherwise the date range applies, unless the start
                ' caption in index 4 reads All Transactions, which leaves only the base filter.
                If reportParams(1) = True Then
                    strRecSel = "(" & strRecSel & ") AND " & _
                                "({tblInvoice.PeriodID} >= " & startPeriod.ToString & _
                                " AND {tblInvoice.PeriodID} <= " & endPeriod.ToString & ")"
                ElseIf Not reportParams(4) = "All Transactions" Then
                    ' For example, customer history with dates gives ({tblInvoice.SalesTrans} > 0)
                    ' AND ({tblInvoice.TransDate} >= cdate(...) AND {tblInvoice.TransDate} <=
                    ' cdate(...)), with each date written by CrystalDate.
                    strRecSel = "(" & strRecSel & ") AND " & _
                                "({tblInvoice.TransDate} >= " & CrystalDate(startDate) & _
                                " AND {tblInvoice.TransDate} <= " & CrystalDate(endDate) & ")"
                End If

                coll = reportParams(2)
                ' The base filter is never empty here, so the contact list is always joined with
                ' AND.
                If coll.Count > 0 Then
                    strRecSel = strRecSel & " AND ("
                    For i = 1 To coll.Count
                        If i = 1 Then
                            strRecSel += "{tblContact.ContactID} = " & coll(i)
                        Else
                            strRecSel += " OR {tblContact.ContactID} = " & coll(i)
                        End If
                    Next
                    strRecSel += ")"
                End If
                oReport.RecordSelectionFormula = strRecSel

            ' reportParams here: 1 is the tblContact field name used both as pfOrder and as the
            ' first group's condition field, and 2 the category collection, whose count becomes
            ' pfCategories.
            Case eReportType.Customer_List, eReportType.Supplier_List
                oReport.SetParameterValue("pfCompanyName", appFinancials.CurrentCompany.Name)
                oReport.SetParameterValue("pfPrintDate", appFinancials.RunDate)
                oReport.SetParameterValue("pfContact", IIf(reportType = eReportType.Customer_List, "Customer", "Supplier"))
                oReport.SetParameterValue("pfOrder", reportParams(1))
                oReport.SetParameterValue("pfCategories", reportParams(2).count)
                ' The group field is looked up by name, so index 1 must name an existing
                ' tblContact field.
                oReport.DataDefinition.Groups.Item(0).ConditionField = oReport.Database.Tables("tblContact").Fields.Item(reportParams(1))
                If reportType = eReportType.CustomerListDetailed Or reportType = eReportType.SupplierListDetailed Then
                    oReport.SetParameterValue("pfContactType", IIf(reportType = eReportType.CustomerListDetailed, "Customer", "Supplier"))
                End If

                ' With categories, the formula becomes the Cat1/Cat2 filter followed by AND and
                ' then the customer or supplier test. Without them, the += lines append to
                ' whatever formula the report already carries.
                If CType(reportParams(2), Collection).Count > 0 Then
                    oReport.RecordSelectionFormula = CategoriesFilter(reportParams(2), "tblBusinessRules") & " AND "
                End If

                If reportType = eReportType.Customer_List Or reportType = eReportType.CustomerListDetailed Then
                    oReport.SetParameterValue("pfReportTitle", "Customer List")
                    oReport.RecordSelectionFormula += "{tblBusinessRules.Customer} = True"
                Else
                    oReport.SetParameterValue("pfReportTitle", "Supplier List")
                    oReport.RecordSelectionFormula += "{tblBusinessRules.Supplier} = True"
                End If
                ' Deleted contacts are always excluded.
                oReport.RecordSelectionFormula += " AND {tblContact.Deleted} = False"

            ' reportParams here: 1 contact kind (used in the title, as pfContact and as a
            ' True-valued column in the filter), 2 minimum turnover, 3 AccountCode or Turnover
            ' ordering, 4 category collection, 5 range type text, 6 and 7 dates, 8 and 9 periods.
            Case eReportType.Turnover, eReportType.TurnoverComplex
                ' Any range type ending in Range, such as Date Range, rebuilds oReport through
                ' TurnoverReport with the dates and periods. The file loaded earlier is therefore
                ' used only for the other range types.
                If Strings.Right(reportParams(5), 5) = "Range" Then
                    Dim sEnd, sStart As String
                    Dim iSPrd, iEPrd As Integer
                    sEnd = reportParams(6)
                    sStart = reportParams(7)
                    iSPrd = reportParams(8)
                    iEPrd = reportParams(9)
                    oReport = (New cContactReports.TurnoverReport(appFinancials.ConnectionBroker, reportFolder, sEnd, sStart, iSPrd, iEPrd)).Report()
                End If
                oReport.SetParameterValue("pfCompanyName", appFinancials.CurrentCompany.Name)
                oReport.SetParameterValue("pfReportTitle", reportParams(1) & " Turnover Report")
                oReport.SetParameterValue("pfPrintDate", appFinancials.RunDate)
                ' Index 3 AccountCode is shown as Account Code; every other value is shown as
                ' Turnover.
                oReport.SetParameterValue("pfOrder", IIf(reportParams(3) = "AccountCode", "Account Code", "Turnover"))
                oReport.SetParameterValue("pfRangeType", reportParams(5))
                If reportType = eReportType.Turnover Then
                    oReport.SetParameterValue("pfContact", reportParams(1))
                    oReport.SetParameterValue("pfCategories", reportParams(4).count)
                Else
                    If Strings.Right(reportParams(5), 5) = "Range" Then
                        If reportParams(5) = "Date Range" Then
                            oReport.SetParameterValue("pfStart", reportParams(6))
                            oReport.SetParameterValue("pfEnd", reportParams(7))
                        Else
                            oReport.SetParameterValue("pfStart", reportParams(8))
                            oReport.SetParameterValue("pfEnd", reportParams(9))
                        End If
                    End If
                End If

                oReport.RecordSelectionFormula = TurnoverFilter(reportParams)
                ' Non-range reports sort qrySelectTurnover on Current Period or Code; range
                ' reports sort qrySelectTurnoverComplex on Turnover or Code. The first sort field
                ' must already exist in the report.
                If Strings.Right(reportParams(5), 5) <> "Range" Then
                    If reportParams(3) = "Turnover" Then
                        oReport.DataDefinition.SortFields.Item(0).Field = CType(oReport.Database.Tables("qrySelectTurnover").Fields("Current Period"), FieldDefinition)
                    Else
                        oReport.DataDefinition.SortFields.Item(0).Field = CType(oReport.Database.Tables("qrySelectTurnover").Fields("Code"), FieldDefinition)
                    End If
                Else
                    If reportParams(3) = "Turnover" Then
                        oReport.DataDefinition.SortFields.Item(0).Field = CType(oReport.Database.Tables("qrySelectTurnoverComplex").Fields("Turnover"), FieldDefinition)
                    Else
                        oReport.DataDefinition.SortFields.Item(0).Field = CType(oReport.Database.Tables("qrySelectTurnoverComplex").Fields("Code"), FieldDefinition)
                    End If
                End If

            ' reportParams here: 1 report type, 2 the Command field name used for grouping, 3 the
            ' sort direction name, 4 category collection. The rows come from AgedContactCollection
            ' as at RunDate, not from a database query.
            Case eReportType.AgedDebtorsCreditors
                oReport.SetParameterValue("pfCompanyName", appFinancials.CurrentCompany.Name)
                oReport.SetParameterValue("pfReportType", reportParams(1))
                oReport.SetParameterValue("pfPrintDate", appFinancials.RunDate)
                oReport.SetParameterValue("pfOrder", reportParams(2))
                oReport.SetParameterValue("pfSort", reportParams(3))
                oReport.SetParameterValue("pfCategories", reportParams(4).Count)
                oReport.SetDataSource(New AgedContactCollection(appFinancials.RunDate, _
                                                                        appFinancials.ConnectionBroker()).GetDataTable())
                ' With no categories, CategoriesFilter returns an empty string, which clears any
                ' selection.
                oReport.RecordSelectionFormula = CategoriesFilter(reportParams(4), "Command")
                oReport.DataDefinition.Groups.Item(0).ConditionField = oReport.Database.Tables("Command").Fields.Item(reportParams(2))
                ' Enum.Parse with this overload is case-sensitive, so index 3 must spell a
                ' SortDirection member name exactly, or an exception is thrown.
                oReport.DataDefinition.SortFields.Item(0).SortDirection = CType( _
                    System.Enum.Parse(GetType(SortDirection), _
                    reportParams(3)), _
                    SortDirection _
                )

            ' Builds a four-column table with one row per control account, in a fixed order. Most
            ' rows take the balance of the account's sub group through NominalControlAccountRow.
            ' The two CASVAT rows take the single account's balance through NominalAccountRow,
            ' which uses a different sign rule.
            Case eReportType.NominalControlAccounts
                Dim dataTab As New DataTable("tblNominalControlAccounts")
                Dim acc As New Codes.cNominalAccount(connectionString)

                dataTab.Columns.Add("Code", GetType(String))
                dataTab.Columns.Add("Account Name", GetType(String))
                dataTab.Columns.Add("Debits", GetType(Double))
                dataTab.Columns.Add("Credits", GetType(Double))

                acc = appFinancials.ControlAccounts.DebtorControlAccount
                dataTab.Rows.Add(NominalControlAccountRow(NominalSubGroupIndex.Debtors_Control, acc.AnalysisCode, acc.Description))

                acc = appFinancials.ControlAccounts.CreditorControlAccount
                dataTab.Rows.Add(NominalControlAccountRow(NominalSubGroupIndex.Creditors_Control, acc.AnalysisCode, acc.Description))

                acc = appFinancials.ControlAccounts.VatNominalAccount
                dataTab.Rows.Add(NominalControlAccountRow(NominalSubGroupIndex.VAT_Suspense, acc.AnalysisCode, acc.Description))

                acc = appFinancials.ControlAccounts.CashInHand
                dataTab.Rows.Add(NominalControlAccountRow(NominalSubGroupIndex.Petty_Cash, acc.AnalysisCode, acc.Description))

                acc = appFinancials.ControlAccounts.ProfitLossAccount
                dataTab.Rows.Add(NominalControlAccountRow(NominalSubGroupIndex.Profit_and_Loss, acc.AnalysisCode, acc.Description))

                acc = appFinancials.ControlAccounts.WorkInProgressTO
                dataTab.Rows.Add(NominalControlAccountRow(NominalSubGroupIndex.Work_to_Be_Invoiced, acc.AnalysisCode, acc.Description))

                acc = appFinancials.ControlAccounts.ContrasSuspenseAccount
                dataTab.Rows.Add(NominalControlAccountRow(NominalSubGroupIndex.Nominal_Suspense, acc.AnalysisCode, acc.Description))

                acc = appFinancials.ControlAccounts.PrepaidExpenses
                dataTab.Rows.Add(NominalControlAccountRow(NominalSubGroupIndex.Prepayments, acc.AnalysisCode, acc.Description))

                acc = appFinancials.ControlAccounts.CASVAT
                dataTab.Rows.Add(NominalAccountRow(appFinancials.ControlAccounts.CASVAT.AccountID, acc.AnalysisCode, acc.Description))

                acc = appFinancials.ControlAccounts.CASVATContra
                dataTab.Rows.Add(NominalAccountRow(appFinancials.ControlAccounts.CASVATContra.AccountID, acc.AnalysisCode, acc.Description))

                acc = appFinancials.ControlAccounts.Accruals
                dataTab.Rows.Add(NominalControlAccountRow(NominalSubGroupIndex.Accruals, acc.AnalysisCode, acc.Description))

                acc = appFinancials.ControlAccounts.PAYECreditor
                dataTab.Rows.Add(NominalControlAccountRow(NominalSubGroupIndex.PAYE, acc.AnalysisCode, acc.Description))

                acc = appFinancials.ControlAccounts.Payroll
                dataTab.Rows.Add(NominalControlAccountRow(NominalSubGroupIndex.Payroll, acc.AnalysisCode, acc.Description))

                oReport.SetDataSource(dataTab)
                oReport.SetParameterValue("pfPrintDate", appFinancials.RunDate)
                oReport.SetParameterValue("pfCompanyName", appFinancials.CurrentCompany.Name)

            ' Builds a two-section summary table whose totals are sums over row index ranges, so
            ' the order of the Rows.Add calls is part of the logic. reportParameters(1) and (2)
            ' supply the stock and work-in-progress figures, used in both sections. Row indices: 0
            ' Turnover, 1 Stocks, 2 Work in Progress, 3 Work Done, 4 Cost of Sales, 5 Gross
            ' Profit, and 6 to 9 the first four current assets.
            Case eReportType.QuickFigures 'Not Required in 1.3
                Dim dataTab As New DataTable("QuickFigures")
                Dim NCL As Double
                Dim bankAndCash As Double
                Dim row As Integer
                Dim startRow As Integer
                Dim description As String
                Dim value As Double

                dataTab.Columns.Add(New DataColumn("Description", GetType(String)))
                dataTab.Columns.Add(New DataColumn("Value", GetType(Double)))
                dataTab.Columns.Add(New DataColumn("Type", GetType(String)))

                value = GroupBalance(NominalSubGroupIndex.Sales_Revenue)
                value = value + GroupBalance(NominalSubGroupIndex.Other_Revenue)
                dataTab.Rows.Add(New Object() {"Turnover", value, "GrossProfitDebit"})
                dataTab.Rows.Add(New Object() {"Stocks", reportParameters(1), "GrossProfitDebit"})
                dataTab.Rows.Add(New Object() {"Work in Progress", reportParameters(2), "GrossProfitDebit"})
                ' Work Done totals rows 0 to 2 inclusive: turnover plus stocks plus work in
                ' progress.
                dataTab.Rows.Add(New Object() {"Work Done", DataRowTotal(dataTab, 0, 2), "GrossProfitDebitTotal"})

                value = GroupBalance(NominalSubGroupIndex.Purchases_Cost_of_Sales)
                value = value + GroupBalance(NominalSubGroupIndex.Expenses)
                value = value + GroupBalance(NominalSubGroupIndex.Work_Done_Creditor)
                dataTab.Rows.Add(New Object() {"Cost of Sales", value, "GrossProfitCredit"})

                ' Gross Profit sums rows 3 and 4, so it is Work Done plus the Cost of Sales figure
                ' as stored.
                dataTab.Rows.Add(New Object() {"Gross Profit", DataRowTotal(dataTab, 3, 4), "GrossProfit"})

                dataTab.Rows.Add(New Object() {"Stocks", reportParameters(1), "CurrentAssets"})
                dataTab.Rows.Add(New Object() {"Work in Progress", reportParameters(2), "CurrentAssets"})
                dataTab.Rows.Add(New Object() {"Debtors Control", -GroupBalance(NominalSubGroupIndex.Debtors_Control), "CurrentAssets"})
                dataTab.Rows.Add(New Object() {"Prepayments", -GroupBalance(NominalSubGroupIndex.Prepayments), "CurrentAssets"})
                ' startRow is the index the next row will take. The optional VAT and bank rows
                ' each advance it, so it ends as the index of Other Current Assets.
                startRow = 10

                ' value keeps this VAT figure until the liabilities section, which reads it again
                ' to place a negative figure as VAT Payable; reassigning value in between would
                ' change that decision.
                value = -GroupBalance(NominalSubGroupIndex.VAT_Suspense)
                If value >= 0 Then
                    dataTab.Rows.Add(New Object() {"VAT Receivable", value, "CurrentAssets"})
                    startRow += 1
                End If

                ' Bank and cash is a current asset when zero or above, and a current liability
                ' when negative.
                bankAndCash = -GroupBalance(NominalSubGroupIndex.Cash_at_Bank)
                bankAndCash -= GroupBalance(NominalSubGroupIndex.Petty_Cash)
                If bankAndCash >= 0 Then
                    dataTab.Rows.Add(New Object() {"Bank and Cash in Hand", bankAndCash, "CurrentAssets"})
                    startRow += 1
                End If

                dataTab.Rows.Add(New Object() {"Other Current Assets", -GroupBalance(NominalSubGroupIndex.Other_Current_Assets), "CurrentAssets"})
                ' Current Assets sums rows 6 to startRow. Example with both optional rows: they
                ' take rows 10 and 11, Other Current Assets takes 12, and this total at 13 sums
                ' rows 6 to 12.
                dataTab.Rows.Add(New Object() {"Current Assets", DataRowTotal(dataTab, 6, startRow), "CurrentAssetsTotal"})

                ' row is the index of the first liability row. startRow + 7 is the index of the
                ' last liability when neither optional liability is added, because six liability
                ' rows always follow; each optional row then adds one.
                row = startRow + 2
                startRow += 7

                If value < 0 Then
                    dataTab.Rows.Add(New Object() {"VAT Payable", value, "CurrentLiabilities"})
                    startRow += 1
                End If

                If bankAndCash < 0 Then
                    dataTab.Rows.Add(New Object() {"Bank and Cash in Hand", bankAndCash, "CurrentLiabilities"})
                    startRow += 1
                End If

                dataTab.Rows.Add(New Object() {"Creditors Control", -GroupBalance(NominalSubGroupIndex.Creditors_Control), "CurrentLiabilities"})

                NCL = -GroupBalance(NominalSubGroupIndex.Accruals)
                NCL -= GroupBalance(NominalSubGroupIndex.Activity_Costs_Direct_Labour)
                dataTab.Rows.Add(New Object() {"Accruals and Deferred Income", NCL, "CurrentLiabilities"})
                dataTab.Rows.Add(New Object() {"PAYE Creditor", GroupBalance(NominalSubGroupIndex.PAYE), "CurrentLiabilities"})
                dataTab.Rows.Add(New Object() {"Payroll Control", GroupBalance(NominalSubGroupIndex.Payroll), "CurrentLiabilities"})
                dataTab.Rows.Add(New Object() {"Finance Leases", GroupBalance(NominalSubGroupIndex.Finance_Leases), "CurrentLiabilities"})

                NCL = -GroupBalance(NominalSubGroupIndex.Other_Current_Liabilities)
                NCL -= GroupBalance(NominalSubGroupIndex.Capital__Other_Reserves)
                dataTab.Rows.Add(New Object() {"Other Current Liabilities", NCL, "CurrentLiabilities"})
                ' Example: VAT payable and a positive bank give startRow 11, Current Assets at 12
                ' and row 13. VAT Payable lands at 13, Creditors to Other Current Liabilities at
                ' 14 to 19, and this total at 20 sums rows 13 to 19.
                dataTab.Rows.Add(New Object() {"Current Liabilities", DataRowTotal(dataTab, row, startRow), "CurrentLiabilitiesTotal"})


                ' row - 1 is the Current Assets total, so the net figure sums that total with
                ' every liability row as stored, not with the Current Liabilities total.
                description = "Net Current Assets"
                ' The caption becomes "Net Current Liabilities" when the net figure sums
                ' below zero, and the same text goes to pfAssetOrLiability.
                If DataRowTotal(dataTab, row - 1, startRow) < 0 Then
                    description = "Net Current Liabilities"
                End If
                dataTab.Rows.Add(New Object() {description, DataRowTotal(dataTab, row - 1, startRow), "NetCurrentAssets"})

                oReport.SetParameterValue("pfPrintDate", appFinancials.RunDate)
                oReport.SetParameterValue("pfCompanyName", appFinancials.CurrentCompany.Name)
                oReport.SetParameterValue("pfAssetOrLiability", description)
                oReport.SetDataSource(dataTab)

            ' reportParams 1 to 3 go to pfCategories, pfBins and pfUnits. The three subreports are
            ' kept in the slots so ReportConnect reconnects them.
            Case eReportType.StockCodeTables
                oReport.SetParameterValue("pfPrintDate", appFinancials.RunDate)
                oReport.SetParameterValue("pfCompanyName", appFinancials.CurrentCompany.Name)

                oReport.SetParameterValue("pfCategories", reportParams(1))
                oReport.SetParameterValue("pfBins", reportParams(2))
                oReport.SetParameterValue("pfUnits", reportParams(3))
                oSubReport1 = oReport.OpenSubreport("StockCategories")
                oSubReport2 = oReport.OpenSubreport("StockBins")
                oSubReport3 = oReport.OpenSubreport("StockUnits")

            ' One row for each nominal account in the Assets group's Fixed_Assets sub group, each
            ' built by DepreciationRow in the column order declared here.
            Case eReportType.FixedAssets
                Dim dataTab As New DataTable("QuickFigures")
                dataTab.Columns.Add(New DataColumn("Description", GetType(String)))
                dataTab.Columns.Add(New DataColumn("Cost", GetType(Double)))
                dataTab.Columns.Add(New DataColumn("Acquisitions", GetType(Double)))
                dataTab.Columns.Add(New DataColumn("Disposals", GetType(Double)))
                dataTab.Columns.Add(New DataColumn("DepreciationBF", GetType(Double)))
                dataTab.Columns.Add(New DataColumn("DepreciationCP", GetType(Double)))

                Dim fn As New Functions.Functions
                Dim accounts As New Codes.cNominalList
                Dim group As String = fn.GetNominalGroupLetter(NominalGroupIndex.Assets)
                Dim subGroup As String = fn.GetNominalSubGroupLetter(NominalSubGroupIndex.Fixed_Assets)

                accounts.Populate(appFinancials.ConnectionBroker, group, subGroup, False)
                Dim account As Codes.cNominalAccount

                For Each account In accounts
                    dataTab.Rows.Add(DepreciationRow(account))
                Next

                oReport.SetParameterValue("pfPrintDate", appFinancials.RunDate)
                oReport.SetParameterValue("pfCompanyName", appFinancials.CurrentCompany.Name)
                oReport.SetDataSource(dataTab)

            ' Bound to the first table of ReportDataSet, which must be set with at least one
            ' table.
            Case eReportType.CustomerListDetailed, eReportType.SupplierListDetailed, _
            eReportType.InvoiceListDetailed
                oReport.SetParameterValue("pfCompanyName", appFinancials.CurrentCompany.Name)
                oReport.SetParameterValue("pfPrintDate", appFinancials.RunDate)
                oReport.SetDataSource(ReportDataSet.Tables.Item(0))
                If reportType = eReportType.CustomerListDetailed Or reportType = eReportType.SupplierListDetailed Then
                    oReport.SetParameterValue("pfContactType", IIf(reportType = eReportType.CustomerListDetailed, "Customer", "Supplier"))
                End If
        End Select
        If bError Then
            Return False
        Else
            Return True
        End If
    End Function

#Region "NCA"

    ''' <summary>
    ''' Returns six values matching the FixedAssets columns. The first is the description; the rest
    ''' are the balances of the Additions, Disposals, Depreciation_Charge, Fixed_Assets and
    ''' Depreciation_Carried_Forward sub groups for the account's NominalSet in the current period's
    ''' year, with the first two negated. Each balance is a separate cNominalAccountBalance query.
    ''' </summary>
    Private Function DepreciationRow(ByVal account As Codes.cNominalAccount) As Object()
        Dim functions As New Functions.Functions()
        Dim nomBal As Codes.cNominalAccountBalance

        Dim nomRate As New Codes.cNominalRate(appFinancials.ConnectionBroker())
        Dim grp As String = functions.GetNominalGroupLetter(NominalGroupIndex.Assets)
        Dim subGrp As String = functions.GetNominalSubGroupLetter(NominalSubGroupIndex.Fixed_Assets)
        Dim row(5) As Object
        Dim periodCurrent As cPeriod
        Dim index As Integer

        periodCurrent = New cPeriod(appFinancials.ConnectionBroker)

        ' With no current nominal period, the year-end period supplies the year. Refresh loads
        ' PeriodYearId for the queries below.
        If appFinancials.CurrentNominalPeriodID = 0 Then
            periodCurrent.PeriodId = periodCurrent.GetYearEndPeriodID()
        Else
            periodCurrent.PeriodId = appFinancials.CurrentNominalPeriodID
        End If
        periodCurrent.Refresh()

        ' InStrRev gives the 1-based start of the last separator, so Substring(0, index - 1) keeps
        ' the text before it: Vehicles - Cost gives 9, and then Vehicles. A description without
        ' the separator is used whole.
        index = InStrRev(account.Description, " - ")
        If index = 0 Then
            row(0) = account.Description
        Else
            row(0) = account.Description.Substring(0, index - 1)
        End If

        nomBal = New Codes.cNominalAccountBalance(appFinancials.ConnectionBroker(), grp, functions.GetNominalSubGroupLetter(NominalSubGroupIndex.Additions), account.NominalSet, periodCurrent.PeriodYearId, False, True)

        row(1) = -nomBal.NomBalance

        nomBal = New Codes.cNominalAccountBalance(appFinancials.ConnectionBroker(), grp, functions.GetNominalSubGroupLetter(NominalSubGroupIndex.Disposals), account.NominalSet, periodCurrent.PeriodYearId, False, False)
        row(2) += -nomBal.NomBalance

        nomBal = New Codes.cNominalAccountBalance(appFinancials.ConnectionBroker(), grp, functions.GetNominalSubGroupLetter(NominalSubGroupIndex.Depreciation_Charge), account.NominalSet, periodCurrent.PeriodYearId, False, False)
        row(3) += nomBal.NomBalance

        nomBal = New Codes.cNominalAccountBalance(appFinancials.ConnectionBroker(), grp, functions.GetNominalSubGroupLetter(NominalSubGroupIndex.Fixed_Assets), account.NominalSet, periodCurrent.PeriodYearId, False, True)
        row(4) = nomBal.NomBalance

        nomBal = New Codes.cNominalAccountBalance(appFinancials.ConnectionBroker(), grp, functions.GetNominalSubGroupLetter(NominalSubGroupIndex.Depreciation_Carried_Forward), account.NominalSet, periodCurrent.PeriodYearId, False, True)
        row(5) = nomBal.NomBalance

        Return row
    End Function

    ''' <summary>
    ''' Adds column 1 of rows startRow to endRow inclusive. value is an untyped Object that starts
    ''' as Nothing, which late-bound addition treats as zero. A range with startRow above endRow
    ''' returns Nothing.
    ''' </summary>
    Private Function DataRowTotal(ByVal dataTable As DataTable, ByVal startRow As Integer, ByVal endRow As Integer) As Object
        Dim value
        Dim row As Integer

        For row = startRow To endRow
            value += dataTable.Rows(row)(1)
        Next

        Return value
    End Function

    ''' <summary>
    ''' Places the sub group's balance by sign: zero or below goes to Debits as a positive amount,
    ''' above zero goes to Credits. Example: -250 gives Debits 250 and Credits 0; 80 gives Debits 0
    ''' and Credits 80.
    ''' </summary>
    Private Function NominalControlAccountRow(ByVal subGroupIndex As NominalSubGroupIndex, ByVal code As String, ByVal accountName As String) As Object()
        Dim row(3) As Object
        Dim balance As Double

        balance = GroupBalance(subGroupIndex)

        row(0) = code
        row(1) = accountName

        If balance <= 0 Then
            row(2) = -balance
            row(3) = 0
        Else
            row(2) = 0
            row(3) = balance
        End If

        Return row

    End Function

    ''' <summary>
    ''' Places a single account's balance by sign the other way round from NominalControlAccountRow,
    ''' and without flipping it: 250 goes to Debits, while -250 stays -250 in Credits. Each
    ''' AccountBalance call runs a fresh balance query, up to two per row.
    ''' </summary>
    Private Function NominalAccountRow(ByVal accountId As Integer, ByVal code As String, ByVal name As String) As Object()
        Dim row(3) As Object

        row(0) = code
        row(1) = name

        If AccountBalance(accountId) >= 0 Then
            row(2) = AccountBalance(accountId)
            row(3) = 0
        Else
            row(2) = 0
            row(3) = AccountBalance(accountId)
        End If

        Return row
    End Function

    ''' <summary>
    ''' Works out the group letter from the sub-group member's name. The text before the first
    ''' underscore, and before any dot, must be a NominalGroupIndex member name, so Sales_Revenue
    ''' needs a group member named Sales, or Enum.Parse throws. The balance then comes from
    ''' cNominalSubGroups for that group and sub-group letter pair.
    ''' </summary>
    Private Function GroupBalance(ByVal subGroupIndex As NominalSubGroupIndex) As Double
        Dim functions As New Functions.Functions()
        Dim groupS As String
        Dim subGroupS As String
        Dim sCodes As New Codes.cNominalSubGroups(appFinancials.ConnectionBroker)

        groupS = subGroupIndex.ToString

        groupS = groupS.Split("_"c)(0)
        groupS = groupS.Split("."c)(0)

        groupS = functions.GetNominalGroupLetter(CInt(System.Enum.Parse(GetType(NominalGroupIndex), groupS)))
        subGroupS = functions.GetNominalSubGroupLetter(subGroupIndex)

        Return sCodes.GetBalance(groupS, subGroupS)
    End Function

    ''' <summary>
    ''' Balance of one nominal account; the overload below also takes a period year.
    ''' </summary>
    Private Function AccountBalance(ByVal accountId As Integer) As Double
        Dim balance As New Codes.cNominalAccountBalance(appFinancials.ConnectionBroker, accountId)
        Return balance.NomBalance
    End Function

    Private Function AccountBalance(ByVal accountId As Integer, ByVal periodYearId As Integer) As Double
        Dim balance As New Codes.cNominalAccountBalance(appFinancials.ConnectionBroker, accountId, periodYearId)
        Return balance.NomBalance
    End Function


    ''' <summary>
    ''' Categories A and B on table T give ({T.Cat1} = 'A' OR {T.Cat2} = 'A' OR {T.Cat1} = 'B' OR
    ''' {T.Cat2} = 'B'). An empty collection gives an empty string, and values go between single
    ''' quotes as they are.
    ''' </summary>
    Private Function CategoriesFilter(ByVal categories As Collection, ByVal tableName As String) As String
        Dim filter As New Text.StringBuilder()
        Dim index As Integer

        If categories.Count = 0 Then
            Return ""
        End If

        filter.Append("(")

        For index = 1 To categories.Count
            If index > 1 Then
                filter.Append(" OR ")
            End If
            filter.Append("{" & tableName & ".Cat1} = '" & categories(index) & "'")
            filter.Append(" OR {" & tableName & ".Cat2} = '" & categories(index) & "'")
        Next

        filter.Append(")")

        Return filter.ToString()
    End Function

    ''' <summary>
    ''' Starts with the contact-kind column equal to True, then adds an OR list of categories
    ''' matched on Cat1 or Cat2, and ends with a minimum-turnover test. For non-range types the
    ''' range type text itself is the compared column of qrySelectTurnover; for range types it is
    ''' the Turnover column of qrySelectTurnoverComplex. Example: kind K, minimum 100, no categories
    ''' and range type R give ({qrySelectTurnover.K} = True) AND ({qrySelectTurnover.R} &gt;= 100).
    ''' </summary>
    Private Function TurnoverFilter(ByVal parameters As Collection) As String
        Dim sbFilter As New StringBuilder

        Dim sourceTable As String
        ' The source table is chosen from the reportParams field rather than the parameters
        ' argument; both are the same collection when called from OpenReport.
        If Strings.Right(reportParams(5), 5) = "Range" Then
            sourceTable = "qrySelectTurnoverComplex"
        Else
            sourceTable = "qrySelectTurnover"
        End If

        sbFilter.Append("({" & sourceTable & "." & parameters(1) & "} = True)")

        If parameters(4).Count > 0 Then
            Dim nIndex As Integer
            For nIndex = 1 To parameters(4).Count
                If nIndex = 1 Then
                    sbFilter.Append(" AND (")
                Else
                    sbFilter.Append(" OR ")
                End If

                sbFilter.Append("{" & sourceTable & ".Cat1} = '" & parameters(4)(nIndex) & "'")
                sbFilter.Append(" OR {" & sourceTable & ".Cat2} = '" & parameters(4)(nIndex) & "'")
            Next
            sbFilter.Append(")")
        End If

        If Strings.Right(parameters(5), 5) <> "Range" Then
            sbFilter.Append(" AND ({qrySelectTurnover." & parameters(5) & "} >= " & parameters(2) & ")")
        Else
            sbFilter.Append(" AND ({qrySelectTurnoverComplex.Turnover} >= " & parameters(2) & ")")
        End If

        Return sbFilter.ToString
    End Function

#End Region ' NCA

    ''' <summary>
    ''' The main document and each subreport slot are reconnected. A slot still holding its
    ''' initial unloaded ReportDocument has an empty FilePath and is skipped.
    ''' </summary>
    Public Sub ReportConnect()
        Dim reportTables As Tables = oReport.Database.Tables
        ConnectEachReport(reportTables)
        If oSubReport1.FilePath <> "" Then
            reportTables = oSubReport1.Database.Tables
            ConnectEachReport(reportTables)
        End If
        If oSubReport2.FilePath <> "" Then
            reportTables = oSubReport2.Database.Tables
            ConnectEachReport(reportTables)
        End If
        If oSubReport3.FilePath <> "" Then
            reportTables = oSubReport3.Database.Tables
            ConnectEachReport(reportTables)
        End If
    End Sub

    ''' <summary>
    ''' Each table's existing LogOnInfo receives the same fresh ConnectionInfo, whose only field set
    ''' here is ServerName.
    ''' </summary>
    Private Sub ConnectEachReport(ByVal AllReportTables As Tables)
        Dim connInfo As New ConnectionInfo
        Dim logOnInfo As TableLogOnInfo
        Dim serverName As String
        Dim reportTable As Table

        For Each reportTable In AllReportTables
            If m_IsXMLDataSet Then
                serverName = m_XMLpath
            Else
                ' InStrRev returns the 1-based start of the last Source=. As a 0-based index, that
                ' position plus 6 is the first character after the equals sign, so Data Source=X
                ' yields everything after it, including any later semicolon-separated parts.
                ' Without Source= the call returns 0, and the first six characters are dropped.
                serverName = connectionString.Substring(InStrRev(connectionString, "Source=") + 6)
            End If
            connInfo.ServerName = serverName
            logOnInfo = reportTable.LogOnInfo
            logOnInfo.ConnectionInfo = connInfo
            reportTable.ApplyLogOnInfo(logOnInfo)
        Next
    End Sub

    ''' <summary>
    ''' A date as a Crystal cdate(year, month, day), whatever the culture.
    ''' </summary>
    Friend Shared Function CrystalDate(ByVal value As Date) As String
        ' Month and day are written as plain numbers without leading zeros: month 3, day 7 of year
        ' Y gives cdate(Y, 3, 7).
        Return "cdate(" & value.Year & ", " & value.Month & ", " & value.Day & ")"
    End Function

    ''' <summary>
    ''' Keeps rows dated from startingDate to endingDate and never after RunDate.
    ''' </summary>
    Private Sub selectRecsLedgerDate(ByRef recordSelection As String, ByVal query As String)
        ' Assigns rather than appends, so callers build this first and add other filters after it.
        recordSelection = "(({" & query & ".TransDate} >= " & CrystalDate(startDate) & _
                            ") AND ({" & query & ".TransDate} <= " & CrystalDate(endDate) & _
                            ") AND {" & query & ".TransDate} <= " & CrystalDate(appFinancials.RunDate) & ")"
    End Sub

    ''' <summary>
    ''' Replaces the text with an inclusive startingPeriod to endingPeriod test, plus the same
    ''' RunDate cap on TransDate.
    ''' </summary>
    Private Sub selectRecsLedgerPeriod(ByRef recordSelection As String, ByVal query As String)
        recordSelection = "((({" & query & ".PeriodID} >= " & startPeriod.ToString & ") AND ({" & query & ".PeriodID} <= " & endPeriod.ToString & _
                            ")) AND {" & query & ".TransDate} <= " & CrystalDate(appFinancials.RunDate) & ")"
    End Sub

    ''' <summary>
    ''' Keeps rows in the startingDate to endingDate window dated no later than RunDate. It also
    ''' keeps rows whose BaseTotalGross minus BasePaid is not zero, and rows whose table TransDate
    ''' falls in the fixed window up to endingDate.
    ''' </summary>
    Private Sub selectRecsStatementDate(ByRef recordSelection As String, ByVal query As String, ByVal table As String)
        recordSelection = "((({" & query & ".TransDate} >= " & CrystalDate(startDate) & _
                            ") AND ({" & query & ".TransDate} <= " & CrystalDate(endDate) & _
                            ")) AND {" & query & ".TransDate} <= " & CrystalDate(appFinancials.RunDate) & " OR ((({" & query & ".BaseTotalGross} - {" & query & _
                            ".BasePaid}) <> 0) OR ({" & table & ".TransDate} >= cdate(" & """" & "01/01/1900" & """" & ") AND {" & table & ".TransDate} <= " & _
                            CrystalDate(endDate) & ")))"
    End Sub

    ''' <summary>
    ''' The period counterpart: the window is startingPeriod to endingPeriod, and the open-item
    ''' alternative tests the table's PeriodID from 1 to endingPeriod.
    ''' </summary>
    Private Sub selectRecsStatementPeriod(ByRef recordSelection As String, ByVal query As String, ByVal table As String)
        recordSelection = "((({" & query & ".PeriodID} >= " & startPeriod.ToString & ") AND ({" & query & ".PeriodID} <= " & endPeriod.ToString & ")) AND {" & query & ".TransDate} <= " & CrystalDate(appFinancials.RunDate) & " OR ((({" & query & ".BaseTotalGross} - {" & query & _
                            ".BasePaid}) <> 0) OR ({" & table & ".PeriodID} >= 1 AND {" & table & ".PeriodID} <= " & endPeriod.ToString & ")))"
    End Sub

    ''' <summary>
    ''' Appends to the text already built. query must begin with an opening brace, since only the
    ''' field name and closing brace are added here. In period mode, indices 7 and 8 are inserted as
    ''' raw text.
    ''' </summary>
    Private Sub selectRecsNominalLedger(ByRef recordSelection As String, ByVal query As String, ByVal periods As Boolean)
        If periods = True Then
            recordSelection = recordSelection + query & ".Period} >= " & reportParams(7) & " AND " & query & ".Period} <= " & reportParams(8)
        Else
            Dim dateStart, dateEnd As New Date
            ' In date mode reportParams(7) and (8) must convert to Date.
            dateStart = reportParams(7)
            dateEnd = reportParams(8)
            recordSelection = recordSelection & query & ".TransDate} >= " & CrystalDate(dateStart) & " AND " & query & ".TransDate} <= " & CrystalDate(dateEnd)
        End If

    End Sub

    ''' <summary>
    ''' Fills a table from qrySelectNominalLedgerBalanceDateRange over the window from the first
    ''' period's start to just before the report range. When GetEndDates returns the minimum date,
    ''' there is no earlier window and an empty table is returned. Errors show a message and also
    ''' return an empty table, which OpenReport treats as no balance.
    ''' </summary>
    Private Function CalculateBalanceBroughtForward(ByVal periods As Boolean) As DataTable
        Dim dataTable As New DataTable
        Dim start, endDate As DateTime

        Try
            start = GetFirstPeriodStartDate()
            endDate = GetEndDates(periods, start)

            If endDate <> Nothing Then
                Dim sqlConnection As New OleDb.OleDbConnection(connectionString)
                Dim sqlCmd As New OleDb.OleDbCommand("qrySelectNominalLedgerBalanceDateRange", sqlConnection)
                Dim sqlAdapt As OleDb.OleDbDataAdapter

                sqlCmd.CommandType = CommandType.StoredProcedure
                sqlCmd.Parameters.Add("pdtDateStart", start)
                sqlCmd.Parameters.Add("pdtDateEnd", endDate)
                sqlAdapt = New OleDb.OleDbDataAdapter(sqlCmd)
                sqlAdapt.Fill(dataTable)
                sqlConnection.Close()
            End If

            Return dataTable
        Catch ex As Exception
            MessageBox.Show("Cannot calculate Balance Brought Forward.", "Nominal Ledger", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return New DataTable
        End Try

    End Function

    ''' <summary>
    ''' Supplies the nominal code rows used when no brought-forward balances are available; on error
    ''' it shows a message and returns an empty table.
    ''' </summary>
    Private Function GetNominalCodes() As DataTable
        Dim dtTemp As New DataTable

        Try
            Dim sqlConnection As New OleDb.OleDbConnection(connectionString)
            Dim sqlCmd As New OleDb.OleDbCommand("qrySelectNominalLedgerForReport", sqlConnection)
            Dim sqlAdapt As OleDb.OleDbDataAdapter

            sqlCmd.CommandType = CommandType.StoredProcedure
            sqlAdapt = New OleDb.OleDbDataAdapter(sqlCmd)
            sqlAdapt.Fill(dtTemp)
            sqlConnection.Close()

            Return dtTemp
        Catch ex As Exception
            MessageBox.Show("Cannot create balances brought forward.", "Nominal Ledger", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return New DataTable
        End Try

    End Function

    ''' <summary>
    ''' Period mode: a range starting at period 1 has nothing before it, so the minimum date is
    ''' kept; otherwise the end date of the period whose ID is one less is used. Date mode: the day
    ''' before the range start, unless that is on or before the first period's start. For example, a
    ''' range starting the day after the first period begins yields the minimum date.
    ''' </summary>
    Private Function GetEndDates(ByVal periods As Boolean, ByVal firstPeriodStartDate As Date) As Date
        Dim objPeriod As New cPeriod(connectionString)
        Dim endDate As DateTime = DateTime.MinValue

        If (periods) Then
            If Not reportParams(7) = 1 Then
                endDate = objPeriod.GetPeriodEndDate(reportParams(7) - 1)
            End If
        Else
            endDate = Convert.ToDateTime(reportParams(7)).AddDays(-1)
            If endDate <= firstPeriodStartDate Then
                endDate = DateTime.MinValue
            End If
        End If

        Return endDate
    End Function

    ''' <summary>
    ''' Delegates to cPeriod; the call overwrites the minimum-date initial value.
    ''' </summary>
    Private Function GetFirstPeriodStartDate() As DateTime
        Dim objPeriod As New cPeriod(connectionString)
        Dim startDate As DateTime = DateTime.MinValue

        startDate = objPeriod.GetFirstPeriodStartDate()

        Return startDate

    End Function

    ''' <summary>
    ''' Appends the bin list to any incoming text, then ANDs the category list. Example: bins 2 and
    ''' 3 with category A give (({tblBin.BinID} = 2 OR {tblBin.BinID} = 3) AND ({refStockCats.Code}
    ''' = 'A')).
    ''' </summary>
    Private Sub selectRecsByCatAndBin(ByRef recordSelection As String, ByVal binColl As Collection, ByVal catColl As Collection)
        Dim i As Integer
        Dim binsAndCategories As Boolean

        If binColl.Count > 0 Then
            recordSelection = recordSelection & "("
            For i = 1 To binColl.Count
                If i = 1 Then
                    recordSelection += "{tblBin.BinID} = " & binColl(i)
                Else
                    recordSelection += " OR {tblBin.BinID} = " & binColl(i)
                End If
            Next
            recordSelection = recordSelection & ")"
        End If

        If catColl.Count > 0 Then
            If recordSelection.Trim.Length > 0 Then
                ' When bins are already present, binsAndCategories records that an extra outer parenthesis
                ' was opened and must be closed.
                recordSelection = "(" & recordSelection & " AND ("
                binsAndCategories = True
            Else
                recordSelection = recordSelection & "("
            End If

            For i = 1 To catColl.Count
                If i = 1 Then
                    recordSelection += "{refStockCats.Code} = '" & catColl(i) & "'"
                Else
                    recordSelection += " OR {refStockCats.Code} = '" & catColl(i) & "'"
                End If
            Next

            If binsAndCategories Then
                recordSelection = recordSelection & "))"
            Else
                recordSelection = recordSelection & ")"
            End If
        End If

        ' The helper applies the formula itself, and the stock branches in OpenReport may later
        ' overwrite it.
        If recordSelection.Trim.Length > 0 Then
            oReport.RecordSelectionFormula = "({tblStock.Deleted} = False) AND " & recordSelection
        End If

    End Sub

    ''' <summary>
    ''' Handler for the shared close event. It closes the parent form only when the windows manager
    ''' reports it as the active generic form, so other open viewers stay open; with no manager it
    ''' does nothing.
    ''' </summary>
    Public Sub CloseReport()
        If Not m_oForms Is Nothing Then
            If m_oForms.ActiveGenericForm Is Me.ParentForm Then
                Me.ParentForm.Close()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs while MyBase.OnLoad raises Load, and disposes the control here if OpenReport failed.
    ''' Otherwise every direct child control gets the report viewer help topic from the help file
    ''' beside the executable, and the group tree is hidden.
    ''' </summary>
    Private Sub ReportViewer_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not closeForm Then
            Dim ctl As System.Windows.Forms.Control
            HelpProvider1.HelpNamespace = System.Windows.Forms.Application.StartupPath & "\bkhelp.chm"
            For Each ctl In Me.Controls
                HelpProvider1.SetHelpKeyword(ctl, "report_viewer.htm")
                HelpProvider1.SetHelpNavigator(ctl, System.Windows.Forms.HelpNavigator.Topic)
            Next ctl

            Me.CrystalReportViewer.Zoom(1)
            Me.CrystalReportViewer.DisplayGroupTree = False
        Else
            Me.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Handles every disposal, including one forced by a failed load, so the remittance prompt can
    ''' appear even when no report was shown; remittanceList is then Nothing and nothing is updated.
    ''' </summary>
    Private Sub ReportViewer_Disposed(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Disposed
        ' Unsubscribing to events to avoid memory leak
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnCloseAuditTrailsReport, AddressOf CloseReport

        If Me.reportType = eReportType.Supplier_Remittances Then
            ' Answering Yes marks every listed remittance as Printed and changed, then saves them
            ' all with one Update call.
            If MessageBox.Show("Would you like to delete the printed remittances?", "Delete Remittances", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                If Not remittanceList Is Nothing Then
                    Dim remittance As New cRemittance
                    For Each remittance In remittanceList
                        remittance.Printed = True
                        remittance.HasChanged = True
                    Next
                    remittanceList.Update()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Marks a drill as handled, which stops the viewer's own drill, whenever any loaded subreport
    ''' slot has no saved data. Slots still holding their unloaded documents do not count.
    ''' </summary>
    Private Sub CrystalReportViewer_Drill(ByVal source As Object, ByVal e As CrystalDecisions.Windows.Forms.DrillEventArgs) Handles CrystalReportViewer.Drill
        If oSubReport1.IsLoaded = True Then
            If oSubReport1.HasSavedData = False Then
                e.Handled = True
            End If
        End If

        If oSubReport2.IsLoaded = True Then
            If oSubReport2.HasSavedData = False Then
                e.Handled = True
            End If
        End If

        If oSubReport3.IsLoaded = True Then
            If oSubReport3.HasSavedData = False Then
                e.Handled = True
            End If
        End If
    End Sub
End Class
