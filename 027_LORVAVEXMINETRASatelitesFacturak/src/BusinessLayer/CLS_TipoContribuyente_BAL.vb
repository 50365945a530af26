Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.EVRERA

Namespace BusinessLayer

    ''' <summary>
    ''' Business side of the taxpayer types catalogue: each call is handed on to CLS_TipoContribuyente_DAL.
    ''' </summary>
    Public Class CLS_TipoContribuyente_BAL

        Private dq As New CLS_TipoContribuyente_DAL

    End Class

End Namespace
