' Copies one column's settings into another, clones columns, decides which embeddable editor draws
' the cells, finds editor and drop-down controls on the grid's form by name, and gives the
' row-layout engine each cell's sizes and grid-bag constraints. The resolved editor is kept in
' lastEmbeddableEditor and rebuilt only when defaultEditorDirtyFlag is set. Each editor change
' also bumps verifyEditorVersionNumber and the layout's cell caches. Several resolved values fall
' back from cell, to column, to band override, to layout override. Layout spans and origins come
' from RowLayoutColumnInfo, minus the label's share when the label sits in the same layout area as
' the cell. A nested row callback measures the widest cell text across rows.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports Infragistics.Win
Imports Infragistics.Win.Layout
Imports Infragistics.Shared

Partial Public Class UltraGridColumn
    Inherits Infragistics.Shared.KeyedSubObjectBase
    Implements System.Runtime.Serialization.ISerializable, IValueListsCollectionProvider, Infragistics.Win.Layout.ILayoutItem, Infragistics.Win.Layout.IGridBagConstraint

#Region "Private Vars"

    Private Shared ReadOnly MinColWidthSetting As Integer = 10

#End Region 'Private Vars

#Region "Private/Internal Methods"

#Region "InitializeFrom"

    ''' <summary>
    ''' Called to make this column mirror source; propCat decides whether value lists are copied and
    ''' is passed on to the header copy. The current data type and bound flag are saved first
    ''' because CopyState overwrites both.
    ''' </summary>
    Friend Sub InitializeFrom(ByVal source As UltraGridColumn, ByVal propCat As PropertyCategories)
        Dim tmpDataType As System.Type = Me._dataType
        Dim tmpIsbound As Boolean = Me.bound

        Me.CopyState(source)

        ' For display, print and export layouts the bound flag saved before CopyState is put back,
        ' which undoes the source.IsBound value CopyState wrote.
        If Me.Band IsNot Nothing AndAlso Me.Band.Layout IsNot Nothing Then
            If Me.Band.Layout.IsDisplayLayout OrElse
                Me.Band.Layout.IsPrintLayout OrElse
                Me.Band.Layout.IsExportLayout Then
                ' When printing or exporting, the data source is not cloned. Use the bound
                ' flag as is rather than failing to copy some of the state to it.
                Me.bound = tmpIsbound
            End If
        End If

        ' Only restore the data type if the column is data bound.
        If tmpIsbound Then
            ' Example: a bound Int32 column initialized from a String column keeps Int32, while an
            ' unbound one keeps the String type written by CopyState.
            Me._dataType = tmpDataType
        End If

        ' Width state is copied through fields, so no Width change notification is raised here,
        ' while Format goes through its property setter.
        Me._hasWidthSet = source.HasWidthSet
        Me._width = source._width
        Me._relativeOrigin = source.RelativeOrigin
        Me.Format = source._format
        Me.synchronizedWidth = 0

        ' Initialize appearance stuff
        '
        If source.cellAppearanceHolder IsNot Nothing AndAlso source.cellAppearanceHolder.HasAppearance Then
            ' First call the CellAppearance property to lazily initialize the
            ' appearance holder object.
            Dim tempCachedAppearanceBase As AppearanceBase = Me.CellAppearance
            Me.cellAppearanceHolder.InitializeFrom(source.cellAppearanceHolder)
        ElseIf Me.cellAppearanceHolder IsNot Nothing AndAlso Me.cellAppearanceHolder.HasAppearance Then
            ' When the source has no appearance but this column has one, this column's appearance
            ' is reset so the result matches the source rather than keeping its own settings; the
            ' same pattern follows for the button and mask-literal appearances.
            Me.cellAppearanceHolder.Reset()
        End If

        If source.cellButtonAppearanceHolder IsNot Nothing AndAlso source.cellButtonAppearanceHolder.HasAppearance Then
            ' First call the CellButtonAppearance property to lazily initialize the
            ' appearance holder object.
            Dim tempCachedAppearanceBase As AppearanceBase = Me.CellButtonAppearance
            Me.cellButtonAppearanceHolder.InitializeFrom(source.cellButtonAppearanceHolder)
        ElseIf Me.cellButtonAppearanceHolder IsNot Nothing AndAlso Me.cellButtonAppearanceHolder.HasAppearance Then
            Me.cellButtonAppearanceHolder.Reset()
        End If

        If source.maskListeralsAppearanceHolder IsNot Nothing AndAlso source.maskListeralsAppearanceHolder.HasAppearance Then
            ' First call the MaskLiteralsAppearance property to lazily initialize the
            ' appearance holder object.
            Dim tempCachedAppearanceBase As AppearanceBase = Me.MaskLiteralsAppearance
            Me.maskListeralsAppearanceHolder.InitializeFrom(source.maskListeralsAppearanceHolder)
        ElseIf Me.maskListeralsAppearanceHolder IsNot Nothing AndAlso Me.maskListeralsAppearanceHolder.HasAppearance Then
            Me.maskListeralsAppearanceHolder.Reset()
        End If

        ' copy the header
        '
        Me.Header.InitializeFrom(source.Header, propCat)

        ' With no value-list object on the source, only its id and control name are copied and
        ' this column's object reference is cleared; UltraDropDown and UltraCombo instances are
        ' shared by reference.
        If 0 <> (propCat And PropertyCategories.ValueLists) Then
            If source._valuelist Is Nothing Then
                Me.valueListId = source.valueListId
                Me.valueListControlName = source.valueListControlName
                Me._valuelist = Nothing
            Else
                If TypeOf source._valuelist Is UltraDropDown Then
                    Me._valuelist = source._valuelist
                ElseIf TypeOf source._valuelist Is UltraCombo Then
                    Me._valuelist = source._valuelist
                ElseIf TypeOf source._valuelist Is ValueList Then
                    Dim vl As ValueList = DirectCast(source._valuelist, ValueList)

                    ' A ValueList is shared only when it has a nonzero InternalID and already
                    ' belongs to this column's layout's ValueLists; otherwise it is cloned through
                    ' serialization using the grid's binder, and if cloning throws, the source
                    ' instance is shared instead.
                    If vl.InternalID = 0 OrElse Me._band Is Nothing OrElse Me._band.Layout Is Nothing OrElse
                        Not Me._band.Layout.ValueLists.Contains(vl) Then
                        Try
                            Me.ValueList = DirectCast(Infragistics.Shared.DisposableObject.CloneSerializableObject(DirectCast(vl, System.Runtime.Serialization.ISerializable), New Infragistics.Win.UltraWinGrid.Serialization.Binder()), ValueList)
                        Catch
                            Me.ValueList = vl
                        End Try
                    Else
                        Me.ValueList = vl
                    End If
                End If
            End If
        End If

        ' The mask string changes here, so the parsed-mask cache is cleared right after, and the
        ' next use parses the new string.
        Me.maskInputString = source.MaskInput

        ' We cache some data so if anything is being copied in then
        ' we need to make sure to clear the cache.
        Me.ClearCachedParsedMask()

        ' Tag is copied only when the source reports a serializable tag; otherwise this column's
        ' existing tag stays unchanged.
        If source.ShouldSerializeTag() Then
            Me.tagValue = source.Tag
        End If

        ' Editor, editor control and editor control name are copied by reference; a copied name
        ' with no control is resolved later by the EditorControl getter.
        Me.embeddableEditor = source.embeddableEditor

        Me._editorControl = source._editorControl
        Me.editorControlName = source.editorControlName

        Me._minValue = source._minValue
        Me._maxValue = source._maxValue

        Me.defaultAddRowCellValue = source.defaultAddRowCellValue

        Me._useEditorMaskSettings = source._useEditorMaskSettings

        ' Reset cached editor and also increment the verify version number.
        '
        Me.defaultEditorDirtyFlag = True

        ' With the dirty flag set, the next read of Editor recomputes lastEmbeddableEditor instead
        ' of returning the editor cached before the copy.
        Me.verifyEditorVersionNumber += 1

        ' Copy the RowLayoutColumnInfo last to avoid double version bumps.
        If source._rowLayoutColumnInfo IsNot Nothing Then
            ' Reading the RowLayoutColumnInfo property creates the info on demand and subscribes
            ' its change event before the source data is copied in.
            Me.RowLayoutColumnInfo.InitializeFrom(source._rowLayoutColumnInfo)
        ElseIf Me._rowLayoutColumnInfo IsNot Nothing Then
            Me._rowLayoutColumnInfo.Reset()
        End If
    End Sub

#End Region 'InitializeFrom

#Region "Clone"

    ''' <summary>
    ''' Makes a shallow MemberwiseClone, so reference fields are shared with this column unless
    ''' replaced below. It throws when this column already carries clone data, so a clone cannot
    ''' itself be cloned. CloneData keeps the original column and a snapshot of its width, visible
    ''' position, group and level as they were at clone time.
    ''' </summary>
    Friend Function Clone() As Object
        If Me._cloneData IsNot Nothing Then
            Throw New System.InvalidOperationException(Infragistics.Shared.SR.GetString("LE_InvalidOperationException_101"))
        End If

        Dim col As UltraGridColumn = DirectCast(Me.MemberwiseClone(), UltraGridColumn)

        ' EditorOwnerInfo is built around the column it belongs to, so the clone drops the shared
        ' instance and the lazy getter creates one for the clone.
        col._editorOwnerInfo = Nothing

        ' The header is cloned and rebound to the new column; otherwise both columns would share
        ' one header pointing at the original.
        col._header = Me.Header.Clone()
        col._header.InitColumn(col)

        col._cloneData = New ColumnCloneData()
        col.CloneData.clonedFromCol = Me

        col.CloneData.width = Me.Width

        col.CloneData.visiblePosition = Me.Header.VisiblePosition
        col.CloneData.group = Me.Group
        col.CloneData.level = Me.Level

        Return col
    End Function

#End Region 'Clone

#Region "CopyState"

    ''' <summary>
    ''' First step of InitializeFrom. Values are mostly read through the source's public properties
    ''' and written into this column's backing fields, so Level is the only property for which this
    ''' method itself raises a notification; sort indicator and group-by go through internal setters
    ''' so their side effects run.
    ''' </summary>
    Private Sub CopyState(ByVal source As UltraGridColumn)
        ' NOTE: Since many of the properties can be stored in the override
        '       we should not use the properties used to NotifyPropChange in
        '       this copy code. The column's propChanged code will look at the
        '       override for this data instead of copying the source's state to
        '       this's state as it should.
        '

        Me._fieldLen = source._fieldLen

        Me._minWidth = source._minWidth
        Me._maxWidth = source._maxWidth

        ' The notification fires only when the level actually differs, e.g. 0 to 1; copying an
        ' equal level raises nothing.
        If Me._level <> source.Level Then
            Me._level = source.Level
            Me.NotifyPropChange(PropertyIds.Level)
        End If

        Me._colSpan = source.ColSpan

        Me._promptChar = source.PromptChar

        ' The data type written here is replaced again by InitializeFrom with the saved type when
        ' this column was bound before the copy.
        Me._dataType = source.DataType
        Me._style = source.Style

        Me._autoSizeEdit = source.AutoSizeEdit
        Me.activation = source.CellActivation
        Me.[Case] = source.[Case]
        Me._maskClipMode = source.MaskClipMode
        Me._maskDataMode = source.MaskDataMode
        Me._maskDisplayMode = source.MaskDisplayMode
        Me._nullable = source.Nullable

        ' Use internal set func instead of directly setting the member variable
        ' so that the code to handle SortIndicator changes gets called.
        '
        Me.InternalSetSortIndicator(source.SortIndicator)

        Me._tabStop = source.TabStop
        Me._cellMultiLine = source.CellMultiLine
        Me._buttonDisplayStyle = source.ButtonDisplayStyle
        Me._autoEdit = source.AutoEdit
        Me._proportionalResize = source.ProportionalResize

        Me._hidden = source._hidden
        Me._hiddenWhenGroupBy = source.HiddenWhenGroupBy

        Me.LockedWidth = source.LockedWidth

        Me._vertScrollBar = source.VertScrollBar
        Me.bound = source.IsBound

        ' We should not set the group by directly, thus bypassing the
        ' code that handles the group by change.
        '
        Me.InternalSetIsGroupByColumn(source._isGroupByColumn)

        ' Only the private member should be copied, not the public property.
        Me._allowGroupBy = source._allowGroupBy

        ' Group-by evaluator and comparer objects are shared with the source by reference, not
        ' copied.
        Me._groupByEvaluator = source._groupByEvaluator

        Me.comparer = source.comparer

        'copy Null text
        '
        Me._nullText = source._nullText

        Me._allowRowFiltering = source._allowRowFiltering

        Me._allowRowSummaries = source._allowRowSummaries

        Me._autoSizeMode = source._autoSizeMode

        Me._cellDisplayStyle = source._cellDisplayStyle

        Me._showInkButton = source._showInkButton
    End Sub

#End Region 'CopyState

#Region "FindDropDownFromName"

    ''' <summary>
    ''' Looks up the grid's parent form and searches its control tree for a drop-down with this
    ''' name. Any exception on the way, for example when the band has no layout or the grid is not
    ''' on a form, is swallowed and Nothing is returned.
    ''' </summary>
    Private Function FindDropDownFromName(ByVal ctrlName As String) As UltraDropDown
        Dim dropdown As UltraDropDown = Nothing

        Try
            Dim parent As Form = Me._band.Layout.Grid.FindForm()

            dropdown = SearchForDropDownWithName(parent.Controls, ctrlName)
        Catch
        End Try
        Return dropdown
    End Function

    ''' <summary>
    ''' Depth-first search: each control is checked before its children, and the first match in
    ''' collection order wins. The name match is case-sensitive. A control with a matching name that
    ''' is not an UltraDropDown is still searched into.
    ''' </summary>
    Private Function SearchForDropDownWithName(ByVal controls As System.Windows.Forms.Control.ControlCollection, ByVal name As String) As UltraDropDown
        If controls Is Nothing Then
            Return Nothing
        End If

        Dim dropdown As UltraDropDown = Nothing
        For Each ctl As Control In controls
            If TypeOf ctl Is UltraDropDown AndAlso ctl.Name.Equals(name) Then
                Return DirectCast(ctl, UltraDropDown)
            Else
                If ctl.Controls.Count > 0 Then
                    dropdown = SearchForDropDownWithName(ctl.Controls, name)
                    If dropdown IsNot Nothing Then
                        Return dropdown
                    End If
                End If
            End If
        Next

        Return Nothing
    End Function

#End Region 'FindDropDownFromName

#Region "UnboundRelativePosition"

    ''' <summary>
    ''' Returns -1 for bound columns. For unbound columns it is Index minus the band's bound column
    ''' count, e.g. Index 7 with 5 bound columns gives 2. The value is cached so the last computed
    ''' result is still returned when the column has no band.
    ''' </summary>
    Private ReadOnly Property UnboundRelativePosition() As Integer
        Get
            If Me.IsBound Then
                Return -1
            End If

            If Me._band IsNot Nothing Then
                Me._unboundRelativePosition = Me.Index - Me._band.Columns.BoundColumnsCount
                Return Me._unboundRelativePosition
            End If

            Return Me._unboundRelativePosition
        End Get
    End Property

