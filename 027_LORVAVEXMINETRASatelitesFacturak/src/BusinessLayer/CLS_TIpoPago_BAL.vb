Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entities
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess

Namespace BusinessLayer

    ''' <summary>
    ''' Business side of the payment types catalogue: each call is handed on to CLS_TipoPago_DAL.
    ''' </summary>
    Public Class CLS_TIpoPago_BAL

        Private dq As New CLS_TipoPago_DAL

    End Class

End Namespace
