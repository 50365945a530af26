Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace eBook.BusinessLayer.InternalBooks
    ''' <summary>Connections to the databases the books read from.</summary>
    Public Class CLS_DatabaseConnection
        ''' <summary>The SQL Server connection string of the connection's server, database and login.</summary>
        Public Function GetConnectionString(ByVal Info As CLS_DatabaseConnectionInfo) As String
            Return New SqlConnectionStringBuilder With {.DataSource = Info.Server, .InitialCatalog = Info.Database, .UserID = Info.UserName, .Password = Info.Password}.ConnectionString
        End Function
    End Class
End Namespace
