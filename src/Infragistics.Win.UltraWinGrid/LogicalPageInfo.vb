' Pairs the first row of a logical page with the result of Copy on the given layout info; both are
' set once in the constructor and exposed read-only.
#Region " Class LogicalPageInfo "

Friend Class LogicalPageInfo
    Private _firstRow As UltraGridRow = Nothing
    Private _logicalPageLayoutInfo As LogicalPageLayoutInfo = Nothing

#Region "Constructors"

    Friend Sub New(ByVal firstRow As UltraGridRow, ByVal logicalPageLayoutInfo As LogicalPageLayoutInfo)
        Me._firstRow = firstRow
        ' A null logicalPageLayoutInfo throws here when Copy is called, while firstRow may be
        ' null.
        Me._logicalPageLayoutInfo = logicalPageLayoutInfo.Copy()
    End Sub

#End Region ' Constructors

#Region "Properties"

    Friend ReadOnly Property FirstRow() As UltraGridRow
        Get
            Return Me._firstRow
        End Get
    End Property

    Friend ReadOnly Property LogicalPageLayoutInfo() As LogicalPageLayoutInfo
        Get
            Return Me._logicalPageLayoutInfo
        End Get
    End Property

#End Region ' Properties

End Class 'LogicalPageInfo
#End Region ' Class LogicalPageInfo
