Imports LORVAVEX.MINETRA.Satelites.Facturak.Data
Imports LORVAVEX.MINETRA.Satelites.Facturak.[Entity]
Imports CFDLib
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.Common

Namespace Business

    ''' <summary>
    ''' Business side of the transferred taxes of gMaestra: each call is handed on to CLS_gTrasladosDAL.
    ''' </summary>
    Public Class CLS_gTrasladosBAL

        Private dq As New CLS_gTrasladosDAL

    End Class

End Namespace
