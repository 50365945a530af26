Imports LORVAVEX.MINETRA.Satelites.Facturak.Data
Imports LORVAVEX.EVRERA.DataAccess
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.SystemMapping
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity

Namespace Business

    ''' <summary>
    ''' Business side of the import log: each call is handed on to CLS_BitacoraDAL.
    ''' </summary>
    Public Class CLS_BitacoraBAL

        Private dq As New CLS_BitacoraDAL

        Public Property ConnectionString As String
            Get
                Return dq.ConnectionString
            End Get
            Set(value As String)
                dq.ConnectionString = value
            End Set
        End Property

    End Class

End Namespace
