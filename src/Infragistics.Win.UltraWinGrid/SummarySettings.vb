#Region "Namespaces"

Imports System.ComponentModel
Imports Microsoft.Win32
Imports System.Runtime.Serialization

Imports Infragistics.Win
Imports Infragistics.Shared
Imports Infragistics.Shared.Serialization

Imports System.Drawing.Design
Imports System.Security.Permissions
#End Region

#Region "SummarySettings Class"

''' <summary>
''' Contains settings for the UltraGridBand.Summaries collection
''' </summary>
<Serializable()> _
Public Class SummarySettings
	Inherits Infragistics.Shared.KeyedSubObjectBase
	Implements System.Runtime.Serialization.ISerializable

#Region "Membership"
	Private m_summaryType As SummaryType
	Private m_parentCollection As SummarySettingsCollection = Nothing
	Private m_appearanceHolder As AppearanceHolder = Nothing
	Private m_hidden As Boolean = False
	Private m_displayInGroupBy As Boolean = True
	Private m_sourceColumn As UltraGridColumn = Nothing
	Private m_customSummaryCalculator As ICustomSummaryCalculator = Nothing
	Private m_displayFormat As String = Nothing
	Private m_summaryPosition As SummaryPosition = UltraWinGrid.SummaryPosition.UseSummaryPositionColumn
	Private m_summaryPositionColumn As UltraGridColumn = Nothing
	Private m_lines As Integer = 1
	Private m_summaryCalculationsVersion As Integer = 0

#End Region

#Region "constructor"

	Friend Sub New(ByVal parent As SummarySettingsCollection, _
				   ByVal sumType As SummaryType, _
				   ByVal calculator As ICustomSummaryCalculator, _
				   ByVal column As UltraGridColumn, _
				   ByVal position As SummaryPosition, _
				   ByVal positionColumn As UltraGridColumn)

		' A summary with no key goes through the same validation as a keyed one.
		Me.Initialize(parent, _
					  sumType, _
					  calculator, _
					  column, _
					  position, _
					  positionColumn)
	End Sub
	Friend Sub New(ByVal keyValue As String, _
				   ByVal parent As SummarySettingsCollection, _
				   ByVal sumType As SummaryType, _
				   ByVal calculator As ICustomSummaryCalculator, _
				   ByVal column As UltraGridColumn, _
				   ByVal position As SummaryPosition, _
				   ByVal positionColumn As UltraGridColumn)
		MyBase.New(keyValue)
		Me.Initialize(parent, _
					   sumType, _
					   calculator, _
					   column, _
					   position, _
					   positionColumn)
	End Sub

	''' <summary>
	''' Deserialization fills only what the stream holds; every field is first reset to its
	''' normal default so absent entries keep those defaults. Columns are not rebuilt here. Only
	''' their serialized ids and band key/index are kept, and the column fields stay Nothing.
	''' </summary>
	Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, _
					  ByVal context As System.Runtime.Serialization.StreamingContext)

		Me.m_parentCollection = Nothing
		Me.m_appearanceHolder = Nothing
		Me.m_hidden = False
		Me.m_displayInGroupBy = True
		Me.m_sourceColumn = Nothing
		Me.m_customSummaryCalculator = Nothing
		Me.m_displayFormat = Nothing
		Me.m_summaryPosition = UltraWinGrid.SummaryPosition.UseSummaryPositionColumn
		Me.m_summaryPositionColumn = Nothing
		Me.m_lines = 1
		Me.m_summaryCalculationsVersion = 0
		Me.serializedSourceColumnId = Nothing
		Me.serializedSummaryPositionColumnId = Nothing
		Me.serializedSourceColumnBandKey = Nothing
		Me.serializedSourceColumnBandIndex = -1

		' Names the switch does not know are ignored, so extra entries in the stream do no
		' harm.
		Dim entry As SerializationEntry
		Dim infoEnum As SerializationInfoEnumerator = info.GetEnumerator()

		Do While infoEnum.MoveNext
			entry = infoEnum.Current

			Select Case entry.Name

				Case "Tag"
					Me.DeserializeTag(entry)
					Exit Select
				Case "Key"
					Me.Key = DirectCast(Utils.DeserializeProperty(entry, GetType(System.String), Me.Key), String)
					Exit Select
				Case "Hidden"
					Me.m_hidden = DirectCast(Utils.DeserializeProperty(entry, GetType(System.Boolean), Me.m_hidden), Boolean)
					Exit Select
				Case "DisplayFormat"
					Me.m_displayFormat = DirectCast(Utils.DeserializeProperty(entry, GetType(System.String), Me.m_displayFormat), String)
					Exit Select
				Case "Lines"
					Me.m_lines = DirectCast(Utils.DeserializeProperty(entry, GetType(System.Int32), Me.m_lines), Integer)
					Exit Select
				Case "SummaryPosition"
					Me.m_summaryPosition = DirectCast(Utils.DeserializeProperty(entry, GetType(SummaryPosition), Me.m_summaryPosition), SummaryPosition)
					Exit Select
				Case "AppearanceHolder"
					' A missing appearance leaves the holder Nothing; the Appearance getter
					' later creates and hooks one.
					Me.m_appearanceHolder = DirectCast(Utils.DeserializeProperty(entry, GetType(AppearanceHolder), Nothing), AppearanceHolder)
					If Me.m_appearanceHolder IsNot Nothing Then
						AddHandler Me.m_appearanceHolder.SubObjectPropChanged, MyBase.SubObjectPropChangeHandler
					End If
					Exit Select
				Case "SummaryType"
					Me.m_summaryType = DirectCast(Utils.DeserializeProperty(entry, GetType(SummaryType), Me.m_summaryType), SummaryType)
					Exit Select
				Case "SourceColumn"
					Me.serializedSourceColumnId = DirectCast(Utils.DeserializeProperty(entry, GetType(SerializedColumnID), Nothing), SerializedColumnID)
					Exit Select
				Case "SummaryPositionColumn"
					Me.serializedSummaryPositionColumnId = DirectCast(Utils.DeserializeProperty(entry, GetType(SerializedColumnID), Nothing), SerializedColumnID)
					Exit Select
				Case "SourceColumnBandKey"
					Me.serializedSourceColumnBandKey = DirectCast(Utils.DeserializeProperty(entry, GetType(System.String), Me.serializedSourceColumnBandKey), String)
					Exit Select
				Case "SourceColumnBandIndex"
					Me.serializedSourceColumnBandIndex = DirectCast(Utils.DeserializeProperty(entry, GetType(System.Int32), Me.serializedSourceColumnBandIndex), Integer)
					Exit Select

				Case "DisplayInGroupBy"
					' A missing or unreadable entry falls back to True, the same default the
					' property has.
					Me.m_displayInGroupBy = DirectCast(Utils.DeserializeProperty(entry, GetType(System.Boolean), True), Boolean)
					Exit Select

			End Select
		Loop
	End Sub

	''' <summary>
	''' Every check runs before any field is assigned, so a thrown exception leaves the object
	''' unchanged. A Custom type requires a calculator. The column must be in the parent's band
	''' or a descendant band, and that check is skipped when the parent has no band.
	''' positionColumn may be Nothing and is not checked here.
	''' </summary>
	Friend Sub Initialize(ByVal parent As SummarySettingsCollection, _
			   ByVal sumType As SummaryType, _
			   ByVal calculator As ICustomSummaryCalculator, _
			   ByVal column As UltraGridColumn, _
			   ByVal position As SummaryPosition, _
			   ByVal positionColumn As UltraGridColumn)

		If parent Is Nothing Then
			Throw New ArgumentNullException(SR.GetString("LE_ArgumentNullException_43"), SR.GetString("LE_ArgumentNullException_347"))
		End If

		If Not System.Enum.IsDefined(GetType(SummaryType), sumType) Then
			Throw New InvalidEnumArgumentException(SR.GetString("LE_ArgumentException_348"), CInt(sumType), GetType(SummaryType))
		End If

		If Not System.Enum.IsDefined(GetType(SummaryPosition), position) Then
			Throw New InvalidEnumArgumentException(SR.GetString("LE_ArgumentException_349"), CInt(position), GetType(SummaryPosition))
		End If

		If UltraWinGrid.SummaryType.Custom = sumType Then
			If calculator Is Nothing Then
				Throw New ArgumentException(SR.GetString("LE_ArgumentException_350"), SR.GetString("LE_ArgumentException_351"))
			End If
		End If

		If column Is Nothing Then
			Throw New ArgumentNullException(SR.GetString("LE_ArgumentNullException_352"), SR.GetString("LE_ArgumentNullException_103"))
		End If

		If Not parent.Band Is Nothing Then
			If column.Band IsNot parent.Band AndAlso Not column.Band.IsDescendantOfBand(parent.Band) Then
				Throw New ArgumentNullException(SR.GetString("LE_ArgumentNullException_352"), SR.GetString("LE_ArgumentNullException_353"))
			End If
		End If

		Me.m_parentCollection = parent
		Me.m_summaryType = sumType
		Me.m_customSummaryCalculator = calculator
		Me.m_sourceColumn = column
		Me.m_summaryPosition = position
		Me.m_summaryPositionColumn = positionColumn

	End Sub

