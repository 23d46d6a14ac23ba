Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports Infragistics.Shared
Imports Infragistics.Shared.Serialization

''' <summary>
''' Class that holds a collection of SummarySettings objects. 
''' </summary>
<Serializable()>
Public NotInheritable Class SummarySettingsCollection
	Inherits KeyedSubObjectsCollectionBase
	Implements ISerializable

	Private Const NO_KEY_VALUE As String = Nothing

	Private _band As UltraGridBand = Nothing
	Private _summariesVersion As Integer = 0
	Private _summaryCalculationsVersion As Integer = 0

	''' <summary>
	''' Initializes a new <see cref="SummarySettingsCollection"/>
	''' </summary>
	Friend Sub New(band As UltraGridBand)
		If band Is Nothing Then
			Throw New ArgumentNullException(SR.GetString("LE_ArgumentNullException_104"), SR.GetString("LE_ArgumentNullException_319"))
		End If

		Me._band = band
	End Sub

	''' <summary>
	''' Deserialization ctor.
	''' </summary>
	''' <param name="info">SerializationInfo object containing the information required to deserialize this collection.</param>
	''' <param name="context">StreamingContext structure containing the source and destination of the serialized stream associated with this collection.</param>
	Private Sub New(info As SerializationInfo, context As StreamingContext)
		' Entries of type SummarySettings become items. An entry named "Tag" restores the tag.
		' Any other entry is ignored.
		For Each entry As SerializationEntry In info
			If entry.ObjectType Is GetType(SummarySettings) Then
				Dim summary As SummarySettings = DirectCast(Utils.DeserializeProperty(entry, GetType(SummarySettings), Nothing), SummarySettings)
				If summary IsNot Nothing Then
					Me.InternalAdd(summary)
				End If
			Else
				Select Case entry.Name
					Case "Tag"
						Me.DeserializeTag(entry)
				End Select
			End If
		Next
	End Sub

	''' <summary>
	''' The initial capacity of the collection.
	''' </summary>
	Protected Overrides ReadOnly Property InitialCapacity As Integer
		Get
			Return 5
		End Get
	End Property

	''' <summary>
	''' Returns true if the collection is readonly and false otherwise. 
	''' </summary>
	Public Overrides ReadOnly Property IsReadOnly As Boolean
		Get
			Return True
		End Get
	End Property

	''' <summary>
	''' Called when a property of a subobject changes.
	''' </summary>
	Protected Overrides Sub OnSubObjectPropChanged(propChange As PropChangeInfo)
		Me.NotifyPropChange(PropertyIds.Summaries, propChange)
	End Sub

	''' <summary>
	''' Disposes of the object as well as its sub objects.
	''' </summary>
	Protected Overrides Sub OnDispose()
		' Clear detaches the handlers from every item before base disposal runs.
		Me.Clear()
		MyBase.OnDispose()
	End Sub

	' Added GetObjectData for serialization. 
	' 
	Private Sub GetObjectData(info As SerializationInfo, context As StreamingContext) Implements ISerializable.GetObjectData
		Me.SerializeTag(info)

		' The entry name is the item index. Custom summaries are skipped, so the names can
		' have gaps (0 and 2 when item 1 is Custom). Deserialization selects entries by object
		' type, not by name, so the gaps are harmless.
		For i As Integer = 0 To Me.Count - 1
			Dim summary As SummarySettings = Me(i)

			' If it's a Custom summary, then don't serialize it unless there is a custom 
			' summary calculator set on it But if the CustomSummaryCalculator is serializable,
			' we can serialize it as well but how is a separate issue. For now skip over
			' the custom summaries in the serialization of the summary collection.
			'
			If summary IsNot Nothing AndAlso SummaryType.Custom <> summary.SummaryType Then
				Utils.SerializeProperty(info, i.ToString(), summary)
			End If
		Next
	End Sub

	''' <summary>
	''' Indexer (by index).
	''' </summary>
	Default Public ReadOnly Property Item(index As Integer) As SummarySettings
		Get
			Return DirectCast(Me.GetItem(index), SummarySettings)
		End Get
	End Property

	''' <summary>
	''' Indexer (by key).
	''' </summary>
	Default Public ReadOnly Property Item(key As String) As SummarySettings
		Get
			Return DirectCast(Me.GetItem(key), SummarySettings)
		End Get
	End Property

	''' <summary>
	''' Adds a summary.
	''' </summary>
	''' <param name="key">The key to assign to the summary settings.</param>
	''' <param name="summaryType">Summary type.</param>
	''' <param name="sourceColumn">The column from which values should be used for calculating the summary.</param>
	''' <param name="summaryPosition">Position where the summary will appear.</param>
	''' <returns>The newly created <b>SummarySettings</b> object.</returns>
	''' <remarks><p class="body">To create a summary that can be displayed in a group-by row use the overload that takes a custom summary calculator and a summary position column.</p></remarks>
	Public Function Add(key As String, summaryType As SummaryType, sourceColumn As UltraGridColumn, summaryPosition As SummaryPosition) As SummarySettings
		Return Me.Add(key, summaryType, Nothing, sourceColumn, summaryPosition, Nothing)
	End Function

	''' <summary>
	''' Adds a summary.
	''' </summary>
	''' <param name="summaryType">Summary type.</param>
	''' <param name="sourceColumn">The column from which values should be used for calculating the summary.</param>
	''' <param name="summaryPosition">Position where the summary will appear.</param>
	''' <returns>The newly created <b>SummarySettings</b> object.</returns>
	''' <remarks><p class="body">To create a summary that can be displayed in a group-by row use the overload that takes a custom summary calculator and a summary position column.</p></remarks>
	Public Function Add(summaryType As SummaryType, sourceColumn As UltraGridColumn, summaryPosition As SummaryPosition) As SummarySettings
		Return Me.Add(CType(Nothing, String), summaryType, sourceColumn, summaryPosition)
	End Function

	''' <summary>
	''' Adds a summary.
	''' </summary>
	''' <param name="key">The key to assign to the summary settings.</param>
	''' <param name="summaryType">Summary type.</param>
	''' <param name="sourceColumn">The column from which values should be used for calculating the summary.</param>
	''' <returns>The newly created <b>SummarySettings</b> object.</returns>
	''' <remarks><p class="body">To create a summary that can be displayed in a group-by row use the overload that takes a custom summary calculator and a summary position column.</p></remarks>
	Public Function Add(key As String, summaryType As SummaryType, sourceColumn As UltraGridColumn) As SummarySettings
		Return Me.Add(key, summaryType, sourceColumn, SummaryPosition.UseSummaryPositionColumn)
	End Function

	''' <summary>
	''' Adds a summary.
	''' </summary>
	''' <param name="summaryType">Summary type.</param>
	''' <param name="sourceColumn">The column from which values should be used for calculating the summary.</param>
	''' <returns>The newly created <b>SummarySettings</b> object.</returns>
	''' <remarks><p class="body">To create a summary that can be displayed in a group-by row use the overload that takes a custom summary calculator and a summary position column.</p></remarks>
	Public Function Add(summaryType As SummaryType, sourceColumn As UltraGridColumn) As SummarySettings
		Return Me.Add(CType(Nothing, String), summaryType, sourceColumn)
	End Function

	''' <summary>
	''' Add's a summary and optionally makes it a fixed summary.
	''' </summary>
	''' <param name="key">The key to assign to the summary settings.</param>
	''' <param name="summaryType">Summary type.</param>
	''' <param name="customSummaryCalculator">Custom summary calculator object.</param>
	''' <param name="sourceColumn">The column from which values should be used for calculating the summary.</param>
	''' <param name="summaryPosition">Position where the summary will appear.</param>
	''' <param name="summaryPositionColumn">Column that specifies where the summary should be displayed. This parameter is used only when <i>summaryPosition</i> is <b>UseSummaryPositionColumn</b>. (A fixed summary).</param>
	''' <returns>A newly created <b>SummarySettings</b> object.</returns>
	Public Function Add(key As String, summaryType As SummaryType, customSummaryCalculator As ICustomSummaryCalculator,
		sourceColumn As UltraGridColumn, summaryPosition As SummaryPosition, summaryPositionColumn As UltraGridColumn) As SummarySettings
		Dim newSettings As SummarySettings = New SummarySettings(key, Me, summaryType, customSummaryCalculator, sourceColumn, summaryPosition, summaryPositionColumn)

		Debug.Assert(newSettings IsNot Nothing)

		' This handler routes the item's property changes to OnSubObjectPropChanged, which
		' re-raises them as a Summaries change. Remove and Clear detach it.
		AddHandler newSettings.SubObjectPropChanged, Me.SubObjectPropChangeHandler

		Me.InternalAdd(newSettings)

		' The version is bumped before the notification, so listeners already see the new
		' version.
		Me.BumpSummariesVersion()

		Me.NotifyPropChange(PropertyIds.Add)

		Return newSettings
	End Function

	''' <summary>
	''' Adds a summary and optionally makes it a fixed summary.
	''' </summary>
	''' <param name="summaryType">Summary type.</param>
	''' <param name="customSummaryCalculator">Custom summary calculator object.</param>
	''' <param name="sourceColumn">The column from which values should be used for calculating the summary.</param>
	''' <param name="summaryPosition">Position where the summary will appear.</param>
	''' <param name="summaryPositionColumn">Column that specifies where the summary should be displayed. This parameter is used only when <i>summaryPosition</i> is <b>UseSummaryPositionColumn</b>. (A fixed summary).</param>
	''' <returns>A newly created <b>SummarySettings</b> object.</returns>
	Public Function Add(summaryType As SummaryType, customSummaryCalculator As ICustomSummaryCalculator,
		sourceColumn As UltraGridColumn, summaryPosition As SummaryPosition, summaryPositionColumn As UltraGridColumn) As SummarySettings
		' This overload passes an empty key, whereas the overloads without a key pass Nothing.
		Return Me.Add("", summaryType, customSummaryCalculator, sourceColumn, summaryPosition, summaryPositionColumn)
	End Function

	''' <summary>
	''' Removes an item from the collection.
	''' </summary>
	''' <param name="summarySettings">Item to remove from the collection. </param>
	Public Sub Remove(summarySettings As SummarySettings)
		RemoveHandler summarySettings.SubObjectPropChanged, Me.SubObjectPropChangeHandler

		Me.InternalRemove(summarySettings)

		Me.BumpSummariesVersion()

		Me.NotifyPropChange(PropertyIds.Remove)
	End Sub

	''' <summary>
	''' Removes an item from the collection.
	''' </summary>
	''' <param name="index">Index of the item to remove. </param>
	Public Sub RemoveAt(index As Integer)
		Dim settings As SummarySettings = Me(index)
		Me.Remove(settings)
	End Sub

	''' <summary>
	''' Removes all items from the collection.
	''' </summary>
	Public Sub Clear()
		For i As Integer = 0 To Me.Count - 1
			Dim settings As SummarySettings = Me(i)

			' Items that are Nothing are skipped, so the loop does not call RemoveHandler on
			' them.
			If settings IsNot Nothing Then
				RemoveHandler settings.SubObjectPropChanged, Me.SubObjectPropChangeHandler
			End If
		Next

		Me.InternalClear()

		Me.BumpSummariesVersion()

		Me.NotifyPropChange(PropertyIds.Clear)
	End Sub

	Friend Sub BumpSummariesVersion()
		Me._summariesVersion += 1
	End Sub

	' Load summary values on demand
	Friend Sub BumpSummaryCalculationsVersion()
		Me._summaryCalculationsVersion += 1
	End Sub

	Friend Function GetFirstFixedSummaryWithPositionColumn(positionColumn As UltraGridColumn) As SummarySettings
		For i As Integer = 0 To Me.Count - 1
			Dim summary As SummarySettings = Me(i)

			If summary.Hidden OrElse Not summary.IsValid Then
				Continue For
			End If

			' A Nothing positionColumn never matches, so the result is Nothing.
			If summary.IsFixedSummary AndAlso positionColumn IsNot Nothing _
				AndAlso positionColumn Is summary.SummaryPositionColumnResolved Then
				Return summary
			End If
		Next

		Return Nothing
	End Function

	Friend Function HasFixedSummariesForLevel(level As Integer) As Boolean
		Dim tmp As New System.Collections.ArrayList()
		Me.GetFixedSummariesForLevel(level, tmp)
		Return tmp.Count > 0
	End Function

	Friend Sub GetFixedSummariesForLevel(level As Integer, list As System.Collections.ArrayList)
		list.Clear()

		If Me.HasFixedSummaries Then
			Dim posCount As New System.Collections.Hashtable(Me.Count)
			For i As Integer = 0 To Me.Count - 1
				Dim summary As SummarySettings = Me(i)

				If summary.Hidden OrElse Not summary.IsValid Then
					Continue For
				End If

				Dim col As UltraGridColumn = summary.SummaryPositionColumnResolved

				If col IsNot Nothing AndAlso summary.IsFixedSummary Then
					If Not posCount.Contains(col) Then
						posCount(col) = 1
					Else
						posCount(col) = 1 + CInt(posCount(col))
					End If

					' The level of a fixed summary is the number of earlier visible, valid
					' fixed summaries that share its resolved position column. For example,
					' summaries X, Y and Z at column A get levels 0, 1 and 2, and a summary at
					' column B gets level 0. This method returns only the summaries whose
					' level equals the requested one.
					If level = CInt(posCount(col)) - 1 Then
						list.Add(summary)
					End If
				End If
			Next
		End If
	End Sub

	Friend Function HasFreeFormSummariesForLevel(level As Integer) As Boolean
		Dim tmp As New System.Collections.ArrayList()
		Me.GetFreeFormSummariesForLevel(level, tmp)
		Return tmp.Count > 0
	End Function

	Friend Sub GetFreeFormSummariesForLevel(level As Integer, list As System.Collections.ArrayList)
		list.Clear()

		If Me.HasFreeFormSummaries Then
			Dim posCount As New System.Collections.Hashtable(Me.Count)
			For i As Integer = 0 To Me.Count - 1
				Dim summary As SummarySettings = Me(i)

				If summary.Hidden OrElse Not summary.IsValid Then
					Continue For
				End If

				If summary.IsFreeFormSummary Then
					If Not posCount.Contains(summary.SummaryPosition) Then
						posCount(summary.SummaryPosition) = 1
					Else
						posCount(summary.SummaryPosition) = 1 + CInt(posCount(summary.SummaryPosition))
					End If

					' Levels for free-form summaries are counted the same way, but grouped by
					' SummaryPosition instead of by position column. Two summaries at the same
					' position occupy levels 0 and 1.
					If level = CInt(posCount(summary.SummaryPosition)) - 1 Then
						list.Add(summary)
					End If
				End If
			Next
		End If
	End Sub

	' The onlyFixed parameter indicates whether we should just 
	' return a fixed summary. 
	' 
	Friend Function FindSummary(sourceColumn As UltraGridColumn, summaryType As SummaryType, onlyFixed As Boolean) As SummarySettings
		For i As Integer = 0 To Me.Count - 1
			Dim summary As SummarySettings = Me(i)

			' If using with an add-row summary, we don't want to return
			' any free-form summary. 
			' 
			If onlyFixed AndAlso
				SummaryPosition.UseSummaryPositionColumn <> summary.SummaryPosition Then
				Continue For
			End If

			' Columns are compared by reference, so a Nothing sourceColumn matches summaries
			' that have no source column.
			If (sourceColumn Is summary.SourceColumn) AndAlso (summaryType = summary.SummaryType) Then
				Return summary
			End If
		Next

		Return Nothing
	End Function

	Friend Function HasSummaryWithSourceColumnFromBand(band As UltraGridBand) As Boolean
		For i As Integer = 0 To Me.Count - 1
			Dim summary As SummarySettings = Me(i)
			If summary.Hidden OrElse Not summary.IsValid Then
				Continue For
			End If

			If summary.SourceColumn IsNot Nothing AndAlso summary.SourceColumn.Band Is band Then
				Return True
			End If
		Next

		Return False
	End Function

	' Load summary values on demand
	Friend Function DirtySummarySettings(band As UltraGridBand) As Boolean
		Dim returnValue As Boolean = False
		Dim summaryBand As UltraGridBand
		For i As Integer = 0 To Me.Count - 1
			Dim settings As SummarySettings = Me(i)
			summaryBand = If(settings.SourceColumn IsNot Nothing,
				settings.SourceColumn.Band, Nothing)
			' Summaries whose source column is in band or in a descendant of it are dirtied. A
			' summary with no source column matches only when band is Nothing. The return
			' value reports whether anything matched.
			If summaryBand Is band OrElse
				(summaryBand IsNot Nothing AndAlso summaryBand.IsDescendantOfBand(band)) Then
				settings.BumpSummaryCalculationsVersion()
				returnValue = True
			End If
		Next
		Return returnValue
	End Function

	Friend Sub InitializeFrom(summarySettings As SummarySettingsCollection, categories As PropertyCategories)
		' Nothing changes unless categories includes Default or Summaries. Existing summaries
		' are kept in that case, because Clear comes after this check.
		If (0 = ((PropertyCategories.Default _
			Or PropertyCategories.Summaries) And categories)) Then
			Return
		End If

		' Clear any existing settings. 
		' 
		Me.Clear()

		' Exit if the new band has not yet been added to the band collection. 
		' 
		If Me.Band Is Nothing OrElse Me.Band.Layout Is Nothing Then
			' Clear has already run, so a band that is not yet in a layout ends up with an
			' empty collection.
			Return
		End If

		For i As Integer = 0 To summarySettings.Count - 1
			Dim srcSummary As SummarySettings = summarySettings(i)
			Dim addIt As Boolean = False

			Dim col As UltraGridColumn = srcSummary.SourceColumn
			Dim sourceColumnKey As String = If(col IsNot Nothing, col.Key, Nothing)
			Dim sourceColumnBandKey As String = If(col IsNot Nothing AndAlso col.Band IsNot Nothing, col.Band.Key, Nothing)
			' Delay resolving referred column until we are in the Layout.Load() method.
			'
			If sourceColumnBandKey Is Nothing AndAlso srcSummary.InternalSerializedSourceColumnID IsNot Nothing AndAlso srcSummary.InternalSerializedSourceColumnBandKey IsNot Nothing Then
				sourceColumnBandKey = srcSummary.InternalSerializedSourceColumnBandKey
				sourceColumnKey = srcSummary.InternalSerializedSourceColumnID.Key
			End If

			If sourceColumnBandKey IsNot Nothing AndAlso sourceColumnKey IsNot Nothing Then
				Dim sourceBand As UltraGridBand = Nothing

				' Look for a band with the same key (if we are loading properties from a 
				' stream for a particular key there will be matching band. 
				'
				If Me.Band.Layout.Bands.Exists(sourceColumnBandKey) Then
					sourceBand = Me.Band.Layout.Bands(sourceColumnBandKey)
				ElseIf sourceColumnBandKey Is Nothing OrElse sourceColumnBandKey.Length <= 0 Then
					' A band key without any characters is resolved using the root band.
					'
					sourceBand = Me.Band.Layout.Bands(0)
				End If

				If sourceBand IsNot Nothing Then
					If sourceBand.Columns.Exists(sourceColumnKey) Then
						' Make sure the serialized index matches first
						' to avoid possible conflict if column keys
						' were changed.
						'
						If srcSummary.InternalSerializedSourceColumnBandIndex < 0 OrElse
							sourceBand.Index = srcSummary.InternalSerializedSourceColumnBandIndex Then
							col = sourceBand.Columns(sourceColumnKey)

							Debug.Assert(col.Band IsNot Nothing, "No band on source column?")

							' Only source columns from this band or one of its descendants are
							' accepted. Others drop the summary.
							If col.Band IsNot Nothing AndAlso (col.Band Is Me.Band OrElse col.Band.IsDescendantOfBand(Me.Band)) Then
								addIt = True
							End If
						End If
					End If
				End If
			End If

			Dim summaryPositionCol As UltraGridColumn = srcSummary.SummaryPositionColumn
			' Delay resolving referred column until we are in the Layout.Load() method.
			'
			If summaryPositionCol Is Nothing AndAlso srcSummary.InternalSerializedSummaryPositionColumnId IsNot Nothing Then
				summaryPositionCol = Me.Band.GetMatchingColumn(srcSummary.InternalSerializedSummaryPositionColumnId)
			End If

			If addIt AndAlso summaryPositionCol IsNot Nothing Then
				' Make sure the summary position column is in this band too.
				' Typically it would be the same since when you add a summary,
				' it adds it to the band which it's for.
				'
				If Me.Band.Columns.Exists(summaryPositionCol.Key) Then
					summaryPositionCol = Me.Band.Columns(summaryPositionCol.Key)
				Else
					addIt = False
				End If
			End If

			If addIt Then
				Dim newSummary As SummarySettings = Me.Add(srcSummary.Key, srcSummary.SummaryType,
					srcSummary.CustomSummaryCalculator, col, srcSummary.SummaryPosition,
					summaryPositionCol)

				' Add sets only the constructor values. InternalInitializeFrom copies the
				' remaining settings from the source summary.
				newSummary.InternalInitializeFrom(srcSummary)
			End If
		Next
	End Sub

#Region "Properties"

	Friend ReadOnly Property HasFixedSummaries As Boolean
		Get
			For i As Integer = 0 To Me.Count - 1
				Dim summary As SummarySettings = Me(i)

				If summary.Hidden OrElse Not summary.IsValid Then
					Continue For
				End If

				' A fixed summary needs a resolved position column. A UseSummaryPositionColumn
				' summary without one counts as neither fixed nor free-form.
				If SummaryPosition.UseSummaryPositionColumn = summary.SummaryPosition _
					AndAlso summary.SummaryPositionColumnResolved IsNot Nothing Then
					Return True
				End If
			Next

			Return False
		End Get
	End Property

	Friend ReadOnly Property HasFreeFormSummaries As Boolean
		Get
			For i As Integer = 0 To Me.Count - 1
				Dim summary As SummarySettings = Me(i)

				If summary.Hidden OrElse Not summary.IsValid Then
					Continue For
				End If

				' Any position other than UseSummaryPositionColumn counts as free-form, with
				' no column requirement.
				If SummaryPosition.UseSummaryPositionColumn <> summary.SummaryPosition Then
					Return True
				End If
			Next

			Return False
		End Get
	End Property

	Friend ReadOnly Property HasSummaryVisibleInFooter As Boolean
		Get
			Return Me.HasFixedSummaries OrElse Me.HasFreeFormSummaries
		End Get
	End Property

#End Region

	Friend ReadOnly Property Band As UltraGridBand
		Get
			Return Me._band
		End Get
	End Property

	Friend ReadOnly Property SummariesVersion As Integer
		Get
			Return Me._summariesVersion
		End Get
	End Property

	' Load summary values on demand
	Friend ReadOnly Property SummaryCalculationsVersion As Integer
		Get
			Return Me._summaryCalculationsVersion
		End Get
	End Property

	Friend Function GetFixedSummariesForDisplayColumn(displayColumn As UltraGridColumn) As SummarySettings()
		Dim fixedSummaries As System.Collections.ArrayList = New ArrayList()
		Dim fixedSummariesForLevel As System.Collections.ArrayList = New ArrayList()
		Dim foundFixed As Boolean
		Dim level As Integer = 0
		Do
			fixedSummariesForLevel.Clear()
			Me.GetFixedSummariesForLevel(level, fixedSummariesForLevel)
			level += 1
			foundFixed = False
			For i As Integer = 0 To fixedSummariesForLevel.Count - 1
				Dim summary As SummarySettings = DirectCast(fixedSummariesForLevel(i), SummarySettings)
				If Not summary.Hidden AndAlso summary.SummaryPositionColumnResolved Is displayColumn Then
					fixedSummaries.Add(summary)
					foundFixed = True
				End If
			Next
		Loop While foundFixed
		Return DirectCast(fixedSummaries.ToArray(GetType(SummarySettings)), SummarySettings())
	End Function
End Class

''' <summary>
''' Object that represents the calculated value of a summary.
''' </summary>
''' <remarks>This object differs from a <see cref="SummarySettings"/> object in that the <b>SummarySettings</b> object represents the settings of a summary calculation, i.e. the way a summary value is to be calculated, while a <b>SummaryValue</b> holds the current value of the summary.</remarks>
Public Class SummaryValue
	Inherits SubObjectBase

	Private _parentCollection As SummaryValuesCollection = Nothing
	Private _appearance As Appearance = Nothing
	Private _summarySettings As SummarySettings = Nothing
	''' <summary>
	''' The -1 starting values make the first read calculate, as long as the compared version
	''' counters are never -1.
	''' </summary>
	Private calculatedSummaryValue As Object = Nothing
	Private verifiedSummaryCalculationsVersion As Integer = -1
	Private verifiedDataChangedVersion As Integer = -1

	Private inCalculateSummary As Boolean = False

	''' <summary>
	''' Initializes a new <see cref="SummaryValue"/>
	''' </summary>
	''' <param name="parentCollection">The collection that holds the summary value.</param>
	''' <param name="summarySettings">The settings of the summary.</param>
	Friend Sub New(parentCollection As SummaryValuesCollection, summarySettings As SummarySettings)
		If parentCollection Is Nothing Then
			Throw New ArgumentNullException(SR.GetString("LE_ArgumentNullException_43"), SR.GetString("LE_ArgumentNullException_358"))
		End If

		If summarySettings Is Nothing Then
			Throw New ArgumentNullException(SR.GetString("LE_ArgumentNullException_359"), SR.GetString("LE_ArgumentNullException_360"))
		End If

		Me._parentCollection = parentCollection
		Me._summarySettings = summarySettings
	End Sub

