' Wraps the CustomerList report in a component that a report cache can use through ICachedReport.
' Its settings are fixed: the getters return constants and the setters ignore their values, so the
' report is always cacheable, never shares database logon info and uses the default timeout.
' CreateReport builds a fresh report on each call and hands it this component's Site.
Imports System.ComponentModel
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared
<System.Drawing.ToolboxBitmapAttribute(GetType(CrystalDecisions.Shared.ExportOptions), "report.bmp")>  _
Public Class CachedCustomerList
    Inherits Component 
    Implements ICachedReport
Public Overridable Property IsCacheable() As Boolean Implements ICachedReport.IsCacheable
    Get
        Return True
    End Get
    Set (ByVal Value As Boolean)
        'Do nothing
    End Set
End Property

Public Overridable Property ShareDBLogonInfo() As Boolean Implements ICachedReport.ShareDBLogonInfo
    Get
        Return False
    End Get
    Set (ByVal Value As Boolean)
        'Do nothing
    End Set
End Property

Public Overridable Property CacheTimeOut() As TimeSpan Implements ICachedReport.CacheTimeOut
    Get
        Return CachedReportConstants.DEFAULT_TIMEOUT
    End Get
    Set (ByVal Value As TimeSpan)
        'Do nothing
    End Set
End Property

Public Overridable Function CreateReport() As ReportDocument Implements ICachedReport.CreateReport
    Dim rpt As CustomerList = New CustomerList
    rpt.Site = Site
    CreateReport = rpt
End Function

Public Overridable Function GetCustomizedCacheKey(ByVal request As RequestContext) As String Implements ICachedReport.GetCustomizedCacheKey
    ' The key stays Nothing for every request, so no customized per-request cache key is supplied.
    Dim key As String = Nothing
    GetCustomizedCacheKey = key
End Function

End Class
