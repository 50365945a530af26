''' <summary>The kinds of database server the queries are written for.</summary>
Public Enum DbSystemType
    SQLServer
    Oracle
End Enum

Partial Public Class CLS_ComprobanteDAO
    ''' <summary>The kind of server of the system database: it is reached through SqlClient (SqlHelper), so SQL Server.</summary>
    Private ReadOnly Property SystemDbType As DbSystemType
        Get
            Return DbSystemType.SQLServer
        End Get
    End Property
End Class
