' Downloads a product catalog XML from a fixed URL into a local cache under
' RootDownloadPath\WebService, then answers queries from that cached copy. Each public method
' first calls DownloadCatalog and logs a download failure instead of raising it, then reads the
' cache file. A stale copy therefore still serves when the network is down. The constructor reads
' GlobalProperties.RootDownloadPath, so that value must be set before an instance is created.
' GetProducts retries reading up to ten times, while GetLastVersion and GetProduct read once and
' throw on failure.
Imports System.Net
Imports System.Threading
Imports LORVAVEX.MINETRA.CoreFoundation.MinetraUpdaterCore.Classes
Imports LORVAVEX.MINETRA.CoreFoundation.MinetraUpdaterCore.Entities
Imports LORVAVEX.MINETRA.CoreFoundation.MinetraUpdaterCore.Entities.Response

Namespace MinetraUpdaterCore.Business.VerifyModules
Public Class CheckUpdateProductsFile
    Inherits CheckProductsBase

    '' Files
    Private ReadOnly UrlFile As String = "https://updates.example/Downloads/Updater/Modulos.xml"
    Private ReadOnly FileFullName As String

    Public Sub New()
        ' If RootDownloadPath is Nothing, Path.Combine throws ArgumentNullException.
        Dim pathRoot As String = GlobalProperties.RootDownloadPath
        Dim path As String = IO.Path.Combine(pathRoot, "WebService")
        If (Not IO.Directory.Exists(path)) Then
            IO.Directory.CreateDirectory(path)
        End If
        FileFullName = IO.Path.Combine(path, "Modulos.xml")
    End Sub

    Public Overrides Function GetProducts() As List(Of Product)
        Try

            Using WC As New WebClient
                Try
                    DownloadCatalog(WC)
                Catch ex As Exception
                    Logs.FileLog.Save($"Download Productos: {ex.Message} | {UrlFile} | {FileFullName}")
                End Try
            End Using

            ' i runs from 1 to 10, so there are ten read attempts with a one-second pause after
            ' each failure. That is about ten seconds before the exception below.
            Dim i As Integer = 1
            Dim intentos As Integer = 10
            Do Until i > intentos
                Try
                    Using SR As New IO.StreamReader(FileFullName)
                        Dim serializador = New Xml.Serialization.XmlSerializer(GetType(List(Of Product)))
                        Dim products = DirectCast(serializador.Deserialize(SR), List(Of Product))
                        '' Obtenemos la ultima versión de cada modulo
                        '' Orden Ascendete
                        Dim prodLastVersion As New List(Of Product)
                        ' GroupBy compares names case-sensitively and keeps the order in which
                        ' each name first appears. For example, A 1.0, B 1.0, A 2.0 gives A 2.0
                        ' then B 1.0.
                        For Each grupo In products.GroupBy(Function(x) x.Name)
                            prodLastVersion.Add(grupo.OrderBy(Function(x) x.Version).Last())
                        Next
                        Return prodLastVersion
                    End Using
                Catch ex As Exception
                    i += 1
                    Threading.Thread.Sleep(1000)
                End Try
            Loop

            Throw New Exception("Se supero la cantidad de intentos")
        Catch ex As Exception
            Throw
        End Try
    End Function

    Public Function GetLastVersion(productName As String) As Response.Product

        Using WC As New WebClient
            Try
                DownloadCatalog(WC)
            Catch ex As Exception
                Logs.FileLog.Save($"Download Productos: {ex.Message} | {UrlFile} | {FileFullName}")
            End Try
        End Using

        Dim products As New List(Of Product)
        ' No retry here, so a missing or locked cache file throws.
        Using SR As New IO.StreamReader(FileFullName)
            Dim serializador = New Xml.Serialization.XmlSerializer(GetType(List(Of Product)))
            products = serializador.Deserialize(SR)
        End Using

        Dim query = products.Where(Function(x) x.Name.ToUpper.Equals(productName.ToUpper))

        Dim version = query.OrderBy(Function(x) x.Version).ToList

        '' toma el penultimo elemento
        If version.Count > 1 Then
            Return version(version.Count - 2)
        Else
            Return version(version.Count - 1)
        End If

    End Function

    Public Function GetProduct([module] As [Module]) As Product

        Using WC As New WebClient
            Try
                DownloadCatalog(WC)
            Catch ex As Exception
                Logs.FileLog.Save($"Download Productos: {ex.Message} | {UrlFile} | {FileFullName}")
            End Try
        End Using

        Dim products As New List(Of Product)
        Using SR As New IO.StreamReader(FileFullName)
            Dim serializador = New Xml.Serialization.XmlSerializer(GetType(List(Of Product)))
            products = DirectCast(serializador.Deserialize(SR), List(Of Product))
        End Using

        ' The name match ignores case, but the version must be equal exactly. Find returns Nothing
        ' when no entry matches.
        Return products.Find(Function(x) x.Name.ToUpper.Equals([module].Name.ToUpper) AndAlso x.Version.Equals([module].Version))

    End Function

    ''' <summary>
    ''' The catalog is downloaded to a temporary file first, so a failed download leaves the copy on
    ''' disk as it was.
    ''' </summary>
    Private Sub DownloadCatalog(WC As WebClient)
        Dim tempFile As String = FileFullName & ".tmp"
        WC.DownloadFile(UrlFile, tempFile)
        ' True overwrites the existing cache with the new download.
        IO.File.Copy(tempFile, FileFullName, True)
        IO.File.Delete(tempFile)
    End Sub

End Class
End Namespace
