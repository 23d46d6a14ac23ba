#Region "Imports statements"

Imports System
Imports System.Security.Permissions
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports Infragistics.Shared
Imports Infragistics.Shared.Serialization


#End Region ' Imports statements

#Region "RowLayout Class"

''' <summary>
''' RowLayout holds a saved row layout for a band.
''' </summary>
''' <remarks>
''' <p class="body">The <b>RowLayout</b> object represents a single layout that defines the
''' appearance of a band when it is displayed. There are several properties of the layout
''' object that directly affect the layout appearance.</p>
''' </remarks>
<TypeConverter(GetType(RowLayout.RowLayoutTypeConverter)), Serializable()> _
Public Class RowLayout
    Inherits Infragistics.Shared.KeyedSubObjectBase
    Implements System.Runtime.Serialization.ISerializable

    ''' <summary>
    ''' The designer recreates the layout through this key-only constructor. Nothing here sets
    ''' the parent collection, so Band returns Nothing, and the fields keep their initializer
    ''' defaults.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Sub New(ByVal key As String)
        MyBase.New(key)
    End Sub


    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <param name="parentCollection">Parent collection this object belongs to</param>
    ''' <param name="key">Key</param>
    ''' 
    Friend Sub New(ByVal parentCollection As RowLayoutsCollection, ByVal key As String)
        ' The base receives the key before the null check runs.
        MyBase.New(key)

        If parentCollection Is Nothing Then
            Throw New ArgumentNullException("parentCollection")
        End If

        ' Set the member variable
        '
        Me._parentCollection = parentCollection

        ' At this point _columnInfos is Nothing, so ResetColumnInfos does nothing. The other
        ' resets write values equal to the field defaults, so their setters see no change and
        ' raise no notification.
        Me.Reset()
    End Sub

    ''' <summary>
    ''' Reset runs first because GetObjectData writes only non-default values. Any property
    ''' absent from the stream keeps its default, and entry names not listed below are ignored.
    ''' The parent collection is not stored, so it stays Nothing.
    ''' </summary>
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As StreamingContext)
        Me.Reset()

        Dim entry As SerializationEntry

        Dim itr As SerializationInfoEnumerator = info.GetEnumerator()

        While itr.MoveNext()
            entry = itr.Current
            Select Case entry.Name
                Case "Tag"
                    MyBase.DeserializeTag(entry)
                    Exit Select
                Case "Key"
                    Me.Key = CType(Utils.DeserializeProperty(entry, GetType(System.String), Me.Key), System.String)
                    Exit Select
                Case "ColumnInfos"
                    ' A serialized ColumnInfos entry replaces the whole collection. When the
                    ' entry is absent, the collection stays uncreated.
                    Me._columnInfos = CType(Utils.DeserializeProperty(entry, GetType(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfosCollection), Nothing), Infragistics.Win.UltraWinGrid.RowLayoutColumnInfosCollection)
                    Exit Select
                Case "RowLayoutLabelPosition"
                    Me._rowLayoutLabelPosition = CType(Utils.DeserializeProperty(entry, GetType(LabelPosition), Me._rowLayoutLabelPosition), LabelPosition)
                    Exit Select
                Case "RowLayoutLabelStyle"
                    Me._rowLayoutLabelStyle = CType(Utils.DeserializeProperty(entry, GetType(Infragistics.Win.UltraWinGrid.RowLayoutLabelStyle), Me._rowLayoutLabelStyle), Infragistics.Win.UltraWinGrid.RowLayoutLabelStyle)
                    Exit Select
                Case "CardView"
                    Me._cardView = CType(Utils.DeserializeProperty(entry, GetType(System.Boolean), Me._cardView), System.Boolean)
                    Exit Select
                Case "CardViewStyle"
                    Me._cardViewStyle = CType(Utils.DeserializeProperty(entry, GetType(CardStyle), Me._cardViewStyle), CardStyle)
                    Exit Select

            End Select
        End While
    End Sub

    ' Private member variables
    '
    Private _columnInfos As RowLayoutColumnInfosCollection = Nothing
    Private _parentCollection As RowLayoutsCollection = Nothing

    Private _rowLayoutLabelPosition As LabelPosition = LabelPosition.Default
    Private _rowLayoutLabelStyle As Infragistics.Win.UltraWinGrid.RowLayoutLabelStyle = Infragistics.Win.UltraWinGrid.RowLayoutLabelStyle.Separate
    Private _cardView As Boolean = False
    Private _cardViewStyle As CardStyle = CardStyle.MergedLabels

#Region "Key"
    <LocalizedCategory("LC_Default"), _
    MergableProperty(False), _
    Browsable(False), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overrides Property Key() As String
        Get
            Return MyBase.Key
        End Get
        Set(ByVal Value As String)
            MyBase.Key = Value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Returns the parent collection
    ''' </summary>
    Friend ReadOnly Property ParentCollection() As RowLayoutsCollection
        Get
            Return Me._parentCollection
        End Get
    End Property

    ''' <summary>
    ''' Returns the owner band
    ''' </summary>
    Friend ReadOnly Property Band() As UltraGridBand
        Get
            Dim collection As RowLayoutsCollection = Me.ParentCollection

            If collection Is Nothing Then
                Return Nothing
            End If

            Return collection.Band

        End Get
    End Property

    ''' <summary>
    ''' InitializeFrom method
    ''' </summary>
    Friend Overloads Sub InitializeFrom(ByVal source As RowLayout)
        ' Fields are copied directly, bypassing the setters, so no enum validation runs and no
        ' NotifyPropChange is raised. The source must not be Nothing.
        Me._rowLayoutLabelPosition = source._rowLayoutLabelPosition

        Me._rowLayoutLabelStyle = source._rowLayoutLabelStyle

        Me._cardView = source._cardView

        Me._cardViewStyle = source._cardViewStyle

        ' When the source has column infos, the local collection is created if needed. When it
        ' has none, an existing local collection is reset rather than dropped.
        If Nothing IsNot source._columnInfos Then
            Me.ColumnInfos.InitializeFrom(source._columnInfos)
        ElseIf Nothing IsNot Me._columnInfos Then
            Me._columnInfos.Reset()
        End If
    End Sub

    ''' <summary>
    ''' This requires an owning band, because it reads every column and the band-level settings
    ''' from it. Reset runs first so values from an earlier copy do not survive.
    ''' </summary>
    Private Sub CopyCurrent()
        Me.Reset()
        Dim i As Integer
        For i = 0 To Me.Band.Columns.Count - 1
            Dim column As UltraGridColumn = Me.Band.Columns(i)
            Me.ColumnInfos(column).InitializeFrom(column.RowLayoutColumnInfo)
        Next i

        ' This assignment goes through the property setter, so a changed label position raises
        ' a notification.
        Me.RowLayoutLabelPosition = Me.Band.RowLayoutLabelPosition

        Me.RowLayoutLabelStyle = Me.Band.RowLayoutLabelStyle

        Me.CardView = Me.Band.CardView

        Me.CardViewStyle = Me.Band.CardSettings.Style

    End Sub

