' A user control that lists the current company's audit trail records in a filterable grid. Load
' turns each record into a grid row object with a derived total and also into a DataTable row, and
' writes that table to AuditTrails.xml. Whenever a filter change has been applied to every row,
' the table is rebuilt from the rows still shown and the XML file is rewritten. Hidden grid sums
' feed four total text boxes. Shared events drive viewing and printing of the Crystal Reports
' audit trail report, Excel export, closing, and loading the toolbar when the host form becomes
' active. AppEngine and WindowsManager must be set before the control loads.
Option Explicit On 

Imports BRAROZO.SME.Financials.BusinessLogic

Imports BRAROZO.SME.Financials.Win.Events
Imports Infragistics.Win.UltraWinGrid.ExcelExport
Imports Infragistics.Win.UltraWinToolbars
Imports BRAROZO.SME.Financials.Win.Tools
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports BRAROZO.SME.Financials.Win.WinManager
Imports System.Drawing.Printing
Imports Infragistics.Win.UltraWinTabControl


''' <summary>
''' The toolbar and toolbar manager fields further down are Shared, so every instance reads and
''' replaces the same pair. FormActivated rebuilds that pair for whichever instance's host form has
''' just become active.
''' </summary>
Public Class AuditTrailGrid
	Inherits System.Windows.Forms.UserControl

	''' <summary>
	''' Set through the AppEngine property. Load only fetches data when this is set, and
	''' ViewAuditTrailsReport does nothing without it.
	''' </summary>
	Dim m_AppEngine As appEngine
	Dim m_MDIParent As System.Windows.Forms.Form
	''' <summary>
	''' Load adds the freshly built table to this DataSet. SetupDataSet swaps in a new DataSet
	''' holding the filtered table before writing it out.
	''' </summary>
	Dim m_DataSet As New System.Data.DataSet
	Dim m_ConnectionString As String
	''' <summary>
	''' Holds one of two layouts. CreateDataSet gives it fifteen fixed columns, filled by index in
	''' CreateDataSetRows. SetupDataSet rebuilds it with one column per grid column.
	''' </summary>
	Dim myTable As New DataTable
	''' <summary>
	''' Full path of the XML file. Load sets it, and both Load and SetupDataSet overwrite the file.
	''' </summary>
	Dim m_sAuditTrailsXML As String
	''' <summary>
	''' Stays False until the user first changes a row filter; from then on FilterRow counts rows.
	''' No shown code sets it back to False.
	''' </summary>
	Dim m_FilterChanged As Boolean
	''' <summary>
	''' Counts FilterRow calls since the last rebuild and returns to zero once it reaches the grid's
	''' row count.
	''' </summary>
	Dim m_FilterRowCounter As Integer
	Dim m_Events As New BRAROZO.SME.Financials.Win.Events.Events
    Friend WithEvents CrystalReportViewer As New CrystalDecisions.Windows.Forms.CrystalReportViewer
   
    Dim m_PrevToolbarManager As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager
	Dim m_PrevToolbar As Infragistics.Win.UltraWinToolbars.UltraToolbar

	''' <summary>
	''' Window manager used to tell whether this control's form is the active one and to open the
	''' report form.
	''' </summary>
	Private m_oForms As finWindowsManager
	''' <summary>
	''' Set once LoadAuditTrailsToolbar has built and cached this instance's tool collections.
	''' </summary>
	Dim bLocalToolbarCreated As Boolean

	''' <summary>
	''' Per-instance caches of tool collections, built on the instance's first activation.
	''' </summary>
	Private gToolsToInsertColl As New Microsoft.VisualBasic.Collection
	Private gNewPopupButtonsColl As New Microsoft.VisualBasic.Collection

	''' <summary>
	''' Each AddHandler below has a matching RemoveHandler in AuditTrailGrid_Disposed. A new shared
	''' event handled here needs both lines, otherwise the shared event keeps a delegate to the
	''' disposed instance.
	''' </summary>
	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()


		'Add any initialization after the InitializeComponent() call
		AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnViewAuditTrailsReport, AddressOf ViewAuditTrailsReport
		' These are shared events, so every open instance receives each one. ExportToExcel, the
		' close handler and the print handler check that their own form is active; the view handler does not.
		AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnCloseAuditTrailsGrid, AddressOf CloseAuditTrailsGrid
		AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnCloseAuditTrailsReport, AddressOf CloseAuditTrailsReport
		AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnPrintAuditTrailsReport, AddressOf PrintAuditTrailsReport
		AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnExportToExcelToolClickEvent, AddressOf ExportToExcel
		' Raised with the newly activated form; FormActivated loads the toolbar only when that
		' form hosts this control.
		AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnNewActiveForm, AddressOf FormActivated
	End Sub

    ''' <summary>
    ''' Sets up help first and then builds the file path. Only when an engine is present does it
    ''' populate the list, build the grid list and the DataTable in the same loop, write the XML,
    ''' bind and configure the grid. RefreshSummaries runs either way.
    ''' </summary>
    Private Sub AuditTrailGrid_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim ctl As Control

        ' Tell the help provider which help file to display
        HelpProvider1.HelpNamespace = Application.StartupPath & "\bkhelp.chm"

        ' Set the HelpKeyword, try to use a consistent naming scheme
        For Each ctl In Me.Controls
            ' Only direct children of the control are iterated, so controls inside containers get
            ' no keyword from this loop.
            HelpProvider1.SetHelpKeyword(ctl, "report_audit.htm")
            ' Set the help keyword to display the topic 
            HelpProvider1.SetHelpNavigator(ctl, HelpNavigator.Topic)
        Next

        ' Resolves to CommonApplicationData, then the application's company name, then
        ' AuditTrails.xml. SetupDataSet later overwrites the same file.
        m_sAuditTrailsXML = _
          Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) _
         & "\" & Application.CompanyName _
         & "\" & "AuditTrails.xml"

        ' With no engine the grid stays unbound, and DrawMessage paints the empty-view text.
        If Not m_AppEngine Is Nothing Then

            m_ConnectionString = m_AppEngine.ConnectionBroker

            Dim objAuditTrailList As New cAuditTrailList
            Dim objAuditTrailColl As New ArrayList
            Dim oFunctions As New BRAROZO.SME.Functions.Functions
            Dim oDates As New Dates

            objAuditTrailList.Populate(m_ConnectionString)

            ' Must run before the loop, because CreateDataSetRows creates rows from myTable and
            ' fills them by column position.
            CreateDataSet()

            Dim objAuditTrail As auditTrail
            Dim objNominalAccount As BRAROZO.SME.Codes.cNominalAccount

            Dim objFormattedAuditTrail As formattedAuditTrail

            For Each objAuditTrail In objAuditTrailList
                objNominalAccount = m_AppEngine.GetNominalAccount(objAuditTrail.NominalCode)


                ' The grid binds to these formatted copies rather than to the raw records, so the
                ' derived total and type text can differ from the stored values.
                objFormattedAuditTrail = New formattedAuditTrail(m_ConnectionString)
                objFormattedAuditTrail.BatchRef = objAuditTrail.BatchRef
                objFormattedAuditTrail.ConnectionString = objAuditTrail.ConnectionString
                objFormattedAuditTrail.Description = objAuditTrail.Description
                objFormattedAuditTrail.DiscountAmount = objAuditTrail.DiscountAmount
                objFormattedAuditTrail.NetAmount = objAuditTrail.NetAmount
                objFormattedAuditTrail.NominalCode = objAuditTrail.NominalCode
                objFormattedAuditTrail.CASVAT = objAuditTrail.CASVAT
                objFormattedAuditTrail.RecordCode = objAuditTrail.RecordCode
                objFormattedAuditTrail.RecordType = objAuditTrail.RecordType
                objFormattedAuditTrail.Reference = objAuditTrail.Reference
                objFormattedAuditTrail.TaxAmount = objAuditTrail.TaxAmount

                ' Total rule, with net 100, CAS VAT 20 and tax 17.50. For SREC or PPAY both net
                ' and total are 100. For UCSREC or UCPPAY both become 120. For any other type the
                ' total is 120 and net stays 100. With CAS VAT 0 the total is net plus tax,
                ' 117.50.
                If Not (objAuditTrail.CASVAT = 0) Then
                    If objAuditTrail.RecordType = TransactionType.TAF_TYPE_SREC Or objAuditTrail.RecordType = TransactionType.TAF_TYPE_PPAY Then
                        objFormattedAuditTrail.TotalAmount = objAuditTrail.NetAmount
                        objFormattedAuditTrail.NetAmount = objAuditTrail.NetAmount
                    ElseIf objAuditTrail.RecordType = TransactionType.TAF_TYPE_UCSREC Or objAuditTrail.RecordType = TransactionType.TAF_TYPE_UCPPAY Then
                        objFormattedAuditTrail.TotalAmount = objAuditTrail.NetAmount + objAuditTrail.CASVAT
                        objFormattedAuditTrail.NetAmount = objAuditTrail.NetAmount + objAuditTrail.CASVAT
                    Else
                        objFormattedAuditTrail.TotalAmount = objAuditTrail.NetAmount + objAuditTrail.CASVAT
                    End If
                Else
                    objFormattedAuditTrail.TotalAmount = objAuditTrail.NetAmount + objAuditTrail.TaxAmount
                End If

                objFormattedAuditTrail.TaxCode = objAuditTrail.TaxCode
                objFormattedAuditTrail.TransactionDate = objAuditTrail.TransactionDate
                objFormattedAuditTrail.sTransactionType = oFunctions.getTransTypeString(objAuditTrail.RecordType)
                ' The DataTable row is built from the raw record under its own rule. Its total is
                ' net plus CAS VAT whenever CAS VAT is nonzero, and net is unadjusted, so for an
                ' SREC with net 100 and CAS VAT 20 the XML holds total 120 while the grid shows
                ' 100.
                CreateDataSetRows(objAuditTrail)
                objAuditTrailColl.Add(objFormattedAuditTrail)

            Next

            ' The table joins the DataSet only after every row is added, and the file is written
            ' once per load.
            m_DataSet.Tables.Add(myTable)
            m_DataSet.WriteXml(m_sAuditTrailsXML)

            ' Unbinding first clears any earlier binding before the new list is attached.
            If Not grdAuditTrail.DataSource Is Nothing Then
                grdAuditTrail.DataSource = Nothing
            End If

            ' An empty list leaves DataSource as Nothing. The Paint handler then draws the
            ' no-items message, and the column setup, which needs bound columns, is skipped.
            If objAuditTrailColl.Count > 0 Then
                grdAuditTrail.DataSource = objAuditTrailColl
                ConfigureAuditTrailGrid()
            Else

            End If

        End If

        'refresh summaries
        RefreshSummaries()

    End Sub

    ''' <summary>
    ''' Runs after binding, so InitializeLayout has already run. Captions set here replace the ones
    ''' set there for the same column, for example NominalCode ends as "Nom Code". Column keys are
    ''' formattedAuditTrail property names. If a key is missing, an exception skips every later
    ''' setting in the block and is only written to the console.
    ''' </summary>
    Public Function ConfigureAuditTrailGrid()
        Try
            grdAuditTrail.DisplayLayout.AutoFitColumns = True

            Dim oDates As New Dates
            Dim colNumber As Integer

            With grdAuditTrail.DisplayLayout.Bands(0)


                ' Walks every bound column, hiding the two internal ones. It makes each cell
                ' ActivateOnly, so cells can be selected but not edited, despite the click action
                ' set in InitializeLayout.
                For colNumber = 0 To .Columns.Count - 1

                    If .Columns(colNumber).Key = "ConnectionString" Or _
                                .Columns(colNumber).Key = "RecordType" Then
                        .Columns(colNumber).Hidden = True
                    End If

                    .Columns(colNumber).CellActivation = _
                        Infragistics.Win.UltraWinGrid.Activation.ActivateOnly
                Next

                'set header captions
                .Columns("sTransactionType").Header.Caption = "Type"
                .Columns("Description").Header.Caption = "Narrative"
                .Columns("BatchRef").Header.Caption = "Batch Ref"
                .Columns("DiscountAmount").Header.Caption = "Discount"
                .Columns("NetAmount").Header.Caption = "Net"
                .Columns("NominalCode").Header.Caption = "Nom Code"
                .Columns("CASVAT").Header.Caption = "CAS VAT"
                .Columns("RecordCode").Header.Caption = "Code"
                .Columns("Reference").Header.Caption = "Reference"
                .Columns("TaxAmount").Header.Caption = "VAT"
                .Columns("TotalAmount").Header.Caption = "Total"
                .Columns("TaxCode").Header.Caption = "VAT Code"
                .Columns("TransactionDate").Header.Caption = "Date"

                .Columns("sTransactionType").Header.Appearance.TextHAlign = Infragistics.Win.HAlign.Left
                .Columns("Description").Header.Appearance.TextHAlign = Infragistics.Win.HAlign.Left
                .Columns("BatchRef").Header.Appearance.TextHAlign = Infragistics.Win.HAlign.Left
                .Columns("DiscountAmount").Header.Appearance.TextHAlign = Infragistics.Win.HAlign.Left
                .Columns("NetAmount").Header.Appearance.TextHAlign = _
                    Infragistics.Win.HAlign.Left
                .Columns("NominalCode").Header.Appearance.TextHAlign = _
                    Infragistics.Win.HAlign.Left
                .Columns("CASVAT").Header.Appearance.TextHAlign = Infragistics.Win.HAlign.Right
                .Columns("RecordCode").Header.Appearance.TextHAlign = Infragistics.Win.HAlign.Right
                .Columns("Reference").Header.Appearance.TextHAlign = Infragistics.Win.HAlign.Right
                .Columns("TaxAmount").Header.Appearance.TextHAlign = Infragistics.Win.HAlign.Right
                .Columns("TotalAmount").Header.Appearance.TextHAlign = Infragistics.Win.HAlign.Right
                .Columns("TaxCode").Header.Appearance.TextHAlign = Infragistics.Win.HAlign.Right
                .Columns("TransactionDate").Header.Appearance.TextHAlign = Infragistics.Win.HAlign.Right

                .Columns("NetAmount").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
                .Columns("TaxAmount").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
                .Columns("BatchRef").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
                .Columns("DiscountAmount").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
                .Columns("TotalAmount").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
                .Columns("CASVAT").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right

                ' order columns
                .Columns("BatchRef").Header.VisiblePosition = 0
                .Columns("sTransactionType").Header.VisiblePosition = 1
                .Columns("NominalCode").Header.VisiblePosition = 2
                .Columns("Description").Header.VisiblePosition = 3
                .Columns("TaxCode").Header.VisiblePosition = 4
                .Columns("RecordCode").Header.VisiblePosition = 5
                .Columns("NetAmount").Header.VisiblePosition = 6
                .Columns("TaxAmount").Header.VisiblePosition = 7
                .Columns("TotalAmount").Header.VisiblePosition = 8
                .Columns("CASVAT").Header.VisiblePosition = 9
                .Columns("DiscountAmount").Header.VisiblePosition = 10
                .Columns("TransactionDate").Header.VisiblePosition = 11
                .Columns("Reference").Header.VisiblePosition = 12

                'Set column widths
                .Columns("BatchRef").Width = 25
                .Columns("sTransactionType").Width = 100
                .Columns("NominalCode").Width = 50
                .Columns("Description").Width = 100
                .Columns("TaxCode").Width = 80
                .Columns("RecordCode").Width = 50
                .Columns("NetAmount").Width = 80
                .Columns("TaxAmount").Width = 80
                .Columns("TotalAmount").Width = 80
                .Columns("DiscountAmount").Width = 80
                .Columns("CASVAT").Width = 80
                .Columns("TransactionDate").Width = 80
                .Columns("Reference").Width = 100


                ' The CAS VAT column is shown only when the company uses cash accounting. This is
                ' the same engine field, read through its property.
                If Not AppEngine.CashAccounting Then
                    .Columns("CASVAT").Hidden = True
                End If

                ' Set Gui Formatting
                grdAuditTrail.DisplayLayout.Bands(0).Columns("DiscountAmount").Format = "0.00"
                grdAuditTrail.DisplayLayout.Bands(0).Columns("NetAmount").Format = "0.00"
                grdAuditTrail.DisplayLayout.Bands(0).Columns("TaxAmount").Format = "0.00"
                grdAuditTrail.DisplayLayout.Bands(0).Columns("TotalAmount").Format = "0.00"
                grdAuditTrail.DisplayLayout.Bands(0).Columns("CASVAT").Format = "0.00"

                ' The summary keys added here are the ones RefreshSummaries looks up by name, so
                ' renaming one means changing both places.
                grdAuditTrail.DisplayLayout.Bands(0).Summaries.Add("NetAmount", _
                Infragistics.Win.UltraWinGrid.SummaryType.Sum, _
                grdAuditTrail.DisplayLayout.Bands(0).Columns("NetAmount"))

                grdAuditTrail.DisplayLayout.Bands(0).Summaries.Add("DiscountAmount", _
                Infragistics.Win.UltraWinGrid.SummaryType.Sum, _
                grdAuditTrail.DisplayLayout.Bands(0).Columns("DiscountAmount"))

                grdAuditTrail.DisplayLayout.Bands(0).Summaries.Add("TaxAmount", _
                Infragistics.Win.UltraWinGrid.SummaryType.Sum, _
                grdAuditTrail.DisplayLayout.Bands(0).Columns("TaxAmount"))

                grdAuditTrail.DisplayLayout.Bands(0).Summaries.Add("TotalAmount", _
                Infragistics.Win.UltraWinGrid.SummaryType.Sum, _
                grdAuditTrail.DisplayLayout.Bands(0).Columns("TotalAmount"))


                ' The sums are hidden in the grid footer and shown instead through the total text
                ' boxes.
                grdAuditTrail.DisplayLayout.Bands(0).Summaries.Item("NetAmount").Hidden = True
                grdAuditTrail.DisplayLayout.Bands(0).Summaries.Item("TaxAmount").Hidden = True
                grdAuditTrail.DisplayLayout.Bands(0).Summaries.Item("TotalAmount").Hidden = True
                grdAuditTrail.DisplayLayout.Bands(0).Summaries.Item("DiscountAmount").Hidden = True

            End With

            grdAuditTrail.DisplayLayout.Override.CellAppearance.BorderColor = Color.FromKnownColor(KnownColor.ControlLight)
            grdAuditTrail.DisplayLayout.Override.RowAppearance.BorderColor = Color.FromKnownColor(KnownColor.Window)
            ' OutlookGroupBy lets the user group rows by dragging column headers into the group-by
            ' area.
            grdAuditTrail.DisplayLayout.ViewStyleBand = Infragistics.Win.UltraWinGrid.ViewStyleBand.OutlookGroupBy
        Catch ex As Exception
            Console.WriteLine("Error in grid configuration: Message: " & ex.Message)
        End Try
    End Function


    ''' <summary>
    ''' Fires while a data source is being bound, before ConfigureAuditTrailGrid runs. It switches
    ''' on row filtering, which the date filter and the XML rebuild depend on.
    ''' </summary>
    Private Sub grdAuditTrail_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles grdAuditTrail.InitializeLayout
        Dim grid As Infragistics.Win.UltraWinGrid.UltraGrid = sender

        With e.Layout

            With grid.DisplayLayout.Bands(0)
            End With

            .Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText
        End With

        ' AllRowsInBand applies one set of filter conditions to every row of the band.
        e.Layout.Override.RowFilterMode = Infragistics.Win.UltraWinGrid.RowFilterMode.AllRowsInBand
        e.Layout.Override.AllowRowFiltering = Infragistics.Win.DefaultableBoolean.True

        'format audit trail columns for the report
        e.Layout.Bands(0).Columns("Description").Header.Caption = "Narrative"
        e.Layout.Bands(0).Columns("BatchRef").Header.Caption = "Batch Ref"
        e.Layout.Bands(0).Columns("DiscountAmount").Header.Caption = "Discount"
        e.Layout.Bands(0).Columns("NetAmount").Header.Caption = "Net"
        e.Layout.Bands(0).Columns("NominalCode").Header.Caption = "Nom. Code"
        e.Layout.Bands(0).Columns("CASVAT").Header.Caption = "CAS VAT"

        e.Layout.Bands(0).Columns("RecordCode").Header.Caption = "Rec. Code"
        e.Layout.Bands(0).Columns("RecordType").Header.Caption = "Type"
        e.Layout.Bands(0).Columns("Reference").Header.Caption = "Ref."
        e.Layout.Bands(0).Columns("TaxAmount").Header.Caption = "Tax"
        e.Layout.Bands(0).Columns("TotalAmount").Header.Caption = "Total"
        e.Layout.Bands(0).Columns("TaxCode").Header.Caption = "Tax Code"
        e.Layout.Bands(0).Columns("TransactionDate").Header.Caption = "Trans. Date"
        e.Layout.Bands(0).Columns("sTransactionType").Header.Caption = "Type"
    End Sub

    ' Properties
    Public Property WindowsManager() As finWindowsManager
        Get
            Return m_oForms
        End Get

        Set(ByVal Value As finWindowsManager)
            m_oForms = Value
        End Set
    End Property

    ''' <summary>
    ''' Must be set before the control loads; Load, ConfigureAuditTrailGrid and both report methods
    ''' read the engine.
    ''' </summary>
    Public Property AppEngine() As appEngine
        Get
            Return m_AppEngine
        End Get

        Set(ByVal Value As appEngine)
            m_AppEngine = Value
        End Set
    End Property

    Public Property MDIParent() As System.Windows.Forms.Form
        Get
            Return m_MDIParent
        End Get

        Set(ByVal Value As System.Windows.Forms.Form)
            m_MDIParent = Value
        End Set
    End Property

    ''' <summary>
    ''' Shared across instances, so the last instance to load its toolbar decides what the
    ''' ToolbarManager property returns.
    ''' </summary>
    Public Shared WithEvents m_ToolbarManager As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager

    Public Shared WithEvents m_Toolbar As Infragistics.Win.UltraWinToolbars.UltraToolbar

    Public Property ToolbarManager() As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager
        Get
            Return m_ToolbarManager
        End Get

        Set(ByVal Value As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager)
            m_ToolbarManager = Value
        End Set
    End Property

    Public Property Toolbar() As Infragistics.Win.UltraWinToolbars.UltraToolbar
        Get
            Return m_Toolbar
        End Get

        Set(ByVal Value As Infragistics.Win.UltraWinToolbars.UltraToolbar)
            m_Toolbar = Value
        End Set
    End Property


