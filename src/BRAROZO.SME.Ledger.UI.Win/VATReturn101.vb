' Wraps the embedded VATReturn101.rpt Crystal report in a typed class and pairs it with a
' component that a cached report source can use to build instances. VATReturn101 maps named
' properties onto positions in the section and parameter collections that ReportClass loads from
' the resource. CachedVATReturn101 implements ICachedReport with fixed settings. Its CreateReport
' hands out a fresh VATReturn101 that carries the component's Site. The cache policy comes from
' getters whose setters ignore every write, so changing that policy requires overriding the
' Overridable members.
Imports System
Imports System.ComponentModel
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared


Public Class VATReturn101
    Inherits ReportClass

    Public Sub New()
    End Sub

    Public Overrides Property ResourceName() As String
        Get
            ' Writes to ResourceName are dropped, so the report always loads from this exact
            ' resource name.
            Return "VATReturn101.rpt"
        End Get
        Set(ByVal value As String)
            ' 何もしません
        End Set
    End Property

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
    Public ReadOnly Property Section6() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            ' Section6 and Section8 occupy indices 2 and 3. As a result, Section5 ends up at index
            ' 6, the last of seven sections, and the numbers in the names are not positions.
            Return Me.ReportDefinition.Sections(2)
        End Get
    End Property

    <BrowsableAttribute(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Section8() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(3)
        End Get
    End Property

    <BrowsableAttribute(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Section3() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(4)
        End Get
    End Property

    <BrowsableAttribute(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Section4() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(5)
        End Get
    End Property

    <BrowsableAttribute(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Section5() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Return Me.ReportDefinition.Sections(6)
        End Get
    End Property

    <BrowsableAttribute(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Parameter_pfCompanyName() As CrystalDecisions.Shared.IParameterField
        Get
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
            ' This layout orders its parameters differently from VATReturn100. pfPrintDate and
            ' pfMode come at 2 and 3, and the range parameters follow at 4 to 6. For example,
            ' pfRangeType is index 4 here but index 2 in VATReturn100.
            Return Me.DataDefinition.ParameterFields(2)
        End Get
    End Property

    <BrowsableAttribute(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Parameter_pfMode() As CrystalDecisions.Shared.IParameterField
        Get
            Return Me.DataDefinition.ParameterFields(3)
        End Get
    End Property

    <BrowsableAttribute(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Parameter_pfRangeType() As CrystalDecisions.Shared.IParameterField
        Get
            ' The range parameters fill the last three slots (4, 5, 6). Any parameter added ahead
            ' of them in the .rpt file would shift all three.
            Return Me.DataDefinition.ParameterFields(4)
        End Get
    End Property

    <BrowsableAttribute(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Parameter_pfRangeStart() As CrystalDecisions.Shared.IParameterField
        Get
            Return Me.DataDefinition.ParameterFields(5)
        End Get
    End Property

    <BrowsableAttribute(False), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Parameter_pfRangeEnd() As CrystalDecisions.Shared.IParameterField
        Get
            Return Me.DataDefinition.ParameterFields(6)
        End Get
    End Property

End Class


''' <summary>
''' ToolboxBitmap takes the report.bmp icon stored alongside the ExportOptions type, giving this
''' component a report icon in the designer toolbox.
''' </summary>
<ToolboxBitmap(GetType(ExportOptions), "report.bmp")> _
Public Class CachedVATReturn101
    Inherits Component
    Implements ICachedReport

    Public Sub New()
    End Sub

    Public Overridable Property IsCacheable() As Boolean Implements ICachedReport.IsCacheable
        Get
            ' Always True, and the setter ignores assignments. Only an override of this
            ' Overridable property can turn caching off.
            Return True
        End Get
        Set
            ' 何もしません
        End Set
    End Property

    Public Overridable Property ShareDBLogonInfo() As Boolean Implements ICachedReport.ShareDBLogonInfo
        Get
            ' Fixed at False, so cached instances of this report do not share database logon
            ' information.
            Return False
        End Get
        Set
            ' 何もしません
        End Set
    End Property

    Public Overridable Property CacheTimeOut() As TimeSpan Implements ICachedReport.CacheTimeOut
        Get
            ' Uses the library's default timeout constant. Because assignments are discarded, a
            ' different timeout needs an override of this getter.
            Return CachedReportConstants.DEFAULT_TIMEOUT
        End Get
        Set
            ' 何もしません
        End Set
    End Property

    Public Overridable Function CreateReport() As ReportDocument Implements ICachedReport.CreateReport
        ' Each call builds a new VATReturn101 rather than returning a shared instance.
        Dim rpt As New VATReturn101
        ' Copying Site gives the report the same designer or container context as this component.
        ' When the component is not sited, Site is Nothing and the report stays unsited too.
        rpt.Site = Site
        Return rpt
    End Function

    Public Overridable Function GetCustomizedCacheKey(ByVal request As RequestContext) As String Implements ICachedReport.GetCustomizedCacheKey
        ' Returns Nothing, so no request-specific key is supplied and the RequestContext argument
        ' is never read.
        Dim key As String = Nothing
        Return key
    End Function

End Class
