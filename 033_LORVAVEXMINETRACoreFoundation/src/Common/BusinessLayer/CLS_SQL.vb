Imports System.Data.SqlClient
Imports System.Net

Namespace Common.BusinessLayer
    ''' <summary>Facts about the SQL Server a project's databases live on.</summary>
    Public NotInheritable Class CLS_SQL
        Private Sub New()
        End Sub

        ''' <summary>
        ''' Whether the server runs on this computer (so its backup files can be read here): the
        ''' server's machine name, as the server reports it, is this computer's, or its address is
        ''' one of this computer's. Database, User and Password open the connection that asks.
        ''' </summary>
        Public Shared Function MachineIsDatabaseServer(ByVal Server As String, ByVal User As String, ByVal Password As String, ByVal Database As String) As Boolean
            Dim Host As String = Server.Split("\"c, ","c)(0).Trim()
            If Host = "." OrElse Host = "(local)" OrElse String.Equals(Host, "localhost", StringComparison.OrdinalIgnoreCase) _
               OrElse String.Equals(Host, Environment.MachineName, StringComparison.OrdinalIgnoreCase) Then Return True
            Dim ServerMachine As String = Nothing
            Try
                Dim Builder As New SqlConnectionStringBuilder With {.DataSource = Server, .InitialCatalog = Database, .UserID = User, .Password = Password}
                Using Connection As New SqlConnection(Builder.ConnectionString), Command As New SqlCommand("SELECT CONVERT(NVARCHAR(128), SERVERPROPERTY('MachineName'))", Connection)
                    Connection.Open()
                    ServerMachine = Convert.ToString(Command.ExecuteScalar())
                End Using
            Catch ex As SqlException
                ' A server that cannot say its name is judged by its address alone.
            End Try
            If String.Equals(ServerMachine, Environment.MachineName, StringComparison.OrdinalIgnoreCase) Then Return True
            Try
                Dim Local As IPAddress() = Dns.GetHostAddresses(Dns.GetHostName())
                Return Dns.GetHostAddresses(Host).Any(Function(a) IPAddress.IsLoopback(a) OrElse Local.Contains(a))
            Catch ex As Sockets.SocketException
                Return False
            End Try
        End Function
    End Class
End Namespace
