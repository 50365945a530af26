Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

''' <summary>
''' Business side of Facturak's configuration: each call is handed on to CLS_ConfiguracionDAL.
''' </summary>
Public Class CLS_ConfiguracionBAL

    Private dq As New CLS_ConfiguracionDAL

End Class
