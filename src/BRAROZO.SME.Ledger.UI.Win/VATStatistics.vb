' Exposes the embedded VATStatistics.rpt Crystal report as a typed class and pairs it with a
' cached-report component that builds it. The report class turns named properties into positional
' lookups on the eight sections and seven parameter fields that ReportClass loads from the
' resource. The parameters follow the same order as VATReturn100. The cached component creates a
' new report on each CreateReport call and hands it the component's Site. It reports fixed cache
' settings, and its setters discard assignments.
Imports System
Imports System.ComponentModel
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared


Public Class VATStatistics
    Inherits ReportClass

    Public Sub New()
    End Sub

    Public Overrides Property ResourceName() As String
        Get
            ' The setter ignores values, so the report always loads from this resource name. This
            ' string must match the embedded .rpt file name.
            Return "VATStatistics.rpt"
        End Get
        Set(ByVal value As String)
            ' 何もしません
        End Set
    End Property

    ''' <summary>
    ''' Hidden from the property grid and from designer serialization, since the section is read
    ''' from the layout rather than held in a field.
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
    Public ReadOnly Property Section8() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            ' Section8 is at index 2, so property-name numbers are not indices.
            Return Me.ReportDefinition.Sections(2)
        End Get
    End Property

    <BrowsableAttribute(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Section3() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(3)
        End Get
    End Property

    <BrowsableAttribute(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Section11() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            ' Section11 and Section12 sit at indices 4 and 5, between Section3 and Section4. A
            ' lookup that assumes numeric order would pick the wrong section.
            Return Me.ReportDefinition.Sections(4)
        End Get
    End Property

    <BrowsableAttribute(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Section12() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(5)
        End Get
    End Property

    <BrowsableAttribute(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Section4() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(6)
        End Get
    End Property

    <BrowsableAttribute(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Section5() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            ' Section5 is the last of eight sections, at index 7. Adding a section anywhere before
            ' it in the layout shifts this index.
            Return Me.ReportDefinition.Sections(7)
        End Get
    End Property

    <BrowsableAttribute(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Parameter_pfCompanyName() As CrystalDecisions.Shared.IParameterField
        Get
            ' Parameter positions match VATReturn100, with pfRangeType at 2 and pfPrintDate at 5.
            ' They do not match VATReturn101, where those names sit at 4 and 2. Index-based
            ' parameter code written for VATReturn101 would fill the wrong fields here.
            Return Me.DataDefinition.ParameterFields(0)
        End Get
    End Property

    <BrowsableAttribute(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Parameter_pfTitle() As CrystalDecisions.Shared.IParameterField
        Get
            Return Me.DataDefinition.ParameterFields(1)
        End Get
    End Property

    <BrowsableAttribute(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Parameter_pfRangeType() As CrystalDecisions.Shared.IParameterField
        Get
            Return Me.DataDefinition.ParameterFields(2)
        End Get
    End Property

    <BrowsableAttribute(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Parameter_pfRangeStart() As CrystalDecisions.Shared.IParameterField
        Get
            ' pfRangeStart and pfRangeEnd are adjacent at indices 3 and 4, directly after
            ' pfRangeType.
            Return Me.DataDefinition.ParameterFields(3)
        End Get
    End Property

    <BrowsableAttribute(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Parameter_pfRangeEnd() As CrystalDecisions.Shared.IParameterField
        Get
            Return Me.DataDefinition.ParameterFields(4)
        End Get
    End Property

    <BrowsableAttribute(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Parameter_pfPrintDate() As CrystalDecisions.Shared.IParameterField
        Get
            Return Me.DataDefinition.ParameterFields(5)
        End Get
    End Property

    <BrowsableAttribute(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Parameter_pfMode() As CrystalDecisions.Shared.IParameterField
        Get
            ' pfMode is the seventh and last parameter, at index 6.
            Return Me.DataDefinition.ParameterFields(6)
        End Get
    End Property

End Class


''' <summary>
''' Gives the component the report.bmp toolbox icon stored alongside the ExportOptions type.
''' </summary>
<ToolboxBitmap(GetType(ExportOptions), "report.bmp")> _
Public Class CachedVATStatistics
    Inherits Component
    Implements ICachedReport

    Public Sub New()
    End Sub

    Public Overridable Property IsCacheable() As Boolean Implements ICachedReport.IsCacheable
        Get
            ' Always True. Because the setter is empty, only an override can disable caching.
            Return True
        End Get
        Set
            ' 何もしません
        End Set
    End Property

    Public Overridable Property ShareDBLogonInfo() As Boolean Implements ICachedReport.ShareDBLogonInfo
        Get
            ' Fixed at False, so cached VATStatistics instances do not share database logon
            ' information.
            Return False
        End Get
        Set
            ' 何もしません
        End Set
    End Property

    Public Overridable Property CacheTimeOut() As TimeSpan Implements ICachedReport.CacheTimeOut
        Get
            ' The library's default timeout constant is used unconditionally, and assignments are
            ' dropped.
            Return CachedReportConstants.DEFAULT_TIMEOUT
        End Get
        Set
            ' 何もしません
        End Set
    End Property

    Public Overridable Function CreateReport() As ReportDocument Implements ICachedReport.CreateReport
        ' A new VATStatistics is created per call, never reused from a field.
        Dim rpt As New VATStatistics
        ' Propagates this component's designer or container Site to the report. An unsited
        ' component passes Nothing.
        rpt.Site = Site
        Return rpt
    End Function

    Public Overridable Function GetCustomizedCacheKey(ByVal request As RequestContext) As String Implements ICachedReport.GetCustomizedCacheKey
        ' Returns Nothing, so no custom key is built and the request argument is ignored.
        Dim key As String = Nothing
        Return key
    End Function

End Class
