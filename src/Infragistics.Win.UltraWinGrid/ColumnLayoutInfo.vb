' Keeps one RowLayoutColumnInfo per column of the owning row layout's band, in the same order as
' the band's Columns collection. The list is rebuilt lazily whenever Count, an indexer or GetItem
' is read after the band's column version or column count has changed. A rebuild matches existing
' infos to columns by column key, so settings follow a column when columns are reordered. Slots
' for columns without an info hold Nothing until GetItem(index) creates the info on first access.
' Serialization writes the tag plus each allocated info, and AddRange adds infos without a
' rebuild; ColumnLayoutInfo only forwards both constructors to its base.
#Region "Imports"
Imports System
Imports System.Drawing
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms

Imports Infragistics.Win
Imports Infragistics.Shared
Imports Infragistics.Shared.Serialization

Imports System.ComponentModel.Design

Imports System.Runtime.InteropServices
Imports Infragistics.Win.Layout
Imports System.Runtime.Serialization

#End Region

''' <summary>
''' Adds no state of its own; AddRange refuses instances of this subclass even though it derives
''' from RowLayoutColumnInfo.
''' </summary>
<Serializable(), TypeConverter( GetType( ExpandableObjectConverter ) )> _
Public Class ColumnLayoutInfo
	Inherits RowLayoutColumnInfo

#Region "Private Members"

	Friend Sub New( ByVal column As UltraGridColumn )
		MyBase.New( column )
	End Sub

	Protected Sub New( ByVal info As SerializationInfo, ByVal context As StreamingContext )
           MyBase.New( info, context )
       End Sub

#End Region

End Class

 ''' <summary>
 ''' Items come from matching against the band's columns rather than from callers, which is why
 ''' IsReadOnly reports True.
 ''' </summary>
 <Serializable(), TypeConverter( GetType( RowLayoutColumnInfosCollectionConverter ) ) > _
 Public Class RowLayoutColumnInfosCollection
      Inherits KeyedSubObjectsCollectionBase
      Implements System.Runtime.Serialization.ISerializable

#Region " Member Variables "

' Parent RowLayout.
'
Private m_rowLayout As RowLayout = Nothing

''' <summary>
''' Band ColumnsVersion recorded at the last completed rebuild; it stays -1 until one finishes.
''' </summary>
Private columnsCollectionVersion As Integer = -1
''' <summary>
''' Set for the duration of a rebuild so that any nested call to SynchronizeWithColumnsColection
''' returns at once instead of rebuilding the list it is replacing.
''' </summary>
Private inSynchronizeWithColumnsColection As Boolean = False

#End Region ' Member Variables

#Region " Constructor And Setup "

' Constructor.
   '
Friend Sub New( ByVal rowLayout As RowLayout )


	' The layout is required because Band, and through it every synchronization, is reached via
	' m_rowLayout.
	If rowLayout Is Nothing Then
		Throw New ArgumentNullException( "rowLayout" )
	End If

	Me.m_rowLayout = rowLayout

End Sub 'New

' Deserialization constructor.
'
Protected Sub New( ByVal info As SerializationInfo, ByVal context As StreamingContext )
	Me.Reset( )

       Dim entry As SerializationEntry

	Dim en As SerializationInfoEnumerator = info.GetEnumerator( )

	' An entry whose declared type is RowLayoutColumnInfo is read as an info whatever its name; of
	' the other entries only "Tag" is read and the rest are ignored.
	While en.MoveNext( )
		entry = en.Current

		If entry.ObjectType Is GetType( RowLayoutColumnInfo ) Then
			Dim ci As RowLayoutColumnInfo = DirectCast( Utils.DeserializeProperty( entry, _
				GetType( RowLayoutColumnInfo ), Nothing ), RowLayoutColumnInfo )

			If Not ci Is Nothing Then
                   ' This constructor never sets m_rowLayout, so Band returns Nothing and
                   ' SynchronizeWithColumnsColection leaves these infos untouched.
                   Me.InternalAdd( ci )
               End If
           Else
			Select Case entry.Name
				Case "Tag" : Me.DeserializeTag( entry )
			End Select
           End If
       End While
   End Sub

#End Region ' Constructor And Setup

#Region "RowLayout"

Private ReadOnly Property RowLayout() As RowLayout
	Get
		Return Me.m_rowLayout
	End Get
End Property

#End Region ' RowLayout

#Region "Band"

Friend ReadOnly Property Band() As UltraGridBand
	Get
		If Nothing Is Me.RowLayout Then
			Return Nothing
		Else
			Return Me.RowLayout.Band
		End If
	End Get
End Property

#End Region ' Band

#Region "InitializeFrom"

''' <summary>
''' Copies settings from another collection. Each info here first tries the source info at the same
''' index and, if that is missing or refused by CanInitializeFrom, the first acceptable info in the
''' whole source. Infos with no acceptable match keep their state.
''' </summary>
Friend Sub InitializeFrom(ByVal ciColl As RowLayoutColumnInfosCollection)
	
	' After clearing, the Count read below sees List.Count 0, which differs from any non-zero
	' column count, so the list is rebuilt with empty slots and Me(i) creates a fresh info for
	' each column before copying into it.
	Me.InternalClear()
       Dim i, j As Integer

       For i = 0 To Me.Count - 1
           Dim ciThis As RowLayoutColumnInfo = Me( i )
           ' Reads ciColl.List directly, so the source is taken as stored; a Nothing slot or an
           ' index past its end simply falls through to the scan.
           Dim ciOther As RowLayoutColumnInfo = If(i < ciColl.List.Count, TryCast(ciColl.List(i), RowLayoutColumnInfo), Nothing)

           If (Not (ciOther) Is Nothing AndAlso ciThis.CanInitializeFrom(ciOther)) Then
               ciThis.InitializeFrom(ciOther)
           Else
               For j = 0 To ciColl.List.Count - 1
                   ciOther = TryCast(ciColl.List(j), RowLayoutColumnInfo)

                   If (Not (ciOther) Is Nothing AndAlso ciThis.CanInitializeFrom(ciOther)) Then
                       ciThis.InitializeFrom(ciOther)
                       ' Only the first acceptable source info is copied.
                       Exit For
                   End If
               Next j
           End If
       Next i
   End Sub

