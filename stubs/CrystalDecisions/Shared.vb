' Stand-in for CrystalDecisions.Shared and CrystalDecisions.ReportSource of Crystal Reports, a report
' renderer that can't be had here: only the types the program's report classes (cyr*.vb, Cachedcyr*.vb)
' name. ExportFormatType is taken by ReportDocument.ExportToDisk, which writes plain text for any format.
Namespace CrystalDecisions.Shared

Public Interface IParameterField
    ReadOnly Property Name() As String
End Interface

' Named by the cached report classes only (their toolbox bitmap).
Public Class ExportOptions
End Class

Public Class RequestContext
End Class

Public Enum ExportFormatType
    PortableDocFormat = 5
End Enum

End Namespace

Namespace CrystalDecisions.ReportSource

Public Interface ICachedReport
    Property IsCacheable() As Boolean
    Property ShareDBLogonInfo() As Boolean
    Property CacheTimeOut() As TimeSpan
    Function CreateReport() As CrystalDecisions.CrystalReports.Engine.ReportDocument
    Function GetCustomizedCacheKey(ByVal request As CrystalDecisions.Shared.RequestContext) As String
End Interface

Public Class CachedReportConstants
    Public Shared ReadOnly DEFAULT_TIMEOUT As New TimeSpan(0, 10, 0)
End Class

End Namespace
