#Region "Namespaces"

Imports System.Drawing
Imports System.ComponentModel
Imports System.ComponentModel.Design.Serialization
Imports System.Globalization
Imports System.Reflection
Imports System.Runtime.Serialization
Imports Infragistics.Win.Layout
Imports Infragistics.Shared
Imports Infragistics.Shared.Serialization

#End Region

#Region "RowLayoutColumnInfo"

''' <summary>
''' An object that contains layout settings for a ultragridcolumn when used in a RowLayout.
''' </summary>
''' <remarks><p class="body">An instance of this class exists for each <see cref="UltraGridColumn"/> whose
''' position in a row or column layout has been customized. The class exposes settings that control the
''' placement, size, position, and labels for an <b>UltraGridColumn</b> that is used as a 
''' constraint in in a RowLayout.</p>
''' </remarks>
''' <seealso cref="UltraGrid"/>
''' <seealso cref="UltraGridBand.Columns"/>
''' <seealso cref="UltraGridColumn"/>
<Serializable()> _
<TypeConverter(GetType(RowLayoutColumnInfo.RowLayoutColumnInfoTypeConverter))> _
Public Class RowLayoutColumnInfo
	Inherits KeyedSubObjectBase
	Implements ISerializable, IGridBagConstraint, ILayoutItem

#Region "Constants"

	''' <summary>
	''' A constant representing relative location or sizing.
	''' </summary>
	''' <remarks>
	''' <para class="body">Relative can be used as the value of <see cref="RowLayoutColumnInfo.OriginX"/>,
	''' <see cref="RowLayoutColumnInfo.OriginY"/>, <see cref="RowLayoutColumnInfo.SpanX"/> or
	''' <see cref="RowLayoutColumnInfo.SpanY"/> to let the layout place or size the column
	''' relative to the constraint that precedes it.</para>
	''' </remarks>
	''' <seealso cref="RowLayoutColumnInfo.Remainder"/>
	Public Const Relative As Integer = -1

	''' <summary>
	''' A constant representing the remaining space.
	''' </summary>
	''' <remarks>
	''' <p>Remainder is used to specify that the constraint should be the last component
	''' in its row or column. It should be specified for the SpanX or SpanY, but not both.</p>
	''' </remarks>
	''' <example>
	''' <code>
	''' Dim rowLayoutColumnInfo1 As New RowLayoutColumnInfo()
	''' rowLayoutColumnInfo1.SpanX = RowLayoutColumnInfo.Remainder
	''' </code>
	''' </example>
	''' <seealso cref="RowLayoutColumnInfo.Relative"/>
	Public Const Remainder As Integer = 0

	' The default span (resolved to 2)
	''' <exclude/>
	Private Const DEFAULT_SPAN As Integer = -2

#End Region

#Region "Member Variables"

	' Label position
	''' <summary>
	''' The label position.
	''' </summary>
	Private _labelPosition As LabelPosition = LabelPosition.Default

	' Label span
	''' <summary>
	''' The label span.
	''' </summary>
	Private _labelSpan As Integer = 1

	' Column span on X-axis
	''' <summary>
	''' The x-axis column span.
	''' </summary>
	Private _spanX As Integer = DEFAULT_SPAN

	' Column span on Y-axis
	''' <summary>
	''' The y-axis column span.
	''' </summary>
	Private _spanY As Integer = DEFAULT_SPAN

	' Starting x-positioning
	''' <summary>
	''' The starting column.
	''' </summary>
	Private _originX As Integer = -1

	' Starting y-positioning
	''' <summary>
	''' The starting row.
	''' </summary>
	Private _originY As Integer = -1

	' Weight on the X-axis
	''' <summary>
	''' The column weight.
	''' </summary>
	Private _weightX As Single = 0.0F

	' Weight on the y-axis
	''' <summary>
	''' The row weight.
	''' </summary>
	Private _weightY As Single = 0.0F

	' Minimum size of the label
	''' <summary>
	''' The minimum label size.
	''' </summary>
	Private _minimumLabelSize As Size = Size.Empty

	' Preferred size of the label
	''' <summary>
	''' The preferred label size.
	''' </summary>
	Private _preferredLabelSize As Size = Size.Empty

	' Minimum size of the cell
	''' <summary>
	''' The minimum <see cref="UltraGridColumn"/> cell size.
	''' </summary>
	Private _minimumCellSize As Size = Size.Empty

	' Preferred size of the cell
	''' <summary>
	''' The preferred <see cref="UltraGridColumn"/> cell size.
	''' </summary>
	Private _preferredCellSize As Size = Size.Empty

	' Tristate indicating whether users can drag the column cell corresponding to this
	' object to resize a cell
	Private _allowCellSizing As RowLayoutSizing = RowLayoutSizing.Default

	' Tristate indicating whether users can drag the column label corresponding to this
	' object to resize a label
	Private _allowLabelSizing As RowLayoutSizing = RowLayoutSizing.Default

	' Insets for cell contents like images, text, or buttons associated with this object
	Private _cellInsets As Insets = Nothing

	' Insets for text and images in the column label corresponding to 
	' this object
	Private _labelInsets As Insets = Nothing

	' Column associated with this object
	Private _column As UltraGridColumn = Nothing

	' SerializedColumnID object to hold the column information
	Private serializedColumnId As SerializedColumnID = Nothing

	' Index for unbound columns
	Private serializedUnboundColumnIndex As Integer = -1

	' Version that this object was validated against the LayoutItemCache
	Private verifiedLayoutDimensionsVersion As Integer = -1

	' Cached values of constraints resolved using the layout item cache for performance
	Private cachedOriginXResolved As Integer = 0
	''' <summary>
	''' These stay zero until the first refresh against a band.
	''' </summary>
	Private cachedOriginYResolved As Integer = 0
	Private cachedSpanXResolved As Integer = 0
	Private cachedSpanYResolved As Integer = 0

	' Cached rectangle for newly drawn cell
	' Use value of Rectangle.Empty to indicate that the rect wasn't drawn or was clipped out during paint
	Private _cachedItemRectCell As Rectangle = Rectangle.Empty

	' Cached rectangle for newly drawn header
	' Use value of Rectangle.Empty to indicate that the rect wasn't drawn or was clipped out during paint
	Private _cachedItemRectHeader As Rectangle = Rectangle.Empty

#End Region

#Region "Constructor"

	''' <summary>
	''' Initializes a new instance of the <see cref="RowLayoutColumnInfo"/> class, using the specified column key and unbound column index.
	''' </summary>
	''' <param name="columnKey"></param>
	''' <param name="unboundColumnIndex"></param>
	<EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> Public Sub New(ByVal columnKey As String, ByVal unboundColumnIndex As Integer)
		' Reset does not touch serializedUnboundColumnIndex, so the index stored above
		' survives it. Reset goes through the setters, so change notifications can be raised
		' during construction.
		MyBase.New(columnKey)
		Me.serializedUnboundColumnIndex = unboundColumnIndex
		Me.Reset()
	End Sub

	Friend Sub New(ByVal column As UltraGridColumn)
		' A Nothing column gives an empty key only so MyBase.New can run. InitColumn then
		' throws ArgumentNullException, so a column is required.
		MyBase.New(If(column IsNot Nothing, column.Key, String.Empty))
		Me.InitColumn(column)
		Me.Reset()
	End Sub

	' ISerialization constructor
	Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)

		' Initialize all instance fields to match behavior as if they were being initialized during
		' normal construction. Also call Reset() to initialize instance fields to default values
		' before deserialization of properties.
		Me._labelPosition = LabelPosition.Default
		Me._labelSpan = 1
		Me._spanX = RowLayoutColumnInfo.DEFAULT_SPAN
		Me._spanY = RowLayoutColumnInfo.DEFAULT_SPAN
		Me._originX = -1
		Me._originY = -1
		Me._weightX = 0.0F
		Me._weightY = 0.0F
		Me._minimumLabelSize = Size.Empty
		Me._preferredLabelSize = Size.Empty
		Me._minimumCellSize = Size.Empty
		Me._preferredCellSize = Size.Empty
		Me._allowCellSizing = RowLayoutSizing.Default
		Me._allowLabelSizing = RowLayoutSizing.Default
		Me._cellInsets = Nothing
		Me._labelInsets = Nothing
		Me._column = Nothing
		Me.serializedColumnId = Nothing
		Me.serializedUnboundColumnIndex = -1
		Me.verifiedLayoutDimensionsVersion = -1
		Me.cachedOriginXResolved = 0
		Me.cachedOriginYResolved = 0
		Me.cachedSpanXResolved = 0
		Me.cachedSpanYResolved = 0
		Me._cachedItemRectCell = Rectangle.Empty
		Me._cachedItemRectHeader = Rectangle.Empty

		' Reset runs after the field defaults and before the entry loop. GetObjectData writes
		' only non-default values, so any absent entry must keep the default set here.
		Me.Reset()


		Me._column = Nothing

		Dim entry As System.Runtime.Serialization.SerializationEntry
		Dim infoEnumerator As System.Runtime.Serialization.SerializationInfoEnumerator = info.GetEnumerator()

		' Entries are matched by name, so their order does not matter and unknown names are
		' skipped.
		While infoEnumerator.MoveNext()

			entry = infoEnumerator.Current

			Select Case entry.Name
				Case "Tag"
					Me.DeserializeTag(entry)
				Case "Key"
					Me.Key = CStr(Utils.DeserializeProperty(entry, GetType(String), Me.Key))
				Case "LabelPosition"
					Me._labelPosition = CType(Utils.DeserializeProperty(entry, GetType(LabelPosition), Me._labelPosition), LabelPosition)
				Case "LabelSpan"
					Me._labelSpan = CInt(Utils.DeserializeProperty(entry, GetType(Integer), Me._labelSpan))
				Case "MinimumCellSize"
					Me._minimumCellSize = CType(Utils.DeserializeProperty(entry, GetType(System.Drawing.Size), Me._minimumCellSize), System.Drawing.Size)
				Case "MinimumLabelSize"
					Me._minimumLabelSize = CType(Utils.DeserializeProperty(entry, GetType(System.Drawing.Size), Me._minimumLabelSize), System.Drawing.Size)
				Case "OriginX"
					Me._originX = CInt(Utils.DeserializeProperty(entry, GetType(Integer), Me._originX))
				Case "OriginY"
					Me._originY = CInt(Utils.DeserializeProperty(entry, GetType(Integer), Me._originY))
				Case "PreferredCellSize"
					Me._preferredCellSize = CType(Utils.DeserializeProperty(entry, GetType(System.Drawing.Size), Me._preferredCellSize), System.Drawing.Size)
				Case "PreferredLabelSize"
					Me._preferredLabelSize = CType(Utils.DeserializeProperty(entry, GetType(System.Drawing.Size), Me._preferredLabelSize), System.Drawing.Size)
				Case "SpanX"
					Me._spanX = CInt(Utils.DeserializeProperty(entry, GetType(Integer), Me._spanX))
				Case "SpanY"
					Me._spanY = CInt(Utils.DeserializeProperty(entry, GetType(Integer), Me._spanY))
				Case "WeightX"
					Me._weightX = CSng(Utils.DeserializeProperty(entry, GetType(Single), Me._weightX))
				Case "WeightY"
					Me._weightY = CSng(Utils.DeserializeProperty(entry, GetType(Single), Me._weightY))
				Case "AllowCellSizing"
					Me._allowCellSizing = CType(Utils.DeserializeProperty(entry, GetType(RowLayoutSizing), Me._allowCellSizing), RowLayoutSizing)
				Case "AllowLabelSizing"
					Me._allowLabelSizing = CType(Utils.DeserializeProperty(entry, GetType(RowLayoutSizing), Me._allowLabelSizing), RowLayoutSizing)
				' The column itself stays Nothing after deserialization. CanInitializeFrom
				' later uses this stored id to find the matching column in a band.
				Case "Column"
					' Deserialize any SerializedColumnID object and store it in the serializedColumnID field. 
					' Do not try to deserialize an UltraGridcolumn object because that would bring in too
					' much more of the object graph than what is necessary.
					Me.serializedColumnId = CType(Utils.DeserializeProperty(entry, GetType(SerializedColumnID), Nothing), SerializedColumnID)
				Case "CellInsets"
					Me._cellInsets = CType(Utils.DeserializeProperty(entry, GetType(Insets), Me._cellInsets), Insets)
				Case "LabelInsets"
					Me._labelInsets = CType(Utils.DeserializeProperty(entry, GetType(Insets), Me._labelInsets), Insets)
			End Select
		End While

	End Sub

