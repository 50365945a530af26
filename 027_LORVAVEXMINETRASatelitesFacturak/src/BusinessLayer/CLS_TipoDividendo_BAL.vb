Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.EVRERA

Namespace BusinessLayer

    ''' <summary>
    ''' Business side of the dividend types catalogue: each call is handed on to CLS_TipoDividendo_DAL.
    ''' </summary>
    Public Class CLS_TipoDividendo_BAL

        Private dq As New CLS_TipoDividendo_DAL

    End Class

End Namespace