#End Region ' UnboundRelativePosition

#Region "Editor"

    ''' <summary>
    ''' Created on first access and kept for the column's lifetime; Clone clears it so a clone
    ''' builds its own.
    ''' </summary>
    Friend ReadOnly Property EditorOwnerInfo() As EmbeddableEditorOwnerInfo
        Get
            If Me._editorOwnerInfo Is Nothing Then
                Me._editorOwnerInfo = New EmbeddableEditorOwnerInfo(Me)
            End If

            Return Me._editorOwnerInfo
        End Get
    End Property

    ' Each column maintains its own EditorWithCombo instance so that one column's
    ' display member is not displayed for all columns.
    '
    Friend Function GetDefaultEditorWithCombo() As EditorWithCombo
        ' Created on first request and reused afterwards, so repeated calls return the same
        ' instance for this column.
        If Me.defaultEditorWithCombo Is Nothing Then
            Me.defaultEditorWithCombo = New EditorWithCombo()
        End If

        Return Me.defaultEditorWithCombo
    End Function

    ''' <summary>
    ''' Chooses the default editor in this order: resolved column style, then value list, then mask,
    ''' then data type. Every result except the combo editor is a shared instance owned by the
    ''' layout. row may be Nothing, which the Editor getter passes.
    ''' </summary>
    Friend Function GetDefaultEditor(ByVal row As UltraGridRow) As EmbeddableEditorBase
        Dim type As System.Type = Me.DataType

        Dim colStyle As ColumnStyle = Me.GetStyleResolved(row)
        ' An Edit style that comes only from resolution, while the column's own style is Default,
        ' is treated as Default so the data type decides. For example, a Boolean column with no
        ' explicit style gets CheckEditor, while an explicit Edit style gets the text editor.
        If ColumnStyle.Edit = colStyle AndAlso ColumnStyle.Default = Me._style Then
            colStyle = ColumnStyle.Default
        End If

        Dim resolvedEditor As EmbeddableEditorBase = Nothing
        Select Case colStyle
            Case ColumnStyle.EditButton, ColumnStyle.Edit
                Dim maskPresent As Boolean = Me.HasMask
                Dim multiLine As Boolean = Me.IsCellMultiLine

                ' The mask editor is used only for single-line cells; multi-line masked cells get
                ' the text editor.
                resolvedEditor = If(maskPresent AndAlso Not multiLine,
                    Me.Layout.EditorWithMask,
                    DirectCast(Me.Layout.EditorWithText, EmbeddableEditorBase))
            Case ColumnStyle.CheckBox
                resolvedEditor = Me.Layout.CheckEditor
            Case ColumnStyle.TriStateCheckBox
                resolvedEditor = Me.Layout.CheckEditorTriState
            Case ColumnStyle.DropDownCalendar
                resolvedEditor = Me.Layout.DateTimeEditor
            ' Default, and any style not listed, leaves resolvedEditor as Nothing and falls
            ' through to the value-list and data-type checks below.
            Case ColumnStyle.Default
        End Select

        If resolvedEditor IsNot Nothing Then
            Return resolvedEditor
        End If

        ' If the column has a valuelist then return an editor with a combo. Note that
        ' this should occur regardless of the column style.
        '
        If Me.GetValueList(row) IsNot Nothing Then
            Return Me.GetDefaultEditorWithCombo()
        End If

        ' Order matters here: a single-line mask wins over the data type. Subclasses of Image such
        ' as Bitmap also get the image renderer, and every other type, numerics included, gets the
        ' text editor.
        Dim isMultiLine As Boolean = Me.IsCellMultiLine

        If Me.HasMask AndAlso Not isMultiLine Then
            Return Me.Layout.EditorWithMask
        ElseIf GetType(String) Is type Then
            Return Me.Layout.EditorWithText
        ElseIf GetType(Boolean) Is type Then
            Return Me.Layout.CheckEditor
        ElseIf GetType(DateTime) Is type Then
            Return Me.Layout.DateTimeEditor
        ElseIf GetType(Color) Is type Then
            Return Me.Layout.ColorPickerEditor
        ElseIf GetType(Image) Is type OrElse type.IsSubclassOf(GetType(Image)) Then
            ' Return the default image renderer.
            Return Me.Layout.ImageRenderer
        Else ' all other types
            Return Me.Layout.EditorWithText
        End If
    End Function

    ''' <summary>
    ''' Marks the cached default editor stale and bumps the editor version. When attached to a
    ''' layout, it also bumps the layout's cell child element cache version and dirties the grid
    ''' element, so cells are built again with the new editor.
    ''' </summary>
    Friend Sub DirtyDefaultEditor()
        Me.defaultEditorDirtyFlag = True
        Me.verifyEditorVersionNumber += 1
        If Me.Layout IsNot Nothing Then
            Me.Layout.BumpCellChildElementsCacheVersion()
            Me.Layout.DirtyGridElement()
        End If
    End Sub

    ''' <summary>
    ''' Without a band or layout, any editor, Nothing included, is accepted, which defers the check
    ''' until the column is attached. Once attached, Nothing is rejected. For Object columns the
    ''' type is taken from the editor's DefaultOwner, called with no owner context, and falls back
    ''' to Object when that returns Nothing. For example, an Object column with a check editor whose
    ''' default owner reports Boolean is checked as Boolean.
    ''' </summary>
    Friend Function IsEditorAppropriate(ByVal candidateEditor As EmbeddableEditorBase) As Boolean
        If Me.Band Is Nothing OrElse Me.Band.Layout Is Nothing Then
            Return True
        End If

        If candidateEditor IsNot Nothing Then
            ' The editor's default owner can report the data type based on the column.
            ' Use it when the column's data type is object.
            '
            Dim columnType As System.Type = Me.DataType
            If GetType(Object) Is columnType AndAlso candidateEditor.DefaultOwner IsNot Nothing Then
                columnType = candidateEditor.DefaultOwner.GetDataType(Nothing)
                If columnType Is Nothing Then
                    columnType = Me.DataType
                End If
            End If

            If candidateEditor.CanRenderType(columnType) Then
                Return True
            End If
        End If

        Return False
    End Function

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Editor() As EmbeddableEditorBase
        Get
            ' An explicitly assigned editor always wins. Otherwise the cached editor is used,
            ' recomputed when absent or dirty: first the EditorControl's editor if it is
            ' appropriate, else the default editor with no specific row. Clearing the flag keeps
            ' that result until something dirties it again.
            If Me.embeddableEditor IsNot Nothing Then
                Return Me.embeddableEditor
            End If

            If Me.lastEmbeddableEditor Is Nothing OrElse Me.defaultEditorDirtyFlag Then
                Dim editorProviderControl As IProvidesEmbeddableEditor = TryCast(Me.EditorControl, IProvidesEmbeddableEditor)

                ' Check to see that the editor is appropriate (not just
                ' the data type).
                '
                If editorProviderControl IsNot Nothing AndAlso Me.IsEditorAppropriate(editorProviderControl.Editor) Then
                    Me.lastEmbeddableEditor = editorProviderControl.Editor
                Else
                    Me.lastEmbeddableEditor = Me.GetDefaultEditor(Nothing)
                End If

                Me.defaultEditorDirtyFlag = False
            End If

            Return Me.lastEmbeddableEditor
        End Get
        Set(ByVal value As EmbeddableEditorBase)
            ' Compares against the explicit editor only, not the resolved one, so assigning the
            ' same explicit editor again does nothing.
            If Me.embeddableEditor Is value Then
                Return
            End If

            ' Nothing skips validation and means falling back to the control-provided or default
            ' editor.
            If value IsNot Nothing AndAlso Not Me.IsEditorAppropriate(value) Then
                Throw New ArgumentException(Infragistics.Shared.SR.GetString("LER_Exception_336", value.GetType().Name), Infragistics.Shared.SR.GetString("LER_Exception_337"))
            End If

            ' Reads the resolved editor, which may recompute the cache, to tell whether cells will
            ' actually draw with something different.
            Dim existingEditor As EmbeddableEditorBase = Me.Editor

            ' No change is reported when the new value is already the resolved editor, or when
            ' Nothing is assigned and the resolved editor equals the default. For example,
            ' assigning the layout's text editor to a column already using it by default leaves
            ' edit mode alone.
            Dim editorChanged As Boolean = True
            If value IsNot Nothing AndAlso existingEditor Is value Then
                editorChanged = False
            End If

            If value Is Nothing Then
                Dim defaultEditor As EmbeddableEditorBase = Me.GetDefaultEditor(Nothing)
                If existingEditor Is defaultEditor Then
                    editorChanged = False
                End If
            End If

            ' Edit-mode handling runs only when the layout's grid is an UltraGrid.
            Dim unforwarded As UltraGrid = TryCast(Me.Layout.Grid, UltraGrid)

            ' If editor changed then make sure to exit the edit mode on the active cell
            ' if it's open.
            '
            If editorChanged AndAlso unforwarded IsNot Nothing Then
                Dim cell As UltraGridCell = unforwarded.ActiveCell
                If cell IsNot Nothing AndAlso cell.IsInEditMode AndAlso cell.Column Is Me Then
                    cell.ExitEditMode(False, True)
                End If
            End If

            Me.embeddableEditor = value

            ' The version bump and the layout cache invalidation run even when editorChanged is
            ' False.
            Me.verifyEditorVersionNumber += 1

            If Me.Layout IsNot Nothing Then
                Me.Layout.BumpCellChildElementsCacheVersion()
                Me.Layout.DirtyGridElement()
            End If
        End Set
    End Property

    Friend Sub ResetEditor()
        ' Assigning Nothing clears the explicit editor, so the getter falls back to the editor
        ' control or the default editor.
        Me.Editor = Nothing
    End Sub

    ''' <summary>
    ''' Gets or sets the control that provides the editor for this column.
    ''' </summary>
    <LocalizedDescription("LD_UltraGridColumnTypeConverter_P_EditorControl"), TypeConverter(GetType(Infragistics.Win.UltraWinGrid.Design.ColumnEditorControlReferenceConverter))>
    Public Property EditorControl() As Control
        Get
            ' Lazily look up the editor control by its name.
            '
            If Me._editorControl Is Nothing AndAlso
                Me.editorControlName IsNot Nothing Then
                ' The name lookup runs once: the name is cleared whether or not a control was
                ' found or accepted, so a failed lookup is not repeated. A control is kept only if
                ' it provides an editor that IsEditorAppropriate accepts.
                Dim ctrl As Control = Me.FindEditorControlOnForm(Me.editorControlName, Nothing)

                If TypeOf ctrl Is IProvidesEmbeddableEditor AndAlso
                    Me.IsEditorAppropriate(DirectCast(ctrl, IProvidesEmbeddableEditor).Editor) Then
                    Me._editorControl = ctrl
                End If

                Me.editorControlName = Nothing
            End If

            Return Me._editorControl
        End Get
        Set(ByVal value As Control)
            ' Controls that do not provide an embeddable editor are always rejected. Editor
            ' compatibility is checked only when a layout and grid exist and the grid is not
            ' initializing, so a control assigned while initializing is stored without that check.
            If Me._editorControl IsNot value Then
                If value IsNot Nothing AndAlso
                    Not (TypeOf value Is IProvidesEmbeddableEditor) Then
                    Throw New ArgumentException(Infragistics.Shared.SR.GetString("LE_ArgumentException_316"), Infragistics.Shared.SR.GetString("LE_ArgumentException_317"))
                End If

                ' Make sure the editor that the control provides is appropriate before
                ' we set the editor control on the column and disrupt the grid state.
                '
                If Me.Layout IsNot Nothing AndAlso Me.Layout.Grid IsNot Nothing AndAlso
                    Not Me.Layout.Grid.Initializing AndAlso
                    TypeOf value Is IProvidesEmbeddableEditor Then
                    Dim providedEditor As EmbeddableEditorBase = DirectCast(value, IProvidesEmbeddableEditor).Editor

                    If Not Me.IsEditorAppropriate(providedEditor) Then
                        Throw New ArgumentException(Infragistics.Shared.SR.GetString("LER_Exception_338", value.GetType().Name), Infragistics.Shared.SR.GetString("LER_ArguementException_317"))
                    End If
                End If

                ' The field is set before DirtyDefaultEditor, so the recomputed editor already
                ' sees the new control.
                Me._editorControl = value

                ' Dirty the default editor.
                '
                Me.DirtyDefaultEditor()
            End If
        End Set
    End Property

    ''' <summary>
    ''' With Nothing for controls, the search starts at the form holding the grid, and recursive
    ''' calls pass each child's collection. The search is depth-first and returns the first control
    ''' that provides an embeddable editor and has this name. Any exception is swallowed and yields
    ''' Nothing.
    ''' </summary>
    Private Function FindEditorControlOnForm(ByVal name As String, ByVal controls As Control.ControlCollection) As Control
        Try
            If controls Is Nothing Then
                Dim parent As Form =
                    If(Me._band IsNot Nothing AndAlso Me._band.Layout IsNot Nothing AndAlso Me._band.Layout.Grid IsNot Nothing,
                        Me._band.Layout.Grid.FindForm(),
                        Nothing)

                If parent IsNot Nothing Then
                    controls = parent.Controls
                End If
            End If

            If controls IsNot Nothing Then
                For Each ctrl As Control In controls
                    ' We need an embeddable editor control.
                    If TypeOf ctrl Is IProvidesEmbeddableEditor AndAlso ctrl.Name.Equals(name) Then
                        Return ctrl
                    Else
                        Dim embeddableEditorControl As Control =
                            FindEditorControlOnForm(name, ctrl.Controls)

                        If embeddableEditorControl IsNot Nothing Then
                            Return embeddableEditorControl
                        End If
                    End If
                Next
            End If
        Catch
        End Try

        Return Nothing
    End Function

    Protected Function ShouldSerializeEditorControl() As Boolean
        ' Only a control actually stored in the field counts; a pending editorControlName alone
        ' does not.
        Return Me._editorControl IsNot Nothing
    End Function

    Protected Sub ResetEditorControl()
        Me._editorControl = Nothing
    End Sub

