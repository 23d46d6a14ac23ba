' Models the grid's group-by area, which holds the band-label and prompt appearances, border
' styles, band-label mode and style, and works out which buttons the area shows and how much room
' they need. GetButtons walks the bands and returns group-by column buttons and, depending on the
' band-label mode, band-label buttons. GetButtonSize measures each button from its resolved
' appearance, and CalcRequiredSize lays the buttons out left to right to get the box size.
' IdealHeight and ShowBandLabelsResolved both use that size. Both appearance holders are created
' on first use and share the base class's SubObjectPropChangeHandler, and OnDispose detaches them.
' Serialization writes only properties whose ShouldSerialize method returns True, and the private
' constructor reads them back by entry name.
Imports System.ComponentModel
Imports Infragistics.Shared.Serialization
Imports Infragistics.Shared
Imports System.Runtime.Serialization

#Region "GroupByBox SpecialBox Class - INTERNAL"
''' <summary>
''' The special box used to define the GroupBy area.
''' </summary>
<Serializable()> _
<TypeConverter(GetType(ExpandableObjectConverter))> _
Public NotInheritable Class GroupByBox
    Inherits SpecialBoxBase
    Implements System.Runtime.Serialization.ISerializable

#Region "Member Variables"
    ''' <summary>
    ''' Backing field for BandLabelBorderStyle; when it is Default, BandLabelBorderStyleResolved
    ''' substitutes a fixed style for measuring and drawing.
    ''' </summary>
    Private _bandLabelBorderStyle As UIElementBorderStyle

    ''' <summary>
    ''' Backing field for ShowBandLabels; Default lets ShowBandLabelsResolved pick a mode from the
    ''' view style and the available width.
    ''' </summary>
    Private _showBandLabels As Infragistics.Win.UltraWinGrid.ShowBandLabels

    Friend Shared ReadOnly BTN_CONNECTOR_LEFT_INDENT As Integer = 8
    Friend Shared ReadOnly BTN_CONNECTOR_BOTTOM_INDENT As Integer = 4

    ''' <summary>
    ''' Margin that CalcRequiredSize adds inside the border before the first button and again after
    ''' the right and bottom edges of the last one.
    ''' </summary>
    Friend Shared ReadOnly BTN_BAND_HEIGHT_OFFSET As Integer = 6
    Friend Shared ReadOnly BTN_BAND_HEIGHT_OFFSET_COMPACT As Integer = 2

    ''' <summary>
    ''' Horizontal gap CalcRequiredSize places before every button, including the first.
    ''' </summary>
    Friend Shared ReadOnly BTN_MIN_SPACING_HORZ As Integer = 10
    Friend Shared ReadOnly BTN_MIN_SPACING_HORZ_COMPACT As Integer = 10
    Friend Shared ReadOnly BTN_MIN_SPACING_VERT As Integer = 3 * 2
    Friend Shared ReadOnly BTN_MIN_SPACING_VERT_COMPACT As Integer = 3

    ''' <summary>
    ''' Height CalcRequiredSize returns when there are no buttons to lay out.
    ''' </summary>
    Friend Shared ReadOnly MIN_HEIGHT As Integer = 35

    ''' <summary>
    ''' Nothing until a getter, setter, InitializeFrom or deserialization creates one;
    ''' HasBandLabelAppearance and HasPromptAppearance check for Nothing first so that querying does
    ''' not allocate a holder.
    ''' </summary>
    Private bandLabelAppearanceHolder As AppearanceHolder = Nothing
    Private promptAppearanceHolder As AppearanceHolder = Nothing

    Private _buttonBorderStyle As UIElementBorderStyle = UIElementBorderStyle.Default
    ''' <summary>
    ''' Full is the value ShouldSerializeStyle treats as default.
    ''' </summary>
    Private _style As GroupByBoxStyle = GroupByBoxStyle.Full
#End Region ' Member Variables

#Region "Constructor"
    ''' <summary>
    ''' Reset sets each default through its setter or clears the holders, and then the box is made
    ''' visible, which matches DefaultHidden.
    ''' </summary>
    Public Sub New(ByVal layout As UltraGridLayout)
        MyBase.New(layout)

        Me.Reset()
        Me.Hidden = False
    End Sub
#End Region

#Region "InitializeFrom"
    ''' <summary>
    ''' Copies this class's settings only when the General category is requested; otherwise only the
    ''' base class copies.
    ''' </summary>
    Friend Overrides Sub InitializeFrom(ByVal source As SpecialBoxBase, ByVal propertyCategories As PropertyCategories)
        MyBase.InitializeFrom(source, propertyCategories)

        If 0 = (propertyCategories And PropertyCategories.General) Then
            Return
        End If

        Dim sourceGroupByBox As GroupByBox = TryCast(source, GroupByBox)

        Debug.Assert(Not (sourceGroupByBox) Is Nothing, "SourceBorderBox is Nothing in InitializeFrom")

        If Not (sourceGroupByBox) Is Nothing Then

            If Not sourceGroupByBox.bandLabelAppearanceHolder Is Nothing Then
                ' Cloning gives this box its own holder instead of sharing the source's, and
                ' hooking the handler makes edits to the copy raise notifications from this box.
                Me.bandLabelAppearanceHolder = CType(sourceGroupByBox.bandLabelAppearanceHolder.Clone(), AppearanceHolder)
                AddHandler Me.bandLabelAppearanceHolder.SubObjectPropChanged, Me.SubObjectPropChangeHandler
            End If

            Me.BandLabelBorderStyle = sourceGroupByBox.BandLabelBorderStyle

            Me.ShowBandLabels = sourceGroupByBox.ShowBandLabels

            ' Border styles and band labels go through their setters, so they are validated and
            ' raise notifications; _style is assigned directly, so no GroupByBoxStyle notification
            ' is raised.
            Me.ButtonBorderStyle = sourceGroupByBox._buttonBorderStyle

            Me._style = sourceGroupByBox._style

        End If

    End Sub
#End Region 'InitializeFrom

#Region "ShouldSerialize Methods"

    ''' <summary>
    ''' True when the base class or any of this class's properties differs from its default; OrElse
    ''' stops at the first True.
    ''' </summary>
    Public Overrides Function ShouldSerialize() As Boolean
        Return MyBase.ShouldSerialize() OrElse _
            ShouldSerializeBandLabelAppearance() OrElse _
            ShouldSerializeBandLabelBorderStyle() OrElse _
            ShouldSerializeShowBandLabels() OrElse _
            ShouldSerializeButtonBorderStyle() OrElse _
            Me.ShouldSerializePromptAppearance() OrElse _
            ShouldSerializeStyle()
    End Function 'ShouldSerialize


#End Region

#Region "Reset Methods"
    ''' <summary>
    ''' Style is not one of the values reset here.
    ''' </summary>
    Public Overrides Sub Reset()
        MyBase.Reset()

        Me.ResetBandLabelAppearance()
        Me.ResetBandLabelBorderStyle()
        Me.ResetShowBandLabels()
        Me.ResetButtonBorderStyle()

        Me.ResetPromptAppearance()
    End Sub 'Reset