#Region "RowLayoutColumnInfos"

    ''' <summary>
    ''' A collection of <see cref="RowLayoutColumnInfo">RowLayoutColumnInfos</see>.
    ''' </summary>
    ''' <remarks>
    ''' <p class="body">The <b>RowLayoutColumnInfos</b> collection is accessed through
    ''' the <see cref="ColumnInfos">ColumnInfos</see> property of the <see cref="RowLayout"/> object.</p>
    ''' <seealso cref="ColumnInfos"/>
    ''' </remarks>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content), _
    LocalizedDescriptionAttribute("LDR_RowLayout_P_ColumnInfos")> _
    Public ReadOnly Property ColumnInfos() As RowLayoutColumnInfosCollection
        Get
            ' The collection is created on first access. ShouldSerializeColumnInfos and
            ' GetObjectData check the field instead, so asking whether to serialize never
            ' creates it.
            If Me._columnInfos Is Nothing Then
                Me._columnInfos = New RowLayoutColumnInfosCollection(Me)
            End If
            Return Me._columnInfos
        End Get
    End Property

#End Region ' RowLayoutColumnInfos

#Region "RowLayoutLabelPosition"

    ''' <summary>
    ''' Returns or sets the position of the label within the cell. This property is of type Enum LabelPosition.
    ''' </summary>
    ''' <value>RowLayout label position</value>
    ''' <remarks>
    ''' <para class="body">In order for the property setting of this property to be applied, you must also
    ''' enable RowLayout functionality. This is done by setting either the 
    ''' <see cref="UltraGridBand.RowLayoutCellBorderStyle">RowLayoutCellBorderStyle</see> or 
    ''' <see cref="UltraGridBand.CardView">CardView</see> property.</para>
    ''' </remarks>
    <LocalizedDescription("LDR_RowLayout_P_RowLayoutLabelPosition")> _
    Public Property RowLayoutLabelPosition() As LabelPosition
        Get
            Return Me._rowLayoutLabelPosition
        End Get
        Set(ByVal Value As LabelPosition)
            ' Validation runs only when the value changes, and an undefined value raises
            ' InvalidEnumArgumentException. Of the setters, only this one raises
            ' NotifyPropChange.
            If Me._rowLayoutLabelPosition <> CType(Value, LabelPosition) Then
                If Not [Enum].IsDefined(GetType(LabelPosition), Value) Then
                    Throw New InvalidEnumArgumentException("RowLayoutLabelPosition", CInt(Value), GetType(LabelPosition))
                End If

                Me._rowLayoutLabelPosition = CType(Value, LabelPosition)
                Me.NotifyPropChange(PropertyIds.LabelPosition)
            End If
        End Set
    End Property

    Protected Function ShouldSerializeRowLayoutLabelPosition() As Boolean
        Return (LabelPosition.Default <> Me._rowLayoutLabelPosition)
    End Function

