Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.EVRERA

Namespace BusinessLayer

    ''' <summary>
    ''' Business side of the tax types catalogue: each call is handed on to CLS_TipoImpuesto_DAL.
    ''' </summary>
    Public Class CLS_TipoImpuesto_BAL

        Private dq As New CLS_TipoImpuesto_DAL

    End Class

End Namespace
