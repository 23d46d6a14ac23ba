' A user control wraps the Infragistics combo cmbCat and lists categories with a code column and a
' description column. Assigning connectString loads the list through cCategoryList and sets up the
' columns; until then the combo has no data. Selecting a row stores that row's description in
' CatDescription, and every text change fires an event on the shared m_Events object. F8 switches
' the edit portion between showing the code and showing the description, and opening the dropdown
' or leaving the control switches it back to the code.
Imports BRAROZO.SME.Financials.Win.Events
Imports System.ComponentModel
Imports BRAROZO.SME.Codes


Public Class CategoryCombo

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Shared by every CategoryCombo instance, so a handler attached here hears text changes from
    ''' all of them.
    ''' </summary>
    Public Shared WithEvents m_Events As BRAROZO.SME.Financials.Win.Events.Events = New BRAROZO.SME.Financials.Win.Events.Events
    Private connectionString As String

    Friend Const KEY_CATLIST_CODE As String = "CODE"
    Friend Const KEY_CATLIST_DESC As String = "DESCRIPTION"

    Private desc As String

    Public Property connectString() As String
        Get
            Return connectionString
        End Get
        Set(ByVal Value As String)
            connectionString = Value
            ' Each assignment reloads the list and layout; assigning Nothing skips the reload and
            ' keeps whatever data source was already bound.
            configurecategorycombo()
        End Set
    End Property
    ''' <summary>
    ''' Holds the description from the last RowSelected, or a value assigned directly; typed text
    ''' does not update it.
    ''' </summary>
    Public Property CatDescription As String
        Get
            Return desc
        End Get
        Set(ByVal Value As String)
            desc = Value
        End Set
    End Property
    Private Sub ConfigureCategoryCombo()
        Dim i As Integer
        Dim catlist = New cCategoryList()

        If Not (connectionString Is Nothing) Then
            catlist.Populate(connectionString)
            cmbCat.DataSource = catlist
            With cmbCat.DisplayLayout
                ' UCase makes the key match case-insensitive against the uppercase constants, so a
                ' column keyed "Code" stays visible and one keyed "ID" is hidden.
                For i = 0 To .Bands(0).Columns.Count - 1
                    If UCase(.Bands(0).Columns(i).Key) <> KEY_CATLIST_CODE And UCase(.Bands(0).Columns(i).Key) <> KEY_CATLIST_DESC Then
                        .Bands(0).Columns(i).Hidden = True
                    End If
                Next

                ' These lookups by key expect the list to expose both columns; FieldLen limits
                ' typed input to 10 and 50 characters.
                .Bands(0).Columns(KEY_CATLIST_CODE).FieldLen = 10
                .Bands(0).Columns(KEY_CATLIST_DESC).FieldLen = 50
            End With

            If cmbCat.DisplayLayout.Bands(0).Columns.Count > 0 Then
                ' Both value and display start as the code; F8 or SetDisplayMember can later
                ' change only the display.
                cmbCat.ValueMember = KEY_CATLIST_CODE
                cmbCat.DisplayMember = KEY_CATLIST_CODE

                With cmbCat.DisplayLayout
                    .Bands(0).Columns(KEY_CATLIST_CODE).Header.VisiblePosition = 0
                    .Bands(0).Columns(KEY_CATLIST_DESC).Header.VisiblePosition = 1
                    .Override.CellSpacing = 0
                    .Override.CellPadding = 0
                    .Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.None
                    .Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.None
                End With
            End If
        End If
    End Sub

    Private Sub cmbCat_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbCat.TextChanged
        ' TextChanged fires on each text change, so typing raises this event once per keystroke.
        m_Events.FireContactCategorySelectedEvent()
    End Sub


    Private Sub cmbCat_RowSelected(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.RowSelectedEventArgs) Handles cmbCat.RowSelected
        If Not (e.Row Is Nothing) Then
            ' Cleared to an empty string when the selection is removed, so CatDescription never
            ' keeps a stale row's text.
            desc = e.Row.Cells(KEY_CATLIST_DESC).Text
        Else
            desc = ""
        End If
    End Sub

    ''' <summary>
    ''' Changes which column's text shows in the edit portion and moves the ascending sort indicator
    ''' to that column; ValueMember stays CODE. Any key other than CODE takes the description
    ''' branch.
    ''' </summary>
    Private Sub SetDisplayMember(ByVal columnKey As String)
        If columnKey = KEY_CATLIST_CODE Then
            cmbCat.DisplayMember = KEY_CATLIST_CODE
            cmbCat.DisplayLayout.Bands(0).Columns(KEY_CATLIST_CODE).SortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.Ascending
            cmbCat.DisplayLayout.Bands(0).Columns(KEY_CATLIST_DESC).SortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.None
        Else
            cmbCat.DisplayMember = KEY_CATLIST_DESC
            cmbCat.DisplayLayout.Bands(0).Columns(KEY_CATLIST_DESC).SortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.Ascending
            cmbCat.DisplayLayout.Bands(0).Columns(KEY_CATLIST_CODE).SortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.None

        End If
    End Sub

    Private Sub cmbCat_AfterDropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbCat.AfterDropDown
        SetDisplayMember(KEY_CATLIST_CODE)
    End Sub


    Private Sub cmbCat_BeforeDropDown(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles cmbCat.BeforeDropDown
        ' Both columns are sized to the content of the visible rows before the list opens.
        cmbCat.DisplayLayout.Grid.DisplayLayout.Bands(0).Columns(KEY_CATLIST_CODE).PerformAutoResize(Infragistics.Win.UltraWinGrid.PerformAutoSizeType.VisibleRows)
        cmbCat.DisplayLayout.Grid.DisplayLayout.Bands(0).Columns(KEY_CATLIST_DESC).PerformAutoResize(Infragistics.Win.UltraWinGrid.PerformAutoSizeType.VisibleRows)
        SetDisplayMember(KEY_CATLIST_CODE)

    End Sub

    Private Sub cmbCat_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles cmbCat.InitializeLayout
        ' A negative width lets the dropdown size from its columns rather than from the control's
        ' width.
        cmbCat.DropDownWidth = -1
    End Sub

    Private Sub cmbCat_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cmbCat.KeyDown
        ' F8 toggles the display: code goes to description, and anything else goes back to code.
        If e.KeyCode = System.Windows.Forms.Keys.F8 Then
            If cmbCat.DisplayMember = KEY_CATLIST_CODE Then
                SetDisplayMember(KEY_CATLIST_DESC)
            Else
                SetDisplayMember(KEY_CATLIST_CODE)

            End If
        End If
    End Sub
    Private Sub cmbCat_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbCat.Leave
        ' Leaving resets to the code, so the description view chosen with F8 lasts only while
        ' focus stays in the combo.
        SetDisplayMember(KEY_CATLIST_CODE)
    End Sub
End Class
