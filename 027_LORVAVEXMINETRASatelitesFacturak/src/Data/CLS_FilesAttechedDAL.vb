' Reads rows of the attached-files table into CLS_FilesAttechedInfo objects and writes them back.
' Every method first builds a CLS_MAESTRA with this instance's connection string and asks it for
' the header table name for "gFiles_Attached". If that name comes back empty, the method does
' nothing and returns Nothing, which is 0 for the Integer methods. The read methods run a SELECT
' through SqlHelper and turn each row into an entity with the DataRow overload of
' GetEntityObjects. Insert and Update build a CLS_FieldValues list and pass it to Functions with
' the book name. ConnectionString must be set, by the constructor or by the caller, before any of
' these calls.
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.EVRERA.DataAccess

Namespace Data
    Public Class CLS_FilesAttechedDAL

        Public Const m_BookName As String = "gFilesAttached"
        ''' <summary>
        ''' Each public method overwrites this with a freshly looked-up table name, so it only holds
        ''' the result of the most recent call.
        ''' </summary>
        Private m_TableName As String = String.Empty

        Private p_ConnectionString As String

        ''' <summary>
        ''' Takes the system-wide connection string only when it is non-blank; otherwise
        ''' ConnectionString stays Nothing until the caller assigns it.
        ''' </summary>
        Public Sub New()
            If Not String.IsNullOrWhiteSpace(PROCNASA.GLOBAL.CONFIG.SystemConnectionString) Then
                Me.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString
            End If
        End Sub

        Public Property ConnectionString As String
            Get
                Return p_ConnectionString
            End Get
            Set(ByVal value As String)
                p_ConnectionString = value
            End Set
        End Property

        ''' <summary>
        ''' Builds one entity from a single row. Each column is copied only when it is not DBNull,
        ''' so a null leaves that property at its default (0 or Nothing). A row without one of the
        ''' six column names makes the DataRow indexer throw. The table-name lookup does not feed
        ''' the mapping, but it still decides the outcome: an empty name returns Nothing, even for a
        ''' valid row.
        ''' </summary>
        Public Function GetEntityObjects(ByVal Row As DataRow) As Entity.CLS_FilesAttechedInfo
            Try
                Dim Session As New CLS_MAESTRA
                Session.ConnectionString = Me.p_ConnectionString
                Me.m_TableName = Session.GetHeaderTableName("gFiles_Attached")
                If Not String.IsNullOrEmpty(Me.m_TableName) Then

                    Dim FileAttachedInfo As New Entity.CLS_FilesAttechedInfo
                    With FileAttachedInfo
                        If Not IsDBNull(Row("Id")) Then .Id = CInt(Row("Id"))
                        If Not IsDBNull(Row("Descripcion")) Then .Descripcion = CStr(Row("Descripcion"))
                        If Not IsDBNull(Row("Nombre")) Then .Nombre = CStr(Row("Nombre"))
                        If Not IsDBNull(Row("Ruta_Archivo")) Then .Ruta_Archivo = CStr(Row("Ruta_Archivo"))
                        If Not IsDBNull(Row("gMaestraId")) Then .gMaestraId = CInt(Row("gMaestraId"))
                        If Not IsDBNull(Row("FileUploadedId")) Then .FileUploadedId = CInt(Row("FileUploadedId"))
                    End With
                    Return FileAttachedInfo
                Else
                    Return Nothing
                End If
            Catch ex As Exception
                ' Any failure is rethrown as a plain Exception carrying only the original message,
                ' so the original exception type and stack trace do not reach the caller.
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Returns every row of the table as entities. It returns Nothing, not an empty list, when
        ''' the table name is empty, when the query returns no table or when the table has no rows,
        ''' so callers must test for Nothing.
        ''' </summary>
        Public Function GetEntityObjects() As List(Of Entity.CLS_FilesAttechedInfo)
            Try
                Dim Session As New CLS_MAESTRA
                Session.ConnectionString = Me.p_ConnectionString
                Me.m_TableName = Session.GetHeaderTableName("gFiles_Attached")
                If Not String.IsNullOrEmpty(Me.m_TableName) Then
                    Dim dtFilesAttached As DataTable = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0}", Me.m_TableName), Me.ConnectionString)
                    If dtFilesAttached IsNot Nothing Then
                        If dtFilesAttached.Rows.Count > 0 Then
                            Dim FilesAttached As New List(Of Entity.CLS_FilesAttechedInfo)
                            For Each Row As DataRow In dtFilesAttached.Rows
                                ' Each row goes through the DataRow overload, which repeats the
                                ' table-name lookup with a new CLS_MAESTRA. For example, 10 rows
                                ' cost 11 lookups.
                                FilesAttached.Add(GetEntityObjects(Row))
                            Next
                            Return FilesAttached
                        End If
                    End If
                End If
                Return Nothing

            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Loads one record by Id. The integer Id is formatted straight into the WHERE clause, and
        ''' only the first returned row is mapped.
        ''' </summary>
        Public Function GetEntityObjects(ByVal Id As Integer) As Entity.CLS_FilesAttechedInfo
            Try
                Dim Session As New CLS_MAESTRA
                Session.ConnectionString = Me.p_ConnectionString
                Me.m_TableName = Session.GetHeaderTableName("gFiles_Attached")
                If Not String.IsNullOrEmpty(Me.m_TableName) Then
                    Dim dtFilesAttached As DataTable = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE Id = {1}", Me.m_TableName, Id), Me.ConnectionString)
                    If dtFilesAttached IsNot Nothing Then
                        If dtFilesAttached.Rows.Count > 0 Then
                            Return GetEntityObjects(dtFilesAttached.Rows(0))
                        End If
                    End If
                End If
                Return Nothing

            Catch ex As Exception
                ' Unlike most methods here, this one rethrows the caught exception object itself
                ' instead of wrapping its message.
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' The parameter is matched against the gMaestraId column. For example, 42 returns every
        ''' attachment row with gMaestraId = 42. When nothing matches, the result is Nothing, not an
        ''' empty list.
        ''' </summary>
        Public Function GetEntityObjectsBygMaestraId(ByVal ComprobanteId As Integer) As List(Of Entity.CLS_FilesAttechedInfo)
            Try
                Dim Session As New CLS_MAESTRA
                Session.ConnectionString = Me.p_ConnectionString
                Me.m_TableName = Session.GetHeaderTableName("gFiles_Attached")
                If Not String.IsNullOrEmpty(Me.m_TableName) Then
                    Dim dtFilesAttached As DataTable = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE gMaestraId = {1}", Me.m_TableName, ComprobanteId), Me.ConnectionString)
                    If dtFilesAttached IsNot Nothing Then
                        If dtFilesAttached.Rows.Count > 0 Then
                            Dim FilesAttached As New List(Of Entity.CLS_FilesAttechedInfo)
                            For Each Row As DataRow In dtFilesAttached.Rows
                                FilesAttached.Add(GetEntityObjects(Row))
                            Next
                            Return FilesAttached
                        End If
                    End If
                End If
                Return Nothing
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Returns whatever Functions.InsertinBook returns for the five listed columns; Id is not
        ''' sent. A null entity or an empty table name falls through to Return Nothing, which
        ''' arrives as 0 for an Integer.
        ''' </summary>
        Public Function Insert(ByVal FilesAttachedInfo As Entity.CLS_FilesAttechedInfo) As Integer
            Try
                Dim Session As New CLS_MAESTRA
                Session.ConnectionString = Me.p_ConnectionString
                Me.m_TableName = Session.GetHeaderTableName("gFiles_Attached")
                If FilesAttachedInfo IsNot Nothing Then
                    With FilesAttachedInfo
                        Dim Fields As New List(Of CLS_FieldValues)
                        Fields.Add(New CLS_FieldValues("Descripcion", .Descripcion))
                        Fields.Add(New CLS_FieldValues("Nombre", .Nombre))
                        Fields.Add(New CLS_FieldValues("Ruta_Archivo", .Ruta_Archivo))
                        ' The two id fields are tagged as numbers, while the three text fields use
                        ' the constructor without a field type.
                        Fields.Add(New CLS_FieldValues("FileUploadedId", .FileUploadedId, ModEnums.FieldType.Number))
                        Fields.Add(New CLS_FieldValues("gMaestraId", .gMaestraId, ModEnums.FieldType.Number))
                        ' The looked-up table name only decides whether the insert happens;
                        ' InsertinBook receives the book name gFiles_Attached, not the table name.
                        If Not String.IsNullOrWhiteSpace(Me.m_TableName) Then
                            Return Functions.InsertinBook(("gFiles_Attached"), Fields, Nothing, Me.p_ConnectionString)
                        End If
                    End With
                End If
                Return Nothing

            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Sends the same five fields as Insert and passes the entity's Id to UpdateinBook to pick
        ''' the row to change. An entity whose Id was never set passes 0.
        ''' </summary>
        Public Function Update(ByVal FilesAttachedInfo As Entity.CLS_FilesAttechedInfo) As Integer
            Try
                Dim Session As New CLS_MAESTRA
                Session.ConnectionString = Me.p_ConnectionString
                Me.m_TableName = Session.GetHeaderTableName("gFiles_Attached")
                If FilesAttachedInfo IsNot Nothing Then
                    With FilesAttachedInfo
                        Dim Fields As New List(Of CLS_FieldValues)
                        Fields.Add(New CLS_FieldValues("Descripcion", .Descripcion))
                        Fields.Add(New CLS_FieldValues("Nombre", .Nombre))
                        Fields.Add(New CLS_FieldValues("Ruta_Archivo", .Ruta_Archivo))
                        Fields.Add(New CLS_FieldValues("FileUploadedId", .FileUploadedId, ModEnums.FieldType.Number))
                        Fields.Add(New CLS_FieldValues("gMaestraId", .gMaestraId, ModEnums.FieldType.Number))
                        If Not String.IsNullOrWhiteSpace(Me.m_TableName) Then
                            ' Unlike Insert, this call reads the connection through the
                            ' ConnectionString property, which returns the same backing field.
                            Return Functions.UpdateinBook(("gFiles_Attached"), Fields, Nothing, .Id, Me.ConnectionString)
                        End If
                    End With
                End If
                Return Nothing
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        Public Function Delete(ByVal Id As Integer) As Integer
            Try
                Dim Session As New CLS_MAESTRA
                Session.ConnectionString = Me.p_ConnectionString
                Me.m_TableName = Session.GetHeaderTableName("gFiles_Attached")
                If Not String.IsNullOrEmpty(Me.m_TableName) Then
                    Return SqlHelper.ExecuteScalar(String.Format("DELETE FROM {0} WHERE Id = {1}; SELECT @@ROWCOUNT", Me.m_TableName, Id), Me.ConnectionString, 0)
                End If
                Return Nothing
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function
    End Class
End Namespace
