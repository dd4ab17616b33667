' Stand-in for the Crystal Reports engine: writes the report's title and rows as a PDF with PdfSharpCore.
' CrystalDecisions.ReportSource: the cached-report contract the report's designer file implements.

Imports CrystalDecisions.CrystalReports.Engine

Namespace CrystalDecisions.ReportSource

    ''' <summary>A report source that a report cache can create, keep and expire.</summary>
    Public Interface ICachedReport
        Property IsCacheable As Boolean
        Property ShareDBLogonInfo As Boolean
        Property CacheTimeOut As TimeSpan
        Function CreateReport() As ReportDocument
        Function GetCustomizedCacheKey(request As RequestContext) As String
    End Interface

    Public NotInheritable Class CachedReportConstants
        Private Sub New()
        End Sub

        ''' <summary>How long a cached report is kept when the report sets no time of its own.</summary>
        Public Shared ReadOnly DEFAULT_TIMEOUT As TimeSpan = TimeSpan.FromHours(6)
    End Class

    ''' <summary>The request a cache key is asked for. Nothing in the module reads it.</summary>
    Public Class RequestContext
    End Class

End Namespace