#End Region

#Region "Base Class Overrides"

	''' <summary>
	''' A read-only key (Shared.KeyedSubObjectBase override.)
	''' </summary>
	<Browsable(False)> _
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public Overrides Property Key() As String
		Get
			' Once a column is attached, its key wins over the stored key. The setter always
			' throws, so the key only changes through InitColumn, which writes MyBase.Key
			' directly.
			Return If(Me.Column IsNot Nothing, Me.Column.Key, MyBase.Key)
		End Get
		Set(ByVal value As String)
			Throw New NotSupportedException(SR.GetString("LER_NotSupportedException_346"))
		End Set
	End Property

	''' <summary>
	''' Removing the handlers stops insets held elsewhere from calling back into a disposed
	''' object. Nulling the fields means a later CellInsets or LabelInsets read builds new
	''' insets and hooks them.
	''' </summary>
	Protected Overrides Sub OnDispose()
		If Me._cellInsets IsNot Nothing Then
			RemoveHandler _cellInsets.SubObjectPropChanged, Me.SubObjectPropChangeHandler
		End If
		Me._cellInsets = Nothing
		If Me._labelInsets IsNot Nothing Then
			RemoveHandler _labelInsets.SubObjectPropChanged, Me.SubObjectPropChangeHandler
		End If
		Me._labelInsets = Nothing
		MyBase.OnDispose()
	End Sub