#End Region

#Region "IValueListsCollectionProvider Implementation"

    ''' <summary>
    ''' Exposes the grid as the control for value-list handling; Nothing when the column has no band
    ''' or layout.
    ''' </summary>
    Private ReadOnly Property IValueListsCollectionProvider_Control() As System.Windows.Forms.Control Implements IValueListsCollectionProvider.Control
        Get
            If Me.Band Is Nothing OrElse Me.Band.Layout Is Nothing Then
                Return Nothing
            End If

            Return Me.Band.Layout.Grid
        End Get
    End Property

    Private ReadOnly Property IValueListsCollectionProvider_ValueLists() As ValueListsCollection Implements IValueListsCollectionProvider.ValueLists
        Get
            ' HasValueLists is checked first, so the ValueLists collection is read only when the
            ' layout reports having value lists.
            If Me.Band Is Nothing OrElse Me.Band.Layout Is Nothing OrElse
                Not Me.Band.Layout.HasValueLists Then
                Return Nothing
            End If

            Return Me.Band.Layout.ValueLists
        End Get
    End Property

#End Region 'IValueListsCollectionProvider Implementation

#Region "CellChildElementsCacheVersion"

    Friend ReadOnly Property CellChildElementsCacheVersion() As Integer
        Get
            Return Me._cellChildElementsCacheVersion
        End Get
    End Property

    Friend Sub BumpCellChildElementsCacheVersion()
        ' Only ever incremented here; callers holding an older number can compare it with the
        ' current one.
        Me._cellChildElementsCacheVersion += 1
    End Sub

