' Holds a grid column's editing, formatting, masking, value-list and appearance settings. Most
' properties follow one pattern: a getter over a private field, and a setter that validates the
' value, skips assignments that change nothing and raises NotifyPropChange with a property id.
' ShouldSerializeX and ResetX pairs let the designer decide what to persist and how to restore
' defaults. Several members depend on the owning band and layout: Level is bounded by the band's
' LevelCount, Key and FieldLen defer to the bound PropertyDescriptor or DataColumn, and appearance
' holders and value lists attach to the layout's shared appearance collection. ValueList resolves
' lazily from a stored internal id or control name on first read, and changing it dirties the
' default editor so the cell editor is rebuilt.
Imports System.ComponentModel
Imports System.Windows.Forms
Imports Infragistics.Shared
Imports Infragistics.Win.UltraWinMaskedEdit

Partial Public Class UltraGridColumn
    Inherits Infragistics.Shared.KeyedSubObjectBase

#Region "Private Variables"

    ''' <summary>
    ''' Cached position in the band's Columns collection; Index checks it before trusting it and
    ''' recomputes it when the slot no longer holds this column.
    ''' </summary>
    Private _index As Integer
    ''' <summary>
    ''' Row level of the column inside its band; the Level setter keeps it within 0 to LevelCount -
    ''' 1.
    ''' </summary>
    Private _level As Integer
    ''' <summary>
    ''' Nothing means no format is set; ShouldSerializeFormat persists only a non-Nothing value.
    ''' </summary>
    Private _format As String
    ''' <summary>
    ''' Provider used together with Format; replacing it clears the cached parsed mask.
    ''' </summary>
    Private _formatInfo As IFormatProvider
    Private _activation As Activation
    Private _autoSizeEdit As DefaultableBoolean
    ''' <summary>
    ''' The three mask modes all treat MaskMode.Raw as their default, as their ShouldSerialize and
    ''' Reset members show.
    ''' </summary>
    Private _maskClipMode As Infragistics.Win.UltraWinMaskedEdit.MaskMode
    Private _maskDataMode As Infragistics.Win.UltraWinMaskedEdit.MaskMode
    Private _maskDisplayMode As Infragistics.Win.UltraWinMaskedEdit.MaskMode
    ''' <summary>
    ''' Stored as Int16; ShouldSerializeColSpan treats 1 as the default.
    ''' </summary>
    Private _colSpan As Int16
    ''' <summary>
    ''' Zero means no explicit length; for bound columns FieldLen then falls back to the
    ''' DataColumn's MaxLength.
    ''' </summary>
    Private _fieldLen As Integer
    ''' <summary>
    ''' ShouldSerializeAutoEdit and ResetAutoEdit treat True as the default.
    ''' </summary>
    Private _autoEdit As Boolean
    ''' <summary>
    ''' Backs IsBound; when set, Key reports the property descriptor's name and FieldLen and
    ''' IsReadOnly consult the data source.
    ''' </summary>
    Private _bound As Boolean
    Private _group As UltraGridGroup
    ''' <summary>
    ''' Live value list instance; when Nothing, the getter may resolve one from valueListId or
    ''' valueListControlName.
    ''' </summary>
    Private _valuelist As IValueList
    ''' <summary>
    ''' Untyped bounds shared with the obsolete MinDate and MaxDate, which read them only when they
    ''' hold a DateTime.
    ''' </summary>
    Private _minValue As Object
    Private _maxValue As Object
    Private _useEditorMaskSettings As Boolean

#End Region 'Private Variables

