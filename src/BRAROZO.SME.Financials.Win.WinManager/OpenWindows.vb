''' <summary>
''' Lists the application's open forms grouped by category in a list view, with a tree-view path
''' behind bListViewMode, and lets the user focus, close, tile, dock or undock them. The forms
''' arrive as a two-column array: column 0 holds a string key and ends at an "END" row, and column 1
''' holds the form. PopulateWindowsManager stores that array in m_FormArray, and the dock, close-all
''' and tiling code walk the same array. Mouse-down handlers record currentpt, which the click and
''' menu handlers later use to find their target. Whenever a form's MdiParent changes, its handle
''' before and after is sent out through m_Events.
''' </summary>
Public Class OpenWindows

    Private Enum DimensionsEnum
        OPEN_WINDOWS
        GROUP_BOX
        BOTH
    End Enum

    ''' <summary>
    ''' Shared, so every instance reads and writes one Events object, and each constructor call
    ''' replaces it. The Fire* calls below go through this object, while the handlers in New attach
    ''' to the static events of the Events type.
    ''' </summary>
    Public Shared WithEvents m_Events As BRAROZO.SME.Financials.Win.Events.Events
    Private m_gbWidthPC As Double
    Private m_gbHeightPC As Double
    Private m_owlvWidthPC As Double
    Private m_owlvHeightPC As Double

    ''' <summary>
    ''' Reference widths that SetDimensions uses to work out each control's right padding; see the
    ''' worked example there.
    ''' </summary>
    Private Const m_origOWLVWidth As Integer = 232
    Private Const m_origGBWidth As Integer = 248

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        m_Events = New BRAROZO.SME.Financials.Win.Events.Events
        ' The handlers are attached to static events, and nothing in this class removes them, so
        ' they stay connected to this instance.
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnPopulateWindowsControlEvent, AddressOf PopulateWindowsManager
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnInitialiseWindowsControlEvent, AddressOf InitialiseWindowsControl
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnKeyPressEvent, AddressOf KeyPressDetected
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnKeyUpEvent, AddressOf KeyUpDetected
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnSendMDIlayoutEvent, AddressOf SendMDILayout
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnUndockDockEvent, AddressOf UndockDockEvent
    End Sub

#Region "Declarations..."

    Friend bListViewMode As Boolean = True 'Form Mode
    Friend m_bDockState As Boolean
    ''' <summary>
    ''' Last mouse-down position in the pressed view's client coordinates. Click, DoubleClick and
    ''' the menu handlers use it because their EventArgs carry no position. Starts as Point.Empty
    ''' (0,0).
    ''' </summary>
    Friend currentpt As Point = Nothing
    Friend bInTileMode As Boolean
    ''' <summary>
    ''' Written by cbTileWindows_CheckedChanged and read through SendMDILayout. Assigning Nothing
    ''' gives the enum's zero value, MdiLayout.Cascade, until the checkbox first changes.
    ''' </summary>
    Friend m_MDIState As MdiLayout = Nothing
    ''' <summary>
    ''' Replaced by InitialiseWindowsControl or the MDIParent property; until then LayoutMdi and the
    ''' dock code act on this placeholder form.
    ''' </summary>
    Friend m_MDIParent As New Form
    ''' <summary>
    ''' Rows after the "END" row are never read, because every loop here stops at that row.
    ''' </summary>
    Friend m_FormArray As Array  'Global array of forms passed from UI Manager