#End Region

#Region "GetObjectData"

	Private Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData

		Me.SerializeTag(info)

		If Me.ShouldSerializeKey() Then
			Utils.SerializeProperty(info, "Key", Me.Key)
		End If

		If Me.ShouldSerializeHidden() Then
			Utils.SerializeProperty(info, "Hidden", Me.Hidden)
		End If

		If Me.ShouldSerializeDisplayFormat() Then
			Utils.SerializeProperty(info, "DisplayFormat", Me.DisplayFormat)
		End If

		If Me.ShouldSerializeLines() Then
			Utils.SerializeProperty(info, "Lines", Me.Lines)
		End If

		If Me.ShouldSerializeSummaryPosition() Then
			Utils.SerializeProperty(info, "SummaryPosition", Me.SummaryPosition)
		End If

		If Me.ShouldSerializeDisplayInGroupBy() Then
			Utils.SerializeProperty(info, "DisplayInGroupBy", Me.m_displayInGroupBy)
		End If

		If Me.ShouldSerializeAppearance() Then
			Utils.SerializeProperty(info, "AppearanceHolder", Me.m_appearanceHolder)
		End If

		' SummaryType is always written; the other values are skipped while they equal their
		' defaults.
		Utils.SerializeProperty(info, "SummaryType", Me.SummaryType)

		' If we have the serialized id of column and band 
		' pass it to the Utils.SerializeProperty
		If Not Me.serializedSourceColumnId Is Nothing AndAlso Not Me.serializedSourceColumnBandKey Is Nothing Then
			Utils.SerializeProperty(info, "SourceColumn", Me.serializedSourceColumnId)
			Utils.SerializeProperty(info, "SourceColumnBandKey", Me.serializedSourceColumnBandKey)
		End If

		' A live source column is written only when its band has a key and yields an id. The
		' band index is stored alongside it.
		If Not (Not Me.serializedSourceColumnId Is Nothing AndAlso Not Me.serializedSourceColumnBandKey Is Nothing) AndAlso _
			Me.SourceColumn IsNot Nothing AndAlso Me.SourceColumn.Band IsNot Nothing AndAlso Me.SourceColumn.Band.Key IsNot Nothing Then

			Dim id As SerializedColumnID = Me.SourceColumn.Band.GetSerializedColumnId(Me.SourceColumn)

			If id IsNot Nothing Then
				Utils.SerializeProperty(info, "SourceColumn", id)
				Utils.SerializeProperty(info, "SourceColumnBandKey", Me.SourceColumn.Band.Key)
				Utils.SerializeProperty(info, "SourceColumnBandIndex", Me.SourceColumn.Band.Index)
			End If
		End If

		' A stored position column id takes priority. Otherwise the live column is written
		' only when it belongs to this summary's own band.
		If Not Me.serializedSummaryPositionColumnId Is Nothing Then
			Utils.SerializeProperty(info, "SummaryPositionColumn", Me.serializedSummaryPositionColumnId)
		ElseIf Me.ShouldSerializeSummaryPositionColumn() AndAlso Me.SummaryPositionColumn.Band Is Me.Band AndAlso Not Me.Band Is Nothing Then
			Dim id As SerializedColumnID = Me.Band.GetSerializedColumnId(Me.SummaryPositionColumn)
			If Not id Is Nothing Then
				Utils.SerializeProperty(info, "SummaryPositionColumn", id)
			End If
		End If

	End Sub



