Imports System.ComponentModel
Imports Infragistics.Win.Misc
Imports Infragistics.Win.UltraWinExplorerBar
Imports Infragistics.Win.UltraWinToolbars
Imports BRAROZO.SME.Financials.Win.Events

''' <summary>
''' Tracks every window opened through CreateForm in the shared FormArray. A form's category is
''' its Tag, and "Generic" forms show in every category.
''' </summary>
Public Class finWindowsManager
    Public Shared WithEvents m_Events As Events.Events
    Public Shared WithEvents myGenForm As GenericForm
    Private WithEvents WindowMenuTool As New PopupMenuTool("WindowMenuTool")
    Shared WithEvents m_ContextStrip As OpenFormsByCategory
    Private m_StopOtherProcesses As Boolean 'These properties are defined so that other forms can find out
    Private m_DoNotCloseCurrentForm As Boolean 'if they have any effect on the form closing process.
    Private m_DoNotSave As Boolean
    Private m_Filter As Boolean
    Private btWindows() As ButtonTool
    Public Event OverrideFormDisplayOptions(ByVal overrideFormOperations As Boolean)
    Public Event ShowHideMDIManager(ByVal bHide As Boolean)
    Public Event RefreshTabbedMDIManager(ByVal myform As GenericForm)
    ''' <summary>
    ''' Shared, in creation order, and holds only GenericForm instances despite being an
    ''' ArrayList.
    ''' </summary>
    Public Shared FormArray As New ArrayList
    Public Event SetMDIForm()

    Public Sub New(ByVal AppMDI As Form)
        m_Events = New Events.Events()
        AddHandler Events.Events.OnGenericFormClosingEvent, AddressOf FormInstanceClosing
        AddHandler Events.Events.OnGenericFormClosedEvent, AddressOf FormInstanceClosed
        AddHandler Events.Events.OnRepopulateWindowsManagerEvent, AddressOf RepopulateWindowsManager
        AddHandler Events.Events.OnGenericFormActivateEvent, AddressOf ActivateForm
        m_AppMDI = AppMDI
        m_Events.FireInitialiseWindowsControlEvent(m_AppMDI)
        ' The counter is shared and Dispose never lowers it, so constructing a second manager
        ' in the same process always throws.
        m_InstancesOfMe += 1
        If m_InstancesOfMe > 1 Then
            Throw New ApplicationException("New Win Manager Instance Created : Instance No : " & m_InstancesOfMe)
        End If

    End Sub


    ''' <summary>
    ''' Detaches the handlers attached in New and the context strip handler. Otherwise the
    ''' shared events keep this instance alive.
    ''' </summary>
    Public Sub Dispose()
        RemoveHandler Events.Events.OnGenericFormClosingEvent, AddressOf FormInstanceClosing
        RemoveHandler Events.Events.OnGenericFormClosedEvent, AddressOf FormInstanceClosed
        RemoveHandler Events.Events.OnRepopulateWindowsManagerEvent, AddressOf RepopulateWindowsManager
        RemoveHandler Events.Events.OnGenericFormActivateEvent, AddressOf ActivateForm
        If Not m_ContextStrip Is Nothing Then
            RemoveHandler m_ContextStrip.onContextFormSelection, AddressOf FocusForm
        End If
    End Sub


    Public Sub Test1()
    End Sub
    ''' <summary>
    ''' A form is a duplicate when both Tag and Name match. The candidate takes the existing
    ''' form's GUID and the existing form gets focus. The loop does not stop, so with several
    ''' matches the last one wins.
    ''' </summary>
    Private Function CheckFormExist(ByVal formToCheck As GenericForm) As Boolean
        Dim l_form As Form
        CheckFormExist = False
        For Each l_form In FormArray
            If l_form.Tag = formToCheck.Tag And l_form.Name = formToCheck.Name Then
                formToCheck.GUID = CType(l_form, GenericForm).GUID
                l_form.Focus()
                CheckFormExist = True
            End If
        Next
    End Function

    Public Shared m_SortedForms As Array, m_CategoryColl As Collection, m_CurrentCategory As String
    Dim m_HideFormColl As New Collection
    Dim m_UnhideFormColl As New Collection
    ''' <summary>
    ''' Returns the GUID of the window that ends up shown. If a window with the same category
    ''' and name is already open, the new form and MyControl are disposed and the existing GUID
    ''' is returned, so callers must not use MyControl afterwards.
    ''' </summary>
    Public Function CreateForm(ByVal MyControl As Control, ByVal FormCategory As String, ByVal FormName As String, Optional ByVal AddToTab As GenericForm.genTabs = GenericForm.genTabs.Introduction, Optional ByVal HideTab As GenericForm.genTabs = GenericForm.genTabs.ShowAllTabs, Optional ByVal pGUID As String = "NO GUID", Optional ByVal FormType As DuplicateFormTypes = DuplicateFormTypes.None) As String
        RaiseEvent ShowHideMDIManager(False)

        Dim l_form As New GenericForm
        Dim l_Handle As String
        l_form.FormType = FormType
        l_form.Name = FormName

        l_form.Tag = FormCategory
        ' Must run after Name and Tag are set, because the match is on both.
        If CheckFormExist(l_form) = True Then
            l_Handle = l_form.GUID
            l_form.Dispose()
            l_form = Nothing
            MyControl.Dispose()
            MyControl = Nothing
            Return l_Handle
        End If
        If m_IsUndocked = True Then
            l_form.MdiParent = Nothing

        Else
            ' Lets a listener supply m_AppMDI through MDIParent before it is read on the next
            ' line.
            If m_AppMDI Is Nothing Then RaiseEvent SetMDIForm()
            l_form.MdiParent = m_AppMDI
        End If
        ' Docked, the child fills the MDI client through Dock alone: a maximized MDI child makes
        ' Mono's MDI layout resize it without end.
        If m_IsUndocked = True Then l_form.WindowState = FormWindowState.Maximized
        If m_IsUndocked = False Then
            l_form.Dock = DockStyle.Fill
        Else
            l_form.StartPosition = FormStartPosition.CenterScreen
            l_form.Dock = DockStyle.None
        End If

        l_form.Controls.Add(MyControl)
        MyControl.Dock = DockStyle.Fill
        l_form.UserControl = MyControl
        l_form.SendToTab = AddToTab
        l_form.HideTab = HideTab
        l_form.Text = FormName
        ' "NO GUID" is the sentinel for "generate one". OpenForm uses the same value.
        If pGUID <> "NO GUID" Then
            l_form.GUID = pGUID
        Else
            l_form.GUID = System.Guid.NewGuid.ToString
        End If

        l_Handle = l_form.GUID
        l_form.Show()
        ' The form is registered only after Show. GetSortedWindows and the focus logic below
        ' read FormArray.
        FormArray.Add(l_form)



        'refresh the winmanager
        If m_OpenWindowsControl Is Nothing = False Then GetSortedWindows()
        ' Collection indexes start at 1. SetHideForm keeps at most one form, so only that
        ' first item matters.
        If m_HideFormColl.Count > 0 Then
            Dim l_winToHide As Form = m_HideFormColl(1)
            If l_winToHide Is Nothing = False Then
                If l_winToHide Is l_form Then
                    l_form.Visible = False
                End If
            End If
        End If
        DisplayMDITabManager()
        l_form.Focus()
        ' Only direct children of the user control are checked. Focus goes to the first one in
        ' Controls order that passes the type test.
        For Each ctl As Control In l_form.UserControl.Controls
            If ControlIsAnFocusibleType(ctl) Then
                ctl.Focus()
                Exit For
            End If
        Next

        Return l_Handle
    End Function
    ''' <summary>
    ''' Compares exact runtime types, so a class derived from TextBox, Button or UserControl
    ''' returns False.
    ''' </summary>
    Private Function ControlIsAnFocusibleType(ByVal ctl As Control) As Boolean
        Dim goodControl As Boolean
        Dim txtbox As New TextBox
        Dim btn As New Button
        Dim userCtrl As New UserControl

        'only allow focus to certain types of core control

        If ctl.GetType Is userCtrl.GetType Then goodControl = True
        If ctl.GetType Is txtbox.GetType Then goodControl = True
        If ctl.GetType Is btn.GetType Then goodControl = True

        Return goodControl
    End Function

    '***********MANAGE WINDOWS DISPLAY********************
