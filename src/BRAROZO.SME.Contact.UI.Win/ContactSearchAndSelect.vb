' Lets the user find a customer or supplier in a contact grid by stepping through the rows whose
' code or name contains the typed text. Assigning AppEngine loads the grid for the kind chosen in
' setFormType, so setFormType and WindowsManager have to be set first. FindNow's caption doubles
' as the search state: 'Find First' starts at the top row, 'Find Next' continues after the active
' row, and any edit to the search box puts it back to 'Find First'.
Option Strict Off
Option Explicit On 
Imports BRAROZO.SME.Financials.Win.WinManager
Imports Infragistics.Win

Public Class ContactSearchAndSelect

    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Selects which list LoadContactSearch loads; Other loads neither list and only configures the
    ''' grid.
    ''' </summary>
    Public Enum formUse
        Other = 0
        Customer = 1
        Supplier = 2
    End Enum

    Dim m_oForms As Object
    Private appBookkeeping As Financials.BusinessLogic.appEngine
    Private connectionstring As String
    Private FormType As formUse
    Private CustomerList As New cCustomerList
    Private SupplierList As New cSupplierList
    ''' <summary>
    ''' Trimmed copy of the search box text, set by LookFor_TextChanged and read by Match and by the
    ''' not-found messages.
    ''' </summary>
    Private searchString As String

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Public Property WindowsManager() As finWindowsManager
        Get
            Return m_oForms
        End Get
        Set(ByVal Value As finWindowsManager)
            m_oForms = Value
        End Set
    End Property
    Public Property AppEngine() As Financials.BusinessLogic.appEngine
        Get
            Return appBookkeeping
        End Get
        Set(ByVal Value As Financials.BusinessLogic.appEngine)
            ' The setter does the loading, so reassigning AppEngine repopulates the grid;
            ' assigning Nothing stores it but loads nothing.
            appBookkeeping = Value
            If Not appBookkeeping Is Nothing Then
                connectionstring = appBookkeeping.ConnectionBroker
                LoadContactSearch()
            End If
        End Set
    End Property
    Public Property setFormType() As formUse
        Get
            Return FormType
        End Get
        Set(ByVal Value As formUse)
            FormType = Value
        End Set
    End Property
    Private Sub LoadContactSearch()

        ListContacts1.WindowsManager = m_oForms
        ListContacts1.AppEngine = appBookkeeping

        ' Each branch fills its list from the engine's connection string, then hands the list and
        ' a new business object of the same kind to ListContacts1 before the grid is configured.
        If FormType = formUse.Customer Then
            Dim c As cCustomer = New cCustomer
            CustomerList.Populate(connectionstring)
            ListContacts1.Report = True
            ListContacts1.CustomerList = CustomerList
            ListContacts1.BusinessObject = c
        ElseIf FormType = formUse.Supplier Then
            Dim S As cSupplier = New cSupplier
            SupplierList.Populate(connectionstring)
            ListContacts1.Report = True
            ListContacts1.SupplierList = SupplierList
            ListContacts1.BusinessObject = S
        End If
        ListContacts1.ConfigureContactGrid()
    End Sub
#Region "Event Code"
    Private Sub LookFor_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LookFor.TextChanged
        ' Writing the placeholder re-enters this handler with non-empty text, so searchString ends
        ' up holding the placeholder itself. SearchForText therefore compares LookFor.Text with
        ' the placeholder to tell an empty search from a failed one.
        If LookFor.Text = "" Then
            LookFor.Text = "Type search items here."
            LookFor.ForeColor = SystemColors.GrayText
            LookFor.SelectAll()
            LookFor.Refresh()
            FindNow.Text = "Find First"
        Else
            searchString = LookFor.Text.Trim
            FindNow.Text = "Find First"
        End If
    End Sub
    Private Sub LookFor_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles LookFor.Enter
        LookFor.ForeColor = SystemColors.ControlText
        LookFor.Refresh()
    End Sub
    Private Sub LookFor_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles LookFor.Click, LookFor.Enter, LookFor.GotFocus
        LookFor.SelectAll()
        LookFor.Refresh()
    End Sub
    Private Sub FindNow_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FindNow.Click
        SearchForText()
    End Sub
