' Manages files attached to a single field of a book row, keyed by book id, section type, row id
' and field name, by wrapping one CLS_FileFieldAttachmentDAO object. Reads and deletes pass
' straight through to that object. Save and UploadFile first validate, then look up the stored
' file name for the key and choose Insert when none is stored and Update otherwise. UploadFile
' builds the record from a file on disk, and an empty path clears the field's attachment instead.
' Validation failures are raised as exceptions rather than returned as False, and both write
' methods rewrap any exception in a new one whose message is also written to the console.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.EVRERA

Namespace eBook.BusinessLayer
    Public Class CLS_FileFieldAttachmentBAL
        ''' <summary>
        ''' conector string for the database 
        ''' </summary>
        ''' <returns>database connection string</returns>
        ''' <remarks></remarks>
        Public Property ConnectionString() As String
            Get
                ' The connection string is held only by the data-access object, so setting it here
                ' configures every call this class makes through that object.
                Return _fileFieldAttachmentDAO.ConnectionString
            End Get
            Set(value As String)
                _fileFieldAttachmentDAO.ConnectionString = value
            End Set
        End Property
        ''' <summary>
        ''' Created with the class and never replaced, so the ConnectionString property and every
        ''' method share this one instance.
        ''' </summary>
        Private _fileFieldAttachmentDAO As New CLS_FileFieldAttachmentDAO
        ''' <summary>
        ''' retuns the file name made for a specifica field
        ''' </summary>
        ''' <param name="BookId"></param>
        ''' <param name="SectionType"></param>
        ''' <param name="RowId"></param>
        ''' <param name="FieldName"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetFileName(BookId As Integer, SectionType As String, RowId As Integer, FieldName As String) As String
            ' Save and UploadFile treat a null or empty result as meaning that no attachment is
            ' stored yet for this key.
            Return _fileFieldAttachmentDAO.GetFileName(BookId, SectionType, RowId, FieldName)
        End Function

        ''' <summary>
        ''' returns the data associated to an id
        ''' </summary>
        ''' <param name="BookId"></param>
        ''' <param name="SectionType"></param>
        ''' <param name="RowId"></param>
        ''' <param name="FieldName"></param>
        ''' <returns>byte date or nothing</returns>
        ''' <remarks></remarks>
        Public Function GetFileData(BookId As Integer, SectionType As String, RowId As Integer, FieldName As String) As Byte()
            Return _fileFieldAttachmentDAO.GetFileData(BookId, SectionType, RowId, FieldName)
        End Function
        ''' <summary>
        ''' saves FILEFIELDATTACH
        ''' </summary>
        ''' <param name="FileFieldInfo">FileAttach</param>
        ''' <returns>id </returns>
        ''' <remarks></remarks>
        Public Function Save(FileFieldInfo As CLS_FileFieldAttachInfo) As Integer
            Try
                ' FileConfigurationIsValid either returns True or throws, so a failed validation
                ' ends up in the Catch below rather than skipping the write.
                If (FileConfigurationIsValid(FileFieldInfo)) Then
                    ' The stored name decides between insert and update for the four-part key, so
                    ' saving twice for the same BookId, SectionType, RowId and FieldName takes the
                    ' Update branch the second time.
                    Dim oldFileName As String = GetFileName(FileFieldInfo.BookId, FileFieldInfo.SectionType, FileFieldInfo.RowId, FileFieldInfo.FieldName)
                    If (String.IsNullOrEmpty(oldFileName)) Then
                        Return _fileFieldAttachmentDAO.Insert(FileFieldInfo)
                    Else
                        _fileFieldAttachmentDAO.Update(FileFieldInfo)
                        ' The return value of Update is not used; the result is whatever Id the
                        ' caller placed in the object.
                        Return FileFieldInfo.Id
                    End If
                End If
            Catch ex As Exception
                ' The original exception is replaced by a new one carrying only the formatted
                ' message, so its type and stack trace do not reach the caller.
                Dim message As String = String.Format(p.a(1665529535), ex.Message)
                Console.WriteLine(message)
                Throw New Exception(message)
            End Try
        End Function
        ''' <summary>
        ''' determines if the file configuraction is valid
        ''' </summary>
        ''' <param name="FileFieldInfo"></param>
        ''' <returns>true if the datos are correct to key</returns>
        ''' <remarks></remarks>
        Public Function FileConfigurationIsValid(FileFieldInfo As CLS_FileFieldAttachInfo) As Boolean
            ' Checks run in a fixed order and the first failing one throws, so a caller sees one
            ' problem at a time; for example, an object with BookId 0 and no FileName reports only
            ' the BookId error.
            If (FileFieldInfo Is Nothing) Then
                Throw New Exception(p.a(1665529668))
            ElseIf (FileFieldInfo.BookId <= 0) Then
                Throw New Exception(p.a(1665529627))
            ElseIf (String.IsNullOrEmpty(FileFieldInfo.ContentType)) Then
                Throw New Exception(p.a(1665529797))
            ElseIf (String.IsNullOrEmpty(FileFieldInfo.FieldName)) Then
                Throw New Exception(p.a(1665529742))
            ElseIf (FileFieldInfo.FileData Is Nothing OrElse FileFieldInfo.FileData.Length <= 0) Then
                Throw New Exception(p.a(1665527932))
            ElseIf (String.IsNullOrEmpty(FileFieldInfo.FileName)) Then
                Throw New Exception(p.a(1665527870))
            ElseIf (FileFieldInfo.FileSize <= 0) Then
                Throw New Exception(p.a(1665528000))
            ElseIf (FileFieldInfo.RowId <= 0) Then
                Throw New Exception(p.a(1665527954))
            ElseIf (String.IsNullOrEmpty(FileFieldInfo.SectionType)) Then
                Throw New Exception(p.a(1665528143))
            ElseIf (String.IsNullOrEmpty(FileFieldInfo.UserInitials)) Then
                Throw New Exception(p.a(1665528079))
            Else
                Return True
            End If
        End Function
        ''' <summary>
        ''' delete a FileFieldAttachment asociated to the given BookId and the SectionType
        ''' </summary>
        ''' <param name="BookId"></param>
        ''' <param name="SectionType"></param>
        ''' <param name="RowId"></param>
        ''' <param name="FieldName"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function DeleteFile(BookId As Integer, SectionType As String, RowId As Integer, FieldName As String) As Integer
            Return _fileFieldAttachmentDAO.Delete(BookId, SectionType, RowId, FieldName)
        End Function
        ''' <summary>
        ''' this function deletes a file 
        ''' </summary>
        ''' <param name="AttachmentId"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function DeleteFile(AttachmentId As Integer) As Integer
            Return _fileFieldAttachmentDAO.Delete(AttachmentId)
        End Function
        ''' <summary>
        ''' this function uploads a file to the database with according to the given parameters
        ''' </summary>
        ''' <param name="BookId"></param>
        ''' <param name="SectionType"></param>
        ''' <param name="RowId"></param>
        ''' <param name="FieldName"></param>
        ''' <param name="UserInitials"></param>
        ''' <param name="FileFullName"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function UploadFile(BookId As Integer, SectionType As String, RowId As Integer, FieldName As String, UserInitials As String, FileFullName As String) As Boolean
            Try
                ' The key is validated before anything else, so even the delete path below
                ' requires a positive BookId and RowId and a non-empty SectionType and FieldName.
                If (FieldConfigurationIsValid(BookId, SectionType, RowId, FieldName)) Then
                    ' A null or empty path means the field should be cleared: the attachment for
                    ' the key is deleted and True is returned without touching the file system.
                    If (String.IsNullOrEmpty(FileFullName)) Then
                        _fileFieldAttachmentDAO.Delete(BookId, SectionType, RowId, FieldName)
                        Return True
                    End If
                    ' A missing file or a name without an extension skips the block and reaches
                    ' the end of the function, which then yields the default value False; the
                    ' extension matters because it becomes ContentType, which validation requires.
                    If (IO.File.Exists(FileFullName) AndAlso IO.Path.HasExtension(FileFullName)) Then
                        Dim regFileInfo As New IO.FileInfo(FileFullName)
                        If (regFileInfo.Exists) Then
                            ' The stored name is read before the new record is built and is used
                            ' only to choose between Insert and Update.
                            Dim oldFileName As String = GetFileName(BookId, SectionType, RowId, FieldName)
                            Dim fileData As Byte() = CLS_FileAccess.GetFileAsByteArray(regFileInfo.FullName)
                            ' ContentType is the extension with its leading dot, for example
                            ' ".pdf" for report.pdf, and FileSize is the length of the bytes
                            ' actually read rather than the size reported by FileInfo.
                            Dim regFileAttachField = New CLS_FileFieldAttachInfo() With {
                                                                                        .BookId = BookId,
                                                                                        .ContentType = regFileInfo.Extension,
                                                                                        .FieldName = FieldName,
                                                                                        .FileData = fileData,
                                                                                        .FileName = regFileInfo.Name,
                                                                                        .FileSize = fileData.Length,
                                                                                        .RowId = RowId,
                                                                                        .SectionType = SectionType,
                                                                                        .UploadDate = Now(),
                                                                                        .UserInitials = UserInitials
                                                                                        }
                            ' Because validation throws on failure, reaching the Return below
                            ' means the record was inserted or updated; an empty file makes this
                            ' throw, and the Catch rewraps the message.
                            If (FileConfigurationIsValid(regFileAttachField)) Then
                                If (String.IsNullOrEmpty(oldFileName)) Then
                                    _fileFieldAttachmentDAO.Insert(regFileAttachField)
                                Else
                                    _fileFieldAttachmentDAO.Update(regFileAttachField)
                                End If
                            End If
                            Return True
                        End If
                    End If

                End If
            Catch ex As Exception
                ' As in Save, the caller receives a plain Exception whose message embeds the
                ' original one, and the original exception object is dropped.
                Dim message As String = String.Format(p.a(1665528311), ex.Message)
                Console.WriteLine(message)
                Throw New Exception(message)
            End Try
        End Function
        ''' <summary>
        ''' defines if the given parameters are valid
        ''' </summary>
        ''' <param name="BookId"></param>
        ''' <param name="SectionType"></param>
        ''' <param name="RowId"></param>
        ''' <param name="FieldName"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function FieldConfigurationIsValid(BookId As Integer, SectionType As String, RowId As Integer, FieldName As String) As Boolean
            ' Like FileConfigurationIsValid, this never returns False; it throws on the first
            ' failing check in the order BookId, SectionType, RowId, FieldName, so callers must
            ' expect an exception rather than test the result.
            If (BookId <= 0) Then
                Throw New Exception(p.a(1665528208))
            ElseIf (String.IsNullOrEmpty(SectionType)) Then
                Throw New Exception(p.a(1665528415))
            ElseIf (RowId <= 0) Then
                Throw New Exception(p.a(1665528382))
            ElseIf (String.IsNullOrEmpty(FieldName)) Then
                Throw New Exception(p.a(1665528570))
            Else
                Return True
            End If
        End Function
    End Class
End Namespace