#End Region

	Friend Sub InitColumn(ByVal column As UltraGridColumn)

		If (column Is Nothing) Then
			Throw New ArgumentNullException("column")
		End If

		' This writes the base key because the public Key setter always throws.
		MyBase.Key = column.Key
		Me._column = column

	End Sub

	''' <summary>
	''' Rectangle is a structure, so only the local copy changes. Example: (10, 20, 100, 50)
	''' with insets Left 2, Top 3, Right 4, Bottom 5 gives (12, 23, 94, 42). There is no
	''' clamping, so insets wider than the rectangle give a negative width.
	''' </summary>
	Friend Shared Function ApplyInsets(ByVal rect As Rectangle, ByVal insets As Insets) As Rectangle

		If insets IsNot Nothing Then
			rect.X += insets.Left
			rect.Y += insets.Top
			rect.Width -= insets.Left + insets.Right
			rect.Height -= insets.Top + insets.Bottom
		End If

		Return rect

	End Function

	''' <summary>
	''' This never returns Nothing. Items that are not constraints, or whose insets are Nothing,
	''' get the shared empty instance.
	''' </summary>
	Friend Shared Function GetItemInsetsHelper(ByVal item As ILayoutItem) As Insets

		Dim itemInsets As Insets = If(TypeOf item Is IGridBagConstraint, CType(item, IGridBagConstraint).Insets, Nothing)

		If itemInsets Is Nothing Then
			Return emptyInsets
		End If

		Return itemInsets

	End Function

	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	<EditorBrowsable(EditorBrowsableState.Advanced)> _
	Public ReadOnly Property Column() As UltraGridColumn
		Get
			Return Me._column
		End Get
	End Property

#Region "Properties"

	''' <summary>
	''' (Placeholder for documentation comments.)
	''' </summary>
	<LocalizedDescription("LDR_RowLayoutColumnInfo_P_LabelPosition")> _
	Public Property LabelPosition() As LabelPosition
		Get
			Return Me._labelPosition
		End Get

		Set(ByVal Value As LabelPosition)

			If Me._labelPosition <> Value Then

				' Validate the value being set.
				If Not System.Enum.IsDefined(GetType(LabelPosition), Value) Then
					Throw New System.ComponentModel.InvalidEnumArgumentException("LabelPosition", CInt(Value), GetType(LabelPosition))
				End If

				Me._labelPosition = Value
				Me.NotifyPropChange(PropertyIds.LabelPosition)
			End If
		End Set
	End Property

	''' <summary>
	''' Returns label position for constraint taking into account the header placement property.
	''' </summary>
	''' <remarks>If the column headers are in a separate layout area, or the label span is
	''' zero or less, LabelPosition.None is returned. If the constraint specifies 
	''' LabelPosition.Default, the band's resolved label position is returned.</remarks>
	<Browsable(False)> _
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	<EditorBrowsable(EditorBrowsableState.Advanced)> _
	Public ReadOnly Property LabelPositionResolved() As LabelPosition
		Get
			' Every resolved getter here needs an attached column. A separate header area wins
			' even over an explicit LabelPosition; then a span of 0 or less; then the explicit
			' value; then the band's setting.
			If Me.Column.Band.AreColumnHeadersInSeparateLayoutArea Then
				Return LabelPosition.None
			ElseIf Me.LabelSpan <= 0 Then
				Return LabelPosition.None
			ElseIf Me.LabelPosition <> LabelPosition.Default Then
				Return Me.LabelPosition
			Else
				Return Me.Column.Band.RowLayoutLabelPositionResolved
			End If
		End Get
	End Property


	''' <summary>
	''' (Placeholder for documentation comments.)
	''' </summary>
	<LocalizedDescription("LDR_RowLayoutColumnInfo_P_LabelSpan")> _
	Public Property LabelSpan() As Integer
		Get
			Return Me._labelSpan
		End Get

		Set(ByVal Value As Integer)

			If Me._labelSpan = Value Then
				Return
			End If

			' Zero is accepted and makes LabelPositionResolved return None. Only negative
			' values throw.
			If Value < 0 Then
				Throw New System.ArgumentOutOfRangeException("LabelSpan", Value, SR.GetString("LER_ArguementOutOfRangeException1"))
			End If

			Me._labelSpan = Value
			Me.NotifyPropChange(PropertyIds.LabelSpan)

		End Set
	End Property

	''' <summary>
	''' Indicates the minimum size for the the column's label where the dimensions are expressed in pixels.
	''' </summary>
	<LocalizedDescription("LDR_RowLayoutColumnInfo_P_MinimumLabelSize")> _
	Public Property MinimumLabelSize() As Size
		Get
			Return Me._minimumLabelSize
		End Get

		Set(ByVal Value As Size)
			If Me._minimumLabelSize = Value Then
				Return
			End If

			' Zero in either dimension is allowed. Size.Empty (0, 0) is also the default that
			' ShouldSerializeMinimumLabelSize compares against.
			If Value.Width < 0 OrElse Value.Height < 0 Then
				Throw New System.ArgumentOutOfRangeException("MinimumLabelSize", Value, SR.GetString("LER_ArguementOutOfRangeException2"))
			End If

			Me._minimumLabelSize = Value
			Me.NotifyPropChange(PropertyIds.MinimumLabelSize)
		End Set

	End Property

	''' <summary>
	''' Indicates the preferred size for the the column's label where the dimensions are expressed in pixels.
	''' </summary>
	<LocalizedDescription("LDR_RowLayoutColumnInfo_P_PreferredLabelSize")> _
	Public Property PreferredLabelSize() As Size
		Get
			Return Me._preferredLabelSize
		End Get

		Set(ByVal Value As Size)
			If Me._preferredLabelSize = Value Then
				Return
			End If

			' Same rule as MinimumLabelSize: zero allowed, negative throws.
			If Value.Width < 0 OrElse Value.Height < 0 Then
				Throw New System.ArgumentOutOfRangeException("PreferredLabelSize", Value, SR.GetString("LER_ArguementOutOfRangeException3"))
			End If

			Me._preferredLabelSize = Value
			Me.NotifyPropChange(PropertyIds.PreferredLabelSize)

		End Set
	End Property
	''' <summary>
	''' Indicates the minimum size for the cell associated with the column.
	''' </summary>
	<LocalizedDescription("LDR_RowLayoutColumnInfo_P_MinimumCellSize")> _
	Public Property MinimumCellSize() As Size
		Get
			Return Me._minimumCellSize
		End Get

		Set(ByVal Value As Size)
			If Me._minimumCellSize = Value Then
				Return
			End If

			If Value.Width < 0 OrElse Value.Height < 0 Then
				Throw New System.ArgumentOutOfRangeException("MinimumCellSize", Value, SR.GetString("LER_ArguementOutOfRangeException4"))
			End If

			Me._minimumCellSize = Value
			Me.NotifyPropChange(PropertyIds.MinimumCellSize)

		End Set
	End Property
	''' <summary>
	''' Indicates the preferred size for the cell associated with the column.
	''' </summary>
	<LocalizedDescription("LDR_RowLayoutColumnInfo_P_PreferredCellSize")> _
	Public Property PreferredCellSize() As Size
		Get
			Return Me._preferredCellSize
		End Get

		Set(ByVal Value As Size)
			If Me._preferredCellSize = Value Then
				Return
			End If

			If Value.Width < 0 OrElse Value.Height < 0 Then
				Throw New System.ArgumentOutOfRangeException("PreferredCellSize", Value, SR.GetString("LER_ArguementOutOfRangeException5"))
			End If

			Me._preferredCellSize = Value
			Me.NotifyPropChange(PropertyIds.PreferredCellSize)

		End Set
	End Property

	''' <summary>
	''' Indicates which column in the row or column layout will contain the constraint's top-left corner.
	''' </summary>
	''' <remarks><p class="body">Columns are numbered starting from 0. The value 
	''' <see cref="RowLayoutColumnInfo.Relative"/> is also accepted.</p></remarks>
	<System.ComponentModel.MergableProperty(False)> _
	<LocalizedDescription("LDR_RowLayoutColumnInfo_P_OriginX")> _
	Public Property OriginX() As Integer
		Get

			Return Me._originX

		End Get

		Set(ByVal Value As Integer)

			If Me._originX = Value Then
				Return
			End If

			' Only non-negative origins or -1 are accepted.
			If Value < 0 AndAlso Value <> -1 Then ' != Relative 
				Throw New System.ArgumentOutOfRangeException("OriginX", Value, SR.GetString("LER_ArguementOutOfRangeException6"))
			End If

			Me._originX = Value
			Me.NotifyPropChange(PropertyIds.OriginX)

		End Set
	End Property

	''' <summary>
	''' Indicates the row in the row or column layout that will contain the top-left corner of the constraint.
	''' </summary>
	''' <seealso cref="RowLayoutColumnInfo.OriginX"/>
	<System.ComponentModel.MergableProperty(False)> _
	<LocalizedDescription("LDR_RowLayoutColumnInfo_P_OriginY")> _
	Public Property OriginY() As Integer
		Get
			Return Me._originY

		End Get

		Set(ByVal Value As Integer)

			If Me._originY = Value Then
				Return
			End If

			If Value < 0 AndAlso Value <> -1 Then '  != Relative   
				Throw New System.ArgumentOutOfRangeException("OriginY", Value, SR.GetString("LER_ArguementOutOfRangeException7"))
			End If

			Me._originY = Value
			Me.NotifyPropChange(PropertyIds.OriginY)

		End Set
	End Property

	''' <summary>
	''' Indicates the number of columns that can be occupied by the constraint.
	''' </summary>
	''' <remarks><p class="body">Besides positive values, the special values 
	''' <see cref="RowLayoutColumnInfo.Relative"/> and <see cref="RowLayoutColumnInfo.Remainder"/> are accepted.</p></remarks>
	<LocalizedDescription("LDR_RowLayoutColumnInfo_P_SpanX")> _
	Public Property SpanX() As Integer
		Get
			' The stored -2 is the unset default, and reads turn it into 2 so callers and the
			' layout never see -2. The raw field still keeps the -2, which lets
			' ShouldSerializeSpanX tell an unset span from an explicit 2.
			If -2 = Me._spanX Then
				Return 2
			End If

			Return Me._spanX
		End Get

		Set(ByVal Value As Integer)

			If Me._spanX = Value Then
				Return
			End If

			' Accepts any positive span plus 0 (Remainder), -1 (Relative) and -2 (the default
			' marker, which ResetSpanX writes through this setter). Anything below -2 throws.
			' The equality test above uses the raw field, so setting 2 over the default still
			' stores 2 and raises a change.
			If Value <= 0 AndAlso Value <> 0 AndAlso Value <> -1 AndAlso Value <> -2 Then ' != Remainder
				Throw New System.ArgumentOutOfRangeException("SpanX", Value, SR.GetString("LER_ArguementOutOfRangeException8"))
			End If

			Me._spanX = Value
			Me.NotifyPropChange(PropertyIds.SpanX)
		End Set
	End Property

	''' <summary>
	''' Indicates the number of rows that can occupied by the constraint.
	''' </summary>
	''' <remarks><p class="body">Because each constraint is placed at the position <b>OriginX</b>, 
	''' <b>OriginY</b>, it will occupy <b>SpanY</b> rows within the column layout.</p></remarks>
	<LocalizedDescription("LDR_RowLayoutColumnInfo_P_SpanY")> _
	Public Property SpanY() As Integer
		Get
			If -2 = Me._spanY Then
				Return 2
			End If

			Return Me._spanY
		End Get

		Set(ByVal Value As Integer)

			If Me._spanY = Value Then
				Return
			End If

			If Value <= 0 AndAlso Value <> 0 AndAlso Value <> -1 AndAlso Value <> -2 Then  '!= Remainder
				Throw New System.ArgumentOutOfRangeException("SpanY", Value, SR.GetString("LER_ArguementOutOfRangeException9"))
			End If

			Me._spanY = Value
			Me.NotifyPropChange(PropertyIds.SpanY)
		End Set
	End Property

	<Browsable(False)> _
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	<EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced)> _
	Public ReadOnly Property OriginXResolved() As Integer
		Get
			Me.VerifyLayoutItemDimensions()
			Return Me.cachedOriginXResolved
		End Get
	End Property

	<Browsable(False)> _
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	<EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced)> _
	Public ReadOnly Property OriginYResolved() As Integer
		Get
			Me.VerifyLayoutItemDimensions()
			Return Me.cachedOriginYResolved
		End Get
	End Property

	<Browsable(False)> _
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	<EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced)> _
	Public ReadOnly Property SpanXResolved() As Integer
		Get
			Me.VerifyLayoutItemDimensions()
			Return Me.cachedSpanXResolved
		End Get
	End Property

	<Browsable(False)> _
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	<EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced)> _
	Public ReadOnly Property SpanYResolved() As Integer
		Get
			Me.VerifyLayoutItemDimensions()
			Return Me.cachedSpanYResolved
		End Get
	End Property

	''' <summary>
	''' Indicates the horizontal weight to be used for the constraint.
	''' </summary>
	<LocalizedDescription("LDR_RowLayoutColumnInfo_P_WeightX")> _
	Public Property WeightX() As Single
		Get

			Return Me._weightX

		End Get

		Set(ByVal Value As Single)
			If Me._weightX = Value Then
				Return
			End If

			' Zero is the default; negative weights throw before anything changes.
			If Value < 0.0 Then
				Throw New System.ArgumentOutOfRangeException("WeightX", SR.GetString("LER_ArguementOutOfRangeException10"))
			End If

			Me._weightX = Value
			Me.NotifyPropChange(PropertyIds.WeightX)

		End Set
	End Property

	''' <summary>
	''' Indicates the vertical weight to be used for the constraint.
	''' </summary>
	<LocalizedDescription("LDR_RowLayoutColumnInfo_P_WeightY")> _
	Public Property WeightY() As Single
		Get
			Return Me._weightY

		End Get

		Set(ByVal Value As Single)

			If Me._weightY = Value Then
				Return
			End If

			If Value < 0.0 Then
				Throw New System.ArgumentOutOfRangeException("WeightY", SR.GetString("LER_ArguementOutOfRangeException11"))
			End If

			Me._weightY = Value
			Me.NotifyPropChange(PropertyIds.WeightY)

		End Set
	End Property

	''' <summary>
	''' Gets or sets tristate indicating whether users can drag the column cell corresponding to this
	''' object to resize a cell.
	''' </summary>
	''' <remarks>
	''' <seealso cref="UltraGridLayout"/>
	''' <seealso cref="UltraGridBand"/>
	''' <seealso cref="UltraGridOverride"/>
	''' </remarks>
	<LocalizedDescription("LDR_RowLayoutColumnInfo_P_AllowCellSizing")> _
	Public Property AllowCellSizing() As RowLayoutSizing
		Get
			Return Me._allowCellSizing
		End Get

		Set(ByVal Value As RowLayoutSizing)
			If Me._allowCellSizing = Value Then
				Return
			End If

			' IsDefined rejects integers cast to RowLayoutSizing that match no member.
			If Not System.Enum.IsDefined(GetType(RowLayoutSizing), Value) Then
				Throw New System.ComponentModel.InvalidEnumArgumentException("AllowCellSizing", CInt(Value), GetType(RowLayoutSizing))
			End If

			Me._allowCellSizing = Value

		End Set
	End Property

	Friend ReadOnly Property AllowCellSizingResolved() As RowLayoutSizing
		Get

			' Resolution order: design mode always gives Both; a grid that is not an
			' UltraGrid, including Nothing, gives None; then an explicit value; then the
			' band's setting. This requires an attached column.
			Dim grid As UltraGridBase = Me.Column.Band.Layout.Grid

			If grid IsNot Nothing AndAlso grid.DesignMode Then
				Return RowLayoutSizing.Both
			End If

			If Not TypeOf grid Is UltraGrid Then
				Return RowLayoutSizing.None
			End If

			If Me._allowCellSizing <> RowLayoutSizing.Default Then
				Return Me._allowCellSizing
			End If

			Return Me.Column.Band.AllowRowLayoutCellSizingResolved

		End Get
	End Property

	Friend ReadOnly Property AllowLabelSizingResolved() As RowLayoutSizing
		Get

			' Same resolution order as AllowCellSizingResolved.
			Dim grid As UltraGridBase = Me.Column.Band.Layout.Grid

			If grid IsNot Nothing AndAlso grid.DesignMode Then
				Return RowLayoutSizing.Both
			End If

			If Not TypeOf grid Is UltraGrid Then
				Return RowLayoutSizing.None
			End If

			If Me._allowLabelSizing <> RowLayoutSizing.Default Then
				Return Me._allowLabelSizing
			End If

			Return Me.Column.Band.AllowRowLayoutLabelSizingResolved

		End Get
	End Property

	''' <summary>
	''' Gets or sets tristate indicating whether users can drag the column label corresponding to this
	''' object to resize a label. Useful when the column has a multi-line label. Resizing
	''' a column label of multi-line column label will make the text wrap around.
	''' </summary>
	''' <remarks>
	''' <seealso cref="UltraGridLayout"/>
	''' <seealso cref="UltraGridBand"/>
	''' <seealso cref="UltraGridOverride"/>
	''' </remarks>
	<LocalizedDescription("LDR_RowLayoutColumnInfo_P_AllowLabelSizing")> _
	Public Property AllowLabelSizing() As RowLayoutSizing
		Get
			Return Me._allowLabelSizing
		End Get
		Set(ByVal Value As RowLayoutSizing)
			If Me._allowLabelSizing = Value Then
				Return
			End If

			If Not System.Enum.IsDefined(GetType(RowLayoutSizing), Value) Then
				Throw New System.ComponentModel.InvalidEnumArgumentException("AllowLabelSizing", CInt(Value), GetType(RowLayoutSizing))
			End If

			Me._allowLabelSizing = Value
		End Set
	End Property

	''' <summary>
	''' Gets Insets that define margins for row/column cell contents such as images or text buttons.
	''' </summary>
	<LocalizedDescription("LDR_RowLayoutColumnInfo_P_CellInsets")> _
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
	Public ReadOnly Property CellInsets() As Insets
		Get
			' Created lazily and hooked once, so changes inside the insets are forwarded
			' through OnSubObjectPropChanged. Reading this property therefore allocates; code
			' that only inspects state should read the field.
			If Me._cellInsets Is Nothing Then
				Me._cellInsets = New Insets()
				AddHandler _cellInsets.SubObjectPropChanged, Me.SubObjectPropChangeHandler
			End If

			Return Me._cellInsets
		End Get
	End Property

	''' <summary>
	''' Gets Insets that define margins for the text and images in the header of the column 
	''' corresponding to this object.
	''' </summary>
	<LocalizedDescription("LDR_RowLayoutColumnInfo_P_LabelInsets")> _
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
	Public ReadOnly Property LabelInsets() As Insets
		Get
			' Same lazy creation and hookup as CellInsets.
			If Me._labelInsets Is Nothing Then
				Me._labelInsets = New Insets()
				AddHandler _labelInsets.SubObjectPropChanged, Me.SubObjectPropChangeHandler
			End If

			Return Me._labelInsets
		End Get
	End Property
