''' <summary>
''' Carries the state of one appearance resolution: the type whose appearance is being resolved,
''' flags describing the element (selected, active, in edit, fixed and so on), and UnresolvedProps,
''' the appearance bits still to be filled. The constructor sets UnresolvedProps to the requested
''' bits and clears every flag. The print manager first merges an appearance into the data, then has
''' the layout resolve the bits that remain, with border colour masked out.
''' </summary>
Friend Structure ResolveAppearanceContext
    Private _objectType As System.Type
    Public IsAlternate As Boolean
    Public IsSelected As Boolean
    Public IsActiveRow As Boolean
    Public IsActiveCell As Boolean
    Public IsCaption As Boolean
    Public IsCard As Boolean
    Public IsInEdit As Boolean
    Public IsRowSelector As Boolean
    Public IsCellOnly As Boolean
    Public IsRowPreview As Boolean
    Public IsGroupByColumn As Boolean
    Public IsGroupByColumnHeader As Boolean
    Public IsFixedHeader As Boolean
    Public IsFixedColumn As Boolean
    Public UnresolvedProps As AppearancePropFlags

    Public Sub New(ByVal objectType As System.Type, ByVal requestedProps As AppearancePropFlags)
        Me._objectType = objectType
        Me.UnresolvedProps = requestedProps
        Me.IsAlternate = False
        Me.IsSelected = False
        Me.IsActiveRow = False
        Me.IsActiveCell = False
        Me.IsCaption = False
        Me.IsCard = False
        Me.IsInEdit = False
        Me.IsRowSelector = False
        Me.IsCellOnly = False
        Me.IsRowPreview = False
        Me.IsGroupByColumn = False
        Me.IsGroupByColumnHeader = False
        Me.IsFixedColumn = False
        Me.IsFixedHeader = False
    End Sub

    Public ReadOnly Property ObjectType() As System.Type
        Get
            Return Me._objectType
        End Get
    End Property
End Structure
