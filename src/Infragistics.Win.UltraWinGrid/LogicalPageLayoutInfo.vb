' Holds the page layout settings used when printing a grid, and orders a group's column headers by
' level. LogicalPageLayoutInfo keeps header and footer text, borders, heights and appearances. It
' creates each appearance on first read and records any later change to it, and it locks two
' settings while its InitializePrintPage flag is set. OrderedGroupColLevels splits a header list
' into one list per level. OrderedDropColumns builds such levels for a drop target group, takes
' the dragged headers out and reinserts them at the drop position, so GetHeaderList returns the
' reordered headers.
#Region "Imports"

Imports Infragistics.Win

#End Region ' Imports

''' <summary>
''' LogicalPageLayoutInfo class.
''' </summary>
Public Class LogicalPageLayoutInfo

#Region "Data Members"

    ''' <summary>
    ''' Not set by an initializer, so a new instance starts at the enum's zero value, while Reset
    ''' sets Auto.
    ''' </summary>
    Private _clippingOverride As ClippingOverride
    ''' <summary>
    ''' Default is stored but never returned: the property getter maps it to None.
    ''' </summary>
    Private _pageHeaderBorderStyle As UIElementBorderStyle = UIElementBorderStyle.Default
    Private _pageFooterBorderStyle As UIElementBorderStyle = UIElementBorderStyle.Default
    Private _pageFooter As String = Nothing
    Private _pageHeader As String = Nothing
    Private _pageFooterAppearance As Appearance = Nothing
    Private _pageHeaderAppearance As Appearance = Nothing
    ''' <summary>
    ''' -1 is both the initial value and the value Reset restores; the height setters accept any
    ''' integer without a range check.
    ''' </summary>
    Private _pageFooterHeight As Integer = -1
    Private _pageHeaderHeight As Integer = -1

    Private grid As UltraGrid = Nothing
    Private _fitWidthToPages As Integer = 0
    ''' <summary>
    ''' While True, the FitWidthToPages and ClippingOverride setters throw instead of changing the
    ''' value.
    ''' </summary>
    Private _inInitializePrintPageEvent As Boolean = False
    ''' <summary>
    ''' Set by ObjectPropChange when either lazily created appearance raises SubObjectPropChanged;
    ''' only Reset clears it.
    ''' </summary>
    Private _hasAppearanceChanged As Boolean = False

    Private _columnClipMode As ColumnClipMode = ColumnClipMode.Default
#End Region ' Data Members

#Region "Constructor"
    Friend Sub New(ByVal grid As UltraGrid)
        Me.grid = grid
    End Sub
#End Region ' Constructor

#Region "Copy"
    Friend Function Copy() As LogicalPageLayoutInfo
        ' The copy shares the same grid reference; the locked flag and the appearance-changed flag
        ' are not copied, so both start False in the copy.
        Dim dest As New LogicalPageLayoutInfo(grid)
        ' Read through the getter, so a stored Default reaches the copy as None.
        dest._pageHeaderBorderStyle = Me.PageHeaderBorderStyle
        dest._pageFooterBorderStyle = Me.PageFooterBorderStyle
        dest._pageFooter = Me.PageFooter
        dest._pageHeader = Me.PageHeader
        ' Reading the property first creates the source appearance, and hooks its handler, if none
        ' exists yet. The clone gets no change handler here.
        dest._pageFooterAppearance = CType(Me.PageFooterAppearance.Clone, Appearance)
        dest._pageHeaderAppearance = CType(Me.PageHeaderAppearance.Clone, Appearance)
        dest._pageFooterHeight = Me.PageFooterHeight
        dest._pageHeaderHeight = Me.PageHeaderHeight
        dest._fitWidthToPages = Me._fitWidthToPages
        dest._clippingOverride = Me._clippingOverride
        dest._columnClipMode = Me._columnClipMode
        Return dest
    End Function
#End Region ' Copy

