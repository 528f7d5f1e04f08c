Imports System.ComponentModel
Imports CrystalDecisions
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports
Imports CrystalDecisions.ReportSource
<ToolboxBitmap(GetType(ExportOptions), "report.bmp")> _
Public Class CachedZimmerliste
    Inherits Component
    Implements ICachedReport


    '----------------------------------
    'das ist die Cachedfassung der Zimmerliste
    'die Cached Reports sollen die serverausnutzung verbessern
    '----------------------------------


    Public Overridable Function CreateReport() As CrystalDecisions.CrystalReports.Engine.ReportDocument Implements CrystalDecisions.ReportSource.ICachedReport.CreateReport
        ' Every call returns a new Zimmerliste that shares this component's Site.
        Dim result As New Zimmerliste()
        result.Site = Me.Site
        Return result
    End Function


    Public Overridable Function GetCustomizedCacheKey(ByVal request As CrystalDecisions.[Shared].RequestContext) As String Implements CrystalDecisions.ReportSource.ICachedReport.GetCustomizedCacheKey
        ' Returning Nothing leaves the default cache key, the report path, in effect.
        Dim key As String = Nothing
        ' The default caching mechanism is to use the report path as the key. 
        ' Add additional keys by concatenating them into a single string.


        Return key
    End Function

    ''' <summary>
    ''' The setter ignores its value, so the report always reports itself as cacheable.
    ''' </summary>
    Public Overridable Property IsCacheable() As Boolean Implements CrystalDecisions.ReportSource.ICachedReport.IsCacheable
        Get
            'Rückgabewert muss True sein 
            Return True
        End Get
        Set(value As Boolean)
        End Set
    End Property

    ''' <summary>
    ''' Always False, and the setter ignores its value, so database logon info is never shared.
    ''' </summary>
    Public Overridable Property ShareDBLogonInfo() As Boolean Implements CrystalDecisions.ReportSource.ICachedReport.ShareDBLogonInfo
        Get
            Return False
        End Get
        Set(value As Boolean)
        End Set
    End Property

    Public Overridable Property CacheTimeOut() As System.TimeSpan Implements CrystalDecisions.ReportSource.ICachedReport.CacheTimeOut
        Get
            ' The setter ignores its value, so the timeout stays at the library's default.
            Return CachedReportConstants.DEFAULT_TIMEOUT
        End Get
        Set(value As System.TimeSpan)
        End Set
    End Property

End Class
