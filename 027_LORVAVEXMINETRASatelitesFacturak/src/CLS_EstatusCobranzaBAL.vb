Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.Common
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.EVRERA.DataAccess

''' <summary>
''' Business side of the collection statuses: each call is handed on to CLS_EstatusCobranzaDAL.
''' </summary>
Public Class CLS_EstatusCobranzaBAL

    Private dq As New CLS_EstatusCobranzaDAL

    Public Function InstallDefaultValues() As Boolean
        Return dq.InstallDefaultValues()
    End Function

End Class