#Region "Properties"

    ''' <summary>
    ''' Exposes the descriptor of the bound data field, which Key, IsReadOnly, GetDataColumn and
    ''' IsNullable read for bound columns.
    ''' </summary>
    <Browsable(False) _
    , DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden) _
    , EditorBrowsable(EditorBrowsableState.Advanced) _
    > _
    Public ReadOnly Property PropertyDescriptor() As System.ComponentModel.PropertyDescriptor
        Get
            Return Me._propertyDescriptor
        End Get
    End Property

    <LocalizedDescription("LD_AppearanceCache_P_Level") _
    , LocalizedCategory("LC_Appearance") _
    , DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden) _
    > _
    Public Property Level() As Integer
        Get
            Return Me._level
        End Get
        Set(ByVal value As Integer)
            ' Rejects anything outside 0 to LevelCount - 1; with a LevelCount of 3, only 0, 1 and
            ' 2 pass, and -1 or 3 throw.
            If value < 0 OrElse value >= Me.Band.LevelCount Then
                Throw New ArgumentOutOfRangeException(SR.GetString("LE_ArgumentOutOfRangeException_69"), value, SR.GetString("LE_ArgumentOutOfRangeException_311"))
            End If

            ' With a single level the only value that passes the range check is 0, so
            ' InternalSetLevel is reached only when the band has several levels and the level
            ' actually changes.
            If Me._level <> value AndAlso Me.Band.LevelCount > 1 Then
                Me.InternalSetLevel(value, True)
            End If
        End Set
    End Property

    <Browsable(False) _
    , DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden) _
    > _
    Public ReadOnly Property IsFirstVisibleColumnOnLevel() As Boolean
        Get
            ' Identity check against the column behind the first visible header in the band's
            ' ordered header list.
            Return Me Is Me._band.OrderedColumnHeaders.FirstVisibleHeader.Column
        End Get
    End Property

    <LocalizedCategory("LC_Default") _
    , LocalizedDescription("LD_AppearanceCache_P_Index") _
    , DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden) _
    , MergableProperty(False) _
    > _
    Public ReadOnly Property Index() As Integer
        Get
            ' Fast path: the cached index is returned only if that slot still holds this very
            ' column; any exception from the indexer is swallowed and control falls through to the
            ' search.
            Try
                If Me Is Me._band.Columns(Me._index) Then
                    Return Me._index
                End If
            Catch
            End Try

            ' Slow path re-caches the position; for example, a column cached at 4 whose
            ' predecessor was removed fails the check above and is found again at 3.
            Me._index = Me._band.Columns.IndexOf(Me)
            Return Me._index
        End Get
    End Property

    <LocalizedDescription("LD_AppearanceCache_P_Format") _
    , LocalizedCategory("LC_Appearance") _
    , Localizable(True) _
    > _
    Public Property Format() As String
        Get
            Return Me._format
        End Get
        Set(ByVal value As String)
            ' The shared String.Equals accepts Nothing on either side, so assigning Nothing when
            ' no format is set raises no notification.
            If Not String.Equals(Me._format, value) Then
                Me._format = value
                Me.NotifyPropChange(PropertyIds.ColumnFormat)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Only a non-Nothing format is persisted, so the Nothing written by ResetFormat marks the
    ''' default state.
    ''' </summary>
    Protected Friend Function ShouldSerializeFormat() As Boolean
        Return Me._format IsNot Nothing
    End Function
    <EditorBrowsable(EditorBrowsableState.Advanced)> _
    Public Sub ResetFormat()
        Me._format = Nothing
    End Sub

    <Browsable(False) _
    , DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden) _
    > _
    Public Property FormatInfo() As IFormatProvider
        Get
            Return Me._formatInfo
        End Get
        Set(ByVal value As IFormatProvider)
            ' Compared by reference, so assigning a different provider object, even an equivalent
            ' one, clears the parsed mask and raises the same ColumnFormat id that Format uses.
            If Me._formatInfo IsNot value Then
                Me._formatInfo = value
                Me.ClearCachedParsedMask()
                Me.NotifyPropChange(PropertyIds.ColumnFormat)
            End If
        End Set
    End Property

    <Browsable(False)> _
    Public ReadOnly Property IsReadOnly() As Boolean
        Get
            ' A read-only band makes every column read-only; otherwise only a bound column can be
            ' read-only, through its property descriptor, and an unbound column reports False
            ' here.
            If Me.Band.IsReadOnly Then
                Return True
            End If

            Return Me.IsBound AndAlso Me.PropertyDescriptor.IsReadOnly
        End Get
    End Property

    <LocalizedDescription("LD_AppearanceCache_P_Group") _
    , Browsable(False) _
    , DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden) _
    > _
    Public Property Group() As UltraGridGroup
        Get
            Return Me._group
        End Get
        Set(ByVal value As UltraGridGroup)
            ' Group changes are routed through SetGroup, which receives -1 and the column's
            ' current level; assigning the group already held does nothing.
            If value IsNot Me.Group Then
                Me.SetGroup(value, -1, Me._level)
            End If
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden) _
    , Browsable(False) _
    > _
    Public ReadOnly Property IsBound() As Boolean
        Get
            Return Me._bound
        End Get
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden) _
    , LocalizedCategory("LC_Default") _
    , MergableProperty(False) _
    , LocalizedDescription("LD_AppearanceCache_P_Key") _
    > _
    Public Overrides Property Key() As String
        Get
            ' A bound column's key always comes from the data field name, ignoring whatever key
            ' the base class holds.
            If Me.IsBound AndAlso Me._propertyDescriptor IsNot Nothing Then
                Return Me._propertyDescriptor.Name
            End If

            Return MyBase.Key
        End Get
        Set(ByVal value As String)
            ' Renaming a bound column is refused once its band belongs to a display, print or
            ' export layout; bound columns in other layouts still store the new key, though the
            ' getter keeps reporting the descriptor name.
            If Me.IsBound AndAlso Me._band IsNot Nothing AndAlso Me._band.Layout IsNot Nothing Then
                If Me._band.Layout.IsDisplayLayout OrElse Me._band.Layout.IsPrintLayout OrElse Me._band.Layout.IsExportLayout Then
                    Throw New NotSupportedException(SR.GetString("LE_NotSupportedException_71"))
                End If
            End If

            ' Compares against the effective Key from the getter, so for a bound column the
            ' descriptor name is what the new value is checked against.
            If Not Me.Key.Equals(value) Then
                MyBase.Key = value
                Me.NotifyPropChange(PropertyIds.Key, Nothing)
            End If
        End Set
    End Property
    Public Overrides Function ShouldSerializeKey() As Boolean
        ' Bound columns never persist a key because the getter rebuilds it from the descriptor;
        ' unbound columns persist only a key with at least one character.
        If Me._bound Then
            Return False
        End If

        Return Me.Key.Length > 0
    End Function
    <EditorBrowsable(EditorBrowsableState.Advanced)> _
    Public Overrides Sub ResetKey()
        ' Only unbound keys are cleared, and the base Key is written directly, so the override's
        ' layout check and change notification are bypassed.
        If Not Me.IsBound Then
            MyBase.Key = String.Empty
        End If
    End Sub

