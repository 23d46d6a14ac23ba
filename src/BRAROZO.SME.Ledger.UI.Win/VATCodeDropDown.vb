' Wraps a VAT-code drop-down that lists codes loaded with the stored connection string, showing
' only code, description and rate. The constructor stores the connection string before
' ConfigureVATCodeDropDown uses it to populate and bind the list. Selecting a row stores the
' matching cVATCode in SetVATCode and raises a selection event on a Shared events object, so
' listeners hear selections from every instance. SetDisplayMember can switch the shown column, but
' opening, closing or leaving the drop-down puts the display back to the code.
Imports BRAROZO.SME.Codes
Imports Infragistics.Win.UltraWinGrid
Imports BRAROZO.SME.Financials.Win.Events
Imports System.ComponentModel 

Partial Public Class VATCodeDropDown

    ' Implement the events collection class
    Public Shared WithEvents m_Events As New BRAROZO.SME.Financials.Win.Events.Events

    ''' <summary>
    ''' ConfigureVATCodeDropDown compares upper-cased column keys against these and then looks
    ''' columns up by them, so the bound list must expose columns with these keys.
    ''' </summary>
    Public Const KEY_VAT_CODE As String = "CODE"
    Public Const KEY_VAT_DESC As String = "DESCRIPTION"
    Public Const KEY_VAT_RATE As String = "RATE"

    Public Sub New(ByVal sConnectString As String)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' The connection string must be stored before the next two lines, which both read it
        ' through ConnectionString.
        m_sConnectionString = sConnectString
        m_VATCode = New cVATCode(ConnectionString)
        ConfigureVATCodeDropDown()

    End Sub

    ' vat code currently selected on the drop down
    Private m_VATCode As cVATCode
    ''' <summary>
    ''' Holds a cVATCode built from the connection string until a row is selected, then the list
    ''' item for that row.
    ''' </summary>
    Public Property SetVATCode() As cVATCode
        Get
            Return m_VATCode
        End Get
        Set(ByVal Value As cVATCode)
            m_VATCode = Value
        End Set
    End Property

    ' the connection string for the underlying transaction object
    Private m_sConnectionString As String

    Public Property ConnectionString() As String
        Get
            Return m_sConnectionString
        End Get
        Set(ByVal Value As String)
            m_sConnectionString = Value
        End Set
    End Property

    ' Configure thje vat code drop down to display the correct columns.

    Public Sub ConfigureVATCodeDropDown()
        ' populate the list in the drop down
        Dim VATCodeList As New cVatCodeList
        Dim iColIndex As Integer
        Dim iColCount As Integer

        ' Each call reloads the list and rebinds it, replacing the previous data source; value and
        ' display both start as the code column.
        VATCodeList.Populate(False, ConnectionString)
        ultraDropVAT.DataSource = VATCodeList
        ultraDropVAT.ValueMember = KEY_VAT_CODE
        ultraDropVAT.DisplayMember = KEY_VAT_CODE

        ' just display the code and description in the drop down
        With ultraDropVAT.DisplayLayout.Bands(0)
            Dim sColKey As String
            iColCount = .Columns.Count

            For iColIndex = 0 To iColCount - 1
                sColKey = UCase(.Columns(iColIndex).Key)
                ' Only the three key columns stay visible, and they are then placed code,
                ' description, rate from left to right.
                If sColKey = KEY_VAT_CODE OrElse sColKey = KEY_VAT_DESC OrElse sColKey = KEY_VAT_RATE Then
                    .Columns(iColIndex).Hidden = False
                Else
                    .Columns(iColIndex).Hidden = True
                End If
            Next iColIndex
            .Columns(KEY_VAT_CODE).Header.VisiblePosition = 0
            .Columns(KEY_VAT_DESC).Header.VisiblePosition = 1
            .Columns(KEY_VAT_RATE).Header.VisiblePosition = 2
        End With

        'Set the Style of the Column so it can be edited
        ultraDropVAT.DisplayLayout.Bands(0).Columns(KEY_VAT_CODE).Style = ColumnStyle.DropDownValidate

    End Sub

   
    Private Sub UltraDropDown1_InitializeLayout(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles ultraDropVAT.InitializeLayout
        ' In Infragistics a DropDownWidth of -1 sizes the drop-down to fit its columns rather than
        ' to a fixed width.
        ultraDropVAT.DropDownWidth = -1
    End Sub

    Private Sub UltraDropDown1_RowSelected(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.RowSelectedEventArgs) Handles ultraDropVAT.RowSelected
        ' When the event carries no row, nothing changes and no event fires. ListIndex is the
        ' row's position in the bound cVatCodeList, so this cast relies on the data source still
        ' being the list set by ConfigureVATCodeDropDown.
        If Not (e.Row Is Nothing) Then
            SetVATCode = CType(CType(ultraDropVAT.DataSource, cVatCodeList)(e.Row.ListIndex), cVATCode)
            m_Events.FireVATCodeSelectedEvent()
        End If
    End Sub

    Private Sub ultraDropVAT_AfterCloseUp(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.DropDownEventArgs) Handles ultraDropVAT.AfterCloseUp
        ultraDropVAT.DisplayMember = KEY_VAT_CODE
    End Sub
    'Change the Display Member each time it is clicked so they visible on the drop down
    Private Sub ultraDropVAT_BeforeDropDown(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ultraDropVAT.BeforeDropDown
        ' Columns are fitted to the rows currently visible just before the list opens, and the
        ' display is reset to the code column.
        ultraDropVAT.DisplayLayout.Grid.DisplayLayout.Bands(0).Columns(KEY_VAT_CODE).PerformAutoResize(Infragistics.Win.UltraWinGrid.PerformAutoSizeType.VisibleRows)
        ultraDropVAT.DisplayLayout.Grid.DisplayLayout.Bands(0).Columns(KEY_VAT_DESC).PerformAutoResize(Infragistics.Win.UltraWinGrid.PerformAutoSizeType.VisibleRows)
        ultraDropVAT.DisplayLayout.Grid.DisplayLayout.Bands(0).Columns(KEY_VAT_RATE).PerformAutoResize(Infragistics.Win.UltraWinGrid.PerformAutoSizeType.VisibleRows)
        ultraDropVAT.DisplayMember = KEY_VAT_CODE
    End Sub

    ''' <summary>
    ''' Like AfterCloseUp, this undoes any column chosen through SetDisplayMember once focus leaves.
    ''' </summary>
    Private Sub ultraDropVAT_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ultraDropVAT.Leave
        ultraDropVAT.DisplayMember = KEY_VAT_CODE
    End Sub

    'sorts the columns so can search quickly for the data

    Public Sub SetDisplayMember(ByVal columnKey As String)

        ' Shows the chosen column and marks it sorted ascending while clearing the other two
        ' indicators, so only one column carries a sort indicator at a time; a key other than the
        ' three constants leaves everything unchanged.
        Select Case columnKey
            Case KEY_VAT_CODE
                ultraDropVAT.DisplayMember = KEY_VAT_CODE
                ultraDropVAT.DisplayLayout.Bands(0).Columns(KEY_VAT_CODE).SortIndicator = SortIndicator.Ascending
                ultraDropVAT.DisplayLayout.Bands(0).Columns(KEY_VAT_DESC).SortIndicator = SortIndicator.None
                ultraDropVAT.DisplayLayout.Bands(0).Columns(KEY_VAT_RATE).SortIndicator = SortIndicator.None

            Case KEY_VAT_DESC
                ultraDropVAT.DisplayMember = KEY_VAT_DESC
                ultraDropVAT.DisplayLayout.Bands(0).Columns(KEY_VAT_DESC).SortIndicator = SortIndicator.Ascending
                ultraDropVAT.DisplayLayout.Bands(0).Columns(KEY_VAT_CODE).SortIndicator = SortIndicator.None
                ultraDropVAT.DisplayLayout.Bands(0).Columns(KEY_VAT_RATE).SortIndicator = SortIndicator.None

            Case KEY_VAT_RATE
                ultraDropVAT.DisplayMember = KEY_VAT_RATE
                ultraDropVAT.DisplayLayout.Bands(0).Columns(KEY_VAT_RATE).SortIndicator = SortIndicator.Ascending
                ultraDropVAT.DisplayLayout.Bands(0).Columns(KEY_VAT_DESC).SortIndicator = SortIndicator.None
                ultraDropVAT.DisplayLayout.Bands(0).Columns(KEY_VAT_CODE).SortIndicator = SortIndicator.None
        End Select
    End Sub

End Class
