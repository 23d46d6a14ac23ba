' Shows stock categories in a grid and lets the user search the category column, tick or untick
' every row, and choose between printing all or printing selected. Setting connectString loads the
' categories through cStockCatList into CCategoryGrid1. The search keeps its state in the FindNow
' button caption ("Find First" or "Find Next") and in searchString, which LookFor updates as its
' text changes. The constructor subscribes to the shared report-select event, and the Disposed
' handler unsubscribes from it.
Imports BRAROZO.SME.Codes


Public Class StockCategorySearchAndSelect
    Inherits System.Windows.Forms.UserControl

    Public Shared WithEvents m_Events As New BRAROZO.SME.Financials.Win.Events.Events

#Region "Windows Form Designer generated code"

    ''' <summary>
    ''' The handler added here is removed in the Disposed handler; a shared event holds a reference
    ''' to this control, so a control that never unsubscribes would stay reachable and keep
    ''' receiving PrintSelected calls.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnReportSelectItemEvent, AddressOf PrintSelected
    End Sub

#End Region
    Private m_oForms As Object
    Private appBookkeeping As BRAROZO.SME.Financials.BusinessLogic.appEngine

    Public Property WindowsManager() As BRAROZO.SME.Financials.Win.WinManager.finWindowsManager
        Get
            Return m_oForms
        End Get
        Set(ByVal Value As BRAROZO.SME.Financials.Win.WinManager.finWindowsManager)
            m_oForms = Value
        End Set
    End Property

    Private connectionString As String
    Public Property connectString() As String
        Get
            Return connectionString
        End Get

        Set(ByVal Value As String)
            connectionString = Value
            ' Only a non-blank string triggers a load; a blank string is stored without touching
            ' the grid.
            If connectionString.Trim.Length > 0 Then
                LoadCatSearch()
            End If
        End Set
    End Property

    Dim catList As New cStockCatList
    Private Sub LoadCatSearch()
        catList.Populate(connectionString)
        CCategoryGrid1.CategoryList = catList
    End Sub

    Dim searchString As String
    Private Sub LookFor_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LookFor.TextChanged
        ' Setting the prompt text raises TextChanged again, and the Else branch then stores the
        ' prompt itself as searchString. Resetting the caption makes the next search restart from
        ' the first row.
        If LookFor.Text = "" Then
            LookFor.Text = "Type search items here."
            LookFor.ForeColor = SystemColors.GrayText
            LookFor.SelectAll()
            LookFor.Refresh()
            FindNow.Text = "Find First"
        Else
            searchString = LookFor.Text.Trim
        End If
    End Sub

    Private Sub LookFor_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles LookFor.Enter
        ' This restores the normal colour that TextChanged greys out for the prompt.
        ' LookFor_GotFocus also handles Enter, so both handlers run.
        LookFor.ForeColor = SystemColors.ControlText
        LookFor.Refresh()
    End Sub


    Private Sub LookFor_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles LookFor.Click, LookFor.GotFocus, LookFor.Enter
        LookFor.SelectAll()
        LookFor.Refresh()
    End Sub

    Private Sub FindNow_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FindNow.Click
        SearchForText()
    End Sub


    ''' <summary>
    ''' Either branch writes the Selected cell of every top-level row, and print mode is then always
    ''' set to print all.
    ''' </summary>
    Private Sub chkSelectAll_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSelectAll.CheckedChanged
        If chkSelectAll.Checked = True Then
            Dim ugRow As Infragistics.Win.UltraWinGrid.UltraGridRow
            For Each ugRow In CCategoryGrid1.grdCatList.Rows
                ugRow.Cells("Selected").Value = True
            Next
        Else
            Dim ugRow As Infragistics.Win.UltraWinGrid.UltraGridRow
            For Each ugRow In CCategoryGrid1.grdCatList.Rows
                ugRow.Cells("Selected").Value = False
            Next
        End If
        rbPrintAll.Checked = True
        rbPrintSelected.Checked = False
    End Sub

    ''' <summary>
    ''' In "Find First" mode, or with no active row, the search starts at the first row and tests it
    ''' before moving on. Otherwise it starts at the active row and steps to the next sibling before
    ''' each test. For example, with rows A, B and C, where A and C match: Find First activates A;
    ''' Find Next moves to B (no match) and then C (match); the next Find Next reaches Nothing after
    ''' C, shows "No more occurrences" and resets to Find First.
    ''' </summary>
    Private Sub SearchForText()
        Dim row As Infragistics.Win.UltraWinGrid.UltraGridRow

        row = CCategoryGrid1.grdCatList.ActiveRow
        If FindNow.Text = "Find First" Or row Is Nothing Then
            row = CCategoryGrid1.grdCatList.GetRow(Infragistics.Win.UltraWinGrid.ChildRow.First)
        End If
        If Not row Is Nothing Then
            ' Only the starting row's selection is cleared, so the previous hit loses its
            ' highlight before the new hit is selected.
            row.Selected = False
        End If

        Dim bFound As Boolean
        Dim firstSearch As Boolean = (FindNow.Text = "Find First")
        Do Until bFound Or row Is Nothing
            If FindNow.Text <> "Find First" Then
                row = row.GetSibling(Infragistics.Win.UltraWinGrid.SiblingRow.Next)
            Else
                FindNow.Text = "Find Next"

            End If
            If MatchText(row) Then
                bFound = True
                CCategoryGrid1.grdCatList.ActiveRow = row
                CCategoryGrid1.grdCatList.ActiveRow.Selected = True

            End If
        Loop
        ' On an empty grid the loop never runs, so a first search reports "could not be found".
        If Not bFound And firstSearch Then
            MessageBox.Show("The string '" & searchString & "' could not be found.", "Search Contacts", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            FindNow.Text = "Find First"
        ElseIf Not bFound And Not firstSearch Then
            MessageBox.Show("No more occurrences of '" & searchString & "' could be found.", "Search Contacts", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            FindNow.Text = "Find First"
        Else
            FindNow.Text = "Find Next"
        End If
    End Sub

    ''' <summary>
    ''' The function scans the band 0 columns for the key "CATEGORY", compared without regard to
    ''' case, and tests only that cell. The implicit return value stays False unless a match sets
    ''' it.
    ''' </summary>
    Private Function MatchText(ByVal row As Infragistics.Win.UltraWinGrid.UltraGridRow) As Boolean
        If row Is Nothing Then 'we're looking at a null row, don't bother trying to verify this row
            Return False
        End If
        'Now verify the text of the row.
        Dim column As Infragistics.Win.UltraWinGrid.UltraGridColumn
        Dim I As Int32
        Dim loopExit As Boolean

        I = 0
        Do Until loopExit Or I >= CCategoryGrid1.grdCatList.DisplayLayout.Bands(0).Columns.Count
            'Loop through the columns and exit loop when we find what we're looking for.
            'So, get the column from the array of columns in the band.
            column = CCategoryGrid1.grdCatList.DisplayLayout.Bands(0).Columns(I)
            If column.Key.ToUpper = "CATEGORY" Then
                If Not row.Cells(column.Key).Value Is Nothing Then 'Then verify the current cell value to what we're looking for.
                    If Match(row.Cells(column.Key).Value) = True Then
                        loopExit = True
                        MatchText = True
                    End If
                End If
            End If
            I += 1
        Loop

    End Function

    ''' <summary>
    ''' This is a substring test that ignores case. InStr is 1-based and returns 0 when the text is
    ''' absent. For example, a cell "Hardware" and search "ware" give InStr("HARDWARE", "WARE") = 5,
    ''' so the result is True.
    ''' </summary>
    Private Function Match(ByVal cellValue As String) As Boolean
        'First, all are made uppercase
        cellValue = cellValue.ToUpper
        Dim s As String = searchString.ToUpper

        If InStr(cellValue, s) > 0 Then
            Return True
        Else
            Return False
        End If
    End Function


    ''' <summary>
    ''' Only the "StockCat" item type switches this control to print selected; other item types
    ''' leave the radio buttons unchanged.
    ''' </summary>
    Protected Sub PrintSelected(ByVal itemType As String)
        If itemType = "StockCat" Then
            rbPrintSelected.Checked = True
            rbPrintAll.Checked = False
        End If
    End Sub

    Private Sub StockCategorySearchAndSelect_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnReportSelectItemEvent, AddressOf PrintSelected
    End Sub

End Class
