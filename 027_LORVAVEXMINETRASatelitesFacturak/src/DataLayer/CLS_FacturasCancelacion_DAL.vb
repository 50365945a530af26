' Reads and writes invoice cancellation records of the eFactCancelacion book, which is a header
' table plus a detail table whose names the constructor looks up through CLS_MAESTRA using the
' system connection string. Reads build SQL text and fill DataTables through SqlHelper. Each
' header row becomes a CLS_FacturasCancelacion_Info by matching column names to property names,
' and its detail rows are loaded the same way into Details. Writes go the other way:
' GetFieldValues turns an entity's properties into CLS_FieldValues lists, which InsertinBook and
' UpdateinBook store under BookName. Some list queries return raw DataTables, either from direct
' SQL or from the WEB_FACTURA_CANCELACION_LISTAR procedure that
' CreateStoredProcedureCancelacionesPendientes writes, depending on CONFIG.LicenseSerial.
Imports System.IO
Imports System.Reflection
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.CoreFunctions.StringFunctions
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.GLOBAL

Namespace DataLayer

''' <summary>
''' Keeps the connection string and both table names as public, changeable state, and every query
''' reads them when it is called, so changing HeaderTableName or DetailTableName after construction
''' redirects all later queries. The query, mapping and save methods catch failures and throw a new
''' Exception that carries the caught message inside a Spanish one.
''' </summary>
Public Class CLS_FacturasCancelacion_DAL

#Region "Constants and Private"

    ''' <summary>
    ''' Book key used both to look up the two table names through CLS_MAESTRA and as the book name
    ''' passed to InsertinBook and UpdateinBook.
    ''' </summary>
    Public Const BookName As String = "eFactCancelacion"

    Private _ConnectionString As String

    ''' <summary>
    ''' Plain property over a backing field. Setting it after construction changes where every later
    ''' query runs, but it does not look up the table names again; only the constructor does that.
    ''' </summary>
    Public Property ConnectionString As String
        Get
            Return _ConnectionString
        End Get
        Set(value As String)
            _ConnectionString = value
        End Set
    End Property

    ''' <summary>
    ''' Filled by the constructor from the book's metadata. The reads that test it throw when it is
    ''' empty, while other methods put it into their SQL text as it stands.
    ''' </summary>
    Public HeaderTableName As String
    Public DetailTableName As String
    ''' <summary>
    ''' Kept from construction and bound to the same connection string. GetLastVerify and
    ''' GetCancelacionesPendientesPorClasificacion create their own CLS_MAESTRA instead of using
    ''' this one.
    ''' </summary>
    Public MaestraDAL As CLS_MAESTRA

    ''' <summary>
    ''' Only read, as part of the error message text built in GetLastVerify.
    ''' </summary>
    Private _CurrentMethodName As String = String.Empty
