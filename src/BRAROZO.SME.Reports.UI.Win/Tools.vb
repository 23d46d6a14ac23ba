' Exports the first band of an Infragistics grid to a DataSet, and from there to XML as a string
' or a file. GetDataSet does the work: it collects the visible columns in screen order and copies
' each unfiltered row's cell values into a DataTable. It also adds a row carrying the group
' description for each grouping level. GetXml and WriteXml serialise whatever GetDataSet returns.
Imports Inf = Infragistics.Win.UltraWinGrid

Public NotInheritable Class Tools

    #Region " Datasets "

    ''' <summary>
    ''' Orders grid columns by Header.VisiblePosition ascending, so columns at positions 2, 0, 1
    ''' sort as 0, 1, 2 and the table follows the on-screen layout.
    ''' </summary>
    Private Class ColumnComparer
        Implements IComparer

        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
            Dim column1 As Inf.UltraGridColumn = CType(x, Inf.UltraGridColumn)
            Dim column2 As Inf.UltraGridColumn = CType(y, Inf.UltraGridColumn)

            If column1.Header.VisiblePosition < column2.Header.VisiblePosition Then
                Compare = -1
            ElseIf column1.Header.VisiblePosition = column2.Header.VisiblePosition Then
                Compare = 0
            ElseIf column1.Header.VisiblePosition > column2.Header.VisiblePosition Then
                Compare = 1
            End If
        End Function

    End Class

    Public Shared Function GetDataSet(ByVal grid As Inf.UltraGrid) As DataSet
        Dim dataSet As New DataSet

        Dim dataTable As New DataTable

        Dim column As Inf.UltraGridColumn
        Dim nNumColumns As Integer = 0
        Dim i As Integer
        ' Grouped columns are shown for now so they count as visible and get a table column; the
        ' loop at the end sets HiddenWhenGroupBy back to True.
        For i = 0 To grid.DisplayLayout.Bands(0).Columns.Count - 1
            grid.DisplayLayout.Bands(0).Columns(i).HiddenWhenGroupBy = Infragistics.Win.DefaultableBoolean.False
        Next
        For Each column In grid.DisplayLayout.Bands(0).Columns
            If Not column.Hidden Then nNumColumns += 1
        Next
        ' With no visible columns there is nothing to export, and Nothing is returned instead of a
        ' DataSet.
        If nNumColumns = 0 Then Return Nothing

        Dim columns(nNumColumns - 1) As Inf.UltraGridColumn
        nNumColumns = 0
        For Each column In grid.DisplayLayout.Bands(0).Columns
            If Not column.Hidden Then
                columns(nNumColumns) = column
                nNumColumns += 1
            End If
        Next
        Array.Sort(columns, New ColumnComparer)

        For Each column In columns
            ' Captions become column names with spaces removed, so a header "Unit Price" becomes
            ' the column UnitPrice.
            dataTable.Columns.Add(column.Header.Caption.Replace(" ", ""), column.DataType)
        Next
        ' This extra last column holds group descriptions, and data rows leave it blank.
        dataTable.Columns.Add("GroupByRow", GetType(String))


        Dim row As Inf.UltraGridRow
        ' Sized nNumColumns + 1: indexes 0 to nNumColumns - 1 hold cell values in sorted column
        ' order, and the last index holds the GroupByRow text.
        Dim rowDataValues(nNumColumns) As Object
        Dim m As Integer
        Dim nGroupByColumns As Integer

        For i = 0 To grid.DisplayLayout.Bands(0).Columns.Count - 1
            If grid.DisplayLayout.Bands(0).Columns(i).IsGroupByColumn Then nGroupByColumns += 1
        Next

        For Each row In grid.Rows
            i = 0
            ' When the grid is grouped, each top-level row is a group-by row, and the loop adds
            ' one description row per grouping level, going down through the first child each
            ' time. With two group-by columns, the top row and its first child group each add a
            ' description row, and the data rows of that child group follow.
            If nGroupByColumns > 0 Then
                Dim groupByRows As Inf.UltraGridGroupByRow = row
                While True
                    i += 1
                    ' Clearing leaves the data columns empty in description rows, and the last
                    ' slot is then overwritten with the description.
                    Array.Clear(rowDataValues, 0, rowDataValues.Length - 1)
                    rowDataValues(nNumColumns) = groupByRows.Description
                    dataTable.Rows.Add(rowDataValues)

                    If i = nGroupByColumns Then
                        Exit While
                    Else
                        groupByRows = groupByRows.GetChild(0)
                    End If
                End While

                For Each groupRow As Inf.UltraGridRow In groupByRows.Rows
                    rowDataValues = New Object(nNumColumns) {}
                    ' Rows hidden by the grid's filter are left out, both here and in the
                    ' ungrouped branch.
                    If Not groupRow.IsFilteredOut Then
                        For m = 0 To nNumColumns - 1
                            rowDataValues(m) = groupRow.Cells(columns(m)).Value
                        Next
                        rowDataValues(nNumColumns) = ""
                        dataTable.Rows.Add(rowDataValues)
                    End If
                Next
            Else
                rowDataValues = New Object(nNumColumns) {}
                If Not row.IsFilteredOut Then
                    For m = 0 To nNumColumns - 1
                        rowDataValues(m) = row.Cells(columns(m)).Value
                    Next
                    rowDataValues(nNumColumns) = ""
                    dataTable.Rows.Add(rowDataValues)
                End If
            End If
        Next
        For i = 0 To grid.DisplayLayout.Bands(0).Columns.Count - 1
            grid.DisplayLayout.Bands(0).Columns(i).HiddenWhenGroupBy = Infragistics.Win.DefaultableBoolean.True
        Next
        dataSet.Tables.Add(dataTable)
        GetDataSet = dataSet
    End Function

    ''' <summary>
    ''' The DataSet's XML is written to memory, and the bytes are decoded as UTF-8 into a string.
    ''' </summary>
    Public Shared Function GetXml(ByVal grid As Inf.UltraGrid) As String
        Dim stream As New IO.MemoryStream
        GetDataSet(grid).WriteXml(stream)
        GetXml = System.Text.Encoding.UTF8.GetString(stream.ToArray)
    End Function

    ''' <summary>
    ''' The file at path is created, or overwritten if it exists, and is closed once the XML has
    ''' been written.
    ''' </summary>
    Public Shared Sub WriteXml(ByVal grid As Inf.UltraGrid, ByVal path As String)
        Dim stream As IO.TextWriter = IO.File.CreateText(path)
        GetDataSet(grid).WriteXml(stream)
        stream.Close()
    End Sub

    #End Region

End Class
