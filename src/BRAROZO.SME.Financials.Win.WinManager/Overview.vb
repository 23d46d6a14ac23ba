Imports Infragistics.Win.UltraWinTabbedMdi

Public Class Overview
    Inherits System.Windows.Forms.Form

    '*********************************************************************************
    ' Description   : Overview is  a form to display and update  
    '                 an overview of the financials at the client.
    '
    ' Parameters    : n/a
    '
    ' Returns       : n/a
    '
    ' Access        : Public
    ' 
    '*********************************************************************************
    Dim m_UserControl As System.Windows.Forms.Control              ' Our user control
    Private m_TabbedMdi As Infragistics.Win.UltraWinTabbedMdi.UltraTabbedMdiManager

    Private m_Events As New Events.Events

    Public Property UserControlForForm() As System.Windows.Forms.Control
        '*********************************************************************************
        ' Description   : Gets or sets the UserControl used to display the information on screen.
        '
        ' Parameters    : The user control.
        '
        ' Returns       : n/a
        '
        ' Access        : Public
        ' 
        '*********************************************************************************
        Get
            UserControlForForm = m_UserControl
        End Get

        Set(ByVal Value As System.Windows.Forms.Control)
            m_UserControl = Value
        End Set

    End Property

    Public Property TabbedMdiManager() As Infragistics.Win.UltraWinTabbedMdi.UltraTabbedMdiManager
        '*********************************************************************************
        ' Description   : Getter and Setter methods for the TabbedMdiManagerProperty
        ' 
        '*********************************************************************************
        Get
            Return m_TabbedMdi
        End Get
        Set(ByVal Value As Infragistics.Win.UltraWinTabbedMdi.UltraTabbedMdiManager)
            m_TabbedMdi = Value
        End Set

    End Property

    ''' <summary>
    ''' Load runs once, so UserControlForForm and TabbedMdiManager must be set before the form is
    ''' first shown.
    ''' </summary>
    Private Sub Overview_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '*********************************************************************************
        ' Description   : Configure the form when it loads.
        '
        ' Parameters    : n/a
        '
        ' Returns       : n/a
        '
        ' Access        : Private
        ' 
        '*********************************************************************************
        ConfigureOverview()
    End Sub

    Private Function ConfigureOverview()

        Dim wasActive As Boolean
        Dim wasVisible As Boolean
        Dim TabWithForm As MdiTab
        Dim shownForm As System.Windows.Forms.Form = Nothing

        '*********************************************************************************
        ' Description   : Sets the properties of the form and its Infragistics tab.
        '        
        ' Parameters    : n/a
        '
        ' Returns       : n/a
        '
        ' Access        : Private 
        ' 
        '*********************************************************************************

        Me.MaximizeBox = False

        'Prevent the user from being
        'able to minimize the DataEntry Screen
        Me.MinimizeBox = False

        'Add the User Control
        'to the control
        If Not m_UserControl Is Nothing Then
            ' The control fills the whole borderless form; with no control set, the form stays
            ' empty.
            Me.Controls.Add(m_UserControl)
            m_UserControl.Dock = System.Windows.Forms.DockStyle.Fill
        End If

        ' Any exception while setting up the tab is dropped and loading carries on.
        Try
            If Not m_TabbedMdi Is Nothing Then
                ' Tab setup only happens when the manager has hidden tabs; otherwise the tab is
                ' left as it is.
                If m_TabbedMdi.HiddenTabs.Count > 0 Then


                    ' IndexOf gives -1 when this form is not among the hidden tabs, and then the
                    ' first hidden tab is used instead.
                    Dim index As Integer = m_TabbedMdi.HiddenTabs.IndexOf(Me)

                    If index = (-1) And m_TabbedMdi.HiddenTabs.Count > 0 Then
                        index = 0
                    End If

                    TabWithForm = m_TabbedMdi.HiddenTabs(index)

                    If Not TabWithForm Is Nothing Then
                        If Not TabWithForm.Form Is Nothing Then
                            ' Shows the tab's form if it is hidden before the move, and wasActive
                            ' marks that its visibility is set again afterward.
                            If TabWithForm.Form.IsAccessible Then
                                wasActive = True
                                wasVisible = TabWithForm.Form.Visible
                                shownForm = TabWithForm.Form
                                If Not TabWithForm.Form.Visible Then
                                    ' save state and show
                                    TabWithForm.Form.Visible = True
                                End If
                            End If
                        End If
                    End If

                    Try
                        ' If the move throws, the tab goes into a new group at the first position
                        ' instead.
                        TabWithForm.MoveToGroup(MdiTabGroupPosition.First) ' left group
                    Catch ex As Exception
                        ' the tab could not be moved, so put it in a new group
                        TabWithForm.MoveToNewGroup(MdiTabGroupPosition.First)
                    End Try
                    ' take the first tab of the first group
                    TabWithForm = Me.m_TabbedMdi.TabGroups(0).Tabs(0)

                    TabWithForm.Settings.AllowClose = Infragistics.Win.DefaultableBoolean.[False]
                    Me.m_TabbedMdi.TabGroups(0).Settings.ShowCloseButton = Infragistics.Win.DefaultableBoolean.Default
                    TabWithForm.Text = ""

                    ' A zero width and a transparent border, at both tab and group level, together
                    ' with the empty caption and AllowClose off, hide the tab itself.
                    TabWithForm.Settings.TabWidth = 0
                    TabWithForm.Settings.TabAppearance.BorderAlpha = Infragistics.Win.Alpha.Transparent
                    Me.m_TabbedMdi.TabGroups(0).TabSettings.TabWidth = 0
                    Me.m_TabbedMdi.TabGroups(0).TabSettings.TabAppearance.BorderAlpha = Infragistics.Win.Alpha.Transparent

                    'Restore visibility for the form
                    If wasActive Then shownForm.Visible = wasVisible

                End If
            End If
        Catch exc As Exception

        End Try

        If Not m_TabbedMdi Is Nothing AndAlso Not m_TabbedMdi.TabGroups Is Nothing AndAlso m_TabbedMdi.TabGroups.Count > 0 Then


        End If

        Return Nothing

    End Function

    Private Sub Overview_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        ' Raised on Closing, before the close is final, so the rest of the application hears of it
        ' while the form still exists.
        m_Events.FireCloseOverview(sender)

    End Sub
End Class