#End Region ' InitializeFrom

#Region "SynchronizeWithColumnsColection"

Private Sub SynchronizeWithColumnsColection()
	If Me.inSynchronizeWithColumnsColection Then Return

	Me.inSynchronizeWithColumnsColection = True

	Try
           Dim parentBand As UltraGridBand = Me.Band
		Dim columns As ColumnsCollection = If(parentBand IsNot Nothing, parentBand.Columns, Nothing)

		' Without a band or columns there is nothing to match against, and the current list is
		' left as it is.
		If parentBand Is Nothing OrElse columns Is Nothing Then Return

		Dim currCount As Integer = columns.Count

		' The rebuild is skipped only when both the column version and the item count match; a
		' count mismatch alone, such as after InternalClear or AddRange, forces a rebuild.
		If Me.columnsCollectionVersion = parentBand.ColumnsVersion AndAlso _
			currCount = Me.List.Count Then Return

		' The version is not recorded on this path, so with zero columns each access clears the
		' empty list again.
		If 0 = currCount Then
			Me.InternalClear()
			Return
		End If

		Dim ciKeyToCIMap As New Hashtable( Me.List.Count, 1.0F )

		' Create dictionary of key to ci objects in ci collection.
		' 
           Dim i As Integer = 0
           While i < Me.List.Count
			Dim ci As RowLayoutColumnInfo = DirectCast( Me.List( i ), RowLayoutColumnInfo )

               If Nothing IsNot ci AndAlso Nothing IsNot ci.Column Then
				' Keyed by column key, so if two infos hold columns with the same key the later
				' one wins; infos with no column are dropped by the rebuild.
				ciKeyToCIMap( ci.Column.Key ) = ci
               End If
			i += 1
		End While

		' Now rebuild the list.
		' 
		Me.List.Clear()
		Me.List.Capacity = currCount

		' Reuse the existing ci object of each column by its key. Columns
		' without one get an empty slot that is filled in on first access.
		'
		i = 0
           While i < currCount
			' Example: old list [A, B] for keys "a" and "b" with columns now ordered b, c, a
			' becomes [B, Nothing, A].
			Dim col As UltraGridColumn = columns( i )
			Dim ciOld As RowLayoutColumnInfo = Nothing

               If ciKeyToCIMap.ContainsKey(col.Key) Then
				ciOld = TryCast( ciKeyToCIMap( col.Key ), RowLayoutColumnInfo )
               End If

               If ciOld IsNot Nothing Then
				' Rebinds the reused info to the current column object, which may be a different
				' instance with the same key.
				ciOld.InitColumn( col )
               End If
			' Nothing is added as well, so a list index always equals the column index that
			' GetItem(index) relies on.
			Me.List.Add( ciOld )
			i += 1
		End While

		' Recorded only after a full rebuild, so an exception above keeps the old version and the
		' next access tries again.
		Me.columnsCollectionVersion = parentBand.ColumnsVersion
	Finally
		Me.inSynchronizeWithColumnsColection = False
	End Try
