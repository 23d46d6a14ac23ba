Option Explicit On
Imports BRAROZO.SME.Period.Win.BrarozoPeriod

Partial Public Class PeriodAdjuster
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Row last clicked in the list; the picker's Validated and KeyPress handlers both act on it.
    ''' </summary>
    Private lvItem As ListViewItem
    Private m_setFirstStartDate As Boolean
    Private m_FirstStartDate As Date
    Private mPeriods As cPeriodList
    Public Property Periods() As cPeriodList
        Get
            Return mPeriods
        End Get
        Set(ByVal Value As cPeriodList)
            mPeriods = Value
            ' Setting the list rebuilds the rows at once, so FirstStartDate must be set before
            ' this for the first row to show it.
            Refresh()
        End Set
    End Property

    Public Property FirstStartDate() As Date
        Get
            Return m_FirstStartDate
        End Get
        Set(value As Date)
            m_FirstStartDate = value
            m_setFirstStartDate = True
        End Set
    End Property

    Public Sub New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Public Sub New(ByVal periodList As cPeriodList)
        Me.New()
        Me.Periods = periodList
    End Sub

    Public Overrides Sub Refresh()
        ListView1.Items.Clear()

        Dim period As cPeriod
        Dim lvI As ListViewItem
        Dim i As Integer = 0

        If Not Periods Is Nothing Then
            For Each period In Periods
                lvI = New ListViewItem
                lvI.SubItems.Add(period.PeriodNo.ToString)

                ' Once FirstStartDate is set, the first row shows it in place of the period's own
                ' start, and SavePeriods writes it back into the first period.
                If i = 0 And m_setFirstStartDate Then
                    lvI.SubItems.Add(m_FirstStartDate.ToShortDateString)
                Else
                    lvI.SubItems.Add(period.PeriodStartDate.ToShortDateString)
                End If

                lvI.SubItems.Add(period.PeriodEndDate.ToShortDateString)

                If i = 0 And m_setFirstStartDate Then
                    ' Day counts are inclusive: 1 Jan to 31 Jan gives 30 + 1 = 31.
                    lvI.SubItems.Add((DateDiff(DateInterval.Day, m_FirstStartDate, period.PeriodEndDate) + 1).ToString)
                Else
                    lvI.SubItems.Add((DateDiff(DateInterval.Day, period.PeriodStartDate, period.PeriodEndDate) + 1).ToString)
                End If

                ListView1.Items.Add(lvI)
                i = i + 1
            Next
        End If

        MyBase.Refresh()
    End Sub

    Public Overridable Sub SavePeriods()
        Dim lvI As ListViewItem
        For Each lvI In ListView1.Items
            ' Rows map to periods by position, and the dates go back through text, so they must
            ' parse in the same culture they were formatted in.
            Periods(lvI.Index).PeriodStartDate = lvI.SubItems(2).Text
            Periods(lvI.Index).PeriodEndDate = lvI.SubItems(3).Text
        Next
    End Sub

    'Notes for Date picker
    'The DateTimePicker1 is positioned on top of the element in question and will update the affected element.

    'And also for sub-listview stuff
    'KeyPress event of DateTimePicker1 is set up to allow key press enter and esc

    Private Sub DateTimePicker1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles DateTimePicker1.Validated

        ' the following code needs to run through and ensure that the dtp date selected is valid and then calculate
        ' the next item in the list view.  if there is a problem then we should only vaidate issues after the 
        ' selected plus one to allow some flexibility.  we then update the days periods and also any adjustments
        ' in the following listviewitem collection is for the date

        Dim strPrompt As String
        Dim lngDiff As Long
        Dim lngDays As Integer
        Dim lngCount As Integer
        Dim dtpDate As Date
        Dim dtNextDate As Date
        Dim dtLastDate As Date
        Dim dtPrevDate As Date

        dtpDate = DateTimePicker1.Value
        dtPrevDate = CType(lvItem.SubItems(2).Text, Date)
        ' The last row's end date is the year end and stays fixed while the periods before it are
        ' moved.
        dtLastDate = CType(ListView1.Items(ListView1.Items.Count - 1).SubItems(3).Text, Date)
        ' Number of periods after the edited one.
        lngDays = ListView1.Items.Count - lvItem.Index - 1

        lngDiff = DateDiff(DateInterval.Day, dtpDate, dtLastDate)

        If lvItem.SubItems(3).Text = dtpDate.ToShortDateString Then DateTimePicker1.Visible = False : Exit Sub

        ' A result of zero is rejected too, so the end date must be strictly after the start date.
        If dtpDate.CompareTo(dtPrevDate) < 1 Then
            strPrompt = "The period end date must be after the period start date."
        ElseIf dtpDate.CompareTo(dtLastDate) > 0 Then
            strPrompt = "The period end date cannot be after the last period date."
        ElseIf lngDays > lngDiff Then
            strPrompt = "The period end date must allow each subsequent period to contain one day or more."
        End If

        If strPrompt <> "" Then
            MsgBox(strPrompt, MsgBoxStyle.Exclamation, "Period Adjuster")
        Else
            lvItem.SubItems(3).Text = DateTimePicker1.Value.ToShortDateString
            lvItem.SubItems(4).Text = (DateDiff(DateInterval.Day, dtPrevDate, dtpDate) + 1).ToString

            ' The gap is spread evenly and rounded down: a gap of 100 over 3 periods gives 33.
            lngDays = CInt(lngDiff \ lngDays)

            ' this ensures that subsequent periods dates are recalculated with correct days in between
            For lngCount = lvItem.Index + 1 To ListView1.Items.Count - 1
                ' Each start is the day after the row above ends, so rows are walked in order from
                ' the edited one.
                dtNextDate = CDate(ListView1.Items(lngCount - 1).SubItems(3).Text).AddDays(1)

                ListView1.Items(lngCount).SubItems(2).Text = dtNextDate.ToShortDateString

                If lngCount < ListView1.Items.Count - 1 Then
                    ListView1.Items(lngCount).SubItems(3).Text = dtNextDate.AddDays(lngDays - 1).ToShortDateString
                    ListView1.Items(lngCount).SubItems(4).Text = lngDays.ToString
                Else
                    ' The final period keeps the year-end date and takes whatever days the
                    ' rounding leaves over.
                    With ListView1.Items(ListView1.Items.Count - 1)
                        dtNextDate = CDate(.SubItems(2).Text)
                        dtLastDate = CDate(.SubItems(3).Text)
                        .SubItems(4).Text = (DateDiff(DateInterval.Day, dtNextDate, dtLastDate) + 1).ToString
                    End With

                End If
            Next
        End If

        DateTimePicker1.Visible = False

    End Sub

    Private Sub DateTimePicker1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DateTimePicker1.KeyPress

        Select Case e.KeyChar
            Case Chr(System.Windows.Forms.Keys.Escape)
                ' Puts back the row's current end date, so a later Validated sees no change and
                ' leaves the rows alone.
                DateTimePicker1.Value = CDate(lvItem.SubItems(3).Text)
                DateTimePicker1.Visible = False
            Case Chr(System.Windows.Forms.Keys.Enter)
                DateTimePicker1.Visible = False
        End Select

    End Sub

    Private Sub PeriodAdjusterListView1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListView1.MouseUp

        Dim rcBounds As Rectangle

        lvItem = ListView1.GetItemAt(e.X, e.Y)

        If lvItem Is Nothing Then Exit Sub
        ' The last period cannot be edited because its end date is the year end.
        If lvItem.Index + 1 = ListView1.Items.Count Then Exit Sub

        rcBounds = lvItem.Bounds

        If rcBounds.Left + ListView1.Columns(3).Width < 0 Then Exit Sub

        If rcBounds.Left < 0 Then
            If rcBounds.Left + ListView1.Columns(3).Width > ListView1.Width Then
                rcBounds.Width = ListView1.Width
                rcBounds.X = 0
            Else
                rcBounds.Width = ListView1.Columns(3).Width + rcBounds.Left
                rcBounds.X = 2
            End If
        Else
            If ListView1.Columns(3).Width > ListView1.Width Then
                rcBounds.Width = ListView1.Width
            Else
                rcBounds.Width = ListView1.Columns(3).Width
                rcBounds.X = 2
            End If
        End If

        rcBounds.Y += ListView1.Top + 1
        ' Moves the picker across the hidden, number and start date columns so it sits over the
        ' end date cell.
        rcBounds.X += ListView1.Left + ListView1.Columns(0).Width + ListView1.Columns(1).Width + ListView1.Columns(2).Width + 2

        DateTimePicker1.Bounds = rcBounds
        DateTimePicker1.Value = CDate(lvItem.SubItems(3).Text)
        DateTimePicker1.Visible = True
        DateTimePicker1.BringToFront()
        DateTimePicker1.Focus()

    End Sub

End Class
