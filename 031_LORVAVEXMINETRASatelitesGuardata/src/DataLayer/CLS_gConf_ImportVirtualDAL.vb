' Stores and reads an import configuration, made of one header row with an origin book, a
' destination book and a procedure name, plus detail rows that each pair an origin field with a
' destination field. Plain reads turn header and detail rows into info objects. Insert and Update
' pass field lists to shared book functions. Delete only negates NUM_DOC, which is why reads
' filter on NUM_DOC > 0. InsertUpdategMaestra builds one T-SQL batch that loads source rows into
' the temp table #IMP_V_GM, then updates matching destination rows and inserts new ones. That
' batch is stitched from the string builders further down, which must agree on column order and on
' the variables and aliases the batch declares.
Imports System.Data.SqlClient
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports LORVAVEX.EVRERA
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer

Namespace Global.LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer
''' <summary>
''' Each instance holds its own connection string and table names, so it should be built after the
''' global configuration is loaded; otherwise it keeps the defaults below.
''' </summary>
Public Class CLS_gConf_ImportVirtualDAL

#Region " Constructor "

    ''' <summary>
    ''' Backing field for ConnectionString; it stays Nothing unless the constructor finds a system
    ''' connection string or a caller sets it.
    ''' </summary>
    Private m_ConnectionString As String
    Public Property ConnectionString() As String
        Get
            Return m_ConnectionString
        End Get
        Set(ByVal value As String)
            m_ConnectionString = value
        End Set
    End Property
    ''' <summary>
    ''' Key for this configuration book. The constructor resolves the real table names from it, and
    ''' Insert and Update pass it to the shared book functions.
    ''' </summary>
    Public Const BookName As String = "gConf_ImportVirtual"
    ''' <summary>
    ''' Starts out equal to BookName and is replaced by the looked-up header table name when the
    ''' constructor has a configuration.
    ''' </summary>
    Public HeaderTableName As String = BookName
    ''' <summary>
    ''' Default detail table name, replaced in the constructor. Every mapping query in the batch
    ''' builders reads this table.
    ''' </summary>
    Public DetailTableName As String = "gConf_ImportVirtualDET"
    ''' <summary>
    ''' A detail row whose Destination_Field equals this value is not copied as a column.
    ''' GetCamposDetino and GetUpdateCamposDetino skip it, and GetErroresFenreVik turns it into
    ''' inserts into the observations book.
    ''' </summary>
    Public CampoErrores As String = "Errores"
    ''' <summary>
    ''' Table names and the connection string are only resolved when the global configuration exists
    ''' and has a non-empty system connection string. Otherwise the defaults above stay in place.
    ''' </summary>
    Public Sub New()
        If ([GLOBAL].CONFIG IsNot Nothing) AndAlso (Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString)) Then
            Me.ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
            Dim cls_maestra As New CLS_MAESTRA
            ' The header name comes from a lookup by book name, so it can differ from the literal
            ' default set in the field.
            HeaderTableName = cls_maestra.GetHeaderTableName(BookName)
            DetailTableName = CoreFoundation.eBOOK.DataLayer.Functions.GetDetailTableName(BookName)
        End If
    End Sub

#End Region

#Region " Funciones para cargar datos "

    ''' <summary>
    ''' Returns every active header row, or Nothing rather than an empty table when there are none,
    ''' so callers must test for Nothing.
    ''' </summary>
    Public Function GetEntityObject() As DataTable
        Try
            ' NUM_DOC > 0 hides headers removed by Delete, which stores a negated NUM_DOC.
            Dim Query As String = String.Format("SELECT * FROM {0} WHERE NUM_DOC > 0", HeaderTableName)
            Dim dt As DataTable = SqlHelper.ExecuteDatatable(Query, Me.ConnectionString)

            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                Return dt
            Else
                Return Nothing
            End If
        Catch ex As Exception
            ' Every failure is written to the console and rethrown as a plain Exception whose
            ' message is prefixed with the method name. The new exception carries the text only,
            ' not the original exception object.
            Dim msj As String = String.Format("CLS_gConf_ImportVirtualDAL.GetEntityObject: {0}", ex.Message)
            Console.WriteLine(msj)
            Throw New Exception(msj)
        End Try
    End Function

    ''' <summary>
    ''' Maps one header DataRow onto an entity. A column is copied only when it is not DBNull, so
    ''' null columns keep the entity's own defaults. Detalle is not filled here.
    ''' </summary>
    Public Function GetEntityObject(ByVal Row As DataRow) As CLS_gConf_ImportVirtualInfo
        Try
            ' A Nothing row raises an exception, which the catch below rewraps with the method
            ' prefix.
            If Row Is Nothing Then Throw New Exception("No recibí los datos para llenar el objeto entidad.")

            Dim objEntidad As New CLS_gConf_ImportVirtualInfo

            If Row IsNot Nothing Then
                With objEntidad
                    ' The stored NUM_DOC becomes the entity Id, which Update later passes back to
                    ' identify the record.
                    If Not IsDBNull(Row("Num_Doc")) Then .Id = Row("Num_Doc")
                    If Not IsDBNull(Row("Destination_Book")) Then .Destination_Book = Row("Destination_Book")
                    If Not IsDBNull(Row("Book_ID_Destino")) Then .Book_ID_Destino = Row("Book_ID_Destino")
                    If Not IsDBNull(Row("Origin_Book")) Then .Origin_Book = Row("Origin_Book")
                    If Not IsDBNull(Row("Book_ID_Origin")) Then .Book_ID_Origin = Row("Book_ID_Origin")
                    If Not IsDBNull(Row("Procedure_Name")) Then .Procedure_Name = Row("Procedure_Name")
                End With
            End If

            Return objEntidad
        Catch ex As Exception
            Dim msj As String = String.Format("CLS_gConf_ImportVirtualDAL.GetEntityObject: {0}", ex.Message)
            Console.WriteLine(msj)
            Throw New Exception(msj)
        End Try
    End Function

    ''' <summary>
    ''' Loads a header by number together with its detail mappings. When no active header matches,
    ''' the method returns a fresh empty entity, not Nothing. For example, Id -5 (a deleted record)
    ''' fails both NUM_DOC &gt; 0 filters, giving an empty entity with an empty Detalle list.
    ''' </summary>
    Public Function GetEntityObject(ByVal Id As Integer) As CLS_gConf_ImportVirtualInfo
        Try
            ' The Id is formatted straight into the SQL; because it is an Integer it can only
            ' contribute digits and a sign.
            Dim Query As String = String.Format("SELECT * FROM {0} WHERE NUM_DOC = {1} AND NUM_DOC > 0", HeaderTableName, Id)
            Dim dt As DataTable = SqlHelper.ExecuteDatatable(Query, Me.ConnectionString)
            Dim objEntidad As New CLS_gConf_ImportVirtualInfo

            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                ' Only the first row is used; NUM_DOC = Id normally matches a single header.
                objEntidad = GetEntityObject(dt.Rows(0))
            End If

            objEntidad.Detalle = New List(Of CLS_gConf_ImportVirtualDETInfo)
            ' The list overload returns a list even when no detail rows match, so Detalle is never
            ' Nothing after this line unless the call throws.
            objEntidad.Detalle = GetEntityObjectDET(Id)

            Return objEntidad
        Catch ex As Exception
            Dim msj As String = String.Format("CLS_gConf_ImportVirtualDAL.GetEntityObject: {0}", ex.Message)
            Console.WriteLine(msj)
            Throw New Exception(msj)
        End Try
    End Function

    ''' <summary>
    ''' Maps one detail DataRow. The entity Id is taken from NUM_DOC, which is the parent header
    ''' number, not a per-row key. idDet is not read.
    ''' </summary>
    Public Function GetEntityObjectDET(ByVal Row As DataRow) As CLS_gConf_ImportVirtualDETInfo
        Try
            If Row Is Nothing Then Throw New Exception("No recibí los datos para llenar el objeto entidad.")

            Dim objEntidad As New CLS_gConf_ImportVirtualDETInfo

            If Row IsNot Nothing Then
                With objEntidad
                    If Not IsDBNull(Row("NUM_DOC")) Then .Id = Row("NUM_DOC")
                    If Not IsDBNull(Row("Destination_Field")) Then .Destination_Field = Row("Destination_Field")
                    If Not IsDBNull(Row("Origin_Field")) Then .Origin_Field = Row("Origin_Field")
                End With
            End If

            Return objEntidad
        Catch ex As Exception
            Dim msj As String = String.Format("CLS_gConf_ImportVirtualDAL.GetEntityObject: {0}", ex.Message)
            Console.WriteLine(msj)
            Throw New Exception(msj)
        End Try
    End Function

    ''' <summary>
    ''' Returns all active mappings of header Id as a list, empty when there are none. Each row goes
    ''' through the row overload above.
    ''' </summary>
    Public Function GetEntityObjectDET(ByVal Id As Integer) As List(Of CLS_gConf_ImportVirtualDETInfo)
        Try
            ' Deleted detail rows carry a negated NUM_DOC and fall out through NUM_DOC > 0.
            Dim Query As String = String.Format("SELECT * FROM {0} WHERE NUM_DOC = {1} AND NUM_DOC > 0", DetailTableName, Id)
            Dim dt As DataTable = SqlHelper.ExecuteDatatable(Query, Me.ConnectionString)
            Dim objEntidad As New CLS_gConf_ImportVirtualDETInfo
            Dim lista As New List(Of CLS_gConf_ImportVirtualDETInfo)
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                For Each row As DataRow In dt.Rows
                    objEntidad = GetEntityObjectDET(row)
                    lista.Add(objEntidad)
                Next
            End If
            Return lista
        Catch ex As Exception
            Dim msj As String = String.Format("CLS_gConf_ImportVirtualDAL.GetEntityObject: {0}", ex.Message)
            Console.WriteLine(msj)
            Throw New Exception(msj)
        End Try
    End Function

    ''' <summary>
    ''' Same rows as the list overload, but as a DataTable, and Nothing instead of an empty result
    ''' when no rows exist.
    ''' </summary>
    Public Function GetEntityObjectDETTable(ByVal Id As Integer) As DataTable
        Try
            Dim Query As String = String.Format("SELECT * FROM {0} WHERE NUM_DOC > 0 and NUM_DOC={1}", DetailTableName, Id)
            Dim dt As DataTable = SqlHelper.ExecuteDatatable(Query, Me.ConnectionString)
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                Return dt
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Dim msj As String = String.Format("CLS_gConf_ImportVirtualDAL.GetEntityObjectDET: {0}", ex.Message)
            Console.WriteLine(msj)
            Throw New Exception(msj)
        End Try
    End Function

    ''' <summary>
    ''' Returns True when no active header already uses the procedure name (the name is free) and
    ''' False when one does. Deleted headers are ignored, so the name of a deleted configuration
    ''' counts as free.
    ''' </summary>
    Public Function ValidarNombreExistente(ProcedureName As String) As Boolean
        Try
            ' Single quotes are doubled so the name stays inside the SQL literal; for example,
            ' Imp'01 becomes 'Imp''01'. Matching follows the database collation.
            Dim Query As String = String.Format("SELECT * FROM {0} WHERE Procedure_name = '{1}' AND NUM_DOC > 0", HeaderTableName, Replace(ProcedureName, "'", "''"))
            Dim dt As DataTable = SqlHelper.ExecuteDatatable(Query, Me.ConnectionString)

            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                'Existe el nombre del procedimiento
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            Dim msj As String = String.Format("CLS_gConf_ImportVirtualDAL.ValidarNombreExistente: {0}", ex.Message)
            Console.WriteLine(msj)
            Throw New Exception(msj)
        End Try
    End Function

#End Region

#Region "Funciones para insertar y modificar datos"
    ''' <summary>
    ''' Builds one field list for the header and one per detail row, each value tagged as text or
    ''' numeric, and returns whatever InsertinBook returns. The header Id is not among the fields
    ''' sent.
    ''' </summary>
    Public Function Insert(ByVal gConf_ImportVirtualInfo As CLS_gConf_ImportVirtualInfo) As Integer
        Try
            ' A Nothing argument raises an exception, rewrapped by the catch with the Insert
            ' prefix.
            If gConf_ImportVirtualInfo IsNot Nothing Then
                With gConf_ImportVirtualInfo
                    Dim colHeader As New List(Of CLS_FieldValues)

                    With gConf_ImportVirtualInfo
                        colHeader.Add(New CLS_FieldValues("Destination_Book", .Destination_Book, ModEnums.FieldType.Texto))
                        colHeader.Add(New CLS_FieldValues("Book_ID_Destino", .Book_ID_Destino, ModEnums.FieldType.Numerico))
                        colHeader.Add(New CLS_FieldValues("Origin_Book", .Origin_Book, ModEnums.FieldType.Texto))
                        colHeader.Add(New CLS_FieldValues("Book_ID_Origin", .Book_ID_Origin, ModEnums.FieldType.Numerico))
                        colHeader.Add(New CLS_FieldValues("Procedure_Name", .Procedure_Name, ModEnums.FieldType.Texto))
                    End With

                    Dim listDetValues As New List(Of List(Of CLS_FieldValues))

                    ' Detalle must be set; a For Each over Nothing throws a
                    ' NullReferenceException, which the catch turns into a wrapped exception. An
                    ' empty list sends the header with no detail rows.
                    For Each det As CLS_gConf_ImportVirtualDETInfo In gConf_ImportVirtualInfo.Detalle
                        Dim listDetRowValues As New List(Of CLS_FieldValues)
                        With det
                            listDetRowValues.Add(New CLS_FieldValues("Destination_Field", .Destination_Field, ModEnums.FieldType.Texto))
                            listDetRowValues.Add(New CLS_FieldValues("Origin_Field", .Origin_Field, ModEnums.FieldType.Texto))
                        End With
                        listDetValues.Add(listDetRowValues)
                    Next

                    ' The BookName constant, not the resolved HeaderTableName, is what the shared
                    ' function receives.
                    Return CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(BookName, colHeader, listDetValues, Me.ConnectionString)
                End With
            Else
                Throw New Exception("No recibí el parámetro correcto.")
            End If
        Catch ex As Exception
            Dim msj As String = String.Format("CLS_gConf_ImportVirtualDAL.Insert: {0}", ex.Message)
            Console.WriteLine(msj)
            Throw New Exception(msj)
        End Try
    End Function

    ''' <summary>
    ''' Same field lists as Insert, plus the entity Id so UpdateinBook can find the record; the
    ''' result is returned unchanged.
    ''' </summary>
    Public Function Update(ByVal gConf_ImportVirtualInfo As CLS_gConf_ImportVirtualInfo) As Integer
        Try
            If gConf_ImportVirtualInfo IsNot Nothing Then
                With gConf_ImportVirtualInfo
                    Dim colHeader As New List(Of CLS_FieldValues)
                    With gConf_ImportVirtualInfo
                        colHeader.Add(New CLS_FieldValues("Destination_Book", .Destination_Book, ModEnums.FieldType.Texto))
                        colHeader.Add(New CLS_FieldValues("Book_ID_Destino", .Book_ID_Destino, ModEnums.FieldType.Numerico))
                        colHeader.Add(New CLS_FieldValues("Origin_Book", .Origin_Book, ModEnums.FieldType.Texto))
                        colHeader.Add(New CLS_FieldValues("Book_ID_Origin", .Book_ID_Origin, ModEnums.FieldType.Numerico))
                        colHeader.Add(New CLS_FieldValues("Procedure_Name", .Procedure_Name, ModEnums.FieldType.Texto))
                    End With

                    Dim listDetValues As New List(Of List(Of CLS_FieldValues))

                    ' The detail rows are sent in list order, one field list per mapping, exactly
                    ' as in Insert.
                    For Each det As CLS_gConf_ImportVirtualDETInfo In gConf_ImportVirtualInfo.Detalle
                        Dim listDetRowValues As New List(Of CLS_FieldValues)
                        With det
                            listDetRowValues.Add(New CLS_FieldValues("Destination_Field", .Destination_Field, ModEnums.FieldType.Texto))
                            listDetRowValues.Add(New CLS_FieldValues("Origin_Field", .Origin_Field, ModEnums.FieldType.Texto))
                        End With
                        listDetValues.Add(listDetRowValues)
                    Next


                    Return CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(BookName, colHeader, listDetValues, gConf_ImportVirtualInfo.Id, Me.ConnectionString)

                End With
            Else
                Throw New Exception("No recibí el parámetro correcto.")
            End If
        Catch ex As Exception
            Dim msj As String = String.Format("CLS_gConf_ImportVirtualDAL.Update: {0}", ex.Message)
            Console.WriteLine(msj)
            Throw New Exception(msj)
        End Try
    End Function

    Public Function Delete(ByVal Id As Integer) As Integer
        Dim filasAfectadas As Integer
        Dim Query As String = String.Format("UPDATE {0} SET NUM_DOC = NUM_DOC * -1 WHERE NUM_DOC = {1}; SELECT @@RowCount ", HeaderTableName, Id)

        ' ExecuteScalar yields the @@RowCount value, which is converted to Integer on assignment.
        filasAfectadas = SqlHelper.ExecuteScalar(Query, Me.ConnectionString)

        Return filasAfectadas
    End Function

