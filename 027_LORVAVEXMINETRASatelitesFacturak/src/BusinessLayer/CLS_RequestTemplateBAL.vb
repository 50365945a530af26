Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports System.Data.SqlClient
Imports LORVAVEX.LorvavexCOMDetail
Imports LORVAVEX.LorvavexReportsMasterDetail

Namespace BusinessLayer

    ''' <summary>
    ''' Business side of the request templates: each call is handed on to CLS_RequestTemplateDAO.
    ''' </summary>
    Public Class CLS_RequestTemplateBAL

        Private dq As New CLS_RequestTemplateDAO

    End Class

End Namespace
