' Lets the user choose the bookkeeping run date and stores it on an appEngine supplied by the
' caller. setAppEngine must be assigned before the form is shown, because the Load handler reads
' the engine's RunDate and LastRunDate. The date picker and the three radio buttons keep each
' other in step through their change handlers. Save writes the chosen date back, persists the
' session settings and tells other windows to update the status bar.
Imports BRAROZO.SME.Financials.Win.Events
Imports BRAROZO.SME.Financials.BusinessLogic

Public Class RunDate
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()
        ' Handlers that run during InitializeComponent check this flag, so designer-set values do
        ' not move the date or radio buttons.
        formLoading = True
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        formLoading = False

        'Add any initialization after the InitializeComponent() call
    End Sub

#End Region

    Private appBookKeeping As appEngine
    Private lastRunDate As DateTime
    Private formLoading As Boolean
    Public Property setAppEngine() As appEngine
        Get
            Return appBookKeeping
        End Get
        Set(ByVal Value As appEngine)
            appBookKeeping = Value
        End Set
    End Property


    Private Sub RunDate_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Provide help for this form
        ' Requires updating bkhelp.hhp
        ' Assign the help file to this form
        Me.HelpProvider1.HelpNamespace = Application.StartupPath & "\bkhelp.chm"
        Dim c As Control
        For Each c In Me.Controls
            ' Assign the appropriate .htm file to this control
            Me.HelpProvider1.SetHelpKeyword(c, "run_date.htm")
            ' Tell the control to display the above associated .htm file
            Me.HelpProvider1.SetHelpNavigator(c, HelpNavigator.Topic)
        Next

        ' Converting to a short date string and back drops the time part, so later comparisons
        ' with the picker's Date match on the day alone.
        Me.lastRunDate = CDate(appBookKeeping.LastRunDate().ToShortDateString())
        dtRunDate.Value = appBookKeeping.RunDate
        ' Today is tested before the last run date, so if the last run date is today, rbToday is
        ' the one selected.
        If dtRunDate.Value.Date = Now().ToShortDateString Then
            rbToday.Checked = True
        ElseIf dtRunDate.Value.Date = lastRunDate Then
            rbLastRunDate.Checked = True
        Else
            rbAnotherDate.Checked = True
        End If
    End Sub

    Private Sub rbToday_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbToday.CheckedChanged
        ' Setting the picker here raises dtRunDate_ValueChanged, which selects rbToday again and
        ' so ends the loop.
        If rbToday.Checked And Not formLoading Then
            dtRunDate.Value = Now().ToShortDateString
        End If
    End Sub

    Private Sub dtRunDate_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dtRunDate.ValueChanged

        Dim chosenDate As Object
        ' Maps the picked day back to a radio button, with the same order of checks as in
        ' RunDate_Load.
        If dtRunDate.Text.Length > 0 And Not formLoading Then
            If dtRunDate.Value Is DBNull.Value Then
                dtRunDate.Value = Now().ToShortDateString
            Else
                chosenDate = dtRunDate.Value.Date
                If chosenDate = Now().ToShortDateString Then
                    rbToday.Checked = True
                ElseIf chosenDate = lastRunDate Then
                    rbLastRunDate.Checked = True
                Else
                    rbAnotherDate.Checked = True
                End If
            End If
        End If

    End Sub

    Private Sub rbLastRunDate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbLastRunDate.CheckedChanged
        If rbLastRunDate.Checked And Not formLoading Then
            dtRunDate.Value = lastRunDate
        End If
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        Dim myEvents As Events.Events = New Events.Events
        If dtRunDate.Value Is DBNull.Value Then
            appBookKeeping.RunDate = Date.Today()
            appBookKeeping.LastRunDate = Date.Today()
        Else
            ' Both values get the same day, so the next time the form opens this day is offered as
            ' the last run date.
            appBookKeeping.RunDate = CDate(dtRunDate.Value.Date)
            appBookKeeping.LastRunDate = CDate(dtRunDate.Value.Date)
        End If
        Try
            ' If saving throws, the status bar is not updated and an error message is shown; the
            ' form closes either way.
            appBookKeeping.SaveSessionSettings()
            'Make sure that all windows act on this event
            myEvents.FireUpdateStatusBar("Run Date: " & appBookKeeping.RunDate.ToLongDateString, StatusBarPanels.RunDate)
        Catch exc As Exception
            MessageBox.Show("The Run Date was not saved.", "Save Run Date", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Me.Close()
    End Sub

End Class