#End Region
#Region "Public Events ..."

    Public Property MDIParent() As Form
        Get
            MDIParent = m_MDIParent
        End Get
        Set(ByVal Value As Form)
            m_MDIParent = Value
        End Set
    End Property

    Public Property AllForms() As Array
        Get
            AllForms = m_FormArray
        End Get
        Set(ByVal Value As Array)
            m_FormArray = Value
        End Set
    End Property

    ''' <summary>
    ''' Copies every form ahead of the "END" row into frmArr before closing any, so the close loop
    ''' works from its own list rather than from m_FormArray, which repopulation replaces. Example:
    ''' rows f1, f2, END give arrSize 2 and a three-slot frmArr whose last slot stays empty; the
    ''' loop then closes f1 and f2. On Error Resume Next skips any failing statement, including a
    ''' failing Close, and carries on.
    ''' </summary>
    Public Function CloseAllForms()
        Dim newFrm As New Form
        Dim frmArr() As Form
        Dim arrSize As Integer

        On Error Resume Next
        If Not m_FormArray Is Nothing Then
            Do Until m_FormArray(arrSize, 0) = "END"
                ReDim Preserve frmArr(arrSize + 1)
                frmArr(arrSize) = m_FormArray(arrSize, 1)
                arrSize += 1
            Loop
        End If

        ' If m_FormArray is Nothing, arrSize is still 0 here and the close loop does not run.
        Dim frmIndex As Integer = arrSize
        For arrSize = 0 To frmIndex - 1
            If Not frmArr(arrSize) Is Nothing Then
                frmArr(arrSize).Close()
            End If
        Next
    End Function


    'This is called to retrieve the MDI state
    Protected Sub SendMDILayout(ByRef MDILayout As MdiLayout)
        ' The layout goes back through the ByRef parameter, matching the signature of the event
        ' this handles.
        MDILayout = m_MDIState
    End Sub


    'Event is Raised when the user requests the change of the dock state of the Windows Manager
    'This is either due to a double click event or right click on icon on the toolbar
    'The boolean dock is True when the Windows Manager is set to dock once more  i.e bring Owindows container
    'from floating to behind the toolbar.
    'True of False to indicate the Dock boolean passed back from the Public Event

    'Event is Raised when one of the keys such as ALT, CTRI or shIFT is depressed by
    'the user

    Dim bOverrideMouseEvents As Boolean

    ''' <summary>
    ''' Shift or Ctrl pressed while this control has focus sets bOverrideMouseEvents; KeyUpDetected
    ''' and lvOpenWindows_KeyUp clear it.
    ''' </summary>
    Private Sub OpenWindows_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.LShiftKey Or e.KeyCode = Keys.RShiftKey Or e.KeyCode = Keys.ControlKey Then
            bOverrideMouseEvents = True
        End If
    End Sub



    ''' <summary>
    ''' Same rule as the KeyDown handlers, applied to key presses reported through the shared
    ''' OnKeyPressEvent.
    ''' </summary>
    Protected Sub KeyPressDetected(ByVal KeyboardAction As System.Windows.Forms.KeyEventArgs)
        If KeyboardAction.KeyCode = Keys.LShiftKey Or KeyboardAction.KeyCode = Keys.RShiftKey Or KeyboardAction.KeyCode = Keys.ControlKey Then
            bOverrideMouseEvents = True
        End If
    End Sub

    ''' <summary>
    ''' Clears the flag on any key-up, not only Shift or Ctrl.
    ''' </summary>
    Protected Sub KeyUpDetected()
        bOverrideMouseEvents = False
    End Sub

    Protected Sub PopulateWindowsManager(ByVal Categories As Collection, ByVal sortedForms As Array)
        ' bListViewMode starts True and nothing in this class changes it, so the list view path is
        ' the one taken.
        If bListViewMode = False Then
            'TreeViewMode (Abandoned - see Enhancement Request #302)
            PopulateWindowsManagerTView(Categories, sortedForms)
        Else
            'ListView Mode
            PopulateWindowsManagerLView(Categories, sortedForms)
        End If
    End Sub

    ''' <summary>
    ''' True re-parents every listed form under m_MDIParent and enables tiling; False sets each
    ''' MdiParent to Nothing so the forms float as top-level windows, and tiling is disabled. bDock,
    ''' stored in btnDockUndock.Tag, is the opposite of the argument, so the next button click
    ''' passes it back and toggles the state. After docking, Tag is False and the button reads "U".
    ''' The method always ends by requesting a repopulation.
    ''' </summary>
    Private Sub UndockDockWindows(ByVal bWindowsAreDocked As Boolean)
        Dim loopChild As Integer
        Dim newForm As New Form
        Dim bDock As Boolean
        Dim newIndexed() As Form
        Dim sNewMDIParent As String
        Dim newWindowState As System.Windows.Forms.FormWindowState
        Dim sNewHandle As String
        Dim newMDIParent As New Form

        If bWindowsAreDocked = True Then
            bDock = False
            btnDockUndock.Text = "U"
            ' Unchecking fires cbTileWindows_CheckedChanged only if the box was checked. That
            ' cascades whatever children m_MDIParent has at this point, before the loop below
            ' re-parents the forms.
            Me.cbTileWindows.Checked = False
            Me.cbTileWindows.Enabled = True
            newMDIParent = m_MDIParent
        Else
            bDock = True
            btnDockUndock.Text = "D"
            Me.cbTileWindows.Enabled = False
            newMDIParent = Nothing
        End If

        btnDockUndock.Tag = bDock

        If Not m_FormArray Is Nothing Then
            Do Until m_FormArray(loopChild, 0) = "END"
                newForm = m_FormArray(loopChild, 1)
                If Not newForm Is Nothing Then
                    ReDim newIndexed(loopChild + 1)
                    newIndexed(loopChild) = newForm
                    ' Minimized forms come back maximized, so no form is left minimized while it
                    ' changes parent.
                    newWindowState = GetWindowState(newForm.WindowState)
                    newForm.WindowState = newWindowState
                    ' Handle read before the reassignment; sNewHandle is read after it. Both go to
                    ' FireFormHandleChangedEvent, so listeners keyed on the handle string can
                    ' follow the form if it gets a new handle.
                    sNewMDIParent = newForm.Handle.ToString()
                    If bWindowsAreDocked = True Then
                        newForm.StartPosition = FormStartPosition.Manual
                    End If
                    newForm.MdiParent = newMDIParent
                    sNewHandle = newForm.Handle.ToString()

                    m_Events.FireFormHandleChangedEvent(sNewMDIParent, sNewHandle)
                End If
                loopChild += 1
            Loop
        End If
        ' Repopulation is requested once, after all forms have moved, even when m_FormArray is
        ' Nothing.
        m_Events.FireRepopulateWindowsManagerEvent()
    End Sub

    Private Sub OpenWindows_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim eDim As DimensionsEnum = DimensionsEnum.BOTH
        ' SetDimensions must run before ConfigureDimensions, because it captures the paddings that
        ' ConfigureDimensions subtracts.
        SetDimensions(eDim)
        ConfigureDimensions()

        ' Starts every listed form docked under m_MDIParent, leaving btnDockUndock showing "U"
        ' with its Tag False.
        UndockDockWindows(True)

    End Sub

    ''' <summary>
    ''' Handler for the shared dock request: True docks the forms and False floats them, the same
    ''' meaning as the button's Tag.
    ''' </summary>
    Protected Sub UndockDockEvent(ByVal Dock As Boolean)
        UndockDockWindows(Dock)
    End Sub

    Protected Sub InitialiseWindowsControl(ByVal p_MDIParent As Form)
        m_MDIParent = p_MDIParent
    End Sub

    ''' <summary>
    ''' Returns Maximized and Normal unchanged and turns Minimized into Maximized.
    ''' </summary>
    Private Function GetWindowState(ByVal iWState As System.Windows.Forms.FormWindowState) As System.Windows.Forms.FormWindowState
        Select Case iWState
            Case Windows.Forms.FormWindowState.Maximized
                GetWindowState = Windows.Forms.FormWindowState.Maximized
            Case Windows.Forms.FormWindowState.Minimized
                GetWindowState = FormWindowState.Maximized
            Case Windows.Forms.FormWindowState.Normal
                GetWindowState = Windows.Forms.FormWindowState.Normal
        End Select
    End Function