#Region "DataSet ***********************************************************************************"
    ''' <summary>
    ''' Column order here must match the indices 0 to 14 used in CreateDataSetRows. No DataType is
    ''' set on any column, so every column holds text.
    ''' </summary>
    Private Function CreateDataSet()

        myTable = New DataTable

        Dim myColumn As DataColumn

        myColumn = New DataColumn
        myColumn.Caption = "ConnectionString"
        myColumn.ColumnName = "ConnectionString"
        myTable.Columns.Add(myColumn)

        myColumn = New DataColumn
        myColumn.Caption = "BatchRef"
        myColumn.ColumnName = "BatchRef"
        myTable.Columns.Add(myColumn)

        myColumn = New DataColumn
        myColumn.Caption = "Desc"
        myColumn.ColumnName = "Description"
        myTable.Columns.Add(myColumn)

        myColumn = New DataColumn
        myColumn.Caption = "Discount"
        myColumn.ColumnName = "DiscountAmount"
        myTable.Columns.Add(myColumn)

        myColumn = New DataColumn
        myColumn.Caption = "Net"
        myColumn.ColumnName = "NetAmount"
        myTable.Columns.Add(myColumn)

        myColumn = New DataColumn
        myColumn.Caption = "Nom Code"
        myColumn.ColumnName = "NominalCode"
        myTable.Columns.Add(myColumn)

        myColumn = New DataColumn
        myColumn.Caption = "CAS VAT"
        myColumn.ColumnName = "CASVAT"
        myTable.Columns.Add(myColumn)

        myColumn = New DataColumn
        myColumn.Caption = "Rec Code"
        myColumn.ColumnName = "RecordCode"
        myTable.Columns.Add(myColumn)

        myColumn = New DataColumn
        myColumn.Caption = "Rec Type"
        myColumn.ColumnName = "RecordType"
        myTable.Columns.Add(myColumn)

        myColumn = New DataColumn
        myColumn.Caption = "Ref"
        myColumn.ColumnName = "Reference"
        myTable.Columns.Add(myColumn)

        myColumn = New DataColumn
        myColumn.Caption = "Tax"
        myColumn.ColumnName = "TaxAmount"
        myTable.Columns.Add(myColumn)

        myColumn = New DataColumn
        myColumn.Caption = "Total Amount"
        myColumn.ColumnName = "TotalAmount"
        myTable.Columns.Add(myColumn)

        myColumn = New DataColumn
        myColumn.Caption = "Tax Code"
        myColumn.ColumnName = "TaxCode"
        myTable.Columns.Add(myColumn)

        myColumn = New DataColumn
        myColumn.Caption = "Date"
        myColumn.ColumnName = "TransactionDate"
        myTable.Columns.Add(myColumn)

        myColumn = New DataColumn
        myColumn.Caption = "Type"
        myColumn.ColumnName = "sTransactionType"
        myTable.Columns.Add(myColumn)

    End Function

    ''' <summary>
    ''' Indices follow CreateDataSet: 0 is ConnectionString, 11 is TotalAmount, and 14 is the type
    ''' text from getTransTypeString.
    ''' </summary>
    Private Function CreateDataSetRows(ByVal oAuditTrail As auditTrail)

        Dim myRow As DataRow

        Dim oFunctions As New BRAROZO.SME.Functions.Functions

        myRow = myTable.NewRow()
        myRow(0) = oAuditTrail.ConnectionString
        myRow(1) = oAuditTrail.BatchRef
        myRow(2) = oAuditTrail.Description
        myRow(3) = oAuditTrail.DiscountAmount
        myRow(4) = oAuditTrail.NetAmount
        myRow(5) = oAuditTrail.NominalCode
        myRow(6) = oAuditTrail.CASVAT
        myRow(7) = oAuditTrail.RecordCode
        myRow(8) = oAuditTrail.RecordType
        myRow(9) = oAuditTrail.Reference
        myRow(10) = oAuditTrail.TaxAmount
        ' For example, net 100 with CAS VAT 20 gives 120 whatever the record type; with CAS VAT 0
        ' and tax 17.50 it gives 117.50.
        If Not oAuditTrail.CASVAT = 0 Then
            myRow(11) = oAuditTrail.NetAmount + oAuditTrail.CASVAT
        Else
            myRow(11) = oAuditTrail.NetAmount + oAuditTrail.TaxAmount
        End If
        myRow(12) = oAuditTrail.TaxCode
        myRow(13) = oAuditTrail.TransactionDate
        myRow(14) = oFunctions.getTransTypeString(oAuditTrail.RecordType)
        myTable.Rows.Add(myRow)

    End Function