#Region "Public Properties"

    ''' <summary>
    ''' Gets/sets how columns are clipped on the printed page. 
    ''' </summary>
    Public Property ColumnClipMode() As ColumnClipMode
        Get
            Return Me._columnClipMode
        End Get
        Set(ByVal Value As ColumnClipMode)
            ' IsDefined rejects out-of-range casts, for example CType(999, ColumnClipMode), before
            ' they are stored. Unlike the next two settings, this one is not locked during the
            ' print page event.
            If Not System.Enum.IsDefined(GetType(ColumnClipMode), Value) Then
                Throw New System.ComponentModel.InvalidEnumArgumentException("ColumnClipMode", CInt(Value), GetType(ColumnClipMode))
            End If
            Me._columnClipMode = Value
        End Set
    End Property

Friend WriteOnly Property InInitializePrintPageEvent() As Boolean
Set(ByVal Value As Boolean)
' Setting the same value is a no-op. Either way the flag only changes what the two locked setters
' allow.
If Value = Me._inInitializePrintPageEvent Then
	Exit Property
End If
Me._inInitializePrintPageEvent = Value
End Set
End Property

    Friend ReadOnly Property HasAppearanceChanged() As Boolean
        Get
            Return Me._hasAppearanceChanged
        End Get
    End Property

    ''' <summary>
    ''' Returns/sets the value indicating whether or not columns should be made narrower so that they all fit within one page wide. 
    ''' </summary>
Public Property FitWidthToPages() As Integer
Get
            Return Me._fitWidthToPages
        End Get
Set(ByVal Value As Integer)
' Changing the page count from inside the print page event is refused with an exception rather
' than ignored.
If Me._inInitializePrintPageEvent Then _
	Throw New ArgumentException(Infragistics.Shared.SR.GetString("LE_ArgumentException_190"))
If Me._fitWidthToPages <> Value Then
	Me._fitWidthToPages = Value