#End Region

#Region "public Properties"

	''' <summary>
	''' Gets or sets the summary operation that is performed for this summary.
	''' </summary>
	Public Property SummaryType() As SummaryType

		Get
			Return Me.m_summaryType
		End Get

		Set(ByVal Value As SummaryType)

			If Me.m_summaryType <> Value Then

				If Not System.Enum.IsDefined(GetType(SummaryType), Value) Then
					Throw New InvalidEnumArgumentException(SR.GetString("LE_ArgumentException_348"), CInt(Value), GetType(SummaryType))
				End If

				Me.m_summaryType = Value

				Me.BumpSummaryCalculationsVersion()
				Me.NotifyPropChange(PropertyIds.SummaryType, Nothing)

			End If

		End Set

	End Property

	''' <summary>
	''' Gets or sets the <see cref="UltraWinGrid.ICustomSummaryCalculator"/> object used to calculate a summary value when the <see cref="UltraWinGrid.SummaryType"/> property is set to 'Custom'.
	''' </summary>
	''' <value>An <see cref="UltraWinGrid.ICustomSummaryCalculator"/> object that is used to calculate a summary value when the <see cref="UltraWinGrid.SummaryType"/> property is set to 'Custom'.</value>
	Public Property CustomSummaryCalculator() As UltraWinGrid.ICustomSummaryCalculator
		Get
			Return Me.m_customSummaryCalculator
		End Get
		Set(ByVal value As UltraWinGrid.ICustomSummaryCalculator)

			If Not Me.m_customSummaryCalculator Is value Then

				Me.m_customSummaryCalculator = value

				' Bump the version to make sure we re-calculate
				' the summaries.
				If UltraWinGrid.SummaryType.Custom = Me.SummaryType Then
					Me.BumpSummaryCalculationsVersion()
				End If

				Me.NotifyPropChange(PropertyIds.CustomSummaryCalculator, Nothing)
			End If
		End Set
	End Property

	''' <summary>
	''' Gets or sets the <see cref="UltraWinGrid.UltraGridColumn"/> whose values will be used to calculate the summary value.
	''' </summary>
	Public Property SourceColumn() As UltraWinGrid.UltraGridColumn

		Get
			Return Me.m_sourceColumn
		End Get

		Set(ByVal value As UltraWinGrid.UltraGridColumn)

			' A column from this band or any descendant band is accepted. Nothing is accepted
			' without a check, and so is any column while there is no band.
			If Not Me.m_sourceColumn Is value Then
				If Not Me.Band Is Nothing AndAlso value IsNot Nothing Then
					If value.Band IsNot Me.Band AndAlso Not value.Band.IsDescendantOfBand(Me.Band) Then
						Throw New ArgumentNullException(SR.GetString("LE_ArgumentNullException_352"), SR.GetString("LE_ArgumentNullException_353"))
					End If
				End If

				Me.m_sourceColumn = value

				' Bump the version so that the summaries get re-calculated.
				Me.BumpSummaryCalculationsVersion()

				Me.NotifyPropChange(PropertyIds.SourceColumn, Nothing)
			End If
		End Set

	End Property

	''' <summary>
	''' Gets or sets a format string that controls the appearance of summary values.
	''' </summary>
	''' <value>
	''' <p class="body">The property can be set to any valid format string. See To display custom formats 
	''' in the grid's display area.</p>
	''' </value>
	''' <remarks><p class="body">This property can be used to control the way summary values are displayed within the 
	''' summary region. It can be set to any valid format string. The Microsoft .NET Framework provides a 
	''' mechanism for creating custom format strings which can be used to control the appearance of any 
	''' value- including summaries. See To display custom formats 
	''' in the grid's display area for more information on customizing the appearance of values.</p>
	''' <p class="note"><b>Note: </b>When formatting summaries, the values are displayed within a string 
	''' in which the '{0}' placeholder text represents the actual value of the summary. This makes it 
	''' possible to add prefix and suffix text to the value. For example the following code contains 
	''' a format string that displays the value of a summary with a customized message:</p>
	''' <example>
	''' <code language="vb">
	''' Me.UltraGrid1.Summaries(0).DisplayFormat = "Customer Total: ${0}"
	''' </code>
	''' </example>
	''' <p><b>C#</b></p>
	''' <example>
	''' <code language="c#">
	''' this.ultraGrid1.Summaries[0].DisplayFormat = "Customer Total: ${0}";
	''' </code>
	''' </example>
	''' </remarks>
	Public Property DisplayFormat() As String

		Get
			Return Me.m_displayFormat
		End Get

		Set(ByVal Value As String)

			If Not String.Equals(Me.m_displayFormat, Value) Then

				Dim notify As Boolean = True

				If Not Me.m_displayFormat Is Nothing AndAlso Not Value Is Nothing Then
					notify = Not Me.m_displayFormat.Equals(Value)
				End If

				Me.m_displayFormat = Value

				If notify Then
					Me.NotifyPropChange(PropertyIds.DisplayFormat, Nothing)
				End If
			End If

		End Set

	End Property

	''' <summary>
	''' Determines how many lines must be reserved for displaying the summary.
	''' </summary>
	''' <remarks>
	''' <p class="body">This property is particularly useful for summaries with a SummaryPosition of 'Root'. Since root level 
	''' summaries are laid out based on the number of visible bands, the summary rows appear evenly spaced. If the summary 
	''' regions associated with another band contain more than one summary, the summary rows related to a single band will 
	''' no longer be evenly spaced. Setting the Lines value can be used to insert blank lines to adjust the layout back to a 
	''' state where the visible summary rows align neatly beneath each visible band.</p>
	''' </remarks>
	Public Property Lines() As Integer
		Get
			Return Me.m_lines
		End Get
		Set(ByVal Value As Integer)
			' Only 1 through 9 are accepted; 0 and 10 both throw.
			If Value < 1 OrElse Value >= 10 Then
				Throw New ArgumentOutOfRangeException(SR.GetString("LE_ArgumentOutOfRangeException_354"), _
					Value, SR.GetString("LE_ArgumentOutOfRangeException_355"))

			End If

			If Me.m_lines <> Value Then
				Me.m_lines = Value
				Me.NotifyPropChange(PropertyIds.Lines)
			End If
		End Set

	End Property

	Public Property DisplayInGroupBy() As Boolean
		Get
			Return Me.m_displayInGroupBy
		End Get
		Set(ByVal Value As Boolean)
			If Me.m_displayInGroupBy <> Value Then
				Me.m_displayInGroupBy = Value
				Me.NotifyPropChange(PropertyIds.DisplayInGroupBy, Nothing)
			End If
		End Set
	End Property

	''' <summary>
	''' Determines where summary values are displayed.
	''' </summary>
	Public Property SummaryPosition() As SummaryPosition
		Get
			Return Me.m_summaryPosition
		End Get
		Set(ByVal Value As SummaryPosition)
			If Me.m_summaryPosition <> Value Then
				If Not System.Enum.IsDefined(GetType(SummaryPosition), Value) Then
					Throw New InvalidEnumArgumentException(SR.GetString("LE_ArgumentException_349"), CInt(Value), GetType(SummaryPosition))
				End If

				Me.m_summaryPosition = Value
				Me.NotifyPropChange(PropertyIds.SummaryPosition, Nothing)
			End If
		End Set
	End Property

	''' <summary>
	''' Determines the column that a summary is aligned with. Setting this property to null indicates that the column 
	''' reserves no space for the summary- even if it is visible.
	''' </summary>
	''' <remarks>
	''' <p class="body">This property is ignored for summaries in which the SummaryPosition property is not set to UseSummaryPositionColumn.</p>
	''' </remarks>
	Public Property SummaryPositionColumn() As UltraGridColumn
		Get
			Return Me.m_summaryPositionColumn
		End Get
		Set(ByVal Value As UltraGridColumn)
			If Me.m_summaryPositionColumn IsNot Value Then
				' Unlike SourceColumn, the position column must be in this band's own Columns;
				' descendant bands are not allowed.
				If Value IsNot Nothing AndAlso Me.Band.Columns.Contains(Value) = False Then
					Throw New ArgumentException(SR.GetString("LE_ArgumentException_356"), SR.GetString("LE_ArgumentException_357"))
				End If

				Me.m_summaryPositionColumn = Value
				Me.NotifyPropChange(PropertyIds.SummaryPositionColumn, Nothing)
			End If
		End Set
	End Property

	''' <summary>
	''' Determines the hidden state of the summary.
	''' </summary>
	''' <remarks>
	''' <p class="body">The hidden state of a summary determines whether or not it will be displayed. Even if a summary's Hidden 
	''' property is set to False the summary will be hidden in a variety of circumstances. For example, if the summary is positioned relative 
	''' to a column ; if the column is not visible the summary will be considered invisible even if its Hidden property is False.</p>
	''' </remarks>
	Public Property Hidden() As Boolean
		Get
			' With UseSummaryPositionColumn, the getter reports True whenever there is no
			' resolved position column or that column is hidden, whatever m_hidden holds. The
			' setter and m_hidden are not affected by this.
			If UltraWinGrid.SummaryPosition.UseSummaryPositionColumn = Me.SummaryPosition Then
				Dim column As UltraGridColumn = Me.SummaryPositionColumnResolved

				If column Is Nothing OrElse column.Hidden Then
					Return True
				End If
			End If

			Return Me.m_hidden
		End Get
		Set(ByVal Value As Boolean)
			If Me.m_hidden <> Value Then
				Me.m_hidden = Value
				Me.NotifyPropChange(PropertyIds.Hidden, Nothing)
			End If
		End Set
	End Property