#End Region ' Properties

#Region "ShouldSerialize Methods"

	' Shouldserialize methods for all property in this class.

	''' <summary>
	''' Returns true if the property value differs from its default.
	''' </summary>
	''' <returns>Boolean indicating whether the value has changed.</returns>
	Protected Function ShouldSerializeLabelPosition() As Boolean
		Return LabelPosition.Default <> Me._labelPosition
	End Function

	''' <summary>
	''' Returns true if the property value differs from its default.
	''' </summary>
	''' <returns>Boolean indicating whether the value has changed.</returns>
	Protected Function ShouldSerializeOriginX() As Boolean
		Return Me._originX <> CInt(-1)
	End Function

	''' <summary>
	''' Returns true if the property value differs from its default.
	''' </summary>
	''' <returns>Boolean indicating whether the value has changed.</returns>
	Protected Function ShouldSerializeOriginY() As Boolean
		Return Me._originY <> CInt(-1)
	End Function

	''' <summary>
	''' Returns true if the property value differs from its default.
	''' </summary>
	''' <returns>Boolean indicating whether the value has changed.</returns>
	Protected Function ShouldSerializeSpanX() As Boolean
		' Compares the raw field, so an explicit 2 is written even though it reads the same as
		' the default.
		Return Me._spanX <> CInt(RowLayoutColumnInfo.DEFAULT_SPAN)
	End Function

	''' <summary>
	''' Returns true if the property value differs from its default.
	''' </summary>
	''' <returns>Boolean indicating whether the value has changed.</returns>
	Protected Function ShouldSerializeSpanY() As Boolean
		Return Me._spanY <> CInt(RowLayoutColumnInfo.DEFAULT_SPAN)
	End Function

	''' <summary>
	''' Returns true if the property value differs from its default.
	''' </summary>
	''' <returns>Boolean indicating whether the value has changed.</returns>
	Protected Function ShouldSerializeWeightX() As Boolean
		Return Me._weightX <> 0.0F
	End Function

	''' <summary>
	''' Returns true if the property value differs from its default.
	''' </summary>
	''' <returns>Boolean indicating whether the value has changed.</returns>
	Protected Function ShouldSerializeWeightY() As Boolean
		Return Me._weightY <> 0.0F
	End Function

	''' <summary>
	''' Returns true if the property value differs from its default.
	''' </summary>
	''' <returns>Boolean indicating whether the value has changed.</returns>
	Protected Function ShouldSerializeLabelSpan() As Boolean
		Return Me._labelSpan <> 1
	End Function

	''' <summary>
	''' Returns true if the property value differs from its default.
	''' </summary>
	''' <returns>Boolean indicating whether the value has changed.</returns>
	Protected Function ShouldSerializeMinimumLabelSize() As Boolean
		Return Size.Empty <> Me._minimumLabelSize
	End Function

	''' <summary>
	''' Returns true if the property value differs from its default.
	''' </summary>
	''' <returns>Boolean indicating whether the value has changed.</returns>
	Protected Function ShouldSerializePreferredLabelSize() As Boolean
		Return Size.Empty <> Me._preferredLabelSize
	End Function

	''' <summary>
	''' Returns true if the property value differs from its default.
	''' </summary>
	''' <returns>Boolean indicating whether the value has changed.</returns>
	Protected Function ShouldSerializeMinimumCellSize() As Boolean
		Return Size.Empty <> Me._minimumCellSize
	End Function

	''' <summary>
	''' Returns true if the property value differs from its default.
	''' </summary>
	''' <returns>Boolean indicating whether the value has changed.</returns>
	Protected Function ShouldSerializePreferredCellSize() As Boolean
		Return Size.Empty <> Me._preferredCellSize
	End Function

	''' <summary>
	''' Returns true if the property value differs from its default.
	''' </summary>
	''' <returns>Boolean indicating whether the value has changed.</returns>
	Protected Function ShouldSerializeAllowCellSizing() As Boolean
		Return RowLayoutSizing.Default <> Me._allowCellSizing
	End Function

	''' <summary>
	''' Returns true if the property value differs from its default.
	''' </summary>
	''' <returns>Boolean indicating whether the value has changed.</returns>
	Protected Function ShouldSerializeAllowLabelSizing() As Boolean
		Return RowLayoutSizing.Default <> Me._allowLabelSizing
	End Function

	''' <summary>
	''' Returns true if the property value differs from its default.
	''' </summary>
	''' <returns>Boolean indicating whether the value has changed.</returns>
	Protected Function ShouldSerializeCellInsets() As Boolean

		' This reads the field rather than the property, so the check never creates insets.
		Return Me._cellInsets IsNot Nothing AndAlso Me._cellInsets.ShouldSerialize()

	End Function

	''' <summary>
	''' Returns true if the property value differs from its default.
	''' </summary>
	''' <returns>Boolean indicating whether the value has changed.</returns>
	Protected Function ShouldSerializeLabelInsets() As Boolean

		Return Me._labelInsets IsNot Nothing AndAlso Me._labelInsets.ShouldSerialize()

	End Function

