' Static file helpers that write bytes or text and read text with up to three attempts a second
' apart, turn a stream or file into a byte array, and move a file into a folder with overwrite.
' The retrying methods share one pattern: an inner Catch counts failures, sleeps one second after
' the first and second, and rethrows on the third. An outer Catch then writes the message to the
' console and rethrows. WriteFile rethrows the same exception with Throw ex, which resets its
' stack trace, while the text methods wrap the message in a new Exception.
Imports System.IO
Imports System.IO.MemoryStream
Imports System.Threading

Namespace BusinessLayer
    Public Class CLS_FileAccess
        ''' <summary>
        ''' Creates or overwrites the file. A missing name or empty data is raised inside the retry
        ''' loop, so bad arguments also cost two one-second sleeps before the exception. A
        ''' zero-length file cannot be written with this method.
        ''' </summary>
        Public Shared Function WriteFile(ByVal FileFullName As String, ByVal Data() As Byte) As Boolean
            Dim Acumulador As Integer
            Dim MyFileStream As FileStream
            Try
                Acumulador = 0
                ' Acumulador counts failed attempts: fail, sleep, fail, sleep, fail, throw. That
                ' is at most three attempts and two seconds of waiting.
                While Acumulador < 3
                    Try
                        If Not FileFullName Is Nothing AndAlso FileFullName.Trim() <> "" AndAlso Not Data Is Nothing AndAlso Data.Length > 0 Then
                            MyFileStream = New FileStream(FileFullName, FileMode.Create, FileAccess.Write)
                            Try
                                MyFileStream.Write(Data, 0, Data.Length)
                            Finally
                                MyFileStream.Close()
                            End Try
                            Return True
                        Else
                            Throw New Exception("WriteFile: No recibí los parámetros para grabar el archivo.")
                        End If
                    Catch ex As Exception
                        Acumulador += 1
                        If Acumulador < 3 Then
                            Thread.Sleep(1000)
                        Else
                            Throw ex
                        End If
                    End Try
                End While
            Catch ex As Exception
                Console.WriteLine(String.Format("CLS_FileAccess.WriteFile: {0}", ex.Message))
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' The array is sized from Length, so the stream must report a length, and lengths above
        ''' Int32.MaxValue make Convert.ToInt32 throw OverflowException. The method rewinds when the
        ''' stream is seekable, loops because Read may return fewer bytes than asked, and closes the
        ''' caller's stream before returning.
        ''' </summary>
        Public Shared Function GetStreamAsByteArray(ByVal stream As System.IO.Stream) As Byte()

            Dim streamLength As Integer = Convert.ToInt32(stream.Length)
            Dim fileData() As Byte = New Byte(streamLength - 1) {}

            ' Read the file into a byte array
            If stream.CanSeek Then stream.Position = 0
            Dim offset As Integer = 0
            While offset < streamLength
                Dim bytesRead As Integer = stream.Read(fileData, offset, streamLength - offset)
                ' A stream that ends early leaves the rest of the array as zeros rather than
                ' shrinking it.
                If bytesRead = 0 Then Exit While
                offset += bytesRead
            End While
            stream.Close()

            Return fileData
        End Function

        ''' <summary>
        ''' StreamWriter(path) creates or overwrites the file and writes UTF-8 without a byte-order
        ''' mark. On the third failure the message is wrapped with the file name appended.
        ''' </summary>
        Public Shared Function WriteTextFile(ByVal FileName As String, ByVal TextContent As String) As Boolean
            Try
                Dim Acumulador As Integer = 0
                While Acumulador < 3
                    Try
                        Using sw As StreamWriter = New StreamWriter(FileName)
                            sw.Write(TextContent)
                        End Using
                        Return True
                    Catch ex As Exception
                        Acumulador += 1
                        If Acumulador < 3 Then
                            Thread.Sleep(1000)
                        Else
                            Throw ex
                        End If
                    End Try
                End While
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_FileAccess.WriteTextFile: {0}. {1}", ex.Message, FileName)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' A null name or missing file is raised inside the retry loop, so it is retried and fails
        ''' after about two seconds. StreamReader detects the encoding from a byte-order mark and
        ''' otherwise assumes UTF-8.
        ''' </summary>
        Public Shared Function ReadTextFile(ByVal FileName As String) As String
            Dim TextContent As String = Nothing
            Try
                Dim Acumulador As Integer = 0
                While Acumulador < 3
                    Try
                        If Not String.IsNullOrEmpty(FileName) AndAlso IO.File.Exists(FileName) Then
                            Using sr As StreamReader = New StreamReader(FileName)
                                TextContent = sr.ReadToEnd()
                                Return TextContent
                            End Using
                        Else
                            Throw New Exception("Archivo especificado incorrecto.")
                        End If
                    Catch ex As Exception
                        Acumulador += 1
                        If Acumulador < 3 Then
                            Thread.Sleep(1000)
                        Else
                            Throw ex
                        End If
                    End Try
                End While
            Catch ex As Exception
                Dim Message As String = String.Format("CLS_FileAccess.ReadTextFile: {0}", ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try
            Return TextContent
        End Function

        ''' <summary>
        ''' FileShare.Read lets other readers open the file at the same time and refuses writers.
        ''' The array is sized from the file length, so CInt throws for files over Int32.MaxValue
        ''' bytes.
        ''' </summary>
        Public Shared Function GetFileAsByteArray(ByVal FileName As String) As Byte()
            Try
                Dim fileData() As Byte = Nothing

                Using stream As FileStream = New FileStream(FileName, FileMode.Open, FileAccess.Read, FileShare.Read)
                    fileData = New Byte(CInt(stream.Length) - 1) {}
                    stream.Read(fileData, 0, fileData.Length)
                    stream.Close()
                End Using

                Return fileData
            Catch ex As Exception
                Dim message As String = String.Format("CLS_FileAccess.GetFileAsByteArray: {0}", ex.Message)
                Console.WriteLine(message)
                Throw New Exception(message)
            End Try
        End Function

        ''' <summary>
        ''' Returns True after a move, or when the file is already at the destination. When FilePath
        ''' does not exist or TargetDirectory is empty, no branch returns, so the function yields
        ''' its default, False. An existing file at the destination is deleted first, because
        ''' File.Move will not overwrite it.
        ''' </summary>
        Public Shared Function MoveToDirectory(ByVal FilePath As String, ByVal TargetDirectory As String) As Boolean
            Try
                If Not String.IsNullOrEmpty(TargetDirectory) AndAlso IO.File.Exists(FilePath) Then
                    Dim info As New IO.FileInfo(FilePath)
                    If Not IO.Directory.Exists(TargetDirectory) Then
                        IO.Directory.CreateDirectory(TargetDirectory)
                    End If
                    Dim destFile As String = IO.Path.Combine(TargetDirectory, info.Name)
                    ' Without this check, a source already in the target folder would be deleted
                    ' as the "existing destination". The comparison uses full paths and ignores case.
                    If String.Compare(IO.Path.GetFullPath(FilePath), IO.Path.GetFullPath(destFile), StringComparison.OrdinalIgnoreCase) <> 0 Then
                        If IO.File.Exists(destFile) Then IO.File.Delete(destFile)
                        IO.File.Move(FilePath, destFile)
                    End If

                    Return True
                End If
            Catch ex As Exception
                Dim Message As String = String.Format("CLS_FileAccess.MoveToDirectory: {0}", ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try

        End Function

        ''' <summary>
        ''' Follows the same rules as the overload above, but renames the file to TargetName inside
        ''' the target folder. Because the path check ignores case, a case-only rename such as
        ''' "A.txt" to "a.txt" in the same folder is skipped and still returns True.
        ''' </summary>
        Public Shared Function MoveToDirectory(ByVal FilePath As String, ByVal TargetDirectory As String, ByVal TargetName As String) As Boolean
            Try
                If Not String.IsNullOrEmpty(TargetDirectory) AndAlso IO.File.Exists(FilePath) Then
                    Dim info As New IO.FileInfo(FilePath)
                    If Not IO.Directory.Exists(TargetDirectory) Then
                        IO.Directory.CreateDirectory(TargetDirectory)
                    End If
                    Dim destFile As String = IO.Path.Combine(TargetDirectory, TargetName)
                    If String.Compare(IO.Path.GetFullPath(FilePath), IO.Path.GetFullPath(destFile), StringComparison.OrdinalIgnoreCase) <> 0 Then
                        If IO.File.Exists(destFile) Then IO.File.Delete(destFile)
                        IO.File.Move(FilePath, destFile)
                    End If

                    Return True
                End If
            Catch ex As Exception
                Dim Message As String = String.Format("CLS_FileAccess.MoveToDirectory: {0}", ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try

        End Function
    End Class
End Namespace