#End Region
#Region "Search Code"
    Private Sub SearchForText()
        ' Search the listcontacts grid to see if the text occurs in any of the visible columns (code and name)
        ' Searching starts on the row that is currently selected (if it is found again, if there are multiple 
        ' occurences of the search string then searching continues from the last found position)
        If ListContacts1.grdContactList.Rows.Count > 0 Then
            Dim R As UltraWinGrid.UltraGridRow
            R = ListContacts1.grdContactList.ActiveRow
            ' Clears the old highlight so that only the row found by this search stays selected.
            If Not R Is Nothing Then R.Selected = False
            If FindNow.Text = "Find First" Or R Is Nothing Then R = ListContacts1.grdContactList.GetRow(UltraWinGrid.ChildRow.First)
            Dim i As Integer = 0
            Dim bFound As Boolean
            ' For Find Next the search begins on the row after the last match, so the same row is
            ' not found twice. With rows AB1, XY and ABC and the search 'ab': Find First stops on
            ' AB1, the next click skips XY and stops on ABC, and a third click has no row after
            ' ABC, so it shows 'No more occurrences' and resets the caption.
            If FindNow.Text <> "Find First" Then R = R.GetSibling(UltraWinGrid.SiblingRow.Next)
            Do While ((Not bFound) And (Not R Is Nothing))
                If MatchText(R) Then
                    bFound = True
                    ListContacts1.grdContactList.ActiveRow = R
                    ListContacts1.grdContactList.ActiveRow.Selected = True
                Else
                    ' there is a next sibling row, so move to it
                    If Not R Is Nothing Then
                        If Not R.HasNextSibling Then
                            R = Nothing
                        Else
                            R = R.GetSibling(UltraWinGrid.SiblingRow.Next)
                        End If
                    End If
                End If
            Loop
            ' if we searched the entire grid and the text wasn't found, let the user know.
            If Not bFound And FindNow.Text = "Find First" Then
                If LookFor.Text = "Type search items here." Then
                    MessageBox.Show("Please enter text to search for.", "Search Contacts", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    LookFor.Focus()
                    LookFor.SelectAll()
                Else
                    MessageBox.Show("The text '" & searchString & "' could not be found.", "Search Contacts", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            ElseIf Not bFound And Not (FindNow.Text = "Find First") Then
                If LookFor.Text = "Type search items here." Then
                    MessageBox.Show("Please enter text to search for.", "Search Contacts", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    LookFor.Focus()
                    LookFor.SelectAll()
                Else
                    MessageBox.Show("No more occurrences of '" & searchString & "' could be found.", "Search Contacts", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
                FindNow.Text = "Find First"
            Else
                FindNow.Text = "Find Next"
            End If
        Else
            MessageBox.Show("There are no contacts to search through.", "No Contacts", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
    End Sub
    ''' <summary>
    ''' Only band-0 columns keyed CODE or NAME, in any letter case, are tested; empty cells are
    ''' skipped and the loop stops at the first matching column. With no match the function returns
    ''' its default value, False.
    ''' </summary>
    Private Function MatchText(ByVal row As UltraWinGrid.UltraGridRow) As Boolean
        ' search the visible columns in the row for the text
        If row Is Nothing Then
            MatchText = False
            Exit Function
        End If
        Dim col As UltraWinGrid.UltraGridColumn
        Dim i As Integer
        Dim bFound As Boolean
        i = 0
        Do Until bFound Or i = ListContacts1.grdContactList.DisplayLayout.Bands(0).Columns.Count
            col = ListContacts1.grdContactList.DisplayLayout.Bands(0).Columns(i)
            If col.Key.ToUpper = "CODE" Or col.Key.ToUpper = "NAME" Then
                If Not row.Cells(col.Key).Value Is Nothing Then
                    If Match(CType(row.Cells(col.Key).Value, String)) Then
                        ' found the text so exit
                        bFound = True
                        MatchText = True
                    End If
                End If
            End If
            i = i + 1
        Loop
    End Function
    ''' <summary>
    ''' Both sides are uppercased so the test ignores case; InStr returns a 1-based position or 0,
    ''' so any value above 0 means the search string occurs in the cell. searchString must already
    ''' have been set by LookFor_TextChanged.
    ''' </summary>
    Private Function Match(ByVal cellValue As String) As Boolean
        ' check if the search string is in the text in the cell value
        cellValue = cellValue.ToUpper
        Dim searchStringUpper As String = searchString.ToUpper
        If InStr(cellValue, searchStringUpper) > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

#End Region
End Class
