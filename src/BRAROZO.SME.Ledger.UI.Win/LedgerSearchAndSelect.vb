Option Strict Off
Option Explicit On

Imports BRAROZO.SME.Ledger
Imports BRAROZO.DataAccess
Imports BRAROZO.SME.Codes

Imports System.Web
Imports BRAROZO.SME
Imports BRAROZO.SME.UI.Win
Imports BRAROZO.SME.Financials.Win.WinManager
Imports BRAROZO.SME.Codes.UI.Win
Imports BRAROZO.SME.Financials.Win.Tools
Imports BRAROZO.SME.Financials.Win.Events
Imports Infragistics.Win

''' <summary>
''' User control that puts a search box and a Find button over the nominal ledger grid. It listens
''' to a shared report event for as long as it exists.
''' </summary>
Public Class LedgerSearchAndSelect

    ''' <summary>
    ''' The handler added here sits on a shared event, so it must be removed in the Disposed
    ''' handler, or the shared event keeps this control reachable and still calls PrintSelected.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        AddHandler BRAROZO.SME.Financials.Win.Events.Events.OnReportSelectItemEvent, AddressOf PrintSelected
    End Sub

    Public Shared WithEvents m_Events As New Events

    Private m_oForms As finWindowsManager


    Property WindowsManager() As finWindowsManager
        Get
            Return m_oForms
        End Get
        Set(ByVal Value As finWindowsManager)
            m_oForms = Value
        End Set
    End Property

    Private appBookkeeping As Financials.BusinessLogic.appEngine

    Property setAppEngine() As Financials.BusinessLogic.appEngine
        Get
            Return appBookkeeping
        End Get
        Set(ByVal Value As Financials.BusinessLogic.appEngine)
            appBookkeeping = Value
            ' Only a non-null engine configures the grid; assigning Nothing clears the field but
            ' leaves the grid as it was.
            If Not appBookkeeping Is Nothing Then
                NominalLedger1.setNoCols = 3
                NominalLedger1.setAppEngine = appBookkeeping
            End If

        End Set
    End Property

    Private Sub LedgerSearchAndSelect_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        NominalLedger1.grdNominal.Text = "Nominal List"
    End Sub

    Protected Sub PrintSelected(ByVal itemType As String)

        ' StrComp here is a binary compare, so only the exact, case-sensitive "Nominal" switches
        ' the grid to print-selected; any other item type is ignored.
        If StrComp(itemType, "Nominal") = 0 Then
            NominalLedger1.rbPrintSelected.Checked = True

            NominalLedger1.rbPrintAll.Checked = False
        End If
    End Sub

    Private Sub LedgerSearchAndSelect_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        RemoveHandler BRAROZO.SME.Financials.Win.Events.Events.OnReportSelectItemEvent, AddressOf PrintSelected
    End Sub

#Region "LookFor handling"

    Dim searchString As String

    Private Sub LookFor_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LookFor.TextChanged

        ' Setting Text below raises TextChanged again; that second pass sees the hint, which is
        ' not empty, and takes the Else branch.
        If LookFor.Text = "" Then

            'Add the hint text to the control and set color to gray
            LookFor.Text = "Type search items here."
            LookFor.ForeColor = System.Drawing.SystemColors.GrayText
            LookFor.SelectAll()
            LookFor.Refresh()

            'Reset the find next button to "Find First"
            FindNow.Text = "Find First"

        Else
            ' searchString keeps the last non-empty trimmed text; clearing the box does not reset
            ' it.
            searchString = LookFor.Text.Trim()
        End If
    End Sub

    Private Sub LookFor_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles LookFor.Enter
        ' Set the color back to black
        LookFor.ForeColor = System.Drawing.SystemColors.ControlText
        LookFor.Refresh()
    End Sub

    ''' <summary>
    ''' Enter is also handled by LookFor_Enter, so both run on Enter. Selecting everything lets
    ''' typing replace the hint in one go.
    ''' </summary>
    Private Sub LookFor_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles LookFor.GotFocus, LookFor.Click, LookFor.Enter
        LookFor.SelectAll()
        LookFor.Refresh()
    End Sub

    Private Sub FindNow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FindNow.Click
        SearchForText()
    End Sub

#End Region

#Region "Searching Routines"

    ''' <summary>
    ''' The FindNow caption is the search state: "Find First" starts at the top row, "Find Next"
    ''' continues after the active row. Only sibling rows of the first row are walked.
    ''' </summary>
    Private Sub SearchForText()

        Dim row As UltraWinGrid.UltraGridRow
        Dim found As Boolean
        Dim index As Integer

        If NominalLedger1.grdNominal.Rows.Count > 0 Then
            ' Get the currently active row
            row = NominalLedger1.grdNominal.ActiveRow

            'If we havent found anything yet, get the first row to search
            If StrComp(FindNow.Text, "Find First") = 0 Or row Is Nothing Then
                'Get the first group or row
                row = NominalLedger1.grdNominal.GetRow(UltraWinGrid.ChildRow.First)
            End If

            'De-select the current row
            row.Selected = False

            'Search through the grid row by row
            index = 0
            ' In Find First mode the first row is tested before any move; in Find Next mode the
            ' row moves at the top of the loop, so the active row itself is skipped. A Nothing row
            ' fails MatchText and ends the loop.
            Do Until found Or row Is Nothing

                'If we havent found anything yet, get the next first row to search
                If Not StrComp(FindNow.Text, "Find First") = 0 Then
                    'Get the next row
                    row = row.GetSibling(UltraWinGrid.SiblingRow.Next)
                End If

                If MatchText(row) Then
                    ' We have found a match
                    found = True

                    'Select the row in the grid
                    NominalLedger1.grdNominal.ActiveRow = row
                    NominalLedger1.grdNominal.ActiveRow.Selected = True
                Else
                    'Only get next if we havent found what we are looking for
                    If Not row Is Nothing Then
                        If Not row.HasNextSibling Then
                            row = Nothing
                        ElseIf StrComp(FindNow.Text, "Find First") = 0 Then
                            row = row.GetSibling(UltraWinGrid.SiblingRow.Next)
                        End If
                    End If
                End If
            Loop

            ' A failed Find First leaves the caption alone; running out of Find Next matches sets
            ' it back so the next click starts again at the top.
            If Not found And StrComp(FindNow.Text, "Find First") = 0 Then
                MessageBox.Show("The string '" & searchString & "' could not be found.", "Search Contacts", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ElseIf Not found And Not StrComp(FindNow.Text, "Find First") = 0 Then
                MessageBox.Show("No more occurrences of '" & searchString & "' could be found.", "Search Contacts", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                FindNow.Text = "Find First"
            Else
                FindNow.Text = "Find Next"
            End If
        Else
            MessageBox.Show("There are no contacts to search through.", "No Contacts", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
    End Sub

    ''' <summary>
    ''' Only the Code, Description and Balance columns of band 0 are checked, matching keys
    ''' regardless of case; the first hit returns True. Cell values are compared in their string
    ''' form.
    ''' </summary>
    Private Function MatchText(ByVal row As UltraWinGrid.UltraGridRow) As Boolean
        Dim column As UltraWinGrid.UltraGridColumn
        Dim i As Integer
        Dim found As Boolean

        If row Is Nothing Then
            Return False
        End If

        ' Loop through each col in the band
        i = 0
        Do Until found = True Or i = NominalLedger1.grdNominal.DisplayLayout.Bands(0).Columns.Count
            column = NominalLedger1.grdNominal.DisplayLayout.Bands(0).Columns(i)

            If StrComp(column.Key.ToUpper, "CODE") = 0 Or _
                StrComp(column.Key.ToUpper, "DESCRIPTION") = 0 Or _
                StrComp(column.Key.ToUpper, "BALANCE") = 0 Then

                'Get the value of the cell in this column for this row
                If Not row.Cells(column.Key).Value Is Nothing Then

                    'Compare cell value with what we should be looking for
                    If Match(CType(row.Cells(column.Key).Value, String)) Then
                        found = True
                        Return True
                    End If
                End If
            End If
            i = i + 1
        Loop
    End Function

    Private Function Match(ByVal cellValue As String) As Boolean
        Dim cmpStr As String

        ' Upper-casing both sides makes the binary InStr case-insensitive, e.g. "bank" matches
        ' "Bank Current" at position 1. With no hit the function returns False.
        cellValue = cellValue.ToUpper
        cmpStr = searchString.ToUpper

        ' Check to see if the text contains the search string
        If InStr(cellValue, cmpStr, CompareMethod.Binary) > 0 Then Return True

    End Function


#End Region
End Class
