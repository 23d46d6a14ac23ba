' Builds the report options window for one report type and turns the user's choices into an
' ordered parameter collection for a ReportViewer. Setting setFormType builds the tree nodes and
' the option panels that type needs, and shows the matching group in the OrderBy panel. Selecting
' a tree node brings its panel to the front; every panel fills pnlOptions. On OK, the report type
' chooses which panels are read, the order in which values go into reportParams, and the viewer
' report type and window title. For statements and remittances, the data is loaded and filtered
' into a DataTable here, and the window reports "Nothing to report." when no rows remain.
Imports BRAROZO.SME.Reports.UI.Win
Public Class ReportSelectOptions

	''' <summary>
	''' The designer call only builds the fixed controls. The tree nodes and option panels are added
	''' later, when setFormType is set.
	''' </summary>
	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

	End Sub

#Region "var 'n prop"
    ''' <summary>
    ''' Holds the manager that opens the report window. If nothing assigns it through
    ''' WindowsManager, cmdOK_Click creates one on first use.
    ''' </summary>
    Private m_oForms As Financials.Win.WinManager.finWindowsManager
    ''' <summary>The windows manager used for creating the forms</summary>
    Property WindowsManager() As Financials.Win.WinManager.finWindowsManager
        Get
            Return m_oForms
        End Get
        Set(ByVal Value As Financials.Win.WinManager.finWindowsManager)
            m_oForms = Value
        End Set
    End Property

    ''' <summary>
    ''' The engine supplies the connection string, current sales and purchase periods, run date, and
    ''' the master lists used to look up contact codes. Each option panel gets this reference when
    ''' it is created.
    ''' </summary>
    Private appBookkeeping As Financials.BusinessLogic.appEngine
    Private connectionString As String
    ''' <summary>
    ''' Set this before setFormType. The panels built during setFormType receive whatever
    ''' appBookkeeping holds at that moment. Setting Nothing leaves the previous connectionString in
    ''' place.
    ''' </summary>
    Public Property setAppEngine() As Financials.BusinessLogic.appEngine
        Get
            Return appBookkeeping
        End Get
        Set(ByVal Value As Financials.BusinessLogic.appEngine)
            appBookkeeping = Value
            If Not appBookkeeping Is Nothing Then
                connectionString = appBookkeeping.ConnectionBroker
            End If
        End Set
    End Property
    Private formType As ReportType
    ''' <summary>
    ''' Setting the type has side effects. It adds nodes to TreeView1 and panels to pnlOptions, so
    ''' it should be set once per window, after setAppEngine.
    ''' </summary>
    Public Property setFormType() As ReportType
        Get
            Return formType
        End Get
        Set(ByVal Value As ReportType)
            formType = Value
            ' This must run before the Select below. SetupTreeNodes creates OrderByChoices, and
            ' the Select reads its groups.
            SetupTreeNodes()

            ' Only list, aged and turnover types create an OrderBy panel, and only those types are
            ' handled here. For each one, exactly one of the three groups is left visible.
            Select Case formType
                Case ReportType.Aged_Debtors, ReportType.Aged_Creditors
                    OrderByChoices.grpAged.Visible = True
                    OrderByChoices.grpList.Visible = False
                    OrderByChoices.grpTurnover.Visible = False

                Case ReportType.Cust_List, ReportType.Supp_List, ReportType.Cust_List_Detailed, ReportType.Supp_List_Detailed
                    OrderByChoices.grpAged.Visible = False
                    OrderByChoices.grpList.Visible = True
                    OrderByChoices.grpTurnover.Visible = False

                Case ReportType.Sales_Turnover, ReportType.Purchase_Turnover
                    OrderByChoices.grpAged.Visible = False
                    OrderByChoices.grpList.Visible = False
                    OrderByChoices.grpTurnover.Visible = True
            End Select
        End Set
    End Property

    'Treeview keys'
    Private Const KEY_ORDER_NODE As String = "Order By"
    ''' <summary>
    ''' Each node's text is one of these constants. TreeView1_AfterSelect matches the selected
    ''' node's text against them to pick the panel. KEY_TURNOVER_NODE is also sent as a sort value
    ''' in the turnover parameters.
    ''' </summary>
    Private Const KEY_DATE_NODE As String = "Select Date Range"
    Private Const KEY_TURNOVER_NODE As String = "Turnover"
    Private Const KEY_CONTACT_NODE As String = "Select Contacts"
    Private Const KEY_CAT_NODE As String = "Select Categories"

    'TreeViews
    Dim OrderByNode As New TreeNode(KEY_ORDER_NODE)
    Dim DateRangeNode As New TreeNode(KEY_DATE_NODE)
    Dim TurnoverNode As New TreeNode(KEY_TURNOVER_NODE)
    Dim ContactSelectNode As New TreeNode(KEY_CONTACT_NODE)
    Dim CategorySelectNode As New TreeNode(KEY_CAT_NODE)

    Private m_Functions As New Functions.Functions


    'Panel controls'
    Private OrderByChoices As OrderBy
    ''' <summary>
    ''' Only the panels that SetupTreeNodes creates for the current report type are set. The others
    ''' stay Nothing, and cmdOK_Click reads only the ones its type created.
    ''' </summary>
    Private DateRangeChoices As DateSelector
    Private TurnoverChoices As TurnoverOptions
    Private ContactChoices As SelectContacts
    Private CategoryChoices As ContactCategories

#End Region