End Sub

#End Region ' SynchronizeWithColumnsColection

#Region "ShouldSerialize"

''' <summary>
''' Counts slots, so a list holding only Nothing slots for columns without infos still reports True.
''' </summary>
Friend Function ShouldSerialize( ) As Boolean
	Return Me.List.Count > 0
End Function

#End Region ' ShouldSerialize

#Region " Public Members "

#Region "Overrides "

	''' <summary>
	''' Reads through Me(i), so getting All synchronizes and creates an info for every column.
	''' </summary>
	Public Overrides Property All() As Object()
		Get
			Dim items( Me.Count - 1 ) As Object

			For i As Integer = 0 To Me.Count - 1
				items( i ) = Me( i )
			Next i

			Return items
		End Get

		Set(ByVal Value As Object())
			Throw New NotSupportedException
		End Set

	End Property 'All

	''' <summary>
	''' Key lookup goes to the band's Columns collection, whose order the synchronized list mirrors;
	''' without a band the base lookup is used.
	''' </summary>
	Public Overrides Function IndexOf( ByVal key As String ) As Integer
		If Not Nothing Is Me.Band Then
			Return Me.Band.Columns.IndexOf( key )
		Else
			Return MyBase.IndexOf( key )
		End If
	End Function

	Protected Overrides Function GetItem( ByVal key As String ) As IKeyedSubObject
		Me.SynchronizeWithColumnsColection()

		Dim index As Integer = Me.IndexOf( key )

		If index < 0 Then
			Throw New ArgumentException( Infragistics.Shared.SR.GetString( "LE_ArgumentException_106" ), Infragistics.Shared.SR.GetString( "LE_ArgumentException_320" ) )
		End If

		Return DirectCast(Me.GetItem( index ),RowLayoutColumnInfo)
	End Function 'GetItem

	''' <summary>
	''' Creates the info for a slot that synchronization left Nothing, from the band column at the
	''' same index, and stores it so later reads return the same object. Without a band, a Nothing
	''' slot is returned as Nothing.
	''' </summary>
	Public Overrides Function GetItem( ByVal index As Integer ) As Object
           Me.SynchronizeWithColumnsColection()

           Dim ci As RowLayoutColumnInfo = DirectCast(Me.List( index ),RowLayoutColumnInfo)
           Dim parentBand As UltraGridBand = Me.Band

           ' If not initialized then set it.
           '
           If ci Is Nothing AndAlso _
               parentBand IsNot Nothing Then

               ci = New RowLayoutColumnInfo( parentBand.Columns( index ) )
               Me.List( index ) = ci

           End If

           Return ci
       End Function 'GetItem

	''' <summary>
	''' With a band attached, the synchronized count equals the band's column count.
	''' </summary>
	Public Overrides ReadOnly Property Count() As Integer
           Get
               ' SynchronizeWithColumnsCollection
               '
               Me.SynchronizeWithColumnsColection()

               Return MyBase.Count
           End Get

       End Property 'Count()

       Protected Overrides ReadOnly Property InitialCapacity() As Integer
           Get
               Return 5
           End Get
       End Property 'InitialCapacity


	<EditorBrowsable( EditorBrowsableState.Never )> _
	Public Overrides ReadOnly Property IsReadOnly( ) As Boolean
		Get
			Return True
		End Get
	End Property

	''' <summary>
	''' Property changes of any contained info are forwarded upward under the RowLayoutColumnInfo
	''' property id.
	''' </summary>
	Protected Overrides Sub OnSubObjectPropChanged( ByVal propChange As PropChangeInfo )
		Me.NotifyPropChange( PropertyIds.RowLayoutColumnInfo, propChange )
	End Sub

	Protected Overrides Sub OnDispose()
		MyBase.OnDispose()
       End Sub