#End Region 'CellChildElementsCacheVersion

#Region "AutoSizeMode"

    Public Property AutoSizeMode() As ColumnAutoSizeMode
        Get
            Return Me._autoSizeMode
        End Get
        Set(ByVal value As ColumnAutoSizeMode)
            ' Validation runs only when the value differs. An undefined value, such as an integer
            ' cast to the enum with no matching member, throws InvalidEnumArgumentException.
            If Me._autoSizeMode <> value Then
                If Not [Enum].IsDefined(GetType(ColumnAutoSizeMode), value) Then
                    Throw New InvalidEnumArgumentException("AutoSizeMode", CInt(value), GetType(ColumnAutoSizeMode))
                End If

                Me._autoSizeMode = value
                Me.NotifyPropChange(PropertyIds.ColumnAutoSizeMode)
            End If
        End Set
    End Property

    Public Sub ResetAutoSizeMode()
        Me.AutoSizeMode = ColumnAutoSizeMode.Default
    End Sub

    Protected Function ShouldSerializeAutoSizeMode() As Boolean
        ' Any value other than Default is treated as explicitly set.
        Return If(ColumnAutoSizeMode.Default = Me.AutoSizeMode, False, True)
    End Function

    Friend ReadOnly Property AutoSizeModeResolved() As ColumnAutoSizeMode
        Get
            ' A header that disallows sizing forces None, whatever the column or band settings
            ' say.
            If Me.Header.AllowSizing = False Then
                Return ColumnAutoSizeMode.None
            End If

            ' The column's own non-Default mode wins; otherwise the band's resolved mode is used.
            If Me.ShouldSerializeAutoSizeMode() Then
                Return Me.AutoSizeMode
            Else
                Return Me.Band.ColumnAutoSizeModeResolved
            End If
        End Get
    End Property

