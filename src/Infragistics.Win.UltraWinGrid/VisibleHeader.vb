Option Strict On

Public NotInheritable Class VisibleHeader
	Inherits Infragistics.Shared.SubObjectBase

#Region "Constructor"

       Friend Sub New(ByVal colScrollRegion As ColScrollRegion)
           Me.m_colScrollRegion = colScrollRegion
       End Sub 'New

#End Region 'Constructor

#Region "Methods"

	''' <summary>
	''' The old header is unhooked before the new one is assigned, so a recycled object stops
	''' forwarding notifications from its former header. Passing Nothing detaches it, which is
	''' how the recycling cache uses it, with origin 0.
	''' </summary>
	Friend Sub Initialize(ByVal header As HeaderBase, ByVal origin As Integer)

		If Me.m_header IsNot Nothing Then
			RemoveHandler Me.m_header.SubObjectPropChanged, Me.SubObjectPropChangeHandler
		End If

		' assign the origin and header passed in and sign up for notifications
		'
           Me.m_header = header
           Me.m_origin = origin

		If Me.m_header IsNot Nothing Then
               AddHandler Me.m_header.SubObjectPropChanged, Me.SubObjectPropChangeHandler
		End If
	End Sub 'Initialize

#End Region 'Methods

#Region "Properties"

       ''' <summary>
       ''' The header element
       ''' </summary>
       Public ReadOnly Property Header() As HeaderBase
           Get
               Return Me.m_header
           End Get
       End Property

       ''' <summary>
       ''' Returns the left coordinate of the item
       ''' </summary>
       Public ReadOnly Property Origin() As Integer
           Get
               Return Me.m_origin
           End Get
       End Property

       ''' <summary>
       ''' Returns the width of the item
       ''' </summary>
       Public ReadOnly Property Extent() As Integer
           Get
               ' Valid only while a header is assigned. A recycled object holds Nothing.
               Return Me.m_header.Extent
           End Get
       End Property

#End Region 'Properties

#Region "Implementation"

       ''' <summary>
       ''' Header property changes are forwarded to the owning column scroll region.
       ''' </summary>
       Protected Overrides Sub OnSubObjectPropChanged(ByVal propChange As Infragistics.Shared.PropChangeInfo)
           Me.m_colScrollRegion.OnHeaderPropChange(Me, propChange)
       End Sub 'OnSubObjectPropChanged

#End Region 'Implementation

#Region "Private members"

       Private m_origin As Integer = 0
       Private m_header As HeaderBase = Nothing
       Private m_colScrollRegion As ColScrollRegion = Nothing

#End Region 'Private members

End Class 'VisibleHeader