#End Region

    ''' <summary>
    ''' Everything is set up from CONFIG.SystemConnectionString. When that is Nothing or empty, the
    ''' connection string, MaestraDAL and both table names stay Nothing, and the reads that test
    ''' HeaderTableName then throw the "table name" exception.
    ''' </summary>
    Public Sub New()
        If Not String.IsNullOrEmpty(CONFIG.SystemConnectionString) Then
            ConnectionString = CONFIG.SystemConnectionString
            MaestraDAL = New CLS_MAESTRA() With {.ConnectionString = ConnectionString}
            HeaderTableName = MaestraDAL.GetHeaderTableName(BookName)
            DetailTableName = MaestraDAL.GetDetailTableName(BookName)
        End If
    End Sub

#Region "DataRow To Info"
    ''' <summary>
    ''' Loads one header by ID_FACTURA_CANCELACION, maps its first row, then fills Details from
    ''' every detail row with the same key. Details is left as the entity already had it when there
    ''' are no detail rows, and Nothing is returned when no header matches. Errors nest: a failure
    ''' in the row mapper already carries its own prefix, and this method wraps it in a second one.
    ''' </summary>
    Public Function GetEntityObject(Id As Integer) As CLS_FacturasCancelacion_Info
        Try
            If Not String.IsNullOrEmpty(HeaderTableName) Then
                ' Id is an Integer, so formatting it into the SQL gives a plain number, for
                ' example "WHERE ID_FACTURA_CANCELACION= 42".
                Dim dt As DataTable = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE ID_FACTURA_CANCELACION= {1}", HeaderTableName, Id), ConnectionString)
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    Dim entity As CLS_FacturasCancelacion_Info = GetEntityObject(dt.Rows(0))
                    If entity IsNot Nothing Then
                        ' The detail query uses the requested Id directly rather than the Id read
                        ' back from the mapped entity.
                        Dim dtDetails As DataTable = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE ID_FACTURA_CANCELACION= {1}", DetailTableName, Id), ConnectionString)
                        If dtDetails IsNot Nothing AndAlso dtDetails.Rows.Count > 0 Then
                            entity.Details = New List(Of CLS_FacturasCancelacion_Info.DetailsInfo)
                            For Each drDetails As DataRow In dtDetails.Rows
                                entity.Details.Add(GetEntityObjectDetails(drDetails))
                            Next
                        End If
                    End If
                    Return entity
                End If
            Else
                ' Thrown inside the Try, so the caller receives it wrapped as "No fue posible
                ' obtener la entidad requerida. Error: No se ha podido determinar el nombre de la
                ' tabla...".
                Throw New Exception(String.Format("No se ha podido determinar el nombre de la tabla del libro '{0}'.", BookName))
            End If
            Return Nothing
        Catch ex As Exception
            Throw New Exception(String.Format("No fue posible obtener la entidad requerida. Error: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Loads every header, newest first by descending ID_FACTURA_CANCELACION, and runs one more
    ''' query per header for its details, so N headers cost N+1 queries. An empty table gives
    ''' Nothing, not an empty list.
    ''' </summary>
    Public Function GetEntityObjects() As List(Of CLS_FacturasCancelacion_Info)
        Try
            If Not String.IsNullOrEmpty(HeaderTableName) Then
                Dim dt As DataTable = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} ORDER BY ID_FACTURA_CANCELACION DESC", HeaderTableName), ConnectionString)
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    Dim listEntities As New List(Of CLS_FacturasCancelacion_Info)
                    For Each dr As DataRow In dt.Rows
                        Dim entity As CLS_FacturasCancelacion_Info = GetEntityObject(dr)
                        If entity IsNot Nothing Then
                            ' Each mapped header's own Id keys its detail query.
                            Dim dtDetails As DataTable = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE ID_FACTURA_CANCELACION= {1}", DetailTableName, entity.Id), ConnectionString)
                            If dtDetails IsNot Nothing AndAlso dtDetails.Rows.Count > 0 Then
                                entity.Details = New List(Of CLS_FacturasCancelacion_Info.DetailsInfo)
                                For Each drDetails As DataRow In dtDetails.Rows
                                    entity.Details.Add(GetEntityObjectDetails(drDetails))
                                Next
                            End If
                        End If
                        listEntities.Add(entity)
                    Next
                    Return listEntities
                End If
            Else
                Throw New Exception(String.Format("No se ha podido determinar el nombre de la tabla del libro '{0}'.", BookName))
            End If
            Return Nothing
        Catch ex As Exception
            Throw New Exception(String.Format("No fue posible obtener las entidades requeridas. Error: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Same shape as the unfiltered overload but limited to one eTipoCancelacion, sent as its
    ''' integer value. The list is created before the query, yet Nothing is still returned when no
    ''' row matches.
    ''' </summary>
    Public Function GetEntityObjects(Tipo As CLS_FacturasCancelacion_Info.eTipoCancelacion) As List(Of CLS_FacturasCancelacion_Info)
        Try
            If Not String.IsNullOrEmpty(HeaderTableName) Then
                Dim listEntities As New List(Of CLS_FacturasCancelacion_Info)
                Dim dt As DataTable = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE ID_TIPO_CANCELACION={1} ORDER BY ID_FACTURA_CANCELACION DESC", HeaderTableName, CInt(Tipo)), ConnectionString)
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    For Each dr As DataRow In dt.Rows
                        Dim entity As CLS_FacturasCancelacion_Info = GetEntityObject(dr)
                        If entity IsNot Nothing Then
                            Dim dtDetails As DataTable = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE ID_FACTURA_CANCELACION= {1}", DetailTableName, entity.Id), ConnectionString)
                            If dtDetails IsNot Nothing AndAlso dtDetails.Rows.Count > 0 Then
                                entity.Details = New List(Of CLS_FacturasCancelacion_Info.DetailsInfo)
                                For Each drDetails As DataRow In dtDetails.Rows
                                    entity.Details.Add(GetEntityObjectDetails(drDetails))
                                Next
                            End If
                        End If
                        listEntities.Add(entity)
                    Next
                    Return listEntities
                End If
            Else
                Throw New Exception(String.Format("No se ha podido determinar el nombre de la tabla del libro '{0}'.", BookName))
            End If
            Return Nothing
        Catch ex As Exception
            Throw New Exception(String.Format("No fue posible obtener las entidades requeridas. Error: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Filters by type and by cancellation status, both sent as integers. Horas adds a time window
    ''' on FECHA_CANCELACION measured against the database server's own GETDATE(), not the client
    ''' clock.
    ''' </summary>
    Public Function GetEntityObjects(Tipo As CLS_FacturasCancelacion_Info.eTipoCancelacion, EstatusCancelacion As CLS_ComprobanteInfo.eEstatusCancelacion, Optional Horas As Integer = 0) As List(Of CLS_FacturasCancelacion_Info)
        Try
            If Not String.IsNullOrEmpty(HeaderTableName) Then
                Dim listEntities As New List(Of CLS_FacturasCancelacion_Info)

                Dim strFilter As String = String.Empty
                ' Only a positive Horas adds the window; 0 or a negative value means no time
                ' limit. Example: Horas = 24 gives " AND
                ' FECHA_CANCELACION>DATEADD(hour,-24,GETDATE())", which keeps only rows cancelled
                ' in the last day.
                If Horas > 0 Then strFilter = String.Format(" AND FECHA_CANCELACION>DATEADD(hour,-{0},GETDATE())", Horas)

                ' With Horas at 0 and status 6, the text reads "... AND ID_ESTATUS_CANCELACION=6
                ' ORDER BY ID_FACTURA_CANCELACION DESC", because strFilter is empty.
                Dim dt As DataTable = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE ID_TIPO_CANCELACION={1} AND ID_ESTATUS_CANCELACION={2}{3} ORDER BY ID_FACTURA_CANCELACION DESC", HeaderTableName, CInt(Tipo), CInt(EstatusCancelacion), strFilter), ConnectionString)
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    For Each dr As DataRow In dt.Rows
                        Dim entity As CLS_FacturasCancelacion_Info = GetEntityObject(dr)
                        If entity IsNot Nothing Then
                            Dim dtDetails As DataTable = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE ID_FACTURA_CANCELACION= {1}", DetailTableName, entity.Id), ConnectionString)
                            If dtDetails IsNot Nothing AndAlso dtDetails.Rows.Count > 0 Then
                                entity.Details = New List(Of CLS_FacturasCancelacion_Info.DetailsInfo)
                                For Each drDetails As DataRow In dtDetails.Rows
                                    entity.Details.Add(GetEntityObjectDetails(drDetails))
                                Next
                            End If
                        End If
                        listEntities.Add(entity)
                    Next
                    Return listEntities
                End If
            Else
                Throw New Exception(String.Format("No se ha podido determinar el nombre de la tabla del libro '{0}'.", BookName))
            End If
            Return Nothing
        Catch ex As Exception
            Throw New Exception(String.Format("No fue posible obtener las entidades requeridas. Error: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Maps one row by reflection. Id is set first from the FieldNames.Id column, then each public
    ''' property whose name equals a column name is converted with CTypeDynamic to the property's
    ''' type. DBNull values and columns with no matching property are skipped, so those properties
    ''' keep whatever the Info constructor gave them. A conversion that fails, such as text into an
    ''' Integer property, throws and is rewrapped.
    ''' </summary>
    Public Function GetEntityObject(EntityRow As DataRow) As CLS_FacturasCancelacion_Info
        Try
            If EntityRow Is Nothing Then Return Nothing

            Dim entity As New CLS_FacturasCancelacion_Info()
            Dim piList As PropertyInfo() = entity.GetType().GetProperties

            ' Id is handled separately because its column name comes from FieldNames.Id rather
            ' than from the property name. If a column whose name matches the Id property also
            ' exists, the loop below assigns Id again afterwards.
            If EntityRow.Table.Columns.Contains(CLS_FacturasCancelacion_Info.FieldNames.Id) AndAlso Not IsDBNull(EntityRow(CLS_FacturasCancelacion_Info.FieldNames.Id)) Then
                entity.Id = EntityRow(CLS_FacturasCancelacion_Info.FieldNames.Id)
            End If
            For i As Integer = 0 To piList.Length - 1

                Dim pi As PropertyInfo = piList(i)
                If EntityRow.Table.Columns.Contains(pi.Name) Then
                    If Not IsDBNull(EntityRow(pi.Name)) Then
                        Dim value = CTypeDynamic(EntityRow(pi.Name), pi.PropertyType)
                        pi.SetValue(entity, value)
                    End If
                End If
            Next
            Return entity
        Catch ex As Exception
            Throw New Exception(String.Format("No fue posible obtener la entidad requerida. Error: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Same reflection mapping for detail rows, except that Id is taken from the
    ''' ID_FACTURA_CANCELACION_DETALLE column.
    ''' </summary>
    Public Function GetEntityObjectDetails(EntityRow As DataRow) As CLS_FacturasCancelacion_Info.DetailsInfo
        Try
            If EntityRow Is Nothing Then Return Nothing

            Dim entity As New CLS_FacturasCancelacion_Info.DetailsInfo()
            Dim piList As PropertyInfo() = entity.GetType().GetProperties

            If EntityRow.Table.Columns.Contains("ID_FACTURA_CANCELACION_DETALLE") AndAlso Not IsDBNull(EntityRow("ID_FACTURA_CANCELACION_DETALLE")) Then
                entity.Id = EntityRow("ID_FACTURA_CANCELACION_DETALLE")
            End If
            For i As Integer = 0 To piList.Length - 1

                Dim pi As PropertyInfo = piList(i)
                If EntityRow.Table.Columns.Contains(pi.Name) Then
                    If Not IsDBNull(EntityRow(pi.Name)) Then
                        Dim value = CTypeDynamic(EntityRow(pi.Name), pi.PropertyType)
                        pi.SetValue(entity, value)
                    End If
                End If
            Next
            Return entity
        Catch ex As Exception
            Throw New Exception(String.Format("No fue posible obtener la entidad requerida. Error: {0}", ex.Message))
        End Try
    End Function

#End Region

#Region "Info To DataRow"

    ''' <summary>
    ''' Turns the header and each detail into field lists with GetFieldValues and hands them to
    ''' InsertinBook, returning what InsertinBook returns. The detail argument is Nothing, not an
    ''' empty list, when the entity has no details. Id and Details never appear among the fields, so
    ''' no Id value is sent.
    ''' </summary>
    Public Function Insert(EntityObject As CLS_FacturasCancelacion_Info) As Integer
        Try
            If EntityObject IsNot Nothing Then

                Dim detailsFields As List(Of List(Of CLS_FieldValues)) = Nothing
                If EntityObject.Details IsNot Nothing AndAlso EntityObject.Details.Count > 0 Then
                    detailsFields = New List(Of List(Of CLS_FieldValues))
                    ' The detail field lists keep the order of EntityObject.Details.
                    For Each entityDetails In EntityObject.Details
                        detailsFields.Add(GetFieldValues(entityDetails))
                    Next
                End If
                'Guardar libro
                Return InsertinBook(BookName, GetFieldValues(EntityObject), detailsFields, ConnectionString)

            Else
                Throw New Exception("No se pasó la entidad con los datos requeridos.")
            End If
        Catch ex As Exception
            ' The message is also written to the console before the new exception is thrown.
            Dim msgEx As String = String.Format("No fue posible guardar la entidad requerida. Error: {0}", ex.Message)
            Console.WriteLine(msgEx)
            Throw New Exception(msgEx)
        End Try
    End Function

    ''' <summary>
    ''' Builds fields the same way as Insert, but UpdateinBook also receives EntityObject.Id to
    ''' select the record to change.
    ''' </summary>
    Public Function Update(EntityObject As CLS_FacturasCancelacion_Info) As Integer
        Try
            If EntityObject IsNot Nothing Then

                Dim detailsFields As List(Of List(Of CLS_FieldValues)) = Nothing
                If EntityObject.Details IsNot Nothing AndAlso EntityObject.Details.Count > 0 Then
                    detailsFields = New List(Of List(Of CLS_FieldValues))
                    For Each entityDetails In EntityObject.Details
                        detailsFields.Add(GetFieldValues(entityDetails))
                    Next
                End If
                'Guardar libro
                Return UpdateinBook(BookName, GetFieldValues(EntityObject), detailsFields, EntityObject.Id, ConnectionString)

            Else
                Throw New Exception("No se pasó la entidad con los datos requeridos.")
            End If
        Catch ex As Exception
            Dim msgEx As String = String.Format("No fue posible actualizar la entidad requerida. Error: {0}", ex.Message)
            Console.WriteLine(msgEx)
            Throw New Exception(msgEx)
        End Try
    End Function

    ''' <summary>
    ''' Builds one CLS_FieldValues per public property except Id and Details, named after the
    ''' property and holding its value as text. Properties that are Nothing are left out of the list
    ''' altogether. Taking Object lets the same routine serve both the header entity and its
    ''' DetailsInfo items.
    ''' </summary>
    Public Function GetFieldValues(EntityObject As Object) As List(Of CLS_FieldValues)
        Try
            Dim listFieldValues As New List(Of CLS_FieldValues)

            ' 1753-01-01 is the earliest value SQL Server's datetime type holds. Dates before it,
            ' such as the Date.MinValue of a Date property never assigned, are not sent.
            Dim MenorDate As New Date(1753, 1, 1)
            Dim piList As PropertyInfo() = EntityObject.GetType.GetProperties
            For i As Integer = 0 To piList.Length - 1

                Dim pi As PropertyInfo = piList(i)
                If pi.Name <> "Id" AndAlso pi.Name <> "Details" Then
                    Dim value = pi.GetValue(EntityObject)
                    If Not value Is Nothing Then
                        ' The runtime type decides the FieldType: String is Texto; Short, Integer,
                        ' Long, Single and Double are Numero; Boolean is SINO; Date is Fecha. Any
                        ' other type, such as Decimal or an enum, keeps the Texto default.
                        Dim valueFieldType As FieldType = FieldType.Texto
                        Dim tipo As Type = value.GetType()
                        If tipo Is GetType(String) Then
                            valueFieldType = FieldType.Texto
                        ElseIf tipo Is GetType(Short) OrElse tipo Is GetType(Integer) OrElse tipo Is GetType(Long) OrElse tipo Is GetType(Single) OrElse tipo Is GetType(Double) Then
                            valueFieldType = FieldType.Numero
                        ElseIf tipo Is GetType(Boolean) Then
                            valueFieldType = FieldType.SINO
                        ElseIf tipo Is GetType(Date) Then
                            valueFieldType = FieldType.Fecha
                        End If
                        ' Only the Fecha case can drop a value here; the other kinds pass straight
                        ' to the Add below.
                        Select Case valueFieldType
                            Case FieldType.Texto
                                If value Is Nothing Then
                                    Continue For
                                End If
                            Case FieldType.Numero
                                'Sin validacion 10/Mar/2023
                            Case FieldType.Fecha
                                ' value is an Object, so this is a late-bound comparison of the
                                ' boxed Date with MenorDate. For example, Date.MinValue falls
                                ' below it and the property is skipped.
                                If value < MenorDate Then Continue For
                            Case FieldType.SINO
                                'Sin validacion 10/Mar/2023
                        End Select
                        ' Every value reaches CLS_FieldValues as text through CStr, together with
                        ' the FieldType chosen above.
                        listFieldValues.Add(New CLS_FieldValues(pi.Name, CStr(value), valueFieldType))
                    End If
                End If
            Next
            Return listFieldValues
        Catch ex As Exception
            Throw New Exception(String.Format("No fue posible obtener los valores requeridos. Error: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Writes only the status fields ID_ESTATUS_CANCELACION, fecha_cancelacion (when the date is
    ''' valid), motivo_cancelacion and estatus, with no details, through UpdateinBook. The record is
    ''' found by Id, or by UUID when Id is 0 or less.
    ''' </summary>
    Public Function UpdateEstatusCancelacion(CancelacionInfo As CLS_FacturasCancelacion_Info) As Integer
        Try
            If CancelacionInfo IsNot Nothing Then

                ' At least one key is needed, either an Id above 0 or a non-blank UUID; otherwise
                ' the method throws before touching the database.
                If CancelacionInfo.Id <= 0 AndAlso String.IsNullOrWhiteSpace(CancelacionInfo.UUID) Then Throw New Exception("Para poder actualizar el estatus de la cancelación requerida es necesario enviar por lo menos el Id o el UUID de la cancelación.")

                If CancelacionInfo.Id <= 0 AndAlso Not String.IsNullOrWhiteSpace(CancelacionInfo.UUID) Then
                    'Obtener el ID de la cancelación utilizando el UUID
                    Dim sqlconsulta As String = String.Format("SELECT ID_FACTURA_CANCELACION FROM {0} WHERE {1}='{2}'", HeaderTableName, "UUID", Replace(CancelacionInfo.UUID, "'", "''"))
                    ' The key found here is written back into the caller's CancelacionInfo.Id, so
                    ' the caller's object keeps it after the call.
                    CancelacionInfo.Id = CInt(SqlHelper.ExecuteScalar(sqlconsulta, ConnectionString))
                End If

                ' If Id is still 0 or below after the lookup, nothing is written and the function
                ' ends without a Return, which gives Integer's default of 0.
                If CancelacionInfo.Id > 0 Then

                    Dim fieldsValues As New List(Of CLS_FieldValues)
                    With CancelacionInfo

                        'Estatus de cancelación
                        fieldsValues.Add(New CLS_FieldValues("ID_ESTATUS_CANCELACION", CInt(.EstatusCancelacion), FieldType.Numero))

                        'Fecha cancelación 
                        If .FechaCancelacion < New Date(1753, 1, 1) Then
                            'Sin guardar el valor de la fecha 10/Mar/2023
                        Else
                            ' Dates before 1753-01-01 are not sent, so in that case the stored
                            ' cancellation date keeps its previous value.
                            fieldsValues.Add(New CLS_FieldValues("fecha_cancelacion", .FechaCancelacion, FieldType.Fecha))
                        End If

                        'Motivo 
                        fieldsValues.Add(New CLS_FieldValues("motivo_cancelacion", .MotivoCancelacion, FieldType.Texto))

                        'Estatus 
                        fieldsValues.Add(New CLS_FieldValues("estatus", .Estatus, FieldType.Texto))

                    End With

                    'Actualizar estatus cancelación
                    Return UpdateinBook(BookName, fieldsValues, Nothing, CancelacionInfo.Id, ConnectionString)
                End If
            Else
                Throw New Exception("No se pasó la entidad con los datos requeridos.")
            End If
        Catch ex As Exception
            Dim msgEx As String = String.Format("No fue posible actualizar la entidad requerida. Error: {0}", ex.Message)
            Console.WriteLine(msgEx)
            Throw New Exception(msgEx)
        End Try
    End Function

#End Region

#Region "Otros"

    ''' <summary>
    ''' Returns the raw pending rows for one type whose TIEMPO_PENDIENTE_RESPUESTA is more than a
    ''' day old. When CONFIG.LicenseSerial equals one fixed value, the header table is read directly
    ''' by its ID_ column names. Any other serial calls WEB_FACTURA_CANCELACION_LISTAR, whose result
    ''' exposes the same names as aliases.
    ''' </summary>
    Public Function GetCancelacionesPendientes(Tipo As CLS_FacturasCancelacion_Info.eTipoCancelacion, Optional LoadOnlyInProcess As Boolean = False) As DataTable

        Dim dt As DataTable
        Try

            If CONFIG.LicenseSerial = "2015066801349571692091476" Then
                Dim strFilter As String = String.Empty
                ' LoadOnlyInProcess narrows the rows to status 6. The procedure path gets the same
                ' effect by passing 1 as @INCLUIR_NO_ENVIADOS_A_CANCELACION.
                If LoadOnlyInProcess Then strFilter = String.Format(" AND ID_ESTATUS_CANCELACION={0}", 6)
                ' 1440*-1 minutes is one day back from the server clock, so only requests older
                ' than 24 hours are listed, ordered by ascending key.
                Dim strSQL As String = "SELECT * " & String.Format(" FROM {0} WHERE ID_TIPO_CANCELACION={1}{2} AND TIEMPO_PENDIENTE_RESPUESTA<DATEADD(minute,1440*-1,GETDATE()) ORDER BY ID_FACTURA_CANCELACION, TIEMPO_PENDIENTE_RESPUESTA", HeaderTableName, CInt(Tipo), strFilter)
                dt = SqlHelper.ExecuteDatatable(strSQL, ConnectionString)
            Else
                Dim hpParameters As New Hashtable
                hpParameters.Add("@ID_TIPO_CANCELACION", CInt(Tipo))
                hpParameters.Add("@INCLUIR_NO_ENVIADOS_A_CANCELACION", If(LoadOnlyInProcess = True, 1, 0))
                ' An empty @LISTA_UUID selects the procedure's by-type branch instead of its UUID
                ' branch.
                hpParameters.Add("@LISTA_UUID", String.Empty)

                dt = SqlHelper.GetTableFromStoredProcedure("[conta$dbo].[WEB_FACTURA_CANCELACION_LISTAR]", hpParameters, ConnectionString)
            End If

            '------------------------------ Ajustes para no marcar error al cargar el reporte ----------------------------------
            If dt IsNot Nothing AndAlso dt.Columns.Count > 0 Then
                ' Column names are upper-cased and their trailing spaces removed, so names compare
                ' the same whichever path filled the table; for example "Num_Doc " becomes
                ' "NUM_DOC".
                For Each c As DataColumn In dt.Columns
                    c.ColumnName = c.ColumnName.ToUpper().TrimEnd()
                Next
            End If
            '-------------------------------------------------------------------------------------------------------------------
            Return dt
        Catch ex As Exception
            Throw New Exception(String.Format("No fue posible obtener las requisiciones fiscales requeridas. Error: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Returns full entities for cancellations in status 6 whose FECHA_CANCELACION falls between
    ''' two dates, limited to the current company's RFC as read from CLS_CompaniaBAL. Returns
    ''' Nothing when no row matches.
    ''' </summary>
    Public Function GetComprobantesByRangeDate(dInicio As Date, dFinal As Date, tipoComprobante As Integer) As List(Of CLS_FacturasCancelacion_Info)
        Try
            If Not String.IsNullOrEmpty(HeaderTableName) Then
                Dim company As CLS_CompaniaInfo = New CLS_CompaniaBAL().GetCompaniaInfo()
                ' tipoComprobante 0 filters on the receiver RFC column; any other value filters on
                ' the issuer RFC column.
                Dim strRFCFieldName As String = CStr(IIf(tipoComprobante = 0, "RECEPTOR_RFC", "EMISOR_RFC"))
                Dim filterExpression As String = String.Format("[{0}]='{1}'", strRFCFieldName, Replace(company.Rfc, "'", "''"))
                ' dInicio is sent as a bare date, meaning midnight at its start, and dFinal as
                ' that day at 00:00:00. BETWEEN therefore stops at the very start of the final
                ' day, and rows later on that day fall outside the range.
                Dim strSQL As String = String.Format("SELECT * FROM {0} WHERE {1} AND {2} BETWEEN '{3}' AND '{4}' AND ID_ESTATUS_CANCELACION={5}", HeaderTableName, filterExpression, "FECHA_CANCELACION", dInicio.ToString("yyyy-MM-dd"), dFinal.ToString("yyyy-MM-dd '00:00:00'"), 6)

                ' The SQL text is passed to CLS_FileAccess.WriteTextFile in the working directory,
                ' and each detail query below uses the same file name.
                CLS_FileAccess.WriteTextFile(Path.Combine(Environment.CurrentDirectory, "SQL_Resultado_GetComprobantesByRangeDate.txt"), strSQL.ToString)

                Dim dt As DataTable = SqlHelper.ExecuteDatatable(strSQL, ConnectionString)
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    Dim listEntities As New List(Of CLS_FacturasCancelacion_Info)
                    For Each dr As DataRow In dt.Rows
                        Dim entity As CLS_FacturasCancelacion_Info = GetEntityObject(dr)
                        If entity IsNot Nothing Then
                            ' strSQL is reused for each header's detail query, keyed by that
                            ' header's Id.
                            strSQL = String.Format("SELECT * FROM {0} WHERE ID_FACTURA_CANCELACION= {1}", DetailTableName, entity.Id)

                            CLS_FileAccess.WriteTextFile(Path.Combine(Environment.CurrentDirectory, "SQL_Resultado_GetComprobantesByRangeDate.txt"), strSQL.ToString)

                            Dim dtDetails As DataTable = SqlHelper.ExecuteDatatable(strSQL, ConnectionString)
                            If dtDetails IsNot Nothing AndAlso dtDetails.Rows.Count > 0 Then
                                entity.Details = New List(Of CLS_FacturasCancelacion_Info.DetailsInfo)
                                For Each drDetails As DataRow In dtDetails.Rows
                                    entity.Details.Add(GetEntityObjectDetails(drDetails))
                                Next
                            End If
                        End If
                        listEntities.Add(entity)
                    Next
                    Return listEntities
                End If
            Else
                Throw New Exception(String.Format("No se ha podido determinar el nombre de la tabla del libro '{0}'.", BookName))
            End If
            Return Nothing
        Catch ex As Exception
            Throw New Exception(String.Format("Error al obtener la lista de facturas: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Returns the raw header table for the company's RFC within the date range, with no status
    ''' filter. The RFC column choice and the date bounds follow the same rules as
    ''' GetComprobantesByRangeDate.
    ''' </summary>
    Public Function GetComprobantesByDate(dInicio As Date, dFinal As Date, tipoComprobante As Integer) As DataTable
        Try
            If Not String.IsNullOrEmpty(HeaderTableName) Then

                Dim company As CLS_CompaniaInfo = New CLS_CompaniaBAL().GetCompaniaInfo()
                Dim strRFCFieldName As String = CStr(IIf(tipoComprobante = 0, "RECEPTOR_RFC", "EMISOR_RFC"))

                Dim filterExpression As String = String.Format("[{0}]='{1}'", strRFCFieldName, Replace(company.Rfc, "'", "''"))
                Dim strSQL As String = String.Format("SELECT * FROM {0} WHERE {1} AND [{2}] BETWEEN '{3}' AND '{4}'", HeaderTableName, filterExpression, "fecha!", dInicio.ToString("yyyy-MM-dd"), dFinal.ToString("yyyy-MM-dd '00:00:00'"))

                Return SqlHelper.ExecuteDatatable(strSQL, ConnectionString)
            Else
                Throw New Exception(String.Format("No se ha podido determinar el nombre de la tabla del libro '{0}'.", BookName))
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("Error al obtener la lista de facturas: {0}", ex.Message))
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns ULTIMA_VERIFICACION from the first row of the eFact book's header table as text, or
    ''' Nothing when that table has no rows. The table name comes from a new CLS_MAESTRA, while the
    ''' query itself runs on this instance's connection string.
    ''' </summary>
    Public Function GetLastVerify() As String
        Try
            Dim maestra As New CLS_MAESTRA
            Dim dt As DataTable = SqlHelper.ExecuteDatatable(String.Format("SELECT TOP 1 ULTIMA_VERIFICACION FROM {0}", maestra.GetHeaderTableName("eFact")), ConnectionString)
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                Return dt.Rows(0)(0).ToString()
            End If
            Return Nothing
        Catch ex As Exception
            ' The error text joins the caught message with _CurrentMethodName and with the project
            ' code and name from CONFIG.
            Throw New Exception(String.Format("{0}-{1}{2}-{3}", ex.Message, Me._CurrentMethodName, CONFIG.ProjectCode, CONFIG.ProjectName))
        End Try
    End Function

    ''' <summary>
    ''' Works like the direct-SQL path of GetCancelacionesPendientes, but keeps only
    ''' TIPO_OPERACION_REGIMEN_ISR values found in Clasificaciones. It LEFT JOINs the eFactNomina
    ''' header table on UUID, so cancellations without a match still appear, with a DBNull
    ''' TIPO_OPERACION_REGIMEN_ISR_FacturaReferencia. A Nothing or empty list, or one that yields no
    ''' quoted value, returns Nothing.
    ''' </summary>
    Public Function GetCancelacionesPendientesPorClasificacion(Tipo As CLS_FacturasCancelacion_Info.eTipoCancelacion, Clasificaciones As List(Of String), Optional LoadOnlyInProcess As Boolean = False) As DataTable
        Dim dt As DataTable
        Try
            If Clasificaciones IsNot Nothing AndAlso Clasificaciones.Count > 0 Then

                Dim strFilter As String = String.Empty
                ' Each non-blank value is quoted and its single quotes are doubled, so the values
                ' A and B yield 'A','B' for the IN clause.
                For Each Clasificacion In Clasificaciones
                    Dim strValue = Clasificacion
                    If Not String.IsNullOrWhiteSpace(strFilter) Then
                        strFilter &= ","
                    End If
                    If Not String.IsNullOrWhiteSpace(strValue) Then
                        strFilter &= String.Format("'{0}'", Replace(strValue, "'", "''"))
                    End If
                Next

                If Not String.IsNullOrWhiteSpace(strFilter) Then

                    ' Both header table names are looked up again here instead of using
                    ' HeaderTableName, and a missing name for either book throws.
                    Dim maestra As New CLS_MAESTRA() With {.ConnectionString = ConnectionString}
                    Dim headerTableNameFact As String = maestra.GetHeaderTableName(BookName)
                    Dim headerTableNameNomina As String = maestra.GetHeaderTableName("eFactNomina")

                    If String.IsNullOrWhiteSpace(headerTableNameFact) Then
                        Throw New Exception(String.Format("No se pudo determinar el nombre de la tabla de encabezado del libro '{0}'.", BookName))
                    ElseIf String.IsNullOrWhiteSpace(headerTableNameNomina) Then
                        Throw New Exception(String.Format("No se pudo determinar el nombre de la tabla de encabezado del libro '{0}'.", "eFactNomina"))
                    Else

                        Dim strFilterInProcess As String = String.Empty
                        ' Unlike GetCancelacionesPendientes, this method never uses the stored
                        ' procedure; the status 6 filter is applied directly in the SQL.
                        If LoadOnlyInProcess Then strFilterInProcess = String.Format(" AND ID_ESTATUS_CANCELACION={0}", 6)

                        'Facturas
                        dt = SqlHelper.ExecuteDatatable("SELECT FAC.*, OTROS.TIPO_OPERACION_REGIMEN_ISR as TIPO_OPERACION_REGIMEN_ISR_FacturaReferencia " &
                                                        String.Format(" FROM {0} FAC LEFT JOIN {1} OTROS ON OTROS.UUID = FAC.UUID", headerTableNameFact, headerTableNameNomina) &
                                                        String.Format(" WHERE  ID_TIPO_CANCELACION={0} AND FAC.TIPO_OPERACION_REGIMEN_ISR IN ({1}){2} AND TIEMPO_PENDIENTE_RESPUESTA<DATEADD(minute,1440*-1,GETDATE()) ORDER BY ID_FACTURA_CANCELACION, TIEMPO_PENDIENTE_RESPUESTA", CInt(Tipo), strFilter, strFilterInProcess),
                                                        ConnectionString)
                    End If

                Else
                    ' A blank filter jumps to the same Return Nothing that a Nothing or empty list
                    ' reaches.
                    GoTo Salir
                End If
            Else
Salir:
                Return Nothing
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("No fue posible obtener las requisiciones requeridas. Error: {0}", ex.Message))
        End Try
        ' Reached only when both table names were found and the query ran, so dt holds its result.
        Return dt
    End Function

    ''' <summary>
    ''' Looks up rows for a list of UUIDs, through direct SQL for the one fixed license serial and
    ''' through the procedure's UUID branch otherwise. The type and in-process parameters are passed
    ''' as 0 because that branch does not use them.
    ''' </summary>
    Public Function GetCancelaciones(ListUUID As List(Of String)) As DataTable
        Try
            ' A Nothing or empty list throws, and the Catch below rewraps the message.
            If ListUUID Is Nothing OrElse ListUUID.Count <= 0 Then Throw New Exception("No se pasó la lista de facturas.")

            Dim strUUID As String = String.Empty
            Dim strUUIDItem As String
            For Each UUID In ListUUID
                strUUIDItem = UUID
                If Not String.IsNullOrWhiteSpace(strUUID) Then
                    strUUID &= ","
                End If
                ' Builds the quoted list; for example, A and B give 'A','B'. The procedure matches
                ' a row when that row's UUID, wrapped in single quotes, occurs anywhere in this
                ' text.
                strUUID &= String.Format("'{0}'", Replace(strUUIDItem, "'", "''"))
            Next
            Dim dt As DataTable
            If CONFIG.LicenseSerial = "2015066801349571692091476" Then
                dt = SqlHelper.ExecuteDatatable("SELECT * " &
                                                    String.Format(" FROM {0} WHERE UUID IN ({1}) ORDER BY ID_FACTURA_CANCELACION, TIEMPO_PENDIENTE_RESPUESTA", HeaderTableName, strUUID),
                                                    ConnectionString)

            Else
                Dim hpParameters As New Hashtable
                hpParameters.Add("@ID_TIPO_CANCELACION", 0)
                hpParameters.Add("@INCLUIR_NO_ENVIADOS_A_CANCELACION", 0)
                hpParameters.Add("@LISTA_UUID", strUUID)

                dt = SqlHelper.GetTableFromStoredProcedure("[conta$dbo].[WEB_FACTURA_CANCELACION_LISTAR]", hpParameters, ConnectionString)
            End If

            '------------------------------ Ajustes para no marcar error al cargar el reporte ----------------------------------
            If dt IsNot Nothing AndAlso dt.Columns.Count > 0 Then
                ' Same column-name normalization as in GetCancelacionesPendientes, applied to
                ' whichever path filled dt.
                For Each c As DataColumn In dt.Columns
                    c.ColumnName = c.ColumnName.ToUpper().TrimEnd()
                Next
            End If
            '-------------------------------------------------------------------------------------------------------------------

            Return dt
        Catch ex As Exception
            Throw New Exception(String.Format("No fue posible obtener la información de las facturas proporcionadas. Error: {0}", ex.Message))
        End Try
    End Function


    ''' <summary>
    ''' Returns full entities for every header whose ID_ESTATUS_CANCELACION is not 1, newest first,
    ''' each with its details. HeaderTableName is not tested before this query runs. Returns Nothing
    ''' when there are no rows.
    ''' </summary>
    Public Function GetCancelacionesPorResponderSinRFCEmisor() As List(Of CLS_FacturasCancelacion_Info)
        Try
            Dim dt As DataTable = SqlHelper.ExecuteDatatable("SELECT *" & String.Format(" FROM {0} WHERE ID_ESTATUS_CANCELACION<>{1} ORDER BY ID_FACTURA_CANCELACION DESC", HeaderTableName, 1), ConnectionString)
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                Dim listEntities As New List(Of CLS_FacturasCancelacion_Info)
                For Each dr As DataRow In dt.Rows
                    Dim entity As CLS_FacturasCancelacion_Info = GetEntityObject(dr)
                    If entity IsNot Nothing Then
                        Dim dtDetails As DataTable = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE ID_FACTURA_CANCELACION= {1}", DetailTableName, entity.Id), ConnectionString)
                        If dtDetails IsNot Nothing AndAlso dtDetails.Rows.Count > 0 Then
                            entity.Details = New List(Of CLS_FacturasCancelacion_Info.DetailsInfo)
                            For Each drDetails As DataRow In dtDetails.Rows
                                entity.Details.Add(GetEntityObjectDetails(drDetails))
                            Next
                        End If
                    End If
                    listEntities.Add(entity)
                Next
                Return listEntities
            End If
            Return Nothing
        Catch ex As Exception
            Throw New Exception(String.Format("Error al obtener la lista de facturas: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Complement of the previous method: only headers whose ID_ESTATUS_CANCELACION equals 1,
    ''' newest first, each with its details loaded by key.
    ''' </summary>
    Public Function GetCancelacionesPorResponderSinRFCEmisorConEstatusEnProceso() As List(Of CLS_FacturasCancelacion_Info)
        Try
            Dim dt As DataTable = SqlHelper.ExecuteDatatable("SELECT *" & String.Format(" FROM {0} WHERE ID_ESTATUS_CANCELACION={1} ORDER BY ID_FACTURA_CANCELACION DESC", HeaderTableName, 1), ConnectionString)
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                Dim listEntities As New List(Of CLS_FacturasCancelacion_Info)
                For Each dr As DataRow In dt.Rows
                    Dim entity As CLS_FacturasCancelacion_Info = GetEntityObject(dr)
                    If entity IsNot Nothing Then
                        Dim dtDetails As DataTable = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE ID_FACTURA_CANCELACION= {1}", DetailTableName, entity.Id), ConnectionString)
                        If dtDetails IsNot Nothing AndAlso dtDetails.Rows.Count > 0 Then
                            entity.Details = New List(Of CLS_FacturasCancelacion_Info.DetailsInfo)
                            For Each drDetails As DataRow In dtDetails.Rows
                                entity.Details.Add(GetEntityObjectDetails(drDetails))
                            Next
                        End If
                    End If
                    listEntities.Add(entity)
                Next
                Return listEntities
            End If
            Return Nothing
        Catch ex As Exception
            Throw New Exception(String.Format("Error al obtener la lista de facturas canceladas: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Returns the raw detail rows whose ID_FACTURA_CANCELACION_DETALLE is in Ids. The integers are
    ''' joined with commas, so {3, 7} gives IN (3,7), and a Nothing or empty list gives IN (0).
    ''' </summary>
    Public Function GetCancelacionesDetails(Ids As List(Of Integer)) As DataTable
        Try
            Dim strUUID As String = String.Empty
            Dim strUUIDItem As Integer
            If Ids IsNot Nothing AndAlso Ids.Count > 0 Then
                For Each UUID In Ids
                    strUUIDItem = UUID
                    If Not String.IsNullOrWhiteSpace(strUUID) Then
                        strUUID &= ","
                    End If
                    strUUID &= strUUIDItem
                Next
            End If
            Return SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE ID_FACTURA_CANCELACION_DETALLE IN ({1})", DetailTableName, If(String.IsNullOrWhiteSpace(strUUID), 0, strUUID)), ConnectionString)
        Catch ex As Exception
            Throw New Exception(String.Format("No fue posible obtener la información de las cancelaciones proporcionadas. Error: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' True when at least one header row has this UUID. The SQL returns 1 or 0, which CBool turns
    ''' into the result. Single quotes in UUID are doubled before the value goes into the text.
    ''' </summary>
    Public Function ExisteComprobante(UUID As String) As Boolean
        Try
            Dim blnExiste As Boolean = CBool(SqlHelper.ExecuteScalar(String.Format("SELECT CASE WHEN COUNT(*)>0 THEN 1 ELSE 0 END FROM {0} WHERE UUID='{1}'", HeaderTableName, Replace(UUID, "'", "''")), ConnectionString))
            Return blnExiste
        Catch ex As Exception
            Throw New Exception(String.Format("No fue posible verificar si la factura se ha registrado anteriormente. Error: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' When several rows share the UUID, the one with the lowest document number (NUM_DOC) is
    ''' returned.
    ''' </summary>
    Public Function GetCancelacionInfo(UUID As String) As CLS_FacturasCancelacion_Info
        Try
            If Not String.IsNullOrEmpty(HeaderTableName) Then
                Dim dt As DataTable = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE UUID='{1}' ORDER BY NUM_DOC", HeaderTableName, Replace(UUID, "'", "''")), ConnectionString)
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    Dim entity As CLS_FacturasCancelacion_Info = GetEntityObject(dt.Rows(0))
                    If entity IsNot Nothing Then
                        ' Detail rows here are selected by matching NUM_DOC in the detail table
                        ' against the header entity's Id.
                        Dim dtDetails As DataTable = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE NUM_DOC= {1}", DetailTableName, entity.Id), ConnectionString)
                        If dtDetails IsNot Nothing AndAlso dtDetails.Rows.Count > 0 Then
                            entity.Details = New List(Of CLS_FacturasCancelacion_Info.DetailsInfo)
                            For Each drDetails As DataRow In dtDetails.Rows
                                entity.Details.Add(GetEntityObjectDetails(drDetails))
                            Next
                        End If
                    End If
                    Return entity
                End If
            Else
                Throw New Exception(String.Format("No se ha podido determinar el nombre de la tabla del libro '{0}'.", BookName))
            End If
            Return Nothing
        Catch ex As Exception
            Throw New Exception(String.Format("No fue posible verificar los datos de la factura requerida. Error: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Returns full entities for the given UUIDs that also match one type and one status, in
    ''' ascending ID_FACTURA_CANCELACION order. The UUID list is quoted and joined as in
    ''' GetCancelaciones, and Nothing is returned when no row matches.
    ''' </summary>
    Public Function GetCancelacionesInfo(ListUUID As List(Of String), Tipo As CLS_FacturasCancelacion_Info.eTipoCancelacion, EstatusCancelacion As CLS_ComprobanteInfo.eEstatusCancelacion) As List(Of CLS_FacturasCancelacion_Info)
        Try
            If Not String.IsNullOrEmpty(HeaderTableName) Then
                If ListUUID Is Nothing OrElse ListUUID.Count <= 0 Then Throw New Exception("No se pasó la lista de facturas.")

                Dim strUUID As String = String.Empty
                Dim strUUIDItem As String
                For Each UUID In ListUUID
                    strUUIDItem = UUID
                    If Not String.IsNullOrWhiteSpace(strUUID) Then
                        strUUID &= ","
                    End If
                    strUUID &= String.Format("'{0}'", Replace(strUUIDItem, "'", "''"))
                Next

                Dim dt As DataTable = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE ID_TIPO_CANCELACION={1} AND ID_ESTATUS_CANCELACION={2} AND UUID IN ({3}) ORDER BY ID_FACTURA_CANCELACION", HeaderTableName, CInt(Tipo), CInt(EstatusCancelacion), strUUID), ConnectionString)
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    Dim listEntities As New List(Of CLS_FacturasCancelacion_Info)
                    For Each dr As DataRow In dt.Rows
                        Dim entity As CLS_FacturasCancelacion_Info = GetEntityObject(dr)
                        If entity IsNot Nothing Then
                            Dim dtDetails As DataTable = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE ID_FACTURA_CANCELACION= {1}", DetailTableName, entity.Id), ConnectionString)
                            If dtDetails IsNot Nothing AndAlso dtDetails.Rows.Count > 0 Then
                                entity.Details = New List(Of CLS_FacturasCancelacion_Info.DetailsInfo)
                                For Each drDetails As DataRow In dtDetails.Rows
                                    entity.Details.Add(GetEntityObjectDetails(drDetails))
                                Next
                            End If
                        End If
                        listEntities.Add(entity)
                    Next
                    Return listEntities
                End If
            Else
                Throw New Exception(String.Format("No se ha podido determinar el nombre de la tabla del libro '{0}'.", BookName))
            End If
            Return Nothing
        Catch ex As Exception
            Throw New Exception(String.Format("No fue posible verificar los datos de la factura requerida. Error: {0}", ex.Message))
        End Try
    End Function

    '===========================================================================================
    'Creación de SP
    '===========================================================================================
    ''' <summary>
    ''' The procedure that lists the book's cancellation requests as GetCancelacionesPendientes and
    ''' GetCancelaciones read them without it: those of a type (only the ones in process, status 6,
    ''' when @INCLUIR_NO_ENVIADOS_A_CANCELACION is 1) requested more than a day ago, or, when
    ''' @LISTA_UUID holds quoted UUIDs separated by commas, those UUIDs. It reads the columns Insert
    ''' writes (the entity's names: Tipo, EstatusCancelacion, FechaSolicitud, the document's number)
    ''' and gives them also under the names this class and its callers read from its rows.
    ''' </summary>
    Private ReadOnly Property SQLCreacionSPWeb_FacturaCancelacionReceptorListar As String
        Get
            ' The two OR branches never both apply: an empty @LISTA_UUID runs the by-type branch,
            ' and a non-empty one runs only the UUID match. HeaderTableName is fixed into the text
            ' at the moment this property is read.
            Return "CREATE PROCEDURE [conta$dbo].[WEB_FACTURA_CANCELACION_LISTAR] @ID_TIPO_CANCELACION INT, @INCLUIR_NO_ENVIADOS_A_CANCELACION INT, @LISTA_UUID NVARCHAR(MAX) AS " &
                "SELECT *, Num_Doc AS ID_FACTURA_CANCELACION, Tipo AS ID_TIPO_CANCELACION, EstatusCancelacion AS ID_ESTATUS_CANCELACION, FechaSolicitud AS TIEMPO_PENDIENTE_RESPUESTA " &
                String.Format("FROM {0} WHERE (@LISTA_UUID = '' AND Tipo = @ID_TIPO_CANCELACION AND (@INCLUIR_NO_ENVIADOS_A_CANCELACION = 0 OR EstatusCancelacion = 6) ", HeaderTableName) &
                "AND FechaSolicitud < DATEADD(minute, -1440, GETDATE())) OR (@LISTA_UUID <> '' AND @LISTA_UUID LIKE '%''' + UUID + '''%') ORDER BY Num_Doc, FechaSolicitud"
        End Get
    End Property

    ''' <summary>
    ''' Creates WEB_FACTURA_CANCELACION_LISTAR. When a procedure of that name already exists, it
    ''' sends the same body as ALTER PROC, so calling this again replaces the definition instead of
    ''' failing on CREATE. Returns SqlHelper.ExecuteNonQuery's result.
    ''' </summary>
    Public Function CreateStoredProcedureCancelacionesPendientes() As Integer
        Try
            Dim strSP As String = SQLCreacionSPWeb_FacturaCancelacionReceptorListar.ToString()
            ' The Replace works only while the CREATE header here matches the property text
            ' exactly, character for character.
            If SqlHelper.StoreProcedureExists("WEB_FACTURA_CANCELACION_LISTAR") Then
                '-------------- Ajuste para no regenerar el SP sino modificarlo ------------
                strSP = strSP.Replace("CREATE PROCEDURE [conta$dbo].[WEB_FACTURA_CANCELACION_LISTAR]", "ALTER PROC [conta$dbo].[WEB_FACTURA_CANCELACION_LISTAR]")
                '---------------------------------------------------------------------------
            End If
            Return SqlHelper.ExecuteNonQuery(strSP, ConnectionString)
        Catch ex As Exception
            Throw New Exception(String.Format("No fue posible actualizar el SP requerido. Error: {0}", ex.Message))
        End Try
    End Function

#End Region


End Class
End Namespace