#End Region 'AutoSizeMode

#Region "RowLayoutColumnInfo Property"

    ''' <summary>
    ''' RowLayout related information.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
    Public ReadOnly Property RowLayoutColumnInfo() As RowLayoutColumnInfo
        Get
            ' Created on first access, even by read-only callers such as MinimumSize, and
            ' subscribed so its property changes reach SubObjectPropChangeHandler.
            ' HasRowLayoutColumnInfo lets callers check for it without creating it.
            If Me._rowLayoutColumnInfo Is Nothing Then
                Me._rowLayoutColumnInfo = New Infragistics.Win.UltraWinGrid.ColumnLayoutInfo(Me)
                AddHandler Me._rowLayoutColumnInfo.SubObjectPropChanged, AddressOf Me.SubObjectPropChangeHandler
            End If

            Return Me._rowLayoutColumnInfo
        End Get
    End Property

    Friend ReadOnly Property HasRowLayoutColumnInfo() As Boolean
        Get
            Return Me._rowLayoutColumnInfo IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Determines whether the object should be serialized at design-time.
    ''' </summary>
    ''' <returns>Returns true if the object has been modified from its original state and needs to be serialized otherwise return false</returns>
    Protected Function ShouldSerializeRowLayoutColumnInfo() As Boolean
        ' Serialized only when the info exists and itself reports changes.
        Return Me._rowLayoutColumnInfo IsNot Nothing AndAlso Me._rowLayoutColumnInfo.ShouldSerialize()
    End Function

    ''' <summary>
    ''' Resets the RowLayoutColumnInfo property to its default state.
    ''' </summary>
    Public Sub ResetRowLayoutColumnInfo()
        If Me._rowLayoutColumnInfo IsNot Nothing Then
            Me._rowLayoutColumnInfo.Reset()
        End If
    End Sub

#End Region 'RowLayoutColumnInfo Property

#Region "IsVisibleInLayout"

    ''' <summary>
    ''' Indicates whether the column is visible in the layout.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property IsVisibleInLayout() As Boolean
        Get
            Return Not Me.Hidden
        End Get
    End Property

#End Region 'IsVisibleInLayout

#Region "ILayoutItem Members"

    ''' <summary>
    ''' A zero or negative dimension in MinimumCellSize means unset. Width then falls back to
    ''' MinWidthActual, and height to CardCellHeight, raised to the label height in card view when
    ''' headers sit in a separate layout area. Example: MinimumCellSize (0, 20) with MinWidthActual
    ''' 15 gives (15, 20).
    ''' </summary>
    Friend ReadOnly Property MinimumSize() As System.Drawing.Size
        Get
            ' Start with the minimum cell size of the layout info and fill in
            ' the width and height that are not set.
            Dim minSize As Size = Me.RowLayoutColumnInfo.MinimumCellSize
            If minSize.Width <= 0 Then
                minSize.Width = Me.MinWidthActual
            End If

            If minSize.Height <= 0 Then
                minSize.Height = Me.CardCellHeight

                If Me.Band.CardView AndAlso Me.Band.AreColumnHeadersInSeparateLayoutArea Then
                    minSize.Height = Math.Max(minSize.Height, Me.CardLabelSize.Height)
                End If
            End If

            Return minSize
        End Get
    End Property

    ''' <summary>
    ''' Same fallbacks as MinimumSize but using Width, then clamped up to the raw MinimumCellSize,
    ''' not to MinimumSize. Example: preferred (0, 0), Width 80, CardCellHeight 18 and
    ''' MinimumCellSize (100, 0) give (100, 18).
    ''' </summary>
    Friend ReadOnly Property PreferredSize() As System.Drawing.Size
        Get
            ' Start with the preferred cell size of the layout info and fill in
            ' the width and height that are not set.
            Dim result As Size = Me.RowLayoutColumnInfo.PreferredCellSize
            If result.Width <= 0 Then
                result.Width = Me.Width
            End If

            If result.Height <= 0 Then
                result.Height = Me.CardCellHeight

                If Me.Band.CardView AndAlso Me.Band.AreColumnHeadersInSeparateLayoutArea Then
                    result.Height = Math.Max(result.Height, Me.CardLabelSize.Height)
                End If
            End If

            ' Do not provide a preferred size smaller than the minimum size
            Dim minSize As Size = Me.RowLayoutColumnInfo.MinimumCellSize
            result.Width = Math.Max(result.Width, minSize.Width)
            result.Height = Math.Max(result.Height, minSize.Height)

            Return result
        End Get
    End Property

    ''' <summary>
    ''' Explicit interface members forward to the Friend properties, which internal code can call
    ''' without casting.
    ''' </summary>
    Private ReadOnly Property ILayoutItem_MinimumSize() As System.Drawing.Size Implements Infragistics.Win.Layout.ILayoutItem.MinimumSize
        Get
            Return Me.MinimumSize
        End Get
    End Property

    Private ReadOnly Property ILayoutItem_PreferredSize() As System.Drawing.Size Implements Infragistics.Win.Layout.ILayoutItem.PreferredSize
        Get
            Return Me.PreferredSize
        End Get
    End Property

    ''' <summary>
    ''' When the label shares the cell's layout area and sits left or right of it, the cell is
    ''' invisible if the label takes its whole horizontal span; top and bottom labels are checked
    ''' against the vertical span. Example: SpanXResolved 2 with LabelSpan 2 leaves 0, so False.
    ''' Other label positions are not checked.
    ''' </summary>
    Private ReadOnly Property ILayoutItem_IsVisible() As Boolean Implements Infragistics.Win.Layout.ILayoutItem.IsVisible
        Get
            If Not Me.IsVisibleInLayout Then
                Return False
            End If

            Dim colInfo As RowLayoutColumnInfo = Me.RowLayoutColumnInfo

            If Me.Band.AreColumnHeadersInSeparateLayoutArea = False Then
                If colInfo.LabelSpan > 0 Then
                    Dim labelPos As LabelPosition = colInfo.LabelPositionResolved

                    If labelPos = LabelPosition.Left OrElse
                        labelPos = LabelPosition.Right Then
                        If colInfo.SpanXResolved - colInfo.LabelSpan <= 0 Then
                            Return False
                        End If
                    ElseIf labelPos = LabelPosition.Top OrElse
                        labelPos = LabelPosition.Bottom Then
                        If colInfo.SpanYResolved - colInfo.LabelSpan <= 0 Then
                            Return False
                        End If
                    End If
                End If
            End If

            Return True
        End Get
    End Property

