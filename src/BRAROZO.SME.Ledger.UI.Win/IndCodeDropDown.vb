''' <summary>
''' Wraps an Infragistics drop-down grid that offers the indicator codes Goods, Tri. Goods and
''' Service from an in-memory table. The constructor stores the connection string, defaults the
''' selected code to Goods and builds the table through ConfigureIndCodeDropDown, which binds the
''' grid with CODE as value and DESCRIPTION as display text. Selecting a row writes that row's index
''' into SetIndCode. SetDisplayMember can switch the shown column to CODE, but opening, closing or
''' leaving the drop-down always switches it back to DESCRIPTION.
''' </summary>
Public Class IndCodeDropDown
    ''' <summary>
    ''' Shared, so every instance of this control works with the same Events object.
    ''' </summary>
    Public Shared WithEvents m_Events As New Financials.Win.Events.Events

    Public Sub New(ByVal sConnectString As String)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        Me.m_sConnectionString = sConnectString

        Me.m_IndicatorCode = Codes.IndicatorCodeEnum.Goods
        ' Must run after InitializeComponent, because it configures ultraDropInd, which that call
        ' creates.
        ConfigureIndCodeDropDown()

    End Sub

#Region "Fields"
    Private m_sConnectionString As String
    Private m_IndicatorCode As Codes.IndicatorCodeEnum
    ''' <summary>
    ''' Rebuilt from scratch on each ConfigureIndCodeDropDown call, so calling it again rebinds the
    ''' grid to a fresh table rather than adding duplicate rows.
    ''' </summary>
    Private m_IndicatorCodesTable As DataTable
    Public Const KEY_IND_CODE As String = "CODE"
    Public Const KEY_IND_DESC As String = "DESCRIPTION"
#End Region

#Region "Public Properties"

    Public Property SetIndCode() As Codes.IndicatorCodeEnum
        Get
            Return m_IndicatorCode
        End Get
        Set(ByVal Value As Codes.IndicatorCodeEnum)
            m_IndicatorCode = Value
        End Set

    End Property
    Public Property ConnectionString() As String
        Get
            Return m_sConnectionString
        End Get
        Set(ByVal Value As String)
            m_sConnectionString = Value
        End Set
    End Property

#End Region

#Region "Public Methods"

    Public Sub ConfigureIndCodeDropDown()
        Dim ColCount As Integer
        Dim ColNum As Integer
        Dim ColName As String

        ' Create a new datatable.
        m_IndicatorCodesTable = New DataTable()

        ' Create two columns, code and description.
        Dim column As DataColumn = _
            New DataColumn(KEY_IND_CODE)
        Dim column2 As DataColumn = _
            New DataColumn(KEY_IND_DESC)

        ' Add the columns to the table.
        m_IndicatorCodesTable.Columns.Add(column)
        m_IndicatorCodesTable.Columns.Add(column2)

        ' Add three rows.
        Dim row As DataRow
        Dim row2 As DataRow
        Dim row3 As DataRow

        row = m_IndicatorCodesTable.NewRow()
        row(KEY_IND_CODE) = 1
        row(KEY_IND_DESC) = "Goods"
        row2 = m_IndicatorCodesTable.NewRow()
        row2(KEY_IND_CODE) = 2
        row2(KEY_IND_DESC) = "Tri. Goods"
        row3 = m_IndicatorCodesTable.NewRow()
        row3(KEY_IND_CODE) = 3
        row3(KEY_IND_DESC) = "Service"

        m_IndicatorCodesTable.Rows.Add(row)
        m_IndicatorCodesTable.Rows.Add(row2)
        m_IndicatorCodesTable.Rows.Add(row3)

        ultraDropInd.DataSource = m_IndicatorCodesTable
        ultraDropInd.ValueMember = KEY_IND_CODE
        ultraDropInd.DisplayMember = KEY_IND_DESC

        With ultraDropInd.DisplayLayout.Bands(0)
            ColCount = .Columns.Count
            For ColNum = 0 To ColCount - 1
                ' Keys are upper-cased before matching, so a column keyed "code" still matches
                ' KEY_IND_CODE.
                ColName = UCase(.Columns(ColNum).Key)
                ' Only the description column stays visible; the code column and any other column
                ' the band exposes are hidden.
                Select Case ColName
                    Case KEY_IND_DESC
                        .Columns(ColNum).Hidden = False
                    Case KEY_IND_CODE
                        .Columns(ColNum).Hidden = True
                    Case Else
                        .Columns(ColNum).Hidden = True
                End Select
            Next

            ' Fixes the column order to code first, then description, whichever order the band
            ' reports them in.
            .Columns(KEY_IND_CODE).Header.VisiblePosition = 0
            .Columns(KEY_IND_DESC).Header.VisiblePosition = 1

            .Columns(KEY_IND_CODE).Header.Caption = "Code"
            .Columns(KEY_IND_DESC).Header.Caption = "Description"

        End With

    End Sub

#End Region

#Region "Private Methods"

    Private Sub UltraDropDown1_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles ultraDropInd.InitializeLayout
        ultraDropInd.DropDownWidth = -1

    End Sub

    Private Sub UltraDropDown1_RowSelected(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.RowSelectedEventArgs) Handles ultraDropInd.RowSelected
        If Not (e.Row Is Nothing) Then
            ' Only runs when a row is actually selected, and stores that row's position in the
            ' list rather than the text in its CODE cell.
            SetIndCode = e.Row.Index
        End If
    End Sub

    Private Sub ultraDropInd_AfterCloseUp(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.DropDownEventArgs) Handles ultraDropInd.AfterCloseUp
        ultraDropInd.DisplayMember = KEY_IND_DESC
    End Sub

    Private Sub ultraDropInd_BeforeDropDown(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ultraDropInd.BeforeDropDown
        ' Sizes both columns to the rows currently visible before the list opens, so the widths
        ' follow the content shown.
        ultraDropInd.DisplayLayout.Grid.DisplayLayout.Bands(0).Columns(KEY_IND_CODE).PerformAutoResize(Infragistics.Win.UltraWinGrid.PerformAutoSizeType.VisibleRows)
        ultraDropInd.DisplayLayout.Grid.DisplayLayout.Bands(0).Columns(KEY_IND_DESC).PerformAutoResize(Infragistics.Win.UltraWinGrid.PerformAutoSizeType.VisibleRows)
        ultraDropInd.DisplayMember = KEY_IND_DESC
    End Sub
    Private Sub ultraDropInd_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ultraDropInd.Leave
        ultraDropInd.DisplayMember = KEY_IND_DESC
    End Sub

    ''' <summary>
    ''' Matches the key exactly and case-sensitively, and does nothing for any other key. The chosen
    ''' column shows an ascending sort arrow and the other shows none. Because BeforeDropDown,
    ''' AfterCloseUp and Leave reset the display to DESCRIPTION, a switch to CODE lasts only until
    ''' the next of those events.
    ''' </summary>
    Public Sub SetDisplayMember(ByVal columnKey As String)
        Select Case columnKey
            Case KEY_IND_CODE
                ultraDropInd.DisplayMember = KEY_IND_CODE
                ultraDropInd.DisplayLayout.Bands(0).Columns(KEY_IND_CODE).SortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.Ascending
                ultraDropInd.DisplayLayout.Bands(0).Columns(KEY_IND_DESC).SortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.None
            Case KEY_IND_DESC
                ultraDropInd.DisplayMember = KEY_IND_DESC
                ultraDropInd.DisplayLayout.Bands(0).Columns(KEY_IND_DESC).SortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.Ascending
                ultraDropInd.DisplayLayout.Bands(0).Columns(KEY_IND_CODE).SortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.None
        End Select
    End Sub

#End Region

End Class