End If
End Set
End Property

    ''' <summary>
    ''' Gets/sets how text within the text cells are clipped. 
    ''' </summary>
Public Property ClippingOverride() As ClippingOverride
Get
Return Me._clippingOverride
End Get
Set(ByVal Value As ClippingOverride)
If Me._inInitializePrintPageEvent Then _
	Throw New ArgumentException(Infragistics.Shared.SR.GetString("LE_ArgumentException_191"))
' The lock is checked before the enum check, so an invalid value during the event reports the lock
' message.
If Not System.Enum.IsDefined(GetType(ClippingOverride), Value ) Then
                Throw New ArgumentException(Infragistics.Shared.SR.GetString("LE_ArgumentException_192"))
            End If
            Me._clippingOverride = Value
End Set
End Property

    ''' <summary>
    ''' Gets/sets the style of border for the page header.
    ''' </summary>
    Public Property PageHeaderBorderStyle() As UIElementBorderStyle
        Get
            ' Callers never see Default. An unset or reset border reads as None, e.g. after Reset
            ' this getter returns None.
            If Me._pageHeaderBorderStyle = UIElementBorderStyle.Default Then
                Return UIElementBorderStyle.None
            Else
                Return Me._pageHeaderBorderStyle
            End If
        End Get
        Set(ByVal Value As UIElementBorderStyle)
            If Value <> Me._pageHeaderBorderStyle Then
                ' The enum check only runs when the value differs, so assigning the value already
                ' held never throws.
                If Not System.Enum.IsDefined(GetType(UIElementBorderStyle), Value) Then Throw New ArgumentException(Infragistics.Shared.SR.GetString("LE_ArgumentException_163"))
                Me._pageHeaderBorderStyle = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets/sets the style of border for the page footer.
    ''' </summary>
    Public Property PageFooterBorderStyle() As UIElementBorderStyle
        Get
            If Me._pageFooterBorderStyle = UIElementBorderStyle.Default Then
                Return UIElementBorderStyle.None
            Else
                Return Me._pageFooterBorderStyle
            End If
        End Get
        Set(ByVal Value As UIElementBorderStyle)
            If Value <> Me._pageFooterBorderStyle Then
                If Not System.Enum.IsDefined(GetType(UIElementBorderStyle), Value) Then Throw New ArgumentException(Infragistics.Shared.SR.GetString("LE_ArgumentException_163"))
                Me._pageFooterBorderStyle = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets/sets the text to be printed at the footer of each page.
    ''' </summary>
    Public Property PageFooter() As String
        Get
            Return Me._pageFooter
        End Get
        Set(ByVal Value As String)
            ' VB string comparison treats Nothing and an empty string as equal, so assigning "" to
            ' a Nothing footer leaves it Nothing.
            If Me._pageFooter <> Value Then
                Me._pageFooter = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets/sets the text to be printed at the header of each page.
    ''' </summary>
    Public Property PageHeader() As String
        Get
            Return Me._pageHeader
        End Get
        Set(ByVal Value As String)
            If Me._pageHeader <> Value Then
                Me._pageHeader = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets/sets the height of the page footer.
    ''' </summary>
    Public Property PageFooterHeight() As Integer
        Get
            Return Me._pageFooterHeight
        End Get
        Set(ByVal Value As Integer)
            If Me._pageFooterHeight <> Value Then
                Me._pageFooterHeight = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets/sets the height of the page header.
    ''' </summary>
    Public Property PageHeaderHeight() As Integer
        Get
            Return Me._pageHeaderHeight
        End Get
        Set(ByVal Value As Integer)
            If Me._pageHeaderHeight <> Value Then
                Me._pageHeaderHeight = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns/sets the appearance that is applied to each page footer.
    ''' </summary>
    Public Property PageFooterAppearance() As Appearance
        Get
            ' Created on first read so callers can set properties on it directly. The handler lets
            ' any later change mark HasAppearanceChanged.
            If Me._pageFooterAppearance Is Nothing Then
                Me._pageFooterAppearance = New Appearance
                AddHandler Me._pageFooterAppearance.SubObjectPropChanged, New Infragistics.Shared.SubObjectPropChangeEventHandler(AddressOf Me.ObjectPropChange)
            End If
            Return Me._pageFooterAppearance
        End Get
        Set(ByVal Value As Appearance)

            ' An appearance assigned here is stored as given; no change handler is attached to it
            ' by this setter.
            If Not Me._pageFooterAppearance Is Value Then
                Me._pageFooterAppearance = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns/sets the appearance that is applied to each page header.
    ''' </summary>
    Public Property PageHeaderAppearance() As Appearance
        Get
            If Me._pageHeaderAppearance Is Nothing Then
                Me._pageHeaderAppearance = New Appearance
                ' The field is assigned above, so reading the property here returns it instead of
                ' recursing again.
                AddHandler Me.PageHeaderAppearance.SubObjectPropChanged, New Infragistics.Shared.SubObjectPropChangeEventHandler(AddressOf Me.ObjectPropChange)
            End If
            Return Me._pageHeaderAppearance
        End Get
        Set(ByVal Value As Appearance)
            If Not Me._pageHeaderAppearance Is Value Then
                Me._pageHeaderAppearance = Value
            End If
        End Set
    End Property

#End Region ' Public Properties

#Region "Private/Friend Methods"

    ''' <summary>
    ''' Returns every setting to its initial value, also clearing both flags. Appearances become
    ''' Nothing, so the next getter read builds fresh ones with handlers attached.
    ''' </summary>
    Friend Sub Reset()
        Me._pageHeaderBorderStyle = UIElementBorderStyle.Default
        Me._pageFooterBorderStyle = UIElementBorderStyle.Default
        Me._pageFooter = Nothing
        Me._pageHeader = Nothing
        Me._pageFooterAppearance = Nothing
        Me._pageHeaderAppearance = Nothing
        Me._pageFooterHeight = -1
        Me._pageHeaderHeight = -1
        Me._fitWidthToPages = 0
        Me._inInitializePrintPageEvent = False
        Me._hasAppearanceChanged = False
        Me._clippingOverride = ClippingOverride.Auto
        Me._columnClipMode = ColumnClipMode.Default
    End Sub
#End Region ' Private/Friend Methods

#Region "Private Methods"

    ''' <summary>
    ''' Any property change on either appearance sets the flag; the change details are ignored.
    ''' </summary>
    Private Sub ObjectPropChange(ByVal propChange As Infragistics.Shared.PropChangeInfo)
        Me._hasAppearanceChanged = True
    End Sub