#End Region ' ShouldSerialize Methods

	Protected Overrides Sub OnSubObjectPropChanged(ByVal propChange As PropChangeInfo)

		' The change is forwarded with the inner PropChangeInfo, so listeners see which insets
		' changed and what changed inside them. Changes from any other source are ignored
		' here.
		If propChange.Source Is Me._cellInsets Then
			Me.NotifyPropChange(PropertyIds.CellInsets, propChange)
		ElseIf propChange.Source Is Me._labelInsets Then
			Me.NotifyPropChange(PropertyIds.LabelInsets, propChange)
		End If

	End Sub

#Region "Public Methods"

	''' <summary>
	''' (Placeholder for documentation comments.)
	''' </summary>
	''' <param name="originX">(Placeholder for documentation) LDR_RowLayoutColumnInfo_P_OriginX</param>
	''' <param name="originY">(Placeholder for documentation) LDR_RowLayoutColumnInfo_P_OriginY</param>
	Public Sub Initialize(ByVal originX As Integer, ByVal originY As Integer)
		' Each argument goes through its own setter in turn. An invalid later argument throws
		' after the earlier values have already been stored and notified.
		Me.OriginX = originX
		Me.OriginY = originY
	End Sub

	''' <summary>
	''' (Placeholder for documentation comments.)
	''' </summary>
	''' <param name="originX">(Placeholder for documentation) LDR_RowLayoutColumnInfo_P_OriginX</param>
	''' <param name="originY">(Placeholder for documentation) LDR_RowLayoutColumnInfo_P_OriginY</param>
	''' <param name="spanX">(Placeholder for documentation) LDR_RowLayoutColumnInfo_P_SpanX</param>
	''' <param name="spanY">(Placeholder for documentation) LDR_RowLayoutColumnInfo_P_SpanY</param>
	Public Sub Initialize(ByVal originX As Integer, ByVal originY As Integer, ByVal spanX As Integer, ByVal spanY As Integer)

		' The spans are applied after the origins, so a bad span leaves the new origins in
		' place.
		Me.Initialize(originX, originY)
		Me.SpanX = spanX
		Me.SpanY = spanY

	End Sub

	''' <summary>
	''' (Placeholder for documentation comments.)
	''' </summary>
	''' <param name="originX">(Placeholder for documentation) LDR_RowLayoutColumnInfo_P_OriginX</param>
	''' <param name="originY">(Placeholder for documentation) LDR_RowLayoutColumnInfo_P_OriginY</param>
	''' <param name="spanX">(Placeholder for documentation) LDR_RowLayoutColumnInfo_P_SpanX</param>
	''' <param name="spanY">(Placeholder for documentation) LDR_RowLayoutColumnInfo_P_SpanY</param>
	''' <param name="preferredCellWidth">Preferred width, in pixels, of cell</param>
	''' <param name="preferredCellHeight">Preferred height, in pixels, of cell</param>
	Public Sub Initialize(ByVal originX As Integer, ByVal originY As Integer, ByVal spanX As Integer, ByVal spanY As Integer, ByVal preferredCellWidth As Integer, ByVal preferredCellHeight As Integer)

		Me.Initialize(originX, originY, spanX, spanY)
		Me.PreferredCellSize = New Size(preferredCellWidth, preferredCellHeight)

	End Sub

	''' <summary>
	''' (Placeholder for documentation comments.)
	''' </summary>
	''' <param name="originX">(Placeholder for documentation) LDR_RowLayoutColumnInfo_P_OriginX</param>
	''' <param name="originY">(Placeholder for documentation) LDR_RowLayoutColumnInfo_P_OriginY</param>
	''' <param name="spanX">(Placeholder for documentation) LDR_RowLayoutColumnInfo_P_SpanX</param>
	''' <param name="spanY">(Placeholder for documentation) LDR_RowLayoutColumnInfo_P_SpanY</param>
	''' <param name="labelPosition">(Placeholder for documentation) LDR_RowLayoutColumnInfo_P_LabelPosition</param>
	''' <param name="labelSpan">Span of column's label</param>
	Public Sub Initialize(ByVal originX As Integer, ByVal originY As Integer, ByVal spanX As Integer, ByVal spanY As Integer, ByVal labelPosition As LabelPosition, ByVal labelSpan As Integer)

		Me.Initialize(originX, originY, spanX, spanY)
		Me.LabelPosition = labelPosition
		Me.LabelSpan = labelSpan
	End Sub

	''' <summary>
	''' (Placeholder for documentation comments.)
	''' </summary>
	''' <param name="originX">(Placeholder for documentation) LDR_RowLayoutColumnInfo_P_OriginX</param>
	''' <param name="originY">(Placeholder for documentation) LDR_RowLayoutColumnInfo_P_OriginY</param>
	''' <param name="spanX">(Placeholder for documentation) LDR_RowLayoutColumnInfo_P_SpanX</param>
	''' <param name="spanY">(Placeholder for documentation) LDR_RowLayoutColumnInfo_P_SpanY</param>
	''' <param name="weightX">(Placeholder for documentation) LDR_RowLayoutColumnInfo_P_WeightX</param>
	''' <param name="weightY">(Placeholder for documentation) LDR_RowLayoutColumnInfo_P_WeightY</param>
	Public Sub Initialize(ByVal originX As Integer, ByVal originY As Integer, ByVal spanX As Integer, ByVal spanY As Integer, _
						  ByVal weightX As Single, ByVal weightY As Single)
		Me.Initialize(originX, originY, spanX, spanY)
		Me.WeightX = weightX
		Me.WeightY = weightY
	End Sub

	''' <summary>
	''' (Placeholder for documentation comments.)
	''' </summary>
	''' <param name="originX">(Placeholder for documentation) LDR_RowLayoutColumnInfo_P_OriginX</param>
	''' <param name="originY">(Placeholder for documentation) LDR_RowLayoutColumnInfo_P_OriginY</param>
	''' <param name="spanX">(Placeholder for documentation) LDR_RowLayoutColumnInfo_P_SpanX</param>
	''' <param name="spanY">(Placeholder for documentation) LDR_RowLayoutColumnInfo_P_SpanY</param>
	''' <param name="weightX">(Placeholder for documentation) LDR_RowLayoutColumnInfo_P_WeightX</param>
	''' <param name="weightY">(Placeholder for documentation) LDR_RowLayoutColumnInfo_P_WeightY</param>
	''' <param name="labelPosition">(Placeholder for documentation) LDR_RowLayoutColumnInfo_P_LabelPosition</param>
	''' <param name="labelSpan">Span of column's label</param>        
	Public Sub Initialize(ByVal originX As Integer, ByVal originY As Integer, ByVal spanX As Integer, ByVal spanY As Integer, _
						  ByVal weightX As Single, ByVal weightY As Single, ByVal labelPosition As LabelPosition, ByVal labelSpan As Integer)
		Me.Initialize(originX, originY, spanX, spanY, weightX, weightY)
		Me.LabelPosition = labelPosition
		Me.LabelSpan = labelSpan
	End Sub

	''' <summary>
	''' (Placeholder for documentation comments.)
	''' </summary>
	''' <param name="originX">(Placeholder for documentation) LDR_RowLayoutColumnInfo_P_OriginX</param>
	''' <param name="originY">(Placeholder for documentation) LDR_RowLayoutColumnInfo_P_OriginY</param>
	''' <param name="spanX">(Placeholder for documentation) LDR_RowLayoutColumnInfo_P_SpanX</param>
	''' <param name="spanY">(Placeholder for documentation) LDR_RowLayoutColumnInfo_P_SpanY</param>
	''' <param name="weightX">(Placeholder for documentation) LDR_RowLayoutColumnInfo_P_WeightX</param>
	''' <param name="weightY">(Placeholder for documentation) LDR_RowLayoutColumnInfo_P_WeightY</param>
	''' <param name="labelPosition">(Placeholder for documentation) LDR_RowLayoutColumnInfo_P_LabelPosition</param>
	''' <param name="labelSpan">Span of column's label</param>        
	''' <param name="preferredCellWidth">Preferred width, in pixels, of cell</param>
	''' <param name="preferredCellHeight">Preferred height, in pixels, of cell</param>
	''' <param name="preferredLabelWidth">Preferred width, in pixels, of label</param>
	''' <param name="preferredLabelHeight">Preferred height, in pixels, of label</param>        
	Public Sub Initialize(ByVal originX As Integer, ByVal originY As Integer, ByVal spanX As Integer, ByVal spanY As Integer, _
						  ByVal weightX As Single, ByVal weightY As Single, ByVal labelPosition As LabelPosition, ByVal labelSpan As Integer, _
						  ByVal preferredCellWidth As Integer, ByVal preferredCellHeight As Integer, _
						  ByVal preferredLabelWidth As Integer, ByVal preferredLabelHeight As Integer)
		Me.Initialize(originX, originY, spanX, spanY, weightX, weightY, labelPosition, labelSpan)
		Me.PreferredCellSize = New Size(preferredCellWidth, preferredCellHeight)
		Me.PreferredLabelSize = New Size(preferredLabelWidth, preferredLabelHeight)
	End Sub

	''' <summary>
	''' Resets the <see cref="RowLayoutColumnInfo.OriginX"/> property to its default value.
	''' </summary>        
	Public Sub ResetOriginX()
		Me.OriginX = CInt(-1)
	End Sub

	''' <summary>
	''' Resets the <see cref="RowLayoutColumnInfo.OriginY"/> property to its default value.
	''' </summary>
	Public Sub ResetOriginY()
		Me.OriginY = CInt(-1)
	End Sub

	''' <summary>
	''' Resets the <see cref="RowLayoutColumnInfo.SpanX"/> property to its default value.
	''' </summary>
	Public Sub ResetSpanX()
		' This passes the -2 marker through the SpanX setter, which is why that setter accepts
		' -2.
		Me.SpanX = RowLayoutColumnInfo.DEFAULT_SPAN
	End Sub

	''' <summary>
	''' Resets the <see cref="RowLayoutColumnInfo.SpanY"/> property to its default value.
	''' </summary>
	Public Sub ResetSpanY()
		Me.SpanY = RowLayoutColumnInfo.DEFAULT_SPAN
	End Sub

	''' <summary>
	''' Resets the <see cref="RowLayoutColumnInfo.WeightX"/> property to its default value.
	''' </summary>
	Public Sub ResetWeightX()
		Me.WeightX = 0.0F
	End Sub

	''' <summary>
	''' Resets the <see cref="RowLayoutColumnInfo.WeightY"/> property to its default value.
	''' </summary>
	Public Sub ResetWeightY()
		Me.WeightY = 0.0F
	End Sub

	''' <summary>
	''' Resets the <see cref="RowLayoutColumnInfo.LabelPosition"/> property to its default value.
	''' </summary>
	Public Sub ResetLabelPosition()
		Me.LabelPosition = LabelPosition.Default
	End Sub

	''' <summary>
	''' Resets the <see cref="RowLayoutColumnInfo.LabelSpan"/> property to its default value.
	''' </summary>
	Public Sub ResetLabelSpan()
		Me.LabelSpan = 1
	End Sub

	''' <summary>
	''' Resets the <see cref="RowLayoutColumnInfo.MinimumLabelSize"/> property to its default value.
	''' </summary>
	Public Sub ResetMinimumLabelSize()
		Me.MinimumLabelSize = Size.Empty
	End Sub

	''' <summary>
	''' Resets the <see cref="RowLayoutColumnInfo.PreferredLabelSize"/> property to its default value.
	''' </summary>
	Public Sub ResetPreferredLabelSize()
		Me.PreferredLabelSize = Size.Empty
	End Sub

	''' <summary>
	''' Resets the <see cref="RowLayoutColumnInfo.MinimumCellSize"/> property to its default value.
	''' </summary>
	Public Sub ResetMinimumCellSize()
		Me.MinimumCellSize = Size.Empty
	End Sub

	''' <summary>
	''' Resets the <see cref="RowLayoutColumnInfo.PreferredCellSize"/> property to its default value.
	''' </summary>
	Public Sub ResetPreferredCellSize()
		Me.PreferredCellSize = Size.Empty
	End Sub

	''' <summary>
	''' Resets the <see cref="RowLayoutColumnInfo.AllowCellSizing"/> property to its default value.
	''' </summary>
	Public Sub ResetAllowCellSizing()
		Me.AllowCellSizing = RowLayoutSizing.Default
	End Sub

	''' <summary>
	''' Resets the <see cref="RowLayoutColumnInfo.AllowLabelSizing"/> property to its default value.
	''' </summary>
	Public Sub ResetAllowLabelSizing()
		Me.AllowLabelSizing = RowLayoutSizing.Default
	End Sub

	''' <summary>
	''' Resets the cell insets.
	''' </summary>
	Public Sub ResetCellInsets()

		' A Nothing field means the insets were never created and are already at their
		' defaults, so nothing is allocated.
		If Me._cellInsets IsNot Nothing Then
			Me._cellInsets.Reset()
		End If

	End Sub

	''' <summary>
	''' Resets the label insets.
	''' </summary>
	Public Sub ResetLabelInsets()

		If Me._labelInsets IsNot Nothing Then
			Me._labelInsets.Reset()
		End If

	End Sub

	''' <summary>
	''' Returns true if any of the properties of this object differ from their defaults
	''' </summary>
	''' <returns>True if any property has changed</returns>
	Public Function ShouldSerialize() As Boolean

		' Insets count only when they have been created and changed. Every other setting is
		' compared with its constant default.
		Return Me.ShouldSerializeOriginX() _
				OrElse Me.ShouldSerializeOriginY() _
				OrElse Me.ShouldSerializeSpanX() _
				OrElse Me.ShouldSerializeSpanY() _
				OrElse Me.ShouldSerializeWeightX() _
				OrElse Me.ShouldSerializeWeightY() _
				OrElse Me.ShouldSerializeLabelPosition() _
				OrElse Me.ShouldSerializeLabelSpan() _
				OrElse Me.ShouldSerializeMinimumCellSize() _
				OrElse Me.ShouldSerializeMinimumLabelSize() _
				OrElse Me.ShouldSerializePreferredCellSize() _
				OrElse Me.ShouldSerializePreferredLabelSize() _
				OrElse Me.ShouldSerializeAllowCellSizing() _
				OrElse Me.ShouldSerializeAllowLabelSizing() _
				OrElse Me.ShouldSerializeCellInsets() _
				OrElse Me.ShouldSerializeLabelInsets()

	End Function

	''' <summary>
	''' Resets all of the properties of this object to their defaults
	''' </summary>
	Public Sub Reset()

		' Each reset goes through its public setter, so every value that actually changes
		' raises its own notification. Insets are reset only if they exist.
		Me.ResetOriginX()
		Me.ResetOriginY()
		Me.ResetSpanX()
		Me.ResetSpanY()
		Me.ResetWeightX()
		Me.ResetWeightY()
		Me.ResetLabelPosition()
		Me.ResetLabelSpan()
		Me.ResetMinimumCellSize()
		Me.ResetMinimumLabelSize()
		Me.ResetPreferredCellSize()
		Me.ResetPreferredLabelSize()
		Me.ResetAllowCellSizing()
		Me.ResetAllowLabelSizing()
		Me.ResetCellInsets()
		Me.ResetLabelInsets()

	End Sub

	' ISerialization method
	Private Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData

		' Only values whose ShouldSerialize method returns True are written below. The reading
		' constructor fills missing entries from Reset, so each ShouldSerialize test and its
		' Reset default must agree.
		Me.SerializeTag(info)
		' Use the band.GetSerializedColumnId to get the serialized column id for the column
		' object.
		' If column id is not null then serialize the id object.
		' If the column object is null then serialize the stored id, if any.
		If Me.Column IsNot Nothing Then

			' An id from the band wins. If the band returns none, nothing is written for
			' Column, even when a deserialized id is held, because the ElseIf runs only when
			' there is no column.
			Dim serializedColumnId As SerializedColumnID = Me.Column.Band.GetSerializedColumnId(Me.Column)

			If serializedColumnId IsNot Nothing Then
				Utils.SerializeProperty(info, "Column", serializedColumnId)
			End If

		ElseIf Me.serializedColumnId IsNot Nothing Then

			' If the column object was not bound when deserializing initially, it won't have a column.
			Utils.SerializeProperty(info, "Column", Me.serializedColumnId)
		End If

		If Me.ShouldSerializeLabelPosition Then
			Utils.SerializeProperty(info, "LabelPosition", Me._labelPosition)
		End If
		If Me.ShouldSerializeLabelSpan Then
			Utils.SerializeProperty(info, "LabelSpan", Me._labelSpan)
		End If
		If Me.ShouldSerializeMinimumCellSize Then
			Utils.SerializeProperty(info, "MinimumCellSize", Me._minimumCellSize)
		End If
		If Me.ShouldSerializeMinimumLabelSize Then
			Utils.SerializeProperty(info, "MinimumLabelSize", Me._minimumLabelSize)
		End If
		If Me.ShouldSerializeOriginX Then
			Utils.SerializeProperty(info, "OriginX", Me._originX)
		End If
		If Me.ShouldSerializeOriginY Then
			Utils.SerializeProperty(info, "OriginY", Me._originY)
		End If
		If Me.ShouldSerializePreferredCellSize Then
			Utils.SerializeProperty(info, "PreferredCellSize", Me._preferredCellSize)
		End If
		If Me.ShouldSerializePreferredLabelSize Then
			Utils.SerializeProperty(info, "PreferredLabelSize", Me._preferredLabelSize)
		End If
		If Me.ShouldSerializeSpanX Then
			Utils.SerializeProperty(info, "SpanX", Me._spanX)
		End If
		If Me.ShouldSerializeSpanY Then
			Utils.SerializeProperty(info, "SpanY", Me._spanY)
		End If
		If Me.ShouldSerializeWeightX Then
			Utils.SerializeProperty(info, "WeightX", Me._weightX)
		End If
		If Me.ShouldSerializeWeightY Then
			Utils.SerializeProperty(info, "WeightY", Me._weightY)
		End If
		If Me.ShouldSerializeAllowCellSizing Then
			Utils.SerializeProperty(info, "AllowCellSizing", Me._allowCellSizing)
		End If
		If Me.ShouldSerializeAllowLabelSizing Then
			Utils.SerializeProperty(info, "AllowLabelSizing", Me._allowLabelSizing)
		End If
		If Me.ShouldSerializeCellInsets Then
			Utils.SerializeProperty(info, "CellInsets", Me._cellInsets)
		End If
		If Me.ShouldSerializeLabelInsets Then
			Utils.SerializeProperty(info, "LabelInsets", Me._labelInsets)
		End If
	End Sub

