Option Infer On
Imports System.IO
Imports System.IO.Path
Imports System.Threading

Namespace BusinessLayer
''' <summary>
''' Shared helpers for local files. Failures are logged to the console and thrown again with an
''' "N0E" code in the message.
''' </summary>
Public Class CLS_FileAccess

#Region "Metodos"
    ''' <summary>
    ''' Escribe un archivo con el contenido binario suministrado en el sistema de archivos
    ''' </summary>
    ''' <param name="FileFullName">Ruta completa en la que se va a escribir el archivo</param>
    ''' <param name="Data">Contenido del archivo en formato binario</param>
    ''' <returns>Devuelve un indicador de estado</returns>
    Public Shared Function WriteFile(ByVal FileFullName As String, ByVal Data() As Byte) As Boolean
        Try
            Dim intRetryCount As Integer = 0
            ' Up to three attempts, with a one-second pause after each of the first two failures.
            ' The third failure goes to the outer Catch.
            While intRetryCount < 3
                Try
                    ' A null or blank path, or null or empty Data, also counts as a failed
                    ' attempt. It throws only after both pauses, about two seconds.
                    If FileFullName IsNot Nothing AndAlso FileFullName.Trim <> String.Empty AndAlso Data IsNot Nothing AndAlso Data.Length > 0 Then
                        ' FileMode.Create truncates an existing file at this path.
                        Dim stream As New FileStream(FileFullName, FileMode.Create, FileAccess.Write)
                        Try
                            stream.Write(Data, 0, Data.Length)
                        Finally
                            stream.Close()
                        End Try
                        Return True
                    Else : Throw New Exception("Argumentos no válidos.")
                    End If
                Catch ex As Exception
                    intRetryCount += 1
                    If intRetryCount < 3 Then
                        Thread.Sleep(1000)
                    Else : Throw ex
                    End If
                End Try
            End While
        Catch ex As Exception
            Console.WriteLine(String.Format("Error en N0E0004 Class_c/CLS_FileAccess.vb:{0}", ex.Message))
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Consume el contenido de un Stream y devuelve el contenido como arreglo de bytes.
    ''' </summary>
    ''' <param name="stream">Stream cuyo contenido se va a devolver.</param>
    ''' <returns>Array de bytes que contiene el contenido del Stream</returns>
    Public Shared Function GetStreamAsByteArray(ByVal stream As Stream) As Byte()
        ' Convert.ToInt32 throws OverflowException for a stream longer than Int32.MaxValue. The
        ' stream must also support Length.
        Dim length As Integer = Convert.ToInt32(stream.Length)
        ' The VB bound is the last index, so a Length of 10 gives indices 0 to 9.
        Dim StreamContent(length - 1) As Byte
        If stream.CanSeek Then stream.Position = 0
        Dim offset As Integer = 0
        While offset < length
            Dim bytesRead As Integer = stream.Read(StreamContent, offset, length - offset)
            If bytesRead = 0 Then Exit While
            offset += bytesRead
        End While
        ' The caller's stream is closed here and cannot be used afterwards.
        stream.Close()
        Return StreamContent
    End Function

    ''' <summary>
    ''' Escribe un archivo txt con el contenido suministrado
    ''' </summary>
    ''' <param name="FileName">Ruta completa en la que se va a escribir el archivo</param>
    ''' <param name="TextContent">Contenido del archivo</param>
    ''' <returns>Devuelve un indicador de estado</returns>
    Public Shared Function WriteTextFile(ByVal FileName As String, ByVal TextContent As String) As Boolean
        Try
            Dim intRetryCount As Integer = 0
            ' Same three-attempt pattern as WriteFile. The final message adds FileName, and the
            ' original exception is not kept as the inner one.
            While intRetryCount < 3
                Try
                    ' StreamWriter(path) replaces any existing file and writes UTF-8 by default.
                    Using sw As New StreamWriter(FileName)
                        sw.Write(TextContent)
                    End Using
                    Return True
                Catch ex As Exception
                    intRetryCount += 1
                    If intRetryCount < 3 Then
                        Thread.Sleep(1000)
                    Else : Throw ex
                    End If
                End Try
            End While
        Catch ex As Exception
            Dim Msg As String = String.Format("Error en N0E0005 Class_c/CLS_FileAccess.vb:{0} {1}", ex.Message, FileName)
            Console.WriteLine(Msg)
            Throw New Exception(Msg)
        End Try
    End Function

    ''' <summary>
    ''' Lee el contenido de un archivo txt 
    ''' </summary>
    ''' <param name="FileName">Ruta completa de la fuente de datos</param>
    ''' <returns>Devuelve el contenido del archivo</returns>
    Public Shared Function ReadTextFile(ByVal FileName As String) As String
        Dim FileContent As String = Nothing
        Try
            Dim intRetryCount As Integer = 0
            While intRetryCount < 3
                Try
                    ' An empty name or a missing file counts as a failed attempt. It throws only
                    ' after the retries.
                    If Not String.IsNullOrEmpty(FileName) AndAlso File.Exists(FileName) Then
                        Using sw As New StreamReader(FileName)
                            FileContent = sw.ReadToEnd()
                        End Using
                        ' Leaves the loop with FileContent set, so the method returns the text and
                        ' never Nothing.
                        Exit While
                    Else
                        Throw New Exception("Argumentos no válidos.")
                    End If
                Catch ex As Exception
                    intRetryCount += 1
                    If intRetryCount < 3 Then
                        Thread.Sleep(1000)
                    Else : Throw ex
                    End If
                End Try
            End While
        Catch ex As Exception
            Dim Msg As String = String.Format("Error en N0E0002 Class_c/CLS_FileAccess.vb:{0}", ex.Message)
            Console.WriteLine(Msg)
            Throw New Exception(Msg)
        End Try
        Return FileContent
    End Function

    ''' <summary>
    ''' Lee el contenido de un archivo físico y lo pasa a un arreglo de bytes
    ''' </summary>
    ''' <param name="FileName">Ruta completa de la fuente de datos</param>
    ''' <returns>Devuelve el contenido del archivo</returns>
    Public Shared Function GetFileAsByteArray(ByVal FileName As String) As Byte()
        Dim FileContent() As Byte = Nothing

        Try
            ' FileShare.Read lets other readers open the file at the same time but keeps writers
            ' out while it is open.
            Using stream As FileStream = New FileStream(FileName, FileMode.Open, FileAccess.Read, FileShare.Read)
                ' Upper bound Length - 1 gives exactly Length bytes. An empty file gives a
                ' zero-length array.
                ReDim FileContent(stream.Length - 1)
                stream.Read(FileContent, 0, FileContent.Length)
                stream.Close()
            End Using
        Catch ex As Exception
            Dim Msg As String = String.Format("Error en N0E0006 Class_c/CLS_FileAccess.vb:{0}", ex.Message)
            Console.WriteLine(Msg)
            Throw New Exception(Msg)
        End Try

        Return FileContent
    End Function

    ''' <summary>
    ''' Mueve un archivo a un directorio existente o no
    ''' </summary>
    ''' <param name="FilePath">Ruta completa del archivo a mover</param>
    ''' <param name="TargetDirectory">Ruta completa del directorio destino</param>
    ''' <returns>Devuelve un indicador de estado</returns>
    Public Shared Function MoveToDirectory(ByVal FilePath As String, ByVal TargetDirectory As String) As Boolean
        Try
            ' With an empty target or a missing source, nothing is moved and the function returns
            ' the default False.
            If Not String.IsNullOrEmpty(TargetDirectory) AndAlso File.Exists(FilePath) Then
                Dim FileObject As New FileInfo(FilePath)
                If Not Directory.Exists(TargetDirectory) Then
                    Directory.CreateDirectory(TargetDirectory)
                End If
                Dim FileTo As String = Combine(TargetDirectory, FileObject.Name)
                ' Without this check, a file moved onto its own path would be deleted by the next
                ' line before Move. The comparison uses full paths and ignores case.
                If String.Compare(GetFullPath(FilePath), GetFullPath(FileTo), StringComparison.OrdinalIgnoreCase) <> 0 Then
                    ' An existing file at the destination is deleted first, because File.Move does
                    ' not overwrite.
                    If File.Exists(FileTo) Then File.Delete(FileTo)
                    File.Move(FilePath, FileTo)
                End If
                Return True
            End If
        Catch ex As Exception
            Dim Msg As String = String.Format("Error en N0E0007 Class_c/CLS_FileAccess.vb:{0}", ex.Message)
            Console.WriteLine(Msg)
            Throw New Exception(Msg)
        End Try
    End Function

    ''' <summary>
    ''' Mueve un archivo a un directorio existente o no
    ''' </summary>
    ''' <param name="FilePath">Ruta completa del archivo a mover</param>
    ''' <param name="TargetDirectory">Ruta completa del directorio destino</param>
    ''' <param name="TargetName">Nombre del archivo destino</param>
    ''' <returns>Devuelve un indicador de estado</returns>
    Public Shared Function MoveToDirectory(ByVal FilePath As String, ByVal TargetDirectory As String, ByVal TargetName As String) As Boolean
        Try
            If Not String.IsNullOrEmpty(TargetDirectory) AndAlso File.Exists(FilePath) Then
                Dim FileObject As New FileInfo(FilePath)
                If Not Directory.Exists(TargetDirectory) Then
                    Directory.CreateDirectory(TargetDirectory)
                End If
                ' TargetName replaces the source file name at the destination.
                Dim FileTo As String = Combine(TargetDirectory, TargetName)
                If String.Compare(GetFullPath(FilePath), GetFullPath(FileTo), StringComparison.OrdinalIgnoreCase) <> 0 Then
                    If File.Exists(FileTo) Then File.Delete(FileTo)
                    File.Move(FilePath, FileTo)
                End If
                Return True
            End If
        Catch ex As Exception
            Dim Msg As String = String.Format("Error en N0E0007 Class_c/CLS_FileAccess.vb:{0}", ex.Message)
            Console.WriteLine(Msg)
            Throw New Exception(Msg)
        End Try
    End Function
#End Region

End Class
End Namespace