#Region "CellActivation"

    <LocalizedDescription("LD_AppearanceCache_P_CellActivation") _
    , LocalizedCategory("LC_Behavior") _
    > _
    Public Property CellActivation() As Activation
        Get
            Return Me._activation
        End Get
        Set(ByVal Value As Activation)
            ' Enum.IsDefined rejects integers cast to Activation that match no named member.
            If Not System.Enum.IsDefined(GetType(Activation), Value) Then
                Throw New ArgumentException(SR.GetString("LE_ArgumentException_32"))
            End If

            If Me._activation <> Value Then
                Me._activation = Value
                Me.NotifyPropChange(PropertyIds.Activation, Nothing)
            End If
        End Set
    End Property
    ''' <summary>
    ''' AllowEdit is the default; ResetCellActivation goes through the setter, so it notifies only
    ''' when the value actually changes.
    ''' </summary>
    Protected Function ShouldSerializeCellActivation() As Boolean
        Return Me._activation <> Activation.AllowEdit
    End Function
    <EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
    Public Sub ResetCellActivation()
        Me.CellActivation = Activation.AllowEdit
    End Sub

#End Region 'CellActivation

#Region "CellAppearance"

    <LocalizedDescription("LD_AppearanceCache_P_CellAppearance") _
    , LocalizedCategory("LC_Appearance") _
    , DesignerSerializationVisibility(DesignerSerializationVisibility.Visible) _
    > _
    Public Property CellAppearance() As AppearanceBase
        Get
            ' The holder is created on first read and subscribed, so edits made inside the
            ' appearance bubble up through SubObjectPropChangeHandler; reading this property
            ' therefore allocates a holder.
            If Me.cellAppearanceHolder Is Nothing Then
                Me.cellAppearanceHolder = New AppearanceHolder()
                AddHandler Me.cellAppearanceHolder.SubObjectPropChanged, AddressOf Me.SubObjectPropChangeHandler
            End If

            ' set its AppearanceCollection
            If Not Me.Layout Is Nothing Then
                ' Reattached on every read, so a column that joined a layout after its holder was
                ' created picks up the layout's shared appearance collection.
                Me.cellAppearanceHolder.Collection = Me.Layout.Appearances
            End If

            Return Me.cellAppearanceHolder.Appearance
        End Get
        Set(ByVal Value As AppearanceBase)
            ' Proceeds when there is no holder, the holder has no appearance yet, or a different
            ' object is passed; assigning the appearance already held is a no-op.
            If (Me.cellAppearanceHolder Is Nothing) OrElse (Not Me.cellAppearanceHolder.HasAppearance) OrElse (Value IsNot Me.cellAppearanceHolder.Appearance) Then
                If Me.cellAppearanceHolder Is Nothing Then
                    Me.cellAppearanceHolder = New AppearanceHolder()
                    AddHandler Me.cellAppearanceHolder.SubObjectPropChanged, AddressOf Me.SubObjectPropChangeHandler
                End If

                ' set its AppearanceCollection
                If Not Me.Layout Is Nothing Then
                    Me.cellAppearanceHolder.Collection = Me.Layout.Appearances
                End If

                ' The holder's collection is refreshed before the new appearance is stored, in the
                ' same order as the getter.
                Me.cellAppearanceHolder.Appearance = Value

                ' notify the prop change
                Me.NotifyPropChange(PropertyIds.CellAppearance)
            End If
        End Set
    End Property

#End Region 'CellAppearance

#Region "CellButtonAppearance"

    <LocalizedDescription("LD_AppearanceCache_P_CellButtonAppearance") _
    , LocalizedCategory("LC_Appearance") _
    , DesignerSerializationVisibility(DesignerSerializationVisibility.Visible) _
    > _
    Public Property CellButtonAppearance() As AppearanceBase
        Get
            ' Same lazily created, subscribed holder as CellAppearance, kept separately for the
            ' cell's button.
            If Me.cellButtonAppearanceHolder Is Nothing Then
                Me.cellButtonAppearanceHolder = New AppearanceHolder()
                AddHandler Me.cellButtonAppearanceHolder.SubObjectPropChanged, AddressOf Me.SubObjectPropChangeHandler
            End If

            ' set its AppearanceCollection
            If Not Me.Layout Is Nothing Then
                Me.cellButtonAppearanceHolder.Collection = Me.Layout.Appearances
            End If

            Return Me.cellButtonAppearanceHolder.Appearance
        End Get
        Set(ByVal Value As AppearanceBase)
            ' Same three-way test as CellAppearance: a missing holder, an empty holder or a
            ' different object triggers the assignment and notification.
            If (Me.cellButtonAppearanceHolder Is Nothing) OrElse (Not Me.cellButtonAppearanceHolder.HasAppearance) OrElse (Value IsNot Me.cellButtonAppearanceHolder.Appearance) Then
                If Me.cellButtonAppearanceHolder Is Nothing Then
                    Me.cellButtonAppearanceHolder = New AppearanceHolder()
                    AddHandler Me.cellButtonAppearanceHolder.SubObjectPropChanged, AddressOf Me.SubObjectPropChangeHandler
                End If

                ' set its AppearanceCollection
                If Not Me.Layout Is Nothing Then
                    Me.cellButtonAppearanceHolder.Collection = Me.Layout.Appearances
                End If

                Me.cellButtonAppearanceHolder.Appearance = Value

                ' notify the prop change
                Me.NotifyPropChange(PropertyIds.CellButtonAppearance)
            End If
        End Set
    End Property
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden) _
    , Browsable(False) _
    > _
    Public ReadOnly Property HasCellButtonAppearance() As Boolean
        Get
            ' Unlike the getter, this never creates a holder, which is why ShouldSerialize and
            ' Reset test it first.
            Return (Not Me.cellButtonAppearanceHolder Is Nothing) AndAlso (Me.cellButtonAppearanceHolder.HasAppearance)
        End Get
    End Property
    Protected Function ShouldSerializeCellButtonAppearance() As Boolean
        Return Me.HasCellButtonAppearance AndAlso Me.cellButtonAppearanceHolder.ShouldSerialize()
    End Function
    <EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
    Public Sub ResetCellButtonAppearance()
        If Me.HasCellButtonAppearance Then
            ' Resetting happens only when an appearance exists, so a column that never had one
            ' raises no notification.
            Me.cellButtonAppearanceHolder.Reset()
            Me.NotifyPropChange(PropertyIds.CellButtonAppearance)
        End If
    End Sub