#End Region ' ILayoutItem Members

#Region "IGridBagConstraint Members"

    ''' <summary>
    ''' Cells are centered and stretched both ways to fill their grid-bag area.
    ''' </summary>
    Private ReadOnly Property IGridBagConstraint_Anchor() As AnchorType Implements IGridBagConstraint.Anchor
        Get
            Return AnchorType.Center
        End Get
    End Property

    Private ReadOnly Property IGridBagConstraint_Fill() As FillType Implements IGridBagConstraint.Fill
        Get
            Return FillType.Both
        End Get
    End Property

    Private ReadOnly Property IGridBagConstraint_Insets() As Insets Implements IGridBagConstraint.Insets
        Get
            Return Me.RowLayoutColumnInfo.CellInsets
        End Get
    End Property

    ''' <summary>
    ''' A left label in the same layout area pushes the cell right by the label span, e.g.
    ''' OriginXResolved 4 with LabelSpan 2 gives 6. A right label leaves the origin alone and only
    ''' shrinks SpanX.
    ''' </summary>
    Private ReadOnly Property IGridBagConstraint_OriginX() As Integer Implements IGridBagConstraint.OriginX
        Get
            Dim colInfo As RowLayoutColumnInfo = Me.RowLayoutColumnInfo

            If Me.Band.AreColumnHeadersInSeparateLayoutArea = False Then
                If colInfo.LabelPositionResolved = LabelPosition.Left Then
                    Return colInfo.OriginXResolved + colInfo.LabelSpan
                End If
            End If

            Return colInfo.OriginXResolved
        End Get
    End Property

    ''' <summary>
    ''' Same rule vertically: only a top label shifts the cell down by its span, while a bottom
    ''' label shrinks SpanY instead.
    ''' </summary>
    Private ReadOnly Property IGridBagConstraint_OriginY() As Integer Implements IGridBagConstraint.OriginY
        Get
            Dim colInfo As RowLayoutColumnInfo = Me.RowLayoutColumnInfo

            If Me.Band.AreColumnHeadersInSeparateLayoutArea = False Then
                If colInfo.LabelPositionResolved = LabelPosition.Top Then
                    Return colInfo.OriginYResolved + colInfo.LabelSpan
                End If
            End If

            Return colInfo.OriginYResolved
        End Get
    End Property

    ''' <summary>
    ''' A left or right label in the same area takes its span from the cell, e.g. SpanXResolved 4
    ''' with LabelSpan 2 gives 2. The result can be zero or negative, which is the case
    ''' ILayoutItem_IsVisible reports as not visible.
    ''' </summary>
    Private ReadOnly Property IGridBagConstraint_SpanX() As Integer Implements IGridBagConstraint.SpanX
        Get
            Dim colInfo As RowLayoutColumnInfo = Me.RowLayoutColumnInfo

            If Me.Band.AreColumnHeadersInSeparateLayoutArea = False Then
                If colInfo.LabelPositionResolved = LabelPosition.Left OrElse
                    colInfo.LabelPositionResolved = LabelPosition.Right Then
                    Return colInfo.SpanXResolved - colInfo.LabelSpan
                End If
            End If

            Return colInfo.SpanXResolved
        End Get
    End Property

    ''' <summary>
    ''' Vertical counterpart of SpanX: top or bottom labels in the same area subtract LabelSpan from
    ''' SpanYResolved.
    ''' </summary>
    Private ReadOnly Property IGridBagConstraint_SpanY() As Integer Implements IGridBagConstraint.SpanY
        Get
            Dim colInfo As RowLayoutColumnInfo = Me.RowLayoutColumnInfo

            If Me.Band.AreColumnHeadersInSeparateLayoutArea = False Then
                If colInfo.LabelPositionResolved = LabelPosition.Top OrElse
                    colInfo.LabelPositionResolved = LabelPosition.Bottom Then
                    Return colInfo.SpanYResolved - colInfo.LabelSpan
                End If
            End If

            Return colInfo.SpanYResolved
        End Get
    End Property

    ''' <summary>
    ''' Weights are passed straight through from the row-layout info.
    ''' </summary>
    Private ReadOnly Property IGridBagConstraint_WeightX() As Single Implements IGridBagConstraint.WeightX
        Get
            Return Me.RowLayoutColumnInfo.WeightX
        End Get
    End Property

    Private ReadOnly Property IGridBagConstraint_WeightY() As Single Implements IGridBagConstraint.WeightY
        Get
            Return Me.RowLayoutColumnInfo.WeightY
        End Get
    End Property