#End Region ' Private Methods

End Class

''' <summary>
''' When printing GroupHeaders the ColumnHeaderElements are assigned in order.
''' </summary>
Friend Class OrderedGroupColLevels

#Region "Member Variables"

    ''' <summary>
    ''' One ArrayList of ColumnHeaders per level, index = level. Created lazily by the Levels
    ''' property.
    ''' </summary>
    Private _levels As ArrayList = Nothing
    Private _levelCount As Integer = -1

#End Region ' Member Variables

#Region "Constructors"

    ''' <summary>
    ''' levelCount bounds how many level lists CreateLevel adds. The list is split at once, so
    ''' Levels is filled when the constructor returns.
    ''' </summary>
    Friend Sub New(ByVal colHeaderList As ArrayList, ByVal levelCount As Integer)
        Me._levelCount = levelCount
        Me.CreateColLevels(colHeaderList)
    End Sub

#End Region ' Constructors

#Region "Implementation"

    Friend Sub Dispose()
        ' Checks the field rather than the property so disposing does not create an empty list
        ' just to clear it.
        If Not Me._levels Is Nothing Then
            Me.Levels.Clear()
        End If
    End Sub

    Friend Function GetLevelColHeaderList(ByVal level As Integer) As ArrayList
        ' Out-of-range levels yield Nothing rather than throwing, which Insert and GetPositionInfo
        ' rely on to reject bad levels.
        If level < 0 OrElse level >= Me.Levels.Count Then Return Nothing
        Return CType(Me.Levels.Item(level), ArrayList)
    End Function

    Friend ReadOnly Property Levels() As ArrayList
        Get
            If Me._levels Is Nothing Then
                Me._levels = New ArrayList
            End If
            Return Me._levels
        End Get
    End Property

    Friend ReadOnly Property LevelCount() As Integer
        Get
            Return Me._levelCount
        End Get
    End Property

    ''' <summary>
    ''' Flattens the levels into one list, level 0 first, keeping each level's order. If adding any
    ''' item fails, Nothing is returned rather than a partial list.
    ''' </summary>
    Friend Function GetHeaderList() As ArrayList
        Dim headerList As ArrayList = New ArrayList
        Dim level As Integer

        For level = 0 To Me.LevelCount - 1
            Dim colHeaderList As ArrayList = Me.GetLevelColHeaderList(level)
            If Not colHeaderList Is Nothing Then
                Dim i As Integer
                For i = 0 To colHeaderList.Count - 1
                    Try
                        headerList.Add(colHeaderList.Item(i))
                    Catch
                        headerList.Clear()
                        headerList = Nothing
                        Return Nothing
                    End Try
                Next i
            End If
        Next level
        Return headerList
    End Function

    Friend Function ClearLevels() As Boolean
        Dim i As Integer
        Dim colHeaderList As ArrayList = Nothing
        ' Each inner list is emptied before the outer list is cleared. Always returns True.
        For i = 0 To Me.Levels.Count - 1
            colHeaderList = TryCast(Me.Levels(i), ArrayList)
            If Not colHeaderList Is Nothing Then
                Me.ClearLevel(colHeaderList)
                colHeaderList.Clear()
                colHeaderList = Nothing
            End If

        Next i
        Me.Levels.Clear()
        Return True
    End Function

    ''' <summary>
    ''' Returns False only for Nothing; otherwise empties the list in place.
    ''' </summary>
    Friend Function ClearLevel(ByVal columnHeaderList As ArrayList) As Boolean
        If columnHeaderList Is Nothing Then
            Return False
        End If
        columnHeaderList.Clear()
        Return True
    End Function

    Friend Function CreateColLevels(ByVal colHeaderList As ArrayList) As Boolean
        Me.ClearLevels()
        ' Starts at the first header and level 0; CreateLevel recurses to fill the remaining
        ' levels.
        Me.CreateLevel(colHeaderList, 0, 0)
        Return True
    End Function

    ''' <summary>
    ''' Adds one list for currLevel and then recurses for currLevel + 1. Headers must be grouped in
    ''' ascending Column.Level order. Example with LevelCount 3 and header levels [0,0,1] A,B,C:
    ''' level 0 gets A,B; C starts the level-1 call, which takes it; the end of the list adds an
    ''' empty level 2, giving [[A,B],[C],[]]. The recursive calls' results are ignored and True is
    ''' returned.
    ''' </summary>
    Friend Function CreateLevel(ByVal colHeaderList As ArrayList, ByVal startCol As Integer, ByVal lastLevel As Integer) As Boolean
        Dim currLevel As Integer = lastLevel
        Dim rtn As Boolean = True
        Dim colHeaderList2 As ArrayList = New ArrayList
        ' An empty input still yields one empty list per level, up to LevelCount, so
        ' GetLevelColHeaderList works for every level.
        If Not colHeaderList Is Nothing AndAlso colHeaderList.Count = 0 Then
            Try
                Me.Levels.Add(colHeaderList2)
            Catch
                rtn = False
            End Try
            If currLevel < Me.LevelCount - 1 Then
                Me.CreateLevel(colHeaderList, 0, currLevel + 1)
                Return True
            End If
        Else
            Try
                Me.Levels.Add(colHeaderList2)

                Dim i As Integer
                For i = startCol To colHeaderList.Count - 1
                    Dim header As ColumnHeader = TryCast(colHeaderList.Item(i), ColumnHeader)
                    If Not header Is Nothing Then
                        ' The first header of another level ends this level. The recursion
                        ' restarts at that same index, so a skipped level (e.g. 0 then 2) gets an
                        ' empty list before the header is placed.
                        If currLevel <> header.Column.Level Then
                            Me.CreateLevel(colHeaderList, i, currLevel + 1)
                            Return True
                        End If

                        colHeaderList2.Add(header)
                    End If
                Next i

                ' When startCol is already past the end, the For loop leaves i at startCol, so
                ' this also pads trailing empty levels up to LevelCount - 1.
                If i >= colHeaderList.Count AndAlso currLevel < Me.LevelCount - 1 Then
                    Me.CreateLevel(colHeaderList, i, currLevel + 1)
                    Return True
                End If
            Catch
                rtn = False
            End Try
        End If

        Return rtn
    End Function

#End Region ' Implementation

End Class

''' <summary>
''' OrderedDropColumns
'''
''' Used in DragElement::DrawDragIndicator to order the
''' columns based upon drop location, drop group, and
''' ColumnHeader selected for move.
''' </summary>
Friend Class OrderedDropColumns

