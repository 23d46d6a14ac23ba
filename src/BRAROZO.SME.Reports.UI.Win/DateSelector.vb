Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinToolbars
Imports Infragistics.Win

Public Class DateSelector

    ' Control constructor, loads the class
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Shared means one events object serves every DateSelector in the process. Each selector
    ''' raises the same grid update event.
    ''' </summary>
    Public Shared WithEvents m_Events As BRAROZO.SME.Financials.Win.Events.Events = New BRAROZO.SME.Financials.Win.Events.Events

    ' Private Member Variables
    Private rangeType As OPT_BUTTONS
    Private startPeriod As Integer
    Private endPeriod As Integer
    Private startDateText As String
    Private endDateText As String
    Private startDate As Date
    Private endDate As Date
    Private connectionString As String
    Private appBookkeeping As Brarozo.SME.Financials.BusinessLogic.appEngine
    Private vatPeriod As Boolean
    ''' <summary>
    ''' When True, changing one date control does not adjust or clear the other one.
    ''' </summary>
    Private doNotSetOtherDate As Boolean
    Private m_UsingHideTransactions As Boolean
    Private m_UsingBalanceBroughtForward As Boolean

    ' Public Members (Object Properties)
    Public Enum OPT_BUTTONS
        ''' <summary>
        ''' These values are the range type reported through reportTypeNumber.
        ''' </summary>
        BUTTON_ALL_TRANS = 0
        BUTTON_CURRENT_PERIOD = 1
        BUTTON_DATE_RANGE = 2
        BUTTON_PERIOD_RANGE = 3
    End Enum

    Public Property reportTypeNumber() As OPT_BUTTONS
        Get
            Return rangeType
        End Get
        Set(ByVal Value As OPT_BUTTONS)
            rangeType = Value
        End Set
    End Property

    Public Property VATPeriods() As Boolean
        Get
            Return vatPeriod
        End Get
        Set(ByVal Value As Boolean)
            vatPeriod = Value
        End Set
    End Property

    Public Property StartingDate() As Date
        Get
            Return startDate
        End Get
        Set(ByVal Value As Date)
            startDate = Value
        End Set
    End Property

    Public Property EndingDate() As Date
        Get
            Return endDate
        End Get
        Set(ByVal Value As Date)
            endDate = Value
        End Set
    End Property

    Public Property StartingPeriod() As Integer
        Get
            ' When All is checked, no date range information are returned
            If rbAll.Checked Then startPeriod = 1
            Return startPeriod
        End Get
        Set(ByVal Value As Integer)
            startPeriod = Value
        End Set
    End Property

    Public Property EndingPeriod() As Integer
        Get
            ' When All is checked, no date range information are returned
            If rbAll.Checked Then Call getEndPeriod()
            Return endPeriod
        End Get
        Set(ByVal Value As Integer)
            endPeriod = Value
        End Set
    End Property

    Public Property setAppEngine() As Brarozo.SME.Financials.BusinessLogic.appEngine
        Get
            Return appBookkeeping
        End Get
        Set(ByVal Value As Brarozo.SME.Financials.BusinessLogic.appEngine)
            ' Note: The appEngine MUST be set before this facility can be used

            ' Get connection string from property
            appBookkeeping = Value
            ' The combos are bound here, using the value VATPeriods has at this moment. VATPeriods
            ' must be set first, because changing it later does not rebind the combos.
            If Not appBookkeeping Is Nothing Then
                connectionString = appBookkeeping.ConnectionBroker
                If vatPeriod Then
                    Call PopulateVATPeriodCombo()
                Else
                    Call PopulatePeriodCombo()
                End If
            End If
        End Set
    End Property

    ' Public property that determines if the hide paid option should be shown 
    Public Property HideTransactions() As Boolean
        Get
            Return m_UsingHideTransactions
        End Get
        Set(ByVal Value As Boolean)
            m_UsingHideTransactions = Value
            ' The assigned value decides whether the check box is visible. Only the stored flag
            ' decides whether the option buttons change it.
            chkHidePaid.Visible = Value
        End Set
    End Property

    ' Public property that determines if the Show Balance Brought Forward option should be shown 
    Public Property ShowBalanceBroughtForward() As Boolean
        Get
            Return m_UsingBalanceBroughtForward
        End Get
        Set(ByVal Value As Boolean)
            m_UsingBalanceBroughtForward = Value
            ' The assigned value decides whether the check box is visible. The stored flag alone controls whether
            ' the option buttons enable or set it.
            chkShowBalanceBroughtForward.Visible = Value
        End Set
    End Property

    Private Sub rbAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbAll.CheckedChanged
        If rbAll.Checked Then
            ' If bleed forward is allowed then disable the option
            If m_UsingBalanceBroughtForward Then
                chkShowBalanceBroughtForward.Checked = False
                chkShowBalanceBroughtForward.Enabled = False
            End If

            ' If hide paid is used then allow it
            If m_UsingHideTransactions Then chkHidePaid.Checked = True
            ' All disables both the date fields and the period fields.
            Call enableFields(False, False)
            m_Events.FireNomTransGridUpdateEvent()
            rangeType = OPT_BUTTONS.BUTTON_ALL_TRANS
        End If
    End Sub

    Private Sub rbCurrent_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbCurrent.CheckedChanged
        If rbCurrent.Checked Then
            ' If bleed forward is allowed then enable the option
            If m_UsingBalanceBroughtForward Then
                chkShowBalanceBroughtForward.Enabled = True
                ' This reads the company default, so appEngine must already be set when the option
                ' is used.
                chkShowBalanceBroughtForward.Checked = appBookkeeping.BalanceBroughtForward
            End If

            ' If hide paid is used then disallow it
            If m_UsingHideTransactions Then chkHidePaid.Checked = False
            Call enableFields(False, False)
            m_Events.FireNomTransGridUpdateEvent()
            rangeType = OPT_BUTTONS.BUTTON_CURRENT_PERIOD
        End If
    End Sub

    Private Sub rbDateRange_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbDateRange.CheckedChanged
        If rbDateRange.Checked Then
            ' If bleed forward is allowed then enable the option
            If m_UsingBalanceBroughtForward Then
                chkShowBalanceBroughtForward.Enabled = True
                chkShowBalanceBroughtForward.Checked = appBookkeeping.BalanceBroughtForward
            End If

            ' If hide paid is used then allow it
            If m_UsingHideTransactions Then chkHidePaid.Checked = True
            Call enableFields(True, False)
            m_Events.FireNomTransGridUpdateEvent()
            rangeType = OPT_BUTTONS.BUTTON_DATE_RANGE
        End If
    End Sub

    Private Sub rbPeriodRange_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbPeriodRange.CheckedChanged
        If rbPeriodRange.Checked Then
            ' If bleed forward is allowed then enable the option
            If m_UsingBalanceBroughtForward Then
                chkShowBalanceBroughtForward.Enabled = True
                chkShowBalanceBroughtForward.Checked = appBookkeeping.BalanceBroughtForward
            End If

            ' If hide paid is used then allow it
            If m_UsingHideTransactions Then chkHidePaid.Checked = True
            ' Only the period combos are editable for a period range.
            Call enableFields(False, True)
            m_Events.FireNomTransGridUpdateEvent()
            rangeType = OPT_BUTTONS.BUTTON_PERIOD_RANGE
        End If
    End Sub

    Private Sub enableFields(ByVal dateRange As Boolean, ByVal periodRange As Boolean)
        dateStart.Enabled = dateRange
        dateEnd.Enabled = dateRange
        cmbPeriodStart.Enabled = periodRange
        cmbPeriodEnd.Enabled = periodRange
    End Sub

    Private Sub cmbPeriodStart_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbPeriodStart.TextChanged
        ' Clearing the combo text does not refresh the grid. Only a non-empty value does.
        If cmbPeriodStart.Text.Length > 0 Then m_Events.FireNomTransGridUpdateEvent()
    End Sub

    Private Sub cmbPeriodStart_RowSelected(ByVal sender As Object, ByVal e As RowSelectedEventArgs) Handles cmbPeriodStart.RowSelected
        If Not e.Row Is Nothing Then

            ' Populate the period start and end date fields according to selected Period No
            lblPeriodStart.Text = e.Row.Cells("PeriodStartDate").Text
            If VATPeriods Then
                ' "Start of Trading" cannot be cast to a date. The start date falls back to the
                ' VAT default minimum, while the text is kept for the range description.
                If e.Row.Cells("PeriodStartDate").Text.Trim.ToUpper = "START OF TRADING" Then
                    startDateText = CType(e.Row.Cells("PeriodStartDate").Value, String)
                    startDate = vatTransPeriod.DefaultPeriodMinDate
                Else
                    startDateText = CType(e.Row.Cells("PeriodStartDate").Value, String)
                    startDate = CType(e.Row.Cells("PeriodStartDate").Value, Date)
                End If
            Else
                startDate = CType(e.Row.Cells("PeriodStartDate").Value, Date)
            End If

            ' Determine the appropriate START period identifier to store
            ' we store the PeriodNo for VAT periods and PeriodID for other periods
            If vatPeriod Then
                ' The period identifier stored here must match the combo ValueMember: PeriodNo for
                ' VAT periods and PeriodID otherwise.
                startPeriod = CType(e.Row.Cells("PeriodNo").Value, Integer)
            Else
                startPeriod = CType(e.Row.Cells("PeriodID").Value, Integer)
            End If

            ' Hides the value of the selected cmbPeriodStart row if there is no value in cmbPeriodEnd
            ' to prevent incorrect selection of the same month from cmbPeriodEnd.
            If cmbPeriodEnd.Text.Trim.Length = 0 Then
                ' An empty end combo takes the start row, giving a one-period range. An end period
                ' that starts before the new start is also moved up to the start row.
                cmbPeriodEnd.SelectedRow = cmbPeriodEnd.Rows(cmbPeriodStart.SelectedRow.Index)
            ElseIf cmbPeriodEnd.SelectedRow.Cells("PeriodStartDate").Value < cmbPeriodStart.SelectedRow.Cells("PeriodStartDate").Value Then
                cmbPeriodEnd.SelectedRow = cmbPeriodEnd.Rows(cmbPeriodStart.SelectedRow.Index)
            End If

        Else
            ' A cleared start row also clears the end combo text. The start falls back to the run
            ' date, which requires appEngine.
            lblPeriodStart.Text = ""
            cmbPeriodEnd.Text = ""
            startDate = appBookkeeping.RunDate
            startPeriod = 0
        End If
    End Sub

    Private Sub cmbPeriodEnd_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbPeriodEnd.TextChanged
        ' Only a non-empty value triggers the grid refresh, so clearing the text does not.
        If cmbPeriodEnd.Text.Length > 0 Then m_Events.FireNomTransGridUpdateEvent()
    End Sub

    Private Sub cmbPeriodEnd_RowSelected(ByVal sender As Object, ByVal e As RowSelectedEventArgs) Handles cmbPeriodEnd.RowSelected
        If Not e.Row Is Nothing Then

            ' Hides the value of the selected cmbPeriodEnd row if there is no value in cmbPeriodStart
            ' to prevent incorrect selection of the same month from cmbPeriodStart.
            If cmbPeriodStart.Text.Trim.Length = 0 Then
                ' An empty start combo takes the same row as the end combo. This works by index
                ' because both combos share one data source.
                cmbPeriodStart.SelectedRow = cmbPeriodStart.Rows(cmbPeriodEnd.SelectedRow.Index)
            Else
                ' For VAT periods the comparison is skipped when the start row is "Start of
                ' Trading". That cell holds text, not a date, so it cannot be ordered against the
                ' end row's date.
                If VATPeriods Then
                    ' for non tax periods then check whether the start date is less than the current
                    ' Period End date If it is then make its value the same as cmbPeriod
                    ' Make an exclusion for "Start of Trading"
                    If cmbPeriodStart.SelectedRow.Cells("PeriodStartDate").Value = "Start of Trading" Then
                    ElseIf cmbPeriodEnd.SelectedRow.Cells("PeriodStartDate").Value < _
                     cmbPeriodStart.SelectedRow.Cells("PeriodStartDate").Value Then
                        cmbPeriodStart.SelectedRow = cmbPeriodStart.Rows(cmbPeriodEnd.SelectedRow.Index)
                    End If
                Else
                    If cmbPeriodEnd.SelectedRow.Cells("PeriodStartDate").Value < _
                     cmbPeriodStart.SelectedRow.Cells("PeriodStartDate").Value Then
                        cmbPeriodStart.SelectedRow = cmbPeriodStart.Rows(cmbPeriodEnd.SelectedRow.Index)
                    End If
                End If
            End If

            If VATPeriods Then
                ' For an open-ended VAT period, the label shows the run date. If the run date is
                ' before the start date, the label shows the day after the start instead. For
                ' example, a start of 1 April with a run date of 15 March shows 2 April.
                If e.Row.Cells("PeriodEndDate").Value = vatTransPeriod.DefaultPeriodMaxDate Then
                    If appBookkeeping.RunDate >= startDate Then
                        lblPeriodEnd.Text = appBookkeeping.RunDate.ToShortDateString()
                    Else
                        lblPeriodEnd.Text = startDate.AddDays(1).ToShortDateString()
                    End If
                Else
                    ' For VAT periods the label uses the EndPeriod column filled in InitializeRow.
                    lblPeriodEnd.Text = e.Row.Cells("EndPeriod").Text
                End If
            Else
                lblPeriodEnd.Text = e.Row.Cells("PeriodEndDate").Text
            End If

            ' Return the Period No as the End Period for VAT Periods and the End Date for other Period types
            If VATPeriods Then
                If e.Row.Cells("PeriodEndDate").Value = vatTransPeriod.DefaultPeriodMaxDate Then
                    ' endDate keeps the open-ended maximum date so the range covers the whole open
                    ' period. Only the text shown in the description is capped.
                    endDate = vatTransPeriod.DefaultPeriodMaxDate
                    If appBookkeeping.RunDate >= startDate Then
                        endDateText = appBookkeeping.RunDate.ToShortDateString()
                    Else
                        endDateText = startDate.AddDays(1).ToShortDateString()
                    End If
                Else
                    endDateText = e.Row.Cells("EndPeriod").Text
                    ' This cast assumes EndPeriod holds a date string. Open-ended rows are handled
                    ' above, before reaching this line.
                    endDate = CType(e.Row.Cells("EndPeriod").Value, Date)
                End If
            Else
                endDate = CType(e.Row.Cells("PeriodEndDate").Value, Date)
            End If

            ' Determine the appropriate END period identifier to store
            ' we store the PeriodNo for VAT periods and PeriodID for other periods
            If vatPeriod Then
                endPeriod = CType(e.Row.Cells("PeriodNo").Value, Integer)
            Else
                endPeriod = CType(e.Row.Cells("PeriodID").Value, Integer)
            End If
        Else
            lblPeriodEnd.Text = ""
            ' A cleared end row also clears the start combo text. The end falls back to the run
            ' date.
            cmbPeriodStart.Text = ""
            endPeriod = 0
            endDate = appBookkeeping.RunDate
        End If
    End Sub

    Private Sub PopulatePeriodCombo()
        ' Get the Period information from the Financials application
        ' Then populate the Period Start and End Date Combo controls
        Dim Periods As New BRAROZO.SME.Period.cPeriodList
        Periods.Populate(connectionString)

        ' Bind the combos to the DataSource
        cmbPeriodStart.DataSource = Periods
        ' The same list instance feeds both combos, so a row index in one combo names the same
        ' period in the other. The start and end handlers rely on this when they copy a selection
        ' across.
        cmbPeriodEnd.DataSource = Periods

        ' Apply DropDownList styles to combos
        Call SetupComboStyles(cmbPeriodStart)
        Call SetupComboStyles(cmbPeriodEnd)
    End Sub

    Private Sub PopulateVATPeriodCombo()
        ' Get the Period information from the Financials application
        ' Then populate the Period Start and End Date Combo controls
        Dim Periods As New BRAROZO.SME.Period.cVATPeriodList
        Periods.Populate(connectionString)

        ' Bind the combos to the DataSource
        cmbPeriodStart.DataSource = Periods
        cmbPeriodEnd.DataSource = Periods

        ' Apply DropDownList styles to combos
        Call SetupComboStyles(cmbPeriodStart)
        Call SetupComboStyles(cmbPeriodEnd)
    End Sub

    Private Sub SetupComboStyles(ByVal combo As Infragistics.Win.UltraWinGrid.UltraCombo)
        ' Set the value for non-VAT periods to PeriodID, whilst still displaying the PeriodNo
        ' Use PeriodNo for VAT periods
        If vatPeriod Then
            ' Non-VAT combos return PeriodID but still display PeriodNo. That is why GetRangeDesc
            ' looks the period up again to show its number.
            combo.ValueMember = "PeriodNo"
        Else
            combo.ValueMember = "PeriodID"
        End If
        combo.DisplayMember = "PeriodNo"

        Dim loop1 As Integer
        Dim band As UltraGridBand
        Dim colName As String

        ' Get Periods grid band to edit.
        band = combo.DisplayLayout.Bands(0)

        ' Only PeriodNo, the start date and one end date column stay visible. Any other column in
        ' the bound list is hidden.
        For loop1 = 0 To band.Columns.Count - 1
            ' Use non-abbreviated column names to make these statements easier to read.
            colName = UCase(band.Columns(loop1).Key)
            If colName = "PERIODNO" Then
                band.Columns(loop1).Width = 60
                band.Columns(loop1).Header.VisiblePosition = 0
            ElseIf colName = "PERIODSTARTDATE" Then
                band.Columns(loop1).Width = 100
                band.Columns(loop1).Header.VisiblePosition = 1
                band.Columns(loop1).Header.Caption = "Start of Period"
            ElseIf colName = "PERIODENDDATE" Then
                ' VAT lists show the formatted EndPeriod column instead of the raw end date.
                If VATPeriods Then
                    ' When a VAT period, then hide this if selected
                    band.Columns(loop1).Hidden = True
                Else
                    band.Columns(loop1).Width = 100
                    band.Columns(loop1).Header.VisiblePosition = 3
                    band.Columns(loop1).Header.Caption = "End of Period"
                End If
            ElseIf colName = "ENDPERIOD" Then    ' Append the formatted End Date Column and rename
                If VATPeriods Then
                    band.Columns(loop1).Width = 100
                    band.Columns(loop1).Header.VisiblePosition = 4
                    band.Columns(loop1).Header.Caption = "End of Period"
                Else
                    ' Hide this column
                    band.Columns(loop1).Hidden = True
                End If
            Else
                ' Remove this column from the view. 
                band.Columns(loop1).Hidden = True
            End If
        Next
        band = Nothing
    End Sub

    Private Sub getEndPeriod()
        ' Determine the current maximum end date for periods
        If Not appBookkeeping Is Nothing Then
            Dim periodCalculator As New BRAROZO.SME.Period.CalculatePeriodEndDates
            ' The result is a PeriodID, which matches what non-VAT period ranges store in
            ' endPeriod.
            endPeriod = periodCalculator.GetMaxPeriodID(connectionString)
        End If
    End Sub

    Private Sub cmbPeriodStart_InitializeRow(ByVal sender As Object, ByVal e As InitializeRowEventArgs) Handles cmbPeriodStart.InitializeRow
        If vatPeriod Then
            ' Open-ended VAT periods leave EndPeriod blank. Other periods copy the formatted end
            ' date into it. EndPeriod must already exist, so InitializeLayout has to run before
            ' rows are initialised.
            If e.Row.Cells("PeriodEndDate").Value = vatTransPeriod.DefaultPeriodMaxDate Then
                e.Row.Cells("EndPeriod").Value = ""
            Else
                e.Row.Cells("EndPeriod").Value = e.Row.Cells("PeriodEndDate").Text
            End If
        End If
    End Sub

    Private Sub cmbPeriodEnd_InitializeRow(ByVal sender As Object, ByVal e As InitializeRowEventArgs) Handles cmbPeriodEnd.InitializeRow
        If vatPeriod Then
            If e.Row.Cells("PeriodEndDate").Value = vatTransPeriod.DefaultPeriodMaxDate Then
                e.Row.Cells("EndPeriod").Value = ""
            Else
                e.Row.Cells("EndPeriod").Value = e.Row.Cells("PeriodEndDate").Text
            End If
        End If
    End Sub

    ''' <summary>
    ''' For All and Current Period, only the first string is assigned. The second keeps whatever the
    ''' caller passed in.
    ''' </summary>
    Public Sub GetRangeDesc(ByRef sRangeDesc1 As String, ByRef sRangeDesc2 As String)
        ' This sub returns a string pair representing the date range selected
        If rbAll.Checked Then
            sRangeDesc1 = "All Transactions"
        ElseIf rbCurrent.Checked Then
            sRangeDesc1 = "Current Period"
        ElseIf rbDateRange.Checked Then
            sRangeDesc1 = startDate.ToShortDateString
            sRangeDesc2 = endDate.ToShortDateString
        Else  'rbPeriodRange is checked
            If VATPeriods Then
                ' startDateText and endDateText are set only by VAT period selections, so this
                ' branch relies on those rows having been chosen.
                sRangeDesc1 = startPeriod.ToString & " - " & startDateText
                sRangeDesc2 = endPeriod.ToString & " - " & endDateText
            Else
                Dim oPeriod As BRAROZO.SME.Period.cPeriod
                ' A PeriodID has no readable number, so each end of the range is reloaded from the
                ' database to get its PeriodNo.
                Dim startPeriods As New BRAROZO.SME.Period.cPeriod(connectionString)
                oPeriod = New BRAROZO.SME.Period.cPeriod(connectionString)
                startPeriods.PeriodId = startPeriod
                startPeriods.Refresh()
                oPeriod.PeriodId = endPeriod
                oPeriod.Refresh()
                sRangeDesc1 = startPeriods.PeriodNo.ToString & " - " & CType(startDate, String)
                sRangeDesc2 = oPeriod.PeriodNo.ToString & " - " & CType(endDate, String)
            End If
        End If
    End Sub

    Private Sub cmbPeriodEnd_InitializeLayout(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles cmbPeriodEnd.InitializeLayout
        Dim Layout As UltraGridLayout = e.Layout
        Dim Band As UltraGridBand = cmbPeriodEnd.DisplayLayout.Bands(0)

        ' This adds an unbound column at the end of the band. It is typed as String so
        ' InitializeRow can store a blank for open-ended periods.
        Band.Columns.Insert(Band.Columns.Count, "EndPeriod")

        Band.Columns("EndPeriod").DataType = GetType(System.String)
        Band.Columns("EndPeriod").Header.VisiblePosition = 4
        Band = Nothing
        Layout = Nothing
    End Sub

    Private Sub cmbPeriodStart_InitializeLayout(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles cmbPeriodStart.InitializeLayout
        Dim Layout As UltraGridLayout = e.Layout
        Dim Band As UltraGridBand = cmbPeriodStart.DisplayLayout.Bands(0)

        Band.Columns.Insert(Band.Columns.Count, "EndPeriod")

        Band.Columns("EndPeriod").DataType = GetType(System.String)
        Band.Columns("EndPeriod").Header.VisiblePosition = 4
        Band = Nothing
        Layout = Nothing
    End Sub

    '--------------------------------------
    ' Gotcha here! When you use ScriptMaker with SQL server on another server, you get problems with Date formats.
    ' In this case the formats are erratic, and need to be resolved. To do this set the date fields to NULL in the database
    ' when allocating, and re-set on the Layout form to more controlled formats.
    '--------------------------------------
    Private Sub DateSelector_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Remove the default values
        dateEnd.Value = DBNull.Value
        ' A DBNull value shows the null date label, so neither date is set until the user picks
        ' one. Properties set before the control is first shown take effect here.
        dateStart.Value = DBNull.Value

        ' The default setting for VAT periods is the current period
        If VATPeriods Then Me.rbCurrent.Checked = True
        ' Only showing transactions that are unmatched. Therefore ensure this is checked.
        If m_UsingHideTransactions Then Me.chkHidePaid.Checked = True

    End Sub


    ' Start/End Date Events
    '----------------------
    Private Sub dateStart_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dateStart.TextChanged
        ' Has a date selection occured?
        If (dateStart.Value IsNot DBNull.Value) Then
            ' Set the date value
            startDate = CDate(dateStart.Text)

            ' First select this date range
            If Not doNotSetOtherDate Then
                ' An empty end date takes the start date, giving a single-day range. An end date
                ' earlier than the new start is also moved to the start date. For example, picking
                ' 10 May as the start with an end of 3 May makes both 10 May.
                If (dateEnd.Value Is DBNull.Value) Then
                    ' Set the end dates to the start date value to define
                    ' the range for a single day only.
                    ' ---------------------
                    dateEnd.Value = dateStart.Value
                    endDate = CDate(dateStart.Text)
                Else
                    ' Date End is already populated, therefore does it need to be adjusted?
                    If dateEnd.Value < dateStart.Value Then
                        ' Set the end dates to the start date value to define
                        ' the range for the day selected
                        ' ---------------------
                        dateEnd.Value = dateStart.Value
                        endDate = CDate(dateStart.Text)
                    End If
                End If
            End If
            ' The grid update fires on every non-null change, even while the other date is being
            ' seeded.
            m_Events.FireNomTransGridUpdateEvent()
        Else
            ' Is set to NULL. Therefore set the End Date to NULL as well
            If Not doNotSetOtherDate Then dateEnd.Value = DBNull.Value
        End If
    End Sub

    Private Sub dateEnd_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dateEnd.TextChanged
        ' Has a date selection occured?
        If (dateEnd.Value IsNot DBNull.Value) Then
            ' Set the end date value
            endDate = CDate(dateEnd.Text)

            ' First select this date range
            If Not doNotSetOtherDate Then
                ' Date End is already populated, therefore does it need to be adjusted?
                If (dateStart.Value Is DBNull.Value) Then
                    ' Set the end dates to the end date value to define
                    ' the range for a single day only.
                    ' ---------------------
                    dateStart.Value = dateEnd.Value
                    ' An empty start date takes the end date. A start date later than the new end
                    ' is pulled back to it.
                    startDate = CDate(dateEnd.Text)
                Else
                    ' Date End is already populated, therefore does it need to be adjusted?
                    If dateStart.Value > dateEnd.Value Then
                        ' Set the end dates to the start date value to define
                        ' the range for the day selected
                        ' ---------------------
                        dateStart.Value = dateEnd.Value
                        startDate = CDate(dateEnd.Text)
                    End If
                End If
            End If
            m_Events.FireNomTransGridUpdateEvent()
        Else
            If Not doNotSetOtherDate Then
                ' Clearing the end date clears the start control too. The start value falls back
                ' to the run date.
                dateStart.Value = DBNull.Value
                ' Set the Start Date Values to the current system date.
                startDate = appBookkeeping.RunDate
            End If
        End If
    End Sub

    Private Sub dateEnd_BeforeDropDown(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles dateEnd.BeforeDropDown
        ' Set the start and end date values to value of the system run date if the values are currently empty
        If (dateEnd.Value Is DBNull.Value) Then
            ' This flag stops the TextChanged handler from copying this value into the other date
            ' while the empty calendar is seeded with the run date. It must be cleared straight
            ' after the assignment.
            doNotSetOtherDate = True
            dateEnd.Value = appBookkeeping.RunDate
            endDate = CDate(dateEnd.Value)
            doNotSetOtherDate = False
        End If
    End Sub

    Private Sub dateStart_BeforeDropDown(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles dateStart.BeforeDropDown
        ' Set the start and end date values to value of the system run date if the values are currently empty
        If (dateStart.Value Is DBNull.Value) Then
            doNotSetOtherDate = True
            dateStart.Value = appBookkeeping.RunDate
            startDate = CDate(dateStart.Value)
            doNotSetOtherDate = False
        End If
    End Sub

    Private Sub dateStart_AfterCloseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles dateStart.AfterCloseUp
        ' This reruns the text handler after the calendar closes, so the range rules and the grid
        ' update are applied to the date picked there.
        dateStart_TextChanged(sender, e)
    End Sub

    Private Sub dateEnd_AfterCloseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles dateEnd.AfterCloseUp
        ' This reruns the end date handler after the calendar closes, applying the same rules to
        ' the picked date.
        dateEnd_TextChanged(sender, e)
    End Sub

End Class
