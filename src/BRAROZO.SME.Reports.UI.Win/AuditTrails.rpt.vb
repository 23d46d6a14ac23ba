' Strongly typed wrapper for the Crystal Reports layout embedded as AuditTrails.rpt, plus a
' cacheable component that creates it. AuditTrails names the embedded resource through
' ResourceName and exposes the layout's five sections by position. CachedAuditTrails implements
' ICachedReport with fixed answers: always cacheable, no shared database logon, and the default
' timeout. It builds a new AuditTrails on each CreateReport call.
Imports System
Imports System.ComponentModel
Imports System.Drawing.Design
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared

Public Class AuditTrails
    Inherits ReportClass
    
    ''' <summary>
    ''' ReportClass uses this name to find the embedded layout. The getter always returns the same
    ''' name, and assignments are ignored.
    ''' </summary>
    Public Overrides Property ResourceName() As String
        Get
            Return "AuditTrails.rpt"
        End Get
        Set
            ' Do nothing
        End Set
    End Property
    
    ''' <summary>
    ''' The section properties index ReportDefinition.Sections by position, so Section1 to Section5
    ''' map to indexes 0 to 4 and would return different sections if the layout's sections were
    ''' reordered. They are hidden from the designer and the property grid.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)>  _
    Public ReadOnly Property Section1() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(0)
        End Get
    End Property
    
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)>  _
    Public ReadOnly Property Section2() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(1)
        End Get
    End Property
    
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)>  _
    Public ReadOnly Property Section3() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(2)
        End Get
    End Property
    
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)>  _
    Public ReadOnly Property Section4() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(3)
        End Get
    End Property
    
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)>  _
    Public ReadOnly Property Section5() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(4)
        End Get
    End Property
End Class

<ToolboxBitmap(GetType(CrystalDecisions.Shared.ExportOptions), "report.bmp")> _
Public Class CachedAuditTrails
    Inherits Component
    Implements ICachedReport
    
    ''' <summary>
    ''' The setters of these three properties discard the value, so each always reports the same
    ''' fixed answer.
    ''' </summary>
    Public Overridable Property IsCacheable() As Boolean Implements ICachedReport.IsCacheable
        Get
            Return true
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property
    
    Public Overridable Property ShareDBLogonInfo() As Boolean Implements ICachedReport.ShareDBLogonInfo
        Get
            Return false
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property
    
    Public Overridable Property CacheTimeOut() As TimeSpan Implements ICachedReport.CacheTimeOut
        Get
            Return CachedReportConstants.DEFAULT_TIMEOUT
        End Get
        Set(ByVal value As TimeSpan)
        End Set
    End Property
    
    ''' <summary>
    ''' Returns a fresh instance on every call and passes on this component's Site, so the report
    ''' shares the component's container.
    ''' </summary>
    Public Overridable Function CreateReport() As ReportDocument Implements ICachedReport.CreateReport
        Dim rpt As AuditTrails = New AuditTrails
        rpt.Site = Me.Site
        Return rpt
    End Function
    
    Public Overridable Function GetCustomizedCacheKey(ByVal request As RequestContext) As String Implements ICachedReport.GetCustomizedCacheKey
        '
        ' The key returned by this method will be used by the
        ' ReportClientDocument object to customize the key used
        ' when caching/retrieving this report instance from the
        ' server-side cache.
        '
        ' To customize the behavior, supply your own implementation
        ' of this method.
        '
        ' The default implementation provided by Crystal Decisions
        ' returns Nothing, which tells the ReportClientDocument
        ' to use its default caching behavior.
        '
        Return Nothing
    End Function
End Class
