Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entities
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess

Namespace BusinessLayer

    ''' <summary>
    ''' Business side of the nationality types catalogue: each call is handed on to CLS_TipoNacionalidad_DAL.
    ''' </summary>
    Public Class CLS_TipoNacionalidad_BAL

        Private dq As New CLS_TipoNacionalidad_DAL

    End Class

End Namespace