#End Region ' Overrides

#End Region ' Public Members	

#Region " Public Members - Layout Infos "

	' Public read only property to get the layout info of a column.
	'
	Public Default ReadOnly Property Item( ByVal column As UltraGridColumn ) As RowLayoutColumnInfo
		Get
			' The column's Index is used as it stands, so it addresses whichever slot of this band
			' sits at that position.
			Return DirectCast( Me.GetItem( column.Index ), RowLayoutColumnInfo )
		End Get
	End Property 

	Public Default ReadOnly Property Item( ByVal columnKey As String ) As RowLayoutColumnInfo
		Get
			Return DirectCast( Me.GetItem( columnKey ), RowLayoutColumnInfo )
		End Get
	End Property 

	Public Default ReadOnly Property Item( ByVal index As Integer ) As RowLayoutColumnInfo
		Get
			' GetItem(index) synchronizes too; that second call returns early when nothing has
			' changed.
			Me.SynchronizeWithColumnsColection()

			Return DirectCast( Me.GetItem( index ), RowLayoutColumnInfo )
		End Get
	End Property 

#End Region ' Public Members - Layout Infos

' Resets the row layout column info objects to their initial state.
'
Public Sub Reset()
	' Resets each allocated info in place. It reads List directly, so no synchronization runs,
	' Nothing slots are skipped and no info is removed.
	Dim ci As RowLayoutColumnInfo

	' Iterate over the column info list and reset the layout info
	'
       Dim i As Integer = 0
       While i < Me.List.Count
           ci = TryCast(Me.List(i), RowLayoutColumnInfo)

           If Nothing IsNot ci Then
			ci.Reset()
           End If
		i += 1
       End While
End Sub 'Reset

' AddRange adds a list of RowLayoutColumnInfo objects to the
' collection without calling the SynchronizeWithColumnsColection method. This can
' be used in the initialize event where user may add a bunch of CIs, we don't
' want to be calling SynchronizeWithColumnsColection after every adding of a CI.
'
<EditorBrowsable( EditorBrowsableState.Never )> _
Public Sub AddRange( ByVal ciArr() As RowLayoutColumnInfo )
	' Rejected only when a band, layout and grid all exist and the grid is neither in design mode
	' nor initializing; with no band attached the infos are accepted.
	If Not Me.Band Is Nothing AndAlso Not Me.Band.Layout Is Nothing AndAlso Not Me.Band.Layout.Grid Is Nothing _
		AndAlso Not Me.Band.Layout.Grid.DesignMode AndAlso Not Me.Band.Layout.Grid.Initializing Then

		Throw New InvalidOperationException( "AddRange is not supported during runtime." )
	End If

	Dim i As Integer = 0
	While Not ciArr Is Nothing AndAlso i < ciArr.Length
		' ColumnLayoutInfo instances throw, Nothing entries are skipped, and a Nothing array adds
		' nothing.
		If TypeOf ciArr( i ) Is ColumnLayoutInfo Then
			Throw New InvalidOperationException( "Only RowLayoutColumnInfo objects can be added and " & _
				"not ColumnLayoutInfo." )
		ElseIf Not ciArr( i ) Is Nothing Then
			' Call InternalAdd on the base class for each ci which doesn't do the 
			' SynchronizeWithColumnsColection.
			' 
			MyBase.InternalAdd( ciArr( i ) )
		End If
		i += 1
	End While
End Sub 

#Region "ISerializable interface Methods - Serialization"

' Serializes the tag and the column info objects.
'
Private Sub GetObjectData( ByVal info As SerializationInfo, ByVal context As StreamingContext ) _
	Implements System.Runtime.Serialization.ISerializable.GetObjectData

	' The list index is used as the entry name, and Nothing slots are not written, so names can
	' skip numbers, as in "0" and "2"; reading back picks infos by type, not by name.
	Me.SerializeTag( info )

       Dim i As Integer = 0
       While i < Me.List.Count
           Dim ci As RowLayoutColumnInfo = TryCast(Me.List(i), RowLayoutColumnInfo)

           If (Not (ci) Is Nothing) Then
               Utils.SerializeProperty(info, i.ToString(), ci)
           End If

           i += 1
       End While
   End Sub

#End Region ' ISerializable interface Methods

End Class
