' class that holds informations to the drop target
' this info could be in the form of a column header or
' a groupheader or a GFX item header (for GroupByBox)
' in a CardView, a drop target can be half the width of the
' card
'
Friend class DropLocationInfo

#Region " Private Variables "

''' <summary>
''' Constructors store the passed location here. The DropLocation property reads
''' and writes this field.
''' </summary>
Protected location As DropLocation
''' <summary>
''' Stays -1 except when the group constructor supplies a level or the Level setter is used.
''' </summary>
Protected m_level As Integer
Protected m_dropLocation As DropLocation
Protected m_gridItem As GridItemBase = Nothing
Protected m_groupHeader As GroupHeader = Nothing
Protected m_groupByBox As GroupByBox = Nothing
Protected m_groupByBand As UltraGridBand = Nothing
''' <summary>
''' -1 until a caller assigns an insert index through GroupBySortedColsInsertIndex.
''' </summary>
Protected m_groupBySortedColsInsertIndex As Integer = -1

''' <summary>
''' Set by SetDropTargetItemBounds during a drag move and read only by IsDropTargetCardLabel.
''' </summary>
Private dropTargetItemBounds As System.Drawing.Rectangle = System.Drawing.Rectangle.Empty

#End Region 

#Region " Constructors "

''' <summary>
''' With no grid item, this instance reports IsDropTargetEmptyLevel as True, and its location starts
''' as Before.
''' </summary>
Friend Sub New()
Me.m_gridItem = Nothing
Me.location = DropLocation.Before
Me.m_groupHeader = Nothing
Me.m_level = -1
Me.m_groupByBox = Nothing
Me.m_groupByBand = Nothing
End Sub

Friend Sub New( ByVal gridItem As GridItemBase, ByVal dropLoccation As DropLocation )
Me.m_gridItem = gridItem
Me.location = dropLoccation
Me.m_groupHeader = Nothing
Me.m_level = -1
End Sub

Friend Sub New( ByVal dropLocation As DropLocation, ByVal group As UltraGridGroup, ByVal level As Integer )
Me.m_gridItem = Nothing
Me.location = dropLocation
' A Nothing group leaves the group header empty instead of failing.
Me.m_groupHeader = If(group IsNot Nothing, group.Header, Nothing)
Me.m_level = level
End Sub

''' <summary>
''' The drop location is not set here, so it keeps the enum's default zero value.
''' </summary>
Friend Sub New( ByVal groupByBox As GroupByBox )
Me.m_gridItem = Nothing
Me.m_groupByBox = groupByBox
Me.m_groupHeader = Nothing
Me.m_level = -1
End Sub

#End Region ' Constructors

#Region " Properties "

Friend ReadOnly Property GroupByBox() As GroupByBox
Get
Return Me.m_groupByBox
End Get
End Property

Friend Property GridItem() As GridItemBase
Get
Return Me.m_gridItem
End Get
Set(ByVal value As GridItemBase)
Me.m_gridItem = value
End Set
End Property

Friend Property Level() As Integer
Get
Return Me.m_level
End Get
Set(ByVal value As Integer)
Me.m_level = value
End Set
End Property

Friend Property GroupByBand() As UltraGridBand
Get
Return Me.m_groupByBand
End Get
Set(ByVal value As UltraGridBand)
Me.m_groupByBand = value
End Set
End Property

Friend Property GroupBySortedColsInsertIndex() As Integer
Get
Return Me.m_groupBySortedColsInsertIndex
End Get
Set(ByVal value As Integer)
Me.m_groupBySortedColsInsertIndex = value
End Set
End Property

Friend ReadOnly Property ColumnHeader() As ColumnHeader
        Get
            If Me.IsDropTargetColumn Then
                ' The cast is reached only when the item's SelectChangeType is Col.
                Return DirectCast(Me.m_gridItem, ColumnHeader)

            Else

                Return Nothing
            End If
        End Get
End Property

' This property's setter also sets the group header.
' 
Friend Property GroupHeader() As GroupHeader
Get
' Resolution order: a group grid item itself, then a header assigned explicitly, then the group of
' a target column.
If Me.IsDropTargetGroup Then
	Return DirectCast(m_gridItem, GroupHeader)
Else

                If m_groupHeader IsNot Nothing Then
                    Return m_groupHeader
                Else

                    If Me.IsDropTargetColumn Then
                        Return Me.ColumnHeader.Column.Group.Header
                    Else
                        Return Nothing
                    End If
                End If
            End If
        End Get

        Set(ByVal value As GroupHeader)
            Me.m_groupHeader = value
        End Set
    End Property

Friend Property DropLocation() As DropLocation
Get
Return Me.location
End Get
Set(ByVal value As DropLocation)
Me.location = value
End Set
End Property

' Sets the bounds of the drop target item.
'
Friend Sub SetDropTargetItemBounds( ByVal rect As System.Drawing.Rectangle )
Me.dropTargetItemBounds = rect
End Sub

Friend ReadOnly Property IsDropTargetCardLabel() As Boolean
Get
            ' True only for a column target in a card-view band whose stored bounds miss the
            ' group-by box. A column over the group-by box in card view is therefore treated as a
            ' horizontal header target.
            If IsDropTargetColumn AndAlso Me.ColumnHeader IsNot Nothing Then
                If Me.ColumnHeader.Column.Band.CardView Then
                    Dim groupBox As GroupByBox = If(Me.ColumnHeader.Column.Band.Layout.HasGroupByBox, Me.ColumnHeader.Column.Band.Layout.GroupByBox, Nothing)

                    If groupBox IsNot Nothing AndAlso groupBox.UIElement IsNot Nothing AndAlso _
                        groupBox.UIElement.Rect.IntersectsWith(Me.dropTargetItemBounds) Then

                        Return False
                    End If

                    Return True
                End If
            End If

            Return False
        End Get
End Property

Friend ReadOnly Property IsDropTargetColumn() As Boolean
Get
            ' Column versus group is decided solely by the item's SelectChangeType, not by its
            ' runtime type.
            If Me.m_gridItem IsNot Nothing AndAlso SelectChange.Col = Me.m_gridItem.SelectChangeType Then
                Return True
            End If

            Return False
        End Get
End Property

Friend ReadOnly Property IsDropTargetGroup() As Boolean
Get
            If Me.m_gridItem IsNot Nothing AndAlso SelectChange.Group = Me.m_gridItem.SelectChangeType Then
                Return True
            End If

            Return False
        End Get
End Property

Friend ReadOnly Property IsDropTargetGroupByBandLabel() As Boolean
Get
' True whenever a band has been assigned, regardless of the grid item or location.
Return Not Me.GroupByBand Is Nothing
End Get
End Property

Friend ReadOnly Property IsDropTargetEmptyLevel() As Boolean
Get
' True when no grid item is set, which includes after DragStrategy.IsLocationValid clears GridItem
' on a failed check.
Return Me.m_gridItem Is Nothing
End Get
End Property

#End Region

End Class 'DropLocationInfo 