#End Region

#Region "Funcion obtener tabla de ayuda"
    ''' <summary>
    ''' Lists number and procedure name of every active configuration. It uses the global system
    ''' connection string directly, not this instance's ConnectionString.
    ''' </summary>
    Public Function GetSimpleHelpTable() As DataTable
        Try
            Dim Query As String = String.Format("SELECT NUM_DOC, PROCEDURE_NAME FROM {0} where num_doc>0", HeaderTableName)
            Return SqlHelper.ExecuteDatatable(Query, [GLOBAL].CONFIG.SystemConnectionString)
        Catch ex As Exception
            Dim msj As String = String.Format("CLS_gConf_ImportVirtualDAL.GetSimpleHelpTable: {0}", ex.Message)
            Console.WriteLine(msj)
            Throw New Exception(msj)
        End Try

    End Function
    ''' <summary>
    ''' Reads the source connection row for the origin book from dbCONF_TRANSFVIRTUAL, builds a
    ''' SELECT of the mapped columns renamed to their destination names, and runs it. Returns
    ''' Nothing when the origin book has no connection row.
    ''' </summary>
    Public Function GetBookOrigenDB(BookID_Origen As Integer, ID_Conf As Integer) As DataTable
        Try
            Dim dtFieldsOrigen As DataTable
            Dim dtFieldsDestino As DataTable

            Dim queryFieldsOrigen As String

            queryFieldsOrigen = String.Format("SELECT * FROM dbCONF_TRANSFVIRTUAL where UCVE_BLOQ={0}", BookID_Origen)
            dtFieldsOrigen = SqlHelper.ExecuteDatatable(queryFieldsOrigen, [GLOBAL].CONFIG.SystemConnectionString)

            Dim campos As String = String.Empty
            Dim query As String = String.Empty

            ' If several connection rows exist, each loop pass overwrites query, so only the last
            ' row's query runs.
            If dtFieldsOrigen.Rows.Count > 0 Then
                ' campos has the form [origin] as [destination],… as built by GetCamposOrigen for
                ' configuration ID_Conf.
                campos = GetCamposOrigen(ID_Conf)
                For Each row As DataRow In dtFieldsOrigen.Rows

                    ' PROVEEDORBD is compared with the SQLSERVER enum value; any other value takes
                    ' the OPENQUERY path below.
                    If row.Item("PROVEEDORBD") = CLS_Conf_TransfVirtual.ProveedorBDV.SQLSERVER Then
                        Dim USERVIDOR As String = row.Item("USERVIDOR").ToString.Trim
                        Dim UDATABASE As String = row.Item("UDATABASE").ToString.Trim
                        Dim UTABLESCHEMA As String = row.Item("UTABLESCHEMA").ToString.Trim
                        Dim UTABLE As String = row.Item("UTABLE").ToString.Trim

                        ' Four-part name server.database.schema.table, with every part escaped so
                        ' a ] inside a name cannot close the bracket early.
                        query = "SELECT " & campos & "  FROM [" & EscaparIdentificador(USERVIDOR) & "].[" & EscaparIdentificador(UDATABASE) & "].[" & EscaparIdentificador(UTABLESCHEMA) & "].[" & EscaparIdentificador(UTABLE) & "]"

                    Else
                        Dim USERVIDOR As String = row.Item("USERVIDOR").ToString.Trim
                        Dim UDATABASE As String = row.Item("UDATABASE").ToString.Trim
                        Dim UTABLE As String = row.Item("UTABLE").ToString.Trim
                        Dim SERVICE_NAME As String = row.Item("SERVICE_NAME").ToString
                        Dim PROTOCOLO As String = row.Item("PROTOCOLO").ToString.Trim
                        Dim PUERTO As String = row.Item("PUERTO").ToString.Trim
                        Dim UUSUARIO As String = row.Item("UUSUARIO").ToString.Trim
                        ' The linked server is named server-database, and the inner query travels
                        ' as a string literal. Brackets are therefore removed from the column list
                        ' and single quotes doubled. For example, [RFC] as [Rfc] becomes RFC as
                        ' Rfc inside the literal.
                        query = "SELECT * FROM OPENQUERY([" & EscaparIdentificador(USERVIDOR & "-" & UDATABASE) & "],'SELECT " & campos.Replace("[", "").Replace("]", "").Replace("'", "''") & " FROM " & (UUSUARIO & "." & UTABLE).Replace("'", "''") & "')"
                    End If

                Next

                ' The statement runs on the system connection, so the linked server it names has
                ' to be reachable from that server.
                dtFieldsDestino = SqlHelper.ExecuteDatatable(query, [GLOBAL].CONFIG.SystemConnectionString)

                Return dtFieldsDestino
            Else
                Return Nothing
            End If

        Catch ex As Exception
            Dim msj As String = String.Format("CLS_gConf_ImportVirtualDAL.GetSimpleHelpTable: {0}", ex.Message)
            Console.WriteLine(msj)
            Throw New Exception(msj)
        End Try

    End Function

    ''' <summary>
    ''' Joins the mappings of configuration ID into a select list. For rows A→X and B→Y it returns
    ''' [A] as [X],[B] as [Y]. With no rows, Mid receives length -1 and throws, so the method throws
    ''' instead of returning an empty list.
    ''' </summary>
    Public Function GetCamposOrigen(ID As Integer) As String
        Try
            Dim dt As DataTable
            Dim valor As String = String.Empty
            Dim QueryINT As String = String.Format("SELECT * FROM {0} where num_doc={1}", Me.DetailTableName, ID)
            dt = SqlHelper.ExecuteDatatable(QueryINT, [GLOBAL].CONFIG.SystemConnectionString)

            For Each drFila As DataRow In dt.Rows
                ' Both names are escaped before being bracketed, so each mapping contributes one
                ' aliased column.
                valor &= "[" & EscaparIdentificador(drFila("Origin_Field")) & "]" & " as " & "[" & EscaparIdentificador(drFila("Destination_Field")) & "]" & ","
            Next
            ' Removes the single trailing comma left by the loop.
            valor = Mid(valor, 1, valor.Length - 1)

            Return valor
        Catch ex As Exception
            Dim msj As String = String.Format("CLS_gConf_ImportVirtualDAL.GetCamposOrigen: {0}", ex.Message)
            Console.WriteLine(msj)
            Throw New Exception(msj)
        End Try
    End Function

    ''' <summary>
    ''' Imports source rows into the destination book in a single SQL batch. Returns False when the
    ''' origin book has no connection row, and True once the batch has executed. Failures are
    ''' rewrapped without a console write.
    ''' </summary>
    Public Function InsertUpdategMaestra(ByVal BookID_Origen As Integer, ByVal ID_Conf As Integer, ByVal BookidDestino As Integer) As Boolean
        Try
            Dim sqlIM As String = String.Empty
            Dim Camposorigen As String = String.Empty
            Dim queryFieldsOrigen As String = String.Format("SELECT * FROM dbCONF_TRANSFVIRTUAL where UCVE_BLOQ={0}", BookID_Origen)
            Dim dtFieldsOrigen As DataTable = SqlHelper.ExecuteDatatable(queryFieldsOrigen, [GLOBAL].CONFIG.SystemConnectionString)

            Dim campos As String = String.Empty
            Dim query As String = String.Empty
            ' These are declared outside the loop, so after it they hold the values of the last
            ' connection row read.
            Dim ProveedorBD As CLS_Conf_TransfVirtual.ProveedorBDV
            Dim USERVIDOR As String
            Dim UDATABASE As String
            Dim UTABLESCHEMA As String
            Dim UTABLE As String
            Dim SERVICE_NAME As String
            Dim PROTOCOLO As String
            Dim PUERTO As String
            Dim UUSUARIO As String
            Dim CLS_Maestra = New CLS_MAESTRA()
            ' The destination header table is resolved from the numeric book id; the UPDATE, the
            ' INSERT and the stamping statements all target this name.
            Dim NombreBookDestino As String = CLS_Maestra.GetHeaderTableName(BookidDestino)
            Dim NombreBookObservaciones As String = CLS_Maestra.GetHeaderTableName("gMaestraObservaciones")

            If dtFieldsOrigen.Rows.Count > 0 Then


                For Each row As DataRow In dtFieldsOrigen.Rows

                    If row.Item("PROVEEDORBD") = CLS_Conf_TransfVirtual.ProveedorBDV.SQLSERVER Then
                        USERVIDOR = row.Item("USERVIDOR").ToString.Trim
                        UDATABASE = row.Item("UDATABASE").ToString.Trim
                        UTABLESCHEMA = row.Item("UTABLESCHEMA").ToString.Trim
                        UTABLE = row.Item("UTABLE").ToString.Trim
                        ProveedorBD = row.Item("PROVEEDORBD")
                    Else
                        USERVIDOR = row.Item("USERVIDOR").ToString.Trim
                        UDATABASE = row.Item("UDATABASE").ToString.Trim
                        UTABLE = row.Item("UTABLE").ToString.Trim
                        SERVICE_NAME = row.Item("SERVICE_NAME").ToString
                        PROTOCOLO = row.Item("PROTOCOLO").ToString.Trim
                        PUERTO = row.Item("PUERTO").ToString.Trim
                        UUSUARIO = row.Item("UUSUARIO").ToString.Trim
                        ProveedorBD = row.Item("PROVEEDORBD")
                    End If

                Next

                ' Plain list of origin columns, such as [A], [B], in detail-row order. It shapes
                ' the temp table and the source SELECT.
                Camposorigen = GetCamposOrigenInsertUpdate(ID_Conf)

                ' @UltEnc and @SegActualizados are also used by the SQL from GetErroresFenreVik,
                ' so these declarations have to precede it in the same batch.
                sqlIM = "DECLARE @primeraAct int" & vbCrLf
                sqlIM += "DECLARE @Actualizados int" & vbCrLf
                sqlIM += "Declare @SegActualizados int" & vbCrLf
                sqlIM += "DECLARE @UltEnc int" & vbCrLf
                ' @primeraAct counts the existing rows of dbENC followed by the destination id,
                ' for example dbENC57 for book 57. It decides between update-then-insert and
                ' insert-only.
                sqlIM += String.Format("SELECT @primeraAct = COUNT(UUID) FROM dbENC{0}", BookidDestino) & vbCrLf
                ' 1>2 is never true, so SELECT INTO creates an empty #IMP_V_GM with the origin
                ' view's column types without copying any rows.
                sqlIM += String.Format("SELECT {0} into #IMP_V_GM from dbENCV{1} where 1>2", Camposorigen, BookID_Origen) & vbCrLf
                sqlIM += "INSERT #IMP_V_GM " & vbCrLf
                ' Here the test is for ORACLE, while GetBookOrigenDB tests for SQLSERVER. A
                ' provider value that is neither uses OPENQUERY there but the four-part name here.
                If ProveedorBD = CLS_Conf_TransfVirtual.ProveedorBDV.ORACLE Then
                    ' Same linked-server naming and literal escaping as GetBookOrigenDB, with no
                    ' column aliases because the temp table keeps the origin names.
                    sqlIM += "SELECT * FROM OPENQUERY([" & EscaparIdentificador(USERVIDOR & "-" & UDATABASE) & "],'SELECT " & Camposorigen.Replace("[", "").Replace("]", "").Replace("'", "''") & " FROM " & (UUSUARIO & "." & UTABLE).Replace("'", "''") & "')" & vbCrLf
                Else
                    sqlIM += "SELECT " & Camposorigen & " FROM [" & EscaparIdentificador(USERVIDOR) & "].[" & EscaparIdentificador(UDATABASE) & "].[" & EscaparIdentificador(UTABLESCHEMA) & "].[" & EscaparIdentificador(UTABLE) & "]" & vbCrLf
                End If

                ' Destination already has rows: matching UUIDs are updated first, then only UUIDs
                ' not yet present are inserted.
                sqlIM += "IF (@primeraAct>0) BEGIN" & vbCrLf
                sqlIM += String.Format("    UPDATE {0} ", NombreBookDestino) & vbCrLf
                ' GetUpdateCamposDetino supplies the SET list plus the FROM … INNER JOIN #IMP_V_GM
                ' clause, which completes this UPDATE.
                sqlIM += String.Format("    {0} ", GetUpdateCamposDetino(ID_Conf, NombreBookDestino)) & vbCrLf
                ' The current maximum CVE_ENC is captured before inserting, so the stamping UPDATE
                ' below touches only rows added now. For example, with a maximum of 120, rows with
                ' CVE_ENC of 121 and above are stamped.
                sqlIM += String.Format("    SELECT @UltEnc = ISNULL(MAX(CVE_ENC), 0) FROM {0}", NombreBookDestino) & vbCrLf
                ' The INSERT column list and the SELECT list below are matched by position. Any
                ' column added, removed or reordered in one builder must be mirrored in the other.
                sqlIM += String.Format("    INSERT {0} ({1})  ", NombreBookDestino, GetCamposDetino(ID_Conf)) & vbCrLf
                sqlIM += String.Format("    SELECT {0} FROM #IMP_V_GM V where V.UUID not in  (select UUID from {1})", GetCamposOrigenInsertUpdate2(ID_Conf), NombreBookDestino) & vbCrLf

                ' @@RowCount must be read right after the INSERT, because any later statement
                ' resets it.
                sqlIM += "    SET @Actualizados = @@RowCount" & vbCrLf
                ' New rows get NUM_DOC equal to their CVE_ENC, the destination book id and the
                ' current login, with quotes in the login doubled.
                sqlIM += String.Format("    UPDATE {0} Set NUM_DOC = CVE_ENC, CVE_BLOQ ={1},USUARIO ='{2}' WHERE CVE_ENC > @UltEnc ", NombreBookDestino, BookidDestino, Replace(PROCNASA.GLOBAL.gUsuario.Login, "'", "''")) & vbCrLf
                ' The folio counter grows by the number of rows inserted; for example, 40 plus 5
                ' new rows gives 45.
                sqlIM += String.Format("    UPDATE dbCONF_BLOQ SET FOL_ACT = (FOL_ACT+ @Actualizados) WHERE CVE_BLOQ = {0}", BookidDestino) & vbCrLf

                sqlIM = sqlIM & ""
                ' Appends the observation inserts for the Errores mapping. This is an empty string
                ' when the configuration has no such mapping.
                sqlIM += GetErroresFenreVik(ID_Conf) 'LOS ERRORES
                sqlIM = sqlIM & ""

                ' Destination is empty, so every source row is inserted without an update pass.
                sqlIM += "END ELSE BEGIN" & vbCrLf
                sqlIM += String.Format("    SELECT @UltEnc = ISNULL(MAX(CVE_ENC), 0) FROM {0}", NombreBookDestino) & vbCrLf
                sqlIM += String.Format("    INSERT {0} ({1})  ", NombreBookDestino, GetCamposDetino(ID_Conf)) & vbCrLf
                ' This branch filters against dbENC plus the book id, where the first branch used
                ' the looked-up table name.
                sqlIM += String.Format("    SELECT {0} FROM #IMP_V_GM V where V.UUID not in  (select UUID from dbENC{1})", GetCamposOrigenInsertUpdate2(ID_Conf), BookidDestino) & vbCrLf
                sqlIM += "    SET @Actualizados = @@RowCount" & vbCrLf
                sqlIM += String.Format("    UPDATE {0} Set NUM_DOC = CVE_ENC, CVE_BLOQ ={1},USUARIO ='{2}' WHERE CVE_ENC > @UltEnc ", NombreBookDestino, BookidDestino, Replace(PROCNASA.GLOBAL.gUsuario.Login, "'", "''")) & vbCrLf
                ' Here the folio counter is set to the inserted count rather than increased, so a
                ' first load of 5 rows leaves FOL_ACT at 5.
                sqlIM += String.Format("    UPDATE dbCONF_BLOQ SET FOL_ACT =  @Actualizados WHERE CVE_BLOQ = {0}", BookidDestino) & vbCrLf

                sqlIM = sqlIM & ""

                sqlIM += GetErroresFenreVik(ID_Conf) 'LOS ERRORES
                sqlIM = sqlIM & ""

                sqlIM += "END" & vbCrLf
                ' The temp table is dropped as the batch's final statement.
                sqlIM += "DROP TABLE #IMP_V_GM" & vbCrLf

                ' The whole script goes out as one batch on the system connection, so #IMP_V_GM
                ' and the declared variables exist for every statement in it.
                SqlHelper.ExecuteNonQuery(sqlIM, [GLOBAL].CONFIG.SystemConnectionString)

                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            Dim msj As String = String.Format("CLS_gConf_ImportVirtualDAL.InsertUpdategMaestra: {0}", ex.Message)
            Throw New Exception(msj)
        End Try
    End Function
    ''' <summary>
    ''' Bracketed origin columns only, each preceded by a space. Rows A and B give [A], [B]. With no
    ''' rows, Mid gets length -1 and throws, which rewraps as an exception.
    ''' </summary>
    Public Function GetCamposOrigenInsertUpdate(ID As Integer) As String
        Try
            Dim dt As DataTable
            Dim valor As String = String.Empty
            Dim Campos As New CLS_gMaestraInfo.FieldNames
            Dim QueryINT As String = String.Format("SELECT * FROM {0} where num_doc={1}", Me.DetailTableName, ID)
            dt = SqlHelper.ExecuteDatatable(QueryINT, [GLOBAL].CONFIG.SystemConnectionString)
            Dim query As String = String.Empty

            For Each drFila As DataRow In dt.Rows
                valor &= " " & "[" & EscaparIdentificador(drFila("Origin_Field")) & "]" & ","
            Next
            valor = Mid(valor, 1, valor.Length - 1)

            Return valor
        Catch ex As Exception
            Dim msj As String = String.Format("CLS_gConf_ImportVirtualDAL.GetCamposOrigenInsertUpdate: {0}", ex.Message)
            Console.WriteLine(msj)
            Throw New Exception(msj)
        End Try
    End Function

    ''' <summary>
    ''' Builds the SELECT list over alias V (the temp table) for the INSERT. Each mapped origin
    ''' column is translated according to the kind of destination field it feeds. Destination fields
    ''' matched by none of the branches add nothing, and the derived columns are appended at the end
    ''' when unmapped.
    ''' </summary>
    Public Function GetCamposOrigenInsertUpdate2(ID As Integer) As String
        Try
            Dim dt As DataTable
            Dim valor As String = String.Empty
            Dim generalConfig As New CLS_GeneralConfigInfo
            Dim generalConfigBAL As New CLS_GeneralConfigBAL
            Dim Campos As New CLS_gMaestraInfo.FieldNames

            Dim CampoFECHA As String = String.Empty
            Dim CampoUUID As String
            Dim dr() As DataRow

            ' The general configuration decides which origin column drives the year and month
            ' columns.
            generalConfig = generalConfigBAL.GetGeneralConfig()
            Dim NombreBookOrigen As String = String.Empty


            Dim CLS_Maestra = New CLS_MAESTRA()
            Dim NombreBookAgrupaciones As String = CLS_Maestra.GetHeaderTableName("gAgrupaciones")
            Dim QueryINT As String = String.Format("SELECT * FROM {0} where num_doc={1}", Me.DetailTableName, ID)
            dt = SqlHelper.ExecuteDatatable(QueryINT, [GLOBAL].CONFIG.SystemConnectionString)
            dr = dt.Select(String.Format("Destination_Field='{0}'", Campos.Año))
            If dr.Length > 0 Then
                CampoUUID = dr(0)("Origin_Field")
            Else
                CampoUUID = String.Empty
            End If
            dr = dt.Select(String.Format("Destination_Field='{0}'", Campos.Mes))
            If dr.Length > 0 Then
                NombreBookOrigen = dr(0)("Origin_Field")
            Else
                NombreBookOrigen = String.Empty
            End If

            ' With TipoFecha "Fecha de Timbrado" the date comes from the column mapped to
            ' FechaTimbrado; otherwise it comes from FechaFacturacion. The matching mapping must
            ' exist, because dr(0) throws IndexOutOfRangeException when the Select finds nothing.
            If generalConfig.TipoFecha = "Fecha de Timbrado" Then
                dr = dt.Select(String.Format("Destination_Field='{0}'", Campos.FechaTimbrado))
                CampoFECHA = EscaparIdentificador(dr(0)("Origin_Field"))
            Else
                dr = dt.Select(String.Format("Destination_Field='{0}'", Campos.FechaFacturacion))
                CampoFECHA = EscaparIdentificador(dr(0)("Origin_Field"))
            End If

            For Each drFila As DataRow In dt.Rows

                ' PROVEEDOR and ACREEDOR both map to Proveedores and CLIENTE maps to Clientes; any
                ' other value passes through unchanged.
                If drFila("Destination_Field").ToString = Campos.Origen Then
                    valor &= "CASE WHEN V.[" & EscaparIdentificador(drFila("Origin_Field")) & "]='PROVEEDOR' THEN  'Proveedores' " &
                                        "WHEN V.[" & EscaparIdentificador(drFila("Origin_Field")) & "] ='CLIENTE' THEN 'Clientes' " &
                                        "WHEN V.[" & EscaparIdentificador(drFila("Origin_Field")) & "] ='ACREEDOR' THEN 'Proveedores' " &
                                        "ELSE V.[" & EscaparIdentificador(drFila("Origin_Field")) & "] " &
                                            "END,"
                ElseIf drFila("Destination_Field").ToString = Campos.TipoComprobante Then
                    ' Codes I, E, P and T become ingreso, egreso, pago and traslado. There is no
                    ' ELSE, so any other code yields NULL.
                    valor &= "CASE WHEN V.[" & EscaparIdentificador(drFila("Origin_Field")) & "]='I' THEN  'ingreso' " &
                                        "WHEN V.[" & EscaparIdentificador(drFila("Origin_Field")) & "] ='E' THEN 'egreso' " &
                                        "WHEN V.[" & EscaparIdentificador(drFila("Origin_Field")) & "] ='P' THEN 'pago' " &
                                        "WHEN V.[" & EscaparIdentificador(drFila("Origin_Field")) & "]='T' then 'traslado' " &
                                            "END,"
                ElseIf drFila("Destination_Field").ToString = Campos.FechaCambioEstatus Or
                    drFila("Destination_Field").ToString = Campos.FechaCancelacion Or
                    drFila("Destination_Field").ToString = Campos.FechaUltSAT Or
                    drFila("Destination_Field").ToString = Campos.FechaFacturacion Or
                    drFila("Destination_Field").ToString = Campos.FechaGeneracionPoliza Or
                    drFila("Destination_Field").ToString = Campos.FechaIniSAT Or
                    drFila("Destination_Field").ToString = Campos.FechaPago Or
                    drFila("Destination_Field").ToString = Campos.FechaTimbrado Then

                    ' Style 120 renders the value as yyyy-mm-dd hh:mi:ss, which is exactly 19
                    ' characters, hence VARCHAR(19).
                    valor &= "CONVERT(VARCHAR(19), V.[" & EscaparIdentificador(drFila("Origin_Field")) & "], 120)" & ","

                ElseIf drFila("Destination_Field").ToString = Campos.Iva Or
                    drFila("Destination_Field").ToString = Campos.Subtotal Or
                    drFila("Destination_Field").ToString = Campos.Total Or
                    drFila("Destination_Field").ToString = Campos.TipoDeCambio Or
                    drFila("Destination_Field").ToString = Campos.Descuento Or
                    drFila("Destination_Field").ToString = Campos.ISHImporte Or
                    drFila("Destination_Field").ToString = Campos.ISHPorcentaje Or
                    drFila("Destination_Field").ToString = Campos.MontoPago Or
                    drFila("Destination_Field").ToString = Campos.PolizaGenerada Or
                    drFila("Destination_Field").ToString = Campos.IdPDF Or
                    drFila("Destination_Field").ToString = Campos.IsValid Or
                    drFila("Destination_Field").ToString = Campos.CanceladoContabilizado Or
                    drFila("Destination_Field").ToString = Campos.Sucursal Then

                    ' Numeric and flag columns turn NULL into 0 before insertion.
                    valor &= "ISNULL(V.[" & EscaparIdentificador(drFila("Origin_Field")) & "],0)" & ","

                ElseIf drFila("Destination_Field").ToString = Campos.Folio Or
                    drFila("Destination_Field").ToString = Campos.RFCEmisor Or
                    drFila("Destination_Field").ToString = Campos.RazonSocialEmisor Or
                    drFila("Destination_Field").ToString = Campos.RFCReceptor Or
                    drFila("Destination_Field").ToString = Campos.RazonSocialReceptor Or
                    drFila("Destination_Field").ToString = Campos.Serie Or
                    drFila("Destination_Field").ToString = Campos.uuid Or
                    drFila("Destination_Field").ToString = Campos.XML Or
                    drFila("Destination_Field").ToString = Campos.Moneda Or
                    drFila("Destination_Field").ToString = Campos.Informacion Or
                    drFila("Destination_Field").ToString = Campos.ClaveNomina Or
                    drFila("Destination_Field").ToString = Campos.TipoNomina Or
                    drFila("Destination_Field").ToString = Campos.PeriodicidadPago Or
                    drFila("Destination_Field").ToString = Campos.AcuseCancelado Or
                    drFila("Destination_Field").ToString = Campos.Version Or
                    drFila("Destination_Field").ToString = Campos.FormaDePago Or
                    drFila("Destination_Field").ToString = Campos.MetodoDePago Or
                    drFila("Destination_Field").ToString = Campos.TipoNomina Or
                    drFila("Destination_Field").ToString = Campos.EstatusSAT Or
                    drFila("Destination_Field").ToString = Campos.LugarExpedicion Then
                    ' Text columns are copied as they are.
                    valor &= "V.[" & EscaparIdentificador(drFila("Origin_Field")) & "]" & ","
                ElseIf drFila("Destination_Field").ToString = Campos.Año Then
                    ' The year comes from the chosen date column (CampoFECHA), not from the origin
                    ' column mapped to Año.
                    valor &= String.Format(" YEAR(CONVERT(VARCHAR(19), V.[{0}], 120)),", CampoFECHA)
                ElseIf drFila("Destination_Field").ToString = Campos.Mes Then
                    ' Month names are spelled out from the chosen date column; for example, a
                    ' month number of 3 yields Marzo. A month outside 1–12 cannot occur, so END
                    ' without ELSE covers every case.
                    valor &= String.Format(" CASE WHEN MONTH (V.[{1}])=1 THEN 'Enero' ", Campos.Mes, CampoFECHA)
                    valor &= " WHEN MONTH (CONVERT(VARCHAR(19),V.[" & CampoFECHA & "], 120))=2 THEN 'Febrero' "
                    valor &= " WHEN MONTH (CONVERT(VARCHAR(19),V.[" & CampoFECHA & "], 120))=3 THEN 'Marzo' "
                    valor &= " WHEN MONTH (CONVERT(VARCHAR(19),V.[" & CampoFECHA & "], 120))=4 THEN 'Abril' "
                    valor &= " WHEN MONTH (CONVERT(VARCHAR(19),V.[" & CampoFECHA & "], 120))=5 THEN 'Mayo' "
                    valor &= " WHEN MONTH (CONVERT(VARCHAR(19),V.[" & CampoFECHA & "], 120))=6 THEN 'Junio' "
                    valor &= " WHEN MONTH (CONVERT(VARCHAR(19),V.[" & CampoFECHA & "], 120))=7 THEN 'Julio' "
                    valor &= " WHEN MONTH (CONVERT(VARCHAR(19),V.[" & CampoFECHA & "], 120))=8 THEN 'Agosto' "
                    valor &= " WHEN MONTH (CONVERT(VARCHAR(19),V.[" & CampoFECHA & "], 120))=9 THEN 'Septiembre' "
                    valor &= " WHEN MONTH (CONVERT(VARCHAR(19),V.[" & CampoFECHA & "], 120))=10 THEN 'Octubre' "
                    valor &= " WHEN MONTH (CONVERT(VARCHAR(19),V.[" & CampoFECHA & "], 120))=11 THEN 'Noviembre' "
                    valor &= " WHEN MONTH (CONVERT(VARCHAR(19),V.[" & CampoFECHA & "], 120))=12 THEN 'Diciembre' "
                    valor &= " END,"
                ElseIf drFila("Destination_Field").ToString = Campos.AgrupacionId Then
                    ' The grouping lookup needs both an Origen and a TipoComprobante mapping;
                    ' dr(0) throws if either is missing.
                    dr = dt.Select(String.Format("Destination_Field='{0}'", Campos.Origen))
                    ' The subquery takes the NUM_DOC of a gAgrupaciones row with the translated
                    ' origin and voucher type and the name Sin clasificar. When none exists, the
                    ' value is NULL.
                    valor &= " (SELECT TOP 1 NUM_DOC from " & NombreBookAgrupaciones & " WHERE ORIGEN=CASE "
                    valor &= String.Format(vbTab & "WHEN V.[{0}] = 'PROVEEDOR' THEN 'Proveedores' ", EscaparIdentificador(dr(0)("Origin_Field")))
                    valor &= String.Format(vbTab & "WHEN V.[{0}] = 'CLIENTE'   THEN 'Clientes' ", EscaparIdentificador(dr(0)("Origin_Field")))
                    valor &= String.Format(vbTab & "WHEN V.[{0}] = 'ACREEDOR'  THEN 'Proveedores' ", EscaparIdentificador(dr(0)("Origin_Field")))
                    valor &= String.Format(" END ") & vbCrLf
                    valor &= String.Format(" AND TipoComprobante=CASE ")
                    dr = dt.Select(String.Format("Destination_Field='{0}'", Campos.TipoComprobante))
                    valor &= String.Format(vbTab & "WHEN V.[{0}] = 'I' THEN 'ingreso' ", EscaparIdentificador(dr(0)("Origin_Field")))
                    valor &= String.Format(vbTab & "WHEN V.[{0}] = 'E' THEN 'egreso' ", EscaparIdentificador(dr(0)("Origin_Field")))
                    valor &= String.Format(vbTab & "WHEN V.[{0}] = 'P' THEN 'pago' ", EscaparIdentificador(dr(0)("Origin_Field")))
                    valor &= String.Format(vbTab & "WHEN V.[{0}] = 'T' THEN 'traslado' ", EscaparIdentificador(dr(0)("Origin_Field")))
                    valor &= String.Format(" END AND Nombre ='Sin clasificar'),")
                ElseIf drFila("Destination_Field").ToString = Campos.Cancelado Then
                    ' VIGENTE maps to 0, CANCELADO to 1, and any other value to 0.
                    valor = valor & String.Format(" CASE WHEN V.[{0}]='VIGENTE' THEN 0 WHEN V.[{0}]='CANCELADO' THEN 1 ELSE 0 END,", EscaparIdentificador(drFila("Origin_Field")))
                End If

            Next
            ' Año, Mes, AgrupacionId and Cancelado are always part of the INSERT column list, so
            ' when they are not mapped they are derived here. Their order must match
            ' GetCamposDetino.
            dr = dt.Select(String.Format("Destination_Field='{0}'", Campos.Año))
            If dr.Length = 0 Then
                valor &= String.Format(" YEAR(CONVERT(VARCHAR(19), V.[{0}], 120)),", CampoFECHA)
            End If
            dr = dt.Select(String.Format("Destination_Field='{0}'", Campos.Mes))
            If dr.Length = 0 Then
                valor &= String.Format(" CASE WHEN MONTH (V.[{1}])=1 THEN 'Enero' ", Campos.Mes, CampoFECHA)
                valor &= String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),V.[{0}], 120))=2 THEN 'Febrero' ", CampoFECHA)
                valor &= String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),V.[{0}], 120))=3 THEN 'Marzo' ", CampoFECHA)
                valor &= String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),V.[{0}], 120))=4 THEN 'Abril' ", CampoFECHA)
                valor &= String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),V.[{0}], 120))=5 THEN 'Mayo' ", CampoFECHA)
                valor &= String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),V.[{0}], 120))=6 THEN 'Junio' ", CampoFECHA)
                valor &= String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),V.[{0}], 120))=7 THEN 'Julio' ", CampoFECHA)
                valor &= String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),V.[{0}], 120))=8 THEN 'Agosto' ", CampoFECHA)
                valor &= String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),V.[{0}], 120))=9 THEN 'Septiembre' ", CampoFECHA)
                valor &= String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),V.[{0}], 120))=10 THEN 'Octubre' ", CampoFECHA)
                valor &= String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),V.[{0}], 120))=11 THEN 'Noviembre' ", CampoFECHA)
                valor &= String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),V.[{0}], 120))=12 THEN 'Diciembre' ", CampoFECHA)
                valor &= " END,"
            End If
            ' The unmapped grouping is computed the same way as the mapped branch above and has
            ' the same need for the Origen and TipoComprobante mappings.
            dr = dt.Select(String.Format("Destination_Field='{0}'", Campos.AgrupacionId))
            If dr.Length = 0 Then
                dr = dt.Select(String.Format("Destination_Field='{0}'", Campos.Origen))
                valor &= String.Format(" (SELECT TOP 1 NUM_DOC from {1} WHERE ORIGEN=CASE ", Campos.AgrupacionId, NombreBookAgrupaciones)
                valor &= String.Format(vbTab & "WHEN V.[{0}] = 'PROVEEDOR' THEN 'Proveedores' ", EscaparIdentificador(dr(0)("Origin_Field")))
                valor &= String.Format(vbTab & "WHEN V.[{0}] = 'CLIENTE'   THEN 'Clientes' ", EscaparIdentificador(dr(0)("Origin_Field")))
                valor &= String.Format(vbTab & "WHEN V.[{0}] = 'ACREEDOR'  THEN 'Proveedores' ", EscaparIdentificador(dr(0)("Origin_Field")))
                valor &= String.Format(" END")
                valor &= String.Format(" AND TipoComprobante=CASE")
                dr = dt.Select(String.Format("Destination_Field='{0}' ", Campos.TipoComprobante))
                valor &= String.Format(vbTab & "WHEN V.[{0}] = 'I' THEN 'ingreso' ", EscaparIdentificador(dr(0)("Origin_Field")))
                valor &= String.Format(vbTab & "WHEN V.[{0}] = 'E' THEN 'egreso' ", EscaparIdentificador(dr(0)("Origin_Field")))
                valor &= String.Format(vbTab & "WHEN V.[{0}] = 'P' THEN 'pago' ", EscaparIdentificador(dr(0)("Origin_Field")))
                valor &= String.Format(vbTab & "WHEN V.[{0}] = 'T' THEN 'traslado' ", EscaparIdentificador(dr(0)("Origin_Field")))
                valor &= String.Format(" END AND Nombre ='Sin clasificar'),")
            End If
            ' With no Cancelado mapping, every inserted row is marked 0.
            dr = dt.Select(String.Format("Destination_Field='{0}'", Campos.Cancelado))
            If dr.Length = 0 Then
                valor &= String.Format("0,")
            End If

            ' Removes the trailing comma that every appended expression ends with.
            valor = Mid(valor, 1, valor.Length - 1)


            Return valor
        Catch ex As Exception
            Dim msj As String = String.Format("CLS_gConf_ImportVirtualDAL.GetCamposOrigenInsertUpdate: {0}", ex.Message)
            Console.WriteLine(msj)
            Throw New Exception(msj)
        End Try
    End Function

    ''' <summary>
    ''' Builds the tail of the UPDATE: a SET list of [destination]=expression over alias BV, then
    ''' FROM the destination book GM joined to #IMP_V_GM on the UUID mapping. The translations match
    ''' GetCamposOrigenInsertUpdate2, but any unrecognised destination field becomes a plain copy
    ''' here.
    ''' </summary>
    Public Function GetUpdateCamposDetino(ID As Integer, BookDestino As String) As String
        Try
            Dim dt As DataTable
            Dim Campos As New CLS_gMaestraInfo.FieldNames
            Dim query As String = String.Empty
            Dim QueryINT As String = String.Format("SELECT * FROM {0} where num_doc={1}", Me.DetailTableName, ID)
            dt = SqlHelper.ExecuteDatatable(QueryINT, [GLOBAL].CONFIG.SystemConnectionString)

            Dim generalConfig As New CLS_GeneralConfigInfo
            Dim generalConfigBAL As New CLS_GeneralConfigBAL

            Dim CampoFECHA As String = String.Empty
            Dim CampoUUID As String = String.Empty
            Dim CampoORIGEN As String = String.Empty
            Dim dr() As DataRow
            Dim CLS_Maestra = New CLS_MAESTRA()
            Dim NombreBookAgrupaciones As String = CLS_Maestra.GetHeaderTableName("gAgrupaciones")

            generalConfig = generalConfigBAL.GetGeneralConfig()


            ' Same date-column choice and the same need for a FechaTimbrado or FechaFacturacion
            ' mapping as in GetCamposOrigenInsertUpdate2.
            If generalConfig.TipoFecha = "Fecha de Timbrado" Then
                dr = dt.Select(String.Format("Destination_Field='{0}'", Campos.FechaTimbrado))
                CampoFECHA = EscaparIdentificador(dr(0)("Origin_Field"))
            Else
                dr = dt.Select(String.Format("Destination_Field='{0}'", Campos.FechaFacturacion))
                CampoFECHA = EscaparIdentificador(dr(0)("Origin_Field"))
            End If

            query &= "SET "
            For Each drFila As DataRow In dt.Rows

                ' The uuid mapping is not assigned. Its destination and origin names become the
                ' join keys in the FROM clause at the end.
                If drFila("Destination_Field").ToString = Campos.uuid Then
                    CampoUUID = EscaparIdentificador(drFila("Destination_Field"))
                    CampoORIGEN = EscaparIdentificador(drFila("Origin_Field"))
                Else
                    ' The Errores mapping has no destination column and is handled by
                    ' GetErroresFenreVik instead.
                    If drFila("Destination_Field").ToString = Me.CampoErrores Then Continue For
                    If drFila("Destination_Field").ToString = Campos.FechaCambioEstatus Or
                     drFila("Destination_Field").ToString = Campos.FechaCancelacion Or
                     drFila("Destination_Field").ToString = Campos.FechaUltSAT Or
                     drFila("Destination_Field").ToString = Campos.FechaFacturacion Or
                     drFila("Destination_Field").ToString = Campos.FechaGeneracionPoliza Or
                     drFila("Destination_Field").ToString = Campos.FechaIniSAT Or
                     drFila("Destination_Field").ToString = Campos.FechaPago Or
                     drFila("Destination_Field").ToString = Campos.FechaTimbrado Then
                        ' Dates are rewritten through style 120, the same way the insert path
                        ' formats them.
                        query &= String.Format(" [{0}]= CONVERT(VARCHAR(19),  BV.[{1}], 120),", EscaparIdentificador(drFila("Destination_Field")), EscaparIdentificador(drFila("Origin_Field")))
                    ElseIf drFila("Destination_Field").ToString = Campos.Origen Then
                        query &= String.Format("  [{0}]=CASE WHEN BV.[" & EscaparIdentificador(drFila("Origin_Field")) & "]='PROVEEDOR' THEN  'Proveedores' " &
                                        "WHEN BV.[" & EscaparIdentificador(drFila("Origin_Field")) & "] ='CLIENTE' THEN 'Clientes' " &
                                        "WHEN BV.[" & EscaparIdentificador(drFila("Origin_Field")) & "] ='ACREEDOR' THEN 'Proveedores' " &
                                        "ELSE BV.[" & EscaparIdentificador(drFila("Origin_Field")) & "] " &
                                            "END,", EscaparIdentificador(drFila("Destination_Field")))
                    ElseIf drFila("Destination_Field").ToString = Campos.TipoComprobante Then
                        query &= String.Format(" [{0}]=CASE WHEN BV.[" & EscaparIdentificador(drFila("Origin_Field")) & "]='I' THEN  'ingreso' " &
                                        "WHEN BV.[" & EscaparIdentificador(drFila("Origin_Field")) & "] ='E' THEN 'egreso' " &
                                        "WHEN BV.[" & EscaparIdentificador(drFila("Origin_Field")) & "] ='P' THEN 'pago' " &
                                        "WHEN BV.[" & EscaparIdentificador(drFila("Origin_Field")) & "]='T' then 'traslado' " &
                                            "END,", EscaparIdentificador(drFila("Destination_Field")))
                    ElseIf drFila("Destination_Field").ToString = Campos.Año Then
                        ' The year comes from the configured date column, whichever origin column
                        ' is mapped to Año.
                        query &= String.Format(" [{0}]=YEAR(CONVERT(VARCHAR(19), BV.[{1}], 120)),", Campos.Año, CampoFECHA)
                    ElseIf drFila("Destination_Field").ToString = Campos.Mes Then
                        query &= String.Format(" [{0}]=CASE WHEN MONTH (BV.[{1}])=1 THEN 'Enero' ", Campos.Mes, CampoFECHA)
                        query &= String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),BV.[{0}], 120))=2 THEN 'Febrero' ", CampoFECHA)
                        query &= String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),BV.[{0}], 120))=3 THEN 'Marzo' ", CampoFECHA)
                        query &= String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),BV.[{0}], 120))=4 THEN 'Abril' ", CampoFECHA)
                        query &= String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),BV.[{0}], 120))=5 THEN 'Mayo' ", CampoFECHA)
                        query &= String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),BV.[{0}], 120))=6 THEN 'Junio' ", CampoFECHA)
                        query &= String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),BV.[{0}], 120))=7 THEN 'Julio' ", CampoFECHA)
                        query &= String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),BV.[{0}], 120))=8 THEN 'Agosto' ", CampoFECHA)
                        query &= String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),BV.[{0}], 120))=9 THEN 'Septiembre' ", CampoFECHA)
                        query &= String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),BV.[{0}], 120))=10 THEN 'Octubre' ", CampoFECHA)
                        query &= String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),BV.[{0}], 120))=11 THEN 'Noviembre' ", CampoFECHA)
                        query &= String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),BV.[{0}], 120))=12 THEN 'Diciembre' ", CampoFECHA)
                        query &= " END,"

                    ElseIf drFila("Destination_Field").ToString = Campos.AgrupacionId Then
                        ' The grouping subquery needs the Origen and TipoComprobante mappings to
                        ' exist, or dr(0) throws.
                        dr = dt.Select(String.Format("Destination_Field='{0}'", Campos.Origen))
                        query &= String.Format(" [{0}]=(SELECT TOP 1 NUM_DOC from {1} WHERE ORIGEN=CASE", Campos.AgrupacionId, NombreBookAgrupaciones)
                        query &= String.Format(vbTab & "WHEN BV.[{0}] = 'PROVEEDOR' THEN 'Proveedores' ", EscaparIdentificador(dr(0)("Origin_Field")))
                        query &= String.Format(vbTab & "WHEN BV.[{0}] = 'CLIENTE'   THEN 'Clientes' ", EscaparIdentificador(dr(0)("Origin_Field")))
                        query &= String.Format(vbTab & "WHEN BV.[{0}] = 'ACREEDOR'  THEN 'Proveedores' ", EscaparIdentificador(dr(0)("Origin_Field")))
                        query &= String.Format(" END") & vbCrLf
                        query &= String.Format(" AND TipoComprobante=CASE")
                        dr = dt.Select(String.Format("Destination_Field='{0}'", Campos.TipoComprobante))
                        query &= String.Format(vbTab & "WHEN BV.[{0}] = 'I' THEN 'ingreso' ", EscaparIdentificador(dr(0)("Origin_Field")))
                        query &= String.Format(vbTab & "WHEN BV.[{0}] = 'E' THEN 'egreso' ", EscaparIdentificador(dr(0)("Origin_Field")))
                        query &= String.Format(vbTab & "WHEN BV.[{0}] = 'P' THEN 'pago' ", EscaparIdentificador(dr(0)("Origin_Field")))
                        query &= String.Format(vbTab & "WHEN BV.[{0}] = 'T' THEN 'traslado'", EscaparIdentificador(dr(0)("Origin_Field")))
                        query &= String.Format(" END AND Nombre ='Sin clasificar'),")
                    ElseIf drFila("Destination_Field").ToString = Campos.Cancelado Then
                        ' Cancelado keeps the insert path's mapping: VIGENTE to 0, CANCELADO to 1,
                        ' anything else to 0.
                        query &= String.Format("[{0}] = CASE WHEN BV.[{1}]='VIGENTE' THEN 0 WHEN BV.[{1}]='CANCELADO' THEN 1 ELSE 0 END,", Campos.Cancelado, EscaparIdentificador(drFila("Origin_Field")))
                    Else
                        ' Any other destination field is overwritten with its origin column
                        ' unchanged.
                        query &= String.Format(" [{0}]=BV.[{1}],", EscaparIdentificador(drFila("Destination_Field")), EscaparIdentificador(drFila("Origin_Field")))
                    End If
                End If
            Next
            ' Derived columns that are not mapped are still refreshed on update, matching what an
            ' insert would write.
            dr = dt.Select(String.Format("Destination_Field='{0}'", Campos.Año))
            If dr.Length = 0 Then
                query &= String.Format(" [{0}]=YEAR(CONVERT(VARCHAR(19), BV.[{1}], 120)),", Campos.Año, CampoFECHA)
            End If
            dr = dt.Select(String.Format("Destination_Field='{0}'", Campos.Mes))
            If dr.Length = 0 Then
                query &= String.Format(" [{0}]=CASE WHEN MONTH (BV.[{1}])=1 THEN 'Enero' ", Campos.Mes, CampoFECHA)
                query &= String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),BV.[{0}], 120))=2 THEN 'Febrero' ", CampoFECHA)
                query &= String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),BV.[{0}], 120))=3 THEN 'Marzo' ", CampoFECHA)
                query &= String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),BV.[{0}], 120))=4 THEN 'Abril' ", CampoFECHA)
                query &= String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),BV.[{0}], 120))=5 THEN 'Mayo' ", CampoFECHA)
                query &= String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),BV.[{0}], 120))=6 THEN 'Junio' ", CampoFECHA)
                query &= String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),BV.[{0}], 120))=7 THEN 'Julio' ", CampoFECHA)
                query &= String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),BV.[{0}], 120))=8 THEN 'Agosto' ", CampoFECHA)
                query &= String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),BV.[{0}], 120))=9 THEN 'Septiembre' ", CampoFECHA)
                query &= String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),BV.[{0}], 120))=10 THEN 'Octubre' ", CampoFECHA)
                query &= String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),BV.[{0}], 120))=11 THEN 'Noviembre' ", CampoFECHA)
                query &= String.Format(" WHEN MONTH (CONVERT(VARCHAR(19),BV.[{0}], 120))=12 THEN 'Diciembre' ", CampoFECHA)
                query &= " END,"

            End If
            dr = dt.Select(String.Format("Destination_Field='{0}'", Campos.AgrupacionId))
            If dr.Length = 0 Then
                dr = dt.Select(String.Format("Destination_Field='{0}'", Campos.Origen))
                query &= String.Format(" [{0}]=(SELECT TOP 1 NUM_DOC from {1} WHERE ORIGEN=CASE", Campos.AgrupacionId, NombreBookAgrupaciones) & vbCrLf
                query &= String.Format(vbTab & "WHEN BV.[{0}] = 'PROVEEDOR' THEN 'Proveedores' ", EscaparIdentificador(dr(0)("Origin_Field")))
                query &= String.Format(vbTab & "WHEN BV.[{0}] = 'CLIENTE'   THEN 'Clientes' ", EscaparIdentificador(dr(0)("Origin_Field")))
                query &= String.Format(vbTab & "WHEN BV.[{0}] = 'ACREEDOR'  THEN 'Proveedores' ", EscaparIdentificador(dr(0)("Origin_Field")))
                query &= String.Format(" END") & vbCrLf
                query &= String.Format(" AND TipoComprobante=CASE") & vbCrLf
                dr = dt.Select(String.Format("Destination_Field='{0}'", Campos.TipoComprobante))
                query &= String.Format(vbTab & "WHEN BV.[{0}] = 'I' THEN 'ingreso' ", EscaparIdentificador(dr(0)("Origin_Field")))
                query &= String.Format(vbTab & "WHEN BV.[{0}] = 'E' THEN 'egreso' ", EscaparIdentificador(dr(0)("Origin_Field")))
                query &= String.Format(vbTab & "WHEN BV.[{0}] = 'P' THEN 'pago' ", EscaparIdentificador(dr(0)("Origin_Field")))
                query &= String.Format(vbTab & "WHEN BV.[{0}] = 'T' THEN 'traslado'", EscaparIdentificador(dr(0)("Origin_Field")))
                query &= String.Format(" END AND Nombre ='Sin clasificar'),")
            End If
            dr = dt.Select(String.Format("Destination_Field='{0}'", Campos.Cancelado))
            If dr.Length = 0 Then
                ' With no Cancelado mapping, updated rows are reset to 0.
                query &= String.Format("[{0}] = 0,", Campos.Cancelado)
            End If
            ' Every preceding assignment ends with a comma, so this last assignment closes the SET
            ' list and needs no trimming. The login has its quotes doubled.
            query &= String.Format("FHA_CAMBIO =getdate(), ULTIMOUSR ='{0}'", Replace(PROCNASA.GLOBAL.gUsuario.Login, "'", "''")) & vbCrLf
            ' The WHERE repeats the join condition. The FROM clause is what makes this text the
            ' end of the UPDATE started in InsertUpdategMaestra.
            query &= String.Format("    FROM {0} GM INNER JOIN #IMP_V_GM BV ON GM.[{1}] = BV.[{2}] WHERE GM.[{1}] = BV.[{2}]", BookDestino, CampoUUID, CampoORIGEN)

            Return query
        Catch ex As Exception
            Dim msj As String = String.Format("CLS_gConf_ImportVirtualDAL.GetCamposOrigen: {0}", ex.Message)
            Console.WriteLine(msj)
            Throw New Exception(msj)
        End Try
    End Function
    ''' <summary>
    ''' Builds the INSERT column list from each detail row's destination field, skipping Errores,
    ''' then appends the four derived columns when absent. It is matched by position with
    ''' GetCamposOrigenInsertUpdate2.
    ''' </summary>
    Public Function GetCamposDetino(ID As Integer) As String
        Try
            Dim dt As DataTable
            Dim Campos As New CLS_gMaestraInfo.FieldNames

            Dim valor As String = String.Empty
            Dim QueryINT As String = String.Format("SELECT * FROM {0} where num_doc={1}", Me.DetailTableName, ID)
            dt = SqlHelper.ExecuteDatatable(QueryINT, [GLOBAL].CONFIG.SystemConnectionString)
            For Each drFila As DataRow In dt.Rows
                ' The Errores mapping has no column in the destination book.
                If drFila("Destination_Field") <> Me.CampoErrores Then
                    valor &= "[" & EscaparIdentificador(drFila("Destination_Field")) & "]" & ","
                End If

            Next
            ' The presence test is a substring search on the list built so far, not an exact
            ' column comparison. Any listed name that contains the Año text counts as present.
            If Not valor.Contains(Campos.Año) Then
                valor &= "[" & Campos.Año & "]" & ","
            End If
            If Not valor.Contains(Campos.Mes) Then
                valor &= "[" & Campos.Mes & "]" & ","
            End If
            If Not valor.Contains(Campos.AgrupacionId) Then
                valor &= "[" & Campos.AgrupacionId & "]" & ","
            End If
            If Not valor.Contains(Campos.Cancelado) Then
                valor &= "[" & Campos.Cancelado & "]" & ","
            End If
            ' Drops the trailing comma. There is always at least one column, because the derived
            ' ones are appended whenever they are missing.
            valor = Mid(valor, 1, valor.Length - 1)

            Return valor
        Catch ex As Exception
            Dim msj As String = String.Format("CLS_gConf_ImportVirtualDAL.GetCamposOrigen: {0}", ex.Message)
            Console.WriteLine(msj)
            Throw New Exception(msj)
        End Try
    End Function

    ''' <summary>
    ''' Soft-deletes one detail mapping by negating its NUM_DOC, matching both the parent number and
    ''' idDet, and returns the affected row count. The batch builders read num_doc equal to a
    ''' positive ID, so a negated row drops out of them as well.
    ''' </summary>
    Public Function DeleteDET(ByVal Id As Integer, ByVal IdDET As Integer) As Integer
        Dim filasAfectadas As Integer
        Dim Query As String = String.Format("UPDATE {0} SET NUM_DOC = NUM_DOC * -1 WHERE NUM_DOC = {1} and idDet={2}; SELECT @@RowCount ", DetailTableName, Id, IdDET)

        filasAfectadas = SqlHelper.ExecuteScalar(Query, Me.ConnectionString)

        Return filasAfectadas
    End Function
    ''' <summary>
    ''' The CampoOrigen argument is compared with Destination_Field, with quotes doubled. Returns
    ''' Nothing when no active row matches; when several match, the loop keeps the last one.
    ''' </summary>
    Public Function GetEntityObjectDET(ByVal Id As Integer, ByVal CampoOrigen As String) As CLS_gConf_ImportVirtualDETInfo
        Try
            Dim Query As String = String.Format("SELECT * FROM {0} WHERE NUM_DOC = {1} AND NUM_DOC > 0 and Destination_Field='{2}'", DetailTableName, Id, Replace(CampoOrigen, "'", "''"))
            Dim dt As DataTable = SqlHelper.ExecuteDatatable(Query, Me.ConnectionString)
            Dim objEntidad As New CLS_gConf_ImportVirtualDETInfo
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                For Each row As DataRow In dt.Rows
                    objEntidad = GetEntityObjectDET(row)
                Next
            Else
                Return Nothing
            End If
            Return objEntidad
        Catch ex As Exception
            Dim msj As String = String.Format("CLS_gConf_ImportVirtualDAL.GetEntityObject: {0}", ex.Message)
            Console.WriteLine(msj)
            Throw New Exception(msj)
        End Try
    End Function
    ''' <summary>
    ''' For each detail row mapped to Errores, emits SQL that copies UUID and error text from
    ''' #IMP_V_GM into the observations book, stamps the new rows and raises that book's folio
    ''' counter. Returns an empty string without such a row. The text only works inside
    ''' InsertUpdategMaestra's batch, which declares the variables and the temp table it uses.
    ''' </summary>
    Public Function GetErroresFenreVik(ID As Integer) As String
        Try
            Dim Campos As New CLS_gMaestraInfo.FieldNames
            Dim CLS_Maestra = New CLS_MAESTRA()
            Dim NombreBook As String = CLS_Maestra.GetHeaderTableName("gMaestraObservaciones")
            Dim objBook As New CLS_BookInfo
            Dim bookBAL As New CoreFoundation.eBook.BusinessLayer.CLS_Book
            ' The observations book's numeric id is needed both for CVE_BLOQ on the new rows and
            ' for the dbCONF_BLOQ counter row.
            objBook = bookBAL.GetBook("gMaestraObservaciones")
            Dim BookId As Integer = objBook.Id
            Dim QueryINT As String = String.Format("SELECT * FROM {0} where num_doc={1}", Me.DetailTableName, ID)
            Dim dt As DataTable = SqlHelper.ExecuteDatatable(QueryINT, [GLOBAL].CONFIG.SystemConnectionString)
            Dim query As String = String.Empty
            Dim dr() As DataRow
            For Each drFila As DataRow In dt.Rows
                If drFila("Destination_Field") = Me.CampoErrores Then
                    ' The UUID column comes from the uuid mapping; without one, dr(0) throws.
                    dr = dt.Select(String.Format("Destination_Field='{0}'", Campos.uuid))
                    ' Overwriting @UltEnc here leaves the caller's stamping untouched, because
                    ' that UPDATE has already run by the time this text executes.
                    query &= String.Format("SELECT @UltEnc = ISNULL(MAX(CVE_ENC), 0) FROM {0}", NombreBook) & vbCrLf
                    query &= String.Format("INSERT {0} ([UUID],[Observaciones1])  ", NombreBook) & vbCrLf
                    ' Only rows whose error value is neither ACEPTADA nor VIGENTE are recorded as
                    ' observations.
                    query &= String.Format("SELECT V.[{0}],V.[{1}] FROM #IMP_V_GM  V where  V.[{1}]<>'ACEPTADA' and  V.[{1}]<>'VIGENTE'", EscaparIdentificador(dr(0)("Origin_Field")), EscaparIdentificador(drFila("Origin_Field")), NombreBook) & vbCrLf
                    ' @SegActualizados holds the observation insert count, kept apart from
                    ' @Actualizados, which counts destination inserts.
                    query &= "SET @SegActualizados = @@RowCount" & vbCrLf
                    query &= String.Format("UPDATE {0} Set NUM_DOC = CVE_ENC, CVE_BLOQ ={1},USUARIO ='{2}' WHERE CVE_ENC > @UltEnc", NombreBook, BookId, Replace(PROCNASA.GLOBAL.gUsuario.Login, "'", "''")) & vbCrLf
                    query &= String.Format("UPDATE dbCONF_BLOQ SET FOL_ACT = (FOL_ACT + @SegActualizados) WHERE CVE_BLOQ = {0}", BookId) & vbCrLf
                End If
            Next

            Return query
        Catch ex As Exception
            Dim msj As String = String.Format("CLS_gConf_ImportVirtualDAL.GetErroresFenreVik: {0}", ex.Message)
            Console.WriteLine(msj)
            Throw New Exception(msj)
        End Try
    End Function

    ''' <summary>
    ''' Prepares a name for use between [ and ] by doubling each closing bracket; for example, a]b
    ''' becomes a]]b. The value is converted with Convert.ToString first, so DataRow items can be
    ''' passed directly.
    ''' </summary>
    Private Shared Function EscaparIdentificador(ByVal nombre As Object) As String
        Return Convert.ToString(nombre).Replace("]", "]]")
    End Function
#End Region

End Class
End Namespace
