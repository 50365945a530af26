' Writes and reads a log of multi-company import runs stored as a header-and-detail "book": one
' header row per run, with its dates, company RFC and counts, and one detail row per processed
' file. The constructor takes the connection string from global configuration and resolves the
' header and detail table names for BookName, which the query methods then depend on. Insert and
' Update flatten an entity into field/value lists for the book layer. The remaining methods read
' those tables with plain SQL, build query text for callers, or set the status of detail rows
' matched by file name.
Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.Common
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Namespace DataLayer
Namespace Guardata
Namespace Multiempresa

''' <summary> Clase de Datos para Consultas de Bitacora </summary>
''' <remarks></remarks>
Public Class CLS_BitacoraMultimepresa_DAL
    ''' <summary>
    ''' The book key used by Insert and Update, and by the constructor to look up the physical table
    ''' names.
    ''' </summary>
    Public Const BookName As String = "BitacoraMultiempresa"
    ''' <summary>The book name the business class hands on for a company's own copy of the log; the log itself is always written to BookName.</summary>
    Public Property ExternalBookName As String
    ''' <summary>
    ''' Empty until the constructor resolves it; GetEntityObjectEnc returns Nothing while either
    ''' table name is still empty.
    ''' </summary>
    Public HeaderTableName As String = String.Empty
    Public DetailTableName As String = String.Empty
    ''' <summary>
    ''' Created only when a connection string is available during construction; otherwise it stays
    ''' Nothing.
    ''' </summary>
    Public MaestraDAL As CLS_MAESTRA
    Public Const SubSetName As String = "SubSet-BitacoraMultiempresa"


    ''' <summary>Constructor de la clase</summary>
    Public Sub New()
        ' A new instance has no ConnectionString yet, so it is filled from the global system
        ' configuration, but only when that value is non-empty.
        If String.IsNullOrEmpty(ConnectionString) Then
            If EVRERA.GLOBAL.CONFIG.SystemConnectionString IsNot Nothing AndAlso Not String.IsNullOrEmpty(EVRERA.GLOBAL.CONFIG.SystemConnectionString) Then
                ConnectionString = EVRERA.GLOBAL.CONFIG.SystemConnectionString
            End If
        End If
        ' With no connection string, MaestraDAL and both table names are left unset, so
        ' GetEntityObjectEnc and GetEntityObjectDet later return Nothing instead of querying.
        If Not String.IsNullOrEmpty(ConnectionString) Then
            MaestraDAL = New CLS_MAESTRA
            ' The connection string is assigned before the table-name lookups below, which run
            ' through this object.
            MaestraDAL.ConnectionString = ConnectionString

            HeaderTableName = MaestraDAL.GetHeaderTableName(BookName)
            DetailTableName = MaestraDAL.GetDetailTableName(BookName)
        End If
    End Sub


    ''' <summary>Propiedad ConnectionString.</summary>
    Public Property ConnectionString As String


    ''' <summary>
    ''' Funcion para insertar una Bitacora
    ''' </summary>
    Public Function Insert(ByVal BitacoraMultiempresa As Entities.Guardata.Multiempresa.CLS_BitacoraMultiempresa_Info) As Integer
        ' Any failure, including a Nothing entity, is rethrown as a new Exception that keeps only
        ' the inner message with a prefix; the original exception type and stack trace are not
        ' carried along.
        Try
            Dim ValuesHead As List(Of CLS_FieldValues)
            Dim Values As List(Of List(Of CLS_FieldValues))
            If BitacoraMultiempresa IsNot Nothing Then

                ValuesHead = New List(Of CLS_FieldValues)
                Dim BitacoraMultiempresaInfo As Entities.Guardata.Multiempresa.CLS_BitacoraMultiempresa_Info = BitacoraMultiempresa

                ' Every value goes to the book layer as text paired with a FieldType, so dates and
                ' numbers are converted with CStr here and typed by the FieldType argument.
                ValuesHead.Add(New CLS_FieldValues("Fecha_Ejecucion", CStr(BitacoraMultiempresaInfo.FechaEjecucion), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DateTime))
                ValuesHead.Add(New CLS_FieldValues("Fecha_Terminacion", CStr(BitacoraMultiempresaInfo.FechaTerminacion), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DateTime))
                ValuesHead.Add(New CLS_FieldValues("fecha_inicio", CStr(BitacoraMultiempresaInfo.FechaInicio), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DateTime))
                ValuesHead.Add(New CLS_FieldValues("fecha_fin", CStr(BitacoraMultiempresaInfo.FechaFin), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DateTime))
                ValuesHead.Add(New CLS_FieldValues("RFC", BitacoraMultiempresaInfo.RFC, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String))
                ' The three counters are stored as Number fields under the column names Buscados,
                ' Error and Importados.
                ValuesHead.Add(New CLS_FieldValues("Buscados", CStr(BitacoraMultiempresaInfo.NumBuscados), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Number))
                ValuesHead.Add(New CLS_FieldValues("Error", CStr(BitacoraMultiempresaInfo.NumError), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Number))
                ValuesHead.Add(New CLS_FieldValues("Importados", CStr(BitacoraMultiempresaInfo.NumImportados), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Number))

                Dim BitacoraMultiempresaDet As Entities.Guardata.Multiempresa.CLS_BitacoraMultiempresa_Info = Nothing
                Values = New List(Of List(Of CLS_FieldValues))
                ' Each detail produces one inner list, which becomes one detail row. An empty
                ' collection inserts only the header. If details is Nothing, the loop throws, and
                ' the catch block wraps that error.
                For Each BitacoraMultiempresaDetalle As Entities.Guardata.Multiempresa.CLS_BitacoraMultiempresa_Info.detailsInfo In BitacoraMultiempresa.details
                    Dim ValuesDet As List(Of CLS_FieldValues) = New List(Of CLS_FieldValues)
                    ValuesDet.Add(New CLS_FieldValues("UUID", BitacoraMultiempresaDetalle.UUID, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String))
                    ValuesDet.Add(New CLS_FieldValues("Fecha_Creacion", CStr(BitacoraMultiempresaDetalle.FechaCreacion), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DateTime))
                    ValuesDet.Add(New CLS_FieldValues("Realizado_Por", BitacoraMultiempresaDetalle.RealizadoPor, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String))
                    ValuesDet.Add(New CLS_FieldValues("Archivo", BitacoraMultiempresaDetalle.Archivo, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String))
                    ValuesDet.Add(New CLS_FieldValues("Empresa", BitacoraMultiempresaDetalle.RFCEmpresa, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String))
                    ValuesDet.Add(New CLS_FieldValues("Mensaje", BitacoraMultiempresaDetalle.Mensaje, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String))
                    ValuesDet.Add(New CLS_FieldValues("Status", BitacoraMultiempresaDetalle.Status, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String))
                    Values.Add(ValuesDet)
                Next

                ' The header list and all detail lists are handed over in one call, and whatever
                ' InsertinBook returns is passed straight back to the caller.
                Return CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(BookName, ValuesHead, Values, ConnectionString)
            Else
                Throw New Exception("No se ha encontrado la entidad para la bitácora.")
            End If

        Catch ex As Exception
            Throw New Exception(String.Format("Error al insertar la bitacora: {0}", ex.Message))
        End Try
    End Function


    ''' <summary>
    ''' Función para actualizar una Bitacora Multiempresa
    ''' </summary>
    Public Function Update(ByVal BitacoraMultiempresa As Entities.Guardata.Multiempresa.CLS_BitacoraMultiempresa_Info) As Integer
        ' Uses the same wrapping pattern as Insert, with the message prefix "Error al actualizar".
        Try
            Dim ValuesHead As List(Of CLS_FieldValues)
            Dim Values As List(Of List(Of CLS_FieldValues))
            If BitacoraMultiempresa IsNot Nothing Then

                ValuesHead = New List(Of CLS_FieldValues)
                Dim BitacoraMultiempresaInfo As Entities.Guardata.Multiempresa.CLS_BitacoraMultiempresa_Info = BitacoraMultiempresa

                ' Builds the same header fields as Insert except Fecha_Terminacion, which this
                ' method never sends.
                ValuesHead.Add(New CLS_FieldValues("Fecha_Ejecucion", CStr(BitacoraMultiempresaInfo.FechaEjecucion), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DateTime))
                ValuesHead.Add(New CLS_FieldValues("fecha_inicio", CStr(BitacoraMultiempresaInfo.FechaInicio), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DateTime))
                ValuesHead.Add(New CLS_FieldValues("fecha_fin", CStr(BitacoraMultiempresaInfo.FechaFin), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DateTime))
                ValuesHead.Add(New CLS_FieldValues("RFC", BitacoraMultiempresaInfo.RFC, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String))
                ValuesHead.Add(New CLS_FieldValues("Buscados", CStr(BitacoraMultiempresaInfo.NumBuscados), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Number))
                ValuesHead.Add(New CLS_FieldValues("Error", CStr(BitacoraMultiempresaInfo.NumError), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Number))
                ValuesHead.Add(New CLS_FieldValues("Importados", CStr(BitacoraMultiempresaInfo.NumImportados), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Number))

                Dim BitacoraMultiempresaDet As Entities.Guardata.Multiempresa.CLS_BitacoraMultiempresa_Info = Nothing
                Values = New List(Of List(Of CLS_FieldValues))
                ' Rebuilds the complete detail list from the entity in the same shape as Insert,
                ' so the detail rows are sent in full with the update rather than only the changed
                ' ones.
                For Each BitacoraMultiempresaDetalle As Entities.Guardata.Multiempresa.CLS_BitacoraMultiempresa_Info.detailsInfo In BitacoraMultiempresa.details
                    Dim ValuesDet As List(Of CLS_FieldValues) = New List(Of CLS_FieldValues)
                    ValuesDet.Add(New CLS_FieldValues("UUID", BitacoraMultiempresaDetalle.UUID, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String))
                    ValuesDet.Add(New CLS_FieldValues("Fecha_Creacion", CStr(BitacoraMultiempresaDetalle.FechaCreacion), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DateTime))
                    ValuesDet.Add(New CLS_FieldValues("Realizado_Por", BitacoraMultiempresaDetalle.RealizadoPor, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String))
                    ValuesDet.Add(New CLS_FieldValues("Archivo", BitacoraMultiempresaDetalle.Archivo, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String))
                    ValuesDet.Add(New CLS_FieldValues("Empresa", BitacoraMultiempresaDetalle.RFCEmpresa, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String))
                    ValuesDet.Add(New CLS_FieldValues("Mensaje", BitacoraMultiempresaDetalle.Mensaje, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String))
                    ValuesDet.Add(New CLS_FieldValues("Status", BitacoraMultiempresaDetalle.Status, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String))
                    Values.Add(ValuesDet)
                Next

                ' The entity's Id identifies which existing book record UpdateinBook changes.
                Return CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(BookName, ValuesHead, Values, BitacoraMultiempresa.Id, ConnectionString)
            Else
                Throw New Exception("No se ha encontrado la entidad para la bitácora.")
            End If

        Catch ex As Exception
            Throw New Exception(String.Format("Error al actualizar la bitácora: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>Devuelve todos los campos de la tabla (XXX_TABLE_ENC) </summary>
    ''' <returns>DataTable</returns>
    ''' <remarks>Utiliza HeaderTableName</remarks>
    Public Function GetEntityObjectEnc() As DataTable
        Try
            ' Checks both table names even though only the header table is read, so an unresolved
            ' detail table also makes this return Nothing.
            If Not String.IsNullOrEmpty(Me.HeaderTableName) AndAlso Not String.IsNullOrEmpty(Me.DetailTableName) Then
                Dim SQl As New StringBuilder

                SQl.AppendFormat("SELECT ")
                SQl.AppendFormat(" {0},", "Id")
                SQl.AppendFormat(" {0},", "Fecha_Ejecucion")
                SQl.AppendFormat(" {0},", "fecha_inicio")
                SQl.AppendFormat(" {0},", "fecha_fin")
                SQl.AppendFormat(" {0},", "RFC")
                SQl.AppendFormat(" {0},", "Buscados")
                SQl.AppendFormat(" {0},", "Error")
                SQl.AppendFormat(" {0}", "Importados")

                SQl.AppendFormat(" FROM {0}", Me.HeaderTableName)
                ' The NOLOCK table hint makes SQL Server read without taking shared locks, so rows
                ' from uncommitted writes can appear in the result.
                SQl.AppendFormat(" WITH(NOLOCK)")

                ' No WHERE clause is added, so every header row comes back.
                Return EVRERA.DataAccess.SqlHelper.ExecuteDatatable(SQl.ToString, ConnectionString)
            End If

            Return Nothing
        Catch ex As Exception
            Throw New Exception(String.Format("Error al consultar la información  {0}", ex.Message))
        End Try
    End Function


    ''' <summary>Devuelve todos los campos de la tabla (XXX_TABLE_DET) </summary>
    ''' <returns>DataTable</returns>
    ''' <remarks>Utiliza DetailTableName</remarks>
    Public Function GetEntityObjectDet() As DataTable
        Try
            ' Returns Nothing, not an empty table, when the detail table name was not resolved.
            If Not String.IsNullOrEmpty(Me.DetailTableName) Then
                Dim SQl As New StringBuilder

                SQl.AppendFormat("SELECT ")
                SQl.AppendFormat(" {0},", "UUID")
                SQl.AppendFormat(" {0},", "Fecha_Creacion")
                SQl.AppendFormat(" {0},", "Realizado_Por")
                SQl.AppendFormat(" {0},", "Archivo")
                SQl.AppendFormat(" {0},", "Empresa")
                SQl.AppendFormat(" {0},", "Status")
                ' The result lists Status before Mensaje, which is not the order Insert uses, so
                ' callers should read columns by name.
                SQl.AppendFormat(" {0}", "Mensaje")

                SQl.AppendFormat(" FROM {0}", Me.DetailTableName)
                SQl.AppendFormat(" WITH(NOLOCK)")

                Return EVRERA.DataAccess.SqlHelper.ExecuteDatatable(SQl.ToString, ConnectionString)
            End If

            Return Nothing
        Catch ex As Exception
            Throw New Exception(String.Format("Error al consultar la información  {0}", ex.Message))
        End Try
    End Function

    ''' <summary>Devuelve la consulta de la bitácora por fechas </summary>
    ''' <returns>String</returns>
    ''' <remarks>Está solamente de ayuda para validar que la información a actualizar no se encuentre repetida.</remarks>
    Public Shared Function GetQueryBitacoraByCreationEnc() As String
        ' Builds and returns SQL text only. Nothing is executed here, and because the method is
        ' Shared it cannot read the instance's table names.
        Try
            Dim Sql As New StringBuilder
            Sql.AppendFormat("SELECT ")
            Sql.AppendFormat(" {0},", "Id")
            Sql.AppendFormat(" {0},", "Fecha_Ejecucion")
            Sql.AppendFormat(" {0},", "fecha_inicio")
            Sql.AppendFormat(" {0},", "fecha_fin")
            Sql.AppendFormat(" {0},", "RFC")
            Sql.AppendFormat(" {0},", "Buscados")
            Sql.AppendFormat(" {0},", "Error")
            Sql.AppendFormat(" {0}", "Importados")

            Sql.AppendFormat(" FROM {0}_record_table", "Id")
            Sql.AppendFormat(" WHERE fecha_inicio = '{0}'", "fecha_inicio")
            Sql.AppendFormat(" and fecha_Fin = '{0}'", "fecha_fin")


            Return Sql.ToString
        Catch ex As Exception
            Throw New Exception(String.Format("Error al cargar la consulta de la bitácora    {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Shared helper that returns SQL text over the header columns for the caller to run; it does
    ''' not touch the database itself.
    ''' </summary>
    Public Shared Function GetQueryBitacoraByExecute() As String
        Try
            Dim Sql As New StringBuilder
            Sql.AppendFormat("SELECT ")
            Sql.AppendFormat(" {0},", "Id")
            Sql.AppendFormat(" {0},", "Fecha_Ejecucion")
            Sql.AppendFormat(" {0},", "fecha_inicio")
            Sql.AppendFormat(" {0},", "fecha_fin")
            Sql.AppendFormat(" {0},", "RFC")
            Sql.AppendFormat(" {0},", "Buscados")
            Sql.AppendFormat(" {0},", "Error")
            Sql.AppendFormat(" {0}", "Importados")


            Sql.AppendFormat(" FROM {0}_record_table", "Id")
            Sql.AppendFormat(" WHERE fecha_inicio = '{0}'", "Fecha_Ejecucion")


            Return Sql.ToString
        Catch ex As Exception
            Throw New Exception(String.Format("Error al cargar la consulta de la unidad   {0}", ex.Message))
        End Try
    End Function



    ''' <summary>
    ''' An instance method, so it can place the resolved HeaderTableName and DetailTableName into
    ''' the text; it returns the query without running it.
    ''' </summary>
    Public Function GetQueryBitacoraByExecuteDet() As String
        Try
            Dim Sql As New StringBuilder

            Sql.AppendFormat("SELECT ")
            Sql.AppendFormat(" A.{0},", "Id")
            Sql.AppendFormat(" B.{0},", "UUID")
            Sql.AppendFormat(" B.{0},", "Fecha_Creacion")
            Sql.AppendFormat(" B.{0},", "Realizado_Por")
            Sql.AppendFormat(" B.{0},", "Archivo")
            Sql.AppendFormat(" B.{0},", "Empresa")
            Sql.AppendFormat(" B.{0},", "Status")
            Sql.AppendFormat(" B.{0}", "Mensaje")
            Sql.AppendFormat(" FROM {0} A", HeaderTableName)
            ' The INNER JOIN gives one result row per detail linked through record_table_id. A
            ' header with no details produces no row at all.
            Sql.AppendFormat(" INNER JOIN {0}_record_table B", DetailTableName, "Id", "Id")
            Sql.AppendFormat(" ON A.Id = B.record_table_id", "Id")
            ' Rows are ordered by the header's execution date, so the details of each run come out
            ' grouped in run order.
            Sql.AppendFormat(" ORDER BY A.{0}", "Fecha_Ejecucion")


            Return Sql.ToString
        Catch ex As Exception
            Throw New Exception(String.Format("Error al cargar la consulta de la unidad   {0}", ex.Message))
        End Try
    End Function


    ''' <summary>Actualiza el estatus de importación de los registros</summary>
    ''' <param name="FileNames">Nombres de los archivos</param>
    Public Sub UpdateStatuImport(FileNames As String)
        Try
            ' Nothing or an empty string does nothing. Any other input marks the matching detail
            ' rows, found by the Archivo column, as "Importado".
            If Not String.IsNullOrEmpty(FileNames) Then
                UpdateStatuImport(FileNames, "Archivo", "Importado")
            End If
        Catch ex As Exception
            ' Only the wrapping of the overload's errors happens here, since the overload below
            ' has no Try block of its own.
            Throw New Exception(String.Format("Error al cargar la consulta de la unidad   {0}", ex.Message))
        End Try
    End Sub
    ''' <summary>
    ''' Sets the import status (ValueUpdate) of the log's detail rows whose ColumnKey column holds one
    ''' of the values listed (separated by commas, quoted or not).
    ''' </summary>
    Public Sub UpdateStatuImport(ByVal List As String, ByVal ColumnKey As String, ByVal ValueUpdate As String)
        ' Splits on commas, trims spaces and then single quotes, and drops empty pieces. For
        ' example, " 'a.xml', b.xml ,," becomes {"a.xml", "b.xml"}. A Nothing list is treated as
        ' empty.
        Dim Values As String() = If(List, String.Empty).Split(","c).Select(Function(v) v.Trim().Trim("'"c)).Where(Function(v) v.Length > 0).ToArray()
        ' With no values there would be nothing to put inside IN (), so the method returns without
        ' opening a connection.
        If Values.Length = 0 Then Exit Sub
        ' Each value is bound as a parameter (@v0, @v1, …), but the table and ColumnKey names are
        ' placed directly in the SQL text inside brackets. ColumnKey must therefore be a real
        ' column name supplied by code. The SET target is always the [status] column.
        Using Connection As New SqlClient.SqlConnection(ConnectionString), Command As New SqlClient.SqlCommand(String.Format("UPDATE [{0}] SET [status] = @Status WHERE [{1}] IN ({2})", DetailTableName, ColumnKey,
                                                                String.Join(", ", Values.Select(Function(v, i) "@v" & i.ToString()))), Connection)
            ' ValueUpdate is bound as @Status, so one call gives every matched row the same
            ' status.
            Command.Parameters.AddWithValue("@Status", ValueUpdate)
            For i As Integer = 0 To Values.Length - 1
                Command.Parameters.AddWithValue("@v" & i.ToString(), Values(i))
            Next
            ' The connection opens only after every parameter is added, and the Using block closes
            ' both the command and the connection even when ExecuteNonQuery throws.
            Connection.Open()
            ' The count of affected rows is discarded, so values that match no row go unreported.
            Command.ExecuteNonQuery()
        End Using
    End Sub
End Class ' Clase de Datos para Consultas de Bitacora

End Namespace ' Fin Namespace Multiempresa
End Namespace ' Fin Namespace Guardata
End Namespace ' Fin Namespace DataLayer