#Region "Properties"

	''' <summary>
	''' Object that controls the formatting of the Summary Result.
	''' </summary>
	''' <seealso cref="Infragistics.Win.UltraWinGrid.UltraGridOverride.ColumnFooterAppearance"/>		
	''' <seealso cref="Infragistics.Win.UltraWinGrid.UltraGridOverride.RowSummaryValueAppearance"/>
	Public Property Appearance As Appearance
		Get
			' The appearance is created on first read. HasAppearance lets callers check for it
			' without allocating one.
			If Me._appearance Is Nothing Then
				Me._appearance = New Appearance()

				AddHandler Me._appearance.SubObjectPropChanged, Me.SubObjectPropChangeHandler
			End If

			Return Me._appearance
		End Get
		Set(value As Appearance)
			' Assigning the same reference does nothing and raises no notification.
			If Me._appearance IsNot value Then
				If Me._appearance IsNot Nothing Then
					RemoveHandler Me._appearance.SubObjectPropChanged, Me.SubObjectPropChangeHandler
				End If

				Me._appearance = value

				If Me._appearance IsNot Nothing Then
					AddHandler Me._appearance.SubObjectPropChanged, Me.SubObjectPropChangeHandler
				End If

				Me.NotifyPropChange(PropertyIds.Appearance, Nothing)
			End If
		End Set
	End Property

	''' <summary>
	''' A read-only value that determines whether a <see cref="Appearance"/> object has been allocated.
	''' </summary>
	''' <remarks>HasAppearance is typically checked in  code before any attempt is made to access the <see cref="Appearance"/> property in order to avoid unnecessary allocations.</remarks>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
	<Browsable(False)>
	Public ReadOnly Property HasAppearance As Boolean
		Get
			Return Me._appearance IsNot Nothing
		End Get
	End Property

	''' <summary>
	''' Returns the RowsCollection object with which the summary is associated.
	''' </summary>
	Public ReadOnly Property ParentRows As RowsCollection
		Get
			Return Me.ParentCollection.Rows
		End Get
	End Property

	''' <summary>
	''' Returns the SummarySettings object associated with the summary.
	''' </summary>
	Public ReadOnly Property SummarySettings As SummarySettings
		Get
			Return Me._summarySettings
		End Get
	End Property

	''' <summary>
	''' Returns the value of the summary. This property returns the summary value that is shown in the cell.
	''' </summary>
	Public ReadOnly Property Value As Object
		Get
			Me.CalculateSummaryValue()

			Return Me.calculatedSummaryValue
		End Get
	End Property

	''' <summary>
	''' Returns the value of the summary as a string (made available during design time for display). SummaryText is the amount that is displayed in the cell.
	''' </summary>
	''' <remarks>
	''' <p class="body">
	''' This function returns the formatted value of the summary based on the settings in <see cref="SummarySettings.DisplayFormat"/>.
	''' </p>
	''' </remarks>
	Public ReadOnly Property SummaryText As String
		Get
			Dim val As Object = Me.Value

			' If there is no value or a DBNull value then use the NullText.
			'
			If val Is Nothing OrElse TypeOf val Is System.DBNull Then
				' Nothing or DBNull is replaced by the column's null text, which is then
				' formatted like any other value.
				val = Me.SummarySettings.SourceColumn.NullTextResolved
			End If

			Dim formatInfo As System.IFormatProvider = Me.SummarySettings.SourceColumn.FormatInfo
			Dim displayFormat As String = Me.SummarySettings.DisplayFormatResolved

			If displayFormat Is Nothing OrElse 0 = displayFormat.Length Then
				If TypeOf val Is IFormattable Then
					' With no display format, an IFormattable value uses the column's format
					' provider with the default format.
					Return DirectCast(val, IFormattable).ToString(Nothing, formatInfo)
				Else
					Return val.ToString()
				End If
			Else
				' displayFormat is a composite format string. For example, "Total = {0:N2}"
				' with 1234.5 gives "Total = 1,234.50" under a culture that uses comma
				' grouping.
				Return String.Format(formatInfo, displayFormat, val)
			End If
		End Get
	End Property

	''' <summary>
	''' Returns the key of the summary.
	''' </summary>
	''' <remarks>
	''' <p class="body">
	''' The <see cref="SummarySettings.Key"/> is used to identify the summary.
	''' </p>
	''' </remarks>
	Public ReadOnly Property Key As String
		Get
			If Me.SummarySettings Is Nothing Then
				Return ""
			End If

			Return Me.SummarySettings.Key
		End Get
	End Property

