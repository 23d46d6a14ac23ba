' Runs a modal upgrade step in which the user chooses how the new accounting year is split into
' periods and when the first period ends, then writes those periods to the database. On load it
' reads earlier year-end dates. If there are any, it lists them in grdYears with an extra per-year
' period column and seeds the month, year and date inputs from the latest one. Every change to
' period type, month, year or end date stores a new m_PeriodEnd and reruns CalculatePeriods, which
' rebuilds m_PeriodList and rebinds cmbPeriods. OK validates, asks for confirmation and runs
' SortAndSavePeriods; until m_PeriodsSaved is set, the form refuses to close.
Imports System
Imports BRAROZO.SME.Period
Imports BRAROZO.SME.UI.Win.ExtendedControlsVB
Imports BRAROZO.SME.Functions
Imports BRAROZO.SME.Period.UI.Win

Public Class UpgradedCompanyPeriodDetails
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#End Region

#Region " Member Variables "

    ''' <summary>
    ''' Set only through the AppEngine property, whose setter copies its ConnectionBroker into
    ''' m_ConnectionString.
    ''' </summary>
    Private m_AppEngine As Brarozo.SME.Financials.BusinessLogic.appEngine
    ''' <summary>
    ''' Used by every database call on this form; it must be set through AppEngine before the form
    ''' loads, because the Load handler reads the earlier year dates with it.
    ''' </summary>
    Private m_ConnectionString As String
    ''' <summary>
    ''' Earlier year-end dates from GetPreviousYearDates. The last element is treated as the latest
    ''' year and seeds the new dates, and an empty list hides grdYears.
    ''' </summary>
    Private m_YearDates As New ArrayList
    ''' <summary>
    ''' Periods computed for the new year. CalculatePeriods replaces this list on every input
    ''' change, so edits made through the adjuster dialog last only until the next recalculation.
    ''' </summary>
    Private m_PeriodList As New cPeriodList
    ''' <summary>
    ''' Set by the radio button handlers and passed to the period calculator.
    ''' </summary>
    Private m_PeriodEndType As PeriodEndType
    ''' <summary>
    ''' End of the first new period; written by the combo, date picker and radio handlers and read
    ''' by CalculatePeriods.
    ''' </summary>
    Private m_PeriodEnd As Date
    ''' <summary>
    ''' Start date of the period last picked in cmbPeriods.
    ''' </summary>
    Private m_CloseBeforeDate As Date
    ''' <summary>
    ''' Becomes True only at the end of a successful SortAndSavePeriods; while False, OnClosing
    ''' cancels every close.
    ''' </summary>
    Private m_PeriodsSaved As Boolean

#End Region

#Region " Public Properties "
    ''' <summary>
    ''' Key of the unbound period column added to grdYears. setupGridColumns compares upper-cased
    ''' keys against it, so it must stay upper case.
    ''' </summary>
    Private Const KEY_Period As String = "PERIODSETUP"

    Public Property AppEngine() As Brarozo.SME.Financials.BusinessLogic.appEngine
        Get
            Return m_AppEngine
        End Get
        Set(ByVal value As Brarozo.SME.Financials.BusinessLogic.appEngine)
            m_AppEngine = value
            ' A Nothing value leaves the previous connection string in place.
            If Not (m_AppEngine Is Nothing) Then
                m_ConnectionString = m_AppEngine.ConnectionBroker
            End If
        End Set
    End Property

#End Region

