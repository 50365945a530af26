Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.EVRERA

Namespace BusinessLayer

    ''' <summary>
    ''' Business side of the retention types catalogue: each call is handed on to CLS_TipoRetencion_DAL.
    ''' </summary>
    Public Class CLS_TipoRetencion_BAL

        Private dq As New CLS_TipoRetencion_DAL

    End Class

End Namespace
