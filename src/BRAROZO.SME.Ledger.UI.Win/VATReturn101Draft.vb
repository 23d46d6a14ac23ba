' Exposes the embedded VATReturn101Draft.rpt Crystal report as a typed class and adds a component
' that builds it for a cached report source. The report class maps named properties to positions
' in the section and parameter collections loaded by ReportClass. It declares only four
' parameters, none of them for a range. The cached component returns a new report per CreateReport
' call, copies its own Site onto it, and keeps its cache settings fixed because every setter
' ignores writes.
Imports System
Imports System.ComponentModel
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared


Public Class VATReturn101Draft
    Inherits ReportClass

    Public Sub New()
    End Sub

    Public Overrides Property ResourceName() As String
        Get
            ' Fixed resource name, because the setter drops any value. It must match the embedded
            ' .rpt file name for the layout to load.
            Return "VATReturn101Draft.rpt"
        End Get
        Set(ByVal value As String)
            ' 何もしません
        End Set
    End Property

    ''' <summary>
    ''' Hidden from the property grid and from designer serialization, because the value is looked
    ''' up from the loaded layout each time rather than stored.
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
            ' As in VATReturn100, Section8 is at index 2, between Section2 and Section3. Property
            ' names do not reflect index order.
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
    Public ReadOnly Property Section4() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(4)
        End Get
    End Property

    <BrowsableAttribute(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Section5() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            ' Section5 is the last of six sections, at index 5.
            Return Me.ReportDefinition.Sections(5)
        End Get
    End Property

    <BrowsableAttribute(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Parameter_pfCompanyName() As CrystalDecisions.Shared.IParameterField
        Get
            ' Indices 0 to 3 here hold the same names as indices 0 to 3 in VATReturn101: company
            ' name, title, print date and mode. Unlike VATReturn101, this layout has no range
            ' parameters, so code that sets pfRangeStart there has no counterpart here.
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
    Public ReadOnly Property Parameter_pfPrintDate() As CrystalDecisions.Shared.IParameterField
        Get
            Return Me.DataDefinition.ParameterFields(2)
        End Get
    End Property

    <BrowsableAttribute(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Parameter_pfMode() As CrystalDecisions.Shared.IParameterField
        Get
            ' pfMode at index 3 is the last parameter. Any parameter added before it in the layout
            ' shifts this index.
            Return Me.DataDefinition.ParameterFields(3)
        End Get
    End Property

End Class


''' <summary>
''' The toolbox icon comes from the report.bmp resource stored alongside the ExportOptions type.
''' </summary>
<ToolboxBitmap(GetType(ExportOptions), "report.bmp")> _
Public Class CachedVATReturn101Draft
    Inherits Component
    Implements ICachedReport

    Public Sub New()
    End Sub

    Public Overridable Property IsCacheable() As Boolean Implements ICachedReport.IsCacheable
        Get
            ' Always True. Writes are discarded, so only an override can make this report
            ' non-cacheable.
            Return True
        End Get
        Set
            ' 何もしません
        End Set
    End Property

    Public Overridable Property ShareDBLogonInfo() As Boolean Implements ICachedReport.ShareDBLogonInfo
        Get
            ' Fixed at False, so database logon information is not shared between cached
            ' instances.
            Return False
        End Get
        Set
            ' 何もしません
        End Set
    End Property

    Public Overridable Property CacheTimeOut() As TimeSpan Implements ICachedReport.CacheTimeOut
        Get
            ' Returns the library's default timeout. Setting the property has no effect.
            Return CachedReportConstants.DEFAULT_TIMEOUT
        End Get
        Set
            ' 何もしません
        End Set
    End Property

    Public Overridable Function CreateReport() As ReportDocument Implements ICachedReport.CreateReport
        ' Each call builds a separate VATReturn101Draft instance.
        Dim rpt As New VATReturn101Draft
        ' Passes this component's Site on to the report. If the component is unsited, the report
        ' receives Nothing.
        rpt.Site = Site
        Return rpt
    End Function

    Public Overridable Function GetCustomizedCacheKey(ByVal request As RequestContext) As String Implements ICachedReport.GetCustomizedCacheKey
        ' Returns Nothing, so the request is not used to vary the cache key.
        Dim key As String = Nothing
        Return key
    End Function

End Class
