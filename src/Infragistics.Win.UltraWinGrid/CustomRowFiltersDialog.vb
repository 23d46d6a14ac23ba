#Region "FilterConditionRow"

Friend Class FilterConditionRow

	'Intialize both compOperator and compOperand member variables to null
	'This fixes an issue where the default operand value is being wrongly set to DbNull 
	'even when no condition has been selected for the column.
	Private compOperator As Object = Nothing
	Private compOperand As Object = Nothing

	Friend Sub New()
		MyBase.New()
	End Sub

	Public Property [Operator]() As Object
		Get
			' An unset operator reads as DBNull rather than Nothing.
			If Nothing Is compOperator Then
				Return System.DBNull.Value
			End If
			Return Me.compOperator
		End Get

		Set(ByVal Value As Object)
			Me.compOperator = Value
			If Not (Nothing Is Me.compOperator) AndAlso Not TypeOf compOperator Is FilterComparisionOperator Then
				Try
					' A value that is not already the enum is parsed from its text; if the
					' parse fails, the value is kept as given. A numeric text such as "3"
					' parses even if no member has that value.
					Me.compOperator = CType(System.Enum.Parse(GetType(FilterComparisionOperator), Me.compOperator.ToString()), FilterComparisionOperator)
				Catch
				End Try
			End If
		End Set
	End Property

	Public Property Operand() As Object
		Get
			If Nothing Is compOperand Then
				Return System.DBNull.Value
			End If
			Return Me.compOperand
		End Get
		Set(ByVal Value As Object)
			Me.compOperand = Value
		End Set
	End Property
End Class

#End Region ' FilterConditionRow Class

#Region "EmptyStringClass"

Friend Class EmptyStringClass
	' just used in the client customization utility;
	' can't check maskInput for what its set to since
	' ( for example ) edit1.MaskInput = "    " and 
	' edit1.MaskInput = "" are the same. This class is 
	' used to differentiate those cases
	Friend Sub New()
		MyBase.New()
	End Sub

	Public Overrides Function ToString() As String
		Return CustomRowFiltersDialog.EMPTY_STRING
	End Function 'ToString

End Class 'EmptyStringClass

#End Region ' EmptyStringClass

#Region "BlanksClass"

''' <summary>
''' This is shown only through ToString, and an instance can be told apart from a real string
''' value by its type.
''' </summary>
Friend Class BlanksClass
	Friend Sub New()
		MyBase.New()
	End Sub

	Public Overrides Function ToString() As String
		Return CustomRowFiltersDialog.BLANKS_STRING
	End Function 'ToString

End Class 'BlanksClass

#End Region ' BlanksClass

#Region "DBNullClass"

Friend Class DBNullClass
	Friend Sub New()
		MyBase.New()
	End Sub

	Public Overrides Function ToString() As String
		Return CustomRowFiltersDialog.DBNULL_STRING
	End Function 'ToString

End Class 'DBNullClass

#End Region ' DBNullClass
