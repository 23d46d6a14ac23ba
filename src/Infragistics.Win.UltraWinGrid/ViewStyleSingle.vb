Option Strict On

''' <summary>
''' This class is used to create a single band view.
''' </summary>
Friend Class ViewStyleSingle
    Inherits ViewStyleBase

    Friend Sub New(ByVal layout As UltraGridLayout)
        MyBase.New(layout)
    End Sub

    ''' <summary>
    ''' In the single band view only group-by rows expand, and they recurse into all child
    ''' bands. A regular row never adds child rows here.
    ''' </summary>
    Protected Overrides Function AddChildRows(ByRef context As VisibleRowFetchRowContext, ByVal parentVisibleRow As VisibleRow, ByVal childBand As UltraGridBand) As Boolean
        ' Pass in Nothing for childBand because we don't want to check the band, we want to
        ' recurse into all the child bands.
        '
        If TypeOf parentVisibleRow.Row Is UltraGridGroupByRow AndAlso _
            MyBase.AddChildRows(context, parentVisibleRow, Nothing) Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' The list is cleared first so the existing headers go back to the cache. Only the first
    ''' band that is not hidden gets headers. False means no band qualified.
    ''' </summary>
    Friend Overrides Function RecreateHeaderList(ByVal csr As ColScrollRegion) As Boolean
        csr.VisibleHeaders.InternalClear()

        If csr.Layout.Bands.Count < 1 Then
            Return False
        End If

        Dim index As Integer
        For index = 0 To csr.Layout.Bands.Count - 1
            If Not csr.Layout.Bands(index).HiddenResolved Then
                Me.AddBandHeaders(csr, csr.Layout.Bands(index))
                Return True
            End If
        Next index

        Return False
    End Function 'RecreateHeaderList

End Class 'ViewStyleSingle
