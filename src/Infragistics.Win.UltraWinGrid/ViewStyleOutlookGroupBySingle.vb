Option Strict On

''' <summary>
''' This class is for the hierarchical outlook view style
''' </summary>
Friend Class ViewStyleOutlookGroupBySingle
    Inherits ViewStyleSingle


#Region "Constructor"

    Friend Sub New(ByVal layout As UltraGridLayout)
        MyBase.New(layout)
    End Sub

#End Region ' Constructor

#Region "Methods overridden by ViewStyleOutlookGroupBySingle but not others"

Friend Overrides ReadOnly Property IsOutlookGroupBy() As Boolean
Get
' This flag is set by the OutlookGroupBy view style classes
'
Return True
End Get
End Property ' IsOutlookGroupBy

''' <summary>
''' A row is last only if neither it nor any of its ancestors has a next sibling. Filtered
''' rows are counted and the template add row is left out.
''' </summary>
Friend Overrides Function IsLastRow(ByVal row As UltraGridRow) As Boolean

' Inquire if the row does *not* have a next sibling (in the unfiltered list)
'
If row.HasNextSibling(False, True, IncludeRowTypes.TemplateAddRow) Then
Return False
End If

' If the row is expanded and has unfiltered children, something is wrong
'
If row.Expanded AndAlso row.HasChild(True, IncludeRowTypes.TemplateAddRow) Then
Debug.Assert(False, "We have expanded child rows - strange on non grouped grid!")
Return False
End If

' Walks up to the root. A row with no parent row ends the loop after one pass.
Do
If Not row.ParentRow Is Nothing Then
	If row.ParentRow.HasNextSibling(False, True, IncludeRowTypes.TemplateAddRow) Then
		Return False
	End If
	row = row.ParentRow
End If
Loop While (Not row.ParentRow Is Nothing)

Debug.Assert(row.ParentRow Is Nothing)

' If we made it this far, this row is the last row
'
Return True
End Function

Friend Overrides Sub AdjustExclusiveMetrics( _
ByVal csr As ColScrollRegion, _
ByVal header As HeaderBase, _
ByVal priorHeader As HeaderBase)

' This will effectively adjust the origins by the group by indent or the extent of
' the prior header
Dim origin As Integer = 0
If priorHeader IsNot Nothing Then
origin += priorHeader.Extent + priorHeader.Origin
Else
origin = CalculateGroupByIndent(header.Band)
End If

SetExclusiveMetrics(header, origin)
End Sub ' AdjustExclusiveMetrics

Friend Overrides Sub AdjustBandOrigin(ByVal band As UltraGridBand, ByVal priorBand As UltraGridBand, ByRef origin As Integer)
' With a single band there is no parent offset, so the origin always restarts at 0
' before the group-by indent is added.
origin = 0
Dim groupByIndent As Integer = 0
If band.HasGroupBySortColumns Then
groupByIndent = CalculateGroupByIndent(band)
End If
origin += groupByIndent
End Sub 'AdjustBandOrigin

Friend Overrides ReadOnly Property SupportsGroupByRows() As Boolean
Get
Return True
End Get
End Property

#End Region ' Methods Overridden by ViewStyleOutlookGroupBySingle but not other

End Class 'ViewStyleOutlookGroupBySingle
