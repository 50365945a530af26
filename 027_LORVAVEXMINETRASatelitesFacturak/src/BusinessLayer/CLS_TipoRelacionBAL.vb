Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.EVRERA.DataAccess

Namespace BusinessLayer

    ''' <summary>
    ''' Business side of the CFDI relation types: each call is handed on to CLS_TipoRelacionDAO.
    ''' </summary>
    Public Class CLS_TipoRelacionBAL

        Private dq As New CLS_TipoRelacionDAO

        Public Sub VerifyDefault()
            dq.VerifyDefault()
        End Sub

    End Class

End Namespace
