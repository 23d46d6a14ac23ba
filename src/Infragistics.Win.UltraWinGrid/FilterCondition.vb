Option Compare Text

Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Runtime.Serialization
Imports System.ComponentModel

Imports Infragistics.Shared

''' <summary>
''' Represents a filter condition. Filter Conditions are used by <see cref="ColumnFilter"/> and are applied to a single column and represent a comparision of the form <i>attributeName operator number</i> or (<i>attributeName operator number and attributeName operator number)</i>.<br/>
''' Example: Qty lt 1000 and Qty gt 10
''' </summary>
<Serializable()>
Public Class FilterCondition
    Inherits SubObjectBase
    Implements ISerializable, ICloneable

    ''' <summary>
    ''' Operator is checked against the enum in both constructors and the setter, so an
    ''' undefined value never gets stored through them.
    ''' </summary>
    Private _comparisionOperator As FilterComparisionOperator
    Private _parentCollection As FilterConditionsCollection = Nothing
    Private _compareValue As Object = Nothing
    Private cachedRegex As System.Text.RegularExpressions.Regex = Nothing
    Private cachedRegexPattern As String = Nothing
    ''' <summary>
    ''' Cache for the last conversion of the compare value, keyed by the value's reference and
    ''' the column data type, so a row loop does not convert the same compare value once per
    ''' row.
    ''' </summary>
    Private lastConversionSuccessfull As Boolean = False
    Private lastAttemptedValueForConversion As Object = Nothing
    Private lastConvertedValue As Object = Nothing
    Private lastConversionDataType As Type = Nothing
    Private _column As UltraGridColumn = Nothing

    ''' <summary>
    ''' Used by the collection's Add overload. No column is stored, so Column resolves through
    ''' the parent collection. A null parent or an undefined operator throws before any field is
    ''' set.
    ''' </summary>
    Friend Sub New(ByVal parentCollection As FilterConditionsCollection, ByVal comparisionOperator As FilterComparisionOperator, ByVal compareValue As Object)
        If parentCollection Is Nothing Then
            Throw New ArgumentNullException(Infragistics.Shared.SR.GetString("LE_ArgumentNullException_43"), Infragistics.Shared.SR.GetString("LE_ArgumentNullException_328"))
        End If

        If Not [Enum].IsDefined(GetType(FilterComparisionOperator), comparisionOperator) Then
            Throw New InvalidEnumArgumentException(Infragistics.Shared.SR.GetString("LE_ArgumentException_129"), CInt(comparisionOperator), GetType(FilterComparisionOperator))
        End If

        Me._comparisionOperator = comparisionOperator
        Me._compareValue = compareValue
        Me._parentCollection = parentCollection
    End Sub

    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <param name="column">The <see cref="UltraGridColumn"/> that this filter will be applied to.</param>
    ''' <param name="comparisionOperator">The comparision operator used to evaluate whether a row will be included or excluded by the filter</param>
    ''' <param name="compareValue">The valued to be compared to.</param>
    Public Sub New(ByVal column As UltraGridColumn, ByVal comparisionOperator As FilterComparisionOperator, ByVal compareValue As Object)
        ' Standalone condition: the column is kept directly. Passing this object to the
        ' collection's Add(FilterCondition) later resets it to Nothing, and the collection's
        ' column is used from then on.
        If Not [Enum].IsDefined(GetType(FilterComparisionOperator), comparisionOperator) Then
            Throw New InvalidEnumArgumentException(Infragistics.Shared.SR.GetString("LE_ArgumentException_129"), CInt(comparisionOperator), GetType(FilterComparisionOperator))
        End If

        If column Is Nothing Then
            Throw New ArgumentNullException("column") ' SSP 7/17/02 UWG1305
        End If

        Me._comparisionOperator = comparisionOperator
        Me._compareValue = compareValue
        Me._column = column
    End Sub

    ' SSP 9/10/03 Optimizations - UWG2531
    '
    ''' <summary>
    ''' Deserialization ctor.
    ''' </summary>
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        ' Entries are matched by name, and unknown names are skipped. The parent collection
        ' and column are not restored, so Column stays Nothing until Initialize is called.
        ' Until then MeetsCriteria returns True for every row.
        For Each entry As SerializationEntry In info
            Select Case entry.Name
                Case "CompareValue"
                    Me._compareValue = Infragistics.Shared.Serialization.Utils.DeserializeObjectProperty(entry)
                Case "ComparisionOperator"
                    Me._comparisionOperator = CType(Infragistics.Shared.Serialization.Utils.DeserializeProperty(entry, GetType(FilterComparisionOperator), Me._comparisionOperator), FilterComparisionOperator)
                Case "Tag"
                    Me.DeserializeTag(entry)
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Returns a boolean indicating if the specified UltraGridRow meets the filter condition.
    ''' </summary>
    ''' <param name="row">the <see cref="UltraGridRow"/> to test.</param>
    ''' <returns></returns>
    Public Overridable Function MeetsCriteria(ByVal row As UltraGridRow) As Boolean
        ' Custom conditions pass every row here. A derived class can override this method to
        ' apply its own test.
        If FilterComparisionOperator.Custom = Me.ComparisionOperator Then
            Return True
        End If

        Dim filterColumn As UltraGridColumn = Me.Column

        ' Without a column the condition cannot reject anything.
        If filterColumn Is Nothing Then
            Return True
        End If

        ' Rows of another band always pass, so a condition never hides rows of a band it was
        ' not defined for.
        If filterColumn.Band IsNot row.Band Then
            Return True
        End If

        Dim val1 As Object = UltraGridBand.GetValueForFilterComparision(row, filterColumn)
        Dim val2 As Object = Me.CompareValue

        ' A column as compare value means a per-row comparison against that row's value in the
        ' other column, e.g. Qty gt [MinQty].
        If val2 IsNot Nothing AndAlso TypeOf val2 Is UltraGridColumn Then
            val2 = UltraGridBand.GetValueForFilterComparision(row, DirectCast(val2, UltraGridColumn))
        End If

        ' SSP 6/13/02
        ' Doing the conversion for the compare value using the convert values to
        ' data type is too restrictive. To be able to compare something like
        ' strings with numbers for a numeric column, we should be more flexible
        ' here.
        '
        If FilterComparisionOperator.Match <> Me.ComparisionOperator AndAlso
           FilterComparisionOperator.Like <> Me.ComparisionOperator Then

            ' Like and Match work on strings and skip every conversion below.
            Dim doConvert As Boolean = True
            Dim editor As EmbeddableEditorBase = Me.Column.GetEditor(row)
            If editor IsNot Nothing Then
                ' An editor that does not compare by value gets both sides as strings. DBNull
                ' and Nothing are left as they are so the null checks further down still see
                ' them.
                If Not editor.ComparesByValue(Me.Column.EditorOwnerInfo, Nothing) Then
                    ' Column's editor doesn't compare values. Therefore convert the
                    ' values to strings.
                    '
                    If val2 IsNot Nothing AndAlso Not (TypeOf val2 Is System.DBNull) Then
                        val2 = val2.ToString()
                    End If

                    If val1 IsNot Nothing AndAlso Not (TypeOf val1 Is System.DBNull) Then
                        val1 = val1.ToString()
                    End If

                    doConvert = False
                End If
            End If

            If doConvert Then
                ' Do not convert values if cell and compare values are both of the
                ' same type. Similarly don't convert them if either of them is null.
                ' Also don't convert if either one of them is DBNull.Value.
                '
                If val1 Is Nothing OrElse val2 Is Nothing OrElse
                    TypeOf val2 Is System.DBNull OrElse TypeOf val1 Is System.DBNull OrElse
                    val2.GetType() Is val1.GetType() Then
                    doConvert = False
                End If
            End If

            If doConvert Then
                If val2.GetType() IsNot Me.Column.DataType Then
                    ' Reference identity, not equality, decides a cache hit, so an equal value
                    ' in a new box is converted again. After a failed conversion, later calls
                    ' keep the raw value and do not retry.
                    If Me.lastConversionDataType Is Me.Column.DataType AndAlso Me.lastAttemptedValueForConversion Is val2 Then
                        If Me.lastConversionSuccessfull AndAlso Me.lastConvertedValue IsNot Nothing Then
                            val2 = Me.lastConvertedValue
                        End If
                    Else
                        ' SSP 1/17/02
                        ' Avoid converting the value more than once.
                        '
                        Dim tmpValue As Object = Me.Column.ConvertValueToDataType(val2)

                        Me.lastAttemptedValueForConversion = val2
                        Me.lastConversionDataType = Me.Column.DataType
                        Me.lastConversionSuccessfull = Not (tmpValue Is Nothing)

                        If tmpValue IsNot Nothing Then
                            val2 = tmpValue
                        End If

                        ' Stored even after a failure, but the branch above only reuses it
                        ' when the conversion succeeded.
                        Me.lastConvertedValue = val2
                    End If
                End If
                ' The cell value changes per row, so it is converted on every call and not
                ' cached.
                If val1.GetType() IsNot Me.Column.DataType Then
                    Dim tmpValue As Object = Me.Column.ConvertValueToDataType(val1)
                    If tmpValue IsNot Nothing Then
                        val1 = tmpValue
                    End If
                End If

                ' Fallback to text comparison, e.g. cell 12 (Integer) against compare value
                ' "abc" that failed to convert: "12" is compared with "abc".
                If val2.GetType() IsNot val1.GetType() Then
                    ' Convert both to strings.
                    val2 = val2.ToString()
                    val1 = val1.ToString()
                End If
            End If
        End If

        Return Me.Evaluate(val1, val2)
    End Function

    ''' <summary>
    ''' Returns a copy of this object.
    ''' </summary>
    ''' <returns></returns>
    Public Overridable Function Clone() As Object Implements ICloneable.Clone
        ' The shallow copy shares the parent collection, column, compare value and conversion
        ' cache with the source. Only the regex cache is dropped, and it is rebuilt on the
        ' clone's first Match evaluation.
        Dim clonedFilter As FilterCondition = DirectCast(Me.MemberwiseClone(), FilterCondition)

        clonedFilter.cachedRegex = Nothing
        clonedFilter.cachedRegexPattern = Nothing

        Return clonedFilter
    End Function

    ' SSP 8/22/05 BR05540
    '
    ''' <summary>
    ''' Specifies the operator to use when comparing a the column's value to the 
    ''' <see cref="CompareValue"/> when filtering.
    ''' </summary>
    ''' <seealso cref="FilterComparisionOperator"/>
    ''' <seealso cref="ColumnFilter"/>
    ''' <seealso cref="ColumnFilter.FilterConditions"/>
    Public Property ComparisionOperator() As FilterComparisionOperator
        Get
            Return Me._comparisionOperator
        End Get
        Set(ByVal value As FilterComparisionOperator)
            ' Assigning the current value is a no-op and raises no notification. Validation
            ' only runs on a real change.
            If value <> Me._comparisionOperator Then
                ' Check that the enum value is within the enum's range.
                '
                If Not [Enum].IsDefined(GetType(FilterComparisionOperator), value) Then
                    Throw New InvalidEnumArgumentException(Infragistics.Shared.SR.GetString("LE_ArgumentException_104"), CInt(value), GetType(FilterComparisionOperator))
                End If

                Me._comparisionOperator = value
                Me.NotifyPropChange(PropertyIds.ComparisionOperator)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Specifies the value to use when comparing each cell's value to the column's value when filtering.
    ''' </summary>
    Public Property CompareValue() As Object
        Get
            Return Me._compareValue
        End Get
        Set(ByVal value As Object)
            ' Reference comparison: boxing an equal number again gives a new object, so that
            ' assignment still notifies.
            If value IsNot Me._compareValue Then
                Me._compareValue = value
                Me.NotifyPropChange(PropertyIds.CompareValue)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns the <see cref="UltraGridColumn"/> that the comparision is performed on
    ''' </summary>
    Public ReadOnly Property Column() As UltraGridColumn
        Get
            ' A directly assigned column takes precedence over the collection's column.
            If Me._column Is Nothing Then
                If Me.ParentCollection IsNot Nothing Then
                    Return Me.ParentCollection.Column
                Else
                    Return Nothing
                End If
            Else
                Return Me._column
            End If
        End Get
    End Property

    ' SSP 5/9/02 BR10147
    ' Added ToString method so that we can show the summary in the columns header
    ' drop down in the ui.
    '
    ''' <summary>
    ''' Returns a localizable string.
    ''' </summary>
    ''' <returns></returns>
    Public Overrides Function ToString() As String
        If Me.Column Is Nothing Then
            Return ""
        End If

        Dim valstr As String

        ' Nothing and DBNull get distinct texts, e.g. "[Qty] GreaterThan 10" or "[Qty] Equals
        ' DBNull".
        If Me._compareValue Is Nothing Then
            valstr = "Null"
        ElseIf System.DBNull.Value Is Me._compareValue Then
            valstr = "DBNull"
        Else
            valstr = Me._compareValue.ToString()
        End If

        Return "[" & Me.Column.Key & "] " & Me._comparisionOperator.ToString() &
               " " & valstr
    End Function

    ''' <summary>
    ''' Populates with SerializationInfo with the data needed to serialize this FilterCondition.
    ''' </summary>
    ''' <param name="info">The SerializationInfo to be populated with data.</param>
    ''' <param name="context">The destination (see StreamingContext) for the serialization; can be null.</param>
    Private Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        ' Only the tag, operator and compare value are written. Column and parent must be set
        ' again after deserialization.
        Me.SerializeTag(info)

        Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "ComparisionOperator", Me.ComparisionOperator)
        Infragistics.Shared.Serialization.Utils.SerializeObjectProperty(info, "CompareValue", Me.CompareValue)
    End Sub

    Private ReadOnly Property ParentCollection() As FilterConditionsCollection
        Get
            Return Me._parentCollection
        End Get
    End Property

    ''' <summary>
    ''' Copies operator, compare value and, if set, the tag. Column and parent stay as they are.
    ''' The regex cache is cleared because the copied pattern may differ.
    ''' </summary>
    Friend Sub InitializeFrom(ByVal source As FilterCondition)
        If source.ShouldSerializeTag() Then
            Me.tagValue = source.tagValue
        End If

        Me._comparisionOperator = source._comparisionOperator
        Me._compareValue = source._compareValue
        Me.cachedRegex = Nothing
        Me.cachedRegexPattern = Nothing
    End Sub

    Private Function CompareValues(ByVal val1 As Object, ByVal val2 As Object) As Integer
        Return RowsCollection.DefaultCompare(val1, val2)
    End Function

    Private Function Evaluate(ByVal val1 As Object, ByVal val2 As Object) As Boolean
        Dim result As Boolean = True

        Select Case Me.ComparisionOperator
            Case FilterComparisionOperator.Equals
                ' Two Nothing values are equal without calling the comparer.
                result = (val1 Is Nothing AndAlso val2 Is Nothing) OrElse
                    0 = Me.CompareValues(val1, val2)

            Case FilterComparisionOperator.GreaterThan
                result = Me.CompareValues(val1, val2) > 0

            Case FilterComparisionOperator.GreaterThanOrEqualTo
                result = Me.CompareValues(val1, val2) >= 0

            Case FilterComparisionOperator.LessThan
                result = Me.CompareValues(val1, val2) < 0

            Case FilterComparisionOperator.LessThanOrEqualTo
                result = Me.CompareValues(val1, val2) <= 0

            ' Option Compare Text makes this Like match case-insensitive. If either side is
            ' Nothing the row fails.
            Case FilterComparisionOperator.Like
                If val1 IsNot Nothing AndAlso val2 IsNot Nothing Then
                    result = val1.ToString() Like val2.ToString()
                Else
                    result = False
                End If

            Case FilterComparisionOperator.Match
                result = False

                If val1 IsNot Nothing AndAlso val2 IsNot Nothing Then
                    ' A Regex can be passed as compare value directly. Otherwise the text is
                    ' compiled once and reused while the pattern string is unchanged. An
                    ' invalid pattern throws from the Regex constructor.
                    Dim rgx As Regex = TryCast(val2, Regex)

                    If rgx Is Nothing Then
                        Dim s As String = val2.ToString()

                        If s IsNot Nothing Then
                            ' see if we can use our cached regex
                            If Me.cachedRegex IsNot Nothing AndAlso Me.cachedRegexPattern IsNot Nothing AndAlso cachedRegexPattern.Equals(s) Then
                                rgx = Me.cachedRegex
                            Else
                                rgx = New Regex(s)
                                Me.cachedRegex = rgx
                                Me.cachedRegexPattern = s
                            End If
                        End If
                    End If

                    If rgx IsNot Nothing Then
                        result = rgx.IsMatch(val1.ToString())
                    End If
                End If

            Case FilterComparisionOperator.NotEquals
                ' Exactly one Nothing counts as not equal without calling the comparer.
                result = (val1 Is Nothing) <> (val2 Is Nothing) OrElse
                    Not (0 = Me.CompareValues(val1, val2))
        End Select

        Return result
    End Function

    ''' <summary>
    ''' Add passes Nothing for the column, so a condition inside a collection always follows the
    ''' collection's column.
    ''' </summary>
    Friend Sub Initialize(
        ByVal parentCollection As FilterConditionsCollection,
        ByVal column As UltraGridColumn)
        Me._parentCollection = parentCollection
        Me._column = column
    End Sub
End Class