#End Region 'CellButtonAppearance

#Region "ValueList"

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden) _
    , LocalizedDescription("LD_AppearanceCache_P_ValueList") _
    , LocalizedCategory("LC_Behavior") _
    , Editor(GetType(ValueListEditor), GetType(System.Drawing.Design.UITypeEditor)) _
    , TypeConverter(GetType(IValueListTypeConverter)) _
    > _
    Public Property ValueList() As IValueList
        Get
            ' A held instance takes precedence over any pending id or control name.
            If Not Me._valuelist Is Nothing Then
                Dim valueListAsControl As Control = TryCast(Me._valuelist, Control)

                ' The ValueList may have been disposed (if it was a ComboBox, for example), and in this case,
                ' we should not continue to use the valuelist. Instead, we should set the ValueList property
                ' to null so that we don't try to reference the valuelist again.  We will also return null
                ' since the ValueList we have has been disposed.
                If Not valueListAsControl Is Nothing AndAlso valueListAsControl.IsDisposed Then
                    ' Assigning Nothing through the setter unsubscribes from the old list, dirties
                    ' the editor and raises the ValueList notification before Nothing is returned.
                    Me.ValueList = Nothing
                    Return Nothing
                End If

                Return Me._valuelist
            End If

            ' Deferred resolution: a nonzero internal id is looked up in the layout's ValueLists,
            ' which needs both band and layout; otherwise a stored control name is resolved with
            ' FindDropDownFromName.
            If Me.valueListId <> 0 AndAlso Not Me._band Is Nothing AndAlso Not Me._band.Layout Is Nothing Then
                Me._valuelist = Me._band.Layout.ValueLists.GetValueListFromInternalID(Me.valueListId)

                ' we need to reset the valueEditor variable b/c it holds a shared default editor
                ' and it won't know that it should have a combo editor
                ' 
                Me.DirtyDefaultEditor()

            ElseIf Not Me.valueListControlName Is Nothing Then
                ' reset any weak-typed ValueList referece to an 
                ' actual instance of one of the available drop-down
                ' form objects hanging around on the parent form.
                ' 
                Me._valuelist = Me.FindDropDownFromName(Me.valueListControlName)

                ' As with the id path, the editor is dirtied so it is rebuilt for the newly
                ' resolved drop-down.
                Me.DirtyDefaultEditor()
            End If

            ' Whether or not a list was found, the pending id and name are cleared, so resolution
            ' is attempted only on this read and later reads return the cached field.
            Me.valueListId = 0
            Me.valueListControlName = Nothing

            Return Me._valuelist
        End Get
        Set(ByVal Value As IValueList)
            ' Compared by reference; reassigning the same list does nothing.
            If Not Me._valuelist Is Value Then
                Dim newAppearances As ValueList = TryCast(Value, ValueList)

                ' Only the concrete ValueList type carries appearances that must be tied to a
                ' layout; other IValueList implementations skip this block.
                If Not newAppearances Is Nothing Then

                    ' if bound to a layout then make sure this valuelist's appearanceholder's
                    ' 'dirty tracking' object is that of the layout.
                    ' 
                    If Not Me.Layout Is Nothing Then
                        ' A list with no appearances, or disposed ones, is given the layout's
                        ' collection; one already tied to a different collection is rejected, so a
                        ' ValueList cannot share appearances across layouts.
                        If newAppearances.Appearances Is Nothing OrElse newAppearances.Appearances.Disposed Then
                            newAppearances.InitAppearances(Me.Band.Layout.Appearances)
                        ElseIf newAppearances.Appearances IsNot Me._band.Layout.Appearances Then
                            Throw New ArgumentException(SR.GetString("LE_ArgumentException_72"), SR.GetString("LE_ArgumentException_312"))
                        End If
                    End If
                End If

                ' when editing ValueList, we should commit the cell
                ' and exit from editing mode first 
                If Not Me.Layout Is Nothing _
                    AndAlso Not Me.Layout.ActiveCell Is Nothing _
                    AndAlso Me.Layout.ActiveCell.IsInEditMode _
                    AndAlso Me Is Me.Layout.ActiveCell.Column Then

                    ' Only the active cell of this very column leaves edit mode, before its editor
                    ' changes underneath it.
                    Me.Layout.ActiveCell.ExitEditMode(False, True)
                End If

                ' stop listening for changes from the old valuelist
                Dim newValueList As ValueList = TryCast(Value, ValueList)

                ' The old list must be unsubscribed before the field is overwritten, because
                ' afterwards the reference to it is gone.
                If TypeOf Me._valuelist Is ValueList Then
                    RemoveHandler DirectCast(Me._valuelist, ValueList).SubObjectPropChanged, AddressOf Me.SubObjectPropChangeHandler
                End If

                Me._valuelist = Value

                ' start listening for changes from the new valuelist
                If Not newValueList Is Nothing Then
                    ' Only ValueList instances are subscribed; other IValueList implementations
                    ' are stored without change tracking.
                    AddHandler newValueList.SubObjectPropChanged, AddressOf Me.SubObjectPropChangeHandler
                End If

                ' The default editor is dirtied so the next cell edit builds an editor suited to
                ' the new list, or to no list.
                Me.DirtyDefaultEditor()

                Me.NotifyPropChange(PropertyIds.ValueList, Nothing)
            End If
        End Set
    End Property
    Protected Function ShouldSerializeValueList() As Boolean
        ' HasValueList also counts a pending id or control name, so a list that has not been
        ' resolved yet is still persisted.
        Return Me.HasValueList
    End Function
    <EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced)> _
    Public Sub ResetValueList()
        If TypeOf Me._valuelist Is ValueList Then
            ' Clears the instance and both pending references, so HasValueList becomes False and
            ' the getter cannot resolve a list again.
            RemoveHandler DirectCast(Me._valuelist, ValueList).SubObjectPropChanged, AddressOf Me.SubObjectPropChangeHandler
        End If
        Me._valuelist = Nothing
        Me.valueListId = 0
        Me.valueListControlName = Nothing

        Me.DirtyDefaultEditor()
    End Sub
    Friend ReadOnly Property HasValueList() As Boolean
        Get
            ' Reads the fields directly, without the getter's lazy resolution or disposal check.
            Return Not Me._valuelist Is Nothing OrElse Me.valueListId <> 0 OrElse Not Me.valueListControlName Is Nothing
        End Get
    End Property