#Region " Private Procedures "

    ''' <summary>
    ''' Each report type adds its items to reportParams in a fixed order, and the viewer reads them
    ''' by position. Collections are 1-based. Adding with Nothing for key, before and after appends
    ''' without a key, the same as a single-argument Add. Changing the order for one type means
    ''' changing what the viewer expects at each position.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click

        Dim catColl As New Collection
        Dim contactColl As New Collection
        Dim reportParams As New Collection

        Dim RepView As ReportViewer
        Dim bByPeriods As Boolean
        Dim dtblFromDates As DataTable
        Dim noneToReport As Boolean


        ' The fallback manager is built on the form three ParentForm steps up. This works only
        ' when the window is hosted that deep, so set WindowsManager otherwise.
        If m_oForms Is Nothing Then m_oForms = New Financials.Win.WinManager.finWindowsManager(Me.ParentForm.ParentForm.ParentForm)

        Select Case formType
            ' For Cust_Ledger with Current Period chosen, the order is: 1 False, 2 True (by
            ' periods), 3 contacts, 4 show address, 5 hide paid. Cust_History with a period range
            ' gets: 1 True, 2 contacts, 3 report type number, 4 start text, 5 end text, 6
            ' "Detailed" or "Summary".
            Case ReportType.Cust_Ledger, ReportType.Supp_Ledger, ReportType.Cust_History, ReportType.Supp_History
                RepView = New ReportViewer
                ' Both dates and both periods are copied to the viewer in every branch. bByPeriods
                ' then tells the report which pair to use.
                RepView.startingDate = DateRangeChoices.StartingDate
                RepView.endingDate = DateRangeChoices.EndingDate
                ' Current Period ignores the period boxes and uses the engine's current period.
                ' Customer types take the sales period and supplier types take the purchase
                ' period.
                If DateRangeChoices.rbCurrent.Checked Then
                    If formType = ReportType.Cust_Ledger Or formType = ReportType.Cust_Statement Or formType = ReportType.Cust_History Then
                        RepView.startingPeriod = appBookkeeping.CurrentSalesPeriodID
                        RepView.endingPeriod = appBookkeeping.CurrentSalesPeriodID
                    Else
                        RepView.startingPeriod = appBookkeeping.CurrentPurchasePeriodID
                        RepView.endingPeriod = appBookkeeping.CurrentPurchasePeriodID
                    End If
                    bByPeriods = True
                    ' Ledgers get a leading flag before the period flag. For the current period
                    ' that flag is always False; for other choices it follows rbAll (below).
                    ' History reports get no such flag, so their items start one place earlier.
                    If formType = ReportType.Cust_Ledger Or formType = ReportType.Supp_Ledger Then reportParams.Add((False), Nothing, Nothing, Nothing)
                Else
                    ' Only Period Range counts as by-periods here. Date Range and All both send
                    ' False. All is told apart by the separate rbAll flag, which only the ledgers
                    ' get.
                    If DateRangeChoices.rbPeriodRange.Checked = True Then bByPeriods = True Else bByPeriods = False
                    RepView.startingPeriod = DateRangeChoices.StartingPeriod
                    RepView.endingPeriod = DateRangeChoices.EndingPeriod
                    If formType = ReportType.Supp_Remiitance Or formType = ReportType.Cust_Ledger Or formType = ReportType.Supp_Ledger Or formType = ReportType.Cust_Statement Then
                        If DateRangeChoices.rbAll.Checked Then
                            reportParams.Add((True), Nothing, Nothing, Nothing)
                        Else
                            reportParams.Add((False), Nothing, Nothing, Nothing)
                        End If
                    End If
                End If

                ' This item follows the optional leading flag. So for ledgers bByPeriods is item
                ' 2, and for histories it is item 1.
                reportParams.Add((bByPeriods), Nothing, Nothing, Nothing)
                CreateContactCollection(contactColl)
                reportParams.Add((contactColl), Nothing, Nothing, Nothing)

                ' History reports get their trailing items from DateRangeChoices and the Detailed
                ' or Summary choice. Ledgers get the address and hide-paid checkboxes instead.
                If formType = ReportType.Cust_History Or formType = ReportType.Supp_History Then
                    'put in items for customer history
                    reportParams.Add((DateRangeChoices.reportTypeNumber), Nothing, Nothing, Nothing)
                    Dim sStartDate As String
                    Dim sEndDate As String
                    ' GetRangeDesc fills both strings through ByRef arguments. When the end text
                    ' comes back Nothing, an empty string is sent, so the item count stays fixed.
                    DateRangeChoices.GetRangeDesc(sStartDate, sEndDate)
                    reportParams.Add((sStartDate), Nothing, Nothing, Nothing)
                    If sEndDate Is Nothing Then
                        reportParams.Add((""))
                    Else
                        reportParams.Add((sEndDate))
                    End If
                    If ContactChoices.rbDetailed.Checked Then
                    reportParams.Add(("Detailed"), Nothing, Nothing, Nothing)
                    Else : reportParams.Add(("Summary"), Nothing, Nothing, Nothing)
                    End If
                ElseIf formType = ReportType.Cust_Ledger Or formType = ReportType.Supp_Ledger Then
                    reportParams.Add((ContactChoices.chkAddress.Checked))
                    reportParams.Add((DateRangeChoices.chkHidePaid.Checked))
                End If


            ' Statements are loaded and filtered before the viewer is created. If filtering leaves
            ' no invoices, no viewer is made and the "Nothing to report." message is shown
            ' instead.
            Case ReportType.Cust_Statement

                Dim si As BRAROZO.SME.Invoice.cSalesInvoiceList
                Dim dateStart As DateTime
                Dim dateEnd As DateTime
                Dim iEndPeriod As Integer
                Dim iStartPeriod As Integer

                si = New BRAROZO.SME.Invoice.cSalesInvoiceList
                ' The start and end of the run date's month are written into dateStart and
                ' dateEnd. This branch does not read them afterwards.
                m_Functions.getStartEndOfCurrentMonth(appBookkeeping.RunDate, dateStart, dateEnd)
                ' There are three ways to load. Period Range or Current loads by period numbers,
                ' Date Range loads by dates, and All uses the overload with True.
                If Not DateRangeChoices.rbAll.Checked Then
                    If DateRangeChoices.rbPeriodRange.Checked Or DateRangeChoices.rbCurrent.Checked Then
                        ' If both period boxes are 0, for example when Current is chosen and the
                        ' boxes were never filled, both ends fall back to the current sales
                        ' period. For example, with a current period of 7, periods 7 to 7 are
                        ' loaded.
                        If DateRangeChoices.StartingPeriod = 0 And DateRangeChoices.EndingPeriod = 0 Then
                            iStartPeriod = appBookkeeping.CurrentSalesPeriodID
                            iEndPeriod = appBookkeeping.CurrentSalesPeriodID
                        Else
                            iStartPeriod = DateRangeChoices.StartingPeriod
                            iEndPeriod = DateRangeChoices.EndingPeriod
                        End If
                        si.Populate(connectionString, appBookkeeping.RunDate, iStartPeriod, iEndPeriod)
                    Else
                        si.Populate(connectionString, appBookkeeping.RunDate, DateRangeChoices.StartingDate, DateRangeChoices.EndingDate)
                    End If
                Else
                    si.Populate(True, connectionString)
                End If

                ' The contact list is built after loading and applied in CreateStatementDataSet.
                ' An empty collection means every customer is kept.
                CreateContactCollection(contactColl)

                dtblFromDates = New DataTable
                ' Besides filling the table, this removes rejected invoices from si, so si and the
                ' table end up holding the same invoices.
                CreateStatementDataSet(dtblFromDates, si, contactColl)

                If dtblFromDates.Rows.Count > 0 Then
                    RepView = New ReportViewer
                    ' Statement order is: 1 the invoice table, 2 the All flag, 3 by-periods, 4
                    ' hide paid.
                    reportParams.Add((dtblFromDates))
                    RepView.startingDate = DateRangeChoices.StartingDate
                    RepView.endingDate = DateRangeChoices.EndingDate
                    ' Current Period sends False for All and True for by-periods. In this case the
                    ' periods sent to the viewer are the current sales period, not the period
                    ' boxes.
                    If DateRangeChoices.rbCurrent.Checked Then
                        RepView.startingPeriod = appBookkeeping.CurrentSalesPeriodID
                        RepView.endingPeriod = appBookkeeping.CurrentSalesPeriodID
                        bByPeriods = True
                        reportParams.Add((False))
                    Else
                        If DateRangeChoices.rbPeriodRange.Checked = True Then bByPeriods = True Else bByPeriods = False
                        RepView.startingPeriod = DateRangeChoices.StartingPeriod
                        RepView.endingPeriod = DateRangeChoices.EndingPeriod
                        If DateRangeChoices.rbAll.Checked Then
                            reportParams.Add((True))
                        Else
                            reportParams.Add((False))
                        End If
                    End If
                    reportParams.Add((bByPeriods))
                    reportParams.Add((DateRangeChoices.chkHidePaid.Checked))
                Else
                    noneToReport = True
                End If


            ' Remittances are always loaded for the month containing the run date. The contact
            ' list is the only user filter, and the panel has no date range.
            Case ReportType.Supp_Remiitance
                Dim suppRemittances As New BRAROZO.SME.Invoice.cRemittanceList
                Dim dateStart As DateTime
                Dim dateEnd As DateTime

                CreateContactCollection(contactColl)

                ' dateStart and dateEnd are filled from the run date through ByRef arguments, and
                ' they bound the remittances loaded on the next line.
                m_Functions.getStartEndOfCurrentMonth(appBookkeeping.RunDate, dateStart, dateEnd)
                suppRemittances.Populate(connectionString, dateStart, dateEnd)

                dtblFromDates = New DataTable("Remittances")

                ' Remittance order is: 1 the table, 2 the remittance list that was filtered with
                ' it.
                CreateRemittanceDataTable(dtblFromDates, suppRemittances, contactColl)
                If dtblFromDates.Rows.Count > 0 Then
                    RepView = New ReportViewer
                    reportParams.Add((dtblFromDates))
                    ' CreateRemittanceDataTable filtered this list in step with the table, so both
                    ' hold the same remittances in the same order.
                    reportParams.Add((suppRemittances))
                Else
                    noneToReport = True
                End If

            ' List order is: 1 "Code" or "Name" for sorting, 2 category codes. An empty category
            ' collection results from Select All.
            Case ReportType.Cust_List, ReportType.Supp_List, ReportType.Cust_List_Detailed, ReportType.Supp_List_Detailed
                RepView = New ReportViewer
                If OrderByChoices.rbCode.Checked = True Then
                    reportParams.Add(("Code"), Nothing, Nothing, Nothing)
                Else
                    reportParams.Add(("Name"), Nothing, Nothing, Nothing)
                End If
                CreateCategoryCollection(catColl)
                reportParams.Add((catColl), Nothing, Nothing, Nothing)

            ' Aged order is: 1 "Debtor" or "Creditor", 2 sort column, 3 sort direction, 4
            ' categories. The title later reuses item 1.
            Case ReportType.Aged_Debtors, ReportType.Aged_Creditors
                RepView = New ReportViewer

                If formType = ReportType.Aged_Creditors Then
                    reportParams.Add(("Creditor"), Nothing, Nothing, Nothing)
                Else
                    reportParams.Add(("Debtor"), Nothing, Nothing, Nothing)
                End If
                ' The sort column is the first checked option in this order. If none of the
                ' earlier options is checked, the sort falls to "MonthThreePlus".
                If OrderByChoices.rbCodeAged.Checked Then
                    reportParams.Add(("Code"), Nothing, Nothing, Nothing)
                ElseIf OrderByChoices.rbNameAged.Checked Then
                    reportParams.Add(("Name"), Nothing, Nothing, Nothing)

                ElseIf OrderByChoices.rbBalance.Checked Then
                    reportParams.Add(("Current"), Nothing, Nothing, Nothing)
                ElseIf OrderByChoices.rbCurrentPeriod.Checked Then
                    reportParams.Add(("ThisMonth"), Nothing, Nothing, Nothing)
                ElseIf OrderByChoices.rb1Period.Checked Then
                    reportParams.Add(("MonthOne"), Nothing, Nothing, Nothing)
                ElseIf OrderByChoices.rb2Period.Checked Then
                    reportParams.Add(("MonthTwo"), Nothing, Nothing, Nothing)
                Else : reportParams.Add(("MonthThreePlus"), Nothing, Nothing, Nothing)

                End If
                ' Only the exact text "Ascending" sorts ascending. Any other combo text, including
                ' an empty one, gives "DescendingOrder".
                If OrderByChoices.cmbSort.Text = "Ascending" Then
                    reportParams.Add(("AscendingOrder"), Nothing, Nothing, Nothing)
                Else : reportParams.Add(("DescendingOrder"), Nothing, Nothing, Nothing)
                End If

                CreateCategoryCollection(catColl)
                reportParams.Add((catColl))

            ' Turnover order is: 1 "Customer" or "Supplier", 2 minimum value, 3 sort key, 4
            ' categories, 5 period label, and for ranges 6 start date, 7 end date, 8 start period,
            ' 9 end period.
            Case ReportType.Sales_Turnover, ReportType.Purchase_Turnover
                RepView = New ReportViewer
                'turnover
                With TurnoverChoices

                    If formType = ReportType.Sales_Turnover Then
                        reportParams.Add(("Customer"), Nothing, Nothing, Nothing)
                    Else
                        reportParams.Add(("Supplier"), Nothing, Nothing, Nothing)
                    End If
                    ' The minimum value is sent as the raw text box contents. No parsing or check
                    ' happens here.
                    reportParams.Add((.txtMinValue.Text), Nothing, Nothing, Nothing)
                    If OrderByChoices.rbCodeTurnover.Checked Then
                        reportParams.Add(("AccountCode"), Nothing, Nothing, Nothing)
                    Else
                        ' Sorting by anything other than account code sends the node text
                        ' "Turnover" as the sort key.
                        reportParams.Add((KEY_TURNOVER_NODE), Nothing, Nothing, Nothing)
                    End If
                    CreateCategoryCollection(catColl)
                    reportParams.Add((catColl), Nothing, Nothing, Nothing)

                    ' Both the panel's own radio buttons and its embedded DateSelector can choose
                    ' Current or All. The first matching test sets the label.
                    If .rbCurrentPeriod.Checked Or .DateSelector1.rbCurrent.Checked Then
                        reportParams.Add(("Current Period"), Nothing, Nothing, Nothing)
                    ElseIf .rbTY.Checked Then
                        reportParams.Add(("Current Year"), Nothing, Nothing, Nothing)
                    ElseIf .rbLY.Checked Then
                        reportParams.Add(("Last Year"), Nothing, Nothing, Nothing)
                    ElseIf .rbAT.Checked Or .DateSelector1.rbAll.Checked Then
                        reportParams.Add(("All Time"), Nothing, Nothing, Nothing)

                    ElseIf .rbDateRange.Checked Then
                        ' Both range kinds add four more items in the same date, date, period,
                        ' period order. The report therefore always finds dates at items 6 and 7
                        ' and periods at items 8 and 9.
                        If .DateSelector1.rbDateRange.Checked Then
                            reportParams.Add(("Date Range"), Nothing, Nothing, Nothing)
                            reportParams.Add((.DateSelector1.dateStart.Text), Nothing, Nothing, Nothing) 'Start date
                            reportParams.Add((.DateSelector1.dateEnd.Text), Nothing, Nothing, Nothing)   'End date
                            ' A date range sends fixed period bounds 0 and 32000 after the two
                            ' dates.
                            reportParams.Add((0), Nothing, Nothing, Nothing)   'Start Period
                            reportParams.Add((32000), Nothing, Nothing, Nothing) 'end period
                        Else
                            'period range
                            reportParams.Add(("Period Range"), Nothing, Nothing, Nothing)
                            ' A period range sends fixed date texts before the two period combo
                            ' texts.
                            reportParams.Add(("01/01/1900")) 'Start date
                            reportParams.Add(("01/01/9999"))   'End date
                            reportParams.Add((.DateSelector1.cmbPeriodStart.Text))   'Start Period
                            reportParams.Add((.DateSelector1.cmbPeriodEnd.Text)) 'end period
                        End If
                    End If
                End With
        End Select
        ' noneToReport is set only by the statement and remittance cases. Every other type reaches
        ' here with a viewer already created.
        If Not noneToReport Then
            RepView.reportParameters = reportParams
            ' The viewer gets the same engine, so it uses the same connection and current periods
            ' as the choices made here.
            RepView.setAppEngine = appBookkeeping

            ' Each report type maps to one viewer report type and one window title. All windows
            ' are opened with the same tab and duplicate settings.
            Select Case formType
                Case ReportType.Cust_Ledger
                    RepView.nReportType = ReportViewer.eReportType.Customer_Ledger
                    m_oForms.CreateForm(RepView, "Generic", "Sales Ledger", Financials.Win.WinManager.GenericForm.genTabs.Advanced, Financials.Win.WinManager.GenericForm.genTabs.ShowAllTabs, "NO GUID", SME.DuplicateFormTypes.None)
                Case ReportType.Supp_Ledger
                    RepView.nReportType = ReportViewer.eReportType.Supplier_Ledger
                    m_oForms.CreateForm(RepView, "Generic", "Purchase Ledger", Financials.Win.WinManager.GenericForm.genTabs.Advanced, Financials.Win.WinManager.GenericForm.genTabs.ShowAllTabs, "NO GUID", SME.DuplicateFormTypes.None)
                Case ReportType.Cust_Statement
                    RepView.nReportType = ReportViewer.eReportType.Customer_Statements
                    m_oForms.CreateForm(RepView, "Generic", "Sales Statement", Financials.Win.WinManager.GenericForm.genTabs.Advanced, Financials.Win.WinManager.GenericForm.genTabs.ShowAllTabs, "NO GUID", SME.DuplicateFormTypes.None)
                Case ReportType.Supp_Remiitance
                    RepView.nReportType = ReportViewer.eReportType.Supplier_Remittances
                    m_oForms.CreateForm(RepView, "Generic", "Purchase Remittance", Financials.Win.WinManager.GenericForm.genTabs.Advanced, Financials.Win.WinManager.GenericForm.genTabs.ShowAllTabs, "NO GUID", SME.DuplicateFormTypes.None)
                Case ReportType.Cust_History
                    RepView.nReportType = ReportViewer.eReportType.Customer_History
                    m_oForms.CreateForm(RepView, "Generic", "Customer History", Financials.Win.WinManager.GenericForm.genTabs.Advanced, Financials.Win.WinManager.GenericForm.genTabs.ShowAllTabs, "NO GUID", SME.DuplicateFormTypes.None)

                Case ReportType.Supp_History
                    RepView.nReportType = ReportViewer.eReportType.Supplier_History
                    m_oForms.CreateForm(RepView, "Generic", "Supplier History", Financials.Win.WinManager.GenericForm.genTabs.Advanced, Financials.Win.WinManager.GenericForm.genTabs.ShowAllTabs, "NO GUID", SME.DuplicateFormTypes.None)
                Case ReportType.Cust_List
                    RepView.nReportType = ReportViewer.eReportType.Customer_List
                    m_oForms.CreateForm(RepView, "Generic", "Customer List", Financials.Win.WinManager.GenericForm.genTabs.Advanced, Financials.Win.WinManager.GenericForm.genTabs.ShowAllTabs, "NO GUID", SME.DuplicateFormTypes.None)

                Case ReportType.Supp_List
                    RepView.nReportType = ReportViewer.eReportType.Supplier_List
                    m_oForms.CreateForm(RepView, "Generic", "Supplier List", Financials.Win.WinManager.GenericForm.genTabs.Advanced, Financials.Win.WinManager.GenericForm.genTabs.ShowAllTabs, "NO GUID", SME.DuplicateFormTypes.None)


                ' The detailed lists reuse the plain list titles and differ only by report type.
                ' The title starts as "Supplier List" and changes only for customers.
                Case ReportType.Cust_List_Detailed, ReportType.Supp_List_Detailed
                    Dim sListTitle As String = "Supplier List"
                    If formType = ReportType.Cust_List_Detailed Then
                        RepView.nReportType = ReportViewer.eReportType.CustomerListDetailed
                        sListTitle = "Customer List"
                    Else
                        RepView.nReportType = ReportViewer.eReportType.SupplierListDetailed
                    End If
                    m_oForms.CreateForm(RepView, "Generic", sListTitle, Financials.Win.WinManager.GenericForm.genTabs.Advanced, Financials.Win.WinManager.GenericForm.genTabs.ShowAllTabs, "NO GUID", SME.DuplicateFormTypes.None)
                Case ReportType.Sales_Turnover, ReportType.Purchase_Turnover
                    ' Collections are 1-based. Item 5 is the period label added in the turnover case, after
                    ' the contact type, minimum value, sort key and category list. "Date Range"
                    ' and "Period Range" both end in "Range" and pick the range report. Keep those
                    ' labels and that order in step.
                    If Strings.Right(CStr(reportParams.Item(5)), 5) = "Range" Then
                        RepView.nReportType = ReportViewer.eReportType.TurnoverComplex
                    Else
                        RepView.nReportType = ReportViewer.eReportType.Turnover
                    End If
                    m_oForms.CreateForm(RepView, "Generic", "Turnover", Financials.Win.WinManager.GenericForm.genTabs.Advanced, Financials.Win.WinManager.GenericForm.genTabs.ShowAllTabs, "NO GUID", SME.DuplicateFormTypes.None)
                ' Aged debtors and creditors share one viewer report type.
                Case ReportType.Aged_Debtors, ReportType.Aged_Creditors
                    RepView.nReportType = ReportViewer.eReportType.AgedDebtorsCreditors
                    ' Both aged reports use the AgedDebtorsCreditors report type. Debtor or creditor is
                    ' told apart only by item 1 ("Debtor" or "Creditor"), which also gives the
                    ' title, e.g. "Aged Creditor".
                    m_oForms.CreateForm(RepView, "Generic", "Aged " & CStr(reportParams.Item(1)), Financials.Win.WinManager.GenericForm.genTabs.Advanced, Financials.Win.WinManager.GenericForm.genTabs.ShowAllTabs, "NO GUID", SME.DuplicateFormTypes.None)
            End Select
        Else
            ' The empty-result message gives a title only for statements and remittances, the two
            ' cases that can set noneToReport.
            Dim sTitle As String
            Select Case formType
                Case ReportType.Cust_Statement
                    sTitle = "Statement Report"
                Case ReportType.Supp_Remiitance
                    sTitle = "Remittance Report"
            End Select
            MessageBox.Show("Nothing to report.", sTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
        ' The options window closes whether a report window was opened or the empty-result message
        ' was shown.
        Me.Close()
    End Sub

    ''' <summary>
    ''' Cancel closes the window without building any parameters.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Each report type gets the nodes and panels that cmdOK_Click reads for it. Each Add*Options
    ''' call docks a new panel into pnlOptions, and the panel added last is on top until a node is
    ''' selected.
    ''' </summary>
    Private Sub SetupTreeNodes()
        Select Case formType

            ' Ledgers and statements hide transactions in the date panel. Histories use the same
            ' two panels but keep the default.
            Case ReportType.Cust_Ledger, ReportType.Cust_Statement, ReportType.Supp_Ledger
                TreeView1.Nodes.AddRange(New System.Windows.Forms.TreeNode() {DateRangeNode, ContactSelectNode})

                AddDateRangeOptions()
                AddContactOptions()
                ' HideTransactions is set after AddDateRangeOptions, because that call replaces
                ' DateRangeChoices with a new panel.
                DateRangeChoices.HideTransactions = True

            Case ReportType.Cust_History, ReportType.Supp_History
                TreeView1.Nodes.AddRange(New System.Windows.Forms.TreeNode() {DateRangeNode, ContactSelectNode})

                AddDateRangeOptions()
                AddContactOptions()

            Case ReportType.Supp_Remiitance
                TreeView1.Nodes.AddRange(New System.Windows.Forms.TreeNode() {ContactSelectNode})

                AddContactOptions()


            ' These types have no date or contact panel. Their parameters come only from the
            ' OrderBy and category choices.
            Case ReportType.Cust_List, ReportType.Supp_List, ReportType.Aged_Debtors, ReportType.Aged_Creditors, ReportType.Cust_List_Detailed, ReportType.Supp_List_Detailed
                TreeView1.Nodes.AddRange(New System.Windows.Forms.TreeNode() {OrderByNode, CategorySelectNode})

                AddOrderByOptions()
                AddCategoryOptions()

            ' Turnover adds its own panel first, so its node is first in the tree, and Load
            ' selects it.
            Case ReportType.Sales_Turnover, ReportType.Purchase_Turnover
                TreeView1.Nodes.AddRange(New System.Windows.Forms.TreeNode() {TurnoverNode, OrderByNode, CategorySelectNode})

                AddTurnoverOptions()
                AddOrderByOptions()
                AddCategoryOptions()

        End Select
    End Sub


    ''' <summary>
    ''' The OrderBy panel has no engine or type setting. setFormType then chooses which of its
    ''' groups is visible.
    ''' </summary>
    Private Sub AddOrderByOptions()
        OrderByChoices = New OrderBy
        OrderByChoices.Dock = DockStyle.Fill
        pnlOptions.Controls.Add(OrderByChoices)
    End Sub

    ''' <summary>
    ''' The date panel gets the engine to fill its period lists. cmdOK_Click reads its dates,
    ''' periods and radio buttons.
    ''' </summary>
    Private Sub AddDateRangeOptions()
        DateRangeChoices = New DateSelector
        DateRangeChoices.setAppEngine = appBookkeeping
        DateRangeChoices.Dock = DockStyle.Fill
        pnlOptions.Controls.Add(DateRangeChoices)
    End Sub

    Private Sub AddTurnoverOptions()
        TurnoverChoices = New TurnoverOptions
        TurnoverChoices.setAppEngine = appBookkeeping
        TurnoverChoices.Dock = DockStyle.Fill
        pnlOptions.Controls.Add(TurnoverChoices)
    End Sub

    ''' <summary>
    ''' The contact panel is told the report type before it gets the engine, so it knows which
    ''' contacts to list.
    ''' </summary>
    Private Sub AddContactOptions()
        ContactChoices = New SelectContacts
        ContactChoices.setFormType = formType
        ContactChoices.setAppEngine = appBookkeeping
        ContactChoices.Dock = DockStyle.Fill
        pnlOptions.Controls.Add(ContactChoices)
    End Sub

    ''' <summary>
    ''' ReportUse is set before the engine and contact type. Those are what the category grid is
    ''' listed from.
    ''' </summary>
    Private Sub AddCategoryOptions()
        CategoryChoices = New ContactCategories
        CategoryChoices.ReportUse = True
        CategoryChoices.setAppEngine = appBookkeeping
        ' Each type that creates a category panel is in one of the two groups: sales, debtors and
        ' customer lists get customer categories, and the others get supplier categories.
        Select Case formType
            Case ReportType.Cust_List, ReportType.Sales_Turnover, ReportType.Aged_Debtors, ReportType.Cust_List_Detailed
                CategoryChoices.setContactType = ContactCategories.ContactType.Customer
            Case ReportType.Supp_List, ReportType.Purchase_Turnover, ReportType.Aged_Creditors, ReportType.Supp_List_Detailed
                CategoryChoices.setContactType = ContactCategories.ContactType.Supplier
        End Select

        ' Like every panel, it fills pnlOptions and sits on top of the others until a node brings
        ' another panel forward.
        CategoryChoices.Dock = DockStyle.Fill
        pnlOptions.Controls.Add(CategoryChoices)
    End Sub

    ''' <summary>
    ''' Adds the contact IDs ticked in the grid. Nothing is added when Print All is chosen; the
    ''' filters in CreateRemittanceDataTable and CreateStatementDataSet treat an empty collection
    ''' as all contacts.
    ''' </summary>
    Private Sub CreateContactCollection(ByRef ContactColl As Collection)
        Dim gridRow As Infragistics.Win.UltraWinGrid.UltraGridRow
        Dim oRow As Object
        ' Only grid rows whose Selected cell text, trimmed and upper-cased, equals "TRUE" count.
        ' For example, " true " is picked, while "False" or an empty cell is skipped.
        If Not ContactChoices.rbPrintAll.Checked Then

            For Each gridRow In ContactChoices.ContactSearchAndSelect1.ListContacts1.grdContactList.Rows
                If gridRow.Cells.Item("Selected").Text.Trim.ToUpper = "TRUE" Then
                    oRow = gridRow
                    ' oRow is declared Object, so ListObject.ContactID is resolved at run time.
                    ContactColl.Add(oRow.ListObject.ContactID)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Adds the code of each ticked category. When Select All is checked, catColl is left empty.
    ''' </summary>
    Private Sub CreateCategoryCollection(ByRef catColl As Collection)
        Dim treeGridRow As Infragistics.Win.UltraWinGrid.UltraGridRow
        Dim sCategoryCode As String
        ' A row counts as ticked by the same trimmed, case-insensitive "TRUE" test used for
        ' contacts.
        If Not CategoryChoices.chkSelectAll.Checked Then
            For Each treeGridRow In CategoryChoices.grdCategories.Rows
                If treeGridRow.Cells.Item("Selected").Text.Trim.ToUpper = "TRUE" Then
                    ' The code is taken from the grid's data source at the row's Index. This
                    ' relies on the grid rows staying in the same order as the cCategoryList
                    ' items.
                    sCategoryCode = CType(CType(CategoryChoices.grdCategories.DataSource, SME.Codes.cCategoryList).Item(treeGridRow.Index), SME.Codes.cCategoryCode).Code
                    catColl.Add(sCategoryCode)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Selecting a node shows its panel by bringing it in front of the other filled panels. Nodes
    ''' whose panel was not created for this report type do nothing.
    ''' </summary>
    Private Sub TreeView1_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect

        ' The match is on the node text, which is the KEY constant the node was created with, so
        ' renaming a constant changes both sides together.
        Select Case TreeView1.SelectedNode.Text
            Case KEY_ORDER_NODE
                If Not OrderByChoices Is Nothing Then OrderByChoices.BringToFront()
            Case KEY_DATE_NODE
                If Not DateRangeChoices Is Nothing Then DateRangeChoices.BringToFront()
            Case KEY_TURNOVER_NODE
                If Not TurnoverChoices Is Nothing Then TurnoverChoices.BringToFront()
            Case KEY_CONTACT_NODE
                If Not ContactChoices Is Nothing Then ContactChoices.BringToFront()
            Case KEY_CAT_NODE
                If Not CategoryChoices Is Nothing Then CategoryChoices.BringToFront()
        End Select

    End Sub


    ''' <summary>
    ''' Each control still in the form's Controls collection is disposed when the form itself is
    ''' disposed.
    ''' </summary>
    Private Sub ReportSelectOptions_Disposed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        For Each c As Control In Me.Controls
            c.Dispose()
            c = Nothing
        Next
    End Sub

    ''' <summary>
    ''' Load sets up help and tree images, then titles the window and selects the first node for the
    ''' report type. setFormType must already have run so the nodes exist.
    ''' </summary>
    Private Sub ReportSelectOptions_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Set context sensitive help
        HelpProvider1.HelpNamespace = Application.StartupPath & "\bkhelp.chm"
        ' Only the form's direct child controls get the help keyword. Controls inside the panels
        ' are not reached by this loop.
        For Each c As System.Windows.Forms.Control In Me.Controls
            HelpProvider1.SetHelpKeyword(c, "report_criteria.htm")
            HelpProvider1.SetHelpNavigator(c, HelpNavigator.TableOfContents)
        Next

        ' Image 0 is the closed image and image 1 is the open image. This matches ImageIndex 0 for
        ' nodes that are not selected and SelectedImageIndex 1 for the selected node.
        ImageList1.Images.Add(SME.Financials.Win.Tools.Images.Image(SME.Financials.Win.Tools.ImageName.Closed))
        ImageList1.Images.Add(SME.Financials.Win.Tools.Images.Image(SME.Financials.Win.Tools.ImageName.Open))

        TreeView1.ImageList = ImageList1
        TreeView1.ImageIndex = 0
        TreeView1.SelectedImageIndex = 1
        TreeView1.ShowPlusMinus = False
        TreeView1.ShowLines = False

        'Set Tree start nodes'
        Select Case formType
            ' Setting SelectedNode raises AfterSelect, which brings that node's panel to the
            ' front. The window therefore opens on the first panel cmdOK_Click reads for the type.
            Case ReportType.Aged_Creditors
                Me.Text = "Aged Creditors, Report Options"
                TreeView1.SelectedNode = OrderByNode
            Case ReportType.Aged_Debtors
                Me.Text = "Aged Debtors, Report Options"
                TreeView1.SelectedNode = OrderByNode
            Case ReportType.Cust_History
                Me.Text = "Customer History, Report Options"
                TreeView1.SelectedNode = DateRangeNode
            Case ReportType.Cust_Ledger
                Me.Text = "Customer Ledger, Report Options"
                TreeView1.SelectedNode = DateRangeNode
            Case ReportType.Cust_List
                Me.Text = "Customer List, Report Options"
                TreeView1.SelectedNode = OrderByNode

            Case ReportType.Cust_List_Detailed
                Me.Text = "Customer List Detailed, Report Options"
                TreeView1.SelectedNode = OrderByNode

            Case ReportType.Cust_Statement
                Me.Text = "Customer Statement, Report Options"
                TreeView1.SelectedNode = DateRangeNode
            Case ReportType.Purchase_Turnover
                Me.Text = "Purchase Turnover, Report Options"
                TreeView1.SelectedNode = TurnoverNode
            Case ReportType.Sales_Turnover
                Me.Text = "Sales Turnover, Report Options"
                TreeView1.SelectedNode = TurnoverNode
            Case ReportType.Supp_History
                Me.Text = "Supplier History, Report Options"
                TreeView1.SelectedNode = DateRangeNode
            Case ReportType.Supp_Ledger
                Me.Text = "Supplier Ledger, Report Options"
                TreeView1.SelectedNode = DateRangeNode
            Case ReportType.Supp_List
                Me.Text = "Supplier List, Report Options"
                TreeView1.SelectedNode = OrderByNode

            Case ReportType.Supp_List_Detailed
                Me.Text = "Supplier List Detailed, Report Options"
                TreeView1.SelectedNode = OrderByNode

            Case ReportType.Supp_Remiitance
                Me.Text = "Supplier Remittance, Report Options"
                TreeView1.SelectedNode = ContactSelectNode
        End Select
    End Sub

    ''' <summary>
    ''' Fills remittanceDataTable with one row per remittance whose supplier is in contactsColl, or
    ''' with every remittance when contactsColl is empty. Rejected remittances are removed from
    ''' remittanceList, so the list and the table stay in step.
    ''' </summary>
    Private Sub CreateRemittanceDataTable(ByRef remittanceDataTable As DataTable, ByRef remittanceList As BRAROZO.SME.Invoice.cRemittanceList, ByVal contactsColl As Collection)

        Dim remittance As BRAROZO.SME.Invoice.cRemittance
        Dim drRemittance As DataRow
        Dim i As Integer
        Dim y As Integer

        remittance = New BRAROZO.SME.Invoice.cRemittance

        Dim match As Boolean
        Dim delRemit As Boolean

        ' Columns are added to the table passed in, so the table should arrive without these
        ' columns.
        With remittanceDataTable
            .Columns.Add("RemittanceID", GetType(Integer))
            .Columns.Add("ContactID", GetType(Integer))
            .Columns.Add("ContactCode", GetType(String))
            .Columns.Add("RemittanceNo", GetType(Integer))
            .Columns.Add("TransDate", GetType(DateTime))
            .Columns.Add("InvoiceReference", GetType(String))
            .Columns.Add("Outstanding", GetType(Double))
            .Columns.Add("PaidToDate", GetType(Double))
            .Columns.Add("Remaining", GetType(Double))
            .Columns.Add("BaseValue", GetType(Double))
            .Columns.Add("DiscountValue", GetType(Double))
            .Columns.Add("InvoiceStatus", GetType(Integer))
            .Columns.Add("Type", GetType(Integer))
        End With

        'populate the dataset
        i = 0
        ' i advances only when a row is kept. RemoveAt moves the next remittance into position i,
        ' so nothing is skipped. The loop ends when i reaches the shrinking Count.
        Do Until i = remittanceList.Count
            remittance = CType(remittanceList.Item(i), BRAROZO.SME.Invoice.cRemittance)
            delRemit = False
            'check supplier invoice list (does the invoice supplier ID match one of the ones supplied by the user in the contact collection?)
            If contactsColl.Count > 0 Then
                ' This is a linear search over the 1-based collection that stops at the first
                ' match. For example, with contacts {4, 9} and supplier 9, it matches at y = 2.
                ' With supplier 7, y reaches Count + 1 = 3 without a match, and the remittance is
                ' removed.
                y = 1
                match = False
                Do Until y = contactsColl.Count + 1 Or match = True
                    If CType(contactsColl.Item(y), Integer) = remittance.Supplier.ContactID Then match = True
                    y += 1
                Loop
                If match = False Then delRemit = True
            End If
            If delRemit Then
                remittanceList.RemoveAt(i)
            Else
                drRemittance = remittanceDataTable.NewRow
                drRemittance("RemittanceID") = remittance.RemittanceID
                drRemittance("ContactID") = remittance.Supplier.ContactID
                ' The code is looked up in the engine's supplier master list by the supplier's
                ' ContactID.
                drRemittance("ContactCode") = appBookkeeping.SupplierMasterList.Items(remittance.Supplier.ContactID).Code
                drRemittance("RemittanceNo") = remittance.RemittanceNumber
                drRemittance("TransDate") = remittance.TransDate
                drRemittance("InvoiceReference") = remittance.InvoiceRef
                drRemittance("Outstanding") = remittance.Outstanding
                drRemittance("PaidToDate") = remittance.PaidToDate
                drRemittance("Remaining") = remittance.Remaining
                drRemittance("BaseValue") = remittance.BaseValue
                drRemittance("DiscountValue") = remittance.BaseDiscount
                drRemittance("InvoiceStatus") = remittance.InvoiceStatus
                drRemittance("Type") = remittance.Type
                remittanceDataTable.Rows.Add(drRemittance)
                i += 1
            End If
        Loop
    End Sub

    ''' <summary>
    ''' Adds one row per sales invoice that survives three filters: zero invoices are dropped unless
    ''' All is chosen, only selected customers are kept when any are selected, and paid invoices are
    ''' dropped when Hide Paid is checked. Dropped invoices are also removed from invoiceList.
    ''' </summary>
    Private Sub CreateStatementDataSet(ByRef statementDataTable As DataTable, ByVal invoiceList As BRAROZO.SME.Invoice.cSalesInvoiceList, ByVal contactsColl As Collection)

        Dim scInvoice As BRAROZO.SME.Invoice.cSalesInvoice
        Dim rcReceipt As BRAROZO.SME.Invoice.cReceipt

        scInvoice = New BRAROZO.SME.Invoice.cSalesInvoice
        rcReceipt = New BRAROZO.SME.Invoice.cReceipt

        ' Columns are added in the order InvoiceID, ContactID, Code, TransDate, PeriodID, and so
        ' on, not in the order they are declared.
        Dim dcInvoiceID As New DataColumn("InvoiceID", GetType(Integer))
        Dim dcContactID As New DataColumn("ContactID", GetType(Integer))
        Dim dcPeriodID As New DataColumn("PeriodID", GetType(Integer))
        Dim dcCode As New DataColumn("Code", GetType(String))
        Dim dcTransDate As New DataColumn("TransDate", GetType(DateTime))
        Dim dcReference As New DataColumn("Reference", GetType(String))
        Dim dcTotalValue As New DataColumn("BaseTotalGross", GetType(Double))
        Dim dcPaid As New DataColumn("BasePaid", GetType(Double))
        Dim dcStatus As New DataColumn("Status", GetType(Integer))

        With statementDataTable.Columns
            .Add(dcInvoiceID)
            .Add(dcContactID)
            .Add(dcCode)
            .Add(dcTransDate)
            .Add(dcPeriodID)
            .Add(dcReference)
            .Add(dcTotalValue)
            .Add(dcPaid)
            .Add(dcStatus)
        End With

        Dim i As Integer
        Dim k As Integer
        Dim drStatement As DataRow
        Dim match As Boolean
        Dim delInvoice As Boolean

        i = 0
        ' As in CreateRemittanceDataTable, i advances only when an invoice is kept, because
        ' RemoveAt shifts the next one into position i.
        Do Until i = invoiceList.Count

            scInvoice = CType(invoiceList.Item(i), BRAROZO.SME.Invoice.cSalesInvoice)

            ' An invoice with both total and paid equal to 0 is dropped before the contact test.
            ' With All chosen it is kept and goes through the other filters.
            If scInvoice.BaseInvoiceTotal = 0 And scInvoice.BasePaid = 0 And Not DateRangeChoices.rbAll.Checked Then
                invoiceList.RemoveAt(i)
            Else
                delInvoice = False

                'check customer invoice list (does the selected customers invoice exist in the list of invoices - on the contact ID?)
                If contactsColl.Count > 0 Then
                    ' This uses the same 1-based linear search as CreateRemittanceDataTable,
                    ' comparing each stored ID with the invoice's customer ContactID.
                    k = 1
                    match = False
                    Do Until k = contactsColl.Count + 1 Or match = True
                        If contactsColl.Item(k) = scInvoice.Contact.ContactID Then match = True
                        k += 1
                    Loop
                    If match = False Then delInvoice = True
                End If

                'Is this invoice going to be included - based on the Hide Paid switch?
                If DateRangeChoices.chkHidePaid.Checked Then
                    ' Hide Paid drops an invoice whose total minus paid is 0, or one with Status 1
                    ' and nothing paid. For example, a total of 100 with 100 paid is dropped, and
                    ' a total of 100 with 40 paid is kept.
                    If scInvoice.BaseInvoiceTotal - scInvoice.BasePaid = 0 Or (scInvoice.Status = 1 And scInvoice.BasePaid = 0) Then
                        delInvoice = True
                    End If
                End If

                If delInvoice Then
                    ' Removal leaves i unchanged, so the next invoice, now at position i, is
                    ' checked next.
                    invoiceList.RemoveAt(i)
                Else
                    drStatement = statementDataTable.NewRow
                    drStatement("InvoiceID") = scInvoice.InvoiceID
                    drStatement("ContactID") = scInvoice.Contact.ContactID
                    ' The customer code comes from the engine's customer master list, looked up by
                    ' the invoice's ContactID.
                    drStatement("Code") = appBookkeeping.CustomerMasterList.Items(scInvoice.Contact.ContactID).Code
                    drStatement("PeriodID") = scInvoice.PeriodID
                    ' The date is stored as short-date text in a DateTime column, so the DataRow
                    ' converts it back to a DateTime.
                    drStatement("TransDate") = scInvoice.TransDate.ToShortDateString
                    drStatement("Reference") = scInvoice.Reference
                    drStatement("BasePaid") = scInvoice.BasePaid
                    drStatement("BaseTotalGross") = scInvoice.BaseInvoiceTotal
                    drStatement("Status") = scInvoice.Status
                    statementDataTable.Rows.Add(drStatement)
                    i += 1
                End If
            End If
        Loop

    End Sub
#End Region

End Class