#End Region

#Region "Layout Helpers"


	''' <summary>
	''' Refreshes the four resolved values only when the band's row layout cache version differs
	''' from the one last recorded, so repeated reads between layout passes cost one comparison.
	''' Without a column or band nothing is refreshed, and the cached values stay as they were
	''' (all zero on a new instance).
	''' </summary>
	Private Sub VerifyLayoutItemDimensions()

		Dim band As UltraGridBand = If(Me._column IsNot Nothing, Me._column.Band, Nothing)

		If band IsNot Nothing Then

			Dim layoutItemDimensions As GridBagLayoutItemDimensionsCollection = band.LayoutItemDimensions

			If Me.verifiedLayoutDimensionsVersion <> band.RowLayoutCacheVersion Then

				Me.verifiedLayoutDimensionsVersion = band.RowLayoutCacheVersion

				' Items the band's dimension collection does not hold fall back to the stored
				' fields, copied directly rather than through the property getters.
				If layoutItemDimensions.Exists(Me) Then

					Dim dimensions As GridBagLayoutItemDimensions = layoutItemDimensions(Me)
					Me.cachedOriginXResolved = dimensions.OriginX
					Me.cachedOriginYResolved = dimensions.OriginY
					Me.cachedSpanXResolved = dimensions.SpanX
					Me.cachedSpanYResolved = dimensions.SpanY

					' A Remainder or Relative span is reported one larger than the measured
					' span. For example, a measured SpanX of 3 with SpanX = Remainder gives
					' SpanXResolved = 4.
					If Me.SpanX = RowLayoutColumnInfo.Remainder OrElse RowLayoutColumnInfo.Relative = Me.SpanX Then

						Me.cachedSpanXResolved += 1

					End If

					If Me.SpanY = RowLayoutColumnInfo.Remainder OrElse RowLayoutColumnInfo.Relative = Me.SpanY Then

						Me.cachedSpanYResolved += 1

					End If

				Else

					Me.cachedOriginXResolved = Me._originX
					Me.cachedOriginYResolved = Me._originY
					Me.cachedSpanXResolved = Me._spanX
					Me.cachedSpanYResolved = Me._spanY

				End If

			End If
		End If
	End Sub

	''' <exclude/>
	Friend Property CachedItemRectCell() As Rectangle
		Get
			Return Me._cachedItemRectCell
		End Get
		Set(ByVal value As Rectangle)
			_cachedItemRectCell = value
		End Set
	End Property

	''' <exclude/>
	Friend Property CachedItemRectHeader() As Rectangle
		Get
			Return Me._cachedItemRectHeader
		End Get
		Set(ByVal value As Rectangle)
			_cachedItemRectHeader = value
		End Set
	End Property

	''' <exclude/>
	Friend ReadOnly Property CachedHeaderRect() As Rectangle
		Get
			' With headers in their own area, only the header rectangle counts. Otherwise it
			' is the union of the cell and header rectangles.
			If Me.Column.Band.AreColumnHeadersInSeparateLayoutArea Then
				Return Me.CachedItemRectHeader
			End If

			Return Rectangle.Union(Me.CachedItemRectCell, Me.CachedItemRectHeader)
		End Get
	End Property

	''' <exclude/>
	Friend Property CachedOverallCellRect() As Rectangle
		Get
			' The getter includes the header when a label is shown, but the setter writes only
			' the cell rectangle. Reading back after a set can therefore give a larger
			' rectangle.
			If LabelPosition.None <> Me.LabelPositionResolved Then

				Return Rectangle.FromLTRB( _
					Math.Min(Me._cachedItemRectCell.Left, Me._cachedItemRectHeader.Left), _
					Math.Min(Me._cachedItemRectCell.Top, Me._cachedItemRectHeader.Top), _
					Math.Max(Me._cachedItemRectCell.Right, Me._cachedItemRectHeader.Right), _
					Math.Max(Me._cachedItemRectCell.Bottom, Me._cachedItemRectHeader.Bottom))

			End If

			Return Me._cachedItemRectCell

		End Get
		Set(ByVal value As Rectangle)
			_cachedItemRectCell = value
		End Set
	End Property

	''' <summary>
	''' Initializes this instance using instance settings from the passed-in instance.
	''' </summary>
	Friend Sub InitializeFrom(ByVal source As RowLayoutColumnInfo)
		' Nothing resets every setting. Otherwise the fields below are copied directly,
		' bypassing the setters, so no validation runs and no change notification is raised
		' for them.
		If source Is Nothing Then
			Me.Reset()
			Return
		End If

		Me._labelPosition = source._labelPosition
		Me._labelSpan = source._labelSpan
		Me._minimumCellSize = source._minimumCellSize
		Me._minimumLabelSize = source._minimumLabelSize
		Me._preferredCellSize = source._preferredCellSize
		Me._preferredLabelSize = source._preferredLabelSize
		Me._originX = source._originX
		Me._originY = source._originY
		Me._spanX = source._spanX
		Me._spanY = source._spanY
		Me._weightX = source._weightX
		Me._weightY = source._weightY
		Me._allowCellSizing = source._allowCellSizing
		Me._allowLabelSizing = source._allowLabelSizing
		' Insets are copied only when the source's insets differ from their defaults.
		' Otherwise this instance's insets are reset to their defaults. Reading CellInsets here
		' creates and hooks the target's insets when needed.
		If source.ShouldSerializeCellInsets Then
			Me.CellInsets.CopyFrom(source._cellInsets)
		Else
			Me.ResetCellInsets()
		End If
		If source.ShouldSerializeLabelInsets Then
			Me.LabelInsets.CopyFrom(source._labelInsets)
		Else
			Me.ResetLabelInsets()
		End If

		' Change the verified version so that the resolved values are fetched again
		' with the new constraint settings.
		Me.verifiedLayoutDimensionsVersion -= 1

	End Sub

	''' <exclude/>
	Friend Function CanInitializeFrom(ByVal rowLayoutColumnInfo As RowLayoutColumnInfo) As Boolean
		' The argument must not be Nothing; its fields are read without a check.
		Dim sourceCol As UltraGridColumn = rowLayoutColumnInfo._column
		Dim targetCol As UltraGridColumn = Me.Column

		' If the source column isn't bound yet, then we will be dealing 
		' with unbound columns which if we try to match up by columns then we will mistakenly end 
		' up matching up two completely different columns. The code below handles the issue by 
		' appropriately handling that case.
		' 
		If sourceCol Is Nothing AndAlso targetCol IsNot Nothing AndAlso targetCol.Band IsNot Nothing Then
			' Lookup order for an unattached source is its stored column id, then its key,
			' then its unbound index. Only the first available kind is tried.
			If rowLayoutColumnInfo.serializedColumnId IsNot Nothing Then
				sourceCol = targetCol.Band.GetMatchingColumn(rowLayoutColumnInfo.serializedColumnId)
			ElseIf rowLayoutColumnInfo.Key IsNot Nothing AndAlso rowLayoutColumnInfo.Key.Length > 0 AndAlso targetCol.Band.Columns.Exists(rowLayoutColumnInfo.Key) Then
				sourceCol = targetCol.Band.Columns(rowLayoutColumnInfo.Key)
			ElseIf rowLayoutColumnInfo.serializedUnboundColumnIndex >= 0 Then
				' Unbound indexes are stored relative to the first unbound column. A stored
				' index of 1 with 5 bound columns maps to Columns(6); an out-of-range result
				' leaves no source column.
				Dim index As Integer = rowLayoutColumnInfo.serializedUnboundColumnIndex + targetCol.Band.Columns.BoundColumnsCount
				If index >= 0 AndAlso index < targetCol.Band.Columns.Count Then
					sourceCol = targetCol.Band.Columns(index)
				End If
			End If
		End If

		' This also returns True when both columns are Nothing.
		If targetCol Is sourceCol Then
			Return True
		End If


		' The key comparison is ordinal and case-sensitive, as String.Equals(String) is.
		If sourceCol IsNot Nothing AndAlso targetCol IsNot Nothing AndAlso sourceCol.Key IsNot Nothing AndAlso sourceCol.Key.Equals(targetCol.Key) Then

			Return True

		End If

		Return False
	End Function