#End Region 'ValueList

    <DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    <Browsable(False)> _
    Public ReadOnly Property HasCellAppearance() As Boolean
        Get
            ' True only when a holder exists and holds an appearance; unlike CellAppearance's
            ' getter, this never allocates.
            Return (Not Me.cellAppearanceHolder Is Nothing) AndAlso (Me.cellAppearanceHolder.HasAppearance)
        End Get
    End Property
    Protected Function ShouldSerializeCellAppearance() As Boolean
        Return Me.HasCellAppearance AndAlso Me.cellAppearanceHolder.ShouldSerialize()
    End Function
    <EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
    Public Sub ResetCellAppearance()
        If Me.HasCellAppearance Then
            ' The holder is reset only when it holds an appearance, so untouched columns raise no
            ' notification.
            Me.cellAppearanceHolder.Reset()
            Me.NotifyPropChange(PropertyIds.CellAppearance)
        End If
    End Sub

#Region "AutoEdit"

    <LocalizedDescription("LD_AppearanceCache_P_AutoEdit") _
    , LocalizedCategory("LC_Behavior") _
    > _
    Public Property AutoEdit() As Boolean
        Get
            Return Me._autoEdit
        End Get
        Set(ByVal Value As Boolean)
            If Me._autoEdit <> Value Then
                Me._autoEdit = Value
                Me.NotifyPropChange(PropertyIds.AutoEdit, Nothing)
            End If
        End Set
    End Property
    Protected Function ShouldSerializeAutoEdit() As Boolean
        ' True is the default, so only a disabled AutoEdit is persisted.
        Dim defaultAutoEdit As Boolean = True
        Return Me._autoEdit <> defaultAutoEdit
    End Function
    <EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
    Public Sub ResetAutoEdit()
        ' Writes the field directly, so resetting raises no property change notification.
        Me._autoEdit = True
    End Sub

#End Region 'AutoEdit

