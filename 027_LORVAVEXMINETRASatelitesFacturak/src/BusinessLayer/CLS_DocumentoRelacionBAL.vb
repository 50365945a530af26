Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.EVRERA.DataAccess

Namespace BusinessLayer

    ''' <summary>
    ''' Business side of the related documents: each call is handed on to CLS_DocumentoRelacionDAO.
    ''' </summary>
    Public Class CLS_DocumentoRelacionBAL

        Private dq As New CLS_DocumentoRelacionDAO

    End Class

End Namespace