#End Region ' Layout Helpers

#Region "IGridBagConstraint Explicit Implementation"

	''' <summary>
	''' Anchor and fill are fixed for every column and are not settable on this object.
	''' </summary>
	Private ReadOnly Property gridBagConstraint_Anchor() As AnchorType Implements IGridBagConstraint.Anchor
		Get
			Return AnchorType.Center
		End Get
	End Property

	Private ReadOnly Property gridBagConstraint_Fill() As FillType Implements IGridBagConstraint.Fill
		Get
			Return FillType.Both
		End Get
	End Property

	''' <summary>
	''' Always the shared empty instance, so CellInsets and LabelInsets are not given to the
	''' grid-bag layout through this interface.
	''' </summary>
	Private ReadOnly Property gridBagConstraint_Insets() As Insets Implements IGridBagConstraint.Insets
		Get
			Return RowLayoutColumnInfo.emptyInsets
		End Get
	End Property

	Private ReadOnly Property gridBagConstraint_OriginX() As Integer Implements IGridBagConstraint.OriginX
		Get
			Return Me.OriginX
		End Get
	End Property

	Private ReadOnly Property gridBagConstraint_OriginY() As Integer Implements IGridBagConstraint.OriginY
		Get
			Return Me.OriginY
		End Get
	End Property

	''' <summary>
	''' This goes through the public getter, so the layout sees 2 rather than the -2 default
	''' marker.
	''' </summary>
	Private ReadOnly Property gridBagConstraint_SpanX() As Integer Implements IGridBagConstraint.SpanX
		Get
			Return Me.SpanX
		End Get
	End Property

	Private ReadOnly Property gridBagConstraint_SpanY() As Integer Implements IGridBagConstraint.SpanY
		Get
			Return Me.SpanY
		End Get
	End Property

	Private ReadOnly Property gridBagConstraint_WeightX() As Single Implements IGridBagConstraint.WeightX
		Get
			Return Me.WeightX
		End Get
	End Property

	Private ReadOnly Property gridBagConstraint_WeightY() As Single Implements IGridBagConstraint.WeightY
		Get
			Return Me.WeightY
		End Get
	End Property

	''' <summary>
	''' One instance shared by every item and every caller of GetItemInsetsHelper. Changing it
	''' would change the insets seen for all of them.
	''' </summary>
	Private Shared emptyInsets As New Insets

#End Region

#Region "ILayoutItem Explicit Implementation"

#Region "PreferredSize"

	''' <summary>
	''' Preferred and minimum sizes are both zero, so this object adds no size of its own to the
	''' layout.
	''' </summary>
	Private ReadOnly Property layoutItem_PreferredSize() As System.Drawing.Size Implements ILayoutItem.PreferredSize
		Get
			Return New Size(0, 0)
		End Get
	End Property

#End Region 'PreferredSize

#Region "MinimumSize"

	Private ReadOnly Property layoutItem_MinimumSize() As System.Drawing.Size Implements ILayoutItem.MinimumSize
		Get
			Return New Size(0, 0)
		End Get
	End Property

#End Region 'MinimumSize

#Region "IsVisible"

	Private ReadOnly Property layoutItem_IsVisible() As System.Boolean Implements ILayoutItem.IsVisible
		Get
			' This requires an attached column.
			Return Me.Column.IsVisibleInLayout
		End Get
	End Property

#End Region 'IsVisible

#End Region

	''' <summary>
	''' Class that provides a default implementation of <see cref="RowLayoutColumnInfo"/> type converter
	''' </summary>
	''' <remarks>
	''' <p class="body">The RowLayoutColumnInfoTypeConverter is used by the RowLayoutColumnInfo class
	''' to convert a <b>RowLayoutColumnInfo</b> object to and from other representations. This type converter
	''' class is associated with <b>RowLayoutColumnInfo</b> object through the <see cref="System.ComponentModel.TypeConverterAttribute"/>.</p>
	''' </remarks>
	''' <seealso cref="RowLayoutColumnInfo"/>
	Public NotInheritable Class RowLayoutColumnInfoTypeConverter
		Inherits ExpandableObjectConverter

		''' <summary>
		''' Determines if RowLayoutColumnInfo can convert to the specified type.
		''' </summary>
		''' <param name="context">Format context</param>
		''' <param name="destinationType">Type to convert to.</param>
		''' <returns>True if RowLayoutColumnInfo can convert to destination type.</returns>
		Public Overrides Function CanConvertTo(ByVal context As ITypeDescriptorContext, ByVal destinationType As Type) As Boolean
			If destinationType Is GetType(InstanceDescriptor) Then
				Return True
			End If
			Return MyBase.CanConvertTo(context, destinationType)
		End Function

		''' <summary>
		''' Gets Instance Descriptor for the given constraint.
		''' </summary>
		''' <param name="context">Format context</param>
		''' <param name="culture">Current culture.</param>
		''' <param name="value">Object to convert.</param>
		''' <param name="destinationType">Type to convert to.</param>
		''' <returns>The converted object.</returns>
		Public Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal value As Object, ByVal destinationType As Type) As Object
			If destinationType Is Nothing Then
				Throw New ArgumentNullException("destinationType")
			End If

			If destinationType Is GetType(InstanceDescriptor) AndAlso TypeOf (value) Is RowLayoutColumnInfo Then
				Dim info As RowLayoutColumnInfo = CType(value, RowLayoutColumnInfo)

				' Designer-generated code recreates the object through the (String, Integer)
				' constructor. That constructor is hidden from the editor but must stay public
				' so the generated code can call it.
				Dim ctor As ConstructorInfo = GetType(RowLayoutColumnInfo).GetConstructor(New Type() {GetType(String), GetType(Integer)})
				If ctor IsNot Nothing Then
					Dim column As UltraGridColumn = info._column
					Dim unboundIndex As Integer = -1
					' Bound columns get -1. Unbound columns store their position after the
					' bound ones: Index 7 with 5 bound columns gives 2. CanInitializeFrom adds
					' the bound count back.
					If column IsNot Nothing AndAlso column.Band IsNot Nothing AndAlso column.Band.Columns IsNot Nothing AndAlso Not column.IsBound Then
						unboundIndex = column.Index - column.Band.Columns.BoundColumnsCount
					End If

					' Passing isComplete as False tells the serializer the constructor call
					' alone does not restore the state, so assignments for non-default
					' properties are still emitted after it.
					Return New InstanceDescriptor(ctor, New Object() {info.Key, unboundIndex}, False)
				End If
			End If

			Return MyBase.ConvertTo(context, culture, value, destinationType)
		End Function
	End Class


End Class

#End Region ' RowLayoutColumnInfo