#Region "Appearance"

	''' <summary>
	''' Controls the Appearance of this summary.
	''' </summary>
	''' <remarks>
	''' <p class="body">The Appearance of the summary region can be set using this property. The properties of the appearance object are used to control 
	''' element properties such as the foreground and background colors and font as well as properties of the text such as the horizontal and vertical alignment and text 
	''' overflow characteristics.</p>
	''' </remarks>
	<LocalizedCategory("LC_Appearance")> _
	Public Property Appearance() As AppearanceBase
		Get
			' The holder is created on first read and hooked to the base handler so appearance
			' changes reach OnSubObjectPropChanged. The holder is pointed at the layout's
			' Appearances on every read, so it uses that collection once the band is attached.
			If Me.m_appearanceHolder Is Nothing Then
				Me.m_appearanceHolder = New AppearanceHolder()

				AddHandler Me.m_appearanceHolder.SubObjectPropChanged, MyBase.SubObjectPropChangeHandler
			End If

			If Not Me.Band Is Nothing AndAlso Not Me.Band.Layout Is Nothing Then
				Me.m_appearanceHolder.Collection = Me.Band.Layout.Appearances
			End If

			Return Me.m_appearanceHolder.Appearance
		End Get
		Set(ByVal Value As AppearanceBase)

			' Assignment goes ahead when there is no holder yet, the holder holds no
			' appearance, or a different object is given. Setting the same object again raises
			' no notification.
			If Me.m_appearanceHolder Is Nothing OrElse _
				Me.m_appearanceHolder.HasAppearance = False OrElse _
				Value IsNot Me.m_appearanceHolder.Appearance Then

				If Me.m_appearanceHolder Is Nothing Then
					Me.m_appearanceHolder = New AppearanceHolder()

					AddHandler Me.m_appearanceHolder.SubObjectPropChanged, MyBase.SubObjectPropChangeHandler
				End If

				If Not Me.Band Is Nothing AndAlso Not Me.Band.Layout Is Nothing Then
					Me.m_appearanceHolder.Collection = Me.Band.Layout.Appearances
				End If

				Me.m_appearanceHolder.Appearance = Value
				Me.NotifyPropChange(PropertyIds.Appearance)
			End If
		End Set
	End Property
	<Browsable(False), _
	DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public ReadOnly Property HasAppearance() As Boolean
		Get
			Return Not (Me.m_appearanceHolder Is Nothing) AndAlso _
				   Me.m_appearanceHolder.HasAppearance
		End Get
	End Property

	Public Sub ResetDisplayInGroupBy()
		Me.DisplayInGroupBy = True
	End Sub
	Public Sub ResetHidden()
		Me.Hidden = False
	End Sub
	''' <summary>
	''' The holder is reset rather than dropped, so its change handler stays attached.
	''' </summary>
	Public Sub ResetAppearance()
		If Me.HasAppearance = True Then
			Me.m_appearanceHolder.Reset()
			Me.NotifyPropChange(PropertyIds.Appearance)
		End If
	End Sub

	Public Sub ResetSummaryPositionColumn()
		Me.SummaryPositionColumn = Nothing
	End Sub
	Public Sub ResetSummaryPosition()
		Me.SummaryPosition = UltraWinGrid.SummaryPosition.UseSummaryPositionColumn
	End Sub
	Public Sub ResetDisplayFormat()
		Me.DisplayFormat = Nothing
	End Sub
	Public Sub ResetLines()
		Me.Lines = 1
	End Sub
#End Region

	''' <summary>
	''' The version is bumped even when there is no layout to redraw.
	''' </summary>
	Public Sub Refresh()
		Me.BumpSummaryCalculationsVersion()
		If Not Me.Band Is Nothing AndAlso Not Me.Band.Layout Is Nothing Then
			Me.Band.Layout.DirtyGridElement()
		End If
	End Sub

	''' <summary>
	''' These checks keep default values out of the saved data. They are Nothing for
	''' DisplayFormat, 1 for Lines, UseSummaryPositionColumn for SummaryPosition and True for
	''' DisplayInGroupBy.
	''' </summary>
	Protected Friend Function ShouldSerializeDisplayFormat() As Boolean
		Return Not Me.m_displayFormat Is Nothing
	End Function
	Protected Friend Function ShouldSerializeLines() As Boolean
		Return Me.m_lines <> 1
	End Function
	''' <summary>
	''' This uses the summary's own hidden flag, so a summary hidden only by its position column is
	''' not saved as hidden.
	''' </summary>
	Public Function ShouldSerializeHidden() As Boolean
		Return Me.m_hidden
	End Function
	Public Function ShouldSerializeAppearance() As Boolean
		Return Me.HasAppearance AndAlso Me.Appearance.ShouldSerialize()
	End Function
	Public Function ShouldSerializeSummaryPositionColumn() As Boolean
		Return Not Me.SummaryPositionColumn Is Nothing
	End Function
	Public Function ShouldSerializeSummaryPosition() As Boolean
		Return Me.SummaryPosition <> UltraWinGrid.SummaryPosition.UseSummaryPositionColumn
	End Function
	Protected Function ShouldSerializeDisplayInGroupBy() As Boolean
		Return Me.m_displayInGroupBy = False
	End Function

#End Region ' public Properties

#Region "Overrides"

	''' <summary>
	''' Only changes from this summary's own appearance are forwarded, wrapped under the
	''' SummarySettings id.
	''' </summary>
	Protected Overrides Sub OnSubObjectPropChanged(ByVal propChange As PropChangeInfo)
		If Me.HasAppearance AndAlso _
			propChange.Source Is Me.Appearance Then

			Me.NotifyPropChange(PropertyIds.SummarySettings, propChange)
		End If
	End Sub

#End Region

	''' <summary>
	''' The explicit position column counts only while it is still in this band's Columns.
	''' Otherwise the source column is used, but only when it belongs to this same band. A
	''' source column from a descendant band therefore resolves to Nothing.
	''' </summary>
	Friend ReadOnly Property SummaryPositionColumnResolved() As UltraGridColumn
		Get
			If Not Me.SummaryPositionColumn Is Nothing Then
				If Me.Band.Columns.Contains(Me.SummaryPositionColumn) Then
					Return Me.SummaryPositionColumn
				End If
			End If

			If Me.SourceColumn IsNot Nothing AndAlso Me.Band Is Me.SourceColumn.Band Then
				Return Me.SourceColumn
			End If

			Return Nothing
		End Get
	End Property
	Friend ReadOnly Property Band() As UltraGridBand
		Get
			If Me.ParentCollection Is Nothing Then
				Return Nothing
			End If

			Return Me.ParentCollection.Band
		End Get
	End Property

	Friend ReadOnly Property SummaryCalculationsVersion() As Integer
		Get
			' The collection's counter and this summary's own counter are added together. For
			' example, collection 3 plus own 2 gives 5. Both counters only ever increase, so
			' bumping either one changes the total.
			Return (If(Not Me.ParentCollection Is Nothing, Me.ParentCollection.SummaryCalculationsVersion, 0) + Me.m_summaryCalculationsVersion)
		End Get
	End Property

	''' <summary>
	''' Only Minimum skips nulls; every other type, including Custom, receives them.
	''' </summary>
	Friend ReadOnly Property IgnoreNulls() As Boolean
		Get
			Select Case Me.SummaryType
				Case UltraWinGrid.SummaryType.Minimum
					Return True
			End Select
			Return False
		End Get
	End Property

	''' <summary>
	''' The summary is usable only when its source column has a non-negative index. Under
	''' UseSummaryPositionColumn the resolved position column also needs a non-negative index. A
	''' Custom type additionally needs a calculator.
	''' </summary>
	Friend ReadOnly Property IsValid() As Boolean
		Get
			If UltraWinGrid.SummaryPosition.UseSummaryPositionColumn = Me.SummaryPosition Then
				Dim column As UltraGridColumn = Me.SummaryPositionColumnResolved

				If column Is Nothing OrElse column.Index < 0 Then
					Return False
				End If
			End If

			If Me.SourceColumn Is Nothing OrElse Me.SourceColumn.Index < 0 Then
				Return False
			End If

			If UltraWinGrid.SummaryType.Custom = Me.SummaryType AndAlso Me.CustomSummaryCalculator Is Nothing Then
				Return False
			End If

			Return True
		End Get
	End Property

	''' <summary>
	''' IsFixedSummary and IsFreeFormSummary never both return True, and both return False for
	''' an invalid summary.
	''' </summary>
	Friend ReadOnly Property IsFixedSummary() As Boolean
		Get
			Return UltraWinGrid.SummaryPosition.UseSummaryPositionColumn = Me.SummaryPosition AndAlso Me.IsValid
		End Get
	End Property

	Friend ReadOnly Property IsFreeFormSummary() As Boolean
		Get
			Return UltraWinGrid.SummaryPosition.UseSummaryPositionColumn <> Me.SummaryPosition AndAlso Me.IsValid
		End Get
	End Property