#End Region

	Friend ReadOnly Property ParentCollection As SummaryValuesCollection
		Get
			Return Me._parentCollection
		End Get
	End Property

	''' <summary>
	''' Called when a property of a subobject changes.
	''' </summary>
	Protected Overrides Sub OnSubObjectPropChanged(propChange As PropChangeInfo)
		' Only changes from this value's own appearance are forwarded, and they are raised as
		' a SummaryValue change.
		If Me.HasAppearance AndAlso
			Me.Appearance Is propChange.Source Then
			Me.NotifyPropChange(PropertyIds.SummaryValue, propChange)
		End If
	End Sub

	' Load summary values on demand
	Friend Sub DirtySummaryValue()
		' Decrementing moves the recorded version away from the settings' version, so the next
		' Value read recalculates.
		Me.verifiedSummaryCalculationsVersion -= 1
	End Sub

	Friend Sub CalculateSummaryValue()
		Dim rows As RowsCollection = Me.ParentRows
		If rows Is Nothing Then
			Return
		End If

		' If the value has already been calculated and the data hasn't
		' changed since then, then we don't need to calculate it again. 
		' 
		If Me._summarySettings.SummaryCalculationsVersion = Me.verifiedSummaryCalculationsVersion AndAlso
			rows.DataChangedVersion = Me.verifiedDataChangedVersion Then
			Return
		End If

		' If we are already calculating, then don't go into a
		' recursive loop
		'
		If inCalculateSummary Then
			Return
		End If

		inCalculateSummary = True
		Try
			' The versions are recorded before the calculation runs. A nested read of Value
			' during the calculation therefore sees matching versions and returns the previous
			' value instead of recursing. If the calculation throws, the versions still match,
			' so later reads keep returning the previous value until either version changes.
			Me.verifiedSummaryCalculationsVersion = Me._summarySettings.SummaryCalculationsVersion
			Me.verifiedDataChangedVersion = rows.DataChangedVersion

			Dim oldValue As Object = Me.calculatedSummaryValue

			Me.calculatedSummaryValue = Me.CalculateSummaryValue(rows, Me._summarySettings)

			' Fire the SummaryValueChanged event if appropriate
			' 
			Dim gridCtl As UltraGrid = If(rows.Band IsNot Nothing AndAlso rows.Band.Layout IsNot Nothing, TryCast(rows.Band.Layout.Grid, UltraGrid), Nothing)
			If gridCtl IsNot Nothing Then
				Dim fire As Boolean = True
				' The event is suppressed only when the new result is the same reference as
				' the old one, or has the same runtime type and Equals it. Values of different
				' types, such as Integer 5 and Double 5, still fire. A change from Nothing to
				' a value also fires, including on the first calculation.
				If oldValue Is Me.calculatedSummaryValue Then
					fire = False
				ElseIf oldValue IsNot Nothing AndAlso Me.calculatedSummaryValue IsNot Nothing Then
					If oldValue.GetType() Is Me.calculatedSummaryValue.GetType() Then
						If oldValue.Equals(Me.calculatedSummaryValue) Then
							fire = False
						End If
					End If
				End If

				If fire Then
					gridCtl.FireEvent(GridEventIds.SummaryValueChanged, New SummaryValueChangedEventArgs(Me))
				End If
			End If
		Finally
			' Reset the flag
			' 
			inCalculateSummary = False
		End Try
	End Sub

	Private Function CalculateSummaryValue(rows As RowsCollection, settings As SummarySettings) As Object
		' If we have a custom summary type but don't have a Custom summary
		' calculator then there isn't anything to do
		If SummaryType.Custom = settings.SummaryType AndAlso
			settings.CustomSummaryCalculator Is Nothing Then
			Return Nothing
		End If

		Dim summaryCalculator As ICustomSummaryCalculator = Nothing
		Select Case settings.SummaryType
			Case SummaryType.Average
				summaryCalculator = New AverageSummaryCalculator()
			Case SummaryType.Count
				summaryCalculator = New CountSummaryCalculator()
			Case SummaryType.Maximum
				summaryCalculator = New MaximumSummaryCalculator()
			Case SummaryType.Minimum
				summaryCalculator = New MinimumSummaryCalculator()
			Case SummaryType.Sum
				summaryCalculator = New SumSummaryCalculator()
			Case SummaryType.Custom
				summaryCalculator = settings.CustomSummaryCalculator
			Case Else
				Debug.Assert(False, "Unknown summary type")
				Return Nothing
		End Select

		' If the source column's band is neither the band of the collection nor
		' one of its descendants then there is nothing to calculate.
		' 
		If settings.SourceColumn.Band IsNot settings.ParentCollection.Band AndAlso
			Not settings.SourceColumn.Band.IsDescendantOfBand(settings.ParentCollection.Band) Then
			Return Nothing
		End If

		' Let the summary calculator start the calculation.
		' 
		summaryCalculator.BeginCustomSummary(settings, rows)

		rows.InternalTraverseRowsHelper(settings.SourceColumn.Band, New RowCallback(summaryCalculator, settings), True)

		' Let the CustomSummaryCalculator object finish up the calculation
		Return summaryCalculator.EndCustomSummary(settings, rows)
	End Function

	' The rows are traversed through a callback rather than by iterating a
	' collection while rows are being added to it. This always calculates
	' using all the descendant rows, even if the row that the summary
	' is being calculated for isn't expanded.
	' 
	Private Class RowCallback
		Implements RowsCollection.IRowCallback

		Private _summarySettings As SummarySettings = Nothing
		Private _summaryCalculator As ICustomSummaryCalculator = Nothing

		Friend Sub New(summaryCalculator As ICustomSummaryCalculator, summarySettings As SummarySettings)
			Me._summarySettings = summarySettings
			Me._summaryCalculator = summaryCalculator
		End Sub

		Private Function ProcessRow(row As UltraGridRow) As Boolean Implements RowsCollection.IRowCallback.ProcessRow
			' If the current row is not a data row then return true to continue
			' iterating
			' 
			If GetType(UltraGridRow) IsNot row.GetType() Then
				Return True
			End If

			' Check for a hidden parent row as well 
			Dim isHidden As Boolean = row.HiddenInternal
			Dim parentRow As UltraGridRow = row.ParentRow
			' Ancestors are checked only while they lie in the summary's band or one of its
			' descendants. A hidden ancestor in that range excludes the row. Ancestors above
			' the summary's band do not affect it.
			While parentRow IsNot Nothing
				If parentRow.Band IsNot Me._summarySettings.Band AndAlso
					Not parentRow.Band.IsDescendantOfBand(Me._summarySettings.Band) Then
					Exit While
				End If
				If parentRow.HiddenInternal Then
					isHidden = True
					Exit While
				End If
				parentRow = parentRow.ParentRow
			End While

			If Not isHidden Then
				Me._summaryCalculator.AggregateCustomSummary(
					Me._summarySettings, row)
			End If

			Return True
		End Function
	End Class

	''' <summary>
	''' Resolves the Appearance.
	''' </summary>
	''' <param name="propFlags">Bitwise OR of Flags that supress that resolution of specific properties</param>
	Public Sub ResolveAppearance(ByRef appData As AppearanceData, ByRef propFlags As AppearancePropFlags)
		If Me.HasAppearance Then
			CType(Me.Appearance, AppearanceBase).MergeData(appData, propFlags)
		End If

		Dim as1 As SummarySettings = Me.SummarySettings
		If as1.HasAppearance Then
			as1.Appearance.MergeData(appData, propFlags)
		End If

		'  this is only really a fall back for unresolved props
		'
		If CType(0, AppearancePropFlags) = propFlags Then
			Return
		End If

		If Me.ParentCollection IsNot Nothing Then
			Me.ParentCollection.ResolveSummaryValueAppearance(appData, propFlags)
		End If
	End Sub

	Friend ReadOnly Property BorderStyleResolved As UIElementBorderStyle
		Get
			Return Me.ParentRows.Band.BorderStyleSummaryValueResolved
		End Get
	End Property

	Friend Function GetRequiredSize(gr As Graphics) As Size
		Dim text As String = Me.SummaryText

		Dim grid As UltraGridBase = If(Me.ParentCollection.Band IsNot Nothing AndAlso Me.ParentCollection.Band.Layout.Grid IsNot Nothing, Me.ParentCollection.Band.Layout.Grid, Nothing)

		If grid Is Nothing Then
			Return Size.Empty
		End If

		If gr Is Nothing Then
			Return Size.Empty
		End If

		Dim lines As Integer = Me.SummarySettings.Lines

		Dim textFormat As StringFormat = New StringFormat()

		' Wrapping is allowed only for multi-line summaries. A single-line summary is measured
		' with NoWrap.
		If lines > 1 Then
			textFormat.FormatFlags = textFormat.FormatFlags And Not StringFormatFlags.NoWrap
		Else
			textFormat.FormatFlags = textFormat.FormatFlags Or StringFormatFlags.NoWrap
		End If

		textFormat.FormatFlags = textFormat.FormatFlags Or StringFormatFlags.MeasureTrailingSpaces Or StringFormatFlags.FitBlackBox

		Dim appData As New AppearanceData()
		Dim flags As AppearancePropFlags =
			AppearancePropFlags.FontData Or
			AppearancePropFlags.FontName Or
			AppearancePropFlags.FontSize Or
			AppearancePropFlags.FontBold Or
			AppearancePropFlags.FontItalic Or
			AppearancePropFlags.FontStrikeout Or
			AppearancePropFlags.FontUnderline

		Me.ResolveAppearance(appData, flags)

		Dim textFont As Font = grid.Font
		' A font is created only when the resolved appearance carries font settings. Otherwise
		' the grid's font is used.
		Dim testFont As Font = appData.CreateFont(textFont)
		If testFont IsNot Nothing Then
			textFont = testFont
		End If

		Dim preferredSize As Size = gr.MeasureString(text, textFont, PointF.Empty, textFormat).ToSize()
		' ToSize truncates the fractional width, and the extra pixel keeps the measured text
		' from being clipped.
		preferredSize.Width += 1 '1  guard

		' Only the font created here is disposed. The grid's font is not disposed.
		If testFont IsNot Nothing Then
			testFont.Dispose()
		End If
		testFont = Nothing

		If textFormat IsNot Nothing Then
			textFormat.Dispose()
		End If
		textFormat = Nothing

		Return preferredSize
	End Function
End Class
