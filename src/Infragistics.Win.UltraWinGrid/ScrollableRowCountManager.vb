#Region "Imports Directives"
Imports System
Imports System.Drawing
Imports Infragistics.Shared
#End Region

''' <summary>
''' Caches how many scroll positions lie under one owner (a row, child band or rows collection)
''' and keeps ancestors' caches in step. It also maps a scroll position to a row and back.
''' </summary>
Public Class ScrollableRowCountManager

    ' Parent manager
    Private _parentManager As ScrollableRowCountManager
    ' Owner
    Private owner As IScrollableRowCountManagerOwner
    ' Expanded
    Private _expanded As Boolean

#Region "Member Variables"
    Private _childScrollableRowCountManagers As Infragistics.Shared.SubObjectsCollectionBase = Nothing

    ' The "cached" total count of all the rows that can be scrolled to at this level.
    Private _scrollableRowCount As Integer = 0

    ' Flag denoting that the current cached total count is no longer valid.
    Private _scrollableRowCountDirty As Boolean = True

    ' Cached local version of BandCardViewVersion in the layout
    Private bandCardViewVersion As Integer = 0

    ''' <summary>
    ''' This is the layout's ScrollableRowCountVersion as of the last recount. When the layout's
    ''' current version differs, ScrollableRowCountDirty reports the cache as stale.
    ''' </summary>
    Private verifiedScrollableRowCountVersion As Integer = -1

#End Region ' Member Variables

#Region "Constructors"

    ' Constructor. It takes the parent ScrollableRowCountManager and its
    ' owner as the parameters.
    Friend Sub New(ByVal parentManager As ScrollableRowCountManager, _
                   ByVal owner As IScrollableRowCountManagerOwner, _
                   ByVal expanded As Boolean)
        Me._parentManager = parentManager
        Me.owner = owner
        Me._expanded = expanded
    End Sub

#End Region ' Constructors