#End Region ' IGridBagConstraint Members

#Region "CellSizeResolved"

    ''' <summary>
    ''' Returns the size of the column's cells.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
    Public ReadOnly Property CellSizeResolved() As Size
        Get
            ' Returns Size.Empty without a band. With row layout, the cell rectangle cached in the
            ' layout info is used. Otherwise height is the row height minus spacing and padding on
            ' both sides, e.g. row 20, spacing 1, padding 2 gives 20 - 2 * 3 = 14.
            Dim gridBand As UltraGridBand = Me.Band

            If gridBand Is Nothing Then
                Return Size.Empty
            End If

            If gridBand.UseRowLayoutResolved Then
                ' The cached value is stored in the column layout info.
                Return Me.RowLayoutColumnInfo.CachedItemRectCell.Size
            End If

            Dim sizingWidth As Integer = Me.Width
            Dim sizingHeight As Integer = gridBand.RowHeightResolved - 2 * (gridBand.CellSpacingResolved + gridBand.CellPaddingResolved)

            Return New Size(sizingWidth, sizingHeight)
        End Get
    End Property

#End Region 'CellSizeResolved

#Region "GetEditor"

    ''' <summary>
    ''' Uses the cell's resolved editor only when the row already has an allocated cell, so no cell
    ''' is created just to ask; otherwise, or when row is Nothing, the column editor is used.
    ''' </summary>
    Friend Function GetEditor(ByVal row As UltraGridRow) As EmbeddableEditorBase
        Dim cell As UltraGridCell = If(row IsNot Nothing, row.GetCellIfAllocated(Me), Nothing)

        If cell IsNot Nothing Then
            Return cell.EditorResolved
        End If

        Return Me.Editor
    End Function

#End Region 'GetEditor

#Region "GetValueList"

    ''' <summary>
    ''' A value list set on an allocated cell wins; otherwise the column's list is used, and a row
    ''' of Nothing goes straight to the column.
    ''' </summary>
    Friend Function GetValueList(ByVal row As UltraGridRow) As IValueList
        Dim cell As UltraGridCell = If(row IsNot Nothing, row.GetCellIfAllocated(Me), Nothing)

        If cell IsNot Nothing AndAlso cell.ValueList IsNot Nothing Then
            Return cell.ValueList
        End If

        Return Me.ValueList
    End Function

#End Region 'GetValueList

#Region "CellDisplayStyle"

    Public Property CellDisplayStyle() As CellDisplayStyle
        Get
            Return Me._cellDisplayStyle
        End Get
        Set(ByVal value As CellDisplayStyle)
            ' Validation runs only for a new value; undefined enum values throw
            ' InvalidEnumArgumentException.
            If Me._cellDisplayStyle <> value Then
                If Not [Enum].IsDefined(GetType(CellDisplayStyle), value) Then
                    Throw New InvalidEnumArgumentException("CellDisplayStyle", CInt(value), GetType(CellDisplayStyle))
                End If

                Me._cellDisplayStyle = value
                Me.NotifyPropChange(PropertyIds.CellDisplayStyle)
            End If
        End Set
    End Property

    Public Sub ResetCellDisplayStyle()
        Me.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.Default
    End Sub

    Protected Function ShouldSerializeCellDisplayStyle() As Boolean
        Return Infragistics.Win.UltraWinGrid.CellDisplayStyle.Default <> Me.CellDisplayStyle
    End Function

    Friend Function GetCellDisplayStyleResolved(ByVal row As UltraGridRow) As CellDisplayStyle
        ' row must not be Nothing here; an unallocated cell passes Nothing and resolves at column
        ' level.
        Return Me.GetCellDisplayStyleResolved(row.GetCellIfAllocated(Me))
    End Function

    ''' <summary>
    ''' A non-Default cell value wins and is never cached. The column-level result is cached against
    ''' Layout.GrandVerifyVersion and reused until that version changes. Precedence is column, band
    ''' override, layout override, then FullEditorDisplay. The version stamp is recorded before
    ''' resolving.
    ''' </summary>
    Friend Function GetCellDisplayStyleResolved(ByVal cell As UltraGridCell) As CellDisplayStyle
        If cell IsNot Nothing AndAlso Infragistics.Win.UltraWinGrid.CellDisplayStyle.Default <> cell.CellDisplayStyle Then
            Return cell.CellDisplayStyle
        End If

        If Me.Layout.GrandVerifyVersion = Me.verifiedGrandVersion_CellDisplayStyle Then
            Return Me.cachedColumnCellDisplayStyle
        End If

        ' Now start verifying.
        '
        Me.verifiedGrandVersion_CellDisplayStyle = Me.Layout.GrandVerifyVersion

        ' A value set on the column takes the highest precedence.
        '
        If Infragistics.Win.UltraWinGrid.CellDisplayStyle.Default <> Me._cellDisplayStyle Then
            Me.cachedColumnCellDisplayStyle = Me._cellDisplayStyle
            Return Me.cachedColumnCellDisplayStyle
        End If

        ' HasOverride is tested first so Override is read only when an override exists.
        Dim o As UltraGridOverride = If(Me._band.HasOverride, Me._band.Override, Nothing)
        If o IsNot Nothing AndAlso o.ShouldSerializeCellDisplayStyle() Then
            Me.cachedColumnCellDisplayStyle = o.CellDisplayStyle
            Return Me.cachedColumnCellDisplayStyle
        End If

        o = If(Me._band.Layout.HasOverride, Me._band.Layout.Override, Nothing)
        If o IsNot Nothing AndAlso o.ShouldSerializeCellDisplayStyle() Then
            Me.cachedColumnCellDisplayStyle = o.CellDisplayStyle
            Return Me.cachedColumnCellDisplayStyle
        End If

        Me.cachedColumnCellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FullEditorDisplay
        Return Me.cachedColumnCellDisplayStyle
    End Function

