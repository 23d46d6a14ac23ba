Imports System.Runtime.InteropServices

''' <summary>
''' Used in CloneDefinition method
''' </summary>
Friend Class GroupCloneData
    ' For each group in the layout which needs to be cloned, 
    ' create a GroupCloneData object and store it keyed to 
    ' the original group
    Public posChanged As PosChanged
    Public clonedFromGroup As UltraGridGroup
    Public width As Integer
    Public minWidth As Integer
    Public maxWidth As Integer
    Public visiblePosition As Integer
End Class

''' <summary>
''' Used in CloneDefinition &amp; CopyLayoutToOriginal
''' </summary>
Friend Class PositionInfo
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Short fields: an Integer outside -32768..32767 overflows when converted for VisiblePos
    ''' or Level.
    ''' </summary>
    Private _visiblePos As Short = 0
    Private _level As Short = 0
    Private _group As UltraGridGroup = Nothing

    Public Property Group() As UltraGridGroup
        Set(ByVal value As UltraGridGroup)
            _group = value
        End Set
        Get
            Return _group
        End Get
    End Property

    Public Property VisiblePos() As Short
        Set(ByVal value As Short)
            _visiblePos = value
        End Set
        Get
            Return _visiblePos
        End Get
    End Property

    Public Property Level() As Short
        Set(ByVal value As Short)
            _level = value
        End Set
        Get
            Return _level
        End Get
    End Property
End Class
