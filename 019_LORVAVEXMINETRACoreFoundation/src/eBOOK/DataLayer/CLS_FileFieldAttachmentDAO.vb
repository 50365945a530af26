Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace eBOOK.DataLayer
    ''' <summary>
    ''' Files attached to a field of a document (table FileFieldAttachment), found by book,
    ''' section, row and field.
    ''' </summary>
    Public Class CLS_FileFieldAttachmentDAO
        Public Const TableName As String = "FileFieldAttachment"

        Public Property ConnectionString As String = PROCNASA.GLOBAL.CONFIG?.SystemConnectionString

        Private Const Place As String = "[BookId] = @p0 AND [SectionType] = @p1 AND [RowId] = @p2 AND [FieldName] = @p3"

        Public Function GetFileName(ByVal BookId As Integer, ByVal SectionType As String, ByVal RowId As Integer, ByVal FieldName As String) As String
            Return Convert.ToString(GetValue(ConnectionString, String.Format("SELECT [FileName] FROM [{0}] WHERE {1}", TableName, Place), BookId, SectionType, RowId, FieldName))
        End Function

        Public Function GetFileData(ByVal BookId As Integer, ByVal SectionType As String, ByVal RowId As Integer, ByVal FieldName As String) As Byte()
            Return TryCast(GetValue(ConnectionString, String.Format("SELECT [FileData] FROM [{0}] WHERE {1}", TableName, Place), BookId, SectionType, RowId, FieldName), Byte())
        End Function

        Public Function Insert(ByVal FileFieldInfo As CLS_FileFieldAttachInfo) As Integer
            FileFieldInfo.Id = InsertEntity(ConnectionString, TableName, FileFieldInfo, "Id")
            Return FileFieldInfo.Id
        End Function

        Public Function Update(ByVal FileFieldInfo As CLS_FileFieldAttachInfo) As Integer
            Return UpdateEntity(ConnectionString, TableName, FileFieldInfo, "Id")
        End Function

        Public Function Delete(ByVal AttachmentId As Integer) As Integer
            Return Execute(ConnectionString, String.Format("DELETE FROM [{0}] WHERE [Id] = @p0", TableName), AttachmentId)
        End Function

        Public Function Delete(ByVal BookId As Integer, ByVal SectionType As String, ByVal RowId As Integer, ByVal FieldName As String) As Integer
            Return Execute(ConnectionString, String.Format("DELETE FROM [{0}] WHERE {1}", TableName, Place), BookId, SectionType, RowId, FieldName)
        End Function
    End Class
End Namespace
