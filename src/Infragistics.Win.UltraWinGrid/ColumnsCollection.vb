#Region "Imports"

Imports Infragistics.Shared
Imports Infragistics.Win

Imports System
Imports System.Windows.Forms
Imports System.Drawing
Imports System.ComponentModel

Imports System.Runtime.Serialization
Imports Infragistics.Shared.Serialization

#End Region

#Region "ColumnsCollection Class"

''' <summary>
''' Collection class used to store columns
''' </summary>
<Serializable()> _
<ListBindable(False)> _
Public Class ColumnsCollection

	Inherits KeyedSubObjectsCollectionBase
	Implements ISerializable

	Dim _band As UltraGridBand
	Dim _initialCapacity As Integer = 5

	Public Sub New(ByVal band As UltraGridBand)
		MyBase.New()
		Me._band = band
	End Sub

	''' <summary>
	''' Called during deserialization of a collection (from serialization constructor)
	''' </summary>
	''' <param name="info">Serialization info</param>
	''' <param name="context">Serialization context</param>
	Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
		' The band stays Nothing until InitBand runs, so BumpColumnsVersion does nothing for
		' the columns added here.
		Me._band = Nothing

		For Each serEntry As SerializationEntry In info
			If serEntry.ObjectType Is GetType(UltraGridColumn) Then
				' A column entry that deserializes to Nothing is skipped.
				Dim column As UltraGridColumn = CType(Utils.DeserializeProperty(serEntry, GetType(UltraGridColumn), Nothing), UltraGridColumn)
				If Not column Is Nothing Then
					Me.InternalAdd(column)
				End If
			Else
				' Columns are told apart from other entries by type, not by name. Count can
				' only raise the capacity, never lower it below 5.
				Select Case serEntry.Name
					Case "Count"
						' This property is guaranteed to be written first, so use it 
						' to set the initial number of columns
						Me._initialCapacity = Math.Max(Me._initialCapacity, CType(Utils.DeserializeProperty(serEntry, GetType(System.Int32), Me._initialCapacity), Integer))

					Case "Tag"
						Me.DeserializeTag(serEntry)


				End Select
			End If
		Next serEntry
	End Sub

	''' <summary>
	''' Called during serialization of a collection (from ISerializable)
	''' </summary>
	''' <param name="info">Serialization info</param>
	''' <param name="context">Serialization context</param>
	Private Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
		' Count is written first so the deserializing constructor can size the collection
		' before the columns arrive. Each column is stored under its index as the entry name.
		Utils.SerializeProperty(info, "Count", Me.Count)
		For i As Integer = 0 To Me.Count - 1
			Utils.SerializeProperty(info, i.ToString(), Me(i))
		Next i

		Me.SerializeTag(info)
	End Sub

	''' <summary>
	''' Every column is unhooked and disposed before the list is emptied.
	''' </summary>
	Protected Overrides Sub OnDispose()
		Dim cursor As ColumnEnumerator = Me.GetEnumerator()
		Dim col As UltraGridColumn

		While cursor.MoveNext() = True

			col = cursor.Current

			RemoveHandler col.SubObjectPropChanged, Me.SubObjectPropChangeHandler
			col.Dispose()
		End While

		MyBase.InternalClear()

	End Sub


	' Added IsReadOnly override
	''' <summary>
	''' Returns false. Columns can always be added or removed to this collection.
	''' </summary>
	Public Overrides ReadOnly Property IsReadOnly() As Boolean
		Get
			' UWG804
			' return static false value
			Return False
		End Get
	End Property


	Friend Function AreThereAnyOtherVisibleColumns(ByVal column As UltraGridColumn) As Boolean
		For index As Integer = 0 To Me.Count - 1
			' When the band has groups, a column counts only if it and its group are both
			' shown. A column with no group never counts.
			If Not Me(index) Is column Then
				If Not Me(index).Hidden Then
					' If the band has column groups then ignore column
					' if its group is hidden
					'
					If Me._band.HasGroups Then
						If Not Me(index).Group Is Nothing AndAlso _
							False = Me(index).Group.Hidden Then
							Return True
						End If
					Else
						Return True
					End If
				End If
			End If
		Next index

		Return False

	End Function
	
	''' <summary>
	''' Returns the <see cref="UltraGridBand"/> that the columns collection belongs to.
	''' </summary>
	Public ReadOnly Property Band() As UltraGridBand
		Get
			Return Me._band
		End Get
	End Property

	''' <summary>
	''' Gets the <see cref="UltraGridColumn"/> with the specified index.
	''' </summary>
	''' <param name="index">The index of the column to return.</param>
	''' <returns>The column located at the specified index in the collection.</returns>
	Default Public ReadOnly Property Item(ByVal index As Integer) As UltraGridColumn
		Get
			Return CType(Me.GetItem(index), UltraGridColumn)
		End Get
	End Property

	''' <summary>
	''' Gets the <see cref="UltraGridColumn"/> with the specified <see cref="UltraGridColumn.Key">key</see>.
	''' </summary>
	''' <param name="key">The <see cref="UltraGridColumn.Key">key</see> of the column to return.</param>
	''' <returns>The <see cref="UltraGridColumn"/> with the specified <see cref="UltraGridColumn.Key">key</see> or null if the key doesn't exist in the collection.</returns>
	Default Public ReadOnly Property Item(ByVal key As String) As UltraGridColumn
		Get
			Return CType(Me.GetItem(key), UltraGridColumn)
		End Get
	End Property


	''' <summary>
	''' Returns the initial capacity of the collection.
	''' </summary>
	Protected Overrides ReadOnly Property InitialCapacity() As Integer
		Get
			Return Me._initialCapacity
		End Get
	End Property


	''' <summary>
	''' Returns or sets an array containing all the items in the collection.
	''' </summary>
	Public Overrides Property All() As Object()
		Get
			Return MyBase.All
		End Get

		Set(ByVal Value As Object())
			' The column list cannot be replaced wholesale; use Add, Insert and Remove
			' instead.
			Throw New NotSupportedException()
		End Set

	End Property

	
	''' <summary>
	''' Called when [sub object prop changed].
	''' </summary>
	''' <param name="propChange">The property change object.</param>
	Protected Overrides Sub OnSubObjectPropChanged(ByVal propChange As PropChangeInfo)

		' Column changes are passed on to listeners under the Columns property id.
		MyBase.NotifyPropChange(PropertyIds.Columns, propChange)

	End Sub

	''' <summary>
	''' Determines the minimum height needed by the taller columns.
	''' </summary>
	Friend ReadOnly Property MinHeightRequiredByColumns() As Integer
		Get
			Dim height As Integer = 0

			' Even though column's don't really have an inherent
			' height we need to make sure that there is enough
			' room in the row for the tallest element so that we 
			' don't cause clipping. Therefore look at all the
			' column's and if any have an edit type style we make
			' sure there is enough room for the default height of
			' an edit style element.
			'
			For i As Integer = 0 To Me.Count - 1 Step 1
				Dim column As UltraGridColumn = Me(i)

				Dim style As ColumnStyle = column.GetStyleResolved(Nothing)

				Select Case style

					Case ColumnStyle.DropDown,
						ColumnStyle.DropDownList,
						ColumnStyle.DropDownValidate,
						ColumnStyle.DropDownCalendar
						' The result is 0 when no column has a drop-down style and 16
						' otherwise; it does not grow with the number of such columns.
						height = Math.Max(16, height)

				End Select
			Next i

			Return height
		End Get

	End Property


	''' <summary>
	''' Appends a column object to this collection. Returns the index of the column.
	''' </summary>
	''' <returns>The added column</returns>
	''' <remarks>
	''' <p class="body">This method provides a convenient way to add a column to the UltraWinGrid where properties can be set in-line.</p>
	''' </remarks>
	Public Function Add() As UltraGridColumn

		Dim column As New UltraGridColumn(Me._band)

		Me.InternalAdd(column)

		Me.NotifyPropChange(PropertyIds.Add)

		Return column


	End Function

	''' <summary>
	''' Appends an <see cref="UltraGridColumn"/> object to this collection. Returns the index of the column.
	''' </summary>
	''' <param name="obj">An <see cref="UltraGridColumn"/> object to append to this collection.</param>
	''' <returns>The index of the added column.</returns>
	<EditorBrowsable(EditorBrowsableState.Never)> _
	Public Function Add(ByVal obj As Object) As Integer
		If obj Is Nothing Then
			Throw New ArgumentException(SR.GetString("LE_ArgumentException_113"))
		End If

		Dim column As UltraGridColumn = TryCast(obj, UltraGridColumn)

		If column Is Nothing Then
			Throw New ArgumentException(SR.GetString("LER_Exception_316", obj.GetType().Name))
		End If

		' A column already attached to a band is refused. Unlike the other Add overloads, this
		' one sends no Add notification.
		If column.Band IsNot Nothing Then
			Throw New ArgumentException(SR.GetString("LE_ArgumentException_115"))
		End If

		Return Me.InternalAdd(column)

	End Function

	Public ReadOnly Property IsFixedSize() As Boolean
		Get
			Return False
		End Get
	End Property

	''' <summary>
	''' Appends a column object to this collection.
	''' </summary>
	''' <returns>The added column</returns>
	Public Function Add(ByVal key As String) As UltraGridColumn

		' The key is validated before the column is built, so a rejected key leaves the
		' collection unchanged.
		Me.ValidateKeyDoesNotExist(key)

		Dim column As New UltraGridColumn(Me._band, key)

		Me.InternalAdd(column)

		Me.NotifyPropChange(PropertyIds.Add)

		Return column

	End Function


	Public Function Insert(ByVal index As Integer, ByVal key As String) As UltraGridColumn

		Me.ValidateKeyDoesNotExist(key)

		Dim col As UltraGridColumn = Nothing

		' A null key uses the keyless constructor. Unlike Add, no Add notification is sent.
		If key Is Nothing Then
			col = New UltraGridColumn(Me._band)
		Else
			col = New UltraGridColumn(Me._band, key)
		End If

		Me.InternalInsert(index, col)
			
		Return col
	End Function

	''' <summary>
	''' Appends a column object to this collection. Returns the index of the column.
	''' </summary>
	''' <returns>The index of the added column.</returns>
	''' <remarks>
	''' <p class="body">This method provides a convenient way to add a column to the UltraWinGrid where properties can be set in-line.</p>
	''' </remarks>
	''' <example>
	'''<code>
	''' Private Sub Add(ByVal colId As String, ByVal cap As String)
	''' 	Dim column As UltraGridColumn = UltraGrid1.DisplayLayout.Bands(0).Columns.Add(colId, cap)
	''' 	column.Width = 200
	''' 	column.CellAppearance.BackColor = Color.LightYellow
	''' 	column.Header.TextOrientation = New TextOrientationInfo(0, TextFlowDirection.Vertical)
	''' End Sub
	'''</code>
	''' <code>
	''' Private Sub Add(ByVal colId As String, ByVal cap As String)
	''' 	With me.UltraGrid1.DisplayLayout.Bands(0).Columns.Add(colId, cap)
	''' 		.Width = 200
	''' 		.CellAppearance.BackColor = Color.LightYellow
	''' 		.Header.TextOrientation = new TextOrientationInfo(0, TextFlowDirection.Vertical)
	''' 	End With
	''' End Sub
	'''</code>
	''' </example>
	Public Function Add(ByVal key As String, ByVal caption As String) As UltraGridColumn

		Me.ValidateKeyDoesNotExist(key)

		Dim column As New UltraGridColumn(Me._band, key)
		column.Header.Caption = caption

		Me.InternalAdd(column)

		Me.NotifyPropChange(PropertyIds.Add)

		Return column

	End Function

	Friend Function InternalAdd(ByVal column As UltraGridColumn) As Integer

		' UWG822
		' Hook the subobjectpropchanged event
		'
		AddHandler column.SubObjectPropChanged, Me.SubObjectPropChangeHandler

		' Every add, insert and removal bumps the band's columns version. The bump does
		' nothing while the band is Nothing.
		Me.BumpColumnsVersion()

		Return MyBase.InternalAdd(column)

	End Function

	Friend Sub InternalInsert(ByVal index As Integer, ByVal column As UltraGridColumn)

		MyBase.InternalInsert(index, column)
		Me.BumpColumnsVersion()

		' UWG822
		' Hook the subobjectpropchanged event
		'
		AddHandler column.SubObjectPropChanged, Me.SubObjectPropChangeHandler
	End Sub

	''' <summary>
	''' Returns the number of bound columns.
	''' </summary>
	Public ReadOnly Property BoundColumnsCount() As Integer
		Get
			' This is derived from the trailing unbound count, so it matches the real bound
			' count only while unbound columns stay at the end of the list.
			Return Me.Count - Me.UnboundColumnsCount
		End Get
	End Property

	Friend ReadOnly Property ChapteredColumnsCount() As Integer
		Get
			Dim numChaptered As Integer = 0
			For i As Integer = 0 To Count - 1
				If Me(i).IsChaptered Then
					numChaptered += 1
				End If
			Next i
			Return numChaptered
		End Get
	End Property

	''' <summary>
	''' Returns the number of unbound columns.
	''' </summary>
	Public ReadOnly Property UnboundColumnsCount() As Integer
		Get
			Dim unboundCount As Integer = 0
			' Counts only the trailing run of unbound columns and stops at the last bound one,
			' so it relies on unbound columns sitting after all bound ones. Example: bound,
			' bound, unbound, unbound gives 2, while bound, unbound, bound gives 0.
			For index As Integer = Me.Count - 1 To 0 Step -1
				If Me(index).IsBound Then
					Exit For
				End If
				unboundCount += 1
			Next index
			Return unboundCount
		End Get
	End Property

	''' <summary>
	''' Removes the column at the specified index from the collection.
	''' </summary>
	''' <param name="index">The index of the column to remove.</param>
	Public Sub Remove(ByVal index As Integer)
		' Removal by index and by key both go through Remove(Object), so the same null, type
		' and bound checks apply. A missing key yields Nothing and so throws the null-argument
		' exception.
		Me.Remove(CObj(Me(index)))
	End Sub

	''' <summary>
	''' Removes the column with the specified key from the collection.
	''' </summary>
	''' <param name="key">The Key of the column to remove.</param>
	Public Sub Remove(ByVal key As String)
		Me.Remove(CObj(Me(key)))
	End Sub

	''' <summary>
	''' Removes the column at the specified index from the collection.
	''' </summary>
	''' <param name="index">The index of the column to remove.</param>
	Public Sub RemoveAt(ByVal index As Integer)

		' An out-of-range index throws ArgumentException before anything changes.
		If index >= Me.Count OrElse index < 0 Then
			Throw New ArgumentException(SR.GetString("LE_ArgumentException_116"))
		End If

		Dim column As UltraGridColumn = Me(index)

		' Bound columns cannot be removed here; only unbound ones can.
		If column.IsBound Then
			Throw New ArgumentException(SR.GetString("LE_ArgumentException_117"))
		End If

		MyBase.InternalRemoveAt(index)
		Me.BumpColumnsVersion()

		If Not column Is Nothing Then
			RemoveHandler column.SubObjectPropChanged, Me.SubObjectPropChangeHandler
			Me.NotifyPropChange(PropertyIds.Remove)
		End If

	End Sub

	Friend Overloads Sub Clear()
		' The columns are unhooked but not disposed; InitAll disposes them before calling
		' this.
		Dim cursor As ColumnEnumerator = Me.GetEnumerator()
		Dim col As UltraGridColumn

		While cursor.MoveNext() = True

			col = cursor.Current

			RemoveHandler col.SubObjectPropChanged, Me.SubObjectPropChangeHandler
		End While

		MyBase.InternalClear()
		Me.BumpColumnsVersion()

	End Sub

	Friend Sub BumpColumnsVersion()
		If Not Me.Band Is Nothing Then
			Me.Band.BumpColumnsVersion()
		End If
	End Sub
	''' <summary>
	''' Removes any unbound columns from the collection.
	''' </summary>
	Public Sub ClearUnbound()
		If Me.Count < 1 Then
			Return
		End If

		Dim changed As Boolean = False

		' Columns are removed from the end, stopping at the first bound column, so an unbound
		' column placed before a bound one stays. The notification is sent once, and only if
		' something was removed.
		While Me.Count > 0 AndAlso Not Me(Me.Count - 1).IsBound

			RemoveHandler Me(Me.Count - 1).SubObjectPropChanged, Me.SubObjectPropChangeHandler
			Me.Band.BumpColumnsVersion()
			MyBase.InternalRemove(Me(Me.Count - 1))

			changed = True
		End While

		If changed Then
			Me.NotifyPropChange(PropertyIds.ClearUnbound, Nothing)
		End If
	End Sub

	Friend Sub ClearDrawCache()
		For i As Integer = 0 To Me.Count - 1
			Me(i).ClearDrawCache()
		Next i
	End Sub

	''' <summary>
	''' Allows you to enumerate the items in the collection using a foreach statement (For Each in Visual Basic).
	''' </summary>
	''' <returns> A ColumnEnumerator used to enumerate the collection.</returns>
	Public Overloads Function GetEnumerator() As ColumnEnumerator
		Return New ColumnEnumerator(Me)
	End Function

	Friend ReadOnly Property MaxHeaderFontHeight() As Integer
		Get
			Dim maxFontHeight As Integer = 0

			' The tallest resolved header font sets the result, which is 0 when there are no
			' columns.
			For i As Integer = 0 To Me.Count - 1
				Dim fontHeight As Integer = 0

				Dim appData As New AppearanceData()

				Me(i).Header.ResolveAppearance(appData, CType(65011720L, AppearancePropFlags))

				fontHeight = Me.Band.Layout.CalculateFontHeight(appData)

				maxFontHeight = Math.Max(fontHeight, maxFontHeight)
			Next i

			Return maxFontHeight
		End Get

	End Property

	Friend ReadOnly Property MaxHeaderPictureHeight() As Integer
		Get
			Return 0
		End Get
	End Property

	Friend Overloads Sub InitAll(ByVal categories As PropertyCategories)
		' Nothing is done unless the Bands category is requested.
		If (categories And PropertyCategories.Bands) = 0 Then
			Return
		End If

		' Display, print and export layouts keep their bound columns and only reset them. Any
		' other layout disposes and drops every column.
		If Me._band.Layout.IsDisplayLayout OrElse _
			Me._band.Layout.IsPrintLayout OrElse _
			Me._band.Layout.IsExportLayout Then

			Me.ClearUnbound()

			For i As Integer = 0 To Me.Count - 1
				Me(i).Reset()
				If Me(i).IsHeaderAllocated Then
					Me(i).Header.InternalResetVisiblePos()
				End If
			Next i

			Return
		End If

		Dim cursor As ColumnEnumerator = Me.GetEnumerator()
		Dim col As UltraGridColumn

		While cursor.MoveNext() = True

			col = cursor.Current

			RemoveHandler col.SubObjectPropChanged, Me.SubObjectPropChangeHandler
			col.Dispose()
		End While

		' next clear all the columns
		Me.Clear()

	End Sub

	Friend Overloads Sub InitializeFrom(ByVal source As ColumnsCollection, ByVal categories As PropertyCategories)

		' BR02401
		' 
		If source.ShouldSerializeTag( ) Then
			' The tag is copied only when the source would serialize it, so an unset source
			' tag leaves this tag as it is.
			Me.tagValue = source.Tag
		End If

		If Me._band.Layout.IsDisplayLayout OrElse _
			Me._band.Layout.IsPrintLayout OrElse _
			Me._band.Layout.IsExportLayout Then

			' An empty source resets this collection through InitAll, so unbound columns are
			' removed and bound ones are reset.
			If source.Count < 1 Then
				Me.InitAll(categories)
				Return
			End If

			' we need to to an O(2) search here due to the fact
			' that we need to preserve the unbound/drop down/drop
			' down validated columns by moving them to the end
			' of the collection
			'


			Dim found As Boolean

			' Each source column updates the first existing column that CanInitializeFrom
			' accepts. An unmatched unbound source column is appended, which keeps unbound
			' columns at the end. An unmatched bound source column is dropped. The cost is the
			' source count times this collection's count.
			For i As Integer = 0 To source.Count - 1
				found = False

				For ii As Integer = 0 To Me.Count - 1
					If Me(ii).CanInitializeFrom(source(i)) Then

						Me(ii).InitializeFrom(source(i), categories)

						found = True
						Exit For
					End If
				Next ii

				If Not found AndAlso Not source(i).IsBound Then
					Me.CreateAndAppendColumn(source(i), categories)
				End If
			Next i

			Return
		End If


		' first clear all the columns ( removes and
		' disposes any ultra only bound columns )
		Me.Clear()

		' then loop through the contained columns looking
		' to see if any were previously bound
		'
		If source.Count < 1 Then
			Return
		End If

		Dim k As Integer

		For k = 0 To source.Count - 1

			Me.CreateAndAppendColumn(source(k), categories)
		Next k

	End Sub

	Friend Sub CreateAndAppendColumn(ByVal source As UltraGridColumn, ByVal categories As PropertyCategories)
		' The copy belongs to this band and keeps the source key.
		Dim column As New UltraGridColumn(Me._band, source.Key)

		column.InitializeFrom(source, categories)

		Me.InternalAdd(column)
	End Sub


	Friend Sub InternalRemoveColumn(ByVal column As UltraGridColumn)
		' Unlike Remove, no bound check is made here.
		RemoveHandler column.SubObjectPropChanged, Me.SubObjectPropChangeHandler
		Me.InternalRemove(column)
		Me.BumpColumnsVersion()
		Me.NotifyPropChange(PropertyIds.Remove)
	End Sub


	''' <summary>
	''' Remove the specified column from the collection
	''' </summary>
	''' <param name="value"></param>
	''' <remarks>This method is called from Remove(int index) and Remove(String key), and when you say: band.Columns.Remove(column)</remarks>
	Public Sub Remove(ByVal value As Object)

		If value Is Nothing Then
			Throw New ArgumentException(SR.GetString("LE_ArgumentException_118"))
		End If

		Dim column As UltraGridColumn = TryCast(value, UltraGridColumn)

		If column Is Nothing Then
			Throw New ArgumentException(SR.GetString("LER_Exception_339", value.GetType().Name))
		End If

		'UWG2624
		If column.IsBound Then
			Throw New ArgumentException(SR.GetString("LE_ArgumentException_117"))
		End If

		RemoveHandler column.SubObjectPropChanged, Me.SubObjectPropChangeHandler

		MyBase.InternalRemove(column)
		Me.BumpColumnsVersion()
		Me.NotifyPropChange(PropertyIds.Remove)

	End Sub


	Friend Sub InitBand(ByVal band As UltraGridBand, ByVal calledFromEndInit As Boolean)
		' This re-points the collection and every column at the band. The deserializing
		' constructor leaves the band Nothing until this runs.
		Me._band = band

		For i As Integer = 0 To Me.Count - 1
			Me(i).InitBand(Me._band, calledFromEndInit)
		Next i
	End Sub

	'UWG2912
	Friend ReadOnly Property TotalBoundColumns() As Integer
		Get
			Dim boundCount As Integer = Me.Count
			' This uses the same trailing scan as UnboundColumnsCount, counting down from
			' Count. Example: bound, bound, unbound gives 2.
			For index As Integer = Me.Count - 1 To 0 Step -1
				If Me(index).IsBound Then
					Exit For
				End If
				boundCount -= 1
			Next index
			Return boundCount
		End Get
	End Property

	Friend Function Clone() As Object
		' The clone shares this band and copies all property categories through
		' InitializeFrom, so it follows the same layout-dependent rules.
		Dim cloneColl As New ColumnsCollection(Me._band)
		cloneColl.InitializeFrom(Me, PropertyCategories.All)
		Return cloneColl
	End Function
End Class

#End Region ' ColumnsCollection Class

#Region "ColumnEnumerator Class"

''' <summary>
''' The enumerator used for enumerating the elements of a <see cref="ColumnsCollection"/>
''' </summary>
Public Class ColumnEnumerator
	Inherits Infragistics.Shared.DisposableObjectEnumeratorBase

	''' <summary>
	''' Initializes a new instance of the <see cref="ColumnEnumerator"/> class for a <see cref="ColumnsCollection"/>
	''' </summary>
	''' <param name="columns">The <see cref="ColumnsCollection"/> to enumerate</param>
	Public Sub New(ByVal columns As ColumnsCollection)
		MyBase.New(columns)
	End Sub

	''' <summary>
	''' Gets the current item in a sequence of items in the collection
	''' </summary>
	''' <value>A <see cref="UltraGridColumn"/> in the collection.</value>
	Public Overloads ReadOnly Property Current() As UltraGridColumn
		Get
			Return CType(MyBase.Current, UltraGridColumn)
		End Get
	End Property
End Class

#End Region ' ColumnEnumerator Class