#End Region

#Region "RowLayoutLabelStyle"

    ''' <summary>
    ''' Returns or sets the style of the labels in the row layout.
    ''' </summary>
    Public Property RowLayoutLabelStyle() As Infragistics.Win.UltraWinGrid.RowLayoutLabelStyle
        Get
            Return Me._rowLayoutLabelStyle
        End Get
        Set(ByVal Value As Infragistics.Win.UltraWinGrid.RowLayoutLabelStyle)
            ' An undefined value is rejected, but no property change notification is raised.
            If Me._rowLayoutLabelStyle <> Value Then
                If Not [Enum].IsDefined(GetType(Infragistics.Win.UltraWinGrid.RowLayoutLabelStyle), Value) Then
                    Throw New InvalidEnumArgumentException("RowLayoutLabelStyle", CInt(Value), GetType(Infragistics.Win.UltraWinGrid.RowLayoutLabelStyle))
                End If

                Me._rowLayoutLabelStyle = Value
            End If
        End Set
    End Property

#End Region


#Region "CardView Properties"

#Region "CardView"

    ''' <summary>
    ''' When True, the band elements are displayed as individual cards.
    ''' </summary>
    ''' <remarks>
    ''' <para class="body">When this property is True, the grid shows each 
    ''' record (row) from the band as an individual element or <i>card</i>. The
    ''' most prominent characteristic of Card-View is the layout. Columns from the band
    ''' are stacked one above the other and as many as will fit are displayed 
    ''' vertically when the grid is in cardview mode.</para>
    ''' </remarks>
    <LocalizedDescription("LD_UltraGridBand_P_CardView")> _
    Public Property CardView() As Boolean
        Get
            Return Me._cardView
        End Get
        Set(ByVal Value As Boolean)
            ' Any value is accepted with no change check and no notification.
            Me._cardView = Value
        End Set
    End Property

#End Region

#Region "CardViewStyle"

    ''' <summary>
    ''' Returns or sets the style for displaying cards.
    ''' </summary>
    ''' <remarks>
    ''' <p class="note"><b>Note:</b> When this property is set to FixedSize the 
    ''' <see cref="UltraGridCardSettings.Width">Width</see> property of that band's
    ''' <see cref="UltraGridCardSettings">CardSettings</see> governs how many cards 
    ''' fit per row and will determine whether or not Horizontal scroll bars are shown.</p>
    ''' </remarks>
    <LocalizedDescription("LD_UltraGridCardSettings_P_Style")> _
    Public Property CardViewStyle() As CardStyle
        Get
            Return Me._cardViewStyle
        End Get
        Set(ByVal Value As CardStyle)
            If Me._cardViewStyle <> CType(Value, CardStyle) Then
                If Not [Enum].IsDefined(GetType(CardStyle), Value) Then
                    Throw New InvalidEnumArgumentException("CardViewStyle", CInt(Value), GetType(CardStyle))
                End If

                Me._cardViewStyle = CType(Value, CardStyle)
            End If
        End Set
    End Property

#End Region