#End Region

#Region "OnSubObjectPropChange"
    ''' <summary>
    ''' Maps a change from an appearance to a specific property id by comparing the change source
    ''' with each holder's root appearance by reference. A source that neither the base helper nor
    ''' either holder recognizes still produces a general GroupByBox notification, so listeners are
    ''' not left uninformed.
    ''' </summary>
    Protected Overrides Sub OnSubObjectPropChanged(ByVal propChange As PropChangeInfo)
        ' if handled by the base just return
        '
        If Not MyBase.OnSubObjectPropChangedHelper(propChange) Then
            If Me.HasBandLabelAppearance AndAlso Me.bandLabelAppearanceHolder.RootAppearance Is propChange.Source Then
                Me.NotifyPropChange(PropertyIds.BandLabelAppearance, propChange)
                Return
            End If

            If Me.HasPromptAppearance AndAlso Me.promptAppearanceHolder.RootAppearance Is propChange.Source Then
                Me.NotifyPropChange(PropertyIds.PromptAppearance, propChange)
                Return
            End If

            ' we shouldn't be here
            '
            Debug.Assert(False, "Unknown subobject in OnSubObjectPropChanged")
            Me.NotifyPropChange(PropertyIds.GroupByBox, propChange)
        End If 'OnSubObjectPropChangedHelper
    End Sub 'OnSubObjectPropChanged
#End Region

#Region "DefaultPrompt"
    ''' <summary>
    ''' The first band's card view decides on its own. Otherwise, in a multi-band display, any
    ''' visible child band in card view selects the multi-band text. For example, band 0 in grid
    ''' view and band 1 visible in card view under a multi-band view style give the multi-band
    ''' card-view prompt. With no bands or no layout, the generic prompt is used.
    ''' </summary>
    Friend Overrides ReadOnly Property DefaultPrompt() As String
        Get
            If Not Me.Layout Is Nothing AndAlso Me.Layout.Bands.Count > 0 Then
                If Me.Layout.Bands(0).CardView Then
                    Return SR.GetString("GroupByBoxDefaultPromptSingleBandCardView")
                End If

                If Me.Layout.Bands.Count > 1 AndAlso Me.Layout.ViewStyleImpl.IsMultiBandDisplay Then
                    Dim bandIndex As Integer

                    ' Starts at 1 because band 0 was already checked above.
                    For bandIndex = 1 To Me.Layout.Bands.Count - 1
                        If Not Me.Layout.Bands(bandIndex).HiddenResolved AndAlso Me.Layout.Bands(bandIndex).CardView Then
                            Return SR.GetString("GroupByBoxDefaultPromptMultiBandCardView")
                        End If
                    Next bandIndex
                End If
            End If

            Return SR.GetString("GroupByBoxDefaultPrompt")
        End Get
    End Property

    ''' <summary>
    ''' The box is visible by default, but HiddenResolved can still hide it when the band style is
    ''' not OutlookGroupBy.
    ''' </summary>
    Friend Overrides ReadOnly Property DefaultHidden() As Boolean
        Get
            Return False
        End Get
    End Property
#End Region

#Region "Properties"

#Region "BandLabelAppearance"

    ''' <summary>
    ''' The appearance for the band label areas within the groupby box
    ''' </summary>
    ''' <remarks><p class="body">The appearance of the label provides a visual context for the group-by operation.</p></remarks>
    <LocalizedCategory("LC_Appearance"), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), _
    LocalizedDescription("LD_GroupByBox_P_BandLabelAppearance")> _
    Public Property BandLabelAppearance() As AppearanceBase
        Get
            ' Creating the holder here means the getter never returns from a missing holder; the
            ' new holder is hooked so that edits raise BandLabelAppearance notifications.
            If Nothing Is Me.bandLabelAppearanceHolder Then
                Me.bandLabelAppearanceHolder = New AppearanceHolder()
                AddHandler Me.bandLabelAppearanceHolder.SubObjectPropChanged, Me.SubObjectPropChangeHandler
            End If

            If Not Me.Layout Is Nothing Then
                ' Re-pointed on every access so the holder resolves named appearances against the
                ' layout's current Appearances collection.
                Me.bandLabelAppearanceHolder.Collection = Me.Layout.Appearances
            End If

            Return Me.bandLabelAppearanceHolder.Appearance
        End Get
        Set(ByVal Value As AppearanceBase)
            ' Compares by reference and skips both the assignment and the notification when the
            ' same appearance is already set.
            If Nothing Is Me.bandLabelAppearanceHolder OrElse Not Me.bandLabelAppearanceHolder.HasAppearance OrElse Me.bandLabelAppearanceHolder.Appearance IsNot Value Then
                If Nothing Is Me.bandLabelAppearanceHolder Then
                    Me.bandLabelAppearanceHolder = New AppearanceHolder()
                    AddHandler Me.bandLabelAppearanceHolder.SubObjectPropChanged, Me.SubObjectPropChangeHandler
                End If

                If Not Me.Layout Is Nothing Then
                    Me.bandLabelAppearanceHolder.Collection = Me.Layout.Appearances
                End If

                Me.bandLabelAppearanceHolder.Appearance = Value
                Me.NotifyPropChange(PropertyIds.BandLabelAppearance, Nothing)
            End If
        End Set
    End Property

    <Browsable(False), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property HasBandLabelAppearance() As Boolean
        Get
            ' Checks for Nothing before HasAppearance so that asking does not create a holder as
            ' the getter would.
            Return (Not Me.bandLabelAppearanceHolder Is Nothing AndAlso Me.bandLabelAppearanceHolder.HasAppearance)
        End Get
    End Property


