''' <summary>
''' A user control that lists periods in a ListView and lets the user edit an end date in place with
''' a DateTimePicker. A mouse-up on a row stores that row in the shared lvItem field and places the
''' picker over its end-date cell; the key-press and Validated handlers then read that same row. On
''' validation the new date is checked, CalculatePeriodEndDates recomputes the following periods,
''' the result replaces the tail of mPeriods, the list goes to the parent dialog and the grid is
''' rebuilt. SavePeriods copies the displayed dates back into the list by row index.
''' </summary>
Public Class PeriodAdjuster2
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Row being edited: set in the mouse-up handler and read by both picker handlers, which assume
    ''' a row was clicked first.
    ''' </summary>
    Private lvItem As ListViewItem
    ''' <summary>
    ''' Becomes True once FirstStartDate is assigned and is not reset here; while True, Refresh
    ''' shows the first row's start and day count from m_FirstStartDate.
    ''' </summary>
    Private m_setFirstStartDate As Boolean
    Private m_FirstStartDate As Date
    Private mPeriods As cPeriodList

    Public Property Periods() As cPeriodList
        Get
            Return mPeriods
        End Get

        Set(ByVal Value As cPeriodList)
            mPeriods = Value
            Refresh()
        End Set
    End Property

    Public Property FirstStartDate() As Date
        Get
            Return m_FirstStartDate
        End Get
        Set(ByVal Value As Date)
            m_FirstStartDate = Value
            ' Assigning does not redraw; the override shows at the next Refresh.
            m_setFirstStartDate = True
        End Set
    End Property

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Sub New(ByVal periods As cPeriodList)
        Me.New()
        Me.Periods = periods
    End Sub

    Public Overrides Sub Refresh()
        ' Each row's SubItems(0) is the item's own empty text, so the added cells land at indices
        ' 1 to 4 (number, start, end, days), the indices the other methods read.
        ListView1.Items.Clear()

        Dim count As Integer = 0

        ' This local shadows the field, so rebuilding leaves the field untouched.
        Dim lvItem As ListViewItem
        Dim days As Long
        If Not Periods Is Nothing Then
            For Each thePeriod As cPeriod In Periods
                lvItem = New ListViewItem()
                lvItem.SubItems.Add(thePeriod.PeriodNo.ToString)

                If count = 0 And m_setFirstStartDate Then
                    lvItem.SubItems.Add(m_FirstStartDate.ToShortDateString)
                Else
                    lvItem.SubItems.Add(thePeriod.PeriodStartDate.ToShortDateString)
                End If

                lvItem.SubItems.Add(thePeriod.PeriodEndDate.ToShortDateString)

                If count = 0 And m_setFirstStartDate Then
                    ' Day counts are inclusive: a start of 1 Jan and an end of 31 Jan give a
                    ' DateDiff of 30, plus 1, which is 31.
                    days = DateDiff(DateInterval.Day, m_FirstStartDate, thePeriod.PeriodEndDate) + 1
                    lvItem.SubItems.Add(days.ToString)
                Else
                    days = DateDiff(DateInterval.Day, thePeriod.PeriodStartDate, thePeriod.PeriodEndDate) + 1
                    lvItem.SubItems.Add(days.ToString)
                End If
                ListView1.Items.Add(lvItem)
                count = count + 1
            Next
        End If

        MyBase.Refresh()
    End Sub

    ''' <summary>
    ''' Row i is written to Periods.Item(i), which relies on Refresh adding rows in list order; a
    ''' FirstStartDate override shown in row 0 is copied into the first period.
    ''' </summary>
    Public Overridable Sub SavePeriods()
        Dim lvItem As ListViewItem
        For Each lvItem In ListView1.Items
            Periods.Item(lvItem.Index).PeriodStartDate = CDate(lvItem.SubItems(2).Text)
            Periods.Item(lvItem.Index).PeriodEndDate = CDate(lvItem.SubItems(3).Text)
        Next
    End Sub

    Private Sub DateTimePicker1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles DateTimePicker1.Validated
        Dim selectedDate As Date = DateTimePicker1.Value
        Dim periodStartDate As Date = CDate(lvItem.SubItems(2).Text)
        Dim lastPeriodEndDate As Date = CDate((ListView1.Items.Item(ListView1.Items.Count - 1)).SubItems(3).Text)
        Dim errorMessage As String
        ' Rows after the edited one, e.g. 12 rows and editing index 9 leaves 2.
        Dim noOfItemsToAdjust As Integer = (ListView1.Items.Count - lvItem.Index - 1)
        ' Each later period needs one day or more: with 2 rows following and a last end of 31 Dec,
        ' 29 Dec gives 2 and passes, while 30 Dec gives 1 and is rejected.
        Dim daysDifference As Long = DateDiff(DateInterval.Day, selectedDate, lastPeriodEndDate)
        If lvItem.SubItems(3).Text = selectedDate.ToShortDateString Then 'if no change made to existing end date
            DateTimePicker1.Visible = False
            Exit Sub
        End If
        ' A result below 1 means the same date or earlier.
        If selectedDate.CompareTo(periodStartDate) < 1 Then  'if selected date is same or earlier then warn user
            errorMessage = "The period end date must be after the period start date."
        ElseIf selectedDate.CompareTo(lastPeriodEndDate) > 0 Then  'if selected date is later than total number of periods displayed then warn user.
            errorMessage = "The period end date cannot be after the last period date."
        ElseIf noOfItemsToAdjust > daysDifference Then  'if selected date results in period of 0 days then warn user.
            errorMessage = "The period end date must allow each subsequent period to contain one day or more."
        End If

        ' If no branch set the message it stays Nothing, which VB string comparison treats as
        ' equal to "", so the update branch runs.
        If errorMessage <> "" Then
            MsgBox(errorMessage, MsgBoxStyle.Exclamation, "Period Adjuster")
        Else
            lvItem.SubItems(3).Text = DateTimePicker1.Value.ToShortDateString

            lvItem.SubItems(4).Text = (DateDiff(DateInterval.Day, periodStartDate, selectedDate) + 1).ToString

            Dim dtplCalculator As New CalculatePeriodEndDates
            Dim intPeriodNo As Integer = -1
            Try
                ' The period number in column 1 identifies which entry of mPeriods is being
                ' adjusted.
                intPeriodNo = CInt(lvItem.SubItems(1).Text)
            Catch ex As Exception
                Throw New ApplicationException("couldn't parse period number string")
            End Try
            Dim cpl As New cPeriodList
            Dim cmpParent As cPeriod 'cmpParent is the period you're adjusting

            For i As Integer = 0 To mPeriods.Count - 1
                If mPeriods.Item(i).PeriodNo = intPeriodNo Then
                    cmpParent = mPeriods.Item(i)
                End If
            Next
            cmpParent.PeriodEndDate = DateTimePicker1.Value
            ' The returned list replaces the tail of mPeriods: with 3 periods returned, the last 3
            ' are removed and the 3 returned ones are appended.
            cpl = dtplCalculator.CalculateOnPeriodDetailsChanged(cmpParent, mPeriods)

            For i As Integer = 0 To cpl.Count - 1
                mPeriods.RemoveAt(mPeriods.Count - 1)
            Next
            For i As Integer = 0 To cpl.Count - 1
                mPeriods.Add(cpl.Item(i))
            Next

            Dim monthWizard As PeriodAdjusterDialog
            ' DirectCast throws InvalidCastException unless the parent is a PeriodAdjusterDialog.
            monthWizard = DirectCast(Me.Parent, PeriodAdjusterDialog)
            monthWizard.Periods = Periods
            Refresh()
        End If
        ' The picker is hidden after both an error and a success; after an error the cell text
        ' keeps its old date.
        DateTimePicker1.Visible = False
    End Sub

    Private Sub DateTimePicker1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DateTimePicker1.KeyPress
        Select Case e.KeyChar
            Case ChrW(Keys.Escape) 'hides the datetimepicker if the user presses the escape key
                ' Escape puts the cell's current end date back into the picker before hiding it;
                ' Return hides it with the chosen value.
                DateTimePicker1.Value = CDate(lvItem.SubItems(3).Text)
                DateTimePicker1.Visible = False
            Case ChrW(Keys.Return)
                DateTimePicker1.Visible = False
        End Select
    End Sub

    Private Sub PeriodAdjuster2ListView1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListView1.MouseUp
        'Display the datetimepicker control if the user clicks on the end dates column
        lvItem = ListView1.GetItemAt(e.X, e.Y)
        If lvItem Is Nothing Then Exit Sub 'if the user clicks on an empty cell
        ' The last period's end date is fixed, so that row cannot be edited.
        If lvItem.Index + 1 = ListView1.Items.Count Then Exit Sub 'if the user tries to edit the last period which has an already fixed end date
        Dim itemBounds As Rectangle = lvItem.Bounds
        With itemBounds
            ' The end-date cell has scrolled fully out of view to the left.
            If (.Left + ListView1.Columns(3).Width) < 0 Then Exit Sub
            If .Left < 0 Then 'a column is scrolled off to the left
                If (.Left + ListView1.Columns(3).Width) > ListView1.Width Then
                    .Width = ListView1.Width
                    .X = 0
                Else 'the column can be fully seen
                    .Width = ListView1.Columns(3).Width + .Left
                    .X = 2
                End If
            Else 'all columns are visible
                'is the column too wide to be displayed in full?
                If ListView1.Columns(3).Width > ListView1.Width Then
                    .Width = ListView1.Width
                Else
                    .Width = ListView1.Columns(3).Width
                    .X = 2
                End If
            End If

            ' The row bounds are relative to the ListView, so the ListView's top and left are
            ' added, plus the widths of the first three columns, to place the picker over the
            ' end-date column.
            .Y = .Y + (ListView1.Top + 1)
            .X = .X + (ListView1.Left + ListView1.Columns(0).Width + ListView1.Columns(1).Width + ListView1.Columns(2).Width + 2)

            DateTimePicker1.Bounds = itemBounds
            DateTimePicker1.Value = CDate(lvItem.SubItems(3).Text)
            DateTimePicker1.Visible = True
            DateTimePicker1.BringToFront()
            ' Focus is needed so that Validated fires when focus later leaves the picker.
            DateTimePicker1.Focus()
        End With
    End Sub
End Class
