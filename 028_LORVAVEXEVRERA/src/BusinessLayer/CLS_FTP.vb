Imports System.IO
Imports System.Net

Namespace BusinessLayer
    Public Class CLS_FTP
        ''' <summary>
        ''' Sends a DELE for the file at the full URI. GetResponse is what actually sends the
        ''' command, and closing the response releases the connection.
        ''' </summary>
        Public Shared Sub DeleteFile(ByVal CompleteFTPPath As String, Optional ByVal UName As String = "", Optional ByVal PWD As String = "")
            Try

                ' New Uri throws on a malformed path before any network traffic, and that error is
                ' wrapped like the rest.
                Dim reqFTP As FtpWebRequest = CType(WebRequest.Create(New Uri(CompleteFTPPath)), FtpWebRequest)
                reqFTP.Credentials = New NetworkCredential(UName, PWD)
                reqFTP.Method = WebRequestMethods.Ftp.DeleteFile
                reqFTP.UsePassive = False
                Dim response As FtpWebResponse = CType(reqFTP.GetResponse(), FtpWebResponse)
                response.Close()
            Catch ex As Exception
                Dim Message As String = String.Format("CLS_FTP.ReplaceUploadFileUsingFTP: {0}", ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try
        End Sub

        ''' <summary>
        ''' Probes for the file by asking for its timestamp. Any failure, including bad credentials,
        ''' an unreachable host or an invalid URI, returns False, so False does not prove the file
        ''' is absent.
        ''' </summary>
        Public Shared Function FileExist(ByVal FtpFilePath As String, Optional ByVal UName As String = "", Optional ByVal PWD As String = "") As Boolean
            Try
                Dim reqFTP As FtpWebRequest = CType(WebRequest.Create(New Uri(FtpFilePath)), FtpWebRequest)
                reqFTP.Credentials = New NetworkCredential(UName, PWD)
                reqFTP.Method = WebRequestMethods.Ftp.GetDateTimestamp
                reqFTP.UsePassive = False
                Dim response As FtpWebResponse = CType(reqFTP.GetResponse(), FtpWebResponse)
                response.Close()
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Returns False only when the server says the file is unavailable; any other error is thrown.
        ''' </summary>
        Private Shared Function FileExistOnServer(ByVal FtpFilePath As String, ByVal UName As String, ByVal PWD As String) As Boolean
            ' Request building sits outside the Try, so a malformed URI is thrown straight to the
            ' caller rather than filtered.
            Dim reqFTP As FtpWebRequest = CType(WebRequest.Create(New Uri(FtpFilePath)), FtpWebRequest)
            reqFTP.Credentials = New NetworkCredential(UName, PWD)
            reqFTP.Method = WebRequestMethods.Ftp.GetDateTimestamp
            reqFTP.UsePassive = False
            Try
                Dim response As FtpWebResponse = CType(reqFTP.GetResponse(), FtpWebResponse)
                response.Close()
                Return True
            Catch ex As WebException
                ' ex.Response is Nothing when no FTP reply arrived, as on a connection failure.
                ' That case, and any status other than 550 (file unavailable), is rethrown
                ' unchanged.
                Dim ftpResponse As FtpWebResponse = TryCast(ex.Response, FtpWebResponse)
                If ftpResponse IsNot Nothing AndAlso ftpResponse.StatusCode = FtpStatusCode.ActionNotTakenFileUnavailable Then
                    ftpResponse.Close()
                    Return False
                End If
                Throw
            End Try
        End Function

        ''' <summary>
        ''' A successful directory listing is taken as proof that the folder exists, and any error
        ''' from GetResponse returns False. Only failures while building the request, such as a
        ''' malformed URI, reach the outer handler and are rethrown.
        ''' </summary>
        Public Shared Function FolderExist(ByVal dir As String, Optional ByVal UName As String = "", Optional ByVal PWD As String = "") As Boolean
            Dim Result As Boolean = False
            Try
                Dim ftpRequest As FtpWebRequest = CType(WebRequest.Create(New Uri(dir)), FtpWebRequest)
                ftpRequest.Credentials = New NetworkCredential(UName, PWD)
                ftpRequest.Method = WebRequestMethods.Ftp.ListDirectoryDetails
                ftpRequest.UseBinary = True
                ftpRequest.UsePassive = False
                Dim ftpResponse As FtpWebResponse = Nothing
                Try
                    ftpResponse = CType(ftpRequest.GetResponse(), FtpWebResponse)
                    ftpResponse.Close()
                    Return True
                Catch ex As Exception
                    If ftpResponse IsNot Nothing Then
                        ftpResponse.Close()
                    End If
                    Return False
                End Try
            Catch ex As Exception
                Dim msg As String = "CLS_FTP.FolderExist: " & ex.Message
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' A folder that already exists is left alone. Because FolderExist also returns False for
        ''' errors such as a refused login, those errors show up here as a failed MKD, rethrown with
        ''' the wrapped message.
        ''' </summary>
        Public Shared Sub CreateFolder(ByVal Folder As String, Optional ByVal UName As String = "", Optional ByVal PWD As String = "")
            Try
                If Not FolderExist(Folder, UName, PWD) Then
                    Dim reqFTP As FtpWebRequest = CType(WebRequest.Create(New Uri(Folder)), FtpWebRequest)
                    reqFTP.Credentials = New NetworkCredential(UName, PWD)
                    reqFTP.Method = WebRequestMethods.Ftp.MakeDirectory
                    Dim response As FtpWebResponse = CType(reqFTP.GetResponse(), FtpWebResponse)
                    response.Close()
                End If
            Catch ex As Exception
                Dim msg As String = "CLS_FTP.ReplaceUploadFileUsingFTP: " & ex.Message
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Sub

        ''' <summary>
        ''' Skips the existence check to save a round trip. If the server rejects the MKD, for
        ''' instance because the folder already exists, the error is rethrown.
        ''' </summary>
        Public Shared Sub CreateFolderFast(ByVal Folder As String, Optional ByVal UName As String = "", Optional ByVal PWD As String = "")
            Try
                Dim reqFTP As FtpWebRequest = CType(WebRequest.Create(New Uri(Folder)), FtpWebRequest)
                reqFTP.Credentials = New NetworkCredential(UName, PWD)
                reqFTP.Method = WebRequestMethods.Ftp.MakeDirectory
                Dim response As FtpWebResponse = CType(reqFTP.GetResponse(), FtpWebResponse)
                response.Close()
            Catch ex As Exception
                Dim message As String = "CLS_FTP.ReplaceUploadFileUsingFTP: " & ex.Message
                Console.WriteLine(message)
                Throw New Exception(message)
            End Try
        End Sub

        ''' <summary>
        ''' Never overwrites a remote file. If the name is taken, a counter is inserted before the
        ''' extension until a free name is found, and that name is returned. With report.csv and
        ''' report1.csv present, it uploads report2.csv. FTPPath is concatenated as is, so it must
        ''' end with "/".
        ''' </summary>
        Public Shared Function UploadFileUsingFTP(ByVal FTPPath As String, ByVal FileName As String, ByVal CompleteLocalPath As String, Optional ByVal UName As String = "", Optional ByVal PWD As String = "") As String
            Dim TargetFileName As String = Nothing
            Try
                Dim fileInfo As New FileInfo(CompleteLocalPath)
                ' The extension starts at the last dot, so "a.b.csv" keeps ".csv" and a clash
                ' becomes "a.b1.csv". A name without a dot has an empty extension.
                Dim ext As String = If(FileName.LastIndexOf(".") >= 0, FileName.Substring(FileName.LastIndexOf(".")), "")
                ' FileName now holds only the base name, so the counter is inserted before the
                ' extension.
                FileName = FileName.Remove(FileName.Length - ext.Length)
                ' The name is probed as given first, and numbering starts at 1 only on a clash.
                If FileExistOnServer(FTPPath & FileName & ext, UName, PWD) Then
                    Dim i As Integer = 1
                    Dim tmp As String = String.Format("{0}{1}", FileName, i)
                    ' Each probe is a separate request. A non-550 error from FileExistOnServer
                    ' aborts the upload instead of being read as a free name.
                    While FileExistOnServer(FTPPath & tmp & ext, UName, PWD)
                        i = i + 1
                        tmp = String.Format("{0}{1}", FileName, i)
                    End While
                    FileName = tmp
                End If
                ' The final URI is FTPPath, the base name, the counter if any, and the extension,
                ' concatenated as is.
                Dim reqFTP As FtpWebRequest = CType(WebRequest.Create(New Uri(FTPPath & FileName & ext)), FtpWebRequest)
                reqFTP.Credentials = New NetworkCredential(UName, PWD)
                ' KeepAlive = False closes the control connection after the upload instead of
                ' leaving it in the pool.
                reqFTP.KeepAlive = False
                reqFTP.UsePassive = False
                reqFTP.Method = WebRequestMethods.Ftp.UploadFile
                reqFTP.UseBinary = True
                reqFTP.ContentLength = fileInfo.Length
                Dim buffLength As Integer = 2048
                ' VB array bounds are inclusive, so this array holds 2049 bytes; the reads use
                ' only the first 2048.
                Dim buffArray(buffLength) As Byte
                Dim content As Integer
                Using fs As FileStream = fileInfo.OpenRead()
                    Using strm As Stream = reqFTP.GetRequestStream()
                        ' Copies in chunks until Read returns 0 at the end of the file, and each
                        ' write sends only the bytes actually read.
                        content = fs.Read(buffArray, 0, buffLength)
                        Do While content <> 0
                            strm.Write(buffArray, 0, content)
                            content = fs.Read(buffArray, 0, buffLength)
                        Loop
                    End Using
                End Using
                ' The returned name has no FTPPath prefix and may carry the counter, for example
                ' report2.csv.
                TargetFileName = FileName & ext
            Catch ex As Exception
                Dim msg As String = "CLS_FTP.UploadFileUsingFTP: " & ex.Message
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
            Return TargetFileName

        End Function

        ''' <summary>
        ''' Uploads to FTPPath &amp; TargetFile with no collision check, so FTPPath must end with
        ''' "/". The return value is the local file's name from CompleteLocalPath, not TargetFile.
        ''' </summary>
        Public Shared Function UploadFileUsingFTPToTargetFile(ByVal FTPPath As String, ByVal CompleteLocalPath As String, ByVal TargetFile As String, Optional ByVal UName As String = "", Optional ByVal PWD As String = "") As String
            Dim TargetFileName As String = Nothing
            Try
                Dim fileInfo As New FileInfo(CompleteLocalPath)
                Dim reqFTP As FtpWebRequest = CType(WebRequest.Create(New Uri(FTPPath & TargetFile)), FtpWebRequest)
                reqFTP.Credentials = New NetworkCredential(UName, PWD)
                reqFTP.KeepAlive = False
                reqFTP.UsePassive = False
                reqFTP.Method = WebRequestMethods.Ftp.UploadFile
                reqFTP.UseBinary = True
                reqFTP.ContentLength = fileInfo.Length
                Dim buffLength As Integer = 2048
                Dim buffArray(buffLength) As Byte
                Dim content As Integer
                Using fs As FileStream = fileInfo.OpenRead()
                    Using strm As Stream = reqFTP.GetRequestStream()
                        content = fs.Read(buffArray, 0, buffLength)
                        Do While content <> 0
                            strm.Write(buffArray, 0, content)
                            content = fs.Read(buffArray, 0, buffLength)
                        Loop
                    End Using
                End Using
                TargetFileName = fileInfo.Name
            Catch ex As Exception
                Dim msg As String = "CLS_FTP.UploadFileUsingFTP: " & ex.Message
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
            Return TargetFileName
        End Function

        ''' <summary>
        ''' Uploads to the full remote path with STOR, which replaces an existing file where the
        ''' server allows it. Nothing is returned.
        ''' </summary>
        Public Shared Sub ReplaceUploadFileUsingFTP(ByVal CompleteFTPPath As String, ByVal CompleteLocalPath As String, Optional ByVal UName As String = "", Optional ByVal PWD As String = "")
            Try
                Dim fileInfo As New FileInfo(CompleteLocalPath)
                Dim reqFTP As FtpWebRequest = CType(WebRequest.Create(New Uri(CompleteFTPPath)), FtpWebRequest)
                reqFTP.Credentials = New NetworkCredential(UName, PWD)
                reqFTP.KeepAlive = False
                reqFTP.UsePassive = False
                reqFTP.Method = WebRequestMethods.Ftp.UploadFile
                reqFTP.UseBinary = True
                reqFTP.ContentLength = fileInfo.Length
                Dim buffLength As Integer = 2048
                Dim buffArray(buffLength) As Byte
                Dim content As Integer
                Using fs As FileStream = fileInfo.OpenRead()
                    Using strm As Stream = reqFTP.GetRequestStream()
                        content = fs.Read(buffArray, 0, buffLength)
                        Do While content <> 0
                            strm.Write(buffArray, 0, content)
                            content = fs.Read(buffArray, 0, buffLength)
                        Loop
                    End Using
                End Using
            Catch ex As Exception
                Dim msg As String = "CLS_FTP.ReplaceUploadFileUsingFTP: " & ex.Message
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Sub

        ''' <summary>
        ''' Downloads in binary mode to CompleteLocalPath, which FileMode.Create overwrites. The
        ''' local file is created only after the server has answered, so a refused RETR leaves no
        ''' file, but a failure during the transfer leaves a partial one.
        ''' </summary>
        Public Shared Sub DownLoadFile(ByVal CompleteFTPPath As String, ByVal CompleteLocalPath As String, Optional ByVal UName As String = "", Optional ByVal PWD As String = "")
            Try
                Dim reqFTP As FtpWebRequest = CType(WebRequest.Create(New Uri(CompleteFTPPath)), FtpWebRequest)
                reqFTP.Credentials = New NetworkCredential(UName, PWD)
                reqFTP.Method = WebRequestMethods.Ftp.DownloadFile
                reqFTP.KeepAlive = False
                reqFTP.UseBinary = True
                ' The nested Using blocks dispose the response, the network stream and the local
                ' file even if a read or write throws.
                Using response As FtpWebResponse = CType(reqFTP.GetResponse(), FtpWebResponse)
                    Using responseStream As Stream = response.GetResponseStream()
                        Using fileStream As New FileStream(CompleteLocalPath, FileMode.Create)
                            Dim buffer(2047) As Byte
                            Dim read As Integer
                            ' The loop writes once more with read = 0 at the end, and that write
                            ' adds nothing to the file.
                            Do
                                read = responseStream.Read(buffer, 0, buffer.Length)
                                fileStream.Write(buffer, 0, read)
                            Loop Until read = 0
                            responseStream.Close()
                            fileStream.Flush()
                            fileStream.Close()
                            responseStream.Close()
                            response.Close()
                        End Using
                    End Using
                End Using
                reqFTP = Nothing
            Catch ex As Exception
                Dim msg As String = "CLS_FTP.DownLoadFile: " & ex.Message
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try

        End Sub

    End Class
End Namespace
