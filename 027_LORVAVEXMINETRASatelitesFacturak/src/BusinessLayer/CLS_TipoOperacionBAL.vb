Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports System.Text
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entities
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entities.G_Entidades
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLogic.ModEnums
Imports LORVAVEX.EVRERA.DataAccess

Namespace BusinessLayer

    ''' <summary>
    ''' Business side of the operation types: each call is handed on to CLS_TipoOperacionDAO.
    ''' </summary>
    Public Class CLS_TipoOperacionBAL

        Private dq As New CLS_TipoOperacionDAO

        Public Overloads Function GetTipoOperacionByTypeCFD(CFDType As TypeCFD) As CLS_TipoOperacionInfo
            Return dq.GetTipoOperacionByTypeCFD(CFDType)
        End Function

        Public Overloads Function GetTipoOperacionByTypeCFD(CFDType As TypeCFD, Transaccion As CLS_SqlCommandWithTransaction) As CLS_TipoOperacionInfo
            Return dq.GetTipoOperacionByTypeCFD(CFDType, Transaccion)
        End Function

        Public Sub VerifyDefaultCFDTypes()
            dq.VerifyDefaultCFDTypes()
        End Sub

    End Class

End Namespace
