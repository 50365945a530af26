' Reads and writes rows of the EXEC02 table, mapping the identity column Id and the columns GRP1,
' PATH and ICON onto CLS_OptionTypeInfo's Id, OptionType, Path and Icon. Each query is built as a
' SQL string, with text values passed through Funciones.sqlEscape, and run against
' ConnectionString, which a constructor takes either from [GLOBAL].CONFIG or from the caller.
' Insert, Update, Delete and the two keyed lookups go through SQL.SQLDisconectedSchema, while
' GetId, GetOptionTypeTable and FindBy go through SqlHelper. The lookups that return entities turn
' each DataRow into an object with GetEntityObject(Row), and FindBy builds its WHERE clause piece
' by piece with AddCondition.
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess

Namespace Estuder.DataLayer
''' <summary>
''' Tabla Option Type Info
''' </summary>
Public Class CLS_EXEC02

    ''' <summary>
    ''' Default constructor.
    ''' </summary>
    Public Sub New()
        ' When the global configuration is not loaded, ConnectionString stays Nothing, and every
        ' later query is handed Nothing unless the property is set afterwards.
        If [GLOBAL].CONFIG IsNot Nothing Then
            Me.ConnectionString = [GLOBAL].CONFIG.EstuderConnectionString
        End If
    End Sub

    ''' <summary>
    ''' Constructor that gets a custom connection string
    ''' </summary>
    Public Sub New(ConnectionString As String)
        Me.ConnectionString = ConnectionString
    End Sub

    ''' <summary>
    ''' Custom connection string.
    ''' </summary>
    Public Property ConnectionString As String

    ''' <summary>
    ''' Persists an object IN EXEC02 table.
    ''' </summary>
    ''' <returns>New ID</returns>
    Public Function Insert(ExeConfig As CLS_OptionTypeInfo) As Integer
        Try
            If ExeConfig IsNot Nothing Then
                With ExeConfig
                    ' The batch runs the INSERT and then SELECT scope_identity(), so the scalar
                    ' returned is the identity value generated by this insert, cast to int, which
                    ' becomes the new Id.
                    Return CInt(SQL.SQLDisconectedSchema.ExecuteScalar("INSERT INTO EXEC02 (GRP1, PATH, ICON) VALUES ('" & Funciones.sqlEscape(.OptionType) & "', '" & Funciones.sqlEscape(.Path) & "', '" & Funciones.sqlEscape(.Icon) & "') SELECT CAST(scope_identity() AS int)", ConnectionString))
                End With
            Else
                ' This throw happens inside the Try, so the caller receives it through the Catch
                ' below, prefixed with the insert error text.
                Throw New Exception("[CLS_EXEC02.Insert(ExeConfig as CLS_OptionTypeInfo] The parameter customer object is null.")
            End If
        Catch ex As Exception
            ' Each Catch in this class logs to the console and throws a new plain Exception that
            ' carries only the message text, so callers get neither the original exception type
            ' nor its stack trace.
            Dim errMessage As String = String.Format("Error trying to insert EXEC02 entity object: {0}", ex.Message)
            Console.WriteLine(errMessage)
            Throw New Exception(errMessage)
        End Try
    End Function


    ''' <summary>
    ''' Updates an object in EXEC02 table.
    ''' </summary>
    ''' <returns>Rows afected</returns>
    Public Function Update(ExeConfig As CLS_OptionTypeInfo) As Integer
        Try
            If ExeConfig IsNot Nothing Then
                With ExeConfig
                    ' SELECT @@ROWCOUNT runs right after the UPDATE, so the scalar is the number
                    ' of rows it changed: with an Id of 7 that matches no row, the result is 0.
                    Return CInt(SQL.SQLDisconectedSchema.ExecuteScalar(String.Format("UPDATE EXEC02 SET GRP1 = '{0}', PATH = '{1}', ICON = '{2}' WHERE Id = {3} SELECT @@ROWCOUNT", Funciones.sqlEscape(.OptionType), Funciones.sqlEscape(.Path), Funciones.sqlEscape(.Icon), .Id), ConnectionString))
                End With
            Else
                Throw New Exception("[CLS_EXEC02.Insert(ExeConfig as CLS_OptionTypeInfo] The parameter customer object is null.")
            End If
        Catch ex As Exception
            Dim errMessage As String = String.Format("Error trying to update EXEC02 entity object: {0}", ex.Message)
            Console.WriteLine(errMessage)
            Throw New Exception(errMessage)
        End Try
    End Function


    ''' <summary>
    ''' Deletes an object IN EXEC02 table.
    ''' </summary>
    ''' <returns>Rows afected</returns>
    Public Function Delete(ExeConfig As CLS_OptionTypeInfo) As Integer
        Try
            If ExeConfig IsNot Nothing Then
                With ExeConfig
                    ' Only .Id is used to choose the row, and @@ROWCOUNT gives 1 when that row
                    ' existed and 0 when it did not.
                    Return CInt(SQL.SQLDisconectedSchema.ExecuteScalar(String.Format("DELETE FROM EXEC02 WHERE Id = {0} SELECT @@ROWCOUNT", .Id), ConnectionString))
                End With
            Else
                Throw New Exception("[CLS_EXEC02.Insert(ExeConfig as CLS_OptionTypeInfo] The parameter customer object is null.")
            End If
        Catch ex As Exception
            Dim errMessage As String = String.Format("Error trying to delete EXEC02 entity object: {0}", ex.Message)
            Console.WriteLine(errMessage)
            Throw New Exception(errMessage)
        End Try
    End Function


    ''' <summary>
    ''' Gets an EXEC02 object
    ''' </summary>
    Public Function GetEntityObject(Id As Integer) As CLS_OptionTypeInfo
        Dim dt As DataTable

        Try
            dt = SQL.SQLDisconectedSchema.ExecuteDatatable(String.Format("SELECT * FROM EXEC02 WHERE Id = {0}", Id), ConnectionString)
            ' A Nothing table jumps to L_notFound, so it is handled the same way as an empty
            ' result.
            If dt Is Nothing Then GoTo L_notFound

            If dt.Rows.Count > 0 Then
                ' Id is the table's identity, so at most one row is expected and only the first is
                ' mapped.
                Return GetEntityObject(dt.Rows(0))
            Else
L_notFound:
                ' When nothing is found, a new default CLS_OptionTypeInfo is returned instead of
                ' Nothing, so callers must compare its fields with the defaults to detect a miss.
                Return New CLS_OptionTypeInfo
            End If

        Catch ex As Exception
            Dim errMessage As String = String.Format("[GetEntityObject] ex.Message: {0}", ex.Message)
            Console.WriteLine(errMessage)
            Throw New Exception(errMessage)
        End Try
    End Function


    ''' <summary>
    ''' Gets an EXEC02 object
    ''' </summary>
    Public Function GetEntityObject(OptionType As String) As CLS_OptionTypeInfo
        Dim dt As DataTable

        Try
            ' GRP1 is matched exactly after escaping. If several rows share it, only the first is
            ' mapped, and since there is no ORDER BY, the server decides which row comes first.
            dt = SQL.SQLDisconectedSchema.ExecuteDatatable(String.Format("SELECT * FROM EXEC02 WHERE GRP1 = '{0}'", Funciones.sqlEscape(OptionType)), ConnectionString)
            If dt Is Nothing Then GoTo L_notFound

            If dt.Rows.Count > 0 Then
                Return GetEntityObject(dt.Rows(0))
            Else