#Region "MinDate and MaxDate"

    <EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
    Public Sub ResetMinDate()
        ' MinDate and MinValue share _minValue, so resetting either clears both.
        Me.ResetMinValue()
    End Sub

    <EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
    Public Sub ResetMaxDate()
        Me.ResetMaxValue()
    End Sub

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Obsolete("Use MinValue property instead", False)> _
    <Browsable(False)> _
    <EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    Public Property MinDate() As DateTime
        Get
            ' SetMinDateMaxDateDefault fills both defaults through its ByRef arguments, although
            ' this getter uses only the minimum.
            Dim minDateDefault As DateTime, maxDateDefault As DateTime

            Me.SetMinDateMaxDateDefault(minDateDefault, maxDateDefault)

            ' A non-DateTime bound, such as a numeric MinValue of 5 or Nothing, reads back as the
            ' default date.
            If TypeOf Me._minValue Is DateTime Then
                Return DirectCast(Me._minValue, DateTime)
            Else
                Return minDateDefault
            End If
        End Get
        Set(ByVal Value As DateTime)

            ' Boxed comparison: when _minValue holds no DateTime, Equals is False and the new
            ' value is always checked and stored.
            If Not Value.Equals(Me._minValue) Then
                ' Checked against the effective MaxDate, which is the default maximum when no
                ' DateTime maximum is stored; a minimum later than that maximum throws.
                If Value.CompareTo(Me.MaxDate) > 0 Then
                    Throw New ArgumentOutOfRangeException(SR.GetString("LER_Exception_311"), Value, SR.GetString("LER_Exception_331"))
                End If

                ' Stored without NotifyPropChange, and it replaces any non-date MinValue.
                Me._minValue = Value
            End If
        End Set
    End Property

    <Browsable(False)> _
    <Obsolete("Use MaxValue property instead", False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <EditorBrowsableAttribute([EditorBrowsableState].Never)> _
    Public Property MaxDate() As DateTime
        Get
            Dim minDateDefault As DateTime, maxDateDefault As DateTime
            Me.SetMinDateMaxDateDefault(minDateDefault, maxDateDefault)

            If TypeOf Me._maxValue Is DateTime Then
                Return DirectCast(Me._maxValue, DateTime)
            Else
                Return maxDateDefault
            End If
        End Get
        Set(ByVal Value As DateTime)
            ' Mirror of MinDate: the new maximum is checked against the effective MinDate, and a
            ' maximum earlier than it throws.
            If Not Value.Equals(Me._maxValue) Then
                If Value.CompareTo(Me.MinDate) < 0 Then
                    Throw New ArgumentOutOfRangeException(SR.GetString("LER_Exception_311"), Value, SR.GetString("LER_Exception_332"))
                End If

                Me._maxValue = Value
            End If
        End Set
    End Property

#End Region 'MinDate and MaxDate

#Region "MinValue"

    <TypeConverter(GetType(PrimitiveTypeConverter)) _
    , LocalizedDescription("LD_AppearanceCache_P_MinValue") _
    , LocalizedCategory("LC_Behavior") _
    , Editor(GetType(PrimitiveTypeUITypeEditor), GetType(System.Drawing.Design.UITypeEditor)) _
    > _
    Public Property MinValue() As Object
        Get
            ' Holds any object; the setter does no type check, ordering check against MaxValue, or
            ' notification.
            Return Me._minValue
        End Get
        Set(ByVal value As Object)
            Me._minValue = value
        End Set
    End Property
    Protected Friend Function ShouldSerializeMinValue() As Boolean
        ' Persistence depends on the shared serialization utility's IsSafelySerializable test of
        ' the stored object.
        Return Infragistics.Shared.Serialization.Utils.IsSafelySerializable(Me._minValue)
    End Function
    <EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
    Public Sub ResetMinValue()
        Me.MinValue = Nothing
    End Sub

#End Region 'MinValue

#Region "MaxValue"

    <LocalizedDescription("LD_AppearanceCache_P_MaxValue") _
    , TypeConverter(GetType(PrimitiveTypeConverter)) _
    , LocalizedCategory("LC_Behavior") _
    , Editor(GetType(PrimitiveTypeUITypeEditor), GetType(System.Drawing.Design.UITypeEditor)) _
    > _
    Public Property MaxValue() As Object
        Get
            Return Me._maxValue
        End Get
        Set(ByVal value As Object)
            Me._maxValue = value
        End Set
    End Property
    <EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
    Public Sub ResetMaxValue()
        ' Goes through the setter, which only assigns the field, so no notification follows.
        Me.MaxValue = Nothing
    End Sub
    Protected Friend Function ShouldSerializeMaxValue() As Boolean
        Return Infragistics.Shared.Serialization.Utils.IsSafelySerializable(Me._maxValue)
    End Function

#End Region 'MaxValue

#Region "AutoSizeEdit"

    <LocalizedDescription("LD_AppearanceCache_P_AutoSizeEdit") _
    , LocalizedCategory("LC_Behavior") _
    > _
    Public Property AutoSizeEdit() As DefaultableBoolean
        Get
            Return Me._autoSizeEdit
        End Get
        Set(ByVal Value As DefaultableBoolean)
            ' Rejects integers cast to DefaultableBoolean that match no named member.
            If Not System.Enum.IsDefined(GetType(DefaultableBoolean), Value) Then
                Throw New ArgumentException(SR.GetString("LE_ArgumentException_74"))
            End If

            If Me._autoSizeEdit <> Value Then
                Me._autoSizeEdit = Value
                Me.NotifyPropChange(PropertyIds.AutoSizeEdit, Nothing)
            End If
        End Set
    End Property
    Protected Function ShouldSerializeAutoSizeEdit() As Boolean
        ' Default is the unpersisted state; ResetAutoSizeEdit returns to it through the setter.
        Return Me._autoSizeEdit <> DefaultableBoolean.Default
    End Function
    <EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
    Public Sub ResetAutoSizeEdit()
        Me.AutoSizeEdit() = DefaultableBoolean.Default
    End Sub

#End Region 'AutoSizeEdit

#Region "ButtonDisplayStyle"

    <LocalizedDescription("LD_AppearanceCache_P_ButtonDisplayStyle") _
    , LocalizedCategory("LC_Appearance") _
    > _
    Public Property ButtonDisplayStyle() As ButtonDisplayStyle
        Get
            Return Me._buttonDisplayStyle
        End Get
        Set(ByVal Value As ButtonDisplayStyle)
            ' The backing field is declared outside this file; the setter still validates the enum
            ' and notifies only on change.
            If Not System.Enum.IsDefined(GetType(ButtonDisplayStyle), Value) Then
                Throw New ArgumentException(SR.GetString("LE_ArgumentException_75"))
            End If

            If Me._buttonDisplayStyle <> Value Then
                Me._buttonDisplayStyle = Value
                Me.NotifyPropChange(PropertyIds.ButtonDisplayStyle, Nothing)
            End If
        End Set
    End Property
    Protected Function ShouldSerializeButtonDisplayStyle() As Boolean
        ' OnMouseEnter is the default style, and Reset assigns it through the setter.
        Return Me._buttonDisplayStyle <> ButtonDisplayStyle.OnMouseEnter
    End Function
    <EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
    Public Sub ResetButtonDisplayStyle()
        Me.ButtonDisplayStyle = ButtonDisplayStyle.OnMouseEnter
    End Sub

#End Region 'ButtonDisplayStyle

#Region "Case"

    <LocalizedDescription("LD_AppearanceCache_P_Case") _
    , LocalizedCategory("LC_Behavior") _
    > _
    Public Property [Case]() As [Case]
        Get
            Return Me.textcase
        End Get
        Set(ByVal Value As [Case])
            ' Rejects integers cast to Case that match no named member; the value is stored in
            ' textcase.
            If Not System.Enum.IsDefined(GetType([Case]), Value) Then
                Throw New ArgumentException(SR.GetString("LE_ArgumentException_76"))
            End If

            If Value <> Me.textcase Then
                Me.textcase = Value
                Me.NotifyPropChange(PropertyIds.Case, Nothing)
            End If
        End Set
    End Property
    Protected Function ShouldSerializeCase() As Boolean
        ' Unchanged is the default casing and is not persisted.
        Return Me.textcase <> [Case].Unchanged
    End Function
    <EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
    Public Sub ResetCase()
        Me.Case() = [Case].Unchanged
    End Sub

#End Region 'Case

#Region "ColSpan"

    <LocalizedDescription("LD_AppearanceCache_P_ColSpan") _
    , LocalizedCategory("LC_Behavior") _
    > _
    Public Property ColSpan() As Int16
        Get
            Return Me._colSpan
        End Get
        Set(ByVal Value As Int16)
            ' No range check is applied, so any Int16, including zero or negative values, is
            ' stored and notified.
            If Me._colSpan <> Value Then
                Me._colSpan = Value
                Me.NotifyPropChange(PropertyIds.ColSpan, Nothing)
            End If
        End Set
    End Property
    Protected Function ShouldSerializeColSpan() As Boolean
        ' A span of 1 is the default and is not persisted.
        Return Me._colSpan <> 1
    End Function
    <EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
    Public Sub ResetColSpan()
        Me.ColSpan = 1
    End Sub

#End Region 'ColSpan

#Region "MaskClipMode"

    <LocalizedCategoryAttribute("LC_Mask"), LocalizedDescriptionAttribute("LD_AppearanceCache_P_MaskClipMode")> _
    Public Property MaskClipMode() As Infragistics.Win.UltraWinMaskedEdit.MaskMode
        Get
            Return Me._maskClipMode
        End Get
        Set(ByVal Value As Infragistics.Win.UltraWinMaskedEdit.MaskMode)
            ' Each mask-mode setter validates against MaskMode with its own message id before
            ' storing.
            If Not System.Enum.IsDefined(GetType(Infragistics.Win.UltraWinMaskedEdit.MaskMode), Value) Then
                Throw New ArgumentException(SR.GetString("LE_ArgumentException_77"))
            End If

            If Me._maskClipMode <> Value Then
                Me._maskClipMode = Value
                Me.NotifyPropChange(PropertyIds.MaskClipMode, Nothing)
            End If
        End Set
    End Property
    Protected Function ShouldSerializeMaskClipMode() As Boolean
        ' Raw is the default clip mode; only other modes are persisted.
        Return Me._maskClipMode <> MaskMode.Raw
    End Function
    <EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
    Public Sub ResetMaskClipMode()
        Me.MaskClipMode = MaskMode.Raw
    End Sub

#End Region 'MaskClipMode

#Region "MaskDataMode"

    <LocalizedDescriptionAttribute("LD_AppearanceCache_P_MaskDataMode"), LocalizedCategoryAttribute("LC_Mask")> _
    Public Property MaskDataMode() As Infragistics.Win.UltraWinMaskedEdit.MaskMode
        Get
            Return Me._maskDataMode
        End Get
        Set(ByVal Value As Infragistics.Win.UltraWinMaskedEdit.MaskMode)
            If Not System.Enum.IsDefined(GetType(Infragistics.Win.UltraWinMaskedEdit.MaskMode), Value) Then
                Throw New ArgumentException(SR.GetString("LE_ArgumentException_78"))
            End If

            If Me._maskDataMode <> Value Then
                Me._maskDataMode = Value
                Me.NotifyPropChange(PropertyIds.MaskDataMode, Nothing)
            End If
        End Set
    End Property
    Protected Function ShouldSerializeMaskDataMode() As Boolean
        ' Raw is the default data mode; only other modes are persisted.
        Return Me._maskDataMode <> MaskMode.Raw
    End Function
    <EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
    Public Sub ResetMaskDataMode()
        Me.MaskDataMode = MaskMode.Raw
    End Sub

#End Region 'MaskDataMode

#Region "MaskDisplayMode"

    <LocalizedDescription("LD_AppearanceCache_P_MaskDisplayMode") _
    , LocalizedCategory("LC_Mask") _
    > _
    Public Property MaskDisplayMode() As Infragistics.Win.UltraWinMaskedEdit.MaskMode
        Get
            Return Me._maskDisplayMode
        End Get
        Set(ByVal Value As Infragistics.Win.UltraWinMaskedEdit.MaskMode)
            If Not System.Enum.IsDefined(GetType(Infragistics.Win.UltraWinMaskedEdit.MaskMode), Value) Then
                Throw New ArgumentException(SR.GetString("LE_ArgumentException_79"))
            End If

            If Me._maskDisplayMode <> Value Then
                Me._maskDisplayMode = Value
                Me.NotifyPropChange(PropertyIds.MaskDisplayMode, Nothing)
            End If
        End Set
    End Property
    Protected Function ShouldSerializeMaskDisplayMode() As Boolean
        ' Raw is the default display mode; only other modes are persisted.
        Return Me._maskDisplayMode <> MaskMode.Raw
    End Function
    <EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
    Public Sub ResetMaskDisplayMode()
        Me.MaskDisplayMode() = MaskMode.Raw
    End Sub

#End Region 'MaskDisplayMode

#Region "Lightweight Properties"

    ''' <summary>
    ''' Returns or sets a System.Boolean that determines whether 
    ''' the grid should use the edit's mask mode settings for this
    ''' column.
    ''' </summary>
    ''' <remarks>
    ''' <para class="body">
    ''' The default is false. When it is true, the System.Windows.Forms.TextBoxBase/MaskedEditBase's 
    ''' mask modes determine whether the mask is only applied to displaying data, saving data, 
    ''' parsing data into the grid and/or applied to clipboard operations</para>
    ''' </remarks>
    <LocalizedDescription("LDR_Column_P_UseEditorMaskSettings")> _
    <LocalizedCategory("LC_Behavior")> _
    Public Property UseEditorMaskSettings() As Boolean
        Get
            Return Me._useEditorMaskSettings
        End Get
        Set(ByVal value As Boolean)
            If value <> Me._useEditorMaskSettings Then
                Me._useEditorMaskSettings = value
                Me.NotifyPropChange(PropertyIds.UseEditorMaskSettings)
            End If
        End Set
    End Property
    Protected Function ShouldSerializeUseEditorMaskSettings() As Boolean
        ' Serialized only when True, matching the False that ResetUseEditorMaskSettings restores.
        Return Me._useEditorMaskSettings
    End Function
    Public Sub ResetUseEditorMaskSettings()
        Me.UseEditorMaskSettings = False
    End Sub

    <LocalizedCategory("LC_Behavior") _
    , LocalizedDescription("LD_AppearanceCache_P_FieldLen") _
    > _
    Public Property FieldLen() As Integer
        Get
            ' Unbound columns return the stored length as-is, 0 when none was set.
            If Not Me.IsBound Then
                Return Me._fieldLen
            End If

            ' A bound column with an explicit positive length uses it over the schema; for
            ' example, FieldLen 20 wins over a DataColumn MaxLength of 50, while FieldLen 0
            ' reports 50.
            If Me.ShouldSerializeFieldLen() Then
                Return Me._fieldLen
            End If

            Dim column As DataColumn = Me.GetDataColumn()

            If Not column Is Nothing Then
                ' DataColumn.MaxLength is -1 when the column has no limit, and that value is
                ' passed through.
                Return column.MaxLength
            End If

            ' Bound columns whose source is not a DataView, or whose field is not in the table,
            ' report no length.
            Return 0
        End Get
        Set(ByVal value As Integer)
            ' Negative values throw; 0 is accepted and means fall back to the data source for
            ' bound columns.
            If value < 0 Then
                Throw New ArgumentOutOfRangeException("FieldLen", value, SR.GetString("LER_ArgumentException_15"))
            End If

            ' Stored without a change notification.
            Me._fieldLen = value
        End Set
    End Property
    Protected Friend Function ShouldSerializeFieldLen() As Boolean

        ' Only a positive length counts as explicit, which is also what the getter checks for
        ' bound columns.
        Return Me._fieldLen > 0
    End Function
    <EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced)> _
    Public Sub ResetFieldLen()

        ' Only unbound columns are reset, so a bound column keeps its explicit length override.
        If IsBound = False Then
            Me.FieldLen = 0
        End If
    End Sub

    ''' <summary>
    ''' Finds the DataColumn only when the band's BindingList is a DataView, looking it up by the
    ''' descriptor's name; other sources, a missing column or any exception thrown while looking it
    ''' up yield Nothing.
    ''' </summary>
    Private Function GetDataColumn() As DataColumn
        If Not Me.Band Is Nothing AndAlso Not Me.PropertyDescriptor Is Nothing Then
            Try
                Dim view As DataView = TryCast(Me.Band.BindingList, DataView)

                If view IsNot Nothing Then
                    Dim table As DataTable = view.Table

                    If table Is Nothing = False AndAlso table.Columns Is Nothing = False AndAlso table.Columns.Contains(Me.PropertyDescriptor.Name) Then
                        Return table.Columns(Me.PropertyDescriptor.Name)
                    End If
                End If
            Catch
            End Try
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Starts from the descriptor: no descriptor, or a property type that can hold DBNull, such as
    ''' Object, counts as nullable.
    ''' </summary>
    Friend ReadOnly Property IsNullable() As Boolean
        Get
            ' if any of the values may be null
            Dim bIsNullable As Boolean = Me.PropertyDescriptor Is Nothing _
                OrElse Me.PropertyDescriptor.PropertyType.IsAssignableFrom(GetType(System.DBNull))

            Dim column As DataColumn = Me.GetDataColumn()

            ' The DataColumn's AllowDBNull overrides the type check; for example, an Integer
            ' property, which cannot hold DBNull, still reports True when its column allows
            ' DBNull.
            If Not column Is Nothing Then
                bIsNullable = column.AllowDBNull
            End If

            Return bIsNullable
        End Get
    End Property

#End Region 'Lightweight Properties

#End Region 'Properties

End Class
