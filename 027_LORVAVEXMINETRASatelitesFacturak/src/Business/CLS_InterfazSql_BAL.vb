' Builds the SQL column lists and validations used to read comprobantes from temporary integration
' tables, and forwards every query to one CLS_InterfazSql_DAL instance held in bm. Field mappings
' (logical FieldName to physical BindingFieldName) drive the flow. GetLayoutBindingFields and
' GetXmlBindingFields supply the default logical sets. LayoutCheckConfig checks a configured
' mapping against those sets and against the real table columns, GetComprobantes turns a mapping
' into a SELECT list, and FindBindingField resolves single columns for updates. Instance methods
' share bm and its ConnectionString, so that property must be set before they query; the Shared
' helpers do not touch bm. Option Strict Off lets FindBindingField, GetCfdFirstDate and
' GetTotalRegisters return database values through implicit conversion.
Option Strict Off

Imports LORVAVEX.MINETRA.Satelites.Facturak.Data
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.EVRERA.DataAccess


Namespace Business
Public Class CLS_InterfazSql_BAL
    ' Constants this class reads whose declarations the first commit lacks (each named for what it holds).
    Private Const VentaRepacta As String = "VentaRepacta"

    'public class to internal data object
    Private bm As CLS_InterfazSql_DAL

    ''' <summary>
    ''' Plain holder that carries a CLS_gMaestraInfo and its CLS_gMaestraObservaciones_Info together
    ''' as one object; it has no behavior beyond its two properties.
    ''' </summary>
    Public Class gMaestraExInfo
        Private _gMaestraInfo As Entity.CLS_gMaestraInfo
        Public Property gMaestraInfo() As Entity.CLS_gMaestraInfo
            Get
                Return _gMaestraInfo
            End Get
            Set(ByVal value As Entity.CLS_gMaestraInfo)
                _gMaestraInfo = value
            End Set
        End Property
        Private _gMaestraObservacionesInfo As Entity.CLS_gMaestraObservaciones_Info
        Public Property gMaestraObservacionesInfo() As Entity.CLS_gMaestraObservaciones_Info
            Get
                Return _gMaestraObservacionesInfo
            End Get
            Set(ByVal value As Entity.CLS_gMaestraObservaciones_Info)
                _gMaestraObservacionesInfo = value
            End Set
        End Property
    End Class

    ''' <summary>Cadena usada para la conexion al origen de datos</summary>
    Public Property ConnectionString() As String
        Get
            ' The property has no storage of its own; it reads and writes the connection string
            ' held by bm, so every instance method that goes through bm uses whatever was last
            ' assigned here.
            Return bm.ConnectionString
        End Get
        Set(ByVal value As String)
            bm.ConnectionString = value
        End Set
    End Property

    ''' <summary>Class constructor, initializes job specific attributes</summary>
    Public Sub New()
        ' bm is assigned only in this constructor, so each CLS_InterfazSql_BAL owns exactly one
        ' data object and all its instance queries share that object's connection string.
        MyBase.New()
        'Create in memory an object of the data access class, all methods
        'will be invoke from this object's public methods
        bm = New CLS_InterfazSql_DAL
    End Sub

    ''' <summary>Devuelve un datatable con los comprobantes a procesarce</summary>
    ''' <param name="TableName">Nombre de la tabla temporal a consultar.</param>
    ''' <param name="BindingFieldsInfo">Seccion de mapeo de la tabla temporal</param>
    ''' <param name="Filter">Condiciones SQL adicionales que se agregaran a la sentencia, Ej:MasterId=031025 and FolioComercial'='00001</param>
    Public Function GetComprobantes(ByVal TableName As String, ByVal BindingFieldsInfo As CLS_ExternalTable_InfoBindingFields, ByVal Filter As String) As DataTable
        ' Passing -1 means no row limit, because the overload below adds TOP only when SqlTop is
        ' zero or greater.
        Return GetComprobantes(TableName, BindingFieldsInfo, Filter, -1)
    End Function

    ''' <summary>Devuelve un datatable con los comprobantes a procesarce</summary>
    ''' <param name="TableName">Nombre de la tabla temporal a consultar.</param>
    ''' <param name="BindingFieldsInfo">Seccion de mapeo de la tabla temporal</param>
    ''' <param name="Filter">Condiciones SQL adicionales que se agregaran a la sentencia, Ej:MasterId=031025 and FolioComercial'='00001</param>
    ''' <param name="SqlTop">Numero maximo de renglones a retornar</param>
    Public Function GetComprobantes(ByVal TableName As String, ByVal BindingFieldsInfo As CLS_ExternalTable_InfoBindingFields, ByVal Filter As String, ByVal SqlTop As Integer) As DataTable
        Dim Fields As String
        Try
            ' Both checks run before any SQL is built, so a missing mapping fails with a specific
            ' message instead of producing an empty column list for the data layer.
            If BindingFieldsInfo Is Nothing Then
                Throw New Exception("La informacion de integracion no fue especificada")
            ElseIf BindingFieldsInfo.Field Is Nothing OrElse BindingFieldsInfo.Field.Count <= 0 Then
                Throw New Exception("No hay elementos en la seccion [BindingFields].")
            End If


            ' The comma is added before every field except the first, detected by Fields still
            ' being blank, so the list never starts or ends with a comma.
            Fields = String.Empty
            For Each ConfigField As CLS_ExternalTable_InfoBindingFieldsField In BindingFieldsInfo.Field
                If String.IsNullOrWhiteSpace(Fields) = False Then Fields += ","
                ' A logical field with no physical column still appears in the result as a NULL
                ' column under its logical name, so consumers of the DataTable can rely on every
                ' configured FieldName existing as a column.
                If String.IsNullOrWhiteSpace(ConfigField.BindingFieldName) = True Then
                    Fields = Fields & String.Format("NULL AS {0}", ConfigField.FieldName)
                Else
                    Select Case ConfigField.FieldName
                        ' FechaFacturaXML is the one logical name selected without conversion, so
                        ' its column keeps its database type (for example a date) instead of
                        ' becoming text like the rest.
                        Case "FechaFacturaXML"
                            Fields = Fields & String.Format("{0} AS {1}", ConfigField.BindingFieldName, ConfigField.FieldName)
                        Case Else
                            ' Every other mapped column is cast to text. For example, FieldName
                            ' "Importe" bound to column "Total" yields
                            ' "CONVERT(varchar(300),Total) AS Importe", so the DataTable columns
                            ' come back named by logical name regardless of the physical name.
                            Fields = Fields & String.Format("CONVERT(varchar(300),{0}) AS {1}", ConfigField.BindingFieldName, ConfigField.FieldName)
                    End Select
                End If
            Next

            ' TOP is prefixed to the whole list, giving for SqlTop 50 "TOP 50 CONVERT(...) AS
            ' GrupoId,...". A value of 0 is still applied, so SQL Server returns no rows.
            If SqlTop >= 0 Then
                Fields = String.Format("TOP {0} {1}", SqlTop, Fields)
            End If

            ' Table name, column list and Filter go to the data layer as they are; Filter is not
            ' validated or altered here.
            Return bm.GetComprobantes(TableName, Fields, Filter)
        Catch ex As Exception
            ' Any failure, including the validation exceptions above, is rethrown as a new
            ' Exception that keeps only the original message inside this Spanish text.
            Throw New Exception(String.Format("Error al intentar obtener los comprobantes a procesar. Error: [{0}]", ex.Message))
        End Try

    End Function

    ''' <summary>Devuelve el mapeo default de campos para tablas temporales internas de tipo layout</summary>
    Public Shared Function GetLayoutBindingFields() As CLS_ExternalTable_InfoBindingFields
        ' Builds the default logical field set for layout-type tables: 31 entries, each mapping a
        ' FieldName to a physical column of the same name. LayoutCheckConfig uses this list as the
        ' set of names a "cfdlayout" configuration must define, and it includes FolioFiscal and
        ' Status, which UpdateExternalImportationStatus resolves.
        Dim NewBindingField As CLS_ExternalTable_InfoBindingFieldsField
        Dim ExternalTableInfo As New CLS_ExternalTable_InfoBindingFields()

        'Default Mapping for Internal Table Layout 
        ExternalTableInfo.Field = New List(Of CLS_ExternalTable_InfoBindingFieldsField)

        NewBindingField = New CLS_ExternalTable_InfoBindingFieldsField
        NewBindingField.FieldName = "GrupoId"
        NewBindingField.BindingFieldName = "GrupoId"
        ExternalTableInfo.Field.Add(NewBindingField)

        NewBindingField = New CLS_ExternalTable_InfoBindingFieldsField
        NewBindingField.FieldName = "ClaveComprobante"
        NewBindingField.BindingFieldName = "ClaveComprobante"
        ExternalTableInfo.Field.Add(NewBindingField)

        NewBindingField = New CLS_ExternalTable_InfoBindingFieldsField
        NewBindingField.FieldName = "TipoDocumento"
        NewBindingField.BindingFieldName = "TipoDocumento"
        ExternalTableInfo.Field.Add(NewBindingField)

        NewBindingField = New CLS_ExternalTable_InfoBindingFieldsField
        NewBindingField.FieldName = "FolioSerie"
        NewBindingField.BindingFieldName = "FolioSerie"
        ExternalTableInfo.Field.Add(NewBindingField)

        NewBindingField = New CLS_ExternalTable_InfoBindingFieldsField
        NewBindingField.FieldName = "DocumentoRelacionado"
        NewBindingField.BindingFieldName = "DocumentoRelacionado"
        ExternalTableInfo.Field.Add(NewBindingField)

        NewBindingField = New CLS_ExternalTable_InfoBindingFieldsField
        NewBindingField.FieldName = "FolioFiscal"
        NewBindingField.BindingFieldName = "FolioFiscal"
        ExternalTableInfo.Field.Add(NewBindingField)

        NewBindingField = New CLS_ExternalTable_InfoBindingFieldsField
        NewBindingField.FieldName = "MetodoDePagoDR"
        NewBindingField.BindingFieldName = "MetodoDePagoDR"
        ExternalTableInfo.Field.Add(NewBindingField)

        NewBindingField = New CLS_ExternalTable_InfoBindingFieldsField
        NewBindingField.FieldName = "Importe"
        NewBindingField.BindingFieldName = "Importe"
        ExternalTableInfo.Field.Add(NewBindingField)

        NewBindingField = New CLS_ExternalTable_InfoBindingFieldsField
        NewBindingField.FieldName = "Moneda"
        NewBindingField.BindingFieldName = "Moneda"
        ExternalTableInfo.Field.Add(NewBindingField)

        NewBindingField = New CLS_ExternalTable_InfoBindingFieldsField
        NewBindingField.FieldName = "TipoDeCambio"
        NewBindingField.BindingFieldName = "TipoDeCambio"
        ExternalTableInfo.Field.Add(NewBindingField)

        NewBindingField = New CLS_ExternalTable_InfoBindingFieldsField
        NewBindingField.FieldName = "FolioInterno"
        NewBindingField.BindingFieldName = "FolioInterno"
        ExternalTableInfo.Field.Add(NewBindingField)

        NewBindingField = New CLS_ExternalTable_InfoBindingFieldsField
        NewBindingField.FieldName = "CfdKilometrosTerrestres"
        NewBindingField.BindingFieldName = "CfdKilometrosTerrestres"
        ExternalTableInfo.Field.Add(NewBindingField)

        NewBindingField = New CLS_ExternalTable_InfoBindingFieldsField
        NewBindingField.FieldName = "RegimenFiscal"
        NewBindingField.BindingFieldName = "RegimenFiscal"
        ExternalTableInfo.Field.Add(NewBindingField)

        NewBindingField = New CLS_ExternalTable_InfoBindingFieldsField
        NewBindingField.FieldName = "GrupoReceptor"
        NewBindingField.BindingFieldName = "GrupoReceptor"
        ExternalTableInfo.Field.Add(NewBindingField)

        NewBindingField = New CLS_ExternalTable_InfoBindingFieldsField
        NewBindingField.FieldName = "EmisorCuentaPredial"
        NewBindingField.BindingFieldName = "EmisorCuentaPredial"
        ExternalTableInfo.Field.Add(NewBindingField)

        NewBindingField = New CLS_ExternalTable_InfoBindingFieldsField
        NewBindingField.FieldName = "EmisorTelefono"
        NewBindingField.BindingFieldName = "EmisorTelefono"
        ExternalTableInfo.Field.Add(NewBindingField)

        NewBindingField = New CLS_ExternalTable_InfoBindingFieldsField
        NewBindingField.FieldName = "EmisorCorreoElectronico"
        NewBindingField.BindingFieldName = "EmisorCorreoElectronico"
        ExternalTableInfo.Field.Add(NewBindingField)

        NewBindingField = New CLS_ExternalTable_InfoBindingFieldsField
        NewBindingField.FieldName = "ReceptorPaisDeResidenciaFiscal"
        NewBindingField.BindingFieldName = "ReceptorPaisDeResidenciaFiscal"
        ExternalTableInfo.Field.Add(NewBindingField)

        NewBindingField = New CLS_ExternalTable_InfoBindingFieldsField
        NewBindingField.FieldName = "ReceptorNumRegTribExt"
        NewBindingField.BindingFieldName = "ReceptorNumRegTribExt"
        ExternalTableInfo.Field.Add(NewBindingField)

        NewBindingField = New CLS_ExternalTable_InfoBindingFieldsField
        NewBindingField.FieldName = "ReceptorNumRegIdTrib"
        NewBindingField.BindingFieldName = "ReceptorNumRegIdTrib"
        ExternalTableInfo.Field.Add(NewBindingField)

        NewBindingField = New CLS_ExternalTable_InfoBindingFieldsField
        NewBindingField.FieldName = "UsoCFDI"
        NewBindingField.BindingFieldName = "UsoCFDI"
        ExternalTableInfo.Field.Add(NewBindingField)

        NewBindingField = New CLS_ExternalTable_InfoBindingFieldsField
        NewBindingField.FieldName = "ReceptorCodigoPostal"
        NewBindingField.BindingFieldName = "ReceptorCodigoPostal"
        ExternalTableInfo.Field.Add(NewBindingField)

        NewBindingField = New CLS_ExternalTable_InfoBindingFieldsField
        NewBindingField.FieldName = "ReceptorTelefono"
        NewBindingField.BindingFieldName = "ReceptorTelefono"
        ExternalTableInfo.Field.Add(NewBindingField)

        NewBindingField = New CLS_ExternalTable_InfoBindingFieldsField
        NewBindingField.FieldName = "ReceptorCorreoElectronico"
        NewBindingField.BindingFieldName = "ReceptorCorreoElectronico"
        ExternalTableInfo.Field.Add(NewBindingField)

        NewBindingField = New CLS_ExternalTable_InfoBindingFieldsField
        NewBindingField.FieldName = "GrupoOtrosImpuestos"
        NewBindingField.BindingFieldName = "GrupoOtrosImpuestos"
        ExternalTableInfo.Field.Add(NewBindingField)

        NewBindingField = New CLS_ExternalTable_InfoBindingFieldsField
        NewBindingField.FieldName = "GrupoRetenciones"
        NewBindingField.BindingFieldName = "GrupoRetenciones"
        ExternalTableInfo.Field.Add(NewBindingField)

        NewBindingField = New CLS_ExternalTable_InfoBindingFieldsField
        NewBindingField.FieldName = "ImpuestosTotalIvaTrasladado"
        NewBindingField.BindingFieldName = "ImpuestosTotalIvaTrasladado"
        ExternalTableInfo.Field.Add(NewBindingField)

        NewBindingField = New CLS_ExternalTable_InfoBindingFieldsField
        NewBindingField.FieldName = "ImpuestosTotalIepsTrasladado"
        NewBindingField.BindingFieldName = "ImpuestosTotalIepsTrasladado"
        ExternalTableInfo.Field.Add(NewBindingField)

        NewBindingField = New CLS_ExternalTable_InfoBindingFieldsField
        NewBindingField.FieldName = "Status"
        NewBindingField.BindingFieldName = "Status"
        ExternalTableInfo.Field.Add(NewBindingField)

        NewBindingField = New CLS_ExternalTable_InfoBindingFieldsField
        NewBindingField.FieldName = "Observaciones"
        NewBindingField.BindingFieldName = "Observaciones"
        ExternalTableInfo.Field.Add(NewBindingField)

        NewBindingField = New CLS_ExternalTable_InfoBindingFieldsField
        NewBindingField.FieldName = "DesgloceDeConceptos"
        NewBindingField.BindingFieldName = "DesgloceDeConceptos"
        ExternalTableInfo.Field.Add(NewBindingField)
        ' A new object is built on every call, so callers may add to or change the returned list
        ' without affecting other callers.
        Return ExternalTableInfo
    End Function

    ''' <summary>Devuelve el nombre del campo fisico asignado a un Campo logico</summary>
    Public Shared Function FindBindingField(ByVal BindingFieldsInfo As CLS_ExternalTable_InfoBindingFields, ByVal FieldName As String)
        Dim BindingField As CLS_ExternalTable_InfoBindingFieldsField
        ' List.Find returns the first entry whose FieldName matches, so if a mapping repeats a
        ' logical name, later duplicates are ignored.
        BindingField = BindingFieldsInfo.Field.Find(Function(x) x.FieldName = FieldName)
        ' A missing entry and an entry with a blank physical column are reported separately, so
        ' the message tells whether the logical field is absent or merely unbound.
        If BindingField Is Nothing Then Throw New Exception(String.Format("No fue posible encontrar el campo especificado. Error:[No Se Encontro el Mapeo para el FieldName:[{0}]]", FieldName))
        If String.IsNullOrWhiteSpace(BindingField.BindingFieldName) Then Throw New Exception(String.Format("No fue posible encontrar el campo especificado. Error:[No hay un Mapeo BindingFieldName Asignado para El FieldName:[{0}]]", FieldName))
        Return BindingField.BindingFieldName
    End Function

    ''' <summary>Determina si una configuracion existe dentro del archivo de configuracion</summary>
    Public Shared Function ConfigExists(ByVal FileConfigName As String, ByVal ConfigId As Integer, ByVal ConfigKey As String) As Boolean
        ' Shared, so it does not use bm; the configuration is read from the named file on every
        ' call, with no caching between calls.
        Dim ExternalTableInfo As New CLS_ExternalTable_Info
        Dim ExternalTableInfoSlot As CLS_ExternalTable_InfoServerConfig

        'cargamos la info adicional con los servidores configurados para sincronizar
        If ExternalTableInfo Is Nothing Then
            ExternalTableInfo = New CLS_ExternalTable_Info()
        End If
        ' The instance returned by LoadOrSaveFromFile replaces the one created above; only the
        ' returned object's ServerConfig list is inspected.
        ExternalTableInfo = ExternalTableInfo.LoadOrSaveFromFile(FileConfigName)

        ExternalTableInfoSlot = Nothing
        If Not ExternalTableInfo.ServerConfig Is Nothing AndAlso ExternalTableInfo.ServerConfig.Count > 0 Then
            ' A slot matches only when both Id and Key are equal, so the same Id under a different
            ' key counts as not existing.
            ExternalTableInfoSlot = ExternalTableInfo.ServerConfig.Find(Function(x) x.Id = ConfigId AndAlso x.Key = ConfigKey)
        End If

        ' An empty or missing ServerConfig list leaves the slot as Nothing, which yields False
        ' rather than an exception.
        Return Not ExternalTableInfoSlot Is Nothing

    End Function

    ''' <summary>Devuelve una lista con los nombres de las columnas de la tabla en cuestion</summary>
    Public Function GetTableColumns(ByVal TableName As String, Optional ByVal vConnectionString As String = "") As List(Of String)
        Try
            ' The optional connection string is handed to the data layer unchanged, including the
            ' empty default.
            Return bm.GetTableColumns(TableName, vConnectionString)
        Catch ex As Exception
            Throw New Exception(String.Format("Error al intentar comprobar la existencia de la tabla temporal {0}", ex.Message))
        End Try
    End Function

    ''' <summary>Valida que los campos mapeados existan en la tabla fisica</summary>
    Public Function CheckColumns(ByVal TableName As String, ByVal BindingFields As CLS_ExternalTable_InfoBindingFields) As Boolean
        Dim TableFields As List(Of String)
        Dim BindingFieldError As String
        Try

            'comprobamos la existencia de las tablas temporales
            TableFields = GetTableColumns(TableName)
            ' A table that returns no columns is treated as not existing, since no mapping could
            ' be validated against it.
            If TableFields Is Nothing OrElse TableFields.Count <= 0 Then Throw New Exception(String.Format("Las estructura de la tabla [{0}] no tiene columnas asociadas. Compruebe la Existencia de las Tablas Temporales", TableName))
            BindingFieldError = String.Empty
            ' Each mapped physical name is trimmed and matched exactly against the column list
            ' (List.Contains on strings is case-sensitive). All missing names are collected before
            ' throwing, so one error lists every bad column, e.g. "Campos no Existentes en la
            ' Tabla Temporal:Totl,Fecha".
            For Each BindingField As CLS_ExternalTable_InfoBindingFieldsField In BindingFields.Field
                ' A field whose BindingFieldName is Nothing fails on Trim; that error is caught
                ' below and rewrapped like the others.
                If Not TableFields.Contains(BindingField.BindingFieldName.Trim) Then
                    If String.IsNullOrWhiteSpace(BindingFieldError) = False Then BindingFieldError += ","
                    BindingFieldError += BindingField.BindingFieldName.Trim
                End If
            Next
            If String.IsNullOrWhiteSpace(BindingFieldError) = False Then
                Throw New Exception(String.Format("Está configurando campos que no pertenecen a la tabla temporal {0}. Verifique su configuración de campos en [BindingFields]. Campos no Existentes en la Tabla Temporal:{1}", TableName, BindingFieldError))
            End If

            ' The method either returns True or throws; it never returns False.
            Return True

        Catch ex As Exception
            Throw New Exception(String.Format("Error al intentar comprobar la existencia de la tabla temporal. Error:[{0}]", ex.Message))
        End Try
    End Function

    ''' <summary>Valida que se encuentren las tablas temporales reales</summary>
    Public Function LayoutCheckConfig(ByVal ExternalTableInfo As CLS_ExternalTable_Info, ByVal ConfigId As Integer, ByVal ConfigKey As String) As Boolean
        Dim ExternalTableInfoSlot As CLS_ExternalTable_InfoServerConfig
        Dim ExternalTableInfoBindingField As CLS_ExternalTable_InfoBindingFields
        Dim TableFields As List(Of String)
        Dim BindingFields As CLS_ExternalTable_InfoBindingFields
        Dim BindingFieldError As String
        Try
            ' The three preconditions are checked in this order, so the message names the first
            ' missing part: no configuration, no servers, then no field mappings.
            If ExternalTableInfo Is Nothing Then Throw New Exception("No se definieron las configuraciones de la información de integración a procesar")
            If ExternalTableInfo.ServerConfig Is Nothing OrElse ExternalTableInfo.ServerConfig.Count <= 0 Then Throw New Exception("No hay servidores configurados para sincronizar")
            If ExternalTableInfo.BindingFields Is Nothing OrElse ExternalTableInfo.BindingFields.Count <= 0 Then Throw New Exception("No hay campos mapeados [BindingFields] para la sincronización de campos")

            ' Only the first ServerConfig matching both Id and Key is used; any later duplicates
            ' are never validated.
            ExternalTableInfoSlot = ExternalTableInfo.ServerConfig.Find(Function(x) x.Id = ConfigId AndAlso x.Key = ConfigKey)
            If ExternalTableInfoSlot Is Nothing Then Throw New Exception("No hay servidores configurados para sincronizar")

            ' The mapping is chosen independently of the server slot, by its own ConfigId and
            ' ConfigKey, so both lists must carry matching entries for the same pair.
            ExternalTableInfoBindingField = ExternalTableInfo.BindingFields.Find(Function(x) x.ConfigId = ConfigId AndAlso x.ConfigKey = ConfigKey)
            If ExternalTableInfoBindingField Is Nothing Then Throw New Exception("No hay campos mapeados [BindingFields] para la sincronización de campos")

            ' The connection is built from the slot's server, user, password and database, so the
            ' column check runs against the configured source server rather than the connection
            ' held by bm. This local variable shadows the class's ConnectionString property inside
            ' this method.
            Dim ConnectionString As String = SqlHelper.BuildSQLConnectionString(ExternalTableInfoSlot.Server, ExternalTableInfoSlot.UserName, ExternalTableInfoSlot.Password, ExternalTableInfoSlot.DataBaseName)

            'comprobamos la existencia de la tabla y segun su definicion obtenemos el DataType de sus columnas
            '---------------------------------------------------------------------------
            'Este metodo no es bueno porque no obtiene las columnas que se definieron 
            'en el Layout o Xml ya que esto solo es un precargado y son solo las columnas fisicas
            'necesitamos traernos todas las columnas.
            '---------------------------------------------------------------------------
            '15 Nov 2011: Habilitamos el metodo en la Busqueda de las Columnas
            TableFields = GetTableColumns(ExternalTableInfoSlot.TableName, ConnectionString)
            ' As in CheckColumns, a table with no columns is reported as missing temporary tables.
            If TableFields Is Nothing OrElse TableFields.Count <= 0 Then Throw New Exception(String.Format("Las estructura de la tabla [{0}] no tiene columnas asociadas. Compruebe la Existencia de las Tablas Temporales", ExternalTableInfoSlot.TableName))

            ' The config key selects which default logical set the mapping must cover. Any key
            ' other than "cfdlayout" or "cfdxml" gets an empty set, so the first pass below cannot
            ' fail for it.
            Select Case ConfigKey
                Case "cfdlayout" 'Layout Default Binding
                    BindingFields = GetLayoutBindingFields()
                Case "cfdxml"
                    BindingFields = GetXmlBindingFields()
                Case Else
                    BindingFields = New CLS_ExternalTable_InfoBindingFields
                    BindingFields.Field = New List(Of CLS_ExternalTable_InfoBindingFieldsField)
            End Select

            BindingFieldError = String.Empty

            ' First pass: every logical name in the default set must appear as a FieldName in the
            ' configured mapping. Only presence is checked here, not whether a physical column is
            ' bound.
            For Each BindingField As CLS_ExternalTable_InfoBindingFieldsField In BindingFields.Field
                If ExternalTableInfoBindingField.Field.Find(Function(x) x.FieldName = BindingField.FieldName) Is Nothing Then
                    If String.IsNullOrWhiteSpace(BindingFieldError) = False Then BindingFieldError += ","
                    BindingFieldError += BindingField.FieldName
                End If

            Next
            ' The error reports the slot Id and the logical names that are still unconfigured.
            If String.IsNullOrWhiteSpace(BindingFieldError) = False Then
                Throw New Exception(String.Format("Faltan campos logicos por configurar en la configuracion de [Config] Id[{0}]. Campos no Configurados:[{1}]", ExternalTableInfoSlot.Id, BindingFieldError))
            End If


            '9.Nov.2011 - Trajamos la Exceptcion de las Columnas de la Tabla Repacta que solo se haya venta que no marque error.
            '---------------------------------------------------------------------------
            'Revisamos el mapeo de los campos y la existencia en la tabla
            BindingFieldError = String.Empty

            ' Second pass, in the opposite direction: every physical column named by the
            ' configured mapping must exist in the remote table.
            For Each BindingField As CLS_ExternalTable_InfoBindingFieldsField In ExternalTableInfoBindingField.Field

                ' ClaveComprobante is not checked in the normal way. Its column is required only
                ' when the slot's CustomField1, trimmed and upper-cased, equals VentaRepacta;
                ' otherwise a missing ClaveComprobante column is not reported.
                If BindingField.FieldName <> "ClaveComprobante" Then 'Revisamos si son nulas
                    If TableFields.Contains(BindingField.BindingFieldName.Trim) = False Then
                        If String.IsNullOrWhiteSpace(BindingFieldError) = False Then BindingFieldError += ","
                        BindingFieldError += BindingField.BindingFieldName.Trim
                    End If
                Else
                    'Revisa si tiene la excepción
                    If String.IsNullOrWhiteSpace(ExternalTableInfoSlot.CustomField1) = False Then
                        'Si es la de Venta, revisa si esta DP
                        If ExternalTableInfoSlot.CustomField1.Trim.ToUpper = VentaRepacta Then
                            If TableFields.Contains(BindingField.BindingFieldName.Trim) = False Then
                                If String.IsNullOrWhiteSpace(BindingFieldError) = False Then BindingFieldError += ","
                                BindingFieldError += BindingField.BindingFieldName.Trim
                            End If
                        End If
                    End If
                End If
            Next


            ' Missing columns from both branches of the loop are reported together with the slot's
            ' table name.
            If String.IsNullOrWhiteSpace(BindingFieldError) = False Then
                Throw New Exception(String.Format("Está configurando campos que no pertenecen a la tabla temporal {0}. Verifique su configuración de campos en [BindingFields]. Campos no Existentes en la Tabla Temporal:{1}", ExternalTableInfoSlot.TableName, BindingFieldError))
            End If

            Return True
        Catch ex As Exception
            ' The message labels ConfigId as the config key, and the inner reason is kept only as
            ' text.
            Throw New Exception(String.Format("Error al intentar validar las tablas temporales para el Config key:[{0}]. Error:[{1}]", ConfigId, ex.Message))
        End Try
    End Function

    ''' <summary>Actualiza el estatus y los mensajes del proceso de importación</summary>
    Public Function UpdateExternalImportationStatus(ByVal TableName As String, ByVal BindingFields As CLS_ExternalTable_InfoBindingFields, ByVal UUID As String, ByVal Status As String) As Integer
        Dim FieldUUID, FieldStatus As String
        Try
            ' The table name is checked first because it is the one argument that FindBindingField
            ' does not validate.
            If String.IsNullOrWhiteSpace(TableName) Then Throw New Exception("[TableName] no especificada.")


            'Obtenemos el Nombre de la Columna Fisica para el Mapeo Logico
            FieldUUID = FindBindingField(BindingFields, "FolioFiscal")
            ' Both logical names are resolved to physical columns before the database is touched,
            ' so a mapping lacking FolioFiscal or Status fails without issuing an update.
            FieldStatus = FindBindingField(BindingFields, "Status")

            ' The data layer receives the UUID column and value to select rows and the status
            ' column and value to set; its integer result is returned unchanged.
            Return bm.UpdateExternalImportationStatus(TableName, FieldUUID, UUID, FieldStatus, Status)
        Catch ex As Exception
            Throw New Exception(String.Format("Error al intentar actualizar el Estatus y los Mensajes de la tabla temporal. Error:[{0}]", ex.Message))
        End Try
    End Function

    ''' <summary>Elimina todos los elementos que han sido insertados</summary>
    Public Function DeleteProcessed(ByVal TableName As String, ByVal FieldStatus As String) As Integer
        Try
            ' FieldStatus goes straight to the data layer with no mapping applied, so callers must
            ' pass the physical column name, for example one resolved with FindBindingField(...,
            ' "Status").
            Return bm.DeleteProcessed(TableName, FieldStatus)
        Catch ex As Exception
            Throw New Exception(String.Format("Error al intentar eliminar los comprobantes procesados. Error:[{0}]", ex.Message))
        End Try
    End Function

    ''' <summary>Devuelve el mapeo default de campos para Xml en Originales</summary>
    Public Shared Function GetXmlBindingFields() As CLS_ExternalTable_InfoBindingFields
        Dim NewBindingField As CLS_ExternalTable_InfoBindingFieldsField
        ' Builds the default logical set for XML-type tables: 8 identity-mapped entries, used by
        ' LayoutCheckConfig for the "cfdxml" key. A new object is returned on each call.
        Dim ExternalTableInfo As New CLS_ExternalTable_InfoBindingFields()

        'Default Mapping for Internal Table Xml
        ExternalTableInfo.Field = New List(Of CLS_ExternalTable_InfoBindingFieldsField)

        NewBindingField = New CLS_ExternalTable_InfoBindingFieldsField
        NewBindingField.FieldName = "_Id_"
        NewBindingField.BindingFieldName = "_Id_"
        ExternalTableInfo.Field.Add(NewBindingField)

        NewBindingField = New CLS_ExternalTable_InfoBindingFieldsField
        NewBindingField.FieldName = "_XmlContent_"
        NewBindingField.BindingFieldName = "_XmlContent_"
        ExternalTableInfo.Field.Add(NewBindingField)

        NewBindingField = New CLS_ExternalTable_InfoBindingFieldsField
        NewBindingField.FieldName = "ClaveComprobante"
        NewBindingField.BindingFieldName = "ClaveComprobante"
        ExternalTableInfo.Field.Add(NewBindingField)

        NewBindingField = New CLS_ExternalTable_InfoBindingFieldsField
        NewBindingField.FieldName = "TipoDocumento"
        NewBindingField.BindingFieldName = "TipoDocumento"
        ExternalTableInfo.Field.Add(NewBindingField)

        NewBindingField = New CLS_ExternalTable_InfoBindingFieldsField
        NewBindingField.FieldName = "DocumentoRelacionado"
        NewBindingField.BindingFieldName = "DocumentoRelacionado"
        ExternalTableInfo.Field.Add(NewBindingField)

        NewBindingField = New CLS_ExternalTable_InfoBindingFieldsField
        NewBindingField.FieldName = "FolioSerie"
        NewBindingField.BindingFieldName = "FolioSerie"
        ExternalTableInfo.Field.Add(NewBindingField)

        NewBindingField = New CLS_ExternalTable_InfoBindingFieldsField
        NewBindingField.FieldName = "FolioFiscal"
        NewBindingField.BindingFieldName = "FolioFiscal"
        ExternalTableInfo.Field.Add(NewBindingField)

        NewBindingField = New CLS_ExternalTable_InfoBindingFieldsField
        NewBindingField.FieldName = "FechaFacturaXML"
        ' FechaFacturaXML belongs only to this set; it is also the one field GetComprobantes
        ' selects without converting it to varchar.
        NewBindingField.BindingFieldName = "FechaFacturaXML"
        ExternalTableInfo.Field.Add(NewBindingField)

        Return ExternalTableInfo
    End Function

    ''' <summary>Encuentra el primer Config Id de su ConfigKey a buscar</summary>
    Public Shared Function FindFirstConfigIdByKey(ByVal FileConfigName As String, ByVal ConfigKey As String) As Integer
        Dim ExternalTableInfo As New CLS_ExternalTable_Info
        Dim ExternalTableInfoSlot As CLS_ExternalTable_InfoServerConfig

        'cargamos la info adicional con los servidores configurados para sincronizar
        If ExternalTableInfo Is Nothing Then
            ExternalTableInfo = New CLS_ExternalTable_Info()
        End If
        ' As in ConfigExists, the configuration file is reread on every call and the returned
        ' object replaces the new instance.
        ExternalTableInfo = ExternalTableInfo.LoadOrSaveFromFile(FileConfigName)

        ExternalTableInfoSlot = Nothing
        If Not ExternalTableInfo.ServerConfig Is Nothing AndAlso ExternalTableInfo.ServerConfig.Count > 0 Then
            ' Only the key is matched, so when several slots share a key the first in list order
            ' wins.
            ExternalTableInfoSlot = ExternalTableInfo.ServerConfig.Find(Function(x) x.Key = ConfigKey)
        End If

        If Not ExternalTableInfoSlot Is Nothing Then
            Return ExternalTableInfoSlot.Id
        End If

        ' 0 is returned both when no slot has the key and when the list is empty, so a slot whose
        ' Id is 0 cannot be told apart from "not found".
        Return 0
    End Function

    ''' <summary>Retorna un filtro SQL por fechas según los calificadores min y max</summary>
    Public Shared Function GetFilterByDateRange(ByVal FieldDate As String, ByVal MinDate As Date, ByVal Maxdate As Date) As String
        Dim Filer, FilerStart, FilerEnd As String
        ' This is the lowest value SQL Server's datetime type accepts. Any bound earlier than it,
        ' such as Date.MinValue, is treated as absent, so passing Date.MinValue leaves that side
        ' of the range open.
        Dim MinimumDate As New Date(1753, 1, 1)

        FilerStart = String.Empty
        If MinDate >= MinimumDate Then
            ' The lower bound is inclusive and compares against the day's start, formatted
            ' yyyyMMdd. The time of day in MinDate is dropped.
            FilerStart = String.Format("{0} >= '{1}'", FieldDate, MinDate.ToString("yyyyMMdd"))
        End If

        FilerEnd = String.Empty
        If Maxdate >= MinimumDate Then
            ' The upper bound is midnight of the following day, compared with "<", so rows later
            ' on the end day are kept. The last representable day keeps "<=".
            If Maxdate.Date < Date.MaxValue.Date Then
                ' Maxdate's time part is dropped as well, so any Maxdate on day D yields the bound
                ' "< D+1" formatted as yyyyMMdd.
                FilerEnd = String.Format("{0} < '{1}'", FieldDate, Maxdate.AddDays(1).ToString("yyyyMMdd"))
            Else
                ' On the last representable day AddDays(1) would overflow, so the day itself is
                ' used with "<=".
                FilerEnd = String.Format("{0} <= '{1}'", FieldDate, Maxdate.ToString("yyyyMMdd"))
            End If
        End If

        Filer = FilerStart
        ' " AND " is added only when both bounds exist. Both present give "F >= 'yyyyMMdd' AND F
        ' < 'yyyyMMdd'", one gives that single condition, and neither gives an empty string,
        ' which callers must accept as "no filter".
        If Not String.IsNullOrEmpty(Filer) AndAlso Not String.IsNullOrEmpty(FilerEnd) Then
            Filer += " AND "
        End If
        Filer += FilerEnd

        Return Filer
    End Function

    ''' <summary>obtenemos el primer comprobante con fecha</summary>
    Public Function GetCfdFirstDate(ByVal TableName As String, ByVal BindingFieldDate As String) As Date
        Dim Fields As String
        Dim Table As DataTable
        Try
            'seleccionamos el primer comprobante con fecha
            Fields = String.Format("MIN({0})", BindingFieldDate)
            ' The data layer's comprobante query is reused with an aggregate as the column list
            ' and no filter, so it returns a single row holding the smallest date over the whole
            ' table.
            Table = bm.GetComprobantes(TableName, Fields, Nothing)

            'de haber un error no consideramos la fecha mas vieja
            If Not Table Is Nothing Then
                ' MIN returns NULL for an empty table or a column of all NULLs, so a DBNull value
                ' is treated the same as no row.
                If Table.Rows.Count > 0 AndAlso Not IsDBNull(Table.Rows(0).Item(0)) Then
                    ' Option Strict Off converts the value to Date implicitly; a non-date column
                    ' fails here and is rethrown by the handler below.
                    Return Table.Rows(0).Item(0)
                End If
            End If

            ' Date.MinValue is below the datetime floor in GetFilterByDateRange, so passing this
            ' result as MinDate produces no lower bound.
            Return Date.MinValue
        Catch ex As Exception
            Throw New Exception(String.Format("Error al intentar determinar la fecha mas vieja de los documentos a importar. Error:[{0}]", ex.Message))
        End Try


    End Function

    ''' <summary>obtenemos el Total de Registros que Cumplen el Filter</summary>
    Public Function GetTotalRegisters(ByVal TableName As String, ByVal Filter As String) As Integer
        Dim Fields As String
        Dim Table As DataTable
        Try
            'contamos los registros que cumplen el filtro
            Fields = "COUNT(*)"
            ' COUNT(*) always yields one row, so the Filter string (which may be Nothing) decides
            ' what is counted. The value is converted to Integer implicitly on return.
            Table = bm.GetComprobantes(TableName, Fields, Filter)

            'devolvemos el numero de resgistros encontrados
            If Not Table Is Nothing Then
                If Table.Rows.Count > 0 Then
                    Return Table.Rows(0).Item(0)
                End If
            End If

            'si no hay resgistros devolvemos un 0
            Return 0
        Catch ex As Exception
            ' As in the other instance methods, the data layer's exception is replaced by a new
            ' one that carries only its message.
            Throw New Exception(String.Format("Error al intentar el calcular el total de registros. Error:[{0}]", ex.Message))
        End Try


    End Function

End Class
End Namespace
