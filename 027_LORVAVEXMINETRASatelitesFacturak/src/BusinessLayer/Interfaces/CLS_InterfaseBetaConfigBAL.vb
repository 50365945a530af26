Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Interfaces

Namespace BusinessLayer.Interfaces

    ''' <summary>
    ''' Business side of the Beta interface's configuration: each call is handed on to CLS_InterfaseBetaConfigDAO.
    ''' </summary>
    Public Class CLS_InterfaseBetaConfigBAL

        Private dq As New CLS_InterfaseBetaConfigDAO

    End Class

End Namespace