#End Region
#Region "TreeView..."
    ''' <summary>
    ''' Rebuilds the tree with one root node per category, named by its Tag. Under each root it adds
    ''' a child for every form before the "END" row whose Tag equals the category's Tag. Each
    ''' child's Tag holds its form, so FocusWindow and CloseForm can reach it. Forms matching no
    ''' category are left out. A failing statement is skipped, and the loop carries on.
    ''' </summary>
    Private Function PopulateWindowsManagerTView(ByVal Categories As Collection, ByVal sortedForms As Array)
        Dim newNode As New TreeNode
        Dim newSubNode As New TreeNode
        Dim loopCat As Integer
        Dim loopForm As Integer
        Dim currentCat As Object
        Dim currentForm As Form
        Dim bNewForm As Boolean
        Dim bNewCat As Boolean
        Dim nodeInsertPoint As Integer


        m_FormArray = sortedForms

        On Error Resume Next

        tvOpenWindows.Nodes.Clear()

        'Add a node for each category
        For Each currentCat In Categories

            'Add new category node
            bNewForm = True
            newNode = New TreeNode
            newNode.Text = currentCat.Tag
            newNode.ForeColor = Color.DarkMagenta
            ' Leaves the parent's Tag set to the last category processed.
            Me.Parent.Tag = currentCat.Tag
            tvOpenWindows.Nodes.Add(newNode)

            'Does form need to be added ?
            'i.e. has the first form cat node been added ?

            loopForm = 0
            Do Until sortedForms(loopForm, 0) = "END"

                'Get next _form node to add
                currentForm = sortedForms(loopForm, 1)
                'Check if customer tag and cust node is the same
                If currentForm.Tag = currentCat.Tag Then
                    'If so add the form
                    bNewForm = True
                    newSubNode = New TreeNode
                    newSubNode.Text = currentForm.Name
                    newSubNode.Tag = currentForm
                    nodeInsertPoint = tvOpenWindows.Nodes.IndexOf(newNode)
                    tvOpenWindows.Nodes.Item(nodeInsertPoint).Nodes.Add(newSubNode)

                End If
                loopForm += 1
            Loop
            loopCat += 1
        Next

        ' bNewForm turns True as soon as any category is processed, so the tree is expanded
        ' whenever Categories is not empty.
        If bNewForm = True Then
            tvOpenWindows.ExpandAll()
        End If

    End Function

    ''' <summary>
    ''' Uses the point stored by tvOpenWindows_MouseDown. Clicking empty space finds no node and
    ''' does nothing.
    ''' </summary>
    Private Sub tvOpenWindows_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvOpenWindows.Click
        Dim node As New TreeNode
        node = tvOpenWindows.GetNodeAt(currentpt)
        If Not node Is Nothing Then
            FocusWindow(node)
        End If
    End Sub

    Private Sub tvOpenWindows_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvOpenWindows.DoubleClick
        Dim node As New TreeNode
        node = tvOpenWindows.GetNodeAt(currentpt)
        If Not node Is Nothing Then
            FocusWindow(node)
        End If
    End Sub


    ''' <summary>
    ''' HighlightedItem is late bound, so it accepts both a TreeNode and a ListViewItem; only its
    ''' Tag is read. Category rows carry a Nothing Tag, which converts to a Nothing Form and is
    ''' ignored. A minimized form is maximized before it is given focus.
    ''' </summary>
    Private Function FocusWindow(ByVal HighlightedItem)
        Dim newForm As New Form
        'Align MDI children when window is a user control embedded window
        If Not HighlightedItem Is Nothing Then
            'If UserControlWindows is true then form is a UserControl
            newForm = CType(HighlightedItem.Tag, Form)
            If Not newForm Is Nothing Then
                If newForm.WindowState = FormWindowState.Minimized Then
                    newForm.WindowState = FormWindowState.Maximized
                End If

                'Set the child focus to user UserControl embedded window form
                newForm.Focus()
            End If
        End If
    End Function

    ''' <summary>
    ''' Uses the same late-bound Tag lookup as FocusWindow, so category rows, whose Tag is Nothing,
    ''' close nothing.
    ''' </summary>
    Private Function CloseForm(ByVal HighlightedNode)
        Dim newForm As New Form
        If Not HighlightedNode Is Nothing Then
            newForm = CType(HighlightedNode.Tag, Form)
            If Not newForm Is Nothing Then
                newForm.Close()
            End If
        End If
    End Function
#End Region
    Friend WithEvents contContextMenu As New System.Windows.Forms.ContextMenu
    Friend WithEvents cmenuBringToFront As New System.Windows.Forms.MenuItem
    Friend WithEvents cmenuClose As New System.Windows.Forms.MenuItem

    ''' <summary>
    ''' Every button records currentpt, but only the right button acts: it selects the node under
    ''' the pointer and rebuilds the menu. Clearing before adding keeps each entry listed once,
    ''' since the same MenuItem objects are reused on every right-click.
    ''' </summary>
    Private Sub tvOpenWindows_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvOpenWindows.MouseDown
        Dim newPoint As New Point
        Dim lastPoint As Point = New Point(e.X, e.Y)

        'Set  the current point
        currentpt = lastPoint

        Select Case e.Button
            Case MouseButtons.Left

            Case MouseButtons.Right

                'Select the item there is at that point
                tvOpenWindows.SelectedNode = tvOpenWindows.GetNodeAt(currentpt)

                contContextMenu.MenuItems.Clear()

                'Add
                cmenuBringToFront.Text = "Bring To Front"
                cmenuClose.Text = "Close"
                contContextMenu.MenuItems.Add(cmenuBringToFront)
                contContextMenu.MenuItems.Add(cmenuClose)

                'Show imenu
                contContextMenu.Show(tvOpenWindows, currentpt)

            Case MouseButtons.Middle
            Case MouseButtons.XButton1
            Case MouseButtons.XButton2
            Case MouseButtons.None
        End Select
    End Sub

    ''' <summary>
    ''' Acts on the node under the last mouse-down point, which is where the menu was opened.
    ''' </summary>
    Private Sub cmenuBringToFront_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmenuBringToFront.Click
        Dim node As New TreeNode
        node = tvOpenWindows.GetNodeAt(currentpt)
        If Not node Is Nothing Then
            'Bring the selected form to the front
            FocusWindow(node)
        End If
    End Sub


    Private Sub cmenuClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmenuClose.Click
        Dim node As New TreeNode
        node = tvOpenWindows.GetNodeAt(currentpt)
        If Not node Is Nothing Then
            'Close the selected form
            CloseForm(node)
        End If
    End Sub
#Region "ListView..."

    'Initial Key rules have been removed RE - Enhancement Request #302. CTRL + A is now resevered for Select All
    Private Sub lvOpenWindows_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lvOpenWindows.KeyDown
        If e.KeyCode = Keys.LShiftKey Or e.KeyCode = Keys.RShiftKey Or e.KeyCode = Keys.ControlKey Then
            bOverrideMouseEvents = True
        End If
    End Sub

    Private Sub lvOpenWindows_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lvOpenWindows.KeyUp
        bOverrideMouseEvents = False
    End Sub


    ''' <summary>
    ''' Rebuilds the list flat. Each category gets a coloured header row with a Nothing Tag,
    ''' followed by every form whose Tag equals the category's Tag, each row's Tag holding its form.
    ''' Example: categories Sales and Purchases with forms f1 (Sales), f2 (Purchases) and f3 (Sales)
    ''' give rows Sales, f1, f3, Purchases, f2. A form matching no category gets no row. If two
    ''' categories share a Tag, their forms appear under both.
    ''' </summary>
    Private Sub PopulateWindowsManagerLView(ByVal Categories As Collection, ByVal sortedForms As Array)
        Dim newNode As New TreeNode
        Dim newSubNode As New TreeNode
        Dim loopCat As Integer
        Dim loopForm As Integer
        Dim currentCat As Object
        Dim currentForm As Form
        Dim bNewForm As Boolean
        Dim bNewCat As Boolean
        Dim nodeInsertPoint As Integer
        Dim lvItem As New ListViewItem
        Dim lvSubItem As New ListViewItem.ListViewSubItem


        ' Replaces the shared form array, so AllForms, docking, close-all and tiling then work on
        ' this list.
        m_FormArray = sortedForms

        ' Any failing statement is skipped, so a bad row or category is passed over rather than
        ' stopping the rebuild.
        On Error Resume Next

        If lvOpenWindows.Items.Count > 0 Then lvOpenWindows.Items.Clear()

        'Add a node for each category
        For Each currentCat In Categories

            'Add new category node
            lvItem = New ListViewItem
            lvSubItem = New ListViewItem.ListViewSubItem
            lvItem = lvOpenWindows.Items.Add(CStr(currentCat.Tag))

            lvItem.ForeColor = Color.Brown
            lvItem.BackColor = Color.BlanchedAlmond
            ' A Nothing Tag marks a header: the right-click handler shows no menu for it, and
            ' FocusWindow ignores it.
            lvItem.Tag = Nothing

            'Does form need to be added ?
            'i.e. has the first form cat node been added ?

            loopForm = 0
            Do Until sortedForms(loopForm, 0) = "END"

                'Get next _form node to add
                lvItem = New ListViewItem
                lvSubItem = New ListViewItem.ListViewSubItem
                currentForm = sortedForms(loopForm, 1)
                If currentForm.Tag = currentCat.Tag Then
                    'If so add the form
                    bNewForm = True
                    lvItem = lvOpenWindows.Items.Add(currentForm.Name)
                    lvItem.Tag = currentForm
                End If
                loopForm += 1
            Loop
            loopCat += 1
        Next
    End Sub

    ''' <summary>
    ''' Uses the item under the last mouse-down point. When btnDockUndock.Tag is False, which is the
    ''' docked state, focus goes back to the list after the form is activated. When the forms are
    ''' floating, the activated form keeps focus.
    ''' </summary>
    Private Sub lvOpenWindows_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvOpenWindows.Click

        Dim lvItem As New ListViewItem
        lvItem = lvOpenWindows.GetItemAt(currentpt.X, currentpt.Y)

        If Not lvItem Is Nothing Then
            FocusWindow(lvItem)

            If btnDockUndock.Tag = False Then
                lvItem.ListView.Focus()
            End If
        End If
    End Sub

    Private Sub lvOpenWindows_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvOpenWindows.DoubleClick

        Dim lvItem As New ListViewItem
        lvItem = lvOpenWindows.GetItemAt(currentpt.X, currentpt.Y)

        If Not lvItem Is Nothing Then
            FocusWindow(lvItem)
            If btnDockUndock.Tag = False Then
                lvItem.ListView.Focus()
            End If
        End If
    End Sub
#End Region
    Friend WithEvents contLVContextMenu As New System.Windows.Forms.ContextMenu
    Friend WithEvents cmenuLVBringToFront As New System.Windows.Forms.MenuItem
    Friend WithEvents cmenuLVClose As New System.Windows.Forms.MenuItem
    ''' <summary>
    ''' Records currentpt for every button. On a right-click over a form row, it selects that row
    ''' and shows the Bring To Front and Close menu at the pointer. Header rows, whose Tag is
    ''' Nothing, and empty space show no menu.
    ''' </summary>
    Private Sub lvOpenWindows_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvOpenWindows.MouseDown
        Dim newPoint As New Point
        Dim lastPoint As Point = New Point(e.X, e.Y)
        Dim lvItem As New ListViewItem

        On Error Resume Next

        'Set  the current point
        currentpt = lastPoint

        Select Case e.Button
            Case MouseButtons.Left

            Case MouseButtons.Right

                lvItem = lvOpenWindows.GetItemAt(currentpt.X, currentpt.Y)

                If Not lvItem Is Nothing Then

                    'Ignore grid lines and column headers etc.
                    If lvItem.Tag Is Nothing Then
                        Exit Sub
                    Else
                        'Select the item there is at that point
                        lvItem.Selected() = True
                    End If

                    contLVContextMenu.MenuItems.Clear()

                    'Add
                    cmenuLVBringToFront.Text = "Bring To Front"
                    cmenuLVClose.Text = "Close"
                    contLVContextMenu.MenuItems.Add(cmenuLVBringToFront)
                    contLVContextMenu.MenuItems.Add(cmenuLVClose)

                    'Show imenu
                    contLVContextMenu.Show(lvOpenWindows, currentpt)

                End If

            Case MouseButtons.Middle
            Case MouseButtons.XButton1
            Case MouseButtons.XButton2
            Case MouseButtons.None
        End Select
    End Sub

    'Bring list view item to the front
    Private Sub cmenuLVBringToFront_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmenuLVBringToFront.Click
        Dim lvItem As New ListViewItem
        Dim newForm As Form
        Dim selItemCount As Integer
        Dim excForms As Collection
        Dim loopSelItem As Integer
        Dim selItems As ListView.SelectedListViewItemCollection

        If lvOpenWindows.SelectedItems.Count > 1 Then
            selItems = lvOpenWindows.SelectedItems
            excForms = GetExcludedForms(selItems)

            ' Each selected form is focused in turn, maximized first if minimized, and then focus
            ' returns to the list.
            Do While loopSelItem < selItems.Count
                If Not selItems(loopSelItem) Is Nothing Then
                    lvItem = selItems(loopSelItem)
                    FocusWindow(lvItem)
                    lvItem.ListView.Focus()

                    Dim newFrm As New Form
                    If Not lvItem Is Nothing Then
                        newFrm = CType(lvItem.Tag, Form)
                        If Not newFrm Is Nothing Then
                        End If
                    End If
                End If
                loopSelItem += 1
            Loop

            'CODE TO TILE WINDOWS 
            m_MDIParent.LayoutMdi(MdiLayout.TileHorizontal)
            'CODE TO TILE WINDOWS 
            ResetExcForms(excForms)

        Else
            lvItem = lvOpenWindows.GetItemAt(currentpt.X, currentpt.Y)
            If Not lvItem Is Nothing Then
                FocusWindow(lvItem)
                lvItem.ListView.Focus()
            End If
        End If
    End Sub

    'Close the list view item
    Private Sub cmenuLVClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmenuLVClose.Click
        ' With several rows selected, the rows are copied into an array first, so closing forms
        ' does not depend on the live SelectedItems collection. The array has one spare slot
        ' beyond the count, which stays Nothing and is never visited. A single or empty selection
        ' closes only the form under the last mouse-down point. Header rows close nothing.
        Dim lvItem As New ListViewItem
        Dim loopSelItem, iSelItemCount As Integer
        Dim selItems As ListView.SelectedListViewItemCollection
        Dim selItemArr() As Object

        On Error Resume Next

        iSelItemCount = lvOpenWindows.SelectedItems.Count

        If iSelItemCount > 1 Then
            selItems = lvOpenWindows.SelectedItems
            ReDim selItemArr(iSelItemCount)

            Do While loopSelItem < iSelItemCount
                selItemArr(loopSelItem) = selItems(loopSelItem)
                loopSelItem += 1
            Loop

            ' Assigning Nothing to an Integer resets the index to 0 for the second pass.
            loopSelItem = Nothing

            Do While loopSelItem < iSelItemCount
                If Not selItemArr(loopSelItem) Is Nothing Then
                    lvItem = selItemArr(loopSelItem)
                    CloseForm(lvItem)
                End If
                loopSelItem += 1
            Loop

        Else
            lvItem = lvOpenWindows.GetItemAt(currentpt.X, currentpt.Y)
            If Not lvItem Is Nothing Then
                CloseForm(lvItem)
            End If
        End If
    End Sub

    'Resets MDI parent of excluded forms 
    Private Function ResetExcForms(ByVal excForms As Collection)
        Dim newForm As New Form
        Dim loopcount As Integer
        Dim sNewMDIParent As String
        Dim sNewHandle As String

        If Not excForms Is Nothing Then
            loopcount = 1
            Do While loopcount <= excForms.Count
                newForm = CType(excForms.Item(loopcount), Form)
                If Not newForm Is Nothing Then
                    sNewMDIParent = newForm.Handle.ToString()
                    newForm.MdiParent = m_MDIParent
                    sNewHandle = newForm.Handle.ToString()
                    m_Events.FireFormHandleChangedEvent(sNewMDIParent, sNewHandle)
                End If
                loopcount += 1
            Loop
        End If
    End Function

    ''' <summary>
    ''' Builds a Collection of every listed form keyed by its handle string and removes the selected
    ''' rows' forms by the same key. It then detaches the remaining forms from the MDI parent and
    ''' returns them for ResetExcForms. The first loop stops at the "END" row or at the array's
    ''' first-dimension length, whichever comes first.
    ''' </summary>
    Private Function GetExcludedForms(ByVal selectedItems As ListView.SelectedListViewItemCollection) As Collection


        Dim allFormsCol As New Collection
        Dim loopCount As Integer = Nothing
        Dim iterForm As New Form
        Dim selForm As New Form
        Dim newForm As New Form 'Used to reset forms MDIParent
        Dim dHandle As String
        Dim sNewHandle, sNewMDIParent As String

        ' Errors are skipped: adding a handle key that is already present keeps the first entry,
        ' and removing a key that is absent changes nothing.
        On Error Resume Next

        'Add all MDI forms to collection
        If Not m_FormArray Is Nothing Then
            Do While loopCount < m_FormArray.GetLength(0) AndAlso m_FormArray(loopCount, 0) <> "END"
                iterForm = m_FormArray(loopCount, 1)
                allFormsCol.Add(iterForm, iterForm.Handle.ToString, , )
                loopCount += 1
            Loop
        End If

        'Remove selected items from all forms
        loopCount = Nothing

        Do While loopCount < selectedItems.Count
            selForm = CType(selectedItems.Item(loopCount).Tag, Form)

            If Not selForm Is Nothing Then
                allFormsCol.Remove(selForm.Handle.ToString())
            End If
            loopCount += 1
        Loop

        'Reset MDI Parent
        loopCount = 1

        Do While loopCount <= allFormsCol.Count
            If Not allFormsCol.Item(loopCount) Is Nothing Then
                newForm = CType(allFormsCol.Item(loopCount), Form)
                ' Handle captured before and after detaching, and both are reported. The
                ' Collection key remains the earlier handle string.
                dHandle = newForm.Handle.ToString()
                newForm.MdiParent = Nothing
                sNewHandle = newForm.Handle.ToString()
                m_Events.FireFormHandleChangedEvent(dHandle, sNewHandle)
            End If
            loopCount += 1
        Loop

        Return allFormsCol

    End Function
    Private Sub btnCloseAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCloseAll.Click
        CloseAllForms()
    End Sub

    ''' <summary>
    ''' Passes the Tag left by the last UndockDockWindows call, which is the opposite of the current
    ''' state, so each click toggles between docked and floating.
    ''' </summary>
    Private Sub ubtnUndockDock_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDockUndock.Click
        UndockDockWindows(btnDockUndock.Tag)
    End Sub

    ''' <summary>
    ''' Tiles horizontally when checked and cascades when cleared. The chosen layout goes into
    ''' m_MDIState for SendMDILayout, and the mode into bInTileMode.
    ''' </summary>
    Private Sub cbTileWindows_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbTileWindows.CheckedChanged
        If Me.cbTileWindows.Checked = True Then
            m_MDIParent.LayoutMdi(MdiLayout.TileHorizontal)

            m_MDIState = MdiLayout.TileHorizontal
            bInTileMode = True
        Else
            m_MDIParent.LayoutMdi(MdiLayout.Cascade)

            m_MDIState = MdiLayout.Cascade
            bInTileMode = False
        End If

    End Sub