#End Region

    ''' <summary>
    ''' Setting the flag here lets FilterRow start counting for the rebuild that follows.
    ''' </summary>
    Private Sub grdAuditTrail_AfterRowFilterChanged(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.AfterRowFilterChangedEventArgs) Handles grdAuditTrail.AfterRowFilterChanged
        m_FilterChanged = True
        ' if a column is filtered, the summary value must chahge 
        RefreshSummaries()

    End Sub


    ''' <summary>
    ''' The grid raises this once per row while it applies a filter. When the count reaches the row
    ''' count, every row has been evaluated. With 40 rows, the 40th call resets the counter and
    ''' rebuilds the DataSet.
    ''' </summary>
    Private Sub grdAuditTrail_FilterRow(ByVal sender As Object, _
ByVal e As Infragistics.Win.UltraWinGrid.FilterRowEventArgs) _
            Handles grdAuditTrail.FilterRow

        If Not m_FilterChanged Then
            Return
        End If

        If e.RowFilteredOut Then

        Else

        End If
        m_FilterRowCounter += 1

        If m_FilterRowCounter = grdAuditTrail.Rows.Count Then
            m_FilterRowCounter = 0
            SetupDataSet()
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the table from the grid rather than from the records. Every band column is copied,
    ''' hidden ones included, named by key and captioned by header, in collection order rather than
    ''' visible order. Only rows not filtered out are kept, and the XML file is rewritten.
    ''' </summary>
    Private Function SetupDataSet()
        Dim myColumn As Infragistics.Win.UltraWinGrid.UltraGridColumn
        Dim blnProcessed As Boolean
        Dim intcounter As Integer
        Dim myColumnDS As DataColumn

        ' The previous table is disposed before a new one replaces it.
        If Not myTable Is Nothing Then myTable.Dispose()
        myTable = Nothing

        myTable = New DataTable

        For Each myColumn In grdAuditTrail.DisplayLayout.Bands(0).Columns

            myColumnDS = New DataColumn
            myColumnDS.Caption = myColumn.Header.Caption
            myColumnDS.ColumnName = myColumn.Key
            myTable.Columns.Add(myColumnDS)

        Next

        Dim myRow As Infragistics.Win.UltraWinGrid.UltraGridRow
        Dim myCol As Infragistics.Win.UltraWinGrid.UltraGridColumn
        Dim myRowDS As DataRow

        For Each myRow In grdAuditTrail.Rows
            intcounter = 0
            blnProcessed = False

            If Not myRow.IsFilteredOut Then

                myRowDS = myTable.NewRow

                For Each myCol In grdAuditTrail.DisplayLayout.Bands(0).Columns
                    ' intcounter advances in step with the column loop, so each value lands in the
                    ' DataTable column made from the same grid column.
                    If Not myRow.Cells Is Nothing Then
                        myRowDS(intcounter) = myRow.Cells(myCol).Value
                        intcounter = intcounter + 1
                    End If
                Next

                myTable.Rows.Add(myRowDS)

            End If
        Next

        m_DataSet = New DataSet
        m_DataSet.Tables.Add(myTable)

        m_DataSet.WriteXml(m_sAuditTrailsXML)

    End Function

    ''' <summary>
    ''' Not limited to the active form, so every loaded instance with an engine opens its own report
    ''' form. The print date is the engine's run date, whereas PrintAuditTrailsReport uses the
    ''' current date.
    ''' </summary>
    Protected Sub ViewAuditTrailsReport()

        Dim rptDoc As ReportDocument
        Dim strReportPath As String = ""

        If Not m_AppEngine Is Nothing Then

            Dim strAppPath As String = Application.StartupPath

            rptDoc = New ReportDocument
            strReportPath = ReportPath(strAppPath)

            rptDoc.Load(strReportPath)

            rptDoc.SetParameterValue("pfCompanyName", m_AppEngine.CurrentCompany.Name)
            rptDoc.SetParameterValue("pfPrintDate", m_AppEngine.RunDate.ToShortDateString)
            ' The report data comes from the grid through a shared tools helper, not from the XML
            ' file.
            rptDoc.SetDataSource(BRAROZO.SME.Reports.UI.Win.Tools.GetDataSet(grdAuditTrail).Tables(0))

            Dim repview As New BRAROZO.SME.Reports.UI.Win.ReportViewerControl(rptDoc)
            ' Hands the viewer to the window manager, which hosts it in a generic form titled
            ' "Audit Trails Report".
            m_oForms.CreateForm(repview, "Generic", "Audit Trails Report", GenericForm.genTabs.Introduction, GenericForm.genTabs.ShowAllTabs, "NO GUID", BRAROZO.SME.DuplicateFormTypes.None)


        End If


    End Sub

    ''' <summary>
    ''' The audit trail report in the program's folder: the cash accounting one for a cash accounting company.
    ''' </summary>
    Private Function ReportPath(ByVal strAppPath As String) As String
        If AppEngine.CashAccounting Then
            Return strAppPath & "\\CASAuditTrailReport.rpt"
        End If
        Return strAppPath & "\\AuditTrailReport.rpt"
    End Function

    ''' <summary>
    ''' Only the instance whose host form is the manager's active generic form closes it; other
    ''' instances ignore the event.
    ''' </summary>
    Protected Sub CloseAuditTrailsGrid()
        If Me.ParentForm Is Nothing = False AndAlso Not m_oForms Is Nothing AndAlso Me.ParentForm Is m_oForms.ActiveGenericForm Then
            Me.ParentForm.Close()
            ResetToolbar()
        End If
    End Sub


    ''' <summary>
    ''' Loads the same report file as ViewAuditTrailsReport and sends it straight to the default
    ''' printer. It acts only for the active form.
    ''' </summary>
    Protected Sub PrintAuditTrailsReport()
        Dim rptDoc As ReportDocument
        Dim strReportPath As String = ""

      

        Dim strAppPath As String = Application.StartupPath

        ' Returns before a report document is created, so nothing needs closing when this instance
        ' is not active.
        If Me.ParentForm Is Nothing OrElse m_oForms Is Nothing OrElse Not Me.ParentForm Is m_oForms.ActiveGenericForm Then Return

        rptDoc = New ReportDocument
        ' The Finally block closes and disposes the document even when loading or printing throws,
        ' and the exception still propagates to the caller.
        Try

        strReportPath = ReportPath(strAppPath)

        rptDoc.Load(strReportPath)

        rptDoc.SetParameterValue("pfCompanyName", m_AppEngine.CurrentCompany.Name)
        rptDoc.SetParameterValue("pfPrintDate", Now.ToShortDateString)
        rptDoc.SetDataSource(BRAROZO.SME.Reports.UI.Win.Tools.GetDataSet(grdAuditTrail).Tables(0))

        ' One collated copy; start and end pages of 0 print every page.
        rptDoc.PrintToPrinter(1, True, 0, 0)
        Finally
            rptDoc.Close()
            rptDoc.Dispose()
        End Try

    End Sub


    Protected Sub CloseAuditTrailsReport()
       
    End Sub

    ''' <summary>
    ''' Mirrors the constructor by removing each shared handler when the control is disposed.
    ''' </summary>
    Private Sub AuditTrailGrid_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnViewAuditTrailsReport, AddressOf ViewAuditTrailsReport
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnCloseAuditTrailsGrid, AddressOf CloseAuditTrailsGrid
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnCloseAuditTrailsReport, AddressOf CloseAuditTrailsReport
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnPrintAuditTrailsReport, AddressOf PrintAuditTrailsReport
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnExportToExcelToolClickEvent, AddressOf ExportToExcel
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnNewActiveForm, AddressOf FormActivated

    End Sub

    ''' <summary>
    ''' Loads the toolbar into the shared fields only when the activated form is this control's own
    ''' parent form.
    ''' </summary>
    Private Sub FormActivated(ByVal aform As System.Windows.Forms.Form)

        Dim oDocumentForm As New GenericForm
        oDocumentForm = aform

        If Not Me.ParentForm Is Nothing Then
            If oDocumentForm Is Me.ParentForm Then

                LoadAuditTrailsToolbar(m_Toolbar, m_ToolbarManager)

            End If
        End If

    End Sub


    ''' <summary>
    ''' The first call builds this instance's button and popup collections and caches them; later
    ''' calls reuse the cache. Both paths then hand the collections to CreateSpecificToolbar.
    ''' </summary>
    Function LoadAuditTrailsToolbar(ByVal pToolbar As Infragistics.Win.UltraWinToolbars.UltraToolbar, ByVal pToolbarManager As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager)

        '***************DATA DECLARATION
        Dim oToolsToInsert As New Tools(m_AppEngine)

        Dim tmpToolButtonToolColl As New Microsoft.VisualBasic.Collection

        Dim tmpNewPopupButtonToolColl As New Microsoft.VisualBasic.Collection

        Dim objToolButtonTool As Infragistics.Win.UltraWinToolbars.ButtonTool
        '************************

        If bLocalToolbarCreated = False Then
            tmpToolButtonToolColl = oToolsToInsert.CreateAuditTrailButtons()

            Dim tmpPopupButtonTools As Microsoft.VisualBasic.Collection
            tmpPopupButtonTools = oToolsToInsert.GetPopupButtonTools()

            'set NewButtonTool
            For Each objToolButtonTool In tmpPopupButtonTools
                If objToolButtonTool.Key = NewButtonKey.tbNewButton.ToString Then
                    tmpNewPopupButtonToolColl.Add(objToolButtonTool)
                    Exit For
                End If
            Next

            'set SorterButtonTool
            For Each objToolButtonTool In tmpPopupButtonTools
                If Not objToolButtonTool.Key = ToolbuttonKey.tbEditSorter.ToString Then
                    tmpNewPopupButtonToolColl.Add(objToolButtonTool)
                End If
            Next

            ' Caches the collections in the instance fields and sets the flag, so the next
            ' activation skips the Tools calls.
            gToolsToInsertColl = New Microsoft.VisualBasic.Collection
            gNewPopupButtonsColl = New Microsoft.VisualBasic.Collection
            gToolsToInsertColl = tmpToolButtonToolColl
            gNewPopupButtonsColl = tmpNewPopupButtonToolColl
            bLocalToolbarCreated = True
        Else
            tmpToolButtonToolColl = gToolsToInsertColl
            tmpNewPopupButtonToolColl = gNewPopupButtonsColl
        End If

        CreateSpecificToolbar(tmpToolButtonToolColl, Nothing, tmpNewPopupButtonToolColl, pToolbar, pToolbarManager)

    End Function

    ''' <summary>
    ''' Builds the toolbar through Tools.CreateMyToolbar and stores it and the manager in the shared
    ''' fields, which the Toolbar and ToolbarManager properties return.
    ''' </summary>
    Function CreateSpecificToolbar(ByVal pButtonToolColl As Collection, ByVal pNewButtonTool As Infragistics.Win.UltraWinToolbars.ButtonTool, ByVal pNewPopupButtonToolColl As Collection, ByVal pToolbar As Infragistics.Win.UltraWinToolbars.UltraToolbar, ByVal pToolbarManager As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager) As Infragistics.Win.UltraWinToolbars.UltraToolbar

        Dim oToolBar As New Tools(m_AppEngine)

        m_Toolbar = oToolBar.CreateMyToolbar(pButtonToolColl, pNewButtonTool, pNewPopupButtonToolColl, pToolbar, pToolbarManager)
        m_ToolbarManager = pToolbarManager
        Return m_Toolbar

    End Function

    Private Function ResetToolbar()

    End Function


    ''' <summary>
    ''' Copies the four named grid sums into the text boxes. When the grid was never configured
    ''' there are no summaries, so the boxes keep their current text.
    ''' </summary>
    Private Sub RefreshSummaries()
        grdAuditTrail.Refresh()
		If grdAuditTrail.Rows.SummaryValues.Count > 0 Then
			txtNetTotal.Text = grdAuditTrail.Rows.SummaryValues.Item("NetAmount").Value
			txtDiscountTotal.Text = grdAuditTrail.Rows.SummaryValues.Item("DiscountAmount").Value
			txtTotal.Text = grdAuditTrail.Rows.SummaryValues.Item("TotalAmount").Value
			txtVATTotal.Text = grdAuditTrail.Rows.SummaryValues.Item("TaxAmount").Value
		End If
	End Sub

    ''' <summary>
    ''' Acts only when this control's form is the manager's active generic form, so one click
    ''' exports only the grid the user is looking at.
    ''' </summary>
    Private Sub ExportToExcel()
        'check that the window calling this is actually the active window
        If Not Me.ParentForm Is Nothing Then
            If Not m_oForms Is Nothing Then
                If Me.ParentForm Is m_oForms.ActiveGenericForm Then
                    Try
                        Dim saveasDialog As FileDialog
                        saveasDialog = New System.Windows.Forms.SaveFileDialog
                        saveasDialog.CheckPathExists = True
                        saveasDialog.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
                        saveasDialog.DefaultExt = ".xls"
                        saveasDialog.AddExtension = True
                        saveasDialog.Filter = "Excel files (*.xls)|*.xls|All files (*.*)|*.*"
                        saveasDialog.ShowDialog()

                        ' A cancelled dialog leaves FileName empty, so nothing is exported.
                        If Not saveasDialog.FileName = "" Then
                            ' FileLimitBehaviour is ThrowException, so an export past the sheet
                            ' limits throws. The catch below shows its message to the user.
                            ExcelExport.Export(grdAuditTrail, saveasDialog.FileName)
                        End If

                    Catch exp As Exception
                        ' tell the user the export did not complete
                        MessageBox.Show(exp.Message)
                    End Try
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Paints only while the grid is unbound. The text is centred across the width and placed a
    ''' third of the way down. For a 600 by 300 grid and a 200-pixel message it starts at 200, 100.
    ''' </summary>
    Private Sub DrawMessage(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles grdAuditTrail.Paint
        If Not grdAuditTrail.DataSource Is Nothing Then Return

        Dim Message As String = "There are no items to show in this view."
        Dim MessageFont As Font = grdAuditTrail.Font
        Dim MessageLength As Integer = e.Graphics.MeasureString(Message, MessageFont).Width
        Dim MessageOrigin As PointF = New PointF((grdAuditTrail.Width - MessageLength) / 2, grdAuditTrail.Height / 3)

        e.Graphics.DrawString(Message, grdAuditTrail.Font, System.Drawing.SystemBrushes.ControlText, MessageOrigin)

    End Sub
    ''' <summary>
    ''' MyBase.OnLoad raises Load, so AuditTrailGrid_Load binds the grid before the grid style is
    ''' applied.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)
        BRAROZO.SME.UI.Win.ExtendedControlsVB.VisualStyles.Colors.SetGridStyle(grdAuditTrail)
    End Sub

    ''' <summary>
    ''' Choosing All disables the date pickers; cmdUpdate_Click then clears the date filter.
    ''' </summary>
    Private Sub rbAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbAll.CheckedChanged
        If rbAll.Checked = True Then
            EnableDateSelectors(False)
        End If
    End Sub

    Private Sub rbDateRange_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbDateRange.CheckedChanged
        If rbDateRange.Checked = True Then
            EnableDateSelectors(True)
        End If
    End Sub

    Private Sub EnableDateSelectors(ByVal enable As Boolean)
        dateFrom.Enabled = enable
        dateTo.Enabled = enable
    End Sub

    ''' <summary>
    ''' Rebuilds the TransactionDate filter from scratch. The column check skips an unbound grid,
    ''' which has no columns to filter. With All selected the conditions stay cleared and every row
    ''' shows. With a range, rows from dateFrom to dateTo are kept, both ends included.
    ''' </summary>
    Private Sub cmdUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUpdate.Click

        If grdAuditTrail.DisplayLayout.Bands(0).Columns.Count > 0 Then

            grdAuditTrail.DisplayLayout.Bands(0).ColumnFilters("TransactionDate").FilterConditions.Clear()

            If rbDateRange.Checked = True Then
                grdAuditTrail.DisplayLayout.Bands(0).ColumnFilters("TransactionDate").FilterConditions.Add(Infragistics.Win.UltraWinGrid.FilterComparisionOperator.GreaterThanOrEqualTo, dateFrom.Value)
                grdAuditTrail.DisplayLayout.Bands(0).ColumnFilters("TransactionDate").FilterConditions.Add(Infragistics.Win.UltraWinGrid.FilterComparisionOperator.LessThanOrEqualTo, dateTo.Value)
            End If
        End If

        'refresh summaries
        RefreshSummaries()

    End Sub

    Private Sub grdAuditTrail_InitializeRow(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeRowEventArgs) Handles grdAuditTrail.InitializeRow

    End Sub


    ''' <summary>
    ''' Adds one row's amounts to the running totals in the four text boxes. The enum picks the
    ''' event-args type the row comes from. Each box must already hold a number, as
    ''' ReInitializeTotalTextboxes leaves it, or CDec throws.
    ''' </summary>
    Private Sub UpdateAmountTotals(ByVal e As Object, ByVal objTotalAmountsFor As TotalAmountsFor)

        Dim objRowArgs As Object

        Select Case objTotalAmountsFor

            Case TotalAmountsFor.INITIAL_ROW_INTIALIZATION
                objRowArgs = CType(e, Infragistics.Win.UltraWinGrid.InitializeRowEventArgs)

            Case TotalAmountsFor.FILTERED_ROW_INTIALIZATION
                objRowArgs = CType(e, Infragistics.Win.UltraWinGrid.FilterRowEventArgs)
        End Select

        txtNetTotal.Text = (CDec(txtNetTotal.Text) + _
                    CDec(objRowArgs.Row.Cells("NetAmount").Value)).ToString()
        txtVATTotal.Text = (CDec(txtVATTotal.Text) + _
                      CDec(e.Row.Cells("TaxAmount").Value)).ToString()
        txtTotal.Text = (CDec(txtTotal.Text) + _
                    CDec(objRowArgs.Row.Cells("TotalAmount").Value)).ToString()
        txtDiscountTotal.Text = (CDec(txtDiscountTotal.Text) + _
                   CDec(objRowArgs.Row.Cells("DiscountAmount").Value)).ToString()

    End Sub

    ''' <summary>
    ''' Puts a numeric starting value in each box so the CDec additions in UpdateAmountTotals have
    ''' something to add to.
    ''' </summary>
    Private Sub ReInitializeTotalTextboxes()
        txtNetTotal.Text = "0.00"
        txtVATTotal.Text = "0.00"
        txtTotal.Text = "0.00"
        txtDiscountTotal.Text = "0.00"
    End Sub

    ''' <summary>
    ''' Tells UpdateAmountTotals which event-args type it was given.
    ''' </summary>
    Private Enum TotalAmountsFor
        INITIAL_ROW_INTIALIZATION
        FILTERED_ROW_INTIALIZATION
    End Enum

End Class