#End Region 'CellDisplayStyle

    Friend ReadOnly Property InternalEditor() As EmbeddableEditorBase
        Get
            ' Gives only the explicitly assigned editor, without the fallback the Editor getter
            ' applies.
            Return Me.embeddableEditor
        End Get
    End Property

#Region "DefaultCellValue"

    <System.ComponentModel.EditorAttribute(GetType(PrimitiveTypeUITypeEditor), GetType(System.Drawing.Design.UITypeEditor)), TypeConverter(GetType(PrimitiveTypeConverter))>
    Public Property DefaultCellValue() As Object
        Get
            Return Me.defaultAddRowCellValue
        End Get
        Set(ByVal value As Object)
            ' The comparison is by reference, so assigning a newly boxed equal value such as 5
            ' again still notifies. The type must equal DataType exactly; for example an Int32
            ' value for an Int64 column throws. Nothing is always allowed.
            If Me.defaultAddRowCellValue IsNot value Then
                If value IsNot Nothing AndAlso value.GetType() IsNot Me.DataType Then
                    Throw New ArgumentException(Infragistics.Shared.SR.GetString("LER_ArgumentException_16"), "DefaultCellValue")
                End If

                Me.defaultAddRowCellValue = value
                Me.NotifyPropChange(PropertyIds.DefaultCellValue)
            End If
        End Set
    End Property

    Protected Function ShouldSerializeDefaultCellValue() As Boolean
        Return Me.defaultAddRowCellValue IsNot Nothing
    End Function

    Public Sub ResetDefaultCellValue()
        ' Goes through the setter, so clearing a set value raises the DefaultCellValue
        ' notification.
        Me.DefaultCellValue = Nothing
    End Sub

#End Region ' DefaultCellValue

#Region "ShowInkButton"

    <LocalizedDescription("LDR_UltraGridColumn_P_ShowInkButton"), LocalizedCategory("LC_Appearance")>
    Public Property ShowInkButton() As ShowInkButton
        Get
            Return Me._showInkButton
        End Get
        Set(ByVal value As ShowInkButton)
            ' Validation runs only for a new value; undefined enum values throw
            ' InvalidEnumArgumentException.
            If Me._showInkButton <> value Then
                If Not [Enum].IsDefined(GetType(ShowInkButton), value) Then
                    Throw New InvalidEnumArgumentException("ShowInkButton", CInt(value), GetType(ShowInkButton))
                End If

                Me._showInkButton = value
                Me.NotifyPropChange(PropertyIds.ShowInkButton)
            End If
        End Set
    End Property

    Protected Function ShouldSerializeShowInkButton() As Boolean
        Return (ShowInkButton.Default <> Me._showInkButton)
    End Function

    Public Sub ResetShowInkButton()
        Me.ShowInkButton = ShowInkButton.Default
    End Sub

    Friend ReadOnly Property ShowInkButtonResolved() As ShowInkButton
        Get
            ' A Default column value falls back to the band override, then the layout override.
            ' With neither set it stays Default; nothing is cached and there is no final fallback.
            Dim resolvedInkButton As ShowInkButton = Me._showInkButton
            If ShowInkButton.Default = resolvedInkButton Then
                If Me._band.HasOverride Then
                    resolvedInkButton = Me._band.Override.ShowInkButton
                End If
            End If

            If ShowInkButton.Default = resolvedInkButton Then
                If Me._band.Layout.HasOverride Then
                    resolvedInkButton = Me._band.Layout.Override.ShowInkButton
                End If
            End If

            Return resolvedInkButton
        End Get
    End Property

#End Region ' ShowInkButton

#Region "AppearanceCache"

    ''' <summary>
    ''' Holds one AppearanceData value in a field that can be updated in place.
    ''' </summary>
    Private NotInheritable Class AppearanceCache
        Friend data As AppearanceData
    End Class

#End Region ' AppearanceCache

#Region "TraverseRowsCallback"

    ''' <summary>
    ''' Row callback that measures the widest cell text of one column over the rows it visits; the
    ''' caller reads width after traversal.
    ''' </summary>
    Private Class TraverseRowsCallback
        Implements RowsCollection.IRowCallback

        Private band As UltraGridBand = Nothing
        Private column As UltraGridColumn = Nothing
        Private nRows As Integer = 0
        Private calculatedRowCount As Integer = 0
        Friend width As Integer = 0
        Private maxWidth As Integer = 0
        Private gr As Graphics = Nothing
        Private stringFormat As StringFormat = Nothing

        Friend Sub New(ByVal column As UltraGridColumn, ByVal gr As System.Drawing.Graphics, ByVal stringFormat As System.Drawing.StringFormat, ByVal nRows As Integer, ByVal maxWidth As Integer)
            Me.nRows = nRows
            Me.calculatedRowCount = 0
            Me.band = column.Band
            Me.column = column
            Me.width = 0
            Me.maxWidth = maxWidth
            Me.gr = gr
            Me.stringFormat = stringFormat
        End Sub

        ''' <summary>
        ''' Group-by rows are skipped without counting and traversal continues. Each data row is
        ''' measured, and width stays capped at maxWidth, where 0 means no cap; traversal stops once
        ''' the cap is passed. A nonzero nRows stops after that many data rows, e.g. 3 stops after
        ''' the third.
        ''' </summary>
        Private Function ProcessRow(ByVal row As UltraGridRow) As Boolean Implements RowsCollection.IRowCallback.ProcessRow
            If TypeOf row Is UltraGridGroupByRow Then
                Return True
            End If

            Me.calculatedRowCount += 1
            Me.width = Math.Max(Me.width, Me.column.CalculateCellTextWidth(row, Me.gr, Me.stringFormat, Me.maxWidth))
            If Me.maxWidth > 0 AndAlso Me.width > Me.maxWidth Then
                Me.width = Me.maxWidth
                Return False
            End If

            ' do no more rows if nRows have been calculated
            '
            If 0 <> Me.nRows AndAlso Me.calculatedRowCount >= Me.nRows Then
                Return False
            End If

            Return True
        End Function
    End Class

#End Region 'TraverseRowsCallback

#End Region 'Private/Internal Methods

End Class
