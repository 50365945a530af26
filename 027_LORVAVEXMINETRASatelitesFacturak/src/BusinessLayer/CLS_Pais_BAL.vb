Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Namespace BusinessLayer

    ''' <summary>
    ''' Business side of the countries catalogue: each call is handed on to CLS_Pais_DAL.
    ''' </summary>
    Public Class CLS_Pais_BAL

        Private dq As New CLS_Pais_DAL

    End Class

End Namespace
