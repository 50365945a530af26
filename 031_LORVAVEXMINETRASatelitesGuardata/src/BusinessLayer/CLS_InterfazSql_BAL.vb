' Reads and checks records in an external SQL table by turning configured field bindings into SQL
' text and passing it to CLS_InterfazSql_DAL. GetComprobantes, GetCfdFirstDate and
' GetTotalRegisters build select lists and filters, and GetFilterByDateRange supplies a date-range
' filter. The shared members build the two default binding sets, find a binding by field name and
' read server configurations through LoadOrSaveFromFile. LayoutCheckConfig ties these together: it
' checks a stored configuration against a live table's columns. Instance methods share one
' data-layer object, exposed through ConnectionString, and rethrow failures with the method name
' prefixed to the message.
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer
Namespace BusinessLayer
    Public Class CLS_InterfazSql_BAL
#Region "DAL Class"
        ''' <summary>
        ''' The single data-layer object behind every instance method and the ConnectionString
        ''' property. It is created once per business-layer instance, so all calls on that instance
        ''' share its connection string.
        ''' </summary>
        Private m_InterfazSqlDal As DataLayer.CLS_InterfazSql_DAL

        Public Sub New()
            m_InterfazSqlDal = New DataLayer.CLS_InterfazSql_DAL()
        End Sub
#End Region

        ''' <summary>
        ''' Holds no value of its own and reads and writes straight through to the data layer.
        ''' Setting it on this class is the same as setting it on the shared data-layer object.
        ''' </summary>
        Public Property ConnectionString() As String
            Get
                Return m_InterfazSqlDal.ConnectionString
            End Get
            Set(value As String)
                m_InterfazSqlDal.ConnectionString = value
            End Set
        End Property

#Region "Class GetComprobantes"
        Public Function GetComprobantes(TableName As String, BindingFieldsInfo As CLS_ExternalTable_InfoBindingFields, Filter As String) As DataTable
            ' The value -1 stands for no row limit, because the overload below adds a Top clause
            ' only for values of zero or more.
            Return GetComprobantes(TableName, BindingFieldsInfo, Filter, -1)
        End Function

        Public Function GetComprobantes(TableName As String, BindingFieldsInfo As CLS_ExternalTable_InfoBindingFields, Filter As String, SqlTop As Integer) As DataTable
            ' Builds a select list from the bindings, with FieldName as the bracketed alias and
            ' BindingFieldName pasted in unquoted as the source expression. Bindings
            ' {Version→Version, Serie→blank, Xml→Xml} with SqlTop 10 give "Top 10 Version As
            ' [Version], NULL As [Serie], cast(Xml as varchar(max)) As [Xml]".
            Try
                If BindingFieldsInfo Is Nothing Then
                    Throw New Exception("No se recibieron los parámetros correctos <BindingFieldsInfo>.")
                End If

                ' A binding set with no fields cannot form a select list, so it is rejected before
                ' any SQL is built.
                If BindingFieldsInfo.Field Is Nothing OrElse Not BindingFieldsInfo.Field.Count > 0 Then
                    Throw New Exception("No hay campos configurados para cargar de la base de datos")
                End If

                Dim vColumns = String.Empty
                For Each Field In BindingFieldsInfo.Field
                    ' The separator check relies on vColumns being empty only before the first
                    ' field, so every later field is preceded by a comma.
                    If Not String.IsNullOrWhiteSpace(vColumns) Then
                        vColumns &= ", "
                    End If

                    ' An unbound field still appears in the result as a NULL column under its
                    ' name. Callers can then read every configured field without checking whether
                    ' it exists.
                    If String.IsNullOrWhiteSpace(Field.BindingFieldName) Then
                        vColumns &= String.Format("NULL As [{0}]", Field.FieldName)
                        Continue For
                    End If

                    Select Case Field.FieldName
                        ' Only the field named exactly "Xml" is cast to varchar(max), so that
                        ' column comes back as text in the DataTable. The match is case-sensitive,
                        ' so a field named "xml" takes the plain path.
                        Case ("Xml")
                            vColumns &= String.Format("cast({0} as varchar(max)) As [{1}]", Field.BindingFieldName, Field.FieldName)
                        Case Else
                            vColumns &= String.Format("{0} As [{1}]", Field.BindingFieldName, Field.FieldName)
                    End Select
                Next

                ' Zero passes this test, so SqlTop 0 produces "Top 0" and returns no rows. Only
                ' negative values leave the list unlimited.
                If Not SqlTop < 0 Then
                    vColumns = String.Format("Top {0} {1}", SqlTop, vColumns)
                End If

                Return m_InterfazSqlDal.GetComprobantes(TableName, vColumns, Filter)

            Catch ex As Exception
                ' Only the message is carried forward, not the original exception as an inner
                ' exception. Nested failures therefore read like "GetComprobantes: <data-layer
                ' message>".
                Throw New Exception(String.Format("GetComprobantes: {0}", ex.Message))
            End Try
        End Function
#End Region

        ''' <summary>
        ''' Devuelve los campos <see cref="CLS_ExternalTable_InfoBindingFields"/> del layout default
        ''' </summary>
        Public Shared Function GetLayoutBindingFields() As CLS_ExternalTable_InfoBindingFields
            ' Returns a new object on each call, so callers may change or extend the list without
            ' affecting other callers. It holds 31 fields, each bound to a column of the same
            ' name. LayoutCheckConfig uses this set as the mandatory fields for the
            ' "GuardataLayoutImport" key.
            Dim c As New CLS_ExternalTable_InfoBindingFields()
            Dim f As CLS_ExternalTable_InfoBindingFieldsField

            ' Crear un nuevo listado
            c.Field = New List(Of CLS_ExternalTable_InfoBindingFieldsField)

            f = New CLS_ExternalTable_InfoBindingFieldsField() With {.FieldName = "Version", .BindingFieldName = "Version"}
            c.Field.Add(f)

            f = New CLS_ExternalTable_InfoBindingFieldsField() With {.FieldName = "Origen", .BindingFieldName = "Origen"}
            c.Field.Add(f)

            f = New CLS_ExternalTable_InfoBindingFieldsField() With {.FieldName = "TipoComprobante", .BindingFieldName = "TipoComprobante"}
            c.Field.Add(f)

            f = New CLS_ExternalTable_InfoBindingFieldsField() With {.FieldName = "Folio", .BindingFieldName = "Folio"}
            c.Field.Add(f)

            f = New CLS_ExternalTable_InfoBindingFieldsField() With {.FieldName = "Serie", .BindingFieldName = "Serie"}
            c.Field.Add(f)

            f = New CLS_ExternalTable_InfoBindingFieldsField() With {.FieldName = "UUID", .BindingFieldName = "UUID"}
            c.Field.Add(f)

            f = New CLS_ExternalTable_InfoBindingFieldsField() With {.FieldName = "FechaTimbrado", .BindingFieldName = "FechaTimbrado"}
            c.Field.Add(f)

            f = New CLS_ExternalTable_InfoBindingFieldsField() With {.FieldName = "FechaFacturacion", .BindingFieldName = "FechaFacturacion"}
            c.Field.Add(f)

            f = New CLS_ExternalTable_InfoBindingFieldsField() With {.FieldName = "FechaPago", .BindingFieldName = "FechaPago"}
            c.Field.Add(f)

            f = New CLS_ExternalTable_InfoBindingFieldsField() With {.FieldName = "RazonSocialEmisor", .BindingFieldName = "RazonSocialEmisor"}
            c.Field.Add(f)

            f = New CLS_ExternalTable_InfoBindingFieldsField() With {.FieldName = "RazonSocialReceptor", .BindingFieldName = "RazonSocialReceptor"}
            c.Field.Add(f)

            f = New CLS_ExternalTable_InfoBindingFieldsField() With {.FieldName = "RFCEmisor", .BindingFieldName = "RFCEmisor"}
            c.Field.Add(f)

            f = New CLS_ExternalTable_InfoBindingFieldsField() With {.FieldName = "RFCReceptor", .BindingFieldName = "RFCReceptor"}
            c.Field.Add(f)

            f = New CLS_ExternalTable_InfoBindingFieldsField() With {.FieldName = "FormaDePago", .BindingFieldName = "FormaDePago"}
            c.Field.Add(f)

            f = New CLS_ExternalTable_InfoBindingFieldsField() With {.FieldName = "MetodoDePago", .BindingFieldName = "MetodoDePago"}
            c.Field.Add(f)

            f = New CLS_ExternalTable_InfoBindingFieldsField() With {.FieldName = "Moneda", .BindingFieldName = "Moneda"}
            c.Field.Add(f)

            f = New CLS_ExternalTable_InfoBindingFieldsField() With {.FieldName = "TipoCambio", .BindingFieldName = "TipoCambio"}
            c.Field.Add(f)

            f = New CLS_ExternalTable_InfoBindingFieldsField() With {.FieldName = "Subtotal", .BindingFieldName = "Subtotal"}
            c.Field.Add(f)

            f = New CLS_ExternalTable_InfoBindingFieldsField() With {.FieldName = "Iva", .BindingFieldName = "Iva"}
            c.Field.Add(f)

            f = New CLS_ExternalTable_InfoBindingFieldsField() With {.FieldName = "Total", .BindingFieldName = "Total"}
            c.Field.Add(f)

            f = New CLS_ExternalTable_InfoBindingFieldsField() With {.FieldName = "Cancelado", .BindingFieldName = "Cancelado"}
            c.Field.Add(f)

            f = New CLS_ExternalTable_InfoBindingFieldsField() With {.FieldName = "ClaveNomina", .BindingFieldName = "ClaveNomina"}
            c.Field.Add(f)

            f = New CLS_ExternalTable_InfoBindingFieldsField() With {.FieldName = "TipoNomina", .BindingFieldName = "TipoNomina"}
            c.Field.Add(f)

            f = New CLS_ExternalTable_InfoBindingFieldsField() With {.FieldName = "PeriodicidadPago", .BindingFieldName = "PeriodicidadPago"}
            c.Field.Add(f)

            f = New CLS_ExternalTable_InfoBindingFieldsField() With {.FieldName = "PolizaGenerada", .BindingFieldName = "PolizaGenerada"}
            c.Field.Add(f)

            f = New CLS_ExternalTable_InfoBindingFieldsField() With {.FieldName = "FechaGeneracionPoliza", .BindingFieldName = "FechaGeneracionPoliza"}
            c.Field.Add(f)

            f = New CLS_ExternalTable_InfoBindingFieldsField() With {.FieldName = "Observaciones1", .BindingFieldName = "Observaciones1"}
            c.Field.Add(f)

            f = New CLS_ExternalTable_InfoBindingFieldsField() With {.FieldName = "Observaciones2", .BindingFieldName = "Observaciones2"}
            c.Field.Add(f)

            f = New CLS_ExternalTable_InfoBindingFieldsField() With {.FieldName = "Observaciones3", .BindingFieldName = "Observaciones3"}
            c.Field.Add(f)

            f = New CLS_ExternalTable_InfoBindingFieldsField() With {.FieldName = "Observaciones4", .BindingFieldName = "Observaciones4"}
            c.Field.Add(f)

            f = New CLS_ExternalTable_InfoBindingFieldsField() With {.FieldName = "Observaciones5", .BindingFieldName = "Observaciones5"}
            c.Field.Add(f)

            Return c
        End Function


        ''' <summary>
        ''' Encuentra un vinculo de campo por su nombre
        ''' </summary>
        Public Shared Function FindBindingField(BindingFieldsInfo As CLS_ExternalTable_InfoBindingFields, FieldName As String) As Object
            ' The match on FieldName is exact and case-sensitive. The result is typed Object but
            ' is always the BindingFieldName string, so callers such as
            ' UpdateExternalImportationStatus convert it with CStr.
            Dim BindingField = BindingFieldsInfo.Field.Find(Function(x) x.FieldName = FieldName)
            If BindingField Is Nothing Then
                Throw New Exception(String.Format("No se encontró el campo <{0}>", FieldName))
            End If

            ' A field can be present in the configuration but left unbound. That case is reported
            ' separately from a missing field, so the message shows which of the two is wrong.
            If String.IsNullOrWhiteSpace(BindingField.BindingFieldName) Then
                Throw New Exception(String.Format("No se encontró el vínculo del campo <{0}>", FieldName))
            End If

            Return BindingField.BindingFieldName
        End Function


        ''' <summary>
        ''' Verifica si la configuración existe
        ''' </summary>
        ''' <returns>Regresa verdadero si la configuración existe</returns>
        Public Shared Function ConfigExists(FileConfigName As String, ConfigId As Integer, ConfigKey As String) As Boolean
            ' Reads the configuration file fresh on every call instead of taking an already loaded
            ' object. A server entry counts as existing only when both its Id and its Key match.
            Dim vExternalTableInfo = New CLS_ExternalTable_Info()

            If vExternalTableInfo Is Nothing Then
                vExternalTableInfo = New CLS_ExternalTable_Info()
            End If

            ' Cargar información de configuraciones
            vExternalTableInfo = vExternalTableInfo.LoadOrSaveFromFile(FileConfigName)
            Dim vConfigSelect As CLS_ExternalTable_InfoServerConfig = Nothing

            ' Buscar configuraciones en el listado inicial
            If vExternalTableInfo.ServerConfig IsNot Nothing AndAlso vExternalTableInfo.ServerConfig.Count > 0 Then
                vConfigSelect = vExternalTableInfo.ServerConfig.Find(
                    Function(x As CLS_ExternalTable_InfoServerConfig) x.Id = ConfigId AndAlso x.Key = ConfigKey)
            End If

            Return Not vConfigSelect Is Nothing
        End Function

#Region "Class GetTableColumns"
        Public Function GetTableColumns(TableName As String, Optional vConnectionString As String = "") As List(Of String)
            Try
                Return m_InterfazSqlDal.GetTableColumns(TableName, vConnectionString)
            Catch ex As Exception
                Throw New Exception(String.Format("GetTableColumns: {0}", ex.Message))
            End Try
        End Function
#End Region

        ''' <summary>
        ''' Revisa si las columnas necesarias existen en la tabla
        ''' </summary>
        ''' <returns>Regresa verdadero si las columnas requeridas existen</returns>
        Public Function CheckColumns(TableName As String, BindingFields As CLS_ExternalTable_InfoBindingFields) As Boolean
            ' Asks the data layer for the table's column names using the optional connection
            ' string's empty default. Every binding's column name, trimmed, must then appear in
            ' that list exactly as returned.
            Try
                Dim vTableColumns = GetTableColumns(TableName)

                ' An empty column list means the table could not be inspected. Without this check,
                ' every binding would be reported as missing.
                If vTableColumns Is Nothing OrElse Not vTableColumns.Count > 0 Then
                    Throw New Exception(String.Format("No fue posible verificar las columnas de la tabla <{0}>", TableName))
                End If

                Dim vNotFoundColumns = String.Empty
                For Each Item In BindingFields.Field
                    ' A null binding name is treated as an empty string. Unbound fields are
                    ' therefore listed as missing (blank) names instead of raising a null error.
                    If Not vTableColumns.Contains(If(Item.BindingFieldName, String.Empty).Trim()) Then
                        If Not String.IsNullOrWhiteSpace(vNotFoundColumns) Then
                            vNotFoundColumns &= ", "
                        End If
                        vNotFoundColumns &= If(Item.BindingFieldName, String.Empty).Trim()
                    End If
                Next

                ' All missing columns are gathered first and reported in one exception, so a
                ' single run shows every gap.
                If Not String.IsNullOrWhiteSpace(vNotFoundColumns) Then
                    Throw New Exception(String.Format("La tabla {0} no contiene las siguientes columnas: {1}.", TableName, vNotFoundColumns))
                End If

                ' Returns True only when nothing is missing; every failure surfaces as an
                ' exception instead of False.
                Return True
            Catch ex As Exception
                Throw New Exception(String.Format("CheckColumns: {0}", ex.Message))
            End Try
        End Function


        ''' <summary>
        ''' Verifica si la configuración tanto de servidor como de los campos es válida
        ''' </summary>
        ''' <returns>Regresa una excepción si la configuración no es válida</returns>
        Public Function LayoutCheckConfig(ExternalTableInfo As CLS_ExternalTable_Info, ConfigId As Integer, ConfigKey As String) As Boolean
            ' Validates in order: both lists are present, a server entry and a binding set match
            ' the Id and Key, the live table can be read, every mandatory field for the key is
            ' configured, and every configured column exists. The first failure stops the checks,
            ' and its message is prefixed with the ConfigId.
            Try
                If ExternalTableInfo Is Nothing Then
                    Throw New Exception("No se recibió el parámetro <ExternalTableInfo>.")
                End If

                If ExternalTableInfo.ServerConfig Is Nothing OrElse Not ExternalTableInfo.ServerConfig.Count > 0 Then
                    Throw New Exception("No existe ninguna configuración de servidor.")
                End If

                If ExternalTableInfo.BindingFields Is Nothing OrElse Not ExternalTableInfo.BindingFields.Count > 0 Then
                    Throw New Exception("No existe ninguna configuración de campos.")
                End If

                ' Validar configuraciones
                Dim vServerConfig = ExternalTableInfo.ServerConfig.Find(
                    Function(x As CLS_ExternalTable_InfoServerConfig) x.Id = ConfigId AndAlso x.Key = ConfigKey)
                ' The server entry and the binding set are looked up separately, using Id/Key and
                ' ConfigId/ConfigKey. Both must exist for the same pair.
                If vServerConfig Is Nothing Then
                    Throw New Exception("No existe la configuración del server.")
                End If

                Dim vBindingFieldsConfig = ExternalTableInfo.BindingFields.Find(
                    Function(x As CLS_ExternalTable_InfoBindingFields) x.ConfigId = ConfigId AndAlso x.ConfigKey = ConfigKey)
                If vBindingFieldsConfig Is Nothing Then
                    Throw New Exception("No existe la configuración de campos del layout.")
                End If

                ' Definir conexión de config
                Dim vConnectionString As String = LORVAVEX.EVRERA.DataAccess.SqlHelper.BuildSQLConnectionString(
                    vServerConfig.Server, vServerConfig.UserName, vServerConfig.Password, vServerConfig.DataBaseName)

                ' Obtener listado de columnas
                Dim vTableColumns = GetTableColumns(vServerConfig.TableName, vConnectionString)

                ' The column list comes from the server named in the configuration, not from this
                ' object's ConnectionString, so other servers can be checked.
                If vTableColumns Is Nothing OrElse Not vTableColumns.Count > 0 Then
                    Throw New Exception(String.Format("No fue posible verificar las columnas de la tabla <{0}>.", vServerConfig.TableName))
                End If

                Dim vDefaultBindingFields As CLS_ExternalTable_InfoBindingFields

                ' The key decides which default set is mandatory. Any other key gets an empty
                ' list, so the mandatory-field step passes and only column existence is checked.
                Select Case ConfigKey
                    Case ("GuardataLayoutImport")
                        vDefaultBindingFields = CLS_InterfazSql_BAL.GetLayoutBindingFields()

                    Case ("GuardataDefaultImport")
                        vDefaultBindingFields = CLS_InterfazSql_BAL.GetXmlBindingFields()

                    Case Else
                        vDefaultBindingFields = New CLS_ExternalTable_InfoBindingFields()
                        vDefaultBindingFields.Field = New List(Of CLS_ExternalTable_InfoBindingFieldsField)
                End Select

                ' Validar campos de config
                Dim vNotFoundMandatoryFields = String.Empty
                ' Matching is by FieldName only. A mandatory field that is present but unbound
                ' passes here and is caught by the column check below.
                For Each vDefatultField In vDefaultBindingFields.Field
                    If vBindingFieldsConfig.Field.Find(Function(x) x.FieldName = vDefatultField.FieldName) Is Nothing Then
                        If Not String.IsNullOrWhiteSpace(vNotFoundMandatoryFields) Then
                            vNotFoundMandatoryFields &= ", "
                        End If

                        vNotFoundMandatoryFields &= vDefatultField.FieldName
                    End If
                Next

                If Not String.IsNullOrWhiteSpace(vNotFoundMandatoryFields) Then
                    Throw New Exception(String.Format("La configuración no contiene todos los campos de layout: {1}.", vServerConfig.Id, vNotFoundMandatoryFields))
                End If

                ' Validar campos personalizados y optativos
                Dim vNotFoundColumns = String.Empty
                For Each Item In vBindingFieldsConfig.Field
                    ' The Origen column is checked only when CustomField1, trimmed and
                    ' upper-cased, equals "VARIADO". For example " variado " qualifies, while a
                    ' blank or any other value skips Origen.
                    If Item.FieldName = "Origen" Then
                        '' si el origen es variado y trae origen seleccionado, toma el campo seleccionado
                        If String.IsNullOrWhiteSpace(vServerConfig.CustomField1) OrElse vServerConfig.CustomField1.Trim.ToUpper <> "VARIADO" Then
                            Continue For
                        End If
                    End If

                    ' Each field that is checked must carry a binding name, since it is trimmed
                    ' without a null fallback, unlike in CheckColumns.
                    If Not vTableColumns.Contains(Item.BindingFieldName.Trim()) Then
                        If Not String.IsNullOrWhiteSpace(vNotFoundColumns) Then
                            vNotFoundColumns &= ", "
                        End If

                        vNotFoundColumns &= Item.BindingFieldName.Trim()
                    End If
                Next

                If Not String.IsNullOrWhiteSpace(vNotFoundColumns) Then
                    Throw New Exception(String.Format("La tabla <{0}> no contiene las siguientes columnas: {1}.", vServerConfig.TableName, vNotFoundColumns))
                End If

                Return True
            Catch ex As Exception
                ' Wraps every inner message with the ConfigId, giving messages such as
                ' "LayoutCheckConfig(3): No existe la configuración del server.".
                Throw New Exception(String.Format("LayoutCheckConfig({0}): {1}", ConfigId, ex.Message))
            End Try
        End Function


#Region "Class UpdateExternalImportationStatus"
        Public Function UpdateExternalImportationStatus(TableName As String, BindingFields As CLS_ExternalTable_InfoBindingFields, UUID As String, [Status] As String) As Integer
            Try
                ' A blank table name fails here, before any binding lookup.
                If String.IsNullOrWhiteSpace(TableName) Then
                    Throw New Exception("No se recibió el parámetro <TableName>")
                End If

                ' Resolves which table columns hold the UUID and the Observaciones3 field for this
                ' configuration. A missing or unbound field throws before the data layer is
                ' called.
                Dim FieldUUID As String = CStr(FindBindingField(BindingFields, "UUID"))
                Dim FieldObservaciones3 As String = CStr(FindBindingField(BindingFields, "Observaciones3"))

                ' Passes the table, the UUID column with the UUID value, the Observaciones3 column
                ' with the status, and returns the data layer's integer result.
                Return m_InterfazSqlDal.UpdateExternalImportationStatus(TableName, FieldUUID, UUID, FieldObservaciones3, [Status])

            Catch ex As Exception
                Throw New Exception(String.Format("UpdateExternalImportationStatus: {0}", ex.Message))
            End Try
        End Function
#End Region

#Region "Class DeleteProcessed"
        Public Function DeleteProcessed(TableName As String, FieldStatus As String) As Integer
            Try
                ' Passes the table name and FieldStatus to the data layer unchanged and returns
                ' its integer result. Only the error message gains the method-name prefix.
                Return m_InterfazSqlDal.DeleteProcessed(TableName, FieldStatus)
            Catch ex As Exception
                Throw New Exception(String.Format("DeleteProcessed: {0}", ex.Message))
            End Try
        End Function
#End Region

#Region "Class Shared"
        Public Shared Function GetXmlBindingFields() As CLS_ExternalTable_InfoBindingFields
            ' Returns a new set of eight fields, each bound to a column of the same name.
            ' LayoutCheckConfig uses this set as the mandatory fields for the
            ' "GuardataDefaultImport" key.
            Dim BindingFields As New CLS_ExternalTable_InfoBindingFields()

            BindingFields.Field = New List(Of CLS_ExternalTable_InfoBindingFieldsField)

            Dim BindingField = New CLS_ExternalTable_InfoBindingFieldsField() With {.FieldName = "Fecha", .BindingFieldName = "Fecha"}
            BindingFields.Field.Add(BindingField)

            BindingField = New CLS_ExternalTable_InfoBindingFieldsField() With {.FieldName = "RFC", .BindingFieldName = "RFC"}
            BindingFields.Field.Add(BindingField)

            BindingField = New CLS_ExternalTable_InfoBindingFieldsField() With {.FieldName = "Origen", .BindingFieldName = "Origen"}
            BindingFields.Field.Add(BindingField)

            BindingField = New CLS_ExternalTable_InfoBindingFieldsField() With {.FieldName = "TipoComprobante", .BindingFieldName = "TipoComprobante"}
            BindingFields.Field.Add(BindingField)

            BindingField = New CLS_ExternalTable_InfoBindingFieldsField() With {.FieldName = "Serie", .BindingFieldName = "Serie"}
            BindingFields.Field.Add(BindingField)

            BindingField = New CLS_ExternalTable_InfoBindingFieldsField() With {.FieldName = "Folio", .BindingFieldName = "Folio"}
            BindingFields.Field.Add(BindingField)

            BindingField = New CLS_ExternalTable_InfoBindingFieldsField() With {.FieldName = "UUID", .BindingFieldName = "UUID"}
            BindingFields.Field.Add(BindingField)

            ' Xml para consulta
            BindingField = New CLS_ExternalTable_InfoBindingFieldsField() With {.FieldName = "Xml", .BindingFieldName = "Xml"}
            BindingFields.Field.Add(BindingField)

            Return BindingFields
        End Function
#End Region

        Public Shared Function FindFirstConfigIdByKey(FileConfigName As String, ConfigKey As String) As Integer
            ' Definir el objeto con el ReadXml
            Dim vExternalTableInfo = New CLS_ExternalTable_Info()
            ' Zero is the result when the file has no server entries or none carries the key.
            Dim ConfigId As Integer = 0

            If vExternalTableInfo Is Nothing Then
                vExternalTableInfo = New CLS_ExternalTable_Info()
            End If

            ' Cargar información de configuraciones
            vExternalTableInfo = vExternalTableInfo.LoadOrSaveFromFile(FileConfigName)
            Dim vFoundConfig As CLS_ExternalTable_InfoServerConfig = Nothing

            ' Buscar configuraciones en el listado inicial
            If vExternalTableInfo.ServerConfig IsNot Nothing AndAlso vExternalTableInfo.ServerConfig.Count > 0 Then
                ' Takes the first entry whose Key matches, regardless of Id. When several entries
                ' share a key, list order decides the result.
                vFoundConfig = vExternalTableInfo.ServerConfig.Find(Function(x As CLS_ExternalTable_InfoServerConfig) x.Key = ConfigKey)
            End If

            If vFoundConfig Is Nothing Then
                Return ConfigId
            End If

            Return vFoundConfig.Id
        End Function

        ''' <summary>
        ''' Crea un filtro para Sql basado en una fecha inicial y final
        ''' </summary>
        Public Shared Function GetFilterByDateRange(FieldDate As String, MinDate As Date, Maxdate As Date) As String
            ' 1753-01-01 is the lowest value SQL Server's datetime type accepts. A bound below it,
            ' such as Date.MinValue, is left out instead of producing a literal the server would
            ' reject.
            Dim vMinDate = New Date(1753, 1, 1)
            Dim vFilterMin As String = String.Empty
            Dim vFilterMax As String = String.Empty

            If MinDate >= vMinDate Then
                ' Casting to date and rebuilding it with dateadd/datediff drops the time of day,
                ' so both bounds compare whole days and both are inclusive. The unseparated
                ' yyyyMMdd format keeps the literal independent of the machine culture and the
                ' SQL language setting.
                vFilterMin = String.Format("dateadd(DD,datediff(DD,0,cast({0} as date)),0) >= '{1}'", FieldDate, MinDate.ToString("yyyyMMdd"))
            End If

            If Maxdate >= vMinDate Then
                ' Uses the same whole-day truncation as the lower bound, so every time on the
                ' Maxdate day is included.
                vFilterMax = String.Format("dateadd(DD,datediff(DD,0,cast({0} as date)),0) <= '{1}'", FieldDate, Maxdate.ToString("yyyyMMdd"))
            End If

            Dim vFilter As String = vFilterMin
            ' " and " is added only when both parts exist. With only one valid bound the filter is
            ' that single comparison, and with neither it is an empty string.
            If Not String.IsNullOrEmpty(vFilter) AndAlso Not String.IsNullOrEmpty(vFilterMax) Then
                vFilter &= " and "
            End If
            vFilter &= vFilterMax

            Return vFilter
        End Function

        ''' <summary>
        ''' Obtiene la primer fecha del campo de interfaz relacionada al campo de la 
        ''' tabla de configuración <paramref name="BindingFieldDate"/>
        ''' </summary>
        ''' <param name="TableName">Nombre de la tabla</param>
        ''' <param name="BindingFieldDate">Campo de binding relacionado al campo de fecha</param>
        ''' <remarks>Regresa el campo de fecha DateTime de la primera factura, caso contrario regresa DateTime.MinValue</remarks>
        Public Function GetCfdFirstDate(TableName As String, BindingFieldDate As String) As Date
            ' Asks for the smallest date, truncated to the day, through the same select path as
            ' GetComprobantes, with no filter.
            Try
                ' Construir una cadena de columnas
                Dim vColumns As String = String.Format("min(dateadd(DD,datediff(DD,0,cast({0} as date)),0)) as [FechaInicial]", BindingFieldDate)
                ' Obtener los datos
                Dim vTable As DataTable = m_InterfazSqlDal.GetComprobantes(TableName, vColumns, Nothing)

                ' MIN over an empty table returns one row holding DBNull. Checking for that keeps
                ' CDate from failing when there are no records.
                If Not vTable Is Nothing AndAlso vTable.Rows.Count > 0 AndAlso Not IsDBNull(vTable.Rows(0)(0)) Then
                    Return CDate(vTable.Rows(0)(0))
                End If

                ' Nothing converts to the default Date value, Date.MinValue, which is how callers
                ' can tell that no records exist.
                Return Nothing

            Catch ex As Exception
                Throw New Exception(String.Format("GetCfdFirstDate: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Obtiene el total de registros
        ''' </summary>
        Public Function GetTotalRegisters(TableName As String, Filter As String) As Integer
            ' Counts through the same select path, so Filter applies the same way as in
            ' GetComprobantes.
            Try
                ' Construir una cadena de columnas
                Dim vColumns As String = "count(*) as [Total]"
                ' Obtener los datos
                Dim vTable As DataTable = m_InterfazSqlDal.GetComprobantes(TableName, vColumns, Filter)

                If Not vTable Is Nothing AndAlso vTable.Rows.Count > 0 Then
                    ' COUNT(*) always yields one row. The row check only guards against the data
                    ' layer returning no table.
                    Return CInt(vTable.Rows(0)(0))
                End If

                Return 0

            Catch ex As Exception
                Throw New Exception(String.Format("GetTotalRegisters: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Obtiene el listado de las bases de datos existentes en un servidor al configurar la interfasql
        ''' </summary>
        Public Function GetDatabases() As DataTable
            Try
                ' Passes the call to the data layer unchanged; only the error message gains the
                ' method-name prefix.
                Return m_InterfazSqlDal.GetDatabases()
            Catch ex As Exception
                Throw New Exception(String.Format("GetDatabases: {0}", ex.Message))
            End Try
        End Function


        ''' <summary>
        ''' Obtiene el listado de los nombres de las tablas al configurar la interfasql
        ''' </summary>
        Public Function GetTablesName() As DataTable
            Try
                ' Passes the call to the data layer unchanged; only the error message gains the
                ' method-name prefix.
                Return m_InterfazSqlDal.GetTablesName()
            Catch ex As Exception
                Throw New Exception(String.Format("GetTablesName: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Obtener el nombre de las columnas de la tabla seleccionada en la interfasql.
        ''' </summary>
        ''' <returns>Devuelve un datatable</returns>
        Public Function GetColumnsNameByExternalTable(TableName As String) As DataTable
            Try
                ' Returns the data layer's DataTable directly, unlike GetTableColumns, which
                ' returns a list of names.
                Return m_InterfazSqlDal.GetColumnsNameByExternalTable(TableName)
            Catch ex As Exception
                Throw New Exception(String.Format("GetColumnsNameByExternalTable: {0}", ex.Message))
            End Try
        End Function

        Public Function GetTotalCFDI(TableName As String, Filter As String, Optional _ConnectionString As String = "") As Integer
            Try
                ' Passes the table, filter and optional connection string to the data layer and
                ' returns its count.
                Return m_InterfazSqlDal.GetTotalCFDI(TableName, Filter, _ConnectionString)
            Catch ex As Exception
                Throw New Exception(String.Format("GetCFDIByRange: {0}", ex.Message))
            End Try
        End Function

        Public Function GetCFDIByRange(TableName As String, Offset As Integer, Top As Integer, Filter As String, ColumnOrder As String, Optional _ConnectionString As String = "") As DataTable
            Try
                ' Offset and Top are passed straight to the data layer for paging, along with
                ' ColumnOrder, without being checked here.
                Return m_InterfazSqlDal.GetCFDIByRange(TableName, Offset, Top, Filter, ColumnOrder, _ConnectionString)
            Catch ex As Exception
                Throw New Exception(String.Format("GetCFDIByRange: {0}", ex.Message))
            End Try
        End Function

        Public Function GetXMLCFDIByRange(TableName As String, Offset As Integer, Top As Integer, Columns As String, Filter As String, ColumnOrder As String, Optional _ConnectionString As String = "") As DataTable
            Try
                ' Same paging call as GetCFDIByRange, but the caller supplies the column list in
                ' Columns.
                Return m_InterfazSqlDal.GetXMLCFDIByRange(TableName, Offset, Top, Columns, Filter, ColumnOrder, _ConnectionString)
            Catch ex As Exception
                Throw New Exception(String.Format("GetCFDIByRange: {0}", ex.Message))
            End Try
        End Function

        Public Sub UpdateStatuImport(TableName As String, List As List(Of String), ColumnUpdate As String, ColumnKey As String, ValueUpdate As String, Optional _ConnectionString As String = "")
            Try
                ' An empty or null list skips the data-layer call, so no update runs.
                If Not List Is Nothing AndAlso List.Count > 0 Then
                    Dim ListIn As String = String.Empty
                    For Each item In List
                        ' Quotes each key and doubles any single quote inside it. Nulls become
                        ' empty strings, so {"A", "O'B"} becomes "'A','O''B'," before the trailing
                        ' comma is removed.
                        ListIn &= String.Format("'{0}',", If(item, String.Empty).Replace("'", "''"))
                    Next
                    ' Turns the value into a flag: "0" stays "0" and anything else, including
                    ' blank or Nothing, becomes "1".
                    If ValueUpdate <> "0" Then
                        ValueUpdate = "1"
                    End If
                    ' Removes the trailing comma left by the loop. This is safe because the list
                    ' holds at least one item at this point.
                    ListIn = ListIn.Remove(ListIn.Length - 1, 1)
                    m_InterfazSqlDal.UpdateStatuImport(TableName, ListIn, ColumnUpdate, ColumnKey, ValueUpdate, _ConnectionString)
                End If
            Catch ex As Exception
                Throw New Exception(String.Format("UpdateStatuImport: {0}", ex.Message))
            End Try
        End Sub


        ''' <summary>
        ''' Pairs a CLS_gMaestraInfo with its CLS_gMaestraObservaciones_Info so both can be passed
        ''' around as one object.
        ''' </summary>
        Public Class gMaestraExInfo
            Public Property gMaestraInfo As CLS_gMaestraInfo
            Public Property gMaestraObservacionesInfo As CLS_gMaestraObservaciones_Info
        End Class
    End Class
End Namespace
