' Reads and writes cancellation voucher records kept in the "ComprobantesACancelar" book. Every
' read first resolves the book's physical table through CLS_MAESTRA, then runs a SQL text through
' SqlHelper, and single-record reads turn the first row into an entity with MapRowObject. Writes
' go the other way: MapEntityValues flattens the entity into typed field values that InsertinBook
' or UpdateinBook store under the same book name. The only shared state is ConnectionString, which
' the constructor takes from the global configuration when it is available. Each public method
' rewraps any failure in a plain Exception whose message includes the inner message.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Namespace DataLayer

    Public Class CLS_ComprobantesACancelar_DAL

#Region "Constantes"
        '*****************************************************************************
        '/// <summary>
        '/// Representa el nombre del libro en el cual se almacenaran estos registros
        '/// </summary>
        Public Const BookName As String = "ComprobantesACancelar"
#End Region
#Region "Variables"

#End Region
#Region "Constructores"
        '*****************************************************************************
        '/// <summary>
        '/// Este método es el constructor de la clase
        '/// </summary>
        Public Sub New()
            ' ConnectionString is copied only when the global configuration exists and holds a
            ' non-empty string. Otherwise it stays Nothing, and the caller must assign it before
            ' calling any query or write.
            If PROCNASA.GLOBAL.CONFIG IsNot Nothing Then
                If Not String.IsNullOrEmpty(PROCNASA.GLOBAL.CONFIG.SystemConnectionString) Then
                    ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString
                End If
            End If
        End Sub
#End Region
#Region "Propiedades"

        Public Property ConnectionString As String