#End Region

    ''' <summary>
    ''' Column info i is first tried against column i. If that index is out of range or that
    ''' column cannot take the info, the first column that can take it is used. An info that
    ''' fits no column is skipped.
    ''' </summary>
    Public Sub Apply()
        Dim i As Integer, k As Integer
        For i = 0 To Me.ColumnInfos.Count - 1
            Dim info As RowLayoutColumnInfo = Me.ColumnInfos(i)
            Dim columns As ColumnsCollection = Me.Band.Columns
            If i < columns.Count AndAlso columns(i).RowLayoutColumnInfo.CanInitializeFrom(info) Then
                columns(i).RowLayoutColumnInfo.InitializeFrom(info)
            Else
                For k = 0 To columns.Count - 1
                    If columns(k).RowLayoutColumnInfo.CanInitializeFrom(info) Then
                        columns(k).RowLayoutColumnInfo.InitializeFrom(info)
                        Exit For
                    End If
                Next k
            End If

        Next i


        ' Band-level settings are written only after every column has been updated.
        Me.Band.RowLayoutLabelPosition = Me.RowLayoutLabelPosition

        Me.Band.RowLayoutLabelStyle = Me.RowLayoutLabelStyle

        Me.Band.CardView = Me.CardView

        Me.Band.CardSettings.Style = Me.CardViewStyle

        ' Cached row layout data is invalidated after all settings are written and before
        ' listeners hear about the change.
        Me.Band.DirtyRowLayoutCachedInfo()
        Me.Band.NotifyPropChange(PropertyIds.RowLayout)
    End Sub

#Region "Reset Method"

    ''' <summary>
    ''' Resets the properties of this RowLayout to their default values.
    ''' </summary>
    Public Sub Reset()
        ' ResetColumnInfos leaves an uncreated collection uncreated. The other resets go
        ' through the setters, so a changed label position notifies.
        Me.ResetColumnInfos()
        Me.ResetRowLayoutLabelPosition()
        Me.ResetRowLayoutLabelStyle()
        Me.ResetCardView()
        Me.ResetCardViewStyle()
    End Sub

    ''' <summary>
    ''' Resets the properties of this RowLayout to their default values,
    ''' or copies them from the band.
    ''' </summary>
    Public Sub Reset(ByVal fromBand As Boolean)
        ' copy the current layout into the selected layout 
        If fromBand = False Then
            ' False restores the defaults. True copies the band's current settings, which
            ' requires an owning band.
            Me.Reset()
        Else
            Me.CopyCurrent()
        End If
    End Sub

#End Region ' Reset Method

#Region "ShouldSerialize Method"

#Region "ShouldSerialize"

    ''' <summary>
    ''' This returns True if any part differs from its default. Key and Tag defaults come from
    ''' the base class.
    ''' </summary>
    Public Function ShouldSerialize() As Boolean
        Return (Me.ShouldSerializeKey() _
            OrElse Me.ShouldSerializeTag() _
            OrElse Me.ShouldSerializeCardView() _
            OrElse Me.ShouldSerializeCardViewStyle() _
            OrElse Me.ShouldSerializeRowLayoutLabelPosition() _
            OrElse Me.ShouldSerializeRowLayoutLabelStyle() _
            OrElse Me.ShouldSerializeColumnInfos())
    End Function

#End Region


#Region "ResetRowLayoutLabelStyle"

    Public Sub ResetRowLayoutLabelStyle()
        Me.RowLayoutLabelStyle = Infragistics.Win.UltraWinGrid.RowLayoutLabelStyle.Separate
    End Sub

#End Region ' ResetRowLayoutLabelStyle


#Region "ResetColumnInfos"

    Public Sub ResetColumnInfos()
        If Not Me._columnInfos Is Nothing Then
            Me._columnInfos.Reset()
        End If
    End Sub

#End Region ' ResetColumnInfos


#Region "ResetRowLayoutLabelPosition"

    Public Sub ResetRowLayoutLabelPosition()
        Me.RowLayoutLabelPosition = LabelPosition.Default
    End Sub
#End Region

#Region "ResetCardView"

    Public Sub ResetCardView()
        Me.CardView = False
    End Sub

#End Region

#Region "ResetCardViewStyle"

    Public Sub ResetCardViewStyle()
        Me.CardViewStyle = CardStyle.MergedLabels
    End Sub

#End Region

