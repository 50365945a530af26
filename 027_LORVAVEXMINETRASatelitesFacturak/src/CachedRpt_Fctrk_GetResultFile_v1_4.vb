Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports System.ComponentModel
Imports System.Drawing

''' <summary>
''' Wraps Rpt_Fctrk_GetResultFile_v1_4 so a ReportSource can create and cache it. Every setting
''' below is fixed and its setter discards the value.
''' </summary>
<ToolboxBitmap(GetType(ExportOptions), "report.bmp")> _
Public Class CachedRpt_Fctrk_GetResultFile_v1_4
    Inherits System.ComponentModel.Component
    Implements CrystalDecisions.ReportSource.ICachedReport

    ''' <summary>
    ''' Builds a new document on each call; reuse between requests comes only from the ReportSource
    ''' cache.
    ''' </summary>
    Public Overridable Function CreateReport() As CrystalDecisions.CrystalReports.Engine.ReportDocument Implements CrystalDecisions.ReportSource.ICachedReport.CreateReport
        Dim rptDoc As New Rpt_Fctrk_GetResultFile_v1_4
        ' Puts the report in the same container as this component.
        rptDoc.Site = Me.Site

        Return rptDoc
    End Function

    Public Overridable Function GetCustomizedCacheKey(ByVal request As RequestContext) As String Implements CrystalDecisions.ReportSource.ICachedReport.GetCustomizedCacheKey
        'This method is called on every request for a report by the ReportSource,  regardless of the cache timeout set 
        'for this report.  Returning null indicates that the ReportSourc should look up this report in the cache. Returning
        'a non-null value is considered to be the "cache key" to be used when looking up thie item in the cache.
        'One can consider using this as the "key" in the RequestContext.RefCustomObj property which can be used to cache any 
        'object within the ReportSource object.
        Return Nothing
    End Function

    Public Overridable Property IsCacheable() As Boolean Implements CrystalDecisions.ReportSource.ICachedReport.IsCacheable
        Get
            Return True
        End Get
        Set(ByVal Value As Boolean)
            ' Do nothing
        End Set
    End Property

    ''' <summary>
    ''' Always False: cached copies keep their own database logon info.
    ''' </summary>
    Public Overridable Property ShareDBLogonInfo() As Boolean Implements CrystalDecisions.ReportSource.ICachedReport.ShareDBLogonInfo
        Get
            Return False
        End Get
        Set(ByVal Value As Boolean)
            ' Do nothing
        End Set
    End Property


    ''' <summary>
    ''' Always the library default; changing the setter has no effect.
    ''' </summary>
    Public Overridable Property CacheTimeOut() As TimeSpan Implements CrystalDecisions.ReportSource.ICachedReport.CacheTimeOut
        Get
            Return CrystalDecisions.ReportSource.CachedReportConstants.DEFAULT_TIMEOUT
        End Get
        Set(ByVal Value As TimeSpan)
            ' Do nothing
        End Set
    End Property


End Class
