Imports LORVAVEX.MINETRA.Satelites.Facturak.Data
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.EVRERA
Imports LORVAVEX.MINETRA
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.EVRERA.DataAccess

Namespace Business

    ''' <summary>
    ''' Business side of the withheld taxes of gMaestra: each call is handed on to CLS_gRetencionesDAL.
    ''' </summary>
    Public Class CLS_gRetencionesBAL

        Private dq As New CLS_gRetencionesDAL

    End Class

End Namespace
