Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Interfaces

Namespace BusinessLayer.Interfaces

    ''' <summary>
    ''' Business side of the Alpha interface's log: each call is handed on to CLS_BitacoraInterfaseAlphaDAL.
    ''' </summary>
    Public Class CLS_BitacoraInterfaseAlphaBAL

        Private dq As New CLS_BitacoraInterfaseAlphaDAL

    End Class

End Namespace