#Region "Public / Internal Methods / Properties"

    Friend Property ParentManager() As ScrollableRowCountManager
        Get
            Return _parentManager
        End Get
        Set(ByVal Value As ScrollableRowCountManager)
            ' Assigning the same parent again is a no-op, so the cache is not dirtied for
            ' nothing. A real change sets only this manager's flag; unlike DirtyRowCount, it
            ' does not notify the owner or any parent.
            If Value Is _parentManager Then
                Return
            End If

            _parentManager = Value

            ' Invalidate the scrollable row count
            _scrollableRowCountDirty = True
        End Set
    End Property

    ' ChildScrollableRowCountManagers
    Friend ReadOnly Property ChildScrollableRowCountManagers() As Infragistics.Shared.SubObjectsCollectionBase
        Get
            Return _childScrollableRowCountManagers
        End Get
    End Property

    ''' <summary>
    ''' The collections are compared by reference. A different collection dirties this level
    ''' and, through DirtyRowCount, every ancestor.
    ''' </summary>
    Friend Sub SetChildScrollableRowCountManagers(ByVal childScrollableRowCountManagers As Infragistics.Shared.SubObjectsCollectionBase)
        If Me._childScrollableRowCountManagers Is childScrollableRowCountManagers Then
            Return
        End If

        Me._childScrollableRowCountManagers = childScrollableRowCountManagers

        ' Invalidate the scrollable row count
        Me.DirtyRowCount()
    End Sub

    ''' <summary>
    ''' Applies a change to this cache and to every ancestor cache, so they stay consistent
    ''' without a full recount. For example, a level going from 3 to 5 passes +2 up, and a
    ''' parent at 10 becomes 12.
    ''' </summary>
    Private Sub AdjustScrollableRowCount(ByVal deltaRows As Integer)
        If deltaRows = 0 Then
            Return
        End If

        ' We do not want to track the card level row here
        If TypeOf owner Is UltraGridRow AndAlso CType(owner, UltraGridRow).IsCard Then
            ' A card owner neither updates its cache nor passes the change up. Parents count
            ' each card as exactly one position, no matter what it contains.
            Return
        End If

        ' Adjust the count.
        _scrollableRowCount += deltaRows

        ' If we have a parent manager then let us pass the adjustment on up.
        If Not _parentManager Is Nothing Then
            _parentManager.AdjustScrollableRowCount(deltaRows)
        End If
    End Sub

    ' Exposes the total count of the rows that can be scrolled to at this level.
    ' and any levels below it.
    Friend ReadOnly Property ScrollableRowCount() As Integer
        Get

            ' A hidden owner reports 0 without recounting, so its dirty flag is left as it
            ' was.
            If Me.Hidden Then Return 0
            ' If the scrollable row count is dirty then update it now.
            If Me.ScrollableRowCountDirty Then

                ' Reset the dirty flag.
                _scrollableRowCountDirty = False

                ' Set the bandCardViewVersion to what is currently in the layout.
                If Me.Layout IsNot Nothing Then
                    ' Recording both layout versions here is what makes
                    ' ScrollableRowCountDirty report this count as current again.
                    bandCardViewVersion = Me.Layout.BandCardViewVersion
                End If

                If Layout IsNot Nothing Then
                    verifiedScrollableRowCountVersion = Layout.ScrollableRowCountVersion
                End If

                ' Compute the new scrollable row count.
                Dim newScrollableRowCount As Integer = 0
                Dim ourOwnerIsACardRow As Boolean = False

                If TypeOf owner Is UltraGridRow Then
                    ourOwnerIsACardRow = CType(owner, UltraGridRow).IsCard

                    ' A row counts one position for itself; child bands and collections add
                    ' nothing for themselves. An expanded row with two visible, childless
                    ' child rows therefore counts 1 + 1 + 1 = 3.
                    newScrollableRowCount += 1
                End If

                ' If we are expanded and we are not a card row then add up
                ' the counts of the children.
                If _expanded AndAlso Not ourOwnerIsACardRow Then

                    Dim childScrollableRowCountManagers As Infragistics.Shared.SubObjectsCollectionBase = Me.ChildScrollableRowCountManagers

                    If Not childScrollableRowCountManagers Is Nothing AndAlso childScrollableRowCountManagers.Count > 0 Then
                        Dim i As Integer
                        Dim childManager As ScrollableRowCountManager

                        For i = 0 To childScrollableRowCountManagers.Count - 1
                            ' Get a ScrollableRowCountManager from the current SubObjectsCollectionBase.
                            childManager = CType(childScrollableRowCountManagers.GetItem(i), IScrollableRowCountManagerOwner).ScrollableRowCountManager

                            If Not childManager Is Nothing AndAlso Not childManager.Hidden Then
                                ' If the child manager represents a row and it is a card then
                                ' increment the count otherwise delegate it to the child manager.
                                If TypeOf childManager.owner Is UltraGridRow AndAlso CType(childManager.owner, UltraGridRow).IsCard Then
                                    ' A card child counts as 1, which matches
                                    ' AdjustScrollableRowCount ignoring card owners.
                                    newScrollableRowCount += 1
                                Else
                                    ' Reading a dirty child recounts it first, and that child
                                    ' pushes its delta up into this cache through
                                    ' AdjustScrollableRowCount. The final adjustment below is
                                    ' taken against the cache as it now stands, so ancestors
                                    ' receive only the remaining difference.
                                    newScrollableRowCount += childManager.ScrollableRowCount
                                End If
                            End If
                        Next i

                    End If

                    ' Count the template add row if it is visible.
                    If TypeOf childScrollableRowCountManagers Is RowsCollection AndAlso _
                        CType(childScrollableRowCountManagers, RowsCollection).IsTemplateAddRowVisible Then
                        ' The template add row is not an item of the collection, so it is
                        ' added as one extra position.
                        newScrollableRowCount += 1
                    End If

                End If

                ' Adjust the row count.
                Me.AdjustScrollableRowCount(newScrollableRowCount - _scrollableRowCount)

            End If

            ' Once the cache is clean, reads are cheap; while it is dirty, every read
            ' recounts.
            Return _scrollableRowCount

        End Get

    End Property

    ' Invalidate the cached total scrollable row count.
    Friend Sub DirtyRowCount()
        ' Marks this level and every ancestor dirty and notifies each owner. The whole chain
        ' is walked even when a level is already dirty, and the owner must not be Nothing.
        _scrollableRowCountDirty = True
        owner.OnRowCountDirtied()

        If Not _parentManager Is Nothing Then
            Me.ParentManager.DirtyRowCount()
        End If
    End Sub

    ' Is this row hidden?
    Friend ReadOnly Property Hidden() As Boolean
        Get

            ' Only a row owner can be hidden. Bands and collections are never hidden here.
            Return Me.owner IsNot Nothing AndAlso TypeOf Me.owner Is UltraGridRow AndAlso CType(Me.owner, UltraGridRow).HiddenInternal

        End Get
    End Property

    ' Exposes whether or not this row is expanded
    Friend Property Expanded() As Boolean
        Get
            Return _expanded
        End Get
        Set(ByVal Value As Boolean)
            If Value = _expanded Then
                Return
            End If

            _expanded = Value

            If Me._expanded Then
                Me._expanded = True

            End If

            ' Expanding or collapsing changes whether the children are counted, so the cached
            ' count for this level and its ancestors is no longer valid.
            Me.DirtyRowCount()

            If Not Me.ParentManager Is Nothing Then
                Me.ParentManager.DirtyRowCount()
            End If
        End Set
    End Property

    ' Returns the "scroll position" of this level - defined as number that reflect
    ' the number of rows that come before this manager. Thus all its siblings 
    ' and any rows preceded by its siblings parents' and their parents
    ' parents, etc.
    Friend Function GetScrollPosition() As Integer
        ' The root sits at position 0. Every other position is the local offset among its
        ' siblings plus the parent's position.
        If ParentManager Is Nothing Then
            Return 0
        End If

        ' Local position starts at 0 (itself).
        Dim localPosition As Integer = 0

        ' If we are a card then we need to add 1 unless we are hidden
        If TypeOf owner Is UltraGridRow AndAlso CType(owner, UltraGridRow).IsCard Then

            ' A card is placed one past its parent's position, and its siblings are not added.
            If Not Me.Hidden Then
                localPosition += 1
            End If

        Else
            ' Add the counts of our ascendants.
            Dim ascendants As Infragistics.Shared.SubObjectsCollectionBase = ParentManager.ChildScrollableRowCountManagers

            If Not ascendants Is Nothing Then
                Dim processScrollableRowCountManagers As Boolean = True

                ' Add 1 for the template add row if this collection has one
                ' at the top.
                If TypeOf ascendants Is RowsCollection AndAlso TemplateAddRowLocation.Top = DirectCast(ascendants, RowsCollection).TemplateRowLocationResolved Then
                    ' A template add row at the top takes the first slot of the collection.
                    Dim templateAddRow As UltraGridRow = CType(ascendants, RowsCollection).TemplateAddRow

                    If Not Object.ReferenceEquals(owner, templateAddRow) Then
                        ' If we are not the template add row then we need to add 1
                        localPosition += 1
                    Else
                        ' The top template add row is itself at local position 0, so no
                        ' sibling counts follow it.
                        processScrollableRowCountManagers = False
                    End If
                End If

                If processScrollableRowCountManagers Then
                    Dim i As Integer
                    Dim childOfCurrentCollection As IScrollableRowCountManagerOwner
                    For i = 0 To ascendants.Count - 1
                        ' We should get the children at the parent level and iterate
                        ' through them until we have calculated the scroll position

                        childOfCurrentCollection = CType(ascendants.GetItem(i), IScrollableRowCountManagerOwner)

                        ' Only the siblings before the owner are summed. With a top template
                        ' row and two earlier siblings counting 1 and 3, the local position is
                        ' 1 + 1 + 3 = 5.
                        If Object.ReferenceEquals(childOfCurrentCollection, owner) Then
                            ' If the owner object matches the object we are currently testing, then we
                            ' are done here. A child band owner adds one for itself.
                            If TypeOf owner Is UltraGridChildBand Then
                                localPosition += 1
                            End If

                            processScrollableRowCountManagers = False

                            Exit For
                        End If


                        Dim ascendantScrollManager As ScrollableRowCountManager = CType(ascendants.GetItem(i), IScrollableRowCountManagerOwner).ScrollableRowCountManager

                        If Not ascendantScrollManager Is Nothing Then
                            ' Each earlier sibling contributes its whole count, and a hidden
                            ' sibling contributes 0.
                            localPosition += ascendantScrollManager.ScrollableRowCount
                        End If
                    Next i
                End If

                ' Add 1 for the template add row if this collection has one
                ' at the bottom.
                If processScrollableRowCountManagers AndAlso TypeOf ascendants Is RowsCollection AndAlso TemplateAddRowLocation.Bottom = DirectCast(ascendants, RowsCollection).TemplateRowLocationResolved Then
                    ' This is reached only when the owner was not found among the items,
                    ' because items found in the loop all lie above the bottom template row.
                    Dim templateAddRow As UltraGridRow = CType(ascendants, RowsCollection).TemplateAddRow

                    If Not Object.ReferenceEquals(owner, templateAddRow) Then
                        ' If we are not the template add row then we need to add 1
                        localPosition += 1
                    End If
                End If

            End If
        End If

        ' Add the local position to the scroll position of our parent.
        Return localPosition + ParentManager.GetScrollPosition()
    End Function

    ''' <summary>
    ''' Walks down the tree, using up positions as it goes; relative position 0 is the owning
    ''' row itself. Returns Nothing when the owner is hidden, and does not search inside a card
    ''' owner's children.
    ''' </summary>
    Friend Function GetRowAtScrollPosition(ByVal scrollPosition As Integer) As UltraGridRow
        Dim ourOwnerIsACardRow As Boolean = False

        If Me.Hidden Then Return Nothing

        ' If this manager owns a row then let us see if the scroll count refers to it.
        If TypeOf owner Is UltraGridRow Then

            If 0 = scrollPosition Then
                Return TryCast(owner, UltraGridRow)
            End If

            ' Account for the manager's owner row.
            scrollPosition -= 1

            ourOwnerIsACardRow = CType(owner, UltraGridRow).IsCard


        End If

        Dim childCollection As Infragistics.Shared.SubObjectsCollectionBase = Me.ChildScrollableRowCountManagers

        If Not childCollection Is Nothing AndAlso Not ourOwnerIsACardRow Then

            ' The owner of the child scroll count manager and the child scroll count manager itself.
            Dim ownerObject As IScrollableRowCountManagerOwner = Nothing
            Dim childScrollManager As ScrollableRowCountManager = Nothing

            ' Stores the scrollable row count of a scroll manager or what not.
            Dim count As Integer

            ' Boolean indicating whether the owner at the specified scroll position has been found or not.
            ' This is set to False as soon as the scroll owner is found.
            Dim continueToProcessingChildren As Boolean = True

            ' Account for a template add row at the top.
            If scrollPosition >= 0 AndAlso _
                TypeOf childCollection Is RowsCollection AndAlso TemplateAddRowLocation.Top = CType(childCollection, RowsCollection).TemplateRowLocationResolved Then

                ownerObject = (TryCast(childCollection, RowsCollection)).TemplateAddRow
                childScrollManager = ownerObject.ScrollableRowCountManager

                ' Position 0 falls on the top template add row. The row is returned below
                ' because it is a row at relative position 0.
                If 0 < scrollPosition Then
                    scrollPosition -= 1
                ElseIf 0 = scrollPosition Then
                    continueToProcessingChildren = False
                End If
            End If

            If continueToProcessingChildren Then

                Dim childCount As Integer = childCollection.Count
                Dim i As Integer = 0

                While i < childCount
                    ownerObject = TryCast(childCollection.GetItem(i), IScrollableRowCountManagerOwner)
                    childScrollManager = If(ownerObject Is Nothing, Nothing, ownerObject.ScrollableRowCountManager)

                    If Not childScrollManager Is Nothing AndAlso Not childScrollManager.Hidden Then
                        ' A card uses up one position, the same as it counts in
                        ' ScrollableRowCount.
                        If TypeOf ownerObject Is UltraGridRow AndAlso CType(ownerObject, UltraGridRow).IsCard Then
                            count = 1
                        Else
                            count = childScrollManager.ScrollableRowCount
                        End If
                    Else
                        count = 0
                    End If

                    ' A child with no positions is never returned.
                    If count = 0 Then
                        ownerObject = Nothing
                    End If

                    ' The target lies inside this child, and scrollPosition is now relative to
                    ' it. For example, with 4 remaining and child counts of 2 and 3, the first
                    ' child uses 2, and the second is searched at position 2.
                    If count > scrollPosition Then
                        continueToProcessingChildren = False
                        Exit While
                    End If

                    scrollPosition -= count

                    i += 1
                End While
            End If

            If continueToProcessingChildren AndAlso scrollPosition >= 0 AndAlso _
                TypeOf childCollection Is RowsCollection AndAlso TemplateAddRowLocation.Bottom = CType(childCollection, RowsCollection).TemplateRowLocationResolved Then

                ' The bottom template add row is considered only when no child took the
                ' position.
                ownerObject = (TryCast(childCollection, RowsCollection)).TemplateAddRow
                childScrollManager = ownerObject.ScrollableRowCountManager

                ' Account for a template add row at the bottom.
                If 0 < scrollPosition Then
                    scrollPosition -= 1
                End If

            End If

            ' The child scroll row count manager will return a row here, or this scroll row count
            ' manager owns the row with this scroll position - depending on whether this manager
            ' represents the row this scroll count refers to, or whether it is a parent of an
            ' object which represents this scroll position.
            If Not ownerObject Is Nothing AndAlso Not childScrollManager Is Nothing Then

                ' A row at relative position 0 is returned directly. Otherwise the search
                ' recurses, and the child subtracts one for its own row again.
                If TypeOf ownerObject Is UltraGridRow AndAlso 0 = scrollPosition Then
                    Return TryCast(ownerObject, UltraGridRow)

                Else
                    Return ownerObject.ScrollableRowCountManager.GetRowAtScrollPosition(scrollPosition)

                End If

            End If
        End If

        Return Nothing

    End Function

    ''' <summary>
    ''' The cache is stale if the flag is set, or if either layout version has changed since the
    ''' last recount. Bumping a version on the layout therefore invalidates every manager
    ''' without visiting any of them.
    ''' </summary>
    Friend ReadOnly Property ScrollableRowCountDirty() As Boolean
        Get
            If _scrollableRowCountDirty Then
                Return True
            End If
            If Not Me.Layout Is Nothing AndAlso verifiedScrollableRowCountVersion <> Me.Layout.ScrollableRowCountVersion Then
                Return True
            End If

            Return Not Me.Layout Is Nothing AndAlso Not (Me.Layout.BandCardViewVersion = bandCardViewVersion)

        End Get
    End Property

#End Region ' Public / Internal Methods / Properties

#Region "Private Methods / Properties"

    Private ReadOnly Property Layout() As UltraGridLayout
        Get
            ' With no owner there is no layout, and both version checks are skipped.
            If Not owner Is Nothing Then
                Return owner.Layout
            End If

            Return Nothing
        End Get
    End Property

#End Region ' Private Methods / Properties

End Class ' ScrollableRowCountManager
