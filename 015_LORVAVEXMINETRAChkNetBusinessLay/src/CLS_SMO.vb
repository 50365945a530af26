Imports LORVAVEX.EVRERA.DataAccess.EntityObjects
Imports Microsoft.SqlServer.Management.Common
Imports Microsoft.SqlServer.Management.Smo

''' <summary>
''' Copies databases between SQL Server instances with SQL Server Management Objects.
''' </summary>
Public Class CLS_SMO

    ''' <summary>
    ''' Creates the target database and copies into it the schema and the data of the source.
    ''' </summary>
    Public Function CopyDatabase(ByVal Source As CLS_SQLConnectionInfo, ByVal Target As CLS_SQLConnectionInfo) As Boolean
        Dim sourceServer As New Server(Connect(Source))
        Dim database As Database = sourceServer.Databases(Source.Database)
        If database Is Nothing Then Throw New Exception(String.Format("No existe la base de datos {0} en {1}.", Source.Database, Source.Server))

        Dim transfer As New Transfer(database) With {
            .CopyAllObjects = True,
            .CopySchema = True,
            .CopyData = True,
            .CreateTargetDatabase = True,
            .DestinationServer = Target.Server,
            .DestinationDatabase = Target.Database,
            .DestinationLoginSecure = String.IsNullOrEmpty(Target.UserName)
        }
        If Not transfer.DestinationLoginSecure Then
            transfer.DestinationLogin = Target.UserName
            transfer.DestinationPassword = Target.Password
        End If
        transfer.Options.WithDependencies = True
        transfer.Options.ContinueScriptingOnError = False
        transfer.TransferData()
        Return True
    End Function

    Private Shared Function Connect(ByVal Info As CLS_SQLConnectionInfo) As ServerConnection
        If String.IsNullOrEmpty(Info.UserName) Then Return New ServerConnection(Info.Server)
        Return New ServerConnection(Info.Server, Info.UserName, Info.Password)
    End Function

End Class
