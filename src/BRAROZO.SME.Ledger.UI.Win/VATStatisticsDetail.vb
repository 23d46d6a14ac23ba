' Exposes the embedded VATStatisticsDetail.rpt Crystal report as a typed class and adds a
' cached-report component that builds it. Unlike the other VAT reports in this set, the class
' exposes no parameter fields. Its five section properties run Section1 to Section5 at indices 0
' to 4, in order. The cached component returns a fresh report per CreateReport call with the
' component's Site copied on, and keeps fixed cache settings that ignore writes.
Imports System
Imports System.ComponentModel
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared


Public Class VATStatisticsDetail
    Inherits ReportClass

    Public Sub New()
    End Sub

    Public Overrides Property ResourceName() As String
        Get
            ' Fixed resource name, because the setter discards values. It must match the embedded
            ' .rpt file name.
            Return "VATStatisticsDetail.rpt"
        End Get
        Set(ByVal value As String)
            ' 何もしません
        End Set
    End Property

    ''' <summary>
    ''' Hidden from the property grid and from designer serialization, since the section is looked
    ''' up from the loaded layout.
    ''' </summary>
    <BrowsableAttribute(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Section1() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(0)
        End Get
    End Property

    <BrowsableAttribute(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Section2() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(1)
        End Get
    End Property

    <BrowsableAttribute(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Section3() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(2)
        End Get
    End Property

    <BrowsableAttribute(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Section4() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(3)
        End Get
    End Property

    <BrowsableAttribute(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Section5() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            ' Section5 is the last of five sections. Here the name numbering matches the index
            ' plus one, unlike the sibling reports.
            Return Me.ReportDefinition.Sections(4)
        End Get
    End Property

End Class


''' <summary>
''' The toolbox icon comes from the report.bmp resource stored alongside the ExportOptions type.
''' </summary>
<ToolboxBitmap(GetType(ExportOptions), "report.bmp")> _
Public Class CachedVATStatisticsDetail
    Inherits Component
    Implements ICachedReport

    Public Sub New()
    End Sub

    Public Overridable Property IsCacheable() As Boolean Implements ICachedReport.IsCacheable
        Get
            ' Always True. Disabling caching requires an override, because assignments are
            ' ignored.
            Return True
        End Get
        Set
            ' 何もしません
        End Set
    End Property

    Public Overridable Property ShareDBLogonInfo() As Boolean Implements ICachedReport.ShareDBLogonInfo
        Get
            Return False
        End Get
        Set
            ' 何もしません
        End Set
    End Property

    Public Overridable Property CacheTimeOut() As TimeSpan Implements ICachedReport.CacheTimeOut
        Get
            ' Uses the library's default timeout. Setting the property has no effect.
            Return CachedReportConstants.DEFAULT_TIMEOUT
        End Get
        Set
            ' 何もしません
        End Set
    End Property

    Public Overridable Function CreateReport() As ReportDocument Implements ICachedReport.CreateReport
        ' Each call builds a new VATStatisticsDetail instance.
        Dim rpt As New VATStatisticsDetail
        ' Copies this component's Site to the report. It is Nothing when the component is not
        ' sited.
        rpt.Site = Site
        Return rpt
    End Function

    Public Overridable Function GetCustomizedCacheKey(ByVal request As RequestContext) As String Implements ICachedReport.GetCustomizedCacheKey
        ' Returns Nothing, so the cache key does not depend on the request.
        Dim key As String = Nothing
        Return key
    End Function

End Class