#Region "Member Variables"

    ''' <summary>
    ''' Cleared only when no drop position can be found. The early returns for missing drag items or
    ''' group header leave it True.
    ''' </summary>
    Private _valid As Boolean
    Private _dropLocation As DropLocation
    Private dropGroupHeader As GroupHeader = Nothing
    Private dragItems As ArrayList = Nothing
    Private groupColLevels As OrderedGroupColLevels = Nothing

#End Region ' Member Variables

#Region "Constructors"

    ''' <summary>
    ''' Builds the reordered levels immediately, so after construction Valid and GetHeaderList
    ''' reflect the drop.
    ''' </summary>
    Friend Sub New(ByVal dropLocationInfo As DropLocationInfo, _
        ByVal dragItems As ArrayList)

        'set members
        Me._dropLocation = dropLocationInfo.DropLocation
        Me.dragItems = dragItems
        Me.dropGroupHeader = dropLocationInfo.GroupHeader

        'default
        Me.groupColLevels = Nothing
        Me.Valid = True

        Me.CreateDropColumnsList(dropLocationInfo)

    End Sub

#End Region ' Constructors

#Region "Implementation"

    ''' <summary>
    ''' Clears the level lists and drops the reference, after which GetHeaderList and
    ''' GetPositionInfo return Nothing.
    ''' </summary>
    Friend Sub Dispose()
        If Not Me.groupColLevels Is Nothing Then
            Me.groupColLevels.Dispose()
            Me.groupColLevels = Nothing
        End If
    End Sub

    Friend Function GetHeaderList() As ArrayList
        If Not Me.groupColLevels Is Nothing Then
            Return Me.groupColLevels.GetHeaderList()
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Level is the list index the header sits in, and VisiblePos is its index within that level
    ''' after dragged headers were removed. Returns Nothing when the levels are not built or the
    ''' header is in none of them.
    ''' </summary>
    Friend Function GetPositionInfo(ByVal columnHeader As ColumnHeader) As PositionInfo
        Dim posInfo As New PositionInfo()
        Dim iCount As Integer

        If Me.groupColLevels Is Nothing Then
            Return Nothing
        End If

        posInfo.Level = -1
        posInfo.VisiblePos = -1
        posInfo.Group = Nothing

        For iCount = 0 To Me.groupColLevels.LevelCount - 1
            Dim jCount As Integer
            Dim colHeaderList As ArrayList = Me.groupColLevels.GetLevelColHeaderList(iCount)
            If Not colHeaderList Is Nothing Then
                Dim vPos As Integer = 0

                For jCount = 0 To colHeaderList.Count - 1
                    If columnHeader Is colHeaderList.Item(jCount) Then

                        'found a match, return this PositionInfo object
                        posInfo.Level = CShort(iCount)
                        posInfo.VisiblePos = CShort(vPos)
                        ' The group always comes from the drop group header, since the levels are
                        ' built only from that group's columns.
                        posInfo.Group = Me.dropGroupHeader.Group
                        Return posInfo
                    End If
                    vPos += 1
                Next jCount
            End If
        Next iCount

        Return Nothing

    End Function

    Friend Property Valid() As Boolean
        Get
            Return Me._valid
        End Get
        Set(ByVal Value As Boolean)
            Me._valid = Value
        End Set
    End Property

    Friend Function CreateDropColumnsList(ByVal dropLocationInfo As DropLocationInfo) As Boolean
        ' Both headers come from the drop info. The column header may be Nothing when dropping
        ' onto the group or an empty level.
        Dim targetGroupHeader As GroupHeader = dropLocationInfo.GroupHeader
        Dim targetColumnHeader As ColumnHeader = dropLocationInfo.ColumnHeader
        Dim found As Boolean = False

        ' Rebuilding discards any earlier levels first, so calling this again starts from the
        ' group's current columns.
        If Not Me.groupColLevels Is Nothing Then

            Me.groupColLevels.ClearLevels()
            Me.groupColLevels = Nothing

        End If

        If Me.dragItems Is Nothing OrElse targetGroupHeader Is Nothing Then
            Return False
        End If

        Dim columns As GroupColumnsCollection = targetGroupHeader.Group.Columns

        Dim groupHeaderHeaderList As New ArrayList(columns.Count)

        Dim jCount As Integer
        For jCount = 0 To columns.Count - 1
            ' Headers are taken in the group's column order, which CreateLevel splits by
            ' Column.Level.
            groupHeaderHeaderList.Add(columns(jCount).Header)
        Next jCount

        If columns Is Nothing Then
            Return False
        Else
            Me.groupColLevels = New OrderedGroupColLevels(groupHeaderHeaderList, targetGroupHeader.Band.LevelCount)
        End If

        ' remove items in the added levels list
        Dim iCount As Integer
        ' Dragged headers are removed before the target position is looked up, so positions are
        ' counted without them.
        For iCount = 0 To dragItems.Count - 1
            Dim item_columnHeader As ColumnHeader = TryCast(dragItems.Item(iCount), ColumnHeader)
            If Not item_columnHeader Is Nothing Then
                Me.Remove(item_columnHeader)
            End If
        Next iCount

        ' find the position of the drop column header
        Dim posInfo As New PositionInfo()
        If Not targetColumnHeader Is Nothing Then
            posInfo = Me.GetPositionInfo(targetColumnHeader)
            found = Not (posInfo Is Nothing)
        Else
            If Not targetGroupHeader Is Nothing Then
                posInfo.Group = targetGroupHeader.Group
                posInfo.VisiblePos = 0

                ' With no target column, the drop goes to position 0 of level 0 for a group
                ' target, or of the reported empty level.
                If dropLocationInfo.IsDropTargetGroup Then
                    posInfo.Level = 0
                Else
                    If dropLocationInfo.IsDropTargetEmptyLevel Then
                        posInfo.Level = CShort(dropLocationInfo.Level)
                    End If
                End If

                found = True
            Else
                ' column was not found
                found = False
            End If
        End If

        ' return if the column header was not found
        If Not found Then
            Me.Valid = False
            Return False
        End If

        ' set the position of the posInfo structure to the position
        ' just after the match column header, this value doesn't matter
        ' if the location is before the posInfo will be used in the
        ' insert
        If DropLocation.After = Me._dropLocation Then
            posInfo.VisiblePos += 1
        End If

        ' Inserting in reverse order at one fixed position leaves the dragged headers in their
        ' original order. For example, X then Y at position 3 gives Y inserted first and X ahead
        ' of it: X, Y.
        For iCount = Me.dragItems.Count - 1 To 0 Step -1
            Dim item_columnHeader As ColumnHeader = TryCast(Me.dragItems.Item(iCount), ColumnHeader)
            If Not item_columnHeader Is Nothing Then
                Me.Insert(item_columnHeader, posInfo)
            End If
        Next iCount

        ' return if a columnHeader was found for the insert position
        Return found

    End Function

    Friend Function Insert(ByVal columnHeader As ColumnHeader, _
        ByVal newPosInfo As PositionInfo) As Boolean

        Dim rtn As Boolean = False

        If Me.groupColLevels Is Nothing Then
            Return False
        End If

        ' Level is cast to Integer so an out-of-range level gives Nothing from
        ' GetLevelColHeaderList and the insert returns False.
        Dim columnHeaderList As ArrayList = Me.groupColLevels.GetLevelColHeaderList(CInt(newPosInfo.Level))
        Try
            If Not columnHeaderList Is Nothing Then
                ' The position is capped at the list length, e.g. VisiblePos 5 in a 3-item level
                ' appends at index 3. A negative position throws, and the catch returns False.
                columnHeaderList.Insert( _
                    Math.Min(CInt(newPosInfo.VisiblePos), columnHeaderList.Count), _
                    columnHeader)
                rtn = True
            End If
        Catch
            Return False
        End Try
        Return rtn
    End Function

    Friend Function Remove(ByVal columnHeader As ColumnHeader) As Boolean
        Dim rtn As Boolean = False

        If Me.groupColLevels Is Nothing Then
            Return False
        End If

        ' Headers from another group are not in these levels, so there is nothing to remove and
        ' the call counts as success.
        If Not columnHeader.Group.Header Is Me.dropGroupHeader Then
            Return True
        End If

        ' The header is looked up in the list of its own Column.Level, the same level CreateLevel
        ' placed it in.
        Dim columnHeaderList As ArrayList = Me.groupColLevels.GetLevelColHeaderList(columnHeader.Column.Level)
        If Not columnHeaderList Is Nothing Then
            Try
                ' A header that is not in its level's list still returns True; only a missing
                ' level list or an exception gives False.
                If columnHeaderList.IndexOf(columnHeader) >= 0 Then
                    columnHeaderList.Remove(columnHeader)
                End If
                rtn = True
            Catch
                rtn = False
            End Try
        End If
        Return rtn
    End Function

#End Region ' Implementation

End Class
