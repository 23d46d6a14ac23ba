' Supplies the Crystal Reports engine with a cached report source for the quick figures report.
' CreateReport builds a new QuickFiguresReport and places it in the same container site as this
' component. Every setting is fixed and each setter discards its value: caching is always on,
' database logon info is never shared, and the timeout is CachedReportConstants.DEFAULT_TIMEOUT.
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared
Imports System.ComponentModel

<ToolboxBitmapAttribute(GetType(ExportOptions), "report.bmp")> _
Public Class CachedQuickFiguresReport
    Inherits Component
    Implements ICachedReport

    Public Property IsCacheable() As Boolean _
      Implements CrystalDecisions.ReportSource.ICachedReport.IsCacheable
        Get
            Return True
        End Get
        Set(ByVal Value As Boolean)
        End Set
    End Property

    Public Property ShareDBLogonInfo() As Boolean Implements CrystalDecisions.ReportSource.ICachedReport.ShareDBLogonInfo
        Get
            Return False
        End Get
        Set(ByVal Value As Boolean)
        End Set
    End Property

    Public Property CacheTimeOut() As TimeSpan Implements CrystalDecisions.ReportSource.ICachedReport.CacheTimeOut
        Get
            Return CachedReportConstants.DEFAULT_TIMEOUT
        End Get
        Set(ByVal Value As TimeSpan)
        End Set
    End Property

    Public Function CreateReport() As ReportDocument Implements CrystalDecisions.ReportSource.ICachedReport.CreateReport
        Dim report As QuickFiguresReport = New QuickFiguresReport
        report.Site = Me.Site
        Return report
    End Function

    ''' <summary>
    ''' Returns Nothing for every request, so this source never supplies its own customized key.
    ''' </summary>
    Public Function GetCustomizedCacheKey(ByVal request As RequestContext) As String Implements CrystalDecisions.ReportSource.ICachedReport.GetCustomizedCacheKey
        Dim key As String = Nothing
        Return key
    End Function
End Class
