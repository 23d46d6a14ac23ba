' Hosts one control, supplied through UserControl, inside a form that has an Introduction tab and
' an Advanced View tab, and relays the form's activate, closing and closed events through the
' shared m_Events object. SendToTab must be set before Load, because Load reads it once to decide
' which tab page receives the control. Load then resets the hide setting to AllTabs, so both tabs
' are hidden, the tab control is hidden, and the control is moved onto the form itself. Closing
' sets FormClosing before notifying listeners and can cancel the close.
Partial Public Class GenericForm
    Friend WithEvents m_Events As New BRAROZO.SME.Financials.Win.Events.Events
    Private WithEvents m_UserControl As System.Windows.Forms.Control

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub GenericForm_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        m_Events.FireGenericFormClosed(Me)
    End Sub

    Private Sub GenericForm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' Shows the wait cursor on the parent form while activation listeners run, then restores
        ' the default cursor.
        If Not Me.ParentForm Is Nothing Then Me.ParentForm.Cursor = Cursors.WaitCursor
        m_Events.FireGenericFormActivate(sender)
        If Not Me.ParentForm Is Nothing Then Me.ParentForm.Cursor = Cursors.Default
    End Sub

    Private Sub GenericForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Overwrites any HideTab value set before Load, so the AllTabs branches below are the ones
        ' taken.
        m_TabToHide = genTabs.AllTabs
        UltraTabControl1.Tabs.Add("Introduction", "Introduction")
        UltraTabControl1.Tabs.Add("Advanced View", "Advanced View")
        UltraTabControl1.Tabs.Item("Advanced View").Visible = True
        UltraTabControl1.Tabs.Item("Introduction").Visible = True
        If Not m_UserControl Is Nothing Then
            If m_Tab = genTabs.Introduction Then
                UltraTabControl1.Tabs.Item("Introduction").TabPage.Controls.Add(m_UserControl)
                UltraTabControl1.Tabs.Item("Introduction").Selected = True
            End If
            If m_Tab = genTabs.Advanced Then
                UltraTabControl1.Tabs.Item("Advanced View").TabPage.Controls.Add(m_UserControl)
                UltraTabControl1.Tabs.Item("Advanced View").Selected = True
            End If
            If m_Tab = genTabs.AllTabs Then
                ' A control has only one parent, so the second Add moves it to Advanced View
                ' rather than showing it on both tabs.
                UltraTabControl1.Tabs.Item("Introduction").TabPage.Controls.Add(m_UserControl)
                UltraTabControl1.Tabs.Item("Advanced View").TabPage.Controls.Add(m_UserControl)
                UltraTabControl1.Tabs.Item("Advanced View").Selected = True
            End If
        End If
        If m_TabToHide <> genTabs.ShowAllTabs Then
            ' ShowAllTabs skips this block and leaves both tabs visible.
            If m_TabToHide = genTabs.Advanced Or m_TabToHide = genTabs.AllTabs Or m_TabToHide = genTabs.Introduction Then
                If m_TabToHide = genTabs.Introduction Then
                    UltraTabControl1.Tabs.Item("Introduction").Visible = False
                End If
                If m_TabToHide = genTabs.Advanced Then
                    UltraTabControl1.Tabs.Item("Advanced View").Visible = False
                End If
                If m_TabToHide = genTabs.AllTabs Then
                    UltraTabControl1.Tabs.Item("Advanced View").Visible = False
                    UltraTabControl1.Tabs.Item("Introduction").Visible = False
                End If
            End If
        End If
        ' Adding the control to the form's own Controls takes it off whichever tab page it was
        ' placed on above.
        If m_TabToHide = genTabs.AllTabs Then
            UltraTabControl1.Hide()
            Me.Controls.Add(m_UserControl)
        End If
        UltraTabControl1.Style = CType(6, Infragistics.Win.UltraWinTabControl.UltraTabControlStyle)
    End Sub
    Dim m_FormType As DuplicateFormTypes
    Dim m_FormIsClosing As Boolean
    Dim m_FormWithFocus As Form
    Dim m_GUID As String 'use it in forms like baskets where their data is not finalised
    Dim m_ToolBarRefreshed As Boolean
    ''' <summary>
    ''' Introduction, Advanced and AllTabs take the values 0, 1 and 2, and ShowAllTabs is set to 999
    ''' to keep it apart from them.
    ''' </summary>
    Public Enum genTabs
        Introduction
        Advanced
        AllTabs
        ShowAllTabs = 999
    End Enum

    Public Property FormType() As DuplicateFormTypes
        Get
            Return m_FormType
        End Get
        Set(ByVal Value As DuplicateFormTypes)
            m_FormType = Value
        End Set
    End Property
    Public Property FormClosing() As Boolean
        Get
            Return m_FormIsClosing
        End Get
        Set(ByVal Value As Boolean)
            m_FormIsClosing = Value
        End Set
    End Property
    Public Property FormWithFocus() As Form
        Get
            Return m_FormWithFocus
        End Get
        Set(ByVal Value As Form)
            m_FormWithFocus = Value
        End Set
    End Property
    Public Property GUID() As String
        Get
            Return m_GUID
        End Get
        Set(ByVal Value As String)
            m_GUID = Value
        End Set
    End Property
    Public Property UserControl() As System.Windows.Forms.Control
        Get
            Return m_UserControl
        End Get
        Set(ByVal Value As System.Windows.Forms.Control)
            m_UserControl = Value
        End Set
    End Property
    Dim m_Tab As genTabs
    ''' <summary>
    ''' Selects the tab page that Load puts the hosted control on. It has no effect once the form
    ''' has loaded.
    ''' </summary>
    Public Property SendToTab() As genTabs
        Get
            Return m_Tab
        End Get
        Set(ByVal Value As genTabs)
            m_Tab = Value
        End Set
    End Property

    Dim m_TabToHide As genTabs
    ''' <summary>
    ''' Load resets this field to AllTabs, so a value set before Load is not what Load acts on.
    ''' </summary>
    Public Property HideTab() As genTabs
        Get
            Return m_TabToHide
        End Get
        Set(ByVal Value As genTabs)
            m_TabToHide = Value
        End Set
    End Property

    Private Sub GenericForm_ParentChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.ParentChanged
        'App startup
        If Me.Parent Is Nothing Then
            ' A form with no parent is a top-level window, so it is placed manually and given a
            ' taskbar button.
            Me.StartPosition = FormStartPosition.Manual
            Me.ShowInTaskbar = True
            Me.Focus()
            'Main Pane
        Else
            ' An embedded form is kept off the taskbar so that only its host window shows there.
            Me.ShowInTaskbar = False
        End If
    End Sub

    Private Sub GenericForm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Set before the event fires so that listeners reading FormClosing already see True.
        m_FormIsClosing = True
        m_Events.FireGenericFormClosing(sender, e)
        Try
            ' Late-bound through the Object sender, so a hosted control without ErrorSaving throws
            ' and the exception is caught below. When the flag is set, the close is cancelled once
            ' and the flag is cleared, so the next close attempt goes through.
            If sender.UserControl.ErrorSaving Then
                sender.UserControl.ErrorSaving = False
                e.Cancel = True
            End If
        Catch ex As Exception
            Console.WriteLine("Error on closing the GenericForm: " & ex.Message)
        End Try
    End Sub

    Private Sub GenericForm_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.GotFocus
        ' Records this form as the one holding focus so that FormWithFocus returns it.
        m_FormWithFocus = Me
    End Sub

    Private Sub GenericForm_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
    End Sub
End Class
