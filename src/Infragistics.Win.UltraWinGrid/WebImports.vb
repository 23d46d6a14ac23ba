#Region "Imports Statements"

#End Region '"Imports Statements"
