''' <summary>
''' Lets the user load bins for a connection string, search them by name and tick which ones to
''' print. Setting connectString fills a cBinList and hands it to the embedded BinList grid. The
''' LookFor box shows a grey prompt when it is empty, and FindNow walks the grid rows using its own
''' caption, "Find First" or "Find Next", as the search state. chkSelectAll ticks or clears every
''' row and switches to print-all. A handler on the shared OnReportSelectItemEvent, attached in the
''' constructor and removed on Disposed, switches to print-selected when the item type is "Bin".
''' </summary>
Public Class BinSearchAndSelect
    Inherits System.Windows.Forms.UserControl

 ' *********** SUBSYSTEMS ***********
 ' Uses   cBinList
 ' ********** END SUBSYSTEMS **************

 '#######################################################
 ' IMPLEMENTATION
 '#######################################################


    Public Shared WithEvents m_Events As New BRAROZO.SME.Financials.Win.Events.Events

    Dim m_oForms As Object
    ' The application manager object
    Private appBookkeeping As BRAROZO.SME.Financials.BusinessLogic.appEngine

    Private connectionString As String
    Private binCollection As New BRAROZO.SME.Stock.cBinList
    Private searchString As String


    Public Sub New()
        InitializeComponent()
        ' The event is shared, so this handler receives every raise from any source until it is
        ' removed in BinSearchAndSelect_Disposed.
        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnReportSelectItemEvent, AddressOf PrintSelected
    End Sub

    Public Property WindowsManager() As BRAROZO.SME.Financials.Win.WinManager.finWindowsManager
        Get
            WindowsManager = m_oForms
        End Get
        Set(ByVal Value As BRAROZO.SME.Financials.Win.WinManager.finWindowsManager)
            m_oForms = Value
        End Set
    End Property

    Public Property connectString() As String
        Get
            Return connectionString
        End Get
        Set(ByVal Value As String)
            connectionString = Value
            ' The value must not be Nothing, since it is trimmed before the check; an empty or
            ' whitespace-only string is stored without loading anything.
            If connectionString.Trim.Length > 0 Then LoadBinSearch()
        End Set

    End Property

    Private Sub LoadBinSearch()

        ' Each non-blank assignment calls Populate on the same cBinList object and rebinds it to
        ' the grid through BinsList.
        binCollection.Populate(connectionString)
        BinList1.BinsList = binCollection
    End Sub

    Private Sub LookFor_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LookFor.TextChanged
        ' TextBoxes do not return their prompt text if they contain it, so to 
        ' avoid the problem alltogether we cannot allow this to be entered so 
        ' we reset after text changes.

        If LookFor.Text = "" Then
            ' set the prompt text
            LookFor.Text = "Type search items here." ' PromptTextConstant
            ' set the prompt text color
            LookFor.ForeColor = System.Drawing.SystemColors.GrayText
            LookFor.SelectAll()
            LookFor.Refresh()
            ' Resetting the caption makes the next FindNow click restart from the first row
            ' instead of continuing from the active row.
            FindNow.Text = "Find First"

        Else
            'Keep the search string up to date
            searchString = LookFor.Text.Trim
        End If

    End Sub
    ''' <summary>
    ''' Enter is also handled by LookFor_GotFocus, which selects the text; this handler only
    ''' restores the normal text colour that the prompt set to grey.
    ''' </summary>
    Private Sub LookFor_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles LookFor.Enter
        LookFor.ForeColor = System.Drawing.SystemColors.ControlText
        LookFor.Refresh()
    End Sub

    Private Sub LookFor_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) _
         Handles LookFor.GotFocus, LookFor.Click, LookFor.Enter
        ' here you can make sure the text is selected or other actions

        LookFor.SelectAll()
        LookFor.Refresh()


    End Sub

    Private Sub FindNow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FindNow.Click
        Call SearchForText()
    End Sub

    Private Sub chkSelectAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSelectAll.CheckedChanged
        If chkSelectAll.Checked Then
            Dim gridRow As Infragistics.Win.UltraWinGrid.UltraGridRow
            ' Each row's unbound Selected cell is written directly, and the radio buttons are then
            ' set to print all whether the box was ticked or cleared.
            For Each gridRow In BinList1.grdBinList.Rows
                gridRow.Cells("Selected").Value = True
            Next gridRow
        Else
            Dim gridRow As Infragistics.Win.UltraWinGrid.UltraGridRow
            For Each gridRow In BinList1.grdBinList.Rows
                gridRow.Cells("Selected").Value = False
            Next gridRow
        End If
        rbPrintAll.Checked = True
        rbPrintSelected.Checked = False
    End Sub

    Private Sub SearchForText()

        ' The FindNow caption carries the search state between clicks: Find First starts at the
        ' first row and tests that row itself, while Find Next starts from the row after the
        ' active one.
        Dim row As Infragistics.Win.UltraWinGrid.UltraGridRow = BinList1.grdBinList.ActiveRow
        ' *** Find first
        If (FindNow.Text = "Find First") Or (row Is Nothing) Then
            'Nothing selected start at the beginning
            row = BinList1.grdBinList.GetRow(0)
        End If

        ' clear the gridSelection 
        If Not row Is Nothing Then row.Selected = False

        Dim bFound As Boolean
        Dim firstSearch As Boolean = (FindNow.Text = "Find First")
        ' GetSibling returns Nothing after the last row, which ends the loop. For example, with
        ' rows "Shelf A", "Rack B", "Shelf C" and the text "shelf", Find First selects Shelf A,
        ' the next click skips Rack B and selects Shelf C, and a third click runs off the end and
        ' shows the no-more-occurrences message.
        Do Until bFound Or row Is Nothing
            If FindNow.Text <> "Find First" Then
                row = row.GetSibling(Infragistics.Win.UltraWinGrid.SiblingRow.Next)
            Else
                FindNow.Text = "Find Next"
            End If
            If MatchText(row) Then
                'We found it
                bFound = True
                BinList1.grdBinList.ActiveRow = row
                BinList1.grdBinList.ActiveRow.Selected = True
            End If
        Loop
        ' The caption as it was before the loop tells a fresh search from a Find Next.
        If Not bFound And firstSearch Then
            ' An empty grid also lands here, since the loop never runs when there is no first row.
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
    ''' Only the column whose key is DESCRIPTION, in any case, is tested; a Nothing row or a Nothing
    ''' cell value leaves the function's default result of False.
    ''' </summary>
    Private Function MatchText(ByVal row As Infragistics.Win.UltraWinGrid.UltraGridRow) As Boolean
        If row Is Nothing Then Return False
        Dim column As Infragistics.Win.UltraWinGrid.UltraGridColumn
        Dim iI As Integer
        Dim found As Boolean
        Do Until found Or iI = BinList1.grdBinList.DisplayLayout.Bands(0).Columns.Count
            column = BinList1.grdBinList.DisplayLayout.Bands(0).Columns(iI)

            If column.Key.ToUpper = "DESCRIPTION" Then
                If Not row.Cells(column.Key).Value Is Nothing Then
                    If Match(CType(row.Cells(column.Key).Value, String)) Then
                        found = True
                        MatchText = True
                    End If
                End If
            End If

            iI += 1
        Loop
    End Function

    Private Function Match(ByVal cellValue As String) As Boolean
        Dim searchTextUp As String

        ' InStr is 1-based and returns 0 when the text is absent, so a positive result means the
        ' upper-cased search text occurs somewhere in the cell, which makes this a
        ' case-insensitive substring test.
        cellValue = cellValue.ToUpper
        searchTextUp = searchString.ToUpper
        ' does it contain the text
        If InStr(cellValue, searchTextUp) > 0 Then
            Return True
        Else
            Return False
        End If


    End Function

    ''' <summary>
    ''' Runs for every raise of the shared event, whichever control raised it; only the item type
    ''' "Bin" switches the choice to print selected.
    ''' </summary>
    Protected Sub PrintSelected(ByVal itemType As String)
        If itemType = "Bin" Then
            rbPrintSelected.Checked = True
            rbPrintAll.Checked = False
        End If
    End Sub

    Private Sub BinSearchAndSelect_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed

        ' The shared event keeps a reference to this instance, so without this removal a disposed
        ' control would keep receiving and handling the event.
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnReportSelectItemEvent, AddressOf PrintSelected

    End Sub
End Class