#Region "Manage Forms"
    ''' <summary>
    ''' When filtering, shows forms tagged Category or "Generic" and hides the rest. Without
    ''' filtering, it shows all forms. bFilter is stored in m_Filter, which later closes and tab
    ''' checks reuse.
    ''' </summary>
    Public Function ShowOrHideForm(ByVal Category As String, ByVal bFilter As Boolean)
        Me.m_Filter = bFilter
        'This is run after you switch categories in the bar.
        'It hides all forms except those in the selected group.
        Dim MyForm As Form

        For Each MyForm In FormArray
            If bFilter = True Then
                If MyForm.Tag = Category Or MyForm.Tag = "Generic" Then
                    MyForm.Visible = True
                    MyForm.Focus()
                Else
                    MyForm.Visible = False


                End If
            Else
                MyForm.Visible = True
            End If



        Next
    End Function

#End Region

    ''' <summary>
    ''' The collection is keyed by Tag. A duplicate key makes Add throw, and Resume Next skips
    ''' it, so only the first form of each category is kept. VB Collection keys ignore case.
    ''' </summary>
    Public Function GetCategories() As Collection
        Dim fForm As Form
        Dim colCategory As New Collection
        On Error Resume Next
        For Each fForm In FormArray
            colCategory.Add(fForm, CType(fForm.Tag, String))
        Next
        Return colCategory
    End Function
    ''' <summary>
    ''' Handles context strip selections and focuses every form whose GUID matches.
    ''' </summary>
    Protected Sub FocusForm(ByVal sGuid As String)

        Dim MyForm As Form
        For Each MyForm In FormArray
            Dim instance As Object = CType(MyForm, GenericForm)
            If instance.guid = sGuid Then

                instance.Focus()
            End If

        Next

    End Sub
    ''' <summary>
    ''' Builds a two-column table grouped by category in order of first appearance, with the Tag
    ''' in column 0 and the form in column 1. For example, [A:Sales, B:Bank, C:Sales] gives
    ''' Sales/A, Sales/C, Bank/B, END/END.
    ''' </summary>
    Public Function GetSortedWindows() As Array
        Dim returnArray As Array
        Dim tempSortedarray As New Collection
        Dim colCategory As New Collection
        ' VB upper bounds are inclusive, so this has Count+1 rows. The extra row holds the
        ' "END" terminator in both columns.
        Dim formArry(FormArray.Count, 1)
        Dim intCount As Integer
        Dim MyForm As Form


        On Error Resume Next
        colCategory = GetCategories()

        Dim CatForm As Form
        For Each CatForm In colCategory
            For Each MyForm In FormArray
                If MyForm.Tag = CatForm.Tag Then
                    formArry(intCount, 0) = MyForm.Tag
                    formArry(intCount, 1) = MyForm
                    intCount += 1
                End If
            Next

        Next
        formArry(intCount, 0) = "END"
        formArry(intCount, 1) = "END"
        returnArray = formArry
        m_SortedForms = formArry
        m_CategoryColl = colCategory

        m_Events.FirePopulateWindowsControl(colCategory, formArry)

        Return returnArray

    End Function
    Public Function GetForms() As ArrayList
        Return FormArray
    End Function
    Private Sub CloseForms(ByVal FArray() As Form)
        Dim I As Integer

        For I = 0 To FArray.Length - 1
            FArray(I).Close()
        Next
    End Sub

    Shared WithEvents m_OpenWindowsControl As OpenWindows
    Shared m_ActiveForm As Form
    Shared m_InstancesOfMe As Integer
    Dim m_MainUserControl As Control
    Dim m_IsUndocked As Boolean
    Public Shared m_AppMDI As Form
    Public Property ActiveGenericForm() As Form
        Get
            Return m_ActiveForm
        End Get
        Set(ByVal Value As Form)
            m_ActiveForm = Value

        End Set
    End Property
    ''' <summary>
    ''' Set True on the cancel paths of the save prompt and reset to False when a close runs to
    ''' the end, so other code can read the outcome of the last close.
    ''' </summary>
    Public Property StopOtherProcesses() As Boolean
        Get
            Return m_StopOtherProcesses
        End Get
        Set(ByVal Value As Boolean)
            m_StopOtherProcesses = Value
        End Set
    End Property
    Public Property FilterByCategory() As Boolean
        Get
            Return m_Filter
        End Get
        Set(ByVal Value As Boolean)
            m_Filter = Value
        End Set
    End Property
    ''' <summary>
    ''' Skips the save prompt for the next close only. FormInstanceClosing clears it again
    ''' unless that close is cancelled.
    ''' </summary>
    Public Property DoNotSave() As Boolean
        Get
            Return m_DoNotSave
        End Get
        Set(ByVal Value As Boolean)
            m_DoNotSave = Value
        End Set
    End Property
    ''' <summary>
    ''' While True, every close is cancelled. The early exit skips the reset at the end of
    ''' FormInstanceClosing, so the flag stays True until something sets it False.
    ''' </summary>
    Public Property DoNotCloseCurrentForm() As Boolean
        Get
            Return m_DoNotCloseCurrentForm
        End Get
        Set(ByVal Value As Boolean)
            m_DoNotCloseCurrentForm = Value
        End Set
    End Property
    Public Property MainUserControl() As Control
        Get
            Return m_MainUserControl
        End Get
        Set(ByVal Value As Control)
            m_MainUserControl = Value
        End Set
    End Property
    Public Property MDIParent() As Form
        Get
            Return m_AppMDI
        End Get
        Set(ByVal Value As Form)
            m_AppMDI = Value
        End Set
    End Property
    Public Property IsUndocked() As Boolean
        Get
            Return m_IsUndocked
        End Get
        Set(ByVal value As Boolean)
            m_IsUndocked = value
        End Set
    End Property
    Public Property MyContextStrip() As OpenFormsByCategory
        Get
            Return m_ContextStrip
        End Get
        Set(ByVal Value As OpenFormsByCategory)
            m_ContextStrip = Value
            AddHandler m_ContextStrip.onContextFormSelection, AddressOf FocusForm
        End Set
    End Property
    ''' <summary>
    ''' The active form is stored before the event fires, so listeners reading ActiveGenericForm
    ''' see the new value.
    ''' </summary>
    Private Sub ActivateForm(ByVal ActiveForm As Form)
        'fire event 
        m_ActiveForm = ActiveForm
        m_Events.FireNewActiveForm(m_ActiveForm)


    End Sub
    Protected Sub FormInstanceClosed(pGForm As Form)
        If pGForm Is m_ActiveForm Or FormArray.Contains(pGForm) Then
            Dim MyForm As GenericForm = CType(pGForm, GenericForm)
            If pGForm Is m_ActiveForm Then
                m_ActiveForm = Nothing
            End If
            On Error Resume Next

            If FormArray Is Nothing = False Then
                Dim matchIndex As Integer
                ' IndexOf returns -1 when the form is not listed. RemoveAt(-1) then throws,
                ' and Resume Next skips it.
                matchIndex = FormArray.IndexOf(MyForm)
                FormArray.RemoveAt(matchIndex)
            End If
            ' Reapplies the last category filter after the list changed.
            Me.ShowOrHideForm(m_CurrentCategory, m_Filter)
            If Not m_OpenWindowsControl Is Nothing Then
                GetSortedWindows()
            End If

        End If
        ' This runs for every closed form, whether or not it was removed above.
        If FormArray.Count = 0 Then
            m_Events.FireNoWindowsAreOpen()
        End If
        DisplayMDITabManager()
    End Sub
    ''' <summary>
    ''' Raises ShowHideMDIManager(True), which hides the tab manager, when the current category
    ''' has no forms. With filtering off, all forms count, so it hides only when FormArray is
    ''' empty.
    ''' </summary>
    Private Function DisplayMDITabManager()

        Dim FormsInCategory As ArrayList = GetFormsInCategory(m_CurrentCategory)
        Dim ShowTabs As Boolean
        'Tabbed MDI keeps the parent form open even when you close the last child window
        'We need to handle the behaviour for the parent - so person does not see empty tabs
        'Visibility should be set according to the number of windows*in the category*
        If FormsInCategory.Count > 0 Then
            ShowTabs = False
        Else
            ShowTabs = True
        End If
        RaiseEvent ShowHideMDIManager(ShowTabs)


    End Function
    ''' <summary>
    ''' Sender is late-bound: its UserControl must expose SaveData and ChangesMade, while
    ''' TasksCompleted is optional. Error 438 ("object doesn't support this property or method")
    ''' is treated as tasks complete, and any other error cancels the close.
    ''' </summary>
    Protected Sub FormInstanceClosing(ByVal Sender As Object, ByVal e As CancelEventArgs)
        On Error Resume Next
        If m_DoNotCloseCurrentForm = True Then
            e.Cancel = True
            Exit Sub
        End If

        Dim mySaveReturn As SaveReturnEnum
        Dim mytasks As Boolean

        If m_DoNotSave = False Then

            ' SaveData(True) decides the path. A return of 1 leads to the prompt when
            ' ChangesMade is True, 0 and 2 close quietly, and any other value fires CancelSave
            ' but still lets the close proceed.
            mySaveReturn = Sender.UserControl.SaveData(True)

            If mySaveReturn = 1 Then
                If Sender.UserControl.ChangesMade = True Then
                    Dim myMsgBoxResult As MsgBoxResult
                    Dim dataDirty As Boolean
                    dataDirty = False
                    If m_ActiveForm.ActiveControl.Name = "ContactCategories" Then
                        myMsgBoxResult = MsgBox("Save changes to client categories?", MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question, "Save data")
                    Else
                        myMsgBoxResult = MsgBox("Do you wish to save data?", MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question, "Save data")
                    End If

                    If myMsgBoxResult = MsgBoxResult.Yes Then
                        mytasks = Sender.usercontrol.TasksCompleted
                        If Err.Number <> 0 Then
                            If Err.Number <> 438 Then
                                e.Cancel = True
                                m_StopOtherProcesses = True
                                Exit Sub
                            Else
                                If Err.Number = 438 Then
                                    mytasks = True
                                    m_StopOtherProcesses = False
                                End If
                            End If
                        End If
                        If mytasks = False Then
                            If dataDirty = True Then
                                m_StopOtherProcesses = True
                            Else
                                m_StopOtherProcesses = False

                            End If
                        End If
                        If mytasks = True Then
                            Dim mySaveReturnFromUserControl As SaveReturnEnum
                            Err.Clear()
                            mySaveReturnFromUserControl = Sender.UserControl.SaveData(False)
                            ' The second call, SaveData(False), does the actual save. A return
                            ' of 3, or an error raised by the save, cancels the close.
                            If mySaveReturnFromUserControl = 3 Or Err.Number <> 0 Then
                                e.Cancel = True
                                Exit Sub
                            End If
                        End If
                        If mytasks = False Then
                            e.Cancel = True
                            m_StopOtherProcesses = True
                            Exit Sub
                        End If
                    Else
                        ' Answering No discards the changes: CancelSave fires and the form
                        ' closes.
                        If myMsgBoxResult = MsgBoxResult.No Then
                            m_StopOtherProcesses = False
                            m_Events.FireCancelSave()
                        End If

                    End If
                    If myMsgBoxResult = MsgBoxResult.Cancel Then
                        e.Cancel = True
                        m_StopOtherProcesses = True
                        Exit Sub
                    End If
                End If
            Else
                If mySaveReturn <> 1 And mySaveReturn <> 2 And mySaveReturn <> 0 Then
                    m_Events.FireCancelSave()
                End If
            End If
        End If
        ' These flags are cleared only when the handler reaches this point. Every cancelled
        ' path exits earlier and leaves them as they were.
        m_DoNotCloseCurrentForm = False
        m_DoNotSave = False
        m_StopOtherProcesses = False
    End Sub
    Protected Sub RepopulateWindowsManager()
        GetSortedWindows()
    End Sub


#Region "Express Menu related"
    ' find a form by guid received by the AllData win.
    ' note that the UserControl containing the Guid is unique to 
    'each form instance
    Public Function GetFormByGuid(ByVal sGuid As String, Optional ByVal formtype As DuplicateFormTypes = DuplicateFormTypes.None) As GenericForm

        'get Form Handle from the form that contains the usercontrol with the queried Guid
        For Each mygenform As GenericForm In FormArray
            ' GUID and FormType must both match. Returns Nothing when no form qualifies.
            If mygenform.GUID.ToString = sGuid And mygenform.FormType = formtype Then
                Return mygenform
            End If
        Next
    End Function
    Public Function GetFormByUserControlName(ByVal formName As String, Optional ByVal formType As DuplicateFormTypes = DuplicateFormTypes.None) As GenericForm
        For Each mygenform As GenericForm In FormArray
            ' Matches the user control's Name, not the form's Name.
            If mygenform.UserControl.Name.ToString = formName And mygenform.FormType = formType Then
                Return mygenform
            End If
        Next
    End Function
    ''' <summary>
    ''' An empty GUID, or a numeric one equal to zero such as "0" or "0.0", is replaced with a
    ''' fresh GUID. The tab manager is then told to refresh for this form.
    ''' </summary>
    Public Function ChangeCompanyGuid(ByVal aform As GenericForm, ByVal newGUID As String)
        If aform Is Nothing = False Then

            If newGUID = "" OrElse (IsNumeric(newGUID) AndAlso CDbl(newGUID) = 0) Then
                newGUID = System.Guid.NewGuid.ToString
            End If
            aform.GUID = newGUID
            aform.Refresh()
            RaiseEvent RefreshTabbedMDIManager(aform)

        End If
    End Function
    ' get the handle associated with a passed GUID
    ' ie - handle of the form containing that usercontrol
    Public Function GetFormHandleByGuid(ByVal sGuid As String) As String
        For Each mygenform As GenericForm In FormArray
            If mygenform.GUID.ToString = sGuid Then
                GetFormHandleByGuid = mygenform.Handle.ToString
                Exit For
            End If
        Next

    End Function
    Public Sub FocusFormByGuid(ByVal Guid As String)
        'We fet the requested form GUID from the syscontrol
        'This is used to update the form GUID when the form is displayes as 'All Data' 
        ' When we have a datachange, wre update the syscontrol GUID. here we are just going to pick up 
        ' the GUID. Note that each instance of a GenericForm container will have a unique guid.
        For Each mygenform As GenericForm In FormArray
            If mygenform.GUID.ToString = Guid Then
                mygenform.Focus()
            End If
        Next

    End Sub
    ''' <summary>
    ''' Only focuses an open form and never creates one. Returns False when nothing matches.
    ''' </summary>
    Public Function OpenForm(ByVal sGuid As String, Optional ByVal formName As String = "", Optional ByVal formType As DuplicateFormTypes = DuplicateFormTypes.None) As Boolean
        'first find out if we have a form open displaying this usercontrol
        'get handle of form that is displaying this user control
        Dim myForm As Form
        Dim mygenericform As GenericForm = CType(myForm, GenericForm)

        'two version of this function:
        'OpenForm(guid)
        'OpenForm(formname)


        If sGuid = "NO GUID" Then
            'this is only called for menu items which have no express menu callcontrol code
            myForm = GetFormByUserControlName(formName, formType)
        Else
            'this is the calling sub when we have a menu express call
            'however in the SME we are not doing this, so we'll have to modify to accept a formname
            'and send this call the GetFormbyControlname
            myForm = GetFormByGuid(sGuid, formType)
        End If

        If Not myForm Is Nothing Then
            myForm.Activate()
            myForm.Focus()
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Replaces the collection, so at most one form is ever marked. CreateForm hides a new
    ''' window only when it is that form.
    ''' </summary>
    Public Function SetHideForm(ByVal pForm As Form)
        'This preserves only the last form set to hide.
        'If it has a value then a method in AllData will call the State change button.
        'which in turn will call the Hide the forms of m_Hide form.
        m_HideFormColl = New Collection()
        m_HideFormColl.Add(pForm)


    End Function
    Public Function SetUnhideForm(ByVal pForm As Form)
        'This preserves the last form to unhide??
        'If it has a value then a method in AllData will call the State change button.
        'which in turn will call the unhide the forms of m_Hide form.
        m_UnhideFormColl = New Collection()
        m_UnhideFormColl.Add(pForm)

    End Function
    Public Function ClearHideColl()
        Dim _index As Integer
        _index = 1
        While _index <= m_HideFormColl.Count
            m_HideFormColl.Remove(_index)
            _index += 1
        End While
    End Function
    Public Function ClearUnHideColl()
        Dim _index As Integer
        _index = 1
        While _index <= m_UnhideFormColl.Count
            m_UnhideFormColl.Remove(_index)
            _index += 1
        End While
    End Function
    ''' <summary>
    ''' Filtering follows m_Filter as set by ShowOrHideForm or FilterByCategory, not a
    ''' parameter.
    ''' </summary>
    Public Function GetFormsInCategory(ByVal Category As String) As ArrayList
        Dim pForm As Form
        Dim retFormArray As New ArrayList
        For Each pForm In FormArray
            If m_Filter = True Then
                If pForm.Tag = Category Or pForm.Tag = "Generic" Then
                    retFormArray.Add(pForm)
                End If
            Else
                retFormArray.Add(pForm)
            End If
        Next
        Return retFormArray

    End Function
    ''' <summary>
    ''' Hidden forms are made visible and focused before Close, with
    ''' OverrideFormDisplayOptions(True) raised first and False after the loop. Forms listed in
    ''' RemainOpenArray are skipped.
    ''' </summary>
    Public Function CloseAllGenericForms() As Boolean
        'closes all forms, respecting the form RemainOpen collection
        Dim Index As Integer
        Dim myForm As GenericForm

        While Index < FormArray.Count


            myForm = FormArray(Index)
            If RemainOpenArray Is Nothing = False Then


                If RemainOpenArray.Contains(myForm) = False Then

                    If myForm.Visible = False Then
                        RaiseEvent OverrideFormDisplayOptions(True)
                        myForm.Visible = True
                    End If

                    myForm.Focus()
                    myForm.Close()

                End If
            Else
                If myForm.Visible = False Then
                    RaiseEvent OverrideFormDisplayOptions(True)
                    myForm.Visible = True
                End If
                myForm.Focus()
                myForm.Close()

            End If
            Index += 1
        End While
        RaiseEvent OverrideFormDisplayOptions(False)
        ' FormArray is emptied after the loop regardless of what each Close did.
        FormArray.Clear()
        m_HideFormColl = New Collection
        m_UnhideFormColl = New Collection

        Return True
    End Function
    ''' <summary>
    ''' Created lazily. While Nothing, CloseAllGenericForms closes every form.
    ''' </summary>
    Public RemainOpenArray As ArrayList
    Public Function AddToRemainOpenArray(ByVal roForm As GenericForm)
        If RemainOpenArray Is Nothing Then RemainOpenArray = New ArrayList()
        RemainOpenArray.Add(roForm)
    End Function
    Public Function RemoveFromRemainOpenArray(ByVal roform As GenericForm)
        If RemainOpenArray Is Nothing = False Then
            RemainOpenArray.Remove(roform)


        End If
    End Function
    Public Function GetFormWithFocus()
        Dim myform As GenericForm
        Dim actuallyHasFocus As Boolean
        For Each myform In FormArray
            If myform.Focus() = True Then

                actuallyHasFocus = True
                Exit For
            End If
        Next
    End Function

    Private Function FindCurrentlyDisplayedForm(ByVal FormName As String)
        'Currently Unused function.
        'May be needed when we fix behaviours to do with refresing object properties (tags?)
        Dim myForm As GenericForm
        Try
            For Each myForm In FormArray
                If myForm.Name = FormName Then
                    If myForm.Visible Then
                        Exit For ' we have found it and it's in the open formList
                    Else

                        myForm.Visible = True
                        Exit For

                    End If

                End If
            Next
        Catch ex As Exception

        End Try
    End Function