#Region "Dimensions..."
    ''' <summary>
    ''' Paddings subtracted from this control's width by ConfigureDimensions. They stay 0 until Load
    ''' runs SetDimensions, so a resize before then makes both controls as wide as this control.
    ''' </summary>
    Private m_owlvRightPadding, m_gbRightPadding As Integer
    Private Sub OpenWindows_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ConfigureDimensions()
    End Sub

    Private Function SetDimensions(ByVal eDim As DimensionsEnum)
        ' Example with this control 272 wide and the list view's Left at 8: 272 - (8 + 232) = 32,
        ' plus 15 gives 47. The list view is then 225 wide at load and 325 once the control is
        ' widened to 372.
        m_owlvRightPadding = Me.Width - (lvOpenWindows.Left + m_origOWLVWidth)
        m_owlvRightPadding += 15
        ' Same example: 272 - (8 + 248) = 16, so the group box becomes 256 wide. Neither padding
        ' depends on the control's Left.
        m_gbRightPadding = Me.Width - (GroupBox1.Left + m_origGBWidth)
    End Function

    ''' <summary>
    ''' Keeps each control's right edge a fixed distance from this control's right edge, so both
    ''' widths change one-for-one with Me.Width.
    ''' </summary>
    Private Function ConfigureDimensions()
        lvOpenWindows.Width = Me.Width - m_owlvRightPadding
        GroupBox1.Width = Me.Width - m_gbRightPadding
    End Function
#End Region
End Class