#Region "Display format"

	' Computes the display string for the summary type.
	Private Function GetSummaryTypeString(ByVal sumType As SummaryType) As String
		Select Case Me.SummaryType
			Case UltraWinGrid.SummaryType.Average
				Return SR.GetString("SummaryTypeAverage")
			Case UltraWinGrid.SummaryType.Count
				Return SR.GetString("SummaryTypeCount")
			Case UltraWinGrid.SummaryType.Custom
				Return SR.GetString("SummaryTypeCustom")
			Case UltraWinGrid.SummaryType.Maximum
				Return SR.GetString("SummaryTypeMaximum")
			Case UltraWinGrid.SummaryType.Minimum
				Return SR.GetString("SummaryTypeMinimum")
			Case UltraWinGrid.SummaryType.Sum
				Return SR.GetString("SummaryTypeSum")
		End Select

		Return ""
	End Function

	' Returns the display format to use for the summary value. If the DisplayFormat property
	' is not set, a format is built from the summary type.
	'
	Friend ReadOnly Property DisplayFormatResolved() As String
		Get
			Dim format As String = Me.DisplayFormat

			If Not format Is Nothing Then
				Return format
			Else
				format = If(UltraWinGrid.SummaryType.Custom = Me.SummaryType, _
					"Summary", GetSummaryTypeString(Me.SummaryType)) & " = {0}"
				Return format
			End If
		End Get
	End Property