#Region "ShouldSerializeColumnInfos"

    Protected Function ShouldSerializeColumnInfos() As Boolean
        ' The field is checked directly so the collection is not created just to answer this.
        Return (Not Me._columnInfos Is Nothing) _
            AndAlso Me._columnInfos.ShouldSerialize()
    End Function

#End Region ' ShouldSerializeColumnInfos

#Region "ShouldSerializeCardView"

    Protected Function ShouldSerializeCardView() As Boolean
        ' The default is False, so only True is worth storing.
        Return (Me._cardView)
    End Function

#End Region ' ShouldSerializeCardView
#Region "ShouldSerializeCardViewStyle"

    Protected Function ShouldSerializeCardViewStyle() As Boolean
        Return (Me._cardViewStyle <> CardStyle.MergedLabels)
    End Function

#End Region ' ShouldSerializeCardViewStyle

#Region "ShouldSerializeRowLayoutLabelStyle"

    Protected Function ShouldSerializeRowLayoutLabelStyle() As Boolean
        Return (Me._rowLayoutLabelStyle <> Infragistics.Win.UltraWinGrid.RowLayoutLabelStyle.Separate)
    End Function

#End Region ' ShouldSerializeRowLayoutLabelStyle

#End Region ' ShouldSerialize Method

#Region "ISerializable Implementation"

    ''' <summary>
    ''' Only non-default values are written, using the same tests as the ShouldSerialize
    ''' methods. The entry names must match the Case labels in the deserializing constructor.
    ''' </summary>
    Private Overloads Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
        Me.SerializeTag(info)

        If Me.ShouldSerializeKey() Then
            Utils.SerializeProperty(info, "Key", Me.Key)
        End If

        If (Not Me._columnInfos Is Nothing) AndAlso Me._columnInfos.ShouldSerialize() Then
            Utils.SerializeProperty(info, "ColumnInfos", Me._columnInfos)
        End If

        If Me.ShouldSerializeRowLayoutLabelPosition() Then
            Utils.SerializeProperty(info, "RowLayoutLabelPosition", Me._rowLayoutLabelPosition)
        End If

        If Me.ShouldSerializeRowLayoutLabelStyle() Then
            Utils.SerializeProperty(info, "RowLayoutLabelStyle", Me._rowLayoutLabelStyle)
        End If

        If Me.ShouldSerializeCardView() Then
            Utils.SerializeProperty(info, "CardView", Me._cardView)
        End If

        If Me.ShouldSerializeCardViewStyle() Then
            Utils.SerializeProperty(info, "CardViewStyle", Me._cardViewStyle)
        End If

    End Sub

#End Region ' ISerializable Implementation

#Region "TypeConverter Class"

    Public NotInheritable Class RowLayoutTypeConverter
        Inherits ExpandableObjectConverter

        ''' <summary>
        ''' InstanceDescriptor support lets the designer generate code that calls the key-only
        ''' constructor.
        ''' </summary>
        Public Overrides Function CanConvertTo(ByVal context As ITypeDescriptorContext, ByVal destinationType As Type) As Boolean
            If destinationType Is GetType(System.ComponentModel.Design.Serialization.InstanceDescriptor) Then
                Return True
            End If
            ' Always call the base to see if it can perform the conversion.
            Return MyBase.CanConvertTo(context, destinationType)
        End Function 'CanConvertTo

        Public Overloads Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As [Object], ByVal destinationType As Type) As Object
            If destinationType Is Nothing Then
                Throw New ArgumentNullException("destinationType")
            End If

            If destinationType Is GetType(System.ComponentModel.Design.Serialization.InstanceDescriptor) AndAlso TypeOf value Is RowLayout Then
                Dim rl As RowLayout = CType(value, RowLayout)

                ' The lookup finds the public constructor that takes a single String. Only the
                ' key is passed in that constructor call. If no such constructor is found, the
                ' base converter handles the conversion.
                Dim ctor As System.Reflection.ConstructorInfo = GetType(RowLayout).GetConstructor(New Type() {GetType(String)})

                If Not ctor Is Nothing Then
                    Return New System.ComponentModel.Design.Serialization.InstanceDescriptor(ctor, New Object() {rl.Key}, False)
                End If
            End If

            ' Always call base, in case it can convert to string for us.
            Return MyBase.ConvertTo(context, culture, value, destinationType)
        End Function 'ConvertTo

    End Class ' RowLayoutTypeConverter

#End Region ' TypeConverter Class

End Class

#End Region ' RowLayout Class