#End Region
#Region "Set Foucs to forms in a certain category"

#Region "includeclose"
    ''' <summary>
    ''' Each matching form is focused in turn, so the last match in FormArray order ends up
    ''' focused. Returns 0 when the category is empty or the strip is Nothing, and -1 after the
    ''' strip has been rebuilt.
    ''' </summary>
    Public Function SetFocusFormsByCategory(ByVal formCategory As String, ByRef ContextStrip As OpenFormsByCategory) As Integer
        'find all open forms of the selected category
        'use the GUID to set focus to the first of these forms .
        'if form isn't open exit. 
        Me.MyContextStrip = ContextStrip
        Dim myform As Form
        Dim myGenForm As GenericForm
        If formCategory = "" Then Return 0
        If ContextStrip Is Nothing Then Return 0
        ContextStrip.Clear()
        For Each myform In FormArray
            myGenForm = CType(myform, GenericForm)
            ' "Generic" forms belong to every category and are never hidden here.
            If CStr(myGenForm.Tag) <> formCategory And CStr(myGenForm.Tag) <> "Generic" Then

                myGenForm.Visible = False ' Hide if not correct category


            ElseIf CStr(myGenForm.Tag) = formCategory Or CStr(myGenForm.Tag) = "Generic" Then

                myGenForm.Visible = True ' Display if correct category
                ContextStrip.Add(myGenForm.Text, myGenForm.GUID)
                myGenForm.Focus()


            End If
        Next
        Return -1
    End Function
#End Region
#End Region
    ''' <summary>
    ''' Shows one blocking message box per open form.
    ''' </summary>
    Public Sub ShowOpenForms()
        Dim indx As Integer = 0

        If FormArray.Count > 0 Then
            While indx < FormArray.Count
                MsgBox("Checking the Form Collection:" & FormArray(indx).Name)
                indx += 1
            End While

        End If
    End Sub
End Class