#Region " Form Event Handlers "

    ''' <summary>
    ''' The two list fills change SelectedIndex, which fires the combo handlers; these already
    ''' compute periods and bind cmbPeriods, so SetupComboStyles finds columns to style.
    ''' </summary>
    Private Sub UpgradedCompanyPeriodDetails_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim dObj As New GetPreviousYearDates
        Dim dtFirstNoDate As Date
        Dim dtYearEnd As Date
        Dim objRow As Infragistics.Win.UltraWinGrid.UltraGridRow
        Dim rowCount As Integer

        PopulateMonthlyList()
        PopulateYearlyList()
        SetupComboStyles()

        m_YearDates = dObj.YearDates(m_ConnectionString)

        ' With no earlier years, the grid and its labels are hidden and the group box and OK
        ' button move up, and the form height shrinks to fit.
        If m_YearDates.Count = 0 Then

            SetDefaultPeriodEndDate()

            Label1.Visible = False
            Label2.Visible = False
            Label3.Visible = False
            grdYears.Visible = False
            GroupBox1.Location = New Point(8, 8)
            cmdOK.Location = New Point(325, 210)
            Me.Height = 210 + (2 * cmdOK.Height) + 16
        Else
            ' Example: a latest year end of 31 Dec 2009 puts March and 2010 in the combos and 31
            ' Dec 2010 in the picker. Setting the combos fires their handlers, so m_PeriodEnd is
            ' already 31 Mar 2010 when CalculatePeriods runs.
            dtFirstNoDate = CDate(m_YearDates(m_YearDates.Count - 1))

            dtYearEnd = dtFirstNoDate.AddMonths(3)
            cbMonth.SelectedIndex = dtYearEnd.Month - 1
            cbYear.Text = dtYearEnd.Year.ToString
            dtFirstNoDate = dtFirstNoDate.AddYears(1)
            dtpPeriodEnd.Value() = dtFirstNoDate

            grdYears.DataSource = m_YearDates
            Call setupGridColumns()
            grdYears.ActiveRow = grdYears.GetRow(Infragistics.Win.UltraWinGrid.ChildRow.First)
            grdYears.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode)
            grdYears.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.CommitRow)

            Me.CalculatePeriods()
        End If

    End Sub

    ''' <summary>
    ''' Any close request, including the title-bar button, is cancelled with a warning until
    ''' m_PeriodsSaved is True.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        If m_PeriodsSaved = False Then
            MessageBox.Show("It is not possible to cancel the upgrade at this point." & vbNewLine & _
                            "Please select the relevant period details to continue.", "Cancel Upgrade", _
                            MessageBoxButtons.OK, MessageBoxIcon.Warning)
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Dispose runs only when SortAndSavePeriods returns True; a missing period choice or a No
    ''' answer at the confirmation leaves the form open.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        If m_PeriodsSaved = False Then
            If Me.SortAndSavePeriods() Then
                Me.Dispose()
            End If
        End If
    End Sub

    ''' <summary>
    ''' MyBase.OnLoad raises Load first, so the grid style is applied after the Load handler has
    ''' bound and laid out grdYears.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)

        ' Load style. 
        VisualStyles.Colors.SetGridStyle(grdYears)
    End Sub

    ''' <summary>
    ''' Annual periods use the full date picker, set one year after the latest earlier year end or
    ''' to today when there is none; for example, 31 Dec 2009 gives 31 Dec 2010.
    ''' </summary>
    Private Sub rbAnnually_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbAnnually.CheckedChanged
        If rbAnnually.Checked = True Then
            m_PeriodEndType = PeriodEndType.Annually
            If m_YearDates.Count > 0 Then
                Dim dTmpDate As Date
                dTmpDate = CDate(m_YearDates(m_YearDates.Count - 1))
                dtpPeriodEnd.Value() = dTmpDate.AddYears(1)
                m_PeriodEnd = dtpPeriodEnd.DateTime
            Else
                Call SetDefaultPeriodEndDate()
            End If
            Me.ShowFullDate(True)
            Call Me.GetPeriodList()
        End If
    End Sub

    ''' <summary>
    ''' Four-weekly periods also use the full date picker, set 28 days after the latest earlier year
    ''' end; for example, 31 Dec 2009 gives 28 Jan 2010.
    ''' </summary>
    Private Sub rbLunarMonthly_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbLunarMonthly.CheckedChanged
        If rbLunarMonthly.Checked = True Then
            m_PeriodEndType = PeriodEndType.LunarMonthly
            If m_YearDates.Count > 0 Then
                Dim dTmpDate As Date
                dTmpDate = CDate(m_YearDates(m_YearDates.Count - 1))
                dtpPeriodEnd.Value() = dTmpDate.AddDays(28)
                m_PeriodEnd = dtpPeriodEnd.DateTime
            Else
                Call SetDefaultPeriodEndDate()
            End If
            Me.ShowFullDate(True)
            Call Me.GetPeriodList()
        End If
    End Sub

    ''' <summary>
    ''' Monthly periods are entered as month and year only. Setting the combos fires their own
    ''' handlers, and the explicit GetMonthEnd call then fixes m_PeriodEnd to the last day of that
    ''' month; for example, 31 Dec 2009 gives 31 Jan 2010.
    ''' </summary>
    Private Sub rbMonthly_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbMonthly.CheckedChanged
        If rbMonthly.Checked = True Then
            m_PeriodEndType = PeriodEndType.Monthly
            Me.ShowFullDate(False)
            Dim iYear As Integer
            If m_YearDates.Count > 0 Then
                Dim lastDate As Date = CDate(m_YearDates(m_YearDates.Count - 1))
                lastDate = lastDate.AddMonths(1)
                cbMonth.SelectedIndex = lastDate.Month - 1
                cbYear.Text = lastDate.Year.ToString
                iYear = lastDate.Year
            Else
                ' With no earlier years, the month already in cbMonth is kept and paired with the
                ' current year.
                Dim dTmpDate As Date = Date.Now
                iYear = dTmpDate.Year
            End If
            Me.GetMonthEnd(GetMonthInteger(cbMonth.Text), iYear)
            Call Me.GetPeriodList()
        End If
    End Sub

    ''' <summary>
    ''' Same sequence as monthly, but three months past the latest year end: 31 Dec 2009 gives March
    ''' 2010, so the first period ends 31 Mar 2010.
    ''' </summary>
    Private Sub rbQuarterly_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbQuarterly.CheckedChanged
        If rbQuarterly.Checked = True Then
            m_PeriodEndType = PeriodEndType.Quarterly
            Me.ShowFullDate(False)
            Dim iYear As Integer
            If m_YearDates.Count > 0 Then
                Dim lastDate As Date = CDate(m_YearDates(m_YearDates.Count - 1))
                lastDate = lastDate.AddMonths(3)
                cbMonth.SelectedIndex = lastDate.Month - 1
                cbYear.Text = lastDate.Year.ToString
                iYear = lastDate.Year
            Else
                Dim dTmpDate As Date = Date.Now
                iYear = dTmpDate.Year
            End If
            Me.GetMonthEnd(GetMonthInteger(cbMonth.Text), iYear)
            Call Me.GetPeriodList()
        End If
    End Sub

    Private Sub btnAdjustPeriods_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdjustPeriods.Click
        Dim periodAdj As BRAROZO.SME.Period.UI.Win.PeriodAdjusterDialog
        ' The dialog is built on m_PeriodList.
        periodAdj = New BRAROZO.SME.Period.UI.Win.PeriodAdjusterDialog(m_PeriodList)

        If Not m_PeriodList Is Nothing Then
            ' When earlier years are listed, the dialog's first start date is the day after the
            ' latest year end in the grid.
            If grdYears.Rows.Count > 0 Then
                Dim objRow As Infragistics.Win.UltraWinGrid.UltraGridRow
                objRow = grdYears.GetRow(Infragistics.Win.UltraWinGrid.ChildRow.Last)
                periodAdj.FirstStartDate = CDate(objRow.Cells(0).Text).AddDays(1)
            End If
            periodAdj.Periods = m_PeriodList
            periodAdj.ShowDialog()
        End If

        ' m_PeriodList is taken back from the dialog however it was closed, and cmbPeriods is
        ' rebound to show it.
        m_PeriodList = periodAdj.Periods
        Call Me.PopulatePeriodComboBox()
    End Sub

    Private Sub cbYear_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cbYear.KeyPress
        Dim objFunc As New Functions.Functions

        ' The result of ValidateIntegerInputChar decides whether the key is swallowed, which
        ' limits what can be typed as a year.
        e.Handled = objFunc.ValidateIntegerInputChar(e.KeyChar, False)
    End Sub

    Private Sub cbMonth_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cbMonth.KeyPress
        ' Every key is swallowed, so typing cannot change the month; it can only be picked from
        ' the list.
        e.Handled = True
    End Sub

    Private Sub dtpPeriodEnd_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dtpPeriodEnd.KeyDown
        ' Pressing Tab while the text is not a date shows a warning and puts focus back on the
        ' picker.
        If e.KeyCode = Keys.Tab Then
            If Not IsDate(dtpPeriodEnd.Text) Then
                MessageBox.Show("Period End Date Required.", "BRAROZO Bookkeeping", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                dtpPeriodEnd.Focus()
                e.Handled = False
            End If
        End If
    End Sub

    Private Sub dtpPeriodEnd_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpPeriodEnd.Leave
        ' m_PeriodEnd takes the picker value even when the text is not a date; periods are
        ' recalculated only for a valid date. LostFocus does the same, so leaving the picker can
        ' recalculate twice.
        m_PeriodEnd = dtpPeriodEnd.Value
        If IsDate(dtpPeriodEnd.Text) Then
            Call GetPeriodList()
        End If
    End Sub

    ''' <summary>
    ''' Unlike the other combo handlers, this one makes no direct GetPeriodList call, because
    ''' GetMonthEnd already recalculates.
    ''' </summary>
    Private Sub cbMonth_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbMonth.TextChanged
        Dim iMonth As Integer
        Dim iYear As Int16

        iMonth = GetMonthInteger(cbMonth.Text)
        ' Empty year text falls back to the current year. Year text outside the Int16 range makes
        ' Convert.ToInt16 raise OverflowException.
        If Not cbYear.Text = "" Then
            iYear = Convert.ToInt16(cbYear.Text.ToString)
        Else
            iYear = Date.Now.Year
        End If
        m_PeriodEnd = GetMonthEnd(iMonth, iYear)
    End Sub

    Private Sub cbYear_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbYear.TextChanged
        Dim iMonth As Integer
        Dim iYear As Int16

        iMonth = GetMonthInteger(cbMonth.Text)
        If Not cbYear.Text = "" Then
            iYear = Convert.ToInt16(cbYear.Text.ToString)
        Else
            iYear = Date.Now.Year
        End If
        ' GetMonthEnd recalculates, and so does the GetPeriodList call after it, so each year
        ' change computes the periods twice.
        m_PeriodEnd = GetMonthEnd(iMonth, iYear)
        Call Me.GetPeriodList()
    End Sub

    Private Sub cbMonth_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbMonth.SelectedIndexChanged
        Dim iMonth As Integer
        Dim iYear As Int16

        iMonth = GetMonthInteger(cbMonth.Text)
        If Not cbYear.Text = "" Then
            iYear = Convert.ToInt16(cbYear.Text.ToString)
        Else
            iYear = Date.Now.Year
        End If
        m_PeriodEnd = GetMonthEnd(iMonth, iYear)
        Call Me.GetPeriodList()
    End Sub
    ''' <summary>
    ''' Same sequence as cbYear_TextChanged, for a year picked from the list.
    ''' </summary>
    Private Sub cbYear_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbYear.SelectedIndexChanged
        Dim iMonth As Integer
        Dim iYear As Int16

        iMonth = GetMonthInteger(cbMonth.Text)
        If Not cbYear.Text = "" Then
            iYear = Convert.ToInt16(cbYear.Text.ToString)
        Else
            iYear = Date.Now.Year
        End If
        m_PeriodEnd = GetMonthEnd(iMonth, iYear)
        Call Me.GetPeriodList()
    End Sub

    Private Sub dtpPeriodEnd_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpPeriodEnd.LostFocus
        m_PeriodEnd = dtpPeriodEnd.Value
        If IsDate(dtpPeriodEnd.Text) Then
            Call GetPeriodList()
        End If

    End Sub

    Private Sub cmbPeriods_RowSelected(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.RowSelectedEventArgs) Handles cmbPeriods.RowSelected
        If Not e.Row Is Nothing Then
            ' The row's ListIndex indexes into the bound cPeriodList, so the start date comes from
            ' the list object and not from the grid cells.
            m_CloseBeforeDate = CType(cmbPeriods.DataSource, cPeriodList).Item(e.Row.ListIndex).PeriodStartDate
        End If
    End Sub
#End Region

#Region " Private Procedures/Functions "

    ''' <summary>
    ''' Runs after grdYears is bound, once InitializeLayout has added the period column. That column
    ''' becomes a drop-down that DropDownValidate limits to the four names SortAndSavePeriods maps.
    ''' Every other column is captioned as the year-end date and disabled, so only the period choice
    ''' can be edited.
    ''' </summary>
    Private Sub setupGridColumns()
        Dim lvYearInfo As New Infragistics.Win.ValueList
        Dim objBand As Infragistics.Win.UltraWinGrid.UltraGridBand
        Dim strColumnKey As String
        Dim lColCount As Integer
        Dim lColNum As Integer

        With lvYearInfo.ValueListItems
            .Add("Quarterly")
            .Add("Monthly")
            .Add("Four Weekly")
            .Add("Annually")
        End With

        objBand = grdYears.DisplayLayout.Bands(0)
        lColCount = objBand.Columns.Count

        For lColNum = 0 To lColCount - 1
            strColumnKey = UCase(objBand.Columns(lColNum).Key)
            If strColumnKey = KEY_Period Then
                objBand.Columns(lColNum).Width = 150
                objBand.Columns(lColNum).Header.Caption = "Period Setup"
                objBand.Columns(lColNum).Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownValidate
                objBand.Columns(lColNum).ValueList = lvYearInfo
            Else
                objBand.Columns(lColNum).Width = 150
                objBand.Columns(lColNum).Header.Caption = "Year End Date"
                objBand.Columns(lColNum).CellActivation = Infragistics.Win.UltraWinGrid.Activation.Disabled
            End If
        Next
        grdYears.DisplayLayout.AutoFitColumns = True

        ' New rows are refused, so the grid rows stay exactly the earlier years.
        grdYears.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.No


    End Sub

    ''' <summary>
    ''' Fires when the data source is bound. The unbound string column is appended after the
    ''' year-date column, which is why other code reads dates from Cells(0).
    ''' </summary>
    Private Sub grdYears_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles grdYears.InitializeLayout
        Dim bandDef As Infragistics.Win.UltraWinGrid.UltraGridBand


        bandDef = grdYears.DisplayLayout.Bands(0)
        bandDef.Columns.Insert(bandDef.Columns.Count, KEY_Period)
        bandDef.Columns(KEY_Period).DataType = GetType(String)
    End Sub

    Private Sub grdYears_InitializeRow(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeRowEventArgs) Handles grdYears.InitializeRow
        ' Blank period cells default to Quarterly, so each row starts with a value that passes the
        ' check in SortAndSavePeriods.
        If e.Row.Cells(KEY_Period).Text.Trim.Length = 0 Then
            e.Row.Cells(KEY_Period).Value = "Quarterly"
        End If

    End Sub

    Private Sub PopulatePeriodComboBox()

        cmbPeriods.DataSource = m_PeriodList
        cmbPeriods.Rows.Refresh(Infragistics.Win.UltraWinGrid.RefreshRow.ReloadData)
        ' The first period is selected, so cmbPeriods shows period 1 after each recalculation
        ' until the user picks another.
        cmbPeriods.SelectedRow = cmbPeriods.GetRow(Infragistics.Win.UltraWinGrid.ChildRow.First)

    End Sub

    Private Sub SetupComboStyles()
        Dim bandDef As Infragistics.Win.UltraWinGrid.UltraGridBand
        Dim iCol As Integer
        Dim strColKey As String


        ' PeriodNo is the display member, so cmbPeriods.Text is a period number that
        ' SortAndSavePeriods converts with CInt.
        cmbPeriods.ValueMember = "PeriodID"
        cmbPeriods.DisplayMember = "PeriodNo"

        bandDef = cmbPeriods.DisplayLayout.Bands(0)

        ' Only the number, start and end columns are shown; every other column is hidden.
        For iCol = 0 To bandDef.Columns.Count - 1
            strColKey = UCase(bandDef.Columns(iCol).Key)
            If strColKey = "PERIODNO" Then
                bandDef.Columns(iCol).Width = 60
                bandDef.Columns(iCol).Header.VisiblePosition = 0
            ElseIf strColKey = "PERIODSTARTDATE" Then
                bandDef.Columns(iCol).Width = 100
                bandDef.Columns(iCol).Header.VisiblePosition = 1
                bandDef.Columns(iCol).Header.Caption = "Start of Period"
            ElseIf strColKey = "PERIODENDDATE" Then
                bandDef.Columns(iCol).Width = 100
                bandDef.Columns(iCol).Header.VisiblePosition = 3
                bandDef.Columns(iCol).Header.Caption = "End of Period"
            Else
                bandDef.Columns(iCol).Hidden = True
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns False without saving when a grid row lacks a period choice or the user answers No.
    ''' Year IDs continue from GetMaxPeriodYearID: one per grid row, then one more for the new
    ''' year's periods.
    ''' </summary>
    Private Function SortAndSavePeriods() As Boolean
        Dim calcPeriod As New CalculatePeriodEndDates
        Dim strMsgBox As String
        Dim dtempEndDate As Date
        Dim objPeriod As New cPeriod(m_ConnectionString)

        Dim index As Integer
        Dim selectedPeriodType As PeriodEndType
        Dim objRow As Infragistics.Win.UltraWinGrid.UltraGridRow
        Dim errorFound As Boolean
        Dim iYearID As Integer
        Dim rowEnumerator As Infragistics.Win.UltraWinGrid.RowEnumerator

        rowEnumerator = grdYears.Rows.GetEnumerator()
        Do While rowEnumerator.MoveNext
            objRow = rowEnumerator.Current
            'Loop Through each row and make sure that the "Period Setup" column is entered.
            If objRow.Cells(KEY_Period).Text.Trim.Length = 0 Then
                errorFound = True
            End If
        Loop

        ' All rows are checked before the message is shown, and Exit Function returns the default
        ' False.
        If errorFound = True Then
            MessageBox.Show("Period duration has not been setup of one of the previous years." & vbNewLine & _
                            "Please complete this to continue with the upgrade.", "Incomplete Period Information", _
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Function
        End If

        strMsgBox = "The period duration selected is:" & vbTab

        If rbAnnually.Checked = True Then
            strMsgBox = strMsgBox & rbAnnually.Text
        ElseIf rbLunarMonthly.Checked = True Then
            strMsgBox = strMsgBox & rbLunarMonthly.Text
        ElseIf rbMonthly.Checked = True Then
            strMsgBox = strMsgBox & rbMonthly.Text
        ElseIf rbQuarterly.Checked = True Then
            strMsgBox = strMsgBox & rbQuarterly.Text
        End If

        strMsgBox = strMsgBox & vbNewLine & "First Period End Date:" & vbTab & vbTab
        ' IIf evaluates both arguments. The full date is shown for annual and four-weekly choices,
        ' and the selected month and year items otherwise.
        strMsgBox = strMsgBox & IIf(rbLunarMonthly.Checked Or rbAnnually.Checked, CDate(Me.dtpPeriodEnd.Value).ToLongDateString, Me.cbMonth.SelectedItem + " " + Me.cbYear.SelectedItem)

        strMsgBox = strMsgBox & vbNewLine & "The Details above cannot be amended after the company has been created." & vbNewLine & _
                    "If you need to change the details, click No." & vbNewLine & _
                    "Do you wish to continue?"

        If MessageBox.Show(strMsgBox, "Confirm Period Details", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
            Return False
        End If

        iYearID = calcPeriod.GetMaxPeriodYearID(m_ConnectionString)

        rowEnumerator = grdYears.Rows.GetEnumerator()
        Do While rowEnumerator.MoveNext
            objRow = rowEnumerator.Current
            iYearID = iYearID + 1
            ' Grid names map to period types; Four Weekly becomes LunarMonthly.
            Select Case objRow.Cells(KEY_Period).Text
                Case "Quarterly"
                    selectedPeriodType = PeriodEndType.Quarterly
                Case "Monthly"
                    selectedPeriodType = PeriodEndType.Monthly
                Case "Four Weekly"
                    selectedPeriodType = PeriodEndType.LunarMonthly
                Case "Annually"
                    selectedPeriodType = PeriodEndType.Annually
            End Select

            ' A year's end is taken from the next row's year-end date, or, for the last row, from
            ' the end of the last new period.
            If objRow.HasNextSibling Then
                dtempEndDate = grdYears.Rows(objRow.Index + 1).Cells(0).Value
            Else
                objPeriod = m_PeriodList.Item(m_PeriodList.Count - 1)
                dtempEndDate = objPeriod.PeriodEndDate
            End If

            Throw New ApplicationException("Obsolete period calculation method called")

        Loop

        iYearID = iYearID + 1

        index = 0

        Dim iCurrentPeriod As Integer

        ' Periods are numbered from 1 in list order and saved as new with this form's connection
        ' string.
        For Each objPeriod In m_PeriodList
            objPeriod.ConnectionBroker = m_ConnectionString
            index = index + 1
            objPeriod.PeriodYearID = iYearID
            objPeriod.PeriodNo = index
            objPeriod.IsNew = True
            ' Periods before the one shown in cmbPeriods (period 1 when it is blank) are flagged
            ' as ended for sales, purchases, nominal and stock; for example, choosing period 4
            ' closes periods 1 to 3.
            If Me.cmbPeriods.Text.Trim.Length > 0 Then
                iCurrentPeriod = CInt(Me.cmbPeriods.Text)
            Else
                iCurrentPeriod = 1
            End If
            If objPeriod.PeriodNo < iCurrentPeriod Then
                objPeriod.SalesPeriodEnd = True
                objPeriod.PurchasePeriodEnd = True
                objPeriod.NominalPeriodEnd = True
                objPeriod.StockPeriodEnd = True
            End If
            objPeriod.Save()
        Next

        'Update relevent records in the Ledger and Invoice Schema's
        calcPeriod.UpdateLedgerAndInvoicePeiords(m_ConnectionString)

        ' This is the only place the flag is set, and setting it lets OnClosing allow the close.
        m_PeriodsSaved = True
        Return True
    End Function

    ''' <summary>
    ''' Forwards to CalculatePeriods only; it returns Nothing.
    ''' </summary>
    Private Function GetPeriodList() As Object
        Call Me.CalculatePeriods()
    End Function

    ''' <summary>
    ''' Months are added in calendar order, so SelectedIndex equals the month minus one, as the Load
    ''' and radio handlers assume. Selecting the current month then fires the month handlers.
    ''' </summary>
    Private Function PopulateMonthlyList() As Object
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

        cbMonth.SelectedIndex = cbMonth.Items.IndexOf(Me.GetMonthString(Date.Now.Month))
    End Function

    ''' <summary>
    ''' Any other text, including empty text, maps to 1, so GetMonthEnd gets a month from 1 to 12
    ''' from here.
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
    ''' Numbers outside 1 to 12 yield January.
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
    ''' Offers the years 1900 to 2199 and selects the current year; IndexOf gives -1 for a year
    ''' outside that range, which leaves nothing selected.
    ''' </summary>
    Private Function PopulateYearlyList() As Object
        Dim iYear As Long

        For iYear = 1900 To 2199
            cbYear.Items.Add(CStr(iYear))
        Next

        cbYear.SelectedIndex = cbYear.Items.IndexOf(CStr(Date.Now.Year))
    End Function

    ''' <summary>
    ''' True shows the date picker used for annual and four-weekly periods; False shows the month
    ''' and year combos used for monthly and quarterly periods.
    ''' </summary>
    Public Function ShowFullDate(ByVal bShowFullDate As Boolean) As Object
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
    ''' Besides returning the last day of the month, it stores that day in m_PeriodEnd and
    ''' recalculates the periods. February checks Date.IsLeapYear: (2, 2024) gives 29 Feb 2024 and
    ''' (2, 2023) gives 28 Feb 2023.
    ''' </summary>
    Private Function GetMonthEnd(ByVal mth As Integer, ByVal yr As Integer) As Date
        Dim Days As Integer
        Dim newDate As Date

        Select Case mth
            Case Is = 1     'JAN
                Days = 31
            Case Is = 2     'FEB
                If Date.IsLeapYear(yr) = True Then
                    Days = 29
                Else
                    Days = 28
                End If
            Case Is = 3     'MAR
                Days = 31
            Case Is = 4     'APR
                Days = 30
            Case Is = 5     'MAY
                Days = 31
            Case Is = 6     'JUN
                Days = 30
            Case Is = 7     'JUL
                Days = 31
            Case Is = 8     'AUG
                Days = 31
            Case Is = 9     'SEP
                Days = 30
            Case Is = 10     'OCT
                Days = 31
            Case Is = 11     'NOV
                Days = 30
            Case Is = 12     'DEC
                Days = 31
        End Select

        ' The date is built from its parts, so the result is the month end whatever order the
        ' current culture uses.
        newDate = New Date(yr, mth, Days)
        m_PeriodEnd = newDate

        GetMonthEnd = newDate

        Call Me.GetPeriodList()

    End Function

    ''' <summary>
    ''' Period dates for the type and end date come from CalculatePeriodEndDates.Calculate; the
    ''' connection string passed is the optional argument, which is empty unless a caller supplies
    ''' one.
    ''' </summary>
    Private Function CalculatePeriods(Optional ByVal sNewConnectionString As String = "") As Object
        Dim calcP As New CalculatePeriodEndDates


        m_PeriodList = calcP.Calculate(sNewConnectionString, m_PeriodEndType, m_PeriodEnd, False, False)
        If grdYears.Rows.Count > 0 Then
            Dim objRow As Infragistics.Win.UltraWinGrid.UltraGridRow

            ' When earlier years exist, the first new period starts the day after the latest
            ' listed year end, overriding the calculated start; for example, 31 Mar 2010 gives 1
            ' Apr 2010.
            objRow = grdYears.GetRow(Infragistics.Win.UltraWinGrid.ChildRow.Last)
            m_PeriodList.Item(0).PeriodStartDate = CDate(objRow.Cells(0).Text).AddDays(1)
        End If
        Me.PopulatePeriodComboBox()
    End Function

    ''' <summary>
    ''' Used when there are no earlier year ends; both m_PeriodEnd and the picker get today's date.
    ''' </summary>
    Private Sub SetDefaultPeriodEndDate()
        m_PeriodEnd = Date.Today
        dtpPeriodEnd.Value() = Date.Today
    End Sub

#End Region
End Class
