' Contract to compute a row's group-by value and test whether a group holds a row.
#Region "Imports Statements"

#End Region '"Imports Statements"

Public Interface IGroupByEvaluator

	Function GetGroupByValue(ByVal groupByRow As UltraGridGroupByRow, ByVal row As UltraGridRow) As Object
	Function DoesGroupContainRow(ByVal groupByRow As UltraGridGroupByRow, ByVal row As UltraGridRow) As Boolean
End Interface
