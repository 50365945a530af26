' Reads and writes records of the "gImportFail" book, each holding a UUID, series, folio and
' message. Every query first resolves the book's physical table through
' CLS_MAESTRA.GetHeaderTableName and fails if that name is blank. Reads build SQL text and map
' rows to CLS_gImportFail_Info through GetEntityFromDataRow. Inserts and updates turn the entity
' into a field list with toRowCollection and pass it to the shared Functions book routines. Delete
' keeps the row and negates its ID, while DeleteByUUID removes matching rows; operations that take
' a transaction run inside it, otherwise on ConnectionString.
Imports System.Data
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA

Namespace Data
Public Class CLS_gImportFail_DAL
    ''' <summary>
    ''' Logical book key passed to GetHeaderTableName and to Functions.InsertinBook/UpdateinBook;
    ''' every method depends on it matching a registered book.
    ''' </summary>
    Public Const BookName = "gImportFail"
    Private strConectionString As String

    Public Sub New()
        ' When the global config is missing or its connection string is empty, ConnectionString
        ' stays Nothing and callers must set the property before any other call.
        If [GLOBAL].CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString) Then
            Me.ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
        End If
    End Sub
    Public Property ConnectionString As String
        Get
            Return Me.strConectionString
        End Get

        Set(value As String)
            Me.strConectionString = value
        End Set
    End Property
    ''' <summary>
    ''' Recupera el Objeto de CLS_gImportFail_Info de la base de datos
    ''' </summary>
    ''' <param name="Id">Identificador del objeto</param>
    ''' <returns>Regresa  un objeto de tipo CLS_gImportFail_Info</returns>
    ''' <remarks>Toda funciòn de consulta debe devolver un objeto o listado segùn sea el caso en las capas superiores deberà de estar predefinido el origen de datos.
    ''' </remarks>
    Public Function GetEntityObject(ByVal Id As Integer) As CLS_gImportFail_Info
        Try
            Dim strtableName As String
            ' The table name is looked up again on every call; a blank result means the book is
            ' not registered, which is reported with Book_NotExist.
            strtableName = New CLS_MAESTRA() With {.ConnectionString = Me.ConnectionString}.GetHeaderTableName(BookName)

            If String.IsNullOrWhiteSpace(strtableName) Then
                Throw New Exception(String.Format(Mensajes.Book_NotExist, BookName))
            End If

            ' Id is an Integer, so only digits reach the SQL text; for example Id 15 gives "SELECT
            ' * FROM <table> WHERE ID = 15".
            Dim oTable As DataTable = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE ID = {1}",
                                                             strtableName,
                                                             Id), Me.ConnectionString)

            ' When oTable is Nothing, control falls out of the If and the function returns
            ' Nothing, the same as when no row matches.
            If oTable IsNot Nothing Then
                If oTable.Rows.Count > 0 Then
                    Return GetEntityFromDataRow(oTable.Rows(0))
                Else
                    Return Nothing
                End If
            End If
        Catch ex As Exception
            ' Every failure above, including Book_NotExist, is rewrapped here; only the original
            ' message text is carried into the new exception.
            Throw New Exception(String.Format(Mensajes.Error_El_Objeto_En_El_Servidor, ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Funciòn que devuelve un objeto de CLS_gImportFail_Info apartir de un registro de la base de datos
    ''' </summary>
    ''' <param name="row">Row que contiene la informaciòn acerca del registro que deseamos recuperar</param>
    ''' <returns>Devuelve un objeto de "CLS_gImportFail_Info"</returns>
    Private Function GetEntityFromDataRow(ByVal row As DataRow) As CLS_gImportFail_Info
        Try
            If row Is Nothing Then Return Nothing

            Dim mEntity As New CLS_gImportFail_Info()

            With mEntity
                ' Each column is checked for DBNull so a null value leaves the entity's default;
                ' the row must still contain all five columns, or the indexer throws and the error
                ' is wrapped below.
                If Not IsDBNull(row("ID")) Then
                    .Id = CType(row("ID"), Integer)
                End If

                If Not IsDBNull(row("UUID")) Then
                    .UUID = CType(row("UUID"), String)
                End If

                If Not IsDBNull(row("SERIE")) Then
                    .Serie = CType(row("SERIE"), String)
                End If
                If Not IsDBNull(row("FOLIO")) Then
                    .Folio = CType(row("FOLIO"), String)
                End If
                If Not IsDBNull(row("MENSAJE")) Then
                    .Mensaje = CType(row("MENSAJE"), String)
                End If
            End With

            Return mEntity
        Catch ex As Exception
            Throw New Exception(String.Format(Mensajes.Error_Obtener_El_Objeto, ex.Message))
        End Try
    End Function


    ''' <summary>
    ''' Sentencia  para insertar un registro en la tabla gImportFail
    ''' </summary>        
    Public Function Insert(ByVal EntityObject As CLS_gImportFail_Info) As Integer
        Try
            If EntityObject Is Nothing Then Throw New Exception(Mensajes.Objeto_Valido_Esta_Vacio)

            ' The entity Id is not in the field list, so the new row's ID is left to InsertinBook;
            ' this method returns whatever that call returns.
            Insert = Functions.InsertinBook(BookName, toRowCollection(EntityObject), Nothing, ConnectionString)
        Catch ex As Exception
            Dim strError As String = String.Format(Mensajes.Error_Actualizar_El_Objeto, ex.Message)
            Console.WriteLine(strError)
            Throw New Exception(strError)
        End Try
    End Function

    ''' <summary>
    ''' Sentencia para Actualizar la informaciòn de ImportError
    ''' </summary>
    Public Function Update(ByVal EntityObject As CLS_gImportFail_Info) As Integer
        Try
            If EntityObject Is Nothing Then Throw New Exception(Mensajes.Objeto_Valido_Esta_Vacio)

            ' EntityObject.Id picks the row to change; since ID is not in the field list, only
            ' UUID, SERIE, FOLIO and MENSAJE are rewritten.
            Update = Functions.UpdateinBook(BookName, toRowCollection(EntityObject), Nothing, EntityObject.Id, ConnectionString)
        Catch ex As Exception
            Dim strError As String = String.Format(Mensajes.Error_Actualizar_El_Objeto, ex.Message)
            Console.WriteLine(strError)
            Throw New Exception(strError)
        End Try
    End Function
    Private Function toRowCollection(ByVal EntityObj As CLS_gImportFail_Info) As List(Of CLS_FieldValues)
        Try
            Dim row As New List(Of CLS_FieldValues)
            Dim fechaMinima As New Date(1753, 1, 1)
            Dim Entity As CLS_gImportFail_Info = EntityObj


            With Entity
                ' The field type tells the shared book routines how to write each value into the
                ' SQL; UUID is given a different quoting type from the other three text fields.
                row.Add(New CLS_FieldValues("UUID", .UUID, ModEnums.FieldType.CadenaComillas))
                row.Add(New CLS_FieldValues("SERIE", .Serie, ModEnums.FieldType.CadenaComillasSimples))
                row.Add(New CLS_FieldValues("FOLIO", .Folio, ModEnums.FieldType.CadenaComillasSimples))
                row.Add(New CLS_FieldValues("MENSAJE", .Mensaje, ModEnums.FieldType.CadenaComillasSimples))
            End With

            Return row
        Catch ex As Exception
            Throw New Exception(String.Format(Mensajes.Error_Al_Obtener_Los_Valores_De_Campos, ex.Message))
        End Try

    End Function


    ''' <summary>
    ''' Funcion para Eliminar un Objeto de tabla en gImportFail
    ''' </summary>    
    Public Function DeleteByUUID(ByVal UUID As String, ByVal Transaction As CLS_SqlCommandWithTransaction) As Integer
        Try
            ' A blank or whitespace UUID is rejected before any database access.
            If String.IsNullOrWhiteSpace(UUID) Then
                Throw New Exception(Mensajes.Error_Los_Parametros_Son_Incorrectos)
            End If

            Dim strtableName As String
            ' The transaction is passed so the table lookup runs on the same connection and
            ' transaction as the delete.
            strtableName = New CLS_MAESTRA() With {.ConnectionString = Me.ConnectionString}.GetHeaderTableName(BookName, Transaction)
            If String.IsNullOrWhiteSpace(strtableName) Then
                Throw New Exception(String.Format(Mensajes.Book_NotExist, BookName))
            End If

            ' Single quotes are doubled so a value such as O'x becomes 'O''x' and stays inside the
            ' literal; every row with that UUID is removed, not just the first.
            Dim strSQL As String = String.Format("DELETE FROM {0} WHERE UUID = '{1}'",
                                                                                          strtableName,
                                                                                          UUID.Replace("'", "''"))
            ' With no transaction the statement runs on its own connection; otherwise it joins the
            ' caller's transaction and commits or rolls back with it.
            If Transaction Is Nothing Then
                Return SqlHelper.ExecuteNonQuery(strSQL, Me.ConnectionString)
            Else
                Return Transaction.ExecuteNonQuery(strSQL)
            End If

        Catch ex As Exception
            Throw New Exception(String.Format(Mensajes.Error_Eliminar_El_Objecto, ex.Message))
        End Try
    End Function
    ''' <summary>
    ''' Devuelve el Id del registro de gImportFail apartir de su UUID
    ''' </summary>
    ''' <param name="UUID"></param>    
    ''' <returns></returns>
    Public Function GetId(ByVal UUID As String, Optional Transaction As CLS_SqlCommandWithTransaction = Nothing) As Integer
        Try
            If String.IsNullOrWhiteSpace(UUID) Then
                Throw New Exception(Mensajes.Error_Los_Parametros_Son_Incorrectos)
            End If

            Dim mMAESTRA As New CLS_MAESTRA()
            mMAESTRA.ConnectionString = Me.ConnectionString

            Dim strBook As String

            ' The lookup follows the same transaction choice as the query below so both see the
            ' same uncommitted data.
            If Transaction Is Nothing Then
                strBook = mMAESTRA.GetHeaderTableName(BookName)
            Else
                strBook = mMAESTRA.GetHeaderTableName(BookName, Transaction)
            End If

            If String.IsNullOrWhiteSpace(strBook) Then
                Throw New Exception(String.Format(Mensajes.Book_NotExist, BookName))
            End If

            Dim strCommand As String = String.Format("SELECT ID FROM  {0} WHERE UUID = '{1}'",
                                                     strBook,
                                                     UUID.Replace("'", "''"))

            If Transaction Is Nothing Then
                ' If the scalar comes back as Nothing, CInt yields 0; when several rows share the
                ' UUID, the ID comes from the first row returned.
                Return CInt(SqlHelper.ExecuteScalar(strCommand, Me.ConnectionString))
            Else
                Return CInt(Transaction.ExecuteScalar(strCommand))
            End If

        Catch ex As Exception
            Throw New Exception(String.Format(Mensajes.Error_De_Obtener_El_ID_Del_Objeto, ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Funcion que Obtiene toda la información de la tabla gImportFail
    ''' </summary>  
    ''' <returns>Devuelve una tabla con el contenido del libro </returns>
    Public Function GetAll() As DataTable
        Try
            Dim strtableName As String
            strtableName = New CLS_MAESTRA() With {.ConnectionString = Me.ConnectionString}.GetHeaderTableName(BookName)

            If String.IsNullOrWhiteSpace(strtableName) Then
                Throw New Exception(String.Format(Mensajes.Book_NotExist, BookName))
            End If

            ' No filter is applied, so rows soft-deleted by Delete, with negative IDs, are
            ' returned too.
            Dim strSQL As String = String.Format("SELECT * FROM {0}",
                                                 strtableName)

            Dim dt As DataTable
            dt = SqlHelper.ExecuteDatatable(strSQL, Me.ConnectionString)

            Return dt
        Catch ex As Exception
            Throw New Exception(String.Format(Mensajes.Error_Obtener_Elementos_De_Tabla, ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Sentencia para Elimniar ImportError
    ''' </summary>
    Public Function Delete(ByVal Id As Integer,
                           Optional Transaction As CLS_SqlCommandWithTransaction = Nothing) As Integer
        Dim row As List(Of CLS_FieldValues)

        Try

            ' An Id of zero or less skips all work and the function returns 0, the Integer
            ' default.
            If Id > 0 Then
                row = New List(Of CLS_FieldValues)
                ' Soft delete: the ID is replaced by its negative, so Id 42 becomes -42; the row
                ' stays in the table but GetEntityObject(42) no longer finds it.
                row.Add(New CLS_FieldValues("ID", CStr(-Id), ModEnums.FieldType.NumeroSinComillas))

                ' Without a transaction the update uses the connection-string overload; otherwise
                ' it runs inside the caller's transaction.
                If Transaction Is Nothing Then
                    Return Functions.UpdateinBook(BookName, row, Nothing, Id, Me.ConnectionString)
                End If

                Return Functions.UpdateinBook(BookName, row, Nothing, Id, Transaction)
            End If
        Catch ex As Exception
            Dim strError As String = String.Format(Mensajes.Error_Eliminar_Objeto, ex.Message)
            Console.WriteLine(strError)
            Throw New Exception(strError)
        End Try
    End Function
End Class
End Namespace