#End Region

	Friend ReadOnly Property InternalSerializedSourceColumnID As SerializedColumnID
		Get
			Return serializedSourceColumnId
		End Get
	End Property

	Private serializedSourceColumnId As SerializedColumnID = Nothing

	Friend ReadOnly Property InternalSerializedSummaryPositionColumnId As SerializedColumnID
		Get
			Return serializedSummaryPositionColumnId
		End Get
	End Property

	Private serializedSummaryPositionColumnId As SerializedColumnID = Nothing
	Private serializedSourceColumnBandKey As String = Nothing
	Friend ReadOnly Property InternalSerializedSourceColumnBandKey As String
		Get
			Return serializedSourceColumnBandKey
		End Get
	End Property

	Private serializedSourceColumnBandIndex As Integer = -1
	Friend ReadOnly Property InternalSerializedSourceColumnBandIndex As Integer
		Get
			Return serializedSourceColumnBandIndex
		End Get
	End Property

#Region "Version based Calc results Elimination"

	''' <summary>
	''' The counter only ever increases; nothing here decrements or resets it.
	''' </summary>
	Friend Sub BumpSummaryCalculationsVersion()
		Me.m_summaryCalculationsVersion += 1
	End Sub

#End Region

	Friend ReadOnly Property ParentCollection() As SummarySettingsCollection
		Get
			Return Me.m_parentCollection
		End Get
	End Property

	''' <summary>
	''' Tag, hidden state, format, lines, type, position, DisplayInGroupBy and appearance are
	''' copied. Parent, source column, position column and calculator stay as they were.
	''' </summary>
	Friend Sub InternalInitializeFrom(ByVal source As SummarySettings)
		If source.ShouldSerializeTag() Then
			Me.tagValue = source.tagValue
		End If

		Me.m_hidden = source.m_hidden

		Me.m_displayFormat = source.m_displayFormat
		Me.m_lines = source.m_lines
		Me.m_summaryType = source.m_summaryType
		Me.m_summaryPosition = source.m_summaryPosition
		Me.m_displayInGroupBy = source.m_displayInGroupBy

		If Not source.m_appearanceHolder Is Nothing AndAlso source.m_appearanceHolder.HasAppearance Then
			' Reading Appearance first creates this instance's holder and ties it to the
			' layout's collection before values are copied into it.
			Dim temp As AppearanceBase
			temp = Me.Appearance
			Me.m_appearanceHolder.InitializeFrom(source.m_appearanceHolder)
		Else
			' When the source has no appearance, this instance's appearance is cleared so both
			' end up alike.
			If Not Me.m_appearanceHolder Is Nothing AndAlso Me.m_appearanceHolder.HasAppearance Then
				Me.m_appearanceHolder.Reset()
			End If
		End If
	End Sub

End Class

#End Region ' SummarySettings Class
