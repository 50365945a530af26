Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.EVRERA

Namespace eBook.BusinessLayer
    ''' <summary>
    ''' Business layer over DataLayer.CLS_FileAttach. Every database call goes through the single
    ''' _clsFile instance, so the connection string set here applies to all of them.
    ''' </summary>
    Public Class CLS_FileAttach
        ''' <summary>
        ''' the connection string of the database 
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property ConnectionString() As String
            Get
                ' No separate field is kept here. Reads and writes pass straight through to the
                ' data layer object.
                Return _clsFile.ConnectionString
            End Get
            Set(value As String)
                _clsFile.ConnectionString = value
            End Set
        End Property
        ''' <summary>
        ''' data layer object
        ''' </summary>
        ''' <remarks></remarks>
        Private _clsFile As New DataLayer.CLS_FileAttach
        ''' <summary>
        ''' returns a specific datalayer object
        ''' </summary>
        ''' <param name="ProgramSec"></param>
        ''' <param name="SectionId"></param>
        ''' <param name="IncludeFileData"></param>
        ''' <returns>CLS_FileAttachInfo object or nothing</returns>
        ''' <remarks></remarks>
        Public Function GetFileAttach(ProgramSec As String, SectionId As Integer, Optional IncludeFileData As Boolean = False) As CLS_FileAttachInfo
            Return _clsFile.GetFileAttach(ProgramSec, SectionId, IncludeFileData)
        End Function
        ''' <summary>
        ''' returns a specific file attach info or noithing 
        ''' </summary>
        ''' <param name="Id"></param>
        ''' <param name="IncludeFileData"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetFileAttach(ByVal Id As Integer, ByVal IncludeFileData As Boolean) As CLS_FileAttachInfo
            Return _clsFile.GetFileAttach(Id, IncludeFileData)
        End Function
        ''' <summary>
        ''' get file data or nothing
        ''' </summary>
        ''' <param name="Id">file id</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetFileData(ByVal Id As Integer) As Byte()
            Return _clsFile.GetFileData(Id)
        End Function
        ''' <summary>
        ''' this function returns the file data associated to the given ProgramSection and the specific id section
        ''' </summary>
        ''' <param name="ProgramSec"></param>
        ''' <param name="IdSec"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetFileData(ByVal ProgramSec As String, IdSec As Integer) As Byte()
            Return _clsFile.GetFileData(ProgramSec, IdSec)
        End Function
        ''' <summary>
        ''' this function saves the file attach in the database.
        ''' </summary>
        ''' <param name="FileAttachInfo">file attach info with the file data to save</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function Save(FileAttachInfo As CLS_FileAttachInfo) As Integer
            Try
                Dim regsFiles As CLS_FileAttachInfo = FileAttachInfo
                ' An Id above zero means the row already exists and is updated in place. Zero or
                ' negative Ids are inserted, and the new Id comes from the data layer.
                If (regsFiles.Id > 0) Then
                    _clsFile.Update(FileAttachInfo)
                    ' The result of Update is not used, so the caller gets back the same Id it
                    ' passed in.
                    Return regsFiles.Id
                End If
                Return _clsFile.Insert(FileAttachInfo)
            Catch ex As Exception
                Console.WriteLine(String.Format(p.a(1665529313), ex.Message))
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' this function deletes a file from the database 
        ''' by the id of the file attach
        ''' </summary>
        ''' <param name="Id"></param>
        ''' <remarks></remarks>
        Public Sub Delete(Id As Integer)
            _clsFile.Delete(Id)
        End Sub
        ''' <summary>
        ''' this function downloads the file specify by the fileAttachInfo tothe given path file
        ''' </summary>
        ''' <param name="FileAttachInfo"></param>
        ''' <param name="Path"></param>
        ''' <returns>it returns the full name of the saved file</returns>
        ''' <remarks></remarks>
        Public Function DownloadFileData(FileAttachInfo As CLS_FileAttachInfo, Path As String) As String
            Dim fullName As String = String.Empty
            Dim fileSaved As String = String.Empty
            Try
                ' A null, empty or whitespace-only Path throws before any disk access. The Catch
                ' below logs it and rethrows it.
                If (Not IsNothing(Path) AndAlso Not Path.Trim() = String.Empty) Then
                    Path = Funciones.mod_path_(Path)
                    If (Not String.IsNullOrEmpty(FileAttachInfo.FileName)) Then
                        If Not IO.Directory.Exists(Path) Then
                            ' CreateDirectory also creates any missing parent folders.
                            IO.Directory.CreateDirectory(Path)
                        End If
                        ' The file name is joined to the path by plain concatenation, so the path
                        ' from mod_path_ must end in a separator for the file to land inside the
                        ' folder.
                        fullName = Path & FileAttachInfo.FileName
                        Dim realFileName As New IO.FileInfo(fullName)
                        ' Missing or empty data is loaded by ProgramSec and IdSec, not by Id.
                        If (FileAttachInfo.FileData Is Nothing OrElse FileAttachInfo.FileData.Length <= 0) Then
                            FileAttachInfo.FileData = GetFileData(FileAttachInfo.ProgramSec, FileAttachInfo.IdSec)
                        End If
                        ' A file missing on disk is always fetched and written. An existing file
                        ' is rewritten only when its length differs from FileSize. For example,
                        ' 2048 bytes on disk with a FileSize of 2048 is left as is, even if the
                        ' content changed.
                        If (Not realFileName.Exists) Then
                            FileAttachInfo.FileData = GetFileData(FileAttachInfo.ProgramSec, FileAttachInfo.IdSec)
                            If (FileAttachInfo.FileData IsNot Nothing) Then
                                ' This branch writes an empty array as a zero-byte file. The
                                ' size-mismatch branch below skips empty data.
                                CLS_FileAccess.WriteFile(fullName, FileAttachInfo.FileData)
                            End If
                        ElseIf (realFileName.Length <> FileAttachInfo.FileSize) Then
                            FileAttachInfo.FileData = GetFileData(FileAttachInfo.ProgramSec, FileAttachInfo.IdSec)
                            If (FileAttachInfo.FileData IsNot Nothing AndAlso FileAttachInfo.FileData.Length > 0) Then
                                CLS_FileAccess.WriteFile(fullName, FileAttachInfo.FileData)
                            End If
                        End If
                        ' The full name is returned even when nothing was written, for example
                        ' when the database returned no data.
                        fileSaved = fullName
                    Else
                        Throw New Exception(p.a(1665529218))
                    End If
                Else
                    Throw New Exception(p.a(1665529430))
                End If
            Catch ex As Exception
                Console.WriteLine(p.a(1665529454) & ex.Message)
                Throw ex
            End Try
            ' Only reached with fileSaved set, because every failure path throws.
            Return fileSaved
        End Function

        ''' <summary>
        ''' this function gets the fields used for help selections of the attachment table
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetSimpleHelpTable() As DataTable
            Return _clsFile.GetSimpleHelpTable()
        End Function
        ''' <summary>
        ''' this function uploads a file from the system an table FileAttach 
        ''' and returns the id of the saved values
        ''' </summary>
        ''' <param name="FileAttachInfo"></param>
        ''' <param name="FileFullName"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function UploadFileData(FileAttachInfo As CLS_FileAttachInfo, FileFullName As String) As Integer
            Try
                Dim fInfo As New IO.FileInfo(FileFullName)
                Dim file As IO.FileInfo = fInfo
                ' A missing file throws instead of returning an Id.
                If (file.Exists) Then
                    Using fs As IO.FileStream = New IO.FileStream(file.FullName, IO.FileMode.Open, IO.FileAccess.Read)
                    ' The whole file is read into memory before the size limit is checked. A file
                    ' of 2 GB or more overflows CInt and fails here with an OverflowException.
                    Dim bytes As Byte() = New Byte(CInt(fs.Length) - 1) {}
                    fs.Read(bytes, 0, CInt(fs.Length))
                    ' The limit is 10485760 bytes (10 × 1024 × 1024) and is inclusive, so a file
                    ' of exactly that size is accepted.
                    If (fs.Length <= 10485760L) Then
                        FileAttachInfo.FileName = file.Name
                        FileAttachInfo.FileData = bytes
                        ' ContentType holds the extension with its leading dot, such as ".pdf",
                        ' not a MIME type.
                        FileAttachInfo.ContentType = file.Extension
                        ' The stream is closed before Save so the file is not held open during the
                        ' database call.
                        fs.Close()
                        ' Save picks insert or update from FileAttachInfo.Id, so an object with an
                        ' existing Id replaces that row's file.
                        Return Save(FileAttachInfo)
                    End If
                    fs.Close()
                    Throw New Exception(p.a(1665529398))
                    End Using
                Else
                    Throw New Exception(p.a(1665529563))
                End If
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' this functio gets the fileAttachs by the given field
        ''' the user can use includeFile = False it the user needs the files direction stored
        ''' </summary>
        ''' <param name="FileAttach"></param>
        ''' <param name="IncludeFile"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function FindBy(FileAttach As CLS_FileAttachInfo, IncludeFile As Boolean) As List(Of CLS_FileAttachInfo)
            Return _clsFile.FindBy(FileAttach, IncludeFile)
        End Function
        ''' <summary>
        ''' this function does a findBy with simple fields
        ''' </summary>
        ''' <param name="FileAttach">Request object with simple info</param>
        ''' <returns>simple info list </returns>
        ''' <remarks></remarks>
        Public Function SimpleHelpFindBy(FileAttach As CLS_FileAttachInfo) As List(Of CLS_FileAttachInfo)
            Return _clsFile.SimpleHelpFindBy(FileAttach)
        End Function
        ''' <summary>
        ''' this function updates the state of the given tempCrystalFile
        ''' </summary>
        ''' <param name="idEf_TemCrystal"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function UpdateTempCrystal(idEf_TemCrystal As Integer, filedata As Byte()) As Integer
            Try
                Return _clsFile.UpdatedbEf_TempCrystal(idEf_TemCrystal, filedata)
            Catch ex As Exception
                Console.WriteLine(String.Format(p.a(1665529583), ex.Message))
                ' Errors are logged and rethrown to the caller.
                Throw ex
            End Try
        End Function
    End Class
End Namespace