L_notFound:
                Return New CLS_OptionTypeInfo
            End If

        Catch ex As Exception
            Dim errMessage As String = String.Format("[GetEntityObject] ex.Message: {0}", ex.Message)
            Console.WriteLine(errMessage)
            Throw New Exception(errMessage)
        End Try
    End Function


    ''' <summary>
    ''' Gets an CLS_OptionTypeInfo object.
    ''' </summary>
    Public Function GetEntityObject(Row As DataRow) As CLS_OptionTypeInfo
        Try
            If Row IsNot Nothing Then
                Dim result As New CLS_OptionTypeInfo
                With result
                    ' A DBNull Id leaves the object's default Id in place.
                    If Not IsDBNull(Row("Id")) Then .Id = CInt(Row("Id"))
                    ' For a DBNull column ToString gives an empty string, and Trim removes
                    ' surrounding spaces, so "ABC  " is stored as "ABC".
                    .OptionType = Row("GRP1").ToString().Trim()
                    .Path = Row("PATH").ToString().Trim()
                    .Icon = Row("ICON").ToString().Trim()
                End With
                Return result
            Else
                Throw New Exception("[GetEntityObject] The passed DataRow is null.")

            End If
        Catch ex As Exception
            Dim errMessage As String = String.Format("[GetEntityObject] ex.Message: {0}", ex.Message)
            Console.WriteLine(errMessage)
            Throw New Exception(errMessage)
        End Try
    End Function
    
    ''' <summary>
    ''' Get optiontype info Id for an especific option type info
    ''' </summary>
    ''' <returns>0 if not found.</returns>
    Public Function GetId(OptionType As String) As Integer
        ' TOP 1 keeps the result to one Id even when several rows share the same GRP1.
        Return CInt(SqlHelper.ExecuteScalar(String.Format("SELECT TOP 1 Id FROM EXEC02 WHERE GRP1 = '{0}'", Funciones.sqlEscape(OptionType)), ConnectionString))
    End Function

    ''' <summary>
    ''' Get option type table
    ''' </summary>
    Public Function GetOptionTypeTable() As DataTable
        ' Returns the raw columns without mapping them to objects, sorted by GRP1.
        Return SqlHelper.ExecuteDatatable("SELECT Id, GRP1, PATH, ICON FROM EXEC02 ORDER BY GRP1", ConnectionString)
    End Function

    ''' <summary>
    ''' Busca una Opcion con los parametros especificados
    ''' </summary>
    ''' <param name="Executable">Programa</param>
    Function FindBy(Executable As CLS_OptionTypeInfo) As List(Of CLS_OptionTypeInfo)
        Try
            If Executable IsNot Nothing Then
                ' A fresh object supplies the default value of each field. Only fields of the
                ' argument that differ from these defaults become filter conditions.
                Dim defaultExecutable As New CLS_OptionTypeInfo
                Dim strWHERE As New Text.StringBuilder

                With defaultExecutable
                    ' Strings are compared case-insensitively after trimming, but the condition
                    ' uses the argument's original, untrimmed value.
                    If Executable.Icon.Trim().ToUpper() <> .Icon.Trim().ToUpper() _
                    Then strWHERE.Append(AddCondition(strWHERE.ToString(), "ICON", Executable.Icon))

                    ' Id goes through AddCondition as text, so it is quoted like the string
                    ' columns, for example Id = '5'.
                    If Executable.Id <> .Id _
                    Then strWHERE.Append(AddCondition(strWHERE.ToString(), "Id", Executable.Id))

                    If Executable.Path.Trim().ToUpper() <> .Path.Trim().ToUpper() _
                    Then strWHERE.Append(AddCondition(strWHERE.ToString(), "PATH", Executable.Path))

                    If Executable.OptionType.Trim().ToUpper() <> .OptionType.Trim().ToUpper() _
                    Then strWHERE.Append(AddCondition(strWHERE.ToString(), "GRP1", Executable.OptionType))
                End With

                ' With Icon "a" and Path "b" set, the builder holds "ICON = 'a' AND PATH = 'b'"
                ' and becomes "WHERE ICON = 'a' AND PATH = 'b'". If no field differs, it stays
                ' empty and every row is returned.
                If strWHERE.ToString().Trim() <> String.Empty _
                Then strWHERE = New Text.StringBuilder(String.Format("WHERE {0}", strWHERE.ToString()))

                Dim dt As DataTable
                dt = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM EXEC02 {0} ORDER BY GRP1", strWHERE), ConnectionString)
                ' When no row matches, or the argument is Nothing, control reaches End Function,
                ' so the caller gets Nothing rather than an empty list.
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    Dim lstResult As New List(Of CLS_OptionTypeInfo)
                    For Each dr As DataRow In dt.Rows
                        lstResult.Add(GetEntityObject(dr))
                    Next
                    Return lstResult
                End If
            Else
                ' Unlike Insert, Update and Delete, a Nothing argument is only logged here and
                ' does not throw.
                Console.WriteLine("[CLS_EXEC02.FindBy(executable as CLS_OptionTypeInfo] The parameter executable is null.")
            End If
        Catch ex As Exception
            Dim errMessage As String = String.Format("Error trying to search a method in EXEC02 entity: {0}", ex.Message)
            Console.WriteLine(errMessage)
            Throw New Exception(errMessage)

        End Try

    End Function


    ''' <summary>
    ''' Agrega una condicion
    ''' </summary>
    ''' <param name="condition">Condiciones actuales</param>
    ''' <param name="field">Campo</param>
    ''' <param name="fieldValue">Valor del campo</param>
    Private Function AddCondition(ByVal condition As String, ByVal field As String, ByVal fieldValue As String) As String
        ' Returns one condition, prefixed with " AND " only when the existing condition text is
        ' non-empty. FindBy passes its builder's current text, so the first condition has no
        ' prefix.
        Dim strResult As New Text.StringBuilder
        If Not String.IsNullOrEmpty(condition) Then strResult.Append(" AND ")
        strResult.Append(String.Format("{0} = '{1}'", field, Funciones.sqlEscape(fieldValue)))
        Return strResult.ToString()
    End Function


End Class
End Namespace
