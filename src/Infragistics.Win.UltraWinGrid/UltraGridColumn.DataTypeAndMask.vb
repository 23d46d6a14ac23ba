#Region "Imports"
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.ComponentModel.Design.Serialization
Imports System.Drawing.Design
Imports System.Runtime.Serialization.Formatters
Imports System.Runtime.Serialization.Formatters.Binary

Imports Infragistics.Shared
Imports Infragistics.Win

Imports System.Globalization
Imports Infragistics.Win.UltraWinMaskedEdit
#End Region

Partial Public Class UltraGridColumn
    Inherits KeyedSubObjectBase

    ''' <summary>
    ''' Converts a value to the column's type by trying several conversions in turn and keeping
    ''' the first non-Nothing result. Each failing attempt's exception is swallowed, so the
    ''' result is Nothing when every attempt fails. A Nothing input also comes back as Nothing.
    ''' </summary>
    Friend Function ConvertValueToDataType(ByVal valueToConvert As Object) As Object
        Dim convertedObj As Object = Nothing

        ' DBNull leaves here before any conversion, so a null cell stays DBNull rather than
        ' being turned into another value or into Nothing by the attempts below.
        If TypeOf valueToConvert Is DBNull Then
            Return valueToConvert
        End If

        If Me.PropertyDescriptor Is Nothing Then
            ' Only an exact type match is kept as is; a subclass instance goes on to
            ' Convert.ChangeType below.
            If Not valueToConvert Is Nothing AndAlso valueToConvert.GetType() Is Me.DataType Then
                convertedObj = valueToConvert
            End If

            If convertedObj Is Nothing Then
                Try
                    ' The culture-aware attempt comes first so that text such as numbers and
                    ' dates is read with the column's FormatInfo. The plain attempt after it
                    ' uses the current culture.
                    convertedObj = Convert.ChangeType(valueToConvert, Me.DataType, Me.FormatInfo)
                Catch
                End Try
            End If

            If convertedObj Is Nothing Then
                Try
                    convertedObj = Convert.ChangeType(valueToConvert, Me.DataType)
                Catch
                End Try
            End If
        Else
            ' With a property descriptor, the target is the descriptor's PropertyType rather
            ' than DataType. Any instance of it, including a subclass, is accepted without
            ' conversion.
            If Not valueToConvert Is Nothing AndAlso valueToConvert.GetType() Is Me.PropertyDescriptor.PropertyType Then
                convertedObj = valueToConvert
            ElseIf Not valueToConvert Is Nothing AndAlso Not Me.PropertyDescriptor.PropertyType Is Nothing AndAlso Me.PropertyDescriptor.PropertyType.IsInstanceOfType(valueToConvert) Then
                convertedObj = valueToConvert
            Else
                Try
                    ' The converter gets a culture only when FormatInfo is a CultureInfo;
                    ' otherwise TryCast passes Nothing.
                    convertedObj = Me.PropertyDescriptor.Converter.ConvertFrom(Nothing, TryCast(Me.FormatInfo, CultureInfo), valueToConvert)
                Catch
                End Try
            End If

            ' The fallbacks alternate between Convert.ChangeType to DataType and the converter
            ' without a culture, and the first non-Nothing result wins. A conversion that
            ' really produces Nothing is treated as a failure, so the next attempt still runs.
            If convertedObj Is Nothing Then
                Try
                    convertedObj = Convert.ChangeType(valueToConvert, Me.DataType, Me.FormatInfo)
                Catch
                End Try
            End If

            If convertedObj Is Nothing Then
                Try
                    convertedObj = Me.PropertyDescriptor.Converter.ConvertFrom(valueToConvert)
                Catch
                End Try
            End If

            If convertedObj Is Nothing Then
                Try
                    convertedObj = Convert.ChangeType(valueToConvert, Me.DataType)
                Catch
                End Try
            End If
        End If

        Return convertedObj
    End Function

    ''' <summary>
    ''' Data type of a column. Default value for a column is string (<b>System.String</b>) data type.
    ''' </summary>
    ''' <remarks>
    ''' <p>The <b>DataType</b> property on the UltraGridColumn lets you specify/determine the data type of the 
    ''' column. Through this property you can specify the native .Net type of the column and strongly type the data that the column holds. 
    ''' By default the DataType of a column is String and it can hold any thing that can be converted to the string type. You may want to
    ''' specify the column to hold Integers, Date/Times or some other structure by setting the DataType property to the appropriate .Net type.
    ''' </p>
    ''' <seealso cref="UltraGridColumn.ConvertValueToDataType"/>
    ''' </remarks>
    <Editor(GetType(Win.UltraWinGrid.ColumnDataTypeUITypeEditor), GetType(UITypeEditor)), _
     LocalizedDescription("LD_AppearanceCache_P_DataType"), _
     LocalizedCategory("LC_Data"), _
     MergableProperty(False)> _
    Public Property DataType() As Type
        Get
            Return Me._dataType
        End Get
        Set(ByVal Value As Type)
            ' Bound columns reject any assignment, even one of the type they already have.
            If Me.IsBound Then
                Throw New ArgumentException(SR.GetString("LE_ArgumentException_81"))
            Else
                If Value Is Nothing Then
                    Throw New ArgumentNullException(SR.GetString("LE_ArgumentNullException_82"), SR.GetString("LE_ArgumentNullException_313"))
                Else
                    ' Types are compared by reference, so assigning the current type again is
                    ' a no-op with no notification.
                    If Not (CObj(Me._dataType) Is CObj(Value)) Then
                        Me._dataType = Value

                        ' Dirty the default editor.
                        '
                        Me.DirtyDefaultEditor()

                        'NotifyPropertyChanged needs to be the last call in the property setter
                        'since the user code could set another property from within the
                        'event handler which would end up bypassing the code in the property
                        'setter that follows NotifyPropertyChanged and could cauase the
                        'property values to get out of sync
                        '
                        Me.NotifyPropChange(PropertyIds.DataType, Nothing)
                    End If
                End If
            End If
        End Set
    End Property

    Protected Function ShouldSerializeDataType() As Boolean
        ' Bound columns never serialize their type, in line with the setter refusing it for
        ' them. Unbound columns serialize any type other than String.
        If Me.IsBound Then Return False

        Return Not CObj(Me._dataType) Is CObj(GetType(String))
    End Function

    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Sub ResetDataType()
        ' Returns silently for bound columns instead of letting the setter throw.
        If Me.IsBound Then Return

        Me.DataType = GetType(String)
    End Sub

    Friend ReadOnly Property ShouldCheckForImageCellValue() As Boolean
        Get

            Return Me._shouldCheckForImageCellValue
        End Get
    End Property

    ' Initial layout row is auto fitting the selected column. So we want the
    ' row autofitting algorithm to take contraining columns into effect. We
    ' are checking ProportionalResizeResolved instead of ProportionalResize.
    '
    Friend ReadOnly Property ProportionalResizeResolved() As Boolean
        Get
            ' An explicit True or False override on the header wins over every rule below.
            If Not Me._header Is Nothing AndAlso _
                Me._header.proportionalResizeOverride <> DefaultableBoolean.Default Then
                Return DefaultableBoolean.True = Me._header.proportionalResizeOverride
            End If

            ' With AutoFitColumns on, a column that has not opted in is still treated as
            ' proportional as long as no visible column in the band has opted in. Once any
            ' visible column has, only the opted-in columns are. Example: with three visible
            ' columns and none set, all three resolve True; set it on one and the other two
            ' resolve False.
            If Not Me.Layout Is Nothing AndAlso Me.Layout.AutoFitColumns AndAlso Not Me.ProportionalResize Then
                Dim i As Integer
                ' Layout is Nothing whenever the band is, so Band is always set inside this
                ' loop.
                For i = 0 To Me.Band.Columns.Count - 1
                    Dim col As UltraGridColumn = Me.Band.Columns(i)
                    ' A column counts as visible only if neither it nor its group is hidden.
                    ' In a band that has groups, it must also belong to a group.
                    If (Not col.Hidden) AndAlso (col.Group Is Nothing OrElse Not col.Group.Hidden) AndAlso (Not Me.Band.HasGroups OrElse Not col.Group Is Nothing) Then
                        If col.ProportionalResize Then
                            Return False
                        End If
                    End If
                Next
                Return True
            End If

            Return Me.ProportionalResize
        End Get
    End Property

    ''' <summary>
    ''' Determines whether a column is resizeable in proportion to other columns when the user resizes a column.
    ''' </summary>
    ''' <remarks>
    ''' <p class="body">'ProportionalResize' property lets you control whether a column is resize proportionally to
    ''' other columns in the band or not when the user resizes a particular column. This property would be useful
    ''' in a grid with lots of columns. When the user resizes one column, other columns should shrink or expand
    ''' proportionally to accommodate some extra space or show fewer characters etc. depending on whether the
    ''' user makes other column bigger our smaller.</p>
    ''' </remarks>
    <LocalizedDescription("LD_AppearanceCache_P_ProportionalResize"), LocalizedCategory("LC_Behavior")> _
    Public Property ProportionalResize() As Boolean
        Get
            Return Me._proportionalResize
        End Get
        Set(ByVal Value As Boolean)
            If Me._proportionalResize <> Value Then
                Me._proportionalResize = Value

                'NotifyPropertyChanged needs to be the last call in the property setter
                'since the user code could set another property from within the
                'event handler which would end up bypassing the code in the property
                'setter that follows NotifyPropertyChanged and could cauase the
                'property values to get out of sync
                '
                Me.NotifyPropChange(PropertyIds.ProportionalResize, Nothing)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Resets the Proportional Resize property to its default value which is False.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Sub ResetProportionalResize()
        Me.ProportionalResize = False
    End Sub

    ' Serialize only if it's > 0.
    '
    Protected Function ShouldSerializeLevel() As Boolean
        Return Me._level > 0
    End Function

    ''' <summary>
    ''' Resets the Level property to its default value which is 0.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Sub ResetLevel()
        ' Sets the field directly, so no property change notification is raised.
        Me._level = 0
    End Sub

    ''' <summary>
    ''' Determines whether the width of the column can be modified in any way, including resizing, auto-sizing, or reset during loading of a layout.
    ''' </summary>
    <LocalizedDescription("LD_AppearanceCache_P_LockedWidth"), LocalizedCategory("LC_Behavior")> _
    Public Property LockedWidth() As Boolean
        Get
            Return Me._lockedWidth
        End Get
        Set(ByVal Value As Boolean)
            If Me._lockedWidth <> Value Then
                Me._lockedWidth = Value
                'NotifyPropertyChanged needs to be the last call in the property setter
                'since the user code could set another property from within the
                'event handler which would end up bypassing the code in the property
                'setter that follows NotifyPropertyChanged and could cauase the
                'property values to get out of sync
                '
                Me.NotifyPropChange(PropertyIds.LockedWidth, Nothing)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Resets the LockedWidth property to its default value which is false.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Sub ResetLockedWidth()
        Me.LockedWidth = False
    End Sub

    ''' <summary>
    ''' Provides input restriction for the contents of a cell. Cell editing can accept only the characters and the symbols you specify in a mask.
    ''' </summary>
    ''' <remarks>
    ''' <p style="CLASS: body">Masks are used to constrain the text typing into a cell. Masks are specified using a collection of
    ''' symbols. The <b>MaskInput</b> property of the 
    ''' grid control provides a scheme to restrict what is entered into a cell.
    ''' The value typed into a cell is checked against the specified mask, and any
    ''' keystrokes not matching the mask are ignored. 
    ''' </p>
    ''' <p class="body">For example, setting MaskInput to "cccc-nnnnnn-Lcccccc" would allow something such as "abcd-231432-Kabcdef" to
    ''' be typed into a cell belonging to the column for which the mask was set. The following table describes the
    ''' characters and the symbols you can use to create a mask. Literals, displayed in the
    ''' table as Regular characters, appear as themselves in the template.</p>
    ''' <p class="body">
    ''' The following table shows some of the most common uses of this control.</p>
    ''' <br></br>
    '''     <table border="0" style="HEIGHT: 142px; WIDTH: 449px">
    '''      <tr style="FONT-WEIGHT: bold; COLOR: #ffffff; BACKGROUND-COLOR: #000080">
    '''       <th>Character </th>
    '''       <th><p align="left">Description</p></th>
    '''      </tr>
    '''      <tr>
    '''       <td>
    '''        0</td>
    '''       <td>
    '''        Required numeric character (0-9). </td>
    '''      </tr>
    '''      <tr>
    '''       <td>
    '''        9</td>
    '''       <td>
    '''        Optional numeric character (0-9). </td>
    '''      </tr>
    '''      <tr>
    '''       <td>
    '''        #</td>
    '''       <td>
    '''        Optional numeric character (0-9). <p> Spaces are displayed as prompt characters 
    '''         in Edit mode, and are stripped from the returned text when it is read by a program. 
    '''         Plus (+) and minus (-) characters are not allowed.</p></td>
    '''      </tr>
    '''      <tr>
    '''       <td>
    '''        L</td>
    '''       <td>
    '''        Required letter (A-Z, a-z).</td>
    '''      </tr>
    '''      <tr>
    '''       <td>
    '''        ?</td>
    '''       <td>
    '''        Optional letter (A-Z, a-z).</td>
    '''      </tr>
    '''      <tr>
    '''       <td>
    '''        A</td>
    ''' 	      <td>
    '''        Required alphanumeric character (A-Z, a-z, 0-9).</td>
    '''      </tr>
    '''      <tr>
    '''       <td>
    '''        a</td>
    '''       <td>
    '''        Optional alphanumeric character (A-Z, a-z, 0-9).</td>
    '''      </tr>
    '''      <tr>
    '''       <td>
    '''        &amp;</td>
    '''       <td>
    '''        Required character; punctuation and space.</td>
    '''      </tr>
    '''      <tr>
    '''       <td>
    '''        C</td>
    '''       <td>
    '''        Optional character; punctuation and space.</td>
    '''      </tr>
    '''      <tr>
    '''       <td>
    '''        ></td>
    '''       <td>
    '''        Converts all following characters to uppercase.</td>
    '''      </tr>
    '''      <tr>
    '''       <td>
    '''        &lt;</td>
    '''       <td>
    '''        Converts all following characters to lowercase.</td>
    '''      </tr>
    '''      <tr>
    '''       <td>
    '''        \</td>
    '''       <td>
    '''        Treats the following character as a literal, used to include characters such as # and &amp;
    '''         in the input mask. </td>
    '''      </tr>
    ''' </table>
    ''' <br></br>
    ''' <p style="CLASS: body">Immediate row editing can be on/off. If you are using 
    ''' immediate row editing when you finish editing the cell the value will get committed. 
    ''' Alternatively if you are not using immediate row editing the value won't be committed until 
    ''' you leave the row by, for example, scrolling.</p>
    ''' <p style="CLASS: body">To specify the PromptChar</p>
    ''' <br></br>
    ''' <p style="CLASS: note">Note: In some languages punctuation like parentheses - (), 
    ''' hyphens and plus signs - +, slashes (as in dates) are considered literals. 
    ''' Literals appear as themselves in the field and so do not need to be typed in by the user. 
    ''' All literals are automatically enclosed.</p>
    ''' <p>
    ''' For more information on using masks in order to define input types for columns please see the topic on <b>Setting Input Masks for the Grid UI Elements</b>.</p>
    ''' </remarks>
    <LocalizedCategory("LC_Mask"), LocalizedDescription("LD_AppearanceCache_P_MaskInput"), Localizable(True)> _
    Public Property MaskInput() As String
        Get
            'return the object if it is exists
            Return Me.maskInputString
        End Get
        Set(ByVal Value As String)

            ' String.Equals treats Nothing and an empty string as different, so switching
            ' between them counts as a change even though HasMask is False for both.
            If Not String.Equals(Me.maskInputString, Value) Then
                Me.maskInputString = Value

                ' Clear any cached parsed mask.
                '
                Me.ClearCachedParsedMask()

                ' The cached parsed mask is already cleared at this point, so an editor built
                ' after this cannot pick up the old mask.
                Me.DirtyDefaultEditor()

                'NotifyPropertyChanged needs to be the last call in the property setter
                'since the user code could set another property from within the
                'event handler which would end up bypassing the code in the property
                'setter that follows NotifyPropertyChanged and could cauase the
                'property values to get out of sync
                '
                Me.NotifyPropChange(PropertyIds.MaskInput, Nothing)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Merges from the column, then the band override, then the layout override. appData and
    ''' propFlags are shared across the levels, so a nearer level's value is kept and a farther
    ''' level only fills what is still unresolved. Requires Band and Band.Layout to be set.
    ''' </summary>
    Friend Sub ResolveMaskLiteralsAppearance(ByRef appData As AppearanceData, ByRef propFlags As AppearancePropFlags)
        If Me.HasMaskLiteralsAppearance Then
            Me.MaskLiteralsAppearance.MergeData(appData, propFlags)
        End If

        ' If still unresolved then go to the band level.
        '
        If Me.Band.HasOverride AndAlso Me.Band.Override.HasMaskLiteralsAppearance Then
            Me.Band.Override.MaskLiteralsAppearance.MergeData(appData, propFlags)
        End If

        ' If still unresolved then go to the layout level.
        '
        If Me.Band.Layout.HasOverride AndAlso Me.Band.Layout.Override.HasMaskLiteralsAppearance Then
            Me.Band.Layout.Override.MaskLiteralsAppearance.MergeData(appData, propFlags)
        End If
    End Sub

    <LocalizedCategory("LC_Appearance"), _
     LocalizedDescription("LD_AppearanceCache_P_MaskLiteralsAppearance"), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Property MaskLiteralsAppearance() As AppearanceBase
        Get
            ' The holder is created, and its change handler attached, only when none exists
            ' yet, so the handler is never added twice.
            If Me.maskListeralsAppearanceHolder Is Nothing Then
                Me.maskListeralsAppearanceHolder = New AppearanceHolder()

                ' Hook in prop change notifications.
                '
                AddHandler Me.maskListeralsAppearanceHolder.SubObjectPropChanged, Me.SubObjectPropChangeHandler
            End If

            ' The appearance collection is re-pointed on every access because the column may
            ' get a layout after the holder was created.
            If Not Me.Layout Is Nothing Then
                Me.maskListeralsAppearanceHolder.Collection = Me.Layout.Appearances
            End If

            Return Me.maskListeralsAppearanceHolder.Appearance
        End Get
        Set(ByVal Value As AppearanceBase)
            ' The assignment is skipped only when a holder exists, already has an appearance,
            ' and Value is that same object. In every other case Value is stored and a
            ' notification is raised.
            If Me.maskListeralsAppearanceHolder Is Nothing OrElse Not Me.maskListeralsAppearanceHolder.HasAppearance OrElse _
                Not CObj(Value) Is CObj(Me.maskListeralsAppearanceHolder.Appearance) Then
                If Me.maskListeralsAppearanceHolder Is Nothing Then
                    Me.maskListeralsAppearanceHolder = New AppearanceHolder()

                    ' Hook in prop change notifications.
                    '
                    AddHandler Me.maskListeralsAppearanceHolder.SubObjectPropChanged, Me.SubObjectPropChangeHandler
                End If

                If Not Me.Layout Is Nothing Then
                    Me.maskListeralsAppearanceHolder.Collection = Me.Layout.Appearances
                End If

                Me.maskListeralsAppearanceHolder.Appearance = Value
                Me.NotifyPropChange(PropertyIds.MaskLiteralsAppearance)
            End If
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property HasMaskLiteralsAppearance() As Boolean
        Get
            ' Checks the holder's HasAppearance, not only whether a holder exists.
            Return Not Me.maskListeralsAppearanceHolder Is Nothing AndAlso Me.maskListeralsAppearanceHolder.HasAppearance
        End Get
    End Property

    Protected Function ShouldSerializeMaskLiteralsAppearance() As Boolean
        Return Me.HasMaskLiteralsAppearance AndAlso Me.maskListeralsAppearanceHolder.ShouldSerialize()
    End Function

    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Sub ResetMaskListeralsAppearance()
        ' When no appearance was set, nothing changes and no notification is raised.
        If Me.HasMaskLiteralsAppearance Then
            Me.maskListeralsAppearanceHolder.Reset()
            Me.NotifyPropChange(PropertyIds.MaskLiteralsAppearance)
        End If
    End Sub

    Protected Friend Function ShouldSerializeMaskInput() As Boolean
        ' An empty mask is serialized too; only Nothing is left out.
        Return Not (Nothing Is Me.maskInputString)
    End Function

    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Sub ResetMaskInput()
        ' Goes through the setter, so the cached parsed mask and default editor are cleared as
        ' well.
        Me.MaskInput = Nothing
    End Sub

    ''' <summary>
    ''' Determines whether a programmatic change to the value of the cell in data rows is allowed when the row is in AddNew mode only if the value of the cell has been set to null.
    ''' </summary>
    ''' <remarks>
    ''' <p class="body">Control's <b>Nullable</b> property lets you determine if a programmatic change to the value of the cell in data rows is 
    ''' allowed when the the row is in a cell edit mode, i.e. the row is in <b>AddNew</b> mode. <b>Nullable</b> 
    ''' property of a columns can be set to the following values using the <b>Nullable</b> type enumeration.</p>
    ''' <table>
    '''   <tr>
    '''     <td>
    '''      <p class="body">UseDBNull</p>
    '''     </td>
    '''     <td>
    '''      <p class="body">Allow a change only if the cell value is set to null.</p>
    '''     </td>
    '''   </tr>
    '''   <tr>
    '''     <td>
    '''      <p class="body">Automatic</p>
    '''     </td>
    '''     <td>
    '''      <p class="body">Allows a change only if the cell value is set to null in Boolean type of cells, else allows a progrmmatic change unless the cell is not touched.</p>
    '''     </td>
    '''   </tr>
    '''   <tr>
    '''     <td>
    '''      <p class="body">UseDefault</p>
    '''     </td>
    '''     <td>
    '''      <p class="body">Allows a progrmmatic change unless the cell is not touched.</p>
    '''     </td>
    '''   </tr>
    ''' </table>
    '''<p>
    ''' For more information on using the <b>Nullable</b> type property, please see the topic on <b>Setting Value and Data Type Restrictions for Column's Cells Within AddNew Rows</b>.</p>
    ''' </remarks>
    <LocalizedCategory("LC_Data"), LocalizedDescription("LD_AppearanceCache_P_Nullable")> _
    Public Property Nullable() As Nullable
        Get
            Return Me._nullable
        End Get
        Set(ByVal Value As Nullable)


            ' IsDefined rejects numeric values cast to the enum that have no named member.
            If Not [Enum].IsDefined(GetType(Nullable), CType(Value, [Enum])) Then
                Throw New ArgumentException(SR.GetString("LE_ArgumentException_84"))
            End If

            If Me._nullable <> Value Then
                Me._nullable = Value

                'NotifyPropertyChanged needs to be the last call in the property setter
                'since the user code could set another property from within the
                'event handler which would end up bypassing the code in the property
                'setter that follows NotifyPropertyChanged and could cauase the
                'property values to get out of sync
                '
                Me.NotifyPropChange(PropertyIds.Nullable, Nothing)
            End If


        End Set

    End Property

    ' Serialize only if they are not equal.
    '
    Protected Function ShouldSerializeNullable() As Boolean
        ' Automatic is the default, so only other values are written out.
        Return Win.UltraWinGrid.Nullable.Automatic <> Me._nullable
    End Function

    ' Reset Method for Nullable
    '
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Sub ResetNullable()
        Me.Nullable = Win.UltraWinGrid.Nullable.Automatic
    End Sub

    ''' <summary>
    ''' Resolved NullText value.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property NullTextResolved() As String

        Get
            ' The column's own text wins whenever it is not Nothing, even when it is an empty
            ' string. Only Nothing falls back to the band override, then the layout override,
            ' then String.Empty.
            If Not Me._nullText Is Nothing Then
                Return Me._nullText
            ElseIf Me._band Is Nothing Then
                Return String.Empty
            ElseIf Me._band.HasOverride _
                AndAlso Not Me._band.Override.NullText Is Nothing Then
                Return Me._band.Override.NullText
            ElseIf Me.Layout Is Nothing Then
                Return String.Empty
            ElseIf Me.Layout.HasOverride _
                AndAlso Not Me.Layout.Override.NullText Is Nothing Then
                Return Me.Layout.Override.NullText
            Else
                Return String.Empty
            End If
        End Get
    End Property

    ''' <summary>
    ''' The text string that will be used to indicate the value for null cells.
    ''' </summary>
    ''' <remarks>
    ''' <p class="body">The <b>NullText</b> property lets you specify the text that will be displayed in the null cells. By default, this property is set to String.Empty (<c>nothing</c>).</p>
    ''' <seealso cref="UltraGridColumn.NullTextResolved"/>
    ''' </remarks>
    <LocalizedDescription("LD_AppearanceCache_P_NullText"), LocalizedCategory("LC_Display"), Localizable(True)> _
    Public Property NullText() As String
        Get
            Return Me._nullText
        End Get
        Set(ByVal Value As String)
            If Not String.Equals(Me._nullText, Value) Then
                Me._nullText = Value

                'NotifyPropertyChanged needs to be the last call in the property setter
                'since the user code could set another property from within the
                'event handler which would end up bypassing the code in the property
                'setter that follows NotifyPropertyChanged and could cauase the
                'property values to get out of sync
                '
                Me.NotifyPropChange(PropertyIds.NullText)
            End If
        End Set
    End Property

    ' Serialize only if it has been set.
    '
    Protected Function ShouldSerializeNullText() As Boolean
        Return Not Me._nullText Is Nothing
    End Function

    ''' <summary>
    ''' Resets the NullText to its default.
    ''' </summary>
    Public Sub ResetNullText()
        ' Set it to nothing so it doesn't serialize out.
        '
        Me.NullText = Nothing
    End Sub

    Friend ReadOnly Property HasMask() As Boolean
        Get
            ' Nothing and an empty string both mean no mask.
            Return (Not Me.MaskInput Is Nothing) AndAlso (Me.MaskInput.Length > 0)
        End Get
    End Property

    ''' <summary>
    ''' Parsed once and cached until MaskInput changes; Nothing when there is no mask.
    ''' </summary>
    Friend ReadOnly Property ParsedMask() As Infragistics.Win.UltraWinMaskedEdit.ParsedMask
        Get
            If Me.HasMask Then
                If Me._parsedMask Is Nothing Then
                    Me._parsedMask = New Infragistics.Win.UltraWinMaskedEdit.ParsedMask(Me.MaskInput)
                End If

                Return Me._parsedMask
            End If

            Return Nothing
        End Get
    End Property

    Friend Sub ClearCachedParsedMask()
        Me._parsedMask = Nothing
    End Sub


    ''' <summary>
    ''' Returns text masked for maskMode. The text comes back unchanged when the resolved
    ''' multi-line setting is True, when there is no mask, or when the mask cannot take all of
    ''' the text.
    ''' </summary>
    Friend Function FormatWithMaskMode( _
        ByVal text As String, _
        ByVal maskMode As Infragistics.Win.UltraWinMaskedEdit.MaskMode) As String

        ' check MultiLineResolved
        If DefaultableBoolean.True <> Me.CellMultiLineResolved Then
            ' Reading ParsedMask fills _parsedMask, so the last test holds whenever the one
            ' before it does.
            If Me.HasMask AndAlso Not Me.ParsedMask Is Nothing AndAlso Not Me._parsedMask Is Nothing Then
                Dim maskPasteRemainder As Integer = 0
                Dim s As String = Me.ParsedMask.ApplyMask(text, maskMode, Me.PromptChar, Me.PadChar, maskPasteRemainder)

                ' formatting only occurs if entire text fits in mask otherwise it wouldn't 
                ' be utilized since it could lose text
                If maskPasteRemainder = text.Length Then
                    Return s
                End If
            End If
        End If

        Return text
    End Function

    ' This prop will determine which character will be used as a
    ' prompt in the single line masked text editor
    ''' <summary>
    ''' Gets or sets the character to serve as a placeholder for each editable character in the cell belonging to the column for which the mask is specified.
    ''' </summary>
    '''<remarks>
    ''' <p class="body">The default value is the underscore (_) character. For more information, please see the topic Creating
    ''' an EditableMaskTextBox.</p>
    ''' <p class="note">Note: When a control is bound to null or empty properties, typically the Byte mask is returned.
    ''' However, if you use a date as data in the field and a date is null, the position will be invalid. You
    ''' can use the promptChar property to return a character to serve the place of the null characters.</p>
    '''<p>
    ''' For more information on using masks in order to define input types for columns please see the topic on <b>Setting Input Masks for the Grid UI Elements</b>.</p>
    '''</remarks>
    <LocalizedCategory("LC_Mask"), LocalizedDescription("LD_AppearanceCache_P_PromptChar")> _
    Public Property PromptChar() As Char
        Get
            Return Me._promptChar
        End Get
        Set(ByVal Value As Char)
            If Me._promptChar <> Value Then
                ' Chr(0) is stored as a space. The default prompt is the underscore, as
                ' ShouldSerializePromptChar and ResetPromptChar assume.
                If Nothing = Value Then
                    Value = " "c
                End If

                Me._promptChar = Value

                'NotifyPropertyChanged needs to be the last call in the property setter
                'since the user code could set another property from within the
                'event handler which would end up bypassing the code in the property
                'setter that follows NotifyPropertyChanged and could cauase the
                'property values to get out of sync
                '
                Me.NotifyPropChange(PropertyIds.PromptChar, Nothing)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the character to replace the mask literals when the cell belonging to the column for which the mask is specified is unbound or does not have a value.
    ''' </summary>
    '''<remarks>
    '''<p class="body">For example, when displaying a zip code mask (99999-9999) in a cell that does not have a value, you can set the PadChar property value to a space (" ") character to display every position up to the hyphen symbol(-) as a space, i.e. "      -    "</p>
    '''<p>
    ''' For more information on using masks in order to define input types for columns please see the topic on <b>Setting Input Masks for the Grid UI Elements</b>.</p>
    ''' </remarks>
    <LocalizedCategory("LC_Mask"), LocalizedDescription("LD_AppearanceCache_P_PadChar")> _
    Public Property PadChar() As Char
        Get
            Return Me._padChar
        End Get
        Set(ByVal Value As Char)
            If Me._padChar <> Value Then
                ' Chr(0) is stored as a space, which is also the default pad character.
                If Nothing = Value Then
                    Value = " "c
                End If

                Me._padChar = Value

                'NotifyPropertyChanged needs to be the last call in the property setter
                'since the user code could set another property from within the
                'event handler which would end up bypassing the code in the property
                'setter that follows NotifyPropertyChanged and could cauase the
                'property values to get out of sync
                '
                Me.NotifyPropChange(PropertyIds.PadChar, Nothing)
            End If
        End Set
    End Property

    Protected Function ShouldSerializePromptChar() As Boolean
        Return Me._promptChar <> "_"c
    End Function

    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Sub ResetPromptChar()
        Me.PromptChar = "_"c
    End Sub

    Protected Function ShouldSerializePadChar() As Boolean
        Return Me._padChar <> " "c
    End Function

    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Sub ResetPadChar()
        Me.PadChar = " "c
    End Sub

    ''' <summary>
    ''' Returns or sets a reference to an object implementing the <b>IGroupByEvaluator</b> interface. 
    ''' </summary>
    ''' <remarks>
    ''' <p class="body">Grid by default groups data rows based on the column value of the group 
    ''' by columns. However, you can provide your own custom evaluator object, which implements the <b>IGroupByEvaluator</b> interface, by which 
    ''' rows will be grouped into groups. This property can be set to reference an object in your 
    ''' application which implements the IGroupByEvaluator interface and the grid will utilize the object's 
    ''' functionality to group data rows.</p>
    ''' </remarks>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property GroupByEvaluator() As IGroupByEvaluator
        Get
            Return Me._groupByEvaluator
        End Get
        Set(ByVal Value As IGroupByEvaluator)
            ' The versions are bumped even when the same evaluator is assigned again, so
            ' reassigning it forces group-by re-evaluation. _band must be set for a group-by
            ' column.
            If Not Me._groupByEvaluator Is Value Then
                Me._groupByEvaluator = Value
            End If

            ' Re-evaluate the hierarchy
            If Me.IsGroupByColumn Then
                Me._band.BumpGroupByHierarchyVersion()
                Me._band.SortedColumns.BumpSortVersion()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets a reference to a System.Collections.Comparer object for the sorting the grid data.
    ''' </summary>
    ''' <remarks>Grid also supports sorting columns in a custom manner that an application may require. This is achieved by setting the property to a System.Collections.IComparer object. The property can be set to reference an object in your application which implements the System.Collections.IComparer class and the grid will utilize the object's functionality to override the default sorting logic.</remarks>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property SortComparer() As IComparer
        Get
            Return Me.comparer
        End Get
        Set(ByVal Value As IComparer)
            ' The sort version is bumped even when the same comparer is assigned again, so
            ' reassigning it forces a resort. _band must be set here.
            If Not Me.comparer Is Value Then
                Me.comparer = Value
            End If

            ' Re-evaluate the hierarchy
            If Me._band.SortedColumns.Exists(Me.Key) Then
                Me._band.SortedColumns.BumpSortVersion()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Resturns or sets the sort indicator for a column. The sort indicator denotes whether a column is sorted, and if so, whether the sort is ascending or descending."
    ''' </summary>
    ''' <remarks>Grid provides a mechanism which allows the user to sort the data. The UltraGridColumn offers a SortIndicator property, which lets you control if the column can be sorted by clicking on its header cell when HeaderClickAction is set to SortMulti or SortSingle. When the SortIndicator property of the column is set to Ascending or Descending, the grid denotes the sorted column by showing arrow on the column header.</remarks>	
    <LocalizedDescription("LD_AppearanceCache_P_SortIndicator"), LocalizedCategory("LC_Behavior")> _
    Public Property SortIndicator() As SortIndicator
        Get
            Return Me._sortIndicator
        End Get
        Set(ByVal Value As SortIndicator)

            ' Out-of-range values are rejected before anything is bumped or forwarded.
            If Not [Enum].IsDefined(GetType(SortIndicator), CObj(Value)) Then
                Throw New System.ArgumentOutOfRangeException(SR.GetString("LE_ArgumentOutOfRangeException_85"))
            End If

            If Not Me.Layout Is Nothing Then
                Me.Layout.BumpGrandVerifyVersion()
            End If

            'we need to pass the request to the band object which will
            'hold the array of sort column objects and this property
            'simply serves as a shortcut to the band's SetSortedColumn
            'method
            If Not Me.Band Is Nothing Then
                ' The band holds the sorted-column list and applies the change. The last
                ' argument is True only when the band's resolved header click action is
                ' SortSingle.
                Me.Band.SetSortedColumn(Me, Value, False, HeaderClickAction.SortSingle = _
                    Me.Band.HeaderClickActionResolved)
            Else
                ' With no band, only Disabled is stored; any other value is ignored.
                If Not Me._sortIndicator = Value Then
                    If Infragistics.Win.UltraWinGrid.SortIndicator.Disabled = Value Then
                        Me._sortIndicator = Value
                    End If
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Sets the indicator without going through the band's SetSortedColumn. Band must be set.
    ''' </summary>
    Friend Sub InternalSetSortIndicator(ByVal sortIdicator As UltraWinGrid.SortIndicator)
        If Not [Enum].IsDefined(GetType(SortIndicator), CObj(sortIdicator)) Then
            Throw New System.ArgumentOutOfRangeException(SR.GetString("LE_ArgumentOutOfRangeException_85"))
        End If

        If Not Me._sortIndicator = sortIdicator Then
            Me._sortIndicator = sortIdicator

            ' When the band has sorted columns, a sort version bump is enough; otherwise the
            ' layout's grand verify version is bumped instead.
            If Me.Band.HasSortedColumns Then
                Me.Band.SortedColumns.BumpSortVersion()
            ElseIf Not Me.Layout Is Nothing Then
                Me.Layout.BumpGrandVerifyVersion()
            End If

            'NotifyPropertyChanged needs to be the last call in the property setter
            'since the user code could set another property from within the
            'event handler which would end up bypassing the code in the property
            'setter that follows NotifyPropertyChanged and could cauase the
            'property values to get out of sync
            '
            Me.NotifyPropChange(PropertyIds.SortIndicator)
        End If
    End Sub

    Protected Function ShouldSerializeSortIndicator() As Boolean
        ' Only a Disabled indicator is written through this property.
        ' ShouldSerializeSortIndicatorInternal covers the other states and writes anything but
        ' None.
        Return Me.SortIndicator = UltraWinGrid.SortIndicator.Disabled
    End Function

    Private Function ShouldSerializeSortIndicatorInternal() As Boolean
        Return Me._sortIndicator <> Infragistics.Win.UltraWinGrid.SortIndicator.None
    End Function

    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Sub ResetSortIndicator()
        ' Goes through InternalSetSortIndicator, so SetSortedColumn on the band is not called
        ' by a reset.
        Me.InternalSetSortIndicator(Infragistics.Win.UltraWinGrid.SortIndicator.None)
    End Sub

    ''' <summary>
    ''' Determines the type of user interface which will allow a user to input text in a cell when she/he clicks on it, or presses the "F2" key when the cell is selected."
    ''' </summary>
    ''' <remarks>
    ''' <p class="body">'Style' property of a column specifies the style of a cell belonging to the column for which the property is set.
    ''' When a cell is in edit mode, Style property determines the type of interface that will be used for
    ''' editing the cell. For example if the Style of a cell is set to Edit then the cell in edit mode will use the 
    ''' UltraTextEditor to edit the text value. If the Style is set to DropDown then the cell editing will bring in a 
    ''' UltraCombo which will allow the user to enter any arbitrary value or select available options using the mouse or
    ''' using up, down, page up and page down arrow keys.</p>
    ''' </remarks>
    <LocalizedDescription("LD_AppearanceCache_P_Style"), LocalizedCategory("LC_Behavior")> _
    Public Property Style() As ColumnStyle
        Get
            Return Me._style
        End Get
        Set(ByVal Value As ColumnStyle)

            ' IsDefined rejects numeric values that have no named style.
            If Not [Enum].IsDefined(GetType(ColumnStyle), CType(Value, [Enum])) Then

                Throw New ArgumentException(SR.GetString("LE_ArgumentException_86"))
            End If

            If Me._style <> Value Then

                ' Checkbox styles are refused when the layout's check editor cannot render the
                ' column's DataType. With no band or layout this check is skipped, so a style
                ' set before the column is attached is not validated here.
                If ColumnStyle.CheckBox = Value OrElse ColumnStyle.TriStateCheckBox = Value Then
                    If Not Me.Band Is Nothing AndAlso Not Me.Band.Layout Is Nothing AndAlso Not CType(Me.Band.Layout.CheckEditor, EmbeddableEditorBase).CanRenderType(Me.DataType) Then
                        Throw New ArgumentException(SR.GetString("LER_ArgumentException_10"))
                    End If
                End If

                ' Stored only after validation, so a refused style leaves the old one in
                ' place.
                Me._style = Value

                ' Dirty the default editor.
                '
                Me.DirtyDefaultEditor()

                'NotifyPropertyChanged needs to be the last call in the property setter
                'since the user code could set another property from within the
                'event handler which would end up bypassing the code in the property
                'setter that follows NotifyPropertyChanged and could cauase the
                'property values to get out of sync
                '
                Me.NotifyPropChange(PropertyIds.Style, Nothing)
            End If

        End Set
    End Property

    Protected Function ShouldSerializeStyle() As Boolean
        Return Not Me._style = ColumnStyle.Default
    End Function

    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Sub ResetStyle()
        Me.Style = ColumnStyle.Default
    End Sub

    ''' <summary>
    ''' Returns or sets whether the column is enabled for tab stops.
    ''' </summary>
    ''' <remarks>
    ''' <p class="body">See Other 'TabStop' property on the Header, Row and Cell  objects.
    ''' By default this property is set to true.</p>
    ''' </remarks>
    <LocalizedDescription("LD_AppearanceCache_P_TabStop"), LocalizedCategory("LC_Behavior")> _
    Public Property TabStop() As Boolean
        Get
            Return Me._tabStop
        End Get
        Set(ByVal Value As Boolean)
            If Me._tabStop <> Value Then
                Me._tabStop = Value

                'NotifyPropertyChanged needs to be the last call in the property setter
                'since the user code could set another property from within the
                'event handler which would end up bypassing the code in the property
                'setter that follows NotifyPropertyChanged and could cauase the
                'property values to get out of sync
                '
                Me.NotifyPropChange(PropertyIds.TabStop, Nothing)
            End If
        End Set
    End Property

    Protected Function ShouldSerializeTabStop() As Boolean
        ' True is the default, so only False is written out.
        Dim defaultTabStop As Boolean = True
        Return Not Me._tabStop = defaultTabStop
    End Function

    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Sub ResetTabStop()
        Me.TabStop = True
    End Sub

    ''' <summary>
    ''' Determines whether to display the vertical scrollbar or not.
    ''' </summary>
    ''' <remarks>
    ''' <p class="body">Grid's vertScrollbar property determines whether the vertical scrollbar is displayed when "TextBox" or "Button" Style is set to
    ''' "ScrollableEx". This feature is provided by the UltraTextEditor control.</p>
    ''' Note: Care should be taken when the cell's Style is set to "MultiLine" since an invalid value will close the cell's
    ''' editor control when the cell loses focus.
    ''' </remarks>
    <LocalizedDescription("LD_AppearanceCache_P_VertScrollBar"), LocalizedCategory("LC_Appearance")> _
    Public Property VertScrollBar() As Boolean
        Get
            Return Me._vertScrollBar
        End Get
        Set(ByVal Value As Boolean)

            If Me._vertScrollBar <> Value Then
                Me._vertScrollBar = Value

                'NotifyPropertyChanged needs to be the last call in the property setter
                'since the user code could set another property from within the
                'event handler which would end up bypassing the code in the property
                'setter that follows NotifyPropertyChanged and could cauase the
                'property values to get out of sync
                '
                Me.NotifyPropChange(PropertyIds.VertScrollBar, Nothing)
            End If

        End Set
    End Property
    ''' <summary>
    ''' Resets the VertScrollBar property to its default value which is false 
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Sub ResetVertScrollBar()
        Me.VertScrollBar = False
    End Sub

    ''' <summary>
    ''' Returns or sets the value which determines the minimum width of the column.
    ''' </summary>
    ''' <remarks>
    ''' <p class="body">The column rectangle will be at least as wide as the value of this property.</p>
    ''' </remarks>
    <LocalizedDescription("LD_AppearanceCache_P_MinWidth"), LocalizedCategory("LC_Behavior")> _
    Public Property MinWidth() As Integer
        Get
            ' The getter returns GetMinWidth, which may differ from the stored _minWidth that
            ' ShouldSerializeMinWidth and the setter compare against.
            Return Me.GetMinWidth()
        End Get
        Set(ByVal Value As Integer)
            If Me._minWidth <> Value Then
                ' A MaxWidth of 0 means no maximum. Example: with MaxWidth 200, a MinWidth of
                ' 250 throws; with MaxWidth 0 it is accepted.
                If Value > Me.MaxWidth AndAlso Me.MaxWidth <> 0 Then
                    Throw New ArgumentOutOfRangeException(SR.GetString("LE_ArgumentOutOfRangeException_86"))
                End If

                If Me.Width < Value Then
                    ' Stored before Width is changed, so the width adjustment below already
                    ' sees the new minimum.
                    Me._minWidth = Value
                    ' A positive explicit width below the new minimum is raised to it.
                    ' Otherwise, a grouped column has its group's widths readjusted.
                    If Me._width > 0 AndAlso Me._width < Me._minWidth Then
                        Me.Width = Me._minWidth
                    ElseIf Not Me.Group Is Nothing Then
                        Me.Group.AdjustAllColumnWidths(True, False, False, False, False, Me)
                    End If

                    ' need to force a reposition, because the 
                    ' column widths may have changed.
                    If Not Me.Band Is Nothing AndAlso Not Me.Band.Layout Is Nothing Then
                        ' Widths may have changed, so the synchronized column lists and the
                        ' grid element are marked dirty for repositioning.
                        Me.Band.Layout.SynchronizedColListsDirty = True
                        Me.Band.Layout.DirtyGridElement()
                    End If

                End If
                ' Also covers the case where the current width needed no adjustment.
                Me._minWidth = Value

                'NotifyPropertyChanged needs to be the last call in the property setter
                'since the user code could set another property from within the
                'event handler which would end up bypassing the code in the property
                'setter that follows NotifyPropertyChanged and could cauase the
                'property values to get out of sync
                '
                Me.NotifyPropChange(PropertyIds.MinWidth, Nothing)
            End If
        End Set
    End Property

    Protected Function ShouldSerializeMinWidth() As Boolean
        Return Me._minWidth <> 0
    End Function

    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Sub ResetMinWidth()
        Me.MinWidth = 0
    End Sub

    ''' <summary>
    ''' Returns or sets the value which determines the maximum width of the column.
    ''' </summary>
    ''' <remarks>
    ''' <p class="body">The column rectangle will be no wider than the value of this property.</p>
    ''' </remarks>
    <LocalizedDescription("LD_AppearanceCache_P_MaxWidth"), LocalizedCategory("LC_Behavior")> _
    Public Property MaxWidth() As Integer
        Get
            Return Me._maxWidth
        End Get
        Set(ByVal Value As Integer)
            If Me._maxWidth <> Value Then
                ' 0 clears the maximum and is always allowed; any other value below MinWidth
                ' throws. Example: with MinWidth 50, a MaxWidth of 40 throws.
                If Value <> 0 AndAlso Value < Me.MinWidth Then
                    Throw New ArgumentOutOfRangeException(SR.GetString("LE_ArgumentOutOfRangeException_87"))
                End If

                If Value <> 0 AndAlso Me.Width > Value Then
                    ' Stored before Width is changed, so the width adjustment below already
                    ' sees the new maximum.
                    Me._maxWidth = Value
                    If Me._width > 0 AndAlso Me._width > Me._maxWidth Then
                        Me.Width = Me._maxWidth
                    ElseIf Not Me.Group Is Nothing Then
                        Me.Group.AdjustAllColumnWidths(True, False, False, False, False, Me)
                    End If

                    ' need to force a reposition, because the 
                    ' column widths may have changed.
                    If Not Me.Band Is Nothing AndAlso Not Me.Band.Layout Is Nothing Then
                        Me.Band.Layout.SynchronizedColListsDirty = True
                        Me.Band.Layout.DirtyGridElement()
                    End If

                End If
                Me._maxWidth = Value

                'NotifyPropertyChanged needs to be the last call in the property setter
                'since the user code could set another property from within the
                'event handler which would end up bypassing the code in the property
                'setter that follows NotifyPropertyChanged and could cauase the
                'property values to get out of sync
                '
                Me.NotifyPropChange(PropertyIds.MaxWidth, Nothing)
            End If
        End Set
    End Property

    Protected Function ShouldSerializeMaxWidth() As Boolean
        Return Me._maxWidth <> 0
    End Function

    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Sub ResetMaxWidth()
        Me.MaxWidth = 0
    End Sub

    ''' <summary>
    ''' Determines whether or not the cell is allowed to expand to fit the multiple lines of text contained in the cell. 
    ''' </summary>
    ''' <remarks>
    ''' By default, the CellMultiLine property is set to "NotSet" which means the grid will refer to the Band and Layout levels to set this property at the SubObject level. A value of True for this property enables the cell to expand vertically to display multiple lines of text while a value of False prevents this behavior.
    ''' </remarks>
    <LocalizedDescription("LD_AppearanceCache_P_CellMultiLine"), LocalizedCategory("LC_Behavior")> _
    Public Property CellMultiLine() As DefaultableBoolean
        Get
            Return Me._cellMultiLine
        End Get
        Set(ByVal Value As DefaultableBoolean)
            If Not [Enum].IsDefined(GetType(DefaultableBoolean), CType(Value, [Enum])) Then
                Throw New ArgumentException(SR.GetString("LE_ArgumentException_88"))
            End If

            If Me._cellMultiLine <> Value Then
                Me._cellMultiLine = Value
                Me.NotifyPropChange(PropertyIds.CellMultiLine, Nothing)
            End If
        End Set
    End Property

    Friend ReadOnly Property CellMultiLineResolved() As DefaultableBoolean
        Get

            ' Fall back on the band-level setting.
            '
            If DefaultableBoolean.Default = Me._cellMultiLine Then
                ' Default defers to the band's setting, so the column must belong to a band.
                Return Me._band.CellMultiLineResolved
            End If

            Return Me._cellMultiLine
        End Get
    End Property

    Protected Function ShouldSerializeCellMultiLine() As Boolean
        Return Me._cellMultiLine <> DefaultableBoolean.Default
    End Function

    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Sub ResetCellMultiLine()
        Me.CellMultiLine = DefaultableBoolean.Default
    End Sub

    ''' <summary>
    ''' Forwards a sub-object change under the column's own property id, with the original
    ''' change nested, after clearing the caches that sub-object affects. Every branch returns,
    ''' so only the first matching source is handled.
    ''' </summary>
    Protected Overrides Sub OnSubObjectPropChanged(ByVal propChange As Infragistics.Shared.PropChangeInfo)
        If CObj(propChange.Source) Is CObj(Me.Header) Then

            ' A header change carrying this appearance id drops both the band's cached header
            ' font heights and the column's font cache.
            If Not propChange.FindPropId(CType(4, AppearancePropIds)) Is Nothing Then
                Me._band.ClearCachedHeaderFontHeights()

                Me.ClearFontCache()
            ElseIf TypeOf propChange.PropId Is PropertyIds Then
                Select Case CType(propChange.PropId, PropertyIds)
                    ' UseFixedHeaders needs no local work here, but it is still forwarded
                    ' below.
                    Case PropertyIds.UseFixedHeaders
                    Case PropertyIds.Caption
                        Me.ClearFontCache()
                    ' A change in fixed state can move the column into another column scroll
                    ' region, so the column lists and region metrics are marked dirty.
                    Case PropertyIds.ExclusiveColScrollRegion, PropertyIds.Fixed, PropertyIds.FixedHeaderIndicator
                        ' changing the fixed state of a column should
                        ' reposition because the column could move from one
                        ' colscrollregion to another
                        If Not Me.Band Is Nothing AndAlso Not Me.Band.Layout Is Nothing Then
                            Me.Band.Layout.SynchronizedColListsDirty = True
                            Me._band.Layout.GetColScrollRegions(False).DirtyMetrics()
                        End If
                    Case Else
                End Select
            End If

            Me.NotifyPropChange(PropertyIds.Header, propChange)
            Return
        End If

        If CObj(propChange.Source) Is CObj(Me._valuelist) Then
            Me.NotifyPropChange(PropertyIds.ValueList, propChange)
            Return
        End If

        ' A cell appearance change bumps the cell child element cache and clears the header
        ' font heights and font cache before notifying. Layout must be set.
        If Me.HasCellAppearance AndAlso CObj(propChange.Source) Is CObj(Me.cellAppearanceHolder.RootAppearance) Then
            Me.Layout.BumpCellChildElementsCacheVersion()

            Me._band.ClearCachedHeaderFontHeights()

            Me.ClearFontCache()

            Me.NotifyPropChange(PropertyIds.CellAppearance, propChange)
            Return
        End If

        If Me.HasCellButtonAppearance AndAlso CObj(propChange.Source) Is CObj(Me.cellButtonAppearanceHolder.RootAppearance) Then
            Me.Layout.BumpCellChildElementsCacheVersion()

            Me.NotifyPropChange(PropertyIds.CellButtonAppearance, propChange)
            Return
        End If

        If Me.HasMaskLiteralsAppearance AndAlso CObj(propChange.Source) Is CObj(Me.maskListeralsAppearanceHolder.RootAppearance) Then
            Me.NotifyPropChange(PropertyIds.MaskLiteralsAppearance, propChange)
            Return
        End If

        ' The band's cached row layout information is dirtied before notifying.
        If Me.HasRowLayoutColumnInfo AndAlso CObj(propChange.Source) Is CObj(Me.RowLayoutColumnInfo) Then

            If Not Me.Band Is Nothing Then
                Me.Band.DirtyRowLayoutCachedInfo()
            End If

            Me.NotifyPropChange(PropertyIds.RowLayoutColumnInfo, propChange)

            Return
        End If

    End Sub

    ''' <summary>
    ''' Fills the still-unresolved properties in appData from the column first, then from higher
    ''' levels. Header and cell contexts follow different paths.
    ''' </summary>
    Friend Sub ResolveAppearance(ByRef appData As AppearanceData, ByRef context As ResolveAppearanceContext)
        If context.ObjectType Is GetType(HeaderBase) Then

            If Not Me.Header Is Nothing Then
                Me._header.Appearance.MergeData(appData, context.UnresolvedProps)
            End If
        Else
            If Me.HasCellAppearance Then
                Me.cellAppearanceHolder.Appearance.MergeData(appData, context.UnresolvedProps)
            End If
        End If

        'after applying the column's cell appearance, verify that 
        'all the props have been resolved
        If context.UnresolvedProps = 0 Then Return

        'If this is a header appearance, resolve with a band call.
        '
        If context.ObjectType Is GetType(HeaderBase) Then
            ' Headers resolve through the band, and anything left takes system colors from the
            ' layout, so header resolution ends here.
            Me.Band.ResolveAppearance(appData, context)

            ' if any unresolved props remain, resolve them with what ever we can
            ' find in the layout
            '
            Me.Band.Layout.ResolveColors( _
                appData, _
                context, _
                SystemColors.Control, _
                SystemColors.WindowFrame, _
                SystemColors.WindowText, _
                False)

            Return
        End If

        'If this is a group appearance, resolve with a group call
        If Not Me.Group Is Nothing Then
            ' A grouped column hands resolution entirely to its group and does not consult the
            ' band here.
            Me.Group.ResolveAppearance(appData, context)
            Return
        End If

        ' Then get to the band level
        '
        If CObj(context.ObjectType) Is GetType(UltraGridCell) AndAlso context.UnresolvedProps <> 0 AndAlso context.IsCellOnly Then Me.Band.ResolveAppearance(appData, context)

    End Sub

    ''' <summary>
    ''' Returns the layout that the band of this column belongs to.
    ''' </summary>
    <Browsable(False)> _
    Public ReadOnly Property [Layout]() As UltraGridLayout
        Get
            ' Nothing while the column is not attached to a band.
            If Not Me._band Is Nothing Then
                Return Me._band.Layout
            End If

            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Resolves the style for a row's cell in this order: the cell's own style, a cell-level
    ''' editor, the column's own style, then a default derived from the value list or DataType.
    ''' </summary>
    Friend Function GetStyleResolved(ByVal row As UltraGridRow) As ColumnStyle
        If Not row Is Nothing Then
            Dim cell As UltraGridCell = row.GetCellIfAllocated(Me)

            If Not cell Is Nothing Then
                If cell.Style <> 0 Then
                    Return cell.Style
                ElseIf Not cell.Editor Is Nothing OrElse Not cell.EditorControl Is Nothing Then
                    If cell.ValueList Is Nothing Then
                        Return ColumnStyle.Edit
                    Else
                        Return ColumnStyle.DropDown
                    End If
                End If
            End If
        End If

        If Me._style > 0 Then
            Return Me._style
        End If

        ' Use the resolved value list obtained from the GetValueList method.
        '
        Dim vl As IValueList = Me.GetValueList(row)
        ' Any value list makes the column a drop-down; only a ValueList with the display style
        ' checked here gives DropDownList.
        If Not vl Is Nothing Then
            Dim valueList As ValueList = TryCast(vl, ValueList)
            If (Not valueList Is Nothing AndAlso CType(5, ValueListDisplayStyle) = valueList.DisplayStyle) Then
                Return ColumnStyle.DropDownList
            Else
                Return ColumnStyle.DropDown
            End If
        ElseIf GetType(Date) Is Me.DataType Then
            ' If the data type is date time, then we should default to the DropDownCalendar
            ' style.
            '
            Return ColumnStyle.DropDownCalendar
        ElseIf GetType(Boolean) Is Me.DataType Then
            Return ColumnStyle.CheckBox
        Else
            ' DataType is matched exactly, so Nullable(Of Date) and Nullable(Of Boolean)
            ' columns end up here as Edit.
            Return ColumnStyle.Edit
        End If
    End Function

    ' Added ability to be able to determine if band structure and hierarchy
    ' needs to be verified and avoid checking that on every cell activation
    ' even if the structure or hierarchy hasn't changed.
    '
    Friend Sub BumpGroupByHierarchyVersion()
        Me.GroupByHierarchyVersion += 1
    End Sub

    Friend Property GroupByHierarchyVersion() As Integer
        Get
            Return Me._groupByHierarchyVersion
        End Get
        Set(ByVal Value As Integer)
            ' A change also bumps the band's version and the layout's grand verify version, so
            ' checks at those levels notice the column-level change.
            If Value <> Me._groupByHierarchyVersion Then
                Me.Band.GroupByHierarchyVersion += 1
                Me._groupByHierarchyVersion = Value

                If Not Me.Layout Is Nothing Then
                    Me.Layout.BumpGrandVerifyVersion()
                End If
            End If

        End Set
    End Property

    ' Determines the column's display level which takes into account
    ' whether the band's col header display feature is turned on.
    '
    Friend Function GetDisplayLevel() As Integer
        ' The level is clamped to the band's display levels. Example: with 3 display levels,
        ' Level 5 gives 2; with 1 level every column is at 0.
        If Me._band.ActualColDisplayLevels > 1 Then
            Return Math.Min(Me.Level, Me._band.ActualColDisplayLevels - 1)
        End If

        Return 0
    End Function

    Friend Property FirstItem() As Boolean
        Get
            ' FirstItem and LastItem are kept on the header, while the in-level flags below
            ' are kept on the column.
            Return Me.Header.FirstItem
        End Get
        Set(ByVal Value As Boolean)
            Me.Header.FirstItem = Value

        End Set
    End Property
    Friend Property LastItem() As Boolean
        Get
            Return Me.Header.LastItem
        End Get
        Set(ByVal Value As Boolean)
            Me.Header.LastItem = Value
        End Set
    End Property
    Friend Property FirstItemInLevel() As Boolean
        Get
            Return Me._firstItemInLevel
        End Get
        Set(ByVal Value As Boolean)
            Me._firstItemInLevel = Value
        End Set
    End Property
    Friend Property LastItemInLevel() As Boolean
        Get
            Return Me._lastItemInLevel
        End Get
        Set(ByVal Value As Boolean)
            Me._lastItemInLevel = Value
        End Set
    End Property
    Friend Property RelativeOrigin() As Integer
        Get
            Return Me._relativeOrigin
        End Get
        Set(ByVal Value As Integer)
            Me._relativeOrigin = Value
        End Set
    End Property

    Friend Sub SetWidthDuringDrag(ByVal nNewWidth As Integer)
        ' Only records the width; nothing is repositioned or notified.
        Me.widthDuringDrag = nNewWidth
    End Sub

End Class
