Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports System.Data.SqlClient
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.[GLOBAL]
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Namespace BusinessLayer

    ''' <summary>
    ''' Business side of the black list: each call is handed on to CLS_ListanegraDAO.
    ''' </summary>
    Public Class CLS_ListanegraBAL

        Private dq As New CLS_ListanegraDAO

    End Class

End Namespace
