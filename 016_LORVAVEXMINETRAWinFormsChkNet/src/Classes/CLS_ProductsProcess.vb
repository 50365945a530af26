Imports System.Data.SqlClient
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.WinForms.Chk_Net.ProductsService

Namespace Classes

    ''' <summary>
    ''' What the installer asks of the products service and of the project's databases: whether
    ''' the service can be reached, which products and versions there are, and how big and where
    ''' the databases to back up are. The database questions use the current GLOBAL.CONFIG.
    ''' </summary>
    Public Class CLS_ProductsProcess

        ''' <summary>
        ''' True when the products service answers at its address.
        ''' </summary>
        Public Shared Function IsConectedToInternet() As Boolean
            Try
                Dim request As Net.WebRequest = Net.WebRequest.Create(My.MySettings.Default.CHK_NETWinForms_ProductsService_Service)
                request.Timeout = 5000
                Using response As Net.WebResponse = request.GetResponse()
                    Return True
                End Using
            Catch ex As Net.WebException When ex.Response IsNot Nothing
                ' The server answered, even if with an error status.
                ex.Response.Close()
                Return True
            Catch
                Return False
            End Try
        End Function

        ''' <summary>
        ''' The products of the project's licence, at the version the service offers.
        ''' </summary>
        Public Shared Function GetProducts(ByVal Project As LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo) As List(Of CLS_ProductoSatelliteInfo)
            Dim result As New List(Of CLS_ProductoSatelliteInfo)
            Using service As New Service()
                Dim products() As CLS_ProductoInfo = service.GetProductos(Project.LicenseSerial, Project.Id)
                If products Is Nothing Then Return result
                For Each product As CLS_ProductoInfo In products
                    result.Add(New CLS_ProductoSatelliteInfo With {.Id = product.Id, .Name = product.Nombre, .Version = product.Version, .Description = product.Descripcion, .URL = product.URL, .ExeFile = product.Ejecutable, .Icon = product.Icono, .ExpirationDate = product.FechaExpiracion, .License = Project.LicenseSerial})
                Next
            End Using
            Return result
        End Function

        ''' <summary>
        ''' Where the version of the product is downloaded, with its files and installation rules.
        ''' </summary>
        Public Shared Function GetURLBySatelliteVersion(ByVal SatelliteName As String, ByVal Version As String) As CLS_InstalacionInfo
            Using service As New Service()
                Return service.GetInstalacion(SatelliteName, Version)
            End Using
        End Function

        ''' <summary>
        ''' Tells the service that the old version of the product has been replaced by the new one.
        ''' </summary>
        Public Shared Function DeleteProductoByWs(ByVal SatelliteName As String, ByVal OldVersion As String, ByVal NewVersion As String) As Boolean
            Try
                Using service As New Service()
                    Return service.DeleteProducto(SatelliteName, OldVersion, NewVersion)
                End Using
            Catch
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Size in GB of the project's three databases, the room their backup needs.
        ''' </summary>
        Public Shared Function CheckSizeBackupDB() As Double
            Return CheckSizeBackupDB_InMB() / 1024
        End Function

        ''' <summary>
        ''' Size in MB of the project's three databases.
        ''' </summary>
        Public Shared Function CheckSizeBackupDB_InMB() As Double
            Dim config = LORVAVEX.EVRERA.[GLOBAL].CONFIG
            Dim total As Double = 0
            For Each database As String In {config.DbSystem, config.DbPass, config.DbEstuder}
                Using command As New SqlCommand("SELECT SUM(CAST(size AS BIGINT)) * 8 FROM sys.master_files WHERE database_id = DB_ID(@Database)")
                    command.Parameters.AddWithValue("@Database", database)
                    Dim kilobytes As Object = SqlHelper.ExecuteScalar(command, config.SystemConnectionString)
                    If kilobytes IsNot Nothing AndAlso Not IsDBNull(kilobytes) Then total += CDbl(kilobytes) / 1024
                End Using
            Next
            Return Math.Round(total, 2)
        End Function

        ''' <summary>
        ''' True when the databases are on this computer, so their backup is written to its disk.
        ''' </summary>
        Public Shared Function IsLocalDB() As Boolean
            Dim config = LORVAVEX.EVRERA.[GLOBAL].CONFIG
            Return New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project().DatabaseServerIsThisComputer(config.Server, config.Username, config.Password, config.DbSystem)
        End Function

        ''' <summary>
        ''' True when the configured login may back up each of the project's three databases.
        ''' </summary>
        Public Shared Function HasBackupPermission() As Boolean
            Dim config = LORVAVEX.EVRERA.[GLOBAL].CONFIG
            Try
                For Each database As String In {config.DbSystem, config.DbPass, config.DbEstuder}
                    Using command As New SqlCommand("SELECT HAS_PERMS_BY_NAME(@Database, 'DATABASE', 'BACKUP DATABASE')")
                        command.Parameters.AddWithValue("@Database", database)
                        Dim permission As Object = SqlHelper.ExecuteScalar(command, config.SystemConnectionString)
                        If permission Is Nothing OrElse IsDBNull(permission) OrElse CInt(permission) <> 1 Then Return False
                    End Using
                Next
                Return True
            Catch
                Return False
            End Try
        End Function

    End Class

End Namespace