#End Region

#Region "PromptAppearance"

    ''' <summary>
    ''' The appearance for the prompt area of the groupby box
    ''' </summary>
    <LocalizedCategory("LC_Appearance"), _
    LocalizedDescription("LD_GroupByBox_P_PromptAppearance"), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Property PromptAppearance() As AppearanceBase
        Get
            ' Lazily created and hooked in the same way as the band-label holder, so edits raise
            ' PromptAppearance notifications.
            If Nothing Is Me.promptAppearanceHolder Then
                Me.promptAppearanceHolder = New AppearanceHolder()
                AddHandler Me.promptAppearanceHolder.SubObjectPropChanged, Me.SubObjectPropChangeHandler
            End If

            If Not Me.Layout Is Nothing Then
                Me.promptAppearanceHolder.Collection = Me.Layout.Appearances
            End If

            Return Me.promptAppearanceHolder.Appearance
        End Get

        Set(ByVal Value As AppearanceBase)
            ' Same reference check as BandLabelAppearance: reassigning the current appearance does
            ' nothing.
            If Nothing Is Me.promptAppearanceHolder OrElse Not Me.promptAppearanceHolder.HasAppearance OrElse Me.promptAppearanceHolder.Appearance IsNot Value Then
                If Nothing Is Me.promptAppearanceHolder Then
                    Me.promptAppearanceHolder = New AppearanceHolder()
                    AddHandler Me.promptAppearanceHolder.SubObjectPropChanged, Me.SubObjectPropChangeHandler
                End If

                If Not Me.Layout Is Nothing Then
                    Me.promptAppearanceHolder.Collection = Me.Layout.Appearances
                End If

                Me.promptAppearanceHolder.Appearance = Value
                Me.NotifyPropChange(PropertyIds.PromptAppearance, Nothing)
            End If
        End Set
    End Property

    <Browsable(False), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property HasPromptAppearance() As Boolean
        Get
            Return (Not Me.promptAppearanceHolder Is Nothing AndAlso Me.promptAppearanceHolder.HasAppearance)
        End Get
    End Property

    Public Function ShouldSerializePromptAppearance() As Boolean
        ' Both the holder's existence and its own ShouldSerialize must agree before the prompt
        ' appearance is written.
        Return Me.HasPromptAppearance AndAlso Me.promptAppearanceHolder.ShouldSerialize()

    End Function

    Public Sub ResetPromptAppearance()
        ' Evaluates as (Nothing Is holder) = False, which is true when a holder exists; the holder
        ' is cleared but kept.
        If Nothing Is Me.promptAppearanceHolder = False Then
            Me.promptAppearanceHolder.Reset()
        End If
    End Sub
#End Region 'PromptAppearance


    ''' <summary>
    ''' An explicit setting is returned unchanged. Default gives None in SingleBand view, and
    ''' otherwise IntermediateBandsOnly unless the grid's inner width is smaller than the width
    ''' those labels need. For example, an inner width of 300 with a required width of 340 gives
    ''' None. With no grid element, IntermediateBandsOnly is returned without measuring.
    ''' </summary>
    Friend ReadOnly Property ShowBandLabelsResolved() As Infragistics.Win.UltraWinGrid.ShowBandLabels
        Get
            If Infragistics.Win.UltraWinGrid.ShowBandLabels.Default = Me.ShowBandLabels Then
                If Me.Layout.ViewStyle = ViewStyle.SingleBand Then
                    Return Infragistics.Win.UltraWinGrid.ShowBandLabels.None
                Else
                    ' Grab the target UIElement of the GroupByBox or compute if necessary.
                    Dim uiElement As UIElement = Me.Layout.GetUIElement(False)

                    If Not (uiElement Is Nothing) Then
                        ' Determine the size of the GroupByBox if there were no group-by columns.
                        Dim minimumGroupBySize As System.Drawing.Size = Me.CalcRequiredSize(Infragistics.Win.UltraWinGrid.ShowBandLabels.IntermediateBandsOnly)

                        ' Determine whether the minimum group-by size would be greater than the control width.
                        If uiElement.RectInsideBorders.Width < minimumGroupBySize.Width Then
                            Return Infragistics.Win.UltraWinGrid.ShowBandLabels.None
                        End If
                    End If
                    Return Infragistics.Win.UltraWinGrid.ShowBandLabels.IntermediateBandsOnly
                End If
            End If

            Return Me.ShowBandLabels
        End Get
    End Property

    ''' <summary>
    ''' Scans backward and returns the highest-index band that has group-by columns, hidden or not,
    ''' or Nothing when no band has any.
    ''' </summary>
    Private ReadOnly Property LastBandWithGroupByColumns() As UltraGridBand
        Get
            Dim bands As BandsCollection = Me.Layout.Bands

            Dim band As UltraGridBand

            Dim bandIndex As Integer = bands.Count - 1

            Do While bandIndex >= 0

                band = bands(bandIndex)

                If band.HasGroupBySortColumns Then
                    Return band
                End If

                bandIndex -= 1
            Loop

            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Forward scan: returns the lowest-index band with group-by columns, or Nothing.
    ''' </summary>
    Private ReadOnly Property FirstBandWithGroupByColumns() As UltraGridBand
        Get
            Dim bands As BandsCollection = Me.Layout.Bands

            Dim band As UltraGridBand

            Dim bandIndex As Integer = 0

            Do While bandIndex < bands.Count

                band = bands(bandIndex)

                If band.HasGroupBySortColumns Then
                    Return band
                End If

                bandIndex += 1
            Loop

            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' One button in the box: a column's group-by button when column is set, or a band label when
    ''' band is set and column is Nothing.
    ''' </summary>
    Friend Structure ButtonDefinition
        Friend _caption As String
        Friend column As UltraGridColumn
        Friend band As UltraGridBand

        Friend Sub New(ByVal band As UltraGridBand, ByVal column As UltraGridColumn, ByVal caption As String)
            Me.band = band
            Me.column = column
            Me._caption = caption
        End Sub 'New

        ''' <summary>
        ''' Precedence is explicit caption, then the column header caption, then the band's
        ''' add-button caption; the result is String.Empty, never Nothing.
        ''' </summary>
        Friend ReadOnly Property Caption() As String
            Get
                If Not (Me._caption) Is Nothing Then
                    Return Me._caption
                ElseIf Not (Me.column) Is Nothing Then
                    Return Me.column.Header.Caption
                ElseIf Not (Me.band) Is Nothing Then
                    Return Me.band.AddButtonCaptionResolved
                End If

                Return String.Empty
            End Get
        End Property 'Caption

    End Structure 'ButtonDefinition

    ''' <summary>
    ''' Works through bands in index order and skips hidden bands entirely. Each visible band
    ''' contributes its group-by columns in SortedColumns order, then an optional band label after
    ''' them. Example with IntermediateBandsOnly: bands 0, 1 and 2, with group-by columns only in
    ''' band 2, give label 0, label 1, then band 2's column buttons. The Default mode matches no
    ''' case, so it adds no labels.
    ''' </summary>
    Friend Function GetButtons(ByVal bandLablesToShow As ShowBandLabels) As ButtonDefinition()

        Dim buttons As New ArrayList()

        Dim bands As BandsCollection = Me.Layout.Bands

        Dim band As UltraGridBand

        Dim i As Integer

        For i = 0 To bands.Count - 1

            band = bands(i)

            If band.HiddenResolved Then
                Continue For
            End If

            Dim j As Integer

            If band.HasGroupBySortColumns Then
                For j = 0 To band.SortedColumns.Count - 1

                    If band.SortedColumns(j).IsGroupByColumn Then
                        Dim caption As String = band.SortedColumns(j).Header.Caption

                        ' We should trim the line terminating characters.
                        '
                        If caption.IndexOf(ControlChars.Cr) >= 0 OrElse caption.IndexOf(ControlChars.Lf) >= 0 Then

                            caption = caption.Replace(vbCrLf, " ")
                            caption = caption.Replace(ControlChars.Lf, " "c)
                            caption = caption.Replace(ControlChars.Cr, " "c)
                        End If

                        buttons.Add(New ButtonDefinition(Nothing, band.SortedColumns(j), caption))
                    End If
                Next j

            End If

            Dim addButton As Boolean = False

            Select Case bandLablesToShow
                Case Infragistics.Win.UltraWinGrid.ShowBandLabels.All

                    addButton = True

                Case Infragistics.Win.UltraWinGrid.ShowBandLabels.AllWithGroupByColumnsOnly

                    ' True for every visible band as soon as any band in the layout, hidden or
                    ' not, has group-by columns.
                    addButton = Not (Nothing Is Me.FirstBandWithGroupByColumns)

                Case Infragistics.Win.UltraWinGrid.ShowBandLabels.IntermediateBandsOnly

                    Dim lastBandWithGroupByColumn As UltraGridBand = Me.LastBandWithGroupByColumns
                    ' Strictly less than, so the last band with group-by columns and every band
                    ' after it get no label.
                    If Not Nothing Is lastBandWithGroupByColumn AndAlso band.Index < lastBandWithGroupByColumn.Index Then
                        addButton = True
                    End If

                Case Infragistics.Win.UltraWinGrid.ShowBandLabels.None

                    addButton = False
            End Select

            If addButton Then
                buttons.Add(New ButtonDefinition(band, Nothing, band.AddButtonCaptionResolved))
            End If

        Next i

        ' ToArray with the element type yields a typed ButtonDefinition array, which is empty
        ' rather than Nothing when there are no buttons.
        Return CType(buttons.ToArray(GetType(GroupByBox.ButtonDefinition)), ButtonDefinition())
    End Function 'GetButtons()

    Friend Function GetButtons() As ButtonDefinition()
        ' Uses the resolved mode, so a Default setting becomes None or IntermediateBandsOnly here.
        Return Me.GetButtons(Me.ShowBandLabelsResolved)

    End Function

    ''' <summary>
    ''' Simulates the button layout without creating elements. Example in Full style with a prompt
    ''' height of 20: the start rectangle is (6, 6, 0, 22), and a 60x24 button goes at x 16, ending
    ''' at right 76 and bottom 30. The result is 76 + 6 by 30 + 6, which is 82x36. With no buttons,
    ''' the result is the full inside width by MIN_HEIGHT.
    ''' </summary>
    Friend Function CalcRequiredSize(ByVal showBandLabels As ShowBandLabels) As System.Drawing.Size

        Dim promptSize As System.Drawing.Size = Me.PromptSize

        Dim uiElement As UIElement = Me.Layout.GetUIElement(False)
        Dim borderThickness As Integer = Me.Layout.GetBorderThickness(uiElement.BorderStyle)

        ' Determine the usable area of the control.
        Dim insideBorders As System.Drawing.Rectangle = New System.Drawing.Rectangle(0, 0, uiElement.Rect.Width - 2 * borderThickness, Me.Layout.Grid.Height - 2 * borderThickness)

        Dim buttons As GroupByBox.ButtonDefinition() = Me.GetButtons(showBandLabels)

        If Not (buttons Is Nothing) AndAlso buttons.Length > 0 Then
            Dim lastUsedAreaRect As System.Drawing.Rectangle = New System.Drawing.Rectangle(insideBorders.Left + BTN_BAND_HEIGHT_OFFSET, _
              insideBorders.Top + BTN_BAND_HEIGHT_OFFSET, 2 + promptSize.Width, 2 + promptSize.Height)

            ' Width is zeroed so the first button starts one spacing gap after the left margin;
            ' the prompt contributes only the starting height.
            lastUsedAreaRect.Width = 0

            If Style = GroupByBoxStyle.Compact Then

                ' In Compact style, the start is raised by half its height, so the first button
                ' ends up back at the margin's top; each later button then sits half the previous
                ' button's height lower than it, for example tops 6, then 18 for 24-pixel buttons.
                lastUsedAreaRect.Offset(0, -lastUsedAreaRect.Height \ 2)

            End If

            Dim i As Integer

            If Not (buttons Is Nothing) AndAlso buttons.Length > 0 Then

                For i = 0 To buttons.Length - 1

                    If Not (buttons(i).Caption Is Nothing) Then

                        ' Get the size and position for the specific button element.
                        '
                        Dim buttonSize As System.Drawing.Size = Me.GetButtonSize(buttons(i))
                        ' Each button is positioned relative to the previous one, which gives a
                        ' single row in Full style and a descending staircase in Compact style.
                        Dim buttonRect As Rectangle = New Rectangle(lastUsedAreaRect.Right + GroupByBox.BTN_MIN_SPACING_HORZ, lastUsedAreaRect.Top + (If(Style = GroupByBoxStyle.Compact, lastUsedAreaRect.Height \ 2, 0)), buttonSize.Width, buttonSize.Height)

                        lastUsedAreaRect = buttonRect
                    End If
                Next i
            End If

            Dim inflatedRect As System.Drawing.Size = System.Drawing.Size.Empty
            ' Measured from the inside left and top edges to the last button's far edges, plus the
            ' margin again.
            inflatedRect.Width = lastUsedAreaRect.Right - insideBorders.Left + GroupByBox.BTN_BAND_HEIGHT_OFFSET
            inflatedRect.Height = lastUsedAreaRect.Bottom - insideBorders.Top + GroupByBox.BTN_BAND_HEIGHT_OFFSET

            Return inflatedRect
        End If

        Return New Size(insideBorders.Width, GroupByBox.MIN_HEIGHT)

    End Function 'CalcRequiredSize

    Friend ReadOnly Property IdealHeight() As Integer
        Get
            ' Recomputes the whole layout on each read; the result depends on the current
            ' captions, appearances and grid width.
            Return Me.CalcRequiredSize(Me.ShowBandLabelsResolved).Height
        End Get
    End Property

    Friend ReadOnly Property HiddenResolved() As Boolean
        Get

            ' If the band style is not the group-by band style then return true.
            If ViewStyleBand.OutlookGroupBy <> Me.Layout.ViewStyleBand Then
                Return True
            End If

            Return Me.Hidden
        End Get
    End Property ' HiddenResolved


    ''' <summary>
    ''' Resolves the band label appearance.
    ''' </summary>
    Public Sub ResolveBandLabelAppearance(ByRef appData As AppearanceData)
        ' Resolves a fixed set of appearance properties given by the mask constant.
        Me.ResolveBandLabelAppearance(appData, CType(&H13FFFFFFFFL, AppearancePropFlags))
    End Sub

    ''' <summary>
    ''' Builds a button's size from its resolved appearance and text. An empty caption is measured
    ''' with a placeholder string so that the button still gets a text height. Example: a column
    ''' button with 30x13 text and a border of 1 gets height 2 + 13 + 2 = 17 and width Max(50, 11 +
    ''' 1 + 2 + 2 + 30 = 46) = 50. Band labels use a 35-pixel minimum and no arrow allowance.
    ''' </summary>
    Friend Function GetButtonSize(ByVal buttonDef As GroupByBox.ButtonDefinition) As System.Drawing.Size

        Dim size As System.Drawing.Size = System.Drawing.Size.Empty

        ' Gather the appearance information.
        Dim appearance As AppearanceData = New AppearanceData()

        ResolveGroupByButtonAppearance(appearance, CType(&H3FFFFFFFFL, AppearancePropFlags), buttonDef)

        Dim text As String = buttonDef.Caption

        If text.Length > 0 Then
            ' Determine the total size of the button element.
            size = Me.Layout.CalculateFontSize(appearance, text)
        Else
            ' Determine the total size of the button element.
            size = Me.Layout.CalculateFontSize(appearance, "WWWWy")
        End If

        ' The border thickness comes from the button border style for column buttons and from the
        ' band-label border style for band labels.
        Dim borderThickness As Integer = Me.Layout.GetBorderThickness(If(Not buttonDef.column Is Nothing, Me.ButtonBorderStyleResolved, Me.BandLabelBorderStyleResolved))

        size.Height = 2 + size.Height + 2 * borderThickness

        If Not buttonDef.column Is Nothing Then
            ' Determine the minimum width required to display the clip and down-arrow icon.
            ' The down-arrow icon width is 11.
            size.Width = Math.Max(50, 11 + 1 + 2 + 2 * borderThickness + size.Width)
        Else
            ' Determine the minimum width required to display the band.
            size.Width = Math.Max(35, 2 + 2 * borderThickness + size.Width)
        End If

        Dim imageSize As System.Drawing.Size = System.Drawing.Size.Empty
        Dim imageToDraw As Image = Nothing
        ' The button height is passed as the limit, so a tall image is scaled down before its
        ' width is added.
        Me.CalcDisplayedImageSize(appearance, size.Height, imageToDraw, imageSize)

        ' A centered image adds no width; any other alignment adds the image width plus 2.
        If HAlign.Center <> appearance.ImageHAlign Then
            size.Width += 2 + imageSize.Width
        End If

        Return size
    End Function 'GetButtonSize


    ''' <summary>
    ''' Returns Nothing and Empty when the appearance has no image or it cannot be obtained through
    ''' the grid's ImageList. Images taller than maxHeight - 2 are scaled proportionally, e.g. 32x32
    ''' with maxHeight 18 becomes 16x16 after Fix. The maxHeight &gt; 2 guard avoids scaling to a
    ''' zero or negative height.
    ''' </summary>
    Friend Sub CalcDisplayedImageSize(ByVal appData As AppearanceData, ByVal maxHeight As Integer, ByRef image As System.Drawing.Image, ByRef size As System.Drawing.Size)

        image = Nothing
        size = System.Drawing.Size.Empty

        If Not appData.Image Is Nothing Then

            image = appData.GetImage(Me.Layout.Grid.ImageList)

            If Not image Is Nothing Then
                size = image.Size

                'Shorten the image if necessary.
                If maxHeight > 2 AndAlso size.Height > (maxHeight - 2) Then
                    size.Width = CInt(Fix(size.Width * (CDbl(maxHeight - 2) / CDbl(size.Height))))

                    size.Height = maxHeight - 2
                End If
            End If
        End If
    End Sub

    ' Resolves the appearance of a group-by button from its column header or,
    ' for a band label, from the band label appearance.
    Friend Sub ResolveGroupByButtonAppearance(ByRef appData As AppearanceData, ByVal requestedProps As AppearancePropFlags, ByVal buttonDef As GroupByBox.ButtonDefinition)

        If Not buttonDef.column Is Nothing Then

            ' A column button takes its look from the column header, so grouped and ungrouped
            ' headers stay consistent.
            buttonDef.column.Header.ResolveAppearance(appData, requestedProps)

        Else

            Me.ResolveBandLabelAppearance(appData, requestedProps)

        End If

    End Sub

    Friend Overrides Sub InternalResolvePromptAppearance(ByRef appData As AppearanceData, ByVal flags As Infragistics.Win.AppearancePropFlags)
        ' Lets base-class code resolve the prompt appearance through this class's implementation.
        Me.ResolvePromptAppearance(appData, flags)
    End Sub

    ''' <summary>
    ''' Merges this box's own prompt appearance first, then sets the back color to Control when it
    ''' is requested, then removes a fixed set of flags and resolves the remainder through the base
    ''' ResolveAppearance.
    ''' </summary>
    Public Sub ResolvePromptAppearance(ByRef appData As AppearanceData, ByVal requestedProps As AppearancePropFlags)

        If Me.HasPromptAppearance Then
            Me.PromptAppearance.MergeData(appData, requestedProps)
        End If


        ' Initialize the back color for the prompt appearance to Control.
        '
        If 0 <> (requestedProps And AppearancePropFlags.BackColor) Then
            appData.BackColor = System.Drawing.SystemColors.Control
        End If

        ' Clears the flags in the mask so the base resolution does not supply them.
        requestedProps = requestedProps And Not CType(&H1C100001L, AppearancePropFlags)

        Me.ResolveAppearance(appData, requestedProps)
    End Sub


    ''' <summary>
    ''' The holder's appearance is merged first, so its explicit values win. The built-in defaults
    ''' below fill only properties still unset according to HasPropertyBeenSet. The remaining
    ''' unresolved properties, limited by a fixed mask, are then resolved at layout level.
    ''' </summary>
    Public Sub ResolveBandLabelAppearance(ByRef appData As AppearanceData, ByVal requestedProps As AppearancePropFlags)

        Dim context As ResolveAppearanceContext = New ResolveAppearanceContext(GetType(SpecialBoxBase), requestedProps)

        If Not bandLabelAppearanceHolder Is Nothing Then
            ' Goes through the property getter, which also re-points the holder at the layout's
            ' Appearances collection.
            Me.BandLabelAppearance.MergeData(appData, context.UnresolvedProps)
        End If

        ' initialize the fore color
        '
        If (requestedProps And AppearancePropFlags.ForeColor) <> 0 AndAlso Not appData.HasPropertyBeenSet(AppearancePropFlags.ForeColor) Then
            appData.ForeColor = System.Drawing.SystemColors.Control
        End If

        ' initialize the border color
        '
        If (requestedProps And AppearancePropFlags.BorderColor) <> 0 AndAlso Not appData.HasPropertyBeenSet(AppearancePropFlags.BorderColor) Then
            appData.BorderColor = System.Drawing.SystemColors.Control
        End If

        If (requestedProps And AppearancePropFlags.ImageHAlign) <> 0 AndAlso Not appData.HasPropertyBeenSet(AppearancePropFlags.ImageHAlign) Then
            appData.ImageHAlign = Infragistics.Win.HAlign.Left
        End If

        If (requestedProps And AppearancePropFlags.TextVAlign) <> 0 AndAlso Not appData.HasPropertyBeenSet(AppearancePropFlags.TextVAlign) Then
            appData.TextVAlign = Infragistics.Win.VAlign.Middle
        End If


        If (requestedProps And AppearancePropFlags.TextVAlign) <> 0 AndAlso Not appData.HasPropertyBeenSet(AppearancePropFlags.TextVAlign) Then
            appData.TextVAlign = Infragistics.Win.VAlign.Middle
        End If

        If (requestedProps And AppearancePropFlags.TextHAlign) <> 0 AndAlso Not appData.HasPropertyBeenSet(AppearancePropFlags.TextHAlign) Then
            appData.TextHAlign = Infragistics.Win.HAlign.Center
        End If

        If (requestedProps And AppearancePropFlags.ImageBackgroundStyle) <> 0 AndAlso Not appData.HasPropertyBeenSet(AppearancePropFlags.ImageBackgroundStyle) Then
            appData.ImageBackgroundStyle = CType(1, Infragistics.Win.ImageBackgroundStyle)
        End If

        ' Narrows what the layout may still supply to the flags in this mask.
        context.UnresolvedProps = context.UnresolvedProps And CType(&H3E00008L, AppearancePropFlags)
        Me.Layout.ResolveAppearance(appData, context)
    End Sub

    Public Function ShouldSerializeBandLabelAppearance() As Boolean
        Return Me.HasBandLabelAppearance AndAlso Me.bandLabelAppearanceHolder.ShouldSerialize()
    End Function

    Public Sub ResetBandLabelAppearance()
        If Not Me.bandLabelAppearanceHolder Is Nothing Then
            Me.bandLabelAppearanceHolder.Reset()
        End If
    End Sub 'ResetBandLabelAppearance



    ''' <summary>
    ''' Each handler is removed before its holder is reset, so the reset's changes do not reach this
    ''' box's handler; references are dropped before the base class disposes.
    ''' </summary>
    Protected Overrides Sub OnDispose()

        If Me.bandLabelAppearanceHolder Is Nothing = False Then
            RemoveHandler Me.bandLabelAppearanceHolder.SubObjectPropChanged, Me.SubObjectPropChangeHandler
            Me.bandLabelAppearanceHolder.Reset()
            Me.bandLabelAppearanceHolder = Nothing
        End If

        If Me.promptAppearanceHolder Is Nothing = False Then
            RemoveHandler Me.promptAppearanceHolder.SubObjectPropChanged, Me.SubObjectPropChangeHandler
            Me.promptAppearanceHolder.Reset()
            Me.promptAppearanceHolder = Nothing
        End If

        MyBase.OnDispose()
    End Sub

    Friend ReadOnly Property BandLabelBorderStyleResolved() As UIElementBorderStyle
        Get
            ' Default is replaced by a fixed border style so measuring and drawing always get a
            ' concrete value.
            If UIElementBorderStyle.Default = Me.BandLabelBorderStyle Then
                Return CType(4, UIElementBorderStyle)
            Else
                Return Me.BandLabelBorderStyle
            End If
        End Get
    End Property

    <LocalizedDescription("LD_ButtonDefinition_P_BandLabelBorderStyle"), _
    LocalizedCategory("LC_Display")> _
    Public Property BandLabelBorderStyle() As UIElementBorderStyle
        Get
            Return Me._bandLabelBorderStyle
        End Get
        Set(ByVal Value As UIElementBorderStyle)
            ' Validation runs only when the value changes, and an undefined value throws
            ' ArgumentException before the field changes.
            If (Me._bandLabelBorderStyle <> Value) Then
                If Not System.Enum.IsDefined(GetType(UIElementBorderStyle), Value) Then
                    Throw New ArgumentException(SR.GetString("LE_ArgumentException_143"))
                End If
                Me._bandLabelBorderStyle = Value
                Me.NotifyPropChange(PropertyIds.BandLabelBorderStyle, Nothing)
            End If
        End Set
    End Property

    ' reset/shouldserialize methods
    '
    Public Function ShouldSerializeBandLabelBorderStyle() As Boolean
        ' Only a non-Default style is persisted.
        Return Not (UIElementBorderStyle.Default = Me.BandLabelBorderStyle)
    End Function

    Public Sub ResetBandLabelBorderStyle()
        Me.BandLabelBorderStyle = UIElementBorderStyle.Default
    End Sub

    Public Function ShouldSerializeStyle() As Boolean
        ' Only non-Full styles are persisted.
        Return Not (GroupByBoxStyle.Full = Me.Style)
    End Function

    Public Sub ResetStyle()
        Me.Style = GroupByBoxStyle.Full
    End Sub


    <LocalizedDescription("LD_ButtonDefinition_P_ShowBandLabels"), LocalizedCategory("LC_Display")> _
    Public Property ShowBandLabels() As Infragistics.Win.UltraWinGrid.ShowBandLabels
        Get
            Return Me._showBandLabels
        End Get
        Set(ByVal Value As Infragistics.Win.UltraWinGrid.ShowBandLabels)
            ' Changing the mode changes which buttons exist, so the grid element is marked dirty
            ' before the notification.
            If (Me._showBandLabels <> Value) Then
                If Not System.Enum.IsDefined(GetType(Infragistics.Win.UltraWinGrid.ShowBandLabels), Value) Then
                    Throw New ArgumentException(SR.GetString("LE_ArgumentException_144"))
                End If
                Me._showBandLabels = Value

                Me.Layout.DirtyGridElement()
                Me.NotifyPropChange(PropertyIds.ShowBandLabels, Nothing)
            End If
        End Set
    End Property

    <LocalizedCategory("LC_Display"), LocalizedDescription("LD_ButtonDefinition_P_Style")> _
    Public Property Style() As GroupByBoxStyle
        Get
            Return Me._style
        End Get
        Set(ByVal Value As GroupByBoxStyle)

            ' Undefined values throw InvalidEnumArgumentException with the value and type, and the
            ' field is left unchanged.
            If Me._style <> Value Then
                If Not System.Enum.IsDefined(GetType(GroupByBoxStyle), Value) Then
                    Throw New InvalidEnumArgumentException(SR.GetString("LE_ArgumentException_330"), CInt(Value), GetType(GroupByBoxStyle))
                End If

                Me._style = Value
                Me.NotifyPropChange(PropertyIds.GroupByBoxStyle, Nothing)
            End If

            Me._style = Value
        End Set
    End Property

    ''' <summary>
    ''' Finds the GroupByBoxUIElement that belongs to this box among the grid element's descendants.
    ''' </summary>
    Friend ReadOnly Property UIElement() As UIElement
        Get
            Dim gridElement As UIElement = Me.Layout.GetUIElement(False)
            Return gridElement.GetDescendant(GetType(Infragistics.Win.UltraWinGrid.GroupByBoxUIElement), Me)
        End Get
    End Property


    Public Function ShouldSerializeShowBandLabels() As Boolean
        ' Reads the field directly, so the resolved mode is not considered.
        Return Not (Infragistics.Win.UltraWinGrid.ShowBandLabels.Default = Me._showBandLabels)
    End Function

    Public Sub ResetShowBandLabels()
        Me.ShowBandLabels = Infragistics.Win.UltraWinGrid.ShowBandLabels.Default
    End Sub


    <LocalizedCategory("LC_Display"), LocalizedDescription("LD_ButtonDefinition_P_ButtonBorderStyle")> _
    Public Property ButtonBorderStyle() As UIElementBorderStyle
        Get
            Return Me._buttonBorderStyle
        End Get
        Set(ByVal Value As UIElementBorderStyle)
            If Value <> Me._buttonBorderStyle Then
                If Not System.Enum.IsDefined(GetType(UIElementBorderStyle), Value) Then
                    Throw New ArgumentException(SR.GetString("LE_ArgumentException_163"))
                End If

                Me._buttonBorderStyle = Value
                Me.NotifyPropChange(PropertyIds.BorderStyle, Nothing)
            End If
        End Set
    End Property

    Public Function ShouldSerializeButtonBorderStyle() As Boolean
        Return Not (Me._buttonBorderStyle = UIElementBorderStyle.Default)
    End Function 'ShouldSerializeButtonBorderStyle


    Public Sub ResetButtonBorderStyle()
        Me.ButtonBorderStyle = UIElementBorderStyle.Default
    End Sub 'ResetButtonBorderStyle


    Friend ReadOnly Property ButtonBorderStyleResolved() As UIElementBorderStyle
        Get
            ' Default is replaced by a fixed border style for column buttons, separate from the
            ' one band labels use.
            If UIElementBorderStyle.Default <> Me.ButtonBorderStyle Then
                Return Me.ButtonBorderStyle
            Else
                Return CType(6, UIElementBorderStyle)
            End If
        End Get
    End Property

#End Region 'Properties

#Region "Serialization Code"

    ''' <summary>
    ''' Writes only non-default properties, under the names the deserialization constructor matches;
    ''' appearances are written as their holders.
    ''' </summary>
    Private Sub ISerializable_GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData

        MyBase.GetObjectData(info, context)

        If Me.ShouldSerializeBandLabelAppearance() Then
            Utils.SerializeProperty(info, "BandLabelAppearance", Me.bandLabelAppearanceHolder)
        End If

        If Me.ShouldSerializePromptAppearance() Then
            Utils.SerializeProperty(info, "PromptAppearance", Me.promptAppearanceHolder)
        End If

        If Me.ShouldSerializeBandLabelBorderStyle() Then
            Utils.SerializeProperty(info, "BandLabelBorderStyle", Me._bandLabelBorderStyle)
        End If

        If Me.ShouldSerializeShowBandLabels() Then
            Utils.SerializeProperty(info, "ShowBandLabels", Me._showBandLabels)
        End If

        If Me.ShouldSerializeButtonBorderStyle() Then
            Utils.SerializeProperty(info, "ButtonBorderStyle", Me.ButtonBorderStyle)
        End If

        If Me.ShouldSerializeStyle() Then
            Utils.SerializeProperty(info, "Style", Me.Style)
        End If
    End Sub

    ''' <summary>
    ''' The base class reads its own entries; here each entry is matched by name and other names are
    ''' ignored. Fields are set directly, so there is no validation or notification. Properties with
    ''' no entry keep their field initializers, because Reset is not called as it is in the public
    ''' constructor.
    ''' </summary>
    Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context)

        For Each entry As SerializationEntry In info

            Select Case entry.Name

                Case "BandLabelAppearance"
                    Me.bandLabelAppearanceHolder = CType(Utils.DeserializeProperty(entry, GetType(AppearanceHolder), Nothing), AppearanceHolder)
                    ' Restored holders are hooked like lazily created ones, so later edits still
                    ' raise notifications.
                    If Not Me.bandLabelAppearanceHolder Is Nothing Then AddHandler Me.bandLabelAppearanceHolder.SubObjectPropChanged, Me.SubObjectPropChangeHandler
                    Exit Select

                Case "PromptAppearance"
                    Me.promptAppearanceHolder = CType(Utils.DeserializeProperty(entry, GetType(AppearanceHolder), Nothing), AppearanceHolder)
                    If Not Me.promptAppearanceHolder Is Nothing Then AddHandler Me.promptAppearanceHolder.SubObjectPropChanged, Me.SubObjectPropChangeHandler
                    Exit Select

                Case "BandLabelBorderStyle"
                    ' The current field value is passed as the fallback when the entry cannot be
                    ' converted.
                    Me._bandLabelBorderStyle = CType(Utils.DeserializeProperty(entry, GetType(UIElementBorderStyle), Me._bandLabelBorderStyle), UIElementBorderStyle)
                    Exit Select

                Case "ShowBandLabels"
                    Me._showBandLabels = CType(Utils.DeserializeProperty(entry, GetType(Infragistics.Win.UltraWinGrid.ShowBandLabels), Me._showBandLabels), Infragistics.Win.UltraWinGrid.ShowBandLabels)
                    Exit Select

                Case "ButtonBorderStyle"
                    Me._buttonBorderStyle = CType(Utils.DeserializeProperty(entry, GetType(UIElementBorderStyle), Me._buttonBorderStyle), UIElementBorderStyle)
                    Exit Select

                Case "Style"
                    Me._style = CType(Utils.DeserializeProperty(entry, GetType(GroupByBoxStyle), Me._style), GroupByBoxStyle)
                    Exit Select
            End Select
        Next entry
    End Sub

#End Region 'Serialization Code

    ''' <summary>
    ''' Re-points the band-label holder at the layout's Appearances collection once the layout is
    ''' initialized; the base call is skipped too when there is no layout.
    ''' </summary>
    Friend Overrides Sub OnInitLayout()
        If Not Nothing Is Me.Layout Then
            If Not Nothing Is Me.bandLabelAppearanceHolder Then
                Me.bandLabelAppearanceHolder.Collection = Me.Layout.Appearances
            End If
            MyBase.OnInitLayout()
        End If
    End Sub

End Class 'GroupByBox 

#End Region ' GroupByBox SpecialBox Class - INTERNAL