#End Region
        'Metodos


        Public Function GetEntityObject(Id As Int32) As EntityObjects.CLS_ComprobantesACancelar_Info
            Try
                ' The table name is looked up again on every call, using a new CLS_MAESTRA that
                ' shares this instance's connection string.
                Dim _Libro As String = New CLS_MAESTRA With
                            {
                                .ConnectionString = Me.ConnectionString
                            }.GetHeaderTableName(BookName)

                ' An empty or whitespace table name means the book cannot be resolved. The
                ' exception thrown below is caught by this method's own Catch, so the caller sees
                ' both messages joined.
                If Not String.IsNullOrWhiteSpace(_Libro) Then
                    ' Id is an Int32, so the formatted text holds only digits. For example, Id 42
                    ' gives "SELECT * FROM <table> WHERE ID = 42".
                    Dim Result As DataTable = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE ID = {1}", _Libro, Id), Me.ConnectionString)
                    If Result IsNot Nothing Then
                        If Result.Rows.Count > 0 Then
                            ' Only the first row is mapped. Any further rows with the same ID are
                            ' ignored.
                            Return MapRowObject(Result.Rows(0))
                        Else
                            Return Nothing
                        End If
                    End If
                Else
                    Throw New Exception(String.Format("No existe el libro {0} para almacenar los datos", BookName))
                End If
            Catch ex As Exception
                Throw New Exception(String.Format("Error al obtener el objeto ComprobantesACancelar. Error: {0}", ex.Message))
            End Try
            ' Reached when SqlHelper returns no table at all, so the caller gets Nothing, just as
            ' when no row matches.
            Return Nothing
        End Function

        Public Function GetEntityObject(UUID As String) As EntityObjects.CLS_ComprobantesACancelar_Info
            Try
                Dim _Libro As String = New CLS_MAESTRA With
                            {
                                .ConnectionString = Me.ConnectionString
                            }.GetHeaderTableName(BookName)

                If Not String.IsNullOrWhiteSpace(_Libro) Then
                    ' A null UUID becomes an empty string, and each single quote is doubled so the
                    ' literal stays closed. For example, ab'c becomes 'ab''c'.
                    Dim Result As DataTable = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE {1} = '{2}'", _Libro, "UUID", If(UUID, String.Empty).Replace("'", "''")), Me.ConnectionString)
                    If Result IsNot Nothing Then
                        If Result.Rows.Count > 0 Then
                            Return MapRowObject(Result.Rows(0))
                        Else
                            Return Nothing
                        End If
                    End If
                Else
                    Throw New Exception(String.Format("No existe el libro {0} para almacenar los datos", BookName))
                End If
            Catch ex As Exception
                Throw New Exception(String.Format("Error al obtener el objeto ComprobantesACancelar. Error: {0}", ex.Message))
            End Try
            Return Nothing
        End Function

        Public Function GetId(UUID As String) As Integer
            Try
                Dim _Libro As String = New CLS_MAESTRA With
                            {
                                .ConnectionString = Me.ConnectionString
                            }.GetHeaderTableName(BookName)

                If Not String.IsNullOrWhiteSpace(_Libro) Then
                    ' The first column of the first row is converted with CInt. If the scalar
                    ' comes back as Nothing, CInt yields 0, so 0 can mean that no record has this
                    ' UUID.
                    Return CInt(PROCNASA.DataAccess.SqlHelper.ExecuteScalar(String.Format("SELECT ID FROM {0} WHERE {1} = '{2}'", _Libro, "UUID", If(UUID, String.Empty).Replace("'", "''")), Me.ConnectionString))
                Else
                    Throw New Exception(String.Format("No existe el libro {0} para almacenar los datos", BookName))
                End If
            Catch ex As Exception
                Throw New Exception(String.Format("Error al obtener el Id del objeto ComprobantesACancelar. Error: {0}", ex.Message))
            End Try
            Return Nothing
        End Function

        Public Function GetVigentes() As DataTable
            Try
                Dim _Libro As String = New CLS_MAESTRA With
                            {
                                .ConnectionString = Me.ConnectionString
                            }.GetHeaderTableName(BookName)

                If Not String.IsNullOrWhiteSpace(_Libro) Then
                    ' Keeps rows whose Cancelado is false. Under SQL's three-valued logic, rows
                    ' with a NULL Cancelado are left out as well.
                    Dim Result As DataTable = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE NOT {1}", _Libro, "Cancelado"), Me.ConnectionString)
                    If Result IsNot Nothing Then
                        ' The raw DataTable is returned without mapping, so callers read the
                        ' columns by the names used in MapRowObject.
                        Return Result
                    End If
                Else
                    Throw New Exception(String.Format("No existe el libro {0} para almacenar los datos", BookName))
                End If
            Catch ex As Exception
                Throw New Exception(String.Format("Error al obtener los objetos ComprobantesACancelar. Error: {0}", ex.Message))
            End Try
            Return Nothing
        End Function

        Public Function GetAcuses() As DataTable
            Try
                Dim _Libro As String = New CLS_MAESTRA With
                            {
                                .ConnectionString = Me.ConnectionString
                            }.GetHeaderTableName(BookName)

                If Not String.IsNullOrWhiteSpace(_Libro) Then
                    ' Narrows the rows returned by GetVigentes to those that already have a stored
                    ' Acuse.
                    Dim Result As DataTable = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE NOT Cancelado AND Acuse Is Not null", _Libro), Me.ConnectionString)
                    If Result IsNot Nothing Then
                        Return Result
                    End If
                Else
                    Throw New Exception(String.Format("No existe el libro {0} para almacenar los datos", BookName))
                End If
            Catch ex As Exception
                Throw New Exception(String.Format("Error al obtener los objetos ComprobantesACancelar. Error: {0}", ex.Message))
            End Try
            Return Nothing
        End Function

        Private Function MapRowObject(row As DataRow) As EntityObjects.CLS_ComprobantesACancelar_Info
            Try
                Dim Horarios As New EntityObjects.CancelacionConfigDailyHours()
                ' A missing row gives Nothing rather than an empty entity.
                If row Is Nothing Then Return Nothing
                Dim prev As New EntityObjects.CLS_ComprobantesACancelar_Info()
                With prev
                    ' Each column is checked for DBNull so that the property keeps its default
                    ' value instead of failing on conversion. Every column named here must exist
                    ' in the query result; a missing one throws, and the error is rewrapped below.
                    If Not IsDBNull(row("ID")) Then .Id = row("ID")
                    If Not IsDBNull(row("FECHA_EMISION")) Then .FechaEmision = row("FECHA_EMISION")
                    If Not IsDBNull(row("FECHA_TIMBRADO")) Then .FechaTimbrado = row("FECHA_TIMBRADO")
                    If Not IsDBNull(row("SERIE")) Then .Serie = row("SERIE")
                    If Not IsDBNull(row("FOLIO")) Then .Folio = row("FOLIO")
                    If Not IsDBNull(row("RFC_EMISOR")) Then .RFCEmisor = row("RFC_EMISOR")
                    If Not IsDBNull(row("RFC_RECEPTOR")) Then .RFCReceptor = row("RFC_RECEPTOR")
                    If Not IsDBNull(row("UUID")) Then .UUID = row("UUID")
                    If Not IsDBNull(row("TOTAL")) Then .Total = row("TOTAL")
                    ' Cancelado is written back as a YesNo field in MapEntityValues, so this value
                    ' round-trips as a boolean.
                    If Not IsDBNull(row("Cancelado")) Then .Cancelado = row("Cancelado")
                    If Not IsDBNull(row("Estatus")) Then .Estatus = row("Estatus")
                    If Not IsDBNull(row("EsCancelable")) Then .EsCancelable = row("EsCancelable")
                    If Not IsDBNull(row("EstatusCancelacion")) Then .EstatusCancelacion = row("EstatusCancelacion")
                    ' Acuse is the column that GetAcuses filters on for non-null values.
                    If Not IsDBNull(row("Acuse")) Then .Acuse = row("Acuse")
                    If Not IsDBNull(row("Observaciones")) Then .Observaciones = row("Observaciones")
                End With
                Return prev
            Catch ex As Exception
                Throw New Exception(String.Format("No fue posible cargar el objeto :{0}", ex.Message))
            End Try
        End Function

        Public Function Insert(EntityObject As EntityObjects.CLS_ComprobantesACancelar_Info) As Int32
            Try
                If EntityObject IsNot Nothing Then
                    ' The Int32 from InsertinBook is passed straight back to the caller. The third
                    ' argument is left at its default, and ID is not among the mapped fields.
                    Return CoreFoundation.eBOOK.DataLayer.InsertinBook(BookName, MapEntityValues(EntityObject), , Me.ConnectionString)
                Else
                    Throw New Exception("Entity Object null")
                End If
            Catch ex As Exception
                Dim _Message As String = String.Format("Ocurrio un error al guardar el objeto. Error: {0}", ex.Message)
                ' The message is written to the console before it is thrown again, so a failure is
                ' logged even if a caller swallows it.
                Console.WriteLine(_Message)
                Throw New Exception(_Message)
            End Try
        End Function

        Public Function Update(EntityObject As EntityObjects.CLS_ComprobantesACancelar_Info) As Int32
            Try
                If EntityObject IsNot Nothing Then
                    ' EntityObject.Id picks the row to update, so it must hold the stored ID, for
                    ' example one obtained from GetId or GetEntityObject.
                    Return CoreFoundation.eBOOK.DataLayer.UpdateinBook(BookName, MapEntityValues(EntityObject), , EntityObject.Id, Me.ConnectionString)
                Else
                    Throw New Exception("Entity Object null")
                End If
            Catch ex As Exception
                Dim _Message As String = String.Format("Ocurrio un error al actualizar el objeto. Error: {0}", ex.Message)
                Console.WriteLine(_Message)
                Throw New Exception(_Message)
            End Try
        End Function

        Private Function MapEntityValues(obj As EntityObjects.CLS_ComprobantesACancelar_Info) As List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)
            Try
                Dim _List As New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)
                With obj
                    ' 1753-01-01 is the lowest value the SQL Server datetime type accepts. An
                    ' unset DateTime, which is 0001-01-01, falls below it, so that date field is
                    ' left out of the list.
                    Dim dt As DateTime = New DateTime(1753, 1, 1)
                    If obj.FechaEmision >= dt Then _List.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("FECHA_EMISION", obj.FechaEmision, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Date_field))
                    If obj.FechaTimbrado >= dt Then _List.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("FECHA_TIMBRADO", obj.FechaTimbrado, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Date_field))
                    ' The string fields are added even when they are Nothing, so an update also
                    ' sends empty values for them.
                    _List.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("SERIE", obj.Serie, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.char_field))
                    _List.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("FOLIO", obj.Folio, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.char_field))
                    _List.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("RFC_EMISOR", obj.RFCEmisor, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.char_field))
                    _List.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("RFC_RECEPTOR", obj.RFCReceptor, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.char_field))
                    ' UUID is typed ELookupField, unlike the other text fields. It is the value
                    ' that GetEntityObject(String) and GetId search on.
                    _List.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("UUID", obj.UUID, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.ELookupField))
                    ' Total is sent as a DecimalNumber and Cancelado below as YesNo; the remaining
                    ' fields go as char_field text.
                    _List.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("TOTAL", obj.Total, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DecimalNumber))
                    _List.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Cancelado", obj.Cancelado, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.YesNo))
                    _List.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Estatus", obj.Estatus, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.char_field))
                    _List.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("EsCancelable", obj.EsCancelable, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.char_field))
                    _List.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("EstatusCancelacion", obj.EstatusCancelacion, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.char_field))
                    _List.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Acuse", obj.Acuse, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.char_field))
                    _List.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones", obj.Observaciones, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.char_field))
                End With
                Return _List
            Catch ex As Exception
                Throw New Exception(String.Format("Error al mapear los datos del objeto ComprobantesACancelar. Error: {0}", ex.Message))
            End Try
        End Function

    End Class

End Namespace
