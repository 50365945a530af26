Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos
Imports Microsoft.VisualBasic
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports LORVAVEX.EVRERA.Filters

Namespace BusinessLayer.Complementos

    ''' <summary>
    ''' Business side of the payment accounts (cuentas de pago): each call is handed on to CLS_CuentaPagoDAL.
    ''' </summary>
    Public Class CLS_CuentaPagoBAL

        Private dq As New CLS_CuentaPagoDAL

    End Class

End Namespace
